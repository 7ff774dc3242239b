' Generates randomized exercises 4 to 6 on direct proportion (y = ax), builds their answer keys,
' and handles the buttons that show, combine and copy them. Each mon procedure blanks the answer
' picture, redraws the shared problem bitmap through g and gyou2, stores answer strings in
' numbered slots of monkotas, and sets monnum. Button7 (answer sheet) and Button9 (extra form)
' then read monnum to know which problem is current. Every fraction built here is reduced by
' scanning candidate divisors for the largest common one, and is passed to the drawing helpers as
' an optional "-" followed by "#numerator/denominator#". Button8 calls mon1 to mon6 in turn and
' copies img into canvas right after each call, because each call overwrites img.
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Problem 4 draws a 9-column x/y table for y = (minus2/plus2)x and hides three y cells behind
    ''' labels. It stores the hidden values, the equation, one y value and one x value in
    ''' monkotas(9) to monkotas(14), then draws the question text.
    ''' </summary>
    Public Sub mon4() '事前の設定
        Dim c(10) As Integer
        Dim i, j, k, l, m As Integer
        Dim a, b, e, f, h As Integer, str3 As String
        Dim str1, str2 As String
        Dim shou As Integer, bun As Integer
        Dim minus2 As Integer, plus2 As Integer
        Dim str4, str5, str6 As String
        ' Button7 and Button9 read monnum to pick problem 4's answers and companion form.
        monnum = 4

        ' Blanking the answer picture keeps the previous problem's answers from showing next to
        ' the new question.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3

        ' The table has rows at y 100 to 140 (x) and 140 to 200 (y), and a header column ending at
        ' x 54. Each data column is 60 px wide, starting at 65 + 60*e.
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g.DrawLine(pen2b, 25, 100, 585, 100)
        g.DrawLine(pen2b, 25, 140, 585, 140)
        g.DrawLine(pen2b, 25, 200, 585, 200)
        g.DrawLine(pen2b, 54, 100, 54, 200)
        Dim youk As Integer = 1
        g.DrawString("x", fntcc, Brushes.Black, 28, 100 - youk)
        g.DrawString("y", fntcc, Brushes.Black, 28, 150 - youk)

        ' youk is reused as a vertical text offset inside cells.
        youk = 6
        ' f is 1 or 2, the step between x values, so the x row runs -4f..4f. With f = 2 it reads
        ' -8, -6, ..., 8.
        f = rnd.Next(1, 3)
        For e = 0 To 8
            ' Columns 4 to 8 hold non-negative x values, which have no minus sign, so they are
            ' shifted 8 px right to stay roughly centred.
            If e > 3 Then
                g.DrawString(((e - 4) * f).ToString, fnt, Brushes.Black, 65 + 60 * e + 8, 100 + youk)
            Else
                g.DrawString(((e - 4) * f).ToString, fnt, Brushes.Black, 65 + 60 * e, 100 + youk)
            End If
        Next


        ' The constant is minus2/plus2. The loop keeps |y| at x = 4f under 100, and rejects pairs
        ' where plus2 divides minus2, so the constant is never an integer. For example, 6/3 is
        ' rejected, but 3/6 is kept and becomes 1/2.
        Do
            minus2 = rnd.Next(1, 16)
            plus2 = rnd.Next(2, 16)
        Loop While minus2 * 4 * f / plus2 >= 100 Or (minus2 Mod plus2 = 0)
        ' A coin flip makes the constant negative half the time. The first branch leaves minus2
        ' unchanged.
        If rnd.Next(0, 2) < 1 Then
            minus2 = minus2
        Else
            minus2 = -1 * minus2
        End If



        ' For each column, y = minus2*(e-4)*f / plus2 is formed as numerator shou over denominator
        ' bun.
        For e = 0 To 8
            shou = minus2 * (e - 4) * f
            bun = plus2
            h = 1
            ' h ends as the greatest common divisor, because bun is at most 15 and every divisor
            ' up to 16 is tried. When shou is 0, every divisor of bun passes, so h = bun and the
            ' cell becomes 0/1, drawn as plain "0".
            For k = 1 To 16
                If shou Mod k = 0 And bun Mod k = 0 Then
                    h = k
                End If
            Next k
            ' The division is exact, since h divides both values, so assigning the result back to
            ' Integer loses nothing. Example: minus2 = -3, plus2 = 4, f = 2, e = 1 gives 18/4,
            ' with h = 2, so 9/2.
            shou = shou / h
            bun = bun / h
            ' Both branches lay out a y cell the same way. Whole numbers go through DrawString,
            ' and fractions go through gyou2 at y 145.
            If e > 3 Then
                If bun = 1 Then
                    Select Case shou.ToString.Length
                        Case 1
                            g.DrawString(shou.ToString, fnt, Brushes.Black, 65 + 60 * e + 8, 150 + youk)
                        Case 2
                            g.DrawString(shou.ToString, fnt, Brushes.Black, 65 + 60 * e + 8 - 8, 150 + youk)
                        Case 3
                            g.DrawString(shou.ToString, fnt, Brushes.Black, 65 + 60 * e + 8 - 16, 150 + youk)
                        Case 4
                            g.DrawString(shou.ToString, fnt, Brushes.Black, 65 + 60 * e + 8 - 24, 150 + youk)
                    End Select
                Else
                    ' l estimates the fraction's width in characters. For negatives, one is added
                    ' to the denominator's length to leave room for the sign. Example: -9/2 gives
                    ' m = 2 and shou's text "-9" has length 2, so l = 2 and the cell moves 8 px
                    ' left.
                    If shou < 0 Then
                        m = bun.ToString.Length + 1
                        l = bun.ToString.Length + 1
                    Else
                        m = bun.ToString.Length
                    End If
                    If shou.ToString.Length > m Then
                        l = shou.ToString.Length
                    Else
                        l = m
                    End If

                    If shou >= 0 Then
                        str4 = ""
                    Else
                        str4 = "-"
                    End If
                    ' Each extra character moves the start 8 px left. Widths outside 1 to 4 match
                    ' no case, so nothing is drawn for that cell.
                    Select Case l
                        Case 1
                            gyou2(65 + 60 * e + 8, 145, str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#", 5)
                        Case 2
                            gyou2(65 + 60 * e + 8 - 8, 145, str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#", 5)
                        Case 3
                            gyou2(65 + 60 * e + 8 - 16, 145, str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#", 5)
                        Case 4
                            gyou2(65 + 60 * e + 8 - 24, 145, str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#", 5)
                    End Select
                End If
            Else
                If bun = 1 Then
                    Select Case shou.ToString.Length
                        Case 1
                            g.DrawString(shou.ToString, fnt, Brushes.Black, 65 + 60 * e + 8, 150 + youk)
                        Case 2
                            g.DrawString(shou.ToString, fnt, Brushes.Black, 65 + 60 * e + 8 - 8, 150 + youk)
                        Case 3
                            g.DrawString(shou.ToString, fnt, Brushes.Black, 65 + 60 * e + 8 - 16, 150 + youk)
                        Case 4
                            g.DrawString(shou.ToString, fnt, Brushes.Black, 65 + 60 * e + 8 - 24, 150 + youk)
                    End Select
                Else
                    If shou < 0 Then
                        m = bun.ToString.Length + 1
                        l = bun.ToString.Length + 1
                    Else
                        m = bun.ToString.Length
                    End If
                    If shou.ToString.Length > m Then
                        l = shou.ToString.Length
                    Else
                        l = m
                    End If
                    If shou >= 0 Then
                        str4 = ""
                    Else
                        str4 = "-"
                    End If
                    Select Case l
                        Case 1
                            gyou2(65 + 60 * e + 8, 145, str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#", 5)
                        Case 2
                            gyou2(65 + 60 * e + 8 - 8, 145, str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#", 5)
                        Case 3
                            gyou2(65 + 60 * e + 8 - 16, 145, str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#", 5)
                        Case 4
                            gyou2(65 + 60 * e + 8 - 24, 145, str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#", 5)
                    End Select
                End If
            End If
        Next e


        ' Three distinct columns are picked from 0 to 7, so column 8 is never hidden. The swaps
        ' below use c(4) as a temporary and leave c(1) < c(2) < c(3). Example: 5, 2, 1 becomes 2,
        ' 5, 1, then 2, 1, 5, then 1, 2, 5. Sorting makes ア, イ, ウ run left to right.
        c(1) = rnd.Next(0, 8)
        Do
            c(2) = rnd.Next(0, 8)
        Loop While c(1) = c(2)
        If c(1) > c(2) Then
            c(4) = c(2)
            c(2) = c(1)
            c(1) = c(4)
        End If
        Do
            c(3) = rnd.Next(0, 8)
        Loop Until c(1) <> c(3) And c(2) <> c(3)
        If c(3) < c(2) Then
            c(4) = c(3)
            c(3) = c(2)
            c(2) = c(4)
        End If
        If c(2) < c(1) Then
            c(4) = c(2)
            c(2) = c(1)
            c(1) = c(4)
        End If
        ' The white fill wipes the drawn y value and then frames the blank. This must come after
        ' the column loop, or the loop would redraw the value.
        g.FillRectangle(Brushes.White, 63 + 60 * c(1) - 8, 142, 62, 53)
        g.DrawRectangle(pen1b, 63 + 60 * c(1), 152, 47, 33)
        g.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * c(1) - 11, 150 + youk)

        g.FillRectangle(Brushes.White, 63 + 60 * c(2) - 8, 142, 62, 53)
        g.DrawRectangle(pen1b, 63 + 60 * c(2), 152, 47, 33)
        g.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * c(2) - 11, 150 + youk)

        g.FillRectangle(Brushes.White, 63 + 60 * c(3) - 8, 142, 62, 53)
        g.DrawRectangle(pen1b, 63 + 60 * c(3), 152, 47, 33)
        g.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * c(3) - 11, 150 + youk)

        ' The same y formula and reduction as the table, applied to each hidden column, gives the
        ' answers for ア, イ, ウ in monkotas(9) to monkotas(11).
        shou = f * minus2 * (c(1) - 4)
        bun = plus2
        h = 1
        For k = 1 To 16
            If shou Mod k = 0 And bun Mod k = 0 Then
                h = k
            End If
        Next k
        shou = shou / h
        bun = bun / h
        If shou >= 0 Then
            str4 = ""
        Else
            str4 = "-"
        End If

        If bun = 1 Then
            monkotas(9) = shou.ToString
        Else
            monkotas(9) = str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#"
        End If


        shou = f * minus2 * (c(2) - 4)
        bun = plus2
        h = 1
        For k = 1 To 16
            If shou Mod k = 0 And bun Mod k = 0 Then
                h = k
            End If
        Next k
        shou = shou / h
        bun = bun / h
        If shou >= 0 Then
            str4 = ""
        Else
            str4 = "-"
        End If
        If bun = 1 Then
            monkotas(10) = shou.ToString
        Else
            monkotas(10) = str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#"
        End If

        shou = f * minus2 * (c(3) - 4)
        bun = plus2
        h = 1
        For k = 1 To 16
            If shou Mod k = 0 And bun Mod k = 0 Then
                h = k
            End If
        Next k
        shou = shou / h
        bun = bun / h
        If shou >= 0 Then
            str4 = ""
        Else
            str4 = "-"
        End If
        If bun = 1 Then
            monkotas(11) = shou.ToString
        Else
            monkotas(11) = str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#"
        End If

        ' The reduced constant itself forms the equation answer in monkotas(12).
        shou = minus2
        bun = plus2
        h = 1
        For k = 1 To 16
            If shou Mod k = 0 And bun Mod k = 0 Then
                h = k
            End If
        Next k
        shou = shou / h
        bun = bun / h
        If shou >= 0 Then
            str4 = ""
        Else
            str4 = "-"
        End If
        monkotas(12) = "y=" & str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#x"
        ' These two overrides would render a coefficient of 1 or -1 as x or -x.
        If bun = 1 And shou = 1 Then
            monkotas(12) = "y=x"
        End If
        If bun = 1 And shou = -1 Then
            monkotas(12) = "y=-x"
        End If

        ' c(5) is the x value asked about in question (3): a magnitude of 5f to 10f-1 with a
        ' random sign. Its y, c(5)*minus2/plus2, is the answer.
        c(5) = rnd.Next(5 * f, 10 * f)
        If rnd.Next(0, 2) < 1 Then
            c(5) = c(5)
        Else
            c(5) = -1 * c(5)
        End If

        shou = c(5) * minus2
        bun = plus2
        h = 1
        For k = 1 To 16
            If shou Mod k = 0 And bun Mod k = 0 Then
                h = k
            End If
        Next k
        shou = shou / h
        bun = bun / h
        If shou >= 0 Then
            str4 = ""
        Else
            str4 = "-"
        End If
        If bun = 1 Then
            monkotas(13) = "y=" & shou.ToString
        Else
            monkotas(13) = "y=" & str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#"
        End If

        ' c(6) is the hidden x for question (4). It must differ in magnitude from c(5) so that the
        ' two questions differ.
        Do
            c(6) = rnd.Next(5 * f, 10 * f)
        Loop While Math.Abs(c(5)) = c(6)
        If rnd.Next(0, 2) < 1 Then
            c(6) = c(6)
        Else
            c(6) = -1 * c(6)
        End If

        shou = c(6) * minus2
        bun = plus2

        h = 1
        For k = 1 To 16
            If shou Mod k = 0 And bun Mod k = 0 Then
                h = k
            End If
        Next k
        shou = shou / h
        bun = bun / h
        If shou >= 0 Then
            str4 = ""
        Else
            str4 = "-"
        End If


        ' str6 is the y shown in question (4), while the answer stored is c(6) itself.
        If bun = 1 Then
            str6 = "y=" & shou.ToString
        Else
            str6 = "y=" & str4 & "#" & Math.Abs(shou).ToString & "/" & bun.ToString & "#"
        End If
        monkotas(14) = "x=" & c(6).ToString

        ' img is attached before the question text is drawn. The text comes from gyou2 calls that
        ' follow.
        PictureBox1.Image = img

        ' The text sits below the table at y 220, 315, 410 and 505. The last argument of gyou2 is
        ' passed as 5, 20, 25 or 18 depending on the line.
        str1 = "　下の表は，yがxに比例している関数のものである。問いに答えなさい。"
        gyou2(0, 0, "４．", 5)
        gyou2(30, 0, str1, 20)
        gyou2(20, 220, "(1)　ア～ウの値を求めなさい。", 25)
        gyou2(20, 315, "(2)  yをxの式で表しなさい。", 25)
        gyou2(20, 410, "(3)  x=" & c(5).ToString & "のときのyの値を求めなさい。", 25)
        gyou2(20, 505, "(4)  " & str6 & "のときのxの値を求めなさい。", 25)

    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        mon5()
    End Sub

    ''' <summary>
    ''' Problem 5 poses four questions about y = cx with a whole-number c. It stores the equation, a
    ''' y value, an x value and a y range in monkotas(15) to monkotas(18).
    ''' </summary>
    Public Sub mon5() '事前
        Dim a, c, d, e, g As Integer
        Dim str1 As String
        monnum = 5

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        Me.g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' c is ±1..±9. It is never 0, which matters because the x question below divides by c.
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        monkotas(15) = "y=" & c.ToString & "x"
        If c = 1 Then
            monkotas(15) = "y=x"
        End If
        If c = -1 Then
            monkotas(15) = "y=-x"
        End If


        ' a runs from -10 to 10 and is the x of question (2). Its answer is simply c*a.
        a = rnd.Next(0, 21) - 10
        d = c * a
        monkotas(16) = "y=" & d.ToString

        ' d is the y of question (3), so the answer is x = d/c. The sign is moved onto the
        ' numerator so the denominator g stays positive.
        d = rnd.Next(0, 21) - 10
        e = d
        g = c
        If g < 0 Then
            g = -1 * g
            e = -1 * e
        End If
        Dim bun, shou, h, l, m As Integer
        h = 1
        ' bun serves only as the loop counter here. The largest common divisor up to 100 covers
        ' every possible g (at most 9). When d is 0, h = g and the answer prints as "x=0".
        ' Example: c = -6, d = 4 gives e = -4 and g = 6, with h = 2, so "x=-#2/3#".
        For bun = 1 To 100
            If e Mod bun = 0 And g Mod bun = 0 Then
                h = bun
            End If
        Next bun
        e = e / h
        g = g / h
        If e >= 0 Then
            str1 = ""
        Else
            str1 = "-"
        End If

        If g = 1 Then
            monkotas(17) = "x=" & e.ToString
        Else
            monkotas(17) = "x=" & str1 & "#" & Math.Abs(e).ToString & "/" & g.ToString & "#"
        End If

        ' The x range starts at -5..5 and spans 5 to 19 more. The y range is c times each end.
        shou = rnd.Next(0, 11) - 5
        bun = shou + rnd.Next(5, 20)
        l = c * shou
        m = c * bun
        ' The endpoints keep the x order, so for a negative c the first y value is the larger one
        ' and the signs flip to ≧. Example: c = -2 with x from 1 to 7 gives "-2≧y≧-14".
        If c > 0 Then
            monkotas(18) = l.ToString & "≦y≦" & m.ToString
        Else
            monkotas(18) = l.ToString & "≧y≧" & m.ToString
        End If

        ' Only the question text is drawn for problem 5. There is no table, only labels at y 100
        ' to 400.
        str1 = "　yはxに比例し,比例定数は" & c.ToString & "であった。以下の問いに答えなさい。"
        gyou2(0, 0, "５．", 5)
        gyou2(30, 0, str1, 20)
        gyou2(20, 100, "(1)", 5)
        gyou2(20, 200, "(2)", 5)
        gyou2(20, 300, "(3)", 5)
        gyou2(20, 400, "(4)", 5)
        gyou2(60, 100, "　yをxの式で表しなさい。", 25)
        gyou2(60, 200, "  x=" & a.ToString & "のとき，yの値を求めなさい。", 25)
        gyou2(60, 300, "  y=" & d.ToString & "のとき，xの値を求めなさい。", 25)
        gyou2(60, 400, "  xの変域が" & shou.ToString & "≦x≦" & bun.ToString & "のときのyの変域を求めなさい。", 18)

        PictureBox1.Image = img
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        mon6()
    End Sub

    ''' <summary>
    ''' Problem 6 repeats problem 5 with a fractional constant a/c. It stores the equation, a y
    ''' value, an x value and a y range in monkotas(19) to monkotas(22).
    ''' </summary>
    Public Sub mon6() '事前
        monnum = 6
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        Me.g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Dim a, c, d, e, f, g, h, i, j, k, l, m, bun, shou, mou As Integer
        Dim str1, str2, str3, str4, str5, str6 As String

        ' Each pass reduces a/c in place and retries while the denominator reduces to 1. Because a
        ' keeps its reduced value, a = 4 with c = 2 becomes a = 2 and c = 1, and the next pass
        ' starts from a = 2. At exit, c is at least 2.
        a = rnd.Next(1, 10)
        Do
            c = rnd.Next(2, 16)

            shou = 1
            For mou = 1 To 15
                If a Mod mou = 0 And c Mod mou = 0 Then
                    shou = mou
                End If
            Next mou

            a = a / shou
            c = c / shou
        Loop While c = 1


        ' The sign is applied after the reduction loop so that loop only ever sees positive
        ' values.
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If

        If a >= 0 Then
            str4 = ""
        Else
            str4 = "-"
        End If

        ' c is at least 2 here, so the equation always has fraction form.
        monkotas(19) = "y=" & str4 & "#" & Math.Abs(a).ToString & "/" & c.ToString & "#x"

        '１つめ
        d = rnd.Next(0, 21) - 50
        ' The x for question (2) is d, drawn from -50..-30, so y = d*a/c is never 0. It is reduced
        ' by the largest common divisor up to 200, which is enough because h is at most 15.
        g = d * a
        h = c
        shou = 1
        For mou = 1 To 200
            If g Mod mou = 0 And h Mod mou = 0 Then
                shou = mou
            End If
        Next mou

        g = g / shou
        h = h / shou
        If h = 1 Then
            monkotas(20) = "y=" & g.ToString
        Else
            If g >= 0 Then
                str3 = ""
            Else
                str3 = "-"
            End If
            monkotas(20) = "y=" & str3 & "#" & Math.Abs(g).ToString & "/" & h.ToString & "#"
        End If


        '２つめ
        e = rnd.Next(0, 21) - 10
        ' Question (3) solves x = y*c/a. The sign of a moves to the numerator so the denominator h
        ' is positive.
        g = e * c
        h = a
        If h < 0 Then
            h = -1 * h
            g = -1 * g
        End If
        shou = 1
        For mou = 1 To 200
            If g Mod mou = 0 And h Mod mou = 0 Then
                shou = mou
            End If
        Next mou

        g = g / shou
        h = h / shou
        If g >= 0 Then
            str3 = ""
        Else
            str3 = "-"
        End If

        If h = 1 Then
            monkotas(21) = "x=" & g.ToString
        Else
            monkotas(21) = "x=" & str3 & "#" & Math.Abs(g).ToString & "/" & h.ToString & "#"
        End If
        '３つめ
        i = rnd.Next(0, 11) - 5
        ' The x range runs from i (-5..5) to j, which is 5 to 19 larger. k/l is y at the lower
        ' end.
        j = i + rnd.Next(5, 20)
        k = i * a
        l = c
        shou = 1
        For mou = 1 To 200
            If k Mod mou = 0 And l Mod mou = 0 Then
                shou = mou
            End If
        Next mou

        k = k / shou
        l = l / shou
        If l = 1 Then
            str1 = k.ToString
        Else
            If k >= 0 Then
                str3 = ""
            Else
                str3 = "-"
            End If
            str1 = str3 & "#" & Math.Abs(k).ToString & "/" & l.ToString & "#"
        End If

        '４つめ
        m = j * a
        ' m/f is y at the upper end, reduced the same way as the lower one.
        f = c
        shou = 1
        For mou = 1 To 200
            If m Mod mou = 0 And f Mod mou = 0 Then
                shou = mou
            End If
        Next mou

        m = m / shou
        f = f / shou
        If f = 1 Then
            str2 = m.ToString
        Else

            If m >= 0 Then
                str3 = ""
            Else
                str3 = "-"
            End If
            str2 = str3 & "#" & Math.Abs(m).ToString & "/" & f.ToString & "#"
        End If

        ' As in problem 5, a negative constant reverses the y order, so ≧ is used.
        If a > 0 Then
            monkotas(22) = str1 & "≦y≦" & str2
        Else
            monkotas(22) = str1 & "≧y≧" & str2
        End If


        str5 = "　yはxに比例し，比例定数は" & str4 & "#" & Math.Abs(a).ToString & "/" & c.ToString & "#であった。以下の問いに答えなさい。"
        gyou2(0, 0, "６．", 5)
        gyou2(30, 0, str5, 20)
        gyou2(20, 100, "(1)", 5)
        gyou2(20, 200, "(2)", 5)
        gyou2(20, 300, "(3)", 5)
        gyou2(20, 400, "(4)", 5)
        gyou2(60, 100, "　yをxの式で表しなさい。", 25)
        gyou2(60, 200, "  x=" & d.ToString & "のとき，yの値を求めなさい。", 25)
        gyou2(60, 300, "  y=" & e.ToString & "のとき，xの値を求めなさい。", 25)
        gyou2(60, 400, "  xの変域が" & i.ToString & "≦x≦" & j.ToString & "のときのyの変域を求めなさい。", 18)

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Problems 1–2, 3–4 and 5–6 each share one companion form. The form is closed before it is
    ''' shown again.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Select Case monnum
            Case 1 To 2
                Form14.Close()
                Form14.Show()
            Case 3 To 4
                Form15.Close()
                Form15.Show()
            Case 5 To 6
                Form16.Close()
                Form16.Show()
        End Select
    End Sub

    '手動印字
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Builds the answer sheet for whichever problem was generated last, by reading the strings
        ' the mon procedures left in monkotas.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        ' youk is never assigned, so it is 0 and the rows start at y 27 and step by 40. Problems 4
        ' and 6 step by 45 instead.
        Dim youk As Integer
        Select Case monnum
            Case 1
                g3.DrawString("１．", fnt, Brushes.Black, 0, youk)
                gyou23(0, youk - 13 + 40, "(1) " & monkotas(1), 15)
                gyou23(0, youk - 13 + 80, "(2) " & monkotas(2), 15)
                gyou23(0, youk - 13 + 120, "(3) " & monkotas(3), 15)
                gyou23(0, youk - 13 + 160, "(4) " & monkotas(4), 15)
                gyou23(0, youk - 13 + 200, "(5) " & monkotas(5), 15)
            Case 2
                ' Problem 2's answer is the image in pic scaled into a 300 by 300 area, with no
                ' text rows.
                g3.DrawImage(pic, 0, 0, 300, 300)
                g3.DrawString("２．", fnt, Brushes.Black, 0, youk)
            Case 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, youk)
                ' Problem 3's first three answers come from monkota, not monkotas, and are
                ' converted with ToString.
                gyou23(0, youk - 13 + 40, "(1) ア) " & monkota(1).ToString, 15)
                gyou23(0, youk - 13 + 80, "    イ) " & monkota(2).ToString, 15)
                gyou23(0, youk - 13 + 120, "    ウ) " & monkota(3).ToString, 15)
                gyou23(0, youk - 13 + 160, "(2) " & monkotas(6), 15)
                gyou23(0, youk - 13 + 200, "(3) " & monkotas(7), 15)
                gyou23(0, youk - 13 + 240, "(4) " & monkotas(8), 15)
            Case 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, youk)
                gyou23(0, youk - 13 + 40, "(1) ア) " & monkotas(9).ToString, 15)
                gyou23(0, youk - 13 + 85, "    イ) " & monkotas(10).ToString, 15)
                gyou23(0, youk - 13 + 130, "    ウ) " & monkotas(11).ToString, 15)
                gyou23(0, youk - 13 + 175, "(2) " & monkotas(12), 15)
                gyou23(0, youk - 13 + 220, "(3) " & monkotas(13), 15)
                gyou23(0, youk - 13 + 265, "(4) " & monkotas(14), 15)
            Case 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, youk)
                gyou23(0, youk - 13 + 40, "(1) " & monkotas(15), 15)
                gyou23(0, youk - 13 + 80, "(2) " & monkotas(16), 15)
                gyou23(0, youk - 13 + 120, "(3) " & monkotas(17), 15)
                gyou23(0, youk - 13 + 160, "(4) " & monkotas(18), 15)
            Case 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, youk)
                gyou23(0, youk - 13 + 40, "(1) " & monkotas(19), 15)
                gyou23(0, youk - 13 + 85, "(2) " & monkotas(20), 15)
                gyou23(0, youk - 13 + 130, "(3) " & monkotas(21), 15)
                gyou23(0, youk - 13 + 175, "(4) " & monkotas(22), 15)
        End Select
        PictureBox3.Image = img3
    End Sub

    ''' <summary>
    ''' Lays out all six problems on canvas in a 2 by 3 grid: odd-column problems 1–3 at x 25,
    ''' problems 4–6 at x 675, and rows at y 0, 645 and 1290.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Form12.Close()
        Form13.Close()
        Dim youk As Integer = 0


        ' Each mon call redraws the shared img, so it must be copied to gc before the next call.
        ' Afterwards, monnum is 6, and Button7 and Button9 act on problem 6.
        mon1()
        gc.DrawImage(img, 25, youk, 600, 600)
        mon4()
        gc.DrawImage(img, 675, youk, 600, 600)

        youk = 645

        mon2()
        gc.DrawImage(img, 25, youk, 600, 600)
        mon5()
        gc.DrawImage(img, 675, youk, 600, 600)

        youk = 1290


        mon3()
        gc.DrawImage(img, 25, youk, 600, 600)
        mon6()
        gc.DrawImage(img, 675, youk, 600, 600)
        ' A vertical rule at x 650 splits the two columns over the full 1935 px height.
        gc.DrawLine(pen1b, 650, 0, 650, 1935)

        ' The combined sheet appears in Form12. Form13 is reopened as well.
        Form12.PictureBox1.Image = canvas
        Form12.Show()
        Form13.Show()
    End Sub

    ''' <summary>
    ''' Closing this form also closes every companion form it opens.
    ''' </summary>
    Private Sub Form31_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Form12.Close()
        Form13.Close()

        Form14.Close()
        Form15.Close()
        Form16.Close()
    End Sub

    'クリックボードに貼り付け
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        ' The image is copied only after the user confirms.
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
    Private Sub PictureBox3_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseClick
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox3
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
