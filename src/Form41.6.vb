' Draws a dashed, gently bowed curve between two points and writes a label beside it. Control
' points for the curve and for the label are placed at fixed fractions of the segment length, to
' one side or the other depending on a side flag. The label is a plain string, the rounded scaled
' length, or a stacked fraction, each with an optional "cm" unit. Drawing goes to the shared
' graphics `pg` using the shared pens `npen` and `pen2b` and the fonts `fnt1` and `fntcc`. The
' scaled length is returned whether or not anything is drawn.
Partial Public Class Form41
    Inherits Form

    ''' <summary>
    ''' Measures and optionally draws the segment from (ax, ay) to (bx, by): syurui = 1 bows it to
    ''' one side and any other value to the opposite side, modori picks the label mode, and write =
    ''' False only computes the result. The return is keta1 / bai rounded to Integer, so a bai of
    ''' zero gives a non-finite quotient and the Integer conversion throws.
    ''' </summary>
    Function GSenatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim rad As Single
        Dim rad1 As Single
        Dim rad2 As Single

        Dim sign As String
        Dim sign1 As String
        Dim sign2 As String
        Dim xx As Integer
        Dim yy As Integer

        Dim xc1 As Integer
        Dim xc2 As Integer
        Dim xc3 As Integer
        Dim yc1 As Integer
        Dim yc2 As Integer
        Dim yc3 As Integer

        Dim xs1 As Integer
        Dim ys1 As Integer
        Dim xs2 As Integer
        Dim ys2 As Integer

        Dim xxt As Integer
        Dim yyt As Integer
        Dim xxb As Integer
        Dim yyb As Integer
        Dim xxb1 As Integer
        Dim yyb1 As Integer

        Dim yohaku As Integer

        Dim dsu As Integer
        Dim seisuu As Integer
        Dim hasu As Integer

        Dim sw3 As String
        Dim sw2 As Integer
        Dim swww As Integer
        Dim xxxx As Integer
        Dim xxx As Integer
        Dim ruto As Integer

        Dim hen1 As Integer

        Dim keta As Integer

        Dim keta1 As Integer

        Dim xxa As Integer
        Dim yya As Integer
        Dim hen1c As Integer
        Dim hen2c As Integer
        Dim hen3c As Integer
        Dim ruto1 As Integer
        Dim juji As Integer
        Dim bunsi As String
        Dim zure As Integer
        Dim hosei As Integer

        'グラフ用紙中心部
        xxa = (ax + bx) / 2
        yya = (ay + by) / 2

        ' Setting the dash pattern here changes the shared pen for every later user of `npen`, not
        ' only for this curve.
        npen.DashPattern = New Single() {4, 4, 4, 4}

        '傾き
        rad = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI

        '矢印の長さhen1c,hen2c,hen3c
        keta1 = Math.Sqrt(Math.Pow((ax - bx), 2) + Math.Pow((ay - by), 2))
        ' keta1 is the Euclidean length rounded to Integer, and the three distances are rounded
        ' sevenths of it, e.g. keta1 = 140 gives 20, 40 and 60.
        hen1c = keta1 / 7
        hen2c = keta1 * 2 / 7
        hen3c = keta1 * 3 / 7

        ' The angular offset shrinks as the segment grows, so the bow stays roughly the same
        ' absolute size: keta1 = 80 gives 45 degrees, and keta1 = 160 gives about 26.6 degrees.
        rad1 = Math.Abs(Math.Atan2(80, keta1) * 180 / Math.PI)

        ' rad2 is always larger than rad1 for the same length, so the points built from it sit
        ' farther off the line than the curve and serve only to place the label.
        rad2 = Math.Abs(Math.Atan2(110, keta1) * 180 / Math.PI)

        '矢印の座標計算
        If syurui = 1 Then

            ' From the A end, the points step out to 1/7, 2/7 and 3/7 of the length, with the
            ' angle multiplier falling from 1.5 to 1.0, so the bow rises steeply near A and then
            ' flattens.
            xc1 = ax + hen1c * Math.Cos((rad + rad1 * 1.5) / 180 * Math.PI)
            yc1 = ay + hen1c * Math.Sin((rad + rad1 * 1.5) / 180 * Math.PI)
            xc2 = ax + hen2c * Math.Cos((rad + rad1 * 1.2) / 180 * Math.PI)
            yc2 = ay + hen2c * Math.Sin((rad + rad1 * 1.2) / 180 * Math.PI)
            xc3 = ax + hen3c * Math.Cos((rad + rad1 * 1) / 180 * Math.PI)
            yc3 = ay + hen3c * Math.Sin((rad + rad1 * 1) / 180 * Math.PI)

            ' Angles of 180 + rad point from B back toward A, and subtracting the offset puts
            ' these points on the same side as the A-side ones, giving a symmetric bow.
            xxt = bx + hen3c * Math.Cos((180 + rad - rad1 * 1) / 180 * Math.PI)
            yyt = by + hen3c * Math.Sin((180 + rad - rad1 * 1) / 180 * Math.PI)
            xxb = bx + hen2c * Math.Cos((180 + rad - rad1 * 1.2) / 180 * Math.PI)
            yyb = by + hen2c * Math.Sin((180 + rad - rad1 * 1.2) / 180 * Math.PI)
            xs1 = bx + hen1c * Math.Cos((180 + rad - rad1 * 1.5) / 180 * Math.PI)
            ys1 = by + hen1c * Math.Sin((180 + rad - rad1 * 1.5) / 180 * Math.PI)


            ' These two points are not part of the curve: their midpoint becomes the label anchor.
            xs2 = ax + hen3c * Math.Cos((rad + rad2 * 1) / 180 * Math.PI)
            ys2 = ay + hen3c * Math.Sin((rad + rad2 * 1) / 180 * Math.PI)

            xxb1 = bx + hen3c * Math.Cos((180 + rad - rad2 * 1) / 180 * Math.PI)
            yyb1 = by + hen3c * Math.Sin((180 + rad - rad2 * 1) / 180 * Math.PI)
        Else
            ' Every offset sign is flipped relative to the branch above, mirroring the bow to the
            ' other side of the segment.
            xc1 = ax + hen1c * Math.Cos((rad - rad1 * 1.5) / 180 * Math.PI)
            yc1 = ay + hen1c * Math.Sin((rad - rad1 * 1.5) / 180 * Math.PI)

            xc2 = ax + hen2c * Math.Cos((rad - rad1 * 1.2) / 180 * Math.PI)
            yc2 = ay + hen2c * Math.Sin((rad - rad1 * 1.2) / 180 * Math.PI)
            xc3 = ax + hen3c * Math.Cos((rad - rad1 * 1) / 180 * Math.PI)
            yc3 = ay + hen3c * Math.Sin((rad - rad1 * 1) / 180 * Math.PI)
            xxt = bx + hen3c * Math.Cos((180 + rad + rad1 * 1) / 180 * Math.PI)
            yyt = by + hen3c * Math.Sin((180 + rad + rad1 * 1) / 180 * Math.PI)
            xxb = bx + hen2c * Math.Cos((180 + rad + rad1 * 1.2) / 180 * Math.PI)
            yyb = by + hen2c * Math.Sin((180 + rad + rad1 * 1.2) / 180 * Math.PI)
            xs1 = bx + hen1c * Math.Cos((180 + rad + rad1 * 1.5) / 180 * Math.PI)
            ys1 = by + hen1c * Math.Sin((180 + rad + rad1 * 1.5) / 180 * Math.PI)


            xs2 = ax + hen3c * Math.Cos((rad - rad2 * 1) / 180 * Math.PI)
            ys2 = ay + hen3c * Math.Sin((rad - rad2 * 1) / 180 * Math.PI)
            xxb1 = bx + hen3c * Math.Cos((180 + rad + rad2 * 1) / 180 * Math.PI)
            yyb1 = by + hen3c * Math.Sin((180 + rad + rad2 * 1) / 180 * Math.PI)
        End If

        xx = (xs2 + xxb1) / 2
        yy = (ys2 + yyb1) / 2
        ' If the anchor falls within about 31.6 px of the segment midpoint, only its horizontal
        ' offset is stretched by 1.8, e.g. an offset of (20, 20) gives 800 < 1000, so xx becomes
        ' xxa + 36.
        If (xx - xxa) ^ 2 + (yy - yya) ^ 2 < 1000 Then
            xx = (xx - xxa) * 1.8 + xxa
        End If

        If syurui = 1 Then
            xx = xx - 10

        Else
            xx = xx + 10

        End If

        sign = ""

        ' Modes 0 and 2 write sh, and modes 1 and 3 write the rounded scaled length; any other
        ' value writes nothing and returns 0, but the curve is still drawn.
        Select Case modori
            Case 0
                sign1 = sh
                If sen = True Then sign = "cm"
                sign2 = sign1 & sign
                ' ruto is half the estimated label width at 15 px per character, used to centre
                ' the text on xx, e.g. "12cm" gives 4 * 15 / 2 = 30.
                ruto = sign2.Length / 2 * 15
                If write = True Then


                    ' The string range test selects text from "a" up to just below "{", which, in
                    ' ordinal order, is text starting with a lowercase Latin letter; such text
                    ' uses `fntcc` and is raised 6 px.
                    If sh >= "a" And sign1 < "{" Then
                        If syurui = 1 Then
                            xx = xx + 20
                        Else
                            xx = xx - 20
                        End If
                        pg.DrawString(sign1, fntcc, Brushes.Black, xx - ruto, yy - 18)
                        pg.DrawString(sign, fnt1, Brushes.Black, xx - ruto + sign1.Length * 15 + 2, yy - 12)

                    Else
                        ' Other text is drawn one character at a time at 14 px each, so a "√" can
                        ' be given extra room and an overline.
                        sign1 = sh
                        xxxx = xx - ruto
                        ruto1 = 0
                        juji = 0
                        For i As Integer = 1 To sign1.Length
                            ' A root sign advances 19 px, and ruto1 records where the overline
                            ' begins; with several roots, the last one sets the start.
                            If Microsoft.VisualBasic.Left(sign1, 1) = "√" Then
                                pg.DrawString("√", fnt1, Brushes.Black, xxxx, yy - 12)
                                xxxx = xxxx + 14 + 5
                                ruto1 = xxxx
                            Else
                                pg.DrawString(Microsoft.VisualBasic.Left(sign1, 1), fnt1, Brushes.Black, xxxx, yy - 12)
                                xxxx = xxxx + 14
                            End If
                            sign1 = sign1.Substring(1)
                        Next i
                        juji = xxxx + 7
                        If ruto1 <> 0 Then
                            ' The overline runs from just after the last root to 7 px past the
                            ' final character, dropping 1 px across its length.
                            pg.DrawLine(pen2b, ruto1, yy - 12 + 2, juji, yy - 12 + 1)
                        End If
                        pg.DrawString(sign, fnt1, Brushes.Black, xxxx + 5, yy - 12)

                    End If
                End If
                ' Every mode returns the same rounded keta1 / bai, whatever label was drawn.
                GSenatai = keta1 / bai
            Case 1
                ' The label is the length divided by the scale and rounded, e.g. keta1 = 150 with
                ' bai = 10 gives "15", or "15cm" with the unit, and ruto = 30.
                sign1 = Math.Round(keta1 / bai).ToString
                If sen = True Then sign = "cm"
                sign2 = sign1 & sign
                ruto = sign2.Length / 2 * 15
                If write = True Then
                    ' Unlike mode 0, this mode shifts the anchor 20 px outward for every label,
                    ' not only for lowercase text.
                    If syurui = 1 Then
                        xx = xx + 20
                    Else
                        xx = xx - 20

                    End If

                    If sign1 >= "a" And sign1 < "{" Then
                        pg.DrawString(sign1, fntcc, Brushes.Black, xx - ruto, yy - 18)
                        pg.DrawString(sign, fnt1, Brushes.Black, xx - ruto + sign1.Length * 15 + 2, yy - 12)

                    Else
                        pg.DrawString(sign1, fnt1, Brushes.Black, xx - ruto, yy - 12)
                        pg.DrawString(sign, fnt1, Brushes.Black, xx - ruto + sign1.Length * 15, yy - 12)

                    End If
                End If
                GSenatai = keta1 / bai
            Case 2

                sign1 = sh
                If sen = True Then sign = "cm"
                sign2 = sign1 & sign
                ruto = sign2.Length / 2 * 15
                If write = True Then
                    ' A leading "#" selects a stacked fraction written as
                    ' "#numerator/denominator#".
                    If Microsoft.VisualBasic.Left(sign1, 1) = "#" Then



                        sign1 = sh
                        xxxx = xx - ruto

                        ' 作図ライン数作る

                        yohaku = yy - 20 + 11 '分子上から

                        ' 文字切出し
                        sign1 = sign1.Remove(0, 1) + " "

                        ' The text must contain "/" and a later "#"; otherwise IndexOf returns -1,
                        ' and Left with a negative length throws. For example, "#3/4#" gives a
                        ' numerator of "3" and a denominator of "4".
                        sw2 = sign1.IndexOf("/")
                        bunsi = Microsoft.VisualBasic.Left(sign1, sw2)
                        sign1 = sign1.Remove(0, sw2 + 1) + "   　  "
                        sw2 = sign1.IndexOf("#")
                        sw3 = Microsoft.VisualBasic.Left(sign1, sw2)
                        sign1 = sign1.Remove(0, sw2) + "    　 "

                        ' hen1 and keta are never assigned before this point, so they start at 0.
                        ' A zero numerator is drawn alone, and a denominator of "1" draws only the
                        ' numerator.
                        If bunsi = "0" Then
                            pg.DrawString("0", fnt1, Brushes.Black, xxxx + hen1, yohaku)
                            hen1 = hen1 + 15
                            keta = keta + 1

                        ElseIf sw3 = "1" Then
                            pg.DrawString(bunsi, fnt1, Brushes.Black, xxxx + hen1, yohaku)
                            hen1 = hen1 + bunsi.Length * 15
                            keta = keta + bunsi.ToString.Length

                        Else
                            ' A shorter numerator is centred over the denominator at 7 px per
                            ' missing digit; e.g. "1" over "12" gives zure = 7, and a bar from
                            ' xxxx + 5 to xxxx + 38 when hen1 = 0.
                            If bunsi.ToString.Length < sw3.ToString.Length Then
                                zure = (sw3.ToString.Length - bunsi.ToString.Length) * 7
                                pg.DrawString(bunsi.ToString, fnt1, Brushes.Black, xxxx + hen1 + 5 + zure, yohaku - 13)
                                pg.DrawString(sw3.ToString, fnt1, Brushes.Black, xxxx + hen1 + 5, 23 + yohaku - 12)

                                swww = sw3.ToString.Length * 13 + 5
                                pg.DrawLine(pen2b, xxxx + hen1 + 5, 25 + yohaku - 12, xxxx + hen1 + swww + 7, 25 + yohaku - 12)

                                keta = keta + sw3.ToString.Length + 1

                            Else
                                ' With an equal or longer numerator, the bar is sized from the
                                ' numerator, and the denominator is shifted right by zure to
                                ' centre it underneath.
                                zure = (bunsi.ToString.Length - sw3.ToString.Length) * 7

                                xxx = xxxx + hen1 + 5
                                hosei = 0
                                seisuu = 0
                                dsu = 0
                                hasu = 0
                                For o = 0 To bunsi.Length - 1

                                    ' A root in the numerator starts an overline 3 px into the
                                    ' next glyph, widens the bar by 6 px (hosei) and shifts the
                                    ' denominator by 2 px (hasu).
                                    If bunsi.Substring(o, 1) = "√" Then
                                        pg.DrawString("√", fnt1, Brushes.Black, xxx, yohaku - 12)
                                        seisuu = xxx + 15 + 5
                                        xxx = xxx + 15 + 2
                                        hosei = 6
                                        hasu = 2

                                    Else
                                        pg.DrawString(bunsi.Substring(o, 1), fnt1, Brushes.Black, xxx, yohaku - 13)
                                        xxx = xxx + 14
                                    End If

                                Next
                                ' The overline is drawn only when a root was seen, running to 5 px
                                ' past the last numerator character.
                                If hosei = 6 Then
                                    dsu = xxx + 5
                                    pg.DrawLine(pen2b, seisuu, yohaku - 10, dsu, yohaku - 10)
                                End If

                                pg.DrawString(sw3.ToString, fnt1, Brushes.Black, xxxx + hen1 + 5 + zure + hasu, 23 + yohaku - 12)

                                swww = bunsi.ToString.Length * 13 + 5
                                pg.DrawLine(pen2b, xxxx + hen1 + 5, 25 + yohaku - 12, xxxx + hen1 + swww + 7 + hosei, 25 + yohaku - 12)
                            End If
                        End If
                        If sen = True Then
                            ' The unit sits 5 px beyond the bar's right end as computed from swww
                            ' and hosei, on the normal text line rather than the fraction lines.
                            pg.DrawString(sign, fnt1, Brushes.Black, xxxx + hen1 + swww + 7 + hosei + 5, yy - 12)
                        End If

                    Else
                        ' In mode 2, lowercase text is shifted 20 px outward and then 10 px back,
                        ' a net 10 px. The character-by-character branch below matches mode 0,
                        ' except that the unit is drawn only when sen is set.
                        If sh >= "a" And sign1 < "{" Then
                            If syurui = 1 Then
                                xx = xx + 20 - 10
                            Else
                                xx = xx - 20 + 10
                            End If
                            pg.DrawString(sign1, fntcc, Brushes.Black, xx - ruto, yy - 18)
                            pg.DrawString(sign, fnt1, Brushes.Black, xx - ruto + sign1.Length * 15 + 2, yy - 12)

                        Else
                            sign1 = sh
                            xxxx = xx - ruto
                            ruto1 = 0
                            juji = 0
                            For i As Integer = 1 To sign1.Length
                                If Microsoft.VisualBasic.Left(sign1, 1) = "√" Then
                                    pg.DrawString("√", fnt1, Brushes.Black, xxxx, yy - 12)
                                    xxxx = xxxx + 14 + 5
                                    ruto1 = xxxx
                                Else
                                    pg.DrawString(Microsoft.VisualBasic.Left(sign1, 1), fnt1, Brushes.Black, xxxx, yy - 12)
                                    xxxx = xxxx + 14
                                End If
                                sign1 = sign1.Substring(1)
                            Next i
                            juji = xxxx + 7
                            If ruto1 <> 0 Then
                                pg.DrawLine(pen2b, ruto1, yy - 12 + 2, juji, yy - 12 + 1)
                            End If
                            If sen = True Then
                                pg.DrawString(sign, fnt1, Brushes.Black, xxxx + 5, yy - 12)

                            End If
                        End If
                    End If
                End If
                GSenatai = keta1 / bai
            Case 3
                ' Mode 3 is mode 1 without the 20 px outward shift, so the number stays on the
                ' computed anchor.
                sign1 = Math.Round(keta1 / bai).ToString
                If sen = True Then sign = "cm"
                sign2 = sign1 & sign


                ruto = sign2.Length / 2 * 15
                If write = True Then
                    If sign1 >= "a" And sign1 < "{" Then
                        pg.DrawString(sign1, fntcc, Brushes.Black, xx - ruto, yy - 18)
                        pg.DrawString(sign, fnt1, Brushes.Black, xx - ruto + sign1.Length * 15 + 2, yy - 12)

                    Else
                        pg.DrawString(sign1, fnt1, Brushes.Black, xx - ruto, yy - 12)
                        pg.DrawString(sign, fnt1, Brushes.Black, xx - ruto + sign1.Length * 15, yy - 12)

                    End If
                End If
                GSenatai = keta1 / bai
        End Select
        ' The curve is drawn after the label, through A, the three A-side points, the three B-side
        ' points and B. The low tension of 0.2 keeps the spline close to straight segments between
        ' these points.
        If write = True Then
            Dim p1 As New Point(ax, ay)
            Dim p2 As New Point(xc1, yc1)
            Dim p3 As New Point(xc2, yc2)
            Dim p4 As New Point(xc3, yc3)
            Dim p21 As New Point(xxt, yyt)
            Dim p22 As New Point(xxb, yyb)
            Dim p23 As New Point(xs1, ys1)
            Dim p24 As New Point(bx, by)
            Dim points() As Point = {p1, p2, p3, p4, p21, p22, p23, p24}
            pg.DrawCurve(npen, points, 0.2)
        End If
    End Function
End Class
