' Draws a string with inline markup onto g (gyou2) or pg (gyou2pg), wrapping it into rows 40
' pixels apart. The markup covers raised lowercase letters, small digits, radicals with overbars,
' arcs over runs, plus-minus signs and stacked fractions. Both methods eat st from the front one
' item per loop pass, tracking a pixel offset (left1) and a unit count (totu) that together decide
' when to wrap. Multi-character markup is consumed in one pass and the string is padded with
' spaces, so the fixed pass count never outruns the text. The two methods repeat the same logic
' for different targets, so a layout change must be made in both.
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renders st starting at (xx, yy) and wraps when the row holds su*2 units or more than 27*su
    ''' pixels. Each item is drawn at xx + left1 and then advances left1 by a fixed width per kind.
    ''' totu counts 1 for a narrow item and 2 for a wide one. Nothing is returned; the only effect
    ''' is drawing through g.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim left1 As Integer
        Dim totu As Integer
        ' Vertical distance between wrapped rows; yy grows by this amount at each wrap.
        Dim taka As Integer = 40
        ' Moves the baseline down 12 pixels so that raised parts (letters at yy-6, numerators at
        ' yy-12 or yy-17) stay below the caller's yy.
        yy += 12
        left1 = 0
        totu = 0
        ' The bound is read once, so there are as many passes as st had characters at the start.
        ' Each pass removes the head character at the bottom of the loop. Markup branches remove
        ' more than one character and append spaces, so the passes left over at the end draw only
        ' padding spaces.
        For i = 1 To st.Length
            ' Lowercase letters are drawn 6 pixels higher in fntcc. "m" and "w" take 22 pixels and
            ' every other letter takes 15.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + left1, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    left1 += 22
                Else
                    left1 = left1 + 15
                End If
                totu += 1
            Else
                ' "~" stands for a small "3" in fntt and advances 12 pixels, one unit.
                If Strings.Left(st, 1) = "~" Then
                    g.DrawString("3", fntt, Brushes.Black, xx + left1 + 3, yy)
                    left1 += 12
                    totu += 1
                Else
                    ' "&text&" draws a radical sign before text. A closing "&" must follow;
                    ' otherwise IndexOf gives -1 and Strings.Left throws an ArgumentException.
                    If Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) & "   "
                        Dim k As Integer
                        k = st.IndexOf("&")
                        Dim t As String
                        t = Strings.Left(st, k)
                        Dim t1 As String = ""
                        For j = 1 To t.Length + 2
                            t1 = t1 & " "
                        Next j
                        ' Leaves the closing "&" at the front for the Remove at the loop end. The
                        ' pass consumes t.Length + 2 characters and appends t.Length + 5 spaces (3
                        ' here and t.Length + 2 above), so st keeps three characters more than the
                        ' passes still to run.
                        st = st.Remove(0, k) & t1
                        g.DrawString("√", fnt, Brushes.Black, xx + left1 + 3, yy)
                        g.DrawString(t, fnt, Brushes.Black, xx + left1 + 3 + 19, yy)
                        ' For t = "12" this gives 2*16 + 24 = 56 pixels: 3 before the sign, 19 for
                        ' the sign, then 32 for the digits, plus a small margin.
                        left1 += t.Length * 16 + 24
                        totu += t.Length + 1
                        ' The bar covers only the last t.Length*16 pixels, which is the radicand
                        ' and not the sign. It is drawn at yy+1, near the top of the text.
                        g.DrawLine(pen1b, xx + left1 - t.Length * 16, yy + 1, xx + left1, yy + 1)
                    Else
                        ' "@text@" draws text as one run at 16 pixels per character. It uses the
                        ' same closing-marker rule and padding as "&".
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) & "   "
                            Dim k As Integer
                            k = st.IndexOf("@")
                            Dim t As String
                            t = Strings.Left(st, k)
                            Dim t1 As String = ""
                            For j = 1 To t.Length + 2
                                t1 = t1 & " "
                            Next j
                            st = st.Remove(0, k) & t1
                            g.DrawString(t, fnt, Brushes.Black, xx + left1 + 3, yy)
                            left1 += t.Length * 16
                            totu += t.Length

                        Else
                            ' "¢text¢" draws text with an arc above it. The arc is the top part of
                            ' an ellipse, from 185 degrees clockwise through 170 degrees, in a box
                            ' 10 pixels high at yy-2.
                            If Strings.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) & "   "
                                Dim k As Integer
                                k = st.IndexOf("¢")
                                Dim t As String
                                t = Strings.Left(st, k)
                                Dim t1 As String = ""

                                For j = 1 To t.Length + 2
                                    t1 = t1 & " "
                                Next j

                                st = st.Remove(0, k) & t1
                                g.DrawString(t, fnt, Brushes.Black, xx + left1 + 3, yy)
                                left1 += t.Length * 16
                                totu += t.Length
                                ' With two characters the box is 24 wide and ends exactly at the
                                ' new left1, covering its last 24 pixels. With any other length it
                                ' is 40 wide; for three characters it runs from left1-41 to
                                ' left1-1.
                                If t.Length = 2 Then
                                    g.DrawArc(pen1b, xx + left1 - t.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g.DrawArc(pen1b, xx + left1 - t.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' "£text£" draws text in fnti. It uses the same closing-marker
                                ' rule and padding as "&".
                                If Strings.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) & "   "
                                    Dim k As Integer
                                    k = st.IndexOf("£")
                                    Dim t As String
                                    t = Strings.Left(st, k)
                                    Dim t1 As String = ""

                                    For j = 1 To t.Length + 2
                                        t1 = t1 & " "
                                    Next j

                                    st = st.Remove(0, k) & t1
                                    g.DrawString(t, fnti, Brushes.Black, xx + left1 + 3, yy)
                                    ' When LenB(t) equals t.Length, every character takes 32
                                    ' pixels. Otherwise d = LenB(t) - t.Length characters take 32
                                    ' pixels each and the remaining t.Length - d take 14. For
                                    ' length 5 and LenB 7, d = 2, giving 64 + 42 = 106 pixels. The
                                    ' unit count becomes 2 + 3/2 = 3.5, a Double that is rounded
                                    ' when it is stored back into the Integer totu.
                                    If t.Length = LenB(t) Then
                                        left1 += t.Length * 32
                                        totu += t.Length
                                    Else
                                        left1 += (LenB(t) - t.Length) * 32 + (t.Length - (LenB(t) - t.Length)) * 14
                                        totu += (LenB(t) - t.Length) + (t.Length - (LenB(t) - t.Length)) / 2
                                    End If

                                Else
                                    ' "Æ" draws "+" over "-" at one position, 10 pixels apart
                                    ' vertically, and advances 17 pixels.
                                    If Strings.Left(st, 1) = "Æ" Then
                                        g.DrawString("+", fnt, Brushes.Black, xx + left1 + 3, yy - 2)
                                        g.DrawString("-", fnt, Brushes.Black, xx + left1 + 3, yy + 8)
                                        left1 += 17
                                        totu += 1
                                    Else
                                        ' "^" stands for a small "2" in fntt, the same as "~" but
                                        ' with a different digit.
                                        If Strings.Left(st, 1) = "^" Then
                                            g.DrawString("2", fntt, Brushes.Black, xx + left1 + 3, yy)
                                            left1 += 12
                                            totu += 1
                                        Else
                                            ' "#m1/m2#" draws m1 over m2 with a bar between them.
                                            ' The "/" and the closing "#" must both be present, or
                                            ' a -1 index reaches Strings.Left and it throws.
                                            If Strings.Left(st, 1) = "#" Then
                                                ' m1 is the text before "/", and m2 the text up to
                                                ' the closing "#", which stays at the front for the
                                                ' final Remove. The loop skips m1.Length + m2.Length
                                                ' + 2 passes. The padding is 13 characters (1 + 6 +
                                                ' 6, two of them full-width spaces), plus one space
                                                ' for each character the two parts hold beyond 11,
                                                ' so st cannot run out.
                                                st = st.Remove(0, 1) & " "
                                                Dim k As Integer
                                                k = st.IndexOf("/")
                                                Dim m1 As String
                                                m1 = Strings.Left(st, k)
                                                st = st.Remove(0, k + 1) & "   　  "
                                                k = st.IndexOf("#")
                                                Dim m2 As String
                                                m2 = Strings.Left(st, k)
                                                st = st.Remove(0, k) & "    　 " & Space(Math.Max(0, m1.Length + m2.Length - 11))
                                                ' A numerator of "0" collapses the whole fraction to
                                                ' a single inline "0".
                                                If m1 = "0" Then
                                                    g.DrawString("0", fnt, Brushes.Black, xx + left1, yy)
                                                    left1 = left1 + 15
                                                    totu = totu + 1
                                                Else
                                                    ' A denominator of "1" draws only the numerator
                                                    ' inline at 15 pixels per character, with no bar.
                                                    If m2 = "1" Then
                                                        g.DrawString(m1, fnt, Brushes.Black, xx + left1, yy)
                                                        left1 = left1 + m1.Length * 15
                                                        totu = totu + m1.ToString.Length
                                                    Else
                                                        ' For a shorter numerator, the numerator is shifted
                                                        ' right by 7 pixels per extra denominator character
                                                        ' so that it sits centred. For m1 = "1" and m2 =
                                                        ' "12": ib = 7, hb = 31, the bar runs from
                                                        ' xx+left1+5 to xx+left1+38, left1 grows by 43 and
                                                        ' totu grows by 3.
                                                        If m1.ToString.Length < m2.ToString.Length Then
                                                            Dim ib As Integer
                                                            ib = (m2.ToString.Length - m1.ToString.Length) * 7
                                                            ' A numerator of just "x" is lifted 5 more pixels
                                                            ' than other numerators.
                                                            If m1 = "x" Then
                                                                g.DrawString(m1.ToString, fnt, Brushes.Black, xx + left1 + 5 + ib, yy - 12 - 5)
                                                            Else
                                                                g.DrawString(m1.ToString, fnt, Brushes.Black, xx + left1 + 5 + ib, yy - 12)
                                                            End If
                                                            ' The denominator sits 23 pixels below the numerator
                                                            ' (at yy+11), and the bar lies between them at
                                                            ' yy+13.
                                                            g.DrawString(m2.ToString, fnt, Brushes.Black, xx + left1 + 5, 23 + yy - 12)
                                                            Dim hb As Integer
                                                            hb = m2.ToString.Length * 13 + 5
                                                            g.DrawLine(pen1b, xx + left1 + 5, 25 + yy - 12, xx + left1 + hb + 7, 25 + yy - 12)

                                                            left1 += hb + 7 + 5
                                                            totu += m2.ToString.Length + 1
                                                        Else
                                                            ' For a numerator at least as long as the
                                                            ' denominator, rb centres the denominator by 7
                                                            ' pixels per character of difference. The numerator
                                                            ' is drawn one character at a time so that "√" and
                                                            ' "Æ" inside it can be laid out.
                                                            Dim rb As Integer
                                                            rb = (m1.ToString.Length - m2.ToString.Length) * 7

                                                            Dim ib As Integer
                                                            Dim jj As Integer
                                                            Dim sq As Integer
                                                            Dim kk As Integer
                                                            Dim kp As Integer

                                                            ' ib is an absolute x cursor, not an offset from
                                                            ' left1, so jj, hb and kk below are absolute too.
                                                            ib = xx + left1 + 5
                                                            sq = 0
                                                            jj = 0
                                                            kk = 0
                                                            kp = 0
                                                            Dim hb As Integer
                                                            hb = 0
                                                            For ic = 0 To m1.Length - 1
                                                                ' A "√" starts the overbar 20 pixels past the sign
                                                                ' (jj) and widens the fraction bar by sq = 6 pixels.
                                                                ' It shifts the denominator right by kp = 2. It also
                                                                ' clears hb, so only a "+" or "-" after the latest
                                                                ' "√" can end the overbar.
                                                                If m1.Substring(ic, 1) = "√" Then
                                                                    g.DrawString("√", fnt, Brushes.Black, ib, yy - 12)
                                                                    jj = ib + 15 + 5
                                                                    ib = ib + 15 + 2
                                                                    sq = 6
                                                                    kp = 2
                                                                    hb = 0
                                                                Else
                                                                    If m1.Substring(ic, 1) = "Æ" Then
                                                                        g.DrawString("+", fnt, Brushes.Black, ib, yy - 14)
                                                                        g.DrawString("-", fnt, Brushes.Black, ib, yy - 4)
                                                                        ib = ib + 14
                                                                    Else
                                                                        g.DrawString(m1.Substring(ic, 1), fnt, Brushes.Black, ib, yy - 12)
                                                                        ib = ib + 14
                                                                    End If
                                                                    ' After a "√", a "+" or "-" sets hb to 5 pixels past
                                                                    ' where that sign was drawn. The overbar then stops
                                                                    ' there instead of running to the end of the
                                                                    ' numerator.
                                                                    If sq = 6 Then
                                                                        If m1.Substring(ic, 1) = "+" Or m1.Substring(ic, 1) = "-" Then
                                                                            hb = ib + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                            ' For m1 = "√2+1" with B = xx+left1+5: jj = B+20,
                                                            ' the "+" gives hb = B+36 and the end gives kk =
                                                            ' B+64. Because hb is set, the overbar runs from
                                                            ' B+20 to B+36 and covers only the "2".
                                                            If sq = 6 Then
                                                                kk = ib + 5
                                                                If kk > hb And hb > 0 Then
                                                                    g.DrawLine(pen1b, jj, yy - 11, hb, yy - 11)
                                                                Else
                                                                    g.DrawLine(pen1b, jj, yy - 11, kk, yy - 11)
                                                                End If
                                                            End If

                                                            ' A denominator of just "x" uses fntcc and is raised
                                                            ' 5 pixels, matching how lowercase letters are drawn
                                                            ' inline.
                                                            If m2 = "x" Then
                                                                g.DrawString(m2.ToString, fntcc, Brushes.Black, xx + left1 + 5 + rb + kp, 23 + yy - 12 - 5)
                                                            Else
                                                                g.DrawString(m2.ToString, fnt, Brushes.Black, xx + left1 + 5 + rb + kp, 23 + yy - 12)
                                                            End If
                                                            Dim ib2 As Integer
                                                            ib2 = m1.ToString.Length * 13 + 5
                                                            ' The bar length follows the numerator: 13 pixels
                                                            ' per character plus 12, plus sq. For "√2+1" over
                                                            ' "3" the bar ends at B+65 and left1 grows by 57 + 7
                                                            ' + 5 + 6 = 75.
                                                            g.DrawLine(pen1b, xx + left1 + 5, 25 + yy - 12, xx + left1 + ib2 + 7 + sq, 25 + yy - 12)

                                                            left1 += ib2 + 7 + 5 + sq
                                                            ' The unit count uses only the numerator length plus
                                                            ' one, so a long denominator under a short numerator
                                                            ' is not counted.
                                                            totu += m1.ToString.Length + 1
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' Any other character, including a space from the
                                                ' padding, is drawn unraised in fnt.
                                                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + left1, yy)
                                                ' A character whose LenB equals its length takes 14
                                                ' pixels and one unit. Otherwise it counts two
                                                ' units, and "°" takes 12 pixels while the rest take
                                                ' 28.
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    left1 = left1 + 14
                                                    totu = totu + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        left1 = left1 + 12
                                                    Else
                                                        left1 += 28
                                                    End If
                                                    totu += 2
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
            ' Wrapping is checked only after the item is drawn, so one wide item can pass the
            ' limit. With su = 20, a row breaks once totu reaches 40 or left1 passes 540.
            If totu >= su * 2 Or left1 > 27 * su Then
                ' The current item is still at the front of st, so Mid(st, 2, 1) is the next
                ' character. A following full-stop or comma is drawn at the end of this row
                ' instead of starting the next one.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + left1, yy)
                    ' A space is appended before the current character is removed, so the Remove
                    ' at the loop end takes the punctuation and the length stays ahead of the
                    ' passes.
                    st += " "
                    st = st.Remove(0, 1)
                End If

                Dim total As Integer
                total = left1
                totu = 0

                ' Moves down one row and resets the offset and unit count, so the next row starts
                ' again at xx.
                yy = yy + taka
                left1 = 0
            End If
            ' Drops the item just handled, or the closing marker left in front by a markup branch.
            st = st.Remove(0, 1)
        Next

    End Sub
    ''' <summary>
    ''' Same layout as gyou2, drawing through pg instead of g, with the same parameters, wrap rule
    ''' and padding. Only the "x" fraction cases differ: here a numerator of "x" uses fntcc, and a
    ''' denominator of "x" gets no special font or lift.
    ''' </summary>
    Sub gyou2pg(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim left1 As Integer
        Dim totu As Integer
        Dim taka As Integer = 40
        yy += 12
        left1 = 0
        totu = 0
        ' The pass count is fixed from the starting length, as in gyou2, so every markup branch
        ' below must keep its padding.
        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                pg.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + left1, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    left1 += 22
                Else
                    left1 = left1 + 15
                End If
                totu += 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    pg.DrawString("3", fntt, Brushes.Black, xx + left1 + 3, yy)
                    left1 += 12
                    totu += 1
                Else
                    ' A closing "&" must follow, as in gyou2. The padding leaves st three
                    ' characters ahead of the remaining passes.
                    If Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) & "   "
                        Dim k As Integer
                        k = st.IndexOf("&")
                        Dim t As String
                        t = Strings.Left(st, k)
                        Dim t1 As String = ""
                        For j = 1 To t.Length + 2
                            t1 = t1 & " "
                        Next j
                        st = st.Remove(0, k) & t1
                        pg.DrawString("√", fnt, Brushes.Black, xx + left1 + 3, yy)
                        pg.DrawString(t, fnt, Brushes.Black, xx + left1 + 3 + 19, yy)
                        left1 += t.Length * 16 + 24
                        totu += t.Length + 1
                        pg.DrawLine(pen1b, xx + left1 - t.Length * 16, yy + 1, xx + left1, yy + 1)
                    Else
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) & "   "
                            Dim k As Integer
                            k = st.IndexOf("@")
                            Dim t As String
                            t = Strings.Left(st, k)
                            Dim t1 As String = ""
                            For j = 1 To t.Length + 2
                                t1 = t1 & " "
                            Next j
                            st = st.Remove(0, k) & t1
                            pg.DrawString(t, fnt, Brushes.Black, xx + left1 + 3, yy)
                            left1 += t.Length * 16
                            totu += t.Length

                        Else
                            If Strings.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) & "   "
                                Dim k As Integer
                                k = st.IndexOf("¢")
                                Dim t As String
                                t = Strings.Left(st, k)
                                Dim t1 As String = ""

                                For j = 1 To t.Length + 2
                                    t1 = t1 & " "
                                Next j

                                st = st.Remove(0, k) & t1
                                pg.DrawString(t, fnt, Brushes.Black, xx + left1 + 3, yy)
                                left1 += t.Length * 16
                                totu += t.Length
                                If t.Length = 2 Then
                                    pg.DrawArc(pen1b, xx + left1 - t.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    pg.DrawArc(pen1b, xx + left1 - t.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' The width split using LenB(t) matches gyou2, including the
                                ' fractional unit count that is rounded into totu.
                                If Strings.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) & "   "
                                    Dim k As Integer
                                    k = st.IndexOf("£")
                                    Dim t As String
                                    t = Strings.Left(st, k)
                                    Dim t1 As String = ""

                                    For j = 1 To t.Length + 2
                                        t1 = t1 & " "
                                    Next j

                                    st = st.Remove(0, k) & t1
                                    pg.DrawString(t, fnti, Brushes.Black, xx + left1 + 3, yy)
                                    If t.Length = LenB(t) Then
                                        left1 += t.Length * 32
                                        totu += t.Length
                                    Else
                                        left1 += (LenB(t) - t.Length) * 32 + (t.Length - (LenB(t) - t.Length)) * 14
                                        totu += (LenB(t) - t.Length) + (t.Length - (LenB(t) - t.Length)) / 2
                                    End If

                                Else
                                    If Strings.Left(st, 1) = "Æ" Then
                                        pg.DrawString("+", fnt, Brushes.Black, xx + left1 + 3, yy - 2)
                                        pg.DrawString("-", fnt, Brushes.Black, xx + left1 + 3, yy + 8)
                                        left1 += 17
                                        totu += 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            pg.DrawString("2", fntt, Brushes.Black, xx + left1 + 3, yy)
                                            left1 += 12
                                            totu += 1
                                        Else
                                            If Strings.Left(st, 1) = "#" Then
                                                ' Same fraction parsing and padding as gyou2, so st
                                                ' cannot run out.
                                                st = st.Remove(0, 1) & " "
                                                Dim k As Integer
                                                k = st.IndexOf("/")
                                                Dim m1 As String
                                                m1 = Strings.Left(st, k)
                                                st = st.Remove(0, k + 1) & "   　  "
                                                k = st.IndexOf("#")
                                                Dim m2 As String
                                                m2 = Strings.Left(st, k)
                                                st = st.Remove(0, k) & "    　 " & Space(Math.Max(0, m1.Length + m2.Length - 11))
                                                If m1 = "0" Then
                                                    pg.DrawString("0", fnt, Brushes.Black, xx + left1, yy)
                                                    left1 = left1 + 15
                                                    totu = totu + 1
                                                Else
                                                    If m2 = "1" Then
                                                        pg.DrawString(m1, fnt, Brushes.Black, xx + left1, yy)
                                                        left1 = left1 + m1.Length * 15
                                                        totu = totu + m1.ToString.Length
                                                    Else
                                                        If m1.ToString.Length < m2.ToString.Length Then
                                                            Dim ib As Integer
                                                            ib = (m2.ToString.Length - m1.ToString.Length) * 7
                                                            ' Unlike gyou2, this branch draws a lone "x"
                                                            ' numerator in fntcc while still raising it 5
                                                            ' pixels.
                                                            If m1 = "x" Then
                                                                pg.DrawString(m1.ToString, fntcc, Brushes.Black, xx + left1 + 5 + ib, yy - 12 - 5)
                                                            Else
                                                                pg.DrawString(m1.ToString, fnt, Brushes.Black, xx + left1 + 5 + ib, yy - 12)
                                                            End If
                                                            pg.DrawString(m2.ToString, fnt, Brushes.Black, xx + left1 + 5, 23 + yy - 12)
                                                            Dim hb As Integer
                                                            hb = m2.ToString.Length * 13 + 5
                                                            pg.DrawLine(pen1b, xx + left1 + 5, 25 + yy - 12, xx + left1 + hb + 7, 25 + yy - 12)

                                                            left1 += hb + 7 + 5
                                                            totu += m2.ToString.Length + 1
                                                        Else
                                                            Dim rb As Integer
                                                            rb = (m1.ToString.Length - m2.ToString.Length) * 7

                                                            Dim ib As Integer
                                                            Dim jj As Integer
                                                            Dim sq As Integer
                                                            Dim kk As Integer
                                                            Dim kp As Integer

                                                            ib = xx + left1 + 5
                                                            sq = 0
                                                            jj = 0
                                                            kk = 0
                                                            kp = 0
                                                            Dim hb As Integer
                                                            hb = 0
                                                            ' The numerator is walked with the same radical and
                                                            ' overbar rules as gyou2, using ib as an absolute x
                                                            ' cursor.
                                                            For ic = 0 To m1.Length - 1
                                                                If m1.Substring(ic, 1) = "√" Then
                                                                    pg.DrawString("√", fnt, Brushes.Black, ib, yy - 12)
                                                                    jj = ib + 15 + 5
                                                                    ib = ib + 15 + 2
                                                                    sq = 6
                                                                    kp = 2
                                                                    hb = 0
                                                                Else
                                                                    If m1.Substring(ic, 1) = "Æ" Then
                                                                        pg.DrawString("+", fnt, Brushes.Black, ib, yy - 14)
                                                                        pg.DrawString("-", fnt, Brushes.Black, ib, yy - 4)
                                                                        ib = ib + 14
                                                                    Else
                                                                        pg.DrawString(m1.Substring(ic, 1), fnt, Brushes.Black, ib, yy - 12)
                                                                        ib = ib + 14
                                                                    End If
                                                                    If sq = 6 Then
                                                                        If m1.Substring(ic, 1) = "+" Or m1.Substring(ic, 1) = "-" Then
                                                                            hb = ib + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                            If sq = 6 Then
                                                                kk = ib + 5
                                                                If kk > hb And hb > 0 Then
                                                                    pg.DrawLine(pen1b, jj, yy - 11, hb, yy - 11)
                                                                Else
                                                                    pg.DrawLine(pen1b, jj, yy - 11, kk, yy - 11)
                                                                End If
                                                            End If

                                                            ' The denominator is always drawn in fnt at yy+11,
                                                            ' offset by rb and kp, with no special case for "x".
                                                            pg.DrawString(m2.ToString, fnt, Brushes.Black, xx + left1 + 5 + rb + kp, 23 + yy - 12)
                                                            Dim ib2 As Integer
                                                            ib2 = m1.ToString.Length * 13 + 5
                                                            pg.DrawLine(pen1b, xx + left1 + 5, 25 + yy - 12, xx + left1 + ib2 + 7 + sq, 25 + yy - 12)

                                                            left1 += ib2 + 7 + 5 + sq
                                                            totu += m1.ToString.Length + 1
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                pg.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + left1, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    left1 = left1 + 14
                                                    totu = totu + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        left1 = left1 + 12
                                                    Else
                                                        left1 += 28
                                                    End If
                                                    totu += 2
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
            ' Same wrap rule as gyou2: su*2 units or more than 27*su pixels, checked after each
            ' item.
            If totu >= su * 2 Or left1 > 27 * su Then
                ' Trailing punctuation after the break point stays on the current row, drawn at
                ' the end of the row.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    pg.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + left1, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If

                Dim total As Integer
                total = left1
                totu = 0

                yy = yy + taka
                left1 = 0
            End If
            ' Removes the handled item or the closing marker, keeping st in step with the loop
            ' counter.
            st = st.Remove(0, 1)
        Next

    End Sub

End Class
