' Draws a dimension arc for a geometry figure, with the label that goes with it, and provides the
' point geometry that this drawing and other figure code rely on. Senatailong bends a dashed curve
' between two points and writes a length, plain text, a radical or a fraction near its apex.
' Senlonghyouji and Senhyouji compute only an apex-side label point, and Tenkaiten rotates a point
' about a centre. The tick-mark routines build short horizontal strokes and turn them with
' Tenkaiten. Kouten intersects two lines. Every point-returning function uses indices 1 and 2 of a
' three-slot Integer array and leaves index 0 unused.
Imports System.Math

Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds eight points from A to B that bow to one side, then draws them as a dashed curve when
    ''' write is set. It places a label near the bow's apex according to modori and returns either
    ''' the scaled length or the raw pixel length.
    ''' </summary>
    Function Senatailong(ByVal ax As Integer, ByVal ay As Integer,
                         ByVal bx As Integer, ByVal by As Integer,
                         ByVal bai As Integer, ByVal syurui As Integer,
                         ByVal sh As String, sen As Boolean, ByVal modori As Integer,
                         ByVal write As Boolean) As Integer

        Dim an1, an2, an3 As Single

        Dim f, h1, midasi As String

        Dim jx1, jx2, jx3, jx4, jy1, jy2, jy3, jy4 As Integer
        Dim x5, y5 As Integer
        Dim kx1, kx2, ky1, ky2 As Integer
        Dim x0, y0 As Integer
        Dim xo, yo As Integer
        Dim nx As Integer
        Dim ll, d1, d3, d2 As Integer
        Dim r As Integer
        Dim li As Integer
        Dim akax, akay As Integer '赤角１，２、緑１，２、青１，２

        Dim mx1, mx2, my As Integer
        Dim on1, on2, un1, un2 As Integer


        Dim i, x052, y052, xx, yy, xx3, xp, xx1, xx2, mm As Integer
        Dim x051, y051 As String

        '中央の点(x0,y0)
        x0 = (ax + bx) / 2
        y0 = (ay + by) / 2

        ' npen is shared, so this dash pattern stays on it after the call, even when write is
        ' False.
        npen.DashPattern = {4, 4, 4, 4}

        '２点を通る直線の角度an1
        an1 = Atan2(by - ay, bx - ax) * 180 / PI '直線とＸ軸とのなす角
        '点と点の距離
        ll = Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2) '距離
        ' The Double results are rounded into Integers, so for ll=700 the steps are 100, 200 and
        ' 300.
        d1 = ll / 7
        d2 = ll * 2 / 7
        d3 = ll * 3 / 7

        ' The offset angles shrink as the segment grows: for ll=700, an2≈12.0° and an3≈13.65°, and
        ' for ll=70, an3≈67.6°.
        an2 = Abs(Atan2(150, ll) * 180 / PI)
        an3 = Abs(Atan2(170, ll) * 180 / PI)

        ' syurui=1 adds the offsets from A and subtracts them from B, measured from the reversed
        ' angle 180+an1. Any other value mirrors this, so the bow sits on the other side of the
        ' chord. Multipliers of 1.5, 1.2 and 1.0 give points near the ends a steeper angle, which
        ' rounds the arc.
        If syurui = 1 Then
            '上の直線
            jx1 = ax + d1 * Cos((an1 + an2 * 1.5) / 180 * PI)
            jy1 = ay + d1 * Sin((an1 + an2 * 1.5) / 180 * PI)
            jx2 = ax + d2 * Cos((an1 + an2 * 1.2) / 180 * PI)
            jy2 = ay + d2 * Sin((an1 + an2 * 1.2) / 180 * PI)
            jx3 = ax + d3 * Cos((an1 + an2 * 1.0F) / 180 * PI)
            jy3 = ay + d3 * Sin((an1 + an2 * 1.0F) / 180 * PI)
            '下のの直線
            kx1 = bx + d3 * Cos((180 + an1 - an2 * 1.0F) / 180 * PI)
            ky1 = by + d3 * Sin((180 + an1 - an2 * 1.0F) / 180 * PI)
            kx2 = bx + d2 * Cos((180 + an1 - an2 * 1.2) / 180 * PI)
            ky2 = by + d2 * Sin((180 + an1 - an2 * 1.2) / 180 * PI)
            jx4 = bx + d1 * Cos((180 + an1 - an2 * 1.5) / 180 * PI)
            jy4 = by + d1 * Sin((180 + an1 - an2 * 1.5) / 180 * PI)

            '赤角１，２、緑１，２、青１，２
            akax = ax + d3 * Cos((an1 + an3 * 1.0F) / 180 * PI)
            akay = ay + d3 * Sin((an1 + an3 * 1.0F) / 180 * PI)
            mx1 = bx + d3 * Cos((180 + an1 - an3 * 1.0F) / 180 * PI)
            my = by + d3 * Sin((180 + an1 - an3 * 1.0F) / 180 * PI)
        Else
            '上の直線
            jx1 = ax + d1 * Cos((an1 - an2 * 1.5) / 180 * PI)
            jy1 = ay + d1 * Sin((an1 - an2 * 1.5) / 180 * PI)
            jx2 = ax + d2 * Cos((an1 - an2 * 1.2) / 180 * PI)
            jy2 = ay + d2 * Sin((an1 - an2 * 1.2) / 180 * PI)
            jx3 = ax + d3 * Cos((an1 - an2 * 1.0F) / 180 * PI)
            jy3 = ay + d3 * Sin((an1 - an2 * 1.0F) / 180 * PI)

            '下のの直線
            kx1 = bx + d3 * Cos((180 + an1 + an2 * 1.0F) / 180 * PI)
            ky1 = by + d3 * Sin((180 + an1 + an2 * 1.0F) / 180 * PI)
            kx2 = bx + d2 * Cos((180 + an1 + an2 * 1.2) / 180 * PI)
            ky2 = by + d2 * Sin((180 + an1 + an2 * 1.2) / 180 * PI)
            jx4 = bx + d1 * Cos((180 + an1 + an2 * 1.5) / 180 * PI)
            jy4 = by + d1 * Sin((180 + an1 + an2 * 1.5) / 180 * PI)

            '赤角１，２、緑１，２、青１，２
            akax = ax + d3 * Cos((an1 - an3 * 1.0F) / 180 * PI)
            akay = ay + d3 * Sin((an1 - an3 * 1.0F) / 180 * PI)
            mx1 = bx + d3 * Cos((180 + an1 + an3 * 1.0F) / 180 * PI)
            my = by + d3 * Sin((180 + an1 + an3 * 1.0F) / 180 * PI)
        End If

        ' For A=(0,0), B=(700,0) and syurui=1, akax≈292, akay≈71, mx1≈408 and my≈71, so the label
        ' point is about (350,71), 71 px off the chord midpoint.
        mm = (akax + mx1) / 2 '中央張の真上
        ' my held the B-side y up to here and now becomes the averaged label y.
        my = (akay + my) / 2

        '原点より 距離が近ければもっと反発させる
        If (mm - x0) ^ 2 + (my - y0) ^ 2 < 1000 Then mm = (mm - x0) * 1.8 + x0

        ' In the step above, when the label lies within about 31.6 px of the chord midpoint
        ' (squared distance under 1000), only its x offset is stretched by 1.8 and y is left as
        ' is. The label is then nudged 20 px in x, away from the side chosen by syurui.
        If syurui = 1 Then mm = mm - 20 Else mm += 20

        f = ""

        ' Any modori other than 0 to 3 draws no label and leaves the return value at 0. The curve
        ' below is still drawn when write is set.
        Select Case modori
            Case 0
                h1 = sh
                If sen = True Then f = "cm"
                midasi = h1 + f
                ' The label width is estimated at 15 px per character and halved to centre it:
                ' "12cm" gives li=30.
                li = midasi.Length / 2 * 15
                If write Then


                    ' Text that sorts at or after "a" and before "{" is drawn as one string in
                    ' fntcc, 6 px higher than the other text.
                    If sh >= "a" And h1 < "{" Then

                        ' This undoes the earlier 20 px nudge, so letter labels centre on the apex
                        ' point itself.
                        If syurui = 1 Then mm += 20 Else mm -= 20
                        g.DrawString(h1, fntcc, Brushes.Black, mm - li, my - 18)
                        g.DrawString(f, fnt1, Brushes.Black, mm - li + h1.Length * 15 + 2, my - 12)

                    Else

                        Dim jj As Integer '√の始まってる位置

                        Dim jj2 As Integer '√が終わってる位置


                        h1 = sh
                        xp = mm - li

                        jj = 0
                        jj2 = 0

                        ' The loop draws and consumes one character per pass, advancing 14 px. A
                        ' "√" advances 19 px and records where its radicand starts; with several
                        ' "√" only the last start is kept.
                        For k = 1 To h1.Length

                            If Strings.Left(h1, 1) = "√" Then

                                g.DrawString("√", fnt1, Brushes.Black, xp, my - 12)

                                xp = xp + 14 + 5

                                jj = xp
                            Else
                                g.DrawString(Strings.Left(h1, 1), fnt1, Brushes.Black, xp, my - 12)
                                xp = xp + 14

                            End If
                            h1 = h1.Substring(1)

                        Next

                        ' The overline runs from the last radicand start to 7 px past the final
                        ' character.
                        jj2 = xp + 7
                        If jj <> 0 Then

                            g.DrawLine(pen2b, jj, my - 12 + 2, jj2, my - 12 + 1)

                        End If
                        g.DrawString(f, fnt1, Brushes.Black, xp + 5, my - 12)

                    End If
                End If

                ' The value is converted to Integer with rounding. A bai of 0 yields an infinite
                ' Double, and that conversion throws.
                Senatailong = ll / bai


            Case 1
                ' The label is the scaled length rounded to a whole number, e.g. ll=700 and bai=35
                ' give "20".
                h1 = Round(ll / bai).ToString
                If sen = True Then f = "cm"
                midasi = h1 + f
                li = midasi.Length / 2 * 15
                If write Then
                    ' Applied before drawing, this cancels the earlier ±20 shift, so the number is
                    ' centred on the unshifted apex point.
                    If syurui = 1 Then mm += 20 Else mm -= 20
                    If h1 >= "a" And h1 < "{" Then
                        g.DrawString(h1, fntcc, Brushes.Black, mm - li, my - 18)
                        g.DrawString(f, fnt1, Brushes.Black, mm - li + h1.Length * 15 + 2, my - 12)
                    Else
                        g.DrawString(h1, fnt1, Brushes.Black, mm - li, my - 12)
                        g.DrawString(f, fnt1, Brushes.Black, mm - li + h1.Length * 15, my - 12)
                    End If
                End If
                Senatailong = ll / bai

                '帯分数
            Case 2
                h1 = sh
                If sen = True Then f = "cm"
                midasi = h1 + f
                li = midasi.Length / 2 * 15
                If write Then

                    ' Fraction text must have the form "#numerator/denominator#". If either "/" or
                    ' the closing "#" is missing, IndexOf returns -1 and Strings.Left throws.
                    If Strings.Left(h1, 1) = "#" Then

                        h1 = sh
                        x5 = mm - li
                        y5 = my - 20 + 11

                        ' For "#3/4#", x051 becomes "3" and y051 becomes "4". The padding only
                        ' keeps later Remove and IndexOf calls in range.
                        h1 = h1.Remove(0, 1) + " "
                        i = h1.IndexOf("/")
                        x051 = Strings.Left(h1, i)
                        h1 = h1.Remove(0, i + 1) + "   　  "
                        i = h1.IndexOf("#")
                        y051 = Strings.Left(h1, i)
                        h1 = h1.Remove(0, i) + "    　 "

                        ' xo and yo start at 0 as locals, so a zero numerator is drawn as a plain
                        ' "0" at the label's left edge.
                        If x051 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, x5 + xo, y5)
                            xo += 15

                            yo += 1
                        Else
                            ' A denominator of "1" prints only the numerator, with no bar.
                            If y051 = "1" Then
                                g.DrawString(x051, fnt1, Brushes.Black, x5 + xo, y5)

                                xo += x051.Length * 15

                                yo += x051.ToString.Length
                            Else

                                ' A shorter numerator is shifted right 7 px per missing digit,
                                ' half the 14 px glyph step, to centre it. For "3/12", x052=7, and
                                ' the bar is 2*13+5+2=33 px long.
                                If x051.ToString.Length < y051.ToString.Length Then
                                    x052 = (y051.ToString.Length - x051.ToString.Length) * 7
                                    g.DrawString(x051.ToString, fnt1, Brushes.Black, x5 + xo + 5 + x052, y5 - 13)
                                    g.DrawString(y051.ToString, fnt1, Brushes.Black, x5 + xo + 5, 23 + y5 - 12)
                                    y052 = y051.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, x5 + xo + 5, 25 + y5 - 12, x5 + xo + y052 + 7, 25 + y5 - 12)
                                    yo = yo + y051.ToString.Length + 1
                                Else
                                    x052 = (x051.ToString.Length - y051.ToString.Length) * 7
                                    xx1 = x5 + xo + 5
                                    xx2 = 0
                                    xx = 0
                                    xx3 = 0
                                    yy = 0
                                    ' A "√" in the numerator records the overline start 20 px
                                    ' after itself and sets xx2=6 to lengthen the bar. It also
                                    ' sets yy=2 to push the denominator right.
                                    For i = 0 To x051.Length - 1
                                        If x051.Substring(i, 1) = "√" Then

                                            g.DrawString("√", fnt1, Brushes.Black, xx1, y5 - 12)
                                            xx = xx1 + 15 + 5
                                            xx1 += 15 + 2
                                            xx2 = 6

                                            yy = 2
                                        Else
                                            g.DrawString(x051.Substring(i, 1), fnt1, Brushes.Black, xx1, y5 - 13)
                                            xx1 += 14
                                        End If

                                    Next

                                    If xx2 = 6 Then
                                        xx3 = xx1 + 5
                                        g.DrawLine(pen2b, xx, y5 - 10, xx3, y5 - 10)

                                    End If

                                    ' The denominator is centred under the numerator by x052, plus
                                    ' yy when a radical is present.
                                    g.DrawString(y051.ToString, fnt1, Brushes.Black, x5 + xo + 5 + x052 + yy, 23 + y5 - 12)
                                    y052 = x051.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, x5 + xo + 5, 25 + y5 - 12, x5 + xo + y052 + 7 + xx2, 25 + y5 - 12)
                                End If
                            End If
                        End If

                        ' The unit is placed after the fraction bar, using the bar length y052 and
                        ' the radical extension xx2.
                        If sen = True Then


                            g.DrawString(f, fnt1, Brushes.Black, x5 + xo + y052 + 7 + xx2 + 5, my - 12)
                        End If

                    Else
                        ' Text without "#" uses the same letter and radical layout as modori 0.
                        ' The difference is that the unit is drawn only when sen is set.
                        If sh >= "a" And h1 < "{" Then

                            If syurui = 1 Then mm += 20 Else mm -= 20
                            g.DrawString(h1, fntcc, Brushes.Black, mm - li, my - 18)
                            g.DrawString(f, fnt1, Brushes.Black, mm - li + h1.Length * 15 + 2, my - 12)

                        Else

                            Dim jj As Integer '√の始まってる位置

                            Dim jj2 As Integer '√が終わってる位置


                            h1 = sh
                            xp = mm - li

                            jj = 0
                            jj2 = 0

                            For k = 1 To h1.Length

                                If Strings.Left(h1, 1) = "√" Then

                                    g.DrawString("√", fnt1, Brushes.Black, xp, my - 12)

                                    xp = xp + 14 + 5

                                    jj = xp
                                Else
                                    g.DrawString(Strings.Left(h1, 1), fnt1, Brushes.Black, xp, my - 12)
                                    xp = xp + 14

                                End If
                                h1 = h1.Substring(1)

                            Next

                            jj2 = xp + 7
                            If jj <> 0 Then

                                g.DrawLine(pen2b, jj, my - 12 + 2, jj2, my - 12 + 1)

                            End If
                            If sen = True Then g.DrawString(f, fnt1, Brushes.Black, xp + 5, my - 12)

                        End If
                    End If


                End If

                ' Unlike modori 0 and 1, this returns the unscaled pixel length.
                Senatailong = CInt(ll)

            Case 3
                h1 = Round(ll / bai).ToString
                If sen = True Then f = "cm"
                midasi = h1 + f
                li = midasi.Length / 2 * 15
                If write Then
                    ' Case 3 has no undo step, so its number keeps the ±20 px offset applied
                    ' before the Select.
                    If h1 >= "a" And h1 < "{" Then
                        g.DrawString(h1, fntcc, Brushes.Black, mm - li, my - 18)
                        g.DrawString(f, fnt1, Brushes.Black, mm - li + h1.Length * 15 + 2, my - 12)
                    Else
                        g.DrawString(h1, fnt1, Brushes.Black, mm - li, my - 12)
                        g.DrawString(f, fnt1, Brushes.Black, mm - li + h1.Length * 15, my - 12)
                    End If
                End If
                Senatailong = CInt(ll)

        End Select

        ' With tension 0.2, DrawCurve passes through all eight points with only slight rounding
        ' between them.
        If write Then

            Dim p1, p2, p3, p4, p5, p6, p7, p8 As Point
            p1 = New Point(ax, ay)
            p2 = New Point(jx1, jy1)
            p3 = New Point(jx2, jy2)
            p4 = New Point(jx3, jy3)
            p5 = New Point(kx1, ky1)
            p6 = New Point(kx2, ky2)
            p7 = New Point(jx4, jy4)
            p8 = New Point(bx, by)


            Dim ps() As Point = {p1, p2, p3, p4, p5, p6, p7, p8}
            g.DrawCurve(npen, ps, 0.2)


        End If
    End Function
    ''' <summary>
    ''' Returns the apex-side label point of the curve Senatailong draws, using the same 170-based
    ''' angle. It skips the repel step and the ±20 nudge. With A=(0,0), B=(700,0) and syurui=1 it
    ''' returns about (350,71).
    ''' </summary>
    Function Senlonghyouji(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal syurui As Integer) As Integer()
        Dim an1, an2, an3 As Single

        Dim jx1, jx2, jx3, jx4 As Integer
        Dim jy1, jy3 As Integer

        Dim x0, y0 As Integer

        Dim ll, d1, d3, d2 As Integer
        Dim q(2) As Integer
        '中央の点(x0,y0)
        x0 = (ax + bx) / 2
        y0 = (ay + by) / 2 '代入する

        '２点を通る直線の角度an1
        an1 = Atan2(by - ay, bx - ax) * 180 / PI '直線とＸ軸とのなす角
        '点と点の距離
        ll = Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2) '距離
        d1 = ll / 7
        d2 = ll * 2 / 7
        d3 = ll * 3 / 7

        an2 = Abs(Atan2(150, ll) * 180 / PI)
        an3 = Abs(Atan2(170, ll) * 180 / PI)

        If syurui = 1 Then
            '上の直線
            jx1 = ax + d3 * Cos((an1 + an3 * 1.0F) / 180 * PI)
            jy1 = ay + d3 * Sin((an1 + an3 * 1.0F) / 180 * PI)
            '下のの直線
            jx3 = bx + d3 * Cos((180 + an1 - an3 * 1.0F) / 180 * PI)
            jy3 = by + d3 * Sin((180 + an1 - an3 * 1.0F) / 180 * PI)


        Else
            '上の直線

            jx1 = ax + d3 * Cos((an1 - an3 * 1.0F) / 180 * PI)
            jy1 = ay + d3 * Sin((an1 - an3 * 1.0F) / 180 * PI)


            '下のの直線
            jx3 = bx + d3 * Cos((180 + an1 + an3 * 1.0F) / 180 * PI)
            jy3 = by + d3 * Sin((180 + an1 + an3 * 1.0F) / 180 * PI)

        End If

        x0 = (jx1 + jx3) / 2 '中央張の真上
        y0 = (jy1 + jy3) / 2 '中央張の真上
        ' Index 0 stays 0, and callers read the point from indices 1 and 2.
        q(1) = x0
        q(2) = y0

        Return q
    End Function
    ''' <summary>
    ''' Same label-point construction as Senlonghyouji, but based on 110, so the point sits closer
    ''' to the chord.
    ''' </summary>
    Function Senhyouji(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal syurui As Integer) As Integer()
        Dim an1, an2, an3 As Single

        Dim jx1, jx2, jx3, jx4 As Integer
        Dim jy1, jy3 As Integer

        Dim x0, y0 As Integer

        Dim ll, d1, d3, d2 As Integer
        Dim q(2) As Integer
        '中央の点(x0,y0)
        x0 = (ax + bx) / 2
        y0 = (ay + by) / 2 '代入する

        '２点を通る直線の角度an1
        an1 = Atan2(by - ay, bx - ax) * 180 / PI '直線とＸ軸とのなす角
        '点と点の距離
        ll = Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2) '距離
        d1 = ll / 7
        d2 = ll * 2 / 7
        d3 = ll * 3 / 7

        ' For ll=700, an3≈8.9°, which puts the point about 47 px off the chord instead of 71.
        an2 = Abs(Atan2(80, ll) * 180 / PI)
        an3 = Abs(Atan2(110, ll) * 180 / PI)

        If syurui = 1 Then
            '上の直線
            jx1 = ax + d3 * Cos((an1 + an3 * 1.0F) / 180 * PI)
            jy1 = ay + d3 * Sin((an1 + an3 * 1.0F) / 180 * PI)
            '下のの直線
            jx3 = bx + d3 * Cos((180 + an1 - an3 * 1.0F) / 180 * PI)
            jy3 = by + d3 * Sin((180 + an1 - an3 * 1.0F) / 180 * PI)


        Else
            '上の直線

            jx1 = ax + d3 * Cos((an1 - an3 * 1.0F) / 180 * PI)
            jy1 = ay + d3 * Sin((an1 - an3 * 1.0F) / 180 * PI)


            '下のの直線
            jx3 = bx + d3 * Cos((180 + an1 + an3 * 1.0F) / 180 * PI)
            jy3 = by + d3 * Sin((180 + an1 + an3 * 1.0F) / 180 * PI)

        End If

        x0 = (jx1 + jx3) / 2 '中央張の真上
        y0 = (jy1 + jy3) / 2 '中央張の真上
        q(1) = x0
        q(2) = y0

        Return q
    End Function
    ''' <summary>
    ''' Rotates (xx,yy) about (cx,cy) by an degrees using the standard rotation matrix. Because
    ''' screen y grows downward, positive angles turn clockwise on screen: (10,0) about the origin
    ''' by 90 gives (0,10).
    ''' </summary>
    Function Tenkaiten(ByVal cx As Integer, ByVal cy As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal an As Single) As Integer()

        Dim un1, un2 As Integer
        Dim nx, ny As Integer
        Dim u(2) As Integer
        'cx=中心点座標x  cy=中心点座標y
        'xx=点座標x yy=点座標x an=合成で使った角度

        Dim t As Single = an / 180 * PI
        nx = xx - cx
        ny = yy - cy
        ' The Double results round to the nearest Integer on assignment.
        un1 = cx + nx * Cos(t) - ny * Sin(t)
        un2 = cy + nx * Sin(t) + ny * Cos(t)

        u(1) = un1
        u(2) = un2
        Return u

    End Function
    ''' <summary>
    ''' Intersects the line through (x1,y1)-(x2,y2) with the line through (x3,y3)-(x4,y4). x and y
    ''' are solved from cross-multiplied forms, and D2 always equals -D1.
    ''' </summary>
    Function Kouten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer,
                    ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer) As Integer()
        '直線の交点を求める
        Dim kx, ky As Integer
        Dim u(2) As Integer

        Dim D1, D2, m1, m2 As Integer
        ' Parallel lines make D1 and D2 zero. Dividing by zero gives an infinite or NaN Double,
        ' and its conversion to Integer throws.
        D1 = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
        m1 = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)


        ' Example: the lines (0,0)-(2,2) and (0,2)-(2,0) give D1=8 and m1=8, so kx=1. They give
        ' D2=-8 and m2=-8, so ky=1.
        kx = m1 / D1
        D2 = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
        m2 = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)


        ky = m2 / D2

        u(1) = kx
        u(2) = ky
        Return u
    End Function

    ''' <summary>
    ''' Draws two parallel 16 px ticks, 6 px apart, across the midpoint of the segment, forming an
    ''' equal-length mark on g.
    ''' </summary>
    Sub SenEkigo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)

        Dim x(4) As Integer

        Dim y(4) As Integer
        Dim ax(4) As Integer
        Dim ay(4) As Integer
        Dim xt, yt As Integer
        Dim an, an9 As Single
        Dim nn As Integer
        Dim u(2) As Integer
        xt = (x1 + x2) / 2
        yt = (y1 + y2) / 2

        'x1,y1 x2,y2を通る直線の角度an
        an = Atan2(y1 - y2, x1 - x2) * 180 / PI

        ' The ticks start horizontal and centred on the midpoint.
        x(1) = -8 + xt
        x(2) = 8 + xt
        x(3) = -8 + xt
        x(4) = 8 + xt
        y(1) = -3 + yt
        y(2) = -3 + yt
        y(3) = 3 + yt
        y(4) = 3 + yt

        ' Rotating by the line angle plus 90 turns each tick perpendicular to the segment, so the
        ' pair sits side by side along it.
        For nn = 1 To 4
            u = Tenkaiten(xt, yt, x(nn), y(nn), an + 90)

            ax(nn) = u(1)
            ay(nn) = u(2)

        Next
        g.DrawLine(pen2b, ax(1), ay(1), ax(2), ay(2))
        g.DrawLine(pen2b, ax(3), ay(3), ax(4), ay(4))
    End Sub

    ''' <summary>
    ''' Draws two 16 px radial ticks, 6 px apart, centred at radius rr on the bisector of the angles
    ''' an1 and an2, and draws them on g4 rather than g.
    ''' </summary>
    Sub GKoEkigo(ByVal cx As Integer, ByVal cy As Integer,
                 ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)

        Dim x(4) As Integer
        Dim y(4) As Integer
        Dim ax(4) As Integer
        Dim ay(4) As Integer
        Dim nn As Integer
        Dim u(2) As Integer
        Dim an As Single

        x(1) = cx + rr - 8
        x(2) = cx + rr + 8
        x(3) = cx + rr - 8
        x(4) = cx + rr + 8
        y(1) = cy - 3
        y(2) = cy - 3
        y(3) = cy + 3
        y(4) = cy + 3
        ' The bisector is the plain average, e.g. 30 and 90 give 60.
        an = (an1 + an2) / 2

        For nn = 1 To 4
            u = Tenkaiten(cx, cy, x(nn), y(nn), an)

            ax(nn) = u(1)
            ay(nn) = u(2)

        Next
        g4.DrawLine(pen2b, ax(1), ay(1), ax(2), ay(2))
        g4.DrawLine(pen2b, ax(3), ay(3), ax(4), ay(4))
    End Sub

    ''' <summary>
    ''' Same two radial ticks as GKoEkigo, drawn on g.
    ''' </summary>
    Sub KoEkigo(ByVal cx As Integer, ByVal cy As Integer,
                ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)

        Dim x(4) As Integer
        Dim y(4) As Integer
        Dim ax(4) As Integer
        Dim ay(4) As Integer
        Dim nn As Integer
        Dim u(2) As Integer
        Dim an As Single

        x(1) = cx + rr - 8
        x(2) = cx + rr + 8
        x(3) = cx + rr - 8
        x(4) = cx + rr + 8
        y(1) = cy - 3
        y(2) = cy - 3
        y(3) = cy + 3
        y(4) = cy + 3
        an = (an1 + an2) / 2

        For nn = 1 To 4
            u = Tenkaiten(cx, cy, x(nn), y(nn), an)

            ax(nn) = u(1)
            ay(nn) = u(2)

        Next
        g.DrawLine(pen2b, ax(1), ay(1), ax(2), ay(2))
        g.DrawLine(pen2b, ax(3), ay(3), ax(4), ay(4))
    End Sub

    ''' <summary>
    ''' Draws a single radial tick at radius rr on the bisector of an1 and an2, on g.
    ''' </summary>
    Sub KoEkigo1(ByVal cx As Integer, ByVal cy As Integer,
                 ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)

        Dim x(2) As Integer
        Dim y(2) As Integer
        Dim ax(2) As Integer
        Dim ay(2) As Integer
        Dim nn As Integer
        Dim u(2) As Integer
        Dim an As Single

        x(1) = cx + rr - 8
        x(2) = cx + rr + 8
        y(1) = cy
        y(2) = cy
        an = (an1 + an2) / 2

        For nn = 1 To 2
            u = Tenkaiten(cx, cy, x(nn), y(nn), an)

            ax(nn) = u(1)
            ay(nn) = u(2)

        Next
        g.DrawLine(pen2b, ax(1), ay(1), ax(2), ay(2))

    End Sub

End Class
