' Lays out a marked-up text string as wrapped lines, placing every glyph at hand-computed pixel
' offsets. Each method walks st by consuming its first character on each pass. Lowercase letters,
' ~ and ^ marks, delimited runs (&…&, @…@, ¢…¢, £…£), Æ and #top/bottom# fractions each get their
' own drawing and width rule, and each advances a pixel cursor xcnt and a unit counter zcnt. When
' either counter passes the limit set by su, drawing drops one line and restarts at xx. gyou4 and
' gyou2 match line for line except that one draws through g4 and the other through g, so any
' change must be made in both; both use the class members fnt, fntcc, fntt, fnti and pen1b.
Partial Public Class Form71
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xx and yy place the top-left of the first line, and su sets the wrap limit (su*2 units or
    ''' 27*su pixels). st is taken ByVal, so consuming it here leaves the caller's string unchanged.
    ''' </summary>
    Sub gyou4(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim roop, fcl, yy2, xx2, xcnt, lastx, pos As Integer
        Dim k, t, b, zw, cal, zcnt, rx, ofs As Integer
        Dim fw, sp As String
        ' Line pitch: each wrap moves yy down 40 pixels and sends the cursor back to xx.
        Dim df As Integer = 40
        ' Moves the baseline down 12, so fraction numerators drawn at yy-12 start at the caller's
        ' yy.
        yy = 12 + yy
        xcnt = 0
        zcnt = 0
        ' The bound is fixed at the starting length. Each pass drops one character at its end, and
        ' the run and fraction branches drop a whole run in one pass but pad st with spaces. That
        ' keeps st at least as long as the passes left, and the extra passes draw blanks.
        For fcl = 1 To st.Length
            ' Lowercase a to z use fntcc raised 6 pixels; m and w advance 22 pixels, other letters
            ' 15, and each counts one unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g4.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + xcnt, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xcnt = xcnt + 22
                Else
                    xcnt = xcnt + 15
                End If
                zcnt += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ draws a 3 in fntt, 12 pixels and one unit wide; ^ further down does the same
                ' with a 2.
                g4.DrawString("3", fntt, Brushes.Black, xx + xcnt + 3, yy)
                xcnt = xcnt + 12
                zcnt += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' For "&ab&c", dropping the marker and padding gives "ab&c   ", so k = 2 and fw =
                ' "ab", and st becomes "&c" plus seven spaces. The Remove at the end of the pass
                ' drops the closing &, so the next pass sees c. With no closing &, k is -1 and
                ' Strings.Left throws.
                st = st.Remove(0, 1) + "   "
                k = st.IndexOf("&")
                fw = Strings.Left(st, k)
                sp = ""
                For roop = 1 To fw.Length + 2
                    sp += " "
                Next
                st = st.Remove(0, k) + sp
                ' √ sits at the run start and the text starts 19 pixels after it. For "ab" the
                ' cursor moves 2*16+24 = 56, and the line at yy+1 spans the last 32 of those
                ' pixels, along the top of the text.
                g4.DrawString("√", fnt, Brushes.Black, xx + xcnt + 3, yy)
                g4.DrawString(fw, fnt, Brushes.Black, xx + xcnt + 3 + 19, yy)
                xcnt = xcnt + fw.Length * 16 + 24
                zcnt = zcnt + fw.Length + 1
                g4.DrawLine(pen1b, xx + xcnt - fw.Length * 16, yy + 1, xx + xcnt, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' @ runs use the same parsing and are drawn plainly in fnt, at 16 pixels and one
                ' unit per character.
                st = st.Remove(0, 1) + "   "
                k = st.IndexOf("@")
                fw = Strings.Left(st, k)
                sp = ""
                For roop = 1 To fw.Length + 2
                    sp += " "
                Next
                st = st.Remove(0, k) + sp
                g4.DrawString(fw, fnt, Brushes.Black, xx + xcnt + 3, yy)
                xcnt = xcnt + fw.Length * 16
                zcnt = zcnt + fw.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                k = st.IndexOf("¢")
                fw = Strings.Left(st, k)
                sp = ""
                For roop = 1 To fw.Length + 2
                    sp += " "
                Next
                st = st.Remove(0, k) + sp
                g4.DrawString(fw, fnt, Brushes.Black, xx + xcnt + 3, yy)
                xcnt = xcnt + fw.Length * 16
                zcnt = zcnt + fw.Length
                ' Angles 185 to 355 give the upper part of the ellipse. For a run starting at
                ' cursor s, two characters get a 24-wide arc from s+8 to s+32. Three get a 40-wide
                ' arc from s+7 to s+47, and that width stays fixed for longer runs.
                If fw.Length = 2 Then
                    g4.DrawArc(pen1b, xx + xcnt - (fw.Length * 8) - 8, yy - 2, 24, 10, 185, 170)
                Else
                    g4.DrawArc(pen1b, xx + xcnt - (fw.Length * 8) - 17, yy - 2, 40, 10, 185, 170)
                End If

            ElseIf Strings.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) + "   "
                k = st.IndexOf("£")
                fw = Strings.Left(st, k)
                sp = ""
                For roop = 1 To fw.Length + 2
                    sp += " "
                Next
                st = st.Remove(0, k) + sp
                g4.DrawString(fw, fnti, Brushes.Black, xx + xcnt + 3, yy)
                ' The width depends on how LenB(fw) compares with fw.Length. With d = LenB(fw) -
                ' fw.Length, d characters count 32 pixels and the rest 14 each. A 3-character run
                ' with LenB 4 gives d = 1 and a width of 32 + 2*14 = 60.
                If fw.Length = LenB(fw) Then
                    xcnt = xcnt + fw.Length * 32
                    zcnt = zcnt + fw.Length
                Else
                    xcnt = xcnt + ((LenB(fw) - fw.Length) * 32) + ((fw.Length - (LenB(fw) - fw.Length)) * 14)
                    ' The / yields a Double, so the total is rounded when stored back into zcnt.
                    ' In the example above, 1 + 2/2 adds 2, while an odd remainder leaves a .5
                    ' that rounds to the nearest even total.
                    zcnt = zcnt + (LenB(fw) - fw.Length) + ((fw.Length - (LenB(fw) - fw.Length)) / 2)
                End If

            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks a plus over a minus, 17 pixels and one unit wide.
                g4.DrawString("+", fnt, Brushes.Black, xx + xcnt + 3, yy - 2)
                g4.DrawString("-", fnt, Brushes.Black, xx + xcnt + 3, yy + 8)
                xcnt = xcnt + 17
                zcnt += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g4.DrawString("2", fntt, Brushes.Black, xx + xcnt + 3, yy)
                xcnt = xcnt + 12
                zcnt += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' For "#1/2#x", dropping # gives "1/2#x ", so k = 1 and hh = "1". The remainder
                ' plus padding gives bb = "2", and st then starts at the closing #. The
                ' end-of-pass Remove drops that #, so the next pass sees x. A missing / or closing
                ' # makes k -1, and Strings.Left throws.
                st = st.Remove(0, 1) + " "
                k = st.IndexOf("/")
                Dim hh As String = Strings.Left(st, k)
                st = st.Remove(0, k + 1) + "   　  "
                k = st.IndexOf("#")
                Dim bb As String = Strings.Left(st, k)
                st = st.Remove(0, k) + "    　 " + Space(hh.Length + bb.Length)
                ' A numerator of 0 draws just 0 whatever bb is, and a denominator of 1 draws hh
                ' inline; neither case gets a bar.
                If hh = "0" Then
                    g4.DrawString("0", fnt, Brushes.Black, xx + xcnt, yy)
                    xcnt = xcnt + 15
                    zcnt += 1
                ElseIf bb = "1" Then
                    g4.DrawString(hh, fnt, Brushes.Black, xx + xcnt, yy)
                    xcnt = xcnt + hh.Length * 15
                    zcnt = zcnt + hh.ToString.Length
                ElseIf hh.ToString.Length < bb.ToString.Length Then
                    ' A shorter numerator is shifted right 7 pixels per extra denominator
                    ' character, and an x numerator is lifted 5 pixels more. For "#1/12#", cal =
                    ' 7, so the 1 sits at +12 and the 12 at +5 below it. zw = 31, so the bar runs
                    ' from +5 to +38 and the cursor advances 43, with zcnt up 3.
                    cal = (bb.ToString.Length - hh.ToString.Length) * 7
                    If hh = "x" Then
                        g4.DrawString(hh.ToString, fnt, Brushes.Black, xx + xcnt + 5 + cal, yy - 12 - 5)
                    Else
                        g4.DrawString(hh.ToString, fnt, Brushes.Black, xx + xcnt + 5 + cal, yy - 12)
                    End If
                    g4.DrawString(bb.ToString, fnt, Brushes.Black, xx + xcnt + 5, 23 + yy - 12)
                    zw = bb.ToString.Length * 13 + 5
                    g4.DrawLine(pen1b, xx + xcnt + 5, 25 + yy - 12, xx + xcnt + zw + 7, 25 + yy - 12)
                    xcnt = xcnt + zw + 7 + 5
                    zcnt = zcnt + bb.ToString.Length + 1
                Else
                    ' This branch handles a numerator as long as or longer than the denominator.
                    ' It is drawn one glyph at a time at 14 pixels each, so a √ inside it can take
                    ' 17 pixels and get its own top line, and cal shifts the denominator instead.
                    cal = (hh.ToString.Length - bb.ToString.Length) * 7
                    xx2 = xx + xcnt + 5
                    yy2 = 0
                    rx = 0
                    b = 0
                    ofs = 0
                    t = 0
                    For pos = 0 To hh.Length - 1
                        If hh.Substring(pos, 1) = "√" Then
                            g4.DrawString("√", fnt, Brushes.Black, xx2, yy - 12)
                            rx = xx2 + 15 + 5
                            xx2 = xx2 + 15 + 2
                            yy2 = 6
                            ofs = 2
                            t = 0
                        ElseIf hh.Substring(pos, 1) = "Æ" Then
                            g4.DrawString("+", fnt, Brushes.Black, xx2, yy - 14)
                            g4.DrawString("-", fnt, Brushes.Black, xx2, yy - 4)
                            xx2 = xx2 + 14
                        Else
                            g4.DrawString(hh.Substring(pos, 1), fnt, Brushes.Black, xx2, yy - 12)
                            xx2 = xx2 + 14
                        End If
                        If yy2 = 6 Then
                            ' t keeps the position of the last + or - after a √ (its left edge
                            ' plus 5), so the radical's line can stop before that sign.
                            If hh.Substring(pos, 1) = "+" Or hh.Substring(pos, 1) = "-" Then
                                t = xx2 + 5 - 14
                            End If
                        End If
                    Next
                    If yy2 = 6 Then
                        ' For "√3+1" starting at X, rx = X+20, the + sits at X+31 so t = X+36, and
                        ' b = X+64. Since b > t, the line covers only X+20 to X+36, over the 3.
                        ' Without a sign, the line runs to b.
                        b = xx2 + 5
                        If b > t And t > 0 Then
                            g4.DrawLine(pen1b, rx, yy - 11, t, yy - 11)
                        Else
                            g4.DrawLine(pen1b, rx, yy - 11, b, yy - 11)
                        End If
                    End If
                    ' Denominators x, 2x and 3x draw the x in fntcc lifted 5 pixels, as plain
                    ' letters are drawn, placing it 15 pixels after the digit; ofs moves the whole
                    ' denominator 2 pixels right after a √.
                    If bb = "x" Then
                        g4.DrawString(bb.ToString, fntcc, Brushes.Black, xx + xcnt + 5 + cal + ofs, 23 + yy - 12 - 5)
                    ElseIf bb = "2x" Then
                        g4.DrawString("2", fnt, Brushes.Black, xx + xcnt + 5 + cal + ofs, 23 + yy - 12)
                        g4.DrawString("x", fntcc, Brushes.Black, xx + xcnt + 5 + cal + ofs + 15, 23 + yy - 12 - 5)
                    ElseIf bb = "3x" Then
                        g4.DrawString("3", fnt, Brushes.Black, xx + xcnt + 5 + cal + ofs, 23 + yy - 12)
                        g4.DrawString("x", fntcc, Brushes.Black, xx + xcnt + 5 + cal + ofs + 15, 23 + yy - 12 - 5)
                    Else
                        g4.DrawString(bb.ToString, fnt, Brushes.Black, xx + xcnt + 5 + cal + ofs, 23 + yy - 12)
                    End If
                    ' The bar length follows the numerator. For "√3+1" (4 characters), zw = 57 and
                    ' the bar ends at +70 including yy2; the cursor moves 57+12+6 = 75 and zcnt
                    ' goes up 5.
                    zw = hh.ToString.Length * 13 + 5
                    g4.DrawLine(pen1b, xx + xcnt + 5, 25 + yy - 12, xx + xcnt + zw + 7 + yy2, 25 + yy - 12)
                    xcnt = xcnt + zw + 7 + 5 + yy2
                    zcnt = zcnt + hh.ToString.Length + 1
                End If
            Else
                g4.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + xcnt, yy)
                ' Other characters use fnt. When LenB equals the length they take 14 pixels and
                ' one unit; otherwise they take two units and 28 pixels, or 12 pixels for °.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xcnt = xcnt + 14
                    zcnt += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xcnt = xcnt + 12
                    Else
                        xcnt = xcnt + 28
                    End If
                    zcnt = zcnt + 2
                End If
            End If
            ' Wrap test: with su = 20, a line breaks once zcnt reaches 40 or xcnt passes 540
            ' pixels. The test runs after drawing, so the glyph that crosses the limit stays on
            ' the current line.
            If zcnt >= (su * 2) Or xcnt > (27 * su) Then
                ' If the next character is one of these commas or full stops, it is drawn at the
                ' end of this line instead of starting the next one. st is padded by one and
                ' shifted, and the Remove below then drops the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g4.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xcnt, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                lastx = xcnt
                zcnt = 0
                yy = yy + df
                xcnt = 0
            End If
            ' Drops the character just handled, or the closing marker of a run or fraction.
            st = st.Remove(0, 1)
        Next fcl
    End Sub
    ''' <summary>
    ''' Mirrors gyou4 step for step but draws through g. The offsets, widths, wrap test and padding
    ''' must stay identical in both methods.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim roop, fcl, yy2, xx2, xcnt, lastx, pos As Integer
        Dim k, t, b, zw, cal, zcnt, rx, ofs As Integer
        Dim fw, sp As String
        Dim df As Integer = 40
        yy = 12 + yy
        xcnt = 0
        zcnt = 0
        For fcl = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + xcnt, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xcnt = xcnt + 22
                Else
                    xcnt = xcnt + 15
                End If
                zcnt += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + xcnt + 3, yy)
                xcnt = xcnt + 12
                zcnt += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' The padding matters: this pass consumes fw.Length+2 characters at once, and
                ' three spaces plus fw.Length+2 more keep st longer than the passes still to run.
                st = st.Remove(0, 1) + "   "
                k = st.IndexOf("&")
                fw = Strings.Left(st, k)
                sp = ""
                For roop = 1 To fw.Length + 2
                    sp += " "
                Next
                st = st.Remove(0, k) + sp
                g.DrawString("√", fnt, Brushes.Black, xx + xcnt + 3, yy)
                g.DrawString(fw, fnt, Brushes.Black, xx + xcnt + 3 + 19, yy)
                xcnt = xcnt + fw.Length * 16 + 24
                zcnt = zcnt + fw.Length + 1
                g.DrawLine(pen1b, xx + xcnt - fw.Length * 16, yy + 1, xx + xcnt, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                k = st.IndexOf("@")
                fw = Strings.Left(st, k)
                sp = ""
                For roop = 1 To fw.Length + 2
                    sp += " "
                Next
                st = st.Remove(0, k) + sp
                g.DrawString(fw, fnt, Brushes.Black, xx + xcnt + 3, yy)
                xcnt = xcnt + fw.Length * 16
                zcnt = zcnt + fw.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                k = st.IndexOf("¢")
                fw = Strings.Left(st, k)
                sp = ""
                For roop = 1 To fw.Length + 2
                    sp += " "
                Next
                st = st.Remove(0, k) + sp
                g.DrawString(fw, fnt, Brushes.Black, xx + xcnt + 3, yy)
                xcnt = xcnt + fw.Length * 16
                zcnt = zcnt + fw.Length
                If fw.Length = 2 Then
                    g.DrawArc(pen1b, xx + xcnt - (fw.Length * 8) - 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + xcnt - (fw.Length * 8) - 17, yy - 2, 40, 10, 185, 170)
                End If

            ElseIf Strings.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) + "   "
                k = st.IndexOf("£")
                fw = Strings.Left(st, k)
                sp = ""
                For roop = 1 To fw.Length + 2
                    sp += " "
                Next
                st = st.Remove(0, k) + sp
                g.DrawString(fw, fnti, Brushes.Black, xx + xcnt + 3, yy)
                If fw.Length = LenB(fw) Then
                    xcnt = xcnt + fw.Length * 32
                    zcnt = zcnt + fw.Length
                Else
                    xcnt = xcnt + ((LenB(fw) - fw.Length) * 32) + ((fw.Length - (LenB(fw) - fw.Length)) * 14)
                    zcnt = zcnt + (LenB(fw) - fw.Length) + ((fw.Length - (LenB(fw) - fw.Length)) / 2)
                End If

            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fnt, Brushes.Black, xx + xcnt + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + xcnt + 3, yy + 8)
                xcnt = xcnt + 17
                zcnt += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + xcnt + 3, yy)
                xcnt = xcnt + 12
                zcnt += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' A fraction pads st in three steps, with spaces and Space(hh.Length+bb.Length),
                ' to cover the hh, /, bb and closing # that this one pass consumes.
                st = st.Remove(0, 1) + " "
                k = st.IndexOf("/")
                Dim hh As String = Strings.Left(st, k)
                st = st.Remove(0, k + 1) + "   　  "
                k = st.IndexOf("#")
                Dim bb As String = Strings.Left(st, k)
                st = st.Remove(0, k) + "    　 " + Space(hh.Length + bb.Length)
                If hh = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + xcnt, yy)
                    xcnt = xcnt + 15
                    zcnt += 1
                ElseIf bb = "1" Then
                    g.DrawString(hh, fnt, Brushes.Black, xx + xcnt, yy)
                    xcnt = xcnt + hh.Length * 15
                    zcnt = zcnt + hh.ToString.Length
                ElseIf hh.ToString.Length < bb.ToString.Length Then
                    cal = (bb.ToString.Length - hh.ToString.Length) * 7
                    If hh = "x" Then
                        g.DrawString(hh.ToString, fnt, Brushes.Black, xx + xcnt + 5 + cal, yy - 12 - 5)
                    Else
                        g.DrawString(hh.ToString, fnt, Brushes.Black, xx + xcnt + 5 + cal, yy - 12)
                    End If
                    g.DrawString(bb.ToString, fnt, Brushes.Black, xx + xcnt + 5, 23 + yy - 12)
                    zw = bb.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + xcnt + 5, 25 + yy - 12, xx + xcnt + zw + 7, 25 + yy - 12)
                    xcnt = xcnt + zw + 7 + 5
                    zcnt = zcnt + bb.ToString.Length + 1
                Else
                    cal = (hh.ToString.Length - bb.ToString.Length) * 7
                    xx2 = xx + xcnt + 5
                    yy2 = 0
                    rx = 0
                    b = 0
                    ofs = 0
                    t = 0
                    For pos = 0 To hh.Length - 1
                        If hh.Substring(pos, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, xx2, yy - 12)
                            rx = xx2 + 15 + 5
                            xx2 = xx2 + 15 + 2
                            yy2 = 6
                            ofs = 2
                            t = 0
                        ElseIf hh.Substring(pos, 1) = "Æ" Then
                            g.DrawString("+", fnt, Brushes.Black, xx2, yy - 14)
                            g.DrawString("-", fnt, Brushes.Black, xx2, yy - 4)
                            xx2 = xx2 + 14
                        Else
                            g.DrawString(hh.Substring(pos, 1), fnt, Brushes.Black, xx2, yy - 12)
                            xx2 = xx2 + 14
                        End If
                        If yy2 = 6 Then
                            If hh.Substring(pos, 1) = "+" Or hh.Substring(pos, 1) = "-" Then
                                t = xx2 + 5 - 14
                            End If
                        End If
                    Next
                    ' The radical line is drawn only when the numerator contains √; without one,
                    ' ofs and yy2 stay 0 and the bar keeps its plain width.
                    If yy2 = 6 Then
                        b = xx2 + 5
                        If b > t And t > 0 Then
                            g.DrawLine(pen1b, rx, yy - 11, t, yy - 11)
                        Else
                            g.DrawLine(pen1b, rx, yy - 11, b, yy - 11)
                        End If
                    End If
                    If bb = "x" Then
                        g.DrawString(bb.ToString, fntcc, Brushes.Black, xx + xcnt + 5 + cal + ofs, 23 + yy - 12 - 5)
                    ElseIf bb = "2x" Then
                        g.DrawString("2", fnt, Brushes.Black, xx + xcnt + 5 + cal + ofs, 23 + yy - 12)
                        g.DrawString("x", fntcc, Brushes.Black, xx + xcnt + 5 + cal + ofs + 15, 23 + yy - 12 - 5)
                    ElseIf bb = "3x" Then
                        g.DrawString("3", fnt, Brushes.Black, xx + xcnt + 5 + cal + ofs, 23 + yy - 12)
                        g.DrawString("x", fntcc, Brushes.Black, xx + xcnt + 5 + cal + ofs + 15, 23 + yy - 12 - 5)
                    Else
                        g.DrawString(bb.ToString, fnt, Brushes.Black, xx + xcnt + 5 + cal + ofs, 23 + yy - 12)
                    End If
                    zw = hh.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + xcnt + 5, 25 + yy - 12, xx + xcnt + zw + 7 + yy2, 25 + yy - 12)
                    xcnt = xcnt + zw + 7 + 5 + yy2
                    zcnt = zcnt + hh.ToString.Length + 1
                End If
            Else
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + xcnt, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xcnt = xcnt + 14
                    zcnt += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xcnt = xcnt + 12
                    Else
                        xcnt = xcnt + 28
                    End If
                    zcnt = zcnt + 2
                End If
            End If
            ' zcnt resets together with xcnt, so both limits count from the start of each line.
            If zcnt >= (su * 2) Or xcnt > (27 * su) Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xcnt, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                lastx = xcnt
                zcnt = 0
                yy = yy + df
                xcnt = 0
            End If
            st = st.Remove(0, 1)
        Next fcl
    End Sub
End Class
