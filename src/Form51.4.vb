' Lays out and draws a run of text that mixes plain characters with inline math markup, wrapping
' it into lines. gyou2pg draws through pg and gyou23 through g3, and each keeps a pixel offset and
' a column count. Both read st from its front, act on the first character, and delete one
' character per pass. A delimited marker such as &...&, @...@, ¢...¢ or #num/den# consumes its
' whole body in one pass and pads st with spaces so later passes still find characters. After
' every pass the column count is checked against twice su and the pixel offset against 27 times
' su, and on overflow drawing moves 40 px down and restarts at xx.
Partial Public Class Form51
    Inherits Form

    ''' <summary>
    ''' Draws st from (xx, yy) in lines su double columns wide. littou is the pixel offset from xx
    ''' and kotsuu the columns used on the current line, where most characters cost one column and
    ''' wide ones two. The loop runs exactly the original st.Length times, however many characters a
    ''' marker swallows, so trailing passes draw the padding spaces.
    ''' </summary>
    Public Sub gyou2pg(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' Vertical distance between wrapped lines, in pixels.
        Const gc = 40
        Dim littou As Integer
        Dim kotsuu As Integer
        Dim kotsu2 As Integer
        Dim ci As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim i5 As Integer
        Dim i6 As Integer
        Dim hi4 As Integer
        Dim kotsu3 As Integer
        Dim yoko3 As Integer
        Dim gou As Integer
        Dim hi3 As Integer
        Dim So As Integer
        Dim rue, Sien, kengo, sp As String
        ' Fraction numerators are drawn 12 px above the text row, so after this shift the first
        ' numerator lands at the yy the caller passed.
        yy += 12 ' 先頭
        littou = 0 ' 列頭
        kotsuu = 0 ' 行数
        Dim jj As Integer
        ' jj is never read and only bounds the pass count. Each pass removes the head character at
        ' the bottom of the loop, so st must never be empty there; this is why every marker branch
        ' appends spaces.
        For jj = 1 To st.Length
            ' Letters in this range use fntcc and are raised 6 px. m and w take 22 px and all
            ' others 15 px, each counting as one column.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then '''アルファベット大小
                pg.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + littou, yy - 6)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    littou += 22
                Else
                    littou += 15
                End If
                kotsuu += 1
            Else
                ' ~ and ^ (below) are shorthands for a small 3 and a small 2 in fntt, each 12 px
                ' wide and one column.
                If Strings.Left(st, 1) = "~" Then
                    pg.DrawString("3", fntt, Brushes.Black, xx + littou + 3, yy)
                    littou += 12
                    kotsuu += 1
                Else
                    ' Square root marker &body&. For "&ab&x": the opening & is stripped, i2 finds
                    ' the closing & at 2, rue is "ab", and st becomes "&x" plus padding, so the
                    ' bottom Remove drops the closing &.
                    If Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) & "   "
                        i2 = st.IndexOf("&")
                        ' With no closing &, IndexOf returns -1 and Strings.Left throws an
                        ' ArgumentException; the same holds for the @, ¢ and £ markers.
                        rue = Strings.Left(st, i2)
                        Sien = ""
                        For i4 = 1 To rue.Length + 2
                            Sien += " "
                        Next i4
                        ' The padding is rue.Length + 2 spaces plus the 3 added above, which is
                        ' more than the body and delimiters this pass removes. This keeps st
                        ' non-empty for the remaining fixed number of passes.
                        st = st.Remove(0, i2) & Sien
                        pg.DrawString("√", fnt, Brushes.Black, xx + littou + 3, yy)
                        pg.DrawString(rue, fnt, Brushes.Black, xx + littou + 3 + 19, yy)
                        ' The √ glyph takes 24 px and each body character 16 px, so "ab" advances
                        ' 56 px and 3 columns. The overline then covers only the last 32 px, over
                        ' the body.
                        littou += rue.Length * 16 + 24
                        kotsuu += rue.Length + 1
                        pg.DrawLine(pen1b, xx + littou - rue.Length * 16, yy + 1, xx + littou, yy + 1)
                    Else
                        ' Plain group @body@: drawn as one string at 16 px and one column per
                        ' character, with no decoration.
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) & "   "
                            i2 = st.IndexOf("@")
                            rue = Strings.Left(st, i2)
                            Sien = ""
                            For i4 = 1 To rue.Length + 2
                                Sien += " "
                            Next i4
                            st = st.Remove(0, i2) & Sien
                            pg.DrawString(rue, fnt, Brushes.Black, xx + littou + 3, yy)
                            littou += rue.Length * 16
                            kotsuu += rue.Length
                        Else
                            ' Arc marker ¢body¢: the body is drawn like @ and then an arc from
                            ' 185° sweeping 170° is drawn. In GDI+ these angles run clockwise from
                            ' the x axis, so the arc is the upper half of its ellipse and sits
                            ' over the text.
                            If Strings.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) & "   "
                                i2 = st.IndexOf("¢")
                                rue = Strings.Left(st, i2)
                                Sien = ""
                                For i4 = 1 To rue.Length + 2
                                    Sien += " "
                                Next i4
                                st = st.Remove(0, i2) & Sien
                                pg.DrawString(rue, fnt, Brushes.Black, xx + littou + 3, yy)
                                littou += rue.Length * 16
                                kotsuu += rue.Length
                                ' A two-character body gets a 24 px arc starting 24 px before the
                                ' new offset. Any other length gets a 40 px arc; for three
                                ' characters it starts at end - 24 - 17 and spans end - 41 to end
                                ' - 1.
                                If rue.Length = 2 Then
                                    pg.DrawArc(pen1b, xx + littou - rue.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    pg.DrawArc(pen1b, xx + littou - rue.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' £body£ is drawn in fnti. Its width depends on how LenB(rue)
                                ' compares with rue.Length.
                                If Strings.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) & "   "
                                    i2 = st.IndexOf("£")
                                    rue = Strings.Left(st, i2)
                                    Sien = ""
                                    For i4 = 1 To rue.Length + 2
                                        Sien += " "
                                    Next i4
                                    st = st.Remove(0, i2) & Sien
                                    pg.DrawString(rue, fnti, Brushes.Black, xx + littou + 3, yy)
                                    ' When LenB equals the length, each character costs 32 px and
                                    ' one column.
                                    If rue.Length = LenB(rue) Then
                                        littou += rue.Length * 32
                                        kotsuu += rue.Length
                                    Else
                                        ' Otherwise d = LenB(rue) - rue.Length characters are
                                        ' charged 32 px each and the other rue.Length - d
                                        ' characters 14 px each. For length 3 with LenB 4, d is 1,
                                        ' giving 32 + 2*14 = 60 px.
                                        littou += (LenB(rue) - rue.Length) * 32 + (rue.Length - (LenB(rue) - rue.Length)) * 14
                                        ' The / yields a Double, and storing it in the Integer
                                        ' kotsuu rounds half to even. So a single leftover
                                        ' character adds half a column that may round away: 3 +
                                        ' 0.5 gives 4, but 2 + 0.5 gives 2.
                                        kotsuu = kotsuu + (LenB(rue) - rue.Length) + (rue.Length - (LenB(rue) - rue.Length)) / 2
                                    End If
                                Else
                                    ' Æ is drawn as + stacked over -, 17 px wide and one column.
                                    If Strings.Left(st, 1) = "Æ" Then
                                        pg.DrawString("+", fnt, Brushes.Black, xx + littou + 3, yy - 2)
                                        pg.DrawString("-", fnt, Brushes.Black, xx + littou + 3, yy + 8)
                                        littou += 17
                                        kotsuu += 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            pg.DrawString("2", fntt, Brushes.Black, xx + littou + 3, yy)
                                            littou += 12
                                            kotsuu += 1
                                        Else
                                            ' Fraction #num/den#. For "#12/5#": the # is stripped,
                                            ' kengo becomes "12" up to the /, and the / is
                                            ' removed. Sien becomes "5" up to the next #, and that
                                            ' # is left for the bottom Remove. A missing / or
                                            ' closing # makes IndexOf return -1, and Strings.Left
                                            ' then throws.
                                            If Strings.Left(st, 1) = "#" Then ''''分数
                                                st = st.Remove(0, 1) & " "
                                                i2 = st.IndexOf("/")
                                                kengo = Strings.Left(st, i2)
                                                ' Both removals are followed by padding (spaces plus
                                                ' a ChrW(12288) character) so the fixed pass count
                                                ' never exhausts st.
                                                st = st.Remove(0, i2 + 1) & "   " & ChrW(12288) & "  "
                                                i2 = st.IndexOf("#")
                                                Sien = Strings.Left(st, i2)
                                                st = st.Remove(0, i2) & "    " & ChrW(12288) & " "
                                                ' A numerator of "0" draws just 0. A denominator of
                                                ' "1" draws the numerator inline at 15 px per
                                                ' character, with no bar.
                                                If kengo = "0" Then
                                                    pg.DrawString("0", fnt, Brushes.Black, xx + littou, yy)
                                                    littou += 15
                                                    kotsuu += 1
                                                ElseIf Sien = "1" Then
                                                    ''''整数の分数
                                                    pg.DrawString(kengo, fnt, Brushes.Black, xx + littou, yy)
                                                    littou += kengo.Length * 15
                                                    kotsuu += kengo.ToString.Length
                                                Else
                                                    ' Shorter numerator: it is centred over the
                                                    ' denominator by 7 px per character of length
                                                    ' difference. An "x" numerator is drawn in fntcc and
                                                    ' raised 5 px more.
                                                    If kengo.ToString.Length < Sien.ToString.Length Then
                                                        ci = (Sien.ToString.Length - kengo.ToString.Length) * 7
                                                        If kengo = "x" Then
                                                            pg.DrawString(kengo.ToString, fntcc, Brushes.Black, xx + littou + 5 + ci, yy - 12 - 5)
                                                        Else
                                                            pg.DrawString(kengo.ToString, fnt, Brushes.Black, xx + littou + 5 + ci, yy - 12)
                                                        End If
                                                        pg.DrawString(Sien.ToString, fnt, Brushes.Black, xx + littou + 5, 23 + yy - 12)
                                                        ' The bar spans gou + 2 px from xx + littou + 5. For
                                                        ' "5/12", ci is 7 and gou is 31, so the bar runs
                                                        ' from +5 to +38, littou advances 43 px and kotsuu 3
                                                        ' columns.
                                                        gou = Sien.ToString.Length * 13 + 5
                                                        pg.DrawLine(pen1b, xx + littou + 5, 25 + yy - 12, xx + littou + gou + 7, 25 + yy - 12)
                                                        littou += gou + 7 + 5
                                                        kotsuu += Sien.ToString.Length + 1
                                                    Else
                                                        ' Numerator at least as long: its characters are
                                                        ' drawn one at a time so that a √ inside it can get
                                                        ' an overline. i3 is the running x position, and ci
                                                        ' now shifts the denominator right to centre it.
                                                        ci = (kengo.ToString.Length - Sien.ToString.Length) * 7
                                                        i3 = xx + littou + 5
                                                        hi3 = 0
                                                        i5 = 0
                                                        i6 = 0
                                                        kotsu2 = 0
                                                        So = 0
                                                        For i7 As Integer = 0 To kengo.Length - 1
                                                            ' A √ takes 17 px and marks where the overline
                                                            ' starts, 20 px after the glyph's x (i5). It also
                                                            ' adds 6 px of extra width (hi3) and shifts the
                                                            ' denominator by 2 px (kotsu2). So is reset, so only
                                                            ' signs after the latest √ count.
                                                            If kengo.Substring(i7, 1) = "√" Then
                                                                pg.DrawString("√", fnt, Brushes.Black, i3, yy - 12)
                                                                i5 = i3 + 15 + 5
                                                                i3 = i3 + 15 + 2
                                                                hi3 = 6
                                                                kotsu2 = 2
                                                                So = 0
                                                            Else
                                                                If kengo.Substring(i7, 1) = "Æ" Then
                                                                    pg.DrawString("+", fnt, Brushes.Black, i3, yy - 14)
                                                                    pg.DrawString("-", fnt, Brushes.Black, i3, yy - 4)
                                                                    i3 = i3 + 14
                                                                Else
                                                                    pg.DrawString(kengo.Substring(i7, 1), fnt, Brushes.Black, i3, yy - 12)
                                                                    i3 = i3 + 14
                                                                End If
                                                            End If
                                                            ' After a √, each + or - sets So to 5 px past that
                                                            ' sign's x, so the overline stops at the last such
                                                            ' sign. Æ is not one of the signs tested.
                                                            If hi3 = 6 Then
                                                                If kengo.Substring(i7, 1) = "+" Or kengo.Substring(i7, 1) = "-" Then
                                                                    So = i3 + 5 - 14
                                                                End If
                                                            End If
                                                        Next
                                                        ' Trace "√3+1" from i3 = S: i5 is S+20, the 3 is
                                                        ' drawn at S+17, and the + at S+31 sets So to S+36.
                                                        ' After the 1, i6 is S+64, so the overline runs from
                                                        ' S+20 to S+36 and covers only the 3. With no sign,
                                                        ' it runs to i6.
                                                        If hi3 = 6 Then
                                                            i6 = i3 + 5
                                                            If i6 > So And So > 0 Then
                                                                pg.DrawLine(pen1b, i5, yy - 11, So, yy - 11)
                                                            Else
                                                                pg.DrawLine(pen1b, i5, yy - 11, i6, yy - 11)
                                                            End If
                                                        End If
                                                        ' The denominator goes 2 px lower than the
                                                        ' numerator's row of 12 px above yy. The bar length
                                                        ' gou is sized from the numerator, including any √
                                                        ' character, plus hi3.
                                                        pg.DrawString(Sien.ToString, fnt, Brushes.Black, xx + littou + 5 + ci + kotsu2, 23 + yy - 12)
                                                        gou = kengo.ToString.Length * 13 + 5
                                                        pg.DrawLine(pen1b, xx + littou + 5, 25 + yy - 12, xx + littou + gou + 7 + hi3, 25 + yy - 12)
                                                        littou += gou + 7 + 5 + hi3
                                                        kotsuu += kengo.ToString.Length + 1
                                                    End If
                                                End If
                                            Else
                                                ' Any other character is drawn in fnt. When LenB of
                                                ' it equals its length it takes 14 px and one
                                                ' column. Otherwise it takes two columns and 28 px,
                                                ' or 12 px for °.
                                                pg.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + littou, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    littou += 14
                                                    kotsuu += 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        littou += 12
                                                    Else
                                                        littou += 28
                                                    End If
                                                    kotsuu += 2
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Wrap test, run after every pass, so a marker's whole body is drawn before a wrap can
            ' happen. With su = 20, a line breaks after 40 columns or past 540 px.
            If kotsuu >= su * 2 Or littou > 27 * su Then
                ' If the character after the current one is a comma or full stop, it is drawn at
                ' the end of this line rather than starting the next. st is padded by one space,
                ' and the current character is removed here so that the bottom Remove drops the
                ' punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    pg.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + littou, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                kotsu3 = littou
                kotsuu = 0
                ' The new line starts at xx again, 40 px lower, with its column count reset.
                yy = yy + gc
                littou = 0
            End If
            ' Every branch leaves the character to discard at the head of st: the handled one, a
            ' marker's closing delimiter, or hung punctuation.
            st = st.Remove(0, 1)
        Next jj
    End Sub
    ''' <summary>
    ''' Same layout as gyou2pg, drawn through g3. Differences: there is no £ branch, so £ falls
    ''' through to single-character drawing. The ¢ arc is always 24 px wide. Fraction denominators
    ''' x, 2x and 3x draw their x in fntcc, raised 5 px.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Const gc = 40
        Dim littou As Integer
        Dim kotsuu As Integer
        Dim kotsu2 As Integer
        Dim ci As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim i5 As Integer
        Dim i6 As Integer
        Dim hi4 As Integer
        Dim kotsu3 As Integer
        Dim yoko3 As Integer
        Dim gou As Integer
        Dim hi3 As Integer
        Dim So As Integer
        Dim rue, Sien, kengo, sp As String
        ' As in gyou2pg, this shift puts the first numerator row at the caller's yy.
        yy += 12 ' 先頭
        littou = 0 ' 列頭
        kotsuu = 0 ' 行数
        Dim jj As Integer
        ' The pass count is fixed at the original length, so the spaces that markers append are
        ' what keep st non-empty for the final Remove.
        For jj = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then '''アルファベット大小
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + littou, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    littou += 22
                Else
                    littou += 15
                End If
                kotsuu += 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + littou + 3, yy)
                    littou += 12
                    kotsuu += 1
                Else
                    ' Same &body& parse as gyou2pg: the body is removed, st is padded, and the
                    ' closing & is left for the bottom Remove. A missing closing & makes
                    ' Strings.Left throw.
                    If Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) & "   "
                        i2 = st.IndexOf("&")
                        rue = Strings.Left(st, i2)
                        Sien = ""
                        For i4 = 1 To rue.Length + 2
                            Sien += " "
                        Next i4
                        st = st.Remove(0, i2) & Sien
                        g3.DrawString("√", fnt, Brushes.Black, xx + littou + 3, yy)
                        g3.DrawString(rue, fnt, Brushes.Black, xx + littou + 3 + 19, yy)
                        littou += rue.Length * 16 + 24
                        kotsuu += rue.Length + 1
                        g3.DrawLine(pen1b, xx + littou - rue.Length * 16, yy + 1, xx + littou, yy + 1)
                    Else
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) & "   "
                            i2 = st.IndexOf("@")
                            rue = Strings.Left(st, i2)
                            Sien = ""
                            For i4 = 1 To rue.Length + 2
                                Sien += " "
                            Next i4
                            st = st.Remove(0, i2) & Sien
                            g3.DrawString(rue, fnt, Brushes.Black, xx + littou + 3, yy)
                            littou += rue.Length * 16
                            kotsuu += rue.Length
                        Else
                            ' ¢body¢ draws an upper arc 24 px wide whose left edge is 8 px before
                            ' half the body's width back from the new offset. For a two-character
                            ' body, that is the last 24 px.
                            If Strings.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) & "   "
                                i2 = st.IndexOf("¢")
                                rue = Strings.Left(st, i2)
                                Sien = ""
                                For i4 = 1 To rue.Length + 2
                                    Sien += " "
                                Next i4
                                st = st.Remove(0, i2) & Sien
                                g3.DrawString(rue, fnt, Brushes.Black, xx + littou + 3, yy)
                                littou += rue.Length * 16
                                kotsuu += rue.Length

                                g3.DrawArc(pen1b, xx + littou - rue.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                            Else
                                If Strings.Left(st, 1) = "Æ" Then
                                    g3.DrawString("+", fnt, Brushes.Black, xx + littou + 3, yy - 2)
                                    g3.DrawString("-", fnt, Brushes.Black, xx + littou + 3, yy + 8)
                                    littou += 17
                                    kotsuu += 1
                                Else
                                    If Strings.Left(st, 1) = "^" Then
                                        g3.DrawString("2", fntt, Brushes.Black, xx + littou + 3, yy)
                                        littou += 12
                                        kotsuu += 1
                                    Else
                                        ' Fraction parse identical to gyou2pg's, with the same
                                        ' padding and the same exception when / or the closing #
                                        ' is missing.
                                        If Strings.Left(st, 1) = "#" Then ''''分数
                                            st = st.Remove(0, 1) & " "
                                            i2 = st.IndexOf("/")
                                            kengo = Strings.Left(st, i2)
                                            st = st.Remove(0, i2 + 1) & "   " & ChrW(12288) & "  "
                                            i2 = st.IndexOf("#")
                                            Sien = Strings.Left(st, i2)
                                            st = st.Remove(0, i2) & "    " & ChrW(12288) & " "
                                            If kengo = "0" Then
                                                g3.DrawString("0", fnt, Brushes.Black, xx + littou, yy)
                                                littou += 15
                                                kotsuu += 1
                                            ElseIf Sien = "1" Then
                                                ''''整数の分数
                                                g3.DrawString(kengo, fnt, Brushes.Black, xx + littou, yy)
                                                littou += kengo.Length * 15
                                                kotsuu += kengo.ToString.Length
                                            Else
                                                If kengo.ToString.Length < Sien.ToString.Length Then
                                                    ci = (Sien.ToString.Length - kengo.ToString.Length) * 7
                                                    If kengo = "x" Then
                                                        g3.DrawString(kengo.ToString, fntcc, Brushes.Black, xx + littou + 5 + ci, yy - 12 - 5)
                                                    Else
                                                        g3.DrawString(kengo.ToString, fnt, Brushes.Black, xx + littou + 5 + ci, yy - 12)
                                                    End If
                                                    ' In the shorter-numerator case, a denominator of x,
                                                    ' 2x or 3x draws its digit in fnt and the x in fntcc
                                                    ' 15 px further right and 5 px higher. Width still
                                                    ' comes from Sien.Length * 13 + 5.
                                                    If Sien = "x" Then
                                                        g3.DrawString(Sien.ToString, fntcc, Brushes.Black, xx + littou + 5, 23 + yy - 12 - 5)
                                                    ElseIf Sien = "2x" Then
                                                        g3.DrawString("2", fnt, Brushes.Black, xx + littou + 5, 23 + yy - 12)
                                                        g3.DrawString("x", fntcc, Brushes.Black, xx + littou + 5 + 15, 23 + yy - 12 - 5)
                                                    ElseIf Sien = "3x" Then
                                                        g3.DrawString("3", fnt, Brushes.Black, xx + littou + 5, 23 + yy - 12)
                                                        g3.DrawString("x", fntcc, Brushes.Black, xx + littou + 5 + 15, 23 + yy - 12 - 5)
                                                    Else
                                                        g3.DrawString(Sien.ToString, fnt, Brushes.Black, xx + littou + 5, 23 + yy - 12)
                                                    End If
                                                    gou = Sien.ToString.Length * 13 + 5
                                                    g3.DrawLine(pen1b, xx + littou + 5, 25 + yy - 12, xx + littou + gou + 7, 25 + yy - 12)
                                                    littou += gou + 7 + 5
                                                    kotsuu += Sien.ToString.Length + 1
                                                Else
                                                    ' Longer numerator: same per-character drawing and √
                                                    ' overline logic as gyou2pg. The overline ends at
                                                    ' the last + or - after the latest √.
                                                    ci = (kengo.ToString.Length - Sien.ToString.Length) * 7
                                                    i3 = xx + littou + 5
                                                    hi3 = 0
                                                    i5 = 0
                                                    i6 = 0
                                                    kotsu2 = 0
                                                    So = 0
                                                    For i7 As Integer = 0 To kengo.Length - 1
                                                        If kengo.Substring(i7, 1) = "√" Then
                                                            g3.DrawString("√", fnt, Brushes.Black, i3, yy - 12)
                                                            i5 = i3 + 15 + 5
                                                            i3 = i3 + 15 + 2
                                                            hi3 = 6
                                                            kotsu2 = 2
                                                            So = 0
                                                        Else
                                                            If kengo.Substring(i7, 1) = "Æ" Then
                                                                g3.DrawString("+", fnt, Brushes.Black, i3, yy - 14)
                                                                g3.DrawString("-", fnt, Brushes.Black, i3, yy - 4)
                                                                i3 = i3 + 14
                                                            Else
                                                                g3.DrawString(kengo.Substring(i7, 1), fnt, Brushes.Black, i3, yy - 12)
                                                                i3 = i3 + 14
                                                            End If
                                                        End If
                                                        If hi3 = 6 Then
                                                            If kengo.Substring(i7, 1) = "+" Or kengo.Substring(i7, 1) = "-" Then
                                                                So = i3 + 5 - 14
                                                            End If
                                                        End If
                                                    Next
                                                    ' The overline stops 5 px past the last + or - that
                                                    ' follows the latest √, or at i6 if there is none.
                                                    If hi3 = 6 Then
                                                        i6 = i3 + 5
                                                        If i6 > So And So > 0 Then
                                                            g3.DrawLine(pen1b, i5, yy - 11, So, yy - 11)
                                                        Else
                                                            g3.DrawLine(pen1b, i5, yy - 11, i6, yy - 11)
                                                        End If
                                                    End If
                                                    ' Same x, 2x and 3x handling as the shorter case,
                                                    ' offset by ci and by the 2 px kotsu2 that a √ adds.
                                                    If Sien = "x" Then
                                                        g3.DrawString(Sien.ToString, fntcc, Brushes.Black, xx + littou + 5 + ci + kotsu2, 23 + yy - 12 - 5)
                                                    ElseIf Sien = "2x" Then
                                                        g3.DrawString("2", fnt, Brushes.Black, xx + littou + 5 + ci + kotsu2, 23 + yy - 12)
                                                        g3.DrawString("x", fntcc, Brushes.Black, xx + littou + 5 + ci + kotsu2 + 15, 23 + yy - 12 - 5)
                                                    ElseIf Sien = "3x" Then
                                                        g3.DrawString("3", fnt, Brushes.Black, xx + littou + 5 + ci + kotsu2, 23 + yy - 12)
                                                        g3.DrawString("x", fntcc, Brushes.Black, xx + littou + 5 + ci + kotsu2 + 15, 23 + yy - 12 - 5)
                                                    Else
                                                        g3.DrawString(Sien.ToString, fnt, Brushes.Black, xx + littou + 5 + ci + kotsu2, 23 + yy - 12)
                                                    End If
                                                    gou = kengo.ToString.Length * 13 + 5
                                                    g3.DrawLine(pen1b, xx + littou + 5, 25 + yy - 12, xx + littou + gou + 7 + hi3, 25 + yy - 12)
                                                    littou += gou + 7 + 5 + hi3
                                                    kotsuu += kengo.ToString.Length + 1
                                                End If
                                            End If
                                        Else
                                            ' Characters matching no marker, including £, are
                                            ' drawn singly here. Width is 14 px when LenB equals
                                            ' the length, otherwise 28 px, or 12 px for °.
                                            g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + littou, yy)
                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                littou += 14
                                                kotsuu += 1
                                            Else
                                                If Strings.Left(st, 1) = "°" Then
                                                    littou += 12
                                                Else
                                                    littou += 28
                                                End If
                                                kotsuu += 2
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Same wrap test and hanging-punctuation rule as gyou2pg: at most twice su columns or
            ' 27 * su pixels per line.
            If kotsuu >= su * 2 Or littou > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + littou, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                kotsu3 = littou
                kotsuu = 0
                yy = yy + gc
                littou = 0
            End If
            ' Discards the handled character, a closing delimiter, or hung punctuation.
            st = st.Remove(0, 1)
        Next jj
    End Sub
End Class
