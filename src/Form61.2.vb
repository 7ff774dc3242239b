' Draws a string with inline markup as wrapped, left-aligned lines, with fractions, radicals and
' arcs, at a given point. It has two drawing methods that share one algorithm. gyouc draws through
' gc and gyou44 draws through g44. Both use the form's fnt, fntcc, fntt, fnti and pen1b fields.
' Each pass of the loop reads the first character of st, draws it or the marked segment it opens,
' adds to the pixel advance w and the count ww, and wraps when either passes a limit set by su.
' Nothing is returned, and only the drawing targets are changed.
Partial Public Class Form61
    Inherits Form

    ''' <summary>
    ''' Draws st from (xx, yy) through gc, 40 px per line. su sets the wrap limit: a line breaks
    ''' once ww reaches 2*su or w passes 27*su pixels. For example, su = 10 wraps at ww 20 or at w
    ''' over 270.
    ''' </summary>
    Sub gyouc(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim w, ww As Integer
        Dim dy As Integer = 40      '行間の高さ
        Dim a, f, ff, g, lx2, lx3, lx4, lx5, lx6 As Integer
        Dim s1, s2, s3 As String
        ' The loop runs exactly the original length of st. Marked segments use up several
        ' characters in one pass and pad st with spaces. Later passes therefore still find a
        ' character to remove, and draw that padding as trailing blanks.
        Dim st2 As Integer = st.Length
        ' This 12 px offset leaves room above the line: fraction numerators draw at yy-12 and
        ' lowercase letters at yy-6.
        yy += 12
        w = 0                   '行内の長さ
        ww = 0                  '行内のＥｎｇ数
        For j As Integer = 1 To st2
            ' Lowercase a to z draw in fntcc, 6 px higher than other text. m and w advance 22 px,
            ' other letters 15 px, and each counts 1 toward ww.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then        'ｱﾙﾌｧﾍﾞｯﾄ
                gc.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + w, yy - 6)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then w += 22 Else w += 15 'ｱﾙﾌｧﾍﾞｯﾄ文字の送り
                ww += 1
                '-------------! 文章 : ~ !
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                ' ~ is not shown itself: it draws a 3 in fntt, 3 px to the right, and advances 12
                ' px.
                gc.DrawString("3", fntt, Brushes.Black, xx + w + 3, yy)
                w += 12
                ww += 1
                '-------------! 文章 : & !
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' The form is &text&. After the opening marker is removed, a is the index of the
                ' closing marker. If that marker is missing, a is -1 and Left raises an exception.
                ' For &ab&c, s2 is ab and st becomes &c plus padding, so the closing & is the next
                ' character the bottom of the loop removes.
                st = st.Remove(0, 1) + "   "
                a = st.IndexOf("&")
                s2 = Microsoft.VisualBasic.Left(st, a)
                s3 = ""
                For i = 1 To s2.Length + 2
                    s3 += " "
                Next
                st = st.Remove(0, a) + s3
                ' The radical sign sits 3 px in and the text 19 px further. The overline covers
                ' only the last s2.Length*16 px of the advance. For &5&, w grows by 40 and the
                ' line runs from xx+w-16 to xx+w at yy+1.
                gc.DrawString("√", fnt, Brushes.Black, xx + w + 3, yy)
                gc.DrawString(s2, fnt, Brushes.Black, xx + w + 3 + 19, yy)
                w += s2.Length * 16 + 24
                ww += s2.Length + 1
                gc.DrawLine(pen1b, xx + w - s2.Length * 16, yy + 1, xx + w, yy + 1)
                '-------------! 文章 : @ !
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                ' @text@ draws its text as one block in fnt, advancing 16 px and 1 count per
                ' character. It uses the same slicing and padding as the & branch.
                st = st.Remove(0, 1) + "   "
                a = st.IndexOf("@")
                s2 = Microsoft.VisualBasic.Left(st, a)
                s3 = ""
                For i = 1 To s2.Length + 2
                    s3 += " "
                Next
                st = st.Remove(0, a) + s3
                gc.DrawString(s2, fnt, Brushes.Black, xx + w + 3, yy)
                w += s2.Length * 16
                ww += s2.Length
                '----------------! 文章 : ¢ !円記号
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                ' ¢text¢ slices like the & branch, then bows an arc over the drawn text.
                st = st.Remove(0, 1) + "   "
                a = st.IndexOf("¢")
                s2 = Microsoft.VisualBasic.Left(st, a)
                s3 = ""
                For i = 1 To s2.Length + 2
                    s3 += " "
                Next
                st = st.Remove(0, a) + s3
                gc.DrawString(s2, fnt, Brushes.Black, xx + w + 3, yy)
                w += s2.Length * 16
                ww += s2.Length
                ' The arc sweeps 170 degrees from 185, which is the upper half of its ellipse. For
                ' a 2-character s2, the 24 px box starts 24 px before the new w, which centres it
                ' near the text's midpoint. Other lengths use a 40 px box.
                If s2.Length = 2 Then
                    gc.DrawArc(pen1b, xx + w - s2.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                Else
                    gc.DrawArc(pen1b, xx + w - s2.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                End If
                '----------------! 文章 : £ !
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "£" Then
                ' £text£ draws its text in fnti, and its width depends on how LenB(s2) compares
                ' with s2.Length.
                st = st.Remove(0, 1) + "   "
                a = st.IndexOf("£")
                s2 = Microsoft.VisualBasic.Left(st, a)
                s3 = ""
                For i = 1 To s2.Length + 2
                    s3 += " "
                Next
                st = st.Remove(0, a) + s3
                gc.DrawString(s2, fnti, Brushes.Black, xx + w + 3, yy)
                ' When LenB equals Length, each character advances 32 px. Otherwise the excess d =
                ' LenB - Length is weighted 32 px and the rest 14 px. For Length 3 and LenB 4, the
                ' advance is 1*32 + 2*14 = 60.
                If s2.Length = LenB(s2) Then
                    w += s2.Length * 32
                    ww += s2.Length
                Else
                    w += (LenB(s2) - s2.Length) * 32 + (s2.Length - (LenB(s2) - s2.Length)) * 14
                    ' The division gives a Double, which is rounded when it is stored in the
                    ' Integer ww.
                    ww += (LenB(s2) - s2.Length) + (s2.Length - (LenB(s2) - s2.Length)) / 2
                End If
                '----------------! 文章 : Æ !
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' Æ draws a plus over a minus, 10 px apart, taking 17 px and 1 count.
                gc.DrawString("+", fnt, Brushes.Black, xx + w + 3, yy - 2)
                gc.DrawString("-", fnt, Brushes.Black, xx + w + 3, yy + 8)
                w += 17
                ww += 1
                '----------------! 文章 : ^ !
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                ' ^ is not shown itself: it draws a 2 in fntt and advances 12 px.
                gc.DrawString("2", fntt, Brushes.Black, xx + w + 3, yy)
                w += 12
                ww += 1
                '--------------! 分数の通常表示 : # !--------------　※( )の計算の場合も同じ
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                ' The form is #num/den#. s1 is the text before the slash and s2 is the text up to
                ' the closing #. st is padded with ordinary and full-width spaces plus one blank
                ' per fraction character. Without both markers, IndexOf gives -1 and Left raises
                ' an exception.
                st = st.Remove(0, 1) + " "
                a = st.IndexOf("/")
                s1 = Microsoft.VisualBasic.Left(st, a)
                st = st.Remove(0, a + 1) + "   　  "
                a = st.IndexOf("#")
                s2 = Microsoft.VisualBasic.Left(st, a)
                st = st.Remove(0, a) + "    　 " + Space(s1.Length + s2.Length)

                ' A numerator of 0 draws only 0. A denominator of 1 draws only the numerator, 15
                ' px per character, with no bar.
                If s1 = "0" Then
                    gc.DrawString("0", fnt, Brushes.Black, xx + w, yy)
                    w += 15
                    ww += 1
                ElseIf s2 = "1" Then
                    gc.DrawString(s1, fnt, Brushes.Black, xx + w, yy)
                    w += s1.Length * 15
                    ww += s1.ToString.Length
                Else

                    ' When the numerator is shorter, it is centred 7 px per missing character over
                    ' the denominator. For #1/12#, the numerator sits at xx+w+12 and the
                    ' denominator at xx+w+5. The bar then runs to xx+w+38, and w grows by 43.
                    If s1.ToString.Length < s2.ToString.Length Then

                        lx3 = (s2.ToString.Length - s1.ToString.Length) * 7
                        If s1 = "x" Then
                            gc.DrawString(s1.ToString, fnt, Brushes.Black, xx + w + 5 + lx3, yy - 12 - 5)
                        Else
                            gc.DrawString(s1.ToString, fnt, Brushes.Black, xx + w + 5 + lx3, yy - 12)
                        End If
                        gc.DrawString(s2.ToString, fnt, Brushes.Black, xx + w + 5, 23 + yy - 12)
                        lx2 = s2.ToString.Length * 13 + 5
                        gc.DrawLine(pen1b, xx + w + 5, 25 + yy - 12, xx + w + lx2 + 7, 25 + yy - 12)
                        w += lx2 + 7 + 5
                        ww += s2.ToString.Length + 1
                    Else
                        ' A numerator at least as long as the denominator is drawn one character
                        ' at a time from lx4, 14 px apart, so that radicals and stacked signs can
                        ' be placed. ff is reused here as the denominator's extra shift.
                        lx3 = (s1.ToString.Length - s2.ToString.Length) * 7
                        lx4 = xx + w + 5
                        lx5 = 0
                        lx6 = 0
                        f = 0
                        ff = 0   'フラグ
                        g = 0
                        For n As Integer = 0 To s1.Length - 1
                            ' A radical in the numerator starts its overline 20 px from the sign
                            ' (lx6) and pushes the next character 17 px. It widens the bar by 6
                            ' (lx5) and shifts the denominator by 2 (ff). It also clears g, so
                            ' only signs after the latest radical end the overline.
                            If s1.Substring(n, 1) = "√" Then

                                gc.DrawString("√", fnt, Brushes.Black, lx4, yy - 12)
                                lx6 = lx4 + 15 + 5
                                lx4 = lx4 + 15 + 2
                                lx5 = 6
                                ff = 2

                                g = 0
                            Else
                                If s1.Substring(n, 1) = "Æ" Then
                                    gc.DrawString("+", fnt, Brushes.Black, lx4, yy - 14)
                                    gc.DrawString("-", fnt, Brushes.Black, lx4, yy - 4)
                                    lx4 = lx4 + 14
                                Else
                                    gc.DrawString(s1.Substring(n, 1), fnt, Brushes.Black, lx4, yy - 12)
                                    lx4 = lx4 + 14
                                End If
                            End If
                            ' After a radical, each plus or minus sets g to 5 px past that sign's
                            ' left edge. The last such sign wins.
                            If lx5 = 6 Then
                                If s1.Substring(n, 1) = "+" Or s1.Substring(n, 1) = "-" Then
                                    g = lx4 + 5 - 14
                                End If
                            End If
                        Next
                        ' If a plus or minus followed the radical, the overline stops there, so g
                        ' > 0 marks that a sign was seen. Otherwise it ends 5 px past the last
                        ' numerator character.
                        If lx5 = 6 Then

                            f = lx4 + 5
                            If f > g And g > 0 Then
                                gc.DrawLine(pen1b, lx6, yy - 11, g, yy - 11)
                            Else
                                gc.DrawLine(pen1b, lx6, yy - 11, f, yy - 11)
                            End If
                        End If


                        ' The denominators x, 2x and 3x draw the x in fntcc, 5 px higher, like
                        ' lowercase text elsewhere. In 2x and 3x, the x sits 15 px right of the
                        ' digit.
                        If s2 = "x" Then
                            gc.DrawString(s2.ToString, fntcc, Brushes.Black, xx + w + 5 + lx3 + ff, 23 + yy - 12 - 5)
                        Else
                            If s2 = "2x" Then
                                gc.DrawString("2", fnt, Brushes.Black, xx + w + 5 + lx3 + ff, 23 + yy - 12)
                                gc.DrawString("x", fntcc, Brushes.Black, xx + w + 5 + lx3 + ff + 15, 23 + yy - 12 - 5)
                            Else
                                If s2 = "3x" Then
                                    gc.DrawString("3", fnt, Brushes.Black, xx + w + 5 + lx3 + ff, 23 + yy - 12)
                                    gc.DrawString("x", fntcc, Brushes.Black, xx + w + 5 + lx3 + ff + 15, 23 + yy - 12 - 5)
                                Else
                                    gc.DrawString(s2.ToString, fnt, Brushes.Black, xx + w + 5 + lx3 + ff, 23 + yy - 12)
                                End If
                            End If
                        End If
                        ' The bar length follows the numerator length. For #12/3#, lx2 = 31, so
                        ' the bar spans xx+w+5 to xx+w+38, w grows by 43 and ww by 3. A radical in
                        ' the numerator adds 6 px.
                        lx2 = s1.ToString.Length * 13 + 5
                        gc.DrawLine(pen1b, xx + w + 5, 25 + yy - 12, xx + w + lx2 + 7 + lx5, 25 + yy - 12)
                        w += lx2 + 7 + 5 + lx5
                        ww += s1.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character draws at yy in fnt. Its advance depends on LenB of that
                ' character.
                gc.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + w, yy)
                ' If LenB equals Length, the character takes 14 px and 1 count. Otherwise it takes
                ' 28 px and 2 counts, except ° which takes only 12 px but still counts 2.
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    w += 14
                    ww += 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        w += 12
                    Else
                        w += 28
                    End If
                    ww += 2
                End If
            End If
            ' The wrap test runs after a character is drawn, so the last character can overshoot
            ' the limit.
            If ww >= su * 2 Or w > 27 * su Then
                ' If the next character is a comma or full stop, it is drawn at the end of this
                ' line instead of starting the next one. Dropping the current character here, with
                ' a space added to keep the length, leaves the punctuation first in st. The
                ' removal at the bottom of the loop then discards it.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    gc.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + w, yy) '句読点
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                ff = w '前のバックアップ
                ww = 0
                ' The next line starts 40 px lower at xx, with both counters reset.
                yy += dy
                w = 0
            End If
            ' Removes the current character. Remove raises an exception on an empty string, which
            ' is why every marked branch pads st.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Uses the same layout, markup and wrapping rules as gyouc but draws through g44. A change to
    ''' either method's layout has to be made in both to keep their output matching.
    ''' </summary>
    Sub gyou44(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim w, ww As Integer
        Dim dy As Integer = 40      '行間の高さ
        Dim a, f, ff, g, lx2, lx3, lx4, lx5, lx6 As Integer
        Dim s1, s2, s3 As String
        Dim st2 As Integer = st.Length
        yy += 12
        w = 0                   '行内の長さ
        ww = 0                  '行内のＥｎｇ数
        For j As Integer = 1 To st2
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then        'ｱﾙﾌｧﾍﾞｯﾄ
                g44.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + w, yy - 6)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then w += 22 Else w += 15 'ｱﾙﾌｧﾍﾞｯﾄ文字の送り
                ww += 1
                '-------------! 文章 : ~ !
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g44.DrawString("3", fntt, Brushes.Black, xx + w + 3, yy)
                w += 12
                ww += 1
                '-------------! 文章 : & !
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                a = st.IndexOf("&")
                s2 = Microsoft.VisualBasic.Left(st, a)
                s3 = ""
                For i = 1 To s2.Length + 2
                    s3 += " "
                Next
                ' st now begins with the closing &, which the removal at the bottom of the loop
                ' discards. The s2.Length+2 spaces make up for the characters this one pass used.
                st = st.Remove(0, a) + s3
                g44.DrawString("√", fnt, Brushes.Black, xx + w + 3, yy)
                g44.DrawString(s2, fnt, Brushes.Black, xx + w + 3 + 19, yy)
                w += s2.Length * 16 + 24
                ww += s2.Length + 1
                g44.DrawLine(pen1b, xx + w - s2.Length * 16, yy + 1, xx + w, yy + 1)
                '-------------! 文章 : @ !
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                a = st.IndexOf("@")
                s2 = Microsoft.VisualBasic.Left(st, a)
                s3 = ""
                For i = 1 To s2.Length + 2
                    s3 += " "
                Next
                st = st.Remove(0, a) + s3
                g44.DrawString(s2, fnt, Brushes.Black, xx + w + 3, yy)
                w += s2.Length * 16
                ww += s2.Length
                '----------------! 文章 : ¢ !円記号
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                a = st.IndexOf("¢")
                s2 = Microsoft.VisualBasic.Left(st, a)
                s3 = ""
                For i = 1 To s2.Length + 2
                    s3 += " "
                Next
                st = st.Remove(0, a) + s3
                g44.DrawString(s2, fnt, Brushes.Black, xx + w + 3, yy)
                w += s2.Length * 16
                ww += s2.Length
                ' The arc is centred on the text just drawn. For length 2, the box spans w-24 to
                ' w, around the midpoint of the 32 px text.
                If s2.Length = 2 Then
                    g44.DrawArc(pen1b, xx + w - s2.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                Else
                    g44.DrawArc(pen1b, xx + w - s2.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                End If
                '----------------! 文章 : £ !
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) + "   "
                a = st.IndexOf("£")
                s2 = Microsoft.VisualBasic.Left(st, a)
                s3 = ""
                For i = 1 To s2.Length + 2
                    s3 += " "
                Next
                st = st.Remove(0, a) + s3
                g44.DrawString(s2, fnti, Brushes.Black, xx + w + 3, yy)
                If s2.Length = LenB(s2) Then
                    w += s2.Length * 32
                    ww += s2.Length
                Else
                    w += (LenB(s2) - s2.Length) * 32 + (s2.Length - (LenB(s2) - s2.Length)) * 14
                    ' For Length 4 and LenB 5, w grows by 1*32 + 3*14 = 74, and ww by 1 + 1.5,
                    ' which rounds to 2 (VB rounds halves to even).
                    ww += (LenB(s2) - s2.Length) + (s2.Length - (LenB(s2) - s2.Length)) / 2
                End If
                '----------------! 文章 : Æ !
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g44.DrawString("+", fnt, Brushes.Black, xx + w + 3, yy - 2)
                g44.DrawString("-", fnt, Brushes.Black, xx + w + 3, yy + 8)
                w += 17
                ww += 1
                '----------------! 文章 : ^ !
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g44.DrawString("2", fntt, Brushes.Black, xx + w + 3, yy)
                w += 12
                ww += 1
                '--------------! 分数の通常表示 : # !--------------　※( )の計算の場合も同じ
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + " "
                a = st.IndexOf("/")
                s1 = Microsoft.VisualBasic.Left(st, a)
                st = st.Remove(0, a + 1) + "   　  "
                a = st.IndexOf("#")
                s2 = Microsoft.VisualBasic.Left(st, a)
                ' The extra blanks let the fixed iteration count run over the characters this
                ' fraction used up in one pass.
                st = st.Remove(0, a) + "    　 " + Space(s1.Length + s2.Length)

                If s1 = "0" Then
                    g44.DrawString("0", fnt, Brushes.Black, xx + w, yy)
                    w += 15
                    ww += 1
                ElseIf s2 = "1" Then
                    g44.DrawString(s1, fnt, Brushes.Black, xx + w, yy)
                    w += s1.Length * 15
                    ww += s1.ToString.Length
                Else

                    If s1.ToString.Length < s2.ToString.Length Then

                        lx3 = (s2.ToString.Length - s1.ToString.Length) * 7
                        If s1 = "x" Then
                            g44.DrawString(s1.ToString, fnt, Brushes.Black, xx + w + 5 + lx3, yy - 12 - 5)
                        Else
                            g44.DrawString(s1.ToString, fnt, Brushes.Black, xx + w + 5 + lx3, yy - 12)
                        End If
                        g44.DrawString(s2.ToString, fnt, Brushes.Black, xx + w + 5, 23 + yy - 12)
                        lx2 = s2.ToString.Length * 13 + 5
                        g44.DrawLine(pen1b, xx + w + 5, 25 + yy - 12, xx + w + lx2 + 7, 25 + yy - 12)
                        w += lx2 + 7 + 5
                        ww += s2.ToString.Length + 1
                    Else
                        lx3 = (s1.ToString.Length - s2.ToString.Length) * 7
                        lx4 = xx + w + 5
                        lx5 = 0
                        lx6 = 0
                        f = 0
                        ff = 0   'フラグ
                        g = 0
                        ' ff is cleared above so that only a radical in this numerator shifts the
                        ' denominator.
                        For n As Integer = 0 To s1.Length - 1
                            If s1.Substring(n, 1) = "√" Then

                                g44.DrawString("√", fnt, Brushes.Black, lx4, yy - 12)
                                lx6 = lx4 + 15 + 5
                                lx4 = lx4 + 15 + 2
                                lx5 = 6
                                ff = 2

                                g = 0
                            Else
                                If s1.Substring(n, 1) = "Æ" Then
                                    g44.DrawString("+", fnt, Brushes.Black, lx4, yy - 14)
                                    g44.DrawString("-", fnt, Brushes.Black, lx4, yy - 4)
                                    lx4 = lx4 + 14
                                Else
                                    g44.DrawString(s1.Substring(n, 1), fnt, Brushes.Black, lx4, yy - 12)
                                    lx4 = lx4 + 14
                                End If
                            End If
                            If lx5 = 6 Then
                                If s1.Substring(n, 1) = "+" Or s1.Substring(n, 1) = "-" Then
                                    g = lx4 + 5 - 14
                                End If
                            End If
                        Next
                        If lx5 = 6 Then

                            f = lx4 + 5
                            ' g is above 0 only when a sign followed the last radical.
                            If f > g And g > 0 Then
                                g44.DrawLine(pen1b, lx6, yy - 11, g, yy - 11)
                            Else
                                g44.DrawLine(pen1b, lx6, yy - 11, f, yy - 11)
                            End If
                        End If


                        If s2 = "x" Then
                            g44.DrawString(s2.ToString, fntcc, Brushes.Black, xx + w + 5 + lx3 + ff, 23 + yy - 12 - 5)
                        Else
                            If s2 = "2x" Then
                                g44.DrawString("2", fnt, Brushes.Black, xx + w + 5 + lx3 + ff, 23 + yy - 12)
                                g44.DrawString("x", fntcc, Brushes.Black, xx + w + 5 + lx3 + ff + 15, 23 + yy - 12 - 5)
                            Else
                                If s2 = "3x" Then
                                    g44.DrawString("3", fnt, Brushes.Black, xx + w + 5 + lx3 + ff, 23 + yy - 12)
                                    g44.DrawString("x", fntcc, Brushes.Black, xx + w + 5 + lx3 + ff + 15, 23 + yy - 12 - 5)
                                Else
                                    g44.DrawString(s2.ToString, fnt, Brushes.Black, xx + w + 5 + lx3 + ff, 23 + yy - 12)
                                End If
                            End If
                        End If
                        lx2 = s1.ToString.Length * 13 + 5
                        ' lx5 widens the bar by 6 px when the numerator holds a radical, so the
                        ' bar reaches past the overline.
                        g44.DrawLine(pen1b, xx + w + 5, 25 + yy - 12, xx + w + lx2 + 7 + lx5, 25 + yy - 12)
                        w += lx2 + 7 + 5 + lx5
                        ww += s1.ToString.Length + 1
                    End If
                End If
            Else
                g44.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + w, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    w += 14
                    ww += 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        w += 12
                    Else
                        w += 28
                    End If
                    ww += 2
                End If
            End If
            ' As in gyouc, su = 8 breaks at ww 16 or at w over 216.
            If ww >= su * 2 Or w > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is placed at the current w, right after the last glyph on
                    ' the line being closed.
                    g44.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + w, yy) '句読点
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                ff = w '前のバックアップ
                ww = 0
                yy += dy
                w = 0
            End If
            ' Used up at the bottom of every pass, including passes that only draw padding.
            st = st.Remove(0, 1)
        Next
    End Sub

End Class
