' Builds problem 3 of a generated worksheet, where an inverse-proportion graph y=myu/x is crossed
' by two lines through the origin, and answers it by counting the lattice points between them.
' mon3 draws the full graph with counted dots into img2 through g2. It also draws a bare grid with
' the quoted point into img4, which is placed on img, stores the answer in monkotas(6) and sets
' monnum to 3. The button handlers read monnum and the stored answers, and Button8 runs mon1, mon2
' and mon3 in turn, copying img after each one into a single tall canvas.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    Public Sub mon3()
        Dim pen2b As Pen
        Dim ax, ay, baisu As Integer
        Dim lr(3) As Integer, yu(2) As Integer
        Dim myu, mlr, ck, y As Integer
        Dim pk1, pk3, pk2 As Integer, kei1, kei2 As Integer
        Dim kei3 As Single, myu2 As Integer, myu3 As Single
        Dim mondai, mondai1, kaito As String

        ' monnum records that problem 3 is the one on screen; Button7 and Button9 switch on it.
        monnum = 3
        ' The graph origin sits at pixel (50+ax, 570+ay), and one unit is 50 pixels, so both axes
        ' span 0 to 10.
        ax = 25
        ay = 5


        pen2b = New Pen(Color.Black, 1)
        pen2b.DashStyle = Drawing2D.DashStyle.Dot
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 1300, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.DrawLine(pen3b, 50 + ax, 570 + ay, 550 + ax, 570 + ay)
        g2.DrawLine(pen3b, 50 + ax + 0, 70 + ay, 50 + ax, 570 + ay)
        g4.DrawLine(pen3b, 50 + ax, 570 + ay, 550 + ax, 570 + ay)
        g4.DrawLine(pen3b, 50 + ax + 0, 70 + ay, 50 + ax, 570 + ay)


        ' Each preset pairs a constant myu with two points on y=myu/x (lr(i) × yu(i) = myu, e.g. 3
        ' × 2 = 6); the second point is quoted in the question and marked with guides.
        Select Case rnd.Next(0, 7)
            Case 0
                myu = 6
                lr(1) = 2
                yu(1) = 3
                lr(2) = 3
                yu(2) = 2
            Case 1
                myu = 8
                lr(1) = 2
                yu(1) = 4
                lr(2) = 8
                yu(2) = 1
            Case 2
                myu = 10
                lr(1) = 2
                yu(1) = 5
                lr(2) = 10
                yu(2) = 1
            Case 3
                myu = 12
                lr(1) = 2
                yu(1) = 6
                lr(2) = 4
                yu(2) = 3
            Case 4
                myu = 15
                lr(1) = 3
                yu(1) = 5
                lr(2) = 5
                yu(2) = 3
            Case 5
                myu = 16
                lr(1) = 2
                yu(1) = 8
                lr(2) = 4
                yu(2) = 4
            Case 6
                myu = 20
                lr(1) = 2
                yu(1) = 10
                lr(2) = 5
                yu(2) = 4
        End Select
        ' Slope of line A, from 1 to 5; the line is drawn out to x=10, so any slope above 1 runs
        ' past the top of the image.
        mlr = rnd.Next(1, 6)
        g2.DrawLine(pen1b, 50 + ax, 570 + ay, 50 + ax + 500, 570 + ay - 500 * mlr)

        ' Picks slope y/baisu for line B below 1 (baisu > y+2) and at least 0.5 under A's slope;
        ' y=1, baisu=9 satisfies this for any mlr, so the loop can end.
        Do
            baisu = rnd.Next(2, 10)
            y = rnd.Next(1, 9)

        Loop Until baisu > y + 2 And mlr - y / baisu > 0.5

        ' Pixel y of line B at x=10; the integer assignment rounds the fraction.
        myu2 = 570 + ay - 500 * y / baisu
        g2.DrawLine(pen1b, 50 + ax, 570 + ay, 550 + ax, myu2)
        pk1 = y
        pk3 = baisu

        ' Trying every divisor up to 20 leaves ck at the greatest common divisor of y and baisu,
        ' both at most 9; e.g. 6/9 gives ck=3 and the answer 2/3.
        ck = 1


        For pa1 As Integer = 1 To 20
            If pk1 Mod pa1 = 0 And pk3 Mod pa1 = 0 Then ck = pa1
        Next

        pk1 = pk1 / ck
        pk3 = pk3 / ck
        If pk3 = 1 Then
            kaito = pk1.ToString
        Else
            ' B's slope goes into the question text between # marks.
            kaito = "#" & pk1.ToString & "/" & pk3.ToString & "#"
        End If

        graphwrite(ax, ay, myu)
        If rnd.Next(0, 2) < 5 Then
            ' Step 2 times 25 px gives a dotted line every 50 px, which is one per unit from 0 to
            ' 10.
            For pa1 As Integer = 0 To 20 Step 2
                g2.DrawLine(pen2b, 50 + ax, 70 + pa1 * 25 + ay, 550 + ax, 70 + pa1 * 25 + ay)
                g2.DrawLine(pen2b, 50 + ax + pa1 * 25, 70 + ay, 50 + pa1 * 25 + ax, 570 + ay)
            Next
            For pa1 As Integer = 1 To 9
                ' Labels 9 down to 1 run up the y axis; 10 is drawn separately and further left
                ' because it has two digits.
                g2.DrawString((10 - pa1).ToString, fntg, Brushes.Black, 30 + ax, 60 + ay + 50 * pa1)
            Next
            g2.DrawString(10.ToString, fntg, Brushes.Black, 15 + ax, 60 + ay)
            For pa1 As Integer = 1 To 9
                g2.DrawString((pa1).ToString, fntg, Brushes.Black, 40 + ax + 50 * pa1, 575 + ay)
            Next
            g2.DrawString(10.ToString, fntg, Brushes.Black, 30 + ax + 500, 575 + ay)
        End If
        g2.DrawString("O", fntg, Brushes.Black, 30 + ax, 575 + ay)
        g2.DrawString("x", fntge, Brushes.Black, 553 + ax, 556 + ay)
        g2.DrawString("y", fntge, Brushes.Black, 40 + ax, 45 + ay)

        ' Dotted guides to the point (lr(2), yu(2)) quoted in the question.
        g2.DrawLine(pen2b, 50 + ax + 0, 570 + ay - 50 * yu(2), 50 + ax + 50 * lr(2), 570 + ay - 50 * yu(2))
        g2.DrawLine(pen2b, 50 + ax + 50 * lr(2), 570 + ay - 50 * yu(2), 50 + ax + 50 * lr(2), 570 + ay)

        ' img4 repeats the axes, grid, labels and guides without the lines or dots; it is the copy
        ' placed on the question image.
        For pa1 As Integer = 0 To 20 Step 2
            g4.DrawLine(pen2b, 50 + ax, 70 + pa1 * 25 + ay, 550 + ax, 70 + pa1 * 25 + ay)
            g4.DrawLine(pen2b, 50 + ax + pa1 * 25, 70 + ay, 50 + pa1 * 25 + ax, 570 + ay)
        Next
        For pa1 As Integer = 1 To 9
            g4.DrawString((10 - pa1).ToString, fntg, Brushes.Black, 30 + ax, 60 + ay + 50 * pa1)
        Next
        g4.DrawString(10.ToString, fntg, Brushes.Black, 15 + ax, 60 + ay)
        For pa1 As Integer = 1 To 9
            g4.DrawString((pa1).ToString, fntg, Brushes.Black, 40 + ax + 50 * pa1, 575 + ay)
        Next
        g4.DrawString(10.ToString, fntg, Brushes.Black, 30 + ax + 500, 575 + ay)
        g4.DrawString("O", fntg, Brushes.Black, 30 + ax, 575 + ay)
        g4.DrawString("x", fntge, Brushes.Black, 553 + ax, 556 + ay)
        g4.DrawString("y", fntge, Brushes.Black, 40 + ax, 45 + ay)

        g4.DrawLine(pen2b, 50 + ax + 0, 570 + ay - 50 * yu(2), 50 + ax + 50 * lr(2), 570 + ay - 50 * yu(2))
        g4.DrawLine(pen2b, 50 + ax + 50 * lr(2), 570 + ay - 50 * yu(2), 50 + ax + 50 * lr(2), 570 + ay)


        ' Line A meets the hyperbola at x = sqrt(myu/mlr); subtracting or adding 0.5 before
        ' integer rounding gives the last column before that crossing and the first column after
        ' it.
        pk1 = Math.Sqrt(myu / mlr) - 0.5
        pk2 = Math.Sqrt(myu / mlr) + 0.5
        ' When the crossing is whole, both round to it. For example, myu=12, mlr=3 gives sqrt=2,
        ' pk1=CInt(1.5)=2 and pk2=CInt(2.5)=2. Moving pk2 to 3 keeps column 2 from being counted
        ' twice.
        If pk1 = pk2 Then pk2 += 1

        ' Column bound from where line B meets the hyperbola, at x = sqrt(myu·baisu/y); kei2
        ' collects the count.
        kei1 = Math.Sqrt(myu / y * baisu) - 0.5
        kei2 = 0

        ' Columns left of A's crossing: a point counts when it is strictly above B and strictly
        ' below A, so points lying on a line are excluded. Rows stop at 10, the top of the grid,
        ' and each counted point gets an 8 px dot centred on it.
        For pa1 As Integer = 1 To pk1
            For pa2 As Integer = 1 To 10
                kei3 = pa1 * mlr
                myu3 = pa1 * y / baisu
                If pa2 > myu3 And pa2 < kei3 Then
                    kei2 += 1
                    g2.FillEllipse(Brushes.Black, 50 + ax + 50 * pa1 - 4, 570 + ay - 50 * pa2 - 4, 8, 8)
                End If
            Next
        Next

        ' From A's crossing to B's, the hyperbola myu/x is the upper bound. Example: myu=6, mlr=1
        ' and slope 1/4 give pk1=2, pk2=3, kei1=4. Points (2,1) and (3,1) count, while (4,1) lies
        ' on B, giving 2.
        For pa1 As Integer = pk2 To kei1
            For pa2 As Integer = 1 To 10
                kei3 = myu / pa1
                myu3 = pa1 * y / baisu
                If pa2 > myu3 And pa2 < kei3 Then
                    kei2 += 1
                    g2.FillEllipse(Brushes.Black, 50 + ax + 50 * pa1 - 4, 570 + ay - 50 * pa2 - 4, 8, 8)
                End If
            Next
        Next

        ' Answer text for problem 3, written out later by Button7.
        monkotas(6) = kei2.ToString & "個"
        ' The dotted answer graph in img2 goes through gc1, while the bare grid img4 is drawn at
        ' the right of the question image img.
        gc1.DrawImage(img2, 0, 0, 600, 600)
        g.DrawImage(img4, 750, 0, 500, 500)
        PictureBox1.Image = img

        ' lr(2), yu(2) and mlr go in as whole numbers, and B's slope goes in as the reduced
        ' fraction kaito.
        mondai = "　反比例のグラフは，x=" & lr(2).ToString & "のときy=" & yu(2).ToString & "，Aの比例のグラフの比例定数は" & mlr.ToString _
         & "で，Bのグラフの比例定数は" & kaito & "であった。このとき反比例，AとBの比例のグラフを書きなさい。"
        mondai1 = "　また，反比例のグラフ，２本の比例のグラフに囲まれた部分の内側の格子点の数を答えなさい。(格子点とは，x座標y座標とも整数の値のものをいう。)  "
        ' Item number first, then the question at y=0 and the lattice-point follow-up at y=120.
        gyou2(0, 0, "３．", 5)
        gyou2(20, 0, mondai, 25)
        gyou2(20, 120, mondai1, 25)

    End Sub
    ''' <summary>
    ''' Calling Close before Show makes each helper form open as a new default instance even when it
    ''' is already showing; problem 3 opens three of them.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Select Case monnum
            Case 1
                Form94.Close()
                Form94.Show()
            Case 2
                Form95.Close()
                Form95.Show()
            Case 3
                Form15.Close()
                Form15.Show()
                Form34.Close()
                Form34.Show()
                Form54.Close()
                Form54.Show()


        End Select
    End Sub


    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim yy As Integer

        ' Clears the answer strip, then writes the stored answer for the problem recorded in
        ' monnum.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox1.Width, PictureBox1.Height)

        Select Case monnum
            Case 1
                yy = 3
                g3.DrawString("１．", fnt, Brushes.Black, 0, yy)
                gyou23(50, yy, monkotas(1), 15)
            Case 2
                yy = 3
                g3.DrawString("２．", fnt, Brushes.Black, 0, yy)
                gyou23(50, yy - 13, "(1)　Aさん　" & monkotas(2), 15)
                gyou23(600, yy - 13, "Bさん　" & monkotas(3), 15)
                gyou23(50, yy - 13 + 30, "(2)" & monkotas(4), 15)
                gyou23(400, yy - 13 + 30, "(3)" & monkotas(5), 30)
            Case 3
                yy = 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, yy)
                gyou23(50, yy - 13, monkotas(6), 15)
                ' Problem 3 also covers the bare grid at the right of img with kotacan1.
                g.DrawImage(kotacan1, 750, 0, 500, 500)
        End Select

        ' Reassigning the images makes the boxes show the new drawing.
        PictureBox3.Image = img3
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Each mon routine redraws img, so its picture must be copied into the canvas before the next
    ''' call overwrites it. The strips are 650 px tall and start 645 px apart, so each one overlaps
    ''' the one above by 5 px.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Form92.Close()
        Form93.Close()
        Form92.Show()
        gc.FillRectangle(Brushes.White, 0, 0, 1300, 1935)
        Dim pa1 As Integer = 0
        mon1()
        gc.DrawImage(img, 3, pa1, 1300, 650)
        pa1 = 645
        mon2()
        gc.DrawImage(img, 3, pa1, 1300, 650)
        pa1 = 645 * 2
        mon3()
        gc.DrawImage(img, 3, pa1, 1300, 650)
        Form92.PictureBox1.Image = canvas
        Form93.Show()
    End Sub


    ''' <summary>
    ''' Closing this form closes every helper form it can open.
    ''' </summary>
    Private Sub Form71_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form92.Close()
        Form93.Close()
        Form94.Close()
        Form95.Close()
        Form15.Close()
        Form34.Close()
        Form54.Close()
    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim res As DialogResult

        res = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If res = DialogResult.Yes Then
            With PictureBox1
                ' Passing True keeps the copied image on the clipboard after the program exits.
                If Not .Image Is Nothing Then Clipboard.SetDataObject(.Image, True)
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
