' Generates worksheet problem 6 on proportionality and handles the form's buttons. mon6 picks a
' random slope a/b and a step bai, then draws a blank grid, a nine-column x/y table with three y
' cells hidden as ア, イ and ウ, and, separately, an answer graph and answer strings. The equation
' and the three blank answers go into monkotas(21) to monkotas(24), and monnum records the problem
' drawn last, which Button7 reads to pick the stored answer images. Button8 calls mon1 to mon6 in
' turn, copying img2 and img4 into the sheet right after each call, then gives canvas to Form32.
' Clicking a picture box offers a clipboard copy, and closing this form closes the forms it opens.
Partial Public Class Form31
    Inherits System.Windows.Forms.Form

    Sub mon6()

        Dim xx, yy As Integer
        ' kyori(1) to kyori(3) hold the hidden table columns, kyori(4) is a swap temporary, and
        ' kyori(5) and kyori(6) hold the graph line's endpoints.
        Dim kyori(6) As Integer
        monnum = 6
        ' xx and yy shift the whole grid; the answer graph later reuses them with -45 and -35.
        xx = 25
        yy = 28
        Dim mon As String
        Dim a, b, c, d, bai As Integer
        Dim x, y As Integer
        Dim mmax, mmin As Integer

        Dim spn As New Pen(Color.Black, 1) '点線
        spn.DashStyle = Drawing2D.DashStyle.Dot

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' 21 dotted lines each way, 25 px apart, make a 500 px square of 20 units, so one unit is
        ' 25 px and the bold axes at index 10 cross at (300+xx, 320+yy).
        For i = 0 To 20 Step 1
            g2.DrawLine(spn, 50 + xx, 70 + i * 25 + yy, 550 + xx, 70 + i * 25 + yy)
            g2.DrawLine(spn, 50 + xx + i * 25, 70 + yy, 50 + i * 25 + xx, 570 + yy)
        Next
        g2.DrawLine(pen3b, 50 + xx, 320 + yy, 550 + xx, 320 + yy)
        g2.DrawLine(pen3b, 50 + xx + 250, 70 + yy, 300 + xx, 570 + yy)
        ' Tick labels sit 5 units (125 px) from the origin on each axis.
        g2.DrawString("5", fntg, Brushes.Black, 280 + xx, 183 + yy)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + xx, 433 + yy)
        g2.DrawString("5", fntg, Brushes.Black, 415 + xx, 324 + yy)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + xx, 324 + yy)
        g2.DrawString("O", fntg, Brushes.Black, 280 + xx, 324 + yy)
        g2.DrawString("x", fntge, Brushes.Black, 553 + xx, 306 + yy)
        g2.DrawString("y", fntge, Brushes.Black, 293 + xx, 45 + yy)
        ' Copies img2 scaled down to 400x400 into the problem picture.
        g.DrawImage(img2, 100, 160, 400, 400)


        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)

        ' Table frame: row borders at y 1, 40 and 100, with the label column ending at x 54.
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        d = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - d)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - d)

        d = 6
        ' bai is 1 or 2, so the x row reads -4 to 4, or -8 to 8 in steps of 2.
        bai = rnd.Next(1, 3)
        For i = 0 To 8 Step 1
            ' Entries from i = 4 on are not negative, so they move 8 px right to make up for the
            ' missing minus sign.
            If i > 3 Then
                g4.DrawString(((i - 4) * bai).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, d)
            Else
                g4.DrawString(((i - 4) * bai).ToString, fnt, Brushes.Black, 65 + 60 * i, d)
            End If
        Next

        ' Picks a in ±1..10 and b in 1..5 and reduces them, repeating until the equation string
        ' differs from each of monkotas(1), (5), (9), (13) and (17).
        Do
            a = rnd.Next(1, 11)
            b = rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then
                a = a
            Else
                a = -1 * a
            End If
            x = a
            y = b
            c = 1
            ' c ends as the largest k up to 16 dividing both; since |a| ≤ 10 and b ≤ 5 this is
            ' their greatest common divisor, e.g. a=-6, b=4 gives c=2 and the slope -3/2.
            For k = 1 To 16 Step 1
                If x Mod k = 0 And y Mod k = 0 Then
                    c = k
                End If
            Next
            x = x / c
            y = y / c
            If x < 0 Then
                mon = "-"
            Else
                mon = ""
            End If
            ' The sign stays outside the #numerator/denominator# segment, the same form later
            ' passed to gyou4 and gyou44; a denominator of 1 keeps this form unless the slope is 1
            ' or -1, which become y=x and y=-x.
            monkotas(21) = "y=" & mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#x"
            If y = 1 And x = 1 Then
                monkotas(21) = "y=x"
            End If
            If y = 1 And x = -1 Then
                monkotas(21) = "y=-x"
            End If
        Loop Until (monkotas(21) <> monkotas(1) And monkotas(21) <> monkotas(5) And monkotas(21) <> monkotas(9) And monkotas(21) <> monkotas(13) And monkotas(21) <> monkotas(17))

        ' Fills the y row with a·(i-4)·bai/b reduced like the slope; for x = 0 every k divides 0,
        ' so c = b and it prints as 0. Example a=3, b=4, bai=1: column i=6 gives 6/4, drawn as the
        ' fraction 3/2.
        For i = 0 To 8 Step 1
            x = a * (i - 4) * bai
            y = b
            c = 1
            For k = 1 To 16 Step 1
                If x Mod k = 0 And y Mod k = 0 Then
                    c = k
                End If
            Next
            x = x / c
            y = y / c
            If i > 3 Then
                ' Whole values are drawn as text, moved 8 px left for each character past the
                ' first; |a·(i-4)·bai| is at most 80, so three characters, as in -80, is the
                ' widest case.
                If y = 1 Then
                    Select Case x.ToString.Length
                        Case 1
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 50 + d)
                        Case 2
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 50 + d)
                        Case 3
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 50 + d)
                    End Select

                Else
                    If x < 0 Then mmin = CInt(mmax = (y.ToString.Length + 1))
                    If x.ToString.Length > mmin Then mmax = x.ToString.Length Else mmax = mmin
                    If x < 0 Then
                        mon = "-"
                    Else
                        mon = ""
                    End If
                    ' Fractions go through gyou4 at y 45, shifted in the same 8 px steps as whole
                    ' values.
                    Select Case mmax
                        Case 1
                            gyou4(65 + 60 * i + 8, 45, mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                        Case 2
                            gyou4(65 + 60 * i + 8 - 8, 45, mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                        Case 3
                            gyou4(65 + 60 * i + 8 - 16, 45, mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                    End Select
                End If
            Else
                If y = 1 Then
                    Select Case x.ToString.Length
                        Case 1
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 50 + d)
                        Case 2
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 50 + d)
                        Case 3
                            g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 50 + d)
                    End Select

                Else
                    If x < 0 Then mmin = CInt(mmax = (y.ToString.Length + 1))
                    If x.ToString.Length > mmin Then mmax = x.ToString.Length Else mmax = mmin
                    If x < 0 Then
                        mon = "-"
                    Else
                        mon = ""
                    End If
                    Select Case mmax
                        Case 1
                            gyou4(65 + 60 * i + 8, 45, mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                        Case 2
                            gyou4(65 + 60 * i + 8 - 8, 45, mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                        Case 3
                            gyou4(65 + 60 * i + 8 - 16, 45, mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                    End Select
                End If
            End If
        Next

        ' Chooses three distinct columns from 0 to 7 and sorts them so ア, イ and ウ read left to
        ' right. Example: draws 5, 2, 3 become 2, 5 after the first swap, then 2, 3, 5 after the
        ' second.
        kyori(1) = rnd.Next(0, 8)
        Do
            kyori(2) = rnd.Next(0, 8)
        Loop Until kyori(1) <> kyori(2)
        If kyori(1) > kyori(2) Then
            kyori(4) = kyori(2)
            kyori(2) = kyori(1)
            kyori(1) = kyori(4)
        End If
        Do
            kyori(3) = rnd.Next(0, 8)
        Loop Until kyori(1) <> kyori(3) And kyori(2) <> kyori(3)
        If kyori(3) < kyori(2) Then
            kyori(4) = kyori(3)
            kyori(3) = kyori(2)
            kyori(2) = kyori(4)
        End If
        If kyori(2) < kyori(1) Then
            kyori(4) = kyori(2)
            kyori(2) = kyori(1)
            kyori(1) = kyori(4)
        End If
        ' Blanks the chosen column's y cell, then draws a box and the label in its place.
        g4.FillRectangle(Brushes.White, 63 + 60 * kyori(1) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * kyori(1), 52, 47, 33)
        g4.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * kyori(1) - 11, 50 + d)

        g4.FillRectangle(Brushes.White, 63 + 60 * kyori(2) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * kyori(2), 52, 47, 33)
        g4.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * kyori(2) - 11, 50 + d)

        g4.FillRectangle(Brushes.White, 63 + 60 * kyori(3) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * kyori(3), 52, 47, 33)
        g4.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * kyori(3) - 11, 50 + d)
        ' Drawn after the grid, so where the two images overlap (y 160 to 202) the table covers
        ' the grid.
        g.DrawImage(img4, 0, 100, 600, 102)


        ' Answer for ア, reduced as in the table: a whole number carries its sign from ToString,
        ' while a fraction gets it outside the # segment. Example a=3, b=4, bai=1, kyori(1)=2
        ' gives -6/4, stored as -#3/2#.
        x = bai * a * (kyori(1) - 4)
        y = b
        c = 1
        For i = 1 To 16 Step 1
            If x Mod i = 0 And y Mod i = 0 Then
                c = i
            End If
        Next
        x = x / c
        y = y / c
        If x < 0 Then
            mon = "-"
        Else
            mon = ""
        End If
        If y = 1 Then
            monkotas(22) = x.ToString
        Else
            monkotas(22) = mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#"
        End If

        ' Same computation for イ.
        x = bai * a * (kyori(2) - 4)
        y = b
        c = 1
        For i = 1 To 16 Step 1
            If x Mod i = 0 And y Mod i = 0 Then
                c = i
            End If
        Next
        x = x / c
        y = y / c
        If x < 0 Then
            mon = "-"
        Else
            mon = ""
        End If
        If y = 1 Then
            monkotas(23) = x.ToString
        Else
            monkotas(23) = mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#"
        End If

        ' Same computation for ウ.
        x = bai * a * (kyori(3) - 4)
        y = b
        c = 1
        For i = 1 To 16 Step 1
            If x Mod i = 0 And y Mod i = 0 Then
                c = i
            End If
        Next
        x = x / c
        y = y / c
        If x < 0 Then
            mon = "-"
        Else
            mon = ""
        End If
        If y = 1 Then
            monkotas(24) = x.ToString
        Else
            monkotas(24) = mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#"
        End If

        ' Answer strip: the equation, then the three blanks, each prefixed with its half-width
        ' katakana label.
        g44.FillRectangle(Brushes.White, 0, 0, 600, 102)
        gyou44(0, 0, monkotas(21), 5)
        gyou44(150, 0, "ｱ:" & monkotas(22), 5)
        gyou44(260, 0, "ｲ:" & monkotas(23), 5)
        gyou44(380, 0, "ｳ:" & monkotas(24), 5)
        g4c6.DrawImage(g4can, 0, 0, 600, 50)


        ' The answer grid uses new offsets, putting its origin at (255, 285).
        xx = -45
        yy = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For i = 0 To 20 Step 1
            pg.DrawLine(spn, 50 + xx, 70 + i * 25 + yy, 550 + xx, 70 + i * 25 + yy)
            pg.DrawLine(spn, 50 + xx + i * 25, 70 + yy, 50 + i * 25 + xx, 570 + yy)
        Next
        ' The dotted pen is not needed after both grids are drawn.
        spn.Dispose()
        pg.DrawLine(pen3b, 50 + xx, 320 + yy, 550 + xx, 320 + yy)
        pg.DrawLine(pen3b, 50 + xx + 250, 70 + yy, 300 + xx, 570 + yy)
        pg.DrawString("5", fntg, Brushes.Black, 280 + xx, 183 + yy)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + xx, 433 + yy)
        pg.DrawString("5", fntg, Brushes.Black, 415 + xx, 324 + yy)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + xx, 324 + yy)
        pg.DrawString("O", fntg, Brushes.Black, 280 + xx, 324 + yy)
        pg.DrawString("x", fntge, Brushes.Black, 553 + xx, 306 + yy)
        pg.DrawString("y", fntge, Brushes.Black, 293 + xx, 45 + yy)
        ' Clips y=(a/b)x to the grid square: shallow slopes run between the left and right edges
        ' at x=±10 units, others between the top and bottom edges at y=±10; screen y grows
        ' downward, hence the sign swap. Example a=3, b=2: 10·2·25/3 ≈ 166.7 rounds to 167, giving
        ' top x 422 and bottom x 88.
        If Math.Abs(a / b) < 1 Then
            kyori(5) = 10 * a * 25 / b + 70 + yy + 250
            kyori(6) = -10 * a * 25 / b + 70 + yy + 250
            pg.DrawLine(pen2b, 50 + xx, kyori(5), 550 + xx, kyori(6))
        Else
            kyori(5) = 10 * b * 25 / a + 50 + xx + 250
            kyori(6) = -10 * b * 25 / a + 50 + xx + 250
            pg.DrawLine(pen2b, kyori(5), 70 + yy, kyori(6), 570 + yy)
        End If
        gc6.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img
        ' Instruction text: fill in the table where y is proportional to x, write y in terms of x,
        ' and draw the graph.
        mon = "　yはxに比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。"
        gyou2(0, 0, "６．", 5)
        gyou2(20, 0, mon, 20)


    End Sub


    ''' <summary>
    ''' Reopens Form15 and Form34; closing a shown default instance disposes it, so the following
    ''' Show opens a newly created form.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click

        Form15.Close()
        Form15.Show()
        Form34.Close()
        Form34.Show()

    End Sub

    ''' <summary>
    ''' Shows the stored answer images for the problem number in monnum; t is never assigned, so the
    ''' number label sits at y 0, and a monnum outside 1..6 leaves only the white background.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        Dim t As Integer
        Select Case monnum
            Case 1
                g3.DrawString("１．", fnt, Brushes.Black, 0, t)
                g3.DrawImage(Me.kotacan1, 0, 70, 300, 300)
                g3.DrawImage(Me.g4can1, 0, 30, 350, 45)
            Case 2
                g3.DrawString("２．", fnt, Brushes.Black, 0, t)
                g3.DrawImage(Me.kotacan2, 2, 70, 300, 300)
                g3.DrawImage(Me.g4can2, 2, 30, 350, 45)
            Case 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, t)
                g3.DrawImage(Me.kotacan3, 0, 70, 300, 300)
                g3.DrawImage(Me.g4can3, 0, 30, 350, 45)
            Case 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, t)
                g3.DrawImage(Me.kotacan4, 0, 70, 300, 300)
                g3.DrawImage(Me.g4can4, 0, 30, 350, 45)
            Case 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, t)
                g3.DrawImage(Me.kotacan5, 0, 70, 300, 300)
                g3.DrawImage(Me.g4can5, 0, 30, 350, 45)
            Case 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, t)
                g3.DrawImage(Me.kotacan6, 0, 70, 300, 300)
                g3.DrawImage(Me.g4can6, 0, 30, 350, 45)
        End Select
        PictureBox3.Image = img3

    End Sub

    ''' <summary>
    ''' Builds the six-problem sheet on gc in two columns (x offset 0 and 675) of three rows (gg 15,
    ''' 665, 1290); img2 and img4 are copied right after each monN call, so each slot keeps that
    ''' problem's own grid and table.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        ' Closing first lets the Show calls at the end reopen both forms.
        Form32.Close()
        Form33.Close()

        gc.FillRectangle(Brushes.White, 0, 0, 1300, 1935)
        Dim gg As Integer
        gyouc(0, 0, "　それぞれyはxに比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。", 60)
        gg = 15
        mon1()
        gc.DrawString("１．", fnt, Brushes.Black, 0, 50 + gg)
        ' Grid first, then the table 30 px higher, drawn over the grid's top.
        gc.DrawImage(Me.img2, 25, 80 + gg, 550, 550)
        gc.DrawImage(Me.img4, 25, 50 + gg, 600, 102)

        gg = 665
        mon2()
        gc.DrawString("２．", fnt, Brushes.Black, 0, 50 + gg)
        gc.DrawImage(Me.img2, 25, 80 + gg, 550, 550)
        gc.DrawImage(Me.img4, 25, 50 + gg, 600, 102)

        gg = 1290
        mon3()
        gc.DrawString("３．", fnt, Brushes.Black, 0, 50 + gg)
        gc.DrawImage(Me.img2, 25, 80 + gg, 550, 550)
        gc.DrawImage(Me.img4, 25, 50 + gg, 600, 102)

        Dim hh As Integer = 675
        gg = 15
        mon4()
        gc.DrawString("４．", fnt, Brushes.Black, 0 + hh, 50 + gg)
        gc.DrawImage(Me.img2, 25 + hh, 80 + gg, 550, 550)
        gc.DrawImage(Me.img4, 25 + hh, 50 + gg, 600, 102)

        gg = 665
        mon5()
        gc.DrawString("５．", fnt, Brushes.Black, 0 + hh, 50 + gg)
        gc.DrawImage(Me.img2, 25 + hh, 80 + gg, 550, 550)
        gc.DrawImage(Me.img4, 25 + hh, 50 + gg, 600, 102)

        gg = 1290
        mon6()
        gc.DrawString("６．", fnt, Brushes.Black, 0 + hh, 50 + gg)
        gc.DrawImage(Me.img2, 25 + hh, 80 + gg, 550, 550)
        gc.DrawImage(Me.img4, 25 + hh, 50 + gg, 600, 102)

        ' Divider between the two columns.
        gc.DrawLine(pen1b, 650, 50, 650, 1935)

        ' Form32 prints whatever image its PictureBox1 holds.
        Form32.PictureBox1.Image = canvas
        Form32.Show()
        Form33.Show()

    End Sub

    ''' <summary>
    ''' Closes the forms this form opens so none stay open after it.
    ''' </summary>
    Private Sub Form31_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        Form32.Close()
        Form33.Close()
        Form15.Close()
        Form34.Close()

    End Sub

    ''' <summary>
    ''' Asks whether to copy the shown image; passing True to SetDataObject keeps the image on the
    ''' clipboard after the program exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick

        Dim result As DialogResult =
            MessageBox.Show("クリックボードにコピーしますか？", "",
                            MessageBoxButtons.YesNo,
                            MessageBoxIcon.Information)
        If (result = DialogResult.Yes) Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub

    ''' <summary>
    ''' Same clipboard copy for the answer picture.
    ''' </summary>
    Private Sub PictureBox3_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseClick

        Dim result As DialogResult =
            MessageBox.Show("クリックボードにコピーしますか？", "",
                            MessageBoxButtons.YesNo,
                            MessageBoxIcon.Information)
        If (result = DialogResult.Yes) Then
            With PictureBox3
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub


End Class
