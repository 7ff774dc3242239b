' Renders a compact markup string onto a Graphics surface as typeset math-style text, advancing a
' pen position across each line and wrapping to new lines. gyou4 and gyou2 hold the same logic:
' gyou4 draws on g4 and gyou2 on g, and both use the shared fonts fnt, fntcc, fntt and fnti and
' the pen pen1b. Each call walks a local copy of st and consumes characters from its front. A
' plain character, a paired-marker group or a whole fraction is each handled inside a single loop
' pass. A horizontal offset (yy2) and a width count (su2) decide when to drop 40 pixels to the
' next line.
Partial Public Class Form81
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Draws st starting at (xx, yy) on g4 and wraps after su full-width characters' worth of text.
    ''' Lowercase a–z use fntcc, ~ and ^ draw a small 3 and 2, &amp;…&amp; is a square root, @…@ a
    ''' plain group, ¢…¢ a group with an arc, £…£ a group in fnti, Æ a stacked plus-minus and
    ''' #num/den# a fraction; anything else is drawn as one character. Each paired marker needs its
    ''' closing partner, because otherwise IndexOf returns -1 and Strings.Left throws on the
    ''' negative length.
    ''' </summary>
    Sub gyou4(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim yy2, su2, jj, jj2, jj3 As Integer
        Dim fraction, sisiki As String
        ' Vertical step between wrapped lines, in pixels.
        Dim sss As Integer = 40
        ' Shifts the working baseline down 12, so fraction numerators drawn at yy - 12 land on the
        ' caller's y and denominators land 23 pixels below it.
        yy = 12 + yy
        ' yy2 is the pixel offset from xx on the current line. su2 counts width units on that
        ' line, 1 for most half-width glyphs and 2 for wide ones, and the wrap check compares it
        ' against su * 2.
        yy2 = 0
        su2 = 0
        Dim r, renzoku, keisansiki, anobai, kuisaki As Integer
        Dim iii, ruto, shinan, shinsui, sspace, idou As Integer
        Dim rr, rr2, s1, s2 As String

        ' The pass count is fixed from the original length. Every token uses one pass however many
        ' characters it spans, so each multi-character branch pads st with spaces to keep the
        ' Remove(0, 1) at the bottom from running out. Leftover padding is drawn as ordinary
        ' spaces in the remaining passes.
        renzoku = st.Length
        For i = 1 To renzoku
            '　文字数分
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                ' Lowercase letters are drawn 6 pixels higher in fntcc. m and w advance 22 pixels,
                ' and other letters advance 15.
                g4.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + yy2, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    yy2 = yy2 + 22
                Else
                    yy2 += 15
                End If
                su2 += 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    ' ~ draws a small 3 in fntt and advances 12 pixels.
                    g4.DrawString("3", fntt, Brushes.Black, xx + yy2 + 3, yy)
                    yy2 = yy2 + 12
                    su2 += 1
                Else
                    If Strings.Left(st, 1) = "&" Then '開平
                        ' Drops the opening & and pads 3 spaces to make up for the extra
                        ' characters this pass consumes. The text up to the closing & then becomes
                        ' the radicand sisiki.
                        st = st.Remove(0, 1) + "   "
                        kuisaki = st.IndexOf("&")
                        sisiki = Strings.Left(st, kuisaki)
                        rr = ""
                        For ii = 1 To sisiki.Length + 2
                            rr += " "
                        Next
                        ' Removes the radicand and pads by its length plus 2, which leaves the
                        ' closing & at index 0 for the Remove at the end of the pass.
                        st = st.Remove(0, kuisaki) + rr
                        g4.DrawString("√", fnt, Brushes.Black, xx + yy2 + 3, yy)
                        g4.DrawString(sisiki, fnt, Brushes.Black, xx + yy2 + 3 + 19, yy)
                        ' Example with xx = 100, yy2 = 0 and radicand 12: √ is drawn at 103 and 12
                        ' at 122, yy2 becomes 2*16 + 24 = 56, and the bar runs from 124 to 156,
                        ' covering only the radicand's 32 pixels.
                        yy2 = yy2 + sisiki.Length * 16 + 24
                        su2 = su2 + sisiki.Length + 1
                        g4.DrawLine(pen1b, xx + yy2 - sisiki.Length * 16, yy + 1, xx + yy2, yy + 1)
                    Else
                        ' @…@ draws the enclosed text in fnt as one piece, 16 pixels per
                        ' character, with no decoration.
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) + "   "
                            kuisaki = st.IndexOf("@")
                            sisiki = Strings.Left(st, kuisaki)
                            rr = ""
                            For ii = 1 To sisiki.Length + 2
                                rr += " "
                            Next
                            st = st.Remove(0, kuisaki) + rr
                            g4.DrawString(sisiki, fnt, Brushes.Black, xx + yy2 + 3, yy)
                            yy2 = yy2 + sisiki.Length * 16
                            su2 = su2 + sisiki.Length
                        Else
                            ' ¢…¢ draws the group and then an arc over its right end. The sweep
                            ' from 185 to 355 degrees stays in the upper half of the ellipse.
                            If Strings.Left(st, 1) = "¢" Then 'アンダーライン
                                st = st.Remove(0, 1) + "   "
                                kuisaki = st.IndexOf("¢")
                                sisiki = Strings.Left(st, kuisaki)
                                rr = ""
                                For ii = 1 To sisiki.Length + 2
                                    rr += " "
                                Next
                                st = st.Remove(0, kuisaki) + rr
                                g4.DrawString(sisiki, fnt, Brushes.Black, xx + yy2 + 3, yy)
                                yy2 = yy2 + sisiki.Length * 16
                                su2 = su2 + sisiki.Length
                                If sisiki.Length = 2 Then
                                    ' For two characters, a 24 x 10 ellipse starts 24 pixels
                                    ' before the new yy2. For any other length, a 40 x 10 ellipse
                                    ' starts Length*8 + 17 pixels back, which is 41 for three
                                    ' characters.
                                    g4.DrawArc(pen1b, xx + yy2 - sisiki.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g4.DrawArc(pen1b, xx + yy2 - sisiki.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else

                                ' £…£ draws the group in fnti and gives it wider spacing than the
                                ' other groups.
                                If Strings.Left(st, 1) = "£" Then '2段式　
                                    st = st.Remove(0, 1) + "   "
                                    kuisaki = st.IndexOf("£")
                                    sisiki = Strings.Left(st, kuisaki)
                                    rr = ""
                                    For ii = 1 To sisiki.Length + 2
                                        rr += " "
                                    Next
                                    st = st.Remove(0, kuisaki) + rr
                                    g4.DrawString(sisiki, fnti, Brushes.Black, xx + yy2 + 3, yy)
                                    ' When LenB equals Length, each character gets 32 pixels and 1
                                    ' width unit.
                                    If sisiki.Length = LenB(sisiki) Then
                                        yy2 = yy2 + sisiki.Length * 32
                                        su2 = su2 + sisiki.Length
                                    Else
                                        ' Otherwise d = LenB - Length characters get 32 pixels
                                        ' each and the remaining Length - d get 14 each. Example:
                                        ' Length 3 and LenB 4 give d = 1 and an advance of 32 +
                                        ' 2*14 = 60.
                                        yy2 = yy2 + (LenB(sisiki) - sisiki.Length) * 32 + (sisiki.Length - (LenB(sisiki) - sisiki.Length)) * 14
                                        ' The / is floating-point division, so the sum is rounded
                                        ' when it is stored back into the Integer su2. With Length
                                        ' 3 and d = 1 the result is 1 + 2/2 = 2, and a half result
                                        ' rounds to the nearest even integer.
                                        su2 = su2 + (LenB(sisiki) - sisiki.Length) + (sisiki.Length - (LenB(sisiki) - sisiki.Length)) / 2
                                    End If
                                Else
                                    If Strings.Left(st, 1) = "Æ" Then '±
                                        ' Æ stands for ±: a plus raised 2 pixels and a minus
                                        ' lowered 8, stacked in one 17-pixel slot.
                                        g4.DrawString("+", fnt, Brushes.Black, xx + yy2 + 3, yy - 2) '12-2
                                        g4.DrawString("-", fnt, Brushes.Black, xx + yy2 + 3, yy + 8) '12+8
                                        yy2 = yy2 + 17
                                        su2 = su2 + 1
                                    Else
                                        ' ^ draws a small 2 in fntt as an exponent, in the same
                                        ' way ~ draws its 3.
                                        If Strings.Left(st, 1) = "^" Then 'べき乗
                                            g4.DrawString("2", fntt, Brushes.Black, xx + yy2 + 3, yy)
                                            yy2 = yy2 + 12
                                            su2 = su2 + 1
                                        Else
                                            ' #num/den# builds a stacked fraction. fraction takes
                                            ' the text before /, which is the numerator, and
                                            ' sisiki takes the text up to the closing #, which is
                                            ' the denominator.
                                            If Strings.Left(st, 1) = "#" Then
                                                st = st.Remove(0, 1) + " "
                                                kuisaki = st.IndexOf("/")
                                                fraction = Strings.Left(st, kuisaki)
                                                ' Each removal is followed by padding that includes
                                                ' ChrW(&H3000), the ideographic space, so the string
                                                ' stays long enough for the fixed pass count. These
                                                ' padding characters are drawn later by the
                                                ' single-character branch.
                                                st = st.Remove(0, kuisaki + 1) & "   " & ChrW(&H3000) & "  "

                                                kuisaki = st.IndexOf("#")
                                                sisiki = Strings.Left(st, kuisaki)
                                                ' After this removal the closing # sits at index 0,
                                                ' and the Remove at the bottom of the pass discards
                                                ' it.
                                                st = st.Remove(0, kuisaki) & "    " & ChrW(&H3000) & " "
                                                ' A numerator of 0 collapses the fraction to a plain
                                                ' 0.
                                                If fraction = "0" Then
                                                    g4.DrawString("0", fnt, Brushes.Black, xx + yy2, yy)
                                                    yy2 = yy2 + 15
                                                    su2 = su2 + 1
                                                Else
                                                    ' A denominator of 1 prints the numerator inline
                                                    ' with no bar, at 15 pixels per character.
                                                    If sisiki = "1" Then
                                                        g4.DrawString(fraction, fnt, Brushes.Black, xx + yy2, yy)
                                                        yy2 = yy2 + fraction.Length * 15
                                                        su2 = su2 + fraction.ToString.Length
                                                    Else
                                                        ' A numerator shorter than the denominator is
                                                        ' centered over it by shifting it 7 pixels per
                                                        ' character of length difference. Equal lengths fall
                                                        ' to the other branch, where the shift is 0.
                                                        If fraction.ToString.Length < sisiki.ToString.Length Then
                                                            'if 比較する値が大きいと無理、他にも当てはまる不等号の関数
                                                            keisansiki = (sisiki.ToString.Length - fraction.ToString.Length) * 7
                                                            ' A lone x numerator is raised a further 5 pixels.
                                                            If fraction = "x" Then
                                                                g4.DrawString(fraction.ToString, fnt, Brushes.Black, xx + yy2 + 5 + keisansiki, yy - 12 - 5)
                                                            Else
                                                                g4.DrawString(fraction.ToString, fnt, Brushes.Black, xx + yy2 + 5 + keisansiki, yy - 12)
                                                            End If
                                                            ' The denominator is drawn at yy + 11 and the bar at
                                                            ' yy + 13, both relative to the shifted baseline.
                                                            g4.DrawString(sisiki.ToString, fnt, Brushes.Black, xx + yy2 + 5, 23 + yy - 12)
                                                            ' Bar length follows the denominator: 13 pixels per
                                                            ' character plus 5, with 2 more added in DrawLine. A
                                                            ' 3-character denominator gives anobai = 44, a
                                                            ' 46-pixel bar and a yy2 advance of 56.
                                                            anobai = sisiki.ToString.Length * 13 + 5
                                                            g4.DrawLine(pen1b, xx + yy2 + 5, 25 + yy - 12, xx + yy2 + anobai + 7, 25 + yy - 12)
                                                            yy2 = yy2 + anobai + 7 + 5
                                                            su2 = su2 + sisiki.ToString.Length + 1
                                                        Else
                                                            ' When the numerator is at least as long as the
                                                            ' denominator, it is drawn one character at a time
                                                            ' from iii so that √ and Æ inside it can be handled.
                                                            ' The denominator is then centered under it.
                                                            keisansiki = (fraction.ToString.Length - sisiki.ToString.Length) * 7
                                                            iii = xx + yy2 + 5
                                                            ruto = 0
                                                            shinan = 0
                                                            shinsui = 0
                                                            sspace = 0
                                                            idou = 0
                                                            For j = 0 To (fraction.Length - 1)
                                                                ' √ opens a radical. shinan marks where its bar
                                                                ' starts, ruto adds 6 pixels to the fraction width
                                                                ' and sspace shifts the denominator 2 pixels. idou
                                                                ' is cleared here, so with several √ only the bar of
                                                                ' the last one is drawn.
                                                                If fraction.Substring(j, 1) = "√" Then
                                                                    g4.DrawString("√", fnt, Brushes.Black, iii, yy - 12)
                                                                    shinan = iii + 15 + 5
                                                                    iii = iii + 15 + 2
                                                                    ruto = 6
                                                                    sspace = 2
                                                                    idou = 0
                                                                Else
                                                                    If fraction.Substring(j, 1) = "Æ" Then '±
                                                                        g4.DrawString("+", fnt, Brushes.Black, iii, yy - 14)
                                                                        g4.DrawString("-", fnt, Brushes.Black, iii, yy - 4)
                                                                        iii = iii + 14
                                                                    Else

                                                                        g4.DrawString(fraction.Substring(j, 1), fnt, Brushes.Black, iii, yy - 12)
                                                                        iii = iii + 14
                                                                    End If
                                                                    ' Inside a radical, each + or - sets idou to that
                                                                    ' character's x plus 5, so the bar stops at the last
                                                                    ' such sign.
                                                                    If ruto = 6 Then
                                                                        If fraction.Substring(j, 1) = "+" Or fraction.Substring(j, 1) = "-" Then
                                                                            idou = iii + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                            ' Example with the numerator √3+1 starting at s:
                                                            ' shinan = s+20, the + gives idou = s+36 and shinsui
                                                            ' = s+64, so the bar spans s+20 to s+36 over the 3
                                                            ' only. With no + or -, idou stays 0 and the bar
                                                            ' runs to shinsui.
                                                            If ruto = 6 Then
                                                                shinsui = iii + 5
                                                                If shinsui > idou And idou > 0 Then
                                                                    g4.DrawLine(pen1b, shinan, yy - 11, idou, yy - 11)
                                                                Else
                                                                    g4.DrawLine(pen1b, shinan, yy - 11, shinsui, yy - 11)
                                                                End If
                                                            End If

                                                            ' A lone x denominator uses fntcc and is raised 5
                                                            ' pixels, matching the lowercase branch.
                                                            If sisiki = "x" Then
                                                                g4.DrawString(sisiki.ToString, fntcc, Brushes.Black, xx + yy2 + 5 + keisansiki + sspace, 23 + yy - 12 - 5)
                                                            Else
                                                                g4.DrawString(sisiki.ToString, fnt, Brushes.Black, xx + yy2 + 5 + keisansiki + sspace, 23 + yy - 12)
                                                            End If
                                                            ' Here the width comes from the numerator: 13 pixels
                                                            ' per character plus 5, with ruto added when a
                                                            ' radical was seen.
                                                            anobai = fraction.ToString.Length * 13 + 5
                                                            g4.DrawLine(pen1b, xx + yy2 + 5, 25 + yy - 12, xx + yy2 + anobai + 7 + ruto, 25 + yy - 12)
                                                            yy2 = yy2 + anobai + 7 + 5 + ruto
                                                            su2 = su2 + fraction.ToString.Length + 1
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' Any other character is drawn as is. When LenB
                                                ' equals its length it takes 14 pixels and 1 unit;
                                                ' otherwise ° takes 12 pixels and other characters
                                                ' 28, and both count as 2 units.
                                                g4.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + yy2, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    yy2 = yy2 + 14
                                                    su2 = su2 + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        yy2 = yy2 + 12
                                                    Else '全角
                                                        yy2 = yy2 + 28 ' 28
                                                    End If
                                                    su2 = su2 + 2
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
            ' Wraps when the line holds su * 2 width units or its pixel offset exceeds 27 * su.
            ' For su = 10, that means at 20 units or past 270 pixels.
            If su2 >= (su * 2) Or yy2 > (27 * su) Then
                ' st still starts with the character or closing marker just drawn, so Mid(st, 2,
                ' 1) is the next one. A following period or comma is drawn at the end of this line
                ' so that it does not start the next.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g4.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + yy2, yy)
                    ' Appending a space before dropping the current character keeps the length
                    ' unchanged and leaves the punctuation at index 0 for the Remove below.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                jj = yy2
                su2 = 0
                yy = sss + yy

                yy2 = 0
            End If
            ' Consumes the current character, or the closing marker for groups and fractions.
            st = st.Remove(0, 1)
        Next

    End Sub

    ''' <summary>
    ''' Same layout rules as gyou4, drawing on g instead of g4. A change to the markup or spacing
    ''' has to be made in both methods to keep their output matching.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim yy2, su2, jj, jj2, jj3 As Integer
        Dim fraction, sisiki As String
        Dim sss As Integer = 40
        yy = 12 + yy
        yy2 = 0
        su2 = 0
        Dim r, renzoku, keisansiki, anobai, kuisaki As Integer
        Dim iii, ruto, shinan, shinsui, sspace, idou As Integer
        Dim rr, rr2, s1, s2 As String

        ' As in gyou4, each token takes one pass, and the pass count is fixed from the original
        ' length.
        renzoku = st.Length
        For i = 1 To renzoku
            '　文字数分
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + yy2, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    yy2 = yy2 + 22
                Else
                    yy2 += 15
                End If
                su2 += 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g.DrawString("3", fntt, Brushes.Black, xx + yy2 + 3, yy)
                    yy2 = yy2 + 12
                    su2 += 1
                Else
                    ' Square-root group, with the same padding and the same 56-pixel example as in
                    ' gyou4.
                    If Strings.Left(st, 1) = "&" Then '開平
                        st = st.Remove(0, 1) + "   "
                        kuisaki = st.IndexOf("&")
                        sisiki = Strings.Left(st, kuisaki)
                        rr = ""
                        For ii = 1 To sisiki.Length + 2
                            rr += " "
                        Next
                        st = st.Remove(0, kuisaki) + rr
                        g.DrawString("√", fnt, Brushes.Black, xx + yy2 + 3, yy)
                        g.DrawString(sisiki, fnt, Brushes.Black, xx + yy2 + 3 + 19, yy)
                        yy2 = yy2 + sisiki.Length * 16 + 24
                        su2 = su2 + sisiki.Length + 1
                        g.DrawLine(pen1b, xx + yy2 - sisiki.Length * 16, yy + 1, xx + yy2, yy + 1)
                    Else
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) + "   "
                            kuisaki = st.IndexOf("@")
                            sisiki = Strings.Left(st, kuisaki)
                            rr = ""
                            For ii = 1 To sisiki.Length + 2
                                rr += " "
                            Next
                            st = st.Remove(0, kuisaki) + rr
                            g.DrawString(sisiki, fnt, Brushes.Black, xx + yy2 + 3, yy)
                            yy2 = yy2 + sisiki.Length * 16
                            su2 = su2 + sisiki.Length
                        Else
                            ' Draws an arc over the group's right end, in the upper half of the
                            ' ellipse.
                            If Strings.Left(st, 1) = "¢" Then 'アンダーライン
                                st = st.Remove(0, 1) + "   "
                                kuisaki = st.IndexOf("¢")
                                sisiki = Strings.Left(st, kuisaki)
                                rr = ""
                                For ii = 1 To sisiki.Length + 2
                                    rr += " "
                                Next
                                st = st.Remove(0, kuisaki) + rr
                                g.DrawString(sisiki, fnt, Brushes.Black, xx + yy2 + 3, yy)
                                yy2 = yy2 + sisiki.Length * 16
                                su2 = su2 + sisiki.Length
                                If sisiki.Length = 2 Then
                                    g.DrawArc(pen1b, xx + yy2 - sisiki.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g.DrawArc(pen1b, xx + yy2 - sisiki.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else

                                ' Same LenB-based width split as in gyou4, with su2 rounded after
                                ' the floating-point division.
                                If Strings.Left(st, 1) = "£" Then '2段式　
                                    st = st.Remove(0, 1) + "   "
                                    kuisaki = st.IndexOf("£")
                                    sisiki = Strings.Left(st, kuisaki)
                                    rr = ""
                                    For ii = 1 To sisiki.Length + 2
                                        rr += " "
                                    Next
                                    st = st.Remove(0, kuisaki) + rr
                                    g.DrawString(sisiki, fnti, Brushes.Black, xx + yy2 + 3, yy)
                                    If sisiki.Length = LenB(sisiki) Then
                                        yy2 = yy2 + sisiki.Length * 32
                                        su2 = su2 + sisiki.Length
                                    Else
                                        yy2 = yy2 + (LenB(sisiki) - sisiki.Length) * 32 + (sisiki.Length - (LenB(sisiki) - sisiki.Length)) * 14
                                        su2 = su2 + (LenB(sisiki) - sisiki.Length) + (sisiki.Length - (LenB(sisiki) - sisiki.Length)) / 2
                                    End If
                                Else
                                    If Strings.Left(st, 1) = "Æ" Then '±
                                        g.DrawString("+", fnt, Brushes.Black, xx + yy2 + 3, yy - 2) '12-2
                                        g.DrawString("-", fnt, Brushes.Black, xx + yy2 + 3, yy + 8) '12+8
                                        yy2 = yy2 + 17
                                        su2 = su2 + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then 'べき乗
                                            g.DrawString("2", fntt, Brushes.Black, xx + yy2 + 3, yy)
                                            yy2 = yy2 + 12
                                            su2 = su2 + 1
                                        Else
                                            ' Fraction: the numerator comes before / and the
                                            ' denominator runs up to the closing #, both removals
                                            ' padded with spaces and ideographic spaces.
                                            If Strings.Left(st, 1) = "#" Then
                                                st = st.Remove(0, 1) + " "
                                                kuisaki = st.IndexOf("/")
                                                fraction = Strings.Left(st, kuisaki)
                                                st = st.Remove(0, kuisaki + 1) & "   " & ChrW(&H3000) & "  "

                                                kuisaki = st.IndexOf("#")
                                                sisiki = Strings.Left(st, kuisaki)
                                                st = st.Remove(0, kuisaki) & "    " & ChrW(&H3000) & " "
                                                If fraction = "0" Then
                                                    g.DrawString("0", fnt, Brushes.Black, xx + yy2, yy)
                                                    yy2 = yy2 + 15
                                                    su2 = su2 + 1
                                                Else
                                                    If sisiki = "1" Then
                                                        g.DrawString(fraction, fnt, Brushes.Black, xx + yy2, yy)
                                                        yy2 = yy2 + fraction.Length * 15
                                                        su2 = su2 + fraction.ToString.Length
                                                    Else
                                                        If fraction.ToString.Length < sisiki.ToString.Length Then
                                                            'if 比較する値が大きいと無理、他にも当てはまる不等号の関数
                                                            keisansiki = (sisiki.ToString.Length - fraction.ToString.Length) * 7
                                                            If fraction = "x" Then
                                                                g.DrawString(fraction.ToString, fnt, Brushes.Black, xx + yy2 + 5 + keisansiki, yy - 12 - 5)
                                                            Else
                                                                g.DrawString(fraction.ToString, fnt, Brushes.Black, xx + yy2 + 5 + keisansiki, yy - 12)
                                                            End If
                                                            g.DrawString(sisiki.ToString, fnt, Brushes.Black, xx + yy2 + 5, 23 + yy - 12)
                                                            anobai = sisiki.ToString.Length * 13 + 5
                                                            g.DrawLine(pen1b, xx + yy2 + 5, 25 + yy - 12, xx + yy2 + anobai + 7, 25 + yy - 12)
                                                            yy2 = yy2 + anobai + 7 + 5
                                                            su2 = su2 + sisiki.ToString.Length + 1
                                                        Else
                                                            keisansiki = (fraction.ToString.Length - sisiki.ToString.Length) * 7
                                                            iii = xx + yy2 + 5
                                                            ruto = 0
                                                            shinan = 0
                                                            shinsui = 0
                                                            sspace = 0
                                                            idou = 0
                                                            ' Walks the numerator and tracks a √ bar that stops
                                                            ' at the last + or - after the most recent √.
                                                            For j = 0 To (fraction.Length - 1)
                                                                If fraction.Substring(j, 1) = "√" Then
                                                                    g.DrawString("√", fnt, Brushes.Black, iii, yy - 12)
                                                                    shinan = iii + 15 + 5
                                                                    iii = iii + 15 + 2
                                                                    ruto = 6
                                                                    sspace = 2
                                                                    idou = 0
                                                                Else
                                                                    If fraction.Substring(j, 1) = "Æ" Then '±
                                                                        g.DrawString("+", fnt, Brushes.Black, iii, yy - 14)
                                                                        g.DrawString("-", fnt, Brushes.Black, iii, yy - 4)
                                                                        iii = iii + 14
                                                                    Else

                                                                        g.DrawString(fraction.Substring(j, 1), fnt, Brushes.Black, iii, yy - 12)
                                                                        iii = iii + 14
                                                                    End If
                                                                    If ruto = 6 Then
                                                                        If fraction.Substring(j, 1) = "+" Or fraction.Substring(j, 1) = "-" Then
                                                                            idou = iii + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                            ' Draws the radical bar from shinan to idou when a +
                                                            ' or - was found, and otherwise to shinsui.
                                                            If ruto = 6 Then
                                                                shinsui = iii + 5
                                                                If shinsui > idou And idou > 0 Then
                                                                    g.DrawLine(pen1b, shinan, yy - 11, idou, yy - 11)
                                                                Else
                                                                    g.DrawLine(pen1b, shinan, yy - 11, shinsui, yy - 11)
                                                                End If
                                                            End If

                                                            If sisiki = "x" Then
                                                                g.DrawString(sisiki.ToString, fntcc, Brushes.Black, xx + yy2 + 5 + keisansiki + sspace, 23 + yy - 12 - 5)
                                                            Else
                                                                g.DrawString(sisiki.ToString, fnt, Brushes.Black, xx + yy2 + 5 + keisansiki + sspace, 23 + yy - 12)
                                                            End If
                                                            anobai = fraction.ToString.Length * 13 + 5
                                                            g.DrawLine(pen1b, xx + yy2 + 5, 25 + yy - 12, xx + yy2 + anobai + 7 + ruto, 25 + yy - 12)
                                                            yy2 = yy2 + anobai + 7 + 5 + ruto
                                                            su2 = su2 + fraction.ToString.Length + 1
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' Single character: 14 pixels and 1 unit, or 12
                                                ' pixels for ° and 28 for others, each with 2 units.
                                                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + yy2, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    yy2 = yy2 + 14
                                                    su2 = su2 + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        yy2 = yy2 + 12
                                                    Else '全角
                                                        yy2 = yy2 + 28 ' 28
                                                    End If
                                                    su2 = su2 + 2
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
            ' Wrap check with the same su * 2 unit limit and 27 * su pixel limit, pulling a
            ' following period or comma onto this line.
            If su2 >= (su * 2) Or yy2 > (27 * su) Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + yy2, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                jj = yy2
                su2 = 0
                yy = sss + yy

                yy2 = 0
            End If
            ' Consumes the current character or closing marker.
            st = st.Remove(0, 1)
        Next

    End Sub
End Class
