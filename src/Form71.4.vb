Partial Public Class Form71
    Inherits Form

    ''' <summary>
    ''' Lays out st starting at (xx, yy + 12) on pg. A new line starts when i reaches su * 2 or when
    ''' tx exceeds 27 * su. Characters whose LenB equals their length count 1 and others count 2, so
    ''' su works as a line length in double-count characters. Parameters are passed by value, so the
    ''' caller's st and yy are not changed.
    ''' </summary>
    Sub gyou2pg(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim tx, yg As Integer   '改行の幅と高さ

        Dim i, ix As Integer  '字数
        Dim k1, k2, k3, k4, k5, k6, k7, k8, k9, k10 As Integer  ' c,s
        Dim m1, m2, m3, m4 As String  ' c,s,t
        Dim n1, n2, n3, n4, n10 As Integer  ' c,s
        yg = 40 '改行の高さ
        yy = 12 + yy    'デフォルトポジション
        '2行書き用
        tx = 0 '横幅     
        i = 0 '字数  

        ' The upper bound is taken once from the starting length of st, so the number of passes is
        ' fixed even though the branches below shorten and pad st. Every pass ends by removing one
        ' leading character.
        For j = 1 To st.Length
            ' This branch draws the leading character in fntcc, 6 pixels higher than plain text.
            ' It gives m and w 22 pixels of advance and every other letter 15.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, j) <= "z" Then
                pg.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + tx, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    tx += 22 '見た目変数   
                Else
                    tx += 15 '見た目変数   
                End If
                i += 1 '字数を数える 
            ElseIf Strings.Left(st, 1) = "~" Then
                ' Draws a "3" in fntt just after the current position, counted as one character 12
                ' pixels wide.
                pg.DrawString("3", fntt, Brushes.Black, xx + tx + 3, yy)
                tx += 12 '見た目変数   
                i += 1 '字数を数える
            ElseIf Strings.Left(st, 1) = "&" Then
                ' Group form &text&. The opening marker is dropped and spaces are appended, then
                ' IndexOf finds the closing marker. If that marker is absent, ix is -1 and
                ' Strings.Left throws.
                st = st.Remove(0, 1) + "   "
                ix = st.IndexOf("&")
                m2 = Strings.Left(st, ix)
                m3 = ""
                For k As Integer = 1 To m2.Length + 2
                    m3 = m3 + " "
                Next
                ' Removing the contents leaves the closing marker at the front of st, and the
                ' Remove at the end of the pass strips it. m3 adds m2.Length + 2 spaces at the
                ' tail of st.
                st = st.Remove(0, ix) + m3
                ' A radical sign is drawn first, with the contents 19 pixels to its right. tx then
                ' grows by 16 pixels per character plus 24.
                pg.DrawString("√", fnt, Brushes.Black, xx + tx + 3, yy)
                pg.DrawString(m2, fnt, Brushes.Black, xx + tx + 3 + 19, yy)
                tx += m2.Length * 16 + 24 '見た目変数     
                i += m2.Length + 1 '字数を数える   
                ' The overline spans the last m2.Length * 16 pixels, ending at the new tx. For
                ' "12", tx grows by 56 and the bar covers the final 32 pixels.
                pg.DrawLine(pen1b, xx + tx - m2.Length * 16, yy + 1, xx + tx, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' Group @text@ is consumed the same way as &text&, but it is drawn plainly at 16
                ' pixels per character with no decoration.
                st = st.Remove(0, 1) + "   "
                ix = st.IndexOf("@")
                m2 = Strings.Left(st, ix)
                m3 = ""
                For k As Integer = 1 To m2.Length + 2
                    m3 = m3 + " "
                Next
                st = st.Remove(0, ix) + m3
                pg.DrawString(m2, fnt, Brushes.Black, xx + tx + 3, yy)
                tx += m2.Length * 16 '見た目変数     
                i += m2.Length '字数を数える 
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' Group ¢text¢ draws its contents and then an arc over them. GDI+ measures angles
                ' clockwise from the x-axis, so a start of 185 degrees with a 170-degree sweep
                ' draws the upper part of the ellipse.
                st = st.Remove(0, 1) + "   "
                ix = st.IndexOf("¢")
                m2 = Strings.Left(st, ix)
                m3 = ""
                For k As Integer = 1 To m2.Length + 2
                    m3 = m3 + " "
                Next
                st = st.Remove(0, ix) + m3
                pg.DrawString(m2, fnt, Brushes.Black, xx + tx + 3, yy)
                tx += m2.Length * 16 '見た目変数     
                i += m2.Length '字数を数える     
                ' Two-character contents get a 24-pixel-wide ellipse box that starts 24 pixels
                ' left of the new tx. Any other length gets a 40-pixel box placed m2.Length * 8 +
                ' 17 pixels left of it; for three characters that is 41 pixels.
                If m2.Length = 2 Then
                    pg.DrawArc(pen1b, xx + tx - m2.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                Else
                    pg.DrawArc(pen1b, xx + tx - m2.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                End If
            ElseIf Strings.Left(st, 1) = "£" Then
                ' Group £text£ is drawn in fnti. Its advance and count depend on how LenB(m2)
                ' compares with m2.Length.
                st = st.Remove(0, 1) + "   "
                ix = st.IndexOf("£")
                m2 = Strings.Left(st, ix)
                m3 = ""
                For k As Integer = 1 To m2.Length + 2
                    m3 = m3 + " "
                Next
                st = st.Remove(0, ix) + m3
                pg.DrawString(m2, fnti, Brushes.Black, xx + tx + 3, yy)
                If m2.Length = LenB(m2) Then
                    tx += m2.Length * 32 '見た目変数     
                    i += m2.Length '字数を数える 
                Else
                    ' Here LenB(m2) - m2.Length characters get 32 pixels each and the rest get 14.
                    ' With a length of 3 and LenB of 4, tx grows by 1*32 + 2*14 = 60 and i by 1 +
                    ' 2/2 = 2. The division is floating point, so an odd remainder is rounded when
                    ' the result is stored in the Integer i.
                    tx += (LenB(m2) - m2.Length) * 32 + (m2.Length - (LenB(m2) - m2.Length)) * 14 '見た目変数     
                    i += (LenB(m2) - m2.Length) + (m2.Length - (LenB(m2) - m2.Length)) / 2 '字数を数える 
                End If
            ElseIf Strings.Left(st, 1) = "Æ" Then   '整理
                ' Draws a plus above a minus, 10 pixels apart vertically, as one character 17
                ' pixels wide.
                pg.DrawString("+", fnt, Brushes.Black, xx + tx + 3, yy - 2)
                pg.DrawString("-", fnt, Brushes.Black, xx + tx + 3, yy + 8)
                tx += 17
                i += 1
            ElseIf Strings.Left(st, 1) = "^" Then   '整理
                ' Draws a "2" in fntt, counted as one character 12 pixels wide.
                pg.DrawString("2", fntt, Brushes.Black, xx + tx + 3, yy)
                tx += 12
                i += 1

            ElseIf Strings.Left(st, 1) = "#" Then   '分数
                ' Fraction form #numerator/denominator#. m1 is taken up to the slash and m2 up to
                ' the closing #. The appended padding includes ideographic spaces plus
                ' Space(m1.Length + m2.Length), all of which end up at the tail of st.
                st = st.Remove(0, 1) + " "
                ix = st.IndexOf("/")
                m1 = Strings.Left(st, ix)
                st = st.Remove(0, ix + 1) + "   　  "
                ix = st.IndexOf("#")
                m2 = Strings.Left(st, ix)
                st = st.Remove(0, ix) + "    　 " + Space(m1.Length + m2.Length)
                ' A zero numerator prints only "0", and a denominator of "1" prints the numerator
                ' inline. Neither case draws a bar.
                If m1 = "0" Then   '0
                    pg.DrawString("0", fnt, Brushes.Black, xx + tx, yy)
                    tx += 15 '見た目変数
                    i += 1 '字数を数える 
                ElseIf m2 = "1" Then   '1 
                    pg.DrawString(m1, fnt, Brushes.Black, xx + tx, yy)
                    tx += m1.Length * 15 '見た目変数
                    i += m1.ToString.Length '字数を数える 
                ElseIf m1.ToString.Length < m2.ToString.Length Then
                    ' Shorter numerator: it shifts right by 7 pixels per missing character so it
                    ' sits over the denominator, which is drawn 23 pixels lower. For 1 over 12, n4
                    ' = 7 and k2 = 31, the bar runs from xx+tx+5 to xx+tx+38, and tx grows by 43.
                    n4 = (m2.ToString.Length - m1.ToString.Length) * 7
                    If m1 = "x" Then
                        pg.DrawString(m1.ToString, fntcc, Brushes.Black, xx + tx + 5 + n4, yy - 12 - 5)
                    Else
                        pg.DrawString(m1.ToString, fnt, Brushes.Black, xx + tx + 5 + n4, yy - 12)
                    End If
                    ' In this method the denominator is always drawn in fnt here, even when it is
                    ' "x".
                    pg.DrawString(m2.ToString, fnt, Brushes.Black, xx + tx + 5, 23 + yy - 12)
                    k2 = m2.ToString.Length * 13 + 5 '分数バーの幅
                    pg.DrawLine(pen1b, xx + tx + 5, 25 + yy - 12, xx + tx + k2 + 7, 25 + yy - 12)
                    tx += k2 + 7 + 5 '見た目変数 
                    i += m2.ToString.Length + 1
                Else
                    ' Numerator at least as long as the denominator: the denominator is shifted
                    ' right by n4 instead. The numerator is drawn one character at a time, 14
                    ' pixels apart starting from k3, so that a radical or plus-minus inside it can
                    ' be drawn specially.
                    n4 = (m1.ToString.Length - m2.ToString.Length) * 7
                    k3 = xx + tx + 5
                    k5 = 0
                    k7 = 0
                    k8 = 0 '分数の右線、根号の下の長さ
                    k10 = 0
                    n10 = 0 '根番号の長さ  2021
                    For k As Integer = 0 To m1.Length - 1 '分子の整理
                        ' A radical starts the radical bar at k7, 20 pixels right of where the
                        ' sign was drawn. It sets k5 = 6 to lengthen the fraction bar and the
                        ' advance, sets k10 = 2 to nudge the denominator right, and clears n10 so
                        ' that only signs after the radical count.
                        If m1.Substring(k, 1) = "√" Then '二次方程式の解の公式用
                            pg.DrawString("√", fnt, Brushes.Black, k3, yy - 12)
                            k7 = k3 + 15 + 5
                            k3 = k3 + 15 + 2
                            k5 = 6
                            k10 = 2
                            n10 = 0
                        ElseIf m1.Substring(k, 1) = "Æ" Then
                            pg.DrawString("+", fnt, Brushes.Black, k3, yy - 14)
                            pg.DrawString("-", fnt, Brushes.Black, k3, yy - 4)
                            k3 = k3 + 14
                        Else
                            pg.DrawString(m1.Substring(k, 1), fnt, Brushes.Black, k3, yy - 12)
                            k3 = k3 + 14
                        End If
                        ' After a radical, each + or - sets n10 to that sign's x position plus 5,
                        ' so n10 ends at the last such sign.
                        If k5 = 6 Then
                            If m1.Substring(k, 1) = "+" Or m1.Substring(k, 1) = "-" Then n10 = k3 + 5 - 14
                        End If
                    Next
                    ' The radical bar stops at the last sign after the radical if there is one,
                    ' otherwise 5 pixels past the last numerator character. For √5+1 drawn from s:
                    ' k7 = s+20, the + is drawn at s+31 so n10 = s+36, k8 = s+64, and the bar
                    ' covers only s+20 to s+36.
                    If k5 = 6 Then
                        k8 = k3 + 5 '根号計算文字の整理
                        If k8 > n10 And n10 > 0 Then
                            pg.DrawLine(pen1b, k7, yy - 11, n10, yy - 11) '根号バーの描画
                        Else
                            pg.DrawLine(pen1b, k7, yy - 11, k8, yy - 11) '根号バーの描画
                        End If
                    End If
                    ' Denominators x, 2x and 3x draw the x in fntcc, 5 pixels higher. Any
                    ' coefficient is drawn in fnt 15 pixels to the left of the x.
                    If m2 = "x" Then
                        pg.DrawString(m2.ToString, fntcc, Brushes.Black, xx + tx + 5 + n4 + k10, 23 + yy - 12 - 5)
                    ElseIf m2 = "2x" Then
                        pg.DrawString("2", fnt, Brushes.Black, xx + tx + 5 + n4 + k10, 23 + yy - 12)
                        pg.DrawString("x", fntcc, Brushes.Black, xx + tx + 5 + n4 + k10 + 15, 23 + yy - 12 - 5)
                    ElseIf m2 = "3x" Then
                        pg.DrawString("3", fnt, Brushes.Black, xx + tx + 5 + n4 + k10, 23 + yy - 12)
                        pg.DrawString("x", fntcc, Brushes.Black, xx + tx + 5 + n4 + k10 + 15, 23 + yy - 12 - 5)
                    Else
                        pg.DrawString(m2.ToString, fnt, Brushes.Black, xx + tx + 5 + n4 + k10, 23 + yy - 12)
                    End If

                    ' The bar length comes from the numerator length, which counts a radical
                    ' character if present, plus k5. For "√5+1" over "2", k2 = 57, tx grows by
                    ' 57+7+5+6 = 75 and i by 5.
                    k2 = m1.ToString.Length * 13 + 5 '分数バーの幅
                    pg.DrawLine(pen1b, xx + tx + 5, 25 + yy - 12, xx + tx + k2 + 7 + k5, 25 + yy - 12)
                    tx += k2 + 7 + 5 + k5 '見た目変数 
                    i += m1.ToString.Length + 1
                End If
            Else
                ' Plain character, drawn in fnt. When its LenB equals its length it advances 14
                ' pixels and counts 1. Otherwise it counts 2 and advances 28 pixels, or 12 for the
                ' degree sign.
                pg.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + tx, yy)
                If (Strings.Left(st, 1)).Length = LenB(Strings.Left(st, 1)) Then
                    tx += 14 '見た目変数   
                    i += 1 '字数を数える 
                Else '  種類記号の加算
                    If Strings.Left(st, 1) = "°" Then
                        tx += 12 '見た目変数   
                    Else
                        tx += 28 '見た目変数    
                    End If
                    i += 2 '字数を数える 
                End If
            End If

            ' Wrap test, run after every pass. If the character following the one just handled is
            ' one of the four listed period or comma forms, it is drawn at the end of this line so
            ' it does not start the next one.
            If i >= su * 2 Or tx > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    pg.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + tx, yy)
                    ' Appending a space and dropping the current character here, followed by the
                    ' Remove at the end of the pass, consumes the punctuation too. The pass
                    ' removes two characters but st shrinks by one, like any other pass.
                    st += " " : st = st.Remove(0, 1)
                End If
                k1 = tx
                i = 0
                ' The next line begins 40 pixels lower at the left edge xx, with the count reset.
                yy += yg
                tx = 0
            End If
            ' Strips the character or closing marker handled in this pass.
            st = st.Remove(0, 1)
        Next

    End Sub

    ''' <summary>
    ''' Same layout as gyou2pg, with the same line pitch, widths and wrap rule, but drawn on g3. It
    ''' has no £ group, so a £ falls through to the plain-character branch, and a few cases below
    ''' differ.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim tx, yg As Integer   '改行の幅と高さ

        Dim i, ix As Integer  '字数
        Dim k1, k2, k3, k4, k5, k6, k7, k8, k9, k10 As Integer  ' c,s
        Dim m1, m2, m3, m4 As String  ' c,s,t
        Dim n1, n2, n3, n4, n10 As Integer  ' c,s
        yg = 40 '改行の高さ
        yy = 12 + yy    'デフォルトポジション
        '2行書き用
        tx = 0 '横幅     
        i = 0 '字数  

        For j = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, j) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + tx, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    tx += 22 '見た目変数   
                Else
                    tx += 15 '見た目変数   
                End If
                i += 1 '字数を数える 
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + tx + 3, yy)
                tx += 12 '見た目変数   
                i += 1 '字数を数える 
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                ix = st.IndexOf("&")
                m2 = Strings.Left(st, ix)
                m3 = ""
                For k As Integer = 1 To m2.Length + 2
                    m3 = m3 + " "
                Next
                st = st.Remove(0, ix) + m3
                g3.DrawString("√", fnt, Brushes.Black, xx + tx + 3, yy)
                g3.DrawString(m2, fnt, Brushes.Black, xx + tx + 3 + 19, yy)
                tx += m2.Length * 16 + 24 '見た目変数     
                i += m2.Length + 1 '字数を数える   
                g3.DrawLine(pen1b, xx + tx - m2.Length * 16, yy + 1, xx + tx, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                ix = st.IndexOf("@")
                m2 = Strings.Left(st, ix)
                m3 = ""
                For k As Integer = 1 To m2.Length + 2
                    m3 = m3 + " "
                Next
                st = st.Remove(0, ix) + m3
                g3.DrawString(m2, fnt, Brushes.Black, xx + tx + 3, yy)
                tx += m2.Length * 16 '見た目変数     
                i += m2.Length '字数を数える 
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                ix = st.IndexOf("¢")
                m2 = Strings.Left(st, ix)
                m3 = ""
                For k As Integer = 1 To m2.Length + 2
                    m3 = m3 + " "
                Next
                st = st.Remove(0, ix) + m3
                g3.DrawString(m2, fnt, Brushes.Black, xx + tx + 3, yy)
                tx += m2.Length * 16 '見た目変数     
                i += m2.Length '字数を数える     
                ' Unlike gyou2pg, the arc always uses the 24-pixel box, placed m2.Length * 8 + 8
                ' pixels left of the new tx whatever the length. For three characters it starts 32
                ' pixels left.
                g3.DrawArc(pen1b, xx + tx - m2.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then   '整理
                g3.DrawString("+", fnt, Brushes.Black, xx + tx + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + tx + 3, yy + 8)
                tx += 17
                i += 1
            ElseIf Strings.Left(st, 1) = "^" Then   '整理
                g3.DrawString("2", fntt, Brushes.Black, xx + tx + 3, yy)
                tx += 12
                i += 1

            ElseIf Strings.Left(st, 1) = "#" Then   '分数
                ' Parsing mirrors gyou2pg. A missing slash or closing # makes IndexOf return -1,
                ' and Strings.Left then throws.
                st = st.Remove(0, 1) + " "
                ix = st.IndexOf("/")
                m1 = Strings.Left(st, ix)
                st = st.Remove(0, ix + 1) + "   　  "
                ix = st.IndexOf("#")
                m2 = Strings.Left(st, ix)
                st = st.Remove(0, ix) + "    　 " + Space(m1.Length + m2.Length)
                If m1 = "0" Then   '0
                    g3.DrawString("0", fnt, Brushes.Black, xx + tx, yy)
                    tx += 15 '見た目変数
                    i += 1 '字数を数える 
                ElseIf m2 = "1" Then   '1 
                    g3.DrawString(m1, fnt, Brushes.Black, xx + tx, yy)
                    tx += m1.Length * 15 '見た目変数
                    i += m1.ToString.Length '字数を数える 
                ElseIf m1.ToString.Length < m2.ToString.Length Then
                    n4 = (m2.ToString.Length - m1.ToString.Length) * 7
                    If m1 = "x" Then
                        g3.DrawString(m1.ToString, fntcc, Brushes.Black, xx + tx + 5 + n4, yy - 12 - 5)
                    Else
                        g3.DrawString(m1.ToString, fnt, Brushes.Black, xx + tx + 5 + n4, yy - 12)
                    End If
                    ' Unlike gyou2pg, a denominator of "x" under a shorter numerator is drawn in
                    ' fntcc, 5 pixels higher.
                    If m2 = "x" Then
                        g3.DrawString(m2.ToString, fntcc, Brushes.Black, xx + tx + 5, 23 + yy - 12 - 5)
                    Else
                        g3.DrawString(m2.ToString, fnt, Brushes.Black, xx + tx + 5, 23 + yy - 12)
                    End If
                    k2 = m2.ToString.Length * 13 + 5 '分数バーの幅
                    g3.DrawLine(pen1b, xx + tx + 5, 25 + yy - 12, xx + tx + k2 + 7, 25 + yy - 12)
                    tx += k2 + 7 + 5 '見た目変数 
                    i += m2.ToString.Length + 1
                Else
                    n4 = (m1.ToString.Length - m2.ToString.Length) * 7
                    k3 = xx + tx + 5
                    k5 = 0
                    k7 = 0
                    k8 = 0 '分数の右線、根号の下の長さ
                    k10 = 0
                    n10 = 0 '根番号の長さ  2021
                    For k As Integer = 0 To m1.Length - 1 '分子の整理
                        If m1.Substring(k, 1) = "√" Then '二次方程式の解の公式用
                            g3.DrawString("√", fnt, Brushes.Black, k3, yy - 12)
                            k7 = k3 + 15 + 5
                            k3 = k3 + 15 + 2
                            k5 = 6
                            k10 = 2
                            n10 = 0
                        ElseIf m1.Substring(k, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, k3, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, k3, yy - 4)
                            k3 = k3 + 14
                        Else
                            g3.DrawString(m1.Substring(k, 1), fnt, Brushes.Black, k3, yy - 12)
                            k3 = k3 + 14
                        End If
                        If k5 = 6 Then
                            If m1.Substring(k, 1) = "+" Or m1.Substring(k, 1) = "-" Then n10 = k3 + 5 - 14
                        End If
                    Next
                    If k5 = 6 Then
                        k8 = k3 + 5 '根号計算文字の整理
                        ' With no sign after the radical, n10 stays 0 and the bar runs to k8. For
                        ' √7 drawn from s, k7 = s+20, k3 ends at s+31, and the bar spans s+20 to
                        ' s+36.
                        If k8 > n10 And n10 > 0 Then
                            g3.DrawLine(pen1b, k7, yy - 11, n10, yy - 11) '根号バーの描画
                        Else
                            g3.DrawLine(pen1b, k7, yy - 11, k8, yy - 11) '根号バーの描画
                        End If
                    End If
                    If m2 = "x" Then
                        g3.DrawString(m2.ToString, fntcc, Brushes.Black, xx + tx + 5 + n4 + k10, 23 + yy - 12 - 5)
                    ElseIf m2 = "2x" Then
                        g3.DrawString("2", fnt, Brushes.Black, xx + tx + 5 + n4 + k10, 23 + yy - 12)
                        g3.DrawString("x", fntcc, Brushes.Black, xx + tx + 5 + n4 + k10 + 15, 23 + yy - 12 - 5)
                    ElseIf m2 = "3x" Then
                        g3.DrawString("3", fnt, Brushes.Black, xx + tx + 5 + n4 + k10, 23 + yy - 12)
                        g3.DrawString("x", fntcc, Brushes.Black, xx + tx + 5 + n4 + k10 + 15, 23 + yy - 12 - 5)
                    Else
                        g3.DrawString(m2.ToString, fnt, Brushes.Black, xx + tx + 5 + n4 + k10, 23 + yy - 12)
                    End If

                    k2 = m1.ToString.Length * 13 + 5 '分数バーの幅
                    g3.DrawLine(pen1b, xx + tx + 5, 25 + yy - 12, xx + tx + k2 + 7 + k5, 25 + yy - 12)
                    tx += k2 + 7 + 5 + k5 '見た目変数 
                    i += m1.ToString.Length + 1
                End If
            Else
                ' Characters with no branch of their own are drawn here, including £ in this
                ' method.
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + tx, yy)
                If (Strings.Left(st, 1)).Length = LenB(Strings.Left(st, 1)) Then
                    tx += 14 '見た目変数   
                    i += 1 '字数を数える 
                Else '  種類記号の加算
                    If Strings.Left(st, 1) = "°" Then
                        tx += 12 '見た目変数   
                    Else
                        tx += 28 '見た目変数    
                    End If
                    i += 2 '字数を数える 
                End If
            End If

            ' With su = 10, ten double-count characters make i = 20 and end the line. A run of m
            ' letters ends it after 13 letters, because tx = 286 exceeds 270 while i is only 13.
            If i >= su * 2 Or tx > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + tx, yy)
                    st += " " : st = st.Remove(0, 1)
                End If
                k1 = tx
                i = 0
                yy += yg
                tx = 0
            End If
            ' Removing one character per pass keeps the front of st aligned with the next pass's
            ' test.
            st = st.Remove(0, 1)
        Next

    End Sub
End Class
