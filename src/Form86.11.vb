' Builds randomized exercises on inverse proportion, y = a/x, each with a blank grid, a blank x/y
' value table and a worked answer graph. mon2 and mon3 follow the same steps. First they draw the
' empty grid on g2 and the table on g4. Then they pick a nonzero coefficient and an interval of x
' that does not contain 0, and draw the graph piece on pg with open or closed end dots. Finally
' they write the question and answer strings into monkotas and hand the question text to gyou2.
' The routines share form-level state: the graphics objects, rnd, monnum and the monkotas slots.
Imports System.Drawing.Drawing2D

Partial Public Class Form86
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets monnum to 2, stores the question in monkotas(3) and the y-range answer in monkotas(4),
    ''' and redraws every picture it touches.
    ''' </summary>
    Sub mon2()
        ' val(1) and val(2) are the interval ends and val(3) and val(4) the rounded y values
        ' there. val(5) to val(8) are the pixel positions of the two end dots. kotae(1) and (2)
        ' hold the x-interval signs, kotae(3) the interval text, kotae(4) and (5) the y-range
        ' signs, and kotae(6) the range text.
        Dim val(10), keisu, cc, dd As Integer
        Dim mon As String
        Dim kotae(6) As String
        monnum = 2
        cc = 25
        dd = 28

        'まず第一グラフ
        Dim pa As Pen = New Pen(Color.Black, 1)
        pa.DashStyle = Drawing2D.DashStyle.Dot
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' 21 lines each way, 25 px apart, make a 20 by 20 grid, one cell per unit from -10 to 10.
        ' The axes are drawn over the middle line of each set.
        For i = 0 To 20
            g2.DrawLine(pa, 50 + cc, 70 + i * 25 + dd, 550 + cc, 70 + i * 25 + dd)
            g2.DrawLine(pa, 50 + cc + i * 25, 70 + dd, 50 + i * 25 + cc, 570 + dd)
        Next
        g2.DrawLine(pen3b, 50 + cc, 320 + dd, 550 + cc, 320 + dd)
        g2.DrawLine(pen3b, 50 + cc + 5 * 50, 70 + dd, 50 + 5 * 50 + cc, 570 + dd)

        g2.DrawString("5", fntg, Brushes.Black, 280 + cc, 183 + dd)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + cc, 433 + dd)
        g2.DrawString("5", fntg, Brushes.Black, 415 + cc, 324 + dd)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + cc, 324 + dd)
        g2.DrawString("O", fntg, Brushes.Black, 280 + cc, 324 + dd)
        g2.DrawString("x", fntge, Brushes.Black, 553 + cc, 306 + dd)
        g2.DrawString("y", fntge, Brushes.Black, 293 + cc, 45 + dd)

        ' The finished blank grid is copied onto g, shifted 20 px left and 10 px up.
        g.DrawImage(img2, -20, -10, 600, 600)

        '数直線
        Dim cn As Integer
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        cn = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - cn)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - cn)
        cn = 6
        ' The upper bound is exclusive, so t is 1 or 2 and the headings run from -4 to 4, or from
        ' -8 to 8 in steps of 2.
        Dim t As Integer = rnd.Next(1, 3)
        For i = 0 To 8
            If i <= 3 Then
                g4.DrawString(((i - 4) * t).ToString, fnt, Brushes.Black, 65 + 60 * i, cn)
            Else
                ' From i = 4 on, the values (0 and the positives) have no minus sign, so they are
                ' moved 8 px right.
                g4.DrawString(((i - 4) * t).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, cn)
            End If

        Next

        ' The eleven cases give 1 to 10 and 12, never 11. keisu is never 0, which the later
        ' divisions and the x > 0 sign test rely on.
        Select Case rnd.Next(0, 11)
            Case 0
                keisu = 1
            Case 1
                keisu = 2
            Case 2
                keisu = 3
            Case 3
                keisu = 4
            Case 4
                keisu = 5
            Case 5
                keisu = 6
            Case 6
                keisu = 7
            Case 7
                keisu = 8
            Case 8
                keisu = 9
            Case 9
                keisu = 10
            Case 10
                keisu = 12
        End Select
        If rnd.Next(0, 2) < 1 Then
            keisu = keisu
        Else
            keisu = -1 * keisu
        End If

        If keisu < 0 Then
            mon = "-"
        Else
            mon = ""
        End If

        ' For keisu = -6 this gives "y=-#6/x#": the sign stays outside and the # pair wraps the
        ' fraction. The x interval is appended to this text further down.
        monkotas(3) = "y=" & mon & "#" & Math.Abs(keisu).ToString & "/x#"

        'まず第一画像
        cc = -45
        dd = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Do
            ' val(1) is in 1..5 and val(2) in 3..9, with a gap of at least 3, so val(1) < val(2).
            Do
                val(1) = rnd.Next(1, 6)
                val(2) = rnd.Next(3, 10)
            Loop While val(2) - val(1) < 3

            ' Negating and then swapping keeps val(1) < val(2); for example, (2, 6) becomes (-6,
            ' -2). Both ends always share a sign, so the interval never contains 0. val(3) serves
            ' only as a swap temporary here.
            If rnd.Next(0, 2) < 1 Then
                val(1) = -1 * val(1)
                val(2) = -1 * val(2)
                val(3) = val(1)
                val(1) = val(2)
                val(2) = val(3)
            End If

            ' Assigning the Double quotient to an Integer rounds it. The outer loop retries until
            ' both rounded y values lie strictly between -10 and 10, so both end dots land on the
            ' grid. For example, keisu = 12 with val(1) = 1 gives 12 and forces a retry.
            val(3) = keisu / val(1)
            val(4) = keisu / val(2)

        Loop Until val(3) > -10 And val(3) < 10 And val(4) > -10 And val(4) < 10

        ' With cc = -45 this is 255 + 25 * x, so val(1) = 2 gives pixel 305.
        val(5) = 50 + cc + (val(1) + 10) * 25
        val(6) = 50 + cc + (val(2) + 10) * 25
        ' The y pixel uses the unrounded quotient and is rounded only when stored. For keisu = 6
        ' and val(1) = 4: 1.5 * 25 = 37.5, and 285 - 37.5 = 247.5 is stored as 248.
        val(7) = 320 + dd - (keisu / val(1) * 25)
        val(8) = 320 + dd - (keisu / val(2) * 25)

        Call graphwrite(cc, dd, keisu)

        ' These rectangles blank pg left of val(5) and from val(6) rightwards, leaving only the
        ' strip over the interval. The grid is then redrawn so the blanked parts get their lines
        ' back.
        pg.FillRectangle(Brushes.White, 0, 0, val(5), 600)
        pg.FillRectangle(Brushes.White, val(6), 0, 600, 600)
        For i = 0 To 20
            pg.DrawLine(pa, 50 + cc, 70 + i * 25 + dd, 550 + cc, 70 + i * 25 + dd)
            pg.DrawLine(pa, 50 + cc + i * 25, 70 + dd, 50 + i * 25 + cc, 570 + dd)
        Next
        pg.DrawLine(pen3b, 50 + cc, 320 + dd, 550 + cc, 320 + dd)
        pg.DrawLine(pen3b, 50 + cc + 5 * 50, 70 + dd, 50 + 5 * 50 + cc, 570 + dd)

        pg.DrawString("5", fntg, Brushes.Black, 280 + cc, 183 + dd)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + cc, 433 + dd)
        pg.DrawString("5", fntg, Brushes.Black, 415 + cc, 324 + dd)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + cc, 324 + dd)
        pg.DrawString("O", fntg, Brushes.Black, 280 + cc, 324 + dd)
        pg.DrawString("x", fntge, Brushes.Black, 553 + cc, 306 + dd)
        pg.DrawString("y", fntge, Brushes.Black, 293 + cc, 45 + dd)

        ' Case 0 draws an open end as a white disc with an outline, and case 1 draws a solid dot.
        ' For keisu > 0, y falls as x rises on each branch, so the y at val(1) is the larger one
        ' and the range sign flips to ＞ or ≧. For keisu < 0, y rises and the sign stays as it is.
        Select Case rnd.Next(0, 2)
            Case 0
                kotae(1) = "＜"
                pg.FillEllipse(Brushes.White, val(5) - 4, val(7) - 4, 8, 8)
                pg.DrawArc(pen1b, val(5) - 4, val(7) - 4, 8, 8, 0, 360)
                If keisu < 0 Then
                    kotae(4) = "＜"
                Else
                    kotae(4) = "＞"
                End If
            Case 1
                kotae(1) = "≦"
                pg.FillEllipse(Brushes.Black, val(5) - 4, val(7) - 4, 8, 8)
                If keisu < 0 Then
                    kotae(4) = "≦"
                Else
                    kotae(4) = "≧"
                End If
        End Select

        ' Same choice for the right end, setting kotae(5) for the range.
        Select Case rnd.Next(0, 2)
            Case 0
                kotae(2) = "＜"
                pg.FillEllipse(Brushes.White, val(6) - 4, val(8) - 4, 8, 8)
                pg.DrawArc(pen1b, val(6) - 4, val(8) - 4, 8, 8, 0, 360)
                If keisu < 0 Then
                    kotae(5) = "＜"
                Else
                    kotae(5) = "＞"
                End If
            Case 1
                kotae(2) = "≦"
                pg.FillEllipse(Brushes.Black, val(6) - 4, val(8) - 4, 8, 8)
                If keisu < 0 Then
                    kotae(5) = "≦"
                Else
                    kotae(5) = "≧"
                End If
        End Select

        ' Produces text such as "(2≦x＜5)".
        kotae(3) = "(" & val(1).ToString & kotae(1) & "x" & kotae(2) & val(2).ToString & ")"

        ' Reduces keisu / val(1) to lowest terms with a positive denominator, moving the sign to
        ' the numerator.
        Dim x, y, z As Integer
        x = keisu
        y = val(1)
        If y < 0 Then
            x = -1 * x
            y = -1 * y
        End If
        z = 1
        ' z ends as the largest common divisor up to 100, which is enough because |x| is at most
        ' 12. A negative x Mod i still gives 0 when i divides it, for example -6 Mod 3 = 0.
        For i = 1 To 100
            If x Mod i = 0 And y Mod i = 0 Then z = i
        Next
        ' Both divisions are exact. For keisu = -6 and val(1) = -4: x = 6 and y = 4, z = 2, so the
        ' result is 3/2.
        x = x / z : y = y / z
        If x > 0 Then mon = "" Else mon = "-"
        ' A whole number uses ToString, which carries its own sign. Otherwise the sign goes in
        ' front of the # pair, giving text such as "#3/2#＞y".
        If y = 1 Then kotae(6) = x.ToString & kotae(4) & "y" Else kotae(6) = mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#" & kotae(4) & "y"

        x = keisu
        y = val(2)
        If y < 0 Then
            x = -1 * x
            y = -1 * y
        End If
        z = 1
        For i = 1 To 100
            If x Mod i = 0 And y Mod i = 0 Then z = i
        Next
        x = x / z : y = y / z
        If x > 0 Then mon = "" Else mon = "-"
        ' Appends the upper end, so keisu = 6 over 2..5 with a closed right end gives "3＞y≧#6/5#".
        If y = 1 Then kotae(6) = kotae(6) & kotae(5) & x.ToString Else kotae(6) = kotae(6) & kotae(5) & mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#"
        ' Question slot 3 and answer slot 4 belong to this problem.
        monkotas(4) = kotae(6)

        monkotas(3) = monkotas(3) & kotae(3)
        pa.Dispose()

        'グラフ
        gc2.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img


        ' The text asks the student to draw the graph of the function and find the range of y.
        mon = "　関数" & monkotas(3) & "のグラフを書き，yの変域を求めなさい。"

        ' gyou2 is called first with the number label, then with the question text at offset 20.
        gyou2(0, 0, "２．", 5)
        gyou2(20, 0, mon, 20)
    End Sub

    ''' <summary>
    ''' Button3 builds problem 3.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Call mon3()
    End Sub

    ''' <summary>
    ''' Repeats mon2 step for step, but sets monnum to 3, fills monkotas(5) and (6), copies to gc3
    ''' and uses the label "３．". Any change to the logic in one routine must be matched in the
    ''' other.
    ''' </summary>
    Sub mon3()
        Dim val(10), keisu, cc, dd As Integer
        Dim mon As String
        Dim kotae(6) As String
        monnum = 3
        cc = 25
        dd = 28

        'まず第一グラフ
        Dim pa As Pen = New Pen(Color.Black, 1)
        pa.DashStyle = Drawing2D.DashStyle.Dot
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For i = 0 To 20
            g2.DrawLine(pa, 50 + cc, 70 + i * 25 + dd, 550 + cc, 70 + i * 25 + dd)
            g2.DrawLine(pa, 50 + cc + i * 25, 70 + dd, 50 + i * 25 + cc, 570 + dd)
        Next
        g2.DrawLine(pen3b, 50 + cc, 320 + dd, 550 + cc, 320 + dd)
        g2.DrawLine(pen3b, 50 + cc + 5 * 50, 70 + dd, 50 + 5 * 50 + cc, 570 + dd)

        g2.DrawString("5", fntg, Brushes.Black, 280 + cc, 183 + dd)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + cc, 433 + dd)
        g2.DrawString("5", fntg, Brushes.Black, 415 + cc, 324 + dd)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + cc, 324 + dd)
        g2.DrawString("O", fntg, Brushes.Black, 280 + cc, 324 + dd)
        g2.DrawString("x", fntge, Brushes.Black, 553 + cc, 306 + dd)
        g2.DrawString("y", fntge, Brushes.Black, 293 + cc, 45 + dd)

        g.DrawImage(img2, -20, -10, 600, 600)

        '数直線
        Dim cn As Integer
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        cn = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - cn)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - cn)
        cn = 6
        ' Gives headings with step 1 or 2, as in mon2.
        Dim t As Integer = rnd.Next(1, 3)
        For i = 0 To 8
            If i <= 3 Then
                g4.DrawString(((i - 4) * t).ToString, fnt, Brushes.Black, 65 + 60 * i, cn)
            Else
                g4.DrawString(((i - 4) * t).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, cn)
            End If

        Next

        Select Case rnd.Next(0, 11)
            Case 0
                keisu = 1
            Case 1
                keisu = 2
            Case 2
                keisu = 3
            Case 3
                keisu = 4
            Case 4
                keisu = 5
            Case 5
                keisu = 6
            Case 6
                keisu = 7
            Case 7
                keisu = 8
            Case 8
                keisu = 9
            Case 9
                keisu = 10
            Case 10
                keisu = 12
        End Select
        If rnd.Next(0, 2) < 1 Then
            keisu = keisu
        Else
            keisu = -1 * keisu
        End If

        If keisu < 0 Then
            mon = "-"
        Else
            mon = ""
        End If

        monkotas(5) = "y=" & mon & "#" & Math.Abs(keisu).ToString & "/x#"

        'まず第一画像
        cc = -45
        dd = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Do
            Do
                val(1) = rnd.Next(1, 6)
                val(2) = rnd.Next(3, 10)
            Loop While val(2) - val(1) < 3

            ' Same sign flip and swap as in mon2, so both ends stay on one side of 0.
            If rnd.Next(0, 2) < 1 Then
                val(1) = -1 * val(1)
                val(2) = -1 * val(2)
                val(3) = val(1)
                val(1) = val(2)
                val(2) = val(3)
            End If

            val(3) = keisu / val(1)
            val(4) = keisu / val(2)

        Loop Until val(3) > -10 And val(3) < 10 And val(4) > -10 And val(4) < 10

        val(5) = 50 + cc + (val(1) + 10) * 25
        val(6) = 50 + cc + (val(2) + 10) * 25
        val(7) = 320 + dd - (keisu / val(1) * 25)
        val(8) = 320 + dd - (keisu / val(2) * 25)

        Call graphwrite(cc, dd, keisu)

        ' Blanks pg outside the interval strip before the grid is redrawn on top.
        pg.FillRectangle(Brushes.White, 0, 0, val(5), 600)
        pg.FillRectangle(Brushes.White, val(6), 0, 600, 600)
        For i = 0 To 20
            pg.DrawLine(pa, 50 + cc, 70 + i * 25 + dd, 550 + cc, 70 + i * 25 + dd)
            pg.DrawLine(pa, 50 + cc + i * 25, 70 + dd, 50 + i * 25 + cc, 570 + dd)
        Next
        pg.DrawLine(pen3b, 50 + cc, 320 + dd, 550 + cc, 320 + dd)
        pg.DrawLine(pen3b, 50 + cc + 5 * 50, 70 + dd, 50 + 5 * 50 + cc, 570 + dd)

        pg.DrawString("5", fntg, Brushes.Black, 280 + cc, 183 + dd)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + cc, 433 + dd)
        pg.DrawString("5", fntg, Brushes.Black, 415 + cc, 324 + dd)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + cc, 324 + dd)
        pg.DrawString("O", fntg, Brushes.Black, 280 + cc, 324 + dd)
        pg.DrawString("x", fntge, Brushes.Black, 553 + cc, 306 + dd)
        pg.DrawString("y", fntge, Brushes.Black, 293 + cc, 45 + dd)

        ' The range signs flip for keisu > 0 because y falls as x rises.
        Select Case rnd.Next(0, 2)
            Case 0
                kotae(1) = "＜"
                pg.FillEllipse(Brushes.White, val(5) - 4, val(7) - 4, 8, 8)
                pg.DrawArc(pen1b, val(5) - 4, val(7) - 4, 8, 8, 0, 360)
                If keisu < 0 Then
                    kotae(4) = "＜"
                Else
                    kotae(4) = "＞"
                End If
            Case 1
                kotae(1) = "≦"
                pg.FillEllipse(Brushes.Black, val(5) - 4, val(7) - 4, 8, 8)
                If keisu < 0 Then
                    kotae(4) = "≦"
                Else
                    kotae(4) = "≧"
                End If
        End Select

        Select Case rnd.Next(0, 2)
            Case 0
                kotae(2) = "＜"
                pg.FillEllipse(Brushes.White, val(6) - 4, val(8) - 4, 8, 8)
                pg.DrawArc(pen1b, val(6) - 4, val(8) - 4, 8, 8, 0, 360)
                If keisu < 0 Then
                    kotae(5) = "＜"
                Else
                    kotae(5) = "＞"
                End If
            Case 1
                kotae(2) = "≦"
                pg.FillEllipse(Brushes.Black, val(6) - 4, val(8) - 4, 8, 8)
                If keisu < 0 Then
                    kotae(5) = "≦"
                Else
                    kotae(5) = "≧"
                End If
        End Select

        kotae(3) = "(" & val(1).ToString & kotae(1) & "x" & kotae(2) & val(2).ToString & ")"

        Dim x, y, z As Integer
        x = keisu
        y = val(1)
        If y < 0 Then
            x = -1 * x
            y = -1 * y
        End If
        z = 1
        For i = 1 To 100
            ' The largest shared divisor up to 100 reduces the fraction.
            If x Mod i = 0 And y Mod i = 0 Then z = i
        Next
        x = x / z : y = y / z
        If x > 0 Then mon = "" Else mon = "-"
        If y = 1 Then kotae(6) = x.ToString & kotae(4) & "y" Else kotae(6) = mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#" & kotae(4) & "y"

        x = keisu
        y = val(2)
        If y < 0 Then
            x = -1 * x
            y = -1 * y
        End If
        z = 1
        For i = 1 To 100
            If x Mod i = 0 And y Mod i = 0 Then z = i
        Next
        x = x / z : y = y / z
        If x > 0 Then mon = "" Else mon = "-"
        If y = 1 Then kotae(6) = kotae(6) & kotae(5) & x.ToString Else kotae(6) = kotae(6) & kotae(5) & mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#"
        ' Answer slot 6 pairs with question slot 5.
        monkotas(6) = kotae(6)

        monkotas(5) = monkotas(5) & kotae(3)
        pa.Dispose()

        'グラフ
        gc3.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img


        mon = "　関数" & monkotas(5) & "のグラフを書き，yの変域を求めなさい。"

        ' Label "３．" first, then the question text.
        gyou2(0, 0, "３．", 5)
        gyou2(20, 0, mon, 20)
    End Sub

    ''' <summary>
    ''' Button4 builds the next problem through mon4.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Call mon4()
    End Sub

End Class
