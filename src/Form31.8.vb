' Draws length annotations for line segments on the form's graphics surfaces. It also provides the
' geometry helpers behind those annotations. Senatailong takes two endpoints, builds a dashed
' curve bulging to one side of the segment, and places a text label near the curve's apex. The
' label is a supplied string, a fraction, or the rounded length, chosen by modori; the method
' returns a length. Senlonghyouji and Senhyouji repeat only the apex calculation, so callers can
' get a label position without drawing. Tenkaiten rotates points, and the tick-mark routines use
' it; Kouten intersects two lines. Every drawing routine writes to the class's shared g or g4 with
' the shared pens and fonts (npen, pen2b, fnt1, fntcc), so these must be ready before any call.
Option Explicit On
Imports System.Math

Partial Public Class Form31
    Inherits Form

    ''' <summary>
    ''' Returns len/bai rounded to Integer for modori 0 and 1, the raw pixel length for modori 2 and
    ''' 3, and 0 for any other modori, which also draws no label. With write False nothing is drawn,
    ''' but the return value is still computed.
    ''' </summary>
    Function Senatailong(ax As Integer, ay As Integer, bx As Integer, by As Integer,
                         bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        'sh数値　bai 倍数　sen cmかどうか　write 描画するかどうか
        Dim tx, ty, rc1 As Integer
        Dim cx, cy, femaxx As Integer
        Dim c, d, e As Single
        Dim aa, bb, moji As String
        Dim sen1, sen2, sen3, len, kx1, kx2, kx3, kx4, ky1, ky2, ky3, ky4, ffx1, ffx2, ffy1, ffy2 As Integer
        Dim rx1, rx2 As Integer
        Dim hx1, hx2, hx3, hx4, hx5, hx6, hx7, hx8, hy1 As Integer

        ' Assigning a Double to Integer rounds here. tx,ty stay the segment midpoint until the
        ' modori 0 and 2 branches reuse tx as a text cursor.
        tx = (ax + bx) / 2
        ty = (ay + by) / 2

        ' Sets the dash pattern on the shared npen, so the change stays in effect for later users
        ' of that pen.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        ' c is the direction from a to b in degrees; the control points below are laid out
        ' relative to it.
        c = Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        len = Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        ' Control points sit at 1/7, 2/7 and 3/7 of the length from each end; for len=300 these
        ' are 43, 86 and 129.
        sen1 = len / 7
        sen2 = len * 2 / 7
        sen3 = len * 3 / 7
        ' d and e are the angles whose tangents are 150/len and 170/len. Shorter segments
        ' therefore get steeper angles: len=150 gives d=45°, while len=300 gives about 26.6°.
        d = Abs(Atan2(150, len) * 180.0 / Math.PI)
        e = Abs(Atan2(170, len) * 180.0 / Math.PI)

        ' syurui=1 turns the arms from a by +angle and from b by -angle, and the Else branch
        ' mirrors this, so syurui picks which side of the segment the curve bulges to. The outer
        ' arms use 1.5d and 1.2d, which makes the curve leave each endpoint more steeply.
        If syurui = 1 Then
            kx1 = ax + sen1 * Cos((c + d * 1.5) / 180.0 * Math.PI)
            ky1 = ay + sen1 * Sin((c + d * 1.5) / 180.0 * Math.PI)
            kx2 = ax + sen2 * Cos((c + d * 1.2) / 180.0 * Math.PI)
            ky2 = ay + sen2 * Sin((c + d * 1.2) / 180.0 * Math.PI)
            kx3 = ax + sen3 * Cos((c + d * 1) / 180 * Math.PI)
            ky3 = ay + sen3 * Sin((c + d * 1) / 180 * Math.PI)
            kx4 = bx + sen3 * Cos((180 + c - d * 1) / 180 * Math.PI)
            ky4 = by + sen3 * Sin((180 + c - d * 1) / 180 * Math.PI)
            ffx1 = bx + sen2 * Cos((180 + c - d * 1.2) / 180.0 * Math.PI)
            ffy1 = by + sen2 * Sin((180 + c - d * 1.2) / 180.0 * Math.PI)
            ffx2 = bx + sen1 * Cos((180 + c - d * 1.5) / 180.0 * Math.PI)
            ffy2 = by + sen1 * Sin((180 + c - d * 1.5) / 180.0 * Math.PI)
            ' cx,cy and the reused femaxx,rc1 hold two points at 3/7 of the length, pushed out by
            ' the slightly larger angle e. Their average below lands over the middle, just outside
            ' the curve.
            cx = ax + sen3 * Cos((c + e * 1) / 180 * Math.PI)
            cy = ay + sen3 * Sin((c + e * 1) / 180 * Math.PI)
            femaxx = bx + sen3 * Cos((180 + c - e * 1) / 180 * Math.PI)
            rc1 = by + sen3 * Sin((180 + c - e * 1) / 180 * Math.PI)
        Else
            kx1 = ax + sen1 * Cos((c - d * 1.5) / 180.0 * Math.PI)
            ky1 = ay + sen1 * Sin((c - d * 1.5) / 180.0 * Math.PI)
            kx2 = ax + sen2 * Cos((c - d * 1.2) / 180.0 * Math.PI)
            ky2 = ay + sen2 * Sin((c - d * 1.2) / 180.0 * Math.PI)
            kx3 = ax + sen3 * Cos((c - d * 1) / 180 * Math.PI)
            ky3 = ay + sen3 * Sin((c - d * 1) / 180 * Math.PI)
            kx4 = bx + sen3 * Cos((180 + c + d * 1) / 180 * Math.PI)
            ky4 = by + sen3 * Sin((180 + c + d * 1) / 180 * Math.PI)
            ffx1 = bx + sen2 * Cos((180 + c + d * 1.2) / 180.0 * Math.PI)
            ffy1 = by + sen2 * Sin((180 + c + d * 1.2) / 180.0 * Math.PI)
            ffx2 = bx + sen1 * Cos((180 + c + d * 1.5) / 180.0 * Math.PI)
            ffy2 = by + sen1 * Sin((180 + c + d * 1.5) / 180.0 * Math.PI)
            cx = ax + sen3 * Cos((c - e * 1) / 180 * Math.PI)
            cy = ay + sen3 * Sin((c - e * 1) / 180 * Math.PI)
            femaxx = bx + sen3 * Cos((180 + c + e * 1) / 180 * Math.PI)
            rc1 = by + sen3 * Sin((180 + c + e * 1) / 180 * Math.PI)
        End If

        cx = (cx + femaxx) / 2
        cy = (cy + rc1) / 2
        ' If the label point lies within about 31.6 px of the midpoint (squared distance under
        ' 1000), only its x offset is stretched by 1.8. For example, cx-tx=20 becomes cx=tx+36.
        If ((cx - tx) ^ 2 + (cy - ty) ^ 2) < 1000 Then
            cx = (cx - tx) * 1.8 + tx
        End If
        ' Shifts the label 20 px sideways, depending on the bulge side; some label branches below
        ' undo this shift.
        If syurui = 1 Then
            cx = cx - 20
        Else
            cx = cx + 20
        End If

        aa = ""
        Select Case modori
            Case 0
                bb = sh
                If sen Then aa = "cm"
                moji = bb & aa
                ' rc1 is reused as half the label width at 15 px per character. For "12cm",
                ' 4/2*15=30, so the text starts 30 px left of cx.
                rc1 = (moji.Length / 2) * 15
                If write Then
                    ' "{" is the character after "z", so this test passes when the text starts
                    ' with a lowercase letter. Such labels undo the 20 px shift and are drawn in
                    ' fntcc, 6 px higher than the other labels.
                    If sh >= "a" And bb < "{" Then
                        If syurui = 1 Then
                            cx = cx + 20
                        Else
                            cx = cx - 20
                        End If
                        g.DrawString(bb, fntcc, Brushes.Black, cx - rc1, cy - 18)
                        g.DrawString(aa, fnt1, Brushes.Black, cx - rc1 + bb.Length * 15 + 2, cy - 12)
                    Else
                        bb = sh
                        tx = cx - rc1
                        rx1 = 0
                        rx2 = 0
                        ' Draws one character per pass, consuming bb from the front, and advances
                        ' 14 px per character. A "√" advances 5 px more and records in rx1 where
                        ' the overline starts; with several roots, the last one wins.
                        For i = 1 To bb.Length
                            If Strings.Left(bb, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, tx, cy - 12)
                                tx = tx + 14 + 5
                                rx1 = tx
                            Else
                                g.DrawString(Strings.Left(bb, 1), fnt1, Brushes.Black, tx, cy - 12)
                                tx = tx + 14
                            End If
                            bb = bb.Substring(1)
                        Next
                        ' The overline runs from just after the last root to 7 px past the text.
                        ' For "2√3", starting at x0, it spans x0+33 to x0+54.
                        rx2 = tx + 7
                        If rx1 <> 0 Then
                            g.DrawLine(pen2b, rx1, cy - 12 + 2, rx2, cy - 12 + 1)
                        End If
                        g.DrawString(aa, fnt1, Brushes.Black, tx + 5, cy - 12)
                    End If
                End If
                Senatailong = ((len) / bai)
            Case 1
                ' Math.Round rounds halves to even, so a length ratio of 12.5 is shown as 12.
                bb = Round(len / bai).ToString
                If sen Then aa = "cm"
                moji = bb & aa
                rc1 = (moji.Length / 2) * 15
                If write Then
                    If syurui = 1 Then
                        cx = cx + 20
                    Else
                        cx = cx - 20
                    End If
                    ' bb is a number string here, so the plain fnt1 branch is the one that
                    ' normally draws. The "cm" unit starts right after the digits at 15 px per
                    ' digit.
                    If bb >= "a" And bb < "{" Then
                        g.DrawString(bb, fntcc, Brushes.Black, cx - rc1, cy - 18)
                        g.DrawString(aa, fnt1, Brushes.Black, cx - rc1 + bb.Length * 15 + 2, cy - 12)
                    Else
                        g.DrawString(bb, fnt1, Brushes.Black, cx - rc1, cy - 12)
                        g.DrawString(aa, fnt1, Brushes.Black, cx - rc1 + bb.Length * 15, cy - 12)
                    End If
                End If
                Senatailong = ((len) / bai)
            Case 2
                bb = sh
                If sen Then aa = "cm"
                moji = bb & aa
                rc1 = (moji.Length / 2) * 15
                If write Then
                    ' A label starting with "#" is read as "#numerator/denominator#". It must
                    ' contain a "/" and a second "#" after it; if one is missing, IndexOf yields
                    ' -1 and Strings.Left throws on the negative length.
                    If Strings.Left(bb, 1) = "#" Then
                        bb = sh
                        tx = cx - rc1
                        ty = cy - 20 + 11
                        Dim suuji As Integer
                        Dim bunsi As String
                        ' For "#3/4#", bunsi becomes "3" and moji becomes "4". The appended spaces
                        ' keep the later Remove calls in range.
                        bb = bb.Remove(0, 1) & " "
                        suuji = bb.IndexOf("/")
                        bunsi = Strings.Left(bb, suuji)
                        bb = bb.Remove(0, suuji + 1) & "   　  "
                        suuji = bb.IndexOf("#")
                        moji = Strings.Left(bb, suuji)
                        bb = bb.Remove(0, suuji) & "    　 "
                        ' hx1 and hy1 start at 0 as fresh locals, so every piece is placed from
                        ' tx. A numerator of 0 is drawn as "0" alone, and a denominator of 1 draws
                        ' only the numerator.
                        If bunsi = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, tx + hx1, ty)
                            hx1 = hx1 + 15
                            hy1 = hy1 + 1
                        Else
                            If moji = "1" Then
                                g.DrawString(bunsi, fnt1, Brushes.Black, tx + hx1, ty)
                                hx1 = hx1 + bunsi.Length * 15
                                hy1 = hy1 + bunsi.ToString.Length
                            Else
                                ' When the numerator is shorter, it is centred over the
                                ' denominator by 7 px per character of difference. The numerator
                                ' sits 13 px above ty, the denominator 11 px below, and the bar 13
                                ' px below, sized 13 px per denominator character.
                                If bunsi.ToString.Length < moji.ToString.Length Then
                                    hx2 = (moji.ToString.Length - bunsi.ToString.Length) * 7
                                    g.DrawString(bunsi.ToString, fnt1, Brushes.Black, tx + hx1 + 5 + hx2, ty - 13)
                                    g.DrawString(moji.ToString, fnt1, Brushes.Black, tx + hx1 + 5, 23 + ty - 12)
                                    hx3 = moji.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, tx + hx1 + 5, 25 + ty - 12, tx + hx1 + hx3 + 7, 25 + ty - 12)
                                    hy1 = hy1 + moji.ToString.Length + 1
                                Else
                                    hx2 = (bunsi.ToString.Length - moji.ToString.Length) * 7
                                    hx4 = tx + hx1 + 5
                                    hx5 = 0
                                    hx6 = 0
                                    hx7 = 0
                                    hx8 = 0
                                    ' The numerator is drawn one character at a time, in the same
                                    ' way as the plain labels. A root sets hx5=6, which widens the
                                    ' fraction bar, and hx8=2, which nudges the denominator right;
                                    ' it also draws an overline from after the radical to 5 px
                                    ' past the numerator.
                                    For i = 0 To bunsi.Length - 1
                                        If bunsi.Substring(i, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, hx4, ty - 12)
                                            hx6 = hx4 + 15 + 5
                                            hx4 = hx4 + 15 + 2
                                            hx5 = 6
                                            hx8 = 2
                                        Else
                                            g.DrawString(bunsi.Substring(i, 1), fnt1, Brushes.Black, hx4, ty - 13)
                                            hx4 = hx4 + 14
                                        End If
                                    Next i
                                    If hx5 = 6 Then
                                        hx7 = hx4 + 5
                                        g.DrawLine(pen2b, hx6, ty - 10, hx7, ty - 10)
                                    End If
                                    g.DrawString(moji.ToString, fnt1, Brushes.Black, tx + hx1 + 5 + hx2 + hx8, 23 + ty - 12)
                                    hx3 = bunsi.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, tx + hx1 + 5, 25 + ty - 12, tx + hx1 + hx3 + 7 + hx5, 25 + ty - 12)
                                End If
                            End If
                        End If
                        ' hx3 stays 0 in the "0" and "1" branches, so there the unit is placed
                        ' only from hx1. For a numerator of 0, the unit starts at tx+27.
                        If sen Then
                            g.DrawString(aa, fnt1, Brushes.Black, tx + hx1 + hx3 + 7 + hx5 + 5, cy - 12)
                        End If
                    Else
                        ' The non-fraction path matches modori 0, except that "cm" is drawn only
                        ' when sen is set.
                        If sh >= "a" And bb < "{" Then
                            If syurui = 1 Then
                                cx = cx + 20
                            Else
                                cx = cx - 20
                            End If
                            g.DrawString(bb, fntcc, Brushes.Black, cx - rc1, cy - 18)
                            g.DrawString(aa, fnt1, Brushes.Black, cx - rc1 + bb.Length * 15 + 2, cy - 12)
                        Else
                            bb = sh
                            tx = cx - rc1
                            rx1 = 0
                            rx2 = 0
                            For i = 1 To bb.Length
                                If Strings.Left(bb, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, tx, cy - 12)
                                    tx = tx + 14 + 5
                                    rx1 = tx
                                Else
                                    g.DrawString(Strings.Left(bb, 1), fnt1, Brushes.Black, tx, cy - 12)
                                    tx = tx + 14
                                End If
                                bb = bb.Substring(1)
                            Next
                            rx2 = tx + 7
                            If rx1 <> 0 Then
                                g.DrawLine(pen2b, rx1, cy - 12 + 2, rx2, cy - 12 + 1)
                            End If
                            If sen Then
                                g.DrawString(aa, fnt1, Brushes.Black, tx + 5, cy - 12)
                            End If
                        End If
                    End If
                End If
                Senatailong = len
            Case 3
                bb = Round(len / bai).ToString
                If sen Then aa = "cm"
                moji = bb & aa
                rc1 = (moji.Length / 2) * 15
                If write Then
                    ' Unlike modori 1, the 20 px sideways shift is not undone here, so the number
                    ' stays offset toward the bulge side.
                    If bb >= "a" And bb < "{" Then
                        g.DrawString(bb, fntcc, Brushes.Black, cx - rc1, cy - 18)
                        g.DrawString(aa, fnt1, Brushes.Black, cx - rc1 + bb.Length * 15 + 2, cy - 12)
                    Else
                        g.DrawString(bb, fnt1, Brushes.Black, cx - rc1, cy - 12)
                        g.DrawString(aa, fnt1, Brushes.Black, cx - rc1 + bb.Length * 15, cy - 12)
                    End If
                End If
                Senatailong = len
        End Select

        If write Then
            ' The eight points run from a, through its three arms, the mirrored arms from b, and
            ' on to b. Tension 0.2 only lightly rounds the corners between them.
            g.DrawCurve(npen, New Point() {New Point(ax, ay), New Point(kx1, ky1),
                                                New Point(kx2, ky2), New Point(kx3, ky3),
                                                New Point(kx4, ky4), New Point(ffx1, ffy1),
                                                New Point(ffx2, ffy2), New Point(bx, by)}, CSng(0.2))
        End If
    End Function

    ''' <summary>
    ''' Repeats Senatailong's apex calculation with the 170 offset, without the close-to-midpoint
    ''' stretch or the 20 px shift. Element 0 is unused; elements 1 and 2 are x and y.
    ''' </summary>
    Function Senlonghyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        Dim tx, ty As Integer
        Dim cx, cy, femaxx, rc1 As Integer
        Dim c, d, e As Single
        Dim sen1, sen2, sen3, len As Integer
        Dim ans(2) As Integer

        tx = (ax + bx) / 2
        ty = (ay + by) / 2
        c = Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        len = Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        sen1 = len / 7
        sen2 = len * 2 / 7
        sen3 = len * 3 / 7
        d = Abs(Atan2(150, len) * 180.0 / Math.PI)
        e = Abs(Atan2(170, len) * 180.0 / Math.PI)

        If syurui = 1 Then
            cx = ax + sen3 * Cos((c + e * 1) / 180 * Math.PI)
            cy = ay + sen3 * Sin((c + e * 1) / 180 * Math.PI)
            femaxx = bx + sen3 * Cos((180 + c - e * 1) / 180 * Math.PI)
            rc1 = by + sen3 * Sin((180 + c - e * 1) / 180 * Math.PI)
        Else
            cx = ax + sen3 * Cos((c - e * 1) / 180 * Math.PI)
            cy = ay + sen3 * Sin((c - e * 1) / 180 * Math.PI)
            femaxx = bx + sen3 * Cos((180 + c + e * 1) / 180 * Math.PI)
            rc1 = by + sen3 * Sin((180 + c + e * 1) / 180 * Math.PI)
        End If
        cx = (cx + femaxx) / 2
        cy = (cy + rc1) / 2
        ans(1) = cx
        ans(2) = cy
        Senlonghyouji = ans

    End Function

    ''' <summary>
    ''' Uses the same apex method with a 110 offset, giving a smaller angle and so a point nearer
    ''' the segment. For len=110, e=45°. The result uses the same layout as Senlonghyouji: elements
    ''' 1 and 2.
    ''' </summary>
    Function Senhyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        Dim tx, ty As Integer
        Dim cx, cy, femaxx, rc1 As Integer
        Dim c, d, e As Single
        Dim sen1, sen2, sen3, len As Integer
        Dim ans(2) As Integer

        tx = (ax + bx) / 2
        ty = (ay + by) / 2
        c = Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        len = Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        sen1 = len / 7
        sen2 = len * 2 / 7
        sen3 = len * 3 / 7
        d = Abs(Atan2(80, len) * 180.0 / Math.PI)
        e = Abs(Atan2(110, len) * 180.0 / Math.PI)

        If syurui = 1 Then
            cx = ax + sen3 * Cos((c + e * 1) / 180 * Math.PI)
            cy = ay + sen3 * Sin((c + e * 1) / 180 * Math.PI)
            femaxx = bx + sen3 * Cos((180 + c - e * 1) / 180 * Math.PI)
            rc1 = by + sen3 * Sin((180 + c - e * 1) / 180 * Math.PI)
        Else
            cx = ax + sen3 * Cos((c - e * 1) / 180 * Math.PI)
            cy = ay + sen3 * Sin((c - e * 1) / 180 * Math.PI)
            femaxx = bx + sen3 * Cos((180 + c + e * 1) / 180 * Math.PI)
            rc1 = by + sen3 * Sin((180 + c + e * 1) / 180 * Math.PI)
        End If
        cx = (cx + femaxx) / 2
        cy = (cy + rc1) / 2
        ans(1) = cx
        ans(2) = cy
        Senhyouji = ans
    End Function
    ''' <summary>
    ''' Rotates (xx,yy) about (cx,cy) by an degrees. With screen y pointing down, a positive angle
    ''' turns clockwise on screen: (10,0) about the origin at 90 becomes (0,10). Results are rounded
    ''' to Integer in elements 1 and 2.
    ''' </summary>
    Function Tenkaiten(cx As Integer, cy As Integer, xx As Integer, yy As Integer, an As Single) As Integer()
        Dim dx1, dy1 As Integer
        Dim an1 As Single
        Dim nx1, ny1 As Integer
        Dim ans(2) As Integer

        an1 = (an / 180) * Math.PI
        dx1 = xx - cx
        dy1 = yy - cy
        nx1 = cx + dx1 * Cos(an1) - dy1 * Sin(an1)
        ny1 = cy + dx1 * Sin(an1) + dy1 * Cos(an1)

        ans(1) = nx1
        ans(2) = ny1

        Tenkaiten = ans

    End Function
    ''' <summary>
    ''' Returns where the line through points 1 and 2 meets the line through points 3 and 4.
    ''' Parallel lines make the denominator 0, and the three-factor Integer products can exceed
    ''' Integer range for large coordinates. Example: (0,0)-(10,10) with (0,10)-(10,0) gives bx=200
    ''' and by=1000, so x=5, and likewise y=5.
    ''' </summary>
    Function Kouten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer,
                    x3 As Integer, y3 As Integer, x4 As Integer, y4 As Integer) As Integer()
        Dim ax, ay As Integer
        Dim ans(2) As Integer
        Dim bx, by As Integer
        bx = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
        by = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)
        ax = by / bx
        by = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
        bx = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)
        ay = bx / by

        ans(1) = ax
        ans(2) = ay

        Kouten = ans
    End Function

    ''' <summary>
    ''' Draws two 16 px strokes 6 px apart at the segment midpoint as an equal-length mark. Index 0
    ''' of each array is unused.
    ''' </summary>
    Sub SenEkigo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim i1X(4), i1y(4), x1x(4), x1y(4) As Integer
        Dim co(2) As Integer
        Dim i As Integer
        Dim tx, ty As Integer
        Dim rcs As Single

        tx = (x1 + x2) / 2
        ty = (y1 + y2) / 2
        ' rcs is the segment direction, taken from point 2 to point 1. Adding 90 turns the
        ' horizontal template strokes across the segment, and the reversed direction does not
        ' change the lines drawn.
        rcs = Atan2(y1 - y2, x1 - x2) * 180.0 / Math.PI
        i1X(1) = -8 + tx
        i1X(2) = 8 + tx
        i1X(3) = -8 + tx
        i1X(4) = 8 + tx
        i1y(1) = -3 + ty
        i1y(2) = -3 + ty
        i1y(3) = 3 + ty
        i1y(4) = 3 + ty
        For i = 1 To 4
            co = Tenkaiten(tx, ty, i1X(i), i1y(i), rcs + 90)
            x1x(i) = co(1)
            x1y(i) = co(2)
        Next i
        g.DrawLine(pen2b, x1x(1), x1y(1), x1x(2), x1y(2))
        g.DrawLine(pen2b, x1x(3), x1y(3), x1x(4), x1y(4))
    End Sub

    ''' <summary>
    ''' Marks an arc of radius rr around (cx,cy) on g4, rather than g. The stroke pair is placed on
    ''' the +x radius and rotated to the mean of an1 and an2, so for 0 and 90 it sits at 45°, with
    ''' the strokes along the radius.
    ''' </summary>
    Sub GKoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim i1X(4), i1y(4), x1x(4), x1y(4) As Integer
        Dim co(2) As Integer
        Dim i As Integer
        i1X(1) = cx + rr - 8
        i1X(2) = cx + rr + 8
        i1X(3) = cx + rr - 8
        i1X(4) = cx + rr + 8
        i1y(1) = cy - 3
        i1y(2) = cy - 3
        i1y(3) = cy + 3
        i1y(4) = cy + 3
        For i = 1 To 4
            co = Tenkaiten(cx, cy, i1X(i), i1y(i), (an1 + an2) / 2)
            x1x(i) = co(1)
            x1y(i) = co(2)
        Next i
        g4.DrawLine(pen2b, x1x(1), x1y(1), x1x(2), x1y(2))
        g4.DrawLine(pen2b, x1x(3), x1y(3), x1x(4), x1y(4))
    End Sub

    ''' <summary>
    ''' Same double mark as GKoEkigo, but drawn on g.
    ''' </summary>
    Sub KoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim i1X(4), i1y(4), x1x(4), x1y(4) As Integer
        Dim co(2) As Integer
        Dim i As Integer
        i1X(1) = cx + rr - 8
        i1X(2) = cx + rr + 8
        i1X(3) = cx + rr - 8
        i1X(4) = cx + rr + 8
        i1y(1) = cy - 3
        i1y(2) = cy - 3
        i1y(3) = cy + 3
        i1y(4) = cy + 3
        For i = 1 To 4
            co = Tenkaiten(cx, cy, i1X(i), i1y(i), (an1 + an2) / 2)
            x1x(i) = co(1)
            x1y(i) = co(2)
        Next i
        g.DrawLine(pen2b, x1x(1), x1y(1), x1x(2), x1y(2))
        g.DrawLine(pen2b, x1x(3), x1y(3), x1x(4), x1y(4))
    End Sub

    ''' <summary>
    ''' Single-stroke form of KoEkigo: one 16 px radial stroke centred on the arc at the mean angle.
    ''' </summary>
    Sub KoEkigo1(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim i1X(2), i1y(2), x1x(2), x1y(2) As Integer
        Dim co(2) As Integer
        Dim i As Integer
        i1X(1) = cx + rr - 8
        i1X(2) = cx + rr + 8
        i1y(1) = cy
        i1y(2) = cy
        For i = 1 To 2
            co = Tenkaiten(cx, cy, i1X(i), i1y(i), (an1 + an2) / 2)
            x1x(i) = co(1)
            x1y(i) = co(2)
        Next i
        g.DrawLine(pen2b, x1x(1), x1y(1), x1x(2), x1y(2))
    End Sub

End Class
