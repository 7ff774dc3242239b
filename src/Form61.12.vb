' Builds one randomly generated inverse-proportion exercise of the form y = a/(b·x). The code
' picks a reduced coefficient pair and fills a nine-column x/y table, then blanks three of its
' cells. It stores the blanked values and the equation as answer strings, and draws both an empty
' question grid and an answer grid with the curve. mon2 runs top to bottom on form-level state: it
' clears and redraws several drawing surfaces, fills monkotas slots 1 to 4 and 26, and checks slot
' 25 so that a pair equal to the text stored there is drawn again. Fractions are passed on as text
' in the form sign, '#', numerator, '/', denominator, '#', and whole numbers as plain digits.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets monnum to 2, then builds the question. The order matters: the answer strings depend on
    ''' gradx, grady, xx and num3 chosen earlier in the same call, and the graph at the end uses the
    ''' final gradx and grady.
    ''' </summary>
    Sub mon2()
        Dim i, j, k, num3(), c, d As Integer
        ' Only indexes 1 to 3 are used; they hold the three blanked table columns.
        ReDim num3(6)

        Dim mc As String
        monnum = 2
        ' c and d shift the question grid; they are set to -45 and -35 before the answer grid is
        ' drawn.
        c = 25
        d = 28

        Dim gradx, grady, keisuu1, keisuu2, kosuu, mnum2, mnum3 As Integer
        Dim mfx As String

        ' Dotted pen for the grid lines; it is disposed only after both grids have been drawn.
        Dim penk As New Pen(Color.Black, 1) With {
            .DashStyle = Drawing2D.DashStyle.Dot
        }
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For i = 0 To 20
            g2.DrawLine(penk, 50 + c, 70 + i * 25 + d, 550 + c, 70 + i * 25 + d)
            g2.DrawLine(penk, 50 + c + i * 25, 70 + d, 50 + i * 25 + c, 570 + d)
        Next
        g2.DrawLine(pen3b, 50 + c, 320 + d, 550 + c, 320 + d)
        g2.DrawLine(pen3b, 50 + c + 250, 70 + d, 300 + c, 570 + d)
        g2.DrawString("5", fntg, Brushes.Black, 280 + c, 183 + d)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + c, 433 + d)
        g2.DrawString("5", fntg, Brushes.Black, 415 + c, 324 + d)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + c, 324 + d)
        g2.DrawString("O", fntg, Brushes.Black, 280 + c, 324 + d)
        g2.DrawString("x", fntge, Brushes.Black, 553 + c, 306 + d)
        g2.DrawString("y", fntge, Brushes.Black, 293 + c, 45 + d)
        ' Copies img2 into a 400-pixel square at (100, 160), shrinking the 600-pixel grid to two
        ' thirds.
        g.DrawImage(img2, 100, 160, 400, 400)

        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        ' j nudges text vertically: 1 for the row headers, then 6 for the cell rows.
        j = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - j)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - j)
        j = 6
        Dim xx, xx2 As Integer
        ' xx is 1 or 2 because the upper bound of Next is exclusive; x values are (i-4)*xx, so xx
        ' = 2 gives -8, -6, ..., 8.
        xx = rnd.Next(1, 3) '表の間隔
        For i = 0 To 8
            ' Columns right of zero get 8 extra pixels, making up for the missing minus sign so
            ' the digits line up.
            If i <= 3 Then
                g4.DrawString(((i - 4) * xx).ToString, fnt, Brushes.Black, 65 + 60 * i, j)
            Else
                g4.DrawString(((i - 4) * xx).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, j)
            End If

        Next
        Do
            ' The 20 outcomes map one to one onto this list of numerator magnitudes, so each value
            ' is equally likely.
            Select Case rnd.Next(0, 20)
                Case 0
                    gradx = 1
                Case 1
                    gradx = 2
                Case 2
                    gradx = 3
                Case 3
                    gradx = 4
                Case 4
                    gradx = 5
                Case 5
                    gradx = 6
                Case 6
                    gradx = 8
                Case 7
                    gradx = 9
                Case 8
                    gradx = 10
                Case 9
                    gradx = 12
                Case 10
                    gradx = 15
                Case 11
                    gradx = 16
                Case 12
                    gradx = 18
                Case 13
                    gradx = 20
                Case 14
                    gradx = 21
                Case 15
                    gradx = 24
                Case 16
                    gradx = 25
                Case 17
                    gradx = 27
                Case 18
                    gradx = 30
                Case 19
                    gradx = 32
            End Select
            grady = rnd.Next(1, 4)
            xx2 = rnd.Next(0, 11)
            ' The earlier grady draw is always replaced here: 9 of the 11 outcomes give 1, so a
            ' denominator of 2 or 3 is uncommon.
            Select Case xx2
                Case 0 To 8
                    grady = 1
                Case 9
                    grady = 2
                Case 10
                    grady = 3
            End Select
            ' Even chance of keeping the coefficient or making it negative.
            If rnd.Next(0, 2) < 1 Then
                gradx = gradx
            Else
                gradx = -1 * gradx
            End If

            '約分
            kosuu = 1
            ' Tries every divisor up to 32, the largest magnitude, and keeps the last one that
            ' divides both; Mod gives 0 for divisors of negative numbers too, so -12 and 3 give
            ' kosuu = 3 and reduce to -4 and 1.
            For i = 1 To 32
                If gradx Mod i = 0 And grady Mod i = 0 Then
                    kosuu = i
                End If
            Next
            ' / yields a Double that is converted back to Integer; kosuu divides both values
            ' exactly, so no rounding occurs.
            gradx = gradx / kosuu
            grady = grady / kosuu
            ' Stores the reduced pair as text so the loop condition can compare it with slot 25
            ' and draw again on a match.
            monkotas(26) = gradx.ToString & "," & grady.ToString
        Loop While monkotas(25) = monkotas(26)


        ' Each column i holds y = gradx / (grady * x) with x = (i-4)*xx, kept as numerator keisuu1
        ' over denominator keisuu2.
        For i = 0 To 8
            ' Column 4 is x = 0, where y is undefined, so no value is computed there and a slash
            ' is drawn instead.
            If i <> 4 Then
                keisuu1 = gradx
                keisuu2 = grady * (i - 4) * xx
                ' Moves the sign to the numerator so the denominator stays positive; gradx = -4,
                ' grady = 1, xx = 2, i = 1 gives -4/-6, which becomes 4/6 and reduces to 2/3.
                If keisuu2 < 0 Then
                    keisuu1 = -1 * keisuu1
                    keisuu2 = -1 * keisuu2
                End If

                kosuu = 1
                For k = 1 To 16
                    If keisuu1 Mod k = 0 And keisuu2 Mod k = 0 Then
                        kosuu = k
                    End If
                Next
                keisuu1 = keisuu1 / kosuu
                keisuu2 = keisuu2 / kosuu
            End If
            Select Case i
                Case 0 To 3
                    ' A denominator of 1 prints as a whole number. Each extra character moves the
                    ' text 8 pixels left to keep it centred, and a length above 4 matches no case
                    ' and prints nothing.
                    If keisuu2 = 1 Then
                        Select Case keisuu1.ToString.Length
                            Case 1
                                g4.DrawString(keisuu1.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 50 + j)
                            Case 2
                                g4.DrawString(keisuu1.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 50 + j)
                            Case 3
                                g4.DrawString(keisuu1.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 50 + j)
                            Case 4
                                g4.DrawString(keisuu1.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 24, 50 + j)
                        End Select
                    Else
                        If keisuu1 < 0 Then
                            ' mnum2 is the denominator width, plus one for the minus sign when the
                            ' value is negative; mnum3 is the wider of the numerator text and
                            ' mnum2, and it chooses the left shift for the fraction.
                            mnum2 = keisuu2.ToString.Length + 1
                            mnum3 = keisuu2.ToString.Length + 1
                        Else
                            mnum2 = keisuu2.ToString.Length
                        End If
                        If keisuu1.ToString.Length > mnum2 Then
                            mnum3 = keisuu1.ToString.Length
                        Else
                            mnum3 = mnum2
                        End If
                        If keisuu1 >= 0 Then
                            mfx = ""
                        Else
                            mfx = "-"
                        End If
                        Select Case mnum3
                            Case 1
                                ' gyou4 receives the marked fraction text, e.g. '-#3/4#' for -3/4;
                                ' for 2/3 in column 1 the width is 1, so it goes at x = 133.
                                gyou4(65 + 60 * i + 8, 45, mfx & "#" & Math.Abs(keisuu1).ToString & "/" & keisuu2.ToString & "#", 5)
                            Case 2
                                gyou4(65 + 60 * i + 8 - 8, 45, mfx & "#" & Math.Abs(keisuu1).ToString & "/" & keisuu2.ToString & "#", 5)
                            Case 3
                                gyou4(65 + 60 * i + 8 - 16, 45, mfx & "#" & Math.Abs(keisuu1).ToString & "/" & keisuu2.ToString & "#", 5)
                            Case 4
                                gyou4(65 + 60 * i + 8 - 24, 45, mfx & "#" & Math.Abs(keisuu1).ToString & "/" & keisuu2.ToString & "#", 5)
                        End Select
                    End If
                Case 4
                    g4.DrawString("/", fnt, Brushes.Black, 313, 50 + j)
                ' Same placement rules as the left half of the table; the two branches differ only
                ' in their case label.
                Case 5 To 8
                    If keisuu2 = 1 Then
                        Select Case keisuu1.ToString.Length
                            Case 1
                                g4.DrawString(keisuu1.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 50 + j)
                            Case 2
                                g4.DrawString(keisuu1.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 50 + j)
                            Case 3
                                g4.DrawString(keisuu1.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 50 + j)
                            Case 4
                                g4.DrawString(keisuu1.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 24, 50 + j)
                        End Select
                    Else
                        If keisuu1 < 0 Then
                            mnum2 = keisuu2.ToString.Length + 1
                            mnum3 = keisuu2.ToString.Length + 1
                        Else
                            mnum2 = keisuu2.ToString.Length
                        End If
                        If keisuu1.ToString.Length > mnum2 Then
                            mnum3 = keisuu1.ToString.Length
                        Else
                            mnum3 = mnum2
                        End If
                        If keisuu1 >= 0 Then
                            mfx = ""
                        Else
                            mfx = "-"
                        End If
                        Select Case mnum3
                            Case 1
                                gyou4(65 + 60 * i + 8, 45, mfx & "#" & Math.Abs(keisuu1).ToString & "/" & keisuu2.ToString & "#", 5)
                            Case 2
                                gyou4(65 + 60 * i + 8 - 8, 45, mfx & "#" & Math.Abs(keisuu1).ToString & "/" & keisuu2.ToString & "#", 5)
                            Case 3
                                gyou4(65 + 60 * i + 8 - 16, 45, mfx & "#" & Math.Abs(keisuu1).ToString & "/" & keisuu2.ToString & "#", 5)
                            Case 4
                                gyou4(65 + 60 * i + 8 - 24, 45, mfx & "#" & Math.Abs(keisuu1).ToString & "/" & keisuu2.ToString & "#", 5)
                        End Select
                    End If

            End Select
        Next

        ' Picks the first blank column from 0 to 7, skipping column 4; column 8 is never chosen
        ' because 8 is the exclusive bound.
        Do
            num3(1) = rnd.Next(0, 8)
        Loop Until num3(1) <> 4
        ' Each later draw repeats until it differs from the earlier picks and from 4, so the three
        ' columns are distinct.
        Do
            num3(2) = rnd.Next(0, 8)
        Loop Until num3(1) <> num3(2) And num3(2) <> 4
        If num3(1) > num3(2) Then
            i = num3(2)
            num3(2) = num3(1)
            num3(1) = i
        End If
        Do
            num3(3) = rnd.Next(0, 8)
        Loop Until num3(1) <> num3(3) And num3(2) <> num3(3) And num3(3) <> 4
        ' With the first two already ascending, these two compare-and-swap steps insert the third,
        ' leaving num3(1) < num3(2) < num3(3) so ア, イ and ウ run left to right.
        If num3(3) < num3(2) Then
            i = num3(3)
            num3(3) = num3(2)
            num3(2) = i
        End If
        If num3(2) < num3(1) Then
            i = num3(2)
            num3(2) = num3(1)
            num3(1) = i
        End If

        ' The white fill erases the printed cell value before the framed box and its label are
        ' drawn over it.
        g4.FillRectangle(Brushes.White, 63 + 60 * num3(1) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * num3(1), 52, 47, 33)
        g4.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * num3(1) - 11, 50 + j)
        g4.FillRectangle(Brushes.White, 63 + 60 * num3(2) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * num3(2), 52, 47, 33)
        g4.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * num3(2) - 11, 50 + j)
        g4.FillRectangle(Brushes.White, 63 + 60 * num3(3) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * num3(3), 52, 47, 33)
        g4.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * num3(3) - 11, 50 + j)
        ' Copies the finished table image onto g at y = 100.
        g.DrawImage(img4, 0, 100, 600, 102)

        '解答設定
        keisuu1 = gradx
        ' The answer for ア repeats the table-cell calculation for column num3(1), so the stored
        ' text matches the value that was blanked.
        keisuu2 = grady * xx * (num3(1) - 4)
        If keisuu2 < 0 Then
            keisuu1 = -1 * keisuu1
            keisuu2 = -1 * keisuu2
        End If
        kosuu = 1
        For k = 1 To 16
            If keisuu1 Mod k = 0 And keisuu2 Mod k = 0 Then
                kosuu = k
            End If
        Next
        keisuu1 = keisuu1 / kosuu
        keisuu2 = keisuu2 / kosuu
        If keisuu1 >= 0 Then
            mfx = ""
        Else
            mfx = "-"
        End If

        ' Whole numbers are stored plain and fractions in the same marked form used in the table.
        If keisuu2 = 1 Then
            monkotas(1) = keisuu1.ToString
        Else
            monkotas(1) = mfx & "#" & Math.Abs(keisuu1).ToString & "/" & keisuu2.ToString & "#"
        End If

        keisuu1 = gradx
        keisuu2 = grady * xx * (num3(2) - 4)
        If keisuu2 < 0 Then
            keisuu1 = -1 * keisuu1
            keisuu2 = -1 * keisuu2
        End If
        kosuu = 1
        For k = 1 To 100
            If keisuu1 Mod k = 0 And keisuu2 Mod k = 0 Then
                kosuu = k
            End If
        Next
        keisuu1 = keisuu1 / kosuu
        keisuu2 = keisuu2 / kosuu
        If keisuu1 >= 0 Then
            mfx = ""
        Else
            mfx = "-"
        End If

        If keisuu2 = 1 Then
            monkotas(2) = keisuu1.ToString
        Else
            monkotas(2) = mfx & "#" & Math.Abs(keisuu1).ToString & "/" & keisuu2.ToString & "#"
        End If

        keisuu1 = gradx
        keisuu2 = grady * xx * (num3(3) - 4)
        If keisuu2 < 0 Then
            keisuu1 = -1 * keisuu1
            keisuu2 = -1 * keisuu2
        End If
        kosuu = 1
        For k = 1 To 100
            If keisuu1 Mod k = 0 And keisuu2 Mod k = 0 Then
                kosuu = k
            End If
        Next
        keisuu1 = keisuu1 / kosuu
        keisuu2 = keisuu2 / kosuu
        If keisuu1 >= 0 Then
            mfx = ""
        Else
            mfx = "-"
        End If

        If keisuu2 = 1 Then
            monkotas(3) = keisuu1.ToString
        Else
            monkotas(3) = mfx & "#" & Math.Abs(keisuu1).ToString & "/" & keisuu2.ToString & "#"
        End If
        ''y = gradx / grady x
        keisuu1 = gradx
        keisuu2 = grady
        kosuu = 1
        For k = 1 To 100
            If keisuu1 Mod k = 0 And keisuu2 Mod k = 0 Then
                kosuu = k
            End If
        Next
        keisuu1 = keisuu1 / kosuu
        keisuu2 = keisuu2 / kosuu
        If keisuu1 >= 0 Then
            mfx = ""
        Else
            mfx = "-"
        End If
        ' The equation answer reads y= sign #|a|/b x#; when b is 1 it is rewritten as y= sign
        ' #|a|/x#, so gradx = -4 and grady = 1 give 'y=-#4/x#'.
        monkotas(4) = "y=" & mfx & "#" & Math.Abs(keisuu1).ToString & "/" & keisuu2.ToString & "x#"
        If keisuu2 = 1 Then
            monkotas(4) = "y=" & mfx & "#" & Math.Abs(keisuu1).ToString & "/x#"
        End If

        g44.FillRectangle(Brushes.White, 0, 0, 600, 102)
        ' The equation and the three labelled answers are placed at fixed x positions 0, 150, 260
        ' and 380 on one row.
        gyou44(0, 0, monkotas(4), 5)
        gyou44(150, 0, "ｱ:" & monkotas(1), 5)
        gyou44(260, 0, "ｲ:" & monkotas(2), 5)
        gyou44(380, 0, "ｳ:" & monkotas(3), 5)
        g4c2.DrawImage(g4can, 0, 0, 600, 50)

        'グラフ
        c = -45
        ' Offsets of -45 and -35 move the answer grid up and to the left of the question grid's
        ' position.
        d = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For i = 0 To 20
            pg.DrawLine(penk, 50 + c, 70 + i * 25 + d, 550 + c, 70 + i * 25 + d)
            pg.DrawLine(penk, 50 + c + i * 25, 70 + d, 50 + i * 25 + c, 570 + d)
        Next
        ' penk has no further use once both grids are drawn.
        penk.Dispose()
        pg.DrawLine(pen3b, 50 + c, 320 + d, 550 + c, 320 + d)
        pg.DrawLine(pen3b, 50 + c + 250, 70 + d, 300 + c, 570 + d)
        pg.DrawString("5", fntg, Brushes.Black, 280 + c, 183 + d)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + c, 433 + d)
        pg.DrawString("5", fntg, Brushes.Black, 415 + c, 324 + d)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + c, 324 + d)
        pg.DrawString("O", fntg, Brushes.Black, 280 + c, 324 + d)

        ' Passes the offsets and gradx/grady as a Single; / divides in floating point, so 1/3
        ' arrives as about 0.333 rather than 0.
        graphwrite(c, d, CSng(gradx / grady))

        pg.DrawString("x", fntge, Brushes.Black, 553 + c, 306 + d)
        pg.DrawString("y", fntge, Brushes.Black, 293 + c, 45 + d)

        ' Copies pic into gc2 at its full 600-pixel size.
        gc2.DrawImage(pic, 0, 0, 600, 600)

        PictureBox1.Image = img

        mc = "　yはxに反比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。"

        ' The number label and the prompt sentence go to gyou2 with different last arguments, 5
        ' and 20.
        gyou2(0, 0, "２．", 5)
        gyou2(20, 0, mc, 20)

    End Sub

    ''' <summary>
    ''' A click on Button3 calls mon3 with no arguments.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub
End Class
