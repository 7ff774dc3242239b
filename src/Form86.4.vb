' Draws a line of marked-up maths text onto a drawing surface, wrapping it into rows, and finds
' the foot of a perpendicular with an optional right-angle mark. gyou2pg and gyou23 use the same
' parser and layout. Each walks st one character per pass and branches on marker characters. Each
' pass advances a pixel cursor retu and a width count lenn, and starts a new row 40 px lower once
' either count passes the limit set by su. The two differ in target surface (pg or g3) and in a
' few branches, so a change to one must be made to the other by hand. twoone is independent: it
' returns the foot of the perpendicular and draws on g. With Option Strict Off, the Double results
' of ^, / and Math are silently rounded into Integer variables, and all three methods depend on
' that.
Option Strict Off

Partial Public Class Form86
    Inherits System.Windows.Forms.Form

    Public Sub gyou2pg(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim re, retu, lenn As Integer, kor As Integer = 40
        Dim c, d, f, h, i, j, k, l, mozi As Integer
        Dim nx, ny, bx, by As String
        ' Fractions draw their numerator at yy - 12, so this shift puts a first-row numerator
        ' exactly at the caller's yy.
        yy = 12 + yy
        retu = 0  '' 横(列)の大きさ
        lenn = 0   '' 長さ
        ' The bound is read once at loop entry, so the loop runs the original length of st while
        ' st loses one leading character per pass. Group branches consume several characters in
        ' one pass and pad st with spaces, so later passes never remove from an empty string. The
        ' padding is then drawn as blank advance.
        For al As Integer = 1 To st.Length
            ' "m" and "w" advance 22 px and other letters 15 px; each letter adds 1 to lenn.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                Call pg.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + retu, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    retu = retu + 22
                Else
                    retu = retu + 15
                End If
                lenn += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                Call pg.DrawString("3", fntt, Brushes.Black, xx + retu + 3, yy)
                retu = retu + 12
                lenn += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' Trace for "&ab&cd": st becomes "ab&cd   ", mozi is 2 and nx is "ab". st becomes
                ' "&cd" plus seven spaces, and the Remove at the end of the pass drops that "&",
                ' so the next pass starts at "c".
                st = st.Remove(0, 1) & "   "
                mozi = st.IndexOf("&")
                nx = Strings.Left(st, mozi)
                bx = ""
                For i = 1 To nx.Length + 2
                    bx = bx & " "
                Next
                st = st.Remove(0, mozi) & bx
                Call pg.DrawString("√", fnt, Brushes.Black, xx + retu + 3, yy)
                Call pg.DrawString(nx, fnt, Brushes.Black, xx + retu + 3 + 19, yy)
                ' With nx "ab" the cursor moves 2*16+24 = 56 px. The overline then spans the last
                ' 32 px, from old retu+24 to old retu+56, covering the radicand, which was drawn
                ' from old retu+22.
                retu = retu + nx.Length * 16 + 24
                lenn = lenn + nx.Length + 1
                Call pg.DrawLine(pen1b, xx + retu - nx.Length * 16, yy + 1, xx + retu, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                mozi = st.IndexOf("@")
                nx = Strings.Left(st, mozi)
                bx = ""
                For i = 1 To nx.Length + 2
                    bx = bx & " "
                Next
                st = st.Remove(0, mozi) & bx
                ' Draws the group in one call at 16 px per character, with no decoration; lenn
                ' counts one per character.
                Call pg.DrawString(nx, fnt, Brushes.Black, xx + retu + 3, yy)
                retu = retu + nx.Length * 16
                lenn = lenn + nx.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                mozi = st.IndexOf("¢")
                nx = Strings.Left(st, mozi)
                bx = ""
                For i = 1 To nx.Length + 2
                    bx = bx & " "
                Next
                st = st.Remove(0, mozi) & bx
                Call pg.DrawString(nx, fnt, Brushes.Black, xx + retu + 3, yy)
                retu = retu + nx.Length * 16
                lenn = lenn + nx.Length
                ' Both arcs sit near the group's middle, at the new retu minus nx.Length*8. A
                ' two-character group gets a 24-px arc and any other length gets a 40-px one.
                ' Sweeping 170° from 185° draws the upper half of the ellipse.
                If nx.Length = 2 Then
                    Call pg.DrawArc(pen1b, xx + retu - nx.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                Else
                    Call pg.DrawArc(pen1b, xx + retu - nx.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                End If
            ElseIf Strings.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) & "   "
                mozi = st.IndexOf("£")
                nx = Strings.Left(st, mozi)
                bx = ""
                For i = 1 To nx.Length + 2
                    bx = bx & " "
                Next
                st = st.Remove(0, mozi) & bx
                Call pg.DrawString(nx, fnti, Brushes.Black, xx + retu + 3, yy)
                ' When LenB equals the length, each character takes 32 px. Otherwise LenB - Length
                ' characters are counted at 32 px and the rest at 14 px. Example: 3 characters
                ' with LenB 4 give 1*32 + 2*14 = 60 px and lenn += 1 + 2/2 = 2.
                If nx.Length = LenB(nx) Then
                    retu = retu + nx.Length * 32
                    lenn = lenn + nx.Length
                Else
                    retu = retu + (LenB(nx) - nx.Length) * 32 + (nx.Length - (LenB(nx) - nx.Length)) * 14
                    lenn = lenn + (LenB(nx) - nx.Length) + (nx.Length - (LenB(nx) - nx.Length)) / 2
                End If
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' The plus is drawn 2 px above and the minus 8 px below the baseline, together
                ' filling 17 px.
                Call pg.DrawString("+", fnt, Brushes.Black, xx + retu + 3, yy - 2)
                Call pg.DrawString("-", fnt, Brushes.Black, xx + retu + 3, yy + 8)
                retu = retu + 17
                lenn = lenn + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                Call pg.DrawString("2", fntt, Brushes.Black, xx + retu + 3, yy)
                retu = retu + 12
                lenn = lenn + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Trace for "#12/5#x": st becomes "12/5#x ", nx is "12", then st becomes "5#x"
                ' plus padding and ny is "5". st then starts at the closing "#", which the
                ' end-of-pass Remove drops. The padding, including a full-width space, keeps st
                ' longer than the passes still to run.
                st = st.Remove(0, 1) & " "
                mozi = st.IndexOf("/")
                nx = Strings.Left(st, mozi)
                st = st.Remove(0, mozi + 1) & "   　  "
                mozi = st.IndexOf("#")
                ny = Strings.Left(st, mozi)
                st = st.Remove(0, mozi) & "    　 " & Space(nx.Length + ny.Length)
                ' The checks compare text, so only a numerator of exactly "0" collapses to a
                ' single 0, and only a denominator of exactly "1" draws the numerator inline at 15
                ' px per character.
                If nx = "0" Then
                    Call pg.DrawString("0", fnt, Brushes.Black, xx + retu, yy)
                    retu = retu + 15
                    lenn = lenn + 1
                ElseIf ny = "1" Then
                    Call pg.DrawString(nx, fnt, Brushes.Black, xx + retu, yy)
                    retu = retu + nx.Length * 15
                    lenn = lenn + nx.ToString.Length
                ElseIf nx.ToString.Length < ny.ToString.Length Then
                    c = (ny.ToString.Length - nx.ToString.Length) * 7
                    ' A lone "x" numerator uses fntcc with a further 5 px lift, like the lowercase
                    ' letters in the first branch.
                    If nx = "x" Then
                        Call pg.DrawString(nx.ToString, fntcc, Brushes.Black, xx + retu + 5 + c, yy - 12 - 5)
                    Else
                        Call pg.DrawString(nx.ToString, fnt, Brushes.Black, xx + retu + 5 + c, yy - 12)
                    End If

                    Call pg.DrawString(ny.ToString, fnt, Brushes.Black, xx + retu + 5, 23 + yy - 12)
                    d = ny.ToString.Length * 13 + 5
                    Call pg.DrawLine(pen1b, xx + retu + 5, 25 + yy - 12, xx + retu + d + 7, 25 + yy - 12)
                    retu = retu + d + 7 + 5
                    lenn = lenn + ny.ToString.Length + 1
                Else
                    ' A numerator at least as long as the denominator is drawn one character at a
                    ' time, 14 px apart, so that a √ or Æ inside it can be laid out. c then shifts
                    ' the shorter denominator right to centre it.
                    c = (nx.ToString.Length - ny.ToString.Length) * 7
                    d = xx + retu + 5
                    Dim aaa As Integer = 0, bbb, ccc, de, ef, gg As Integer
                    ef = 0
                    gg = 0
                    For i = 0 To nx.Length - 1
                        ' ccc is where the root's overline starts, 20 px right of the sign. aaa =
                        ' 6 widens the fraction bar and the advance, and gg = 2 nudges the
                        ' denominator. ef is reset so that a sign seen before this root cannot end
                        ' its overline.
                        If nx.Substring(i, 1) = "√" Then
                            Call pg.DrawString("√", fnt, Brushes.Black, d, yy - 12)
                            ccc = d + 15 + 5
                            d = d + 15 + 2
                            aaa = 6
                            gg = 2
                            ef = 0
                        Else
                            If nx.Substring(i, 1) = "Æ" Then
                                Call pg.DrawString("+", fnt, Brushes.Black, d, yy - 14)
                                Call pg.DrawString("-", fnt, Brushes.Black, d, yy - 4)
                                d = d + 14
                            Else
                                Call pg.DrawString(nx.Substring(i, 1), fnt, Brushes.Black, d, yy - 12)
                                d = d + 14
                            End If
                        End If
                        ' After a root, each "+" or "-" sets ef to that sign's x plus 5, so the
                        ' last such sign decides where the overline stops.
                        If aaa = 6 Then
                            If nx.Substring(i, 1) = "+" Or nx.Substring(i, 1) = "-" Then
                                ef = d + 5 - 14
                            End If
                        End If
                    Next
                    ' Example "#√3+1/2#": the root gives ccc = x0+20, the "+" gives ef = x0+36,
                    ' and the end gives bbb = x0+64. The overline therefore covers only the 3,
                    ' from x0+20 to x0+36, where x0 is xx+retu+5.
                    If aaa = 6 Then
                        bbb = d + 5
                        If bbb > ef And ef > 0 Then
                            Call pg.DrawLine(pen1b, ccc, yy - 11, ef, yy - 11)
                        Else
                            Call pg.DrawLine(pen1b, ccc, yy - 11, bbb, yy - 11)
                        End If
                    End If
                    Call pg.DrawString(ny.ToString, fnt, Brushes.Black, xx + retu + 5 + c + gg, 23 + yy - 12)
                    ' Bar length comes from nx.Length, which counts the √ and Æ characters, plus
                    ' 12 and aaa; lenn counts the numerator length plus 1.
                    d = nx.ToString.Length * 13 + 5
                    Call pg.DrawLine(pen1b, xx + retu + 5, 25 + yy - 12, xx + retu + d + 7 + aaa, 25 + yy - 12)
                    retu = retu + d + 7 + 5 + aaa
                    lenn = lenn + nx.ToString.Length + 1
                End If
            Else
                ' Any other character is drawn in fnt. It advances 14 px and counts 1 when its
                ' length equals LenB; otherwise it advances 28 px (12 px for "°") and counts 2.
                Call pg.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + retu, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then  '' 半角かどうかの判定
                    retu = retu + 14
                    lenn = lenn + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        retu = retu + 12
                    Else
                        retu = retu + 28
                    End If
                    lenn = lenn + 2
                End If
            End If
            ' Example su = 20: the row ends once lenn reaches 40 or retu exceeds 540 px. If the
            ' next character is one of the four commas or stops, it is drawn at the end of this
            ' row instead of opening the next one. Appending " " and removing the current
            ' character lets the end-of-pass Remove drop the punctuation while keeping st long
            ' enough.
            If lenn >= su * 2 Or retu > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    Call pg.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + retu, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                f = retu
                lenn = 0
                ' The next row starts kor = 40 px lower at the left margin, with both counters
                ' cleared.
                yy = yy + kor
                retu = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub

    ''' <summary>
    ''' Same layout as gyou2pg, drawn on g3. Here "¢" always gets the 24-px arc, "£" has no branch
    ''' and is drawn as an ordinary character, and a denominator of "x" uses fntcc lifted 5 px, just
    ''' as a numerator "x" does.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim re, retu, lenn As Integer, kor As Integer = 40
        Dim c, d, f, h, i, j, k, l, mozi As Integer
        Dim nx, ny, bx, by As String
        yy = 12 + yy
        retu = 0  '' 横(列)の大きさ
        lenn = 0   '' 長さ
        ' As in gyou2pg, the pass count is fixed at entry and group branches pad st so every pass
        ' has a character to remove.
        For al As Integer = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                Call g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + retu, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    retu = retu + 22
                Else
                    retu = retu + 15
                End If
                lenn += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                Call g3.DrawString("3", fntt, Brushes.Black, xx + retu + 3, yy)
                retu = retu + 12
                lenn += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                mozi = st.IndexOf("&")
                nx = Strings.Left(st, mozi)
                bx = ""
                For i = 1 To nx.Length + 2
                    bx = bx & " "
                Next
                st = st.Remove(0, mozi) & bx
                Call g3.DrawString("√", fnt, Brushes.Black, xx + retu + 3, yy)
                Call g3.DrawString(nx, fnt, Brushes.Black, xx + retu + 3 + 19, yy)
                retu = retu + nx.Length * 16 + 24
                lenn = lenn + nx.Length + 1
                Call g3.DrawLine(pen1b, xx + retu - nx.Length * 16, yy + 1, xx + retu, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                mozi = st.IndexOf("@")
                nx = Strings.Left(st, mozi)
                bx = ""
                For i = 1 To nx.Length + 2
                    bx = bx & " "
                Next
                st = st.Remove(0, mozi) & bx
                Call g3.DrawString(nx, fnt, Brushes.Black, xx + retu + 3, yy)
                retu = retu + nx.Length * 16
                lenn = lenn + nx.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                mozi = st.IndexOf("¢")
                nx = Strings.Left(st, mozi)
                bx = ""
                For i = 1 To nx.Length + 2
                    bx = bx & " "
                Next
                st = st.Remove(0, mozi) & bx
                Call g3.DrawString(nx, fnt, Brushes.Black, xx + retu + 3, yy)
                retu = retu + nx.Length * 16
                lenn = lenn + nx.Length
                ' The arc's x position still scales with nx.Length while its width stays 24 px, so
                ' groups longer than two characters get an arc narrower than the text.
                Call g3.DrawArc(pen1b, xx + retu - nx.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                Call g3.DrawString("+", fnt, Brushes.Black, xx + retu + 3, yy - 2)
                Call g3.DrawString("-", fnt, Brushes.Black, xx + retu + 3, yy + 8)
                retu = retu + 17
                lenn = lenn + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                Call g3.DrawString("2", fntt, Brushes.Black, xx + retu + 3, yy)
                retu = retu + 12
                lenn = lenn + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & " "
                mozi = st.IndexOf("/")
                nx = Strings.Left(st, mozi)
                st = st.Remove(0, mozi + 1) & "   　  "
                mozi = st.IndexOf("#")
                ny = Strings.Left(st, mozi)
                st = st.Remove(0, mozi) & "    　 " & Space(nx.Length + ny.Length)
                If nx = "0" Then
                    Call g3.DrawString("0", fnt, Brushes.Black, xx + retu, yy)
                    retu = retu + 15
                    lenn = lenn + 1
                ElseIf ny = "1" Then
                    Call g3.DrawString(nx, fnt, Brushes.Black, xx + retu, yy)
                    retu = retu + nx.Length * 15
                    lenn = lenn + nx.ToString.Length
                ElseIf nx.ToString.Length < ny.ToString.Length Then
                    c = (ny.ToString.Length - nx.ToString.Length) * 7
                    If nx = "x" Then
                        Call g3.DrawString(nx.ToString, fntcc, Brushes.Black, xx + retu + 5 + c, yy - 12 - 5)
                    Else
                        Call g3.DrawString(nx.ToString, fnt, Brushes.Black, xx + retu + 5 + c, yy - 12)
                    End If
                    ' A denominator of "x" is lifted 5 px and drawn in fntcc, matching the
                    ' numerator case above.
                    If ny = "x" Then
                        Call g3.DrawString(ny.ToString, fntcc, Brushes.Black, xx + retu + 5, 23 + yy - 12 - 5)
                    Else
                        Call g3.DrawString(ny.ToString, fnt, Brushes.Black, xx + retu + 5, 23 + yy - 12)
                    End If
                    d = ny.ToString.Length * 13 + 5
                    Call g3.DrawLine(pen1b, xx + retu + 5, 25 + yy - 12, xx + retu + d + 7, 25 + yy - 12)
                    retu = retu + d + 7 + 5
                    lenn = lenn + ny.ToString.Length + 1
                Else
                    c = (nx.ToString.Length - ny.ToString.Length) * 7
                    d = xx + retu + 5
                    Dim aaa As Integer = 0, bbb, ccc, de, ef, gg As Integer
                    ef = 0
                    gg = 0
                    For i = 0 To nx.Length - 1
                        If nx.Substring(i, 1) = "√" Then
                            Call g3.DrawString("√", fnt, Brushes.Black, d, yy - 12)
                            ccc = d + 15 + 5
                            d = d + 15 + 2
                            aaa = 6
                            gg = 2
                            ef = 0
                        Else
                            If nx.Substring(i, 1) = "Æ" Then
                                Call g3.DrawString("+", fnt, Brushes.Black, d, yy - 14)
                                Call g3.DrawString("-", fnt, Brushes.Black, d, yy - 4)
                                d = d + 14
                            Else
                                Call g3.DrawString(nx.Substring(i, 1), fnt, Brushes.Black, d, yy - 12)
                                d = d + 14
                            End If
                        End If
                        If aaa = 6 Then
                            If nx.Substring(i, 1) = "+" Or nx.Substring(i, 1) = "-" Then
                                ef = d + 5 - 14
                            End If
                        End If
                    Next
                    If aaa = 6 Then
                        bbb = d + 5
                        If bbb > ef And ef > 0 Then
                            Call g3.DrawLine(pen1b, ccc, yy - 11, ef, yy - 11)
                        Else
                            Call g3.DrawLine(pen1b, ccc, yy - 11, bbb, yy - 11)
                        End If
                    End If
                    ' The same "x" rule applies to the denominator in the wide-numerator layout,
                    ' keeping the c + gg shift.
                    If ny = "x" Then
                        Call g3.DrawString(ny.ToString, fntcc, Brushes.Black, xx + retu + 5 + c + gg, 23 + yy - 12 - 5)
                    Else
                        Call g3.DrawString(ny.ToString, fnt, Brushes.Black, xx + retu + 5 + c + gg, 23 + yy - 12)
                    End If
                    d = nx.ToString.Length * 13 + 5
                    Call g3.DrawLine(pen1b, xx + retu + 5, 25 + yy - 12, xx + retu + d + 7 + aaa, 25 + yy - 12)
                    retu = retu + d + 7 + 5 + aaa
                    lenn = lenn + nx.ToString.Length + 1
                End If
            Else
                Call g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + retu, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then  '' 半角かどうかの判定
                    retu = retu + 14
                    lenn = lenn + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        retu = retu + 12
                    Else
                        retu = retu + 28
                    End If
                    lenn = lenn + 2
                End If
            End If
            ' The wrap rule and the end-of-row punctuation handling are identical to gyou2pg.
            If lenn >= su * 2 Or retu > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    Call g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + retu, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                f = retu
                lenn = 0
                yy = yy + kor
                retu = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub


    ''' <summary>
    ''' Returns the foot P of the perpendicular from C = (cx, cy) to the line through A and B,
    ''' rounded, in at(1) and at(2); at(0) stays 0. kaku selects drawing on g: 0 draws nothing, 1
    ''' draws segment CP with pen2b, and 2 and 3 also draw a 20-px right-angle mark on opposite
    ''' sides of CP. A and B must differ, because aa, the divisor, is the squared length of AB.
    ''' </summary>
    Function twoone(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal kaku As Integer) As Integer()
        Dim aa, bb As Integer
        Dim at(2) As Integer
        ' P = B + t(A - B) with t = ((C - B)·(A - B)) / |A - B|²; multiplying out gives x = bb/aa.
        ' Example A(0,0), B(100,0), C(30,40): aa = 10000, bb = 300000, so P = (30, 0).
        aa = (ay - by) ^ 2 + (ax - bx) ^ 2
        bb = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx + (ax - bx) ^ 2 * cx
        at(1) = bb / aa
        ' y is found the same way as x, with the roles of x and y swapped, so it does not
        ' depend on the rounded at(1) and a vertical AB needs no special case.
        at(2) = ((cx - bx) * (ax - bx) * (ay - by) + (ax - bx) ^ 2 * by + (ay - by) ^ 2 * cy) / aa
        Select Case kaku
            Case 0
            Case 1
                g.DrawLine(pen2b, cx, cy, at(1), at(2))
            Case 2
                g.DrawLine(pen2b, cx, cy, at(1), at(2))
                ' angle is the direction from P toward C in degrees, and (x3, y3) lies 20 px from
                ' P along PC. In the example the angle is 90°, giving (30, 20).
                Dim angle As Single = Math.Atan2(cy - at(2), cx - at(1)) / Math.PI * 180
                Dim r As Integer = 20
                Dim x3 As Integer = at(1) + r * Math.Cos(angle / 180 * Math.PI)
                Dim y3 As Integer = at(2) + r * Math.Sin(angle / 180 * Math.PI)
                Dim x1, y1, x2, y2 As Integer
                ' (x1, y1) lies 20 px from P turned +90°, and (x2, y2) is the corner r*1.41 ≈ r√2
                ' away along +45°. The two lines close a square against CP and AB; in the example
                ' x1,y1 = (10, 0) and the corner is (10, 20).
                x1 = r * Math.Cos((90 + angle) / 180 * Math.PI)
                y1 = r * Math.Sin((90 + angle) / 180 * Math.PI)
                x1 = at(1) + x1
                y1 = at(2) + y1
                x2 = r * 1.41 * Math.Cos((angle + 45) / 180 * Math.PI)
                y2 = r * 1.41 * Math.Sin((angle + 45) / 180 * Math.PI)
                x2 = at(1) + x2
                y2 = at(2) + y2
                g.DrawLine(pen1b, x3, y3, x2, y2)
                g.DrawLine(pen1b, x1, y1, x2, y2)
            Case 3
                g.DrawLine(pen2b, cx, cy, at(1), at(2))
                Dim angle As Single = Math.Atan2(cy - at(2), cx - at(1)) / Math.PI * 180
                Dim r As Integer = 20
                Dim x3 As Integer = at(1) + r * Math.Cos(angle / 180 * Math.PI)
                Dim y3 As Integer = at(2) + r * Math.Sin(angle / 180 * Math.PI)
                Dim x1, y1, x2, y2 As Integer
                ' The mirror image of case 2, using -90° and -45°. The same example gives (50, 0)
                ' and corner (50, 20), placing the mark on the other side of CP.
                x1 = r * Math.Cos((-90 + angle) / 180 * Math.PI)
                y1 = r * Math.Sin((-90 + angle) / 180 * Math.PI)
                x1 = at(1) + x1
                y1 = at(2) + y1
                x2 = r * 1.41 * Math.Cos((angle - 45) / 180 * Math.PI)
                y2 = r * 1.41 * Math.Sin((angle - 45) / 180 * Math.PI)
                x2 = at(1) + x2
                y2 = at(2) + y2
                g.DrawLine(pen1b, x3, y3, x2, y2)
                g.DrawLine(pen1b, x1, y1, x2, y2)
        End Select
        ' at is returned for every kaku, including 0, so callers can use P without drawing
        ' anything.
        Return at
    End Function

End Class
