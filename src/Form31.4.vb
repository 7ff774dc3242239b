' Draws a line of problem text that carries inline math markup, and finds the foot of a
' perpendicular for geometry figures. gyou2pg and gyou23 use the same parser, one character at a
' time. Each pass reads the first character of st and draws it, or a whole marked segment such as
' a radical, fraction, arc-topped blank, ± or exponent. It then advances the pixel offset mx and
' the width count my, wraps 40 px lower when su is reached, and drops one character. gyou2pg draws
' on pg and gyou23 on g3, and twoone draws on g. None of these methods creates the Graphics
' objects, the fonts fnt, fntcc, fntt and fnti, or the pens pen1b and pen2b, so all of them must
' be set up before any call.
Partial Public Class Form31
    Inherits Form

    ''' <summary>
    ''' xx and yy are the top-left corner of the text on pg, and su is the line width in full-width
    ''' characters. st is passed ByVal, so this method can consume it without changing the caller's
    ''' string.
    ''' </summary>
    Sub gyou2pg(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim mx, my As Integer
        Dim yy2 As Integer = 40
        ' The 12 px shift puts fraction numerators, which are drawn at yy - 12, exactly at the
        ' caller's yy.
        yy += 12
        ' mx is the pen offset in pixels along the current line. my counts width in half-width
        ' units, adding 1 for a half-width character and 2 for a full-width one, and drives
        ' wrapping.
        mx = 0
        my = 0

        Dim sx As Integer

        ' The pass count is fixed at the starting length of st, and each pass removes one
        ' character at the loop end. A marked segment uses several characters in one pass, so its
        ' branch appends spaces to keep st long enough. The passes left over then draw those
        ' spaces as 14 px blanks.
        For i7 As Integer = 1 To st.Length
            '1文字ずつ処理' //////////////////////////////////////////
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                ' Lowercase letters are drawn in fntcc, 6 px higher than other text. They advance
                ' 22 px for m and w and 15 px for the rest.
                pg.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + mx, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    mx += 22
                Else
                    mx += 15
                End If
                my += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' A tilde draws a 3 in fntt, just as ^ draws a 2.
                pg.DrawString("3", fntt, Brushes.Black, xx + mx + 3, yy)
                mx += 12
                my += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                Dim n, m As Integer

                ' This handles "&content&". The opening marker is removed and 3 spaces are added,
                ' so the closing marker's index n equals the content length.
                st = st.Remove(0, 1) + "   "
                n = st.IndexOf("&")  '記号をさがしてる
                Dim s, t1, t As String
                s = Strings.Left(st, n)
                t = ""
                For ttt As Integer = 1 To s.Length + 2
                    t = t + " "
                Next
                ' This leaves the closing marker at the front, where the Remove at the loop end
                ' discards it. Together with the padding, st stays long enough for the remaining
                ' passes.
                st = st.Remove(0, n) + t 'Removeで取り除いた,書き表せるぶんだけs1に入れてる

                ' The radical sign is drawn first and the content 19 px to its right. For s = "2",
                ' mx grows by 2*16 + 24 = 40 and my by 2.
                pg.DrawString("√", fnt, Brushes.Black, xx + mx + 3, yy)
                pg.DrawString(s, fnt, Brushes.Black, xx + mx + 3 + 19, yy)

                mx = mx + s.Length * 16 + 24
                my = my + s.Length + 1

                ' The overline sits at yy + 1 and spans the last s.Length*16 px before the new mx,
                ' so it covers the content and not the radical sign.
                pg.DrawLine(pen1b, xx + mx - s.Length * 16, yy + 1, xx + mx, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                Dim n, m As Integer

                ' "@content@" draws the content in fnt with no decoration, at 16 px and 1 width
                ' unit per character.
                st = st.Remove(0, 1) + "   "
                n = st.IndexOf("@")  '記号をさがしてる
                Dim s, t1, t As String
                s = Strings.Left(st, n)
                t = ""
                For ttt As Integer = 1 To s.Length + 2
                    t = t + " "
                Next
                st = st.Remove(0, n) + t 'Removeで取り除いた,書き表せるぶんだけs1に入れてる

                pg.DrawString(s, fnt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + s.Length * 16
                my = my + s.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                '穴うずめ
                '減点』だったらところてん方式 //////////////////////////////////////////////////
                Dim n, m As Integer

                ' "¢content¢" draws the content with an arc above it. DrawArc starts at 185° and
                ' sweeps 170°, which traces the upper half of a flat 10 px-high ellipse.
                st = st.Remove(0, 1) + "   "
                n = st.IndexOf("¢")  '記号をさがしてる
                Dim s, t1, t As String
                s = Strings.Left(st, n)
                t = ""
                For ttt As Integer = 1 To s.Length + 2
                    t = t + " "
                Next
                st = st.Remove(0, n) + t 'Removeで取り除いた,書き表せるぶんだけs1に入れてる

                pg.DrawString(s, fnt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + s.Length * 16
                my = my + s.Length

                If s.Length = 2 Then
                    ' The arc is centred on the text. The text starts 3 px after the old mx, so
                    ' its middle is at the new mx - s.Length*8 + 3. A 24 px box starting 8 px left
                    ' of that minus a further 8 px has its centre 4 px right of it; the 40 px box
                    ' in the next case has its centre 3 px right.
                    pg.DrawArc(pen1b, xx + mx - s.Length * 8 - 8, yy - 2, 24, 10, 180 + 5, 180 - 10)

                Else
                    pg.DrawArc(pen1b, xx + mx - s.Length * 8 - 17, yy - 2, 40, 10, 180 + 5, 180 - 10)
                End If

            ElseIf Strings.Left(st, 1) = "£" Then
                '新しい穴』明朝体で出力 ////////////////////////////////////////////////////////////////////
                Dim n, m As Integer

                ' "£content£" draws the content in fnti. Its width comes from LenB(s) rather than
                ' from measuring the string.
                st = st.Remove(0, 1) + "   "
                n = st.IndexOf("£")  '記号をさがしてる
                Dim s, t1, t As String
                s = Strings.Left(st, n)
                t = ""
                For ttt As Integer = 1 To s.Length + 2
                    t = t + " "
                Next
                st = st.Remove(0, n) + t 'Removeで取り除いた,書き表せるぶんだけs1に入れてる
                pg.DrawString(s, fnti, Brushes.Black, xx + mx + 3, yy)

                If s.Length = LenB(s) Then  '半角だけの穴なら（半角だけのLenBとLen 同じ
                    mx = mx + s.Length * 32
                    my = my + s.Length
                Else
                    ' Let d = LenB(s) - s.Length. Then d characters count 32 px and 1 unit each,
                    ' and the other s.Length - d count 14 px and half a unit each. For s.Length 3
                    ' and LenB 5, d = 2, so mx grows by 78. my gets 0 + 2 + 0.5, a Double, which
                    ' rounds back into the Integer.
                    mx = mx + (LenB(s) - s.Length) * 32 + (s.Length - (LenB(s) - s.Length)) * 14
                    my = my + (LenB(s) - s.Length) + (s.Length - (LenB(s) - s.Length)) / 2
                End If

            ElseIf Strings.Left(st, 1) = "Æ" Then
                '± 』 /////////////////////////////////////////////////////////////////////////////////
                pg.DrawString("+", fnt, Brushes.Black, xx + mx + 3, yy - 2)
                ' The + is drawn at yy - 2 and the - 10 px lower, which stacks them into one ±
                ' glyph. It is 17 px wide and counts 1 unit.
                pg.DrawString("-", fnt, Brushes.Black, xx + mx + 3, yy + 8)
                mx += 17
                my += 1

            ElseIf Strings.Left(st, 1) = "^" Then
                ' The 2 is drawn in fntt on the same baseline and advances 12 px.
                pg.DrawString("2", fntt, Brushes.Black, xx + mx + 3, yy)
                mx += 12
                my = my + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                ' ／
                Dim s1, s2 As String

                ' This handles "#numerator/denominator#". s1 is the text before the slash, and
                ' after removing through the slash, s2 is the text before the closing #.
                st = st.Remove(0, 1) + " "
                sx = st.IndexOf("/") '記号をさがしてる
                s1 = Strings.Left(st, sx)
                st = st.Remove(0, sx + 1) + "   　  "
                sx = st.IndexOf("#") '記号をさがしてる
                s2 = Strings.Left(st, sx)
                ' The closing # stays at the front for the loop-end Remove. Padding is added, plus
                ' one space per character beyond 11 in s1 and s2 combined, so st does not run out
                ' during the later passes.
                st = st.Remove(0, sx) + "    　 " + New String(" "c, Math.Max(0, s1.Length + s2.Length - 11))

                ' A numerator of "0" prints only 0, and a denominator of "1" prints the numerator
                ' inline with no bar. All other fractions are stacked.
                If s1 = "0" Then
                    pg.DrawString("0", fnt, Brushes.Black, xx + mx, yy)
                    mx += 15
                    my += 1
                ElseIf s2 = "1" Then
                    pg.DrawString(s1, fnt, Brushes.Black, xx + mx, yy)
                    mx = mx + s1.Length * 15
                    my = my + s1.ToString.Length
                Else

                    ' When the numerator is shorter, it is shifted right 7 px per character of
                    ' difference to centre it over the denominator. For "#1/12#": tate = 7, yoko =
                    ' 31, the bar runs from +5 to +38, mx grows by 43 and my by 3.
                    If s1.ToString.Length < s2.ToString.Length Then  'たて棒のぶんだけ
                        Dim tate, yoko As Integer

                        tate = (s2.ToString.Length - s1.ToString.Length) * 7
                        If s1 = "x" Then
                            pg.DrawString(s1.ToString, fntcc, Brushes.Black, xx + mx + 5 + tate, yy - 12 - 5)
                        Else
                            pg.DrawString(s1.ToString, fnt, Brushes.Black, xx + mx + 5 + tate, yy - 12)
                        End If

                        ' The numerator sits at yy - 12, the denominator 23 px lower at yy + 11,
                        ' and the bar at yy + 13 between them.
                        pg.DrawString(s2.ToString, fnt, Brushes.Black, xx + mx + 5, 23 + yy - 12)

                        yoko = s2.ToString.Length * 13 + 5
                        pg.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + yoko + 7, 25 + yy - 12)

                        mx = mx + yoko + 7 + 5
                        my = my + s2.ToString.Length + 1
                    Else

                        Dim tate, yoko As Integer

                        ' When the numerator is at least as long, it is drawn one character at a
                        ' time so that √ and Æ inside it can be handled.
                        tate = (s1.ToString.Length - s2.ToString.Length) * 7

                        'とりあえず分子を書く
                        Dim rt As Integer  'ルートと±を避けて『たて棒』を書く
                        Dim ax As Integer
                        Dim ex As Integer  'しまいの座標
                        Dim roop As Integer
                        Dim hou, maekame As Integer

                        rt = xx + mx + 5
                        roop = 0
                        ax = 0  'はじめは ルートがなくても０
                        ex = 0
                        hou = 0
                        maekame = 0
                        For i As Integer = 0 To s1.Length - 1
                            ' A √ makes the numerator wider. It sets roop to 6, which widens the
                            ' bar and the advance by 6 px, and hou to 2, which shifts the
                            ' denominator right. ax marks where the radical's overline starts, 20
                            ' px after the sign.
                            If s1.Substring(i, 1) = "√" Then 'ルートがある場合
                                pg.DrawString("√", fnt, Brushes.Black, rt, yy - 12)
                                ax = rt + 15 + 5  'ルート15にその次空白5 b2は空白２
                                rt = rt + 15 + 2  'その次のb5文字を書き始める x座標
                                roop = 6  '± -もろもろ５（一つ前の分で足してるから）　　分子が長いことを示す
                                hou = 2  '分母もろもろ２
                                maekame = 0
                            ElseIf s1.Substring(i, 1) = "Æ" Then
                                pg.DrawString("+", fnt, Brushes.Black, rt, yy - 14)
                                pg.DrawString("-", fnt, Brushes.Black, rt, yy - 4)
                                rt = rt + 14
                            Else
                                pg.DrawString(s1.Substring(i, 1), fnt, Brushes.Black, rt, yy - 12)
                                rt = rt + 14
                            End If
                            '『maekame』の変数を用意して ±があったらそのx座標を使ってたて棒を前出す
                            If roop = 6 Then
                                ' maekame is set only after a √, and each √ resets it to 0. It
                                ' records the x 5 px past the start of the latest + or - sign. The
                                ' overline can then stop at that sign, as in √3+1, instead of
                                ' running to the end.
                                If s1.Substring(i, 1) = "+" Or s1.Substring(i, 1) = "-" Then
                                    maekame = rt + 5 - 14
                                End If
                            End If
                        Next

                        ' When the numerator has a radical, its overline is drawn at yy - 11. It
                        ' runs from ax either to the recorded sign or to 5 px past the last
                        ' character.
                        If roop = 6 Then
                            '±を書く回数分だけ、+5 たて棒の長さを延ばしている
                            ex = rt + 5
                            If ex > maekame And maekame > 0 Then
                                pg.DrawLine(pen1b, ax, yy - 11, maekame, yy - 11)
                            Else
                                pg.DrawLine(pen1b, ax, yy - 11, ex, yy - 11)

                            End If
                        End If

                        ' tate and hou centre the denominator under the wider numerator. tate
                        ' counts √ and Æ as one character each.
                        pg.DrawString(s2.ToString, fnt, Brushes.Black, xx + mx + 5 + tate + hou, 23 + yy - 12)

                        ' The bar is 13 px per numerator character plus 5, and is widened by roop
                        ' when there is a radical. The pen then moves 12 px past that width.
                        yoko = s1.ToString.Length * 13 + 5
                        pg.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + yoko + 7 + roop, 25 + yy - 12)

                        mx = mx + yoko + 7 + 5 + roop
                        my = my + s1.ToString.Length + 1
                    End If

                End If

            Else
                pg.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + mx, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then 'Left(st, 1)が半角だけなら？
                    mx += 14
                    my += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        mx = mx + 12 ' 2003/10/31
                    Else
                        mx += 28
                    End If
                    my += 2
                End If
            End If
            '////////////////////////////////////////////////////////////////////

            If my >= su * 2 Or mx > 27 * su Then
                ' The line wraps when my reaches twice su, or when mx passes 27 px per character.
                ' If the character after the current one is a period or comma, it is drawn at the
                ' end of this line first. Appending a space and removing one character consumes it
                ' while keeping st the same length.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    pg.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + mx, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sx = mx
                my = 0
                ' Each new line starts 40 px lower, at offset 0, with its width count reset.
                yy += yy2
                mx = 0
            End If
            ' This removes the character or closing marker handled in this pass.
            st = st.Remove(0, 1)
        Next 'i7
    End Sub

    ''' <summary>
    ''' This is the same parser as gyou2pg, drawing on g3. It differs in three ways: a stacked
    ''' denominator of "x" uses fntcc raised 5 px, the ¢ arc is always 24 px wide, and the fraction
    ''' padding adds one space per character of s1 and s2.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim mx, my As Integer
        Dim yy2 As Integer = 40
        yy += 12
        mx = 0
        my = 0

        Dim sx As Integer

        ' As in gyou2pg, the pass count is fixed at the starting length. Marked segments pad st so
        ' that the one Remove per pass never runs short.
        For i7 As Integer = 1 To st.Length
            '1文字ずつ処理' //////////////////////////////////////////
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + mx, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    mx += 22
                Else
                    mx += 15
                End If
                my += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + mx + 3, yy)
                mx += 12
                my += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                Dim n, m As Integer

                ' The opening marker is dropped, so n is the content length. For "&5&" the content
                ' is "5", and mx grows by 40.
                st = st.Remove(0, 1) + "   "
                n = st.IndexOf("&")  '記号をさがしてる
                Dim s, t1, t As String
                s = Strings.Left(st, n)
                t = ""
                For ttt As Integer = 1 To s.Length + 2
                    t = t + " "
                Next
                st = st.Remove(0, n) + t 'Removeで取り除いた,書き表せるぶんだけs1に入れてる

                g3.DrawString("√", fnt, Brushes.Black, xx + mx + 3, yy)
                g3.DrawString(s, fnt, Brushes.Black, xx + mx + 3 + 19, yy)

                mx = mx + s.Length * 16 + 24
                my = my + s.Length + 1

                g3.DrawLine(pen1b, xx + mx - s.Length * 16, yy + 1, xx + mx, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                Dim n, m As Integer

                st = st.Remove(0, 1) + "   "
                n = st.IndexOf("@")  '記号をさがしてる
                Dim s, t1, t As String
                s = Strings.Left(st, n)
                t = ""
                For ttt As Integer = 1 To s.Length + 2
                    t = t + " "
                Next
                st = st.Remove(0, n) + t 'Removeで取り除いた,書き表せるぶんだけs1に入れてる

                g3.DrawString(s, fnt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + s.Length * 16
                my = my + s.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                '穴うずめ
                '減点』だったらところてん方式 //////////////////////////////////////////////////
                Dim n, m As Integer

                st = st.Remove(0, 1) + "   "
                n = st.IndexOf("¢")  '記号をさがしてる
                Dim s, t1, t As String
                s = Strings.Left(st, n)
                t = ""
                For ttt As Integer = 1 To s.Length + 2
                    t = t + " "
                Next
                st = st.Remove(0, n) + t 'Removeで取り除いた,書き表せるぶんだけs1に入れてる

                g3.DrawString(s, fnt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + s.Length * 16
                my = my + s.Length

                ' The 24 px arc is centred for two-character content. Longer content is wider than
                ' the arc.
                g3.DrawArc(pen1b, xx + mx - s.Length * 8 - 8, yy - 2, 24, 10, 180 + 5, 180 - 10)


            ElseIf Strings.Left(st, 1) = "Æ" Then
                '± 』 /////////////////////////////////////////////////////////////////////////////////
                g3.DrawString("+", fnt, Brushes.Black, xx + mx + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + mx + 3, yy + 8)
                mx += 17
                my += 1

            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + mx + 3, yy)
                mx += 12
                my = my + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                ' ／
                Dim s1, s2 As String

                st = st.Remove(0, 1) + " "
                sx = st.IndexOf("/") '記号をさがしてる
                s1 = Strings.Left(st, sx)
                st = st.Remove(0, sx + 1) + "   　  "
                sx = st.IndexOf("#") '記号をさがしてる
                s2 = Strings.Left(st, sx)
                ' Space adds one blank per character of s1 and s2 after the fixed padding, so that
                ' st outlasts the remaining passes.
                st = st.Remove(0, sx) + "    　 " + Space(s1.Length + s2.Length)

                If s1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + mx, yy)
                    mx += 15
                    my += 1
                ElseIf s2 = "1" Then
                    g3.DrawString(s1, fnt, Brushes.Black, xx + mx, yy)
                    mx = mx + s1.Length * 15
                    my = my + s1.ToString.Length
                Else

                    If s1.ToString.Length < s2.ToString.Length Then  'たて棒のぶんだけ
                        Dim tate, yoko As Integer

                        tate = (s2.ToString.Length - s1.ToString.Length) * 7
                        If s1 = "x" Then
                            g3.DrawString(s1.ToString, fntcc, Brushes.Black, xx + mx + 5 + tate, yy - 12 - 5)
                        Else
                            g3.DrawString(s1.ToString, fnt, Brushes.Black, xx + mx + 5 + tate, yy - 12)
                        End If

                        ' Like lowercase letters in running text, an "x" denominator uses fntcc
                        ' and sits 5 px higher.
                        If s2 = "x" Then
                            g3.DrawString(s2.ToString, fntcc, Brushes.Black, xx + mx + 5, 23 + yy - 12 - 5)
                        Else
                            g3.DrawString(s2.ToString, fnt, Brushes.Black, xx + mx + 5, 23 + yy - 12)
                        End If

                        yoko = s2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + yoko + 7, 25 + yy - 12)

                        mx = mx + yoko + 7 + 5
                        my = my + s2.ToString.Length + 1
                    Else

                        Dim tate, yoko As Integer

                        tate = (s1.ToString.Length - s2.ToString.Length) * 7

                        'とりあえず分子を書く
                        Dim rt As Integer  'ルートと±を避けて『たて棒』を書く
                        Dim ax As Integer
                        Dim ex As Integer  'しまいの座標
                        Dim roop As Integer
                        Dim hou, maekame As Integer

                        rt = xx + mx + 5
                        roop = 0
                        ax = 0  'はじめは ルートがなくても０
                        ex = 0
                        hou = 0
                        maekame = 0
                        For i As Integer = 0 To s1.Length - 1
                            If s1.Substring(i, 1) = "√" Then 'ルートがある場合
                                g3.DrawString("√", fnt, Brushes.Black, rt, yy - 12)
                                ax = rt + 15 + 5  'ルート15にその次空白5 b2は空白２
                                rt = rt + 15 + 2  'その次のb5文字を書き始める x座標
                                roop = 6  '± -もろもろ５（一つ前の分で足してるから）　　分子が長いことを示す
                                hou = 2  '分母もろもろ２
                                maekame = 0
                            ElseIf s1.Substring(i, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, rt, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, rt, yy - 4)
                                rt = rt + 14
                            Else
                                g3.DrawString(s1.Substring(i, 1), fnt, Brushes.Black, rt, yy - 12)
                                rt = rt + 14
                            End If
                            '『maekame』の変数を用意して ±があったらそのx座標を使ってたて棒を前出す
                            If roop = 6 Then
                                ' This works as in gyou2pg: after a √, a later + or - ends the
                                ' overline 5 px past that sign's start.
                                If s1.Substring(i, 1) = "+" Or s1.Substring(i, 1) = "-" Then
                                    maekame = rt + 5 - 14
                                End If
                            End If
                        Next

                        If roop = 6 Then
                            '±を書く回数分だけ、+5 たて棒の長さを延ばしている
                            ex = rt + 5
                            If ex > maekame And maekame > 0 Then
                                g3.DrawLine(pen1b, ax, yy - 11, maekame, yy - 11)
                            Else
                                g3.DrawLine(pen1b, ax, yy - 11, ex, yy - 11)

                            End If
                        End If


                        ' The denominator follows the same x rule here, shifted by tate + hou
                        ' under a wider numerator.
                        If s2 = "x" Then
                            g3.DrawString(s2.ToString, fntcc, Brushes.Black, xx + mx + 5 + tate + hou, 23 + yy - 12 - 5)
                        Else
                            g3.DrawString(s2.ToString, fnt, Brushes.Black, xx + mx + 5 + tate + hou, 23 + yy - 12)

                        End If


                        yoko = s1.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + yoko + 7 + roop, 25 + yy - 12)

                        mx = mx + yoko + 7 + 5 + roop
                        my = my + s1.ToString.Length + 1
                    End If

                End If

            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + mx, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then 'Left(st, 1)が半角だけなら？
                    mx += 14
                    my += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        mx = mx + 12 ' 2003/10/31
                    Else
                        mx += 28
                    End If
                    my += 2
                End If
            End If
            '////////////////////////////////////////////////////////////////////

            If my >= su * 2 Or mx > 27 * su Then
                ' This is the same wrap rule as gyou2pg. Trailing punctuation is drawn at the end
                ' of the line on g3 and consumed without shortening st.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + mx, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sx = mx
                my = 0
                yy += yy2
                mx = 0
            End If
            ' Each pass removes one character, so the loop ends after the starting number of
            ' passes.
            st = st.Remove(0, 1)
        Next 'i7
    End Sub

    ''' <summary>
    ''' Returns in pt(1), pt(2) the foot of the perpendicular from C to line AB; pt(0) is unused. A
    ''' and B must differ. kaku 0 only computes, 1 draws CP, and 2 and 3 also draw a right-angle
    ''' mark on one side of CP or the other.
    ''' </summary>
    Function twoone(ax As Integer, ay As Integer,
                           bx As Integer, by As Integer,
                           cx As Integer, cy As Integer,
                           kaku As Integer) As Integer()

        Dim a1, a2 As Integer '|ab|^2
        Dim pt(2) As Integer

        a1 = (ay - by) ^ 2 + (ax - bx) ^ 2
        ' This is the x part of P = B + t(A - B) with t = (C - B)·(A - B) / |AB|², multiplied
        ' through by |AB|². For A(0,0), B(10,0), C(4,5): a1 = 100 and a2 = 400.
        a2 = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx + (ax - bx) ^ 2 * cx

        ' a2 / a1 is floating division, rounded into the Integer array. In the example, pt(1) = 4
        ' and pt(2) = 0, so P = (4,0).
        pt(1) = a2 / a1
        pt(2) = ((cx - bx) * (ax - bx) * (ay - by) + (ax - bx) ^ 2 * by + (ay - by) ^ 2 * cy) / a1
        Select Case kaku

            Case 0
            Case 1 '三角形
                g.DrawLine(pen2b, cx, cy, pt(1), pt(2))

            Case 2 '三角形＋矢印 kakudo (度)
                Dim angle As Single
                g.DrawLine(pen2b, cx, cy, pt(1), pt(2))
                ' angle is the direction from P toward C in degrees. When C lies on AB, Atan2(0,0)
                ' gives 0 and the mark points along +x.
                angle = Math.Atan2(cy - pt(2), cx - pt(1)) / Math.PI * 180
                Const senlen As Integer = 20
                Dim x1, y1, x2, y2, x3, y3 As Integer
                ' (x1,y1) is 20 px from P along PC, and (x2,y2) is 20 px at 90° to it.
                x1 = pt(1) + senlen * Math.Cos(angle / 180 * Math.PI)
                y1 = pt(2) + senlen * Math.Sin(angle / 180 * Math.PI)
                x2 = senlen * Math.Cos((90 + angle) / 180 * Math.PI)
                y2 = senlen * Math.Sin((90 + angle) / 180 * Math.PI)
                x2 = pt(1) + x2
                y2 = pt(2) + y2
                ' (x3,y3) is the far corner of a 20 px square at P, at 45° and about 20·√2 px
                ' away. The two lines to it draw the right-angle mark.
                x3 = senlen * 1.41 * Math.Cos((angle + 45) / 180 * Math.PI)
                y3 = senlen * 1.41 * Math.Sin((angle + 45) / 180 * Math.PI)
                x3 = pt(1) + x3
                y3 = pt(2) + y3
                g.DrawLine(pen1b, x1, y1, x3, y3)
                g.DrawLine(pen1b, x2, y2, x3, y3)

            Case 3 '↓
                Dim angle As Single
                g.DrawLine(pen2b, cx, cy, pt(1), pt(2))
                angle = Math.Atan2(cy - pt(2), cx - pt(1)) / Math.PI * 180
                Const senlen As Integer = 20
                Dim x1, y1, x2, y2, x3, y3 As Integer
                x1 = pt(1) + senlen * Math.Cos(angle / 180 * Math.PI)
                y1 = pt(2) + senlen * Math.Sin(angle / 180 * Math.PI)
                ' This mirrors case 2 with -90° and -45°, so the mark lies on the other side of
                ' CP.
                x2 = senlen * Math.Cos((-90 + angle) / 180 * Math.PI)
                y2 = senlen * Math.Sin((-90 + angle) / 180 * Math.PI)
                x2 = pt(1) + x2
                y2 = pt(2) + y2
                x3 = senlen * 1.41 * Math.Cos((angle - 45) / 180 * Math.PI)
                y3 = senlen * 1.41 * Math.Sin((angle - 45) / 180 * Math.PI)
                x3 = pt(1) + x3
                y3 = pt(2) + y3
                g.DrawLine(pen1b, x1, y1, x3, y3)
                g.DrawLine(pen1b, x2, y2, x3, y3)

        End Select

        ' pt(0) stays 0 and is unused. Callers read pt(1) and pt(2).
        Return pt
    End Function
End Class
