' Builds problem 6 of an inverse-proportion worksheet and the sheet that gathers all six problems.
' mon6 picks a random function y = a/x, reduces it and keeps it apart from the functions held in
' monkotas(25) to (29). It draws a blank labelled grid into img2, an x-value table on g4 and the
' answer graph on pg through graphwrite. It then writes the question text. Button8 calls mon1 to
' mon6 in turn and copies each fresh img2 into a two-column canvas shown on Form72. Button7 shows
' the answer image chosen by monnum, and clicks on either picture copy its image to the clipboard.
Partial Public Class Form71
    Inherits System.Windows.Forms.Form

    '関数のグラフカンバス

    '関数グラフ

    '解答

    '関数解説図

    '■反比例６■
    Sub mon6()
        Dim kotayomi(6) As Integer
        '一次関数変数
        Dim enx As Integer
        Dim eny As Integer

        'offset
        Dim ofs_x As Integer
        Dim ofs_y As Integer

        Dim c1 As Integer
        Dim n1 As Integer
        Dim n2 As Integer
        Dim n3 As Integer
        Dim n4 As Integer
        Dim sg As String

        ' Button7 reads monnum to choose which answer image to show, so it must name the problem
        ' drawn last.
        monnum = 6

        ' These offsets move the 500-pixel grid on g2 so that the origin lands at (325, 348).
        ofs_x = 25
        ofs_y = 28

        Dim pen3 As Pen = New Pen(Color.Black, 1)
        pen3.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot


        ' Clears the answer pane, so an answer from the earlier problem is not left beside the new
        ' question.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)


        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' Draws 21 dotted lines each way, 25 px apart, giving a 20 by 20 grid; the axes below lie
        ' on line index 10 (50 + 250 = 300, 70 + 250 = 320).
        For con1 = 0 To 20 Step 1
            g2.DrawLine(pen3, 50 + ofs_x, 70 + con1 * 25 + ofs_y, 550 + ofs_x, 70 + con1 * 25 + ofs_y)
            g2.DrawLine(pen3, 50 + ofs_x + con1 * 25, 70 + ofs_y, 50 + con1 * 25 + ofs_x, 570 + ofs_y)
        Next

        g2.DrawLine(pen3b, 50 + ofs_x, 320 + ofs_y, 550 + ofs_x, 320 + ofs_y)
        g2.DrawLine(pen3b, 50 + ofs_x + 250, 70 + ofs_y, 300 + ofs_x, 570 + ofs_y)

        ' Each tick label sits five cells (125 px) from the origin, so one cell is one unit; for
        ' example the x label 5 is at 300 + 125 minus a small text offset.
        g2.DrawString("5", fntg, Brushes.Black, 280 + ofs_x, 183 + ofs_y)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + ofs_x, 433 + ofs_y)
        g2.DrawString("5", fntg, Brushes.Black, 415 + ofs_x, 324 + ofs_y)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + ofs_x, 324 + ofs_y)
        g2.DrawString("O", fntg, Brushes.Black, 280 + ofs_x, 324 + ofs_y)
        g2.DrawString("x", fntge, Brushes.Black, 553 + ofs_x, 306 + ofs_y)
        g2.DrawString("y", fntge, Brushes.Black, 293 + ofs_x, 45 + ofs_y)

        ' The grid image is drawn onto g shifted 20 px up and left.
        g.DrawImage(img2, -20, -20, 600, 600)

        '--式カンバス--
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)

        ' Frames the value table: rows split at y = 40 and 100, and x = 54 separates the x/y
        ' header column from the values.
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)

        g4.DrawLine(pen2b, 54, 0, 54, 100)

        n1 = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - n1)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - n1)


        n1 = 6

        ' n2 is 1 or 2 and sets the step of the x row; (con1 - 4) * n2 gives -4 to 4, or -8, -6, …
        ' 8 when n2 = 2.
        n2 = rnd.Next(1, 3)

        For con1 = 0 To 8 Step 1

            ' Columns are 60 px apart; from the value 0 onward (con1 >= 4) each entry is moved 8
            ' px further right.
            If con1 <= 3 Then
                g4.DrawString(((con1 - 4) * n2).ToString, fnt, Brushes.Black, 65 + 60 * con1, n1)

            Else
                g4.DrawString(((con1 - 4) * n2).ToString, fnt, Brushes.Black, 65 + 60 * con1 + 8, n1)
            End If
        Next


        '----------
        Do

            n1 = rnd.Next(1, 82)

            ' Picks the numerator's size as one of the twenty listed values, each with chance
            ' 1/20.
            Select Case rnd.Next(0, 20)

                Case 0
                    n1 = 1
                Case 1
                    n1 = 2
                Case 2
                    n1 = 3
                Case 3
                    n1 = 4
                Case 4
                    n1 = 5
                Case 5
                    n1 = 6
                Case 6
                    n1 = 8
                Case 7
                    n1 = 9
                Case 8
                    n1 = 10
                Case 9
                    n1 = 12
                Case 10
                    n1 = 15
                Case 11
                    n1 = 16
                Case 12
                    n1 = 18
                Case 13
                    n1 = 20
                Case 14
                    n1 = 21
                Case 15
                    n1 = 24
                Case 16
                    n1 = 25
                Case 17
                    n1 = 27
                Case 18
                    n1 = 30
                Case 19
                    n1 = 32


            End Select

            n2 = rnd.Next(1, 4)

            ' c1 runs from 0 to 10, so the denominator is 1 with chance 9/11 and 2 or 3 with
            ' chance 1/11 each.
            c1 = rnd.Next(0, 11)


            If c1 >= 0 And c1 <= 8 Then
                n2 = 1


            ElseIf c1 = 9 Then
                n2 = 2
            ElseIf c1 = 10 Then
                n2 = 3


            End If

            ' Flips the sign with even odds, so the graph can fall in the first and third
            ' quadrants or in the second and fourth.
            If rnd.Next(0, 2) < 1 Then

                n1 = n1
            Else
                n1 = -1 * n1
            End If

            'n1とn2をそれらの最大公約数で割る。
            n4 = 1
            ' n4 ends as the largest common divisor up to 32; for example -18 and 3 share 1 and 3,
            ' so n4 = 3 and the pair becomes -6 and 1.
            For con1 = 1 To 32 Step 1
                If n1 Mod con1 = 0 And n2 Mod con1 = 0 Then
                    n4 = con1

                End If
            Next
            n1 = n1 / n4
            n2 = n2 / n4


            ' The pair is stored as a "n1,n2" key; the loop draws again while the key matches any
            ' of monkotas(25) to (29).
            monkotas(30) = n1.ToString & "," & n2.ToString

        Loop Until monkotas(30) <> monkotas(26) And monkotas(30) <> monkotas(25) And monkotas(30) <> monkotas(27) And monkotas(30) <> monkotas(28) And monkotas(30) <> monkotas(29)

        n1 = n1
        n2 = n2

        '分子と分母を既約分数にする。
        n4 = 1
        For con1 = 1 To 100 Step 1

            If n1 Mod con1 = 0 And n2 Mod con1 = 0 Then
                n4 = con1
            Else
                n4 = n4

            End If

        Next

        n1 = n1 / n4
        n2 = n2 / n4


        ' The sign is split off so that only the magnitude appears between the # markers.
        If n1 < 0 Then
            sg = "-"
        Else
            sg = ""
        End If

        ' For example n1 = 5 and n2 = 2 give "y=#5/2x#"; with n2 = 1 the next line shortens -6 to
        ' "y=-#6/x#".
        monkotas(6) = "y=" & sg & "#" & Math.Abs(n1).ToString & "/" & n2.ToString & "x#"
        If n2 = 1 Then monkotas(6) = "y=" & sg & "#" & Math.Abs(n1).ToString & "/x#"

        ''''グラフ''''

        'offset
        ofs_x = -45
        ' The answer graph on pg uses its own offset, which puts its origin at (255, 285).
        ofs_y = -35

        '表示カンバス
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        '格子
        For con1 = 0 To 20 Step 1
            pg.DrawLine(pen3, 50 + ofs_x, 70 + con1 * 25 + ofs_y, 550 + ofs_x, 70 + con1 * 25 + ofs_y)
            pg.DrawLine(pen3, 50 + ofs_x + con1 * 25, 70 + ofs_y, 50 + con1 * 25 + ofs_x, 570 + ofs_y)
        Next

        pg.DrawLine(pen3b, 50 + ofs_x, 320 + ofs_y, 550 + ofs_x, 320 + ofs_y)
        pg.DrawLine(pen3b, 50 + ofs_x + 250, 70 + ofs_y, 300 + ofs_x, 570 + ofs_y)


        pg.DrawString("5", fntg, Brushes.Black, 280 + ofs_x, 183 + ofs_y)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + ofs_x, 433 + ofs_y)
        pg.DrawString("5", fntg, Brushes.Black, 415 + ofs_x, 324 + ofs_y)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + ofs_x, 324 + ofs_y)
        pg.DrawString("O", fntg, Brushes.Black, 280 + ofs_x, 324 + ofs_y)

        'グラフ描画

        graphwrite(ofs_x, ofs_y, n1 / n2)

        ' The axis letters are drawn after graphwrite, so the curve cannot paint over them.
        pg.DrawString("x", fntge, Brushes.Black, 553 + ofs_x, 306 + ofs_y)
        pg.DrawString("y", fntge, Brushes.Black, 293 + ofs_x, 45 + ofs_y)


        ' Copies the finished answer drawing, scaled to 600 by 600, onto gc6.
        gc6.DrawImage(pic, 0, 0, 600, 600)

        PictureBox1.Image = img

        Dim sk As String

        sk = "　関数" & monkotas(6) & "のグラフを書きなさい。"
        ' The problem number goes at x = 0 and the question sentence, built from monkotas(6), at x
        ' = 20.
        gyou2(0, 0, "６．", 5)
        gyou2(20, 0, sk, 20)
        ' Only pen3 is created here, so only it is disposed; pen3b and the fonts are shared.
        pen3.Dispose()
    End Sub


    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' Each form is closed before Show, so it opens again as a new window rather than only
        ' coming to the front.
        Form54.Close()
        Form54.Show()
        Form34.Close()
        Form34.Show()
    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click


        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        ' gyou3 is never assigned, so the number label is drawn at y = 0 above the 300 by 300
        ' answer image at y = 30.
        Dim gyou3 As Integer
        ' If monnum is outside 1 to 6, the pane stays blank.
        Select Case monnum

            Case 1
                g3.DrawString("１．", fnt, Brushes.Black, 0, gyou3)
                g3.DrawImage(kotacan1, 0, 30, 300, 300)
            Case 2
                g3.DrawString("２．", fnt, Brushes.Black, 0, gyou3)
                g3.DrawImage(kotacan2, 2, 30, 300, 300)
            Case 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, gyou3)
                g3.DrawImage(kotacan3, 0, 30, 300, 300)
            Case 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, gyou3)
                g3.DrawImage(kotacan4, 0, 30, 300, 300)
            Case 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, gyou3)
                g3.DrawImage(kotacan5, 0, 30, 300, 300)
            Case 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, gyou3)
                g3.DrawImage(kotacan6, 0, 30, 300, 300)
        End Select
        PictureBox3.Image = img3

    End Sub


    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        Form72.Close()
        Form73.Close()

        ' The sheet has two columns at x = 0 and x = 675, with rows at y offsets 15, 665 and 1290;
        ' each grid goes at 40 + y2 and its label at 50 + y2.
        gc.FillRectangle(Brushes.White, 0, 0, 1300, 1935)

        gyouc(0, 0, "　それぞれの関数のグラフを書きなさい。", 60)

        Dim y1 As Integer
        Dim y2 As Integer

        y2 = 15
        ' Each monN call redraws the shared img2, so its DrawImage must follow right after it,
        ' before the next problem is generated.
        mon1()
        gc.DrawImage(img2, 0, 40 + y2, 600, 600)
        gyouc(0, 50 + y2, ("１．" & monkotas(1)), 10)

        y2 = 665
        mon2()
        gc.DrawImage(img2, 0, 40 + y2, 600, 600)
        gyouc(0, 50 + y2, ("２．" & monkotas(2)), 10)

        y2 = 1290
        mon3()
        gc.DrawImage(img2, 0, 40 + y2, 600, 600)
        gyouc(0, 50 + y2, ("３．" & monkotas(3)), 10)

        '-----
        y1 = 675
        y2 = 15
        mon4()
        gc.DrawImage(img2, y1, 40 + y2, 600, 600)
        gyouc(y1, 50 + y2, ("４．" & monkotas(4)), 10)

        y2 = 665
        mon5()
        gc.DrawImage(img2, y1, 40 + y2, 600, 600)
        gyouc(y1, 50 + y2, ("５．" & monkotas(5)), 10)

        y2 = 1290
        mon6()
        gc.DrawImage(img2, y1, 40 + y2, 600, 600)
        gyouc(y1, 50 + y2, ("６．" & monkotas(6)), 10)

        ' Vertical rule between the two columns.
        gc.DrawLine(pen1b, 650, 50, 650, 1935)

        ' Form72 and Form73 were closed above, so they open again showing the new canvas.
        Form72.PictureBox1.Image = canvas

        Form72.Show()
        Form73.Show()

    End Sub

    ''' <summary>
    ''' Closes the companion forms too, so none stays open after this one.
    ''' </summary>
    Private Sub Form71_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form72.Close()
        Form73.Close()
        Form54.Close()
        Form34.Close()

    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick

        Dim res As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Information)

        If res = DialogResult.Yes Then
            With PictureBox1
                'PictureBox1の画像をクリップボードにコピーする
                If Not .Image Is Nothing Then
                    ' The second argument True keeps the image on the clipboard after the program
                    ' exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If


    End Sub

    Private Sub PictureBox3_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseClick

        Dim res As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Information)

        If res = DialogResult.Yes Then
            With PictureBox3
                'PictureBox3の画像をクリップボードにコピーする
                If Not .Image Is Nothing Then
                    ' Same clipboard copy as for PictureBox1, applied to the answer pane.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub

End Class
