' Draws labelled dimension arcs and small stroke marks for a figure, and computes the points they
' need. Senatailong bends a dashed spline between two points and derives a label anchor from two
' inner points set off the segment. It writes a length, plain text, radical or stacked fraction at
' that anchor and returns a length. Senlonghyouji and Senhyouji repeat only the anchor
' calculation, so a caller can locate a label without drawing. SenEkigo, KoEkigo, GKoEkigo and
' KoEkigo1 turn short strokes onto a segment or arc through Tenkaiten's rotation, and Kouten
' intersects two lines. Every point-returning method fills slots 1 and 2 of a three-slot array and
' leaves slot 0 at zero.
Partial Public Class Form71
    Inherits Form

    ''' <summary>
    ''' Returns CInt(len / bai) for modori 0 and 1, the raw pixel length for 2 and 3, and the
    ''' Integer default 0 for any other modori. Drawing only happens when write is True, so a False
    ''' call just measures. syurui = 1 bends the curve and label to one side of the segment, and any
    ''' other value mirrors them to the other side.
    ''' </summary>
    Public Function Senatailong(ByVal ax As Integer, ByVal ay As Integer,
               ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer
        Dim kx, ky As Integer
        Dim an, an1, an2 As Single
        Dim t1, t2 As String
        Dim t3 As String
        Dim t4 As String
        Dim wx1, wy1, wx2, wy2, wx3, wy3, wx4, wy4, wx5, wy5, wx6, wy6, wx7, wy7 As Integer
        Dim wx8, wy8, wx9, wy9, wx10, wy10, wx11, wy11 As Integer
        Dim tx, ty, len, len2, w As Integer
        Dim x2, y2, x3, y3, x4, y4, x5, y5, x6, y6, x7, y7 As Integer
        Dim x8, y8, x9, y9, x10, y10, x11, y11 As Integer
        Dim pp() As Point
        '中心点
        Dim cx As Integer = (ax + bx) / 2
        Dim cy As Integer = (ay + by) / 2
        Dim p1 As Point
        Dim p2 As Point
        Dim p3 As Point
        Dim p4 As Point
        Dim p5 As Point
        Dim p6 As Point
        Dim p7 As Point
        Dim p8 As Point
        ' The dash pattern is set on the shared pen on every call, so any later drawing with that
        ' pen is dashed too.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        '外線の2点の角度
        an = Math.Atan2((by - ay), (bx - ax)) * 180 / Math.PI
        len = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        ' Spline knots sit at one, two and three sevenths of the length from each end; for len 350
        ' these are 50, 100 and 150 pixels.
        len2 = CInt(len / 7)
        w = CInt(len * 2 / 7)
        Dim w1 = CInt(len * 3 / 7)
        ' The offset angles shrink as the segment grows, which keeps the bulge height roughly
        ' fixed. For len 350, an1 is about 23.2 degrees and an2, used for the label, about 25.9,
        ' so the label points lie just beyond the curve.
        an1 = Math.Abs(Math.Atan2(150, len) * 180 / Math.PI)
        an2 = Math.Abs(Math.Atan2(170, len) * 180 / Math.PI)
        If syurui = 1 Then
            '外線

            x2 = CInt(ax + len2 * Math.Cos((an + an1 * 1.5) / 180 * Math.PI))
            y2 = CInt(ay + len2 * Math.Sin((an + an1 * 1.5) / 180 * Math.PI))

            x3 = CInt(ax + w * Math.Cos((an + an1 * 1.2) / 180 * Math.PI))
            y3 = CInt(ay + w * Math.Sin((an + an1 * 1.2) / 180 * Math.PI))

            x4 = CInt(ax + w1 * Math.Cos((an + an1 * 1) / 180 * Math.PI))
            y4 = CInt(ay + w1 * Math.Sin((an + an1 * 1) / 180 * Math.PI))

            ' B-side knots mirror the A-side ones: same distances measured from B, direction
            ' reversed by 180 and offset subtracted, so they fall on the same side.
            x5 = CInt(bx + w1 * Math.Cos((180 + an - an1 * 1) / 180 * Math.PI))
            y5 = CInt(by + w1 * Math.Sin((180 + an - an1 * 1) / 180 * Math.PI))

            x6 = CInt(bx + w * Math.Cos((180 + an - an1 * 1.2) / 180 * Math.PI))
            y6 = CInt(by + w * Math.Sin((180 + an - an1 * 1.2) / 180 * Math.PI))

            x7 = CInt(bx + len2 * Math.Cos((180 + an - an1 * 1.5) / 180 * Math.PI))
            y7 = CInt(by + len2 * Math.Sin((180 + an - an1 * 1.5) / 180 * Math.PI))

            '内線
            x8 = CInt(ax + w1 * Math.Cos((an + an2 * 1) / 180 * Math.PI))
            y8 = CInt(ay + w1 * Math.Sin((an + an2 * 1) / 180 * Math.PI))

            x9 = CInt(bx + w1 * Math.Cos((180 + an - an2 * 1) / 180 * Math.PI))
            y9 = CInt(by + w1 * Math.Sin((180 + an - an2 * 1) / 180 * Math.PI))

        Else
            ' Same knots with the offset signs flipped, putting curve and label on the other side
            ' of the segment.
            x2 = CInt(ax + len2 * Math.Cos((an - an1 * 1.5) / 180 * Math.PI))
            y2 = CInt(ay + len2 * Math.Sin((an - an1 * 1.5) / 180 * Math.PI))

            x3 = CInt(ax + w * Math.Cos((an - an1 * 1.2) / 180 * Math.PI))
            y3 = CInt(ay + w * Math.Sin((an - an1 * 1.2) / 180 * Math.PI))

            x4 = CInt(ax + w1 * Math.Cos((an - an1 * 1) / 180 * Math.PI))
            y4 = CInt(ay + w1 * Math.Sin((an - an1 * 1) / 180 * Math.PI))

            x5 = CInt(bx + w1 * Math.Cos((180 + an + an1 * 1) / 180 * Math.PI))
            y5 = CInt(by + w1 * Math.Sin((180 + an + an1 * 1) / 180 * Math.PI))

            x6 = CInt(bx + w * Math.Cos((180 + an + an1 * 1.2) / 180 * Math.PI))
            y6 = CInt(by + w * Math.Sin((180 + an + an1 * 1.2) / 180 * Math.PI))

            x7 = CInt(bx + len2 * Math.Cos((180 + an + an1 * 1.5) / 180 * Math.PI))
            y7 = CInt(by + len2 * Math.Sin((180 + an + an1 * 1.5) / 180 * Math.PI))

            '内線
            x8 = CInt(ax + w1 * Math.Cos((an - an2 * 1) / 180 * Math.PI))
            y8 = CInt(ay + w1 * Math.Sin((an - an2 * 1) / 180 * Math.PI))

            x9 = CInt(bx + w1 * Math.Cos((180 + an + an2 * 1) / 180 * Math.PI))
            y9 = CInt(by + w1 * Math.Sin((180 + an + an2 * 1) / 180 * Math.PI))

        End If

        '上の点
        tx = CInt((x8 + x9) / 2)
        ty = CInt((y8 + y9) / 2)

        ' When the anchor lies within about 31.6 pixels (squared distance 1000) of the segment
        ' midpoint, only its horizontal offset from the midpoint is stretched by 1.8, e.g. 10
        ' becomes 18; the vertical position is kept.
        If (tx - cx) ^ 2 + (ty - cy) ^ 2 < 1000 Then
            tx = CInt((tx - cx) * 1.8 + cx)
        End If

        ' Shifts the anchor 20 pixels by syurui. When writing, modori 1 always undoes this shift,
        ' modori 0 and 2 undo it only for letter labels, and modori 3 never does.
        If syurui = 1 Then
            tx = tx - 20
        Else
            tx = tx + 20
        End If


        ' t1 stays empty unless sen asks for the "cm" suffix, so without it the suffix adds no
        ' width and draws nothing.
        t1 = ""

        Select Case modori
            Case 0

                '①
                '分数
                t2 = sh
                If sen = True Then t1 = "cm"
                t3 = t2 + t1

                ' Estimated text width at 15 pixels per character, halved to centre the label;
                ' "12cm" gives 30. This overwrites w1, so the three-sevenths distance is gone from
                ' here on.
                w1 = CInt(t3.Length / 2 * 15)

                If write = True Then


                    ' Under binary string comparison, text from "a" up to but not including "{"
                    ' (lowercase-letter labels) is drawn in fntcc, 6 pixels higher than the other
                    ' font.
                    If sh >= "a" And t2 < "{" Then
                        If syurui = 1 Then
                            tx = tx + 20
                        Else
                            tx = tx - 20
                        End If
                        g.DrawString(t2, fntcc, Brushes.Black, tx - w1, ty - 18)
                        ' The suffix follows at 15 pixels per label character plus a 2-pixel gap.
                        g.DrawString(t1, fnt1, Brushes.Black, tx - w1 + t2.Length * 15 + 2, ty - 12)
                    Else
                        t2 = sh
                        x11 = tx - w1
                        wx1 = 0
                        wx2 = 0
                        ' The loop bound is read once, so the loop runs the original length times
                        ' while t2 loses one leading character per pass.
                        For i As Integer = 1 To t2.Length
                            ' A radical sign advances 19 pixels instead of 14 and records where
                            ' its overbar starts; with several radicals only the last start is
                            ' kept.
                            If Strings.Left(t2, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, x11, ty - 12)
                                x11 = x11 + 14 + 5
                                wx1 = x11
                            Else
                                g.DrawString(Strings.Left(t2, 1), fnt1, Brushes.Black, x11, ty - 12)
                                x11 = x11 + 14
                            End If

                            t2 = t2.Substring(1)
                        Next
                        wx2 = x11 + 7
                        ' The overbar runs from just after the radical to 7 pixels past the text;
                        ' "√3" gives a bar 21 pixels long.
                        If wx1 <> 0 Then g.DrawLine(pen2b, wx1, ty - 12 + 2, wx2, ty - 12 + 1)
                        g.DrawString(t1, fnt1, Brushes.Black, x11 + 5, ty - 12)
                    End If
                End If


                ' Scaled length: len 350 with bai 10 returns 35. A bai of zero makes the Double
                ' quotient infinite or NaN, and CInt then throws.
                Senatailong = CInt(len / bai)
                '分数型
            Case 1
                ' The label is the scaled length rounded half to even, e.g. "35" for len 350 and
                ' bai 10; with "cm" the number starts 30 pixels left of the anchor.
                t2 = CStr(Math.Round(len / bai))
                If sen = True Then t1 = "cm"
                t3 = t2 + t1

                w1 = CInt(t3.Length / 2 * 15)

                If write = True Then
                    If syurui = 1 Then
                        tx = tx + 20
                    Else
                        tx = tx - 20
                    End If
                    ' Digit strings sort before "a", so numeric labels take the second branch.
                    If t2 >= "a" And t2 < "{" Then
                        g.DrawString(t2, fntcc, Brushes.Black, tx - w1, ty - 18)

                        g.DrawString(t1, fnt1, Brushes.Black, tx - w1 + t2.Length * 15 + 2, ty - 12)
                    Else
                        g.DrawString(t2, fnt1, Brushes.Black, tx - w1, ty - 12)

                        ' With no 2-pixel gap here, the suffix abuts the number at 15 pixels per
                        ' digit.
                        g.DrawString(t1, fnt1, Brushes.Black, tx - w1 + t2.Length * 15, ty - 12)
                    End If
                End If

                Senatailong = CInt(len / bai)
                '分数型入替
            Case 2


                t2 = sh
                If sen = True Then t1 = "cm"
                t3 = t2 + t1

                w1 = CInt(t3.Length / 2 * 15)

                If write = True Then


                    ' Fraction form: "#3/4#" yields ue1 "3" and shita1 "4". The text needs a "/"
                    ' and a later "#", because a missing one makes IndexOf return -1 and
                    ' Strings.Left rejects the negative length.
                    If Strings.Left(t2, 1) = "#" Then

                        t2 = sh

                        x10 = tx - w1
                        ' The fraction's middle line sits 9 pixels above the anchor.
                        y10 = ty - 20 + 11
                        t2 = t2.Remove(0, 1)
                        t2 = t2 + " "
                        w = t2.IndexOf("/")
                        Dim ue1 As String = Strings.Left(t2, w)
                        t2 = t2.Remove(0, w + 1)
                        t2 = t2 + "   　  "


                        w = t2.IndexOf("#")
                        Dim shita1 As String = Strings.Left(t2, w)
                        t2 = t2.Remove(0, w)
                        t2 = t2 + "    　 "
                        Dim k1 As Integer
                        Dim k As Integer
                        Dim kk As Integer



                        ' A zero numerator is drawn as plain "0", and a denominator of "1" as the
                        ' numerator alone, without stacking.
                        If ue1 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, x10 + k1, y10)
                            k1 = k1 + 15
                            k = k + 1
                        Else
                            If shita1 = "1" Then
                                g.DrawString(ue1, fnt1, Brushes.Black, x10 + k1, y10)
                                k1 = k1 + ue1.Length * 15
                                k = k + ue1.ToString.Length
                            Else
                                ' When the numerator is shorter, both parts are stacked with the
                                ' numerator pushed right 7 pixels per missing digit to centre it.
                                ' The bar is 13 pixels per denominator digit plus 7, so "3/49"
                                ' gets a 33-pixel bar.
                                If ue1.ToString.Length < shita1.ToString.Length Then '19/49

                                    wy2 = (shita1.ToString.Length - ue1.ToString.Length) * 7

                                    g.DrawString(ue1.ToString, fnt1, Brushes.Black, x10 + k1 + 5 + wy2, y10 - 13)
                                    g.DrawString(shita1.ToString, fnt1, Brushes.Black, x10 + k1 + 5, 23 + y10 - 12)

                                    ky = shita1.ToString.Length * 13 + 5

                                    g.DrawLine(pen2b, x10 + k1 + 5, 25 + y10 - 12, x10 + k1 + ky + 7, 25 + y10 - 12)
                                    k = k + shita1.ToString.Length + 1

                                Else

                                    ' Otherwise the denominator shifts right 7 pixels for each
                                    ' extra numerator character, and the numerator is drawn one
                                    ' character at a time so a radical can carry its own overbar.
                                    wx2 = (ue1.ToString.Length - shita1.ToString.Length) * 7


                                    kx = x10 + k1 + 5
                                    wx3 = 0
                                    wx4 = 0
                                    wx5 = 0
                                    kk = 0
                                    For j As Integer = 0 To ue1.Length - 1
                                        ' A radical moves the pen 17 pixels and starts its overbar
                                        ' 3 pixels beyond that. It flags the case through wx4 = 6,
                                        ' which also lengthens the fraction bar by 6, and kk = 2
                                        ' nudges the denominator right.
                                        If ue1.Substring(j, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, kx, y10 - 12)
                                            wx3 = kx + 15 + 5
                                            kx = kx + 15 + 2
                                            wx4 = 6 '大根が指定された時ーが表示開始される位置
                                            kk = 2
                                        Else
                                            g.DrawString(ue1.Substring(j, 1), fnt1, Brushes.Black, kx, y10 - 13)
                                            kx = kx + 14
                                        End If

                                    Next

                                    ' The radical overbar spans from its start to 5 pixels past
                                    ' the last numerator character.
                                    If wx4 = 6 Then
                                        wx5 = kx + 5
                                        g.DrawLine(pen2b, wx3, y10 - 10, wx5, y10 - 10)
                                    End If

                                    g.DrawString(shita1.ToString, fnt1, Brushes.Black, x10 + k1 + 5 + wx2 + kk, 23 + y10 - 12)

                                    ' Here the fraction bar follows the numerator's character
                                    ' count: 13 pixels each plus 7, and 6 more after a radical.
                                    ky = ue1.ToString.Length * 13 + 5

                                    g.DrawLine(pen2b, x10 + k1 + 5, 25 + y10 - 12, x10 + k1 + ky + 7 + wx4, 25 + y10 - 12)

                                End If
                            End If

                        End If
                        ' The suffix sits 5 pixels past the right end of the fraction bar, level
                        ' with the anchor line.
                        If sen = True Then
                            g.DrawString(t1, fnt1, Brushes.Black, x10 + k1 + ky + 7 + wx4 + 5, ty - 12)
                        End If
                    Else


                        ' Non-fraction text is drawn as in modori 0, except that the suffix is
                        ' drawn only when sen is True.
                        If sh >= "a" And t2 < "{" Then
                            If syurui = 1 Then
                                tx = tx + 20
                            Else
                                tx = tx - 20
                            End If
                            g.DrawString(t2, fntcc, Brushes.Black, tx - w1, ty - 18)
                            g.DrawString(t1, fnt1, Brushes.Black, tx - w1 + t2.Length * 15 + 2, ty - 12)
                        Else
                            t2 = sh
                            x11 = tx - w1
                            wx1 = 0
                            wx2 = 0
                            For i As Integer = 1 To t2.Length
                                If Strings.Left(t2, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, x11, ty - 12)
                                    x11 = x11 + 14 + 5
                                    wx1 = x11
                                Else
                                    g.DrawString(Strings.Left(t2, 1), fnt1, Brushes.Black, x11, ty - 12)
                                    x11 = x11 + 14
                                End If

                                t2 = t2.Substring(1)
                            Next
                            wx2 = x11 + 7
                            If wx1 <> 0 Then g.DrawLine(pen2b, wx1, ty - 12 + 2, wx2, ty - 12 + 1)
                            If sen = True Then g.DrawString(t1, fnt1, Brushes.Black, x11 + 5, ty - 12)
                        End If
                    End If
                End If


                ' Cases 2 and 3 return the pixel length, not divided by bai.
                Senatailong = len
                '割合
            Case 3

                ' Same label as modori 1, but the anchor keeps its 20-pixel shift.
                t2 = CStr(Math.Round(len / bai))
                If sen = True Then t1 = "cm"
                t3 = t2 + t1

                w1 = CInt(t3.Length / 2 * 15)

                If write = True Then


                    If t2 >= "a" And t2 < "{" Then
                        g.DrawString(t2, fntcc, Brushes.Black, tx - w1, ty - 18)

                        g.DrawString(t1, fnt1, Brushes.Black, tx - w1 + t2.Length * 15 + 2, ty - 12)
                    Else
                        g.DrawString(t2, fnt1, Brushes.Black, tx - w1, ty - 12)

                        g.DrawString(t1, fnt1, Brushes.Black, tx - w1 + t2.Length * 15, ty - 12)
                    End If
                End If

                Senatailong = len

        End Select


        ' The curve passes through A, the six knots and B; a tension of 0.2 keeps it close to
        ' straight pieces between the knots.
        If write = True Then
            '外線
            p1 = New Point(ax, ay)
            p2 = New Point(x2, y2)
            p3 = New Point(x3, y3)
            p4 = New Point(x4, y4)
            p5 = New Point(x5, y5)
            p6 = New Point(x6, y6)
            p7 = New Point(x7, y7)
            p8 = New Point(bx, by)

            pp = New Point() {p1, p2, p3, p4, p5, p6, p7, p8}
            g.DrawCurve(npen, pp, 0.2F)


        End If

    End Function

    ''' <summary>
    ''' Returns only the anchor Senatailong computes from its inner points (same 150 and 170
    ''' offsets), in slots 1 and 2. It skips the near-midpoint stretch and the 20-pixel shift, so it
    ''' can differ from where Senatailong writes.
    ''' </summary>
    Public Function Senlonghyouji(ByVal ax As Integer, ByVal ay As Integer,
               ByVal bx As Integer, ByVal by As Integer, ByVal syurui As Integer) As Integer()
        Dim kx, ky As Integer
        Dim an, an1, an2 As Single
        Dim tx, ty, wx11, wy11, len, len2, w As Integer
        Dim x8, y8, x9, y9, x10, y10, x11, y11 As Integer
        Dim kaito1(2) As Integer
        '中心点
        Dim cx As Integer = (ax + bx) / 2
        Dim cy As Integer = (ay + by) / 2
        '外線の2点の角度
        an = Math.Atan2((by - ay), (bx - ax)) * 180 / Math.PI
        len = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        len2 = CInt(len / 7)
        w = CInt(len * 2 / 7)
        Dim w1 = CInt(len * 3 / 7)
        an1 = Math.Abs(Math.Atan2(150, len) * 180 / Math.PI)
        an2 = Math.Abs(Math.Atan2(170, len) * 180 / Math.PI)
        If syurui = 1 Then
            '内線
            x8 = CInt(ax + w1 * Math.Cos((an + an2 * 1) / 180 * Math.PI))
            y8 = CInt(ay + w1 * Math.Sin((an + an2 * 1) / 180 * Math.PI))

            x9 = CInt(bx + w1 * Math.Cos((180 + an - an2 * 1) / 180 * Math.PI))
            y9 = CInt(by + w1 * Math.Sin((180 + an - an2 * 1) / 180 * Math.PI))

        Else
            '内線
            x8 = CInt(ax + w1 * Math.Cos((an - an2 * 1) / 180 * Math.PI))
            y8 = CInt(ay + w1 * Math.Sin((an - an2 * 1) / 180 * Math.PI))

            x9 = CInt(bx + w1 * Math.Cos((180 + an + an2 * 1) / 180 * Math.PI))
            y9 = CInt(by + w1 * Math.Sin((180 + an + an2 * 1) / 180 * Math.PI))

        End If

        '上の点
        tx = CInt((x8 + x9) / 2)
        ty = CInt((y8 + y9) / 2)

        kaito1(1) = tx
        kaito1(2) = ty

        Senlonghyouji = kaito1

    End Function
    ''' <summary>
    ''' Same anchor calculation with smaller offsets 80 and 110, so the point lies nearer the
    ''' segment: for A (0,0), B (350,0) and syurui 1 it is about (175,45) instead of (175,66).
    ''' </summary>
    Public Function Senhyouji(ByVal ax As Integer, ByVal ay As Integer,
               ByVal bx As Integer, ByVal by As Integer, ByVal syurui As Integer) As Integer()
        Dim kx, ky As Integer
        Dim an, an1, an2 As Single
        Dim tx, ty, wx11, wy11, len, len2, w As Integer
        Dim x8, y8, x9, y9, x10, y10, x11, y11 As Integer
        Dim kaito1(2) As Integer
        '中心点
        Dim cx As Integer = (ax + bx) / 2
        Dim cy As Integer = (ay + by) / 2
        '外線の2点の角度
        an = Math.Atan2((by - ay), (bx - ax)) * 180 / Math.PI
        len = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        len2 = CInt(len / 7)
        w = CInt(len * 2 / 7)
        Dim w1 = CInt(len * 3 / 7)
        an1 = Math.Abs(Math.Atan2(80, len) * 180 / Math.PI)
        an2 = Math.Abs(Math.Atan2(110, len) * 180 / Math.PI)
        If syurui = 1 Then
            '内線
            x8 = CInt(ax + w1 * Math.Cos((an + an2 * 1) / 180 * Math.PI))
            y8 = CInt(ay + w1 * Math.Sin((an + an2 * 1) / 180 * Math.PI))

            x9 = CInt(bx + w1 * Math.Cos((180 + an - an2 * 1) / 180 * Math.PI))
            y9 = CInt(by + w1 * Math.Sin((180 + an - an2 * 1) / 180 * Math.PI))

        Else
            '内線
            x8 = CInt(ax + w1 * Math.Cos((an - an2 * 1) / 180 * Math.PI))
            y8 = CInt(ay + w1 * Math.Sin((an - an2 * 1) / 180 * Math.PI))

            x9 = CInt(bx + w1 * Math.Cos((180 + an + an2 * 1) / 180 * Math.PI))
            y9 = CInt(by + w1 * Math.Sin((180 + an + an2 * 1) / 180 * Math.PI))

        End If

        '上の点
        tx = CInt((x8 + x9) / 2)
        ty = CInt((y8 + y9) / 2)

        kaito1(1) = tx
        kaito1(2) = ty

        Senhyouji = kaito1

    End Function
    ''' <summary>
    ''' Rotates (xx,yy) about (cx,cy) by an degrees with the standard rotation matrix and returns
    ''' the rounded result in slots 1 and 2; rotating (10,0) about the origin by 90 gives (0,10).
    ''' </summary>
    Public Function Tenkaiten(ByVal cx As Integer, ByVal cy As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal an As Single) As Integer()
        Dim ang As Single
        Dim mx, my As Integer
        Dim w1, w2 As Integer
        Dim kaito1(2) As Integer

        ang = an / 180 * Math.PI
        w1 = xx - cx
        w2 = yy - cy
        mx = CInt(cx + w1 * Math.Cos(ang) - w2 * Math.Sin(ang))
        my = CInt(cy + w1 * Math.Sin(ang) + w2 * Math.Cos(ang))
        kaito1(1) = mx
        kaito1(2) = my
        Tenkaiten = kaito1
    End Function
    ''' <summary>
    ''' Intersection of the line through points 1 and 2 with the line through points 3 and 4, from
    ''' closed-form cross-product formulas, rounded into slots 1 and 2. Lines (0,0)-(2,2) and
    ''' (0,2)-(2,0) give (1,1).
    ''' </summary>
    Public Function Kouten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer) As Integer()
        Dim kaito1(2) As Integer
        Dim b1 As Integer
        Dim b2 As Integer
        Dim c1 As Integer
        Dim c2 As Integer
        Dim option1 As Boolean
        option1 = False

        If option1 = True Then
            b1 = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            b2 = (x2 - x1) * (x4 - x3) * (y3 - y1) + (y2 - y1) * (x4 - x3) * x1 - (y4 - y3) * (x2 - x1) * x3
            c1 = CInt(b2 / b1)
            If x1 <> x2 Then
                c2 = CInt((y2 - y1) * (c1 - x1) / (x2 - x1) + y1)
            Else
                c2 = CInt((y4 - y3) * (c1 - x3) / (x4 - x3) + y3)
            End If
        Else
            b1 = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            b2 = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)
            ' x of the crossing is b2 / b1. Parallel lines make b1 zero, the Double quotient
            ' becomes infinite or NaN, and CInt then throws.
            c1 = CInt(b2 / b1)
            ' b1 and b2 are reused for the y formula, with the roles of numerator and denominator
            ' swapped.
            b2 = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            b1 = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)
            c2 = CInt(b1 / b2)
        End If

        kaito1(1) = c1
        kaito1(2) = c2
        Kouten = kaito1
    End Function

    ''' <summary>
    ''' Draws two parallel 16-pixel strokes, 6 pixels apart, across the segment at its midpoint. A
    ''' 16 by 6 box of corners is rotated to the segment direction plus 90 degrees, and its top and
    ''' bottom edges are drawn.
    ''' </summary>
    Public Sub SenEkigo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim wx(4) As Integer
        Dim wy(4) As Integer
        Dim wmx(4) As Integer
        Dim wmy(4) As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim wkaito1(2) As Integer
        cx = (x1 + x2) / 2
        cy = (y1 + y2) / 2
        Dim an4 As Single
        ' Measured from point 2 toward point 1; the box is symmetric, so the reverse direction
        ' would give the same strokes.
        an4 = Math.Atan2((y1 - y2), (x1 - x2)) * 180 / Math.PI

        wx(1) = -8 + cx
        wx(2) = 8 + cx
        wx(3) = -8 + cx
        wx(4) = 8 + cx

        wy(1) = -3 + cy
        wy(2) = -3 + cy
        wy(3) = 3 + cy
        wy(4) = 3 + cy
        For i As Integer = 1 To 4
            wkaito1 = Tenkaiten(cx, cy, wx(i), wy(i), an4 + 90)
            wmx(i) = wkaito1(1)
            wmy(i) = wkaito1(2)
        Next

        g.DrawLine(pen2b, wmx(1), wmy(1), wmx(2), wmy(2))
        g.DrawLine(pen2b, wmx(3), wmy(3), wmx(4), wmy(4))

    End Sub
    ''' <summary>
    ''' Same pair of strokes, but centred on the point at radius rr along angle 0 and turned about
    ''' (cx,cy) to the mean of an1 and an2. They lie along that radius and cross an arc of radius rr
    ''' at its middle. With cx=cy=100, rr=50, an1 0 and an2 90, corner (142,97) turns to about
    ''' (132,128). Drawn on g4.
    ''' </summary>
    Public Sub GKoEkigo(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)
        Dim wx(4) As Integer
        Dim wy(4) As Integer
        Dim wmx(4) As Integer
        Dim wmy(4) As Integer
        Dim wkaito1(2) As Integer

        wx(1) = cx + rr - 8
        wx(2) = cx + rr + 8
        wx(3) = cx + rr - 8
        wx(4) = cx + rr + 8

        wy(1) = cy - 3
        wy(2) = cy - 3
        wy(3) = cy + 3
        wy(4) = cy + 3
        For i As Integer = 1 To 4
            wkaito1 = Tenkaiten(cx, cy, wx(i), wy(i), (an1 + an2) / 2)
            wmx(i) = wkaito1(1)
            wmy(i) = wkaito1(2)
        Next
        g4.DrawLine(pen2b, wmx(1), wmy(1), wmx(2), wmy(2))
        g4.DrawLine(pen2b, wmx(3), wmy(3), wmx(4), wmy(4))


    End Sub

    ''' <summary>
    ''' Same strokes as GKoEkigo, drawn with g.
    ''' </summary>
    Public Sub KoEkigo(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)
        Dim wx(4) As Integer
        Dim wy(4) As Integer
        Dim wmx(4) As Integer
        Dim wmy(4) As Integer
        Dim wkaito1(2) As Integer

        wx(1) = cx + rr - 8
        wx(2) = cx + rr + 8
        wx(3) = cx + rr - 8
        wx(4) = cx + rr + 8

        wy(1) = cy - 3
        wy(2) = cy - 3
        wy(3) = cy + 3
        wy(4) = cy + 3
        For i As Integer = 1 To 4
            wkaito1 = Tenkaiten(cx, cy, wx(i), wy(i), (an1 + an2) / 2)
            wmx(i) = wkaito1(1)
            wmy(i) = wkaito1(2)
        Next
        g.DrawLine(pen2b, wmx(1), wmy(1), wmx(2), wmy(2))
        g.DrawLine(pen2b, wmx(3), wmy(3), wmx(4), wmy(4))


    End Sub
    ''' <summary>
    ''' Single-stroke variant: one 16-pixel stroke on the middle line, from radius rr-8 to rr+8
    ''' along the mean angle. For cx=cy=100, rr=50, an1 0 and an2 90 it runs from about (130,130) to
    ''' (141,141).
    ''' </summary>
    Public Sub KoEkigo1(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)
        Dim wx(2) As Integer
        Dim wy(2) As Integer
        Dim wmx(2) As Integer
        Dim wmy(2) As Integer
        Dim wkaito1(2) As Integer

        wx(1) = cx + rr - 8
        wx(2) = cx + rr + 8

        wy(1) = cy
        wy(2) = cy

        For i As Integer = 1 To 2
            wkaito1 = Tenkaiten(cx, cy, wx(i), wy(i), (an1 + an2) / 2)
            wmx(i) = wkaito1(1)
            wmy(i) = wkaito1(2)
        Next
        g.DrawLine(pen2b, wmx(1), wmy(1), wmx(2), wmy(2))


    End Sub

End Class
