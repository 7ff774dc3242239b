Partial Public Class Form51
    Inherits Form

    Public Sub gyouc(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim ix, iy, ist As Integer
        Dim gyoha As Integer = 40

        ' Text is drawn 12 px below the requested top. Every vertical offset below (yy - 6, yy -
        ' 12, 23 + yy - 12) is relative to this shifted baseline.
        yy = 12 + yy
        ix = 0
        iy = 0

        Dim il, ix1, ix2, kakko, atnum, jk, ix3, jk2, ofs As Integer
        Dim oh, co, ka, ato As String

        ' The upper bound is read once from the original length. So every branch that removes
        ' several characters at once also appends at least as many spaces. This keeps st from
        ' running out before the last pass; the extra passes draw those spaces at the end.
        For i = 1 To st.Length

            ' Lower-case letters use fntcc raised 6 px. m and w take 22 px and the others 15 px,
            ' each counting one unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                gc.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + ix, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ix = ix + 22
                Else
                    ix = ix + 15
                End If
                iy = iy + 1

            ElseIf Strings.Left(st, 1) = "~" Then
                ' The digit is drawn in fntt 3 px in from the current position; it takes 12 px and
                ' one unit.
                gc.DrawString("3", fntt, Brushes.Black, xx + ix + 3, yy)
                ix = ix + 12
                iy = iy + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                ' After the opening marker is dropped, il is the index of the closing marker, so
                ' co is the radicand; the closing & must be present. Removing only il characters
                ' leaves that & at the front, and the Remove at the end of the pass consumes it.
                st = st.Remove(0, 1) & "   "
                il = st.IndexOf("&")
                co = Strings.Left(st, il)
                ato = ""

                ' The co.Length + 2 spaces replace the run and its two markers. Together with the
                ' three spaces added above, st ends this pass longer than it began, not shorter.
                For j = 1 To co.Length + 2
                    ato = ato & " "
                Next
                st = st.Remove(0, il) & ato
                ' The radicand sits 19 px right of the √. ix grows by 16 px per character plus 24.
                ' The overline at yy + 1 is computed after ix has advanced, so it measures back
                ' from the right end of the run. For "12", ix grows by 56 px and the bar covers
                ' the last 32 px.
                gc.DrawString("√", fnt, Brushes.Black, xx + ix + 3, yy)
                gc.DrawString(co, fnt, Brushes.Black, xx + ix + 3 + 19, yy)
                ix = ix + co.Length * 16 + 24
                iy = iy + co.Length + 1

                gc.DrawLine(pen1b, xx + ix - co.Length * 16, yy + 1, xx + ix, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                il = st.IndexOf("@")
                co = Strings.Left(st, il)
                ato = ""

                For j = 1 To co.Length + 2
                    ato = ato & " "
                Next

                st = st.Remove(0, il) & ato
                ' An @ run is drawn as one string, 16 px and one unit per character, with no
                ' decoration.
                gc.DrawString(co, fnt, Brushes.Black, xx + ix + 3, yy)
                ix = ix + co.Length * 16
                iy = iy + co.Length


            ElseIf Strings.Left(st, 1) = "¢" Then

                st = st.Remove(0, 1) & "   "
                il = st.IndexOf("¢")
                co = Strings.Left(st, il)
                ato = ""

                For j = 1 To co.Length + 2
                    ato = ato & " "
                Next

                st = st.Remove(0, il) & ato
                gc.DrawString(co, fnt, Brushes.Black, xx + ix + 3, yy)
                ix = ix + co.Length * 16
                iy = iy + co.Length

                If co.Length = 2 Then
                    ' Angles from 185 to 355 degrees trace the upper half of a 10 px tall ellipse,
                    ' forming an arch over the run. Take a run starting at s. A two-character run
                    ' ends at s + 32, and its 24 px arc spans s + 8 to s + 32. Other lengths use a
                    ' 40 px arc; three characters span s + 7 to s + 47.
                    gc.DrawArc(pen1b, xx + ix - co.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                Else
                    gc.DrawArc(pen1b, xx + ix - co.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                End If

            ElseIf Strings.Left(st, 1) = "£" Then

                st = st.Remove(0, 1) & "   "
                il = st.IndexOf("£")

                co = Strings.Left(st, il)
                ato = ""

                For j = 1 To co.Length + 2
                    ato = ato & " "
                Next

                st = st.Remove(0, il) & ato
                gc.DrawString(co, fnti, Brushes.Black, xx + ix + 3, yy)
                ' When co.Length equals LenB(co), each character takes 32 px and one unit.
                ' Otherwise let d = LenB(co) - co.Length. Then ix grows by d*32 + (co.Length -
                ' d)*14, and iy by d + (co.Length - d)/2. With co.Length 4 and d 2, that is 92 px
                ' and 3 units. The division gives a Double that is rounded to even when stored in
                ' iy, so 1.5 becomes 2 and 2.5 also becomes 2.
                If co.Length = LenB(co) Then
                    ix = ix + co.Length * 32
                    iy = iy + co.Length
                Else
                    ix = ix + (LenB(co) - co.Length) * 32 + (co.Length - (LenB(co) - co.Length)) * 14
                    iy = iy + (LenB(co) - co.Length) + (co.Length - (LenB(co) - co.Length)) / 2
                End If

            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' The plus is drawn 2 px above the baseline and the minus 8 px below it, forming a
                ' stacked sign 17 px wide.
                gc.DrawString("+", fnt, Brushes.Black, xx + ix + 3, yy - 2)
                gc.DrawString("-", fnt, Brushes.Black, xx + ix + 3, yy + 8)
                ix = ix + 17
                iy = iy + 1

            ElseIf Strings.Left(st, 1) = "^" Then
                gc.DrawString("2", fntt, Brushes.Black, xx + ix + 3, yy)
                ix = ix + 12
                iy = iy + 1

            ElseIf Strings.Left(st, 1) = "#" Then

                ' For fraction markup, oh is the text up to the first "/", and co is the text from
                ' there up to the next "#"; both separators must be present. The padding is added
                ' in three places and includes full-width spaces. It more than replaces the
                ' oh.Length + co.Length + 2 characters removed, and it leaves the closing # for
                ' the end-of-pass Remove.
                st = st.Remove(0, 1) & " "
                il = st.IndexOf("/")
                oh = Strings.Left(st, il)

                st = st.Remove(0, il + 1) & "   　  "
                il = st.IndexOf("#")
                co = Strings.Left(st, il)
                st = st.Remove(0, il) & "    　 " & Space(oh.Length + co.Length)

                ' A top of "0" draws only 0 and ignores the bottom. A bottom of "1" draws the top
                ' inline at 15 px per character, with no bar.
                If oh = "0" Then        '大分子が0の時

                    gc.DrawString("0", fnt, Brushes.Black, xx + ix, yy)
                    ix = ix + 15
                    iy = iy + 1

                ElseIf co = "1" Then         '分母が1の時

                    gc.DrawString(oh, fnt, Brushes.Black, xx + ix, yy)

                    ix = ix + oh.Length * 15
                    iy = iy + oh.ToString.Length
                Else

                    ' When the top is shorter, it is centred over the bottom by 7 px per character
                    ' of length difference, and an "x" top is raised 5 px. Example "#3/12#": the
                    ' offset is 7, the bar runs from +5 to +38, ix advances 43 and iy advances 3.
                    If oh.ToString.Length < co.ToString.Length Then
                        ix1 = (co.ToString.Length - oh.ToString.Length) * 7
                        If oh = "x" Then
                            gc.DrawString(oh.ToString, fnt, Brushes.Black, xx + ix + 5 + ix1, yy - 12 - 5)
                        Else
                            gc.DrawString(oh.ToString, fnt, Brushes.Black, xx + ix + 5 + ix1, yy - 12)

                        End If

                        '↓分子
                        gc.DrawString(co.ToString, fnt, Brushes.Black, xx + ix + 5, 23 + yy - 12)
                        ix2 = co.ToString.Length * 13 + 5
                        gc.DrawLine(pen1b, xx + ix + 5, 25 + yy - 12, xx + ix + ix2 + 7, 25 + yy - 12)
                        ix = ix + ix2 + 7 + 5
                        iy = iy + co.ToString.Length + 1
                    Else
                        ' Otherwise the bottom is centred under the top by the same 7 px rule. The
                        ' top is drawn one character at a time, 14 px apart, so that a √ or Æ
                        ' inside it can be rendered.
                        ix1 = (oh.ToString.Length - co.ToString.Length) * 7 '分母分子が違う時
                        atnum = xx + ix + 5
                        kakko = 0
                        ix3 = 0
                        jk = 0
                        ofs = 0
                        jk2 = 0

                        ' atnum is an absolute x position, unlike ix, which is relative to xx.
                        For j = 0 To oh.Length - 1

                            If oh.Substring(j, 1) = "√" Then

                                ' A √ starts an overline 20 px past its left edge (ix3). It sets
                                ' kakko to widen the bar by 6 px and ofs to push the bottom 2 px
                                ' right. It also clears jk2, so only an operator after the latest
                                ' √ counts.
                                gc.DrawString("√", fnt, Brushes.Black, atnum, yy - 12)
                                ix3 = atnum + 15 + 5
                                atnum = atnum + 15 + 2
                                kakko = 6
                                ofs = 2
                                jk2 = 0
                            Else
                                If oh.Substring(j, 1) = "Æ" Then
                                    gc.DrawString("+", fnt, Brushes.Black, atnum, yy - 14)
                                    gc.DrawString("-", fnt, Brushes.Black, atnum, yy - 4)
                                    atnum = atnum + 14
                                Else
                                    gc.DrawString(oh.Substring(j, 1), fnt, Brushes.Black, atnum, yy - 12)
                                    atnum = atnum + 14
                                End If

                                ' After a √, each + or - sets jk2 to 5 px past that operator's
                                ' left edge, so the last one wins.
                                If kakko = 6 Then
                                    If oh.Substring(j, 1) = "+" Or oh.Substring(j, 1) = "-" Then
                                        jk2 = atnum + 5 - 14
                                    End If
                                End If
                            End If

                        Next

                        '解との幅
                        If kakko = 6 Then
                            ' The overline ends at jk2 when an operator followed the √; otherwise
                            ' it ends 5 px past the last top character. Example "#√3+1/2#" with
                            ' the top starting at a: ix3 = a+20, jk2 = a+36 and jk = a+64. So the
                            ' line covers a+20 to a+36, over the 3 only.
                            jk = atnum + 5
                            If jk > jk2 And jk2 > 0 Then
                                gc.DrawLine(pen1b, ix3, yy - 11, jk2, yy - 11)
                            Else
                                gc.DrawLine(pen1b, ix3, yy - 11, jk, yy - 11)
                            End If
                        End If

                        ' An "x" bottom uses fntcc raised 5 px, like the letters branch.
                        ' Continuing the example, the bottom "2" sits 5 + 21 + 2 px in, the bar
                        ' runs to 4*13 + 5 + 7 + 6 = 70, ix grows by 75 and iy by 5.
                        If co = "x" Then
                            gc.DrawString(co.ToString, fntcc, Brushes.Black, xx + ix + 5 + ix1 + ofs, 23 + yy - 12 - 5)
                        Else
                            gc.DrawString(co.ToString, fnt, Brushes.Black, xx + ix + 5 + ix1 + ofs, 23 + yy - 12)

                        End If
                        '↓分子
                        ix2 = oh.ToString.Length * 13 + 5
                        gc.DrawLine(pen1b, xx + ix + 5, 25 + yy - 12, xx + ix + ix2 + 7 + kakko, 25 + yy - 12)
                        ix = ix + ix2 + 7 + 5 + kakko
                        iy = iy + oh.ToString.Length + 1
                    End If

                End If

            Else
                ' Any other character is drawn in fnt. If its length equals LenB of it, it takes
                ' 14 px and one unit. Otherwise it counts two units and takes 28 px, except ° at
                ' 12 px.
                gc.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + ix, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    ix = ix + 14
                    iy = iy + 1

                Else
                    If Strings.Left(st, 1) = "°" Then
                        ix = ix + 12
                    Else
                        ix = ix + 28
                    End If
                    iy = iy + 2
                End If

            End If

            ' The wrap test runs once per pass, including after whole runs. A run or fraction is
            ' therefore never split, though it may overrun the limit. With su = 20, the line
            ' breaks once iy reaches 40 or ix passes 540 px.
            If iy >= su * 2 Or ix > 27 * su Then

                ' Mid(st, 2, 1) is the next character, because the current one is still at the
                ' front of st. If the next character is closing punctuation, it is drawn at the
                ' end of this line. Removing one character here, with a space appended to keep the
                ' length, lets the end-of-pass Remove discard the punctuation, so it never starts
                ' the next line.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then

                    gc.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + ix, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                ist = ix
                iy = 0
                ' The next line is 40 px lower, and ix and iy restart at 0.
                yy = yy + gyoha
                ix = 0
            End If
            ' This consumes the current character, or the closing marker that a run branch left at
            ' the front.
            st = st.Remove(0, 1)
        Next

    End Sub
    ''' <summary>
    ''' Renders the same markup as gyouc, with identical pixel widths, padding and wrapping, but
    ''' draws onto g44. Any change to parsing or spacing has to be made in both methods for the two
    ''' surfaces to match.
    ''' </summary>
    Public Sub gyou44(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim ix, iy, ist As Integer
        Dim gyoha As Integer = 40

        yy = 12 + yy
        ix = 0
        iy = 0

        Dim il, ix1, ix2, kakko, atnum, jk, ix3, jk2, ofs As Integer
        Dim oh, co, ka, ato As String

        For i = 1 To st.Length

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g44.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + ix, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    ix = ix + 22
                Else
                    ix = ix + 15
                End If
                iy = iy + 1

            ElseIf Strings.Left(st, 1) = "~" Then
                g44.DrawString("3", fntt, Brushes.Black, xx + ix + 3, yy)
                ix = ix + 12
                iy = iy + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                il = st.IndexOf("&")
                co = Strings.Left(st, il)
                ato = ""

                For j = 1 To co.Length + 2
                    ato = ato & " "
                Next
                st = st.Remove(0, il) & ato
                g44.DrawString("√", fnt, Brushes.Black, xx + ix + 3, yy)
                g44.DrawString(co, fnt, Brushes.Black, xx + ix + 3 + 19, yy)
                ' As before, the bar is measured back from the advanced ix, so it never extends
                ' past the right edge of the run.
                ix = ix + co.Length * 16 + 24
                iy = iy + co.Length + 1

                g44.DrawLine(pen1b, xx + ix - co.Length * 16, yy + 1, xx + ix, yy + 1)


            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                il = st.IndexOf("@")
                co = Strings.Left(st, il)
                ato = ""

                For j = 1 To co.Length + 2
                    ato = ato & " "
                Next

                st = st.Remove(0, il) & ato
                g44.DrawString(co, fnt, Brushes.Black, xx + ix + 3, yy)
                ix = ix + co.Length * 16
                iy = iy + co.Length


            ElseIf Strings.Left(st, 1) = "¢" Then

                st = st.Remove(0, 1) & "   "
                il = st.IndexOf("¢")
                co = Strings.Left(st, il)
                ato = ""

                For j = 1 To co.Length + 2
                    ato = ato & " "
                Next

                st = st.Remove(0, il) & ato
                g44.DrawString(co, fnt, Brushes.Black, xx + ix + 3, yy)
                ix = ix + co.Length * 16
                iy = iy + co.Length

                If co.Length = 2 Then
                    g44.DrawArc(pen1b, xx + ix - co.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                Else
                    g44.DrawArc(pen1b, xx + ix - co.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                End If

            ElseIf Strings.Left(st, 1) = "£" Then

                st = st.Remove(0, 1) & "   "
                il = st.IndexOf("£")

                co = Strings.Left(st, il)
                ato = ""

                For j = 1 To co.Length + 2
                    ato = ato & " "
                Next

                st = st.Remove(0, il) & ato
                g44.DrawString(co, fnti, Brushes.Black, xx + ix + 3, yy)
                If co.Length = LenB(co) Then
                    ix = ix + co.Length * 32
                    iy = iy + co.Length
                Else
                    ix = ix + (LenB(co) - co.Length) * 32 + (co.Length - (LenB(co) - co.Length)) * 14
                    ' The rounding of the half-unit count to even applies here too, so the width
                    ' count can differ by one from the exact half.
                    iy = iy + (LenB(co) - co.Length) + (co.Length - (LenB(co) - co.Length)) / 2
                End If

            ElseIf Strings.Left(st, 1) = "Æ" Then
                g44.DrawString("+", fnt, Brushes.Black, xx + ix + 3, yy - 2)
                g44.DrawString("-", fnt, Brushes.Black, xx + ix + 3, yy + 8)
                ix = ix + 17
                iy = iy + 1

            ElseIf Strings.Left(st, 1) = "^" Then
                g44.DrawString("2", fntt, Brushes.Black, xx + ix + 3, yy)
                ix = ix + 12
                iy = iy + 1

            ElseIf Strings.Left(st, 1) = "#" Then

                st = st.Remove(0, 1) & " "
                il = st.IndexOf("/")
                oh = Strings.Left(st, il)

                st = st.Remove(0, il + 1) & "   　  "
                il = st.IndexOf("#")
                co = Strings.Left(st, il)
                ' After this line st starts with the closing #, which the last statement of the
                ' pass removes.
                st = st.Remove(0, il) & "    　 " & Space(oh.Length + co.Length)

                If oh = "0" Then        '大分子が0の時

                    g44.DrawString("0", fnt, Brushes.Black, xx + ix, yy)
                    ix = ix + 15
                    iy = iy + 1

                ElseIf co = "1" Then         '分母が1の時

                    g44.DrawString(oh, fnt, Brushes.Black, xx + ix, yy)

                    ix = ix + oh.Length * 15
                    iy = iy + oh.ToString.Length
                Else

                    If oh.ToString.Length < co.ToString.Length Then
                        ix1 = (co.ToString.Length - oh.ToString.Length) * 7
                        If oh = "x" Then
                            g44.DrawString(oh.ToString, fnt, Brushes.Black, xx + ix + 5 + ix1, yy - 12 - 5)
                        Else
                            g44.DrawString(oh.ToString, fnt, Brushes.Black, xx + ix + 5 + ix1, yy - 12)

                        End If

                        '↓分子
                        g44.DrawString(co.ToString, fnt, Brushes.Black, xx + ix + 5, 23 + yy - 12)
                        ix2 = co.ToString.Length * 13 + 5
                        g44.DrawLine(pen1b, xx + ix + 5, 25 + yy - 12, xx + ix + ix2 + 7, 25 + yy - 12)
                        ix = ix + ix2 + 7 + 5
                        iy = iy + co.ToString.Length + 1
                    Else
                        ix1 = (oh.ToString.Length - co.ToString.Length) * 7 '分母分子が違う時
                        atnum = xx + ix + 5
                        kakko = 0
                        ix3 = 0
                        jk = 0
                        ofs = 0
                        jk2 = 0

                        ' The loop visits every character of the top, so a √ or Æ is handled
                        ' wherever it appears, not only at the start.
                        For j = 0 To oh.Length - 1

                            If oh.Substring(j, 1) = "√" Then

                                g44.DrawString("√", fnt, Brushes.Black, atnum, yy - 12)
                                ix3 = atnum + 15 + 5
                                atnum = atnum + 15 + 2
                                kakko = 6
                                ofs = 2
                                jk2 = 0
                            Else
                                If oh.Substring(j, 1) = "Æ" Then
                                    g44.DrawString("+", fnt, Brushes.Black, atnum, yy - 14)
                                    g44.DrawString("-", fnt, Brushes.Black, atnum, yy - 4)
                                    atnum = atnum + 14
                                Else
                                    g44.DrawString(oh.Substring(j, 1), fnt, Brushes.Black, atnum, yy - 12)
                                    atnum = atnum + 14
                                End If

                                If kakko = 6 Then
                                    If oh.Substring(j, 1) = "+" Or oh.Substring(j, 1) = "-" Then
                                        jk2 = atnum + 5 - 14
                                    End If
                                End If
                            End If

                        Next

                        '解との幅
                        If kakko = 6 Then
                            jk = atnum + 5
                            ' The check jk2 > 0 tells a recorded operator from the reset value set
                            ' at each √.
                            If jk > jk2 And jk2 > 0 Then
                                g44.DrawLine(pen1b, ix3, yy - 11, jk2, yy - 11)
                            Else
                                g44.DrawLine(pen1b, ix3, yy - 11, jk, yy - 11)
                            End If
                        End If

                        If co = "x" Then
                            g44.DrawString(co.ToString, fntcc, Brushes.Black, xx + ix + 5 + ix1 + ofs, 23 + yy - 12 - 5)
                        Else
                            g44.DrawString(co.ToString, fnt, Brushes.Black, xx + ix + 5 + ix1 + ofs, 23 + yy - 12)

                        End If
                        '↓分子
                        ix2 = oh.ToString.Length * 13 + 5
                        g44.DrawLine(pen1b, xx + ix + 5, 25 + yy - 12, xx + ix + ix2 + 7 + kakko, 25 + yy - 12)
                        ix = ix + ix2 + 7 + 5 + kakko
                        iy = iy + oh.ToString.Length + 1
                    End If

                End If

            Else
                g44.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + ix, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    ix = ix + 14
                    iy = iy + 1

                Else
                    If Strings.Left(st, 1) = "°" Then
                        ix = ix + 12
                    Else
                        ix = ix + 28
                    End If
                    iy = iy + 2
                End If

            End If

            ' Punctuation is handled specially only at a break; mid-line it goes through the
            ' default branch like any other character.
            If iy >= su * 2 Or ix > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then

                    g44.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + ix, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                ist = ix
                iy = 0
                yy = yy + gyoha
                ix = 0
            End If
            st = st.Remove(0, 1)
        Next

    End Sub
End Class
