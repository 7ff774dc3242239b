Partial Class Form41
    Inherits System.Windows.Forms.Form

#Region "改行付き文字列描画メソッド　gyou2pg 描画先:pictureBoxの第2描画先"
    '描画先は　pictureBox2   改行付き文字列(LaTex書式)の描画と色付文字(左から右)表示が可能
    '使用例### gyou2pg(280, 60, "\aA~ﾗ &c-4& ﾊｲ@d@² ｾﾝｲ @ﾚｯｶ&a& &b&（cDﾊｲ- ｾﾝｲD¢ｾﾝｶｲｷ£cｪｰｽ#( a+b+c-2 )/2 # ", 27)
    Public Sub gyou2pg(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, su As Integer)
        ' Draws st on pg from (xx, yy + 12), wrapping per su. Each pass handles whatever token now
        ' starts st and then drops one character. Multi-character tokens consume their whole span
        ' in one pass and append spaces, so the remaining passes still find characters to remove.
        ' Those trailing spaces are drawn as ordinary narrow characters, 14 px each, and count
        ' toward wrapping.
        Dim start, yyy, hako, CharWidth As Integer
        Dim mx1, mx2, mx3, mx4, mx5, mx6, mx7, mx8, mx9, mx10 As Integer
        Dim st1, st2 As String
        Dim tmp1, tmp2 As String
        Dim length As Integer
        ' yyy pushes every line down 12 px from the caller's y; hako is the vertical pitch applied
        ' after each wrap.
        yyy = 12
        hako = 40
        yy = yyy + yy
        ' CharWidth is the x offset from xx within the current line, and length counts width units
        ' on that line: narrow characters count 1, wide characters 2.
        CharWidth = 0 'x pix
        start = 0 'MAX x pix (左書）
        length = 0 '書かれた文字数
        ' The For bound is evaluated once, so the number of passes equals the original length of
        ' st even though st is rewritten inside the loop.
        For i As Integer = 1 To st.Length
            ' Lowercase Latin letters use fntcc raised 6 px; m and w advance 22 px, every other
            ' letter 15 px.
            If (Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z") Then
                pg.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + CharWidth, yy - 6)
                If (Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w") Then
                    CharWidth = CharWidth + 22
                Else
                    CharWidth = CharWidth + 15
                End If
                length = length + 1
            Else
                ' ~ draws a small 3 in fntt right after the previous glyph, like a cube exponent,
                ' and advances 12 px.
                If (Strings.Left(st, 1) = "~") Then
                    pg.DrawString("3", fntt, Brushes.Black, xx + CharWidth + 3, yy)
                    CharWidth = CharWidth + 12
                    length = length + 1
                Else
                    ' For an &...& radical, the opening & is removed and three spaces are
                    ' appended; mx1 then finds the closing &, and the text before it becomes st1.
                    ' If the closing & is missing, mx1 is -1 and Strings.Left throws
                    ' ArgumentException.
                    If (Strings.Left(st, 1) = "&") Then '平方根の処理
                        st = st.Remove(0, 1) + "   "
                        mx1 = st.IndexOf("&") '平方根の中のルートの長さを調べる
                        st1 = Strings.Left(st, mx1) 'ルートの中身
                        tmp1 = ""
                        ' st1.Length + 2 spaces replace the span removed on the next line, keeping
                        ' st long enough for the fixed pass count.
                        For ty As Integer = 1 To st1.Length + 2
                            tmp1 = tmp1 + " "
                        Next
                        ' After this st begins with the closing &, which the Remove at the end of
                        ' the pass discards.
                        st = st.Remove(0, mx1) + tmp1
                        '平方根（ルート)の表示
                        pg.DrawString("√", fnt, Brushes.Black, xx + CharWidth + 3, yy)
                        pg.DrawString(st1, fnt, Brushes.Black, xx + CharWidth + 3 + 19, yy)
                        ' The sign takes 24 px plus 16 px per inner character, so &3& advances 40
                        ' px and 2 units. The overline then runs back st1.Length * 16 px from the
                        ' new right edge, covering only the inner text.
                        CharWidth = CharWidth + st1.Length * 16 + 24
                        length = length + st1.Length + 1
                        '根号の横線
                        pg.DrawLine(pen1b, xx + CharWidth - (st1.Length * 16), yy + 1, xx + CharWidth, yy + 1)
                    Else
                        ' @...@ draws the enclosed text with no sign at 16 px per character, using
                        ' the same span-consuming and padding steps as the radical.
                        If (Strings.Left(st, 1) = "@") Then
                            '根を取り除く
                            st = st.Remove(0, 1) + "   "
                            mx1 = st.IndexOf("@")
                            st1 = Strings.Left(st, mx1) 'ルートの中身
                            tmp1 = ""
                            For ty As Integer = 1 To st1.Length + 2
                                tmp1 = tmp1 + " "
                            Next
                            st = st.Remove(0, mx1) + tmp1
                            '@で始まる人の　ラベルの表示(ヒモル演算用)
                            pg.DrawString(st1, fnt, Brushes.Black, xx + CharWidth + 3, yy)
                            CharWidth = CharWidth + st1.Length * 16
                            length = length + st1.Length
                        Else
                            ' ¢...¢ draws the text and then an upper arc over it. Starting at 185°
                            ' and sweeping 170° traces the top half of the ellipse box. The box is
                            ' 24x10 for two-character text, otherwise 40x10, and stepping back
                            ' st1.Length * 8 px places it roughly over the text's centre.
                            If (Strings.Left(st, 1) = "¢") Then 'ルート　の中であってはならない「根」
                                '中括弧を取り除く
                                st = st.Remove(0, 1) + "   "
                                mx1 = st.IndexOf("¢")
                                st1 = Strings.Left(st, mx1) 'ルートの中身
                                tmp1 = ""
                                For ty As Integer = 1 To st1.Length + 2
                                    tmp1 = tmp1 + " "
                                Next
                                st = st.Remove(0, mx1) + tmp1
                                pg.DrawString(st1, fnt, Brushes.Black, xx + CharWidth + 3, yy)
                                CharWidth = CharWidth + st1.Length * 16
                                length = length + st1.Length
                                '中括弧の表示
                                If (st1.Length = 2) Then
                                    pg.DrawArc(pen1b, xx + CharWidth - (st1.Length * 8) - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    pg.DrawArc(pen1b, xx + CharWidth - (st1.Length * 8) - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' £...£ draws in fnti and sizes the span by comparing st1.Length
                                ' with LenB(st1). When they are equal, every character advances 32
                                ' px and counts 1 unit.
                                If (Strings.Left(st, 1) = "£") Then '英数字列
                                    '中括弧を取り除く
                                    st = st.Remove(0, 1) + "   "
                                    mx1 = st.IndexOf("£")
                                    st1 = Strings.Left(st, mx1) 'ルートの中身
                                    tmp1 = ""
                                    For ty As Integer = 1 To st1.Length + 2
                                        tmp1 = tmp1 + " "
                                    Next
                                    st = st.Remove(0, mx1) + tmp1

                                    pg.DrawString(st1, fnti, Brushes.Black, xx + CharWidth + 3, yy)
                                    If (st1.Length = LenB(st1)) Then
                                        CharWidth = CharWidth + (4 * 8) * st1.Length
                                        length = length + st1.Length
                                    Else
                                        ' Otherwise LenB - Length is taken as the number of wide
                                        ' characters (32 px) and the rest as narrow (14 px). For
                                        ' example, Length 3 and LenB 4 give 32 + 2 * 14 = 60 px
                                        ' and 1 + 2 / 2 = 2 units; the division yields a Double,
                                        ' so CType rounds the unit sum back to Integer.
                                        CharWidth = CharWidth + (LenB(st1) - st1.Length) * 32 + (st1.Length - (LenB(st1) - st1.Length)) * 14
                                        length = CType(length + (LenB(st1) - st1.Length) + (st1.Length - (LenB(st1) - st1.Length)) / 2, Integer)
                                    End If
                                Else
                                    ' Æ stacks a plus 2 px above and a minus 8 px below the
                                    ' baseline in one 17 px cell.
                                    If (Strings.Left(st, 1) = "Æ") Then '上下に縦に並べられた　+ -
                                        pg.DrawString("+", fnt, Brushes.Black, xx + CharWidth + 3, yy - 2)
                                        pg.DrawString("-", fnt, Brushes.Black, xx + CharWidth + 3, yy + 8)
                                        CharWidth = CharWidth + 17
                                        length = length + 1
                                    Else
                                        ' ^ draws a small 2 in fntt as a square exponent,
                                        ' advancing 12 px.
                                        If (Strings.Left(st, 1) = "^") Then '２乗
                                            pg.DrawString("2", fntt, Brushes.Black, xx + CharWidth + 3, yy)
                                            CharWidth = CharWidth + 12
                                            length = length + 1
                                        Else
                                            '分数処理ここから
                                            If (Strings.Left(st, 1) = "#") Then
                                                ' For a fraction #num/den#, mx1 is the first slash,
                                                ' so the numerator cannot contain /, and the
                                                ' denominator runs to the next #. A missing / or #
                                                ' makes Strings.Left throw. The appended runs of
                                                ' spaces, one of them full-width, keep st long
                                                ' enough for the remaining passes.
                                                st = st.Remove(0, 1) + " "
                                                mx1 = st.IndexOf("/")
                                                st1 = Strings.Left(st, mx1) 'buntennosyuuri
                                                st = st.Remove(0, mx1 + 1) + "   　  " ' # hanni no syori 
                                                mx1 = st.IndexOf("#")
                                                st2 = Strings.Left(st, mx1) 'bunnbono syori
                                                ' st now begins with the closing #, discarded at the
                                                ' end of the pass.
                                                st = st.Remove(0, mx1) + "    　 " '#を取り除く

                                                ' A numerator of exactly "0" collapses the whole
                                                ' fraction to a single 0, whatever the denominator.
                                                If (st1 = "0") Then
                                                    '分子が０の場合0と表示
                                                    pg.DrawString("0", fnt, Brushes.Black, xx + CharWidth, yy)
                                                    CharWidth = CharWidth + 15
                                                    length = length + 1
                                                Else
                                                    ' A denominator of exactly "1" draws only the
                                                    ' numerator, inline at 15 px per character.
                                                    If (st2 = "1") Then  '分母が１の場合　分子のみ表示
                                                        pg.DrawString(st1, fnt, Brushes.Black, xx + CharWidth, yy)
                                                        CharWidth = CharWidth + st1.Length * 15
                                                        length = length + st1.ToString.Length
                                                    Else
                                                        ' With a shorter numerator, mx5 centres it over the
                                                        ' denominator by 7 px per extra denominator
                                                        ' character. The numerator sits 12 px above the
                                                        ' baseline, the denominator 11 px below it, and the
                                                        ' bar at +13.
                                                        If (st1.ToString.Length < st2.ToString.Length) Then
                                                            '分子が分母より文字列が小さい時の処理
                                                            mx5 = ((st2.ToString.Length - st1.ToString.Length) * 7)
                                                            ' A numerator that is exactly x uses the letter font
                                                            ' fntcc, lifted a further 5 px.
                                                            If st1 = "x" Then
                                                                '1文字目がxの処理
                                                                pg.DrawString(st1.ToString, fntcc, Brushes.Black, xx + CharWidth + 5 + mx5, yy - 12 - 5)
                                                            Else
                                                                pg.DrawString(st1.ToString, fnt, Brushes.Black, xx + CharWidth + 5 + mx5, yy - 12)
                                                            End If

                                                            pg.DrawString(st2.ToString, fnt, Brushes.Black, xx + CharWidth + 5, 23 + yy - 12)
                                                            ' The bar is 13 px per denominator character plus 5.
                                                            ' For #1/12#: mx5 = 7 and mx6 = 31, so the bar runs
                                                            ' from +5 to +38, CharWidth grows by 43 and length
                                                            ' by 3.
                                                            mx6 = st2.ToString.Length * 13 + 5
                                                            pg.DrawLine(pen1b, xx + CharWidth + 5, 25 + yy - 12, xx + CharWidth + mx6 + 7, 25 + yy - 12)
                                                            CharWidth = CharWidth + mx6 + 7 + 5
                                                            length = length + st2.ToString.Length + 1
                                                        Else
                                                            '分子が分母より文字列が大きい時の処理
                                                            mx5 = (st1.ToString.Length - st2.ToString.Length) * 7
                                                            ' When the numerator is at least as long, it is
                                                            ' drawn one character at a time from mx3 so that a √
                                                            ' inside it can get its own overline. mx4 widens the
                                                            ' fraction by 6 px once a √ occurs, mx10 shifts the
                                                            ' denominator 2 px, mx7 marks where the overline
                                                            ' starts and mx8 where it should stop.
                                                            mx3 = xx + CharWidth + 5
                                                            mx4 = 0
                                                            mx7 = 0
                                                            mx9 = 0
                                                            mx10 = 0
                                                            mx8 = 0

                                                            For j As Integer = 0 To st1.Length - 1
                                                                ' The overline starts 20 px after the √'s left edge,
                                                                ' while the next character is placed 17 px after it.
                                                                ' Every new √ resets mx8, so only operators after
                                                                ' the last √ can shorten its line.
                                                                If st1.Substring(j, 1) = "√" Then
                                                                    pg.DrawString("√", fnt, Brushes.Black, mx3, yy - 12)
                                                                    mx7 = mx3 + 15 + 5
                                                                    mx3 = mx3 + 15 + 2
                                                                    mx4 = 6
                                                                    mx10 = 2
                                                                    mx8 = 0
                                                                Else
                                                                    ' An embedded Æ draws its stacked pair at numerator
                                                                    ' height and does not count as an operator for the
                                                                    ' overline.
                                                                    If (st1.Substring(j, 1) = "Æ") Then
                                                                        pg.DrawString("+", fnt, Brushes.Black, mx3, yy - 14)
                                                                        pg.DrawString("-", fnt, Brushes.Black, mx3, yy - 4)
                                                                        mx3 = mx3 + 14
                                                                    Else
                                                                        pg.DrawString(st1.Substring(j, 1), fnt, Brushes.Black, mx3, yy - 12)
                                                                        mx3 = mx3 + 14
                                                                    End If

                                                                End If
                                                                ' Once a √ has appeared, each later + or - sets mx8
                                                                ' to 5 px into that operator's 14 px cell, so the
                                                                ' last such operator decides where the overline
                                                                ' ends.
                                                                If mx4 = 6 Then
                                                                    If st1.Substring(j, 1) = "+" Or st1.Substring(j, 1) = "-" Then
                                                                        mx8 = mx3 + 5 - 14
                                                                    End If
                                                                End If
                                                            Next
                                                            ' For the numerator √3+1 starting at x0, mx7 = x0 +
                                                            ' 20, mx8 = x0 + 36 and mx9 = x0 + 64, so the
                                                            ' overline covers only 3. With no operator after the
                                                            ' √, mx8 stays 0 and the line runs to 5 px past the
                                                            ' last character.
                                                            If mx4 = 6 Then
                                                                mx9 = mx3 + 5
                                                                If mx9 > mx8 And mx8 > 0 Then
                                                                    pg.DrawLine(pen1b, mx7, yy - 11, mx8, yy - 11)
                                                                Else
                                                                    pg.DrawLine(pen1b, mx7, yy - 11, mx9, yy - 11)
                                                                End If

                                                            End If

                                                            ' The denominator is centred under the longer
                                                            ' numerator by mx5 and nudged right by mx10 when a
                                                            ' radical is present.
                                                            pg.DrawString(st2.ToString, fnt, Brushes.Black, xx + CharWidth + 5 + mx5 + mx10, 23 + yy - 12)

                                                            ' The bar is 13 px per numerator character plus 5,
                                                            ' extended by mx4, and CharWidth also adds 5 px of
                                                            ' margin after the bar's end.
                                                            mx6 = st1.ToString.Length * 13 + 5
                                                            pg.DrawLine(pen1b, xx + CharWidth + 5, 25 + yy - 12, xx + CharWidth + mx6 + 7 + mx4, 25 + yy - 12)
                                                            CharWidth = CharWidth + mx6 + 7 + 5 + mx4
                                                            length = length + st1.ToString.Length + 1

                                                        End If
                                                    End If
                                                End If
                                            Else
                                                '分数処理ここまで

                                                pg.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + CharWidth, yy)
                                                ' Any other character is drawn in fnt and sized by
                                                ' comparing its Length with LenB. When they are
                                                ' equal it is narrow: 14 px and 1 unit. Otherwise it
                                                ' is wide: 28 px and 2 units, except ° which
                                                ' advances only 12 px but still counts 2 units.
                                                If (Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1))) Then
                                                    CharWidth = CharWidth + 14
                                                    length = length + 1
                                                Else
                                                    If (Strings.Left(st, 1) = "°") Then
                                                        CharWidth = CharWidth + 12
                                                    Else
                                                        CharWidth = CharWidth + 28
                                                    End If

                                                    length = length + 2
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
            ' The wrap test runs after a whole token, so a radical or fraction can overrun the
            ' limit but is never split. With su = 27, a line breaks once length reaches 54 units
            ' or CharWidth exceeds 729 px.
            If (length >= su * 2 Or CharWidth > 27 * su) Then
                ' Mid(st, 2, 1) is the character after the one still at the front. A following
                ' full-width or half-width period or comma is drawn at the end of this line rather
                ' than opening the next.
                If (Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡") Then
                    pg.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + CharWidth, yy)
                    ' Appending a space and then removing the front character leaves the
                    ' punctuation first, so the Remove at the end of the pass discards it and it
                    ' is not drawn again.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                start = CharWidth
                length = 0
                ' The next line starts hako (40 px) lower, at x offset 0 and with an empty unit
                ' count.
                yy = yy + hako
                CharWidth = 0
            End If

            ' Each pass drops one character: either a plain character or the closing delimiter
            ' that a token branch left at the front.
            st = st.Remove(0, 1)
        Next

    End Sub
#End Region '改行付き文字列描画メソッド　gyou2pg 描画先:pictureBoxの第2描画先

#Region "改行付き文字列描画メソッド　gyou　描画先:pictureBox3の第3描画先　ドラッグ開始点"
    ''' <summary>
    ''' Runs the same token loop as gyou2pg but draws on g3. It has no £ branch, so £ falls through
    ''' to the ordinary-character path. The ¢ arc is always the 24x10 box, and a denominator of
    ''' exactly x is drawn in fntcc lifted 5 px in both fraction layouts.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, su As Integer)
        Dim tmp1 As String
        Dim tmp2 As String
        Dim mx1, mx2, mx3, mx4, mx5, mx6, mx7, mx8, mx9, mx10 As Integer
        Dim st1, st2 As String
        Dim start, yyy, hako, CharWidth, length As Integer
        yyy = 12
        hako = 40
        yy = yyy + yy
        CharWidth = 0 'x pix
        start = 0 'MAX x pix (左書）
        length = 0 '書かれた文字数
        ' The pass count is fixed by the starting length; the padding added by span tokens keeps
        ' st non-empty until the last pass.
        For i As Integer = 1 To st.Length
            If (Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z") Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + CharWidth, yy - 6)
                If (Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w") Then
                    CharWidth = CharWidth + 22
                Else
                    CharWidth = CharWidth + 15
                End If
                length = length + 1
            Else
                If (Strings.Left(st, 1) = "~") Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + CharWidth + 3, yy)
                    CharWidth = CharWidth + 12
                    length = length + 1
                Else
                    ' The closing & must follow; otherwise mx1 is -1 and Strings.Left throws.
                    If (Strings.Left(st, 1) = "&") Then '平方根の処理
                        st = st.Remove(0, 1) + "   "
                        mx1 = st.IndexOf("&") '平方根の中のルートの長さを調べる
                        st1 = Strings.Left(st, mx1) 'ルートの中身
                        tmp1 = ""
                        For ty As Integer = 1 To st1.Length + 2
                            tmp1 = tmp1 + " "
                        Next
                        st = st.Remove(0, mx1) + tmp1
                        '平方根（ルート)の表示
                        g3.DrawString("√", fnt, Brushes.Black, xx + CharWidth + 3, yy)
                        g3.DrawString(st1, fnt, Brushes.Black, xx + CharWidth + 3 + 19, yy)
                        ' For &12&, the width is 2 * 16 + 24 = 56 px and length grows by 3 units.
                        CharWidth = CharWidth + st1.Length * 16 + 24
                        length = length + st1.Length + 1
                        '根号の横線
                        g3.DrawLine(pen1b, xx + CharWidth - (st1.Length * 16), yy + 1, xx + CharWidth, yy + 1)
                    Else
                        ' The @ label's span removal and padding mirror the radical's, with the
                        ' same requirement that a closing @ exists.
                        If (Strings.Left(st, 1) = "@") Then
                            '根を取り除く
                            st = st.Remove(0, 1) + "   "
                            mx1 = st.IndexOf("@")
                            st1 = Strings.Left(st, mx1) 'ルートの中身
                            tmp1 = ""
                            For ty As Integer = 1 To st1.Length + 2
                                tmp1 = tmp1 + " "
                            Next
                            st = st.Remove(0, mx1) + tmp1
                            '@で始まる人の　ラベルの表示(ヒモル演算用)
                            g3.DrawString(st1, fnt, Brushes.Black, xx + CharWidth + 3, yy)
                            CharWidth = CharWidth + st1.Length * 16
                            length = length + st1.Length
                        Else
                            ' The ¢ text is drawn first, and the fixed 24 px arc is then placed by
                            ' stepping back st1.Length * 8 + 8 px from the new right edge.
                            If (Strings.Left(st, 1) = "¢") Then 'ルート　の中であってはならない「根」
                                '中括弧を取り除く
                                st = st.Remove(0, 1) + "   "
                                mx1 = st.IndexOf("¢")
                                st1 = Strings.Left(st, mx1) 'ルートの中身
                                tmp1 = ""
                                For ty As Integer = 1 To st1.Length + 2
                                    tmp1 = tmp1 + " "
                                Next
                                st = st.Remove(0, mx1) + tmp1
                                g3.DrawString(st1, fnt, Brushes.Black, xx + CharWidth + 3, yy)
                                CharWidth = CharWidth + st1.Length * 16
                                ' Because the arc size never changes here, text longer than about
                                ' two characters extends beyond it.
                                length = length + st1.Length
                                '中括弧の表示
                                g3.DrawArc(pen1b, xx + CharWidth - (st1.Length * 8) - 8, yy - 2, 24, 10, 185, 170)

                            Else
                                If (Strings.Left(st, 1) = "Æ") Then '上下に縦に並べられた　+ -
                                    g3.DrawString("+", fnt, Brushes.Black, xx + CharWidth + 3, yy - 2)
                                    g3.DrawString("-", fnt, Brushes.Black, xx + CharWidth + 3, yy + 8)
                                    CharWidth = CharWidth + 17
                                    length = length + 1
                                Else

                                    If (Strings.Left(st, 1) = "^") Then '２乗
                                        g3.DrawString("2", fntt, Brushes.Black, xx + CharWidth + 3, yy)
                                        CharWidth = CharWidth + 12
                                        length = length + 1

                                    Else
                                        '分数処理ここから
                                        If (Strings.Left(st, 1) = "#") Then
                                            ' Fraction parsing is identical to gyou2pg: the first
                                            ' slash splits the numerator, the next # ends the
                                            ' denominator, and both delimiters must be present.
                                            st = st.Remove(0, 1) + " "
                                            mx1 = st.IndexOf("/")
                                            st1 = Strings.Left(st, mx1) 'buntennosyuuri
                                            st = st.Remove(0, mx1 + 1) + "   　  " ' # hanni no syori 
                                            mx1 = st.IndexOf("#")
                                            st2 = Strings.Left(st, mx1) 'bunnbono syori
                                            st = st.Remove(0, mx1) + "    　 " '#を取り除く

                                            ' A numerator of "0" is checked before a denominator
                                            ' of "1", so #0/1# draws 0.
                                            If (st1 = "0") Then
                                                '分子が０の場合0と表示
                                                g3.DrawString("0", fnt, Brushes.Black, xx + CharWidth, yy)
                                                CharWidth = CharWidth + 15
                                                length = length + 1

                                            Else
                                                If (st2 = "1") Then  '分母が１の場合　分子の右に"１"は省略表示
                                                    g3.DrawString(st1, fnt, Brushes.Black, xx + CharWidth, yy)
                                                    ' A denominator of "1" gives inline text, e.g.
                                                    ' #ab/1# advances 30 px and 2 units.
                                                    CharWidth = CharWidth + st1.Length * 15
                                                    length = length + st1.ToString.Length
                                                Else
                                                    If (st1.ToString.Length < st2.ToString.Length) Then
                                                        '分子が分母より文字列が小さい時の処理
                                                        mx5 = ((st2.ToString.Length - st1.ToString.Length) * 7)

                                                        If st1 = "x" Then
                                                            '1文字目がxの処理
                                                            g3.DrawString(st1.ToString, fntcc, Brushes.Black, xx + CharWidth + 5 + mx5, yy - 12 - 5)
                                                        Else
                                                            g3.DrawString(st1.ToString, fnt, Brushes.Black, xx + CharWidth + 5 + mx5, yy - 12)
                                                        End If
                                                        ' A denominator of exactly x uses fntcc and is
                                                        ' lifted 5 px, consistent with the raised lowercase
                                                        ' letters drawn elsewhere.
                                                        If st2 = "x" Then
                                                            '2文字目がxの処理 
                                                            g3.DrawString(st2.ToString, fntcc, Brushes.Black, xx + CharWidth + 5, 23 + yy - 12 - 5)
                                                        Else
                                                            g3.DrawString(st2.ToString, fnt, Brushes.Black, xx + CharWidth + 5, 23 + yy - 12)
                                                        End If

                                                        mx6 = st2.ToString.Length * 13 + 5
                                                        g3.DrawLine(pen1b, xx + CharWidth + 5, 25 + yy - 12, xx + CharWidth + mx6 + 7, 25 + yy - 12)
                                                        CharWidth = CharWidth + mx6 + 7 + 5
                                                        length = length + st2.ToString.Length + 1
                                                    Else
                                                        '分子が分母より文字列が大きい時の処理
                                                        mx5 = (st1.ToString.Length - st2.ToString.Length) * 7
                                                        ' mx3 walks the numerator's x position; the other mx
                                                        ' fields start at 0 so that a numerator without √
                                                        ' adds no extra width and no overline.
                                                        mx3 = xx + CharWidth + 5
                                                        mx4 = 0
                                                        mx7 = 0
                                                        mx9 = 0
                                                        mx10 = 0
                                                        mx8 = 0

                                                        For j As Integer = 0 To st1.Length - 1
                                                            If st1.Substring(j, 1) = "√" Then
                                                                g3.DrawString("√", fnt, Brushes.Black, mx3, yy - 12)
                                                                mx7 = mx3 + 15 + 5
                                                                mx3 = mx3 + 15 + 2
                                                                mx4 = 6
                                                                mx10 = 2
                                                                mx8 = 0
                                                            Else
                                                                If (st1.Substring(j, 1) = "Æ") Then
                                                                    g3.DrawString("+", fnt, Brushes.Black, mx3, yy - 14)
                                                                    g3.DrawString("-", fnt, Brushes.Black, mx3, yy - 4)
                                                                    mx3 = mx3 + 14
                                                                Else
                                                                    g3.DrawString(st1.Substring(j, 1), fnt, Brushes.Black, mx3, yy - 12)
                                                                    mx3 = mx3 + 14
                                                                End If

                                                            End If
                                                            ' Only literal + or - after a √ shortens the
                                                            ' overline; an Æ never does.
                                                            If mx4 = 6 Then
                                                                If st1.Substring(j, 1) = "+" Or st1.Substring(j, 1) = "-" Then
                                                                    mx8 = mx3 + 5 - 14
                                                                End If
                                                            End If
                                                        Next
                                                        If mx4 = 6 Then
                                                            mx9 = mx3 + 5
                                                            If mx9 > mx8 And mx8 > 0 Then
                                                                g3.DrawLine(pen1b, mx7, yy - 11, mx8, yy - 11)
                                                            Else
                                                                g3.DrawLine(pen1b, mx7, yy - 11, mx9, yy - 11)
                                                            End If

                                                        End If
                                                        ' For #√3+1/2#, len1 4 and len2 1 give mx5 = 21 and
                                                        ' mx10 = 2, so the denominator is drawn 28 px in.
                                                        If st2 = "x" Then
                                                            g3.DrawString(st2.ToString, fntcc, Brushes.Black, xx + CharWidth + 5 + mx5 + mx10, 23 + yy - 12 - 5)
                                                        Else
                                                            g3.DrawString(st2.ToString, fnt, Brushes.Black, xx + CharWidth + 5 + mx5 + mx10, 23 + yy - 12)
                                                        End If

                                                        mx6 = st1.ToString.Length * 13 + 5
                                                        g3.DrawLine(pen1b, xx + CharWidth + 5, 25 + yy - 12, xx + CharWidth + mx6 + 7 + mx4, 25 + yy - 12)
                                                        ' Continuing that example: mx6 = 57 and mx4 = 6, so
                                                        ' the bar ends at +70, CharWidth grows by 75 and
                                                        ' length by 5.
                                                        CharWidth = CharWidth + mx6 + 7 + 5 + mx4
                                                        length = length + st1.ToString.Length + 1
                                                    End If
                                                End If

                                            End If
                                        Else

                                            '分数処理ここまで

                                            g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + CharWidth, yy)
                                            ' Narrow characters take 14 px and 1 unit, wide ones
                                            ' 28 px and 2 units, with ° at 12 px.
                                            If (Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1))) Then
                                                CharWidth = CharWidth + 14
                                                length = length + 1
                                            Else
                                                If (Strings.Left(st, 1) = "°") Then
                                                    CharWidth = CharWidth + 12
                                                Else
                                                    CharWidth = CharWidth + 28
                                                End If

                                                length = length + 2
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            If (length >= su * 2 Or CharWidth > 27 * su) Then '改行させたい文字数になったとき改行
                ' Moving trailing punctuation onto the current line keeps a new line from starting
                ' with a period or comma.
                If (Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡") Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + CharWidth, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                start = CharWidth
                length = 0
                yy = yy + hako
                CharWidth = 0
            End If

            ' This removal consumes either a plain character or the closing delimiter of a span
            ' token.
            st = st.Remove(0, 1)
        Next

    End Sub
#End Region '改行付き文字列描画メソッド　gyou　描画先:pictureBox3の第3描画先　ドラッグ開始点

#Region "イデヤ"
    ''' <summary>
    ''' Returns the foot of the perpendicular from C onto the line through A and B in elements 1 and
    ''' 2; element 0 stays 0. On g it draws nothing for kaku 0, the perpendicular for kaku 1, and
    ''' the perpendicular plus a right-angle mark for kaku 2 or 3. Any other kaku draws nothing.
    ''' </summary>
    Function twoone(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal kaku As Integer) As Integer()
        Dim ta, tb As Integer
        Dim eprie(2) As Integer
        ' ta is |AB|² and tb is the multiplied-out x numerator of B + t(A - B), where t = (C -
        ' B)·(A - B) / |AB|². ^ works in Double, so CInt rounds the results.
        ta = CInt((ay - by) ^ 2 + (ax - bx) ^ 2)
        tb = CInt((cy - by) * (ay - by) * (ax - bx) + ((ay - by) ^ 2) * bx + ((ax - bx) ^ 2) * cx)
        ' For example, A = (10,0), B = (0,10) and C = (10,10) give ta = 200 and tb = 1000, so x =
        ' 5. CType rounds the quotient to the nearest Integer, with ties going to even.
        eprie(1) = CType(tb / ta, Integer)
        ' y comes from the same projection with x and y exchanged; for the example above this
        ' gives y = 5, so the foot is (5,5). A must differ from B: a zero divisor yields NaN, and
        ' the conversion to Integer throws OverflowException.
        eprie(2) = CType(((cx - bx) * (ay - by) * (ax - bx) + ((ax - bx) ^ 2) * by + ((ay - by) ^ 2) * cy) / ta, Integer)
        Dim fuyo As Single
        ' ax2 is the side length in px of the right-angle square drawn at the foot.
        Dim ax2 As Integer = 20
        Dim bx2, by2, cx2, cy2, dx2, dy2 As Integer
        '戻接線の描画
        If kaku = 0 Then
        ElseIf kaku = 1 Then
            g.DrawLine(pen2b, cx, cy, eprie(1), eprie(2))
        ElseIf kaku = 2 Then
            g.DrawLine(pen2b, cx, cy, eprie(1), eprie(2))
            ' fuyo is the direction from the foot toward C, in degrees. If C lies on AB, the foot
            ' equals C, Atan2(0,0) returns 0, and the mark is laid along the x axis.
            fuyo = Math.Atan2(cy - eprie(2), cx - eprie(1)) / Math.PI * 180

            ' bx2,by2 is 20 px from the foot toward C, and cx2,cy2 is 20 px along that direction
            ' turned +90°.
            bx2 = CType(eprie(1) + (ax2 * Math.Cos((fuyo) / 180 * Math.PI)), Integer)
            by2 = CType(eprie(2) + (ax2 * Math.Sin((fuyo) / 180 * Math.PI)), Integer)
            cx2 = CType((ax2 * Math.Cos((90 + fuyo) / 180 * Math.PI)), Integer)
            cy2 = CType((ax2 * Math.Sin((90 + fuyo) / 180 * Math.PI)), Integer)
            cx2 = eprie(1) + cx2
            cy2 = eprie(2) + cy2
            ' dx2,dy2 lies 20 * 1.41 px along +45°, close to the square's far corner. With C due
            ' right of the foot (fuyo 0), the three points round to +(20,0), +(0,20) and +(20,20).
            dx2 = CType((ax2 * 1.41 * Math.Cos((fuyo + 45) / 180 * Math.PI)), Integer)
            dy2 = CType((ax2 * 1.41 * Math.Sin((fuyo + 45) / 180 * Math.PI)), Integer)
            dx2 = eprie(1) + dx2
            dy2 = eprie(2) + dy2

            ' Only the two outer sides of the square are drawn; the other two lie along the
            ' perpendicular and along AB.
            g.DrawLine(pen1b, bx2, by2, dx2, dy2) '法線と１５０接線
            g.DrawLine(pen1b, cx2, cy2, dx2, dy2) '法線と２１０接線
        ElseIf kaku = 3 Then

            g.DrawLine(pen2b, cx, cy, eprie(1), eprie(2))
            fuyo = Math.Atan2(cy - eprie(2), cx - eprie(1)) / Math.PI * 180

            bx2 = CType(eprie(1) + (ax2 * Math.Cos((fuyo) / 180 * Math.PI)), Integer)
            by2 = CType(eprie(2) + (ax2 * Math.Sin((fuyo) / 180 * Math.PI)), Integer)
            ' kaku 3 places the mark on the other side of the perpendicular by using -90° and -45°
            ' instead.
            cx2 = CType((ax2 * Math.Cos((-90 + fuyo) / 180 * Math.PI)), Integer)
            cy2 = CType((ax2 * Math.Sin((-90 + fuyo) / 180 * Math.PI)), Integer)
            cx2 = eprie(1) + cx2
            cy2 = eprie(2) + cy2
            dx2 = CType((ax2 * 1.41 * Math.Cos((fuyo - 45) / 180 * Math.PI)), Integer)
            dy2 = CType((ax2 * 1.41 * Math.Sin((fuyo - 45) / 180 * Math.PI)), Integer)
            dx2 = eprie(1) + dx2
            dy2 = eprie(2) + dy2
            g.DrawLine(pen1b, bx2, by2, dx2, dy2) '法線と１５０接線
            g.DrawLine(pen1b, cx2, cy2, dx2, dy2) '法線と２１０接線

        End If

        ' The foot is returned for every kaku, including values that draw nothing.
        Return eprie

    End Function

#End Region
End Class
