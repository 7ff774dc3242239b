' Draws a marked-up line of text onto a drawing surface one character per loop pass, turning
' marker characters into maths layout. Paired &…& gives a √ with an overline, @…@ gives plain
' text, ¢…¢ gives text under an arc, £…£ gives text in fnti, and #numerator/denominator# gives a
' stacked fraction. ~ and ^ draw a 3 or a 2 in fntt, and Æ draws a plus over a minus. gyou4 draws
' on g4 and gyou2 on g; apart from that and their local names, the two bodies match step for step.
' Both track a pixel offset and a width in half-width units, start a new row 40 px lower once
' either passes the limit set by su, and keep a following comma or full stop from opening a row.
Partial Public Class Form31
    Inherits Form



    ''' <summary>
    ''' Draws st with its left edge at xx, wrapping once the row reaches su full-width characters'
    ''' worth of width. Each pass reads only the first character of st and ends by removing one
    ''' character, so st is consumed from the front. yy is a ByVal copy, so moving it down for new
    ''' rows leaves the caller's value unchanged.
    ''' </summary>
    Sub gyou4(xx As Integer, yy As Integer, st As String, su As Integer)

        ' Pixel offset of the next glyph from xx within the current row; reset to 0 on each wrap.
        Dim a4 As Integer
        ' Row width in half-width units: 1 for a narrow glyph, 2 for a wide one. It is compared
        ' with su * 2 at the wrap test.
        Dim d As Integer
        ' Row pitch in pixels, added to yy on each wrap.
        Dim tyu As Integer = 40
        ' Fraction numerators are drawn 12 px above this shifted yy, which puts them back at the
        ' caller's yy.
        yy = 12 + yy
        a4 = 0
        d = 0

        Dim ss1 As Integer '()の位置
        Dim ss2 As Integer
        Dim ss3 As Integer
        Dim ss4 As String
        Dim ss5 As String
        Dim ss6 As Integer
        Dim ss7 As Integer
        Dim ss8 As Integer
        Dim ss9 As Integer
        Dim ss10 As Integer
        Dim ss11 As Integer
        Dim sbu As String
        Dim yy2 As String
        Dim y4 As Integer
        Dim x4 As Integer
        ' The bound is read once when the loop starts, so the loop runs exactly the original
        ' length of st even though st grows and shrinks inside. Branches that use up several
        ' characters in one pass append spaces, so st never runs empty before the last pass. A
        ' pass on an empty st would fail at st.Remove(0, 1).
        For s As Integer = 1 To st.Length
            ' Lowercase letters are drawn in fntcc, raised 6 px. m and w take 22 px and the other
            ' letters 15 px, each counting one unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g4.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + a4, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a4 = a4 + 22
                Else
                    a4 = a4 + 15
                End If
                d = d + 1
            Else
                ' ~ and ^ each stand alone: each draws one digit in fntt, advances 12 px and
                ' counts one unit.
                If Strings.Left(st, 1) = "~" Then
                    g4.DrawString("3", fntt, Brushes.Black, xx + a4 + 3, yy)
                    a4 = a4 + 12
                    d = d + 1
                Else
                    ' Trace for st = "&ab&c": after the first Remove and padding, st is "ab&c   ",
                    ' ss1 = 2 and sbu = "ab". Removing ss1 characters leaves the closing & first,
                    ' and the end of the pass drops it. The pass uses four characters; the seven
                    ' spaces added cover the three passes it saves.
                    If Strings.Left(st, 1) = "&" Then '&の時
                        st = (st.Remove(0, 1)) + "   " '最初の符号を消し、最後に文字を追加
                        ' The closing & must follow. Without it, IndexOf gives -1 and Strings.Left
                        ' raises an error on the negative length.
                        ss1 = st.IndexOf("&")

                        sbu = Strings.Left(st, ss1)
                        yy2 = ""
                        For y4 = 1 To sbu.Length + 2
                            yy2 = yy2 + " "
                        Next
                        st = (st.Remove(0, ss1)) + yy2
                        g4.DrawString("√", fnt, Brushes.Black, xx + a4 + 3, yy)
                        g4.DrawString(sbu, fnt, Brushes.Black, xx + a4 + 3 + 19, yy)
                        ' The √ sits at +3 and the text 19 px further along. The width is 16 px
                        ' per character plus 24, so "ab" moves a4 on by 56.
                        a4 = a4 + sbu.Length * 16 + 24
                        ' One unit per character plus one for the √.
                        d = d + sbu.Length + 1
                        ' Drawn after a4 moves, so the overline covers the last sbu.Length * 16
                        ' px, 1 px below yy. For "ab" from old offset A, it runs from A + 24 to A
                        ' + 56.
                        g4.DrawLine(pen1b, xx + a4 - sbu.Length * 16,
                                    yy + 1, xx + a4, yy + 1)
                    Else
                        ' @text@ draws the enclosed text unchanged at 16 px and one unit per
                        ' character. It consumes and pads st the same way as the & run.
                        If Strings.Left(st, 1) = "@" Then '@の時
                            st = (st.Remove(0, 1)) + "   " '最初の符号を消し、最後に文字を追加
                            ss1 = st.IndexOf("@")
                            sbu = Strings.Left(st, ss1)
                            yy2 = ""
                            For y4 = 1 To sbu.Length + 2
                                yy2 = yy2 + " "
                            Next
                            st = (st.Remove(0, ss1)) + yy2
                            g4.DrawString(sbu, fnt, Brushes.Black, xx + a4 + 3, yy)
                            a4 = a4 + sbu.Length * 16
                            d = d + sbu.Length
                        Else
                            ' ¢text¢ draws the text and then a flat arc above it, with the same
                            ' consuming and padding.
                            If Strings.Left(st, 1) = "¢" Then '¢の時
                                st = (st.Remove(0, 1)) + "   " '最初の符号を消し、最後に文字を追加
                                ss1 = st.IndexOf("¢")
                                sbu = Strings.Left(st, ss1)
                                yy2 = ""
                                For y4 = 1 To sbu.Length + 2
                                    yy2 = yy2 + " "
                                Next
                                st = (st.Remove(0, ss1)) + yy2
                                g4.DrawString(sbu, fnt, Brushes.Black, xx + a4 + 3, yy)
                                a4 = a4 + sbu.Length * 16
                                d = d + sbu.Length

                                ' Angles 185 to 355 degrees trace the upper part of a 10 px-high
                                ' ellipse. For two characters from offset A, a4 becomes A + 32 and
                                ' the 24 px box starts at A + 32 - 16 - 8 = A + 8. Any other
                                ' length uses a 40 px box: three characters give A + 48 - 24 - 17
                                ' = A + 7.
                                If sbu.Length = 2 Then
                                    g4.DrawArc(pen1b, xx + a4 - sbu.Length * 8 - 8,
                                                 yy - 2, 24, 10, 185, 170)
                                Else
                                    g4.DrawArc(pen1b, xx + a4 - sbu.Length * 8 - 17,
                                                 yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' £text£ draws the text in fnti. Its width is chosen by comparing
                                ' LenB(sbu) with the character count.
                                If Strings.Left(st, 1) = "£" Then
                                    st = (st.Remove(0, 1)) + "   " '最初の符号を消し、最後に文字を追加
                                    ss1 = st.IndexOf("£")
                                    sbu = Strings.Left(st, ss1)
                                    yy2 = ""
                                    For y4 = 1 To sbu.Length + 2
                                        yy2 = yy2 + " "
                                    Next
                                    st = (st.Remove(0, ss1)) + yy2
                                    g4.DrawString(sbu, fnti, Brushes.Black, xx + a4 + 3, yy)
                                    If sbu.Length = LenB(sbu) Then '半角の場合
                                        ' When the two match, each character costs 32 px and one
                                        ' unit.
                                        a4 = a4 + sbu.Length * 32
                                        d = d + sbu.Length
                                    Else '半角がある場合
                                        ' Otherwise LenB(sbu) - sbu.Length characters are charged
                                        ' 32 px and the rest 14 px. With sbu.Length = 3 and
                                        ' LenB(sbu) = 5, a4 grows by 2 * 32 + 1 * 14 = 78.
                                        a4 = a4 + (LenB(sbu) - sbu.Length) * 32 + (sbu.Length - (LenB(sbu) - sbu.Length)) * 14
                                        ' The / gives a Double, and storing it into the Integer d
                                        ' rounds half to even. In the example above, d = 0 plus 2
                                        ' + 1 / 2 = 2.5 stores 2.
                                        d = d + (LenB(sbu) - sbu.Length) + (sbu.Length - (LenB(sbu) - sbu.Length)) / 2
                                    End If
                                Else
                                    ' Æ draws a plus 2 px up and a minus 8 px down in one column,
                                    ' taking 17 px and one unit.
                                    If Strings.Left(st, 1) = "Æ" Then
                                        g4.DrawString("+", fnt, Brushes.Black, xx + a4 + 3,
                                            yy - 2)
                                        g4.DrawString("-", fnt, Brushes.Black, xx + a4 + 3,
                                            yy + 8)

                                        a4 = a4 + 17
                                        d = d + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then '^の時
                                            g4.DrawString("2", fntt, Brushes.Black, xx + a4 + 3, yy)
                                            a4 = a4 + 12
                                            d = d + 1
                                        Else
                                            ' #numerator/denominator# run. The numerator is read
                                            ' up to the first / and the denominator up to the next
                                            ' #. Neither part may contain its own terminator, and
                                            ' both markers must be present, for the same reason as
                                            ' the & run.
                                            If Strings.Left(st, 1) = "#" Then '#の時
                                                st = st.Remove(0, 1) + " "
                                                ss1 = st.IndexOf("/")
                                                ss4 = Strings.Left(st, ss1)
                                                ' Each cut pads with six characters, one of them a
                                                ' full-width space, and the last also adds one per
                                                ' character of the numerator and denominator, so the
                                                ' padding keeps pace with the passes it saves.
                                                st = st.Remove(0, ss1 + 1) + "   　  "
                                                ss1 = st.IndexOf("#")
                                                ss5 = Strings.Left(st, ss1)
                                                st = st.Remove(0, ss1) + "    　 " + Space(ss4.Length + ss5.Length)

                                                ' A numerator of exactly "0" draws a single 0,
                                                ' whatever the denominator.
                                                If ss4 = "0" Then '約分しなくてもよいとき
                                                    g4.DrawString("0", fnt, Brushes.Black, xx + a4, yy)
                                                    a4 = a4 + 15
                                                    d = d + 1
                                                Else
                                                    ' A denominator of "1" draws the numerator inline at
                                                    ' 15 px and one unit per character.
                                                    If ss5 = "1" Then
                                                        g4.DrawString(ss4, fnt, Brushes.Black, xx + a4, yy)
                                                        a4 = a4 + ss4.Length * 15
                                                        d = d + ss4.ToString.Length
                                                    Else '分数問題の時
                                                        ' Shorter numerator: it is centred over the
                                                        ' denominator by 7 px per character of difference.
                                                        ' For 1 over 12, ss7 = 7.
                                                        If ss4.ToString.Length < ss5.ToString.Length Then
                                                            ss7 = (ss5.ToString.Length - ss4.ToString.Length) * 7

                                                            ' A numerator of just x is drawn 5 px higher than
                                                            ' other numerators.
                                                            If ss4 = "x" Then '仮
                                                                g4.DrawString(ss4.ToString, fnt, Brushes.Black,
                                                                 xx + a4 + 5 + ss7, yy - 12 - 5)
                                                            Else
                                                                g4.DrawString(ss4.ToString, fnt, Brushes.Black,
                                                                 xx + a4 + 5 + ss7, yy - 12) '分数の分子
                                                            End If

                                                            ' The denominator's top sits at yy + 11 and the bar
                                                            ' at yy + 13, measured from the shifted yy.
                                                            g4.DrawString(ss5.ToString, fnt, Brushes.Black,
                                                                 xx + a4 + 5, 23 + yy - 12) '分数の分母
                                                            ' Here the bar follows the denominator: 13 px per
                                                            ' character plus 5, drawn from +5 to ss2 + 7. For 1
                                                            ' over 12, ss2 = 31, a4 advances 31 + 12 = 43 and d
                                                            ' advances 3.
                                                            ss2 = ss5.ToString.Length * 13 + 5
                                                            g4.DrawLine(pen1b, xx + a4 + 5, 25 + yy - 12, xx + a4 + ss2 + 7, 25 + yy - 12)
                                                            a4 = a4 + ss2 + 7 + 5
                                                            d = d + ss5.ToString.Length + 1

                                                        Else '分子の文字数の方が多い場合
                                                            ' Numerator at least as long as the denominator: it
                                                            ' is drawn glyph by glyph so that a √ inside can get
                                                            ' its own overline. ss7 centres the denominator and
                                                            ' ss3 adds 6 px of width once a √ appears. ss11
                                                            ' shifts the denominator 2 px right, ss8 marks where
                                                            ' the overline starts, and ss6 marks where it stops
                                                            ' early.
                                                            ss7 = (ss4.ToString.Length - ss5.ToString.Length) * 7
                                                            x4 = xx + a4 + 5
                                                            ss3 = 0
                                                            ss8 = 0
                                                            ss10 = 0
                                                            ss11 = 0
                                                            ss6 = 0
                                                            ' Each glyph advances x4 by 14 px, except √, which
                                                            ' advances 17.
                                                            For s4 = 0 To ss4.Length - 1

                                                                ' A √ starts the overline 20 px past its own left
                                                                ' edge. It resets ss6, so only signs after the
                                                                ' latest √ can cut the overline short.
                                                                If ss4.Substring(s4, 1) = "√" Then '分子に'√'が含まれる時
                                                                    g4.DrawString("√", fnt, Brushes.Black, x4, yy - 12)
                                                                    ss8 = x4 + 15 + 5
                                                                    x4 = x4 + 15 + 2
                                                                    ss3 = 6
                                                                    ss11 = 2
                                                                    ss6 = 0
                                                                Else
                                                                    ' Æ inside the numerator stacks a plus 14 px and a
                                                                    ' minus 4 px above yy in one 14 px column.
                                                                    If ss4.Substring(s4, 1) = "Æ" Then '分子に'∓'が含まれる時
                                                                        g4.DrawString("+", fnt, Brushes.Black, x4, yy - 14)
                                                                        g4.DrawString("-", fnt, Brushes.Black, x4, yy - 4)
                                                                        x4 = x4 + 14
                                                                    Else
                                                                        g4.DrawString(ss4.Substring(s4, 1), fnt,
                                                                                      Brushes.Black, x4, yy - 12)
                                                                        x4 = x4 + 14
                                                                    End If
                                                                    ' After a √, each + or - moves ss6 to 5 px past that
                                                                    ' sign's left edge, so the last such sign decides
                                                                    ' where the overline stops.
                                                                    If ss3 = 6 Then
                                                                        If ss4.Substring(s4, 1) = "+" Or ss4.Substring(s4, 1) = "-" Then
                                                                            ss6 = x4 + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If

                                                            Next

                                                            ' Trace for "√3+1" from x4 = X: √ sets ss8 = X + 20
                                                            ' and x4 = X + 17. The 3 moves x4 to X + 31, and the
                                                            ' + drawn there sets ss6 = X + 36. The 1 ends at X +
                                                            ' 59, so ss10 = X + 64 and the overline spans X + 20
                                                            ' to X + 36. In "1+√3" the + comes before the √, ss6
                                                            ' stays 0 and the line runs on to ss10.
                                                            If ss3 = 6 Then
                                                                ss10 = x4 + 5
                                                                If ss10 > ss6 And ss6 > 0 Then
                                                                    g4.DrawLine(pen1b, ss8, yy - 11, ss6, yy - 11)
                                                                Else
                                                                    g4.DrawLine(pen1b, ss8, yy - 11, ss10, yy - 11)

                                                                End If
                                                            End If

                                                            ' A denominator of just x uses fntcc and sits 5 px
                                                            ' higher.
                                                            If ss5.ToString = "x" Then '仮

                                                                g4.DrawString(ss5.ToString, fntcc, Brushes.Black,
                                                            xx + a4 + 5 + ss7 + ss11, 23 + yy - 12 - 5) '分数の分母
                                                            Else
                                                                g4.DrawString(ss5.ToString, fnt, Brushes.Black,
                                                                 xx + a4 + 5 + ss7 + ss11, 23 + yy - 12) '分数の分母
                                                            End If

                                                            ' Here the bar follows the numerator, widened by ss3
                                                            ' when a √ was present. For "√3+1", ss2 = 57, the
                                                            ' bar ends at +70 and a4 advances 57 + 12 + 6 = 75.
                                                            ss2 = ss4.ToString.Length * 13 + 5
                                                            g4.DrawLine(pen1b, xx + a4 + 5, 25 + yy - 12, xx + a4 + ss2 + 7 + ss3, 25 + yy - 12)
                                                            a4 = a4 + ss2 + 7 + 5 + ss3
                                                            d = d + ss4.ToString.Length + 1
                                                        End If


                                                    End If

                                                End If

                                            Else
                                                ' Any other character is drawn in fnt at the
                                                ' baseline. If its Length equals LenB it takes 14 px
                                                ' and one unit. Otherwise it takes two units and 28
                                                ' px, except ° at 12 px.
                                                g4.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + a4, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    a4 = a4 + 14
                                                    d = d + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        a4 = a4 + 12
                                                    Else
                                                        a4 = a4 + 28
                                                    End If
                                                    d = d + 2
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

            ' The wrap test runs after each pass, so a run drawn in this pass finishes on the
            ' current row. With su = 20 the row breaks once d reaches 40 or a4 passes 540 px.
            If d >= su * 2 Or a4 > 27 * su Then
                ' st still begins with the character just handled, so Mid(st, 2, 1) is the next
                ' one. If that is one of these four punctuation marks, it is drawn at the end of
                ' this row instead of opening the next.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    '句読点の行がまたがれない処理
                    g4.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + a4, yy)
                    ' Removing the current character here lets the Remove at the end of the pass
                    ' drop the punctuation. The appended space makes up for the extra character
                    ' used in this pass.
                    st = st & " "  '（最後に文字を追加）
                    st = st.Remove(0, 1)   '(最初の符号を消す）
                End If
                ss9 = a4
                d = 0

                ' The new row starts 40 px lower at xx; xx itself never moves.
                yy = yy + tyu
                a4 = 0
            End If 'あるsu行の幅を超えた時、行を改行する

            ' Every pass ends here. This also discards the closing marker that the run branches
            ' leave at the front.
            st = st.Remove(0, 1)   '(最初の符号を消す）
        Next


    End Sub

    ''' <summary>
    ''' Same layout as gyou4, step for step, but drawn on g, with a2 as the row offset and x2 as the
    ''' numerator cursor. Keeping the two surfaces alike means making each change in both methods.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim a2 As Integer
        Dim d As Integer
        Dim tyu As Integer = 40
        yy = 12 + yy
        a2 = 0
        d = 0

        Dim ss1 As Integer '()の位置
        Dim ss2 As Integer
        Dim ss3 As Integer
        Dim ss4 As String
        Dim ss5 As String
        Dim ss6 As Integer
        Dim ss7 As Integer
        Dim ss8 As Integer
        Dim ss9 As Integer
        Dim ss10 As Integer
        Dim ss11 As Integer
        Dim sbu As String
        Dim yy2 As String
        Dim y2 As Integer
        Dim x2 As Integer
        ' The bound is fixed at the original length, so the padding added by multi-character runs
        ' is what keeps st long enough for the last passes.
        For s As Integer = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + a2, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a2 = a2 + 22
                Else
                    a2 = a2 + 15
                End If
                d = d + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g.DrawString("3", fntt, Brushes.Black, xx + a2 + 3, yy)
                    a2 = a2 + 12
                    d = d + 1
                Else
                    ' Trace for "&5&": st becomes "5&   " and sbu = "5". After the padding and the
                    ' final Remove, the pass has used all three characters. a2 grows by 16 + 24 =
                    ' 40 and d by 2.
                    If Strings.Left(st, 1) = "&" Then '&の時
                        st = (st.Remove(0, 1)) + "   " '最初の符号を消し、最後に文字を追加
                        ss1 = st.IndexOf("&")

                        sbu = Strings.Left(st, ss1)
                        yy2 = ""
                        For y2 = 1 To sbu.Length + 2
                            yy2 = yy2 + " "
                        Next
                        st = (st.Remove(0, ss1)) + yy2
                        g.DrawString("√", fnt, Brushes.Black, xx + a2 + 3, yy)
                        g.DrawString(sbu, fnt, Brushes.Black, xx + a2 + 3 + 19, yy)
                        a2 = a2 + sbu.Length * 16 + 24
                        d = d + sbu.Length + 1
                        g.DrawLine(pen1b, xx + a2 - sbu.Length * 16,
                                    yy + 1, xx + a2, yy + 1)
                    Else
                        If Strings.Left(st, 1) = "@" Then '@の時
                            st = (st.Remove(0, 1)) + "   " '最初の符号を消し、最後に文字を追加
                            ss1 = st.IndexOf("@")
                            sbu = Strings.Left(st, ss1)
                            yy2 = ""
                            For y2 = 1 To sbu.Length + 2
                                yy2 = yy2 + " "
                            Next
                            st = (st.Remove(0, ss1)) + yy2
                            g.DrawString(sbu, fnt, Brushes.Black, xx + a2 + 3, yy)
                            a2 = a2 + sbu.Length * 16
                            d = d + sbu.Length
                        Else
                            ' The arc box is sized either for two characters or for any other
                            ' length. A one-character run uses the 40 px box starting at A + 16 -
                            ' 8 - 17 = A - 9.
                            If Strings.Left(st, 1) = "¢" Then '¢の時
                                st = (st.Remove(0, 1)) + "   " '最初の符号を消し、最後に文字を追加
                                ss1 = st.IndexOf("¢")
                                sbu = Strings.Left(st, ss1)
                                yy2 = ""
                                For y2 = 1 To sbu.Length + 2
                                    yy2 = yy2 + " "
                                Next
                                st = (st.Remove(0, ss1)) + yy2
                                g.DrawString(sbu, fnt, Brushes.Black, xx + a2 + 3, yy)
                                a2 = a2 + sbu.Length * 16
                                d = d + sbu.Length

                                If sbu.Length = 2 Then
                                    g.DrawArc(pen1b, xx + a2 - sbu.Length * 8 - 8,
                                                 yy - 2, 24, 10, 185, 170)
                                Else
                                    g.DrawArc(pen1b, xx + a2 - sbu.Length * 8 - 17,
                                                 yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                If Strings.Left(st, 1) = "£" Then
                                    st = (st.Remove(0, 1)) + "   " '最初の符号を消し、最後に文字を追加
                                    ss1 = st.IndexOf("£")
                                    sbu = Strings.Left(st, ss1)
                                    yy2 = ""
                                    For y2 = 1 To sbu.Length + 2
                                        yy2 = yy2 + " "
                                    Next
                                    st = (st.Remove(0, ss1)) + yy2
                                    g.DrawString(sbu, fnti, Brushes.Black, xx + a2 + 3, yy)
                                    If sbu.Length = LenB(sbu) Then '半角の場合
                                        ' With sbu = "ab" and LenB equal to 2, a2 grows by 64 and
                                        ' d by 2.
                                        a2 = a2 + sbu.Length * 32
                                        d = d + sbu.Length
                                    Else '半角がある場合
                                        a2 = a2 + (LenB(sbu) - sbu.Length) * 32 + (sbu.Length - (LenB(sbu) - sbu.Length)) * 14
                                        d = d + (LenB(sbu) - sbu.Length) + (sbu.Length - (LenB(sbu) - sbu.Length)) / 2
                                    End If
                                Else
                                    If Strings.Left(st, 1) = "Æ" Then
                                        g.DrawString("+", fnt, Brushes.Black, xx + a2 + 3,
                                            yy - 2)
                                        g.DrawString("-", fnt, Brushes.Black, xx + a2 + 3,
                                            yy + 8)

                                        a2 = a2 + 17
                                        d = d + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then '^の時
                                            g.DrawString("2", fntt, Brushes.Black, xx + a2 + 3, yy)
                                            a2 = a2 + 12
                                            d = d + 1
                                        Else
                                            If Strings.Left(st, 1) = "#" Then '#の時
                                                st = st.Remove(0, 1) + " "
                                                ' For "#3/4#" the pass uses five characters and
                                                ' saves four passes, while the padding adds 1 + 6 +
                                                ' 6 + 2 = 15 characters.
                                                ss1 = st.IndexOf("/")
                                                ss4 = Strings.Left(st, ss1)
                                                ' Same fraction padding as in gyou4.
                                                st = st.Remove(0, ss1 + 1) + "   　  "
                                                ss1 = st.IndexOf("#")
                                                ss5 = Strings.Left(st, ss1)
                                                st = st.Remove(0, ss1) + "    　 " + Space(ss4.Length + ss5.Length)

                                                If ss4 = "0" Then '約分しなくてもよいとき
                                                    g.DrawString("0", fnt, Brushes.Black, xx + a2, yy)
                                                    a2 = a2 + 15
                                                    d = d + 1
                                                Else
                                                    If ss5 = "1" Then
                                                        g.DrawString(ss4, fnt, Brushes.Black, xx + a2, yy)
                                                        a2 = a2 + ss4.Length * 15
                                                        d = d + ss4.ToString.Length
                                                    Else '分数問題の時
                                                        ' Equal lengths, as in 3 over 4, take the
                                                        ' glyph-by-glyph branch: ss7 = 0, the bar has ss2 =
                                                        ' 18, a2 advances 30 and d advances 2.
                                                        If ss4.ToString.Length < ss5.ToString.Length Then
                                                            ss7 = (ss5.ToString.Length - ss4.ToString.Length) * 7

                                                            If ss4 = "x" Then '仮
                                                                g.DrawString(ss4.ToString, fnt, Brushes.Black,
                                                                 xx + a2 + 5 + ss7, yy - 12 - 5)
                                                            Else
                                                                g.DrawString(ss4.ToString, fnt, Brushes.Black,
                                                                 xx + a2 + 5 + ss7, yy - 12) '分数の分子
                                                            End If

                                                            g.DrawString(ss5.ToString, fnt, Brushes.Black,
                                                                 xx + a2 + 5, 23 + yy - 12) '分数の分母
                                                            ss2 = ss5.ToString.Length * 13 + 5
                                                            g.DrawLine(pen1b, xx + a2 + 5, 25 + yy - 12, xx + a2 + ss2 + 7, 25 + yy - 12)
                                                            a2 = a2 + ss2 + 7 + 5
                                                            d = d + ss5.ToString.Length + 1

                                                        Else '分子の文字数の方が多い場合
                                                            ss7 = (ss4.ToString.Length - ss5.ToString.Length) * 7
                                                            x2 = xx + a2 + 5
                                                            ss3 = 0
                                                            ss8 = 0
                                                            ss10 = 0
                                                            ss11 = 0
                                                            ss6 = 0
                                                            ' The overline rules match gyou4. The line starts 20
                                                            ' px past the √ and stops at the last + or - after
                                                            ' it, or else at the end of the numerator.
                                                            For s2 = 0 To ss4.Length - 1

                                                                If ss4.Substring(s2, 1) = "√" Then '分子に'√'が含まれる時
                                                                    g.DrawString("√", fnt, Brushes.Black, x2, yy - 12)
                                                                    ss8 = x2 + 15 + 5
                                                                    x2 = x2 + 15 + 2
                                                                    ss3 = 6
                                                                    ss11 = 2
                                                                    ss6 = 0
                                                                Else
                                                                    If ss4.Substring(s2, 1) = "Æ" Then '分子に'∓'が含まれる時
                                                                        g.DrawString("+", fnt, Brushes.Black, x2, yy - 14)
                                                                        g.DrawString("-", fnt, Brushes.Black, x2, yy - 4)
                                                                        x2 = x2 + 14
                                                                    Else
                                                                        g.DrawString(ss4.Substring(s2, 1), fnt,
                                                                                      Brushes.Black, x2, yy - 12)
                                                                        x2 = x2 + 14
                                                                    End If
                                                                    If ss3 = 6 Then
                                                                        If ss4.Substring(s2, 1) = "+" Or ss4.Substring(s2, 1) = "-" Then
                                                                            ss6 = x2 + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If

                                                            Next

                                                            If ss3 = 6 Then
                                                                ss10 = x2 + 5
                                                                If ss10 > ss6 And ss6 > 0 Then
                                                                    g.DrawLine(pen1b, ss8, yy - 11, ss6, yy - 11)
                                                                Else
                                                                    g.DrawLine(pen1b, ss8, yy - 11, ss10, yy - 11)

                                                                End If
                                                            End If

                                                            If ss5.ToString = "x" Then '仮

                                                                g.DrawString(ss5.ToString, fntcc, Brushes.Black,
                                                            xx + a2 + 5 + ss7 + ss11, 23 + yy - 12 - 5) '分数の分母
                                                            Else
                                                                g.DrawString(ss5.ToString, fnt, Brushes.Black,
                                                                 xx + a2 + 5 + ss7 + ss11, 23 + yy - 12) '分数の分母
                                                            End If

                                                            ' With no √, ss3 is 0, so a three-character
                                                            ' numerator gives ss2 = 44 and an advance of 56.
                                                            ss2 = ss4.ToString.Length * 13 + 5
                                                            g.DrawLine(pen1b, xx + a2 + 5, 25 + yy - 12, xx + a2 + ss2 + 7 + ss3, 25 + yy - 12)
                                                            a2 = a2 + ss2 + 7 + 5 + ss3
                                                            d = d + ss4.ToString.Length + 1
                                                        End If


                                                    End If

                                                End If

                                            Else
                                                ' ° is charged only 12 px but, like the other wide
                                                ' characters here, still counts two units of d.
                                                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + a2, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    a2 = a2 + 14
                                                    d = d + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        a2 = a2 + 12
                                                    Else
                                                        a2 = a2 + 28
                                                    End If
                                                    d = d + 2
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

            ' With su = 15 the row breaks when d reaches 30 or a2 exceeds 405 px, whichever comes
            ' first.
            If d >= su * 2 Or a2 > 27 * su Then
                ' Same punctuation carry as in gyou4: the mark after the current character is
                ' drawn at the row end and skipped.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    '句読点の行がまたがれない処理
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + a2, yy)
                    st = st & " "  '（最後に文字を追加）
                    st = st.Remove(0, 1)   '(最初の符号を消す）
                End If
                ss9 = a2
                d = 0

                yy = yy + tyu
                a2 = 0
            End If 'あるsu行の幅を超えた時、行を改行する

            st = st.Remove(0, 1)   '(最初の符号を消す）
        Next


    End Sub

End Class
