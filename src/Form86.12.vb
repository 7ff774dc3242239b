' Builds randomized practice problems on inverse proportion y = a/x over a limited x domain, where
' the student graphs the function and states the range of y. mon4 and mon5 follow the same path:
' redraw a blank coordinate plane and an x/y table, pick the constant and the domain, draw the
' answer graph on pg with everything outside the domain erased and with open or filled endpoint
' dots, then build the question and answer strings. They share form-level state: monnum, the
' monkotas slots (7 and 8 for problem 4, 9 and 10 for problem 5), the rnd generator and the
' drawing surfaces. Button5 runs mon5 and Button6 runs mon6.
Partial Public Class Form86
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Generates problem 4. The question goes into monkotas(7), the answer into monkotas(8), and
    ''' the answer graph is kept through gc4. kos(1) to kos(8) hold the domain ends, their y values
    ''' and their pixel positions.
    ''' </summary>
    Sub mon4()
        Dim bx As Integer, by As Integer

        Dim kos(10) As Integer, st As String, x As Integer, mon(6) As String, k As Integer, kk As Integer
        Dim kei As Integer, ch2 As String
        ' monnum records which problem was generated last, for the rest of the form.
        monnum = 4
        bx = 25
        by = 28

        ' Dotted pen for the grid lines, disposed at the end of the method.
        Dim d1l As New Pen(Color.Black, 1)
        d1l.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' 21 lines in each direction, 25 px apart, make a 20 by 20 unit grid. With bx=25 and by=28
        ' the origin is at pixel (325, 348).
        For j As Integer = 0 To 20 Step 1
            g2.DrawLine(d1l, 50 + bx, 70 + j * 25 + by, 550 + bx, 70 + j * 25 + by)
            g2.DrawLine(d1l, 50 + bx + j * 25, 70 + by, 50 + j * 25 + bx, 570 + by)
        Next
        ' 座標軸の描画
        g2.DrawLine(pen3b, 50 + bx, 320 + by, 550 + bx, 320 + by)
        g2.DrawLine(pen3b, 50 + bx + 250, 70 + by, 300 + bx, 570 + by)
        ' Tick labels sit 5 units (125 px) from the origin on each axis.
        g2.DrawString("5", fntg, Brushes.Black, 280 + bx, 183 + by)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + bx, 433 + by)
        g2.DrawString("5", fntg, Brushes.Black, 415 + bx, 324 + by)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + bx, 324 + by)
        g2.DrawString("O", fntg, Brushes.Black, 280 + bx, 324 + by)
        g2.DrawString("x", fntge, Brushes.Black, 553 + bx, 306 + by)
        g2.DrawString("y", fntge, Brushes.Black, 293 + bx, 45 + by)
        g.DrawImage(img2, -20, -10, 600, 600)

        ' Table frame: row borders at y 1, 40 and 100, and a column border at x 54 that separates
        ' the x/y labels from the values.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        '横線

        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        '縦線
        g4.DrawLine(pen2b, 54, 0, 54, 100)

        Dim chy As Integer
        chy = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - chy)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - chy)
        chy = 6

        Dim kx As Integer
        ' kx is 1 or 2, so the table's x row reads -4 to 4, or -8 to 8 in steps of 2.
        kx = rnd.Next(1, 3)
        For j As Integer = 0 To 8 Step 1
            If j <= 3 Then
                g4.DrawString(((j - 4) * kx).ToString, fnt, Brushes.Black, 65 + 60 * j, chy)
            Else
                g4.DrawString(((j - 4) * kx).ToString, fnt, Brushes.Black, 65 + 60 * j + 8, chy)
            End If
        Next
        ' rnd.Next(0, 11) returns 0 to 10, so the constant becomes 1 through 10 or 12, never 11.
        ' Its sign is then chosen with even odds.
        Select Case rnd.Next(0, 11)
            Case 0
                kei = 1
            Case 1
                kei = 2
            Case 2
                kei = 3
            Case 3
                kei = 4
            Case 4
                kei = 5
            Case 5
                kei = 6
            Case 6
                kei = 7
            Case 7
                kei = 8
            Case 8
                kei = 9
            Case 9
                kei = 10
            Case 10
                kei = 12
        End Select
        If rnd.Next(0, 2) < 1 Then
            kei = kei
        Else
            kei = -1 * kei
        End If
        If kei < 0 Then
            ch2 = "-"
        Else
            ch2 = ""
        End If
        ' Function text: kei=-6 gives "y=-#6/x#", with the fraction part between # marks. The
        ' domain is appended later, at the end of the method.
        monkotas(7) = "y=" & ch2 & "#" & Math.Abs(kei).ToString & "/x#"

        ' New offsets for the answer graph on pg. The pixel x is 5 + (x+10)*25 and the pixel y is
        ' 285 - y*25, which puts the origin at (255, 285).
        bx = -45
        by = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Do
            ' kos(1) is 1 to 5 and kos(2) is 3 to 9, redrawn until they are at least 3 apart, for
            ' example 2 and 6.
            Do
                kos(1) = rnd.Next(1, 6)
                kos(2) = rnd.Next(3, 10)
            Loop While kos(2) - kos(1) < 3
            ' Half the time the domain moves to negative x. Negating gives -2 and -6, and the swap
            ' through kos(3) restores kos(1) < kos(2), giving -6 to -2.
            If rnd.Next(0, 2) < 1 Then
                kos(1) = -1 * kos(1)
                kos(2) = -1 * kos(2)
                kos(3) = kos(1)
                kos(1) = kos(2)
                kos(2) = kos(3)
            End If
            ' Storing the Double quotient in an Integer rounds it. The outer loop repeats until
            ' both end values lie strictly between -10 and 10, which keeps the endpoints on the
            ' grid. For example, kei=12 with kos(1)=1 gives 12 and is rejected.
            kos(3) = kei / kos(1)
            kos(4) = kei / kos(2)
        Loop Until kos(3) > -10 And kos(3) < 10 And kos(4) > -10 And kos(4) < 10

        ' Pixel positions of the endpoints. For kei=6 on 2 to 6: kos(5)=5+12*25=305, kos(6)=405,
        ' kos(7)=285-3*25=210, kos(8)=285-25=260. The y uses Double division before rounding, so
        ' fractional y values fall between grid lines.
        kos(5) = 50 + bx + (kos(1) + 10) * 25
        kos(6) = 50 + bx + (kos(2) + 10) * 25
        kos(7) = 320 + by - kei / kos(1) * 25
        kos(8) = 320 + by - kei / kos(2) * 25

        ' The two white rectangles drawn after graphwrite erase everything left of kos(5) and
        ' right of kos(6) on pg. This leaves only the domain part, so the grid and axes must be
        ' drawn again next.
        Call graphwrite(bx, by, kei)
        pg.FillRectangle(Brushes.White, 0, 0, kos(5), 600)
        pg.FillRectangle(Brushes.White, kos(6), 0, 600, 600)
        For j As Integer = 0 To 20 Step 1
            pg.DrawLine(d1l, 50 + bx, 70 + j * 25 + by, 550 + bx, 70 + j * 25 + by)
            pg.DrawLine(d1l, 50 + bx + j * 25, 70 + by, 50 + j * 25 + bx, 570 + by)
        Next
        ' 座標軸の描画
        pg.DrawLine(pen3b, 50 + bx, 320 + by, 550 + bx, 320 + by)
        pg.DrawLine(pen3b, 50 + bx + 250, 70 + by, 300 + bx, 570 + by)
        pg.DrawString("5", fntg, Brushes.Black, 280 + bx, 183 + by)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + bx, 433 + by)
        pg.DrawString("5", fntg, Brushes.Black, 415 + bx, 324 + by)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + bx, 324 + by)
        pg.DrawString("O", fntg, Brushes.Black, 280 + bx, 324 + by)
        pg.DrawString("x", fntge, Brushes.Black, 553 + bx, 306 + by)
        pg.DrawString("y", fntge, Brushes.Black, 293 + bx, 45 + by)

        ' Left endpoint: strict "＜" draws an open circle (a white fill, then an outline), and "≦"
        ' draws a filled dot. For kei>0 the curve falls on each branch, so the left end gives the
        ' upper y bound and the y sign flips to "＞" or "≧". For kei<0 the curve rises and the
        ' direction stays.
        Select Case rnd.Next(0, 2)
            Case 0
                mon(1) = "＜"
                pg.FillEllipse(Brushes.White, kos(5) - 4, kos(7) - 4, 8, 8)
                pg.DrawArc(pen1b, kos(5) - 4, kos(7) - 4, 8, 8, 0, 360)
                If kei < 0 Then
                    mon(4) = "＜"
                Else
                    mon(4) = "＞"
                End If
            Case 1
                mon(1) = "≦"
                pg.FillEllipse(Brushes.Black, kos(5) - 4, kos(7) - 4, 8, 8)
                If kei < 0 Then
                    mon(4) = "≦"
                Else
                    mon(4) = "≧"
                End If
        End Select
        ' The right endpoint gets the same choice, made independently of the left one.
        Select Case rnd.Next(0, 2)
            Case 0
                mon(2) = "＜"
                pg.FillEllipse(Brushes.White, kos(6) - 4, kos(8) - 4, 8, 8)
                pg.DrawArc(pen1b, kos(6) - 4, kos(8) - 4, 8, 8, 0, 360)
                If kei < 0 Then
                    mon(5) = "＜"
                Else
                    mon(5) = "＞"
                End If
            Case 1
                mon(2) = "≦"
                pg.FillEllipse(Brushes.Black, kos(6) - 4, kos(8) - 4, 8, 8)
                If kei < 0 Then
                    mon(5) = "≦"
                Else
                    mon(5) = "≧"
                End If
        End Select

        ' Domain text, for example "(2≦x＜6)".
        mon(3) = "(" & kos(1).ToString & mon(1) & "x" & mon(2) & kos(2).ToString & ")"

        ' Writes y at the left end as the fraction kei/kos(1) in lowest terms. A negative
        ' denominator is moved to the numerator so the denominator is always positive.
        k = kei
        kk = kos(1)
        If kk < 0 Then
            k = -1 * k
            kk = -1 * kk
        End If
        x = 1
        ' Brute-force gcd: the largest i up to 100 that divides both numbers, which is ample since
        ' |kei| ≤ 12. Mod still gives 0 for a negative k. Example: kei=-6, kos(1)=-4 gives k=6,
        ' kk=4, x=2, so 3/2.
        For i As Integer = 1 To 100 Step 1
            If k Mod i = 0 And kk Mod i = 0 Then x = i
        Next
        k = k / x
        kk = kk / x
        If k > 0 Then
            ch2 = ""
        Else
            ch2 = "-"
        End If
        ' A denominator of 1 prints the integer with its own sign. Otherwise the sign goes in
        ' front of the #…# fraction.
        If kk = 1 Then
            mon(6) = k.ToString & mon(4) & "y"
        Else
            mon(6) = ch2 & "#" & Math.Abs(k).ToString & "/" & kk.ToString & "#" & mon(4) & "y"
        End If

        ' The right end, y=kei/kos(2), is reduced the same way and appended after mon(5). With
        ' kei=6 and domain "(2≦x＜6)", the full answer is "3≧y＞1".
        k = kei
        kk = kos(2)
        If kk < 0 Then
            k = -1 * k
            kk = -1 * kk
        End If
        x = 1
        For i As Integer = 1 To 100 Step 1
            If k Mod i = 0 And kk Mod i = 0 Then x = i
        Next
        k = k / x
        kk = kk / x
        If k > 0 Then
            ch2 = ""
        Else
            ch2 = "-"
        End If
        If kk = 1 Then
            mon(6) = mon(6) & mon(5) & k.ToString
        Else
            mon(6) = mon(6) & mon(5) & ch2 & "#" & Math.Abs(k).ToString & "/" & kk.ToString & "#"
        End If
        ' The answer goes into monkotas(8), and the function text in monkotas(7) gets its domain.
        monkotas(8) = mon(6)
        monkotas(7) = monkotas(7) & mon(3)


        ' Copies the finished answer graph from pic through gc4, the surface for problem 4.
        gc4.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img

        ' The question reads: "Draw the graph of the function … and find the range of y." It is
        ' written through gyou2 after the problem number.
        st = "　関数" & monkotas(7) & "のグラフを書き，yの変域を求めなさい。"
        Call gyou2(0, 0, "４．", 5)
        Call gyou2(20, 0, st, 20)
        d1l.Dispose()
    End Sub
    ''' <summary>
    ''' Button5 generates problem 5.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Call mon5()
    End Sub
    ''' <summary>
    ''' Same generator as mon4, for problem 5. The question goes into monkotas(9), the answer into
    ''' monkotas(10), and the graph is kept through gc5.
    ''' </summary>
    Sub mon5()
        Dim bx As Integer, by As Integer

        Dim kos(10) As Integer, st As String, x As Integer, mon(6) As String, k As Integer, kk As Integer
        Dim kei As Integer, ch2 As String
        monnum = 5
        bx = 25
        by = 28

        Dim d1l As New Pen(Color.Black, 1)
        d1l.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For j As Integer = 0 To 20 Step 1
            g2.DrawLine(d1l, 50 + bx, 70 + j * 25 + by, 550 + bx, 70 + j * 25 + by)
            g2.DrawLine(d1l, 50 + bx + j * 25, 70 + by, 50 + j * 25 + bx, 570 + by)
        Next
        ' 座標軸の描画
        g2.DrawLine(pen3b, 50 + bx, 320 + by, 550 + bx, 320 + by)
        g2.DrawLine(pen3b, 50 + bx + 250, 70 + by, 300 + bx, 570 + by)
        g2.DrawString("5", fntg, Brushes.Black, 280 + bx, 183 + by)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + bx, 433 + by)
        g2.DrawString("5", fntg, Brushes.Black, 415 + bx, 324 + by)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + bx, 324 + by)
        g2.DrawString("O", fntg, Brushes.Black, 280 + bx, 324 + by)
        g2.DrawString("x", fntge, Brushes.Black, 553 + bx, 306 + by)
        g2.DrawString("y", fntge, Brushes.Black, 293 + bx, 45 + by)
        g.DrawImage(img2, -20, -10, 600, 600)

        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        '横線

        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        '縦線
        g4.DrawLine(pen2b, 54, 0, 54, 100)

        Dim chy As Integer
        chy = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - chy)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - chy)
        chy = 6

        Dim kx As Integer
        ' As in mon4, kx sets the step of the table's x row, 1 or 2.
        kx = rnd.Next(1, 3)
        For j As Integer = 0 To 8 Step 1
            If j <= 3 Then
                g4.DrawString(((j - 4) * kx).ToString, fnt, Brushes.Black, 65 + 60 * j, chy)
            Else
                g4.DrawString(((j - 4) * kx).ToString, fnt, Brushes.Black, 65 + 60 * j + 8, chy)
            End If
        Next

        ' Same constant range: 1 to 10 or 12, with a random sign afterwards.
        Select Case rnd.Next(0, 11)
            Case 0
                kei = 1
            Case 1
                kei = 2
            Case 2
                kei = 3
            Case 3
                kei = 4
            Case 4
                kei = 5
            Case 5
                kei = 6
            Case 6
                kei = 7
            Case 7
                kei = 8
            Case 8
                kei = 9
            Case 9
                kei = 10
            Case 10
                kei = 12
        End Select

        If rnd.Next(0, 2) < 1 Then
            kei = kei
        Else
            kei = -1 * kei
        End If
        If kei < 0 Then
            ch2 = "-"
        Else
            ch2 = ""
        End If
        monkotas(9) = "y=" & ch2 & "#" & Math.Abs(kei).ToString & "/x#"

        bx = -45
        by = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' Same domain rules: ends at least 3 apart, on one side of zero, and both end values
        ' strictly between -10 and 10.
        Do
            Do
                kos(1) = rnd.Next(1, 6)
                kos(2) = rnd.Next(3, 10)
            Loop While kos(2) - kos(1) < 3
            If rnd.Next(0, 2) < 1 Then
                kos(1) = -1 * kos(1)
                kos(2) = -1 * kos(2)
                kos(3) = kos(1)
                kos(1) = kos(2)
                kos(2) = kos(3)
            End If
            kos(3) = kei / kos(1)
            kos(4) = kei / kos(2)
        Loop Until kos(3) > -10 And kos(3) < 10 And kos(4) > -10 And kos(4) < 10

        ' Same mapping: pixel x is 5 + (x+10)*25 and pixel y is 285 - y*25.
        kos(5) = 50 + bx + (kos(1) + 10) * 25
        kos(6) = 50 + bx + (kos(2) + 10) * 25
        kos(7) = 320 + by - kei / kos(1) * 25
        kos(8) = 320 + by - kei / kos(2) * 25

        ' As in mon4, the parts of the curve outside the domain are whited out and the grid and
        ' axes are drawn again.
        Call graphwrite(bx, by, kei)
        pg.FillRectangle(Brushes.White, 0, 0, kos(5), 600)
        pg.FillRectangle(Brushes.White, kos(6), 0, 600, 600)
        For j As Integer = 0 To 20 Step 1
            pg.DrawLine(d1l, 50 + bx, 70 + j * 25 + by, 550 + bx, 70 + j * 25 + by)
            pg.DrawLine(d1l, 50 + bx + j * 25, 70 + by, 50 + j * 25 + bx, 570 + by)
        Next
        ' 座標軸の描画
        pg.DrawLine(pen3b, 50 + bx, 320 + by, 550 + bx, 320 + by)
        pg.DrawLine(pen3b, 50 + bx + 250, 70 + by, 300 + bx, 570 + by)
        pg.DrawString("5", fntg, Brushes.Black, 280 + bx, 183 + by)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + bx, 433 + by)
        pg.DrawString("5", fntg, Brushes.Black, 415 + bx, 324 + by)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + bx, 324 + by)
        pg.DrawString("O", fntg, Brushes.Black, 280 + bx, 324 + by)
        pg.DrawString("x", fntge, Brushes.Black, 553 + bx, 306 + by)
        pg.DrawString("y", fntge, Brushes.Black, 293 + bx, 45 + by)

        ' Open or filled endpoint dots, with the y inequality flipped when kei>0 because the curve
        ' falls there.
        Select Case rnd.Next(0, 2)
            Case 0
                mon(1) = "＜"
                pg.FillEllipse(Brushes.White, kos(5) - 4, kos(7) - 4, 8, 8)
                pg.DrawArc(pen1b, kos(5) - 4, kos(7) - 4, 8, 8, 0, 360)
                If kei < 0 Then
                    mon(4) = "＜"
                Else
                    mon(4) = "＞"
                End If
            Case 1
                mon(1) = "≦"
                pg.FillEllipse(Brushes.Black, kos(5) - 4, kos(7) - 4, 8, 8)
                If kei < 0 Then
                    mon(4) = "≦"
                Else
                    mon(4) = "≧"
                End If
        End Select
        Select Case rnd.Next(0, 2)
            Case 0
                mon(2) = "＜"
                pg.FillEllipse(Brushes.White, kos(6) - 4, kos(8) - 4, 8, 8)
                pg.DrawArc(pen1b, kos(6) - 4, kos(8) - 4, 8, 8, 0, 360)
                If kei < 0 Then
                    mon(5) = "＜"
                Else
                    mon(5) = "＞"
                End If
            Case 1
                mon(2) = "≦"
                pg.FillEllipse(Brushes.Black, kos(6) - 4, kos(8) - 4, 8, 8)
                If kei < 0 Then
                    mon(5) = "≦"
                Else
                    mon(5) = "≧"
                End If
        End Select

        mon(3) = "(" & kos(1).ToString & mon(1) & "x" & mon(2) & kos(2).ToString & ")"

        ' Reduces kei/kos(1) and then kei/kos(2) with the same brute-force gcd as in mon4.
        k = kei
        kk = kos(1)
        If kk < 0 Then
            k = -1 * k
            kk = -1 * kk
        End If
        x = 1
        For i As Integer = 1 To 100 Step 1
            If k Mod i = 0 And kk Mod i = 0 Then x = i
        Next
        k = k / x
        kk = kk / x
        If k > 0 Then
            ch2 = ""
        Else
            ch2 = "-"
        End If
        If kk = 1 Then
            mon(6) = k.ToString & mon(4) & "y"
        Else
            mon(6) = ch2 & "#" & Math.Abs(k).ToString & "/" & kk.ToString & "#" & mon(4) & "y"
        End If


        k = kei
        kk = kos(2)
        If kk < 0 Then
            k = -1 * k
            kk = -1 * kk
        End If
        x = 1
        For i As Integer = 1 To 100 Step 1
            If k Mod i = 0 And kk Mod i = 0 Then x = i
        Next
        k = k / x
        kk = kk / x
        If k > 0 Then
            ch2 = ""
        Else
            ch2 = "-"
        End If
        If kk = 1 Then
            mon(6) = mon(6) & mon(5) & k.ToString
        Else
            mon(6) = mon(6) & mon(5) & ch2 & "#" & Math.Abs(k).ToString & "/" & kk.ToString & "#"
        End If
        ' The answer goes into monkotas(10), and the domain is appended to the function text in
        ' monkotas(9).
        monkotas(10) = mon(6)
        monkotas(9) = monkotas(9) & mon(3)

        ' Copies the answer graph through gc5, the surface for problem 5.
        gc5.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img

        st = "　関数" & monkotas(9) & "のグラフを書き，yの変域を求めなさい。"
        Call gyou2(0, 0, "５．", 5)
        Call gyou2(20, 0, st, 20)
        d1l.Dispose()
    End Sub

    ''' <summary>
    ''' Button6 generates problem 6 through mon6.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Call mon6()
    End Sub
End Class
