' Builds problem 6 of a graphing worksheet for y = a/x limited to a domain, and handles the form's
' buttons. mon6 draws a labelled grid and a value-table header, picks a coefficient and a domain,
' and draws only the part of the curve inside the domain, with open or filled endpoints. It stores
' the question in monkotas(11) and the y range answer in monkotas(12). Button8 runs mon1 through
' mon6 in order to lay six problems out on one sheet for Form87. Button7 draws the answer for the
' problem recorded in monnum.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Partial Public Class Form86
    Inherits System.Windows.Forms.Form

    Public Sub mon6()
        Dim syo As Integer
        Dim syoz As Integer
        Dim ns(10) As Integer
        Dim seki As Integer
        Dim sekiw As String
        Dim ss() As Integer
        Dim gag As Integer
        Dim n As Integer
        Dim N1 As Integer
        Dim m As Integer
        Dim ms() As String

        ReDim ss(2)
        ReDim ms(6)
        ' Button7 reads monnum to choose which answer figure and monkotas entry to show.
        monnum = 6
        ' These offsets shift the first grid; they are reset to -45/-35 before the pg figure is
        ' drawn, and all pixel maths below uses the current values.
        syo = 25
        syoz = 28

        Dim pen As New Pen(Color.Black, 1) With {
                        .DashStyle = DashStyle.Dot
                }

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Dim i As Integer
        ' 21 dotted lines each way, 25 px apart, form a 500 px square spanning -10..10 on both
        ' axes, so one unit is 25 px and the origin sits at (300+syo, 320+syoz).
        For i = 0 To 20
            g2.DrawLine(pen, 50 + syo, 70 + i * 25 + syoz, 550 + syo, 70 + i * 25 + syoz)
            g2.DrawLine(pen, 50 + syo + i * 25, 70 + syoz, 50 + i * 25 + syo, 570 + syoz)
        Next i

        g2.DrawLine(pen3b, 50 + syo, 320 + syoz, 550 + syo, 320 + syoz) 'x軸
        g2.DrawLine(pen3b, 50 + syo + 250, 70 + syoz, 300 + syo, 570 + syoz) 'y軸

        '幅5，長さ500
        g2.DrawString("5", fntg, Brushes.Black, 280 + syo, 183 + syoz)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + syo, 433 + syoz)

        g2.DrawString("5", fntg, Brushes.Black, 415 + syo, 324 + syoz)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + syo, 324 + syoz)

        g2.DrawString("O", fntg, Brushes.Black, 280 + syo, 324 + syoz)

        g2.DrawString("x", fntge, Brushes.Black, 553 + syo, 306 + syoz)
        g2.DrawString("y", fntge, Brushes.Black, 293 + syo, 45 + syoz)

        '貼付
        g.DrawImage(img2, -20, -10, 600, 600)

        'x軸 m目盛り
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        ' m is 1 here, which lifts the x and y row labels by one pixel.
        m = 60 - 59
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - m)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - m)

        m = 6
        ' N1 is 1 or 2, so the header shows x = (i-4)*N1 for i = 0..8, e.g. -8, -6, ..., 8 when N1
        ' = 2; entries for 0 and above are nudged 8 px right.
        N1 = rnd.Next(1, 3)
        For i = 0 To 8
            If i > 3 Then
                g4.DrawString(((i - 4) * N1).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, m)
            Else
                g4.DrawString(((i - 4) * N1).ToString, fnt, Brushes.Black, 65 + 60 * i, m)
            End If
        Next

        ' seki is the numerator a in y = a/x, taken from 1..10 or 12, since 11 never occurs; a
        ' random sign is then applied.
        Select Case rnd.Next(0, 11)
            Case 0
                seki = 1
            Case 1
                seki = 2
            Case 2
                seki = 3
            Case 3
                seki = 4
            Case 4
                seki = 5
            Case 5
                seki = 6
            Case 6
                seki = 7
            Case 7
                seki = 8
            Case 8
                seki = 9
            Case 9
                seki = 10
            Case 10
                seki = 12
        End Select

        If rnd.Next(0, 2) < 1 Then

            seki = seki
        Else
            seki = -1 * seki
        End If

        If seki < 0 Then
            sekiw = "-"
        Else
            sekiw = ""
        End If

        ' |seki|/x is wrapped in "#" marks with a leading "-" for negative seki, the same "#n/d#"
        ' form the answer fractions use below.
        monkotas(11) = "y=" & sekiw & "#" & Math.Abs(seki).ToString & "/x#"

        syo = -45
        syoz = -35

        '範囲選択
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Do
            Do
                ' ns(1) is drawn from 1..5 and ns(2) from 3..9, redrawn until they are at least 3
                ' apart, e.g. 2 and 6.
                ns(1) = rnd.Next(1, 6)
                ns(2) = rnd.Next(3, 10)
            Loop Until ns(2) - ns(1) >= 3

            ' Half the time the domain moves to negative x by negating and swapping, so ns(1)
            ' stays the smaller end: 2,6 becomes -6,-2. Both ends share a sign, so 0 is never
            ' inside the domain.
            If rnd.Next(0, 2) < 1 Then
                ns(1) = -1 * ns(1)
                ns(2) = -1 * ns(2)

                ns(3) = ns(1)
                ns(1) = ns(2)
                ns(2) = ns(3)

            End If
            ' These are the y values at the ends, rounded to Integer. The outer loop retries until
            ' both lie strictly inside ±10, so the endpoints fall on the grid; for example seki=12
            ' with ns(1)=1 gives 12 and is rejected.
            ns(3) = seki / ns(1)
            ns(4) = seki / ns(2)
        Loop Until ns(3) > -10 And ns(3) < 10 And ns(4) > -10 And ns(4) < 10

        ' Maps x to pixels as 50+syo+(x+10)*25; with syo=-45, x=2 maps to 305.
        ns(5) = 50 + syo + (ns(1) + 10) * 25
        ns(6) = 50 + syo + (ns(2) + 10) * 25

        ' The unrounded quotient is used, so fractional y values land at their true height: seki=6
        ' and x=4 give 320-35-37.5 = 247.5, which is stored as 248.
        ns(7) = 320 + syoz - seki / ns(1) * 25
        ns(8) = 320 + syoz - seki / ns(2) * 25

        'グラフを書く
        graphwrite(syo, syoz, seki)

        ' Once graphwrite has drawn the curve, these fills paint white everything left of ns(5)
        ' and from ns(6) rightward, keeping only the domain's part. The fills also erase the grid,
        ' which is why the grid and axes are drawn again below.
        pg.FillRectangle(Brushes.White, 0, 0, ns(5), 600)
        pg.FillRectangle(Brushes.White, ns(6), 0, 600, 600)

        '格子を書く
        For i = 0 To 20
            pg.DrawLine(pen, 50 + syo, 70 + i * 25 + syoz, 550 + syo, 70 + i * 25 + syoz)
            pg.DrawLine(pen, 50 + syo + i * 25, 70 + syoz, 50 + i * 25 + syo, 570 + syoz)
        Next i

        pg.DrawLine(pen3b, 50 + syo, 320 + syoz, 550 + syo, 320 + syoz) 'x軸
        pg.DrawLine(pen3b, 50 + syo + 250, 70 + syoz, 300 + syo, 570 + syoz) 'y軸

        '幅5，長さ500
        pg.DrawString("5", fntg, Brushes.Black, 280 + syo, 183 + syoz)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + syo, 433 + syoz)

        pg.DrawString("5", fntg, Brushes.Black, 415 + syo, 324 + syoz)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + syo, 324 + syoz)

        pg.DrawString("O", fntg, Brushes.Black, 280 + syo, 324 + syoz)

        pg.DrawString("x", fntge, Brushes.Black, 553 + syo, 306 + syoz)
        pg.DrawString("y", fntge, Brushes.Black, 293 + syo, 45 + syoz)


        ' Each end is chosen on its own: an open circle (white fill plus outline) means strict
        ' "<", and a filled dot means "≦".
        gag = rnd.Next(0, 2)
        Select Case gag
            Case 0

                ms(1) = "＜"
                pg.FillEllipse(Brushes.White, ns(5) - 4, ns(7) - 4, 8, 8)
                pg.DrawArc(pen1b, ns(5) - 4, ns(7) - 4, 8, 8, 0, 360)
                ' With the domain on one side of zero, y = seki/x is monotonic there. It decreases
                ' for positive seki, so the lower x bound gives the upper y bound and the sign
                ' flips to ＞/≧; for negative seki it increases and the sign is kept.
                If seki < 0 Then
                    ms(4) = "＜"
                Else
                    ms(4) = "＞"
                End If

            Case 1
                ms(1) = "≦"
                pg.FillEllipse(Brushes.Black, ns(5) - 4, ns(7) - 4, 8, 8)
                If seki < 0 Then
                    ms(4) = "≦"
                Else
                    ms(4) = "≧"
                End If
        End Select

        gag = rnd.Next(0, 2)
        Select Case gag
            Case 0


                ms(2) = "＜"
                pg.FillEllipse(Brushes.White, ns(6) - 4, ns(8) - 4, 8, 8)
                pg.DrawArc(pen1b, ns(6) - 4, ns(8) - 4, 8, 8, 0, 360)

                If seki < 0 Then
                    ms(5) = "＜"
                Else
                    ms(5) = "＞"
                End If

            Case 1

                ms(2) = "≦"
                pg.FillEllipse(Brushes.Black, ns(6) - 4, ns(8) - 4, 8, 8)
                If seki < 0 Then
                    ms(5) = "≦"
                Else
                    ms(5) = "≧"
                End If

        End Select


        ' ms(3) is the domain text, e.g. "(2<x≦6)".
        ms(3) = "(" & ns(1).ToString & ms(1) & "x" & ms(2) & ns(2).ToString & ")"

        ' ss(1)/ss(2) is the y value at ns(1) as the fraction seki/ns(1). The denominator is made
        ' positive so the sign sits only in the numerator.
        ss(1) = seki
        ss(2) = ns(1)
        If ss(2) < 0 Then
            ss(1) = -1 * ss(1)
            ss(2) = -1 * ss(2)
        End If
        gag = 1
        ' A brute-force gcd: gag ends as the largest n up to 100 that divides both, and both
        ' magnitudes are at most 12. For example 6/4 gives gag 2, which reduces to 3/2.
        For n = 1 To 100
            If ss(1) Mod n = 0 And ss(2) Mod n = 0 Then gag = n
        Next

        ss(1) = ss(1) / gag
        ss(2) = ss(2) / gag

        If ss(1) > 0 Then
            sekiw = ""
        Else
            sekiw = "-"
        End If

        ' A whole-number result prints with its own sign; otherwise the sign goes before the "#"
        ' fraction, e.g. "-#3/2#".
        If ss(2) = 1 Then
            ms(6) = ss(1).ToString & ms(4) & "y"
        Else
            ms(6) = sekiw & "#" & Math.Abs(ss(1)).ToString & "/" & ss(2).ToString & "#" & ms(4) & "y"
        End If

        ' The same reduction is applied to the y value at ns(2) and appended after ms(5). For
        ' seki=6 on 2<x≦6 the answer reads "3＞y≧1".
        ss(1) = seki
        ss(2) = ns(2)
        If ss(2) < 0 Then
            ss(1) = -1 * ss(1)
            ss(2) = -1 * ss(2)
        End If
        gag = 1
        For n = 1 To 100
            If ss(1) Mod n = 0 And ss(2) Mod n = 0 Then gag = n
        Next

        ss(1) = ss(1) / gag
        ss(2) = ss(2) / gag

        If ss(1) > 0 Then
            sekiw = ""
        Else
            sekiw = "-"
        End If

        If ss(2) = 1 Then
            ms(6) = ms(6) & ms(5) & ss(1).ToString
        Else
            ms(6) = ms(6) & ms(5) & sekiw & "#" & Math.Abs(ss(1)).ToString & "/" & ss(2).ToString & "#"
        End If

        ' monkotas(12) is the answer Button7 shows for problem 6, and monkotas(11) gains the
        ' domain to become the full function label.
        monkotas(12) = ms(6)
        monkotas(11) = monkotas(11) & ms(3)

        gc6.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img

        Dim s As String = "　関数" & monkotas(11) & "のグラフを書き，yの変域を求めなさい。"
        gyou2(0, 0, "６．", 5)
        gyou2(20, 0, s, 20)
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Each of the three forms is closed and then shown again.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Form54.Close()
        Form54.Show()
        Form34.Close()
        Form34.Show()
        Form14.Close()
        Form14.Show()
    End Sub

    ''' <summary>
    ''' Draws the answer for the problem in monnum: its number, its kotacan figure and
    ''' monkotas(2*monnum). The odd-numbered entries hold the questions.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim sy As Integer

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        ' sy stays 0 here, so each number is drawn at the top edge.
        Select Case monnum
            Case 1
                g3.DrawString("１．", fnt, Brushes.Black, 0, sy)
                g3.DrawImage(kotacan1, 0, 70, 300, 300)
                gyou23(50, 30, monkotas(2), 10)

            Case 2
                g3.DrawString("２．", fnt, Brushes.Black, 0, sy)
                g3.DrawImage(kotacan2, 2, 70, 300, 300)
                gyou23(50, 30, monkotas(4), 10)
            Case 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, sy)
                g3.DrawImage(kotacan3, 0, 70, 300, 300)
                gyou23(50, 30, monkotas(6), 10)
            Case 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, sy)
                g3.DrawImage(kotacan4, 0, 70, 300, 300)
                gyou23(50, 30, monkotas(8), 10)
            Case 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, sy)
                g3.DrawImage(kotacan5, 0, 70, 300, 300)
                gyou23(50, 30, monkotas(10), 10)
            Case 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, sy)
                g3.DrawImage(kotacan6, 0, 70, 300, 300)
                gyou23(50, 30, monkotas(12), 10)
        End Select
        PictureBox3.Image = img3
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Form87.Close()
        Form88.Close()

        ' The sheet has two columns of three problems: rows start at 15, 665 and 1290, and the
        ' second column starts at x 675. Each figure goes at 40+sy and each label at 50+sy.
        gc.FillRectangle(Brushes.White, 0, 0, 1300, 1935)

        gyouc(0, 0, "　それぞれの関数のグラフを書き，yの変域を求めなさい。", 60)

        Dim sy As Integer
        Dim syx As Integer

        sy = 0 + 15
        ' Each monN call refreshes its monkotas question entry, so the figure in img2 and the
        ' label are placed right after that call, before the next one runs.
        mon1()
        gc.DrawImage(img2, 0, 40 + sy, 600, 600)
        gyouc(0, 50 + sy, "１．" & monkotas(1), 20)


        sy = 650 + 15
        mon2()
        gc.DrawImage(img2, 0, 40 + sy, 600, 600)
        gyouc(0, 50 + sy, "２．" & monkotas(3), 20)

        sy = 1275 + 15
        mon3()
        gc.DrawImage(img2, 0, 40 + sy, 600, 600)
        gyouc(0, 50 + sy, "３．" & monkotas(5), 20)

        syx = 600 + 75
        sy = 0 + 15
        mon4()
        gc.DrawImage(img2, syx, 40 + sy, 600, 600)
        gyouc(syx, 50 + sy, "４．" & monkotas(7), 20)

        sy = 650 + 15
        mon5()
        gc.DrawImage(img2, syx, 40 + sy, 600, 600)
        gyouc(syx, 50 + sy, "５．" & monkotas(9), 20)

        sy = 1275 + 15
        ' mon6 runs last and leaves monnum at 6, so a later Button7 shows problem 6's answer.
        mon6()
        gc.DrawImage(img2, syx, 40 + sy, 600, 600)
        gyouc(syx, 50 + sy, "６．" & monkotas(11), 20)

        gc.DrawLine(pen1b, 650, 50, 650, 1935)

        ' canvas holds the finished sheet, which Form87 can print or copy.
        Form87.PictureBox1.Image = canvas
        Form87.Show()
        Form88.Show()
    End Sub

    ''' <summary>
    ''' Closing this form also closes each helper form it opens.
    ''' </summary>
    Private Sub Form86_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form87.Close()
        Form88.Close()
        Form54.Close()
        Form34.Close()
        Form14.Close()
    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        ' Yes copies the image with copy set to True, so it stays on the clipboard after the
        ' program exits; the success message is shown even when there is no image.
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

    ''' <summary>
    ''' Works the same as PictureBox1's handler, but for the answer picture.
    ''' </summary>
    Private Sub PictureBox3_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseClick
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox3
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
