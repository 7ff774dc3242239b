' Generates and draws worksheet problem 5, an inverse-proportion exercise y=a/x. mon5 picks a
' random reduced coefficient itig/sh2 and fills a nine-column x/y table with values. It then
' blanks three cells labelled ア, イ and ウ, and stores their answers and the formula as strings in
' monkotas(1) to (4). Drawing goes through form-level surfaces: g and g2 for the empty graph grid,
' g4 for the table, g44 for the answer row, and pg for the answer graph. img is attached to
' PictureBox1 at the end, and Button6 moves on to mon6.
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.ControlChars

Partial Public Class Form61
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each call rebuilds everything from fresh random numbers. Every later drawing and answer
    ''' string depends on three choices: the x step nnn, the coefficient pair itig/sh2, and the
    ''' blank columns in hyoq.
    ''' </summary>
    Public Sub mon5()
        'y=a/xの計算
        Dim s5 As Integer
        Dim t5 As Integer
        Dim hyoq(6) As Integer
        Dim itig As Integer
        Dim xlx As Integer
        Dim yly As Integer
        Dim aby As Integer

        monnum = 5
        ' s5 and t5 shift the whole 500-pixel grid so its origin lands at (300+s5, 320+t5). The
        ' answer graph later repeats the same drawing with other offsets.
        s5 = 25
        t5 = 28
        Dim pe1 As New Pen(Color.Black, 1.0F)
        pe1.DashStyle = Drawing2D.DashStyle.Dot

        g3.FillRectangle(Brushes.White, 0, 0, Me.PictureBox3.Width, Me.PictureBox3.Height)
        Me.PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' There are 21 lines each way at 25-pixel spacing, making a 20-by-20 grid with one cell
        ' per unit. The middle-line axes therefore span -10 to 10, and the labels 5 and -5 sit 125
        ' pixels from O.
        For ss5 As Integer = 0 To 20

            g2.DrawLine(pe1, 50 + s5, 70 + ss5 * 25 + t5, 550 + s5, 70 + ss5 * 25 + t5)
            g2.DrawLine(pe1, 50 + s5 + ss5 * 25, 70 + t5, 50 + ss5 * 25 + s5, 570 + t5)
        Next
        g2.DrawLine(pen3b, 50 + s5, 320 + t5, 550 + s5, 320 + t5)
        g2.DrawLine(pen3b, 50 + s5 + 250, 70 + t5, 300 + s5, 570 + t5)
        g2.DrawString("5", fntg, Brushes.Black, 280 + s5, 183 + t5)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + s5, 433 + t5)
        g2.DrawString("5", fntg, Brushes.Black, 415 + s5, 324 + t5)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + s5, 324 + t5)
        g2.DrawString("O", fntg, Brushes.Black, 280 + s5, 324 + t5)

        g2.DrawString("x", fntge, Brushes.Black, 553 + s5, 306 + t5)
        g2.DrawString("y", fntge, Brushes.Black, 293 + s5, 45 + t5)
        ' img2 is drawn onto g scaled into a 400-by-400 area at (100,160).
        g.DrawImage(img2, 100, 160, 400, 400)

        'モンキー問題を表示

        'monkotas(1)の表
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        ' The table frame has rows split at y=40 and a header column ending at x=54.
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)

        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        Dim x1 As Integer = 1

        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - x1)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - x1)


        x1 = 6

        ' nnn is the x step, so the x row reads -4·nnn up to 4·nnn. With Next's exclusive upper
        ' bound it is 1 or 2; for example, nnn=2 gives -8, -6, …, 8.
        Dim nnn As Integer = rnd.Next(1, 3)
        For s0 As Integer = 0 To 8
            ' Columns from x=0 onward shift 8 pixels right because they have no minus sign taking
            ' up space.
            If s0 > 3 Then
                g4.DrawString(((s0 - 4) * nnn).ToString, fnt, Brushes.Black, 65 + 60 * s0 + 8, x1)
            Else
                g4.DrawString(((s0 - 4) * nnn).ToString, fnt, Brushes.Black, 65 + 60 * s0, x1)
            End If
        Next

        Dim sh2 As Integer
        Dim xx As Integer
        Dim xz As Integer
        Dim xy As Integer
        Dim xs As Integer
        ' Repeats until the coefficient, stored as "itig,sh2", differs from each of the strings in
        ' monkotas(25) to (28).
        Do
            ' The 20 cases cover Next(0,20)'s results 0 to 19. They give magnitudes up to 32 with
            ' many small divisors, so table values often reduce to whole numbers.
            Select Case rnd.Next(0, 20)
                Case 0
                    itig = 1
                Case 1
                    itig = 2
                Case 2
                    itig = 3
                Case 3
                    itig = 4
                Case 4
                    itig = 5
                Case 5
                    itig = 6
                Case 6
                    itig = 8
                Case 7
                    itig = 9
                Case 8
                    itig = 10
                Case 9
                    itig = 12
                Case 10
                    itig = 15
                Case 11
                    itig = 16
                Case 12
                    itig = 18
                Case 13
                    itig = 20
                Case 14
                    itig = 21
                Case 15
                    itig = 24
                Case 16
                    itig = 25
                Case 17
                    itig = 27
                Case 18
                    itig = 30
                Case 19
                    itig = 32

            End Select

            sh2 = rnd.Next(1, 4)

            ' The earlier Next(1,4) draw is always replaced here. xx from 0 to 8 makes sh2=1, 9
            ' makes 2 and 10 makes 3, so the coefficient is whole about nine times in eleven.
            xx = rnd.Next(0, 11)
            If 0 <= xx And xx <= 8 Then
                sh2 = 1
            ElseIf xx = 9 Then
                sh2 = 2
            ElseIf xx = 10 Then
                sh2 = 3
            End If

            If rnd.Next(0, 2) < 1 Then
                itig = itig
            Else
                itig = -1 * itig
            End If

            xy = 1
            ' Keeps the largest common divisor up to 32. Because |itig| is at most 32 this is the
            ' gcd, and VB's Mod gives 0 for negative multiples too. Example: itig=-12 and sh2=3
            ' give xy=3 and the pair -4,1, meaning y=-4/x.
            For xz = 1 To 32
                If itig Mod xz = 0 And sh2 Mod xz = 0 Then
                    xy = xz
                End If
            Next

            itig = CInt(itig / xy)
            sh2 = CInt(sh2 / xy)

            monkotas(29) = itig.ToString & "," & sh2.ToString
        Loop Until monkotas(29) <> monkotas(26) And monkotas(29) <> monkotas(25) And monkotas(29) <> monkotas(27) And monkotas(29) <> monkotas(28)

        'モンキー問題を表示
        For s0 As Integer = 0 To 8
            ' Column 4 is x=0, where y is undefined. It keeps the previous xlx and yly, which Case
            ' 4 never reads.
            If s0 = 4 Then
            Else
                ' Builds y = itig/(sh2·x) as the fraction xlx/yly. The sign is moved to the
                ' numerator so the denominator stays positive.
                xlx = itig
                yly = sh2 * (s0 - 4) * nnn
                If yly < 0 Then
                    xlx = -1 * xlx
                    yly = -1 * yly
                End If

                xy = 1
                ' itig and sh2 are already coprime, so the common factor divides x, which is at
                ' most 8, and scanning to 16 finds it. Example: itig=8, sh2=3, nnn=1, s0=2 gives
                ' yly=-6, which flips to -8/6 and reduces by 2 to -4/3.
                For xz = 1 To 16
                    If xlx Mod xz = 0 And yly Mod xz = 0 Then
                        xy = xz
                    End If
                Next
                xlx = CInt(xlx / xy)
                yly = CInt(yly / xy)
            End If

            Select Case s0

                Case 0 To 3

                    ' A whole-number y is printed directly. It moves 8 pixels left for each
                    ' character beyond the first, with the minus sign counted.
                    If yly = 1 Then
                        Select Case xlx.ToString.Length
                            Case 1
                                g4.DrawString(xlx.ToString, fnt, Brushes.Black, 65 + 60 * s0 + 8, 50 + x1)
                            Case 2
                                g4.DrawString(xlx.ToString, fnt, Brushes.Black, 65 + 60 * s0 + 8 - 8, 50 + x1)
                            Case 3
                                g4.DrawString(xlx.ToString, fnt, Brushes.Black, 65 + 60 * s0 + 8 - 16, 50 + x1)
                            Case 4
                                g4.DrawString(xlx.ToString, fnt, Brushes.Black, 65 + 60 * s0 + 8 - 24, 50 + x1)
                        End Select

                    Else
                        ' aby is the wider of numerator and denominator in characters, with the
                        ' sign counted on the denominator side for negatives. For -4/3 both widths
                        ' are 2, so the fraction starts 8 pixels left.
                        If xlx < 0 Then
                            xs = yly.ToString.Length + 1
                            aby = yly.ToString.Length + 1
                        Else
                            xs = yly.ToString.Length
                        End If

                        If xlx.ToString.Length > xs Then
                            aby = xlx.ToString.Length
                        Else
                            aby = xs
                        End If

                        Dim mark As String
                        If xlx >= 0 Then
                            mark = ""
                        Else
                            mark = "-"
                        End If

                        Select Case aby

                            Case 1
                                ' gyou4 receives the fraction as the sign followed by
                                ' #numerator/denominator#, the same form the answer strings below
                                ' use.
                                gyou4(65 + 60 * s0 + 8, 45, mark & "#" & Math.Abs(xlx).ToString & "/" & yly.ToString & "#", 5)
                            Case 2
                                gyou4(65 + 60 * s0 + 8 - 8, 45, mark & "#" & Math.Abs(xlx).ToString & "/" & yly.ToString & "#", 5)
                            Case 3
                                gyou4(65 + 60 * s0 + 8 - 16, 45, mark & "#" & Math.Abs(xlx).ToString & "/" & yly.ToString & "#", 5)
                            Case 4
                                gyou4(65 + 60 * s0 + 8 - 24, 45, mark & "#" & Math.Abs(xlx).ToString & "/" & yly.ToString & "#", 5)

                        End Select
                    End If
                Case 4
                    g4.DrawString("/", fnt, Brushes.Black, 65 + 60 * s0 + 8, 50 + x1)
                ' The right-hand columns use exactly the same layout rules as columns 0 to 3.
                Case 5 To 8
                    If yly = 1 Then
                        Select Case xlx.ToString.Length
                            Case 1
                                g4.DrawString(xlx.ToString, fnt, Brushes.Black, 65 + 60 * s0 + 8, 50 + x1)
                            Case 2
                                g4.DrawString(xlx.ToString, fnt, Brushes.Black, 65 + 60 * s0 + 8 - 8, 50 + x1)
                            Case 3
                                g4.DrawString(xlx.ToString, fnt, Brushes.Black, 65 + 60 * s0 + 8 - 16, 50 + x1)
                            Case 4
                                g4.DrawString(xlx.ToString, fnt, Brushes.Black, 65 + 60 * s0 + 8 - 24, 50 + x1)
                        End Select

                    Else
                        If xlx < 0 Then
                            xs = yly.ToString.Length + 1
                            aby = yly.ToString.Length + 1
                        Else
                            xs = yly.ToString.Length
                        End If

                        If xlx.ToString.Length > xs Then
                            aby = xlx.ToString.Length
                        Else
                            aby = xs
                        End If

                        Dim mark As String
                        If xlx >= 0 Then
                            mark = ""
                        Else
                            mark = "-"
                        End If
                        Select Case aby

                            Case 1
                                gyou4(65 + 60 * s0 + 8, 45, mark & "#" & Math.Abs(xlx).ToString & "/" & yly.ToString & "#", 5)
                            Case 2
                                gyou4(65 + 60 * s0 + 8 - 8, 45, mark & "#" & Math.Abs(xlx).ToString & "/" & yly.ToString & "#", 5)
                            Case 3
                                gyou4(65 + 60 * s0 + 8 - 16, 45, mark & "#" & Math.Abs(xlx).ToString & "/" & yly.ToString & "#", 5)
                            Case 4
                                gyou4(65 + 60 * s0 + 8 - 24, 45, mark & "#" & Math.Abs(xlx).ToString & "/" & yly.ToString & "#", 5)

                        End Select
                    End If
            End Select
        Next

        'ｱｲｳｴｵの枠を表示

        Do
            ' Three distinct blank columns are drawn from 0 to 7, skipping the x=0 column.
            ' Next(0,8) never yields 8, so the last column is never blanked.
            hyoq(1) = rnd.Next(0, 8)
        Loop Until hyoq(1) <> 4
        Do
            hyoq(2) = rnd.Next(0, 8)
        Loop Until hyoq(1) <> hyoq(2) And hyoq(2) <> 4
        ' hyoq(4) is only swap space. These swaps, followed by inserting the third pick, sort the
        ' three columns ascending so ア, イ and ウ run left to right.
        If hyoq(1) > hyoq(2) Then
            hyoq(4) = hyoq(2)
            hyoq(2) = hyoq(1)
            hyoq(1) = hyoq(4)
        End If

        Do
            hyoq(3) = rnd.Next(0, 8)
        Loop Until hyoq(1) <> hyoq(3) And hyoq(2) <> hyoq(3) And hyoq(3) <> 4
        If hyoq(3) < hyoq(2) Then
            hyoq(4) = hyoq(3)
            hyoq(3) = hyoq(2)
            hyoq(2) = hyoq(4)
        End If
        If hyoq(2) < hyoq(1) Then
            hyoq(4) = hyoq(2)
            hyoq(2) = hyoq(1)
            hyoq(1) = hyoq(4)
        End If

        ' A white patch covers the printed value before the empty box and its label are drawn over
        ' it.
        g4.FillRectangle(Brushes.White, 63 + 60 * hyoq(1) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * hyoq(1), 52, 47, 33)
        g4.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * hyoq(1) - 11, 50 + x1)
        g4.FillRectangle(Brushes.White, 63 + 60 * hyoq(2) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * hyoq(2), 52, 47, 33)
        g4.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * hyoq(2) - 11, 50 + x1)
        g4.FillRectangle(Brushes.White, 63 + 60 * hyoq(3) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * hyoq(3), 52, 47, 33)
        g4.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * hyoq(3) - 11, 50 + x1)

        g.DrawImage(img4, 0, 100, 600, 102)

        'monkotas(1)2,3,4の問題集を作成
        xlx = itig
        ' Computes the answer for ア: y at x = nnn·(hyoq(1)-4), which is never zero since column 4
        ' is excluded. Example: itig=6, sh2=1, nnn=2, hyoq(1)=1 gives 6/-6, which flips to -6/6
        ' and reduces to "-1".
        yly = sh2 * nnn * (hyoq(1) - 4)
        If yly < 0 Then
            xlx = -1 * xlx
            yly = -1 * yly
        End If

        xy = 1

        For xz = 1 To 16
            If xlx Mod xz = 0 And yly Mod xz = 0 Then
                xy = xz
            End If
        Next
        xlx = CInt(xlx / xy)
        yly = CInt(yly / xy)

        Dim mark2 As String
        If xlx >= 0 Then
            mark2 = ""
        Else
            mark2 = "-"
        End If

        ' Whole numbers are stored plain; other values use the sign plus #num/den# form.
        If yly = 1 Then
            monkotas(1) = xlx.ToString
        Else
            monkotas(1) = mark2 & "#" & Math.Abs(xlx).ToString & "/" & yly.ToString & "#"
        End If

        xlx = itig
        yly = sh2 * nnn * (hyoq(2) - 4)
        If yly < 0 Then
            xlx = -1 * xlx
            yly = -1 * yly
        End If

        xy = 1
        For xz = 1 To 100
            If xlx Mod xz = 0 And yly Mod xz = 0 Then
                xy = xz
            End If
        Next
        xlx = CInt(xlx / xy)
        yly = CInt(yly / xy)

        If xlx >= 0 Then
            mark2 = ""
        Else
            mark2 = "-"
        End If

        If yly = 1 Then
            monkotas(2) = xlx.ToString
        Else
            monkotas(2) = mark2 & "#" & Math.Abs(xlx).ToString & "/" & yly.ToString & "#"
        End If

        xlx = itig
        yly = sh2 * nnn * (hyoq(3) - 4)
        If yly < 0 Then
            xlx = -1 * xlx
            yly = -1 * yly
        End If

        xy = 1
        For xz = 1 To 100
            If xlx Mod xz = 0 And yly Mod xz = 0 Then
                xy = xz
            End If
        Next
        xlx = CInt(xlx / xy)
        yly = CInt(yly / xy)

        If xlx >= 0 Then
            mark2 = ""
        Else
            mark2 = "-"
        End If

        If yly = 1 Then
            monkotas(3) = xlx.ToString
        Else
            monkotas(3) = mark2 & "#" & Math.Abs(xlx).ToString & "/" & yly.ToString & "#"
        End If

        xlx = itig
        yly = sh2
        xy = 1
        For xz = 1 To 100
            If xlx Mod xz = 0 And yly Mod xz = 0 Then
                xy = xz
            End If
        Next
        xlx = CInt(xlx / xy)
        yly = CInt(yly / xy)

        If xlx >= 0 Then
            mark2 = ""
        Else
            mark2 = "-"
        End If

        ' Examples of the formula string: itig=8, sh2=3 gives "y=#8/3x#", and itig=-4, sh2=1 gives
        ' "y=-#4/x#".
        monkotas(4) = "y=" & mark2 & "#" & Math.Abs(xlx).ToString & "/" & yly.ToString & "x#"
        If yly = 1 Then
            monkotas(4) = "y=" & mark2 & "#" & Math.Abs(xlx).ToString & "/x#"
        End If

        'monkotas(1)を表示
        g44.FillRectangle(Brushes.White, 0, 0, 600, 102)

        ' The formula and the three answers go in one row on g44. g4can is then copied through
        ' g4c5 into a 600-by-50 area.
        gyou44(0, 0, monkotas(4), 5)
        gyou44(150, 0, "ｱ:" & monkotas(1), 5)
        gyou44(260, 0, "ｲ:" & monkotas(2), 5)
        gyou44(380, 0, "ｳ:" & monkotas(3), 5)
        g4c5.DrawImage(g4can, 0, 0, 600, 50)

        'picmakeの内容
        s5 = -45
        t5 = -35
        ' The answer graph repeats the grid with s5=-45 and t5=-35, which puts its origin at (255,
        ' 285).
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For ss5 As Integer = 0 To 20
            pg.DrawLine(pe1, 50 + s5, 70 + ss5 * 25 + t5, 550 + s5, 70 + ss5 * 25 + t5)
            pg.DrawLine(pe1, 50 + s5 + ss5 * 25, 70 + t5, 50 + ss5 * 25 + s5, 570 + t5)
        Next
        ' pe1 is only needed for the dotted grid lines, so it is released here; the axes use
        ' pen3b.
        pe1.Dispose()
        pg.DrawLine(pen3b, 50 + s5, 320 + t5, 550 + s5, 320 + t5)
        pg.DrawLine(pen3b, 50 + s5 + 250, 70 + t5, 300 + s5, 570 + t5)
        pg.DrawString("5", fntg, Brushes.Black, 280 + s5, 183 + t5)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + s5, 433 + t5)
        pg.DrawString("5", fntg, Brushes.Black, 415 + s5, 324 + t5)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + s5, 324 + t5)
        pg.DrawString("O", fntg, Brushes.Black, 280 + s5, 324 + t5)

        ' The coefficient goes to graphwrite as a Single along with the same offsets; for example,
        ' 8/3 becomes about 2.667.
        graphwrite(s5, t5, CSng(itig / sh2))
        pg.DrawString("x", fntge, Brushes.Black, 553 + s5, 306 + t5)
        pg.DrawString("y", fntge, Brushes.Black, 293 + s5, 45 + t5)
        gc5.DrawImage(pic, 0, 0, 600, 600)

        ' img is shown only after all drawing onto it has finished.
        Me.PictureBox1.Image = img

        ' The prompt asks the student to fill the blanks in a table where y is inversely
        ' proportional to x, write y in terms of x, and draw the graph.
        Dim sss As String = "　yはxに反比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。"
        gyou2(0, 0, "５．", 5)
        gyou2(20, 0, sss, 20)
    End Sub

    ''' <summary>
    ''' Moves on to generating problem 6.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub
End Class
