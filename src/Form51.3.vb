Partial Public Class Form51
    Inherits Form

    ''' <summary>
    ''' Draws st onto g4 starting at xx, with su setting the line length: a line breaks once gsu
    ''' reaches 2 * su or cnt passes 27 * su. The delimited tokens are &amp;...&amp;, @...@, ¢...¢,
    ''' £...£ and #num/den#. Because xx, yy and st are passed ByVal, the caller's values are
    ''' unchanged.
    ''' </summary>
    Sub gyou4(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim cnt As Integer, gsu As Integer
        ' Vertical step between wrapped lines, in pixels.
        Dim yy1 As Integer = 40
        ' Every vertical offset below is relative to this shifted yy, so a fraction numerator
        ' drawn at yy - 12 lands at the caller's yy.
        yy = 12 + yy
        cnt = 0
        gsu = 0
        Dim hasuu As Integer, tesuu As Integer, i As Integer, ii As Integer
        Dim k1 As Integer, k2 As Integer, k3 As Integer, k4 As Integer, kk As Integer, k55 As Integer
        Dim bunsuu1 As String, bunsuu2 As String, kuro As String, siro As String
        ' The bound is read once, so the loop runs exactly the original length of st. A token that
        ' eats k characters in one pass frees k - 1 passes, which later draw that many of its
        ' padding characters after the text. An empty st draws nothing.
        For n As Integer = 1 To st.Length
            ' Lowercase ASCII letters use fntcc raised 6 pixels; m and w advance 22 pixels, every
            ' other letter 15, and each adds one gsu unit.
            If (Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z") Then
                g4.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + cnt, yy - 6)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    cnt = cnt + 22
                Else
                    cnt = cnt + 15
                End If
                gsu = gsu + 1
            Else
                ' The markers ~ and ^ never draw themselves: ~ draws the digit 3 and ^ the digit 2
                ' in fntt, each advancing 12 pixels.
                If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                    g4.DrawString("3", fntt, Brushes.Black, xx + cnt + 3, yy)
                    cnt = cnt + 12
                    gsu = gsu + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                        ' For st = "&12&+1", this gives "12&+1   ", the closing & is at index 2
                        ' and kuro is "12". After the removal below, st is "&+1" plus 7 spaces,
                        ' with the closing & at the front for the removal at the end of the pass.
                        ' In all, kuro.Length + 5 spaces are added for the kuro.Length + 1 passes
                        ' the token skips.
                        st = st.Remove(0, 1) & "   "
                        ' Without a closing & IndexOf returns -1 and Left throws an
                        ' ArgumentException; the same holds for the other delimited tokens.
                        hasuu = st.IndexOf("&")
                        kuro = Microsoft.VisualBasic.Left(st, hasuu) : siro = ""
                        For i = 1 To kuro.Length + 2 : siro = siro & " " : Next
                        st = st.Remove(0, hasuu) & siro
                        ' The radicand is drawn 19 pixels right of the root sign, and cnt grows by
                        ' 16 per radicand character plus 24. The overbar, drawn one pixel below
                        ' the text's y, spans the last kuro.Length * 16 pixels of that advance.
                        ' With kuro = "12", cnt grows by 56, the bar covers the final 32 pixels
                        ' and gsu grows by 3.
                        g4.DrawString("√", fnt, Brushes.Black, xx + cnt + 3, yy)
                        g4.DrawString(kuro, fnt, Brushes.Black, xx + cnt + 3 + 19, yy)
                        cnt = cnt + kuro.Length * 16 + 24
                        gsu = gsu + kuro.Length + 1
                        g4.DrawLine(pen1b, xx + cnt - kuro.Length * 16, yy + 1, xx + cnt, yy + 1)
                    Else
                        ' @...@ draws its contents as one plain fnt string, at 16 pixels and one
                        ' gsu unit per character, with the same parsing and padding as the &
                        ' token.
                        If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) & "   "
                            hasuu = st.IndexOf("@")
                            kuro = Microsoft.VisualBasic.Left(st, hasuu) : siro = ""
                            For i = 1 To kuro.Length + 2 : siro = siro & " " : Next
                            st = st.Remove(0, hasuu) & siro
                            g4.DrawString(kuro, fnt, Brushes.Black, xx + cnt + 3, yy)
                            cnt = cnt + kuro.Length * 16
                            gsu = gsu + kuro.Length
                        Else
                            ' ¢...¢ draws its contents like @...@ and then an arc over them:
                            ' DrawArc from 185 degrees sweeping 170 traces the upper part of the
                            ' ellipse, because angles run clockwise in screen coordinates.
                            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) & "   "
                                hasuu = st.IndexOf("¢")
                                kuro = Microsoft.VisualBasic.Left(st, hasuu) : siro = ""
                                For i = 1 To kuro.Length + 2 : siro = siro & " " : Next
                                st = st.Remove(0, hasuu) & siro
                                g4.DrawString(kuro, fnt, Brushes.Black, xx + cnt + 3, yy)
                                cnt = cnt + kuro.Length * 16
                                gsu = gsu + kuro.Length
                                If kuro.Length = 2 Then
                                    ' For two characters, a 24-pixel-wide ellipse starts 8 pixels
                                    ' into the token and ends at the new cnt. Any other length
                                    ' uses a 40-pixel ellipse placed kuro.Length * 8 + 17 pixels
                                    ' back from the new cnt.
                                    g4.DrawArc(pen1b, xx + cnt - kuro.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g4.DrawArc(pen1b, xx + cnt - kuro.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' £...£ draws in fnti, and its width depends on how kuro.Length
                                ' compares with LenB(kuro).
                                If Microsoft.VisualBasic.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) & "   "
                                    hasuu = st.IndexOf("£")
                                    kuro = Microsoft.VisualBasic.Left(st, hasuu) : siro = ""
                                    For i = 1 To kuro.Length + 2 : siro = siro & " " : Next
                                    st = st.Remove(0, hasuu) & siro
                                    g4.DrawString(kuro, fnti, Brushes.Black, xx + cnt + 3, yy)
                                    ' When the two are equal, every character is charged 32 pixels
                                    ' and one gsu unit.
                                    If kuro.Length = LenB(kuro) Then
                                        cnt = cnt + kuro.Length * 32
                                        gsu = gsu + kuro.Length
                                    Else
                                        ' Otherwise, with d = LenB - Length, d characters are
                                        ' charged 32 pixels and the remaining Length - d are
                                        ' charged 14. For Length 3 and LenB 5, d is 2 and cnt
                                        ' grows by 2 * 32 + 1 * 14 = 78.
                                        cnt = cnt + (LenB(kuro) - kuro.Length) * 32 + (kuro.Length - (LenB(kuro) - kuro.Length)) * 14
                                        ' The / division yields a Double, and assigning it to the
                                        ' Integer gsu rounds halves to even. In the example above,
                                        ' gsu grows by 2.5, so from 0 it becomes 2.
                                        gsu = gsu + (LenB(kuro) - kuro.Length) + (kuro.Length - (LenB(kuro) - kuro.Length)) / 2
                                    End If
                                Else
                                    ' Draws a plus sign over a minus sign, 10 pixels apart, as one
                                    ' 17-pixel glyph.
                                    If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                        g4.DrawString("+", fnt, Brushes.Black, xx + cnt + 3, yy - 2)
                                        g4.DrawString("-", fnt, Brushes.Black, xx + cnt + 3, yy + 8)
                                        cnt = cnt + 17
                                        gsu = gsu + 1
                                    Else
                                        If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                            g4.DrawString("2", fntt, Brushes.Black, xx + cnt + 3, yy)
                                            cnt = cnt + 12
                                            gsu = gsu + 1
                                        Else
                                            ' #num/den# draws a fraction. The numerator runs up to
                                            ' the first /, and a missing / makes Left throw as for
                                            ' the other tokens.
                                            If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                                st = st.Remove(0, 1) & " "
                                                hasuu = st.IndexOf("/")
                                                bunsuu1 = Microsoft.VisualBasic.Left(st, hasuu)
                                                ' This padding, the one after the denominator and
                                                ' the single space above add 13 characters, and the
                                                ' one after the denominator one more per character
                                                ' of the two parts. The token consumes numerator +
                                                ' denominator + 3 characters, so no later pass calls
                                                ' Remove on an empty string.
                                                st = st.Remove(0, hasuu + 1) & "   　  "
                                                ' The denominator runs up to the next #, and the
                                                ' removal after it leaves that closing # at the
                                                ' front of st.
                                                hasuu = st.IndexOf("#")
                                                bunsuu2 = Microsoft.VisualBasic.Left(st, hasuu)
                                                st = st.Remove(0, hasuu) & "    　 " & Space(bunsuu1.Length + bunsuu2.Length)
                                                ' A numerator of exactly "0" draws a single 0 on the
                                                ' text line whatever the denominator is. A
                                                ' denominator of exactly "1" draws the numerator
                                                ' inline at 15 pixels per character.
                                                If bunsuu1 = "0" Then
                                                    g4.DrawString("0", fnt, Brushes.Black, xx + cnt, yy)
                                                    cnt = cnt + 15
                                                    gsu = gsu + 1
                                                Else
                                                    If bunsuu2 = "1" Then
                                                        g4.DrawString(bunsuu1, fnt, Brushes.Black, xx + cnt, yy)
                                                        cnt = cnt + bunsuu1.Length * 15
                                                        gsu = gsu + bunsuu1.ToString.Length
                                                    Else
                                                        ' A shorter numerator is centred over the
                                                        ' denominator by 7 pixels per character of
                                                        ' difference. It sits at the caller's y, 5 pixels
                                                        ' higher when it is the single letter x, and the
                                                        ' denominator sits 11 pixels below the shifted yy.
                                                        ' For "1" over "12", k1 is 7, k2 is 31, the bar runs
                                                        ' from offset 5 to 38, cnt grows by 43 and gsu by 3.
                                                        If bunsuu1.ToString.Length < bunsuu2.ToString.Length Then
                                                            k1 = (bunsuu2.ToString.Length - bunsuu1.ToString.Length) * 7
                                                            If bunsuu1 = "x" Then
                                                                g4.DrawString(bunsuu1.ToString, fnt, Brushes.Black, xx + cnt + 5 + k1, yy - 12 - 5)
                                                            Else
                                                                g4.DrawString(bunsuu1.ToString, fnt, Brushes.Black, xx + cnt + 5 + k1, yy - 12)
                                                            End If
                                                            g4.DrawString(bunsuu2.ToString, fnt, Brushes.Black, xx + cnt + 5, 23 + yy - 12)
                                                            k2 = bunsuu2.ToString.Length * 13 + 5
                                                            ' The bar lies 13 pixels below the shifted yy,
                                                            ' between numerator and denominator, and its length
                                                            ' follows the denominator at 13 pixels per
                                                            ' character.
                                                            g4.DrawLine(pen1b, xx + cnt + 5, 25 + yy - 12, xx + cnt + k2 + 7, 25 + yy - 12)
                                                            cnt = cnt + k2 + 7 + 5
                                                            gsu = gsu + bunsuu2.ToString.Length + 1
                                                        Else
                                                            ' A numerator at least as long as the denominator is
                                                            ' drawn one character at a time with k2 as the x
                                                            ' cursor, so a literal √ inside it can open a bar.
                                                            ' k4 holds where that bar starts and k3 where a
                                                            ' later sign ends it. kk is the 6 extra pixels a
                                                            ' root adds to the fraction width, and ii is the
                                                            ' 2-pixel shift it gives the denominator.
                                                            k1 = (bunsuu1.ToString.Length - bunsuu2.ToString.Length) * 7
                                                            k2 = xx + cnt + 5
                                                            kk = 0
                                                            k4 = 0
                                                            k55 = 0
                                                            ii = 0
                                                            k3 = 0
                                                            For i = 0 To bunsuu1.Length - 1
                                                                ' Each √ restarts the bar: k4 is set 20 pixels past
                                                                ' the sign, the cursor moves 17 and k3 is cleared,
                                                                ' so only signs after the latest root can end it.
                                                                If bunsuu1.Substring(i, 1) = "√" Then
                                                                    g4.DrawString("√", fnt, Brushes.Black, k2, yy - 12)
                                                                    k4 = k2 + 15 + 5 : k2 = k2 + 15 + 2 : kk = 6 : ii = 2
                                                                    k3 = 0
                                                                Else
                                                                    ' Draws stacked plus and minus 10 pixels apart; like
                                                                    ' any other character here, it advances the cursor
                                                                    ' 14 pixels.
                                                                    If bunsuu1.Substring(i, 1) = "Æ" Then
                                                                        g4.DrawString("+", fnt, Brushes.Black, k2, yy - 14)
                                                                        g4.DrawString("-", fnt, Brushes.Black, k2, yy - 4)
                                                                        k2 = k2 + 14
                                                                    Else
                                                                        g4.DrawString(bunsuu1.Substring(i, 1), fnt, Brushes.Black, k2, yy - 12)
                                                                        k2 = k2 + 14
                                                                    End If
                                                                    ' After a root, each + or - moves k3 to 5 pixels
                                                                    ' past that sign's x, so the last such sign decides
                                                                    ' where the bar stops.
                                                                    If kk = 6 Then
                                                                        If bunsuu1.Substring(i, 1) = "+" Or bunsuu1.Substring(i, 1) = "-" Then k3 = k2 + 5 - 14
                                                                    End If
                                                                End If
                                                            Next i
                                                            If kk = 6 Then
                                                                k55 = k2 + 5
                                                                ' k55 always exceeds a k3 set in the loop. The bar
                                                                ' therefore ends at the last sign when one followed
                                                                ' the root and k3 is positive, and otherwise 5
                                                                ' pixels past the numerator's end. Without any √, kk
                                                                ' stays 0 and no bar is drawn.
                                                                If k55 > k3 And k3 > 0 Then
                                                                    g4.DrawLine(pen1b, k4, yy - 11, k3, yy - 11)
                                                                Else
                                                                    g4.DrawLine(pen1b, k4, yy - 11, k55, yy - 11)
                                                                End If
                                                            End If
                                                            ' The denominator is shifted right by k1, which is 7
                                                            ' pixels per character the numerator is longer, plus
                                                            ' ii. A lone x uses fntcc raised 5 pixels.
                                                            If bunsuu2 = "x" Then
                                                                g4.DrawString(bunsuu2.ToString, fntcc, Brushes.Black, xx + cnt + 5 + k1 + ii, 23 + yy - 12 - 5)
                                                            Else
                                                                g4.DrawString(bunsuu2.ToString, fnt, Brushes.Black, xx + cnt + 5 + k1 + ii, 23 + yy - 12)
                                                            End If
                                                            ' Here the fraction bar and the advance follow the
                                                            ' numerator length at 13 pixels per character,
                                                            ' widened by kk when a root was seen.
                                                            k2 = bunsuu1.ToString.Length * 13 + 5
                                                            g4.DrawLine(pen1b, xx + cnt + 5, 25 + yy - 12, xx + cnt + k2 + 7 + kk, 25 + yy - 12)
                                                            cnt = cnt + k2 + 7 + 5 + kk
                                                            gsu = gsu + bunsuu1.ToString.Length + 1
                                                        End If

                                                    End If
                                                End If
                                            Else
                                                ' Any other character, including padding spaces, is
                                                ' drawn as is in fnt.
                                                g4.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + cnt, yy)
                                                ' A character whose Length equals its LenB advances
                                                ' 14 pixels and one gsu unit. Any other advances 28
                                                ' pixels, or 12 for the degree sign, and two gsu
                                                ' units.
                                                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                    cnt = cnt + 14
                                                    gsu = gsu + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                        cnt = cnt + 12
                                                    Else
                                                        cnt = cnt + 28
                                                    End If
                                                    gsu = gsu + 2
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
            ' The test runs after the token is drawn, so the token that crosses the limit stays on
            ' the current line. With su = 10, a line breaks after 20 gsu units or once cnt passes
            ' 270 pixels.
            If gsu >= su * 2 Or cnt > 27 * su Then
                ' st still starts with the character just handled, so Mid(st, 2, 1) is the next
                ' one. A following full stop or comma is drawn at the end of this line instead of
                ' opening the next.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g4.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + cnt, yy)
                    ' Dropping the current character leaves the punctuation at the front for the
                    ' removal at the end of the pass, and the added space makes up for the extra
                    ' character consumed.
                    st = st & " " : st = st.Remove(0, 1)
                End If
                tesuu = cnt
                ' A new line starts 40 pixels lower, back at xx, with cnt and gsu at zero.
                gsu = 0 : yy = yy + yy1
                cnt = 0
            End If
            ' Every branch leaves the last character it consumed at the front of st, so this one
            ' removal finishes both single characters and delimited tokens.
            st = st.Remove(0, 1)
        Next n
    End Sub

    ''' <summary>
    ''' Same layout as gyou4, drawn on g instead of g4. The bodies match line for line, so any
    ''' change to a token's width or position must be made in both for the two surfaces to agree.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim cnt As Integer, gsu As Integer
        Dim yy1 As Integer = 40
        yy = 12 + yy
        cnt = 0
        gsu = 0
        Dim hasuu As Integer, tesuu As Integer, i As Integer, ii As Integer
        Dim k1 As Integer, k2 As Integer, k3 As Integer, k4 As Integer, kk As Integer, k55 As Integer
        Dim bunsuu1 As String, bunsuu2 As String, kuro As String, siro As String
        ' For st = "ab", the loop runs twice and ends with cnt 30 and gsu 2.
        For n As Integer = 1 To st.Length
            If (Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z") Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + cnt, yy - 6)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    cnt = cnt + 22
                Else
                    cnt = cnt + 15
                End If
                gsu = gsu + 1
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                    g.DrawString("3", fntt, Brushes.Black, xx + cnt + 3, yy)
                    cnt = cnt + 12
                    gsu = gsu + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                        ' For "&2&", the root and radicand take 1 * 16 + 24 = 40 pixels and 2 gsu
                        ' units. Two of the 6 added spaces are drawn after the text, and the other
                        ' 4 remain in st when the loop ends.
                        st = st.Remove(0, 1) & "   "
                        hasuu = st.IndexOf("&")
                        kuro = Microsoft.VisualBasic.Left(st, hasuu) : siro = ""
                        For i = 1 To kuro.Length + 2 : siro = siro & " " : Next
                        st = st.Remove(0, hasuu) & siro
                        g.DrawString("√", fnt, Brushes.Black, xx + cnt + 3, yy)
                        g.DrawString(kuro, fnt, Brushes.Black, xx + cnt + 3 + 19, yy)
                        cnt = cnt + kuro.Length * 16 + 24
                        gsu = gsu + kuro.Length + 1
                        g.DrawLine(pen1b, xx + cnt - kuro.Length * 16, yy + 1, xx + cnt, yy + 1)
                    Else
                        If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                            ' For "@ab@", the contents advance 32 pixels and 2 gsu units, with no
                            ' sign or bar.
                            st = st.Remove(0, 1) & "   "
                            hasuu = st.IndexOf("@")
                            kuro = Microsoft.VisualBasic.Left(st, hasuu) : siro = ""
                            For i = 1 To kuro.Length + 2 : siro = siro & " " : Next
                            st = st.Remove(0, hasuu) & siro
                            g.DrawString(kuro, fnt, Brushes.Black, xx + cnt + 3, yy)
                            cnt = cnt + kuro.Length * 16
                            gsu = gsu + kuro.Length
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) & "   "
                                hasuu = st.IndexOf("¢")
                                kuro = Microsoft.VisualBasic.Left(st, hasuu) : siro = ""
                                For i = 1 To kuro.Length + 2 : siro = siro & " " : Next
                                st = st.Remove(0, hasuu) & siro
                                g.DrawString(kuro, fnt, Brushes.Black, xx + cnt + 3, yy)
                                cnt = cnt + kuro.Length * 16
                                gsu = gsu + kuro.Length
                                ' For four characters, the 64-pixel token gets the 40-pixel arc at
                                ' offsets 15 to 55. For a single character, the arc starts 9
                                ' pixels before the token.
                                If kuro.Length = 2 Then
                                    g.DrawArc(pen1b, xx + cnt - kuro.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g.DrawArc(pen1b, xx + cnt - kuro.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                If Microsoft.VisualBasic.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) & "   "
                                    hasuu = st.IndexOf("£")
                                    kuro = Microsoft.VisualBasic.Left(st, hasuu) : siro = ""
                                    For i = 1 To kuro.Length + 2 : siro = siro & " " : Next
                                    st = st.Remove(0, hasuu) & siro
                                    g.DrawString(kuro, fnti, Brushes.Black, xx + cnt + 3, yy)
                                    If kuro.Length = LenB(kuro) Then
                                        cnt = cnt + kuro.Length * 32
                                        gsu = gsu + kuro.Length
                                    Else
                                        ' With Length 4 and LenB 5, d is 1: cnt grows by 32 + 3 *
                                        ' 14 = 74 and gsu by 1 + 1.5, which from 0 rounds to 2 and
                                        ' from 1 to 4.
                                        cnt = cnt + (LenB(kuro) - kuro.Length) * 32 + (kuro.Length - (LenB(kuro) - kuro.Length)) * 14
                                        gsu = gsu + (LenB(kuro) - kuro.Length) + (kuro.Length - (LenB(kuro) - kuro.Length)) / 2
                                    End If
                                Else
                                    If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                        g.DrawString("+", fnt, Brushes.Black, xx + cnt + 3, yy - 2)
                                        g.DrawString("-", fnt, Brushes.Black, xx + cnt + 3, yy + 8)
                                        cnt = cnt + 17
                                        gsu = gsu + 1
                                    Else
                                        If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                            g.DrawString("2", fntt, Brushes.Black, xx + cnt + 3, yy)
                                            cnt = cnt + 12
                                            gsu = gsu + 1
                                        Else
                                            If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                                ' For "#3/4#", the numerator is "3" and the
                                                ' denominator "4", and equal lengths take the
                                                ' per-character branch below. The token's 5
                                                ' characters use one pass, freeing 4, while 15
                                                ' padding characters are added.
                                                st = st.Remove(0, 1) & " "
                                                hasuu = st.IndexOf("/")
                                                bunsuu1 = Microsoft.VisualBasic.Left(st, hasuu)
                                                ' The same padding applies here.
                                                st = st.Remove(0, hasuu + 1) & "   　  "
                                                hasuu = st.IndexOf("#")
                                                bunsuu2 = Microsoft.VisualBasic.Left(st, hasuu)
                                                st = st.Remove(0, hasuu) & "    　 " & Space(bunsuu1.Length + bunsuu2.Length)
                                                If bunsuu1 = "0" Then
                                                    g.DrawString("0", fnt, Brushes.Black, xx + cnt, yy)
                                                    cnt = cnt + 15
                                                    gsu = gsu + 1
                                                Else
                                                    If bunsuu2 = "1" Then
                                                        g.DrawString(bunsuu1, fnt, Brushes.Black, xx + cnt, yy)
                                                        cnt = cnt + bunsuu1.Length * 15
                                                        gsu = gsu + bunsuu1.ToString.Length
                                                    Else
                                                        ' For "1" over "100", k1 is 14, k2 is 44, cnt grows
                                                        ' by 56 and gsu by 4.
                                                        If bunsuu1.ToString.Length < bunsuu2.ToString.Length Then
                                                            k1 = (bunsuu2.ToString.Length - bunsuu1.ToString.Length) * 7
                                                            If bunsuu1 = "x" Then
                                                                g.DrawString(bunsuu1.ToString, fnt, Brushes.Black, xx + cnt + 5 + k1, yy - 12 - 5)
                                                            Else
                                                                g.DrawString(bunsuu1.ToString, fnt, Brushes.Black, xx + cnt + 5 + k1, yy - 12)
                                                            End If
                                                            g.DrawString(bunsuu2.ToString, fnt, Brushes.Black, xx + cnt + 5, 23 + yy - 12)
                                                            k2 = bunsuu2.ToString.Length * 13 + 5
                                                            g.DrawLine(pen1b, xx + cnt + 5, 25 + yy - 12, xx + cnt + k2 + 7, 25 + yy - 12)
                                                            cnt = cnt + k2 + 7 + 5
                                                            gsu = gsu + bunsuu2.ToString.Length + 1
                                                        Else
                                                            ' For "1+√3" over "2", with X = xx + cnt + 5, k1 is
                                                            ' 21. The 1 and the + take 14 pixels each, and the
                                                            ' root sets k4 to X + 48 and the cursor to X + 45.
                                                            ' The 3 moves the cursor to X + 59, so with no later
                                                            ' sign the bar runs from X + 48 to X + 64.
                                                            k1 = (bunsuu1.ToString.Length - bunsuu2.ToString.Length) * 7
                                                            k2 = xx + cnt + 5
                                                            kk = 0
                                                            k4 = 0
                                                            k55 = 0
                                                            ii = 0
                                                            k3 = 0
                                                            For i = 0 To bunsuu1.Length - 1
                                                                If bunsuu1.Substring(i, 1) = "√" Then
                                                                    g.DrawString("√", fnt, Brushes.Black, k2, yy - 12)
                                                                    k4 = k2 + 15 + 5 : k2 = k2 + 15 + 2 : kk = 6 : ii = 2
                                                                    k3 = 0
                                                                Else
                                                                    If bunsuu1.Substring(i, 1) = "Æ" Then
                                                                        g.DrawString("+", fnt, Brushes.Black, k2, yy - 14)
                                                                        g.DrawString("-", fnt, Brushes.Black, k2, yy - 4)
                                                                        k2 = k2 + 14
                                                                    Else
                                                                        g.DrawString(bunsuu1.Substring(i, 1), fnt, Brushes.Black, k2, yy - 12)
                                                                        k2 = k2 + 14
                                                                    End If
                                                                    If kk = 6 Then
                                                                        If bunsuu1.Substring(i, 1) = "+" Or bunsuu1.Substring(i, 1) = "-" Then k3 = k2 + 5 - 14
                                                                    End If
                                                                End If
                                                            Next i
                                                            If kk = 6 Then
                                                                ' For "√2+1", the + drawn at X + 31 sets k3 to X +
                                                                ' 36, so the bar runs from X + 20 to X + 36 instead
                                                                ' of reaching X + 64.
                                                                k55 = k2 + 5
                                                                If k55 > k3 And k3 > 0 Then
                                                                    g.DrawLine(pen1b, k4, yy - 11, k3, yy - 11)
                                                                Else
                                                                    g.DrawLine(pen1b, k4, yy - 11, k55, yy - 11)
                                                                End If
                                                            End If
                                                            If bunsuu2 = "x" Then
                                                                g.DrawString(bunsuu2.ToString, fntcc, Brushes.Black, xx + cnt + 5 + k1 + ii, 23 + yy - 12 - 5)
                                                            Else
                                                                g.DrawString(bunsuu2.ToString, fnt, Brushes.Black, xx + cnt + 5 + k1 + ii, 23 + yy - 12)
                                                            End If
                                                            ' In the "1+√3" example, the denominator sits at X +
                                                            ' 23, k2 is 57, and the fraction bar runs from X to
                                                            ' X + 65. cnt grows by 75 and gsu by 5.
                                                            k2 = bunsuu1.ToString.Length * 13 + 5
                                                            g.DrawLine(pen1b, xx + cnt + 5, 25 + yy - 12, xx + cnt + k2 + 7 + kk, 25 + yy - 12)
                                                            cnt = cnt + k2 + 7 + 5 + kk
                                                            gsu = gsu + bunsuu1.ToString.Length + 1
                                                        End If

                                                    End If
                                                End If
                                            Else
                                                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + cnt, yy)
                                                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                    cnt = cnt + 14
                                                    gsu = gsu + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                        cnt = cnt + 12
                                                    Else
                                                        cnt = cnt + 28
                                                    End If
                                                    gsu = gsu + 2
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
            ' With su = 15, the limits are 30 gsu units or 405 pixels. A run of 28 letters other
            ' than m and w reaches 420 pixels and breaks on width while its 28 units are still
            ' under 30.
            If gsu >= su * 2 Or cnt > 27 * su Then
                ' Only these four characters are pulled back onto a finished line; any other
                ' character after a break opens the next line at xx.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + cnt, yy)
                    st = st & " " : st = st.Remove(0, 1)
                End If
                tesuu = cnt
                gsu = 0 : yy = yy + yy1
                cnt = 0
            End If
            ' When the loop ends, st is discarded with whatever padding the last passes did not
            ' reach.
            st = st.Remove(0, 1)
        Next n
    End Sub

End Class
