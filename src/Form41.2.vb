Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws st starting at (xx, yy) and returns nothing. su sets the line width as su * 2 units or
    ''' more than 27 * su pixels, whichever comes first, so su = 10 wraps at 20 units or past 270
    ''' pixels. xx, yy and st are by-value parameters that the method changes as it goes.
    ''' </summary>
    Sub gyouc(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        '文字列の描画
        Dim moji As Integer = 40 '行間
        Dim Leftm As Integer '前の行(文字列)の画面の長さ
        ' Width units on the current line: 1 for a character whose Length equals its LenB, 2
        ' otherwise, while blocks add their own amounts.
        Dim PRlenb As Integer '行の長さ
        ' The 12-pixel shift makes a fraction's numerator, drawn at yy - 12, begin at the caller's
        ' yy, and puts ordinary text 12 pixels lower.
        yy = 12 + yy
        Leftm = 0
        PRlenb = 0
        Dim Com As Integer
        Dim n As Integer
        Dim n1 As Integer
        Dim nn As Integer
        Dim nn1 As Integer
        Dim moji4 As String
        Dim st4 As String
        Dim st5 As String
        ' The upper bound is read once, from the original length, and each pass removes at least
        ' the front character at the bottom of the loop. Blocks that consume several characters
        ' therefore append spaces so st never runs out before the last pass; on an empty string
        ' Remove(0, 1) would throw. Later passes reach those spaces and handle them through the
        ' final branch.
        For i As Integer = 1 To st.Length
            ' Lowercase letters use fntcc, 6 pixels higher. m and w take 22 pixels and the rest
            ' take 15, and each counts as one unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then   '小文字の場合
                gc.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + Leftm, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    Leftm = Leftm + 22
                Else
                    Leftm = Leftm + 15
                End If
                PRlenb = PRlenb + 1
            ElseIf Strings.Left(st, 1) = "~" Then        '~の処理
                gc.DrawString("3", fntt, Brushes.Black, xx + Leftm + 3, yy)
                Leftm = Leftm + 12
                PRlenb = PRlenb + 1
            ElseIf Strings.Left(st, 1) = "&" Then        'ルートの処理
                ' Each marker block follows the same pattern. It drops the opening marker and
                ' takes the text up to the closing marker as st4. It then removes st4 so the
                ' closing marker is left at the front for the Remove at the loop's end. A missing
                ' closing marker makes IndexOf return -1, and Left throws.
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("&")
                st4 = Strings.Left(st, n) : st5 = ""
                For s As Integer = 1 To st4.Length + 2 : st5 += " " : Next
                st = st.Remove(0, n) & st5
                ' st4 is drawn 19 pixels to the right of the radical. Example: &2& moves Leftm on
                ' by 16 + 24 = 40 and adds 2 units, and the line at yy + 1 then spans the last 16
                ' pixels, over the radicand's slot.
                gc.DrawString("√", fnt, Brushes.Black, xx + Leftm + 3, yy)
                gc.DrawString(st4, fnt, Brushes.Black, xx + Leftm + 3 + 19, yy)
                Leftm = Leftm + (st4.Length * 16) + 24
                PRlenb = PRlenb + st4.Length + 1
                gc.DrawLine(pen1b, xx + Leftm - (st4.Length * 16), yy + 1, xx + Leftm, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then        'アンダーバーの処理
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("@")
                st4 = Strings.Left(st, n) : st5 = ""
                For s As Integer = 1 To st4.Length + 2 : st5 += " " : Next
                st = st.Remove(0, n) & st5
                ' Text between @ markers is drawn in fnt at 16 pixels per character, one unit
                ' each, and no line is drawn here.
                gc.DrawString(st4, fnt, Brushes.Black, xx + Leftm + 3, yy)
                Leftm = Leftm + (st4.Length * 16)
                PRlenb = PRlenb + st4.Length
            ElseIf Strings.Left(st, 1) = "¢" Then        '弧の処理
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("¢")
                st4 = Strings.Left(st, n) : st5 = ""
                For s As Integer = 1 To st4.Length + 2 : st5 += " " : Next
                st = st.Remove(0, n) & st5
                ' The arc is 10 pixels high, begins at yy - 2 and sweeps 170 degrees from 185,
                ' placed relative to the midpoint of st4's span. For two characters a 24-pixel arc
                ' starts 8 pixels left of that midpoint. Any other length gets a 40-pixel arc
                ' starting 17 pixels left of it.
                gc.DrawString(st4, fnt, Brushes.Black, xx + Leftm + 3, yy)
                Leftm = Leftm + (st4.Length * 16)
                PRlenb = PRlenb + st4.Length
                '↓ 2007/03/18
                If st4.Length = 2 Then
                    gc.DrawArc(pen1b, xx + Leftm - (st4.Length * 8) - 8, yy - 2, 24, 10, 185, 170)
                Else
                    gc.DrawArc(pen1b, xx + Leftm - (st4.Length * 8) - 17, yy - 2, 40, 10, 185, 170)
                End If
                '↑
            ElseIf Strings.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("£")
                st4 = Strings.Left(st, n) : st5 = ""
                For s As Integer = 1 To st4.Length + 2 : st5 += " " : Next
                st = st.Remove(0, n) & st5
                ' Text between £ markers uses fnti. When LenB(st4) equals st4.Length, every
                ' character gets 32 pixels and one unit.
                gc.DrawString(st4, fnti, Brushes.Black, xx + Leftm + 3, yy)
                If st4.Length = LenB(st4) Then
                    Leftm = Leftm + (st4.Length * 32)
                    PRlenb = PRlenb + st4.Length
                Else
                    '↓ 2005/03/22 従
                    Leftm = Leftm + (LenB(st4) - st4.Length) * 32 + _
                            (st4.Length - (LenB(st4) - st4.Length)) * 14

                    ' With d = LenB(st4) - st4.Length, d characters get 32 pixels and the
                    ' remaining st4.Length - d characters get 14, for d + (st4.Length - d) / 2
                    ' units. The division gives a Double, which is converted back to Integer by
                    ' round-half-to-even. For st4.Length = 2 and d = 1, PRlenb 0 becomes 2 (1.5
                    ' rounds up) and PRlenb 1 also becomes 2 (2.5 rounds down).
                    PRlenb = PRlenb + (LenB(st4) - st4.Length) + _
                             (st4.Length - (LenB(st4) - st4.Length)) / 2

                    '↑
                End If
            ElseIf Strings.Left(st, 1) = "Æ" Then        '+-の処理
                ' Æ is drawn as a + raised 2 pixels and a - lowered 8, stacked in one 17-pixel
                ' slot.
                gc.DrawString("+", fnt, Brushes.Black, xx + Leftm + 3, yy - 2)
                gc.DrawString("-", fnt, Brushes.Black, xx + Leftm + 3, yy + 8)
                Leftm = Leftm + 17
                PRlenb = PRlenb + 1
            ElseIf Strings.Left(st, 1) = "^" Then        '2乗の処理
                gc.DrawString("2", fntt, Brushes.Black, xx + Leftm + 3, yy)
                Leftm = Leftm + 12
                PRlenb = PRlenb + 1
            ElseIf Strings.Left(st, 1) = "#" Then        '分数の処理
                st = st.Remove(0, 1) & " "
                n = st.IndexOf("/") : moji4 = Strings.Left(st, n)
                ' In #num/den#, the numerator ends at the first "/" and the denominator at the
                ' next "#". Both must exist, or Left gets -1 and throws. The padding added here
                ' and below is 13 characters, one of them an ideographic space, plus one per
                ' character of the two parts.
                st = st.Remove(0, n + 1) & "   　  "
                n1 = st.IndexOf("#") : st4 = Strings.Left(st, n1)
                st = st.Remove(0, n1) & "    　 " & Space(moji4.Length + st4.Length)
                ' A numerator of 0 draws only 0. A denominator of 1 draws the numerator alone at
                ' 15 pixels per character, with no bar.
                If moji4 = "0" Then
                    gc.DrawString("0", fnt, Brushes.Black, xx + Leftm, yy)
                    Leftm = Leftm + 15
                    PRlenb = PRlenb + 1
                ElseIf st4 = "1" Then
                    gc.DrawString(moji4, fnt, Brushes.Black, xx + Leftm, yy)
                    Leftm = Leftm + (moji4.Length * 15)
                    PRlenb = PRlenb + moji4.ToString.Length
                Else
                    ' When the denominator is longer, the numerator moves right 7 pixels per extra
                    ' character to centre it; a lone x is lifted 5 more pixels. Example: #1/12#
                    ' gives nn = 7 and nn1 = 31, a bar at yy + 13 from 5 to 38 pixels past Leftm,
                    ' Leftm up by 43 and 3 units.
                    If moji4.ToString.Length < st4.ToString.Length Then

                        nn = ((st4.ToString.Length - moji4.ToString.Length) * 7)
                        If moji4 = "x" Then
                            gc.DrawString(moji4.ToString, fnt, Brushes.Black, xx + Leftm + 5 + nn, yy - 12 - 5)
                        Else
                            gc.DrawString(moji4.ToString, fnt, Brushes.Black, xx + Leftm + 5 + nn, yy - 12)
                        End If
                        gc.DrawString(st4.ToString, fnt, Brushes.Black, xx + Leftm + 5, 23 + yy - 12)
                        nn1 = (st4.ToString.Length * 13) + 5
                        gc.DrawLine(pen1b, xx + Leftm + 5, 25 + yy - 12, xx + Leftm + nn1 + 7, 25 + yy - 12)
                        Leftm = Leftm + nn1 + 7 + 5
                        PRlenb = PRlenb + (st4.ToString.Length) + 1

                    Else
                        ' Otherwise the numerator is drawn one character at a time, 14 pixels
                        ' apart, so a √ inside it can carry its own bar; nn centres the
                        ' denominator under it.
                        nn = ((moji4.ToString.Length - st4.ToString.Length) * 7)

                        Dim n2 As Integer = xx + Leftm + 5
                        Dim n3 As Integer = 0
                        Dim n4 As Integer = 0
                        Dim n5 As Integer = 0
                        Dim n6 As Integer = 0
                        Dim n7 As Integer = 0

                        For k As Integer = 0 To moji4.Length - 1
                            ' A √ takes 17 pixels and starts a bar 20 pixels from its left edge
                            ' (n4). n3 widens the fraction bar by 6 and n6 moves the denominator 2
                            ' pixels right. Clearing n7 means only signs after the latest √ count.
                            If moji4.Substring(k, 1) = "√" Then
                                gc.DrawString("√", fnt, Brushes.Black, n2, yy - 12)

                                n4 = n2 + 15 + 5
                                n2 = n2 + 15 + 2
                                n3 = 6
                                n6 = 2
                                n7 = 0
                            Else
                                ' Æ in the numerator is drawn as a stacked + and -, but only a
                                ' literal + or - ends a root's bar.
                                If moji4.Substring(k, 1) = "Æ" Then
                                    gc.DrawString("+", fnt, Brushes.Black, n2, yy - 14)
                                    gc.DrawString("-", fnt, Brushes.Black, n2, yy - 4)
                                    n2 = n2 + 14
                                Else
                                    gc.DrawString(moji4.Substring(k, 1), fnt, Brushes.Black, n2, yy - 12)
                                    n2 = n2 + 14
                                End If
                                ' After a √, each + or - sets n7 to 5 pixels into that sign, so
                                ' the bar stops at the last such sign instead of running to the
                                ' end.
                                If n3 = 6 Then
                                    If moji4.Substring(k, 1) = "+" Or moji4.Substring(k, 1) = "-" Then
                                        n7 = n2 + 5 - 14
                                    End If
                                End If
                            End If
                        Next

                        ' The root bar at yy - 11 runs from n4 to n7 when a sign was seen, and
                        ' otherwise to 5 pixels past the last character. Example: for #√3/2# with
                        ' s = xx + Leftm + 5, √ is at s and 3 at s + 17, so the bar spans s + 20
                        ' to s + 36.
                        If n3 = 6 Then
                            n5 = n2 + 5
                            If n5 > n7 And n7 > 0 Then
                                gc.DrawLine(pen1b, n4, yy - 11, n7, yy - 11)
                            Else
                                gc.DrawLine(pen1b, n4, yy - 11, n5, yy - 11)
                            End If
                        End If

                        ' A lone x denominator uses fntcc and sits 5 pixels higher.
                        If st4 = "x" Then
                            gc.DrawString(st4.ToString, fntcc, Brushes.Black, xx + Leftm + 5 + nn + n6, 23 + yy - 12 - 5)
                        Else
                            gc.DrawString(st4.ToString, fnt, Brushes.Black, xx + Leftm + 5 + nn + n6, 23 + yy - 12)
                        End If
                        ' In this branch the numerator sets the bar length. Continuing #√3/2#: nn1
                        ' = 31, the bar ends at s + 39, the denominator sits at s + 9, Leftm rises
                        ' by 31 + 12 + 6 = 49 and PRlenb by 3.
                        nn1 = (moji4.ToString.Length * 13) + 5
                        gc.DrawLine(pen1b, xx + Leftm + 5, 25 + yy - 12, xx + Leftm + nn1 + 7 + n3, 25 + yy - 12)
                        Leftm = Leftm + nn1 + 7 + 5 + n3
                        PRlenb = PRlenb + moji4.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn in fnt. If its Length equals its LenB it takes 14
                ' pixels and one unit. Otherwise it takes 28 pixels, or 12 for °, and two units.
                gc.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + Leftm, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    Leftm = Leftm + 14
                    PRlenb = PRlenb + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        Leftm = Leftm + 12
                    Else
                        Leftm = Leftm + 28
                    End If
                    PRlenb = PRlenb + 2
                End If
            End If
            ' The limits are checked only after a whole character or block is drawn, so a block is
            ' never split across lines. If the second character of st is one of the four comma or
            ' full-stop forms, it is drawn at the end of this line. Appending a space and removing
            ' the front keeps st's length and leaves the mark in front, where the loop's Remove
            ' discards it.
            If PRlenb >= su * 2 Or Leftm > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    gc.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + Leftm, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                Com = Leftm
                ' The next line starts at xx, moji pixels lower, with both counters reset.
                PRlenb = 0
                yy = yy + moji
                Leftm = 0
            End If
            ' Removes the character just handled, or the closing marker that a block left at the
            ' front.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Follows exactly the same layout rules as gyouc but draws through g44, so both methods must
    ''' be changed together for their output to stay identical.
    ''' </summary>
    Sub gyou44(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        '44テスト右
        Dim moji As Integer = 40 '行間
        Dim Leftm As Integer '前の行(文字列)の画面の長さ
        Dim PRlenb As Integer '行の長さ
        yy = 12 + yy
        Leftm = 0
        PRlenb = 0
        Dim Com As Integer
        Dim n As Integer
        Dim n1 As Integer
        Dim nn As Integer
        Dim nn1 As Integer
        Dim moji4 As String
        Dim st4 As String
        Dim st5 As String
        ' As in gyouc, the pass count is fixed from the starting length, and spaces padded by
        ' blocks are what the last passes read once the real text is used up.
        For i As Integer = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g44.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + Leftm, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    Leftm = Leftm + 22
                Else
                    Leftm = Leftm + 15
                End If
                PRlenb = PRlenb + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g44.DrawString("3", fntt, Brushes.Black, xx + Leftm + 3, yy)
                Leftm = Leftm + 12
                PRlenb = PRlenb + 1
            ElseIf Strings.Left(st, 1) = "&" Then 'ルートの処理
                ' For &ab&, st loses the & and gains 3 spaces, and st4 = ab. Removing ab and
                ' adding 4 spaces leaves & in front. After the loop's Remove, st is 3 characters
                ' longer although only one pass was used.
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("&")
                st4 = Strings.Left(st, n) : st5 = ""
                For s As Integer = 1 To st4.Length + 2 : st5 += " " : Next
                st = st.Remove(0, n) & st5
                g44.DrawString("√", fnt, Brushes.Black, xx + Leftm + 3, yy)
                g44.DrawString(st4, fnt, Brushes.Black, xx + Leftm + 3 + 19, yy)
                Leftm = Leftm + (st4.Length * 16) + 24
                PRlenb = PRlenb + st4.Length + 1
                g44.DrawLine(pen1b, xx + Leftm - (st4.Length * 16), yy + 1, xx + Leftm, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then 'アンダーバーの処理
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("@")
                st4 = Strings.Left(st, n) : st5 = ""
                For s As Integer = 1 To st4.Length + 2 : st5 += " " : Next
                st = st.Remove(0, n) & st5
                g44.DrawString(st4, fnt, Brushes.Black, xx + Leftm + 3, yy)
                Leftm = Leftm + (st4.Length * 16)
                PRlenb = PRlenb + st4.Length

            ElseIf Strings.Left(st, 1) = "¢" Then '弧の処理
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("¢")
                st4 = Strings.Left(st, n) : st5 = ""
                For s As Integer = 1 To st4.Length + 2 : st5 += " " : Next
                st = st.Remove(0, n) & st5
                g44.DrawString(st4, fnt, Brushes.Black, xx + Leftm + 3, yy)
                Leftm = Leftm + (st4.Length * 16)
                PRlenb = PRlenb + st4.Length
                '↓ 2007/03/18
                If st4.Length = 2 Then
                    ' For ¢ABC¢, Leftm rises by 48 and the 40-pixel arc starts at the old Leftm +
                    ' 7, ending 1 pixel short of the run's end.
                    g44.DrawArc(pen1b, xx + Leftm - (st4.Length * 8) - 8, yy - 2, 24, 10, 185, 170)
                Else
                    g44.DrawArc(pen1b, xx + Leftm - (st4.Length * 8) - 17, yy - 2, 40, 10, 185, 170)
                End If
                '↑

            ElseIf Strings.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("£")
                st4 = Strings.Left(st, n) : st5 = ""
                For s As Integer = 1 To st4.Length + 2 : st5 += " " : Next
                st = st.Remove(0, n) & st5
                g44.DrawString(st4, fnti, Brushes.Black, xx + Leftm + 3, yy)
                If st4.Length = LenB(st4) Then
                    Leftm = Leftm + (st4.Length * 32)
                    PRlenb = PRlenb + st4.Length
                Else
                    '↓ 2005/03/22 従
                    Leftm = Leftm + (LenB(st4) - st4.Length) * 32 + _
                            (st4.Length - (LenB(st4) - st4.Length)) * 14

                    ' Example with st4.Length = 3 and d = 1: Leftm grows by 32 + 2 * 14 = 60 and
                    ' PRlenb by 1 + 1 = 2.
                    PRlenb = PRlenb + (LenB(st4) - st4.Length) + _
                             (st4.Length - (LenB(st4) - st4.Length)) / 2

                    '↑
                End If
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g44.DrawString("+", fnt, Brushes.Black, xx + Leftm + 3, yy - 2)
                g44.DrawString("-", fnt, Brushes.Black, xx + Leftm + 3, yy + 8)
                Leftm = Leftm + 17
                PRlenb = PRlenb + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g44.DrawString("2", fntt, Brushes.Black, xx + Leftm + 3, yy)
                Leftm = Leftm + 12
                PRlenb = PRlenb + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & " "
                n = st.IndexOf("/") : moji4 = Strings.Left(st, n)
                st = st.Remove(0, n + 1) & "   　  "
                n1 = st.IndexOf("#") : st4 = Strings.Left(st, n1)
                ' After this step st has lost #, the numerator, / and the denominator, and the
                ' closing # is in front for the loop's Remove.
                st = st.Remove(0, n1) & "    　 " & Space(moji4.Length + st4.Length)
                If moji4 = "0" Then
                    g44.DrawString("0", fnt, Brushes.Black, xx + Leftm, yy)
                    Leftm = Leftm + 15
                    PRlenb = PRlenb + 1
                ElseIf st4 = "1" Then
                    g44.DrawString(moji4, fnt, Brushes.Black, xx + Leftm, yy)
                    Leftm = Leftm + (moji4.Length * 15)
                    PRlenb = PRlenb + moji4.ToString.Length
                Else
                    ' Example: #12/345# has the longer denominator, so nn = 7 and nn1 = 44. The
                    ' bar runs from 5 to 51 pixels past Leftm, Leftm rises by 56 and PRlenb by 4.
                    If moji4.ToString.Length < st4.ToString.Length Then

                        nn = ((st4.ToString.Length - moji4.ToString.Length) * 7)
                        If moji4 = "x" Then
                            g44.DrawString(moji4.ToString, fnt, Brushes.Black, xx + Leftm + 5 + nn, yy - 12 - 5)
                        Else
                            g44.DrawString(moji4.ToString, fnt, Brushes.Black, xx + Leftm + 5 + nn, yy - 12)
                        End If
                        g44.DrawString(st4.ToString, fnt, Brushes.Black, xx + Leftm + 5, 23 + yy - 12)
                        nn1 = (st4.ToString.Length * 13) + 5
                        g44.DrawLine(pen1b, xx + Leftm + 5, 25 + yy - 12, xx + Leftm + nn1 + 7, 25 + yy - 12)
                        Leftm = Leftm + nn1 + 7 + 5
                        PRlenb = PRlenb + (st4.ToString.Length) + 1

                    Else
                        ' Equal lengths also land here with nn = 0, so for #ab/cd# the denominator
                        ' starts at the same x as the numerator's first character.
                        nn = ((moji4.ToString.Length - st4.ToString.Length) * 7)

                        Dim n2 As Integer = xx + Leftm + 5
                        Dim n3 As Integer = 0
                        Dim n4 As Integer = 0
                        Dim n5 As Integer = 0
                        Dim n6 As Integer = 0
                        Dim n7 As Integer = 0
                        For k As Integer = 0 To moji4.Length - 1
                            If moji4.Substring(k, 1) = "√" Then
                                g44.DrawString("√", fnt, Brushes.Black, n2, yy - 12)

                                n4 = n2 + 15 + 5
                                n2 = n2 + 15 + 2
                                n3 = 6
                                n6 = 2
                                n7 = 0
                            Else
                                If moji4.Substring(k, 1) = "Æ" Then
                                    g44.DrawString("+", fnt, Brushes.Black, n2, yy - 14)
                                    g44.DrawString("-", fnt, Brushes.Black, n2, yy - 4)
                                    n2 = n2 + 14
                                Else
                                    g44.DrawString(moji4.Substring(k, 1), fnt, Brushes.Black, n2, yy - 12)
                                    n2 = n2 + 14
                                End If
                                ' Example #√2+1/3#: √ is at s, 2 at s + 17, + at s + 31 (setting
                                ' n7 = s + 36) and 1 at s + 45. The bar runs from s + 20 to s +
                                ' 36, over the 2 and ending 5 pixels into the +.
                                If n3 = 6 Then
                                    If moji4.Substring(k, 1) = "+" Or moji4.Substring(k, 1) = "-" Then
                                        n7 = n2 + 5 - 14
                                    End If
                                End If
                            End If
                        Next

                        If n3 = 6 Then
                            n5 = n2 + 5
                            If n5 > n7 And n7 > 0 Then
                                g44.DrawLine(pen1b, n4, yy - 11, n7, yy - 11)
                            Else
                                g44.DrawLine(pen1b, n4, yy - 11, n5, yy - 11)
                            End If
                        End If


                        If st4 = "x" Then
                            g44.DrawString(st4.ToString, fntcc, Brushes.Black, xx + Leftm + 5 + nn + n6, 23 + yy - 12 - 5)
                        Else
                            g44.DrawString(st4.ToString, fnt, Brushes.Black, xx + Leftm + 5 + nn + n6, 23 + yy - 12)
                        End If
                        nn1 = (moji4.ToString.Length * 13) + 5
                        g44.DrawLine(pen1b, xx + Leftm + 5, 25 + yy - 12, xx + Leftm + nn1 + 7 + n3, 25 + yy - 12)
                        Leftm = Leftm + nn1 + 7 + 5 + n3
                        PRlenb = PRlenb + moji4.ToString.Length + 1
                    End If
                End If
            Else
                g44.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + Leftm, yy)
                ' Characters on the 14-pixel path show how the two limits meet. With su = 10, the
                ' 20th such character brings Leftm to 280, past 270, on the same pass that PRlenb
                ' reaches 20.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    Leftm = Leftm + 14
                    PRlenb = PRlenb + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        Leftm = Leftm + 12
                    Else
                        Leftm = Leftm + 28
                    End If
                    PRlenb = PRlenb + 2
                End If
            End If
            ' Both limits are tested after the character or block has been drawn, so a wide block
            ' near the end of a line can extend past the pixel limit before the break.
            If PRlenb >= su * 2 Or Leftm > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g44.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + Leftm, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                Com = Leftm
                PRlenb = 0
                yy = yy + moji
                Leftm = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub

End Class
