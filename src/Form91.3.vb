' Lays out a marked-up line of text, mostly math notation, one character at a time and wraps it
' into rows 40 px apart. There are two identical routines: one draws through g4 and the other
' through g. On each pass the loop reads the first character of st, draws that character or the
' token it opens, advances the pen offset x1y1 and a width count sizz, then removes what it used
' from the front of st. Delimited tokens (&…&, @…@, ¢…¢, £…£, #num/den#) are cut out whole, and st
' is padded with spaces so the loop, whose count comes from the starting length, never runs past
' the end of st. Single marker characters stand for stacked or small glyphs.
Partial Public Class Form91
    Inherits Form

    ''' <summary>
    ''' Draws st starting at (xx, yy) with at most su wide characters per row. xx, yy and st are
    ''' ByVal, so the caller's values are unchanged. sizz counts narrow characters as 1 and wide
    ''' ones as 2, and x1y1 is the pixel offset within the current row.
    ''' </summary>
    Sub gyou4(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim i, j, j2 As Integer
        Dim tx As Integer = 40
        ' Shifts every row down 12 px from the requested y; each later row adds tx to this.
        yy = 12 + yy
        Dim x1y1 As Integer = 0
        Dim sizz As Integer = 0
        Dim iox As Integer
        Dim ichiA, lnA, lnB As Integer
        Dim na_bu_na, na_buA, na_buB As String
        ' The bound is taken once from the starting length, and each iteration consumes one front
        ' character. Tokens that consume more characters append padding instead, and any padding
        ' left over is drawn as spaces at the end.
        For a1 = 1 To st.Length
            ' Lowercase ASCII letters use fntcc raised 6 px; m and w advance 22 px instead of 15.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g4.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x1y1, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x1y1 += 22
                Else
                    x1y1 += 15
                End If
                sizz += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g4.DrawString("3", fntt, Brushes.Black, xx + x1y1 + 3, yy)
                x1y1 += 12
                sizz += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' For "&text&": drop the opening mark, find the closing one, take the text between
                ' them, then cut that text so the closing mark sits at the front for the final
                ' Remove. The closing mark must exist, because IndexOf would give -1 and
                ' Strings.Left rejects a negative length. Example "&ab&c": the text is "ab", st
                ' becomes "&c" plus 7 spaces, and after the loop's Remove only "c" and padding
                ' remain.
                st = st.Remove(0, 1) & "   " : ichiA = st.IndexOf("&") : na_bu_na = Strings.Left(st, ichiA) : na_buA = "" : For a2 = 1 To na_bu_na.Length + 2 : na_buA &= " " : Next
                st = st.Remove(0, ichiA) & na_buA
                g4.DrawString("√", fnt, Brushes.Black, xx + x1y1 + 3, yy)
                g4.DrawString(na_bu_na, fnt, Brushes.Black, xx + x1y1 + 3 + 19, yy)
                ' Advances 24 px for the root sign plus 16 px per character, then draws the line
                ' back over the character span only, 1 px below the y where the text was drawn.
                x1y1 += na_bu_na.Length * 16 + 24
                sizz += na_bu_na.Length + 1
                g4.DrawLine(pen1b, xx + x1y1 - na_bu_na.Length * 16, yy + 1, xx + x1y1, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' "@text@" draws the text as one run, at 16 px and one unit per character.
                st = st.Remove(0, 1) & "   " : ichiA = st.IndexOf("@") : na_bu_na = Strings.Left(st, ichiA) : na_buA = "" : For a2 = 1 To na_bu_na.Length + 2 : na_buA &= " " : Next
                st = st.Remove(0, ichiA) & na_buA
                g4.DrawString(na_bu_na, fnt, Brushes.Black, xx + x1y1 + 3, yy)
                x1y1 += na_bu_na.Length * 16
                sizz += na_bu_na.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   " : ichiA = st.IndexOf("¢") : na_bu_na = Strings.Left(st, ichiA) : na_buA = "" : For a2 = 1 To na_bu_na.Length + 2 : na_buA &= " " : Next
                st = st.Remove(0, ichiA) & na_buA
                g4.DrawString(na_bu_na, fnt, Brushes.Black, xx + x1y1 + 3, yy)
                x1y1 += na_bu_na.Length * 16
                sizz += na_bu_na.Length
                ' "¢text¢" adds an arc over the text: DrawArc from 185° sweeping 170° traces the
                ' upper half of a 10 px high ellipse, 24 px wide for two characters and 40 px wide
                ' otherwise.
                If na_bu_na.Length = 2 Then
                    g4.DrawArc(pen1b, xx + x1y1 - na_bu_na.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                Else
                    g4.DrawArc(pen1b, xx + x1y1 - na_bu_na.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                End If
            ElseIf Strings.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) & "   " : ichiA = st.IndexOf("£") : na_bu_na = Strings.Left(st, ichiA) : na_buA = "" : For a2 = 1 To na_bu_na.Length + 2 : na_buA &= " " : Next
                st = st.Remove(0, ichiA) & na_buA
                g4.DrawString(na_bu_na, fnti, Brushes.Black, xx + x1y1 + 3, yy)
                ' "£text£" is drawn in fnti. When LenB equals the length, every character advances
                ' 32 px. Otherwise w = LenB − Length characters get 32 px and the rest get 14 px.
                ' Example: 3 characters with LenB 4 gives w = 1, so 32 + 2*14 = 60 px, and sizz
                ' grows by 1 + 2/2 = 2.
                If na_bu_na.Length = LenB(na_bu_na) Then
                    x1y1 += na_bu_na.Length * 32
                    sizz += na_bu_na.Length
                Else
                    x1y1 += (LenB(na_bu_na) - na_bu_na.Length) * 32 + (na_bu_na.Length - (LenB(na_bu_na) - na_bu_na.Length)) * 14
                    ' CInt rounds the whole sum, including the halved count, to the nearest
                    ' integer with ties going to even.
                    sizz = CInt(sizz + (LenB(na_bu_na) - na_bu_na.Length) + (na_bu_na.Length - (LenB(na_bu_na) - na_bu_na.Length)) / 2)
                End If
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g4.DrawString("+", fnt, Brushes.Black, xx + x1y1 + 3, yy - 2)
                g4.DrawString("-", fnt, Brushes.Black, xx + x1y1 + 3, yy + 8)
                x1y1 += 17
                sizz += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g4.DrawString("2", fntt, Brushes.Black, xx + x1y1 + 3, yy)
                x1y1 += 12
                sizz += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' For "#num/den#": the numerator is the text before "/", and the denominator is
                ' the text up to the next "#", which stays at the front for the final Remove. Both
                ' delimiters must be present. The padding (which includes a full-width space),
                ' plus extra spaces when the two parts together exceed 11 characters, keeps st
                ' long enough for the remaining iterations.
                st = st.Remove(0, 1) & " " : ichiA = st.IndexOf("/")
                na_bu_na = Strings.Left(st, ichiA)
                st = st.Remove(0, ichiA + 1) & "   　  "
                ichiA = st.IndexOf("#")
                na_buA = Strings.Left(st, ichiA)
                st = st.Remove(0, ichiA) & "    　 " & Space(Math.Max(0, na_bu_na.Length + na_buA.Length - 11))

                ' A numerator of 0 prints a single 0. A denominator of 1 prints the numerator
                ' inline at 15 px per character. Any other pair is stacked.
                If na_bu_na = "0" Then
                    g4.DrawString("0", fnt, Brushes.Black, xx + x1y1, yy)
                    x1y1 += 15
                    sizz += 1
                Else
                    If na_buA = "1" Then
                        g4.DrawString(na_bu_na, fnt, Brushes.Black, xx + x1y1, yy)
                        x1y1 += na_bu_na.Length * 15
                        sizz += na_bu_na.ToString().Length
                    Else
                        ' A shorter numerator is shifted right 7 px per character of difference
                        ' and drawn 12 px up. The denominator goes 11 px down, and the bar is 13
                        ' px per denominator character plus 7. Example: num "1", den "12" gives a
                        ' shift of 7 and lnB 31, so the bar runs from +5 to +38, the advance is 43
                        ' and sizz grows by 3.
                        If na_bu_na.ToString().Length < na_buA.ToString().Length Then
                            lnA = (na_buA.ToString().Length - na_bu_na.ToString().Length) * 7
                            ' A lone x numerator sits 5 px higher.
                            If na_bu_na = "x" Then
                                g4.DrawString(na_bu_na.ToString(), fnt, Brushes.Black, xx + x1y1 + 5 + lnA, yy - 12 - 5)
                            Else
                                g4.DrawString(na_bu_na.ToString(), fnt, Brushes.Black, xx + x1y1 + 5 + lnA, yy - 12)
                            End If
                            g4.DrawString(na_buA.ToString(), fnt, Brushes.Black, xx + x1y1 + 5, 23 + yy - 12)
                            lnB = na_buA.ToString().Length * 13 + 5
                            g4.DrawLine(pen1b, xx + x1y1 + 5, 25 + yy - 12, xx + x1y1 + lnB + 7, 25 + yy - 12)
                            x1y1 += lnB + 7 + 5
                            sizz += na_buA.ToString().Length + 1
                        Else
                            ' A numerator at least as long as the denominator is drawn one
                            ' character at a time, 14 px apart, so root signs inside it can be
                            ' handled; lnA shifts the denominator right by 7 px per character of
                            ' difference.
                            lnA = (na_bu_na.ToString().Length - na_buA.ToString().Length) * 7
                            iox = xx + x1y1 + 5
                            Dim ruui As Integer = 0
                            Dim hugou_x, hugou_n As Integer
                            Dim aso As Integer = 0
                            j = 0 : hugou_x = 0 : hugou_n = 0
                            For a4 = 0 To na_bu_na.Length - 1
                                If na_bu_na.Substring(a4, 1) = "√" Then
                                    g4.DrawString("√", fnt, Brushes.Black, iox, yy - 12)
                                    ' A root sign starts an overline 20 px from its x (hugou_x).
                                    ' It widens the bar and the advance by ruui = 6 and shifts the
                                    ' denominator by aso = 2. hugou_n is cleared so that only
                                    ' signs after this root count.
                                    hugou_x = iox + 15 + 5 : iox += 15 + 2 : ruui = 6 : aso = 2
                                    hugou_n = 0
                                Else
                                    If na_bu_na.Substring(a4, 1) = "Æ" Then
                                        g4.DrawString("+", fnt, Brushes.Black, iox, yy - 14)
                                        g4.DrawString("-", fnt, Brushes.Black, iox, yy - 4)
                                        iox += 14
                                    Else
                                        g4.DrawString(na_bu_na.Substring(a4, 1), fnt, Brushes.Black, iox, yy - 12)
                                        iox += 14
                                    End If

                                    ' After a root, a + or − sets hugou_n to 5 px past where that
                                    ' sign was drawn, so the overline stops before the sign; a
                                    ' later sign overwrites it.
                                    If ruui = 6 Then
                                        If na_bu_na.Substring(a4, 1) = "+" Or na_bu_na.Substring(a4, 1) = "-" Then hugou_n = iox + 5 - 14
                                    End If
                                End If
                            Next
                            ' Example "√3+1": a root at p gives hugou_x = p+20, 3 is drawn at
                            ' p+17, and + at p+31 sets hugou_n = p+36, so the overline runs from
                            ' p+20 to p+36. With no sign it runs to 5 px past the last character.
                            If ruui = 6 Then
                                j = iox + 5
                                If j > hugou_n And hugou_n > 0 Then
                                    g4.DrawLine(pen1b, hugou_x, yy - 11, hugou_n, yy - 11)
                                Else
                                    g4.DrawLine(pen1b, hugou_x, yy - 11, j, yy - 11)
                                End If
                            End If
                            ' An x denominator uses fntcc raised 5 px.
                            If na_buA = "x" Then
                                g4.DrawString(na_buA.ToString(), fntcc, Brushes.Black, xx + x1y1 + 5 + lnA + aso, 23 + yy - 12 - 5)
                            Else
                                g4.DrawString(na_buA.ToString(), fnt, Brushes.Black, xx + x1y1 + 5 + lnA + aso, 23 + yy - 12)
                            End If
                            ' The bar length and the advance follow the numerator here: 13 px per
                            ' character plus 12, plus ruui when a root was drawn.
                            lnB = na_bu_na.ToString().Length * 13 + 5
                            g4.DrawLine(pen1b, xx + x1y1 + 5, 25 + yy - 12, xx + x1y1 + lnB + 7 + ruui, 25 + yy - 12)
                            x1y1 += lnB + 7 + 5 + ruui
                            sizz += na_bu_na.ToString().Length + 1
                        End If
                    End If
                End If
            Else
                ' Any other character takes 14 px and one unit when its LenB equals its length.
                ' Otherwise it counts as wide, taking 2 units and 28 px, except ° at 12 px.
                g4.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x1y1, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x1y1 += 14 : sizz += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x1y1 += 12
                    Else
                        x1y1 += 28
                    End If
                    sizz += 2
                End If
            End If

            ' A row breaks when sizz reaches twice su or x1y1 exceeds 27 px per su; for example,
            ' su = 10 breaks at 20 units or beyond 270 px.
            If sizz >= su * 2 Or x1y1 > 27 * su Then
                ' A following 。，, or ｡ is drawn at the end of this row instead of starting the
                ' next. The appended space makes up for the extra character consumed, so the loop
                ' still has a character to remove.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g4.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x1y1, yy)
                    st = st & " " : st = st.Remove(0, 1)
                End If
                i = x1y1
                sizz = 0
                yy = yy + tx
                x1y1 = 0
            End If
            ' Removes the character just handled, or the closing delimiter that a token branch
            ' left at the front.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Follows the same layout rules as gyou4, character for character, but every draw call goes
    ''' through g. A change to one routine must be repeated in the other to keep both outputs alike.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim i, j, j2 As Integer
        Dim tx As Integer = 40
        yy = 12 + yy
        Dim x1y1 As Integer = 0
        Dim sizz As Integer = 0
        Dim iox As Integer
        Dim ichiA, lnA, lnB As Integer
        Dim na_bu_na, na_buA, na_buB As String
        ' Changing st inside the loop does not change the iteration count; only the front
        ' character is read on each pass.
        For a1 = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x1y1, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x1y1 += 22
                Else
                    x1y1 += 15
                End If
                sizz += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + x1y1 + 3, yy)
                x1y1 += 12
                sizz += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' The closing & is found after the opening mark is dropped, so ichiA equals the
                ' text length. The root sign is drawn 3 px in, and the text 19 px after it.
                st = st.Remove(0, 1) & "   " : ichiA = st.IndexOf("&") : na_bu_na = Strings.Left(st, ichiA) : na_buA = "" : For a2 = 1 To na_bu_na.Length + 2 : na_buA &= " " : Next
                st = st.Remove(0, ichiA) & na_buA
                g.DrawString("√", fnt, Brushes.Black, xx + x1y1 + 3, yy)
                g.DrawString(na_bu_na, fnt, Brushes.Black, xx + x1y1 + 3 + 19, yy)
                x1y1 += na_bu_na.Length * 16 + 24
                sizz += na_bu_na.Length + 1
                g.DrawLine(pen1b, xx + x1y1 - na_bu_na.Length * 16, yy + 1, xx + x1y1, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   " : ichiA = st.IndexOf("@") : na_bu_na = Strings.Left(st, ichiA) : na_buA = "" : For a2 = 1 To na_bu_na.Length + 2 : na_buA &= " " : Next
                st = st.Remove(0, ichiA) & na_buA
                g.DrawString(na_bu_na, fnt, Brushes.Black, xx + x1y1 + 3, yy)
                x1y1 += na_bu_na.Length * 16
                sizz += na_bu_na.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' A two-character arc starts 24 px before the end of the run. Any other length
                ' gets a 40 px arc that starts 8 px per character plus 17 before the end.
                st = st.Remove(0, 1) & "   " : ichiA = st.IndexOf("¢") : na_bu_na = Strings.Left(st, ichiA) : na_buA = "" : For a2 = 1 To na_bu_na.Length + 2 : na_buA &= " " : Next
                st = st.Remove(0, ichiA) & na_buA
                g.DrawString(na_bu_na, fnt, Brushes.Black, xx + x1y1 + 3, yy)
                x1y1 += na_bu_na.Length * 16
                sizz += na_bu_na.Length
                If na_bu_na.Length = 2 Then
                    g.DrawArc(pen1b, xx + x1y1 - na_bu_na.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + x1y1 - na_bu_na.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                End If
            ElseIf Strings.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) & "   " : ichiA = st.IndexOf("£") : na_bu_na = Strings.Left(st, ichiA) : na_buA = "" : For a2 = 1 To na_bu_na.Length + 2 : na_buA &= " " : Next
                st = st.Remove(0, ichiA) & na_buA
                g.DrawString(na_bu_na, fnti, Brushes.Black, xx + x1y1 + 3, yy)
                ' Fully narrow text in fnti is measured at 32 px per character, the same width
                ' wide characters get in the mixed case.
                If na_bu_na.Length = LenB(na_bu_na) Then
                    x1y1 += na_bu_na.Length * 32
                    sizz += na_bu_na.Length
                Else
                    x1y1 += (LenB(na_bu_na) - na_bu_na.Length) * 32 + (na_bu_na.Length - (LenB(na_bu_na) - na_bu_na.Length)) * 14
                    sizz = CInt(sizz + (LenB(na_bu_na) - na_bu_na.Length) + (na_bu_na.Length - (LenB(na_bu_na) - na_bu_na.Length)) / 2)
                End If
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fnt, Brushes.Black, xx + x1y1 + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + x1y1 + 3, yy + 8)
                x1y1 += 17
                sizz += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + x1y1 + 3, yy)
                x1y1 += 12
                sizz += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' The numerator search starts after the dropped "#", so ichiA is the numerator
                ' length, and ichiA + 1 also removes the "/".
                st = st.Remove(0, 1) & " " : ichiA = st.IndexOf("/")
                na_bu_na = Strings.Left(st, ichiA)
                st = st.Remove(0, ichiA + 1) & "   　  "
                ichiA = st.IndexOf("#")
                na_buA = Strings.Left(st, ichiA)
                st = st.Remove(0, ichiA) & "    　 " & Space(Math.Max(0, na_bu_na.Length + na_buA.Length - 11))

                If na_bu_na = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + x1y1, yy)
                    x1y1 += 15
                    sizz += 1
                Else
                    If na_buA = "1" Then
                        g.DrawString(na_bu_na, fnt, Brushes.Black, xx + x1y1, yy)
                        x1y1 += na_bu_na.Length * 15
                        sizz += na_bu_na.ToString().Length
                    Else
                        ' When the numerator and denominator have equal length, the per-character
                        ' branch below is taken with lnA = 0.
                        If na_bu_na.ToString().Length < na_buA.ToString().Length Then
                            lnA = (na_buA.ToString().Length - na_bu_na.ToString().Length) * 7
                            If na_bu_na = "x" Then
                                g.DrawString(na_bu_na.ToString(), fnt, Brushes.Black, xx + x1y1 + 5 + lnA, yy - 12 - 5)
                            Else
                                g.DrawString(na_bu_na.ToString(), fnt, Brushes.Black, xx + x1y1 + 5 + lnA, yy - 12)
                            End If
                            g.DrawString(na_buA.ToString(), fnt, Brushes.Black, xx + x1y1 + 5, 23 + yy - 12)
                            lnB = na_buA.ToString().Length * 13 + 5
                            g.DrawLine(pen1b, xx + x1y1 + 5, 25 + yy - 12, xx + x1y1 + lnB + 7, 25 + yy - 12)
                            x1y1 += lnB + 7 + 5
                            sizz += na_buA.ToString().Length + 1
                        Else
                            lnA = (na_bu_na.ToString().Length - na_buA.ToString().Length) * 7
                            iox = xx + x1y1 + 5
                            Dim ruui As Integer = 0
                            Dim hugou_x, hugou_n As Integer
                            Dim aso As Integer = 0
                            ' j, hugou_x and hugou_n are reset for each fraction. ruui and aso
                            ' start at 0, so a fraction without a root gets neither widening nor
                            ' shift.
                            j = 0 : hugou_x = 0 : hugou_n = 0
                            For a4 = 0 To na_bu_na.Length - 1
                                If na_bu_na.Substring(a4, 1) = "√" Then
                                    g.DrawString("√", fnt, Brushes.Black, iox, yy - 12)
                                    hugou_x = iox + 15 + 5 : iox += 15 + 2 : ruui = 6 : aso = 2
                                    hugou_n = 0
                                Else
                                    If na_bu_na.Substring(a4, 1) = "Æ" Then
                                        g.DrawString("+", fnt, Brushes.Black, iox, yy - 14)
                                        g.DrawString("-", fnt, Brushes.Black, iox, yy - 4)
                                        iox += 14
                                    Else
                                        g.DrawString(na_bu_na.Substring(a4, 1), fnt, Brushes.Black, iox, yy - 12)
                                        iox += 14
                                    End If

                                    If ruui = 6 Then
                                        If na_bu_na.Substring(a4, 1) = "+" Or na_bu_na.Substring(a4, 1) = "-" Then hugou_n = iox + 5 - 14
                                    End If
                                End If
                            Next
                            If ruui = 6 Then
                                j = iox + 5
                                ' hugou_n always lies at least 14 px left of j, so when a sign was
                                ' recorded only hugou_n > 0 decides the branch.
                                If j > hugou_n And hugou_n > 0 Then
                                    g.DrawLine(pen1b, hugou_x, yy - 11, hugou_n, yy - 11)
                                Else
                                    g.DrawLine(pen1b, hugou_x, yy - 11, j, yy - 11)
                                End If
                            End If
                            If na_buA = "x" Then
                                g.DrawString(na_buA.ToString(), fntcc, Brushes.Black, xx + x1y1 + 5 + lnA + aso, 23 + yy - 12 - 5)
                            Else
                                g.DrawString(na_buA.ToString(), fnt, Brushes.Black, xx + x1y1 + 5 + lnA + aso, 23 + yy - 12)
                            End If
                            lnB = na_bu_na.ToString().Length * 13 + 5
                            g.DrawLine(pen1b, xx + x1y1 + 5, 25 + yy - 12, xx + x1y1 + lnB + 7 + ruui, 25 + yy - 12)
                            x1y1 += lnB + 7 + 5 + ruui
                            sizz += na_bu_na.ToString().Length + 1
                        End If
                    End If
                End If
            Else
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x1y1, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x1y1 += 14 : sizz += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x1y1 += 12
                    Else
                        x1y1 += 28
                    End If
                    sizz += 2
                End If
            End If

            ' Reaching the limit resets x1y1 and sizz before the next character. The character
            ' just drawn therefore stays on the row it started, and only the next one moves down
            ' 40 px.
            If sizz >= su * 2 Or x1y1 > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x1y1, yy)
                    st = st & " " : st = st.Remove(0, 1)
                End If
                i = x1y1
                sizz = 0
                yy = yy + tx
                x1y1 = 0
            End If
            ' In the last iterations st holds only padding, which keeps st non-empty whenever this
            ' Remove runs.
            st = st.Remove(0, 1)
        Next
    End Sub
End Class
