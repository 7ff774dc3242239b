' Draws a dashed, bowed curve between two points and writes a dimension-style label beside its
' middle, returning the distance between the points divided by a scale. The method first works out
' the segment's angle and length. It then places six offset points at one, two and three sevenths
' of the length from each end, plus a label anchor, all turned to one side chosen by syurui. A
' Select on modori picks the label text (caller text, fraction markup, or the rounded scaled
' length), each optionally followed by "cm". Text and curve are drawn only when write is True, but
' the return value is computed either way, so a call with write False serves as a pure
' measurement.
Partial Public Class Form71
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns s / bai converted to Integer with banker's rounding, so endpoints 140 px apart with
    ''' bai 20 give 7. A modori outside 0 to 3 draws no label and returns 0. bai must be nonzero:
    ''' zero makes the quotient non-finite, and the Integer conversion then throws
    ''' OverflowException. The method also sets npen's dash pattern, which stays set on that pen
    ''' object after the call.
    ''' </summary>
    Public Function GSenatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer _
                             , sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim kaku1 As Single
        Dim kaku2 As Single
        Dim kaku3 As Single
        Dim senr As String
        Dim hyouji As String
        Dim k1 As String
        Dim sukima As Integer
        Dim x1 As Integer
        Dim x2 As Integer
        Dim x3 As Integer
        Dim y1 As Integer
        Dim y2 As Integer
        Dim y3 As Integer
        Dim x4 As Integer
        Dim x5 As Integer
        Dim x6 As Integer
        Dim y4 As Integer
        Dim y5 As Integer
        Dim y6 As Integer
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim pos3 As Integer
        Dim pos4 As Integer
        Dim pos5 As Integer
        Dim hup5 As Integer
        Dim hantei As Integer
        Dim i As Integer
        Dim ans As Integer
        Dim c As Integer
        Dim d As Integer
        Dim ao As Integer

        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer

        Dim zx As Integer
        Dim zy As Integer
        Dim bn As Integer
        Dim bn2 As Integer
        Dim s As Integer
        Dim l1 As Integer
        Dim ch1 As Integer
        Dim kf As Integer
        Dim tx As Integer
        Dim fx As Integer

        Dim xc As Integer
        Dim yc As Integer

        ' Chord midpoint, used only to test whether the label anchor lands too close to the centre
        ' of the line.
        xc = CInt((ax + bx) / 2)
        yc = CInt((ay + by) / 2)

        npen.DashPattern = {4, 4, 4, 4}
        ' kaku1 is the direction from A to B in degrees; each angle below is turned back into
        ' radians by /180*PI.
        kaku1 = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI

        ' s is the chord length rounded to an Integer. c, ao and d are one, two and three sevenths
        ' of it, also rounded, so s=140 gives 20, 40 and 60.
        s = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        c = s / 7
        ao = s * 2 / 7
        d = s * 3 / 7
        ' kaku2 and kaku3 are the angles whose tangents are 80/s and 110/s, so the sideways offset
        ' of the bow and the label stays bounded on long lines instead of growing with s. For
        ' s=140 they are about 29.7 and 38.2 degrees.
        kaku2 = Math.Abs(Math.Atan2(100 * 0.8, s) * 180 / Math.PI)
        kaku3 = Math.Abs(Math.Atan2(110, s) * 180 / Math.PI)

        ' Points from A are turned off the chord by +kaku2 scaled by 1.5, 1.2 and 1 at radii c, ao
        ' and d. Points from B use the mirrored angle 180 + kaku1 - kaku2, so both halves bow to
        ' the same side. For s=140 the sideways offsets are about 14, 23 and 30 px, peaking at the
        ' middle. Any syurui other than 1 takes the Else branch and bows the opposite way.
        If syurui = 1 Then
            x1 = ax + c * Math.Cos((kaku1 + kaku2 * 1.5) / 180 * Math.PI)
            y1 = ay + c * Math.Sin((kaku1 + kaku2 * 1.5) / 180 * Math.PI)

            x2 = ax + ao * Math.Cos((kaku1 + kaku2 * 1.2) / 180 * Math.PI)
            y2 = ay + ao * Math.Sin((kaku1 + kaku2 * 1.2) / 180 * Math.PI)
            x3 = ax + d * Math.Cos((kaku1 + kaku2 * 1) / 180 * Math.PI)
            y3 = ay + d * Math.Sin((kaku1 + kaku2 * 1) / 180 * Math.PI)
            x4 = bx + d * Math.Cos((180 + kaku1 - kaku2 * 1) / 180 * Math.PI)
            y4 = by + d * Math.Sin((180 + kaku1 - kaku2 * 1) / 180 * Math.PI)
            x5 = bx + ao * Math.Cos((180 + kaku1 - kaku2 * 1.2) / 180 * Math.PI)
            y5 = by + ao * Math.Sin((180 + kaku1 - kaku2 * 1.2) / 180 * Math.PI)
            x6 = bx + c * Math.Cos((180 + kaku1 - kaku2 * 1.5) / 180 * Math.PI)
            y6 = by + c * Math.Sin((180 + kaku1 - kaku2 * 1.5) / 180 * Math.PI)
            ' These are points d from each end, turned by kaku3, which is wider than kaku2, so
            ' their average gives a label anchor just outside the bow.
            pos1 = ax + d * Math.Cos((kaku1 + kaku3) / 180 * Math.PI)
            pos2 = ay + d * Math.Sin((kaku1 + kaku3) / 180 * Math.PI)
            pos3 = bx + d * Math.Cos((180 + kaku1 - kaku3) / 180 * Math.PI)
            pos4 = by + d * Math.Sin((180 + kaku1 - kaku3) / 180 * Math.PI)
        Else
            x1 = ax + c * Math.Cos((kaku1 - kaku2 * 1.5) / 180 * Math.PI)
            y1 = ay + c * Math.Sin((kaku1 - kaku2 * 1.5) / 180 * Math.PI)

            x2 = ax + ao * Math.Cos((kaku1 - kaku2 * 1.2) / 180 * Math.PI)
            y2 = ay + ao * Math.Sin((kaku1 - kaku2 * 1.2) / 180 * Math.PI)
            x3 = ax + d * Math.Cos((kaku1 - kaku2 * 1) / 180 * Math.PI)
            y3 = ay + d * Math.Sin((kaku1 - kaku2 * 1) / 180 * Math.PI)
            x4 = bx + d * Math.Cos((180 + kaku1 + kaku2 * 1) / 180 * Math.PI)
            y4 = by + d * Math.Sin((180 + kaku1 + kaku2 * 1) / 180 * Math.PI)
            x5 = bx + ao * Math.Cos((180 + kaku1 + kaku2 * 1.2) / 180 * Math.PI)
            y5 = by + ao * Math.Sin((180 + kaku1 + kaku2 * 1.2) / 180 * Math.PI)
            x6 = bx + c * Math.Cos((180 + kaku1 + kaku2 * 1.5) / 180 * Math.PI)
            y6 = by + c * Math.Sin((180 + kaku1 + kaku2 * 1.5) / 180 * Math.PI)
            pos1 = ax + d * Math.Cos((kaku1 - kaku3) / 180 * Math.PI)
            pos2 = ay + d * Math.Sin((kaku1 - kaku3) / 180 * Math.PI)
            pos3 = bx + d * Math.Cos((180 + kaku1 + kaku3) / 180 * Math.PI)
            pos4 = by + d * Math.Sin((180 + kaku1 + kaku3) / 180 * Math.PI)
        End If

        ' Worked case: A=(0,0) and B=(140,0) with syurui 1 give pos1,pos2 = 47,37 and pos3,pos4 =
        ' 93,37, so the anchor is (70,37).
        pos5 = (pos1 + pos3) / 2
        hup5 = (pos2 + pos4) / 2

        ' If the anchor lies within about 31.6 px (the square root of 1000) of the chord midpoint,
        ' only its horizontal distance from the midpoint is stretched by 1.8. In the worked case
        ' 37 squared is 1369, so nothing changes.
        If (pos5 - xc) ^ 2 + (hup5 - yc) ^ 2 < 1000 Then
            pos5 = (pos5 - xc) * 1.8 + xc
        End If

        ' Moves the anchor 10 px horizontally, right for syurui 1 and left otherwise; the modes
        ' below add their own shifts on top.
        If syurui = 1 Then
            pos5 = pos5 - 10
        Else
            pos5 = pos5 + 10

        End If

        senr = ""
        Select Case modori
            Case 0

                hyouji = sh
                If sen = True Then
                    senr = "cm"
                End If

                k1 = hyouji & senr

                ' sukima is half the label's estimated width at 15 px per character and centres
                ' the label on the anchor. For example, "7cm" has 3 characters, giving 22.5, which
                ' rounds to even as 22.
                sukima = (k1.Length / 2) * 15
                If write = True Then
                    ' Text sorting from "a" up to "{", the character after "z" in code order, is
                    ' drawn with fntcc, 6 px higher than fnt1 text. It also gets an extra 20 px
                    ' shift in the syurui direction.
                    If sh >= "a" And hyouji < "{" Then
                        If syurui = 1 Then
                            pos5 = pos5 + 20
                        Else
                            pos5 = pos5 - 20
                        End If

                        pg.DrawString(hyouji, fntcc, System.Drawing.Brushes.Black, CSng(pos5 - sukima), CSng(hup5 - 18))
                        pg.DrawString(senr, fnt1, System.Drawing.Brushes.Black, CSng(pos5 - sukima + (hyouji.Length) * 15 + 2), CSng(hup5 - 12))

                    Else
                        ' Other text is drawn one character at a time at 14 px spacing. Each "√"
                        ' takes 19 px and records in hantei where its radicand starts. An empty sh
                        ' draws nothing here.
                        hyouji = sh
                        tx = pos5 - sukima
                        hantei = 0
                        ch1 = 0
                        For i = 1 To hyouji.Length
                            ' Strings.Left reads the current first character and the Substring
                            ' below drops it, so the loop walks the text from front to back.
                            If Strings.Left(hyouji, 1) = "√" Then
                                pg.DrawString("√", fnt1, System.Drawing.Brushes.Black, CSng(tx), CSng(hup5 - 12))
                                tx = tx + 14 + 5
                                hantei = tx
                            Else
                                pg.DrawString(Strings.Left(hyouji, 1), fnt1, System.Drawing.Brushes.Black, CSng(tx), CSng(hup5 - 12))
                                tx = tx + 14
                            End If
                            hyouji = hyouji.Substring(1)
                        Next
                        ' When a "√" occurred, a bar runs over the radicand, from just after the
                        ' last "√" to 7 px past the position after the final character.
                        ch1 = tx + 7
                        If hantei <> 0 Then
                            pg.DrawLine(pen2b, hantei, CInt(hup5 - 12 + 2), ch1, hup5 - 12 + 1)

                        End If
                        ' The suffix follows the text 5 px later; when sen is False, senr is empty
                        ' and nothing visible is drawn.
                        pg.DrawString(senr, fnt1, System.Drawing.Brushes.Black, CSng(tx + 5), CSng(hup5 - 12))
                    End If
                End If
                ans = s / bai

            Case 1
                ' Math.Round uses banker's rounding, so 6.5 becomes "6" while 7.5 becomes "8". For
                ' finite values the string holds only digits and perhaps a minus sign, so the
                ' lowercase test below never picks it.
                hyouji = Math.Round(s / bai).ToString
                If sen = True Then
                    senr = "cm"
                End If
                k1 = hyouji & senr

                sukima = (k1.Length / 2) * 15
                If write = True Then

                    ' Unlike modori 0, this mode applies the 20 px shift to every label.
                    If syurui = 1 Then
                        pos5 = pos5 + 20
                    Else
                        pos5 = pos5 - 20
                    End If
                    If hyouji >= "a" And hyouji < "{" Then

                        pg.DrawString(hyouji, fntcc, System.Drawing.Brushes.Black, CSng(pos5 - sukima), CSng(hup5 - 18))
                        pg.DrawString(senr, fnt1, System.Drawing.Brushes.Black, CSng(pos5 - sukima + (hyouji.Length) * 15 + 2), CSng(hup5 - 12))
                    Else
                        pg.DrawString(hyouji, fnt1, System.Drawing.Brushes.Black, CSng(pos5 - sukima), CSng(hup5 - 12))
                        ' The "cm" suffix starts 15 px per digit after the left edge of the
                        ' number.
                        pg.DrawString(senr, fnt1, System.Drawing.Brushes.Black, CSng(pos5 - sukima + (hyouji.Length) * 15), CSng(hup5 - 12))

                    End If

                End If

                ans = s / bai
            Case 2


                hyouji = sh
                If sen = True Then
                    senr = "cm"
                End If
                k1 = hyouji & senr

                sukima = (k1.Length / 2) * 15
                If write = True Then
                    ' Text that begins with "#" is fraction markup of the form
                    ' "#numerator/denominator#". Both the "/" and a second "#" are required: a
                    ' missing one makes IndexOf return -1, and Strings.Left then throws. Anything
                    ' after the second "#" is not drawn.
                    If Strings.Left(hyouji, 1) = "#" Then
                        hyouji = sh
                        ' zx and zy are the fraction's reference corner, and bn is a running
                        ' horizontal offset from zx.
                        zx = pos5 - sukima
                        zy = hup5 - 20 + 11
                        bn = 0
                        bn2 = 0
                        ' Worked case "#3/4#": after the strip the text is "3/4# ", so hb becomes
                        ' "3", and the text after the "/" yields br "4". The appended spaces only
                        ' pad the remainder and never reach hb or br.
                        hyouji = hyouji.Remove(0, 1) & " "
                        l = hyouji.IndexOf("/")
                        Dim hb As String = Strings.Left(hyouji, l)
                        hyouji = hyouji.Remove(0, l + 1) & "   " & "　" & "  "
                        l = hyouji.IndexOf("#")
                        Dim br As String = Strings.Left(hyouji, l)
                        hyouji = hyouji.Remove(0, l) & "    " & "　" & " "
                        ' A numerator of "0" is written as a lone 0, and a denominator of "1"
                        ' writes the numerator as a whole number; neither case draws a fraction
                        ' bar.
                        If hb = "0" Then
                            pg.DrawString("0", fnt1, System.Drawing.Brushes.Black, CSng(zx + bn), CSng(zy))
                            bn = bn + 15
                            bn2 = bn2 + 1
                        Else
                            If br = "1" Then
                                pg.DrawString(hb, fnt1, System.Drawing.Brushes.Black, CSng(zx + bn), CSng(zy))
                                bn = bn + (hb.Length) * 15
                                bn2 = bn2 + hb.ToString.Length
                            Else
                                ' When the numerator is shorter than the denominator, it moves
                                ' right 7 px per missing character to centre it over the
                                ' denominator, which sits 24 px lower. The bar is 13 px per
                                ' denominator character plus 7.
                                If hb.ToString.Length < br.ToString.Length Then
                                    kf = (br.ToString.Length - hb.ToString.Length) * 7
                                    pg.DrawString(hb.ToString, fnt1, System.Drawing.Brushes.Black, CSng(zx + bn + 5 + kf), CSng(zy - 13))
                                    pg.DrawString(br.ToString, fnt1, System.Drawing.Brushes.Black, CSng(zx + bn + 5), CSng(23 + zy - 12))

                                    l1 = br.ToString.Length * 13 + 5
                                    pg.DrawLine(pen2b, zx + bn + 5, 25 + zy - 12, zx + bn + l1 + 7, 25 + zy - 12)
                                    bn2 = bn2 + br.ToString.Length + 1
                                Else

                                    ' Otherwise the denominator is centred under the numerator.
                                    ' The numerator is drawn per character so that a "√" can take
                                    ' 17 px and start an overbar; hantei 6 then widens the
                                    ' fraction bar by 6 px, and k moves the denominator 2 px. For
                                    ' "#3/4#", kf is 0 and the bar spans 20 px, from zx+5 to
                                    ' zx+25.
                                    kf = (hb.ToString.Length - br.ToString.Length) * 7
                                    fx = zx + bn + 5
                                    hantei = 0
                                    ch1 = 0
                                    j = 0
                                    k = 0
                                    For m = 0 To hb.Length - 1
                                        If hb.Substring(m, 1) = "√" Then
                                            pg.DrawString("√", fnt1, System.Drawing.Brushes.Black, CSng(fx), CSng(zy - 12))
                                            ch1 = fx + 15 + 5
                                            fx = fx + 15 + 2
                                            hantei = 6
                                            k = 2
                                        Else
                                            pg.DrawString(hb.Substring(m, 1), fnt1, System.Drawing.Brushes.Black, CSng(fx), CSng(zy - 13))
                                            fx = fx + 14
                                        End If
                                    Next
                                    ' The radicand overbar starts 20 px after the left edge of the
                                    ' last "√" and ends 5 px past the final character position, 3
                                    ' px below the numerator's top.
                                    If hantei = 6 Then
                                        j = fx + 5
                                        pg.DrawLine(pen2b, ch1, zy - 10, j, zy - 10)
                                    End If
                                    pg.DrawString(br.ToString, fnt1, System.Drawing.Brushes.Black, CSng(zx + bn + 5 + kf + k), CSng(23 + zy - 12))

                                    l1 = hb.ToString.Length * 13 + 5
                                    pg.DrawLine(pen2b, zx + bn + 5, 25 + zy - 12, zx + bn + l1 + 7 + hantei, 25 + zy - 12)

                                End If
                            End If

                        End If

                        ' The suffix goes 5 px past the end of the fraction bar. In the "0" and
                        ' "1" branches, l1 and hantei keep their initial 0, so the suffix lands 12
                        ' px after bn.
                        If sen = True Then
                            pg.DrawString(senr, fnt1, System.Drawing.Brushes.Black, CSng(zx + bn + l1 + 7 + hantei + 5), CSng(hup5 - 12))
                        End If

                    Else

                        ' This repeats the modori 0 layout, except that the lowercase shift nets
                        ' 10 px and the suffix is drawn only when sen is True.
                        If sh >= "a" And hyouji < "{" Then
                            If syurui = 1 Then
                                pos5 = pos5 + 20 - 10
                            Else
                                pos5 = pos5 - 20 + 10
                            End If
                            pg.DrawString(hyouji, fntcc, System.Drawing.Brushes.Black, CSng(pos5 - sukima), CSng(hup5 - 18))
                            pg.DrawString(senr, fnt1, System.Drawing.Brushes.Black, CSng(pos5 - sukima + (hyouji.Length) * 15 + 2), CSng(hup5 - 12))

                        Else
                            hyouji = sh
                            tx = pos5 - sukima
                            hantei = 0
                            ch1 = 0
                            For i = 1 To hyouji.Length
                                If Strings.Left(hyouji, 1) = "√" Then
                                    pg.DrawString("√", fnt1, System.Drawing.Brushes.Black, CSng(tx), CSng(hup5 - 12))
                                    tx = tx + 14 + 5
                                    hantei = tx
                                Else
                                    pg.DrawString(Strings.Left(hyouji, 1), fnt1, System.Drawing.Brushes.Black, CSng(tx), CSng(hup5 - 12))
                                    tx = tx + 14
                                End If
                                hyouji = hyouji.Substring(1)
                            Next
                            ch1 = tx + 7
                            If hantei <> 0 Then
                                pg.DrawLine(pen2b, hantei, CInt(hup5 - 12 + 2), ch1, hup5 - 12 + 1)
                            End If
                            If sen = True Then
                                pg.DrawString(senr, fnt1, System.Drawing.Brushes.Black, CSng(tx + 5), CSng(hup5 - 12))
                            End If

                        End If

                    End If
                End If

                ans = s / bai
            Case 3

                ' Same as modori 1 but without the 20 px shift, so the number stays centred on the
                ' anchor.
                hyouji = Math.Round(s / bai).ToString
                If sen = True Then
                    senr = "cm"
                End If
                k1 = hyouji & senr

                sukima = (k1.Length / 2) * 15

                If write = True Then
                    If hyouji >= "a" And hyouji < "{" Then
                        pg.DrawString(hyouji, fntcc, System.Drawing.Brushes.Black, CSng(pos5 - sukima), CSng(hup5 - 18))
                        pg.DrawString(senr, fnt1, System.Drawing.Brushes.Black, CSng(pos5 - sukima + (hyouji.Length) * 15 + 2), CSng(hup5 - 12))
                    Else
                        pg.DrawString((hyouji), fnt1, System.Drawing.Brushes.Black, CSng(pos5 - sukima), CSng(hup5 - 12))
                        pg.DrawString(senr, fnt1, System.Drawing.Brushes.Black, CSng(pos5 - sukima + (hyouji.Length) * 15), CSng(hup5 - 12))
                    End If
                End If

                ans = s / bai
        End Select
        ' The curve runs through A, the three bowed points from A, the three from B ordered toward
        ' B, and then B, so the path moves steadily from A to B. Tension 0.2 keeps the spline
        ' close to straight segments between the points, and it is drawn with the dash pattern set
        ' at the start.
        If write = True Then
            Dim p1 As Point = New Point(ax, ay)
            Dim p2 As Point = New Point(x1, y1)
            Dim p3 As Point = New Point(x2, y2)
            Dim p4 As Point = New Point(x3, y3)
            Dim p5a As Point = New Point(x4, y4)
            Dim p6a As Point = New Point(x5, y5)
            Dim p7a As Point = New Point(x6, y6)
            Dim p8 As Point = New Point(bx, by)
            Dim points() As Point = {p1, p2, p3, p4, p5a, p6a, p7a, p8}
            pg.DrawCurve(npen, points, 0.2F)
        End If
        Return ans
    End Function

End Class
