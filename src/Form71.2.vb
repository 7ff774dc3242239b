Partial Public Class Form71
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xx and yy are the top-left of the first line, and su sets the wrap width. Both positions are
    ''' ByVal, so the yy moved down on each wrap does not reach the caller. Every opening marker
    ''' needs its closing marker later in st, and '#' needs a '/' before its closing '#'; otherwise
    ''' IndexOf returns -1 and Strings.Left raises an ArgumentException.
    ''' </summary>
    Public Sub gyouc(xx As Integer, yy As Integer, st As String, su As Integer)
        ' Vertical step in pixels between wrapped lines.
        Dim mx As Integer = 40
        ' d1 is the pixel offset from xx on the current line; d2 counts width units that the wrap
        ' test compares with su * 2.
        Dim d1, d2 As Integer
        ' Glyph positions are relative to this shifted yy. A fraction's numerator sits at yy - 12,
        ' which is the caller's original y, and its denominator 23 px below that.
        yy = 12 + yy
        d1 = 0
        d2 = 0
        Dim d3, d4, d5, d20, d6, d7, d21, d8, d9, d10 As Integer
        Dim s3, s4, s41, s42 As String
        ' The bound is evaluated once, so the loop makes as many passes as st had characters on
        ' entry even though the body shortens and pads st. An empty st makes no passes and draws
        ' nothing.
        For i As Integer = 1 To st.Length - 0
            ' Letters from a to z are drawn in fntcc, 6 px higher than other text; m and w take a
            ' wider 22 px step, the rest 15 px.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                gc.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + d1, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    d1 = d1 + 22
                Else
                    d1 = d1 + 15
                End If
                d2 = d2 + 1
            Else
                ' '~' here and '^' further down draw a 3 or a 2 in fntt right after the previous
                ' glyph, each taking 12 px and one width unit.
                If Strings.Left(st, 1) = "~" Then  ''3乗
                    gc.DrawString("3", fntt, Brushes.Black, xx + d1 + 3, yy)
                    d1 = d1 + 12
                    d2 = d2 + 1
                Else
                    ' Square root: the text up to the next '&' goes into s3. Example st = "&12&x":
                    ' after the first Remove st is "12&x   ", d3 = 2, s3 = "12", and st becomes
                    ' "&x" plus 7 spaces, so the closing '&' is what the Remove at the end of this
                    ' pass takes.
                    If Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) + "   "
                        d3 = st.IndexOf("&")
                        s3 = Strings.Left(st, d3)
                        s4 = ""
                        For d7 = 1 To s3.Length + 2
                            s4 = s4 + " "
                        Next
                        st = st.Remove(0, d3) + s4
                        ' The radicand starts 19 px after the √ sign, and the step is 16 px per
                        ' radicand character plus 24. The overline at yy + 1 covers the last
                        ' s3.Length * 16 px of that step, so for "12" it runs 32 px back from the
                        ' new d1.
                        gc.DrawString("√", fnt, Brushes.Black, xx + d1 + 3, yy)
                        gc.DrawString(s3, fnt, Brushes.Black, xx + d1 + 3 + 19, yy)
                        d1 = d1 + s3.Length * 16 + 24
                        d2 = d2 + s3.Length + 1
                        gc.DrawLine(pen1b, xx + d1 - s3.Length * 16, yy + 1, xx + d1, yy + 1)
                    Else
                        ' '@' delimits a run drawn as one string in fnt, with no decoration,
                        ' advancing 16 px and one width unit per character.
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) + "   "
                            d3 = st.IndexOf("@")
                            s3 = Strings.Left(st, d3)
                            s4 = ""
                            For d7 = 1 To s3.Length + 2
                                s4 = s4 + " "
                            Next
                            st = st.Remove(0, d3) + s4
                            gc.DrawString(s3, fnt, Brushes.Black, xx + d1 + 3, yy)
                            d1 = d1 + s3.Length * 16
                            d2 = d2 + s3.Length
                        Else
                            ' DrawArc from 185° sweeping 170° traces the top half of an ellipse,
                            ' since GDI+ angles run clockwise from the x-axis, inside a 10 px tall
                            ' box starting 2 px above yy. For a two-character run the box is 24 px
                            ' wide and ends exactly at the new d1; other lengths use a 40 px box
                            ' placed len * 8 + 17 px back.
                            If Strings.Left(st, 1) = "¢" Then  ''下に◯
                                st = st.Remove(0, 1) + "   "
                                d3 = st.IndexOf("¢")
                                s3 = Strings.Left(st, d3)
                                s4 = ""
                                For d7 = 1 To s3.Length + 2
                                    s4 = s4 + " "
                                Next
                                st = st.Remove(0, d3) + s4
                                gc.DrawString(s3, fnt, Brushes.Black, xx + d1 + 3, yy)
                                d1 = d1 + s3.Length * 16
                                d2 = d2 + s3.Length
                                If s3.Length = 2 Then
                                    gc.DrawArc(pen1b, xx + d1 - s3.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    gc.DrawArc(pen1b, xx + d1 - s3.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' '£' delimits a run drawn in fnti. When LenB(s3) equals the
                                ' character count, each character takes 32 px; otherwise LenB -
                                ' Len characters are counted at 32 px and the rest at 14 px.
                                If Strings.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) + "   "
                                    d3 = st.IndexOf("£")
                                    s3 = Strings.Left(st, d3)
                                    s4 = ""
                                    For d7 = 1 To s3.Length + 2
                                        s4 = s4 + " "
                                    Next
                                    st = st.Remove(0, d3) + s4
                                    gc.DrawString(s3, fnti, Brushes.Black, xx + d1 + 3, yy)
                                    If s3.Length = LenB(s3) Then
                                        d1 = d1 + s3.Length * 32
                                        d2 = d2 + s3.Length
                                    Else
                                        ' Example: 3 characters with LenB 5 gives 2 * 32 + 1 * 14
                                        ' = 78 px.
                                        d1 = d1 + (LenB(s3) - s3.Length) * 32 + (s3.Length - (LenB(s3) - s3.Length)) * 14
                                        ' The division by 2 yields a Double that is converted back
                                        ' to Integer on assignment with banker's rounding. With d2
                                        ' at 0 and the same 3/5 run this is 2.5, stored as 2.
                                        d2 = d2 + (LenB(s3) - s3.Length) + (s3.Length - (LenB(s3) - s3.Length)) / 2
                                    End If
                                Else
                                    ' Stacked plus over minus: '+' is drawn 2 px above and '-' 8
                                    ' px below the normal text position, in one 17 px step.
                                    If Strings.Left(st, 1) = "Æ" Then  ''数直線上の＋ー差
                                        gc.DrawString("+", fnt, Brushes.Black, xx + d1 + 3, yy - 2)
                                        gc.DrawString("-", fnt, Brushes.Black, xx + d1 + 3, yy + 8)
                                        d1 = d1 + 17
                                        d2 = d2 + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            gc.DrawString("2", fntt, Brushes.Black, xx + d1 + 3, yy)
                                            d1 = d1 + 12
                                            d2 = d2 + 1
                                        Else
                                            If Strings.Left(st, 1) = "#" Then
                                                ' A fraction is written "#numerator/denominator#",
                                                ' and both the "/" and the closing "#" must be
                                                ' present. The padding added over these three steps
                                                ' totals 13 characters plus one per character of
                                                ' the two parts, which covers the 2 + numerator +
                                                ' denominator extra passes.
                                                st = st.Remove(0, 1) + " "
                                                d3 = st.IndexOf("/")
                                                s41 = Strings.Left(st, d3)
                                                st = st.Remove(0, d3 + 1) + "   　  "
                                                d3 = st.IndexOf("#")
                                                s42 = Strings.Left(st, d3)
                                                ' This leaves the closing '#' at the front of st, so
                                                ' the Remove at the end of the pass consumes it; s41
                                                ' holds the numerator and s42 the denominator.
                                                st = st.Remove(0, d3) + "    　 " + Space(s41.Length + s42.Length)
                                                ' A numerator of "0" prints only "0", and a
                                                ' denominator of "1" prints the numerator inline at
                                                ' 15 px per character. Neither case draws a bar.
                                                If s41 = "0" Then
                                                    gc.DrawString("0", fnt, Brushes.Black, xx + d1, yy)
                                                    d1 = d1 + 15
                                                    d2 = d2 + 1
                                                Else
                                                    If s42 = "1" Then
                                                        gc.DrawString(s41, fnt, Brushes.Black, xx + d1, yy)
                                                        d1 = d1 + s41.Length * 15
                                                        d2 = d2 + s41.ToString.Length
                                                    Else
                                                        ' Shorter numerator: it is shifted right 7 px per
                                                        ' character of difference, half the 14 px step, to
                                                        ' sit centred over the denominator. An "x" numerator
                                                        ' is lifted a further 5 px.
                                                        If s41.ToString.Length < s42.ToString.Length Then
                                                            d21 = (s42.ToString.Length - s41.ToString.Length) * 7
                                                            If s41 = "x" Then
                                                                gc.DrawString(s41.ToString, fnt, Brushes.Black, xx + d1 + 5 + d21, yy - 12 - 5)
                                                            Else
                                                                gc.DrawString(s41.ToString, fnt, Brushes.Black, xx + d1 + 5 + d21, yy - 12)
                                                            End If
                                                            ' The denominator goes at yy + 11 and the bar at yy
                                                            ' + 13. Example s41 = "1", s42 = "12": d21 = 7 and
                                                            ' d4 = 31, the bar spans xx + d1 + 5 to xx + d1 +
                                                            ' 38, and d1 advances by 43.
                                                            gc.DrawString(s42.ToString, fnt, Brushes.Black, xx + d1 + 5, 23 + yy - 12)
                                                            d4 = s42.ToString.Length * 13 + 5
                                                            gc.DrawLine(pen1b, xx + d1 + 5, 25 + yy - 12, xx + d1 + d4 + 7, 25 + yy - 12)
                                                            d1 = d1 + d4 + 7 + 5
                                                            d2 = d2 + s42.ToString.Length + 1

                                                        Else
                                                            ' Numerator at least as long as the denominator: the
                                                            ' numerator is drawn one character at a time from d5
                                                            ' so '√' and 'Æ' can be handled inside it, and d21
                                                            ' centres the denominator under it.
                                                            d21 = (s41.ToString.Length - s42.ToString.Length) * 7
                                                            d5 = xx + d1 + 5
                                                            ' d8 becomes the overline start, d10 the 2 px shift
                                                            ' of the denominator under a root, d9 the overline
                                                            ' end when no sign stops it, and d20 the x where a
                                                            ' '+' or '-' after the root ends it. All are reset
                                                            ' per fraction.
                                                            d7 = 0
                                                            d8 = 0
                                                            d9 = 0
                                                            d10 = 0
                                                            d20 = 0
                                                            For k As Integer = 0 To s41.Length - 1
                                                                ' A '√' resets d20, so only signs after the latest
                                                                ' root can cut its overline short.
                                                                If s41.Substring(k, 1) = "√" Then
                                                                    gc.DrawString("√", fnt, Brushes.Black, d5, yy - 12)
                                                                    d8 = d5 + 15 + 5
                                                                    d5 = d5 + 15 + 2
                                                                    d7 = 6  'ルートの場合+6
                                                                    d10 = 2
                                                                    d20 = 0
                                                                Else
                                                                    If s41.Substring(k, 1) = "Æ" Then
                                                                        gc.DrawString("+", fnt, Brushes.Black, d5, yy - 14)
                                                                        gc.DrawString("-", fnt, Brushes.Black, d5, yy - 4)
                                                                        d5 = d5 + 14
                                                                    Else
                                                                        gc.DrawString(s41.Substring(k, 1), fnt, Brushes.Black, d5, yy - 12)
                                                                        d5 = d5 + 14
                                                                    End If
                                                                End If
                                                                ' d5 has already moved 14 px past the sign, so d20 =
                                                                ' d5 - 9 lands 5 px into the sign. A later sign
                                                                ' overwrites it, so the overline stops at the last
                                                                ' '+' or '-' after the root.
                                                                If d7 = 6 Then
                                                                    If s41.Substring(k, 1) = "+" Or s41.Substring(k, 1) = "-" Then
                                                                        d20 = d5 + 5 - 14  'd20はルートがあり＋かーがある場合　即ち６の次又は最後だった場合
                                                                    End If
                                                                End If
                                                            Next
                                                            ' The overline runs at yy - 11, just above the
                                                            ' numerator, from d8 to d20 when a sign set it and
                                                            ' otherwise to 5 px past the numerator's end.
                                                            ' Example s41 = "√3": d8 = xx + d1 + 25, the '3'
                                                            ' ends at xx + d1 + 36, so the overline reaches xx +
                                                            ' d1 + 41.
                                                            If d7 = 6 Then
                                                                d9 = d5 + 5
                                                                If d9 > d20 And d20 > 0 Then
                                                                    gc.DrawLine(pen1b, d8, yy - 11, d20, yy - 11)
                                                                Else
                                                                    gc.DrawLine(pen1b, d8, yy - 11, d9, yy - 11)
                                                                End If
                                                            End If
                                                            ' For denominators "x", "2x" and "3x", the x is
                                                            ' drawn in fntcc and lifted 5 px like the letters at
                                                            ' the top of the loop, placed 15 px after the digit
                                                            ' when there is one.
                                                            If s42 = "x" Then
                                                                gc.DrawString(s42.ToString, fntcc, Brushes.Black, xx + d1 + 5 + d21 + d10, 23 + yy - 12 - 5)
                                                            Else
                                                                If s42 = "2x" Then
                                                                    gc.DrawString("2", fnt, Brushes.Black, xx + d1 + 5 + d21 + d10, 23 + yy - 12)
                                                                    gc.DrawString("x", fntcc, Brushes.Black, xx + d1 + 5 + d21 + d10 + 15, 23 + yy - 12 - 5)
                                                                Else
                                                                    If s42 = "3x" Then
                                                                        gc.DrawString("3", fnt, Brushes.Black, xx + d1 + 5 + d21 + d10, 23 + yy - 12)
                                                                        gc.DrawString("x", fntcc, Brushes.Black, xx + d1 + 5 + d21 + d10 + 15, 23 + yy - 12 - 5)
                                                                    Else
                                                                        gc.DrawString(s42.ToString, fnt, Brushes.Black, xx + d1 + 5 + d21 + d10, 23 + yy - 12)
                                                                    End If
                                                                End If
                                                            End If
                                                            ' The bar and the step both grow by d7 when a root
                                                            ' is present. Continuing "√3" over "2": d4 = 31, the
                                                            ' bar spans xx + d1 + 5 to xx + d1 + 44, d1 advances
                                                            ' 49 and d2 advances 3.
                                                            d4 = s41.ToString.Length * 13 + 5
                                                            gc.DrawLine(pen1b, xx + d1 + 5, 25 + yy - 12, xx + d1 + d4 + 7 + d7, 25 + yy - 12)
                                                            d1 = d1 + d4 + 7 + 5 + d7
                                                            d2 = d2 + s41.ToString.Length + 1
                                                        End If
                                                    End If
                                                End If
                                            Else

                                                ' Any other character, including the spaces padded
                                                ' onto st, is drawn in fnt at the current offset.
                                                gc.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + d1, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then ''半角なら
                                                    d1 = d1 + 14
                                                    d2 = d2 + 1
                                                Else  ''全角なら28
                                                    ' '°' falls into this branch and still adds 2 width
                                                    ' units, but its pixel step is only 12.
                                                    If Strings.Left(st, 1) = "°" Then
                                                        d1 = d1 + 12
                                                    Else
                                                        d1 = d1 + 28
                                                    End If
                                                    d2 = d2 + 2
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
            ' The wrap test runs after the current item is drawn, so a construct that crosses the
            ' limit is finished on this line and the next item starts the new one. With su = 20
            ' the line breaks once d2 reaches 40 or d1 exceeds 540 px.
            If d2 >= su * 2 Or d1 > 27 * su Then
                ' Mid(st, 2, 1) is the character after the one just handled. One of these commas
                ' or full stops is drawn at the end of this line instead of opening the next.
                ' Appending a space and then removing the current character leaves it at the front
                ' for the Remove below, so st keeps enough characters for the remaining passes.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    gc.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + d1, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d3 = d1
                ' Start the next line: both counters return to the left edge at xx and yy moves
                ' down by mx.
                d2 = 0
                yy = yy + mx
                d1 = 0
            End If
            ' One character leaves st per pass. Plain characters need no padding because the pass
            ' count equals the original length; the construct branches pad st for the extra
            ' characters they consume at once.
            st = st.Remove(0, 1)
        Next
    End Sub

    ''' <summary>
    ''' Same layout as gyouc with every drawing call made on g44 instead of gc. The parameters,
    ''' markers, padding and wrap rule behave identically, so a change to either method belongs in
    ''' the other too.
    ''' </summary>
    Public Sub gyou44(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim mx As Integer = 40
        Dim d1, d2 As Integer
        yy = 12 + yy
        d1 = 0
        d2 = 0
        Dim d3, d4, d5, d20, d6, d7, d21, d8, d9, d10 As Integer
        Dim s3, s4, s41, s42 As String
        ' As in gyouc, the pass count is fixed by st's length on entry, and each pass reads only
        ' the front of st.
        For i As Integer = 1 To st.Length - 0
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g44.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + d1, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    d1 = d1 + 22
                Else
                    d1 = d1 + 15
                End If
                d2 = d2 + 1
            Else
                If Strings.Left(st, 1) = "~" Then  ''3乗
                    g44.DrawString("3", fntt, Brushes.Black, xx + d1 + 3, yy)
                    d1 = d1 + 12
                    d2 = d2 + 1
                Else
                    ' One-character radicand, st = "&5&": s3 = "5", the √ is drawn at d1 + 3 and
                    ' the 5 at d1 + 22. d1 advances 40, d2 advances 2, and the overline covers the
                    ' last 16 px of the step.
                    If Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) + "   "
                        d3 = st.IndexOf("&")
                        s3 = Strings.Left(st, d3)
                        s4 = ""
                        For d7 = 1 To s3.Length + 2
                            s4 = s4 + " "
                        Next
                        st = st.Remove(0, d3) + s4
                        g44.DrawString("√", fnt, Brushes.Black, xx + d1 + 3, yy)
                        g44.DrawString(s3, fnt, Brushes.Black, xx + d1 + 3 + 19, yy)
                        d1 = d1 + s3.Length * 16 + 24
                        d2 = d2 + s3.Length + 1
                        g44.DrawLine(pen1b, xx + d1 - s3.Length * 16, yy + 1, xx + d1, yy + 1)
                    Else
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) + "   "
                            d3 = st.IndexOf("@")
                            s3 = Strings.Left(st, d3)
                            s4 = ""
                            For d7 = 1 To s3.Length + 2
                                s4 = s4 + " "
                            Next
                            st = st.Remove(0, d3) + s4
                            g44.DrawString(s3, fnt, Brushes.Black, xx + d1 + 3, yy)
                            d1 = d1 + s3.Length * 16
                            d2 = d2 + s3.Length
                        Else
                            ' A three-character '¢' run advances 48 px, and its 40 px arc box
                            ' starts 41 px before the new d1.
                            If Strings.Left(st, 1) = "¢" Then  ''下に◯
                                st = st.Remove(0, 1) + "   "
                                d3 = st.IndexOf("¢")
                                s3 = Strings.Left(st, d3)
                                s4 = ""
                                For d7 = 1 To s3.Length + 2
                                    s4 = s4 + " "
                                Next
                                st = st.Remove(0, d3) + s4
                                g44.DrawString(s3, fnt, Brushes.Black, xx + d1 + 3, yy)
                                d1 = d1 + s3.Length * 16
                                d2 = d2 + s3.Length
                                If s3.Length = 2 Then
                                    g44.DrawArc(pen1b, xx + d1 - s3.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g44.DrawArc(pen1b, xx + d1 - s3.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' For a '£' run such as "ab" where LenB matches the length, d1
                                ' advances 64 px and d2 advances 2.
                                If Strings.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) + "   "
                                    d3 = st.IndexOf("£")
                                    s3 = Strings.Left(st, d3)
                                    s4 = ""
                                    For d7 = 1 To s3.Length + 2
                                        s4 = s4 + " "
                                    Next
                                    st = st.Remove(0, d3) + s4
                                    g44.DrawString(s3, fnti, Brushes.Black, xx + d1 + 3, yy)
                                    If s3.Length = LenB(s3) Then
                                        d1 = d1 + s3.Length * 32
                                        d2 = d2 + s3.Length
                                    Else
                                        d1 = d1 + (LenB(s3) - s3.Length) * 32 + (s3.Length - (LenB(s3) - s3.Length)) * 14
                                        d2 = d2 + (LenB(s3) - s3.Length) + (s3.Length - (LenB(s3) - s3.Length)) / 2
                                    End If
                                Else
                                    If Strings.Left(st, 1) = "Æ" Then  ''数直線上の＋ー差
                                        g44.DrawString("+", fnt, Brushes.Black, xx + d1 + 3, yy - 2)
                                        g44.DrawString("-", fnt, Brushes.Black, xx + d1 + 3, yy + 8)
                                        d1 = d1 + 17
                                        d2 = d2 + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            g44.DrawString("2", fntt, Brushes.Black, xx + d1 + 3, yy)
                                            d1 = d1 + 12
                                            d2 = d2 + 1
                                        Else
                                            ' Example "#2/3#": the lengths are equal, so it takes
                                            ' the last branch with d21 = 0. The bar spans xx + d1
                                            ' + 5 to xx + d1 + 25, d1 advances 30 and d2 advances
                                            ' 2.
                                            If Strings.Left(st, 1) = "#" Then
                                                st = st.Remove(0, 1) + " "
                                                d3 = st.IndexOf("/")
                                                s41 = Strings.Left(st, d3)
                                                st = st.Remove(0, d3 + 1) + "   　  "
                                                d3 = st.IndexOf("#")
                                                s42 = Strings.Left(st, d3)
                                                st = st.Remove(0, d3) + "    　 " + Space(s41.Length + s42.Length)
                                                If s41 = "0" Then
                                                    g44.DrawString("0", fnt, Brushes.Black, xx + d1, yy)
                                                    d1 = d1 + 15
                                                    d2 = d2 + 1
                                                Else
                                                    If s42 = "1" Then
                                                        g44.DrawString(s41, fnt, Brushes.Black, xx + d1, yy)
                                                        d1 = d1 + s41.Length * 15
                                                        d2 = d2 + s41.ToString.Length
                                                    Else
                                                        If s41.ToString.Length < s42.ToString.Length Then
                                                            d21 = (s42.ToString.Length - s41.ToString.Length) * 7
                                                            If s41 = "x" Then
                                                                g44.DrawString(s41.ToString, fnt, Brushes.Black, xx + d1 + 5 + d21, yy - 12 - 5)
                                                            Else
                                                                g44.DrawString(s41.ToString, fnt, Brushes.Black, xx + d1 + 5 + d21, yy - 12)
                                                            End If
                                                            g44.DrawString(s42.ToString, fnt, Brushes.Black, xx + d1 + 5, 23 + yy - 12)
                                                            d4 = s42.ToString.Length * 13 + 5
                                                            g44.DrawLine(pen1b, xx + d1 + 5, 25 + yy - 12, xx + d1 + d4 + 7, 25 + yy - 12)
                                                            d1 = d1 + d4 + 7 + 5
                                                            d2 = d2 + s42.ToString.Length + 1

                                                        Else
                                                            d21 = (s41.ToString.Length - s42.ToString.Length) * 7
                                                            d5 = xx + d1 + 5
                                                            d7 = 0
                                                            d8 = 0
                                                            d9 = 0
                                                            d10 = 0
                                                            d20 = 0
                                                            ' Each numerator character takes 14 px except '√',
                                                            ' which takes 17 px. Its overline starts at its own
                                                            ' x plus 20, 3 px into the character that follows.
                                                            For k As Integer = 0 To s41.Length - 1
                                                                If s41.Substring(k, 1) = "√" Then
                                                                    g44.DrawString("√", fnt, Brushes.Black, d5, yy - 12)
                                                                    d8 = d5 + 15 + 5
                                                                    d5 = d5 + 15 + 2
                                                                    d7 = 6  'ルートの場合+6
                                                                    d10 = 2
                                                                    d20 = 0
                                                                Else
                                                                    If s41.Substring(k, 1) = "Æ" Then
                                                                        g44.DrawString("+", fnt, Brushes.Black, d5, yy - 14)
                                                                        g44.DrawString("-", fnt, Brushes.Black, d5, yy - 4)
                                                                        d5 = d5 + 14
                                                                    Else
                                                                        g44.DrawString(s41.Substring(k, 1), fnt, Brushes.Black, d5, yy - 12)
                                                                        d5 = d5 + 14
                                                                    End If
                                                                End If
                                                                If d7 = 6 Then
                                                                    If s41.Substring(k, 1) = "+" Or s41.Substring(k, 1) = "-" Then
                                                                        d20 = d5 + 5 - 14  'd20はルートがあり＋かーがある場合　即ち６の次又は最後だった場合
                                                                    End If
                                                                End If
                                                            Next
                                                            ' With "√2+1" the root at s sets d8 = s + 20, and
                                                            ' the '+' sets d20 = s + 36. The overline then
                                                            ' covers the 2 and stops over the sign instead of
                                                            ' reaching past the 1.
                                                            If d7 = 6 Then
                                                                d9 = d5 + 5
                                                                If d9 > d20 And d20 > 0 Then
                                                                    g44.DrawLine(pen1b, d8, yy - 11, d20, yy - 11)
                                                                Else
                                                                    g44.DrawLine(pen1b, d8, yy - 11, d9, yy - 11)
                                                                End If
                                                            End If
                                                            If s42 = "x" Then
                                                                g44.DrawString(s42.ToString, fntcc, Brushes.Black, xx + d1 + 5 + d21 + d10, 23 + yy - 12 - 5)
                                                            Else
                                                                If s42 = "2x" Then
                                                                    g44.DrawString("2", fnt, Brushes.Black, xx + d1 + 5 + d21 + d10, 23 + yy - 12)
                                                                    g44.DrawString("x", fntcc, Brushes.Black, xx + d1 + 5 + d21 + d10 + 15, 23 + yy - 12 - 5)
                                                                Else
                                                                    If s42 = "3x" Then
                                                                        g44.DrawString("3", fnt, Brushes.Black, xx + d1 + 5 + d21 + d10, 23 + yy - 12)
                                                                        g44.DrawString("x", fntcc, Brushes.Black, xx + d1 + 5 + d21 + d10 + 15, 23 + yy - 12 - 5)
                                                                    Else
                                                                        g44.DrawString(s42.ToString, fnt, Brushes.Black, xx + d1 + 5 + d21 + d10, 23 + yy - 12)
                                                                    End If
                                                                End If
                                                            End If
                                                            d4 = s41.ToString.Length * 13 + 5
                                                            g44.DrawLine(pen1b, xx + d1 + 5, 25 + yy - 12, xx + d1 + d4 + 7 + d7, 25 + yy - 12)
                                                            d1 = d1 + d4 + 7 + 5 + d7
                                                            d2 = d2 + s41.ToString.Length + 1
                                                        End If
                                                    End If
                                                End If
                                            Else

                                                ' Padding spaces reach this branch too and advance
                                                ' d1 and d2 like any other character, so they count
                                                ' toward the wrap test.
                                                g44.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + d1, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then ''半角なら
                                                    d1 = d1 + 14
                                                    d2 = d2 + 1
                                                Else  ''全角なら28
                                                    If Strings.Left(st, 1) = "°" Then
                                                        d1 = d1 + 12
                                                    Else
                                                        d1 = d1 + 28
                                                    End If
                                                    d2 = d2 + 2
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
            ' A wrap resets only d1 and d2 and moves yy down; xx is unchanged, so each line starts
            ' at the same left edge.
            If d2 >= su * 2 Or d1 > 27 * su Then
                ' Only these four punctuation characters are pulled back onto the full line; any
                ' other character after the break starts the new line.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g44.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + d1, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d3 = d1
                d2 = 0
                yy = yy + mx
                d1 = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub

End Class
