' Renders a marked-up string one character at a time onto a drawing surface, turning inline codes
' into radicals, fractions, plus-minus signs, digits, arc-topped runs and italic runs, and wraps
' lines by width. gyou2pg draws on pg and gyou23 draws on g3 under nearly the same rules. Both
' read the shared fonts fnt, fntcc and fntt and the pen pen1b, and gyou2pg also uses fnti, so
' these must exist before either method is called. twoone projects point C onto the line through A
' and B and returns the foot point. Depending on kaku, it also draws the connecting segment and a
' right-angle mark on g.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each pass reads the first character of st, draws it or the markup block it opens, advances
    ''' the pen offset x and the cell count moji, and then removes one character from the front. The
    ''' For bound is fixed at the original length, so branches that swallow several characters pad
    ''' st with spaces; every later pass then still has a character, and those blanks are drawn
    ''' after the real text. The codes are "&amp;...&amp;", "@...@", "¢...¢", "£...£", "#a/b#", "Æ",
    ''' "^" and "~".
    ''' </summary>
    Sub gyou2pg(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim lln As Integer = 40
        Dim u As Integer
        Dim mojimoji As Integer
        ' The start point moves down 12 pixels, and numerators and lowercase letters are then
        ' drawn at negative offsets from this shifted yy.
        yy = 12 + yy
        Dim x As Integer = 0
        Dim moji As Integer = 0
        For u = 1 To st.Length
            ' Lowercase ASCII letters use fntcc, raised 6 pixels, and count as one half-width cell
            ' each.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                pg.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                moji = moji + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' "~" here and "^" further down draw the digits 3 and 2 in fntt, 3 pixels right,
                ' with a 12-pixel advance and one cell each.
                pg.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                moji = moji + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' After the opener is dropped, n is the index of the closing "&", so jj is the
                ' text under the radical. Removing n characters leaves the closer at the front for
                ' the Remove at the end of the pass. The closing marker must be present, because a
                ' negative n makes Strings.Left throw.
                st = st.Remove(0, 1) & "   "
                Dim n As Integer
                n = st.IndexOf("&")
                Dim jj As String
                jj = Strings.Left(st, n)
                Dim kk As String = ""
                For i As Integer = 1 To jj.Length + 2
                    kk = kk & " "
                Next i
                st = st.Remove(0, n) & kk

                ' The advance is 16 pixels per radicand character plus 24, and moji counts one
                ' extra cell for the sign. For example, jj "3" advances x by 40 and moji by 2.
                pg.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                pg.DrawString(jj, fnt, Brushes.Black, xx + x + 3 + 19, yy)
                x = x + (jj.Length * 16) + 24
                moji = moji + jj.Length + 1

                ' x already includes the advance, so this overline spans the last jj.Length*16
                ' pixels of the block at the radicand's top edge; for "3" it runs from old x+24 to
                ' old x+40.
                pg.DrawLine(pen1b, xx + x - jj.Length * 16, yy + 1, xx + x, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' "@" consumes its delimiters the same way as "&" but draws the run with no
                ' decoration, at 16 pixels and one cell per character.
                st = st.Remove(0, 1) & "   "
                Dim n As Integer
                n = st.IndexOf("@")
                Dim jj As String
                jj = Strings.Left(st, n)
                Dim kk As String = ""
                For i As Integer = 1 To jj.Length + 2
                    kk = kk & " "
                Next i
                st = st.Remove(0, n) & kk

                pg.DrawString(jj, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + (jj.Length * 16)
                moji = moji + jj.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                Dim n As Integer
                n = st.IndexOf("¢")
                Dim jj As String
                jj = Strings.Left(st, n)
                Dim kk As String = ""
                For i As Integer = 1 To jj.Length + 2
                    kk = kk & " "
                Next i
                st = st.Remove(0, n) & kk

                pg.DrawString(jj, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + (jj.Length * 16)
                moji = moji + jj.Length

                ' A start angle of 185 and a sweep of 170 give the upper half of a 10-pixel-tall
                ' ellipse. x has already moved past the run, so xx + x - jj.Length*8 is the run's
                ' middle. A two-character run gets a 24-pixel arc starting 8 pixels left of the
                ' middle; any other length gets a 40-pixel arc starting 17 pixels left.
                If jj.Length = 2 Then
                    pg.DrawArc(pen1b, xx + x - jj.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                Else
                    pg.DrawArc(pen1b, xx + x - jj.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                End If
            ElseIf Strings.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) & "   "
                Dim n As Integer
                n = st.IndexOf("£")
                Dim jj As String
                jj = Strings.Left(st, n)
                Dim kk As String = ""
                For i As Integer = 1 To jj.Length + 2
                    kk = kk & " "
                Next i
                st = st.Remove(0, n) & kk

                pg.DrawString(jj, fnti, Brushes.Black, xx + x + 3, yy)
                ' The code treats LenB(jj) - jj.Length as the number of wide characters, giving
                ' each 32 pixels and one cell, while the rest get 14 pixels and half a cell. When
                ' the two lengths are equal, every character takes 32 pixels.
                If jj.Length = LenB(jj) Then
                    x = x + (jj.Length * 32)
                    moji = moji + jj.Length
                Else
                    ' Example: length 3 with LenB 5 gives two wide characters, so x grows by 64 +
                    ' 14 = 78. moji grows by 2.5, which rounds to even when stored, so moji goes
                    ' from 0 to 2.
                    x = x + ((LenB(jj) - jj.Length) * 32) + ((jj.Length - (LenB(jj) - jj.Length)) * 14)
                    moji = moji + (LenB(jj) - jj.Length) + (jj.Length - (LenB(jj) - jj.Length)) / 2
                End If
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' "Æ" stacks "+" over "-" 10 pixels apart inside one 17-pixel cell.
                pg.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                pg.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                moji = moji + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                pg.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                moji = moji + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' After the opener is dropped, the first "/" ends the numerator bunsi and the next
                ' "#" ends the denominator bunbo. The closing "#" is left in front for the
                ' end-of-pass Remove. The appended blanks, which include full-width spaces and one
                ' space per numerator and denominator character, cover the remaining passes of the
                ' fixed loop. Both the "/" and the closing "#" are required.
                st = st.Remove(0, 1) & " "

                Dim hensu As Integer
                Dim bunsi As String
                hensu = st.IndexOf("/")
                bunsi = Strings.Left(st, hensu)
                st = st.Remove(0, hensu + 1) & "   　  "
                Dim bunbo As String
                hensu = st.IndexOf("#")
                bunbo = Strings.Left(st, hensu)
                st = st.Remove(0, hensu) & "    　 " & Space(bunsi.Length + bunbo.Length)

                ' A numerator of exactly "0" draws only "0", and a denominator of exactly "1"
                ' draws the numerator inline at 15 pixels per character; every other fraction is
                ' stacked.
                If bunsi = "0" Then
                    pg.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    moji = moji + 1
                ElseIf bunbo = "1" Then '分母が1のとき
                    pg.DrawString(bunsi, fnt, Brushes.Black, xx + x, yy)
                    x = x + (bunsi.Length * 15)
                    moji = moji + bunsi.ToString.Length
                Else
                    ' For a shorter numerator, kabusi3 centres it over the denominator at 7
                    ' pixels, half a character, per unit of length difference. The numerator sits
                    ' 12 pixels above yy, or 17 for a lone "x" in fntcc, and the denominator sits
                    ' 11 pixels below.
                    If bunsi.ToString.Length < bunbo.ToString.Length Then
                        Dim kabusi3 As Integer
                        kabusi3 = (bunbo.ToString.Length - bunsi.ToString.Length) * 7
                        If bunsi = "x" Then
                            pg.DrawString(bunsi.ToString, fntcc, Brushes.Black, xx + x + 5 + kabusi3, yy - 12 - 5)
                        Else
                            pg.DrawString(bunsi.ToString, fnt, Brushes.Black, xx + x + 5 + kabusi3, yy - 12)
                        End If
                        pg.DrawString(bunbo.ToString, fnt, Brushes.Black, xx + x + 5, 23 + yy - 12)

                        Dim haba As Integer = bunbo.ToString.Length * 13 + 5
                        pg.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + haba + 7, 25 + yy - 12)


                        ' Example "#1/25#": kabusi3 is 7 and haba is 31, so the bar runs from x+5
                        ' to x+38, x advances 43 and moji advances 3.
                        x = x + haba + 7 + 5
                        moji = moji + bunbo.ToString.Length + 1
                    Else
                        Dim kabusi As Integer
                        ' Here kabusi centres the denominator under the longer numerator, which is
                        ' drawn one character at a time so that a "√" or "Æ" inside it renders
                        ' properly.
                        kabusi = (bunsi.ToString.Length - bunbo.ToString.Length) * 7

                        '分子に√や±が入っているときの処理

                        Dim xbunsi As Integer
                        Dim i As Integer
                        Dim fflg As Integer
                        Dim fflg2 As Integer
                        Dim fflg3 As Integer
                        Dim ko As Integer
                        Dim fflg4 As Integer

                        ' xbunsi is the running pen position. After a "√", fflg becomes 6 (extra
                        ' bar width and advance), fflg4 becomes 2 (denominator shift), fflg2 marks
                        ' the overline start 20 pixels past the sign, and ko is reset.
                        xbunsi = xx + x + 5
                        fflg = 0
                        fflg2 = 0
                        fflg3 = 0
                        fflg4 = 0
                        ko = 0

                        For i = 0 To bunsi.Length - 1
                            If bunsi.Substring(i, 1) = "√" Then
                                pg.DrawString("√", fnt, Brushes.Black, xbunsi, yy - 12)
                                fflg2 = xbunsi + 15 + 5
                                xbunsi = xbunsi + 15 + 2
                                fflg = 6
                                fflg4 = 2
                                ko = 0
                            ElseIf bunsi.Substring(i, 1) = "Æ" Then
                                pg.DrawString("+", fnt, Brushes.Black, xbunsi, yy - 14)
                                pg.DrawString("-", fnt, Brushes.Black, xbunsi, yy - 4)
                                xbunsi = xbunsi + 14
                            Else
                                pg.DrawString(bunsi.Substring(i, 1), fnt, Brushes.Black, xbunsi, yy - 12)
                                xbunsi = xbunsi + 14
                            End If

                            ' Only the last "+" or "-" after the most recent "√" survives in ko,
                            ' stored as 5 pixels right of where that sign was drawn.
                            If fflg = 6 Then
                                If bunsi.Substring(i, 1) = "+" Or bunsi.Substring(i, 1) = "-" Then
                                    ko = xbunsi + 5 - 14
                                End If
                            End If

                        Next i

                        ' The overline ends at ko when a sign followed the radical, and otherwise
                        ' 5 pixels past the numerator. Example "√3+1" starting at p: the overline
                        ' starts at p+20, "3" is drawn at p+17, "+" at p+31 so ko is p+36, and
                        ' fflg3 is p+64, so the bar covers only the 3.
                        If fflg = 6 Then
                            fflg3 = xbunsi + 5
                            If fflg3 > ko And ko > 0 Then
                                pg.DrawLine(pen1b, fflg2, yy - 11, ko, yy - 11)
                            Else
                                pg.DrawLine(pen1b, fflg2, yy - 11, fflg3, yy - 11)
                            End If


                        End If


                        '分母をかく

                        pg.DrawString(bunbo.ToString, fnt, Brushes.Black, xx + x + 5 + kabusi + fflg4, 23 + yy - 12)

                        ' Example "#12/5#": kabusi is 7, so the denominator sits at x+12. haba is
                        ' 31, so the bar runs from x+5 to x+38, and x advances 43.
                        Dim haba As Integer = bunsi.ToString.Length * 13 + 5
                        pg.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + haba + 7 + fflg, 25 + yy - 12)


                        x = x + haba + 7 + 5 + fflg
                        moji = moji + bunsi.ToString.Length + 1
                    End If
                End If
            Else
                ' A character whose length equals LenB advances 14 pixels and one cell. Any other
                ' character counts as two cells and advances 28 pixels, except "°", which advances
                ' 12.
                pg.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    moji = moji + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else

                        x = x + 28
                    End If
                    moji = moji + 2
                End If
            End If

            ' moji counts half-width cells, so su is the line length in full-width cells. With su
            ' = 10, the line breaks once moji reaches 20 or x passes 270. A following "。", "，",
            ' "," or "｡" is first drawn at the end of this line rather than opening the next one.
            If moji >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    pg.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    ' Appending a blank and dropping the current character brings the punctuation
                    ' to the front, so the final Remove of this pass consumes it while the string
                    ' keeps its length.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                mojimoji = x
                moji = 0
                yy = yy + lln
                x = 0
            End If
            st = st.Remove(0, 1)
        Next u
    End Sub

    ''' <summary>
    ''' This method lays out text exactly as gyou2pg does, but on g3. It has no "£" case, every "¢"
    ''' arc is 24 pixels wide, and a denominator of exactly "x" is drawn in fntcc raised 5 pixels,
    ''' like a lone-"x" numerator.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim lln As Integer = 40
        Dim u As Integer
        Dim mojimoji As Integer
        yy = 12 + yy
        Dim x As Integer = 0
        Dim moji As Integer = 0
        For u = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                moji = moji + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                moji = moji + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                Dim n As Integer
                n = st.IndexOf("&")
                Dim jj As String
                jj = Strings.Left(st, n)
                Dim kk As String = ""
                For i As Integer = 1 To jj.Length + 2
                    kk = kk & " "
                Next i
                st = st.Remove(0, n) & kk

                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                g3.DrawString(jj, fnt, Brushes.Black, xx + x + 3 + 19, yy)
                x = x + (jj.Length * 16) + 24
                moji = moji + jj.Length + 1

                g3.DrawLine(pen1b, xx + x - jj.Length * 16, yy + 1, xx + x, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                Dim n As Integer
                n = st.IndexOf("@")
                Dim jj As String
                jj = Strings.Left(st, n)
                Dim kk As String = ""
                For i As Integer = 1 To jj.Length + 2
                    kk = kk & " "
                Next i
                st = st.Remove(0, n) & kk

                g3.DrawString(jj, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + (jj.Length * 16)
                moji = moji + jj.Length
            ElseIf Strings.Left(st, 1) = "¢" Then

                st = st.Remove(0, 1) & "   "
                Dim n As Integer
                n = st.IndexOf("¢")
                Dim jj As String
                jj = Strings.Left(st, n)
                Dim kk As String = ""
                For i As Integer = 1 To jj.Length + 2
                    kk = kk & " "
                Next i
                st = st.Remove(0, n) & kk

                g3.DrawString(jj, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + (jj.Length * 16)
                moji = moji + jj.Length
                ' Whatever the run length, the arc here is 24 pixels wide and starts 8 pixels left
                ' of the run's middle.
                g3.DrawArc(pen1b, xx + x - jj.Length * 8 - 8, yy - 2, 24, 10, 185, 170)

            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                moji = moji + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                moji = moji + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & " "

                Dim hensu As Integer
                Dim bunsi As String
                hensu = st.IndexOf("/")
                bunsi = Strings.Left(st, hensu)
                st = st.Remove(0, hensu + 1) & "   　  "
                Dim bunbo As String
                hensu = st.IndexOf("#")
                bunbo = Strings.Left(st, hensu)
                st = st.Remove(0, hensu) & "    　 " & Space(bunsi.Length + bunbo.Length)

                If bunsi = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    moji = moji + 1
                ElseIf bunbo = "1" Then '分母が1のとき
                    g3.DrawString(bunsi, fnt, Brushes.Black, xx + x, yy)
                    x = x + (bunsi.Length * 15)
                    moji = moji + bunsi.ToString.Length
                Else
                    If bunsi.ToString.Length < bunbo.ToString.Length Then
                        Dim kabusi3 As Integer
                        kabusi3 = (bunbo.ToString.Length - bunsi.ToString.Length) * 7
                        If bunsi = "x" Then
                            g3.DrawString(bunsi.ToString, fntcc, Brushes.Black, xx + x + 5 + kabusi3, yy - 12 - 5)
                        Else
                            g3.DrawString(bunsi.ToString, fnt, Brushes.Black, xx + x + 5 + kabusi3, yy - 12)
                        End If
                        ' This lift of 5 pixels in fntcc matches the treatment of a lone "x"
                        ' numerator just above.
                        If bunbo = "x" Then
                            g3.DrawString(bunbo.ToString, fntcc, Brushes.Black, xx + x + 5, 23 + yy - 12 - 5)
                        Else
                            g3.DrawString(bunbo.ToString, fnt, Brushes.Black, xx + x + 5, 23 + yy - 12)
                        End If

                        Dim haba As Integer = bunbo.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + haba + 7, 25 + yy - 12)


                        x = x + haba + 7 + 5
                        moji = moji + bunbo.ToString.Length + 1
                    Else
                        Dim kabusi As Integer
                        kabusi = (bunsi.ToString.Length - bunbo.ToString.Length) * 7

                        '分子に√や±が入っているときの処理

                        Dim xbunsi As Integer
                        Dim i As Integer
                        Dim fflg As Integer
                        Dim fflg2 As Integer
                        Dim fflg3 As Integer
                        Dim ko As Integer
                        Dim fflg4 As Integer

                        xbunsi = xx + x + 5
                        fflg = 0
                        fflg2 = 0
                        fflg3 = 0
                        fflg4 = 0
                        ko = 0

                        For i = 0 To bunsi.Length - 1
                            If bunsi.Substring(i, 1) = "√" Then
                                g3.DrawString("√", fnt, Brushes.Black, xbunsi, yy - 12)
                                fflg2 = xbunsi + 15 + 5
                                xbunsi = xbunsi + 15 + 2
                                fflg = 6
                                fflg4 = 2
                                ko = 0
                            ElseIf bunsi.Substring(i, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, xbunsi, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, xbunsi, yy - 4)
                                xbunsi = xbunsi + 14
                            Else
                                g3.DrawString(bunsi.Substring(i, 1), fnt, Brushes.Black, xbunsi, yy - 12)
                                xbunsi = xbunsi + 14
                            End If

                            If fflg = 6 Then
                                If bunsi.Substring(i, 1) = "+" Or bunsi.Substring(i, 1) = "-" Then
                                    ko = xbunsi + 5 - 14
                                End If
                            End If

                        Next i

                        If fflg = 6 Then
                            fflg3 = xbunsi + 5
                            If fflg3 > ko And ko > 0 Then
                                g3.DrawLine(pen1b, fflg2, yy - 11, ko, yy - 11)
                            Else
                                g3.DrawLine(pen1b, fflg2, yy - 11, fflg3, yy - 11)
                            End If


                        End If


                        '分母をかく

                        If bunbo = "x" Then
                            ' The same "x" rule applies under a long numerator, with kabusi
                            ' centring the denominator and fflg4 moving it 2 pixels right when the
                            ' numerator holds a radical.
                            g3.DrawString(bunbo.ToString, fntcc, Brushes.Black, xx + x + 5 + kabusi + fflg4, 23 + yy - 12 - 5)
                        Else
                            g3.DrawString(bunbo.ToString, fnt, Brushes.Black, xx + x + 5 + kabusi + fflg4, 23 + yy - 12)
                        End If


                        Dim haba As Integer = bunsi.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + haba + 7 + fflg, 25 + yy - 12)


                        x = x + haba + 7 + 5 + fflg
                        moji = moji + bunsi.ToString.Length + 1
                    End If
                End If
            Else
                ' With no "£" branch in this method, "£" reaches this branch and is drawn as a
                ' single character.
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    moji = moji + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else

                        x = x + 28
                    End If
                    moji = moji + 2
                End If
            End If

            If moji >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                mojimoji = x
                moji = 0
                yy = yy + lln
                x = 0
            End If
            st = st.Remove(0, 1)
        Next u
    End Sub

    ' 1次関数
    Function twoone(ax As Integer, ay As Integer, bx As Integer, by As Integer, cx As Integer, cy As Integer, kaku As Integer) As Integer()
        ' The result is the foot of the perpendicular from C to line AB, stored in c(1) and c(2),
        ' with c(0) left at 0. It is B + t(A - B) with t = ((C - B)·(A - B)) / |A - B|², expanded
        ' over the common denominator a. Example: A(0,0), B(10,0) and C(3,5) give a = 100 and b =
        ' 300, so the foot is (3, 0).
        Dim a As Integer
        Dim b As Integer
        Dim c(2) As Integer

        ' The powers are Double values rounded into Integer on assignment, so coordinates whose
        ' products leave Integer range overflow here.
        a = (ay - by) ^ 2 + (ax - bx) ^ 2
        b = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx + (ax - bx) ^ 2 * cx
        ' The Double quotient is rounded to the nearest whole pixel, with ties going to even.
        c(1) = b / a
        ' y is the y part of the same projection, so AB may be vertical. A equal to B gives a
        ' non-finite value that throws when stored in the Integer array.
        c(2) = ((cx - bx) * (ax - bx) * (ay - by) + (ax - bx) ^ 2 * by + (ay - by) ^ 2 * cy) / a

        ' With kaku 0, the point is only returned; with 1, a segment is drawn from C to the foot
        ' with pen2b; 2 and 3 add a right-angle mark on opposite sides of that segment.
        Select Case kaku
            Case 0
            Case 1
                g.DrawLine(pen2b, cx, cy, c(1), c(2))
            Case 2
                g.DrawLine(pen2b, cx, cy, c(1), c(2))
                ' 矢印描画
                Dim ctheta As Single = CSng(Math.Atan2(cy - c(2), cx - c(1)) / Math.PI * 180)
                Dim ccl As Integer = 20
                ' The mark is two sides of a 20-pixel square at the foot, with one corner 20
                ' pixels toward C, one 20 pixels at +90 degrees, and the far corner 20 × 1.41
                ' pixels out on the 45-degree diagonal. In the example these are (3,20), (-17,0)
                ' and (-17,20).
                Dim ctx As Integer = c(1) + ccl * Math.Cos(ctheta / 180 * Math.PI)
                Dim cty As Integer = c(2) + ccl * Math.Sin(ctheta / 180 * Math.PI)
                Dim clx As Integer = ccl * Math.Cos((90 + ctheta) / 180 * Math.PI)
                Dim cly As Integer = ccl * Math.Sin((90 + ctheta) / 180 * Math.PI)
                clx += c(1)
                cly += c(2)
                Dim crx As Integer = ccl * 1.41 * Math.Cos((ctheta + 45) / 180 * Math.PI)
                Dim cry As Integer = ccl * 1.41 * Math.Sin((ctheta + 45) / 180 * Math.PI)
                crx += c(1)
                cry += c(2)
                g.DrawLine(pen1b, ctx, cty, crx, cry)
                g.DrawLine(pen1b, clx, cly, crx, cry)
            Case 3
                g.DrawLine(pen2b, cx, cy, c(1), c(2))
                ' 矢印描画
                Dim ctheta As Single = CSng(Math.Atan2(cy - c(2), cx - c(1)) / Math.PI * 180)
                Dim ccl As Integer = 20
                Dim ctx As Integer = c(1) + ccl * Math.Cos(ctheta / 180 * Math.PI)
                Dim cty As Integer = c(2) + ccl * Math.Sin(ctheta / 180 * Math.PI)
                ' Case 3 mirrors the mark with -90 and -45 degrees, putting the square on the
                ' other side of the segment.
                Dim clx As Integer = ccl * Math.Cos((-90 + ctheta) / 180 * Math.PI)
                Dim cly As Integer = ccl * Math.Sin((-90 + ctheta) / 180 * Math.PI)
                clx += c(1)
                cly += c(2)
                Dim crx As Integer = ccl * 1.41 * Math.Cos((ctheta - 45) / 180 * Math.PI)
                Dim cry As Integer = ccl * 1.41 * Math.Sin((ctheta - 45) / 180 * Math.PI)
                crx += c(1)
                cry += c(2)
                g.DrawLine(pen1b, ctx, cty, crx, cry)
                g.DrawLine(pen1b, clx, cly, crx, cry)
        End Select

        ' The point is returned for every kaku value, including values outside 0 to 3, which draw
        ' nothing.
        twoone = c
    End Function

End Class
