' Draws a dashed, bowed arc between two points as a dimension mark beside a segment, writes a
' label just past the arc's middle and returns the segment length divided by a scale. GSenatai
' derives all its geometry from the segment's length and direction. It then picks the label text
' by modori: the caller's string, the rounded scaled length, or a "#num/den#" fraction, with "√"
' and an overline handled in some branches. All drawing goes to the form's shared pg surface with
' its fonts and pens, and only when write is True, so a call with write False only measures.
Partial Public Class Form51
    Inherits Form

    ''' <summary>
    ''' (ax,ay) and (bx,by) are the endpoints and bai divides the length. syurui = 1 bows the arc to
    ''' one side and any other value to the other. sen appends "cm" to the label. The result is ob /
    ''' bai converted to Integer, so bai must be nonzero. For a modori outside 0–3 no label is drawn
    ''' and 0 is returned, but the curve is still drawn.
    ''' </summary>
    Function GSenatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim kx, ky As Integer
        ' Assigning a Double to an Integer rounds to the nearest value, with halves going to even,
        ' so (1 + 2) / 2 = 1.5 becomes 2.
        kx = (ax + bx) / 2
        ky = (ay + by) / 2
        ' The dash pattern is set on the shared npen at every call, so npen stays dashed for any
        ' later use elsewhere.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        Dim kaku As Single
        ' This is the direction from a to b in degrees. Screen y grows downward, so a positive
        ' angle turns clockwise on screen.
        kaku = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI

        Dim ob, onaname, onanewari As Integer
        ' For example, with a = (0,0) and b = (140,0), ob = 140, which gives control distances of
        ' 20, 40 and 60 below.
        ob = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)

        onaname = ob / 7
        onanewari = ob * 2 / 7
        Dim onasyuh As Integer = ob * 3 / 7

        Dim henkaku, henkaku2 As Single
        ' The bow angle shrinks as the segment grows, so the bulge stays near 30 px instead of
        ' scaling. At ob = 140, henkaku ≈ 29.7° and henkaku2 ≈ 38.2°. At ob = 280, henkaku ≈
        ' 16.0°, and the third point still sits about 33 px off the line.
        henkaku = Math.Abs(Math.Atan2(80, ob) * 180 / Math.PI)

        henkaku2 = Math.Abs(Math.Atan2(110, ob) * 180 / Math.PI)

        Dim x1, x2, x3, x4, x5, x6, x7, x8 As Integer
        Dim y1, y2, y3, y4, y5, y6, y7, y8 As Integer

        ' Points 1–3 fan out from a at 1/7, 2/7 and 3/7 of the length, turned 1.5, 1.2 and 1.0 ×
        ' henkaku off the segment. Points 4–6 mirror them from b, looking back toward a (180 +
        ' kaku). For a = (0,0), b = (140,0) and syurui = 1, point 3 ≈ (52,30) and point 4 ≈
        ' (88,30).
        If syurui = 1 Then
            x1 = ax + onaname * Math.Cos(((kaku) + (henkaku * 1.5)) / 180 * Math.PI)
            y1 = ay + onaname * Math.Sin(((kaku) + (henkaku * 1.5)) / 180 * Math.PI)
            x2 = ax + onanewari * Math.Cos(((kaku) + (henkaku * 1.2)) / 180 * Math.PI)
            y2 = ay + onanewari * Math.Sin(((kaku) + (henkaku * 1.2)) / 180 * Math.PI)
            x3 = ax + onasyuh * Math.Cos(((kaku) + (henkaku * 1)) / 180 * Math.PI)
            y3 = ay + onasyuh * Math.Sin(((kaku) + (henkaku * 1)) / 180 * Math.PI)
            x4 = bx + onasyuh * Math.Cos(((180 + kaku) - (henkaku * 1)) / 180 * Math.PI)
            y4 = by + onasyuh * Math.Sin(((180 + kaku) - (henkaku * 1)) / 180 * Math.PI)
            x5 = bx + onanewari * Math.Cos(((180 + kaku) - (henkaku * 1.2)) / 180 * Math.PI)
            y5 = by + onanewari * Math.Sin(((180 + kaku) - (henkaku * 1.2)) / 180 * Math.PI)
            x6 = bx + onaname * Math.Cos(((180 + kaku) - (henkaku * 1.5)) / 180 * Math.PI)
            y6 = by + onaname * Math.Sin(((180 + kaku) - (henkaku * 1.5)) / 180 * Math.PI)

            ' Points 7 and 8 use the wider henkaku2, so their midpoint lies beyond the arc's peak.
            ' They only place the label and are not part of the curve. In the 140 px example they
            ' are (47,37) and (93,37), so the anchor is (70,37).
            x7 = ax + onasyuh * Math.Cos(((kaku) + (henkaku2 * 1)) / 180 * Math.PI)
            y7 = ay + onasyuh * Math.Sin(((kaku) + (henkaku2 * 1)) / 180 * Math.PI)
            x8 = bx + onasyuh * Math.Cos(((180 + kaku) - (henkaku2 * 1)) / 180 * Math.PI)
            y8 = by + onasyuh * Math.Sin(((180 + kaku) - (henkaku2 * 1)) / 180 * Math.PI)

        Else
            x1 = ax + onaname * Math.Cos(((kaku) - (henkaku * 1.5)) / 180 * Math.PI)
            y1 = ay + onaname * Math.Sin(((kaku) - (henkaku * 1.5)) / 180 * Math.PI)
            x2 = ax + onanewari * Math.Cos(((kaku) - (henkaku * 1.2)) / 180 * Math.PI)
            y2 = ay + onanewari * Math.Sin(((kaku) - (henkaku * 1.2)) / 180 * Math.PI)
            x3 = ax + onasyuh * Math.Cos(((kaku) - (henkaku * 1)) / 180 * Math.PI)
            y3 = ay + onasyuh * Math.Sin(((kaku) - (henkaku * 1)) / 180 * Math.PI)
            x4 = bx + onasyuh * Math.Cos(((180 + kaku) + (henkaku * 1)) / 180 * Math.PI)
            y4 = by + onasyuh * Math.Sin(((180 + kaku) + (henkaku * 1)) / 180 * Math.PI)
            x5 = bx + onanewari * Math.Cos(((180 + kaku) + (henkaku * 1.2)) / 180 * Math.PI)
            y5 = by + onanewari * Math.Sin(((180 + kaku) + (henkaku * 1.2)) / 180 * Math.PI)
            x6 = bx + onaname * Math.Cos(((180 + kaku) + (henkaku * 1.5)) / 180 * Math.PI)
            y6 = by + onaname * Math.Sin(((180 + kaku) + (henkaku * 1.5)) / 180 * Math.PI)

            x7 = ax + onasyuh * Math.Cos(((kaku) - (henkaku2 * 1)) / 180 * Math.PI)
            y7 = ay + onasyuh * Math.Sin(((kaku) - (henkaku2 * 1)) / 180 * Math.PI)
            x8 = bx + onasyuh * Math.Cos(((180 + kaku) + (henkaku2 * 1)) / 180 * Math.PI)
            y8 = by + onasyuh * Math.Sin(((180 + kaku) + (henkaku2 * 1)) / 180 * Math.PI)

        End If

        Dim syax, syay As Integer
        syax = (x7 + x8) / 2
        syay = (y7 + y8) / 2

        ' When the anchor is within about 31.6 px (squared distance 1000) of the segment midpoint,
        ' only its x offset is stretched by 1.8 and y is left alone. At ob = 60 along the x-axis,
        ' the anchor is (30,23) with squared distance 529, but its x offset is 0, so it stays at
        ' 30.
        If (syax - kx) ^ 2 + (syay - ky) ^ 2 < 1000 Then

            syax = (syax - kx) * 1.8 + kx
        End If

        ' The anchor is nudged 10 px in x, left for syurui = 1 and right otherwise.
        If syurui = 1 Then
            syax = syax - 10
        Else
            syax = syax + 10
        End If

        '結果の出力
        Dim dam As String = ""
        Dim kotae As String
        Dim kotaetanni As String
        Dim sx As Integer
        Dim txtlen As Integer
        ' Case 0 prints sh, case 1 prints the rounded ob / bai, case 2 prints sh and accepts
        ' fraction syntax, and case 3 is case 1 without the extra 20 px shift. Every case returns
        ' ob / bai whether or not write is set.
        Select Case modori
            Case 0
                kotae = sh
                If sen Then dam = "cm"
                kotaetanni = kotae & dam

                ' This is half the label width at 15 px per character, so the text centres on
                ' syax. For "12cm", 4 / 2 * 15 = 30.
                txtlen = kotaetanni.Length / 2 * 15

                If write Then
                    ' Under binary comparison, a string starting with a lowercase ASCII letter
                    ' passes this test, since "{" sorts right after "z". It is drawn in fntcc 6 px
                    ' higher than normal text, with the unit placed 15 px per character plus 2
                    ' after it.
                    If sh >= "a" And kotae < "{" Then

                        If syurui = 1 Then
                            syax = syax + 20
                        Else
                            syax = syax - 20
                        End If
                        pg.DrawString(kotae, fntcc, Brushes.Black, syax - txtlen, syay - 18)
                        pg.DrawString(dam, fnt1, Brushes.Black, syax - txtlen + kotae.Length * 15 + 2, syay - 12)

                    Else
                        kotae = sh
                        sx = syax - txtlen
                        Dim xs As Integer = 0
                        Dim xe As Integer = 0
                        ' The loop bound is fixed on entry, so the loop runs once per original
                        ' character while kotae loses its first character each pass. "√" advances
                        ' 19 px and records in xs where the radicand starts; other characters
                        ' advance 14 px.
                        For i = 1 To kotae.Length
                            If Strings.Left(kotae, 1) = "√" Then
                                pg.DrawString("√", fnt1, Brushes.Black, sx, syay - 12)
                                sx = sx + 14 + 5
                                xs = sx
                            Else
                                pg.DrawString(Strings.Left(kotae, 1), fnt1, Brushes.Black, sx, syay - 12)
                                sx = sx + 14
                            End If
                            kotae = kotae.Substring(1)
                        Next
                        ' The overline runs from the radicand start to 7 px past the last
                        ' character, and only when a root sign set xs.
                        xe = sx + 7
                        If xs <> 0 Then pg.DrawLine(pen2b, xs, syay - 12 + 2, xe, syay - 12 + 1)

                        pg.DrawString(dam, fnt1, Brushes.Black, sx + 5, syay - 12)
                    End If
                End If
                ' The Integer result rounds, so ob = 140 and bai = 20 give 7.
                GSenatai = ob / bai
            Case 1
                ' A string of digits sorts below "a", so under binary comparison the lowercase
                ' test below sends numeric labels to the plain fnt1 branch.
                kotae = Math.Round(ob / bai).ToString
                If sen Then dam = "cm"
                kotaetanni = kotae & dam
                txtlen = kotaetanni.Length / 2 * 15
                If write Then
                    If syurui = 1 Then
                        syax = syax + 20
                    Else
                        syax = syax - 20
                    End If
                    If kotae >= "a" And kotae < "{" Then

                        pg.DrawString(kotae, fntcc, Brushes.Black, syax - txtlen, syay - 18)
                        pg.DrawString(dam, fnt1, Brushes.Black, syax - txtlen + kotae.Length * 15 + 2, syay - 12)
                    Else
                        pg.DrawString(kotae, fnt1, Brushes.Black, syax - txtlen, syay - 12)
                        pg.DrawString(dam, fnt1, Brushes.Black, syax - txtlen + kotae.Length * 15, syay - 12)
                    End If
                End If
                GSenatai = ob / bai
            Case 2
                kotae = sh
                If sen Then dam = "cm"
                kotaetanni = kotae & dam
                txtlen = kotaetanni.Length / 2 * 15
                If write Then
                    ' The expected text is "#numerator/denominator#". If "/" or the closing "#" is
                    ' missing, IndexOf gives -1 and Strings.Left raises an ArgumentException.
                    ' Tracing "#3/4#" gives kotae1 = "3" and kotae2 = "4".
                    If Strings.Left(kotae, 1) = "#" Then

                        kotae = sh
                        sx = syax - txtlen
                        Dim sy = syay - 20 + 11
                        Dim sa As Integer = 0
                        Dim tmp As Integer = 0
                        Dim sl As Integer = 0
                        Dim usx As Integer = 0
                        Dim n As Integer

                        kotae = kotae.Remove(0, 1) & " "
                        n = kotae.IndexOf("/")
                        Dim kotae1 As String = Strings.Left(kotae, n)
                        kotae = kotae.Remove(0, n + 1) & "   　  "
                        n = kotae.IndexOf("#")
                        Dim kotae2 As String = Strings.Left(kotae, n)
                        kotae = kotae.Remove(0, n) & "    　 "

                        ' A numerator of "0" draws just "0", and a denominator of "1" draws the
                        ' numerator as a whole number. Both leave sl at 0, so the unit lands at sx
                        ' + sa + 12.
                        If kotae1 = "0" Then

                            pg.DrawString("0", fnt1, Brushes.Black, sx + sa, sy)
                            sa = sa + 15
                            tmp = tmp + 1

                        ElseIf kotae2 = "1" Then

                            pg.DrawString(kotae1, fnt1, Brushes.Black, sx + sa, sy)
                            sa = sa + kotae1.Length * 15
                            tmp = tmp + kotae1.ToString.Length

                        Else
                            ' A shorter numerator is shifted right 7 px per missing character so
                            ' it centres over the denominator. The numerator sits at sy - 13, the
                            ' denominator 23 px lower, and the bar at sy + 13. For "#1/12#", the
                            ' shift is 7 and the bar runs from sx + 5 to sx + 38.
                            If kotae1.ToString.Length < kotae2.ToString.Length Then
                                Dim shift As Integer = (kotae2.ToString.Length - kotae1.ToString.Length) * 7

                                '分子の表示
                                pg.DrawString(kotae1.ToString, fnt1, Brushes.Black, sx + sa + 5 + shift, sy - 13)
                                '分母の表示
                                pg.DrawString(kotae2.ToString, fnt1, Brushes.Black, sx + sa + 5, 23 + sy - 12)

                                '分数線の表示
                                sl = kotae2.ToString.Length * 13 + 5
                                pg.DrawLine(pen2b, sx + sa + 5, 25 + sy - 12, sx + sa + sl + 7, 25 + sy - 12)

                                '累計座標
                                '前の文字列から、右のすこしひだりのところ、xy座標
                                tmp = tmp + kotae2.ToString.Length + 1
                            Else
                                ' Here the numerator is drawn one character at a time so a "√" can
                                ' get an overline. A root sets usx = 6, which widens the bar and
                                ' moves the unit right, and sp = 2, which moves the denominator
                                ' right. The shift counts "√" as a character.
                                Dim shift As Integer = (kotae1.ToString.Length - kotae2.ToString.Length) * 7

                                '分子の表示
                                Dim cx As Integer = sx + sa + 5
                                usx = 0
                                Dim xs As Integer = 0
                                Dim xe As Integer = 0
                                Dim sp As Integer = 0
                                For i = 0 To kotae1.Length - 1
                                    If kotae1.Substring(i, 1) = "√" Then
                                        pg.DrawString("√", fnt1, Brushes.Black, cx, sy - 12)
                                        xs = cx + 15 + 5
                                        cx = cx + 15 + 2
                                        usx = 6
                                        sp = 2
                                    Else
                                        pg.DrawString(kotae1.Substring(i, 1), fnt1, Brushes.Black, cx, sy - 13)
                                        cx = cx + 14
                                    End If
                                Next
                                If usx = 6 Then
                                    xe = cx + 5
                                    pg.DrawLine(pen2b, xs, sy - 10, xe, sy - 10)
                                End If

                                '分母の表示
                                pg.DrawString(kotae2.ToString, fnt1, Brushes.Black, sx + sa + 5 + shift + sp, 23 + sy - 12)

                                '分数線の表示
                                sl = kotae1.ToString.Length * 13 + 5
                                pg.DrawLine(pen2b, sx + sa + 5, 25 + sy - 12, sx + sa + sl + 7 + usx, 25 + sy - 12)
                            End If
                        End If
                        ' The unit goes right of the fraction bar, on the label baseline syay -
                        ' 12, using the fraction's running offsets.
                        If sen Then pg.DrawString(dam, fnt1, Brushes.Black, sx + sa + sl + 7 + usx + 5, syay - 12)
                    ElseIf sh >= "a" And kotae < "{" Then

                        ' A lowercase label here ends up shifted 10 px in the opposite direction
                        ' to the earlier nudge, undoing it.
                        If syurui = 1 Then
                            syax = syax + 20 - 10
                        Else
                            syax = syax - 20 + 10
                        End If
                        pg.DrawString(kotae, fntcc, Brushes.Black, syax - txtlen, syay - 18)
                        pg.DrawString(dam, fnt1, Brushes.Black, syax - txtlen + kotae.Length * 15 + 2, syay - 12)
                    Else

                        kotae = sh
                        sx = syax - txtlen
                        Dim xs As Integer = 0
                        Dim xe As Integer = 0
                        For i = 1 To kotae.Length
                            If Strings.Left(kotae, 1) = "√" Then
                                pg.DrawString("√", fnt1, Brushes.Black, sx, syay - 12)
                                sx = sx + 14 + 5
                                xs = sx
                            Else
                                pg.DrawString(Strings.Left(kotae, 1), fnt1, Brushes.Black, sx, syay - 12)
                                sx = sx + 14
                            End If
                            kotae = kotae.Substring(1)
                        Next
                        xe = sx + 7
                        If xs <> 0 Then pg.DrawLine(pen2b, xs, syay - 12 + 2, xe, syay - 12 + 1)

                        If sen Then pg.DrawString(dam, fnt1, Brushes.Black, sx + 5, syay - 12)

                    End If
                End If
                GSenatai = ob / bai
            Case 3
                ' As in case 1, but the anchor keeps only the 10 px nudge.
                kotae = Math.Round(ob / bai).ToString
                If sen Then dam = "cm"
                kotaetanni = kotae & dam
                txtlen = kotaetanni.Length / 2 * 15
                If write Then
                    If kotae >= "a" And kotae < "{" Then
                        pg.DrawString(kotae, fntcc, Brushes.Black, syax - txtlen, syay - 18)

                        pg.DrawString(dam, fnt1, Brushes.Black, syax - txtlen + kotae.Length * 15 + 2, syay - 12)

                    Else
                        pg.DrawString(kotae, fnt1, Brushes.Black, syax - txtlen, syay - 12)


                        pg.DrawString(dam, fnt1, Brushes.Black, syax - txtlen + kotae.Length * 15, syay - 12)
                    End If
                End If
                GSenatai = ob / bai
        End Select

        If write Then
            ' The curve passes through a, the six bow points and b. Tension 0.2 keeps it close to
            ' the straight pieces between them. It is drawn with the dashed npen after the label.
            Dim pts(7) As Point 'ベクターを入れる箱を用意
            Dim p4 As New Point(ax, ay)
            pts(0) = p4

            Dim p5 As New Point(x1, y1)
            pts(1) = p5

            Dim p6 As New Point(x2, y2)
            pts(2) = p6

            Dim p7 As New Point(x3, y3)
            pts(3) = p7

            Dim p8 As New Point(x4, y4)
            pts(4) = p8

            Dim p9 As New Point(x5, y5)
            pts(5) = p9

            Dim p10 As New Point(x6, y6)
            pts(6) = p10

            Dim p11 As New Point(bx, by)
            pts(7) = p11


            pg.DrawCurve(npen, pts, 0.2)
        End If
    End Function
End Class
