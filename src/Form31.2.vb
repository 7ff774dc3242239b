Imports System.Math

Partial Public Class Form31
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Draws st on gc starting at (xx, yy). A line is full once i2 reaches su * 2 units or i1
    ''' passes 27 * su pixels. xx, yy and st are ByVal, so the caller's values are not changed.
    ''' </summary>
    Sub gyouc(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i1, i2 As Integer   'i1横位置　i2縦位置
        Dim ib As Integer = 40 '改行幅　
        ' The fraction branch draws numerators 12 pixels above yy, so this shift puts a
        ' numerator's top at the caller's yy. An "x" numerator goes 5 pixels higher still.
        yy = 12 + yy

        i1 = 0
        i2 = 0
        Dim ir As Integer
        Dim ir1 As Integer
        Dim ic, icc As Integer '全体の横位置　改行の開始位置
        Dim sc1, sc2 As String
        Dim kk1, kk2, kk3, kk, kk5, kk6, tate, hiraku, hizue As Integer
        Dim b1, b, ss, as1 As String
        Dim i11 As Integer, i22 As Integer

        ' The pass count is fixed from the original length, while st loses exactly one character
        ' per pass. Groups that consume several characters in one pass append spaces. Leftover
        ' passes then draw those spaces as blank advance at the end of the text.
        Dim Len1 As Integer = st.Length
        For i = 1 To Len1
            ' Lowercase letters use fntcc, drawn 6 pixels higher. m and w advance 22 pixels and
            ' other letters 15, and each counts as one unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                gc.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + i1, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i1 = i1 + 22
                Else
                    i1 = i1 + 15
                End If
                i2 = i2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' "~" draws a "3" in fntt. It advances 12 pixels and one unit.
                gc.DrawString("3", fntt, Brushes.Black, xx + i1 + 3, yy)
                i1 = i1 + 12
                i2 = i2 + 1
            ElseIf Strings.Left(st, 1) = "&" Then   'ルート
                ' "&text&" draws a radical. The closing "&" must be present: otherwise IndexOf
                ' returns -1 and Strings.Left throws. Remove(0, i11) leaves the closing marker at
                ' the front, and the Remove at the end of the pass discards it.
                st = st.Remove(0, 1) & "   "
                i11 = st.IndexOf("&")
                sc1 = Strings.Left(st, i11)
                b1 = ""
                For j = 1 To sc1.Length + 2
                    b1 = b1 + " "
                Next
                st = st.Remove(0, i11) & b1

                ' Example with radicand "ab": √ at i1+3, text at i1+22, i1 grows by 2*16+24 = 56.
                ' The overline then runs from old i1+24 to old i1+56 at yy+1.
                gc.DrawString("√", fnt, Brushes.Black, xx + i1 + 3, yy)
                gc.DrawString(sc1, fnt, Brushes.Black, xx + i1 + 3 + 19, yy)
                i1 = i1 + (sc1.Length * 16) + 24
                i2 = i2 + sc1.Length + 1
                gc.DrawLine(pen1b, xx + i1 - (sc1.Length * 16), yy + 1, xx + i1, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' "@text@" draws the enclosed text plainly at 16 pixels and one unit per
                ' character. It uses the same strip, pad and skip steps as the radical.
                st = st.Remove(0, 1) & "   "
                i11 = st.IndexOf("@")
                sc1 = Strings.Left(st, i11)
                b1 = ""
                For j = 1 To sc1.Length + 2
                    b1 = b1 + " "
                Next
                st = st.Remove(0, i11) & b1

                gc.DrawString(sc1, fnt, Brushes.Black, xx + i1 + 3, yy)
                i1 = i1 + (sc1.Length * 16)
                i2 = i2 + sc1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' "¢text¢" draws the text with an arc over it, sized by the text length.
                st = st.Remove(0, 1) & "   "
                i11 = st.IndexOf("¢")
                sc1 = Strings.Left(st, i11)
                b1 = ""
                For j = 1 To sc1.Length + 2
                    b1 = b1 + " "
                Next
                st = st.Remove(0, i11) & b1

                gc.DrawString(sc1, fnt, Brushes.Black, xx + i1 + 3, yy)
                i1 = i1 + (sc1.Length * 16)
                i2 = i2 + sc1.Length
                If sc1.Length = 2 Then
                    ' The arc angles 185 to 355 give the upper part of the ellipse. For 2
                    ' characters, i1 has grown by 32, so the 24-pixel box spans old i1+8 to old
                    ' i1+32. For 3 characters, the 40-pixel box spans old i1+7 to old i1+47.
                    gc.DrawArc(pen1b, xx + i1 - (sc1.Length * 8) - 8, yy - 2, 24, 10, 185, 170)
                Else
                    gc.DrawArc(pen1b, xx + i1 - (sc1.Length * 8) - 17, yy - 2, 40, 10, 185, 170)
                End If
            ElseIf Strings.Left(st, 1) = "£" Then
                ' "£text£" draws the text in fnti, with width set by comparing LenB with Length.
                st = st.Remove(0, 1) & "   "
                i11 = st.IndexOf("£")
                sc1 = Strings.Left(st, i11)
                b1 = ""
                For j = 1 To sc1.Length + 2
                    b1 = b1 + " "
                Next
                st = st.Remove(0, i11) & b1

                gc.DrawString(sc1, fnti, Brushes.Black, xx + i1 + 3, yy)
                If sc1.Length = LenB(sc1) Then
                    i1 = i1 + (sc1.Length * 32)
                    i2 = i2 + sc1.Length
                Else
                    ' With d = LenB - Length, d characters count 32 pixels and the other Length -
                    ' d count 14. The "/ 2" gives a Double, which is rounded on assignment to i2.
                    ' Example: length 3, d = 1 gives i1 + 60 and i2 + 2.
                    i1 = i1 + ((LenB(sc1) - sc1.Length) * 32) + ((sc1.Length - (LenB(sc1) - sc1.Length)) * 14)
                    i2 = i2 + (LenB(sc1) - sc1.Length) + ((sc1.Length - (LenB(sc1) - sc1.Length)) / 2)
                End If
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' "Æ" stacks a "+" 2 pixels above and a "-" 8 pixels below the baseline in one
                ' 17-pixel cell.
                gc.DrawString("+", fnt, Brushes.Black, xx + i1 + 3, yy - 2)
                gc.DrawString("-", fnt, Brushes.Black, xx + i1 + 3, yy + 8)
                i1 = i1 + 17
                i2 = i2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' "^" draws a "2" in fntt, the same way "~" draws "3".
                gc.DrawString("2", fntt, Brushes.Black, xx + i1 + 3, yy)
                i1 = i1 + 12
                i2 = i2 + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                'ここから通分のコード
                st = st.Remove(0, 1) + " "
                ' "#num/den#" draws a fraction, and both "/" and the closing "#" must be present.
                ' The three paddings add 13 characters plus one per character of the two parts,
                ' which covers the num.Length + den.Length + 2 saved passes.
                kk1 = st.IndexOf("/")
                ' sc1 is the numerator before "/", and sc2 the denominator up to the closing "#".
                sc1 = Strings.Left(st, kk1)
                st = st.Remove(0, kk1 + 1) & "   　  "
                kk2 = st.IndexOf("#")
                sc2 = Strings.Left(st, kk2)
                st = st.Remove(0, kk2) & "    　 " & Space(sc1.Length + sc2.Length)
                ' A numerator of "0" is tested first, so "#0/5#" and "#0/1#" both draw a single
                ' "0". Otherwise a denominator of "1" draws the numerator inline at 15 pixels per
                ' character.
                If sc1 = "0" Then
                    gc.DrawString("0", fnt, Brushes.Black, xx + i1, yy)
                    i1 = i1 + 15
                    i2 = i2 + 1
                ElseIf sc2 = "1" Then
                    gc.DrawString(sc1, fnt, Brushes.Black, xx + i1, yy)   '計算式表示
                    i1 = i1 + sc1.Length * 15
                    i2 = i2 + sc1.ToString.Length
                Else
                    ' A shorter numerator is centred over the denominator by 7 pixels per
                    ' character of difference. Example "#1/12#": the numerator shifts 7, and kk3 =
                    ' 2*13+5 = 31. The bar runs from i1+5 to i1+38, and i1 grows by 43.
                    If sc1.ToString.Length < sc2.ToString.Length Then
                        kk5 = (sc2.ToString.Length - sc1.ToString.Length) * 7
                        If sc1 = "x" Then
                            gc.DrawString(sc1.ToString, fnt, Brushes.Black, xx + i1 + 5 + kk5, yy - 12 - 5)
                        Else
                            gc.DrawString(sc1.ToString, fnt, Brushes.Black, xx + i1 + 5 + kk5, yy - 12)
                        End If
                        gc.DrawString(sc2.ToString, fnt, Brushes.Black, xx + i1 + 5, 23 + yy - 12)
                        kk3 = sc2.ToString.Length * 13 + 5
                        gc.DrawLine(pen1b, xx + i1 + 5, 25 + yy - 12, xx + i1 + kk3 + 7, 25 + yy - 12)
                        i1 = i1 + kk3 + 7 + 5
                        i2 = i2 + sc2.ToString.Length + 1
                    Else
                        ' The numerator is drawn one character at a time, 14 pixels each, so a √
                        ' inside it can get its own overline. kk is the running x.
                        kk5 = (sc1.ToString.Length - sc2.ToString.Length) * 7
                        kk = xx + i1 + 5
                        ir1 = 0
                        ir = 0
                        tate = 0
                        hiraku = 0
                        hizue = 0
                        For ipp1 As Integer = 0 To sc1.Length - 1
                            ' A √ in the numerator sets the overline start tate 20 pixels past the
                            ' sign. It also adds 6 to the bar width via ir1, shifts the
                            ' denominator 2 pixels via hiraku, and clears any earlier hizue.
                            If sc1.Substring(ipp1, 1) = "√" Then
                                gc.DrawString("√", fnt, Brushes.Black, kk, yy - 12)
                                tate = kk + 15 + 5
                                kk = kk + 15 + 2
                                ir1 = 6
                                hiraku = 2
                                hizue = 0
                            ElseIf sc1.Substring(ipp1, 1) = "Æ" Then
                                gc.DrawString("+", fnt, Brushes.Black, kk, yy - 14)
                                gc.DrawString("-", fnt, Brushes.Black, kk, yy - 4)
                                kk = kk + 14
                            Else
                                gc.DrawString(sc1.Substring(ipp1, 1), fnt, Brushes.Black, kk, yy - 12)
                                kk = kk + 14
                            End If
                            ' After a √, each "+" or "-" sets hizue to that sign's left x plus 5,
                            ' and the last one wins. The overline then ends before the sign
                            ' instead of covering the rest of the numerator.
                            If ir1 = 6 Then
                                If sc1.Substring(ipp1, 1) = "+" Or sc1.Substring(ipp1, 1) = "-" Then
                                    hizue = kk + 5 - 14
                                End If
                            End If
                        Next
                        If ir1 = 6 Then
                            ir = kk + 5

                            ' Example "√2+1" from base x: tate = base+20, and the "+" gives hizue
                            ' = base+36. ir = base+64, so the overline runs base+20 to base+36.
                            ' With no sign, hizue stays 0 and the line ends at ir.
                            If ir > hizue And hizue > 0 Then
                                gc.DrawLine(pen1b, tate, yy - 11, hizue, yy - 11)
                            Else
                                gc.DrawLine(pen1b, tate, yy - 11, ir, yy - 11)
                            End If
                        End If
                        ' A denominator "x" uses fntcc and is raised 5 pixels, like the lowercase
                        ' branch.
                        If sc2 = "x" Then
                            gc.DrawString(sc2.ToString, fntcc, Brushes.Black, xx + i1 + 5 + kk5 + hiraku, 23 + yy - 12 - 5)
                        Else
                            gc.DrawString(sc2.ToString, fnt, Brushes.Black, xx + i1 + 5 + kk5 + hiraku, 23 + yy - 12)
                        End If
                        ' The bar width comes from the numerator length here, plus 6 when a √ was
                        ' drawn. i2 counts the numerator length plus one.
                        kk3 = sc1.ToString.Length * 13 + 5
                        gc.DrawLine(pen1b, xx + i1 + 5, 25 + yy - 12, xx + i1 + kk3 + 7 + ir1, 25 + yy - 12)
                        i1 = i1 + kk3 + 7 + 5 + ir1
                        i2 = i2 + sc1.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn in fnt. When LenB equals Length it advances 14
                ' pixels and one unit. Otherwise it advances 28 pixels (12 for "°") and two units.
                gc.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + i1, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    i1 = i1 + 14
                    i2 = i2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i1 = i1 + 12
                    Else
                        i1 = i1 + 28
                    End If
                    i2 = i2 + 2
                End If
            End If


            ' Example su = 20: wrap after 40 units or once i1 exceeds 540 pixels. Only the pen
            ' position moves: the current character is already drawn on the old line.
            If i2 >= su * 2 Or i1 > 27 * su Then
                ' Mid(st, 2, 1) is the next character, because the current one is still at the
                ' front. A following period or comma is drawn at the end of the full line, so it
                ' does not start the next line.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    gc.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + i1, yy)
                    ' One space is appended for the extra character taken off here. This keeps the
                    ' fixed pass count within st.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                icc = i1
                i2 = 0
                yy = yy + ib
                i1 = 0
            End If
            ' Drops the character or closing marker handled in this pass. Every branch relies on
            ' this to advance.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Draws on g44 with exactly the same markup, widths and wrapping as gyouc. A layout change
    ''' made in only one of the two makes their output differ.
    ''' </summary>
    Sub gyou44(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i1, i2 As Integer   'i1横位置　i2縦位置
        Dim ib As Integer = 40 '改行幅　
        yy = 12 + yy

        i1 = 0
        i2 = 0
        Dim ir As Integer
        Dim ir1 As Integer
        Dim ic, icc As Integer '全体の横位置　改行の開始位置
        Dim sc1, sc2 As String
        Dim kk1, kk2, kk3, kk, kk5, kk6, tate, hiraku, hizue As Integer
        Dim b1, b, ss, as1 As String
        Dim i11 As Integer, i22 As Integer

        Dim Len1 As Integer = st.Length
        ' As in gyouc, the pass count is fixed from the original length. Multi-character groups
        ' pad st with spaces to keep each Remove within bounds.
        For i = 1 To Len1
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g44.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + i1, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i1 = i1 + 22
                Else
                    i1 = i1 + 15
                End If
                i2 = i2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g44.DrawString("3", fntt, Brushes.Black, xx + i1 + 3, yy)
                i1 = i1 + 12
                i2 = i2 + 1
            ElseIf Strings.Left(st, 1) = "&" Then   'ルート
                ' A missing closing "&" (or "@", "¢", "£" below) makes IndexOf return -1, and
                ' Strings.Left then throws.
                st = st.Remove(0, 1) & "   "
                i11 = st.IndexOf("&")
                sc1 = Strings.Left(st, i11)
                b1 = ""
                For j = 1 To sc1.Length + 2
                    b1 = b1 + " "
                Next
                st = st.Remove(0, i11) & b1

                g44.DrawString("√", fnt, Brushes.Black, xx + i1 + 3, yy)
                g44.DrawString(sc1, fnt, Brushes.Black, xx + i1 + 3 + 19, yy)
                i1 = i1 + (sc1.Length * 16) + 24
                i2 = i2 + sc1.Length + 1
                g44.DrawLine(pen1b, xx + i1 - (sc1.Length * 16), yy + 1, xx + i1, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                i11 = st.IndexOf("@")
                sc1 = Strings.Left(st, i11)
                b1 = ""
                For j = 1 To sc1.Length + 2
                    b1 = b1 + " "
                Next
                st = st.Remove(0, i11) & b1

                g44.DrawString(sc1, fnt, Brushes.Black, xx + i1 + 3, yy)
                i1 = i1 + (sc1.Length * 16)
                i2 = i2 + sc1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                i11 = st.IndexOf("¢")
                sc1 = Strings.Left(st, i11)
                b1 = ""
                For j = 1 To sc1.Length + 2
                    b1 = b1 + " "
                Next
                st = st.Remove(0, i11) & b1

                g44.DrawString(sc1, fnt, Brushes.Black, xx + i1 + 3, yy)
                i1 = i1 + (sc1.Length * 16)
                i2 = i2 + sc1.Length
                If sc1.Length = 2 Then
                    ' The same arc geometry as gyouc: 2-character text gets a 24-pixel arc, and
                    ' any other length gets a 40-pixel one.
                    g44.DrawArc(pen1b, xx + i1 - (sc1.Length * 8) - 8, yy - 2, 24, 10, 185, 170)
                Else
                    g44.DrawArc(pen1b, xx + i1 - (sc1.Length * 8) - 17, yy - 2, 40, 10, 185, 170)
                End If
            ElseIf Strings.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) & "   "
                i11 = st.IndexOf("£")
                sc1 = Strings.Left(st, i11)
                b1 = ""
                For j = 1 To sc1.Length + 2
                    b1 = b1 + " "
                Next
                st = st.Remove(0, i11) & b1

                g44.DrawString(sc1, fnti, Brushes.Black, xx + i1 + 3, yy)
                If sc1.Length = LenB(sc1) Then
                    i1 = i1 + (sc1.Length * 32)
                    i2 = i2 + sc1.Length
                Else
                    ' d = LenB - Length characters count 32 pixels and the rest 14. The halved
                    ' unit count is a Double rounded into i2.
                    i1 = i1 + ((LenB(sc1) - sc1.Length) * 32) + ((sc1.Length - (LenB(sc1) - sc1.Length)) * 14)
                    i2 = i2 + (LenB(sc1) - sc1.Length) + ((sc1.Length - (LenB(sc1) - sc1.Length)) / 2)
                End If
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g44.DrawString("+", fnt, Brushes.Black, xx + i1 + 3, yy - 2)
                g44.DrawString("-", fnt, Brushes.Black, xx + i1 + 3, yy + 8)
                i1 = i1 + 17
                i2 = i2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g44.DrawString("2", fntt, Brushes.Black, xx + i1 + 3, yy)
                i1 = i1 + 12
                i2 = i2 + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                'ここから通分のコード
                st = st.Remove(0, 1) + " "
                kk1 = st.IndexOf("/")
                sc1 = Strings.Left(st, kk1)
                ' As in gyouc, the paddings here add 13 characters plus the two parts' lengths,
                ' which covers the passes this group skips. Both "/" and the closing "#" are
                ' required.
                st = st.Remove(0, kk1 + 1) & "   　  "
                kk2 = st.IndexOf("#")
                sc2 = Strings.Left(st, kk2)
                st = st.Remove(0, kk2) & "    　 " & Space(sc1.Length + sc2.Length)
                If sc1 = "0" Then
                    g44.DrawString("0", fnt, Brushes.Black, xx + i1, yy)
                    i1 = i1 + 15
                    i2 = i2 + 1
                ElseIf sc2 = "1" Then
                    g44.DrawString(sc1, fnt, Brushes.Black, xx + i1, yy)   '計算式表示
                    i1 = i1 + sc1.Length * 15
                    i2 = i2 + sc1.ToString.Length
                Else
                    If sc1.ToString.Length < sc2.ToString.Length Then
                        kk5 = (sc2.ToString.Length - sc1.ToString.Length) * 7
                        If sc1 = "x" Then
                            g44.DrawString(sc1.ToString, fnt, Brushes.Black, xx + i1 + 5 + kk5, yy - 12 - 5)
                        Else
                            g44.DrawString(sc1.ToString, fnt, Brushes.Black, xx + i1 + 5 + kk5, yy - 12)
                        End If
                        g44.DrawString(sc2.ToString, fnt, Brushes.Black, xx + i1 + 5, 23 + yy - 12)
                        kk3 = sc2.ToString.Length * 13 + 5
                        g44.DrawLine(pen1b, xx + i1 + 5, 25 + yy - 12, xx + i1 + kk3 + 7, 25 + yy - 12)
                        i1 = i1 + kk3 + 7 + 5
                        i2 = i2 + sc2.ToString.Length + 1
                    Else
                        kk5 = (sc1.ToString.Length - sc2.ToString.Length) * 7
                        kk = xx + i1 + 5
                        ir1 = 0
                        ir = 0
                        tate = 0
                        hiraku = 0
                        hizue = 0
                        ' Per-character numerator drawing lets a √ start an overline and widen the
                        ' bar by ir1 = 6.
                        For ipp1 As Integer = 0 To sc1.Length - 1
                            If sc1.Substring(ipp1, 1) = "√" Then
                                g44.DrawString("√", fnt, Brushes.Black, kk, yy - 12)
                                tate = kk + 15 + 5
                                kk = kk + 15 + 2
                                ir1 = 6
                                hiraku = 2
                                hizue = 0
                            ElseIf sc1.Substring(ipp1, 1) = "Æ" Then
                                g44.DrawString("+", fnt, Brushes.Black, kk, yy - 14)
                                g44.DrawString("-", fnt, Brushes.Black, kk, yy - 4)
                                kk = kk + 14
                            Else
                                g44.DrawString(sc1.Substring(ipp1, 1), fnt, Brushes.Black, kk, yy - 12)
                                kk = kk + 14
                            End If
                            ' hizue keeps the last "+" or "-" after the √. The overline stops 5
                            ' pixels into that sign rather than at ir.
                            If ir1 = 6 Then
                                If sc1.Substring(ipp1, 1) = "+" Or sc1.Substring(ipp1, 1) = "-" Then
                                    hizue = kk + 5 - 14
                                End If
                            End If
                        Next
                        If ir1 = 6 Then
                            ir = kk + 5

                            If ir > hizue And hizue > 0 Then
                                g44.DrawLine(pen1b, tate, yy - 11, hizue, yy - 11)
                            Else
                                g44.DrawLine(pen1b, tate, yy - 11, ir, yy - 11)
                            End If
                        End If
                        If sc2 = "x" Then
                            g44.DrawString(sc2.ToString, fntcc, Brushes.Black, xx + i1 + 5 + kk5 + hiraku, 23 + yy - 12 - 5)
                        Else
                            g44.DrawString(sc2.ToString, fnt, Brushes.Black, xx + i1 + 5 + kk5 + hiraku, 23 + yy - 12)
                        End If
                        kk3 = sc1.ToString.Length * 13 + 5
                        g44.DrawLine(pen1b, xx + i1 + 5, 25 + yy - 12, xx + i1 + kk3 + 7 + ir1, 25 + yy - 12)
                        i1 = i1 + kk3 + 7 + 5 + ir1
                        i2 = i2 + sc1.ToString.Length + 1
                    End If
                End If
            Else
                g44.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + i1, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    i1 = i1 + 14
                    i2 = i2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i1 = i1 + 12
                    Else
                        i1 = i1 + 28
                    End If
                    i2 = i2 + 2
                End If
            End If


            ' The same wrap rule as gyouc: su * 2 units or 27 * su pixels, then down 40 pixels and
            ' back to the left edge.
            If i2 >= su * 2 Or i1 > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g44.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + i1, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                icc = i1
                i2 = 0
                yy = yy + ib
                i1 = 0
            End If
            ' Removes one character per pass, which the fixed pass count depends on.
            st = st.Remove(0, 1)
        Next
    End Sub
End Class
