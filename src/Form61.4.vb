' Lays out a string that mixes ordinary text with marker-delimited math notation and draws it,
' wrapping, onto a drawing surface: pg for gyou2pg and g3 for gyou23. Each routine walks the
' string from the front and, on each pass, uses up one character or one whole marked segment: a
' radical, a fraction, an arched or plain run, or a run in another font. Each pass advances a
' pixel offset x and a width count n, in which narrow characters count 1 and wide ones 2. A new
' row starts 40 px lower once either value passes the limit set by su. Both routines read the
' class fields fnt, fntcc, fntt, fnti and pen1b, so these and the target surface must be set
' before a call; the two differ only in their target and in two small layout details.
Partial Public Class Form61
    Inherits Form

    ''' <summary>
    ''' Draws st on pg starting at (xx, yy+12), one row per pass of the wrap test. With su = 20, a
    ''' row ends once n reaches 40 or x exceeds 540 px.
    ''' </summary>
    Public Sub gyou2pg(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim x, n As Integer
        ' Row pitch: each wrap adds this to yy.
        Dim gyoutei As Integer = 40
        ' With this shift, a fraction numerator, drawn at yy-12, lands on the caller's yy.
        yy = 12 + yy
        x = 0 : n = 0
        Dim n1, n3, n4, n4a, n4b, n5, n6, n7, n8, n10 As Integer
        Dim moji1, moji2 As String
        Dim s2 As String
        Dim l As Integer = st.Length
        ' The loop runs once per character of the original text, but the marker branches use up a
        ' whole segment in one pass. They append spaces to st to keep it from running out before
        ' the pass count ends, because the final Remove(0,1) throws on an empty string. A fraction
        ' uses len(num)+len(den)+3 characters and appends 13 plus len(num)+len(den).
        For i As Integer = 1 To l
            ' A lowercase letter is drawn in fntcc, 6 px above the row, and counts as one narrow
            ' unit. Letters m and w advance 22 px and all others 15 px.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                pg.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                n = n + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                ' "~" and "^" (below) draw a "3" or "2" in fntt just after the previous glyph and
                ' advance only 12 px.
                pg.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' Handles a "&radicand&" segment. A missing closing "&" makes IndexOf return -1,
                ' and Left then throws. The closing marker stays at the front of st and is dropped
                ' by the Remove at the end of the pass.
                st = st.Remove(0, 1) & "   "
                n1 = st.IndexOf("&")
                moji1 = Microsoft.VisualBasic.Left(st, n1)
                s2 = ""
                For ii As Integer = 1 To moji1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, n1) & s2
                pg.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                pg.DrawString(moji1, fnt, Brushes.Black, xx + x + 3 + 19, yy)
                ' The radical sign takes 19 px before the radicand and 24 px in total, besides 16
                ' px per radicand character. For "&12&", x grows by 56 and n by 3.
                x = x + moji1.Length * 16 + 24
                n = n + moji1.Length + 1
                ' Runs after x has advanced, so the overline is measured back from the new x and
                ' spans only the final len*16 px at yy+1, over the radicand.
                pg.DrawLine(pen1b, xx + x - moji1.Length * 16, yy + 1, xx + x, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                ' An "@text@" run is drawn plainly in fnt at 16 px per character, with no
                ' decoration.
                st = st.Remove(0, 1) & "   "
                n1 = st.IndexOf("@")
                moji1 = Microsoft.VisualBasic.Left(st, n1)
                s2 = ""
                For ii As Integer = 1 To moji1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, n1) & s2
                pg.DrawString(moji1, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + moji1.Length * 16
                n = n + moji1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                ' A "¢text¢" run is laid out like "@" but gets an arch over it.
                st = st.Remove(0, 1) & "   "
                n1 = st.IndexOf("¢")
                moji1 = Microsoft.VisualBasic.Left(st, n1)
                s2 = ""
                For ii As Integer = 1 To moji1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, n1) & s2
                pg.DrawString(moji1, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + moji1.Length * 16
                n = n + moji1.Length
                ' A start of 185° and a sweep of 170° give the upper part of the ellipse. For two
                ' characters x has grown by 32, and the 24-px box starts at x-24, so the arch
                ' covers the right 24 px. Other lengths use a 40-px box; for three characters it
                ' spans x-41 to x-1.
                If moji1.Length = 2 Then
                    pg.DrawArc(pen1b, xx + x - moji1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                Else
                    pg.DrawArc(pen1b, xx + x - moji1.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                End If
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "£" Then
                ' A "£text£" run is drawn in fnti.
                st = st.Remove(0, 1) & "   "
                n1 = st.IndexOf("£")
                moji1 = Microsoft.VisualBasic.Left(st, n1)
                s2 = ""
                For ii As Integer = 1 To moji1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, n1) & s2
                pg.DrawString(moji1, fnti, Brushes.Black, xx + x + 3, yy)
                ' If LenB equals the length, every character takes 32 px and one unit. Otherwise
                ' LenB-Length characters are taken as wide (32 px, one unit each) and the rest as
                ' narrow (14 px, half a unit). For length 5 and LenB 7, x += 64+42 = 106, and n +=
                ' 2+1.5, which becomes 4 when stored in the Integer n.
                If moji1.Length = LenB(moji1) Then
                    x = x + moji1.Length * 32
                    n = n + moji1.Length
                Else
                    x = x + (LenB(moji1) - moji1.Length) * 32 + (moji1.Length - (LenB(moji1) - moji1.Length)) * 14
                    n = n + (LenB(moji1) - moji1.Length) + (moji1.Length - (LenB(moji1) - moji1.Length)) / 2
                End If

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' "Æ" stacks a "+" over a "-" in one 17-px cell.
                pg.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                pg.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                pg.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                ' Parses "#num/den#". The numerator is the text up to the first "/", and the
                ' denominator is the text up to the closing "#". Both markers must be present, or
                ' Left throws.
                st = st.Remove(0, 1) & " "
                n1 = st.IndexOf("/")
                moji1 = Microsoft.VisualBasic.Left(st, n1)
                st = st.Remove(0, n1 + 1) & "   　  "
                n1 = st.IndexOf("#")
                moji2 = Microsoft.VisualBasic.Left(st, n1)
                st = st.Remove(0, n1) & "    　 " & Microsoft.VisualBasic.Space(moji1.Length + moji2.Length)
                ' A numerator of "0" draws just "0" and ignores the denominator. A denominator of
                ' "1" draws the numerator inline, with no bar.
                If moji1 = "0" Then
                    pg.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    n = n + 1
                ElseIf moji2 = "1" Then
                    pg.DrawString(moji1, fnt, Brushes.Black, xx + x, yy)
                    x = x + moji1.Length * 15
                    n = n + moji1.ToString.Length
                ElseIf moji1.ToString.Length < moji2.ToString.Length Then

                    ' Centers the shorter numerator by 7 px, half of a 14-px cell, for each extra
                    ' denominator character.
                    n7 = (moji2.ToString.Length - moji1.ToString.Length) * 7

                    If moji1 = "x" Then
                        pg.DrawString(moji1.ToString, fntcc, Brushes.Black, xx + x + 5 + n7, yy - 12 - 5)
                    Else
                        pg.DrawString(moji1.ToString, fnt, Brushes.Black, xx + x + 5 + n7, yy - 12)
                    End If
                    ' The denominator sits at yy+11 and the bar at yy+13. In this routine the
                    ' denominator is always drawn in fnt. For "#1/12#": n7 = 7, n4 = 31, the bar
                    ' runs from x+5 to x+38, x grows by 43 and n by 3.
                    pg.DrawString(moji2.ToString, fnt, Brushes.Black, xx + x + 5, 23 + yy - 12)

                    n4 = moji2.ToString.Length * 13 + 5
                    pg.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + n4 + 7, 25 + yy - 12)
                    x = x + n4 + 7 + 5
                    n = n + moji2.ToString.Length + 1
                Else

                    ' The numerator is at least as long as the denominator, so the denominator is
                    ' centered instead. The numerator is drawn one character at a time with cursor
                    ' n5 moving 14 px per cell, while n8, n6, n10 and n4b record any radical
                    ' inside it.
                    n7 = (moji1.ToString.Length - moji2.ToString.Length) * 7
                    n5 = xx + x + 5
                    n6 = 0
                    n8 = 0
                    n3 = 0
                    n10 = 0
                    n4b = 0
                    For j As Integer = 0 To moji1.Length - 1
                        ' A radical takes 17 px. Its overbar starts 20 px past the sign (n8), it
                        ' widens the fraction by 6 (n6) and it shifts the denominator by 2 (n10).
                        ' Resetting n4b means only signs after the latest radical count.
                        If moji1.Substring(j, 1) = "√" Then
                            pg.DrawString("√", fnt, Brushes.Black, n5, yy - 12)
                            n8 = n5 + 15 + 5
                            n5 = n5 + 15 + 2
                            n6 = 6
                            n10 = 2
                            n4b = 0
                        ElseIf moji1.Substring(j, 1) = "Æ" Then
                            pg.DrawString("+", fnt, Brushes.Black, n5, yy - 14)
                            pg.DrawString("-", fnt, Brushes.Black, n5, yy - 4)
                            n5 = n5 + 14
                        Else
                            pg.DrawString(moji1.Substring(j, 1), fnt, Brushes.Black, n5, yy - 12)
                            n5 = n5 + 14
                        End If
                        ' After a radical, each "+" or "-" sets n4b to its left edge plus 5, so
                        ' the last such sign wins.
                        If n6 = 6 Then
                            If moji1.Substring(j, 1) = "+" Or moji1.Substring(j, 1) = "-" Then
                                n4b = n5 + 5 - 14
                            End If
                        End If
                    Next
                    ' The overbar stops at the sign recorded in n4b if one followed the radical;
                    ' otherwise it runs to 5 px past the numerator. For "√2+1" starting at S: n8 =
                    ' S+20, "+" is drawn at S+31 so n4b = S+36, n5 ends at S+59 and n3 = S+64, so
                    ' the bar covers only "2".
                    If n6 = 6 Then
                        n3 = n5 + 5
                        If n3 > n4b And n4b > 0 Then
                            pg.DrawLine(pen1b, n8, yy - 11, n4b, yy - 11)
                        Else
                            pg.DrawLine(pen1b, n8, yy - 11, n3, yy - 11)
                        End If
                    End If
                    ' A denominator of x, 2x or 3x has its "x" in fntcc, raised 5 px and placed 15
                    ' px after the digit. Every denominator is offset by n7+n10.
                    If moji2 = "x" Then
                        pg.DrawString(moji2.ToString, fntcc, Brushes.Black, xx + x + 5 + n7 + n10, 23 + yy - 12 - 5)
                    ElseIf moji2 = "2x" Then
                        pg.DrawString("2", fnt, Brushes.Black, xx + x + 5 + n7 + n10, 23 + yy - 12)
                        pg.DrawString("x", fntcc, Brushes.Black, xx + x + 5 + n7 + n10 + 15, 23 + yy - 12 - 5)
                    ElseIf moji2 = "3x" Then
                        pg.DrawString("3", fnt, Brushes.Black, xx + x + 5 + n7 + n10, 23 + yy - 12)
                        pg.DrawString("x", fntcc, Brushes.Black, xx + x + 5 + n7 + n10 + 15, 23 + yy - 12 - 5)
                    Else
                        pg.DrawString(moji2.ToString, fnt, Brushes.Black, xx + x + 5 + n7 + n10, 23 + yy - 12)
                    End If

                    ' The bar takes 13 px per numerator character plus 5, widened by n6, and x
                    ' then skips 12 px more. For "#√2+1/3#": n4 = 57, the bar runs from x+5 to
                    ' x+75, x grows by 80 and n by 5.
                    n4 = moji1.ToString.Length * 13 + 5
                    pg.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + n4 + 7 + n6, 25 + yy - 12)
                    x = x + n4 + 7 + 5 + n6
                    n = n + moji1.ToString.Length + 1
                End If
            Else
                ' Any other character is drawn in fnt. If LenB equals its length it is narrow (14
                ' px, one unit); otherwise it is wide (28 px, two units), except "°", which
                ' advances only 12 px.
                pg.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    x = x + 14
                    n = n + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    n = n + 2
                End If

            End If
            ' The test comes after drawing, so the item that crosses the limit stays on the
            ' current row.
            If n >= su * 2 Or x > 27 * su Then
                ' If the next character is one of these punctuation marks, it hangs at the end of
                ' this row instead of opening the next. The added space and this Remove, together
                ' with the Remove at the end of the pass, consume it without shortening the pass
                ' count.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then

                    pg.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                n4a = x
                n = 0
                ' Starts a new row: 40 px lower, with x and n reset.
                yy = yy + gyoutei
                x = 0
            End If
            ' Drops the character or closing marker just handled. This throws on an empty st,
            ' which the padding prevents.
            st = st.Remove(0, 1)
        Next

    End Sub
    ''' <summary>
    ''' Same layout as gyou2pg, but drawn on g3. Here "¢" always gets the 24-px arch, and in a
    ''' fraction with a shorter numerator a denominator of "x" is drawn raised in fntcc.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim x, n As Integer
        Dim gyoutei As Integer = 40
        yy = 12 + yy
        x = 0 : n = 0
        Dim n1, n3, n4, n4a, n4b, n5, n6, n7, n8, n10 As Integer
        Dim moji1, moji2 As String
        Dim s2 As String
        Dim l As Integer = st.Length
        For i As Integer = 1 To l
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                n1 = st.IndexOf("&")
                moji1 = Microsoft.VisualBasic.Left(st, n1)
                s2 = ""
                For ii As Integer = 1 To moji1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, n1) & s2
                g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                g3.DrawString(moji1, fnt, Brushes.Black, xx + x + 3 + 19, yy)
                x = x + moji1.Length * 16 + 24
                n = n + moji1.Length + 1
                g3.DrawLine(pen1b, xx + x - moji1.Length * 16, yy + 1, xx + x, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                n1 = st.IndexOf("@")
                moji1 = Microsoft.VisualBasic.Left(st, n1)
                s2 = ""
                For ii As Integer = 1 To moji1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, n1) & s2
                g3.DrawString(moji1, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + moji1.Length * 16
                n = n + moji1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                n1 = st.IndexOf("¢")
                moji1 = Microsoft.VisualBasic.Left(st, n1)
                s2 = ""
                For ii As Integer = 1 To moji1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, n1) & s2
                g3.DrawString(moji1, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + moji1.Length * 16
                n = n + moji1.Length
                ' The arch box does not depend on length. For three characters it spans x-32 to
                ' x-8 of the 48-px run.
                g3.DrawArc(pen1b, xx + x - moji1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & " "
                n1 = st.IndexOf("/")
                moji1 = Microsoft.VisualBasic.Left(st, n1)
                st = st.Remove(0, n1 + 1) & "   　  "
                n1 = st.IndexOf("#")
                moji2 = Microsoft.VisualBasic.Left(st, n1)
                st = st.Remove(0, n1) & "    　 " & Microsoft.VisualBasic.Space(moji1.Length + moji2.Length)
                If moji1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    n = n + 1
                ElseIf moji2 = "1" Then
                    g3.DrawString(moji1, fnt, Brushes.Black, xx + x, yy)
                    x = x + moji1.Length * 15
                    n = n + moji1.ToString.Length
                ElseIf moji1.ToString.Length < moji2.ToString.Length Then

                    n7 = (moji2.ToString.Length - moji1.ToString.Length) * 7

                    If moji1 = "x" Then
                        g3.DrawString(moji1.ToString, fntcc, Brushes.Black, xx + x + 5 + n7, yy - 12 - 5)
                    Else
                        g3.DrawString(moji1.ToString, fnt, Brushes.Black, xx + x + 5 + n7, yy - 12)
                    End If

                    ' A lone "x" denominator is drawn raised in fntcc, as in the longer-numerator
                    ' case.
                    If moji2 = "x" Then
                        g3.DrawString(moji2.ToString, fntcc, Brushes.Black, xx + x + 5, 23 + yy - 12 - 5)
                    Else
                        g3.DrawString(moji2.ToString, fnt, Brushes.Black, xx + x + 5, 23 + yy - 12)
                    End If

                    n4 = moji2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + n4 + 7, 25 + yy - 12)
                    x = x + n4 + 7 + 5
                    n = n + moji2.ToString.Length + 1
                Else

                    n7 = (moji1.ToString.Length - moji2.ToString.Length) * 7
                    n5 = xx + x + 5
                    n6 = 0
                    n8 = 0
                    n3 = 0
                    n10 = 0
                    n4b = 0
                    For j As Integer = 0 To moji1.Length - 1
                        If moji1.Substring(j, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, n5, yy - 12)
                            n8 = n5 + 15 + 5
                            n5 = n5 + 15 + 2
                            n6 = 6
                            n10 = 2
                            n4b = 0
                        ElseIf moji1.Substring(j, 1) = "Æ" Then
                            g3.DrawString("+", fnt, Brushes.Black, n5, yy - 14)
                            g3.DrawString("-", fnt, Brushes.Black, n5, yy - 4)
                            n5 = n5 + 14
                        Else
                            g3.DrawString(moji1.Substring(j, 1), fnt, Brushes.Black, n5, yy - 12)
                            n5 = n5 + 14
                        End If
                        If n6 = 6 Then
                            If moji1.Substring(j, 1) = "+" Or moji1.Substring(j, 1) = "-" Then
                                n4b = n5 + 5 - 14
                            End If
                        End If
                    Next
                    If n6 = 6 Then
                        n3 = n5 + 5
                        If n3 > n4b And n4b > 0 Then
                            g3.DrawLine(pen1b, n8, yy - 11, n4b, yy - 11)
                        Else
                            g3.DrawLine(pen1b, n8, yy - 11, n3, yy - 11)
                        End If
                    End If
                    If moji2 = "x" Then
                        g3.DrawString(moji2.ToString, fntcc, Brushes.Black, xx + x + 5 + n7 + n10, 23 + yy - 12 - 5)
                    ElseIf moji2 = "2x" Then
                        g3.DrawString("2", fnt, Brushes.Black, xx + x + 5 + n7 + n10, 23 + yy - 12)
                        g3.DrawString("x", fntcc, Brushes.Black, xx + x + 5 + n7 + n10 + 15, 23 + yy - 12 - 5)
                    ElseIf moji2 = "3x" Then
                        g3.DrawString("3", fnt, Brushes.Black, xx + x + 5 + n7 + n10, 23 + yy - 12)
                        g3.DrawString("x", fntcc, Brushes.Black, xx + x + 5 + n7 + n10 + 15, 23 + yy - 12 - 5)
                    Else
                        g3.DrawString(moji2.ToString, fnt, Brushes.Black, xx + x + 5 + n7 + n10, 23 + yy - 12)
                    End If


                    n4 = moji1.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + n4 + 7 + n6, 25 + yy - 12)
                    x = x + n4 + 7 + 5 + n6
                    n = n + moji1.ToString.Length + 1
                End If
            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    x = x + 14
                    n = n + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    n = n + 2
                End If

            End If
            ' Same wrap rule as gyou2pg: a limit of 2*su units or 27*su px, with trailing
            ' punctuation hung on the row.
            If n >= su * 2 Or x > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then

                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                n4a = x
                n = 0
                yy = yy + gyoutei
                x = 0
            End If
            st = st.Remove(0, 1)
        Next

    End Sub
End Class
