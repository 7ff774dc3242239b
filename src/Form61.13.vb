' Builds problem 3, an inverse-proportion exercise, and draws it onto several shared bitmaps. It
' picks a random nonzero constant as a reduced fraction xg/tt, then fills a nine-column x/y table
' with y = xg/(tt·x). Three cells are then covered and labelled ア, イ, ウ. Their answers and the
' equation are stored as strings in monkotas(1) to monkotas(4) and rendered to a separate answer
' strip. A solution graph is then drawn through graphwrite. Button4_Click moves on to mon4.
Option Strict On
Imports system.math
Imports system.drawing.drawing2d
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    Sub mon3()
        Dim a, xg, x, y, tt, mx, xx, ttx, tty, mkn, kt, kt_sin As Integer
        Dim a5(0 To 6) As Integer
        Dim mon As String

        ' Records which problem is on screen in shared form state, so other code can tell that
        ' problem 3 is active.
        monnum = 3
        x = 25 : y = 28
        Dim pen As Pen = New Pen(Color.Black, 1)
        pen.DashStyle = Drawing2D.DashStyle.Dot
        ' Clears the PictureBox3 surface and then shows img3 in it.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' Draws 21 dotted lines each way, 25 px apart, making a 20×20 grid where one cell is one
        ' unit; the axes sit on the middle lines, at 320+y and 300+x.
        For a = 0 To 20
            g2.DrawLine(pen, 50 + x, 70 + a * 25 + y, 550 + x, 70 + a * 25 + y)
            g2.DrawLine(pen, 50 + x + a * 25, 70 + y, 50 + a * 25 + x, 570 + y)
        Next
        g2.DrawLine(pen3b, 50 + x, 320 + y, 550 + x, 320 + y)
        g2.DrawLine(pen3b, 50 + x + 250, 70 + y, 300 + x, 570 + y)
        g2.DrawString("5", fntg, Brushes.Black, 280 + x, 183 + y)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + x, 433 + y)
        g2.DrawString("5", fntg, Brushes.Black, 415 + x, 324 + y)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + x, 324 + y)
        g2.DrawString("O", fntg, Brushes.Black, 280 + x, 324 + y)
        g2.DrawString("x", fntge, Brushes.Black, 553 + x, 306 + y)
        g2.DrawString("y", fntge, Brushes.Black, 293 + x, 45 + y)
        ' Draws the 600×600 blank grid from img2 onto the main canvas, scaled down to 400×400 so
        ' it fits below the table.
        g.DrawImage(img2, 100, 160, 400, 400)


        ' Table frame: the top band holds x headers and the lower band holds y values, with the
        ' label column ending at 54.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        tty = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - tty)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - tty)
        ttx = 6
        ' Multiplier 1 or 2 for the x headers, giving headers −4..4 or −8..8 in steps of kt_sin.
        kt_sin = rnd.Next(1, 3)
        For a = 0 To 8
            ' Non-negative headers are shifted 8 px right, because they have no minus sign to take
            ' up width.
            If a > 3 Then
                g4.DrawString(((a - 4) * kt_sin).ToString, fnt, Brushes.Black, 65 + 60 * a + 8, ttx)
            Else
                g4.DrawString(((a - 4) * kt_sin).ToString, fnt, Brushes.Black, 65 + 60 * a, ttx)
            End If
        Next

        Do
            ' Picks the constant's size from a fixed list of twenty values, and tt from 1 to 3,
            ' with 1 chosen 9 times out of 11.
            Select Case rnd.Next(0, 20) '比例定数
                Case 0
                    xg = 1
                Case 1
                    xg = 2
                Case 2
                    xg = 3
                Case 3
                    xg = 4
                Case 4
                    xg = 5
                Case 5
                    xg = 6
                Case 6
                    xg = 8
                Case 7
                    xg = 9
                Case 8
                    xg = 10
                Case 9
                    xg = 12
                Case 10
                    xg = 15
                Case 11
                    xg = 16
                Case 12
                    xg = 18
                Case 13
                    xg = 20
                Case 14
                    xg = 21
                Case 15
                    xg = 24
                Case 16
                    xg = 25
                Case 17
                    xg = 27
                Case 18
                    xg = 30
                Case 19
                    xg = 32
            End Select
            tt = rnd.Next(1, 4) '分母
            Select Case rnd.Next(0, 11)
                Case 0 To 8
                    tt = 1
                Case 9
                    tt = 2
                Case 10
                    tt = 3
            End Select
            If rnd.Next(0, 2) < 1 Then
                xg = xg
            Else
                xg = -1 * xg
            End If


            ' Finds the largest common divisor up to 32 and reduces xg/tt; e.g. xg=−12, tt=2 gives
            ' mx=2, so −6/1.
            mx = 1
            For a = 1 To 32
                If xg Mod a = 0 And tt Mod a = 0 Then
                    mx = a
                End If
            Next
            ' The / operator yields Double, so CInt converts back to Integer; the result is exact
            ' because mx divides both.
            xg = CInt(xg / mx) : tt = CInt(tt / mx)
            ' The loop repeats until the new "xg,tt" pair differs from the pairs held in
            ' monkotas(26) and monkotas(25).
            monkotas(27) = xg.ToString & "," & tt.ToString
        Loop Until monkotas(27) <> monkotas(26) And monkotas(27) <> monkotas(25)

        ' For each column, y = xg/(tt·header) is built as the fraction x/y in lowest terms. Column
        ' 4, where the header is 0, is skipped.
        For kt = 0 To 8
            If kt <> 4 Then
                ' Example: xg=12, tt=1, kt_sin=2, kt=1 gives y=−6. The sign moves to x, so x=−12,
                ' y=6. Reducing with mx=6 gives −2/1, which is shown as "-2".
                x = xg : y = tt * (kt - 4) * kt_sin
                ' This keeps the denominator positive, so the sign lives only in x and the mo
                ' prefix below can rely on it.
                If y < 0 Then x = -1 * x : y = -1 * y '正の整数にする
                mx = 1
                For a = 1 To 16
                    If x Mod a = 0 And y Mod a = 0 Then
                        mx = a
                    End If
                Next
                x = CInt(x / mx)
                y = CInt(y / mx)
            End If

            Select Case kt
                Case 0 To 3
                    If y = 1 Then
                        ' Whole numbers are shifted 8 px left for each extra character, including
                        ' the minus sign, so widths up to 4 characters line up in the column.
                        Select Case x.ToString.Length
                            Case 1
                                g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * kt + 8, 50 + ttx)
                            Case 2
                                g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * kt + 8 - 8, 50 + ttx)
                            Case 3
                                g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * kt + 8 - 16, 50 + ttx)
                            Case 4
                                g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * kt + 8 - 24, 50 + ttx)
                        End Select
                    Else
                        ' The width used for alignment is the longer of the numerator's text,
                        ' which includes its sign, and the denominator's length plus one when
                        ' negative.
                        If x < 0 Then
                            xx = y.ToString.Length + 1 : mkn = y.ToString.Length + 1
                        Else
                            xx = y.ToString.Length
                        End If
                        If x.ToString.Length > xx Then
                            mkn = x.ToString.Length
                        Else
                            mkn = xx
                        End If
                        Dim mo As String
                        If x < 0 Then
                            mo = "-"
                        Else
                            mo = ""
                        End If

                        Select Case mkn
                            Case 1
                                ' The fraction is passed to gyou4 as sign & "#" & numerator & "/"
                                ' & denominator & "#".
                                gyou4(65 + 60 * kt + 8, 45, mo & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                            Case 2
                                gyou4(65 + 60 * kt + 8 - 8, 45, mo & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                            Case 3
                                gyou4(65 + 60 * kt + 8 - 16, 45, mo & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                            Case 4
                                gyou4(65 + 60 * kt + 8 - 24, 45, mo & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                        End Select
                    End If
                Case 4
                    ' At x=0 inverse proportion has no value, so a slash is drawn in that cell.
                    g4.DrawString("/", fnt, Brushes.Black, 313, 50 + ttx)
                ' Same layout as columns 0–3, applied to the positive-header columns.
                Case 5 To 8
                    If y = 1 Then
                        Select Case x.ToString.Length
                            Case 1
                                g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * kt + 8, 50 + ttx)
                            Case 2
                                g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * kt + 8 - 8, 50 + ttx)
                            Case 3
                                g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * kt + 8 - 16, 50 + ttx)
                            Case 4
                                g4.DrawString(x.ToString, fnt, Brushes.Black, 65 + 60 * kt + 8 - 24, 50 + ttx)
                        End Select
                    Else
                        If x < 0 Then
                            xx = y.ToString.Length + 1 : mkn = y.ToString.Length + 1
                        Else
                            xx = y.ToString.Length
                        End If
                        If x.ToString.Length > xx Then
                            mkn = x.ToString.Length
                        Else
                            mkn = xx
                        End If
                        Dim mo As String
                        If x < 0 Then
                            mo = "-"
                        Else
                            mo = ""
                        End If

                        Select Case mkn
                            Case 1
                                gyou4(65 + 60 * kt + 8, 45, mo & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                            Case 2
                                gyou4(65 + 60 * kt + 8 - 8, 45, mo & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                            Case 3
                                gyou4(65 + 60 * kt + 8 - 16, 45, mo & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                            Case 4
                                gyou4(65 + 60 * kt + 8 - 24, 45, mo & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#", 5)
                        End Select
                    End If
            End Select
        Next
        '塗りつぶし部分
        Do
            ' Chooses three distinct columns from 0..7, never column 4. Each pick is redrawn until
            ' it differs from column 4 and from the earlier picks.
            a5(1) = rnd.Next(0, 8)
        Loop Until a5(1) <> 4
        Do
            a5(2) = rnd.Next(0, 8)
        Loop Until a5(1) <> a5(2) And a5(2) <> 4
        ' The swaps use a5(4) as a temporary to sort the three picks ascending. For example, picks
        ' 6, 1, 3 become 1, 6 and then 1, 3, 6, so ア, イ, ウ run left to right.
        If a5(1) > a5(2) Then
            a5(4) = a5(2) : a5(2) = a5(1) : a5(1) = a5(4)
        End If
        Do
            a5(3) = rnd.Next(0, 8)
        Loop Until a5(1) <> a5(3) And a5(2) <> a5(3) And a5(3) <> 4
        If a5(3) < a5(2) Then
            a5(4) = a5(3) : a5(3) = a5(2) : a5(2) = a5(4)
        End If
        If a5(2) < a5(1) Then
            a5(4) = a5(2) : a5(2) = a5(1) : a5(1) = a5(4)
        End If

        ' Whites out the computed value in that cell, draws an answer box and writes the label
        ' over it.
        g4.FillRectangle(Brushes.White, 65 + 60 * a5(1) - 2 - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 65 + 60 * a5(1) - 2, 52, 47, 33)
        g4.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * a5(1) - 3 - 8, 50 + ttx)

        g4.FillRectangle(Brushes.White, 65 + 60 * a5(2) - 2 - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 65 + 60 * a5(2) - 2, 52, 47, 33)
        g4.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * a5(2) - 3 - 8, 50 + ttx)

        g4.FillRectangle(Brushes.White, 65 + 60 * a5(3) - 2 - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 65 + 60 * a5(3) - 2, 52, 47, 33)
        g4.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * a5(3) - 3 - 8, 50 + ttx)

        ' Copies the finished table image onto the main canvas above the graph area.
        g.DrawImage(img4, 0, 100, 600, 102)

        ' Recomputes the covered cell's value exactly as in the table loop and stores its answer
        ' text; ア's goes to monkotas(1).
        x = xg : y = tt * kt_sin * (a5(1) - 4)
        If y < 0 Then x = -1 * x : y = -1 * y '正の整数にする
        mx = 1
        For a = 1 To 16
            If x Mod a = 0 And y Mod a = 0 Then
                mx = a
            End If
        Next
        x = CInt(x / mx)
        y = CInt(y / mx)
        If x < 0 Then
            mon = "-"
        Else
            mon = ""
        End If
        If y = 1 Then
            monkotas(1) = x.ToString
        Else
            monkotas(1) = mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#"
        End If
        ' Same reduction for イ. Here the divisor search runs up to 100 instead of 16.
        x = xg : y = tt * kt_sin * (a5(2) - 4)
        If y < 0 Then x = -1 * x : y = -1 * y '正の整数にする
        mx = 1
        For a = 1 To 100
            If x Mod a = 0 And y Mod a = 0 Then
                mx = a
            End If
        Next
        x = CInt(x / mx)
        y = CInt(y / mx)
        If x < 0 Then
            mon = "-"
        Else
            mon = ""
        End If
        If y = 1 Then
            monkotas(2) = x.ToString
        Else
            monkotas(2) = mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#"
        End If

        x = xg : y = tt * kt_sin * (a5(3) - 4)
        If y < 0 Then x = -1 * x : y = -1 * y '正の整数にする
        mx = 1
        For a = 1 To 100
            If x Mod a = 0 And y Mod a = 0 Then
                mx = a
            End If
        Next
        x = CInt(x / mx)
        y = CInt(y / mx)
        If x < 0 Then
            mon = "-"
        Else
            mon = ""
        End If
        If y = 1 Then
            monkotas(3) = x.ToString
        Else
            monkotas(3) = mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#"
        End If

        ' Clears the answer strip before writing the equation and the three answers into it.
        g44.FillRectangle(Brushes.White, 0, 0, 600, 102)
        x = xg : y = tt
        mx = 1
        For a = 1 To 100
            If x Mod a = 0 And y Mod a = 0 Then
                mx = a
            End If
        Next
        x = CInt(x / mx) : y = CInt(y / mx)
        If x < 0 Then
            mon = "-"
        Else
            mon = ""
        End If
        ' Stores the equation string. It is replaced by the "/x#" form when the reduced
        ' denominator is 1.
        monkotas(4) = "y=" & mon & "#" & Math.Abs(x).ToString & "/" & y.ToString & "x#"
        If y = 1 Then
            monkotas(4) = "y=" & mon & "#" & Math.Abs(x).ToString & "/x#"
        End If
        ' The equation is written at x=0 and the three labelled answers at 150, 260 and 380 on the
        ' strip.
        gyou44(0, 0, monkotas(4), 5)
        gyou44(150, 0, "ｱ:" & monkotas(1), 5)
        gyou44(260, 0, "ｲ:" & monkotas(2), 5)
        gyou44(380, 0, "ｳ:" & monkotas(3), 5)

        ' Copies the answer strip, g4can, into a 600×50 area on g4c3.
        g4c3.DrawImage(g4can, 0, 0, 600, 50)


        ' Shifts the solution grid up and left so it sits near the top-left of the 600×600 answer
        ' canvas.
        x = -50 + 5
        y = -40 + 5

        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For a = 0 To 20
            pg.DrawLine(pen, 50 + x, 70 + a * 25 + y, 550 + x, 70 + a * 25 + y)
            pg.DrawLine(pen, 50 + x + a * 25, 70 + y, 50 + a * 25 + x, 570 + y)
        Next
        ' The dotted pen is no longer needed after the second grid, so it is released here.
        pen.Dispose()
        pg.DrawLine(pen3b, 50 + x, 320 + y, 550 + x, 320 + y)
        pg.DrawLine(pen3b, 50 + x + 250, 70 + y, 300 + x, 570 + y)
        pg.DrawString("5", fntg, Brushes.Black, 280 + x, 183 + y)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + x, 433 + y)
        pg.DrawString("5", fntg, Brushes.Black, 415 + x, 324 + y)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + x, 324 + y)
        pg.DrawString("O", fntg, Brushes.Black, 280 + x, 324 + y)
        ' Passes the grid offset and the constant xg/tt, as Single, to graphwrite to plot the
        ' curve on the answer grid.
        graphwrite(x, y, CSng(xg / tt))
        pg.DrawString("x", fntge, Brushes.Black, 553 + x, 306 + y)
        pg.DrawString("y", fntge, Brushes.Black, 293 + x, 45 + y)
        ' Copies the answer drawing from pic onto gc3, then shows the main canvas in PictureBox1.
        gc3.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img
        ' Question text: fill in the table where y is inversely proportional to x, express y in
        ' terms of x, and draw the graph.
        mon = "　yはxに反比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。"
        gyou2(0, 0, "３．", 5) : gyou2(0 + 20, 0, mon, 20)
    End Sub


    ''' <summary>
    ''' Moves on to the next problem.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
End Class
