' Builds two worksheet problems on direct proportion, numbered 4 and 5. Each picks a random slope
' b/c and draws a blank coordinate grid, a nine-column x/y table with three cells boxed as ア, イ
' and ウ, and the question text on the form's shared canvases. The reduced equation and the three
' hidden values go into four consecutive monkotas slots (13–16 for mon4, 17–20 for mon5), are
' written by gyou44 and copied into a per-problem image through g4c4 or g4c5. The plotted line is
' drawn on pg, and pic is then copied through gc4 or gc5. The slope is redrawn until its equation
' string differs from slots 1, 5 and 9, and for mon5 also slot 13, so the results depend on which
' problems have already run.
Partial Public Class Form31
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Problem 4: every value comes from rnd, so each call produces a new problem and overwrites
    ''' the shared canvases and slots 13–16.
    ''' </summary>
    Public Sub mon4()
        Dim y, z As Integer
        ' bas(1)–bas(3) hold the blank column indices, bas(4) is a swap temp, and bas(5)–bas(6)
        ' hold the endpoints of the plotted line.
        Dim bas(6) As Integer
        monnum = 4
        y = 25 '50は横軸の原点:50+25
        z = 28 '320は縦軸の原点:320+28

        Dim k As String
        Dim a, aa, b, bb, c, H, wa As Integer
        Dim u As String
        Dim pen4 As New Pen(Color.Black, 1)
        pen4.DashStyle = Drawing2D.DashStyle.Dot

        ' Clears PictureBox3's image before the new problem is drawn.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' There are 21 dotted lines each way, 25 px apart, so the grid is 20×20 cells over 500 px;
        ' with y=25 and z=28 it spans x 75–575 and y 98–598.
        For q = 0 To 20
            g2.DrawLine(pen4, 50 + y, 70 + q * 25 + z, 550 + y, 70 + q * 25 + z)
            g2.DrawLine(pen4, 50 + y + q * 25, 70 + z, 50 + q * 25 + y, 570 + z)
        Next

        ' The axes run 250 px (10 cells) in from the grid edges, so one cell is one unit; the "5"
        ' labels sit 125 px (5 cells) from the origin.
        g2.DrawLine(pen3b, 50 + y, 70 + 250 + z, 550 + y, 70 + 250 + z)
        g2.DrawLine(pen3b, 50 + y + 250, 70 + z, 50 + 250 + y, 570 + z)
        g2.DrawString("5", fntg, Brushes.Black, 280 + y, 183 + z)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + y, 433 + z)
        g2.DrawString("5", fntg, Brushes.Black, 415 + y, 324 + z)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + y, 324 + z)
        g2.DrawString("O", fntg, Brushes.Black, 280 + y, 324 + z)
        g2.DrawString("x", fntge, Brushes.Black, 553 + y, 306 + z)
        g2.DrawString("y", fntge, Brushes.Black, 293 + y, 45 + z)

        ' Pastes img2 onto the main canvas, scaled to 400×400 at (100,160).
        g.DrawImage(img2, 100, 160, 400, 400)

        ' Table frame: rules at y 1, 40 and 100 give a header row and a value row, and the rule at
        ' x 54 separates the "x"/"y" labels; column i starts near 65 + 60·i.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        '表上の文字
        z = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - z)
        g4.DrawString("y", fntcc, Brushes.Black, 28, (50 - z))
        '縦軸の文字
        z = 6
        Dim tk As Integer
        ' With Random.Next's exclusive upper bound, tk is 1 or 2 and sets the step between the x
        ' values.
        tk = rnd.Next(1, 3)

        ' The header shows x = (i−4)·tk, from −4tk to 4tk; values with no minus sign move 8 px
        ' right so the digits line up. With tk=2, i=0 prints "-8" at 65 and i=4 prints "0" at 313.
        For i = 0 To 8
            If i <= 3 Then
                g4.DrawString(((i - 4) * tk).ToString, fnt, Brushes.Black, 65 + 60 * i, z)
            Else
                g4.DrawString(((i - 4) * tk).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, z)
            End If
        Next

        ' Draws a slope b/c with |b| in 1–10 and c in 1–5, and repeats while its equation string
        ' matches another problem's slot (1, 5, 9 follow the same four-slot stride as 13).
        Do
            b = rnd.Next(1, 11)
            c = rnd.Next(1, 6)
            ' Flips the sign of b on about half the draws.
            If rnd.Next(0, 2) < 1 Then
                b = b
            Else
                b = -1 * b
            End If
            ' a ends as the largest j ≤ 16 that divides both; since |b| ≤ 10 and c ≤ 5, that is
            ' their gcd. VB's Mod keeps the dividend's sign, so negative aa still gives 0.
            ' Example: b=−6, c=4 gives a=2 and −3/2.
            aa = b : bb = c : a = 1
            For i = 1 To 16
                If aa Mod i = 0 And bb Mod i = 0 Then
                    a = i
                End If
            Next
            ' a divides both exactly, so converting the quotient back to Integer loses nothing.
            aa = aa / a : bb = bb / a
            If aa < 0 Then
                k = "-"
            Else
                k = ""
            End If
            ' The sign goes outside the "#num/den#" form; only ±1 over 1 is shortened to y=x or
            ' y=-x, and other whole slopes keep "/1".
            monkotas(13) = "y=" + k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#x"
            If bb = 1 And aa = 1 Then
                monkotas(13) = "y=x"
            End If
            If bb = 1 And aa = -1 Then
                monkotas(13) = "y=-x"
            End If
        Loop While b * 4 * tk / c >= 100 Or monkotas(13) = monkotas(1) Or monkotas(13) = monkotas(5) Or monkotas(13) = monkotas(9)

        ' Each y cell is b·(i−4)·tk / c, reduced the same way. |aa| is at most 10·4·2 = 80, so
        ' with its sign it has at most three characters, and the Select Case statements below
        ' cover lengths 1–3.
        For i = 0 To 8
            aa = b * (i - 4) * tk
            bb = c
            a = 1
            For j = 1 To 16
                If aa Mod j = 0 And bb Mod j = 0 Then
                    a = j
                End If
            Next
            aa = aa / a : bb = bb / a
            ' The i > 3 and i ≤ 3 branches run the same steps.
            If i > 3 Then
                If bb = 1 Then
                    ' Whole values shift left 8 px for each extra character, so "-12" in column 0
                    ' starts at 65+8−16 = 57.
                    Select Case aa.ToString.Length
                        Case 1
                            g4.DrawString(aa.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 50 + z)
                        Case 2
                            g4.DrawString(aa.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 50 + z)
                        Case 3
                            g4.DrawString(aa.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 50 + z)
                    End Select
                Else
                    ' aa.ToString.Length is always at least 1 and wa is only 0 or −1, so H always
                    ' ends as aa's character count, minus sign included; H and wa keep their
                    ' values from earlier columns.
                    If aa < 0 Then
                        wa = If(H = bb.ToString.Length + 1, -1, 0)
                    End If
                    If aa.ToString.Length > wa Then
                        H = aa.ToString.Length
                    Else
                        H = wa
                    End If

                    If aa < 0 Then
                        k = "-"
                    Else
                        k = ""
                    End If

                    ' Fractions go through gyou4 at y=45 instead of 50+z and use the same
                    ' per-character left shift, with the sign outside the "#num/den#" form.
                    Select Case H
                        Case 1
                            gyou4(65 + 60 * i + 8, 45, k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#", 5)
                        Case 2
                            gyou4(65 + 60 * i + 8 - 8, 45, k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#", 5)
                        Case 3
                            gyou4(65 + 60 * i + 8 - 16, 45, k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#", 5)
                    End Select

                End If
            Else
                If bb = 1 Then
                    Select Case aa.ToString.Length
                        Case 1
                            g4.DrawString(aa.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 50 + z)
                        Case 2
                            g4.DrawString(aa.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 50 + z)
                        Case 3
                            g4.DrawString(aa.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 50 + z)
                    End Select
                Else
                    If aa < 0 Then
                        wa = If(H = bb.ToString.Length + 1, -1, 0)
                    End If
                    If aa.ToString.Length > wa Then
                        H = aa.ToString.Length
                    Else
                        H = wa
                    End If

                    If aa < 0 Then
                        k = "-"
                    Else
                        k = ""
                    End If

                    Select Case H
                        Case 1
                            gyou4(65 + 60 * i + 8, 45, k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#", 5)
                        Case 2
                            gyou4(65 + 60 * i + 8 - 8, 45, k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#", 5)
                        Case 3
                            gyou4(65 + 60 * i + 8 - 16, 45, k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#", 5)
                    End Select
                End If
            End If
        Next

        '表上の空欄
        bas(1) = rnd.Next(0, 8)
        ' Picks three distinct columns from 0–7; with the exclusive bound, column 8 (x = 4tk) is
        ' never hidden.
        Do
            bas(2) = rnd.Next(0, 8)
        Loop While bas(1) = bas(2)
        'temp
        If bas(1) > bas(2) Then
            ' Swaps through bas(4) so that bas(1) < bas(2).
            bas(4) = bas(2)
            bas(2) = bas(1)
            bas(1) = bas(4)
        End If
        ' bas(3) must differ from both columns; the two compare-swaps then insert it in order, so
        ' ア, イ and ウ run left to right. Example: 5,2 becomes 2,5, and a third column of 3 gives
        ' 2,3,5.
        Do
            bas(3) = rnd.Next(0, 8)
        Loop While (bas(1) = bas(3)) Or (bas(2) = bas(3))
        'temp
        If bas(3) < bas(2) Then
            bas(4) = bas(3)
            bas(3) = bas(2)
            bas(2) = bas(4)
        End If
        If bas(2) < bas(1) Then
            bas(4) = bas(2)
            bas(2) = bas(1)
            bas(1) = bas(4)
        End If

        ' The white fill starts 8 px left of the column and covers the value already printed
        ' there, then the box and label are drawn on top. For column 2 the fill starts at x 175
        ' and the box at 183.
        g4.FillRectangle(Brushes.White, 63 + 60 * bas(1) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * bas(1), 52, 47, 33)
        g4.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * bas(1) - 11, 50 + z)
        g4.FillRectangle(Brushes.White, 63 + 60 * bas(2) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * bas(2), 52, 47, 33)
        g4.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * bas(2) - 11, 50 + z)
        g4.FillRectangle(Brushes.White, 63 + 60 * bas(3) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * bas(3), 52, 47, 33)
        g4.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * bas(3) - 11, 50 + z)

        ' Copies img4 onto the main canvas as a 600×102 strip at y 100.
        g.DrawImage(img4, 0, 100, 600, 102)

        '空欄の答え
        aa = tk * b * (bas(1) - 4)
        ' The hidden y is tk·b·(col−4)/c, reduced; whole results are stored plain and others in
        ' fraction form. Example: b=−3, c=2, tk=2, col 1 gives x=−6 and 18/2 reduced to "9".
        bb = c
        a = 1
        For j = 1 To 16
            If aa Mod j = 0 And bb Mod j = 0 Then
                a = j
            End If
        Next
        aa = aa / a : bb = bb / a
        If aa < 0 Then
            k = "-"
        Else
            k = ""
        End If
        If bb = 1 Then
            monkotas(14) = aa.ToString
        Else
            monkotas(14) = k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#"
        End If
        ' The same steps store イ's value in slot 15 and ウ's value in slot 16.
        aa = tk * b * (bas(2) - 4)
        bb = c
        a = 1
        For j = 1 To 16
            If aa Mod j = 0 And bb Mod j = 0 Then
                a = j
            End If
        Next
        aa = aa / a : bb = bb / a
        If aa < 0 Then
            k = "-"
        Else
            k = ""
        End If
        If bb = 1 Then
            monkotas(15) = aa.ToString
        Else
            monkotas(15) = k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#"
        End If
        aa = tk * b * (bas(3) - 4)
        bb = c
        a = 1
        For j = 1 To 16
            If aa Mod j = 0 And bb Mod j = 0 Then
                a = j
            End If
        Next
        aa = aa / a : bb = bb / a
        If aa < 0 Then
            k = "-"
        Else
            k = ""
        End If
        If bb = 1 Then
            monkotas(16) = aa.ToString
        Else
            monkotas(16) = k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#"
        End If

        ' The answer strip holds the equation and the three labelled values at x 0, 150, 260 and
        ' 380.
        g44.FillRectangle(Brushes.White, 0, 0, 600, 102)
        gyou44(0, 0, monkotas(13), 5)
        gyou44(150, 0, "ｱ:" + monkotas(14), 5)
        gyou44(260, 0, "ｲ:" + monkotas(15), 5)
        gyou44(380, 0, "ｳ:" + monkotas(16), 5)

        ' Copies g4can into problem 4's answer area through g4c4.
        g4c4.DrawImage(g4can, 0, 0, 600, 50)

        ' Shifts the second grid so that it spans x 5–505 and y 35–535, with its origin at (255,
        ' 285).
        y = -45
        z = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For q = 0 To 20
            pg.DrawLine(pen4, 50 + y, 70 + q * 25 + z, 550 + y, 70 + q * 25 + z)
            pg.DrawLine(pen4, 50 + y + q * 25, 70 + z, 50 + q * 25 + y, 570 + z)
        Next

        pg.DrawLine(pen3b, 50 + y, 70 + 250 + z, 550 + y, 70 + 250 + z)
        pg.DrawLine(pen3b, 50 + y + 250, 70 + z, 50 + 250 + y, 570 + z)
        pg.DrawString("5", fntg, Brushes.Black, 280 + y, 183 + z)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + y, 433 + z)
        pg.DrawString("5", fntg, Brushes.Black, 415 + y, 324 + z)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + y, 324 + z)
        pg.DrawString("O", fntg, Brushes.Black, 280 + y, 324 + z)
        pg.DrawString("x", fntge, Brushes.Black, 553 + y, 306 + z)
        pg.DrawString("y", fntge, Brushes.Black, 293 + y, 45 + z)

        ' For |slope| < 1 the line ends at the left and right edges (x = ±10), and otherwise at
        ' the top and bottom edges (y = ±10), so it always stays inside the grid. Pixel y grows
        ' downward, so the left end sits at origin + 250·b/c.
        If Math.Abs(b / c) < 1 Then
            bas(5) = (10 * b * 25) / c + 70 + z + 250 : bas(6) = (-10 * b * 25) / c + 70 + z + 250
            pg.DrawLine(pen2b, 50 + y, bas(5), 550 + y, bas(6))
        Else
            ' Example: b=−3, c=2 gives 255 ∓ 166.67, stored as 88 and 422 after Integer
            ' conversion, so the line runs from (88,35) to (422,535).
            bas(5) = (10 * c * 25) / b + 50 + y + 250 : bas(6) = (-10 * c * 25) / b + 50 + y + 250
            pg.DrawLine(pen2b, bas(5), 70 + z, bas(6), 570 + z)
        End If

        ' Only the local dotted pen is disposed; pen2b, pen3b and the fonts are form-level
        ' objects.
        pen4.Dispose()
        ' Copies pic into problem 4's graph area through gc4, then shows img in PictureBox1.
        gc4.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img

        ' The question reads: y is proportional to x; fill in the blanks in the table, express y
        ' in terms of x, and draw the graph. gyou2 places it after the number "４．".
        u = "　yはxに比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。"
        gyou2(0, 0, "４．", 5)
        gyou2(20, 0, u, 20)
    End Sub

    ''' <summary>
    ''' Each click regenerates problem 5 from new random values.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub
    ''' <summary>
    ''' Problem 5 follows the same steps as mon4 but uses slots 17–20, checks slot 13 as well, and
    ''' writes into g4c5 and gc5 with the number "５．".
    ''' </summary>
    Public Sub mon5()
        Dim y, z As Integer
        Dim bas(6) As Integer
        monnum = 5
        y = 25 '50は横軸の原点:50+25
        z = 28 '320は縦軸の原点:320+28

        Dim k As String
        Dim a, aa, b, bb, c, H, wa As Integer
        Dim u As String
        Dim pen4 As New Pen(Color.Black, 1)
        pen4.DashStyle = Drawing2D.DashStyle.Dot

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For q = 0 To 20
            g2.DrawLine(pen4, 50 + y, 70 + q * 25 + z, 550 + y, 70 + q * 25 + z)
            g2.DrawLine(pen4, 50 + y + q * 25, 70 + z, 50 + q * 25 + y, 570 + z)
        Next

        g2.DrawLine(pen3b, 50 + y, 70 + 250 + z, 550 + y, 70 + 250 + z)
        g2.DrawLine(pen3b, 50 + y + 250, 70 + z, 50 + 250 + y, 570 + z)
        g2.DrawString("5", fntg, Brushes.Black, 280 + y, 183 + z)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + y, 433 + z)
        g2.DrawString("5", fntg, Brushes.Black, 415 + y, 324 + z)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + y, 324 + z)
        g2.DrawString("O", fntg, Brushes.Black, 280 + y, 324 + z)
        g2.DrawString("x", fntge, Brushes.Black, 553 + y, 306 + z)
        g2.DrawString("y", fntge, Brushes.Black, 293 + y, 45 + z)

        g.DrawImage(img2, 100, 160, 400, 400)

        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        '表上の文字
        z = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - z)
        g4.DrawString("y", fntcc, Brushes.Black, 28, (50 - z))
        '縦軸の文字
        z = 6
        Dim tk As Integer
        tk = rnd.Next(1, 3)

        For i = 0 To 8
            If i <= 3 Then
                g4.DrawString(((i - 4) * tk).ToString, fnt, Brushes.Black, 65 + 60 * i, z)
            Else
                g4.DrawString(((i - 4) * tk).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, z)
            End If
        Next

        ' Compared with mon4, this retry loop also rejects a match with problem 4's equation in
        ' slot 13.
        Do
            b = rnd.Next(1, 11)
            c = rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then
                b = b
            Else
                b = -1 * b
            End If
            aa = b : bb = c : a = 1
            For i = 1 To 16
                If aa Mod i = 0 And bb Mod i = 0 Then
                    a = i
                End If
            Next
            aa = aa / a : bb = bb / a
            If aa < 0 Then
                k = "-"
            Else
                k = ""
            End If
            monkotas(17) = "y=" + k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#x"
            If bb = 1 And aa = 1 Then
                monkotas(17) = "y=x"
            End If
            If bb = 1 And aa = -1 Then
                monkotas(17) = "y=-x"
            End If
        Loop While b * 4 * tk / c >= 100 Or monkotas(17) = monkotas(1) Or monkotas(17) = monkotas(5) Or monkotas(17) = monkotas(9) Or monkotas(17) = monkotas(13)

        ' The table cells use the same formula and the same three-character width limit as in
        ' mon4.
        For i = 0 To 8
            aa = b * (i - 4) * tk
            bb = c
            a = 1
            For j = 1 To 16
                If aa Mod j = 0 And bb Mod j = 0 Then
                    a = j
                End If
            Next
            aa = aa / a : bb = bb / a
            If i > 3 Then
                If bb = 1 Then
                    Select Case aa.ToString.Length
                        Case 1
                            g4.DrawString(aa.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 50 + z)
                        Case 2
                            g4.DrawString(aa.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 50 + z)
                        Case 3
                            g4.DrawString(aa.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 50 + z)
                    End Select
                Else
                    ' As in mon4, H ends as aa's character count; H and wa carry over from earlier
                    ' columns.
                    If aa < 0 Then
                        wa = If(H = bb.ToString.Length + 1, -1, 0)
                    End If
                    If aa.ToString.Length > wa Then
                        H = aa.ToString.Length
                    Else
                        H = wa
                    End If

                    If aa < 0 Then
                        k = "-"
                    Else
                        k = ""
                    End If

                    Select Case H
                        Case 1
                            gyou4(65 + 60 * i + 8, 45, k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#", 5)
                        Case 2
                            gyou4(65 + 60 * i + 8 - 8, 45, k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#", 5)
                        Case 3
                            gyou4(65 + 60 * i + 8 - 16, 45, k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#", 5)
                    End Select

                End If
            Else
                If bb = 1 Then
                    Select Case aa.ToString.Length
                        Case 1
                            g4.DrawString(aa.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 50 + z)
                        Case 2
                            g4.DrawString(aa.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 50 + z)
                        Case 3
                            g4.DrawString(aa.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 50 + z)
                    End Select
                Else
                    If aa < 0 Then
                        wa = If(H = bb.ToString.Length + 1, -1, 0)
                    End If
                    If aa.ToString.Length > wa Then
                        H = aa.ToString.Length
                    Else
                        H = wa
                    End If

                    If aa < 0 Then
                        k = "-"
                    Else
                        k = ""
                    End If

                    Select Case H
                        Case 1
                            gyou4(65 + 60 * i + 8, 45, k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#", 5)
                        Case 2
                            gyou4(65 + 60 * i + 8 - 8, 45, k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#", 5)
                        Case 3
                            gyou4(65 + 60 * i + 8 - 16, 45, k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#", 5)
                    End Select
                End If
            End If
        Next

        '表上の空欄
        bas(1) = rnd.Next(0, 8)
        ' Column choice and sorting for the blanks are the same as in mon4.
        Do
            bas(2) = rnd.Next(0, 8)
        Loop While bas(1) = bas(2)
        'temp
        If bas(1) > bas(2) Then
            bas(4) = bas(2)
            bas(2) = bas(1)
            bas(1) = bas(4)
        End If
        Do
            bas(3) = rnd.Next(0, 8)
        Loop While (bas(1) = bas(3)) Or (bas(2) = bas(3))
        'temp
        If bas(3) < bas(2) Then
            bas(4) = bas(3)
            bas(3) = bas(2)
            bas(2) = bas(4)
        End If
        If bas(2) < bas(1) Then
            bas(4) = bas(2)
            bas(2) = bas(1)
            bas(1) = bas(4)
        End If

        g4.FillRectangle(Brushes.White, 63 + 60 * bas(1) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * bas(1), 52, 47, 33)
        g4.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * bas(1) - 11, 50 + z)
        g4.FillRectangle(Brushes.White, 63 + 60 * bas(2) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * bas(2), 52, 47, 33)
        g4.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * bas(2) - 11, 50 + z)
        g4.FillRectangle(Brushes.White, 63 + 60 * bas(3) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * bas(3), 52, 47, 33)
        g4.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * bas(3) - 11, 50 + z)

        g.DrawImage(img4, 0, 100, 600, 102)

        '空欄の答え
        aa = tk * b * (bas(1) - 4)
        ' The hidden values for ア, イ and ウ go into slots 18, 19 and 20.
        bb = c
        a = 1
        For j = 1 To 16
            If aa Mod j = 0 And bb Mod j = 0 Then
                a = j
            End If
        Next
        aa = aa / a : bb = bb / a
        If aa < 0 Then
            k = "-"
        Else
            k = ""
        End If
        If bb = 1 Then
            monkotas(18) = aa.ToString
        Else
            monkotas(18) = k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#"
        End If
        aa = tk * b * (bas(2) - 4)
        bb = c
        a = 1
        For j = 1 To 16
            If aa Mod j = 0 And bb Mod j = 0 Then
                a = j
            End If
        Next
        aa = aa / a : bb = bb / a
        If aa < 0 Then
            k = "-"
        Else
            k = ""
        End If
        If bb = 1 Then
            monkotas(19) = aa.ToString
        Else
            monkotas(19) = k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#"
        End If
        aa = tk * b * (bas(3) - 4)
        bb = c
        a = 1
        For j = 1 To 16
            If aa Mod j = 0 And bb Mod j = 0 Then
                a = j
            End If
        Next
        aa = aa / a : bb = bb / a
        If aa < 0 Then
            k = "-"
        Else
            k = ""
        End If
        If bb = 1 Then
            monkotas(20) = aa.ToString
        Else
            monkotas(20) = k + "#" + Math.Abs(aa).ToString + "/" + bb.ToString + "#"
        End If

        ' Slot 17 holds this problem's equation, written first in the answer strip.
        g44.FillRectangle(Brushes.White, 0, 0, 600, 102)
        gyou44(0, 0, monkotas(17), 5)
        gyou44(150, 0, "ｱ:" + monkotas(18), 5)
        gyou44(260, 0, "ｲ:" + monkotas(19), 5)
        gyou44(380, 0, "ｳ:" + monkotas(20), 5)

        ' Copies g4can into problem 5's answer area through g4c5.
        g4c5.DrawImage(g4can, 0, 0, 600, 50)

        y = -45
        z = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For q = 0 To 20
            pg.DrawLine(pen4, 50 + y, 70 + q * 25 + z, 550 + y, 70 + q * 25 + z)
            pg.DrawLine(pen4, 50 + y + q * 25, 70 + z, 50 + q * 25 + y, 570 + z)
        Next

        pg.DrawLine(pen3b, 50 + y, 70 + 250 + z, 550 + y, 70 + 250 + z)
        pg.DrawLine(pen3b, 50 + y + 250, 70 + z, 50 + 250 + y, 570 + z)
        pg.DrawString("5", fntg, Brushes.Black, 280 + y, 183 + z)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + y, 433 + z)
        pg.DrawString("5", fntg, Brushes.Black, 415 + y, 324 + z)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + y, 324 + z)
        pg.DrawString("O", fntg, Brushes.Black, 280 + y, 324 + z)
        pg.DrawString("x", fntge, Brushes.Black, 553 + y, 306 + z)
        pg.DrawString("y", fntge, Brushes.Black, 293 + y, 45 + z)

        ' Chooses the line endpoints by |b/c| as in mon4, so the line stays inside the grid.
        If Math.Abs(b / c) < 1 Then
            bas(5) = (10 * b * 25) / c + 70 + z + 250 : bas(6) = (-10 * b * 25) / c + 70 + z + 250
            pg.DrawLine(pen2b, 50 + y, bas(5), 550 + y, bas(6))
        Else
            bas(5) = (10 * c * 25) / b + 50 + y + 250 : bas(6) = (-10 * c * 25) / b + 50 + y + 250
            pg.DrawLine(pen2b, bas(5), 70 + z, bas(6), 570 + z)
        End If

        pen4.Dispose()
        ' Copies pic into problem 5's graph area through gc5.
        gc5.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img

        u = "　yはxに比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。"
        gyou2(0, 0, "５．", 5)
        gyou2(20, 0, u, 20)
    End Sub
    ''' <summary>
    ''' Runs mon6 when Button6 is clicked.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub
End Class
