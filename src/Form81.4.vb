' Draws lines of marked-up maths text and a perpendicular construction onto the form's drawing
' surfaces. gyou2pg and gyou23 run the same character-by-character layout loop; the first draws to
' pg and the second to g3, and they differ only in a few glyph details. The loop keeps a running
' pixel offset (width) and a count of half-width cells (retu), and it wraps to a new line when
' either one passes the limit set by su. twoone works out the foot of the perpendicular from a
' point onto a line and draws to g. All three methods use the form's fonts fnt, fntcc, fntt and
' fnti and its pens pen1b and pen2b, so these and the surfaces must exist before any call.
Partial Public Class Form81
    Inherits Form


    ''' <summary>
    ''' Lays out st from (xx, yy) on pg. Each pass of the loop looks at the first character of st,
    ''' draws it or the whole marked group it opens, and then removes that character at the bottom
    ''' of the loop. Marker pairs &amp;…&amp;, @…@, ¢…¢ and £…£ and fractions #num/den# are handled
    ''' as single units, so a group is never split across a line wrap. su is the line length in
    ''' full-width cells: each narrow character counts 1 and each wide character counts 2.
    ''' </summary>
    Public Sub gyou2pg(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim lst, rst As String
        ' Vertical distance in pixels from one wrapped line to the next.
        Dim keisu As Integer = 40
        Dim width, y0, s, t, t2, t3, retu As Integer
        Dim x1, x2, x3, w3, w2, w4, ve, we, re As Integer
        Dim name1, name2, name3, name4 As String
        Dim staa As String
        Dim r2(1) As Integer
        Dim nn As Integer

        ' Every glyph is placed relative to the shifted yy. Lowercase letters and fraction parts
        ' then move up or down from this baseline by fixed amounts.
        yy = 12 + yy
        width = 0
        retu = 0
        ' The pass count is fixed at the starting length. Each group branch removes several
        ' characters in a single pass, so it pads st with spaces to keep st.Remove(0, 1) from
        ' running out of characters before the loop ends. The extra spaces are laid out as blanks
        ' after the real text.
        nn = st.Length
        For i As Integer = 1 To nn
            '英数字か否か　その幅を求める
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                ' Lowercase letters use fntcc drawn 6 px higher. "m" and "w" advance 22 px and
                ' other letters advance 15 px, but each letter counts as only one cell.
                pg.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + width, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    width = width + 22
                Else
                    width = width + 15
                End If
                retu = retu + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    ' "~" draws a small "3" in fntt and "^" further down draws a small "2". Both
                    ' advance 12 px and count one cell.
                    pg.DrawString("3", fntt, Brushes.Black, xx + width + 3, yy)
                    width = width + 12
                    retu = retu + 1
                Else
                    If Strings.Left(st, 1) = "&" Then
                        'マーカー
                        st = st.Remove(0, 1) + "   "
                        ' t is the position of the closing "&" after the opening one has been
                        ' dropped. If the closing marker is missing, IndexOf returns -1 and
                        ' Strings.Left throws.
                        t = st.IndexOf("&")
                        lst = Strings.Left(st, t)
                        rst = ""
                        For h2 As Integer = 1 To lst.Length + 2
                            rst = rst & " "
                        Next
                        ' This leaves the closing "&" at the front so that the Remove at the
                        ' bottom of the loop takes it off. The padding is lst.Length + 2 spaces
                        ' plus the 3 spaces above, which replaces the characters this single pass
                        ' consumed.
                        st = st.Remove(0, t) + rst
                        pg.DrawString("√", fnt, Brushes.Black, xx + width + 3, yy)
                        pg.DrawString(lst, fnt, Brushes.Black, xx + width + 3 + 19, yy)
                        ' Example: lst = "23" starting at width 0. The "√" is drawn at +3, the
                        ' digits at +22, and width grows by 2*16 + 24 = 56 while retu grows by 3.
                        width = width + lst.Length * 16 + 24
                        retu = retu + lst.Length + 1
                        ' The line runs across the last lst.Length*16 px at yy + 1, near the top
                        ' of the digits. For "23" it spans xx+24 to xx+56, which forms the bar
                        ' over the radicand.
                        pg.DrawLine(pen1b, xx + width - lst.Length * 16, yy + 1, xx + width, yy + 1)
                    Else
                        If Strings.Left(st, 1) = "@" Then
                            'マーカー
                            st = st.Remove(0, 1) + "   "
                            ' "@…@" draws the enclosed text in fnt without a mark. It advances 16
                            ' px and one cell per character and uses the same closing-marker and
                            ' padding steps as "&".
                            t = st.IndexOf("@")
                            lst = Strings.Left(st, t)
                            rst = ""
                            For h2 As Integer = 1 To lst.Length + 2
                                rst = rst & " "
                            Next
                            st = st.Remove(0, t) + rst
                            pg.DrawString(lst, fnt, Brushes.Black, xx + width + 3, yy)
                            width = width + lst.Length * 16
                            retu = retu + lst.Length
                        Else
                            If Strings.Left(st, 1) = "¢" Then
                                '上線の描画
                                'マーカー
                                st = st.Remove(0, 1) + "   "
                                ' "¢…¢" draws the enclosed text and then an arc above it. Arc
                                ' angles run clockwise from the x-axis, so a sweep of 185° to 355°
                                ' gives the upper half of the ellipse.
                                t = st.IndexOf("¢")
                                lst = Strings.Left(st, t)
                                rst = ""
                                For h2 As Integer = 1 To lst.Length + 2
                                    rst = rst & " "
                                Next
                                st = st.Remove(0, t) + rst
                                pg.DrawString(lst, fnt, Brushes.Black, xx + width + 3, yy)
                                width = width + lst.Length * 16
                                retu = retu + lst.Length
                                ' Two-character text gets a 24 px wide arc whose left edge is 8 px
                                ' past the text start. Example: at width 0, lst = "AB" makes width
                                ' 32, and the arc runs from xx+8 to xx+32. Any other length gets a
                                ' 40 px arc that starts 17 px before the text midpoint.
                                If lst.Length = 2 Then
                                    pg.DrawArc(pen1b, xx + width - lst.Length * 8 - 8, yy - 2, 6 + 6 + 12, 10, 185, 170)
                                Else
                                    pg.DrawArc(pen1b, xx + width - lst.Length * 8 - 17, yy - 2, 6 + 6 + 12 + 8 + 8, 10, 185, 170)
                                End If

                            Else
                                If Strings.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) + "   "
                                    ' "£…£" draws the enclosed text in fnti. Its advance depends
                                    ' on how LenB of the text compares with its character count.
                                    t = st.IndexOf("£")
                                    lst = Strings.Left(st, t)
                                    rst = ""
                                    For h2 As Integer = 1 To lst.Length + 2
                                        rst = rst & " "
                                    Next
                                    st = st.Remove(0, t) + rst
                                    pg.DrawString(lst, fnti, Brushes.Black, xx + width + 3, yy)
                                    ' When LenB equals Length, every character advances 32 px and
                                    ' counts one cell.
                                    If lst.Length = LenB(lst) Then
                                        width = width + lst.Length * 16 * 2
                                        retu = retu + lst.Length
                                    Else
                                        ' Otherwise LenB - Length characters advance 32 px each
                                        ' and the rest advance 14 px. Example: Length 3 and LenB 5
                                        ' give 2*32 + 1*14 = 78 px.
                                        width = width + (LenB(lst) - lst.Length) * 16 * 2 + (lst.Length - (LenB(lst) - lst.Length)) * 14
                                        ' The division makes the sum a Double, and CInt rounds
                                        ' halves to even. In the example, 2 + 1/2 added to retu =
                                        ' 0 gives 2, but added to retu = 1 it gives 4.
                                        retu = CInt(retu + (LenB(lst) - lst.Length) + (lst.Length - (LenB(lst) - lst.Length)) / 2)
                                    End If
                                Else
                                    If Strings.Left(st, 1) = "Æ" Then
                                        '±の描画
                                        pg.DrawString("+", fnt, Brushes.Black, xx + width + 3, yy - 2)
                                        pg.DrawString("-", fnt, Brushes.Black, xx + width + 3, yy + 8)
                                        width = width + 17
                                        retu = retu + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            pg.DrawString("2", fntt, Brushes.Black, xx + width + 3, yy)
                                            width = width + 12
                                            retu = retu + 1
                                        Else
                                            '分数を表す#/を処理
                                            If Strings.Left(st, 1) = "#" Then
                                                'マーカー
                                                st = st.Remove(0, 1) + " "
                                                'テキストボックスに入力した文書から、最初の/までの文字を左に
                                                s = st.IndexOf("/")
                                                ' staa is the numerator, from just after "#" up to
                                                ' the first "/". If there is no "/", s is -1 and
                                                ' Strings.Left throws. The same happens further down
                                                ' when there is no closing "#".
                                                staa = Strings.Left(st, s)
                                                'テキストボックスに入力した文書の最初の/までの文字を消去

                                                st = st.Remove(0, s + 1) + "   　  "
                                                'テキストボックスに入力した文書から、最初の#までの文字を右に
                                                t = st.IndexOf("#")
                                                ' name1 is the denominator, up to the closing "#".
                                                ' The padding added on the next line, which includes
                                                ' full-width spaces, makes up for the whole fraction
                                                ' being consumed in one pass.
                                                name1 = Strings.Left(st, t)
                                                'テキストボックスに入力した文書の最初の#までの文字を消去
                                                st = st.Remove(0, t) + "    　 " + Space(staa.Length + name1.Length)

                                                ' A numerator of "0" draws only "0", whatever the
                                                ' denominator is.
                                                If staa = "0" Then
                                                    pg.DrawString("0", fnt, Brushes.Black, xx + width, yy)
                                                    width = width + 15
                                                    retu = retu + 1
                                                Else

                                                    ' A denominator of "1" draws only the numerator, as
                                                    ' plain text at 15 px per character.
                                                    If name1 = "1" Then
                                                        pg.DrawString(staa, fnt, Brushes.Black, xx + width, yy)
                                                        width = width + staa.Length * 15
                                                        retu = retu + staa.ToString.Length
                                                    Else


                                                        '前後の幅を揃える
                                                        If staa.ToString.Length < (name1.ToString.Length) Then
                                                            '分子<分母の時
                                                            '目盛り中央

                                                            w2 = (name1.ToString.Length - staa.ToString.Length) * 7
                                                            ' A lone "x" numerator is drawn in fntcc 5 px
                                                            ' higher, which matches the raised lowercase letters
                                                            ' in the main loop.
                                                            If staa = "x" Then
                                                                pg.DrawString(staa.ToString, fntcc, Brushes.Black, xx + width + 5 + w2, yy - 12 - 5)
                                                            Else
                                                                ' The shorter numerator is moved right by 7 px per
                                                                ' character of difference so that it sits centred
                                                                ' over the denominator.
                                                                pg.DrawString(staa.ToString, fnt, Brushes.Black, xx + width + 5 + w2, yy - 12)
                                                            End If

                                                            ' The denominator sits 23 px below the numerator
                                                            ' row, and the fraction bar is 2 px below that at yy
                                                            ' + 13.
                                                            pg.DrawString(name1.ToString, fnt, Brushes.Black, xx + width + 5, 23 + yy - 12)

                                                            ' Example: staa = "1" and name1 = "12" give w2 = 7
                                                            ' and w3 = 31. The bar spans xx+width+5 to +38,
                                                            ' width grows by 43 and retu grows by 3.
                                                            w3 = (name1.ToString.Length) * 13 + 5

                                                            pg.DrawLine(pen1b, xx + width + 5, 25 + yy - 12, xx + width + w3 + 7, 25 + yy - 12)


                                                            width = width + w3 + 7 + 5
                                                            retu = retu + name1.ToString.Length + 1
                                                        Else
                                                            '分子>分母
                                                            '分母の長さを求める
                                                            w2 = (staa.ToString.Length - name1.ToString.Length) * 7
                                                            ' When the numerator is at least as long as the
                                                            ' denominator, it is drawn one character at a time
                                                            ' from x1, 14 px apart, so that a "√" or "Æ" inside
                                                            ' it can be drawn specially.
                                                            x1 = xx + width + 5
                                                            y0 = 0
                                                            x2 = 0
                                                            w3 = 0
                                                            w4 = 0
                                                            x3 = 0
                                                            For tt As Integer = 0 To staa.Length - 1
                                                                ' "√" in the numerator starts a radical. x2 marks
                                                                ' where its bar begins, y0 = 6 widens the whole
                                                                ' fraction and w4 = 2 moves the denominator right.
                                                                ' x3 is cleared so that only signs after this "√"
                                                                ' can end the bar.
                                                                If staa.Substring(tt, 1) = "√" Then
                                                                    pg.DrawString("√", fnt, Brushes.Black, x1, yy - 12)
                                                                    x2 = x1 + 15 + 5
                                                                    x1 = x1 + 15 + 2
                                                                    y0 = 6
                                                                    w4 = 2
                                                                    x3 = 0
                                                                Else
                                                                    ' "Æ" inside the numerator gets the same stacked +/-
                                                                    ' as in the main loop, raised to the numerator row.
                                                                    If staa.Substring(tt, 1) = "Æ" Then
                                                                        pg.DrawString("+", fnt, Brushes.Black, x1, yy - 14)
                                                                        pg.DrawString("-", fnt, Brushes.Black, x1, yy - 4)
                                                                        x1 = x1 + 14
                                                                    Else
                                                                        pg.DrawString(staa.Substring(tt, 1), fnt, Brushes.Black, x1, yy - 12)
                                                                        x1 = x1 + 14
                                                                    End If
                                                                End If
                                                                If y0 = 6 Then
                                                                    ' After a "√", each "+" or "-" moves x3 to 5 px past
                                                                    ' the start of that sign, so the radical bar stops
                                                                    ' at the last such sign. A sign that comes before
                                                                    ' the "√" is ignored because y0 is still 0 at that
                                                                    ' point.
                                                                    If staa.Substring(tt, 1) = "+" Or staa.Substring(tt, 1) = "-" Then
                                                                        x3 = x1 + 5 - 14
                                                                    End If
                                                                End If

                                                            Next
                                                            ' Example: staa = "√2+1" starting at x1 = X sets x2
                                                            ' = X+20, x3 = X+36 and w3 = X+64. The bar is then
                                                            ' drawn from X+20 to X+36 and covers only the "2".
                                                            If y0 = 6 Then
                                                                w3 = x1 + 5
                                                                If w3 > x3 And x3 > 0 Then
                                                                    pg.DrawLine(pen1b, x2, yy - 11, x3, yy - 11)
                                                                Else
                                                                    pg.DrawLine(pen1b, x2, yy - 11, w3, yy - 11)
                                                                End If
                                                            End If
                                                            ' The denominator is moved right by 7 px per
                                                            ' character of length difference, plus 2 px when
                                                            ' there is a radical.
                                                            pg.DrawString(name1.ToString, fnt, Brushes.Black, xx + width + 5 + w2 + w4, 23 + yy - 12)
                                                            w3 = staa.ToString.Length * 13 + 5
                                                            pg.DrawLine(pen1b, xx + width + 5, 25 + yy - 12, xx + width + w3 + 7 + y0, 25 + yy - 12)
                                                            ' Example: "√2+1" over "3" gives w3 = 57, a bar from
                                                            ' +5 to +70 and a width increase of 75. The
                                                            ' numerator's length alone sets retu, which grows by
                                                            ' 5.
                                                            width = width + w3 + 7 + 5 + y0
                                                            retu = retu + staa.ToString.Length + 1
                                                        End If
                                                    End If


                                                End If
                                            Else
                                                ' Any other character is drawn in fnt at the
                                                ' baseline, with no vertical shift.
                                                pg.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + width, yy)
                                                ' A character whose LenB equals its length advances
                                                ' 14 px and counts one cell. Otherwise it counts two
                                                ' cells and advances 28 px, except "°", which
                                                ' advances only 12 px.
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    width = width + 14
                                                    retu = retu + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        width = width + 12
                                                    Else
                                                        width = width + 28
                                                    End If
                                                    retu = retu + 2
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
            ' Wrap rule: example su = 10 wraps once retu reaches 20 cells or width passes 270 px.
            ' The check runs only after a whole character or group has been drawn, so a line can
            ' run past the limit by one group.
            If retu >= su * 2 Or width > 27 * su Then
                ' st still starts with the current character, so Mid(st, 2, 1) is the next one. A
                ' following full-width or half-width period or comma is drawn at the end of the
                ' current line, so that no line begins with punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," _
                    Or Mid(st, 2, 1) = "｡" Then
                    pg.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + width, yy)
                    ' The added space keeps the pass count balanced. The current character is
                    ' dropped here and the punctuation is dropped by the Remove at the bottom of
                    ' the loop.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                x1 = width
                retu = 0
                ' A wrapped line starts back at xx, 40 px lower, with both counters reset.
                yy = yy + keisu
                width = 0
            End If
            ' Each pass takes one character off the front of st. A group branch has already moved
            ' its closing marker to the front, so this removes that marker.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Same layout loop as gyou2pg, but it draws to g3. A denominator of "x" is also drawn in fntcc
    ''' raised 5 px, and the "¢" arc is always 24 px wide.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim lst, rst As String
        Dim keisu As Integer = 40
        Dim width, y0, s, t, t2, t3, retu As Integer
        Dim x1, x2, x3, w3, w2, w4, ve, we, re As Integer
        Dim name1, name2, name3, name4 As String
        Dim staa As String
        Dim r2(1) As Integer
        Dim nn As Integer

        yy = 12 + yy
        width = 0
        retu = 0
        nn = st.Length
        For i As Integer = 1 To nn
            '英数字か否か　その幅を求める
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + width, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    width = width + 22
                Else
                    width = width + 15
                End If
                retu = retu + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + width + 3, yy)
                    width = width + 12
                    retu = retu + 1
                Else
                    If Strings.Left(st, 1) = "&" Then
                        'マーカー
                        st = st.Remove(0, 1) + "   "
                        ' A missing closing marker makes IndexOf return -1, and Strings.Left then
                        ' throws, just as it does in gyou2pg.
                        t = st.IndexOf("&")
                        lst = Strings.Left(st, t)
                        rst = ""
                        For h2 As Integer = 1 To lst.Length + 2
                            rst = rst & " "
                        Next
                        ' The padding of lst.Length + 2 spaces, plus the 3 added before, stands in
                        ' for the characters consumed in this pass and keeps st long enough for
                        ' the remaining passes.
                        st = st.Remove(0, t) + rst
                        g3.DrawString("√", fnt, Brushes.Black, xx + width + 3, yy)
                        g3.DrawString(lst, fnt, Brushes.Black, xx + width + 3 + 19, yy)
                        width = width + lst.Length * 16 + 24
                        retu = retu + lst.Length + 1
                        g3.DrawLine(pen1b, xx + width - lst.Length * 16, yy + 1, xx + width, yy + 1)
                    Else
                        If Strings.Left(st, 1) = "@" Then
                            'マーカー
                            st = st.Remove(0, 1) + "   "
                            t = st.IndexOf("@")
                            lst = Strings.Left(st, t)
                            rst = ""
                            For h2 As Integer = 1 To lst.Length + 2
                                rst = rst & " "
                            Next
                            st = st.Remove(0, t) + rst
                            g3.DrawString(lst, fnt, Brushes.Black, xx + width + 3, yy)
                            width = width + lst.Length * 16
                            retu = retu + lst.Length
                        Else
                            If Strings.Left(st, 1) = "¢" Then
                                '上線の描画
                                'マーカー
                                st = st.Remove(0, 1) + "   "
                                t = st.IndexOf("¢")
                                lst = Strings.Left(st, t)
                                rst = ""
                                For h2 As Integer = 1 To lst.Length + 2
                                    rst = rst & " "
                                Next
                                st = st.Remove(0, t) + rst
                                g3.DrawString(lst, fnt, Brushes.Black, xx + width + 3, yy)
                                width = width + lst.Length * 16
                                retu = retu + lst.Length
                                ' The arc width does not depend on text length here. For "AB" at
                                ' width 0 it spans xx+8 to xx+32, and longer text gets the same 24
                                ' px arc near its right end.
                                g3.DrawArc(pen1b, xx + width - lst.Length * 8 - 8, yy - 2, 6 + 6 + 12, 10, 185, 170)
                            Else
                                If Strings.Left(st, 1) = "Æ" Then
                                    '±の描画
                                    g3.DrawString("+", fnt, Brushes.Black, xx + width + 3, yy - 2)
                                    g3.DrawString("-", fnt, Brushes.Black, xx + width + 3, yy + 8)
                                    width = width + 17
                                    retu = retu + 1
                                Else
                                    If Strings.Left(st, 1) = "^" Then
                                        g3.DrawString("2", fntt, Brushes.Black, xx + width + 3, yy)
                                        width = width + 12
                                        retu = retu + 1
                                    Else
                                        '分数を表す#/を処理
                                        If Strings.Left(st, 1) = "#" Then
                                            'マーカー
                                            st = st.Remove(0, 1) + " "
                                            'テキストボックスに入力した文書から、最初の/までの文字を左に
                                            s = st.IndexOf("/")
                                            ' The numerator runs up to the first "/". The
                                            ' denominator on the following lines runs up to the
                                            ' closing "#", and both must be present or
                                            ' Strings.Left throws.
                                            staa = Strings.Left(st, s)
                                            'テキストボックスに入力した文書の最初の/までの文字を消去
                                            st = st.Remove(0, s + 1) + "   　  "
                                            'テキストボックスに入力した文書から、最初の#までの文字を右に
                                            t = st.IndexOf("#")
                                            name1 = Strings.Left(st, t)
                                            'テキストボックスに入力した文書の最初の#までの文字を消去
                                            st = st.Remove(0, t) + "    　 " + Space(staa.Length + name1.Length)
                                            ' A "0" numerator draws "0" alone, and a "1"
                                            ' denominator below draws the numerator alone.
                                            If staa = "0" Then
                                                g3.DrawString("0", fnt, Brushes.Black, xx + width, yy)
                                                width = width + 15
                                                retu = retu + 1
                                            Else
                                                If name1 = "1" Then
                                                    g3.DrawString(staa, fnt, Brushes.Black, xx + width, yy)
                                                    width = width + staa.Length * 15
                                                    retu = retu + staa.ToString.Length
                                                Else
                                                    '前後の幅を揃える
                                                    If staa.ToString.Length < name1.ToString.Length Then
                                                        '目盛り中央
                                                        w2 = (name1.ToString.Length - staa.ToString.Length) * 7
                                                        If staa = "x" Then
                                                            g3.DrawString(staa.ToString, fntcc, Brushes.Black, xx + width + 5 + w2, yy - 12 - 5)
                                                        Else
                                                            g3.DrawString(staa.ToString, fnt, Brushes.Black, xx + width + 5 + w2, yy - 12)
                                                        End If
                                                        ' A lone "x" denominator uses fntcc raised 5 px,
                                                        ' like a lone "x" numerator.
                                                        If name1 = "x" Then
                                                            g3.DrawString(name1.ToString, fntcc, Brushes.Black, xx + width + 5, 23 + yy - 12 - 5)
                                                        Else
                                                            g3.DrawString(name1.ToString, fnt, Brushes.Black, xx + width + 5, 23 + yy - 12)
                                                        End If
                                                        w3 = name1.ToString.Length * 13 + 5
                                                        g3.DrawLine(pen1b, xx + width + 5, 25 + yy - 12, xx + width + w3 + 7, 25 + yy - 12)
                                                        width = width + w3 + 7 + 5
                                                        retu = retu + name1.ToString.Length + 1
                                                    Else
                                                        '分子>分母
                                                        '分母の長さを求める
                                                        w2 = (staa.ToString.Length - name1.ToString.Length) * 7
                                                        ' The numerator is drawn one character at a time at
                                                        ' 14 px steps so that "√" and "Æ" can be handled and
                                                        ' the radical bar measured.
                                                        x1 = xx + width + 5
                                                        y0 = 0
                                                        x2 = 0
                                                        w3 = 0
                                                        w4 = 0
                                                        x3 = 0
                                                        For tt As Integer = 0 To staa.Length - 1
                                                            If staa.Substring(tt, 1) = "√" Then
                                                                g3.DrawString("√", fnt, Brushes.Black, x1, yy - 12)
                                                                x2 = x1 + 15 + 5
                                                                x1 = x1 + 15 + 2
                                                                y0 = 6
                                                                w4 = 2
                                                                x3 = 0
                                                            Else
                                                                If staa.Substring(tt, 1) = "Æ" Then
                                                                    g3.DrawString("+", fnt, Brushes.Black, x1, yy - 14)
                                                                    g3.DrawString("-", fnt, Brushes.Black, x1, yy - 4)
                                                                    x1 = x1 + 14
                                                                Else
                                                                    g3.DrawString(staa.Substring(tt, 1), fnt, Brushes.Black, x1, yy - 12)
                                                                    x1 = x1 + 14
                                                                End If
                                                            End If
                                                            If y0 = 6 Then
                                                                ' After a "√", each later "+" or "-" moves the
                                                                ' radical bar's end to 5 px into that sign, so the
                                                                ' bar stops at the last sign.
                                                                If staa.Substring(tt, 1) = "+" Or staa.Substring(tt, 1) = "-" Then
                                                                    x3 = x1 + 5 - 14
                                                                End If
                                                            End If

                                                        Next
                                                        If y0 = 6 Then
                                                            w3 = x1 + 5
                                                            ' If no sign follows the "√", x3 stays 0 and the bar
                                                            ' runs to 5 px past the last numerator character.
                                                            If w3 > x3 And x3 > 0 Then
                                                                g3.DrawLine(pen1b, x2, yy - 11, x3, yy - 11)
                                                            Else
                                                                g3.DrawLine(pen1b, x2, yy - 11, w3, yy - 11)
                                                            End If
                                                        End If
                                                        ' The denominator is centred by 7 px per character
                                                        ' of difference, plus 2 px when the numerator has a
                                                        ' radical. A lone "x" is raised as above.
                                                        If name1 = "x" Then
                                                            g3.DrawString(name1.ToString, fntcc, Brushes.Black, xx + width + 5 + w2 + w4, 23 + yy - 12 - 5)
                                                        Else
                                                            g3.DrawString(name1.ToString, fnt, Brushes.Black, xx + width + 5 + w2 + w4, 23 + yy - 12)
                                                        End If
                                                        w3 = staa.ToString.Length * 13 + 5
                                                        g3.DrawLine(pen1b, xx + width + 5, 25 + yy - 12, xx + width + w3 + 7 + y0, 25 + yy - 12)
                                                        ' The advance equals the bar length, numerator
                                                        ' length*13 + 5 + 7 (plus 6 with a radical), plus a
                                                        ' 5 px gap.
                                                        width = width + w3 + 7 + 5 + y0
                                                        retu = retu + staa.ToString.Length + 1
                                                    End If
                                                End If
                                            End If
                                        Else
                                            g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + width, yy)
                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                width = width + 14
                                                retu = retu + 1
                                            Else
                                                If Strings.Left(st, 1) = "°" Then
                                                    width = width + 12
                                                Else
                                                    width = width + 28
                                                End If
                                                retu = retu + 2
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Wraps after su*2 cells or more than 27*su px. Example: su = 8 wraps at 16 cells or
            ' past 216 px, and a period or comma that follows hangs at the end of the line.
            If retu >= su * 2 Or width > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," _
                    Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + width, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                x1 = width
                retu = 0
                yy = yy + keisu
                width = 0
            End If
            ' Removes the character or closing marker just handled. The padding added earlier
            ' keeps this call from running out of characters before nn passes are done.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Projects C onto the line through A and B and returns the foot H. It returns H in elements 1
    ''' and 2 and leaves element 0 at 0. kaku selects the drawing on g: 0 draws nothing; 1 draws the
    ''' segment C–H with pen2b; 2 and 3 also draw a 20 px right-angle mark at H, on opposite sides
    ''' of C–H. Other values of kaku draw nothing.
    ''' </summary>
    Public Function twoone(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal cx As Integer,
                           ByVal cy As Integer, ByVal kaku As Integer) As Integer()

        '点Bを通る、軸に平行な直線
        'ここで直線の傾きの-1乗を、ab上の点である点H対し傾けた場合、
        'Hは、aの位置が変わらなくても右上に行く、つまり、対称軸が自分でも動かし確定できない
        'それを傾ける根拠がないからこの計算も成り立ち、0を入れて抹消する
        Dim ab2, bc, p, x2, x12, x3 As Integer
        ' Only elements 1 and 2 are filled in, as the x and y of H. Element 0 stays 0.
        Dim return1(2) As Integer '対称な点Hの座標一時的に保存するため

        '2次方程式の解の公式の各要素を求める
        ab2 = Math.Pow(ay - by, 2) + Math.Pow(ax - bx, 2)
        ' bc is the x part of the projection, B + ((C−B)·(A−B) / |A−B|²)(A−B), multiplied out over
        ' ab2. Example: A=(0,0), B=(10,0), C=(4,7) gives ab2 = 100 and bc = 400, so H.x = 4.
        bc = (cy - by) * (ay - by) * (ax - bx) + Math.Pow(ay - by, 2) * bx + Math.Pow(ax - bx, 2) * cx
        '求める単に整数の計算
        return1(1) = bc / ab2
        ' The y of H is the y part of the same projection, so AB may be vertical. A must differ
        ' from B because ab2 is the divisor. Both coordinates are rounded to whole pixels.
        return1(2) = ((cx - bx) * (ax - bx) * (ay - by) + Math.Pow(ax - bx, 2) * by + Math.Pow(ay - by, 2) * cy) / ab2
        ' The same H is returned in every case. kaku changes only what is drawn.
        Select Case kaku
            Case 0
            Case 1
                g.DrawLine(pen2b, cx, cy, return1(1), return1(2))
            Case 2

                g.DrawLine(pen2b, cx, cy, return1(1), return1(2))
                ' kaku2 is the direction from H toward C, in degrees. Because screen y grows
                ' downward, a positive angle turns clockwise on screen.
                Dim kaku2 As Single = Math.Atan2(cy - return1(2), cx - return1(1)) / Math.PI * 180
                Dim x_len As Integer = 20
                ' First corner of the mark: 20 px from H along H→C.
                Dim ge_x1 As Integer = return1(1) + x_len * Math.Cos(kaku2 / 180 * Math.PI)
                Dim ge_y1 As Integer = return1(2) + x_len * Math.Sin(kaku2 / 180 * Math.PI)
                ' Second corner: 20 px from H, turned +90° from H→C.
                Dim ge_x2 As Integer = x_len * Math.Cos((90.0F + kaku2) / 180 * Math.PI)
                Dim ge_y2 As Integer = x_len * Math.Sin((90.0F + kaku2) / 180 * Math.PI)

                ge_x2 = return1(1) + ge_x2
                ge_y2 = return1(2) + ge_y2

                ' The far corner is 20*1.41 px from H at +45°, which is about the diagonal of a 20
                ' px square. Example: H=(100,100) and C=(100,200) give corners (100,120), (80,100)
                ' and (80,120).
                Dim ge_x3 As Integer = x_len * 1.41 * Math.Cos((kaku2 + 45.0F) / 180 * Math.PI)
                Dim ge_y3 As Integer = x_len * 1.41 * Math.Sin((kaku2 + 45.0F) / 180 * Math.PI)

                ge_x3 = return1(1) + ge_x3
                ge_y3 = return1(2) + ge_y3

                ' These two lines close the square against the two sides that lie along C–H and
                ' its perpendicular, which forms the right-angle symbol.
                g.DrawLine(pen1b, ge_x1, ge_y1, ge_x3, ge_y3)
                g.DrawLine(pen1b, ge_x2, ge_y2, ge_x3, ge_y3)
            Case 3
                g.DrawLine(pen2b, cx, cy, return1(1), return1(2))
                ' Case 3 repeats case 2 with −90° and −45°, which places the mark on the other
                ' side of C–H. For the same H and C as above, the corners are (100,120), (120,100)
                ' and (120,120).
                Dim kaku2 As Single = Math.Atan2(cy - return1(2), cx - return1(1)) / Math.PI * 180
                Dim x_len As Integer = 20
                Dim ge_x1 As Integer = return1(1) + x_len * Math.Cos(kaku2 / 180 * Math.PI)
                Dim ge_y1 As Integer = return1(2) + x_len * Math.Sin(kaku2 / 180 * Math.PI)
                Dim ge_x2 As Integer = x_len * Math.Cos((-90.0F + kaku2) / 180 * Math.PI)
                Dim ge_y2 As Integer = x_len * Math.Sin((-90.0F + kaku2) / 180 * Math.PI)

                ge_x2 = return1(1) + ge_x2
                ge_y2 = return1(2) + ge_y2

                Dim ge_x3 As Integer = x_len * 1.41 * Math.Cos((kaku2 - 45.0F) / 180 * Math.PI)
                Dim ge_y3 As Integer = x_len * 1.41 * Math.Sin((kaku2 - 45.0F) / 180 * Math.PI)

                ge_x3 = return1(1) + ge_x3
                ge_y3 = return1(2) + ge_y3

                g.DrawLine(pen1b, ge_x1, ge_y1, ge_x3, ge_y3)
                g.DrawLine(pen1b, ge_x2, ge_y2, ge_x3, ge_y3)
        End Select
        ' The caller reads H from elements 1 and 2.
        Return return1
    End Function
End Class
