' Generates problems 3 and 4 of a worksheet on proportional functions with a restricted domain.
' Each method draws a blank grid and an x/y table for the student. It then picks a slope a/b in
' lowest terms and an x interval whose ends stay inside the grid, plots the answer segment with
' open or filled endpoint dots on a second, shifted grid, and composes the y-range answer text.
' State passes through the shared monkotas array: mon3 leaves its question at index 5 and its
' answer at index 6, mon4 at 7 and 8. Each rejects a function whose equation matches one stored at
' a lower odd index.
Partial Public Class Form81
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Works in a fixed order: student grid and table first, then slope, then domain, then the
    ''' plotted answer. The answer text is built before the domain is appended to monkotas(5), so
    ''' monkotas(5) ends up holding the equation followed by its domain.
    ''' </summary>
    Sub mon3()
        Dim t11, t12 As Integer
        ' kazu(1) and kazu(2) hold the x endpoints, kazu(3) and kazu(4) their y values rounded to
        ' Integer for the bounds test, and kazu(5) to kazu(8) the pixel positions of the
        ' endpoints.
        Dim kazu(10) As Integer
        Dim i3 As Integer

        Dim sinfugo As String
        Dim kautnum As Integer
        Dim boz, bomo As Integer
        Dim bomoo As Integer
        Dim kauthantei As Integer
        Dim hennkoak As Integer
        ' sin(1) and sin(2) are the x-side inequality signs, sin(4) and sin(5) the matching y-side
        ' signs, sin(3) the domain text and sin(6) the y-range answer.
        Dim sin(6) As String
        monnum = 3
        t11 = 25 '数字の位置。
        t12 = 28
        Dim pn As New Pen(Color.Black, 1)
        pn.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' 21 dotted lines each way, 25 px apart, give a 20 by 20 grid; with t11 = 25 and t12 = 28
        ' it spans x 75..575 and y 98..598, so one unit is 25 px and each axis runs from -10 to
        ' 10.
        For n As Integer = 0 To 20
            g2.DrawLine(pn, 50 + t11, 70 + n * 25 + t12, 550 + t11, 70 + n * 25 + t12)
            g2.DrawLine(pn, 50 + t11 + n * 25, 70 + t12, 50 + n * 25 + t11, 570 + t12)
        Next
        ' The solid axes cross at the grid centre, 250 px (10 units) from each edge.
        g2.DrawLine(pen3b, 50 + t11, 320 + t12, 550 + t11, 320 + t12)
        g2.DrawLine(pen3b, 50 + t11 + 250, 70 + t12, 300 + t11, 570 + t12)

        g2.DrawString("5", fntg, Brushes.Black, 280 + t11, 183 + t12)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + t11, 433 + t12)
        g2.DrawString("5", fntg, Brushes.Black, 415 + t11, 324 + t12)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + t11, 324 + t12)
        g2.DrawString("O", fntg, Brushes.Black, 280 + t11, 324 + t12)
        g2.DrawString("x", fntge, Brushes.Black, 553 + t11, 306 + t12)
        g2.DrawString("y", fntge, Brushes.Black, 293 + t11, 45 + t12)

        g.DrawImage(img2, -20, -10, 600, 600)

        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 0 + 40, 585, 0 + 40)
        g4.DrawLine(pen2b, 25, 0 + 100, 585, 0 + 100)
        g4.DrawLine(pen2b, 54, 0, 54, 0 + 100)
        Dim oo As Integer
        oo = 1
        g4.DrawString("x", fntcc, Brushes.Black, 25 + 3, 0 - oo)
        g4.DrawString("y", fntcc, Brushes.Black, 25 + 3, 0 + 25 + 25 - oo)
        oo = 6
        Dim coun As Integer
        ' coun is 1 or 2 and sets the step of the table's x row: n = 0..8 gives -4..4 or -8..8.
        coun = rnd.Next(1, 3)
        For n As Integer = 0 To 8
            ' Labels from n = 4 on are 0 or positive, so they carry no minus sign and are nudged 8
            ' px right.
            If n <= 3 Then
                g4.DrawString((n - 4) * coun, fnt, Brushes.Black, 65 + 60 * n, oo)
            Else
                g4.DrawString((n - 4) * coun, fnt, Brushes.Black, 65 + 60 * n + 8, oo)
            End If
        Next
        ' Numerator 1..10 and denominator 1..5; the condition keeps the table's largest |y|, at x
        ' = 4*coun, below 100, e.g. numerator 10, denominator 1 and coun 2 give 80.
        Do
            boz = rnd.Next(1, 11) '整数。
            bomo = rnd.Next(1, 6) '分母。
        Loop Until boz * 4 * coun / bomo < 100
        If rnd.Next(0, 2) < 1 Then boz = boz Else boz = -1 * boz '＋か－か。
        kauthantei = boz
        bomoo = bomo
        kautnum = 1
        ' Keeps the largest n dividing both, which is their greatest common divisor since bomo is
        ' at most 5; VB's Mod gives 0 for negative multiples too, so -6 and 4 reduce by 2 to -3
        ' and 2.
        For n As Integer = 1 To 16
            If kauthantei Mod n = 0 And bomoo Mod n = 0 Then kautnum = n
        Next
        ' Both values are divisible by kautnum, so the Double quotient assigned back to Integer is
        ' exact.
        kauthantei = kauthantei / kautnum
        bomoo = bomoo / kautnum
        If kauthantei >= 0 Then sinfugo = ("") Else sinfugo = ("-")
        ' The fraction is wrapped in # marks, e.g. -3/2 gives "y=-#3/2#x"; only slopes 1 and -1
        ' get the plain forms below, so 3/1 stays "y=#3/1#x".
        monkotas(5) = ("y=" + sinfugo + ("#") + Math.Abs(kauthantei).ToString + ("/") + bomoo.ToString + ("#x"))
        If bomoo = 1 And kauthantei = 1 Then
            monkotas(5) = "y=x"
        End If
        If bomoo = 1 And kauthantei = -1 Then
            monkotas(5) = "y=-x"
        End If
        ' The answer grid is shifted so its centre sits at (255, 285) instead of (325, 348); the
        ' pixel formulas below depend on these offsets.
        t11 = -45 '数字の位置。
        t12 = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For n As Integer = 0 To 20
            pg.DrawLine(pn, 50 + t11, 70 + n * 25 + t12, 550 + t11, 70 + n * 25 + t12)
            pg.DrawLine(pn, 50 + t11 + n * 25, 70 + t12, 50 + n * 25 + t11, 570 + t12)
        Next
        pg.DrawLine(pen3b, 50 + t11, 320 + t12, 550 + t11, 320 + t12)
        pg.DrawLine(pen3b, 50 + t11 + 250, 70 + t12, 300 + t11, 570 + t12)

        pg.DrawString("5", fntg, Brushes.Black, 280 + t11, 183 + t12)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + t11, 433 + t12)
        pg.DrawString("5", fntg, Brushes.Black, 415 + t11, 324 + t12)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + t11, 324 + t12)
        pg.DrawString("O", fntg, Brushes.Black, 280 + t11, 324 + t12)
        pg.DrawString("x", fntge, Brushes.Black, 553 + t11, 306 + t12)
        pg.DrawString("y", fntge, Brushes.Black, 293 + t11, 45 + t12)

        ' i3 counts domain attempts for the current slope; after 30 failures a fresh slope is
        ' drawn and the count restarts, which is also the only way out when the slope's equation
        ' matches an earlier problem, since that test doesn't depend on the domain.
        i3 = 1
        ' Repeats until x2 < 9, both endpoint y values lie strictly between -9 and 9, and the
        ' equation differs from the text before "(" in monkotas(1) and monkotas(3), that is, from
        ' those problems' functions without their domains.
        Do
            If i3 > 30 Then
                Do
                    boz = rnd.Next(1, 11) '整数。
                    bomo = rnd.Next(1, 6) '分母。
                Loop Until boz * 4 * coun / bomo < 100
                If rnd.Next(0, 2) < 1 Then boz = boz Else boz = -1 * boz '＋か－か。
                kauthantei = boz
                bomoo = bomo
                kautnum = 1
                For n As Integer = 1 To 16
                    If kauthantei Mod n = 0 And bomoo Mod n = 0 Then kautnum = n
                Next
                kauthantei = kauthantei / kautnum
                bomoo = bomoo / kautnum
                If kauthantei >= 0 Then sinfugo = ("") Else sinfugo = ("-")
                monkotas(5) = ("y=" + sinfugo + ("#") + Math.Abs(kauthantei).ToString + ("/") + bomoo.ToString + ("#x"))
                If bomoo = 1 And kauthantei = 1 Then
                    monkotas(5) = "y=x"
                End If
                If bomoo = 1 And kauthantei = -1 Then
                    monkotas(5) = "y=-x"
                End If
                i3 = 1
            End If
            ' x1 is -8..8 and x2 lies 3 to 8 units to its right.
            kazu(1) = rnd.Next(0, 9) 'X軸座標
            If rnd.Next(0, 2) < 1 Then kazu(1) = -1 * kazu(1) '＋か－か。
            kazu(2) = kazu(1) + rnd.Next(3, 9)
            ' Integer assignment rounds .5 to the nearest even value (6*3/4 = 4.5 becomes 4);
            ' these serve only the bounds test, so the drawn line is unaffected.
            kazu(3) = boz * kazu(1) / bomo 'y軸座標
            kazu(4) = boz * kazu(2) / bomo
            i3 = i3 + 1

        Loop Until kazu(2) < 9 And kazu(3) > -9 And kazu(3) < 9 And kazu(4) > -9 And kazu(4) < 9 And monkotas(5) <> Split(monkotas(3), "(")(0) And monkotas(5) <> Split(monkotas(1), "(")(0)
        ' Pixel x = left edge 5 + (x + 10) * 25; for x = -2 that is 5 + 200 = 205.
        kazu(5) = 50 + t11 + (kazu(1) + 10) * 25
        kazu(6) = 50 + t11 + (kazu(2) + 10) * 25
        ' Pixel y is measured downward from the axis at 285 and uses floating division so
        ' fractional y values land exactly: x = -2 with slope 6/4 gives 285 + 75 = 360.
        kazu(7) = 320 + t12 - kazu(1) * boz / bomo * 25
        kazu(8) = 320 + t12 - kazu(2) * boz / bomo * 25

        pg.DrawLine(pen2b, kazu(5), kazu(7), kazu(6), kazu(8))

        ' Each endpoint independently becomes strict (outlined white dot) or inclusive (filled
        ' dot); a negative slope reverses the y-side sign because y then falls as x rises, making
        ' the y value at x1 the larger bound.
        Select Case rnd.Next(0, 2)
            Case 0
                sin(1) = "＜"
                pg.FillEllipse(Brushes.White, kazu(5) - 4, kazu(7) - 4, 8, 8)
                pg.DrawArc(pen1b, kazu(5) - 4, kazu(7) - 4, 8, 8, 0, 360)
                If boz / bomo > 0 Then
                    sin(4) = "＜"
                Else
                    sin(4) = "＞"
                End If
            Case 1
                sin(1) = "≦"
                pg.FillEllipse(Brushes.Black, kazu(5) - 4, kazu(7) - 4, 8, 8)
                If boz / bomo > 0 Then
                    sin(4) = "≦"
                Else
                    sin(4) = "≧"
                End If
            Case Else
        End Select
        Select Case rnd.Next(0, 2)
            Case 0
                sin(2) = "＜"
                pg.FillEllipse(Brushes.White, kazu(6) - 4, kazu(8) - 4, 8, 8)
                pg.DrawArc(pen1b, kazu(6) - 4, kazu(8) - 4, 8, 8, 0, 360)
                If boz / bomo > 0 Then
                    sin(5) = "＜"
                Else
                    sin(5) = "＞"
                End If
            Case 1
                sin(2) = "≦"
                pg.FillEllipse(Brushes.Black, kazu(6) - 4, kazu(8) - 4, 8, 8)
                If boz / bomo > 0 Then
                    sin(5) = "≦"
                Else
                    sin(5) = "≧"
                End If
            Case Else
        End Select
        ' Domain text such as "(-2＜x≦3)".
        sin(3) = "(" + kazu(1).ToString + sin(1) + "x" + sin(2) + kazu(2).ToString + ")"

        ' Reduces slope times x1 with the same divisor search. A zero product is divisible by
        ' every n, so kautnum becomes bomo and the integer branch prints "0"; the sign prefix
        ' matters only in the fraction branch, where Math.Abs strips the number's own sign.
        hennkoak = boz * kazu(1)
        bomoo = bomo
        kautnum = 1
        For n As Integer = 1 To 100
            If hennkoak Mod n = 0 And bomoo Mod n = 0 Then kautnum = n
        Next
        hennkoak = hennkoak / kautnum
        bomoo = bomoo / kautnum
        If hennkoak > 0 Then sinfugo = ("") Else sinfugo = ("-")
        ' For slope -6/4 and x1 = -2, 12/4 reduces to 3/1 and gives "3≧y" when that end is
        ' inclusive.
        If bomoo = 1 Then
            sin(6) = (hennkoak.ToString + sin(4) + ("y"))
        Else
            sin(6) = (sinfugo + ("#") + Math.Abs(hennkoak).ToString + ("/") + bomoo.ToString + ("#") + sin(4) + ("y"))
        End If

        ' Same reduction for the x2 end, appended after sin(5): with x2 = 3, -18/4 becomes -9/2,
        ' so the answer reads "3≧y≧-#9/2#".
        hennkoak = boz * kazu(2)
        bomoo = bomo
        kautnum = 1
        For n As Integer = 1 To 100
            If hennkoak Mod n = 0 And bomoo Mod n = 0 Then kautnum = n
        Next
        hennkoak = hennkoak / kautnum
        bomoo = bomoo / kautnum
        If hennkoak > 0 Then sinfugo = ("") Else sinfugo = ("-")
        If bomoo = 1 Then
            sin(6) = sin(6) + sin(5) + hennkoak.ToString
        Else
            sin(6) = sin(6) + sin(5) + (sinfugo + ("#") + Math.Abs(hennkoak).ToString + ("/") + bomoo.ToString + ("#"))
        End If

        pn.Dispose()
        ' The domain goes after the equation so that later Split(..., "(")(0) calls recover the
        ' bare function.
        monkotas(6) = sin(6)
        monkotas(5) = monkotas(5) + sin(3)

        gc3.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img
        Dim aa As String
        ' Question text: "Draw the graph of the function ... and find the range of y."
        aa = ("　関数" + monkotas(5) + "のグラフを書き，yの変域を求めなさい。")
        gyou2(0, 0, "３．", 5)
        gyou2(20, 0, aa, 20)
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
    ''' <summary>
    ''' Follows mon3 step for step but writes the question to monkotas(7) and the answer to
    ''' monkotas(8), passes pic to gc4, and rejects equations matching monkotas(5), (3) and (1).
    ''' </summary>
    Sub mon4()
        Dim t11, t12 As Integer
        Dim kazu(10) As Integer
        Dim i3 As Integer

        Dim sinfugo As String
        Dim kautnum As Integer
        Dim boz, bomo As Integer
        Dim bomoo As Integer
        Dim kauthantei As Integer
        Dim hennkoak As Integer
        Dim sin(6) As String
        monnum = 4
        t11 = 25 '数字の位置。
        t12 = 28
        Dim pn As New Pen(Color.Black, 1)
        pn.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For n As Integer = 0 To 20
            g2.DrawLine(pn, 50 + t11, 70 + n * 25 + t12, 550 + t11, 70 + n * 25 + t12)
            g2.DrawLine(pn, 50 + t11 + n * 25, 70 + t12, 50 + n * 25 + t11, 570 + t12)
        Next
        g2.DrawLine(pen3b, 50 + t11, 320 + t12, 550 + t11, 320 + t12)
        g2.DrawLine(pen3b, 50 + t11 + 250, 70 + t12, 300 + t11, 570 + t12)

        g2.DrawString("5", fntg, Brushes.Black, 280 + t11, 183 + t12)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + t11, 433 + t12)
        g2.DrawString("5", fntg, Brushes.Black, 415 + t11, 324 + t12)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + t11, 324 + t12)
        g2.DrawString("O", fntg, Brushes.Black, 280 + t11, 324 + t12)
        g2.DrawString("x", fntge, Brushes.Black, 553 + t11, 306 + t12)
        g2.DrawString("y", fntge, Brushes.Black, 293 + t11, 45 + t12)

        g.DrawImage(img2, -20, -10, 600, 600)

        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 0 + 40, 585, 0 + 40)
        g4.DrawLine(pen2b, 25, 0 + 100, 585, 0 + 100)
        g4.DrawLine(pen2b, 54, 0, 54, 0 + 100)
        Dim oo As Integer
        oo = 1
        g4.DrawString("x", fntcc, Brushes.Black, 25 + 3, 0 - oo)
        g4.DrawString("y", fntcc, Brushes.Black, 25 + 3, 0 + 25 + 25 - oo)
        oo = 6
        Dim coun As Integer
        ' coun is drawn anew here, so problems 3 and 4 can use different table steps.
        coun = rnd.Next(1, 3)
        For n As Integer = 0 To 8
            If n <= 3 Then
                g4.DrawString((n - 4) * coun, fnt, Brushes.Black, 65 + 60 * n, oo)
            Else
                g4.DrawString((n - 4) * coun, fnt, Brushes.Black, 65 + 60 * n + 8, oo)
            End If
        Next
        ' Same slope bounds as mon3: numerator 1..10, denominator 1..5, table values under 100.
        Do
            boz = rnd.Next(1, 11) '整数。
            bomo = rnd.Next(1, 6) '分母。
        Loop Until boz * 4 * coun / bomo < 100
        If rnd.Next(0, 2) < 1 Then boz = boz Else boz = -1 * boz '＋か－か。
        kauthantei = boz
        bomoo = bomo
        kautnum = 1
        ' Greatest common divisor search, as in mon3; bomo at most 5 keeps it within 16.
        For n As Integer = 1 To 16
            If kauthantei Mod n = 0 And bomoo Mod n = 0 Then kautnum = n
        Next
        kauthantei = kauthantei / kautnum
        bomoo = bomoo / kautnum
        If kauthantei >= 0 Then sinfugo = ("") Else sinfugo = ("-")
        monkotas(7) = ("y=" + sinfugo + ("#") + Math.Abs(kauthantei).ToString + ("/") + bomoo.ToString + ("#x"))
        If bomoo = 1 And kauthantei = 1 Then
            monkotas(7) = "y=x"
        End If
        If bomoo = 1 And kauthantei = -1 Then
            monkotas(7) = "y=-x"
        End If
        ' Same shifted answer grid as mon3, centred at (255, 285).
        t11 = -45 '数字の位置。
        t12 = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For n As Integer = 0 To 20
            pg.DrawLine(pn, 50 + t11, 70 + n * 25 + t12, 550 + t11, 70 + n * 25 + t12)
            pg.DrawLine(pn, 50 + t11 + n * 25, 70 + t12, 50 + n * 25 + t11, 570 + t12)
        Next
        pg.DrawLine(pen3b, 50 + t11, 320 + t12, 550 + t11, 320 + t12)
        pg.DrawLine(pen3b, 50 + t11 + 250, 70 + t12, 300 + t11, 570 + t12)

        pg.DrawString("5", fntg, Brushes.Black, 280 + t11, 183 + t12)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + t11, 433 + t12)
        pg.DrawString("5", fntg, Brushes.Black, 415 + t11, 324 + t12)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + t11, 324 + t12)
        pg.DrawString("O", fntg, Brushes.Black, 280 + t11, 324 + t12)
        pg.DrawString("x", fntge, Brushes.Black, 553 + t11, 306 + t12)
        pg.DrawString("y", fntge, Brushes.Black, 293 + t11, 45 + t12)

        ' Same 30-attempt retry; the equation must also differ from monkotas(5), so when mon3 has
        ' run first, problem 4 cannot repeat problem 3's function.
        i3 = 1
        Do
            If i3 > 30 Then
                Do
                    boz = rnd.Next(1, 11) '整数。
                    bomo = rnd.Next(1, 6) '分母。
                Loop Until boz * 4 * coun / bomo < 100
                If rnd.Next(0, 2) < 1 Then boz = boz Else boz = -1 * boz '＋か－か。
                kauthantei = boz
                bomoo = bomo
                kautnum = 1
                For n As Integer = 1 To 16
                    If kauthantei Mod n = 0 And bomoo Mod n = 0 Then kautnum = n
                Next
                kauthantei = kauthantei / kautnum
                bomoo = bomoo / kautnum
                If kauthantei >= 0 Then sinfugo = ("") Else sinfugo = ("-")
                monkotas(7) = ("y=" + sinfugo + ("#") + Math.Abs(kauthantei).ToString + ("/") + bomoo.ToString + ("#x"))
                If bomoo = 1 And kauthantei = 1 Then
                    monkotas(7) = "y=x"
                End If
                If bomoo = 1 And kauthantei = -1 Then
                    monkotas(7) = "y=-x"
                End If
                i3 = 1
            End If
            ' x1 in -8..8, x2 3 to 8 units further right, y values rounded only for the bounds
            ' test.
            kazu(1) = rnd.Next(0, 9) 'X軸座標
            If rnd.Next(0, 2) < 1 Then kazu(1) = -1 * kazu(1) '＋か－か。
            kazu(2) = kazu(1) + rnd.Next(3, 9)
            kazu(3) = boz * kazu(1) / bomo 'y軸座標
            kazu(4) = boz * kazu(2) / bomo
            i3 = i3 + 1

        Loop Until kazu(2) < 9 And kazu(3) > -9 And kazu(3) < 9 And kazu(4) > -9 And kazu(4) < 9 And monkotas(7) <> Split(monkotas(5), "(")(0) And monkotas(7) <> Split(monkotas(3), "(")(0) And monkotas(7) <> Split(monkotas(1), "(")(0)
        ' Same pixel mapping as mon3: x = -2 maps to 205, and y is measured down from 285.
        kazu(5) = 50 + t11 + (kazu(1) + 10) * 25
        kazu(6) = 50 + t11 + (kazu(2) + 10) * 25
        kazu(7) = 320 + t12 - kazu(1) * boz / bomo * 25
        kazu(8) = 320 + t12 - kazu(2) * boz / bomo * 25

        pg.DrawLine(pen2b, kazu(5), kazu(7), kazu(6), kazu(8))

        ' Strict ends get an outlined white dot, inclusive ends a filled one; a negative slope
        ' reverses the y-side signs.
        Select Case rnd.Next(0, 2)
            Case 0
                sin(1) = "＜"
                pg.FillEllipse(Brushes.White, kazu(5) - 4, kazu(7) - 4, 8, 8)
                pg.DrawArc(pen1b, kazu(5) - 4, kazu(7) - 4, 8, 8, 0, 360)
                If boz / bomo > 0 Then
                    sin(4) = "＜"
                Else
                    sin(4) = "＞"
                End If
            Case 1
                sin(1) = "≦"
                pg.FillEllipse(Brushes.Black, kazu(5) - 4, kazu(7) - 4, 8, 8)
                If boz / bomo > 0 Then
                    sin(4) = "≦"
                Else
                    sin(4) = "≧"
                End If
            Case Else
        End Select
        Select Case rnd.Next(0, 2)
            Case 0
                sin(2) = "＜"
                pg.FillEllipse(Brushes.White, kazu(6) - 4, kazu(8) - 4, 8, 8)
                pg.DrawArc(pen1b, kazu(6) - 4, kazu(8) - 4, 8, 8, 0, 360)
                If boz / bomo > 0 Then
                    sin(5) = "＜"
                Else
                    sin(5) = "＞"
                End If
            Case 1
                sin(2) = "≦"
                pg.FillEllipse(Brushes.Black, kazu(6) - 4, kazu(8) - 4, 8, 8)
                If boz / bomo > 0 Then
                    sin(5) = "≦"
                Else
                    sin(5) = "≧"
                End If
            Case Else
        End Select
        sin(3) = "(" + kazu(1).ToString + sin(1) + "x" + sin(2) + kazu(2).ToString + ")"

        ' Zero products reduce to denominator 1 and print as "0", as in mon3.
        hennkoak = boz * kazu(1)
        bomoo = bomo
        kautnum = 1
        For n As Integer = 1 To 100
            If hennkoak Mod n = 0 And bomoo Mod n = 0 Then kautnum = n
        Next
        hennkoak = hennkoak / kautnum
        bomoo = bomoo / kautnum
        If hennkoak > 0 Then sinfugo = ("") Else sinfugo = ("-")
        If bomoo = 1 Then
            sin(6) = (hennkoak.ToString + sin(4) + ("y"))
        Else
            sin(6) = (sinfugo + ("#") + Math.Abs(hennkoak).ToString + ("/") + bomoo.ToString + ("#") + sin(4) + ("y"))
        End If

        ' The x2 end is appended after sin(5) to complete the y range.
        hennkoak = boz * kazu(2)
        bomoo = bomo
        kautnum = 1
        For n As Integer = 1 To 100
            If hennkoak Mod n = 0 And bomoo Mod n = 0 Then kautnum = n
        Next
        hennkoak = hennkoak / kautnum
        bomoo = bomoo / kautnum
        If hennkoak > 0 Then sinfugo = ("") Else sinfugo = ("-")
        If bomoo = 1 Then
            sin(6) = sin(6) + sin(5) + hennkoak.ToString
        Else
            sin(6) = sin(6) + sin(5) + (sinfugo + ("#") + Math.Abs(hennkoak).ToString + ("/") + bomoo.ToString + ("#"))
        End If

        ' The answer is stored before monkotas(7) gets its domain, in the same order as mon3.
        monkotas(8) = sin(6)
        gc4.DrawImage(pic, 0, 0, 600, 600)

        monkotas(7) = monkotas(7) + sin(3)
        PictureBox1.Image = img
        Dim aa As String
        ' Same question wording as problem 3, using monkotas(7).
        aa = ("　関数" + monkotas(7) + "のグラフを書き，yの変域を求めなさい。")
        gyou2(0, 0, "４．", 5)
        gyou2(20, 0, aa, 20)
        ' The dotted pen is disposed only after all drawing here, including the text.
        pn.Dispose()
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub
End Class
