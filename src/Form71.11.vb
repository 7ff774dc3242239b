Option Strict Off
Imports System.Math
Partial Public Class Form71
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds exercise 3: a blank grid into img, an x/y table on g4 with no y values drawn, and the
    ''' answer graph copied through gc3. rnd, the Graphics objects, fonts and pens must already
    ''' exist.
    ''' </summary>
    Public Sub mon3()
        Dim ik, jk As Integer
        Dim bukk(6) As Integer
        ' The form-level monnum is set to 3 before anything is drawn, so it names exercise 3 for
        ' the rest of this call and after it.
        monnum = 3

        ik = 25
        jk = 28

        Dim i, j, id, jd, k, l, m As Integer
        Dim b As Integer
        Dim bunbo, bunshi, mondai As String
        ' penl is created for each call and disposed at the end. Its dotted style is used only for
        ' the grid lines, while the axes use pen3b.
        Dim penl As New Pen(Color.Black, 1)
        penl.DashStyle = Drawing2D.DashStyle.Dot

        ' PictureBox3 is cleared to white over its own width and height, not the fixed 600 by 600
        ' area used for g and g2, and is then shown with img3.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3

        ' g and g2 are both cleared over a fixed 600 by 600 area before the blank grid is built on
        ' g2.
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' Each pass draws one horizontal and one vertical dotted line, 25 px apart, so i from 0 to
        ' 20 gives a 500 px square of 20 by 20 cells. With ik = 25 and jk = 28, i = 0 puts the top
        ' line at y 98 and the left line at x 75.
        For i = 0 To 20
            g2.DrawLine(penl, 50 + ik, 70 + i * 25 + jk, 550 + ik, 70 + i * 25 + jk)
            g2.DrawLine(penl, 50 + ik + i * 25, 70 + jk, 50 + i * 25 + ik, 570 + jk)
        Next
        g2.DrawLine(pen3b, 50 + ik, 320 + jk, 550 + ik, 320 + jk)
        g2.DrawLine(pen3b, 50 + ik + 250, 70 + jk, 300 + ik, 570 + jk)
        ' The tick labels sit about five cells from the origin. On the vertical axis, "-5" starts
        ' 10 px further left than "5", which leaves room for the minus sign.
        g2.DrawString("5", fntg, Brushes.Black, 280 + ik, 183 + jk)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + ik, 433 + jk)
        g2.DrawString("5", fntg, Brushes.Black, 415 + ik, 324 + jk)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + ik, 324 + jk)
        g2.DrawString("O", fntg, Brushes.Black, 280 + ik, 324 + jk)
        g2.DrawString("x", fntge, Brushes.Black, 553 + ik, 306 + jk)
        g2.DrawString("y", fntge, Brushes.Black, 293 + ik, 45 + jk)

        ' This copies img2 into img shifted 20 px up and left, so it must follow all drawing on
        ' img2.
        g.DrawImage(img2, -20, -20, 600, 600)

        ' Only the top 102 px of g4 are cleared, which covers the whole table: horizontal rules at
        ' y 1, 40 and 100, and one vertical rule at x 54 that separates the header column from the
        ' values.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)

        g4.DrawLine(pen2b, 54, 0, 54, 100)

        ' b is reused here as a vertical nudge: 1 lifts the x and y headers by one pixel, and the
        ' 6 below drops the x values six pixels into the top row.
        b = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - b)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - b)

        b = 6
        ' k is 1 or 2, so the x row reads -4 to 4, or -8 to 8 in steps of 2.
        k = rnd.Next(1, 3)
        ' Value i goes in a 60 px column that starts at x 65 + 60 * i, so i = 4 is the center
        ' entry 0. With k = 2, i = 0 prints -8 at x 65 and i = 8 prints 8 at x 553.
        For i = 0 To 8
            ' Entries from 0 up have no minus sign and move 8 px right within their 60 px column.
            If i > 3 Then
                g4.DrawString(((i - 4) * k).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, b)
            Else
                g4.DrawString(((i - 4) * k).ToString, fnt, Brushes.Black, 65 + 60 * i, b)
            End If
        Next

        Dim nn, dd As Integer
        ' Redraws until the reduced key differs from the keys in slots 25 and 26, so this exercise
        ' never repeats an earlier function on the sheet. An earlier slot still holding Nothing
        ' never matches, because every key contains a comma.
        Do
            nn = rnd.Next(1, 3 * 27 + 1)
            ' Every value 0 to 19 has a case, so nn always ends as one of these twenty numerators,
            ' each with chance 1 in 20.
            Select Case rnd.Next(0, 20)
                Case 0
                    nn = 1
                Case 1
                    nn = 2
                Case 2
                    nn = 3
                Case 3
                    nn = 4
                Case 4
                    nn = 5
                Case 5
                    nn = 6
                Case 6
                    nn = 8
                Case 7
                    nn = 9
                Case 8
                    nn = 10
                Case 9
                    nn = 12
                Case 10
                    nn = 15
                Case 11
                    nn = 16
                Case 12
                    nn = 18
                Case 13
                    nn = 20
                Case 14
                    nn = 21
                Case 15
                    nn = 24
                Case 16
                    nn = 25
                Case 17
                    nn = 27
                Case 18
                    nn = 30
                Case 19
                    nn = 32

            End Select
            dd = rnd.Next(1, 4)

            ' dd ends as 1 with chance 9 in 11, and as 2 or 3 with chance 1 in 11 each.
            Select Case rnd.Next(0, 11)
                Case 0 To 8
                    dd = 1
                Case 9
                    dd = 2
                Case 10
                    dd = 3
            End Select

            ' Half the functions are negative. The sign goes on nn, so dd stays positive.
            If rnd.Next(0, 2) < 1 Then
                nn = nn
            Else
                nn = -1 * nn
            End If

            ' Reduces nn/dd before the key is built, so equal fractions give equal keys. Since dd
            ' is at most 3, b is 1, 2 or 3. Mod keeps the dividend's sign, so a negative nn still
            ' divides evenly. Example: nn = -18, dd = 3 gives b = 3, then nn = -6, dd = 1.
            b = 1
            For i = 1 To 32
                ' b keeps the last i that divides both numbers, which is their greatest common
                ' divisor up to 32. nn is never 0 here, because every case above gives at least 1,
                ' so the division that follows is always by a divisor of both.
                If (nn Mod i) = 0 And (dd Mod i) = 0 Then
                    b = i
                End If
            Next
            ' With Option Strict Off, "/" yields a Double that is converted back to Integer.
            ' Because b divides both values exactly, nothing is rounded.
            nn = nn / b
            dd = dd / b
            '以下共通
            monkotas(27) = nn.ToString & "," & dd.ToString
        Loop Until monkotas(27) <> monkotas(26) And monkotas(27) <> monkotas(25)

        ' nn and dd are already in lowest terms and dd is 1 to 3, so this search up to 100 ends
        ' with b = 1, and i and j keep the values of nn and dd.
        i = nn
        j = dd

        b = 1
        For id = 1 To 100
            If i Mod id = 0 And j Mod id = 0 Then
                b = id
            End If
        Next
        i = i / b
        j = j / b

        ' bunbo carries only the sign: empty for a positive numerator and "-" for a negative one.
        ' Abs then strips the sign from i inside the formula.
        If i >= 0 Then
            bunbo = ""
        Else
            bunbo = "-"
        End If

        ' The sign stays outside the # pair and only the magnitude goes inside. For example, nn =
        ' -6, dd = 1 gives "y=-#6/x#", and nn = 5, dd = 2 gives "y=#5/2x#".
        monkotas(3) = "y=" & bunbo & "#" & Abs(i).ToString & "/" & j.ToString & "x#"
        ' A denominator of 1 is left out, so nn = 6, dd = 1 gives "y=#6/x#" and not "y=#6/1x#".
        If j = 1 Then
            monkotas(3) = "y=" & bunbo & "#" & Abs(i).ToString & "/x#"
        End If
        ' The answer graph uses its own offset, which puts its origin at (255, 285) on pic.
        ik = -45
        jk = -35
        ' pic is shared by every exercise, so it is cleared before the new graph is drawn.
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' The answer grid repeats the blank grid's geometry on pg with the answer offset, so its
        ' 21 lines per direction and its axes match the exercise grid cell for cell.
        For id = 0 To 20
            pg.DrawLine(penl, 50 + ik, 70 + id * 25 + jk, 550 + ik, 70 + id * 25 + jk)
            pg.DrawLine(penl, 50 + ik + id * 25, 70 + jk, 50 + id * 25 + ik, 570 + jk)
        Next
        pg.DrawLine(pen3b, 50 + ik, 320 + jk, 550 + ik, 320 + jk)
        pg.DrawLine(pen3b, 50 + ik + 250, 70 + jk, 300 + ik, 570 + jk)

        ' Only the tick labels come before graphwrite. The x and y axis names are drawn after it,
        ' on top of whatever it draws.
        pg.DrawString("5", fntg, Brushes.Black, 280 + ik, 183 + jk)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + ik, 433 + jk)
        pg.DrawString("5", fntg, Brushes.Black, 415 + ik, 324 + jk)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + ik, 324 + jk)
        pg.DrawString("O", fntg, Brushes.Black, 280 + ik, 324 + jk)
        ' "/" on two Integers is floating division, so nn = 5, dd = 2 passes 2.5 rather than a
        ' truncated value.
        graphwrite(ik, jk, nn / dd)
        pg.DrawString("x", fntge, Brushes.Black, 553 + ik, 306 + jk)
        pg.DrawString("y", fntge, Brushes.Black, 293 + ik, 45 + jk)

        ' The finished answer on pic is copied through gc3 at 600 by 600. PictureBox1 is then
        ' pointed at img, which holds the shifted blank grid.
        gc3.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img
        ' mondai asks for the graph of the function in monkotas(3) to be drawn, and embeds that
        ' formula with its # markers unchanged.
        mondai = "　関数" & monkotas(3) & "のグラフを書きなさい。"
        gyou2(0, 0, "３．", 5)
        gyou2(20, 0, mondai, 20)
        ' penl is the only pen created in this method, so it is the only one disposed. pen2b,
        ' pen3b and the fonts are form-level and stay alive for later calls.
        penl.Dispose()

    End Sub
    ''' <summary>
    ''' Each click rebuilds exercise 4 from scratch with a new x row and a new function, replacing
    ''' what the pictures held.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
    ''' <summary>
    ''' Same steps as mon3 for exercise 4, with the formula in slot 4, the key in slot 28 and the
    ''' answer copied through gc4.
    ''' </summary>
    Public Sub mon4()
        ' mon4 repeats mon3 step for step. Only the monnum value, the key slot 28, the formula
        ' slot 4, the extra key check, the gc4 target and the "４．" label differ, so a change to
        ' one of these methods has to be made in the others too.
        Dim ik, jk As Integer
        Dim bukk(6) As Integer
        monnum = 4

        ik = 25
        jk = 28

        Dim i, j, id, jd, k, l, m As Integer
        Dim b As Integer
        Dim bunbo, bunshi, mondai As String
        Dim penl As New Pen(Color.Black, 1)
        penl.DashStyle = Drawing2D.DashStyle.Dot

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For i = 0 To 20
            g2.DrawLine(penl, 50 + ik, 70 + i * 25 + jk, 550 + ik, 70 + i * 25 + jk)
            g2.DrawLine(penl, 50 + ik + i * 25, 70 + jk, 50 + i * 25 + ik, 570 + jk)
        Next
        g2.DrawLine(pen3b, 50 + ik, 320 + jk, 550 + ik, 320 + jk)
        g2.DrawLine(pen3b, 50 + ik + 250, 70 + jk, 300 + ik, 570 + jk)
        g2.DrawString("5", fntg, Brushes.Black, 280 + ik, 183 + jk)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + ik, 433 + jk)
        g2.DrawString("5", fntg, Brushes.Black, 415 + ik, 324 + jk)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + ik, 324 + jk)
        g2.DrawString("O", fntg, Brushes.Black, 280 + ik, 324 + jk)
        g2.DrawString("x", fntge, Brushes.Black, 553 + ik, 306 + jk)
        g2.DrawString("y", fntge, Brushes.Black, 293 + ik, 45 + jk)

        ' With the same shift as in exercise 3, the origin drawn at (325, 348) on img2 lands at
        ' (305, 328) on img.
        g.DrawImage(img2, -20, -20, 600, 600)

        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)

        g4.DrawLine(pen2b, 54, 0, 54, 100)

        b = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - b)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - b)

        b = 6
        k = rnd.Next(1, 3)
        For i = 0 To 8
            If i > 3 Then
                ' The row holds nine numbers (i - 4) * k. With k = 1, i = 0 prints -4 at x 65 and
                ' i = 4 prints 0 at x 313.
                g4.DrawString(((i - 4) * k).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, b)
            Else
                g4.DrawString(((i - 4) * k).ToString, fnt, Brushes.Black, 65 + 60 * i, b)
            End If
        Next

        Dim nn, dd As Integer
        ' This loop also rejects the key of exercise 3 in slot 27.
        Do
            nn = rnd.Next(1, 3 * 27 + 1)
            Select Case rnd.Next(0, 20)
                Case 0
                    nn = 1
                Case 1
                    nn = 2
                Case 2
                    nn = 3
                Case 3
                    nn = 4
                Case 4
                    nn = 5
                Case 5
                    nn = 6
                Case 6
                    nn = 8
                Case 7
                    nn = 9
                Case 8
                    nn = 10
                Case 9
                    nn = 12
                Case 10
                    nn = 15
                Case 11
                    nn = 16
                Case 12
                    nn = 18
                Case 13
                    nn = 20
                Case 14
                    nn = 21
                Case 15
                    nn = 24
                Case 16
                    nn = 25
                Case 17
                    nn = 27
                Case 18
                    nn = 30
                Case 19
                    nn = 32

            End Select
            dd = rnd.Next(1, 4)

            Select Case rnd.Next(0, 11)
                Case 0 To 8
                    dd = 1
                Case 9
                    dd = 2
                Case 10
                    dd = 3
            End Select

            ' rnd.Next(0, 2) returns 0 or 1, and nn keeps its sign only when it returns 0.
            If rnd.Next(0, 2) < 1 Then
                nn = nn
            Else
                nn = -1 * nn
            End If

            b = 1
            For i = 1 To 32
                If (nn Mod i) = 0 And (dd Mod i) = 0 Then
                    b = i
                End If
            Next
            nn = nn / b
            dd = dd / b
            '以下共通
            monkotas(28) = nn.ToString & "," & dd.ToString
        Loop Until monkotas(28) <> monkotas(26) And monkotas(28) <> monkotas(25) And monkotas(28) <> monkotas(27)

        i = nn
        j = dd

        b = 1
        For id = 1 To 100
            If i Mod id = 0 And j Mod id = 0 Then
                b = id
            End If
        Next
        ' b is 1 here, as in mon3, so i and j equal nn and dd.
        i = i / b
        j = j / b

        If i >= 0 Then
            bunbo = ""
        Else
            bunbo = "-"
        End If

        ' The formula text goes to slot 4. For example, nn = -5, dd = 2 gives "y=-#5/2x#".
        monkotas(4) = "y=" & bunbo & "#" & Abs(i).ToString & "/" & j.ToString & "x#"
        If j = 1 Then
            monkotas(4) = "y=" & bunbo & "#" & Abs(i).ToString & "/x#"
        End If
        ik = -45
        jk = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For id = 0 To 20
            pg.DrawLine(penl, 50 + ik, 70 + id * 25 + jk, 550 + ik, 70 + id * 25 + jk)
            pg.DrawLine(penl, 50 + ik + id * 25, 70 + jk, 50 + id * 25 + ik, 570 + jk)
        Next
        pg.DrawLine(pen3b, 50 + ik, 320 + jk, 550 + ik, 320 + jk)
        pg.DrawLine(pen3b, 50 + ik + 250, 70 + jk, 300 + ik, 570 + jk)

        pg.DrawString("5", fntg, Brushes.Black, 280 + ik, 183 + jk)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + ik, 433 + jk)
        pg.DrawString("5", fntg, Brushes.Black, 415 + ik, 324 + jk)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + ik, 324 + jk)
        pg.DrawString("O", fntg, Brushes.Black, 280 + ik, 324 + jk)
        ' graphwrite gets the offsets ik = -45 and jk = -35 that were used for pg's grid, along
        ' with nn / dd as a Double. For example, nn = -5, dd = 2 passes -2.5.
        graphwrite(ik, jk, nn / dd)
        pg.DrawString("x", fntge, Brushes.Black, 553 + ik, 306 + jk)
        pg.DrawString("y", fntge, Brushes.Black, 293 + ik, 45 + jk)

        ' The answer goes out through gc4 instead of gc3, with the same 600 by 600 copy of pic.
        gc4.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img
        mondai = "　関数" & monkotas(4) & "のグラフを書きなさい。"
        ' The exercise number "４．" and the question text are written by two gyou2 calls, as in
        ' mon3.
        gyou2(0, 0, "４．", 5)
        gyou2(20, 0, mondai, 20)
        penl.Dispose()

    End Sub

    ''' <summary>
    ''' Button5 works like Button4: the click only calls the builder for exercise 5.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub

    ''' <summary>
    ''' Same steps as mon3 for exercise 5, with the formula in slot 5, the key in slot 29 and the
    ''' answer copied through gc5.
    ''' </summary>
    Public Sub mon5()
        ' mon5 matches mon4 except for monnum 5, key slot 29, formula slot 5, target gc5 and the
        ' label "５．".
        Dim ik, jk As Integer
        Dim bukk(6) As Integer
        monnum = 5

        ik = 25
        jk = 28

        Dim i, j, id, jd, k, l, m As Integer
        Dim b As Integer
        Dim bunbo, bunshi, mondai As String
        Dim penl As New Pen(Color.Black, 1)
        penl.DashStyle = Drawing2D.DashStyle.Dot

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For i = 0 To 20
            g2.DrawLine(penl, 50 + ik, 70 + i * 25 + jk, 550 + ik, 70 + i * 25 + jk)
            g2.DrawLine(penl, 50 + ik + i * 25, 70 + jk, 50 + i * 25 + ik, 570 + jk)
        Next
        g2.DrawLine(pen3b, 50 + ik, 320 + jk, 550 + ik, 320 + jk)
        g2.DrawLine(pen3b, 50 + ik + 250, 70 + jk, 300 + ik, 570 + jk)
        g2.DrawString("5", fntg, Brushes.Black, 280 + ik, 183 + jk)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + ik, 433 + jk)
        g2.DrawString("5", fntg, Brushes.Black, 415 + ik, 324 + jk)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + ik, 324 + jk)
        g2.DrawString("O", fntg, Brushes.Black, 280 + ik, 324 + jk)
        g2.DrawString("x", fntge, Brushes.Black, 553 + ik, 306 + jk)
        g2.DrawString("y", fntge, Brushes.Black, 293 + ik, 45 + jk)

        ' This copy must come after the grid on img2 is complete, or img will show a partial grid.
        g.DrawImage(img2, -20, -20, 600, 600)

        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)

        g4.DrawLine(pen2b, 54, 0, 54, 100)

        b = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - b)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - b)

        b = 6
        k = rnd.Next(1, 3)
        For i = 0 To 8
            If i > 3 Then
                g4.DrawString(((i - 4) * k).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, b)
            Else
                g4.DrawString(((i - 4) * k).ToString, fnt, Brushes.Black, 65 + 60 * i, b)
            End If
        Next

        Dim nn, dd As Integer
        ' The new key is checked against all four earlier keys in slots 25 to 28.
        Do
            ' This loop draws numerator, denominator and sign in the same way as mon3, so a
            ' function here is y = a/x, where the magnitude of a is a reduced fraction from the
            ' twenty numerators over 1, 2 or 3.
            nn = rnd.Next(1, 3 * 27 + 1)
            Select Case rnd.Next(0, 20)
                Case 0
                    nn = 1
                Case 1
                    nn = 2
                Case 2
                    nn = 3
                Case 3
                    nn = 4
                Case 4
                    nn = 5
                Case 5
                    nn = 6
                Case 6
                    nn = 8
                Case 7
                    nn = 9
                Case 8
                    nn = 10
                Case 9
                    nn = 12
                Case 10
                    nn = 15
                Case 11
                    nn = 16
                Case 12
                    nn = 18
                Case 13
                    nn = 20
                Case 14
                    nn = 21
                Case 15
                    nn = 24
                Case 16
                    nn = 25
                Case 17
                    nn = 27
                Case 18
                    nn = 30
                Case 19
                    nn = 32

            End Select
            dd = rnd.Next(1, 4)

            ' Nine of the eleven outcomes give dd = 1, so about 82 percent of the drawn functions
            ' have a whole-number coefficient before the key check.
            Select Case rnd.Next(0, 11)
                Case 0 To 8
                    dd = 1
                Case 9
                    dd = 2
                Case 10
                    dd = 3
            End Select

            If rnd.Next(0, 2) < 1 Then
                nn = nn
            Else
                nn = -1 * nn
            End If

            b = 1
            For i = 1 To 32
                If (nn Mod i) = 0 And (dd Mod i) = 0 Then
                    b = i
                End If
            Next
            nn = nn / b
            dd = dd / b
            '以下共通
            monkotas(29) = nn.ToString & "," & dd.ToString
        Loop Until monkotas(29) <> monkotas(26) And monkotas(29) <> monkotas(25) And monkotas(29) <> monkotas(27) And monkotas(29) <> monkotas(28)

        i = nn
        j = dd

        b = 1
        For id = 1 To 100
            If i Mod id = 0 And j Mod id = 0 Then
                b = id
            End If
        Next
        i = i / b
        j = j / b

        ' Since nn is never 0, the empty sign here always means a positive coefficient.
        If i >= 0 Then
            bunbo = ""
        Else
            bunbo = "-"
        End If

        ' For nn = 27, dd = 1, this line first builds "y=#27/1x#", and the j = 1 case below
        ' replaces it with "y=#27/x#".
        monkotas(5) = "y=" & bunbo & "#" & Abs(i).ToString & "/" & j.ToString & "x#"
        If j = 1 Then
            monkotas(5) = "y=" & bunbo & "#" & Abs(i).ToString & "/x#"
        End If
        ik = -45
        jk = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For id = 0 To 20
            pg.DrawLine(penl, 50 + ik, 70 + id * 25 + jk, 550 + ik, 70 + id * 25 + jk)
            pg.DrawLine(penl, 50 + ik + id * 25, 70 + jk, 50 + id * 25 + ik, 570 + jk)
        Next
        pg.DrawLine(pen3b, 50 + ik, 320 + jk, 550 + ik, 320 + jk)
        pg.DrawLine(pen3b, 50 + ik + 250, 70 + jk, 300 + ik, 570 + jk)

        pg.DrawString("5", fntg, Brushes.Black, 280 + ik, 183 + jk)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + ik, 433 + jk)
        pg.DrawString("5", fntg, Brushes.Black, 415 + ik, 324 + jk)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + ik, 324 + jk)
        pg.DrawString("O", fntg, Brushes.Black, 280 + ik, 324 + jk)
        ' nn / dd is floating division, so nn = -3, dd = 2 passes -1.5 to graphwrite.
        graphwrite(ik, jk, nn / dd)
        pg.DrawString("x", fntge, Brushes.Black, 553 + ik, 306 + jk)
        pg.DrawString("y", fntge, Brushes.Black, 293 + ik, 45 + jk)

        ' gc5 receives exercise 5's answer, the same 600 by 600 copy of pic used for the other
        ' exercises.
        gc5.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img
        mondai = "　関数" & monkotas(5) & "のグラフを書きなさい。"
        gyou2(0, 0, "５．", 5)
        gyou2(20, 0, mondai, 20)
        penl.Dispose()

    End Sub

    ''' <summary>
    ''' Button6 follows the same pattern as Button4 and Button5 and only calls mon6.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub
End Class
