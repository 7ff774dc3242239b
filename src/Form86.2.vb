' Draws a marked-up line of text and simple math notation one character at a time, advancing a
' horizontal pen offset and wrapping onto new rows spaced 40 units apart. gyouc and gyou44 run the
' same layout code: gyouc draws through gc and gyou44 through g44. Both share the fonts fnt,
' fntcc, fntt, fnti and the pen pen1b. Paired markers (& &, @ @, ¢ ¢, £ £, and # numerator /
' denominator #) make one loop pass draw a whole group. Consumed characters are replaced by
' trailing spaces, so the fixed loop count never runs past the end of the string.
Partial Public Class Form86
    Inherits Form

    ''' <summary>
    ''' Lays out st starting at (xx, yy), with su setting the row budget. x1 is the pen offset from
    ''' xx. y1 is a width count in character units that, together with x1, decides when to wrap.
    ''' Each pass of the loop looks only at the first character of st and removes it at the bottom.
    ''' </summary>
    Public Sub gyouc(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim x1, y1 As Integer
        ' Row spacing: at each wrap, yy grows by this amount and x1 returns to 0.
        Dim a As Integer = 40 '行間隔
        ' Every later coordinate is relative to this shifted baseline. For example, a fraction
        ' numerator drawn at yy - 12 lands back on the caller's original yy.
        yy = 12 + yy
        x1 = 0
        y1 = 0

        Dim x2, l1, l2, l3, l4, l5, l6, l7, l8, l9 As Integer

        Dim s1, s2 As String
        Dim Len4 As Integer

        ' The pass count is fixed from the original length. Multi-character markers therefore pad
        ' st with spaces so that it still holds at least one character for each remaining pass.
        Len4 = st.Length
        For i = 1 To Len4
            ' Lowercase letters use fntcc, raised 6 units. "m" and "w" advance 22 units and the
            ' others advance 15, and each counts as one unit in y1.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                gc.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x1, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x1 = x1 + 22
                Else
                    x1 = x1 + 15
                End If
                y1 = y1 + 1
            Else
                ' "~" draws the digit 3 in fntt and advances 12, and "^" below does the same with
                ' the digit 2.
                If Strings.Left(st, 1) = "~" Then
                    gc.DrawString("3", fntt, Brushes.Black, xx + x1 + 3, yy)
                    x1 = x1 + 12
                    y1 = y1 + 1
                Else
                    ' Handles "&text&": after the opening marker is dropped, IndexOf finds the
                    ' closing one, and s1 becomes the enclosed text. The closing marker must be
                    ' present, because an IndexOf of -1 would make Strings.Left throw.
                    If Strings.Left(st, 1) = "&" Then  'ルート1/1
                        ' Three spaces are appended before the search so that the string keeps its
                        ' length budget once the group is cut out.
                        st = st.Remove(0, 1) + "   "
                        l1 = st.IndexOf("&")
                        s1 = Strings.Left(st, l1)
                        s2 = ""
                        For k = 1 To s1.Length + 2
                            s2 = s2 + " "
                        Next
                        ' Cutting up to the closing "&" leaves it at the front, where the Remove
                        ' at the bottom of the loop drops it. The s1.Length + 2 spaces restore the
                        ' characters this pass consumed beyond the single one the loop accounts
                        ' for. For example, "&ab&" with 4 passes leaves "&" plus padding instead
                        ' of an empty string; otherwise the later Remove(0, 1) calls would throw
                        ' on an empty string.
                        st = st.Remove(0, l1) + s2
                        ' The √ sign is drawn first and the text 19 units to its right. Then x1
                        ' advances by 16 per character plus 24. The line at yy + 1 covers the last
                        ' s1.Length * 16 units. For example, s1 = "3" moves x1 by 40, and the line
                        ' spans the final 16.
                        gc.DrawString("√", fnt, Brushes.Black, xx + x1 + 3, yy)
                        gc.DrawString(s1, fnt, Brushes.Black, xx + x1 + 3 + 19, yy)
                        x1 = x1 + s1.Length * 16 + 24
                        y1 = y1 + s1.Length + 1
                        gc.DrawLine(pen1b, xx + x1 - s1.Length * 16, yy + 1, xx + x1, yy + 1)
                    Else
                        ' "@text@" is parsed and padded exactly like "&". It draws only the
                        ' enclosed text, 16 units per character, with no sign or line.
                        If Strings.Left(st, 1) = "@" Then  'ルート
                            st = st.Remove(0, 1) + "   "
                            l1 = st.IndexOf("@")
                            s1 = Strings.Left(st, l1)
                            s2 = ""
                            For k = 1 To s1.Length + 2
                                s2 = s2 + " "
                            Next
                            st = st.Remove(0, l1) + s2
                            gc.DrawString(s1, fnt, Brushes.Black, xx + x1 + 3, yy)
                            x1 = x1 + s1.Length * 16
                            y1 = y1 + s1.Length
                        Else
                            ' "¢text¢" draws the text and then an arc over its end portion. Angles
                            ' 185 to 355 give the upper half of the ellipse.
                            If Strings.Left(st, 1) = "¢" Then  '弧1/1
                                st = st.Remove(0, 1) + "   "
                                l1 = st.IndexOf("¢")
                                s1 = Strings.Left(st, l1)
                                s2 = ""
                                For k = 1 To s1.Length + 2
                                    s2 = s2 + " "
                                Next
                                st = st.Remove(0, l1) + s2
                                gc.DrawString(s1, fnt, Brushes.Black, xx + x1 + 3, yy)
                                x1 = x1 + s1.Length * 16
                                y1 = y1 + s1.Length
                                ' For two characters, x1 has advanced 32, and the 24-wide arc
                                ' starts 24 units before the new x1 (32 - 16 - 8 back). Other
                                ' lengths get a 40-wide arc shifted left by len * 8 + 17.
                                If s1.Length = 2 Then
                                    gc.DrawArc(pen1b, xx + x1 - s1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    gc.DrawArc(pen1b, xx + x1 - s1.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' "£text£" draws the enclosed text in fnti. The advance depends on
                                ' how LenB(s1) compares with s1.Length.
                                If Strings.Left(st, 1) = "£" Then  '唇1/1
                                    st = st.Remove(0, 1) + "   "
                                    l1 = st.IndexOf("£")
                                    s1 = Strings.Left(st, l1)
                                    s2 = ""
                                    For k = 1 To s1.Length + 2
                                        s2 = s2 + " "
                                    Next
                                    st = st.Remove(0, l1) + s2
                                    gc.DrawString(s1, fnti, Brushes.Black, xx + x1 + 3, yy)
                                    If s1.Length = LenB(s1) Then
                                        x1 = x1 + s1.Length * 32
                                        y1 = y1 + s1.Length
                                    Else
                                        ' With d = LenB(s1) - s1.Length, d characters advance 32
                                        ' each and the rest advance 14 each. For example, length 3
                                        ' with d = 1 gives 32 + 2 * 14 = 60. In y1 the rest count
                                        ' as half a unit, and the fractional result is rounded
                                        ' into the Integer y1.
                                        x1 = x1 + (LenB(s1) - s1.Length) * 32 + (s1.Length - (LenB(s1) - s1.Length)) * 14
                                        y1 = y1 + (LenB(s1) - s1.Length) + (s1.Length - (LenB(s1) - s1.Length)) / 2
                                    End If
                                Else
                                    ' "Æ" stacks "+" over "-", drawn 10 units apart vertically, as
                                    ' one 17-unit-wide symbol.
                                    If Strings.Left(st, 1) = "Æ" Then  '円括弧±1/1
                                        gc.DrawString("+", fnt, Brushes.Black, xx + x1 + 3, yy - 2)
                                        gc.DrawString("-", fnt, Brushes.Black, xx + x1 + 3, yy + 8)
                                        x1 = x1 + 17
                                        y1 = y1 + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            gc.DrawString("2", fntt, Brushes.Black, xx + x1 + 3, yy)
                                            x1 = x1 + 12
                                            y1 = y1 + 1
                                        Else
                                            ' Fraction "#num/den#": the numerator runs up to "/"
                                            ' and the denominator runs up to the closing "#". Both
                                            ' separators are required, or IndexOf yields -1 and
                                            ' Strings.Left throws.
                                            If Strings.Left(st, 1) = "#" Then
                                                st = st.Remove(0, 1) + " "
                                                l1 = st.IndexOf("/")
                                                s1 = Strings.Left(st, l1)
                                                ' Padding with six characters, one of them a
                                                ' full-width space, plus the later Space(len1 +
                                                ' len2), keeps the string long enough for the passes
                                                ' that this one group consumed.
                                                st = st.Remove(0, l1 + 1) + "   　  "
                                                l1 = st.IndexOf("#")
                                                s2 = Strings.Left(st, l1)
                                                ' As with the other groups, the closing "#" is left
                                                ' at the front for the loop's final Remove.
                                                st = st.Remove(0, l1) + "    　 " + Space(s1.Length + s2.Length)
                                                ' A numerator of "0" is drawn as a plain 0. A
                                                ' denominator of "1" below prints just the numerator
                                                ' inline, 15 units per character.
                                                If s1 = "0" Then
                                                    gc.DrawString("0", fnt, Brushes.Black, xx + x1, yy)
                                                    x1 = x1 + 15
                                                    y1 = y1 + 1
                                                Else
                                                    If s2 = "1" Then
                                                        gc.DrawString(s1, fnt, Brushes.Black, xx + x1, yy)
                                                        x1 = x1 + s1.Length * 15
                                                        y1 = y1 + s1.ToString.Length
                                                    Else
                                                        ' Shorter numerator: l3 shifts it right by 7 units
                                                        ' per character of length difference, so it sits
                                                        ' centred over the denominator. A numerator of
                                                        ' exactly "x" is lifted 5 more units.
                                                        If s1.ToString.Length < s2.ToString.Length Then
                                                            l3 = (s2.ToString.Length - s1.ToString.Length) * 7
                                                            If s1 = "x" Then
                                                                gc.DrawString(s1.ToString, fnt, Brushes.Black, xx + x1 + 5 + l3, yy - 12 - 5)
                                                            Else
                                                                gc.DrawString(s1.ToString, fnt, Brushes.Black, xx + x1 + 5 + l3, yy - 12)
                                                            End If
                                                            ' The denominator sits 23 units below the numerator
                                                            ' row, and the bar 2 units under that.
                                                            gc.DrawString(s2.ToString, fnt, Brushes.Black, xx + x1 + 5, 23 + yy - 12)
                                                            ' The bar width follows the denominator: 13 per
                                                            ' character plus 5. For example, "1/12" gives l3 = 7
                                                            ' and l2 = 31, so the bar runs from +5 to +38, x1
                                                            ' grows by 43, and y1 grows by 3.
                                                            l2 = s2.ToString.Length * 13 + 5
                                                            gc.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + l2 + 7, 25 + yy - 12)
                                                            x1 = x1 + l2 + 7 + 5
                                                            y1 = y1 + s2.ToString.Length + 1
                                                        Else
                                                            ' Numerator at least as long as the denominator: l4
                                                            ' is an absolute pen that walks the numerator one
                                                            ' character at a time. The values l5 to l9 record
                                                            ' radical layout for the overbar and for the widths
                                                            ' used afterwards.
                                                            l3 = (s1.ToString.Length - s2.ToString.Length) * 7
                                                            l4 = xx + x1 + 5
                                                            l5 = 0
                                                            l6 = 0
                                                            l7 = 0
                                                            l8 = 0
                                                            l9 = 0
                                                            For x2 = 0 To s1.Length - 1
                                                                ' A "√" inside the numerator sets where its overbar
                                                                ' starts (l6, 20 units on) and adds 3 units to the
                                                                ' pen beyond the normal 14. It also widens the whole
                                                                ' fraction by l5 = 6 and shifts the denominator by
                                                                ' l8 = 2. It resets l9, so only signs after the
                                                                ' latest radical end its bar.
                                                                If s1.Substring(x2, 1) = "√" Then
                                                                    gc.DrawString("√", fnt, Brushes.Black, l4, yy - 12)
                                                                    l6 = l4 + 15 + 5
                                                                    l4 = l4 + 15 + 2 '近ω手前
                                                                    l5 = 6
                                                                    l8 = 2
                                                                    l9 = 0
                                                                Else
                                                                    If s1.Substring(x2, 1) = "Æ" Then
                                                                        gc.DrawString("+", fnt, Brushes.Black, l4, yy - 14)
                                                                        gc.DrawString("-", fnt, Brushes.Black, l4, yy - 4)
                                                                        l4 = l4 + 14
                                                                    Else
                                                                        gc.DrawString(s1.Substring(x2, 1), fnt, Brushes.Black, l4, yy - 12)
                                                                        l4 = l4 + 14
                                                                    End If
                                                                End If
                                                                ' Once a radical has been seen, each "+" or "-"
                                                                ' marks l9, 5 units into that sign's cell, as a
                                                                ' candidate end for the overbar.
                                                                If l5 = 6 Then
                                                                    If s1.Substring(x2, 1) = "+" Or s1.Substring(x2, 1) = "-" Then
                                                                        l9 = l4 + 5 - 14
                                                                    End If
                                                                End If
                                                            Next
                                                            If l5 = 6 Then
                                                                l7 = l4 + 5
                                                                ' The overbar stops at the last such sign, or
                                                                ' otherwise runs to the numerator end l7. For
                                                                ' example, "√3+1" with the pen starting at X gives
                                                                ' l6 = X + 20, l9 = X + 36 and l7 = X + 64, so the
                                                                ' bar covers only the 3.
                                                                If l7 > l9 And l9 > 0 Then
                                                                    gc.DrawLine(pen1b, l6, yy - 11, l9, yy - 11)
                                                                Else
                                                                    gc.DrawLine(pen1b, l6, yy - 11, l7, yy - 11)
                                                                End If
                                                            End If
                                                            ' The denominator is centred by l3 plus the radical
                                                            ' shift l8. An "x" denominator uses fntcc, raised 5
                                                            ' units.
                                                            If s2 = "x" Then
                                                                gc.DrawString(s2.ToString, fntcc, Brushes.Black, xx + x1 + 5 + l3 + l8, 23 + yy - 12 - 5)
                                                            Else
                                                                gc.DrawString(s2.ToString, fnt, Brushes.Black, xx + x1 + 5 + l3 + l8, 23 + yy - 12)
                                                            End If
                                                            ' Here the bar follows the numerator length plus l5.
                                                            ' For example, "√3+1/2" gives l2 = 57, a bar to +70,
                                                            ' x1 growing by 75, and y1 growing by 5.
                                                            l2 = s1.ToString.Length * 13 + 5
                                                            gc.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + l2 + 7 + l5, 25 + yy - 12)
                                                            x1 = x1 + l2 + 7 + 5 + l5
                                                            y1 = y1 + s1.ToString.Length + 1
                                                        End If
                                                    End If

                                                End If
                                            Else
                                                ' Any other character is drawn in fnt. When its
                                                ' length equals its LenB it advances 14 and counts 1
                                                ' in y1. Otherwise it advances 28 (12 for "°") and
                                                ' counts 2.
                                                gc.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x1, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    x1 = x1 + 14
                                                    y1 = y1 + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        x1 = x1 + 12
                                                    Else
                                                        x1 = x1 + 28
                                                    End If
                                                    y1 = y1 + 2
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
            ' Wraps when the unit count reaches twice su or the offset passes 27 * su. For
            ' example, su = 10 wraps after 20 units or past 270.
            If y1 >= su * 2 Or x1 > 27 * su Then
                ' The current character has not yet been removed, so Mid(st, 2, 1) is the next
                ' one. A following 。，, or ｡ is drawn at the end of this row rather than starting
                ' the next one.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    gc.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x1, yy)
                    ' Adding a space before dropping the current character keeps the length
                    ' budget. The punctuation, now first, is then dropped by the loop's final
                    ' Remove.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                x2 = x1
                y1 = 0
                yy = yy + a
                x1 = 0
            End If
            ' Consumes the character (or closing marker) just handled, so each pass sees the next
            ' one at the front.
            st = st.Remove(0, 1)
        Next
    End Sub

    ''' <summary>
    ''' Same layout rules, widths and wrap logic as gyouc, drawn through g44 instead of gc. Any
    ''' change to one method's offsets has to be mirrored in the other to keep both outputs
    ''' matching.
    ''' </summary>
    Public Sub gyou44(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim x1, y1 As Integer
        Dim a As Integer = 40 '行間隔
        yy = 12 + yy
        x1 = 0
        y1 = 0

        Dim x2, l1, l2, l3, l4, l5, l6, l7, l8, l9 As Integer

        Dim s1, s2 As String
        Dim Len4 As Integer

        Len4 = st.Length
        ' As in gyouc, the pass count is fixed at the starting length, and marker groups rely on
        ' their space padding to avoid removing from an empty string.
        For i = 1 To Len4
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g44.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x1, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x1 = x1 + 22
                Else
                    x1 = x1 + 15
                End If
                y1 = y1 + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g44.DrawString("3", fntt, Brushes.Black, xx + x1 + 3, yy)
                    x1 = x1 + 12
                    y1 = y1 + 1
                Else
                    If Strings.Left(st, 1) = "&" Then  'ルート1/1
                        ' The opening "&" is dropped and three spaces are appended before
                        ' searching for the closing "&". The enclosed text is drawn after a √
                        ' sign, with a line over it.
                        st = st.Remove(0, 1) + "   "
                        l1 = st.IndexOf("&")
                        s1 = Strings.Left(st, l1)
                        s2 = ""
                        For k = 1 To s1.Length + 2
                            s2 = s2 + " "
                        Next
                        st = st.Remove(0, l1) + s2
                        g44.DrawString("√", fnt, Brushes.Black, xx + x1 + 3, yy)
                        g44.DrawString(s1, fnt, Brushes.Black, xx + x1 + 3 + 19, yy)
                        x1 = x1 + s1.Length * 16 + 24
                        y1 = y1 + s1.Length + 1
                        g44.DrawLine(pen1b, xx + x1 - s1.Length * 16, yy + 1, xx + x1, yy + 1)
                    Else
                        If Strings.Left(st, 1) = "@" Then  'ルート
                            st = st.Remove(0, 1) + "   "
                            l1 = st.IndexOf("@")
                            s1 = Strings.Left(st, l1)
                            s2 = ""
                            For k = 1 To s1.Length + 2
                                s2 = s2 + " "
                            Next
                            st = st.Remove(0, l1) + s2
                            g44.DrawString(s1, fnt, Brushes.Black, xx + x1 + 3, yy)
                            x1 = x1 + s1.Length * 16
                            y1 = y1 + s1.Length
                        Else
                            If Strings.Left(st, 1) = "¢" Then  '弧1/1
                                ' "¢" groups draw the text with the upper-half arc. The arc is 24
                                ' wide for two characters and 40 otherwise, positioned back from
                                ' the advanced x1.
                                st = st.Remove(0, 1) + "   "
                                l1 = st.IndexOf("¢")
                                s1 = Strings.Left(st, l1)
                                s2 = ""
                                For k = 1 To s1.Length + 2
                                    s2 = s2 + " "
                                Next
                                st = st.Remove(0, l1) + s2
                                g44.DrawString(s1, fnt, Brushes.Black, xx + x1 + 3, yy)
                                x1 = x1 + s1.Length * 16
                                y1 = y1 + s1.Length
                                If s1.Length = 2 Then
                                    g44.DrawArc(pen1b, xx + x1 - s1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g44.DrawArc(pen1b, xx + x1 - s1.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                If Strings.Left(st, 1) = "£" Then  '唇1/1
                                    st = st.Remove(0, 1) + "   "
                                    l1 = st.IndexOf("£")
                                    s1 = Strings.Left(st, l1)
                                    s2 = ""
                                    For k = 1 To s1.Length + 2
                                        s2 = s2 + " "
                                    Next
                                    st = st.Remove(0, l1) + s2
                                    g44.DrawString(s1, fnti, Brushes.Black, xx + x1 + 3, yy)
                                    If s1.Length = LenB(s1) Then
                                        x1 = x1 + s1.Length * 32
                                        y1 = y1 + s1.Length
                                    Else
                                        ' Same split as gyouc: the LenB - Length characters
                                        ' advance 32 and the rest advance 14, each counting half a
                                        ' unit in y1.
                                        x1 = x1 + (LenB(s1) - s1.Length) * 32 + (s1.Length - (LenB(s1) - s1.Length)) * 14
                                        y1 = y1 + (LenB(s1) - s1.Length) + (s1.Length - (LenB(s1) - s1.Length)) / 2
                                    End If
                                Else
                                    If Strings.Left(st, 1) = "Æ" Then  '円括弧±1/1
                                        g44.DrawString("+", fnt, Brushes.Black, xx + x1 + 3, yy - 2)
                                        g44.DrawString("-", fnt, Brushes.Black, xx + x1 + 3, yy + 8)
                                        x1 = x1 + 17
                                        y1 = y1 + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            g44.DrawString("2", fntt, Brushes.Black, xx + x1 + 3, yy)
                                            x1 = x1 + 12
                                            y1 = y1 + 1
                                        Else
                                            ' Fraction parsing needs both "/" and a closing "#".
                                            ' Its two padding strings plus Space(len1 + len2)
                                            ' cover the extra characters the group consumes.
                                            If Strings.Left(st, 1) = "#" Then
                                                st = st.Remove(0, 1) + " "
                                                l1 = st.IndexOf("/")
                                                s1 = Strings.Left(st, l1)
                                                st = st.Remove(0, l1 + 1) + "   　  "
                                                l1 = st.IndexOf("#")
                                                s2 = Strings.Left(st, l1)
                                                st = st.Remove(0, l1) + "    　 " + Space(s1.Length + s2.Length)
                                                If s1 = "0" Then
                                                    g44.DrawString("0", fnt, Brushes.Black, xx + x1, yy)
                                                    x1 = x1 + 15
                                                    y1 = y1 + 1
                                                Else
                                                    If s2 = "1" Then
                                                        g44.DrawString(s1, fnt, Brushes.Black, xx + x1, yy)
                                                        x1 = x1 + s1.Length * 15
                                                        y1 = y1 + s1.ToString.Length
                                                    Else
                                                        ' Shorter numerator: it is centred by 7 units per
                                                        ' character of difference, and the bar width follows
                                                        ' the denominator.
                                                        If s1.ToString.Length < s2.ToString.Length Then
                                                            l3 = (s2.ToString.Length - s1.ToString.Length) * 7
                                                            If s1 = "x" Then
                                                                g44.DrawString(s1.ToString, fnt, Brushes.Black, xx + x1 + 5 + l3, yy - 12 - 5)
                                                            Else
                                                                g44.DrawString(s1.ToString, fnt, Brushes.Black, xx + x1 + 5 + l3, yy - 12)
                                                            End If
                                                            g44.DrawString(s2.ToString, fnt, Brushes.Black, xx + x1 + 5, 23 + yy - 12)
                                                            l2 = s2.ToString.Length * 13 + 5
                                                            g44.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + l2 + 7, 25 + yy - 12)
                                                            x1 = x1 + l2 + 7 + 5
                                                            y1 = y1 + s2.ToString.Length + 1
                                                        Else
                                                            l3 = (s1.ToString.Length - s2.ToString.Length) * 7
                                                            l4 = xx + x1 + 5
                                                            l5 = 0
                                                            l6 = 0
                                                            l7 = 0
                                                            l8 = 0
                                                            l9 = 0
                                                            ' The numerator is walked with the absolute pen l4.
                                                            ' A "√" starts an overbar, and later "+" or "-"
                                                            ' signs cap where it ends.
                                                            For x2 = 0 To s1.Length - 1
                                                                If s1.Substring(x2, 1) = "√" Then
                                                                    g44.DrawString("√", fnt, Brushes.Black, l4, yy - 12)
                                                                    l6 = l4 + 15 + 5
                                                                    l4 = l4 + 15 + 2 '近ω手前
                                                                    l5 = 6
                                                                    l8 = 2
                                                                    l9 = 0
                                                                Else
                                                                    If s1.Substring(x2, 1) = "Æ" Then
                                                                        g44.DrawString("+", fnt, Brushes.Black, l4, yy - 14)
                                                                        g44.DrawString("-", fnt, Brushes.Black, l4, yy - 4)
                                                                        l4 = l4 + 14
                                                                    Else
                                                                        g44.DrawString(s1.Substring(x2, 1), fnt, Brushes.Black, l4, yy - 12)
                                                                        l4 = l4 + 14
                                                                    End If
                                                                End If
                                                                If l5 = 6 Then
                                                                    If s1.Substring(x2, 1) = "+" Or s1.Substring(x2, 1) = "-" Then
                                                                        l9 = l4 + 5 - 14
                                                                    End If
                                                                End If
                                                            Next
                                                            ' The overbar runs from l6 to the last sign after
                                                            ' the radical if one was found, and otherwise to the
                                                            ' numerator end plus 5.
                                                            If l5 = 6 Then
                                                                l7 = l4 + 5
                                                                If l7 > l9 And l9 > 0 Then
                                                                    g44.DrawLine(pen1b, l6, yy - 11, l9, yy - 11)
                                                                Else
                                                                    g44.DrawLine(pen1b, l6, yy - 11, l7, yy - 11)
                                                                End If
                                                            End If
                                                            If s2 = "x" Then
                                                                g44.DrawString(s2.ToString, fntcc, Brushes.Black, xx + x1 + 5 + l3 + l8, 23 + yy - 12 - 5)
                                                            Else
                                                                g44.DrawString(s2.ToString, fnt, Brushes.Black, xx + x1 + 5 + l3 + l8, 23 + yy - 12)
                                                            End If
                                                            ' The bar width and the advance use the numerator
                                                            ' length plus the extra 6 units when a radical was
                                                            ' present.
                                                            l2 = s1.ToString.Length * 13 + 5
                                                            g44.DrawLine(pen1b, xx + x1 + 5, 25 + yy - 12, xx + x1 + l2 + 7 + l5, 25 + yy - 12)
                                                            x1 = x1 + l2 + 7 + 5 + l5
                                                            y1 = y1 + s1.ToString.Length + 1
                                                        End If
                                                    End If

                                                End If
                                            Else
                                                g44.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x1, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    x1 = x1 + 14
                                                    y1 = y1 + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        x1 = x1 + 12
                                                    Else
                                                        x1 = x1 + 28
                                                    End If
                                                    y1 = y1 + 2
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
            ' The wrap test uses twice su for units and 27 * su for offset. A following 。，, or ｡
            ' stays on the row being closed.
            If y1 >= su * 2 Or x1 > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g44.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x1, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                x2 = x1
                y1 = 0
                yy = yy + a
                x1 = 0
            End If
            ' Drops the handled character, or the closing marker of a group, each pass.
            st = st.Remove(0, 1)
        Next
    End Sub

End Class
