' Generates randomized exercises on direct proportion (y = kx). Each routine picks a random
' fractional slope and draws a nine-column x/y table with three labelled blanks (ア, イ, ウ). It also
' draws an empty coordinate grid for the student and a second grid carrying the answer line, and
' stores the equation and the three blank values as fraction-markup strings in monkotas. mon2 and
' mon3 draw through the same shared surfaces (g, g2, g3, g4, g44, pg), so each call repaints what
' the previous one left there. Each then copies its finished table and graph into its own targets
' (g4c2/gc2 versus g4c3/gc3). mon3 compares its equation with monkotas(1) and with the slot mon2
' fills, so a later problem does not repeat an earlier slope; Button3 starts mon3 and Button4
' starts mon4.
Partial Public Class Form31
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds problem 2: sets monnum to 2, draws the blank grid, the table with three blanks and
    ''' the answer graph, and fills monkotas(5) with the equation and monkotas(6) to (8) with the
    ''' blank values in left-to-right order.
    ''' </summary>
    Sub mon2()
        ' Pixel offsets applied to every grid coordinate: 25/28 place the student's grid, and
        ' later -45/-35 shift the same layout for the answer graph drawn on pg.
        Dim xx, yy As Integer
        ' b(1) to b(3) hold the blank column indices, b(4) is the swap temporary for sorting them,
        ' and b(5)/b(6) hold the two pixel endpoints of the answer line.
        Dim b(6) As Integer
        monnum = 2
        xx = 25
        yy = 28
        Dim str As String
        Dim a As Integer : Dim a2 As Integer
        Dim a3 As Integer
        Dim x As Integer
        Dim y As Integer
        Dim ke As Integer
        Dim s As String
        Dim pen20g As New Pen(Color.Black, 1)
        pen20g.DashStyle = Drawing2D.DashStyle.Dot
        ' Blanks the whole PictureBox3 area before the picture box is pointed at img3.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        '背景描画２
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' Draws 21 dotted lines each way, 25 px apart, forming a 500-px square from (50+xx,
        ' 70+yy); at 25 px per unit the grid spans -10 to 10 on both axes, with the origin at
        ' (300+xx, 320+yy).
        For x = 0 To 20 Step 1
            g2.DrawLine(pen20g, 50 + xx, 70 + x * 25 + yy, 550 + xx, 70 + x * 25 + yy)
            g2.DrawLine(pen20g, 50 + xx + x * 25, 70 + yy, 50 + x * 25 + xx, 570 + yy)
        Next
        ' Solid axes through the grid centre: the horizontal one at row 320+yy, the vertical one
        ' at column 300+xx.
        g2.DrawLine(pen3b, 50 + xx, 320 + yy, 550 + xx, 320 + yy)
        g2.DrawLine(pen3b, 50 + xx + 250, 70 + yy, 300 + xx, 570 + yy)
        ' Tick labels sit 5 units (125 px) from the origin, e.g. 320 - 125 = 195 for y = 5, nudged
        ' a few pixels for text placement.
        g2.DrawString("5", fntg, Brushes.Black, 280 + xx, 183 + yy)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + xx, 433 + yy)

        g2.DrawString("5", fntg, Brushes.Black, 415 + xx, 324 + yy)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + xx, 324 + yy)

        g2.DrawString("O", fntg, Brushes.Black, 280 + xx, 324 + yy)
        g2.DrawString("x", fntge, Brushes.Black, 553 + xx, 306 + yy)
        g2.DrawString("y", fntge, Brushes.Black, 293 + xx, 45 + yy)


        ' Scales the 600-px image down to 400x400 and places it at (100, 160) on the main surface.
        g.DrawImage(img2, 100, 160, 400, 400)

        ' Table frame: the x header row runs from 1 to 40, the y row from 40 to 100, and the
        ' divider at x = 54 separates the row titles from the nine value columns.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 25 + 29, 0, 25 + 29, 100)
        Dim nn As Integer
        nn = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - nn)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - nn)

        nn = 6
        ' Random.Next excludes the upper bound, so ke is 1 or 2, and the header row shows -4*ke to
        ' 4*ke, e.g. -8, -6, ..., 8 when ke is 2.
        ke = rnd.Next(1, 3)
        For x = 0 To 8 Step 1
            ' Columns are 60 px apart starting at 65; values without a minus sign (columns 4 to 8)
            ' shift 8 px right so their digits line up with the negative ones.
            If x <= 3 Then
                g4.DrawString(((x - 4) * ke).ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * x, nn)
            Else
                g4.DrawString(((x - 4) * ke).ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * x + 8, nn)
            End If
        Next

        ' Repeats until the random slope a/a2 gives an equation string different from the one in
        ' monkotas(1).
        Do
            '座標決める
            a = rnd.Next(1, 11)
            ' a2 ranges over 1..5, and a (1..10) gets a random sign on the next lines, so the
            ' slope is a nonzero fraction between -10 and 10.
            a2 = rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then
                a = a
            Else
                a = -1 * a
            End If
            x = a
            y = a2
            a3 = 1
            ' Keeps the largest pl in 1..16 dividing both numbers, i.e. their greatest common
            ' divisor, since a2 is at most 5; e.g. -6 and 4 give a3 = 2. VB Mod keeps the
            ' dividend's sign, so a negative x still gives 0 when divisible.
            For pl As Integer = 1 To 16
                If x Mod pl = 0 And y Mod pl = 0 Then
                    a3 = pl
                End If
            Next
            ' The division is exact because a3 divides both values, so assigning the Double
            ' quotient back to Integer loses nothing.
            x = x / a3
            y = y / a3
            If x < 0 Then
                s = "-"
            Else
                s = ""
            End If
            ' The minus sign goes outside the #numerator/denominator# markup, so -3/2 becomes
            ' "y=-#3/2#x"; only slopes 1 and -1 get plain forms, and another whole slope such as 4
            ' keeps the form "y=#4/1#x".
            monkotas(5) = "y=" + s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#x"
            If y = 1 And x = 1 Then
                monkotas(5) = "y=x"
            ElseIf y = 1 And x = -1 Then
                monkotas(5) = "y=-x"
            End If
        Loop Until a * 4 * ke / a2 < 100 And monkotas(1) <> monkotas(5)
        ' Fills the y row: each cell is the slope times that column's x value, (a/a2)*(col-4)*ke,
        ' reduced to lowest terms.
        For col As Integer = 0 To 8 Step 1
            ' Example: a = -3, a2 = 2, ke = 1, col = 0 gives x = 12 and y = 2, which reduce to
            ' 6/1, so the cell shows a plain 6.
            x = a * (col - 4) * ke
            y = a2
            a3 = 1
            For pl As Integer = 1 To 16
                If x Mod pl = 0 And y Mod pl = 0 Then
                    a3 = pl
                End If
            Next
            x = x / a3
            y = y / a3

            ' The left half (negative x) and the right half use the same offsets for y cells, so a
            ' change to the placement must be made in both branches.
            If col <= 3 Then
                If y = 1 Then
                    ' |x| is at most 10*4*2 = 80, so the text has at most three characters (e.g.
                    ' "-80"), and each extra character moves the text 8 px left.
                    Select Case x.ToString.Length
                        Case 1
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * col + 8, 50 + nn)
                        Case 2
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * col + 8 - 8, 50 + nn)
                        Case 3
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * col + 8 - 16, 50 + nn)
                    End Select
                Else
                    ' keta2 picks the horizontal shift for a fraction; after the comparison below
                    ' it holds the numerator's character count (sign included) whenever that count
                    ' exceeds keta1.
                    Dim keta1, keta2 As Integer
                    If x < 0 Then
                        keta1 = keta2 = (y.ToString.Length + 1)
                    End If
                    If x.ToString.Length > keta1 Then
                        keta2 = x.ToString.Length
                    Else
                        keta2 = keta1
                    End If
                    If x < 0 Then
                        s = "-"
                    Else
                        s = ""
                    End If
                    Select Case keta2
                        Case 1
                            ' Fractions go through gyou4 with a top of 45, a little higher than
                            ' the plain integers drawn at 50+nn, and with the same
                            ' 8-px-per-character shift.
                            gyou4(25 + 40 + 20 * 3 * col + 8, 45, s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#", 5)
                        Case 2
                            gyou4(25 + 40 + 20 * 3 * col + 8 - 8, 45, s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#", 5)
                        Case 3
                            gyou4(25 + 40 + 20 * 3 * col + 8 - 16, 45, s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#", 5)
                    End Select
                End If
            Else
                ' Right-hand columns repeat the same rules for integer and fraction cells.
                If y = 1 Then
                    Select Case x.ToString.Length
                        Case 1
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * col + 8, 50 + nn)
                        Case 2
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * col + 8 - 8, 50 + nn)
                        Case 3
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * col + 8 - 16, 50 + nn)
                    End Select
                Else
                    Dim keta1, keta2 As Integer
                    If x < 0 Then
                        keta1 = keta2 = (y.ToString.Length + 1)
                    End If
                    If x.ToString.Length > keta1 Then
                        keta2 = x.ToString.Length
                    Else
                        keta2 = keta1
                    End If
                    If x < 0 Then
                        s = "-"
                    Else
                        s = ""
                    End If
                    Select Case keta2
                        Case 1
                            gyou4(25 + 40 + 20 * 3 * col + 8, 45, s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#", 5)
                        Case 2
                            gyou4(25 + 40 + 20 * 3 * col + 8 - 8, 45, s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#", 5)
                        Case 3
                            gyou4(25 + 40 + 20 * 3 * col + 8 - 16, 45, s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#", 5)
                    End Select
                End If
            End If
        Next
        ' Chooses three distinct columns from 0..7 (the upper bound is excluded), so the rightmost
        ' column, x = 4*ke, is never blanked.
        b(1) = rnd.Next(0, 8)
        Do
            b(2) = rnd.Next(0, 8)
        Loop Until b(1) <> b(2)
        ' Puts b(1) and b(2) in ascending order, then the two compare-swaps below insert b(3);
        ' e.g. 2, 5, then b(3) = 1 gives 2, 1, 5 and then 1, 2, 5, so ア, イ, ウ always run left to
        ' right.
        If b(1) > b(2) Then
            b(4) = b(2)
            b(2) = b(1)
            b(1) = b(4)
        End If
        Do
            b(3) = rnd.Next(0, 8)
        Loop Until b(1) <> b(3) And b(2) <> b(3)
        If b(3) < b(2) Then
            b(4) = b(3)
            b(3) = b(2)
            b(2) = b(4)
        End If
        If b(2) < b(1) Then
            b(4) = b(2)
            b(2) = b(1)
            b(1) = b(4)
        End If
        ' Each blank whites out the cell (55+60*b, 42, 62x53) and draws a 47x33 answer box inside
        ' it with the katakana label.
        g4.FillRectangle(Brushes.White, 63 + 60 * b(1) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * b(1), 52, 47, 33)
        g4.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * b(1) - 11, 50 + nn)
        g4.FillRectangle(Brushes.White, 63 + 60 * b(2) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * b(2), 52, 47, 33)
        g4.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * b(2) - 11, 50 + nn)
        g4.FillRectangle(Brushes.White, 63 + 60 * b(3) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * b(3), 52, 47, 33)
        g4.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * b(3) - 11, 50 + nn)
        ' Copies the finished table image onto the main surface directly above the grid, at y =
        ' 100.
        g.DrawImage(img4, 0, 100, 600, 102)
        ' Value hidden under ア, reduced like the table cells; column 4 gives x = 0, every pl
        ' dividing a2 also divides 0, a3 becomes a2, and the answer is the plain string "0".
        x = ke * a * (b(1) - 4)
        y = a2
        a3 = 1
        For pl As Integer = 1 To 16
            If x Mod pl = 0 And y Mod pl = 0 Then
                a3 = pl
            End If
        Next
        x = x / a3
        y = y / a3
        If x < 0 Then
            s = "-"
        Else
            s = ""
        End If
        ' A whole-number result is stored as plain digits with its own sign; otherwise the same
        ' sign-outside fraction markup as the equation is used.
        If y = 1 Then
            monkotas(6) = x.ToString
        Else
            monkotas(6) = s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#"
        End If
        ' Same computation for the イ column.
        x = ke * a * (b(2) - 4)
        y = a2
        a3 = 1
        For pl As Integer = 1 To 16
            If x Mod pl = 0 And y Mod pl = 0 Then
                a3 = pl
            End If
        Next
        x = x / a3
        y = y / a3
        If x < 0 Then
            s = "-"
        Else
            s = ""
        End If
        If y = 1 Then
            monkotas(7) = x.ToString
        Else
            monkotas(7) = s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#"
        End If
        ' Same computation for the ウ column.
        x = ke * a * (b(3) - 4)
        y = a2
        a3 = 1
        For pl As Integer = 1 To 16
            If x Mod pl = 0 And y Mod pl = 0 Then
                a3 = pl
            End If
        Next
        x = x / a3
        y = y / a3
        If x < 0 Then
            s = "-"
        Else
            s = ""
        End If
        If y = 1 Then
            monkotas(8) = x.ToString
        Else
            monkotas(8) = s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#"
        End If
        '解説作成
        g44.FillRectangle(Brushes.White, 0, 0, 600, 102)

        ' Writes the answer line: the equation at x = 0 and the three blank values at 150, 260 and
        ' 380.
        gyou44(0, 0, monkotas(5), 5)
        gyou44(150, 0, "ｱ:" + monkotas(6), 5)
        gyou44(260, 0, "ｲ:" + monkotas(7), 5)
        gyou44(380, 0, "ｳ:" + monkotas(8), 5)

        '-----想像図描画------------------------------------------------
        g4c2.DrawImage(g4can, 0, 0, 600, 50)
        '-----想像図描画------------------------------------------------
        xx = -45
        ' Shifts the grid up and left for the answer picture drawn on pg.
        yy = -35
        '背景描画
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' Same 21-line grid and axis layout as the student's grid, only offset.
        For x = 0 To 20 Step 1
            pg.DrawLine(pen20g, 50 + xx, 70 + x * 25 + yy, 550 + xx, 70 + x * 25 + yy)
            pg.DrawLine(pen20g, 50 + xx + x * 25, 70 + yy, 50 + x * 25 + xx, 570 + yy)
        Next
        pg.DrawLine(pen3b, 50 + xx, 320 + yy, 550 + xx, 320 + yy)
        pg.DrawLine(pen3b, 50 + xx + 250, 70 + yy, 300 + xx, 570 + yy)
        pg.DrawString("5", fntg, Brushes.Black, 280 + xx, 183 + yy)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + xx, 433 + yy)

        pg.DrawString("5", fntg, Brushes.Black, 415 + xx, 324 + yy)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + xx, 324 + yy)


        pg.DrawString("O", fntg, Brushes.Black, 280 + xx, 324 + yy)
        pg.DrawString("x", fntge, Brushes.Black, 553 + xx, 306 + yy)
        pg.DrawString("y", fntge, Brushes.Black, 293 + xx, 45 + yy)

        '直線
        If Math.Abs(a / a2) < 1 Then
            ' For a slope with magnitude below 1 the line crosses the left and right edges (x =
            ' -10 and x = 10), and b(5)/b(6) are their pixel rows; e.g. a = 1, a2 = 2 gives 125 +
            ' 285 = 410 and -125 + 285 = 160.
            b(5) = 10 * a * 25 / a2 + 70 + yy + 250
            b(6) = -10 * a * 25 / a2 + 70 + yy + 250
            pg.DrawLine(pen2b, 50 + xx, b(5), 550 + xx, b(6))
        Else
            ' Steeper slopes (including exactly ±1) instead cross the top and bottom edges (y = 10
            ' and y = -10), and b(5)/b(6) are those pixel columns; e.g. a = -3, a2 = 2 gives
            ' -166.67 + 255, rounded to 88, and 422, drawn from row 35 to row 535.
            b(5) = 10 * a2 * 25 / a + 50 + xx + 250
            b(6) = -10 * a2 * 25 / a + 50 + xx + 250
            pg.DrawLine(pen2b, b(5), 70 + yy, b(6), 570 + yy)
        End If


        ' Copies the 600x600 answer picture into problem 2's own target.
        gc2.DrawImage(pic, 0, 0, 600, 600)

        ' Shows the composed main image in PictureBox1.
        PictureBox1.Image = img


        '問題分
        str = "　yはxに比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。"
        ' Writes the problem number, then the instruction text (y is proportional to x; fill in
        ' the table's blanks, express y in terms of x and draw the graph) starting 20 px to the
        ' right.
        gyou2(0, 0, "２．", 5)
        gyou2(20, 0, str, 20)
        ' The dotted pen is created on each call, so it is released here at the end.
        pen20g.Dispose()
    End Sub
    ''' <summary>
    ''' Builds problem 3 when Button3 is pressed.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub
    ''' <summary>
    ''' Builds problem 3 with the same steps as mon2, but sets monnum to 3, writes its equation to
    ''' monkotas(9) and its blanks to monkotas(10) to (12), and copies its results into g4c3 and
    ''' gc3.
    ''' </summary>
    Sub mon3()
        Dim xx, yy As Integer
        Dim b(6) As Integer
        monnum = 3
        xx = 25
        yy = 28
        Dim str As String
        Dim a As Integer : Dim a2 As Integer
        Dim a3 As Integer
        Dim x As Integer
        Dim y As Integer
        Dim ke As Integer
        Dim s As String
        Dim pen20g As New Pen(Color.Black, 1)
        pen20g.DashStyle = Drawing2D.DashStyle.Dot
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        '背景描画２
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For x = 0 To 20 Step 1
            g2.DrawLine(pen20g, 50 + xx, 70 + x * 25 + yy, 550 + xx, 70 + x * 25 + yy)
            g2.DrawLine(pen20g, 50 + xx + x * 25, 70 + yy, 50 + x * 25 + xx, 570 + yy)
        Next
        g2.DrawLine(pen3b, 50 + xx, 320 + yy, 550 + xx, 320 + yy)
        g2.DrawLine(pen3b, 50 + xx + 250, 70 + yy, 300 + xx, 570 + yy)
        g2.DrawString("5", fntg, Brushes.Black, 280 + xx, 183 + yy)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + xx, 433 + yy)

        g2.DrawString("5", fntg, Brushes.Black, 415 + xx, 324 + yy)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + xx, 324 + yy)

        g2.DrawString("O", fntg, Brushes.Black, 280 + xx, 324 + yy)
        g2.DrawString("x", fntge, Brushes.Black, 553 + xx, 306 + yy)
        g2.DrawString("y", fntge, Brushes.Black, 293 + xx, 45 + yy)


        g.DrawImage(img2, 100, 160, 400, 400)

        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 25 + 29, 0, 25 + 29, 100)
        Dim nn As Integer
        nn = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - nn)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - nn)

        nn = 6
        ' ke is again 1 or 2, chosen separately from the one used for problem 2.
        ke = rnd.Next(1, 3)
        For x = 0 To 8 Step 1
            If x <= 3 Then
                g4.DrawString(((x - 4) * ke).ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * x, nn)
            Else
                g4.DrawString(((x - 4) * ke).ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * x + 8, nn)
            End If
        Next

        ' Retries until the reduced equation differs from both monkotas(1) and monkotas(5), so the
        ' slope differs from the one in each of those stored equations.
        Do
            '座標決める
            a = rnd.Next(1, 11)
            a2 = rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then
                a = a
            Else
                a = -1 * a
            End If
            x = a
            y = a2
            a3 = 1
            For pl As Integer = 1 To 16
                If x Mod pl = 0 And y Mod pl = 0 Then
                    a3 = pl
                End If
            Next
            x = x / a3
            y = y / a3
            If x < 0 Then
                s = "-"
            Else
                s = ""
            End If
            ' Same string format as problem 2's equation, e.g. "y=#5/3#x" or "y=-x".
            monkotas(9) = "y=" + s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#x"
            If y = 1 And x = 1 Then
                monkotas(9) = "y=x"
            ElseIf y = 1 And x = -1 Then
                monkotas(9) = "y=-x"
            End If
        Loop Until a * 4 * ke / a2 < 100 And monkotas(9) <> monkotas(1) And monkotas(9) <> monkotas(5)
        For col As Integer = 0 To 8 Step 1
            ' Table cell for column col, i.e. the slope times (col-4)*ke before reduction.
            x = a * (col - 4) * ke
            y = a2
            a3 = 1
            For pl As Integer = 1 To 16
                If x Mod pl = 0 And y Mod pl = 0 Then
                    a3 = pl
                End If
            Next
            x = x / a3
            y = y / a3

            If col <= 3 Then
                If y = 1 Then
                    Select Case x.ToString.Length
                        Case 1
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * col + 8, 50 + nn)
                        Case 2
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * col + 8 - 8, 50 + nn)
                        Case 3
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * col + 8 - 16, 50 + nn)
                    End Select
                Else
                    Dim keta1, keta2 As Integer
                    If x < 0 Then
                        keta1 = keta2 = (y.ToString.Length + 1)
                    End If
                    If x.ToString.Length > keta1 Then
                        keta2 = x.ToString.Length
                    Else
                        keta2 = keta1
                    End If
                    If x < 0 Then
                        s = "-"
                    Else
                        s = ""
                    End If
                    Select Case keta2
                        Case 1
                            gyou4(25 + 40 + 20 * 3 * col + 8, 45, s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#", 5)
                        Case 2
                            gyou4(25 + 40 + 20 * 3 * col + 8 - 8, 45, s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#", 5)
                        Case 3
                            gyou4(25 + 40 + 20 * 3 * col + 8 - 16, 45, s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#", 5)
                    End Select
                End If
            Else
                If y = 1 Then
                    Select Case x.ToString.Length
                        Case 1
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * col + 8, 50 + nn)
                        Case 2
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * col + 8 - 8, 50 + nn)
                        Case 3
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 25 + 40 + 20 * 3 * col + 8 - 16, 50 + nn)
                    End Select
                Else
                    Dim keta1, keta2 As Integer
                    If x < 0 Then
                        keta1 = keta2 = (y.ToString.Length + 1)
                    End If
                    If x.ToString.Length > keta1 Then
                        keta2 = x.ToString.Length
                    Else
                        keta2 = keta1
                    End If
                    If x < 0 Then
                        s = "-"
                    Else
                        s = ""
                    End If
                    Select Case keta2
                        Case 1
                            gyou4(25 + 40 + 20 * 3 * col + 8, 45, s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#", 5)
                        Case 2
                            gyou4(25 + 40 + 20 * 3 * col + 8 - 8, 45, s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#", 5)
                        Case 3
                            gyou4(25 + 40 + 20 * 3 * col + 8 - 16, 45, s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#", 5)
                    End Select
                End If
            End If
        Next
        ' Three distinct, sorted blank columns chosen from 0..7, exactly as in mon2.
        b(1) = rnd.Next(0, 8)
        Do
            b(2) = rnd.Next(0, 8)
        Loop Until b(1) <> b(2)
        If b(1) > b(2) Then
            b(4) = b(2)
            b(2) = b(1)
            b(1) = b(4)
        End If
        Do
            b(3) = rnd.Next(0, 8)
        Loop Until b(1) <> b(3) And b(2) <> b(3)
        If b(3) < b(2) Then
            b(4) = b(3)
            b(3) = b(2)
            b(2) = b(4)
        End If
        If b(2) < b(1) Then
            b(4) = b(2)
            b(2) = b(1)
            b(1) = b(4)
        End If
        g4.FillRectangle(Brushes.White, 63 + 60 * b(1) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * b(1), 52, 47, 33)
        g4.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * b(1) - 11, 50 + nn)
        g4.FillRectangle(Brushes.White, 63 + 60 * b(2) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * b(2), 52, 47, 33)
        g4.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * b(2) - 11, 50 + nn)
        g4.FillRectangle(Brushes.White, 63 + 60 * b(3) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * b(3), 52, 47, 33)
        g4.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * b(3) - 11, 50 + nn)
        g.DrawImage(img4, 0, 100, 600, 102)
        ' Blank values go to monkotas(10) to (12), in the sorted column order.
        x = ke * a * (b(1) - 4)
        y = a2
        a3 = 1
        For pl As Integer = 1 To 16
            If x Mod pl = 0 And y Mod pl = 0 Then
                a3 = pl
            End If
        Next
        x = x / a3
        y = y / a3
        If x < 0 Then
            s = "-"
        Else
            s = ""
        End If
        If y = 1 Then
            monkotas(10) = x.ToString
        Else
            monkotas(10) = s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#"
        End If
        x = ke * a * (b(2) - 4)
        y = a2
        a3 = 1
        For pl As Integer = 1 To 16
            If x Mod pl = 0 And y Mod pl = 0 Then
                a3 = pl
            End If
        Next
        x = x / a3
        y = y / a3
        If x < 0 Then
            s = "-"
        Else
            s = ""
        End If
        If y = 1 Then
            monkotas(11) = x.ToString
        Else
            monkotas(11) = s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#"
        End If
        x = ke * a * (b(3) - 4)
        y = a2
        a3 = 1
        For pl As Integer = 1 To 16
            If x Mod pl = 0 And y Mod pl = 0 Then
                a3 = pl
            End If
        Next
        x = x / a3
        y = y / a3
        If x < 0 Then
            s = "-"
        Else
            s = ""
        End If
        If y = 1 Then
            monkotas(12) = x.ToString
        Else
            monkotas(12) = s + "#" + Math.Abs(x).ToString + "/" + y.ToString + "#"
        End If
        '解説作成
        g44.FillRectangle(Brushes.White, 0, 0, 600, 102)

        ' Answer line for problem 3, at the same x positions as problem 2's.
        gyou44(0, 0, monkotas(9), 5)
        gyou44(150, 0, "ｱ:" + monkotas(10), 5)
        gyou44(260, 0, "ｲ:" + monkotas(11), 5)
        gyou44(380, 0, "ｳ:" + monkotas(12), 5)

        '-----想像図描画------------------------------------------------
        g4c3.DrawImage(g4can, 0, 0, 600, 50)
        '-----想像図描画------------------------------------------------
        xx = -45
        ' Moves the grid for problem 3's answer graph by the same offsets problem 2 uses.
        yy = -35
        '背景描画
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For x = 0 To 20 Step 1
            pg.DrawLine(pen20g, 50 + xx, 70 + x * 25 + yy, 550 + xx, 70 + x * 25 + yy)
            pg.DrawLine(pen20g, 50 + xx + x * 25, 70 + yy, 50 + x * 25 + xx, 570 + yy)
        Next
        pg.DrawLine(pen3b, 50 + xx, 320 + yy, 550 + xx, 320 + yy)
        pg.DrawLine(pen3b, 50 + xx + 250, 70 + yy, 300 + xx, 570 + yy)
        pg.DrawString("5", fntg, Brushes.Black, 280 + xx, 183 + yy)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + xx, 433 + yy)

        pg.DrawString("5", fntg, Brushes.Black, 415 + xx, 324 + yy)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + xx, 324 + yy)


        pg.DrawString("O", fntg, Brushes.Black, 280 + xx, 324 + yy)
        pg.DrawString("x", fntge, Brushes.Black, 553 + xx, 306 + yy)
        pg.DrawString("y", fntge, Brushes.Black, 293 + xx, 45 + yy)

        '直線
        If Math.Abs(a / a2) < 1 Then
            ' Shallow-slope case: the line meets the left and right edges of the shifted grid.
            b(5) = 10 * a * 25 / a2 + 70 + yy + 250
            b(6) = -10 * a * 25 / a2 + 70 + yy + 250
            pg.DrawLine(pen2b, 50 + xx, b(5), 550 + xx, b(6))
        Else
            b(5) = 10 * a2 * 25 / a + 50 + xx + 250
            b(6) = -10 * a2 * 25 / a + 50 + xx + 250
            pg.DrawLine(pen2b, b(5), 70 + yy, b(6), 570 + yy)
        End If


        ' Problem 3's answer picture goes to its own target, so problem 2's copy in gc2 is left
        ' untouched.
        gc3.DrawImage(pic, 0, 0, 600, 600)

        ' Displays the main image, which now holds problem 3's table and grid.
        PictureBox1.Image = img


        '問題分
        str = "　yはxに比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。"
        ' Header "３．" followed by the same instruction text as problem 2.
        gyou2(0, 0, "３．", 5)
        gyou2(20, 0, str, 20)
        ' Releases this call's dotted pen.
        pen20g.Dispose()
    End Sub
    ''' <summary>
    ''' Button4 runs mon4.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
End Class
