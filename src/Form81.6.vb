' Draws a dashed, bowed dimension curve between two points on the form's shared graphics surface
' pg. It can also draw a label near the curve's middle, and it returns the straight-line distance
' divided by a scale factor. GSenatai first derives the curve's control points and a label anchor
' from the segment's length and direction. It then chooses the label text and layout by mode in a
' Select Case, and draws the curve last. All drawing is gated by write, so a call can compute the
' scaled length without touching pg. It uses the form's npen, pen2b, fnt1, fntcc and pg, and
' leaves npen dashed.
Partial Public Class Form81
    Inherits Form

    ''' <summary>
    ''' Returns moji / bai as Integer for modori 0 to 3 and 0 for any other modori. syurui 1 bows
    ''' the curve to one side of a→b and any other value bows it to the other; sen adds a "cm" unit.
    ''' bai must be non-zero, because the Double quotient of a zero divisor cannot be converted to
    ''' Integer.
    ''' </summary>
    Public Function GSenatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer

        Dim p1_x As Integer, p1_y As Integer, p2_x As Integer, p2_y As Integer, p3_x As Integer, p3_y As Integer
        Dim p4_x As Integer, p4_y As Integer, p5_x As Integer, p5_y As Integer, p6_x As Integer, p6_y As Integer
        Dim p7_x As Integer, p7_y As Integer

        Dim cnt_x As Integer
        Dim cnt_y As Integer

        Dim ey_x As Integer, ey_y As Integer
        Dim ez_x As Integer, ez_y As Integer

        Dim ang As Single
        Dim ang1 As Single, ang2 As Single

        Dim cunit As String
        Dim hs As String, hy As String
        Dim eira As Integer
        Dim ansx As Integer, pkensax As Integer
        Dim keta As Integer
        Dim kei As Integer, sk As Integer, asx As Integer, bx2 As Integer
        Dim moji As Integer, dx As Integer
        Dim mx2 As Integer
        Dim wx As Integer
        Dim i As Integer, p As Integer, m As Integer, c As Integer
        Dim hosei As Integer
        Dim cjogen As Integer
        Dim kankaku As Integer

        ' Integer assignment rounds the Double quotient to even, so (3+0)/2 = 1.5 becomes 2 and
        ' (5+0)/2 = 2.5 also becomes 2. This centre is used only to test how close the label
        ' anchor lies to it.
        cnt_x = (ax + bx) / 2
        cnt_y = (ay + by) / 2

        ' npen is a form-level pen, so the dash pattern set here stays on it after the call
        ' returns.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        ' Direction of a→b in degrees, from -180 to 180.
        ang = Math.Atan2((by - ay), (bx - ax)) * 180 / Math.PI

        ' moji is the segment length rounded to Integer. kankaku, eira and pkensax are 1/7, 2/7
        ' and 3/7 of it, the distances of the control points from each end; for moji = 280 they
        ' are 40, 80 and 120.
        moji = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        kankaku = moji / 7
        eira = moji * 2 / 7
        pkensax = moji * 3 / 7
        ' ang1 and ang2 shrink as the segment grows, so long segments bow less steeply; for moji =
        ' 280, ang1 is about 15.9° and ang2 about 21.4°.
        ang1 = Math.Abs(Math.Atan2(80, moji) * 180 / Math.PI)
        ang2 = Math.Abs(Math.Atan2(110, moji) * 180 / Math.PI)

        ' Control points leave a at ang plus 1.5, 1.2 and 1.0 times ang1, and leave b pointing
        ' back toward a (180 + ang) with mirrored offsets, so the bow is symmetric about the
        ' segment's midpoint. ey and ez use the 3/7 distance but the wider ang2, placing them
        ' beyond the curve.
        If syurui = 1 Then
            p1_x = ax + kankaku * Math.Cos((ang + ang1 * 1.5) / 180 * Math.PI)
            p1_y = ay + kankaku * Math.Sin((ang + ang1 * 1.5) / 180 * Math.PI)
            p2_x = ax + eira * Math.Cos((ang + ang1 * 1.2) / 180 * Math.PI)
            p2_y = ay + eira * Math.Sin((ang + ang1 * 1.2) / 180 * Math.PI)
            p3_x = ax + pkensax * Math.Cos((ang + ang1 * 1) / 180 * Math.PI)
            p3_y = ay + pkensax * Math.Sin((ang + ang1 * 1) / 180 * Math.PI)

            p4_x = bx + pkensax * Math.Cos((180 + ang - ang1 * 1) / 180 * Math.PI)
            p4_y = by + pkensax * Math.Sin((180 + ang - ang1 * 1) / 180 * Math.PI)
            p5_x = bx + eira * Math.Cos((180 + ang - ang1 * 1.2) / 180 * Math.PI)
            p5_y = by + eira * Math.Sin((180 + ang - ang1 * 1.2) / 180 * Math.PI)
            p6_x = bx + kankaku * Math.Cos((180 + ang - ang1 * 1.5) / 180 * Math.PI)
            p6_y = by + kankaku * Math.Sin((180 + ang - ang1 * 1.5) / 180 * Math.PI)

            ey_x = ax + pkensax * Math.Cos((ang + ang2 * 1) / 180 * Math.PI)
            ey_y = ay + pkensax * Math.Sin((ang + ang2 * 1) / 180 * Math.PI)

            ez_x = bx + pkensax * Math.Cos((180 + ang - ang2 * 1) / 180 * Math.PI)
            ez_y = by + pkensax * Math.Sin((180 + ang - ang2 * 1) / 180 * Math.PI)

        Else

            ' The same points with the angular offsets negated, bowing to the opposite side of
            ' a→b.
            p1_x = ax + kankaku * Math.Cos((ang - ang1 * 1.5) / 180 * Math.PI)
            p1_y = ay + kankaku * Math.Sin((ang - ang1 * 1.5) / 180 * Math.PI)
            p2_x = ax + eira * Math.Cos((ang - ang1 * 1.2) / 180 * Math.PI)
            p2_y = ay + eira * Math.Sin((ang - ang1 * 1.2) / 180 * Math.PI)
            p3_x = ax + pkensax * Math.Cos((ang - ang1 * 1) / 180 * Math.PI)
            p3_y = ay + pkensax * Math.Sin((ang - ang1 * 1) / 180 * Math.PI)

            p4_x = bx + pkensax * Math.Cos((180 + ang + ang1 * 1) / 180 * Math.PI)
            p4_y = by + pkensax * Math.Sin((180 + ang + ang1 * 1) / 180 * Math.PI)
            p5_x = bx + eira * Math.Cos((180 + ang + ang1 * 1.2) / 180 * Math.PI)
            p5_y = by + eira * Math.Sin((180 + ang + ang1 * 1.2) / 180 * Math.PI)
            p6_x = bx + kankaku * Math.Cos((180 + ang + ang1 * 1.5) / 180 * Math.PI)
            p6_y = by + kankaku * Math.Sin((180 + ang + ang1 * 1.5) / 180 * Math.PI)

            ey_x = ax + pkensax * Math.Cos((ang - ang2 * 1) / 180 * Math.PI)
            ey_y = ay + pkensax * Math.Sin((ang - ang2 * 1) / 180 * Math.PI)

            ez_x = bx + pkensax * Math.Cos((180 + ang + ang2 * 1) / 180 * Math.PI)
            ez_y = by + pkensax * Math.Sin((180 + ang + ang2 * 1) / 180 * Math.PI)

        End If

        ' p7, the label anchor, lies halfway between ey and ez. If its squared distance from the
        ' centre is under 1000 (about 31.6 px), its x offset from the centre is stretched by 1.8,
        ' pushing it further out horizontally.
        p7_x = (ey_x + ez_x) / 2
        p7_y = (ey_y + ez_y) / 2
        If (p7_x - cnt_x) ^ 2 + (p7_y - cnt_y) ^ 2 < 1000 Then p7_x = (p7_x - cnt_x) * 1.8 + cnt_x
        ' A 10 px horizontal nudge, + for syurui 1 and − otherwise, to which some modes add more.
        If syurui = 1 Then
            p7_x = p7_x - 10
        Else
            p7_x = p7_x + 10
        End If

        ' cunit stays empty unless sen is True. For modori outside 0 to 3, no label is drawn and
        ' cjogen stays 0.
        cunit = ""
        Select Case modori

            ' Mode 0 uses the caller's text sh as the label.
            Case 0

                hs = sh
                If sen = True Then cunit = "cm"
                hy = hs + cunit
                c = hy.Length
                ' kei is half the label width at 15 px per character, unit included, so the label
                ' starts kei left of p7_x. Integer rounding makes 3 characters give 22.5, which
                ' becomes 22.
                kei = c / 2 * 15

                If write = True Then

                    ' With the default binary comparison, this holds for text starting with a
                    ' lowercase a to z, since "{" follows "z". Such labels use fntcc, drawn 6 px
                    ' higher, and move another 20 px in x.
                    If sh >= "a" And hs < "{" Then

                        If syurui = 1 Then
                            p7_x = p7_x + 20
                        Else
                            p7_x = p7_x - 20
                        End If

                        pg.DrawString(hs, fntcc, Brushes.Black, p7_x - kei, p7_y - 18)
                        pg.DrawString(cunit, fnt1, Brushes.Black, p7_x - kei + hs.Length * 15 + 2, p7_y - 12)

                    Else

                        ' Other text is drawn one character at a time in fnt1, advancing 14 px
                        ' each; a "√" adds 5 px and records where its overbar begins. The bar ends
                        ' 7 px past the last character; for "2√3" from S, glyphs sit at S, S+14
                        ' and S+33, and the bar runs from S+33 to S+54.
                        hs = sh
                        sk = p7_x - kei
                        bx2 = 0
                        asx = 0
                        For i = 1 To hs.Length
                            If Microsoft.VisualBasic.Left(hs, 1) = "√" Then
                                pg.DrawString("√", fnt1, Brushes.Black, sk, p7_y - 12)
                                sk = sk + 15 - 1 + 5
                                bx2 = sk
                            Else
                                pg.DrawString(Microsoft.VisualBasic.Left(hs, 1), fnt1, Brushes.Black, sk, p7_y - 12)
                                sk = sk + 15 - 1
                            End If
                            hs = hs.Substring(1)
                        Next
                        asx = sk + 7
                        ' bx2 stays 0 when no √ was seen, so no bar is drawn.
                        If bx2 <> 0 Then pg.DrawLine(pen2b, bx2, p7_y - 12 + 2, asx, p7_y - 12 + 1)
                        pg.DrawString(cunit, fnt1, Brushes.Black, sk + 5, p7_y - 12)
                    End If
                End If

                ' Every mode returns the same scaled length with banker's rounding: 150 / 20 = 7.5
                ' gives 8, and 250 / 100 = 2.5 gives 2.
                cjogen = moji / bai

            ' Mode 1 labels the curve with the scaled length rounded to a whole number, shifted 20
            ' px in x before the letter test.
            Case 1

                hs = Math.Round(moji / bai).ToString
                If sen = True Then cunit = "cm"
                hy = hs + cunit
                c = hy.Length
                kei = c / 2 * 15

                If write = True Then

                    If syurui = 1 Then
                        p7_x = p7_x + 20
                    Else
                        p7_x = p7_x - 20
                    End If

                    ' Numeric text fails this test under binary comparison and takes the fnt1
                    ' branch, with the unit placed hs.Length × 15 px to the right.
                    If hs >= "a" And hs < "{" Then
                        pg.DrawString(hs, fntcc, Brushes.Black, p7_x - kei, p7_y - 18)
                        pg.DrawString(cunit, fnt1, Brushes.Black, p7_x - kei + hs.Length * 15 + 2, p7_y - 12)
                    Else
                        pg.DrawString(hs, fnt1, Brushes.Black, p7_x - kei, p7_y - 12)
                        pg.DrawString(cunit, fnt1, Brushes.Black, p7_x - kei + hs.Length * 15, p7_y - 12)
                    End If
                End If
                cjogen = moji / bai
            ' Mode 2 is like mode 0 but also accepts fractions written "#numerator/denominator#".
            ' Such text needs a "/" and a "#" after it, or Left receives a negative length.
            Case 2

                hs = sh
                If sen = True Then cunit = "cm"
                hy = hs + cunit
                c = hy.Length
                kei = c / 2 * 15
                If write = True Then

                    If Microsoft.VisualBasic.Left(hs, 1) = "#" Then
                        hs = sh
                        ' asx is reused here as a y coordinate, p7_y − 9. ansx is never assigned
                        ' before this point, so it adds 0 to each x below.
                        sk = p7_x - kei
                        asx = p7_y - 20 + 11
                        ' For "#3/4#", dropping the leading "#" leaves "/" at index 1, so bunsi is
                        ' "3". The remainder starts with "4#", so bunbo is "4".
                        hs = hs.Remove(0, 1) + " "
                        bx2 = hs.IndexOf("/")
                        Dim bunsi As String = Microsoft.VisualBasic.Left(hs, bx2)
                        hs = hs.Remove(0, bx2 + 1) + "   　  "
                        bx2 = hs.IndexOf("#")
                        Dim bunbo As String = Microsoft.VisualBasic.Left(hs, bx2)
                        hs = hs.Remove(0, bx2) + "    　 "
                        ' A zero numerator prints "0", and a denominator of "1" prints the
                        ' numerator alone, both without a bar.
                        If bunsi = "0" Then
                            pg.DrawString("0", fnt1, Brushes.Black, sk + ansx, asx)
                            ansx = ansx + 15
                            keta = keta + 1
                        ElseIf bunbo = "1" Then
                            pg.DrawString(bunsi, fnt1, Brushes.Black, sk + ansx, asx)
                            ansx = ansx + bunsi.Length * 15
                            keta = keta + bunsi.ToString.Length
                        Else
                            ' Stacked fraction: numerator at p7_y − 22, denominator at p7_y + 2,
                            ' and a bar at p7_y + 4 from sk + 5 to sk + wx + 7, with wx at 13 px
                            ' per denominator digit plus 5. A shorter numerator moves right 7 px
                            ' per missing digit, so "1/12" shifts it by 7.
                            If bunsi.ToString.Length < bunbo.ToString.Length Then
                                mx2 = (bunbo.ToString.Length - bunsi.ToString.Length) * 7
                                pg.DrawString(bunsi.ToString, fnt1, Brushes.Black, sk + ansx + 5 + mx2, asx - 13)
                                pg.DrawString(bunbo.ToString, fnt1, Brushes.Black, sk + ansx + 5, 23 + asx - 12)
                                wx = (bunbo.ToString.Length * 13) + 5

                                pg.DrawLine(pen2b, sk + ansx + 5, 25 + asx - 12, sk + ansx + wx + 7, 25 + asx - 12)
                                keta = keta + bunbo.ToString.Length + 1
                            Else
                                ' A numerator at least as long as the denominator is drawn per
                                ' character, so a "√" gets an overbar at p7_y − 19. That bar runs
                                ' from 20 px past the root's x to 5 px past the last character. A
                                ' root also sets dx to widen the fraction bar by 6 and hosei to
                                ' move the denominator 2 px right.
                                mx2 = (bunsi.ToString.Length - bunbo.ToString.Length) * 7

                                m = sk + ansx + 5
                                dx = 0
                                p = 0
                                i = 0
                                hosei = 0
                                For c = 0 To bunsi.Length - 1
                                    If bunsi.Substring(c, 1) = "√" Then
                                        pg.DrawString("√", fnt1, Brushes.Black, m, asx - 12)
                                        p = m + 15 + 5
                                        m = m + 15 + 2
                                        dx = 6
                                        hosei = 2
                                    Else
                                        pg.DrawString(bunsi.Substring(c, 1), fnt1, Brushes.Black, m, asx - 13)
                                        m = m + 15 - 1
                                    End If
                                Next
                                If dx = 6 Then
                                    i = m + 5
                                    pg.DrawLine(pen2b, p, asx - 10, i, asx - 10)
                                End If

                                pg.DrawString(bunbo.ToString, fnt1, Brushes.Black, sk + ansx + 5 + mx2 + hosei, 23 + asx - 12)
                                ' Here wx counts numerator characters, any "√" included.
                                wx = (bunsi.ToString.Length * 13) + 5

                                pg.DrawLine(pen2b, sk + ansx + 5, 25 + asx - 12, sk + ansx + wx + 7 + dx, 25 + asx - 12)
                            End If
                        End If

                        ' The unit follows the fraction bar's end; in the "0" and "/1" cases wx
                        ' and dx are still 0, so it lands at sk + 12.
                        If sen = True Then
                            pg.DrawString(cunit, fnt1, Brushes.Black, sk + ansx + wx + 7 + dx + 5, p7_y - 12)
                        End If
                    Else
                        ' Non-fraction text is handled as in mode 0, except that a letter label's
                        ' net extra shift is 10 px instead of 20.
                        If sh >= "a" And hs < "{" Then
                            If syurui = 1 Then
                                p7_x = p7_x + 20 - 10
                            Else
                                p7_x = p7_x - 20 + 10
                            End If
                            pg.DrawString(hs, fntcc, Brushes.Black, p7_x - kei, p7_y - 18)
                            pg.DrawString(cunit, fnt1, Brushes.Black, p7_x - kei + hs.Length * 15 + 2, p7_y - 12)

                        Else
                            hs = sh
                            sk = p7_x - kei
                            bx2 = 0
                            asx = 0
                            For i = 1 To hs.Length
                                If Microsoft.VisualBasic.Left(hs, 1) = "√" Then
                                    pg.DrawString("√", fnt1, Brushes.Black, sk, p7_y - 12)
                                    sk = sk + 15 - 1 + 5
                                    bx2 = sk
                                Else
                                    pg.DrawString(Microsoft.VisualBasic.Left(hs, 1), fnt1, Brushes.Black, sk, p7_y - 12)
                                    sk = sk + 15 - 1
                                End If
                                hs = hs.Substring(1)
                            Next
                            asx = sk + 7
                            If bx2 <> 0 Then pg.DrawLine(pen2b, bx2, p7_y - 12 + 2, asx, p7_y - 12 + 1)
                            If sen = True Then
                                pg.DrawString(cunit, fnt1, Brushes.Black, sk + 5, p7_y - 12)
                            End If
                        End If
                    End If
                End If

                cjogen = moji / bai
            ' Mode 3 draws the same rounded-length label as mode 1 but leaves it at p7 without the
            ' extra 20 px shift.
            Case 3

                hs = Math.Round(moji / bai).ToString
                If sen = True Then cunit = "cm"

                hy = hs + cunit
                c = hy.Length
                kei = c / 2 * 15

                If write = True Then

                    If hs >= "a" And hs < "{" Then
                        pg.DrawString(hs, fntcc, Brushes.Black, p7_x - kei, p7_y - 18)
                        pg.DrawString(cunit, fnt1, Brushes.Black, p7_x - kei + hs.Length * 15 + 2, p7_y - 12)
                    Else
                        pg.DrawString(hs, fnt1, Brushes.Black, p7_x - kei, p7_y - 12)
                        pg.DrawString(cunit, fnt1, Brushes.Black, p7_x - kei + hs.Length * 15, p7_y - 12)
                    End If
                End If
                cjogen = moji / bai

        End Select

        ' The curve is drawn after the label. The points run a, the six control points, then b,
        ' and locals p2 to p7 hold the p1_ to p6_ values, one index apart. DrawCurve with tension
        ' 0.2 fits a cardinal spline through all eight, close to straight between neighbours.
        If write = True Then

            Dim p1 As New Point(ax, ay)               ' 点1
            Dim p2 As New Point(p1_x, p1_y)               ' 点2
            Dim p3 As New Point(p2_x, p2_y)               ' 点3
            Dim p4 As New Point(p3_x, p3_y)               ' 点4
            Dim p5 As New Point(p4_x, p4_y)               ' 点5
            Dim p6 As New Point(p5_x, p5_y)               ' 点6
            Dim p7 As New Point(p6_x, p6_y)               ' 点7
            Dim p8 As New Point(bx, by)               ' 点8

            Dim pArray As Point() = {p1, p2, p3, p4, p5, p6, p7, p8} ' すべての点を配列に入れ込む

            pg.DrawCurve(npen, pArray, 0.2)             ' 曲線を描く
        End If

        Return cjogen


    End Function

End Class
