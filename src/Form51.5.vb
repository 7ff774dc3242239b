' Draws two kinds of geometry annotations on g, using pens and fonts held by the form. twoone
' projects a point C onto line AB and returns the foot of the perpendicular. It can also draw the
' perpendicular and a right-angle mark on either side of it. senho3 and Senatai both draw a gentle
' eight-point curve from A to B that bows to the side chosen by syurui, and print a label beside
' its middle: either caller text or the length divided by bai, optionally followed by "cm".
' Senatai draws the curve dashed, lays out fractions and square roots, can run without drawing,
' and returns a length.
Partial Public Class Form51
    Inherits Form

    ''' <summary>
    ''' twoone returns a three-element array whose elements 1 and 2 hold the foot of the
    ''' perpendicular from C onto line AB. A and B must differ, because u is the divisor. kaku 0
    ''' only computes; 1 also draws the perpendicular from C to the foot with pen2b; 2 and 3 add a
    ''' right-angle mark on opposite sides of it. Example: A=(0,0), B=(10,0), C=(3,5) gives u=100
    ''' and v=300, so the foot is (3,0).
    ''' </summary>
    Function twoone(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer,
             ByVal by As Integer, ByVal cx As Integer, ByVal cy As Integer, kaku As Integer) As Integer()

        Dim u, v As Integer
        ' Index 0 is left at 0; callers read xy(1) and xy(2).
        Dim xy(2) As Integer

        ' u is |AB|². v/u expands to bx + (ax−bx)·((C−B)·(A−B))/u, which is the x of C's
        ' projection onto AB.
        u = (ay - by) ^ 2 + (ax - bx) ^ 2
        v = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx +
                                        (ax - bx) ^ 2 * cx
        ' The Double quotient is rounded to the nearest Integer on assignment, so the foot can be
        ' off by up to half a pixel.
        xy(1) = v / u
        ' The foot's y is the y part of the same projection, so AB may be vertical.
        xy(2) = ((cx - bx) * (ax - bx) * (ay - by) + (ax - bx) ^ 2 * by + (ay - by) ^ 2 * cy) / u
        Dim sita As Single
        Dim s, x0, y0, x01, y01, x02, y02 As Integer
        ' Case 0 draws nothing, so the call is a pure computation.
        Select Case kaku
            Case 0
            Case 1
                g.DrawLine(pen2b, cx, cy, xy(1), xy(2))
            Case 2
                g.DrawLine(pen2b, cx, cy, xy(1), xy(2))
                ' sita is the direction from the foot toward C, in degrees. If C lies on AB, the
                ' foot equals C and Atan2(0,0) gives 0.
                sita = Math.Atan2(cy - xy(2), cx - xy(1)) / Math.PI * 180
                s = 20
                ' (x0,y0) sits 20 px from the foot along the perpendicular, toward C.
                x0 = xy(1) + s * Math.Cos(sita / 180 * Math.PI)
                y0 = xy(2) + s * Math.Sin(sita / 180 * Math.PI)
                ' (x01,y01) sits 20 px from the foot along AB, turned +90° from the perpendicular.
                x01 = s * Math.Cos((90 + sita) / 180 * Math.PI)
                y01 = s * Math.Sin((90 + sita) / 180 * Math.PI)
                x01 = xy(1) + x01
                y01 = xy(2) + y01
                ' (x02,y02) is the far corner of a 20 px square, at 45° and about 20·√2 away, so
                ' the two lines drawn next close the square. In the example above sita is 90°,
                ' giving (3,20), (−17,0) and the corner (−17,20).
                x02 = s * 1.41 * Math.Cos((sita + 45) / 180 * Math.PI)
                y02 = s * 1.41 * Math.Sin((sita + 45) / 180 * Math.PI)
                x02 = xy(1) + x02
                y02 = xy(2) + y02
                g.DrawLine(pen1b, x0, y0, x02, y02)
                g.DrawLine(pen1b, x01, y01, x02, y02)
            ' Same construction mirrored with −90° and −45°, which puts the mark on the other side
            ' of the perpendicular.
            Case 3
                g.DrawLine(pen2b, cx, cy, xy(1), xy(2))

                sita = Math.Atan2(cy - xy(2), cx - xy(1)) / Math.PI * 180
                s = 20
                x0 = xy(1) + s * Math.Cos(sita / 180 * Math.PI)
                y0 = xy(2) + s * Math.Sin(sita / 180 * Math.PI)
                x01 = s * Math.Cos((-90 + sita) / 180 * Math.PI)
                y01 = s * Math.Sin((-90 + sita) / 180 * Math.PI)
                x01 = xy(1) + x01
                y01 = xy(2) + y01
                x02 = s * 1.41 * Math.Cos((sita - 45) / 180 * Math.PI)
                y02 = s * 1.41 * Math.Sin((sita - 45) / 180 * Math.PI)
                x02 = xy(1) + x02
                y02 = xy(2) + y02
                g.DrawLine(pen1b, x0, y0, x02, y02)
                g.DrawLine(pen1b, x01, y01, x02, y02)
        End Select
        Return xy
    End Function

    ''' <summary>
    ''' senho3 draws a solid curve from A to B, bowed to the side chosen by syurui (1 one way, any
    ''' other value the other), with a label near its middle. When bai ≤ 0 the label is sh;
    ''' otherwise it is the pixel length divided by bai and rounded. sen appends "cm".
    ''' </summary>
    Sub senho3(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean)

        Dim x01, y01, x02, y02, x1, y1, s As Integer

        Dim r As Single

        ' r is the heading from A to B in degrees and s is the length rounded to whole pixels.
        ' Every point below is placed by a polar offset from A or B relative to r.
        r = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        s = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim s1, s2, s3 As Integer
        Dim x2, y2, x3, y3, x4, y4, x5, y5, x6, y6 As Integer

        ' The inner control points sit at 1/7, 2/7 and 3/7 of the length from each end; s=700
        ' gives 100, 200 and 300.
        s1 = s / 7
        s2 = s * 2 / 7
        s3 = s * 3 / 7
        Dim sita1, sita2 As Single
        '①と②の角度θ
        sita1 = Math.Abs(Math.Atan2(80, s) * 180 / Math.PI)
        ' sita1 and sita2 are the angles whose tangents are 80/s and 110/s. For long segments the
        ' bow therefore approaches 3·80/7 ≈ 34 px off the line and the label 3·110/7 ≈ 47 px. For
        ' s=700 the angles are about 6.5° and 8.9°.
        sita2 = Math.Abs(Math.Atan2(110, s) * 180 / Math.PI)

        ' Points from A turn by +angle from r, and points from B turn by −angle from the reverse
        ' heading 180+r, so both halves bow to the same side. The larger factors toward the ends
        ' (1.3, 1.2, 1.0) make the curve leave A and B more steeply.
        If syurui = 1 Then

            x1 = ax + s1 * Math.Cos((r + sita1 * 1.3) / 180 * Math.PI)
            y1 = ay + s1 * Math.Sin((r + sita1 * 1.3) / 180 * Math.PI)

            x2 = ax + s2 * Math.Cos((r + sita1 * 1.2) / 180 * Math.PI)
            y2 = ay + s2 * Math.Sin((r + sita1 * 1.2) / 180 * Math.PI)

            x3 = ax + s3 * Math.Cos((r + sita1 * 1) / 180 * Math.PI)
            y3 = ay + s3 * Math.Sin((r + sita1 * 1) / 180 * Math.PI)

            x4 = bx + s3 * Math.Cos((180 + r - sita1 * 1) / 180 * Math.PI)
            y4 = by + s3 * Math.Sin((180 + r - sita1 * 1) / 180 * Math.PI)

            x5 = bx + s2 * Math.Cos((180 + r - sita1 * 1.2) / 180 * Math.PI)
            y5 = by + s2 * Math.Sin((180 + r - sita1 * 1.2) / 180 * Math.PI)

            x6 = bx + s1 * Math.Cos((180 + r - sita1 * 1.3) / 180 * Math.PI)
            y6 = by + s1 * Math.Sin((180 + r - sita1 * 1.3) / 180 * Math.PI)

            '②の点の位置
            x01 = ax + s3 * Math.Cos((r + sita2 * 1) / 180 * Math.PI)
            y01 = ay + s3 * Math.Sin((r + sita2 * 1) / 180 * Math.PI)

            ' This point mirrors (x01,y01) across the perpendicular bisector of AB, so their
            ' midpoint lies on that bisector, s3·sin(sita2) off the line.
            x02 = bx + s3 * Math.Cos((180 + r - sita2 * 1) / 180 * Math.PI)
            y02 = by + s3 * Math.Sin((180 + r - sita2 * 1) / 180 * Math.PI)

        Else

            ' The signs flip here, so the curve and the label land on the opposite side.
            x1 = ax + s1 * Math.Cos((r - sita1 * 1.3) / 180 * Math.PI)
            y1 = ay + s1 * Math.Sin((r - sita1 * 1.3) / 180 * Math.PI)

            x2 = ax + s2 * Math.Cos((r - sita1 * 1.2) / 180 * Math.PI)
            y2 = ay + s2 * Math.Sin((r - sita1 * 1.2) / 180 * Math.PI)

            x3 = ax + s3 * Math.Cos((r - sita1 * 1) / 180 * Math.PI)
            y3 = ay + s3 * Math.Sin((r - sita1 * 1) / 180 * Math.PI)

            x4 = bx + s3 * Math.Cos((180 + r + sita1 * 1) / 180 * Math.PI)
            y4 = by + s3 * Math.Sin((180 + r + sita1 * 1) / 180 * Math.PI)

            x5 = bx + s2 * Math.Cos((180 + r + sita1 * 1.2) / 180 * Math.PI)
            y5 = by + s2 * Math.Sin((180 + r + sita1 * 1.2) / 180 * Math.PI)

            x6 = bx + s1 * Math.Cos((180 + r + sita1 * 1.3) / 180 * Math.PI)
            y6 = by + s1 * Math.Sin((180 + r + sita1 * 1.3) / 180 * Math.PI)

            '②の点の位置
            x01 = ax + s3 * Math.Cos((r - sita2 * 1) / 180 * Math.PI)
            y01 = ay + s3 * Math.Sin((r - sita2 * 1) / 180 * Math.PI)

            x02 = bx + s3 * Math.Cos((180 + r + sita2 * 1) / 180 * Math.PI)
            y02 = by + s3 * Math.Sin((180 + r + sita2 * 1) / 180 * Math.PI)

        End If
        '点を作成
        Dim x, y As Integer

        ' The midpoint of the two sita2 points is the label anchor over the middle of the curve.
        x = (x01 + x02) / 2
        y = (y01 + y02) / 2

        Dim sh1, sh2 As String

        sh1 = ""

        ' A bai of zero or below means no scale, so sh is printed as given.
        If bai <= 0 Then

            sh2 = sh

            If sen = True Then
                sh1 = "cm"
            End If
            sh2 = sh2 + sh1

            Dim sa1 As Integer
            ' Half the text width, at an assumed 15 px per character, centres the label on x;
            ' "12cm" gives 30.
            sa1 = sh2.Length / 2 * 15

            ' Under binary comparison this catches text starting with a lowercase ASCII letter
            ' ("{" follows "z"). That text is drawn in fntcc, 8 px higher than the fnt1 text.
            If sh2 >= "a" And sh2 < "{" Then

                g.DrawString(sh2, fntcc, Brushes.Black, x - sa1, y - 20)
            Else
                g.DrawString(sh2, fnt1, Brushes.Black, x - sa1, y - 12)
            End If

        Else          'n倍目盛りの表示

            ' Example: s=300 and bai=30 print "10".
            sh2 = Math.Round(s / bai).ToString

            If sen = True Then
                sh1 = "cm"
            End If
            sh2 = sh2 + sh1

            Dim sa1 As Integer
            sa1 = sh2.Length / 2 * 15

            If sh2 >= "a" And sh2 < "{" Then
                g.DrawString(sh2, fntcc, Brushes.Black, x - sa1, y - 20)
            Else
                g.DrawString(sh2, fnt1, Brushes.Black, x - sa1, y - 12)
            End If

        End If

        Dim p1 As New Point(ax, ay)
        Dim p2 As New Point(x1, y1)
        Dim p3 As New Point(x2, y2)
        Dim p4 As New Point(x3, y3)
        Dim p5 As New Point(x4, y4)
        Dim p6 As New Point(x5, y5)
        Dim p7 As New Point(x6, y6)
        Dim p8 As New Point(bx, by)

        ' A must come first and B last, because DrawCurve passes through the points in array
        ' order.
        Dim points() As Point = {p1, p2, p3, p4, p5, p6, p7, p8}
        ' ポイント配列を表示(0.2は緩やかに曲げる)
        g.DrawCurve(pen1b, points, 0.2)
    End Sub

    ''' <summary>
    ''' Senatai works like senho3 but draws the curve dashed with npen and offers four label styles
    ''' chosen by modori. When write is False it draws nothing and only computes the return value.
    ''' modori 0 and 1 return s/bai converted to Integer, so bai must be nonzero there. modori 2 and
    ''' 3 return the pixel length s, and any other modori returns 0.
    ''' </summary>
    Function Senatai(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, bai As Integer,
                                                        syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer

        Dim sx, sy As Integer

        ' sx,sy is the midpoint of AB, used below to keep the label clear of the curve.
        sx = (ax + bx) / 2
        sy = (ay + by) / 2

        ' The dash pattern is set on the shared npen before write is checked, so it stays on that
        ' pen for later users.
        npen.DashPattern = New Single() {4.0F, 4.0F, 4.0F, 4.0F}
        Dim x01, y01, x02, y02, x1, y1, s As Integer

        Dim r As Single
        r = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        '線分の長さ
        s = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim s1, s2, s3 As Integer
        Dim x2, y2, x3, y3, x4, y4, x5, y5, x6, y6 As Integer

        s1 = s / 7
        s2 = s * 2 / 7
        s3 = s * 3 / 7
        Dim sita1, sita2 As Single
        '①と②の角度θ
        sita1 = Math.Abs(Math.Atan2(80, s) * 180 / Math.PI)
        sita2 = Math.Abs(Math.Atan2(110, s) * 180 / Math.PI)

        If syurui = 1 Then

            ' The end factors here are 1.5 instead of 1.3, so this curve rises more sharply at A
            ' and B than senho3's does.
            x1 = ax + s1 * Math.Cos((r + sita1 * 1.5) / 180 * Math.PI)
            y1 = ay + s1 * Math.Sin((r + sita1 * 1.5) / 180 * Math.PI)

            x2 = ax + s2 * Math.Cos((r + sita1 * 1.2) / 180 * Math.PI)
            y2 = ay + s2 * Math.Sin((r + sita1 * 1.2) / 180 * Math.PI)

            x3 = ax + s3 * Math.Cos((r + sita1 * 1) / 180 * Math.PI)
            y3 = ay + s3 * Math.Sin((r + sita1 * 1) / 180 * Math.PI)

            x4 = bx + s3 * Math.Cos((180 + r - sita1 * 1) / 180 * Math.PI)
            y4 = by + s3 * Math.Sin((180 + r - sita1 * 1) / 180 * Math.PI)

            x5 = bx + s2 * Math.Cos((180 + r - sita1 * 1.2) / 180 * Math.PI)
            y5 = by + s2 * Math.Sin((180 + r - sita1 * 1.2) / 180 * Math.PI)

            x6 = bx + s1 * Math.Cos((180 + r - sita1 * 1.5) / 180 * Math.PI)
            y6 = by + s1 * Math.Sin((180 + r - sita1 * 1.5) / 180 * Math.PI)

            '②の点の位置
            x01 = ax + s3 * Math.Cos((r + sita2 * 1) / 180 * Math.PI)
            y01 = ay + s3 * Math.Sin((r + sita2 * 1) / 180 * Math.PI)

            x02 = bx + s3 * Math.Cos((180 + r - sita2 * 1) / 180 * Math.PI)
            y02 = by + s3 * Math.Sin((180 + r - sita2 * 1) / 180 * Math.PI)

        Else

            x1 = ax + s1 * Math.Cos((r - sita1 * 1.5) / 180 * Math.PI)
            y1 = ay + s1 * Math.Sin((r - sita1 * 1.5) / 180 * Math.PI)

            x2 = ax + s2 * Math.Cos((r - sita1 * 1.2) / 180 * Math.PI)
            y2 = ay + s2 * Math.Sin((r - sita1 * 1.2) / 180 * Math.PI)

            x3 = ax + s3 * Math.Cos((r - sita1 * 1) / 180 * Math.PI)
            y3 = ay + s3 * Math.Sin((r - sita1 * 1) / 180 * Math.PI)

            x4 = bx + s3 * Math.Cos((180 + r + sita1 * 1) / 180 * Math.PI)
            y4 = by + s3 * Math.Sin((180 + r + sita1 * 1) / 180 * Math.PI)

            x5 = bx + s2 * Math.Cos((180 + r + sita1 * 1.2) / 180 * Math.PI)
            y5 = by + s2 * Math.Sin((180 + r + sita1 * 1.2) / 180 * Math.PI)

            x6 = bx + s1 * Math.Cos((180 + r + sita1 * 1.5) / 180 * Math.PI)
            y6 = by + s1 * Math.Sin((180 + r + sita1 * 1.5) / 180 * Math.PI)

            '②の点の位置
            x01 = ax + s3 * Math.Cos((r - sita2 * 1) / 180 * Math.PI)
            y01 = ay + s3 * Math.Sin((r - sita2 * 1) / 180 * Math.PI)

            x02 = bx + s3 * Math.Cos((180 + r + sita2 * 1) / 180 * Math.PI)
            y02 = by + s3 * Math.Sin((180 + r + sita2 * 1) / 180 * Math.PI)

        End If
        '「〇〇倍」の表示する位置
        Dim x, y As Integer

        x = (x01 + x02) / 2
        y = (y01 + y02) / 2

        ' If the label anchor is within √1000 ≈ 31.6 px of the midpoint, its x distance from sx is
        ' stretched by 1.8 and y is unchanged. This happens on short segments, where s3·sin(sita2)
        ' is small; s=70 puts the anchor about 25 px out, and 625 < 1000.
        If (x - sx) ^ 2 + (y - sy) ^ 2 < 1000 Then
            x = (x - sx) * 1.8 + sx
        End If

        If syurui = 1 Then
            x = x - 10 '下方おきに線分
        Else
            x = x + 10 '上方おきに線分
        End If

        Dim sh1, sh2, sh3 As String

        sh1 = ""
        Dim sa1 As Integer
        ' modori 0 and 2 print the caller text sh; both render "√" with an overline, and 2 also
        ' stacks "#a/b#" fractions. modori 1 and 3 print Math.Round(s / bai).
        Select Case modori

            Case 0 '等分目盛り
                sh2 = sh
                If sen = True Then
                    sh1 = "cm"
                End If
                sh3 = sh2 + sh1
                ' sa1 uses the combined width of the text and the unit, so the whole label is
                ' centred.
                sa1 = sh3.Length / 2 * 15

                If write Then
                    ' Lowercase-led text moves 20 px further toward the chosen side. Its unit goes
                    ' right after it, at 15 px per character plus 2.
                    If sh >= "a" And sh2 < "{" Then
                        If syurui = 1 Then
                            x = x + 20
                        Else
                            x = x - 20
                        End If
                        g.DrawString(sh2, fntcc, Brushes.Black, x - sa1, y - 18)
                        g.DrawString(sh1, fnt1, Brushes.Black, x - sa1 + sh2.Length * 15 + 2, y - 12)
                    Else 'スッと引く
                        ' Draws sh one character at a time, 14 px apart. A "√" takes 19 px and
                        ' marks where the radicand starts.
                        Dim zz As String
                        Dim zx As Integer
                        Dim zxx, zxy As Integer

                        zz = sh
                        zx = x - sa1
                        zxx = 0
                        zxy = 0
                        ' The loop bound is read once at entry, so trimming zz inside the loop
                        ' does not shorten it; after the last pass zz is empty.
                        For i = 1 To zz.Length
                            If Strings.Left(zz, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, zx, y - 12)
                                zx = zx + 14 + 5
                                zxx = zx
                            Else
                                g.DrawString(Strings.Left(zz, 1), fnt1, Brushes.Black, zx, y - 12)
                                zx = zx + 14
                            End If
                            zz = zz.Substring(1)
                        Next
                        ' \ binds tighter than +, so this is zx + 7: the overline ends half a
                        ' character past the last glyph.
                        zxy = zx + 14 \ 2
                        ' zxx stays 0 when there is no "√". Otherwise the overline runs from the
                        ' glyph after the last "√" to zxy. For "2√3" drawn from x0, the √ sits at
                        ' x0+14, the 3 at x0+33, and the line spans x0+33 to x0+54.
                        If zxx <> 0 Then
                            g.DrawLine(pen2b, zxx, y - 12 + 2, zxy, y - 12 + 1)
                        End If
                        ' sh1 is empty unless sen is set, so the unit appears only on request.
                        g.DrawString(sh1, fnt1, Brushes.Black, zx + 5, y - 12)
                    End If

                End If

                ' The same scaled length is returned whether or not write is set.
                Senatai = s / bai

            Case 1 'n倍目盛り
                ' The label is the scaled length; s=250 and bai=50 give "5".
                sh2 = Math.Round(s / bai).ToString

                If sen = True Then
                    sh1 = "cm"
                End If
                sh3 = sh2 + sh1

                sa1 = sh3.Length / 2 * 15
                ' Unlike case 0, the 20 px outward nudge applies to every label here.
                If write Then
                    If syurui = 1 Then
                        x = x + 20
                    Else
                        x = x - 20
                    End If
                    If sh2 >= "a" And sh2 < "{" Then 'n倍目盛り
                        g.DrawString(sh2, fntcc, Brushes.Black, x - sa1, y - 18)
                        g.DrawString(sh1, fnt1, Brushes.Black, x - sa1 + sh2.Length * 15 + 2, y - 12)
                    Else
                        g.DrawString(sh2, fnt1, Brushes.Black, x - sa1, y - 12)
                        ' "cm" starts right after the digits, at 15 px per digit with no extra
                        ' gap.
                        g.DrawString(sh1, fnt1, Brushes.Black, x - sa1 + sh2.Length * 15, y - 12)
                    End If

                End If
                Senatai = s / bai

            Case 2 'n分目盛り
                sh2 = sh
                If sen = True Then
                    sh1 = "cm"
                End If
                sh3 = sh2 + sh1
                sa1 = sh3.Length / 2 * 15
                If write Then
                    ' A leading "#" marks a fraction written "#numerator/denominator#", such as
                    ' "#2/3#". sh must contain "/" and a second "#" after it, because otherwise
                    ' IndexOf returns −1 and Strings.Left throws.
                    If Strings.Left(sh2, 1) = "#" Then '1/3とか1/4

                        Dim zz As String
                        Dim zx, zx2, zx3 As Integer
                        Dim zxx As Integer
                        Dim sss1x, zz11 As Integer
                        ' zx is the left edge and zx2 = y−9 is the middle row of the stacked
                        ' fraction. zx3, an x offset, starts at 0.
                        zz = sh
                        zx = x - sa1
                        zx2 = y - 20 + 11
                        zz = zz.Remove(0, 1) + " "
                        Dim ss, ss1 As Integer
                        Dim sss, sss1 As String
                        ' Parsing "#2/3#": dropping the "#" gives "2/3# ", so sss = "2". After
                        ' cutting through "/", "3# " yields sss1 = "3". The appended spaces only
                        ' pad the remainder.
                        ss = zz.IndexOf("/")
                        sss = Strings.Left(zz, ss)
                        zz = zz.Remove(0, ss + 1) + "   　  "
                        ss1 = zz.IndexOf("#")
                        sss1 = Strings.Left(zz, ss1)
                        zz = zz.Remove(0, ss1) + "    　 "

                        ' A numerator of "0" is drawn as a plain 0, and a denominator of "1" as
                        ' the numerator alone, with no bar. sss1x and zz11 stay 0 in both cases,
                        ' so the unit follows at zx + zx3 + 12.
                        If sss = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, zx + zx3, zx2)
                            zx3 = zx3 + 15
                            zxx = zxx + 1
                        Else
                            If sss1 = "1" Then
                                g.DrawString(sss, fnt1, Brushes.Black, zx + zx3, zx2)
                                zx3 = zx3 + sss.Length * 15
                                zxx = zxx + sss.ToString.Length
                            Else
                                ' A shorter numerator is shifted right 7 px per missing character
                                ' to centre it over the denominator, which sits 24 px lower. The
                                ' bar between them is sized to the denominator.
                                If sss.ToString.Length < sss1.ToString.Length Then
                                    Dim sa As Integer
                                    sa = (sss1.ToString.Length - sss.ToString.Length) * 7
                                    g.DrawString(sss.ToString, fnt1, Brushes.Black, zx + zx3 + 5 + sa, zx2 - 13)
                                    g.DrawString(sss1.ToString, fnt1, Brushes.Black, zx + zx3 + 5, 23 + zx2 - 12)

                                    '2本目の線の長さ
                                    sss1x = sss1.ToString.Length * 13 + 5
                                    ' For "#1/12#", sss1x = 2·13+5 = 31, so the bar runs from zx+5
                                    ' to zx+38 (with zx3 = 0).
                                    g.DrawLine(pen2b, zx + zx3 + 5, 25 + zx2 - 12, zx + zx3 + sss1x + 7, 25 + zx2 - 12)

                                    '次文字の始点
                                    zxx = zxx + sss1.ToString.Length + 1
                                Else
                                    ' When the numerator is at least as long, it is drawn per
                                    ' character like the plain labels, so it can hold a root. The
                                    ' denominator is centred under it and the bar is sized to it.
                                    Dim sa As Integer
                                    sa = (sss.ToString.Length - sss1.ToString.Length) * 7
                                    Dim zx1, zx111 As Integer
                                    zx1 = zx + zx3 + 5
                                    zx111 = 0
                                    Dim zz1, zy1 As Integer
                                    zz1 = 0
                                    zz11 = 0
                                    zy1 = 0
                                    For i = 0 To sss.Length - 1
                                        ' A "√" advances 17 px, and its overline starts 20 px
                                        ' after the √'s left edge. zz11 = 6 lengthens the bar and
                                        ' zy1 = 2 nudges the denominator right.
                                        If sss.Substring(i, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, zx1, zx2 - 12)
                                            zz1 = zx1 + 15 + 5
                                            zx1 = zx1 + 15 + 2
                                            zz11 = 6
                                            zy1 = 2
                                        Else
                                            g.DrawString(sss.Substring(i, 1), fnt1, Brushes.Black, zx1, zx2 - 13)
                                            zx1 = zx1 + 14
                                        End If
                                    Next
                                    ' The overline ends 5 px past the last numerator glyph, at
                                    ' height zx2−10.
                                    If zz11 = 6 Then
                                        zx111 = zx1 + 5
                                        g.DrawLine(pen2b, zz1, zx2 - 10, zx111, zx2 - 10)
                                    End If

                                    g.DrawString(sss1.ToString, fnt1, Brushes.Black, zx + zx3 + 5 + sa + zy1, 23 + zx2 - 12)
                                    ' The bar length follows the numerator: 13 px per character
                                    ' plus 5, with 7 and zz11 added in the call.
                                    sss1x = sss.ToString.Length * 13 + 5
                                    '2本目の線
                                    g.DrawLine(pen2b, zx + zx3 + 5, 25 + zx2 - 12,
                                               zx + zx3 + sss1x + 7 + zz11, 25 + zx2 - 12)

                                End If
                            End If
                        End If

                        If sen Then
                            ' The unit goes 5 px past the end of the bar.
                            g.DrawString(sh1, fnt1, Brushes.Black, zx + zx3 + sss1x + 7 + zz11 + 5, y - 12)
                        End If

                    Else '通常の分目盛に書いている部分
                        ' For non-fraction text, lowercase-led text moves 10 px outward (the net
                        ' of +20−10) and is shown in fntcc. Other text reuses the √-aware
                        ' per-character layout from case 0, drawing "cm" only when sen is set.
                        If sh >= "a" And sh2 < "{" Then
                            If syurui = 1 Then
                                x = x + 20 - 10
                            Else
                                x = x - 20 + 10
                            End If
                            g.DrawString(sh2, fntcc, Brushes.Black, x - sa1, y - 18)
                            g.DrawString(sh1, fnt1, Brushes.Black, x - sa1 + sh2.Length * 15 + 2, y - 12)
                        Else 'スッと引く
                            Dim zz As String
                            Dim zx As Integer
                            Dim zxx, zxy As Integer

                            zz = sh
                            zx = x - sa1
                            zxx = 0
                            zxy = 0
                            For i = 1 To zz.Length
                                If Strings.Left(zz, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, zx, y - 12)
                                    zx = zx + 14 + 5
                                    zxx = zx
                                Else
                                    g.DrawString(Strings.Left(zz, 1), fnt1, Brushes.Black, zx, y - 12)
                                    zx = zx + 14
                                End If
                                zz = zz.Substring(1)
                            Next
                            zxy = zx + 14 \ 2
                            If zxx <> 0 Then
                                g.DrawLine(pen2b, zxx, y - 12 + 2, zxy, y - 12 + 1)
                            End If
                            If sen Then
                                g.DrawString(sh1, fnt1, Brushes.Black, zx + 5, y - 12)
                            End If
                        End If
                    End If
                End If
                ' bai plays no part in this case; the unrounded pixel length is returned.
                Senatai = Math.Round(s)

            Case 3 'n分目盛り
                ' Same text as case 1 but without the 20 px nudge, and the return value here is
                ' unscaled.
                sh2 = Math.Round(s / bai).ToString
                If sen = True Then
                    sh1 = "cm"
                End If
                sh3 = sh2 + sh1
                sa1 = sh3.Length / 2 * 15
                If write Then
                    If sh2 >= "a" And sh2 < "{" Then
                        g.DrawString(sh2, fntcc, Brushes.Black, x - sa1, y - 18)
                        g.DrawString(sh1, fnt1, Brushes.Black, x - sa1 + sh2.Length * 15 + 2, y - 12)
                    Else
                        g.DrawString(sh2, fnt1, Brushes.Black, x - sa1, y - 12)
                        g.DrawString(sh1, fnt1, Brushes.Black, x - sa1 + sh2.Length * 15, y - 12)
                    End If

                End If
                Senatai = Math.Round(s)

        End Select
        ' The curve is drawn last, after the label, and only when write is True; write = False
        ' leaves g untouched.
        If write = True Then

            Dim p1 As New Point(ax, ay)
            Dim p2 As New Point(x1, y1)
            Dim p3 As New Point(x2, y2)
            Dim p4 As New Point(x3, y3)
            Dim p5 As New Point(x4, y4)
            Dim p6 As New Point(x5, y5)
            Dim p7 As New Point(x6, y6)
            Dim p8 As New Point(bx, by)

            ' A must come first and B last, because DrawCurve follows the array order.
            Dim points() As Point = {p1, p2, p3, p4, p5, p6, p7, p8}
            ' ポイント配列を表示(0.2は緩やかに曲げる)
            g.DrawCurve(npen, points, 0.2)
        End If

    End Function

End Class
