Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks five different lattice points, both coordinates -9 to 9, and writes them as
    ''' "A(3,-2)" to "E(…)" into monkotas(bango) to monkotas(bango + 4).
    ''' </summary>
    Sub tenrnd(tx() As Integer, ty() As Integer, bango As Integer)
        Dim onaji As Boolean
        For i = 1 To 5
            Do
                tx(i) = rnd.Next(-9, 10)
                ty(i) = rnd.Next(-9, 10)
                onaji = False
                For j = 1 To i - 1
                    If tx(j) = tx(i) And ty(j) = ty(i) Then onaji = True
                Next
            Loop While onaji
            monkotas(bango + i - 1) = Chr(64 + i) & "(" & tx(i).ToString & "," & ty(i).ToString & ")"
        Next
    End Sub

    ''' <summary>
    ''' Draws Form31's grid into pic: one unit is 25 px, the axes run from -10 to 10 and the origin
    ''' is at (325, 348). The first n points of tx, ty are plotted and named A, B, ….
    ''' </summary>
    Sub zahyou(tx() As Integer, ty() As Integer, n As Integer)
        Dim xx As Integer = 25
        Dim yy As Integer = 28
        Dim spn As New Pen(Color.Black, 1) '点線
        spn.DashStyle = Drawing2D.DashStyle.Dot
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For i = 0 To 20 Step 1
            pg.DrawLine(spn, 50 + xx, 70 + i * 25 + yy, 550 + xx, 70 + i * 25 + yy)
            pg.DrawLine(spn, 50 + xx + i * 25, 70 + yy, 50 + i * 25 + xx, 570 + yy)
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
        For i = 1 To n
            pg.FillEllipse(Brushes.Black, 295 + xx + tx(i) * 25, 315 + yy - ty(i) * 25, 10, 10)
            pg.DrawString(Chr(64 + i), fntg, Brushes.Black, 302 + xx + tx(i) * 25, 292 + yy - ty(i) * 25)
        Next
        spn.Dispose()
    End Sub

    ''' <summary>
    ''' Problem 5: the coordinates of five points on the grid, answered in monkotas(17) to
    ''' monkotas(21).
    ''' </summary>
    Public Sub mon5()
        Dim tx(5), ty(5) As Integer
        monnum = 5
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        tenrnd(tx, ty, 17)
        zahyou(tx, ty, 5)
        g.DrawImage(pic, 50, 60, 540, 540)
        gyou2(0, 0, "５．", 5)
        gyou2(30, 0, "　図の点A，B，C，D，Eの座標を答えなさい。", 20)
        PictureBox1.Image = img
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub

    ''' <summary>
    ''' Problem 6: plot the five points listed in monkotas(22) to monkotas(26). The question shows
    ''' the empty grid; kotacan keeps the grid with the points plotted, for the answers.
    ''' </summary>
    Public Sub mon6()
        Dim tx(5), ty(5) As Integer
        monnum = 6
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        tenrnd(tx, ty, 22)
        zahyou(tx, ty, 0)
        g.DrawImage(pic, 50, 60, 540, 540)
        zahyou(tx, ty, 5)
        Dim gk As Graphics = Graphics.FromImage(kotacan)
        gk.DrawImage(pic, 0, 0, 600, 600)
        gk.Dispose()
        gyou2(0, 0, "６．", 5)
        gyou2(30, 0, "　次の点を図にかき入れなさい。", 20)
        gyou2(30, 50, String.Join("　", monkotas, 22, 3), 20)
        gyou2(30, 90, String.Join("　", monkotas, 25, 2), 20)
        PictureBox1.Image = img
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Form15.Close()
        Form15.Show()
        Form34.Close()
        Form34.Show()
    End Sub

    ''' <summary>
    ''' Shows the answers of the current problem, (1) to (4) from its four monkotas slots, five
    ''' for problem 5, and the plotted grid for problem 6.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        If monnum > 0 Then g3.DrawString(Mid("１２３４５６", monnum, 1) & "．", fnt, Brushes.Black, 0, 0)
        Select Case monnum
            Case 1 To 5
                For i = 1 To If(monnum = 5, 5, 4)
                    gyou23(0, i * 40 - 13, "(" & i.ToString & ") " & monkotas(monnum * 4 - 4 + i), 15)
                Next
            Case 6
                g3.DrawImage(kotacan, 0, 30, 270, 270)
        End Select
        PictureBox3.Image = img3
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Form32.Close()
        Form23.Close()
        Dim youk As Integer = 0

        ' Each mon redraws img, so it is copied onto canvas before the next call: problems 1–3 in
        ' the left column, 4–6 in the right, rows 645 apart.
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
        gc.DrawLine(pen1b, 650, 0, 650, 1935)

        Form32.PictureBox1.Image = canvas
        Form32.Show()
        Form23.Show()
    End Sub

    Private Sub Form21_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form32.Close()
        Form23.Close()
        Form15.Close()
        Form34.Close()
    End Sub

    'クリックボードに貼り付け
    Private Sub PictureBox_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick, PictureBox3.MouseClick
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With CType(sender, PictureBox)
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
