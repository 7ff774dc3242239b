' Draws a string with inline math markup onto a form-level Graphics surface, one character at a
' time, with line wrapping. The markup covers square roots, fractions, arcs, exponents and ±
' signs. gyou4 and gyou2 hold the same logic: gyou4 draws on g4 and gyou2 on g, and both use the
' form's fnt, fntt, fntcc and fnti fonts and pen1b. Each pass reads the first character of st,
' draws it or the span it opens, and advances a pixel offset lsl and a column count lrr. It then
' removes one character from the front; a span handler cuts st so its closing marker is at the
' front for that removal and pads the end with spaces, because the pass count is fixed at the
' starting length. When either counter passes the limit set by su, drawing continues 40 pixels
' lower, back at xx.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xx, yy and st are ByVal, so the shifting and trimming below change only local copies. The
    ''' line limit is two lrr columns per su or 27 pixels of lsl per su, whichever is reached first.
    ''' </summary>
    Public Sub gyou4(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim k1 As Integer
        Dim st1 As String
        Dim k2 As Integer
        Dim st2 As String
        Dim len3 As Integer

        ' Line pitch: each wrap moves yy down by this many pixels.
        Dim ljj As Integer = 40
        ' Horizontal pixel offset from xx within the current line; reset to 0 on each wrap.
        Dim lsl As Integer
        ' Column count for the current line; wide characters and some spans add more than one per
        ' character.
        Dim lrr As Integer
        Dim i As Integer = 1
        Dim k As Integer
        Dim sp1 As Integer
        Dim l1 As Integer
        Dim l00 As Integer
        Dim lr As Integer
        Dim len As Integer
        Dim lrr0 As Integer
        Dim ko As Integer
        ' Shifting down 12 puts fraction numerators, which are drawn at yy - 12, at the caller's
        ' yy, with denominators 23 pixels below them.
        yy = 12 + yy
        lsl = 0
        lrr = 0
        ' The bound is taken once from the starting length, and i is never read. Each pass removes
        ' one leading character at the bottom, so spans that swallow several characters pad st
        ' instead. Later passes reach those padding spaces and draw them through the final branch,
        ' advancing lsl.
        For i = 1 To st.Length()
            ' Lowercase a to z are drawn in fntcc, raised 6 pixels. m and w get 22 pixels, other
            ' letters 15, and each letter counts as one column.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g4.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + lsl, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    lsl = lsl + 22
                Else
                    lsl = lsl + 15
                End If
                lrr = lrr + 1
            Else
                ' ~ draws a 3 in fntt, advancing 12 pixels and one column; ^ below does the same
                ' with a 2.
                If Strings.Left(st, 1) = "~" Then
                    g4.DrawString("3", fntt, Brushes.Black, xx + lsl + 3, yy)
                    lsl = lsl + 12
                    lrr = lrr + 1
                Else
                    If Strings.Left(st, 1) = "&" Then
                        ' & opens a span that runs to the next &, drawn as a radical sign followed
                        ' by the span text. Without a closing &, IndexOf gives -1 and Strings.Left
                        ' throws ArgumentException.
                        st = st.Remove(0, 1) + "   "
                        k1 = st.IndexOf("&")
                        st1 = Strings.Left(st, k1)
                        st2 = ""
                        For k2 = 1 To st1.Length + 2
                            st2 = st2 + " "
                        Next
                        ' Cutting k1 characters leaves the closing & at the front for the removal
                        ' at the end of the pass. The appended spaces, span length plus two, keep
                        ' st long enough for the fixed pass count.
                        st = st.Remove(0, k1) + st2
                        g4.DrawString("√", fnt, Brushes.Black, xx + lsl + 3, yy)
                        g4.DrawString(st1, fnt, Brushes.Black, xx + lsl + 3 + 19, yy)
                        ' Example: &ab& at lsl 0 draws √ at xx+3 and ab at xx+22, moves lsl to
                        ' 2*16+24 = 56 and adds 3 to lrr. The overline then runs from xx+24 to
                        ' xx+56 at yy + 1.
                        lsl = lsl + st1.Length * 16 + 24
                        lrr = lrr + st1.Length + 1
                        g4.DrawLine(pen1b, xx + lsl - st1.Length * 16, yy + 1, xx + lsl, yy + 1)
                    Else
                        ' @ opens a span that runs to the next @ and is drawn as one plain string,
                        ' 16 pixels and one column per character. Like &, it needs its closing
                        ' marker.
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) + "   "
                            k1 = st.IndexOf("@")
                            st1 = Strings.Left(st, k1)
                            st2 = ""
                            For k2 = 1 To st1.Length + 2
                                st2 = st2 + " "
                            Next
                            st = st.Remove(0, k1) + st2
                            g4.DrawString(st1, fnt, Brushes.Black, xx + lsl + 3, yy)
                            lsl = lsl + st1.Length * 16
                            lrr = lrr + st1.Length
                        Else
                            ' ¢ works like @ and then draws an arc over the text. GDI+ measures
                            ' angles clockwise from the x-axis, so starting at 185 degrees and
                            ' sweeping 170 covers the top of the ellipse.
                            If Strings.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) + "   "
                                k1 = st.IndexOf("¢")
                                st1 = Strings.Left(st, k1)
                                st2 = ""
                                For k2 = 1 To st1.Length + 2
                                    st2 = st2 + " "
                                Next
                                st = st.Remove(0, k1) + st2
                                g4.DrawString(st1, fnt, Brushes.Black, xx + lsl + 3, yy)
                                lsl = lsl + st1.Length * 16
                                lrr = lrr + st1.Length
                                ' The arc is placed from the already advanced lsl. For two
                                ' characters at lsl 0, lsl becomes 32 and the 24-wide arc spans
                                ' xx+8 to xx+32. For three, lsl becomes 48 and the 40-wide arc
                                ' spans xx+7 to xx+47; every length other than two gets the
                                ' 40-wide arc.
                                If st1.Length = 2 Then
                                    g4.DrawArc(pen1b, xx + lsl - st1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g4.DrawArc(pen1b, xx + lsl - st1.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' The £ span is drawn in fnti. Its width treats LenB(st1) minus
                                ' st1.Length as the number of wide characters.
                                If Strings.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) + "   "
                                    k1 = st.IndexOf("£")
                                    st1 = Strings.Left(st, k1)
                                    st2 = ""
                                    For k2 = 1 To st1.Length + 2
                                        st2 = st2 + " "
                                    Next
                                    st = st.Remove(0, k1) + st2
                                    g4.DrawString(st1, fnti, Brushes.Black, xx + lsl + 3, yy)
                                    ' When LenB matches the length, every character gets 32 pixels
                                    ' and one column.
                                    If st1.Length = LenB(st1) Then
                                        lsl = lsl + st1.Length * 32
                                        lrr = lrr + st1.Length
                                    Else
                                        ' Otherwise wide characters get 32 pixels and one column,
                                        ' and the rest 14 pixels and half a column. Example:
                                        ' length 3 with LenB 4 gives one wide and two narrow, so
                                        ' lsl gains 32 + 28 = 60 and lrr gains 1 + 1 = 2.
                                        lsl = lsl + (LenB(st1) - st1.Length) * 32 + (st1.Length - (LenB(st1) - st1.Length)) * 14
                                        ' The / is floating division, so the sum is a Double, and
                                        ' storing it into the Integer lrr rounds halves to even. A
                                        ' sum of 4.5 stores 4, while 5.5 stores 6.
                                        lrr = lrr + (LenB(st1) - st1.Length) + (st1.Length - (LenB(st1) - st1.Length)) / 2
                                    End If
                                Else
                                    ' Æ draws ± by stacking + over - 10 pixels apart, advancing 17
                                    ' pixels and one column.
                                    If Strings.Left(st, 1) = "Æ" Then
                                        g4.DrawString("+", fnt, Brushes.Black, xx + lsl + 3, yy - 2)
                                        g4.DrawString("-", fnt, Brushes.Black, xx + lsl + 3, yy + 8)
                                        lsl = lsl + 17
                                        lrr = lrr + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            g4.DrawString("2", fntt, Brushes.Black, xx + lsl + 3, yy)
                                            lsl = lsl + 12
                                            lrr = lrr + 1
                                        Else
                                            If Strings.Left(st, 1) = "#" Then
                                                ' This expects #numerator/denominator#, with the
                                                ' slash before the closing #. If either is missing,
                                                ' IndexOf returns -1 and Left throws. The padding
                                                ' adds 1 + 6 + 6 = 13 spare characters, plus one per
                                                ' character of the two parts.
                                                st = st.Remove(0, 1) + " "
                                                k1 = st.IndexOf("/")
                                                st1 = Strings.Left(st, k1)
                                                st = st.Remove(0, k1 + 1) + "   　  "
                                                k1 = st.IndexOf("#")
                                                st2 = Strings.Left(st, k1)
                                                st = st.Remove(0, k1) + "    　 " + Space(st1.Length + st2.Length)
                                                ' A numerator of 0 is drawn as a lone 0 and the
                                                ' denominator is dropped. A denominator of 1 below
                                                ' draws only the numerator, 15 pixels per character.
                                                If st1 = "0" Then
                                                    g4.DrawString("0", fnt, Brushes.Black, xx + lsl, yy)
                                                    lsl = lsl + 15
                                                    lrr = lrr + 1
                                                Else
                                                    If st2 = "1" Then
                                                        g4.DrawString(st1, fnt, Brushes.Black, xx + lsl, yy)
                                                        lsl = lsl + st1.Length * 15
                                                        lrr = lrr + st1.ToString.Length
                                                    Else
                                                        ' A numerator shorter than the denominator is
                                                        ' centred over it, shifted 7 pixels per character of
                                                        ' difference. An x numerator is raised 5 more
                                                        ' pixels.
                                                        If st1.ToString.Length < st2.ToString.Length Then
                                                            len = (st2.ToString.Length - st1.ToString.Length) * 7
                                                            If st1 = "x" Then
                                                                g4.DrawString(st1.ToString, fnt, Brushes.Black, xx + lsl + 5 + len, yy - 12 - 5)
                                                            Else
                                                                g4.DrawString(st1.ToString, fnt, Brushes.Black, xx + lsl + 5 + len, yy - 12)
                                                            End If
                                                            ' The denominator row sits 23 pixels below the
                                                            ' numerator row, and the bar 25 below it, at yy +
                                                            ' 13.
                                                            g4.DrawString(st2.ToString, fnt, Brushes.Black, xx + lsl + 5, 23 + yy - 12)
                                                            ' Bar length is 13 pixels per denominator character
                                                            ' plus 5. Example: #1/12# at lsl 0 draws the
                                                            ' numerator at xx+12 and the bar from xx+5 to xx+38;
                                                            ' lsl becomes 43 and lrr gains 3.
                                                            len3 = st2.ToString.Length * 13 + 5
                                                            g4.DrawLine(pen1b, xx + lsl + 5, 25 + yy - 12, xx + lsl + len3 + 7, 25 + yy - 12)
                                                            lsl = lsl + len3 + 7 + 5
                                                            lrr = lrr + st2.ToString.Length + 1
                                                        Else
                                                            ' When the numerator is at least as long as the
                                                            ' denominator, it is laid out one character at a
                                                            ' time from k so that radicals and ± inside it can
                                                            ' be drawn. The denominator is then the one that
                                                            ' gets centred.
                                                            len = (st1.ToString.Length - st2.ToString.Length) * 7
                                                            k = xx + lsl + 5
                                                            l00 = 0
                                                            l1 = 0
                                                            lr = 0
                                                            lrr0 = 0
                                                            ko = 0
                                                            ' Each √ draws the sign, advances k by 17 and starts
                                                            ' an overline 20 pixels past where the sign began.
                                                            ' l00 then widens the bar by 6 and lrr0 shifts the
                                                            ' denominator right by 2. ko is reset, so only a +
                                                            ' or - after the latest √ can end the overline.
                                                            For sp1 = 0 To st1.Length - 1
                                                                If st1.Substring(sp1, 1) = "√" Then
                                                                    g4.DrawString("√", fnt, Brushes.Black, k, yy - 12)
                                                                    l1 = k + 15 + 5
                                                                    k = k + 15 + 2
                                                                    l00 = 6
                                                                    lrr0 = 2
                                                                    ko = 0
                                                                Else
                                                                    If st1.Substring(sp1, 1) = "Æ" Then
                                                                        g4.DrawString("+", fnt, Brushes.Black, k, yy - 14)
                                                                        g4.DrawString("-", fnt, Brushes.Black, k, yy - 4)
                                                                        k = k + 14
                                                                    Else
                                                                        g4.DrawString(st1.Substring(sp1, 1), fnt, Brushes.Black, k, yy - 12)
                                                                        k = k + 14
                                                                    End If
                                                                    ' After a radical, each + or - moves ko to 5 pixels
                                                                    ' past that sign's start, so the overline stops at
                                                                    ' the last such sign instead of the numerator's end.
                                                                    ' Æ advances k but never sets ko.
                                                                    If l00 = 6 Then
                                                                        If st1.Substring(sp1, 1) = "+" Or st1.Substring(sp1, 1) = "-" Then
                                                                            ko = k + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                            ' lr is 5 pixels past the last numerator character.
                                                            ' Example: #√3/2# at lsl 0, with k0 = xx+5, draws √
                                                            ' at k0 and 3 at k0+17, and the overline runs from
                                                            ' k0+20 to k0+36 at yy - 11.
                                                            If l00 = 6 Then
                                                                lr = k + 5
                                                                If lr > ko And ko > 0 Then
                                                                    g4.DrawLine(pen1b, l1, yy - 11, ko, yy - 11)
                                                                Else
                                                                    g4.DrawLine(pen1b, l1, yy - 11, lr, yy - 11)
                                                                End If
                                                            End If
                                                            ' An x denominator uses fntcc, the a-to-z font, and
                                                            ' is raised 5 pixels.
                                                            If st2 = "x" Then
                                                                g4.DrawString(st2.ToString, fntcc, Brushes.Black, xx + lsl + 5 + len + lrr0, 23 + yy - 12 - 5)
                                                            Else
                                                                g4.DrawString(st2.ToString, fnt, Brushes.Black, xx + lsl + 5 + len + lrr0, 23 + yy - 12)
                                                            End If
                                                            ' Here the bar length follows the numerator: 13 per
                                                            ' character plus 5, plus l00 when a radical
                                                            ' appeared. Continuing #√3/2#: the denominator lands
                                                            ' at xx+14, len3 = 31, the bar ends at xx+44, lsl
                                                            ' gains 49 and lrr gains 3.
                                                            len3 = st1.ToString.Length * 13 + 5

                                                            g4.DrawLine(pen1b, xx + lsl + 5, 25 + yy - 12, xx + lsl + len3 + 7 + l00, 25 + yy - 12)
                                                            lsl = lsl + len3 + 7 + 5 + l00
                                                            lrr = lrr + st1.ToString.Length + 1

                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' Any other character, padding spaces included, is
                                                ' drawn in fnt. When LenB equals its length it takes
                                                ' 14 pixels and one column. Otherwise it takes 28
                                                ' pixels and two columns, except ° which keeps two
                                                ' columns but advances only 12 pixels.
                                                g4.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + lsl, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then

                                                    lsl = lsl + 14
                                                    lrr = lrr + 1
                                                Else
                                                    'グラムで文字幅を調節するとマシになる
                                                    If Strings.Left(st, 1) = "°" Then
                                                        lsl = lsl + 12
                                                    Else
                                                        lsl = lsl + 28
                                                    End If

                                                    lrr = lrr + 2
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
            ' The wrap test runs once per pass, after the whole item is drawn, so a long span can
            ' overrun the limit before the line breaks. Example: su = 20 wraps once lrr reaches 40
            ' or lsl passes 540.
            If lrr >= su * 2 Or lsl > 27 * su Then
                ' Mid is 1-based, so position 2 is the character right after the one about to be
                ' removed. A following full-width or half-width comma or period is hung at the end
                ' of this line rather than starting the next one.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g4.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + lsl, yy)
                    ' Appending a space and then dropping the front keeps the length unchanged and
                    ' leaves the punctuation at the front. The removal below then discards it
                    ' without drawing it a second time.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sp1 = lsl
                lrr = 0
                ' The next line starts 40 pixels lower at xx, with both counters cleared.
                yy = yy + ljj

                lsl = 0
            End If
            ' Every pass ends by dropping exactly one leading character; for a span, that
            ' character is its closing marker.
            st = st.Remove(0, 1)
        Next



    End Sub
    ''' <summary>
    ''' Same layout as gyou4 but drawn on g instead of g4. Changing the rules in only one of the two
    ''' makes the two surfaces render the same text differently.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim k1 As Integer
        Dim st1 As String
        Dim k2 As Integer
        Dim st2 As String
        Dim len3 As Integer

        Dim ljj As Integer = 40
        Dim lsl As Integer
        Dim lrr As Integer
        Dim i As Integer = 1
        Dim k As Integer
        Dim sp1 As Integer
        Dim l1 As Integer
        Dim l00 As Integer
        Dim lr As Integer
        Dim len As Integer
        Dim lrr0 As Integer
        Dim ko As Integer
        yy = 12 + yy
        lsl = 0
        lrr = 0
        ' As in gyou4, the pass count is fixed at the starting length of st, and i is not read
        ' inside the loop.
        For i = 1 To st.Length()
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + lsl, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    lsl = lsl + 22
                Else
                    lsl = lsl + 15
                End If
                lrr = lrr + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g.DrawString("3", fntt, Brushes.Black, xx + lsl + 3, yy)
                    lsl = lsl + 12
                    lrr = lrr + 1
                Else
                    If Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) + "   "
                        k1 = st.IndexOf("&")
                        st1 = Strings.Left(st, k1)
                        st2 = ""
                        For k2 = 1 To st1.Length + 2
                            st2 = st2 + " "
                        Next
                        ' Trace of &ab& alone: there are four passes. The first pass cuts st down
                        ' to the closing & followed by seven spaces, then removes the &. Each of
                        ' the other three passes draws one space.
                        st = st.Remove(0, k1) + st2
                        g.DrawString("√", fnt, Brushes.Black, xx + lsl + 3, yy)
                        g.DrawString(st1, fnt, Brushes.Black, xx + lsl + 3 + 19, yy)
                        lsl = lsl + st1.Length * 16 + 24
                        lrr = lrr + st1.Length + 1
                        g.DrawLine(pen1b, xx + lsl - st1.Length * 16, yy + 1, xx + lsl, yy + 1)
                    Else
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) + "   "
                            k1 = st.IndexOf("@")
                            st1 = Strings.Left(st, k1)
                            st2 = ""
                            For k2 = 1 To st1.Length + 2
                                st2 = st2 + " "
                            Next
                            st = st.Remove(0, k1) + st2
                            g.DrawString(st1, fnt, Brushes.Black, xx + lsl + 3, yy)
                            ' Example: @12@ at lsl 0 draws 12 at xx+3; lsl gains 32 and lrr gains
                            ' 2.
                            lsl = lsl + st1.Length * 16
                            lrr = lrr + st1.Length
                        Else
                            If Strings.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) + "   "
                                k1 = st.IndexOf("¢")
                                st1 = Strings.Left(st, k1)
                                st2 = ""
                                For k2 = 1 To st1.Length + 2
                                    st2 = st2 + " "
                                Next
                                st = st.Remove(0, k1) + st2
                                g.DrawString(st1, fnt, Brushes.Black, xx + lsl + 3, yy)
                                lsl = lsl + st1.Length * 16
                                lrr = lrr + st1.Length
                                ' The ellipse spans yy - 2 to yy + 8 vertically, and only its
                                ' upper part is drawn.
                                If st1.Length = 2 Then
                                    g.DrawArc(pen1b, xx + lsl - st1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g.DrawArc(pen1b, xx + lsl - st1.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                If Strings.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) + "   "
                                    k1 = st.IndexOf("£")
                                    st1 = Strings.Left(st, k1)
                                    st2 = ""
                                    For k2 = 1 To st1.Length + 2
                                        st2 = st2 + " "
                                    Next
                                    st = st.Remove(0, k1) + st2
                                    g.DrawString(st1, fnti, Brushes.Black, xx + lsl + 3, yy)
                                    ' In this branch a two-character span adds 64 pixels and 2
                                    ' columns.
                                    If st1.Length = LenB(st1) Then
                                        lsl = lsl + st1.Length * 32
                                        lrr = lrr + st1.Length
                                    Else
                                        lsl = lsl + (LenB(st1) - st1.Length) * 32 + (st1.Length - (LenB(st1) - st1.Length)) * 14
                                        lrr = lrr + (LenB(st1) - st1.Length) + (st1.Length - (LenB(st1) - st1.Length)) / 2
                                    End If
                                Else
                                    If Strings.Left(st, 1) = "Æ" Then
                                        g.DrawString("+", fnt, Brushes.Black, xx + lsl + 3, yy - 2)
                                        g.DrawString("-", fnt, Brushes.Black, xx + lsl + 3, yy + 8)
                                        lsl = lsl + 17
                                        lrr = lrr + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            g.DrawString("2", fntt, Brushes.Black, xx + lsl + 3, yy)
                                            lsl = lsl + 12
                                            lrr = lrr + 1
                                        Else
                                            If Strings.Left(st, 1) = "#" Then
                                                st = st.Remove(0, 1) + " "
                                                k1 = st.IndexOf("/")
                                                st1 = Strings.Left(st, k1)
                                                st = st.Remove(0, k1 + 1) + "   　  "
                                                k1 = st.IndexOf("#")
                                                st2 = Strings.Left(st, k1)
                                                st = st.Remove(0, k1) + "    　 " + Space(st1.Length + st2.Length)
                                                If st1 = "0" Then
                                                    g.DrawString("0", fnt, Brushes.Black, xx + lsl, yy)
                                                    lsl = lsl + 15
                                                    lrr = lrr + 1
                                                Else
                                                    ' Example: #7/1# draws just 7, taking 15 pixels and
                                                    ' one column.
                                                    If st2 = "1" Then
                                                        g.DrawString(st1, fnt, Brushes.Black, xx + lsl, yy)
                                                        lsl = lsl + st1.Length * 15
                                                        lrr = lrr + st1.ToString.Length
                                                    Else
                                                        If st1.ToString.Length < st2.ToString.Length Then
                                                            len = (st2.ToString.Length - st1.ToString.Length) * 7
                                                            If st1 = "x" Then
                                                                g.DrawString(st1.ToString, fnt, Brushes.Black, xx + lsl + 5 + len, yy - 12 - 5)
                                                            Else
                                                                g.DrawString(st1.ToString, fnt, Brushes.Black, xx + lsl + 5 + len, yy - 12)
                                                            End If
                                                            g.DrawString(st2.ToString, fnt, Brushes.Black, xx + lsl + 5, 23 + yy - 12)
                                                            len3 = st2.ToString.Length * 13 + 5
                                                            g.DrawLine(pen1b, xx + lsl + 5, 25 + yy - 12, xx + lsl + len3 + 7, 25 + yy - 12)
                                                            lsl = lsl + len3 + 7 + 5
                                                            lrr = lrr + st2.ToString.Length + 1
                                                        Else
                                                            ' Example: #3/4# has equal lengths, so len is 0. The
                                                            ' numerator and denominator both start at xx+5, the
                                                            ' bar runs 18 pixels from xx+5 to xx+25, lsl gains
                                                            ' 30 and lrr gains 2.
                                                            len = (st1.ToString.Length - st2.ToString.Length) * 7
                                                            k = xx + lsl + 5
                                                            l00 = 0
                                                            l1 = 0
                                                            lr = 0
                                                            lrr0 = 0
                                                            ko = 0
                                                            For sp1 = 0 To st1.Length - 1
                                                                If st1.Substring(sp1, 1) = "√" Then
                                                                    g.DrawString("√", fnt, Brushes.Black, k, yy - 12)
                                                                    l1 = k + 15 + 5
                                                                    k = k + 15 + 2
                                                                    l00 = 6
                                                                    lrr0 = 2
                                                                    ko = 0
                                                                Else
                                                                    If st1.Substring(sp1, 1) = "Æ" Then
                                                                        g.DrawString("+", fnt, Brushes.Black, k, yy - 14)
                                                                        g.DrawString("-", fnt, Brushes.Black, k, yy - 4)
                                                                        k = k + 14
                                                                    Else
                                                                        g.DrawString(st1.Substring(sp1, 1), fnt, Brushes.Black, k, yy - 12)
                                                                        k = k + 14
                                                                    End If
                                                                    If l00 = 6 Then
                                                                        If st1.Substring(sp1, 1) = "+" Or st1.Substring(sp1, 1) = "-" Then
                                                                            ko = k + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                            If l00 = 6 Then
                                                                lr = k + 5
                                                                ' Example: #√2+1/3# sets ko when the + is drawn at
                                                                ' k0+31, so ko = k0+36. The overline covers √2 from
                                                                ' k0+20 and stops 5 pixels into the +, leaving the 1
                                                                ' uncovered.
                                                                If lr > ko And ko > 0 Then
                                                                    g.DrawLine(pen1b, l1, yy - 11, ko, yy - 11)
                                                                Else
                                                                    g.DrawLine(pen1b, l1, yy - 11, lr, yy - 11)
                                                                End If
                                                            End If
                                                            If st2 = "x" Then
                                                                g.DrawString(st2.ToString, fntcc, Brushes.Black, xx + lsl + 5 + len + lrr0, 23 + yy - 12 - 5)
                                                            Else
                                                                g.DrawString(st2.ToString, fnt, Brushes.Black, xx + lsl + 5 + len + lrr0, 23 + yy - 12)
                                                            End If
                                                            len3 = st1.ToString.Length * 13 + 5

                                                            g.DrawLine(pen1b, xx + lsl + 5, 25 + yy - 12, xx + lsl + len3 + 7 + l00, 25 + yy - 12)
                                                            lsl = lsl + len3 + 7 + 5 + l00
                                                            lrr = lrr + st1.ToString.Length + 1

                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' Each narrow character here takes 14 pixels, so for
                                                ' larger su the pixel limit is reached before the
                                                ' column limit.
                                                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + lsl, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then

                                                    lsl = lsl + 14
                                                    lrr = lrr + 1
                                                Else
                                                    'グラムで文字幅を調節するとマシになる
                                                    If Strings.Left(st, 1) = "°" Then
                                                        lsl = lsl + 12
                                                    Else
                                                        lsl = lsl + 28
                                                    End If

                                                    lrr = lrr + 2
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
            ' Example: with su = 20, a run of narrow 14-pixel characters breaks after 39 of them,
            ' since 39*14 = 546 passes 540 while lrr is still 39.
            If lrr >= su * 2 Or lsl > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The hung punctuation is drawn at the current lsl, just past the last item,
                    ' and adds nothing to the next line's counters.
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + lsl, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sp1 = lsl
                lrr = 0
                yy = yy + ljj

                lsl = 0
            End If
            ' Remove(0, 1) throws ArgumentOutOfRangeException on an empty string; the spaces
            ' appended by the span and punctuation branches keep st non-empty on every pass.
            st = st.Remove(0, 1)
        Next

    End Sub
End Class
