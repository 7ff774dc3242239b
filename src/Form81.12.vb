' Generates graph exercises for proportional functions. mon5 and mon6 each pick a random slope and
' x-interval, draw a blank coordinate grid for the question and a second grid holding the graph
' segment for the answer, and store the question text and the y-range answer in the shared
' monkotas slots. Button8 calls the problem generators in order and lays six problems onto one
' worksheet canvas. Button7 shows the stored answer for the problem numbered by monnum, and the
' two PictureBox click handlers copy images to the clipboard. All state is shared through
' form-level fields (graphics objects, images, monkotas, monnum, rnd). mon5 and mon6 compare their
' function against earlier monkotas entries, so they rely on the earlier generators having filled
' those entries first.
Imports System.Drawing.Drawing2D.DashStyle
Imports System.Drawing.Drawing2D
Partial Public Class Form81
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds problem 5: y = (gbx/gby)x restricted to an interval of x. The function text with its
    ''' interval ends up in monkotas(9), the y-range answer in monkotas(10), and the answer graph is
    ''' copied through gc5.
    ''' </summary>
    Sub mon5()
        Dim zz1, zz2 As Integer
        Dim xx(10), gbx, gby, gb1, gb2, gb5, kyo, a, b As Integer
        Dim zs, zs2 As String
        Dim stt(6) As String
        ' Button7 reads monnum to decide which answer to show.
        monnum = 5
        zz1 = 25 '座標左右補正
        zz2 = 28 '座標上下補正

        ' Dotted pen for the unit grid; it is disposed at the end of the method.
        Dim myPen As Pen = New Pen(Color.Black, 1) '点線
        myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        g3.FillRectangle(System.Drawing.Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(System.Drawing.Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(System.Drawing.Brushes.White, 0, 0, 600, 600)
        For i As Integer = 0 To 20
            g2.DrawLine(myPen, 50 + zz1, 70 + i * 25 + zz2, 550 + zz1, 70 + i * 25 + zz2)
            g2.DrawLine(myPen, 50 + zz1 + i * 25, 70 + zz2, 50 + i * 25 + zz1, 570 + zz2)
        Next
        g2.DrawLine(pen3b, 50 + zz1, 320 + zz2, 550 + zz1, 320 + zz2) '数直線ｘ軸
        g2.DrawLine(pen3b, 50 + zz1 + 250, 70 + zz2, 300 + zz1, 570 + zz2) 'ｙ軸

        ' The 5 and -5 tick labels sit 125 px (5 units) from the origin.
        g2.DrawString("5", fntg, Brushes.Black, 280 + zz1, 183 + zz2)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + zz1, 433 + zz2)
        g2.DrawString("5", fntg, Brushes.Black, 415 + zz1, 324 + zz2)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + zz1, 324 + zz2)
        g2.DrawString("O", fntg, Brushes.Black, 280 + zz1, 324 + zz2)
        g2.DrawString("x", fntge, Brushes.Black, 553 + zz1, 306 + zz2)
        g2.DrawString("y", fntge, Brushes.Black, 293 + zz1, 45 + zz2)
        ' Copies the blank grid onto g, shifted by (-20,-10).
        g.DrawImage(img2, -20, -10, 600, 600)


        ' Value table with an x row and a y row; the vertical line at 54 separates the row labels
        ' from the values.
        g4.FillRectangle(System.Drawing.Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        kyo = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - kyo)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - kyo) 'y　文字
        kyo = 6
        ' gb5 is 1 or 2 and scales the table's x entries: gb5=2 gives -8,-6,...,8.
        gb5 = rnd.Next(1, 3)
        For i As Integer = 0 To 8
            ' Entries from i=4 (value 0) onward have no minus sign, so they are moved 8 px right
            ' to line up with the negative ones.
            If i > 3 Then
                g4.DrawString(((i - 4) * gb5).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, kyo)
            Else
                g4.DrawString(((i - 4) * gb5).ToString, fnt, Brushes.Black, 65 + 60 * i, kyo) 'ｘ軸数字
            End If
        Next
        ' Numerator 1..10, denominator 1..5. The condition keeps |y| at the table end x=4*gb5
        ' below 100; with these ranges the largest quotient is 10*4*2/1=80, so the first pair
        ' always passes.
        Do
            gbx = rnd.Next(1, 11)
            gby = rnd.Next(1, 6)
        Loop Until gbx * 4 * gb5 / gby < 100
        ' Only the numerator gets a random sign; gby stays positive, so the sign of the slope is
        ' the sign of gbx.
        If rnd.Next(0, 2) < 1 Then
            gbx = gbx
        Else
            gbx = -1 * gbx
        End If
        gb1 = gbx
        gb2 = gby
        ' Finds the greatest common divisor by trial up to 16. VB's Mod gives 0 for a divisible
        ' negative, so the sign does not matter. Example: gbx=-6, gby=4 gives kyo=2, reducing the
        ' slope to -3/2.
        kyo = 1
        For i As Integer = 1 To 16
            If gb1 Mod i = 0 And gb2 Mod i = 0 Then
                kyo = i
            End If
        Next
        ' The division is exact, so the Integer assignment does no rounding.
        gb1 = gb1 / kyo
        gb2 = gb2 / kyo
        If gb1 < 0 Then
            zs = "-"
        Else
            zs = ""
        End If
        ' The fraction is written as #num/den# with the sign outside, e.g. -3/2 gives "y=-#3/2#x".
        ' Only slopes of 1 and -1 with denominator 1 get the plain form below.
        monkotas(9) = "y=" & zs & "#" & Math.Abs(gb1).ToString & "/" & gb2.ToString & "#x"
        If gb2 = 1 And gb1 = 1 Then
            monkotas(9) = "y=x"
        End If
        If gb2 = 1 And gb1 = -1 Then
            monkotas(9) = "y=-x"
        End If

        ' New offsets for the answer grid drawn on pg, which put the origin at (255, 285).
        zz1 = -45
        zz2 = -35

        pg.FillRectangle(System.Drawing.Brushes.White, 0, 0, 600, 600)
        For i As Integer = 0 To 20
            pg.DrawLine(myPen, 50 + zz1, 70 + i * 25 + zz2, 550 + zz1, 70 + i * 25 + zz2)
            pg.DrawLine(myPen, 50 + zz1 + i * 25, 70 + zz2, 50 + i * 25 + zz1, 570 + zz2)
        Next
        pg.DrawLine(pen3b, 50 + zz1, 320 + zz2, 550 + zz1, 320 + zz2) '数直線ｘ軸
        pg.DrawLine(pen3b, 50 + zz1 + 250, 70 + zz2, 300 + zz1, 570 + zz2) 'ｙ軸
        pg.DrawString("5", fntg, Brushes.Black, 280 + zz1, 183 + zz2)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + zz1, 433 + zz2)
        pg.DrawString("5", fntg, Brushes.Black, 415 + zz1, 324 + zz2)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + zz1, 324 + zz2)
        pg.DrawString("O", fntg, Brushes.Black, 280 + zz1, 324 + zz2)
        pg.DrawString("x", fntge, Brushes.Black, 553 + zz1, 306 + zz2)
        pg.DrawString("y", fntge, Brushes.Black, 293 + zz1, 45 + zz2) 'y　文字

        ' kyo is now reused as an attempt counter.
        kyo = 1
        Do
            ' After 30 rejected intervals, a fresh slope is drawn, since the current one may
            ' duplicate an earlier problem's function or fit no interval. These are the same steps
            ' as above.
            If kyo > 30 Then
                Do
                    gbx = rnd.Next(1, 11)
                    gby = rnd.Next(1, 6)
                Loop Until gbx * 4 * gb5 / gby < 100
                If rnd.Next(0, 2) < 1 Then
                    gbx = gbx
                Else
                    gbx = -1 * gbx
                End If
                gb1 = gbx
                gb2 = gby
                kyo = 1
                For i As Integer = 1 To 16
                    If gb1 Mod i = 0 And gb2 Mod i = 0 Then
                        kyo = i
                    End If
                Next
                gb1 = gb1 / kyo
                gb2 = gb2 / kyo
                If gb1 < 0 Then
                    zs = "-"
                Else
                    zs = ""
                End If
                monkotas(9) = "y=" & zs & "#" & Math.Abs(gb1).ToString & "/" & gb2.ToString & "#x"
                If gb2 = 1 And gb1 = 1 Then
                    monkotas(9) = "y=x"
                End If
                If gb2 = 1 And gb1 = -1 Then
                    monkotas(9) = "y=-x"
                End If
                kyo = 1
            End If
            ' The left end is -8..8 and the interval length is 3..8. xx(3) and xx(4) are y at the
            ' two ends; they are stored as Integer, so fractional values are rounded, but only for
            ' the range test.
            xx(1) = rnd.Next(0, 9)
            If rnd.Next(0, 2) < 1 Then
                xx(1) = -1 * xx(1)
            End If
            xx(2) = xx(1) + rnd.Next(3, 9)
            xx(3) = gbx * xx(1) / gby
            xx(4) = gbx * xx(2) / gby
            kyo = kyo + 1
        Loop Until xx(2) < 9 And xx(3) > -9 And xx(3) < 9 And xx(4) > -9 And xx(4) < 9 And monkotas(9) <> Split(monkotas(7), "(")(0) And monkotas(9) <> Split(monkotas(5), "(")(0) And monkotas(9) <> Split(monkotas(3), "(")(0) And monkotas(9) <> Split(monkotas(1), "(")(0)
        ' Maps to pixels: px = 50+zz1+(x+10)*25, py = 320+zz2-y*25, using the exact fractional y.
        ' Example: gbx=-3, gby=2, x from -2 to 4 gives (205,210) to (355,435).
        xx(5) = 50 + zz1 + (xx(1) + 10) * 25
        xx(6) = 50 + zz1 + (xx(2) + 10) * 25
        xx(7) = 320 + zz2 - xx(1) * gbx / gby * 25
        xx(8) = 320 + zz2 - xx(2) * gbx / gby * 25
        pg.DrawLine(pen2b, xx(5), xx(7), xx(6), xx(8))
        ' Left end: "＜" is drawn as an open circle (white fill plus outline) and "≦" as a filled
        ' dot. With a positive slope, y grows with x, so the y inequality keeps its direction; a
        ' negative slope reverses it.
        Select Case rnd.Next(0, 2)
            Case 0
                stt(1) = "＜"
                pg.FillEllipse(System.Drawing.Brushes.White, xx(5) - 4, xx(7) - 4, 8, 8)
                pg.DrawArc(pen1b, xx(5) - 4, xx(7) - 4, 8, 8, 0, 360)
                If gbx / gby > 0 Then
                    stt(4) = "＜"
                Else
                    stt(4) = "＞"
                End If
            Case 1
                stt(1) = "≦"
                pg.FillEllipse(System.Drawing.Brushes.Black, xx(5) - 4, xx(7) - 4, 8, 8)
                If gbx / gby > 0 Then
                    stt(4) = "≦"
                Else
                    stt(4) = "≧"
                End If
        End Select
        ' The same choice is made independently for the right end.
        Select Case rnd.Next(0, 2)
            Case 0
                stt(2) = "＜"
                pg.FillEllipse(System.Drawing.Brushes.White, xx(6) - 4, xx(8) - 4, 8, 8)
                pg.DrawArc(pen1b, xx(6) - 4, xx(8) - 4, 8, 8, 0, 360)
                If gbx / gby > 0 Then
                    stt(5) = "＜"
                Else
                    stt(5) = "＞"
                End If
            Case 1
                stt(2) = "≦"
                pg.FillEllipse(System.Drawing.Brushes.Black, xx(6) - 4, xx(8) - 4, 8, 8)
                If gbx / gby > 0 Then
                    stt(5) = "≦"
                Else
                    stt(5) = "≧"
                End If
        End Select

        ' Interval text, e.g. "(-2＜x≦4)".
        stt(3) = "(" & xx(1).ToString & stt(1) & "x" & stt(2) & xx(2).ToString & ")"
        ' Computes y at the left end as a reduced fraction a/b. If a=0, every i divides it, so kyo
        ' becomes gby and b becomes 1, giving "0".
        a = gbx * xx(1)
        b = gby
        kyo = 1
        For i As Integer = 1 To 100
            If a Mod i = 0 And b Mod i = 0 Then
                kyo = i
            End If
        Next
        a = a / kyo
        b = b / kyo
        If a > 0 Then
            zs = ""
        Else
            zs = "-"
        End If
        ' A whole number prints with its own sign; otherwise the sign is placed outside the #..#
        ' fraction.
        If b = 1 Then
            stt(6) = a.ToString & stt(4) & "y"
        Else
            stt(6) = zs & "#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & stt(4) & "y"
        End If

        ' The right end is appended, so the range reads y(left), relation, y, relation, y(right).
        ' Example: slope -3/2 on -2＜x≦4 gives "3＞y≧-6".
        a = gbx * xx(2)
        b = gby
        kyo = 1
        For i As Integer = 1 To 100
            If a Mod i = 0 And b Mod i = 0 Then
                kyo = i
            End If
        Next
        a = a / kyo
        b = b / kyo
        If a > 0 Then
            zs = ""
        Else
            zs = "-"
        End If
        If b = 1 Then
            stt(6) = stt(6) & stt(5) & a.ToString
        Else
            stt(6) = stt(6) & stt(5) & zs & "#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
        End If

        monkotas(10) = stt(6)

        ' The interval is appended only after the duplicate check, which is why the comparisons
        ' split at "(".
        monkotas(9) = monkotas(9) & stt(3)
        ' Copies pic through gc5 before the next generator clears pg again.
        gc5.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img
        ' Question text: "Draw the graph of function … and find the range of y."
        zs2 = "　関数" & monkotas(9) & "のグラフを書き，yの変域を求めなさい。"
        gyou2(0, 0, "５．", 5)
        gyou2(20, 0, zs2, 20)

        myPen.Dispose()
    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub
    ''' <summary>
    ''' Problem 6. It uses the same steps as mon5 but writes to monkotas(11) and (12), copies
    ''' through gc6, and must also differ from problem 5's function.
    ''' </summary>
    Sub mon6()
        Dim zz1, zz2 As Integer
        Dim xx(10), gbx, gby, gb1, gb2, gb5, kyo, a, b As Integer
        Dim zs, zs2 As String
        Dim stt(6) As String
        monnum = 6
        zz1 = 25 '座標左右補正
        zz2 = 28 '座標上下補正
        Dim myPen As Pen = New Pen(Color.Black, 1) '点線
        myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        g3.FillRectangle(System.Drawing.Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(System.Drawing.Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(System.Drawing.Brushes.White, 0, 0, 600, 600)
        For i As Integer = 0 To 20
            g2.DrawLine(myPen, 50 + zz1, 70 + i * 25 + zz2, 550 + zz1, 70 + i * 25 + zz2)
            g2.DrawLine(myPen, 50 + zz1 + i * 25, 70 + zz2, 50 + i * 25 + zz1, 570 + zz2)
        Next
        g2.DrawLine(pen3b, 50 + zz1, 320 + zz2, 550 + zz1, 320 + zz2) '数直線ｘ軸
        g2.DrawLine(pen3b, 50 + zz1 + 250, 70 + zz2, 300 + zz1, 570 + zz2) 'ｙ軸

        g2.DrawString("5", fntg, Brushes.Black, 280 + zz1, 183 + zz2)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + zz1, 433 + zz2)
        g2.DrawString("5", fntg, Brushes.Black, 415 + zz1, 324 + zz2)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + zz1, 324 + zz2)
        g2.DrawString("O", fntg, Brushes.Black, 280 + zz1, 324 + zz2)
        g2.DrawString("x", fntge, Brushes.Black, 553 + zz1, 306 + zz2)
        g2.DrawString("y", fntge, Brushes.Black, 293 + zz1, 45 + zz2)
        g.DrawImage(img2, -20, -10, 600, 600)

        g4.FillRectangle(System.Drawing.Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        kyo = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - kyo)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - kyo) 'y　文字
        kyo = 6
        gb5 = rnd.Next(1, 3)
        For i As Integer = 0 To 8
            If i > 3 Then
                g4.DrawString(((i - 4) * gb5).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, kyo)
            Else
                g4.DrawString(((i - 4) * gb5).ToString, fnt, Brushes.Black, 65 + 60 * i, kyo) 'ｘ軸数字
            End If
        Next
        ' As in mon5, the first pair always passes, since the quotient is at most 80.
        Do
            gbx = rnd.Next(1, 11)
            gby = rnd.Next(1, 6)
        Loop Until gbx * 4 * gb5 / gby < 100
        If rnd.Next(0, 2) < 1 Then
            gbx = gbx
        Else
            gbx = -1 * gbx
        End If
        gb1 = gbx
        gb2 = gby
        kyo = 1
        For i As Integer = 1 To 16
            If gb1 Mod i = 0 And gb2 Mod i = 0 Then
                kyo = i
            End If
        Next
        gb1 = gb1 / kyo
        gb2 = gb2 / kyo
        If gb1 < 0 Then
            zs = "-"
        Else
            zs = ""
        End If
        monkotas(11) = "y=" & zs & "#" & Math.Abs(gb1).ToString & "/" & gb2.ToString & "#x"
        If gb2 = 1 And gb1 = 1 Then
            monkotas(11) = "y=x"
        End If
        If gb2 = 1 And gb1 = -1 Then
            monkotas(11) = "y=-x"
        End If

        zz1 = -45
        zz2 = -35

        pg.FillRectangle(System.Drawing.Brushes.White, 0, 0, 600, 600)
        For i As Integer = 0 To 20
            pg.DrawLine(myPen, 50 + zz1, 70 + i * 25 + zz2, 550 + zz1, 70 + i * 25 + zz2)
            pg.DrawLine(myPen, 50 + zz1 + i * 25, 70 + zz2, 50 + i * 25 + zz1, 570 + zz2)
        Next
        pg.DrawLine(pen3b, 50 + zz1, 320 + zz2, 550 + zz1, 320 + zz2) '数直線ｘ軸
        pg.DrawLine(pen3b, 50 + zz1 + 250, 70 + zz2, 300 + zz1, 570 + zz2) 'ｙ軸
        pg.DrawString("5", fntg, Brushes.Black, 280 + zz1, 183 + zz2)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + zz1, 433 + zz2)
        pg.DrawString("5", fntg, Brushes.Black, 415 + zz1, 324 + zz2)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + zz1, 324 + zz2)
        pg.DrawString("O", fntg, Brushes.Black, 280 + zz1, 324 + zz2)
        pg.DrawString("x", fntge, Brushes.Black, 553 + zz1, 306 + zz2)
        pg.DrawString("y", fntge, Brushes.Black, 293 + zz1, 45 + zz2) 'y　文字

        ' Attempt counter; after 30 rejected intervals the slope is regenerated.
        kyo = 1
        Do
            If kyo > 30 Then
                Do
                    gbx = rnd.Next(1, 11)
                    gby = rnd.Next(1, 6)
                Loop Until gbx * 4 * gb5 / gby < 100
                If rnd.Next(0, 2) < 1 Then
                    gbx = gbx
                Else
                    gbx = -1 * gbx
                End If
                gb1 = gbx
                gb2 = gby
                kyo = 1
                For i As Integer = 1 To 16
                    If gb1 Mod i = 0 And gb2 Mod i = 0 Then
                        kyo = i
                    End If
                Next
                gb1 = gb1 / kyo
                gb2 = gb2 / kyo
                If gb1 < 0 Then
                    zs = "-"
                Else
                    zs = ""
                End If
                monkotas(11) = "y=" & zs & "#" & Math.Abs(gb1).ToString & "/" & gb2.ToString & "#x"
                If gb2 = 1 And gb1 = 1 Then
                    monkotas(11) = "y=x"
                End If
                If gb2 = 1 And gb1 = -1 Then
                    monkotas(11) = "y=-x"
                End If
                kyo = 1
            End If
            xx(1) = rnd.Next(0, 9)
            If rnd.Next(0, 2) < 1 Then
                xx(1) = -1 * xx(1)
            End If
            xx(2) = xx(1) + rnd.Next(3, 9)
            xx(3) = gbx * xx(1) / gby
            xx(4) = gbx * xx(2) / gby
            kyo = kyo + 1
        Loop Until xx(2) < 9 And xx(3) > -9 And xx(3) < 9 And xx(4) > -9 And xx(4) < 9 And monkotas(11) <> Split(monkotas(9), "(")(0) And monkotas(11) <> Split(monkotas(7), "(")(0) And monkotas(11) <> Split(monkotas(5), "(")(0) And monkotas(11) <> Split(monkotas(3), "(")(0) And monkotas(11) <> Split(monkotas(1), "(")(0)
        xx(5) = 50 + zz1 + (xx(1) + 10) * 25
        xx(6) = 50 + zz1 + (xx(2) + 10) * 25
        xx(7) = 320 + zz2 - xx(1) * gbx / gby * 25
        xx(8) = 320 + zz2 - xx(2) * gbx / gby * 25
        pg.DrawLine(pen2b, xx(5), xx(7), xx(6), xx(8))
        Select Case rnd.Next(0, 2)
            Case 0
                stt(1) = "＜"
                pg.FillEllipse(System.Drawing.Brushes.White, xx(5) - 4, xx(7) - 4, 8, 8)
                pg.DrawArc(pen1b, xx(5) - 4, xx(7) - 4, 8, 8, 0, 360)
                If gbx / gby > 0 Then
                    stt(4) = "＜"
                Else
                    stt(4) = "＞"
                End If
            Case 1
                stt(1) = "≦"
                pg.FillEllipse(System.Drawing.Brushes.Black, xx(5) - 4, xx(7) - 4, 8, 8)
                If gbx / gby > 0 Then
                    stt(4) = "≦"
                Else
                    stt(4) = "≧"
                End If
        End Select
        Select Case rnd.Next(0, 2)
            Case 0
                stt(2) = "＜"
                pg.FillEllipse(System.Drawing.Brushes.White, xx(6) - 4, xx(8) - 4, 8, 8)
                pg.DrawArc(pen1b, xx(6) - 4, xx(8) - 4, 8, 8, 0, 360)
                If gbx / gby > 0 Then
                    stt(5) = "＜"
                Else
                    stt(5) = "＞"
                End If
            Case 1
                stt(2) = "≦"
                pg.FillEllipse(System.Drawing.Brushes.Black, xx(6) - 4, xx(8) - 4, 8, 8)
                If gbx / gby > 0 Then
                    stt(5) = "≦"
                Else
                    stt(5) = "≧"
                End If
        End Select

        stt(3) = "(" & xx(1).ToString & stt(1) & "x" & stt(2) & xx(2).ToString & ")"
        a = gbx * xx(1)
        b = gby
        kyo = 1
        For i As Integer = 1 To 100
            If a Mod i = 0 And b Mod i = 0 Then
                kyo = i
            End If
        Next
        a = a / kyo
        b = b / kyo
        If a > 0 Then
            zs = ""
        Else
            zs = "-"
        End If
        If b = 1 Then
            stt(6) = a.ToString & stt(4) & "y"
        Else
            stt(6) = zs & "#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & stt(4) & "y"
        End If

        a = gbx * xx(2)
        b = gby
        kyo = 1
        For i As Integer = 1 To 100
            If a Mod i = 0 And b Mod i = 0 Then
                kyo = i
            End If
        Next
        a = a / kyo
        b = b / kyo
        If a > 0 Then
            zs = ""
        Else
            zs = "-"
        End If
        If b = 1 Then
            stt(6) = stt(6) & stt(5) & a.ToString
        Else
            stt(6) = stt(6) & stt(5) & zs & "#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
        End If
        monkotas(12) = stt(6)

        ' The interval is added after the duplicate check, matching the Split at "(" that later
        ' problems use.
        monkotas(11) = monkotas(11) & stt(3)
        gc6.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img
        zs2 = "　関数" & monkotas(11) & "のグラフを書き，yの変域を求めなさい。"
        gyou2(0, 0, "６．", 5)
        gyou2(20, 0, zs2, 20)


        myPen.Dispose()
    End Sub
    ''' <summary>
    ''' Closes and reopens Form15, Form34 and Form14.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click

        Form15.Close()
        Form15.Show()
        Form34.Close()
        Form34.Show()
        Form14.Close()
        Form14.Show()

    End Sub
    ''' <summary>
    ''' Shows the answer for the problem numbered by monnum: its label, the image kotacanN at (0,70)
    ''' sized 300x300, and the y-range text monkotas(2N). Those values exist only after the matching
    ''' generator has run.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        g3.FillRectangle(System.Drawing.Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        Select Case monnum
            Case 1
                g3.DrawString("１．", fnt, Brushes.Black, 0, 0)
                g3.DrawImage(kotacan1, 0, 70, 300, 300)
                gyou23(50, 30, monkotas(2), 10)
            Case 2
                g3.DrawString("２．", fnt, Brushes.Black, 0, 0)
                g3.DrawImage(kotacan2, 2, 70, 300, 300)
                gyou23(50, 30, monkotas(4), 10)
            Case 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, 0)
                g3.DrawImage(kotacan3, 0, 70, 300, 300)
                gyou23(50, 30, monkotas(6), 10)
            Case 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, 0)
                g3.DrawImage(kotacan4, 0, 70, 300, 300)
                gyou23(50, 30, monkotas(8), 10)
            Case 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, 0)
                g3.DrawImage(kotacan5, 0, 70, 300, 300)
                gyou23(50, 30, monkotas(10), 10)
            Case 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, 0)
                g3.DrawImage(kotacan6, 0, 70, 300, 300)
                gyou23(50, 30, monkotas(12), 10)
        End Select
        PictureBox3.Image = img3

    End Sub
    ''' <summary>
    ''' Builds a full worksheet in two columns (x=0 and x=675) with rows at pp=15, 665 and 1290.
    ''' Each mon call redraws the img2 grid, so it is copied right after each call, before the next
    ''' call overwrites it. The order mon1..mon6 matters because each compares against earlier
    ''' monkotas entries; afterwards monnum is 6.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim pp As Integer
        Form82.Close()
        Form83.Close()
        ' Clears the whole worksheet area, 1300x1935.
        gc.FillRectangle(System.Drawing.Brushes.White, 0, 0, 1300, 1935)
        gyouc(0, 0, "　それぞれの関数のグラフを書き，yの変域を求めなさい。", 60)
        pp = 15
        mon1()
        gc.DrawImage(img2, 0, 40 + pp, 600, 600)
        gyouc(0, 50 + pp, "１．" & monkotas(1), 20)
        pp = 665
        mon2()
        gc.DrawImage(img2, 0, 40 + pp, 600, 600)
        gyouc(0, 50 + pp, "２．" & monkotas(3), 20)
        pp = 1290
        mon3()
        gc.DrawImage(img2, 0, 40 + pp, 600, 600)
        gyouc(0, 50 + pp, "３．" & monkotas(5), 20)
        Dim posx As Integer
        posx = 675
        pp = 15
        mon4()
        gc.DrawImage(img2, posx, 40 + pp, 600, 600)
        gyouc(posx, 50 + pp, "４．" & monkotas(7), 20)
        pp = 665
        mon5()
        gc.DrawImage(img2, posx, 40 + pp, 600, 600)
        gyouc(posx, 50 + pp, "５．" & monkotas(9), 20)
        pp = 1290
        mon6()
        gc.DrawImage(img2, posx, 40 + pp, 600, 600)
        gyouc(posx, 50 + pp, "６．" & monkotas(11), 20)
        ' Vertical divider between the two columns.
        gc.DrawLine(pen1b, 650, 50, 650, 1935)
        Form82.PictureBox1.Image = canvas
        Form82.Show()
        Form83.Show()
    End Sub

    ''' <summary>
    ''' Closing this form also closes its companion forms.
    ''' </summary>
    Private Sub Form81_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        Form82.Close()
        Form83.Close()
        Form15.Close()
        Form34.Close()
        Form14.Close()

    End Sub

    ''' <summary>
    ''' Copies the question image after confirmation; SetDataObject with True keeps the image on the
    ''' clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim r As DialogResult = MessageBox.Show(
            "クリックボードにコピーしますか？",
            "",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Information)
        ' DialogResult.Yes and vbYes share the value 6, so this comparison holds.
        If r = vbYes Then
            With PictureBox1
                'PictureBoxの内容をコピー
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            'メッセージを出す
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

    ''' <summary>
    ''' Same confirmation and copy for the answer image in PictureBox3.
    ''' </summary>
    Private Sub PictureBox3_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseClick
        Dim r As DialogResult = MessageBox.Show(
            "クリックボードにコピーしますか？",
            "",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Information)
        If r = vbYes Then
            With PictureBox3
                'PictureBoxの内容をコピー
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            'メッセージを出す
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub


End Class
