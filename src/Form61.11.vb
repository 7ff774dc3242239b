' Builds problem 1 of an inverse-proportion exercise: a random relation y = a/x is chosen, its
' value table is drawn with three cells hidden, and a blank grid is shown for the student to draw
' on. The answers go into shared monkotas slots and are drawn on separate surfaces (g44, pg) as an
' answer strip and an answer graph. Random values come from the shared rnd, and drawing uses
' form-level Graphics objects, images, pens and fonts. The hidden cells' answers are recomputed
' from the same bub, wari and Z used for the table, so both agree. Button2 moves on to the next
' problem, mon2.
Imports System.Drawing
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Drawing.Bitmap
Imports System.Drawing.Text
Imports System.Media
Imports System.Math
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Generates one random problem and redraws every surface involved. bub is the numerator and
    ''' wari the denominator of the constant a, and Z is the step between x values.
    ''' </summary>
    Public Sub mon1()
        Dim n, yo, xo As Integer
        Dim wari, bub, bunsi, bunbo, mbun, mbun2, mbun3 As Integer
        Dim x(6) As Integer
        monnum = 1
        xo = 25
        yo = 28
        Dim midasi, midasi2 As String
        Dim pen14b As Pen
        pen14b = New Pen(Color.Black, 1)
        pen14b.DashStyle = Drawing2D.DashStyle.Dot
        ' Wipes PictureBox3's surface and the two 600x600 drawing areas so nothing from an earlier
        ' problem stays visible.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        '座標平面
        For i As Integer = 0 To 20
            g2.DrawLine(pen14b, 50 + xo, 70 + i * 25 + yo, 550 + xo, 70 + i * 25 + yo)
            g2.DrawLine(pen14b, 50 + xo + i * 25, 70 + yo, 50 + i * 25 + xo, 570 + yo)
        Next
        ' The axes lie on the eleventh grid line, which puts the origin at (300+xo, 320+yo). The
        ' "5" labels sit about 125 px, or five squares, from it.
        g2.DrawLine(pen3b, 50 + xo, 320 + yo, 550 + xo, 320 + yo)
        g2.DrawLine(pen3b, 50 + xo + 250, 70 + yo, 300 + xo, 570 + yo)
        g2.DrawString("5", fntg, Brushes.Black, 280 + xo, 183 + yo)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + xo, 433 + yo)
        g2.DrawString("5", fntg, Brushes.Black, 415 + xo, 324 + yo)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + xo, 324 + yo)
        g2.DrawString("O", fntg, Brushes.Black, 280 + xo, 324 + yo)
        g2.DrawString("x", fntge, Brushes.Black, 553 + xo, 306 + yo)
        g2.DrawString("y", fntge, Brushes.Black, 293 + xo, 45 + yo)

        g.DrawImage(img2, 100, 160, 400, 400)

        ' Table frame: the x row spans y 0–40 and the y row 40–100. The vertical line at 54
        ' separates the label column from the value columns.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)

        Dim y2 As Integer = 1

        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - y2)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - y2)

        Dim y As Integer = 6

        Dim Z As Integer
        ' Z is 1 or 2. With Z=2 the x row reads -8,-6,-4,-2,0,2,4,6,8.
        Z = rnd.Next(1, 3)
        For i As Integer = 0 To 8
            If i > 3 Then
                ' Columns start at 65 and are 60 px apart. Non-negative values, which have no
                ' minus sign, are nudged 8 px right.
                g4.DrawString(((i - 4) * Z).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, y)
            Else
                g4.DrawString(((i - 4) * Z).ToString, fnt, Brushes.Black, 65 + 60 * i, y)
            End If
        Next

        ' Picks the size of the numerator from 20 fixed values between 1 and 32.
        Select Case rnd.Next(0, 20)
            Case 0
                bub = 1
            Case 1
                bub = 2
            Case 2
                bub = 3
            Case 3
                bub = 4
            Case 4
                bub = 5
            Case 5
                bub = 6
            Case 6
                bub = 8
            Case 7
                bub = 9
            Case 8
                bub = 10
            Case 9
                bub = 12
            Case 10
                bub = 15
            Case 11
                bub = 16
            Case 12
                bub = 18
            Case 13
                bub = 20
            Case 14
                bub = 21
            Case 15
                bub = 24
            Case 16
                bub = 25
            Case 17
                bub = 27
            Case 18
                bub = 30
            Case 19
                bub = 32
        End Select

        ' wari is drawn again below before any calculation uses it.
        wari = rnd.Next(1, 4)

        ' wari is 1 in 9 of 11 cases, otherwise 2 or 3.
        Select Case rnd.Next(0, 11)
            Case 0 To 8
                wari = 1
            Case 9
                wari = 2
            Case 10
                wari = 3
        End Select

        ' Either keeps bub positive or negates it, each with even odds.
        If rnd.Next(0, 2) < 1 Then
            bub = bub
        Else
            bub = -1 * bub
        End If


        n = 1
        ' Finds the largest common divisor of bub and wari. Because wari is at most 3, the limit
        ' of 32 always reaches it. Each division is exact.
        For i = 1 To 32
            If bub Mod i = 0 And wari Mod i = 0 Then
                n = i
            End If
        Next
        bub = bub / n
        wari = wari / n
        ' Later problems compare their own reduced "numerator,denominator" key with this one.
        monkotas(25) = bub.ToString + "," + wari.ToString

        Dim midasi3 As String

        For i As Integer = 0 To 8
            If i <> 4 Then
                bunsi = bub
                ' y = bub / (wari·(x index offset)·Z). A negative denominator is flipped so that
                ' the sign always sits on the numerator.
                bunbo = wari * (i - 4) * Z
                If bunbo < 0 Then
                    bunsi = -1 * bunsi
                    bunbo = -1 * bunbo
                End If
                n = 1
                ' bub and wari are coprime, so any common factor divides |i-4|·Z, which is at most
                ' 8. The limit of 16 therefore suffices. Example: bub=12, wari=1, Z=2, i=1 gives
                ' -12/6, reduced to -2/1.
                For m = 1 To 16
                    If bunsi Mod m = 0 And bunbo Mod m = 0 Then
                        n = m
                    End If
                Next
                bunsi = bunsi / n
                bunbo = bunbo / n
                ' mbun is the character width of the denominator. It is used below to centre
                ' fractions.
                mbun = bunbo.ToString.Length
            End If
            Select Case i
                Case 0 To 3
                    ' Whole numbers are shifted 8 px left for each character beyond the first,
                    ' which keeps them centred in the column.
                    If bunbo = 1 Then
                        Select Case bunsi.ToString.Length
                            Case 1
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, (65 + 60 * i) + 8, 50 + y)
                            Case 2
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, (65 + 60 * i) + 8 - 8, 50 + y)
                            Case 3
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, (65 + 60 * i) + 8 - 16, 50 + y)
                            Case 4
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, (65 + 60 * i) + 8 - 24, 50 + y)
                        End Select
                    Else
                        ' For a negative fraction the minus sign widens the figure by one
                        ' character. mbun2 ends up as the larger of the numerator width (including
                        ' "-") and mbun.
                        If bunsi < 0 Then
                            mbun = bunbo.ToString.Length + 1
                            mbun2 = bunbo.ToString.Length + 1
                        End If
                        If bunsi.ToString.Length > mbun Then
                            mbun2 = bunsi.ToString.Length
                        Else
                            mbun2 = mbun
                        End If
                        If bunsi < 0 Then
                            ' The sign is kept outside the "#numerator/denominator#" text, and the
                            ' numerator inside it is its absolute value. This is the same form
                            ' later stored in monkotas.
                            midasi3 = "-"
                        Else
                            midasi3 = ""
                        End If
                        Select Case mbun2
                            Case 1
                                ' Example: bub=5, wari=2, Z=1, i=7 gives 5/6. Here mbun2=1, so the
                                ' fraction is drawn at x=493.
                                gyou4(65 + 60 * i + 8, 45, midasi3 + "#" + Abs(bunsi).ToString + "/" + bunbo.ToString + "#", 5)

                            Case 2
                                gyou4(65 + 60 * i + 8 - 8, 45, midasi3 + "#" + Abs(bunsi).ToString + "/" + bunbo.ToString + "#", 5)
                            Case 3
                                gyou4(65 + 60 * i + 8 - 16, 45, midasi3 + "#" + Abs(bunsi).ToString + "/" + bunbo.ToString + "#", 5)
                            Case 4
                                gyou4(65 + 60 * i + 8 - 24, 45, midasi3 + "#" + Abs(bunsi).ToString + "/" + bunbo.ToString + "#", 5)
                        End Select

                    End If
                ' Column 4 is x=0, where y is undefined, so a "/" is drawn instead of a value.
                Case 4
                    g4.DrawString("/", fnt, Brushes.Black, 313, 50 + y)

                Case 5 To 8
                    If bunbo = 1 Then
                        Select Case bunsi.ToString.Length
                            Case 1
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, (65 + 60 * i) + 8, 50 + y)
                            Case 2
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, (65 + 60 * i) + 8 - 8, 50 + y)
                            Case 3
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, (65 + 60 * i) + 8 - 16, 50 + y)
                            Case 4
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, (65 + 60 * i) + 8 - 24, 50 + y)
                        End Select
                    Else
                        If bunsi < 0 Then
                            mbun = bunbo.ToString.Length + 1
                            mbun2 = bunbo.ToString.Length + 1
                        End If
                        If bunsi.ToString.Length > mbun Then
                            mbun2 = bunsi.ToString.Length
                        Else
                            mbun2 = mbun
                        End If
                        If bunsi < 0 Then
                            midasi3 = "-"
                        Else
                            midasi3 = ""
                        End If
                        Select Case mbun2
                            Case 1
                                gyou4(65 + 60 * i + 8, 45, midasi3 + "#" + Abs(bunsi).ToString + "/" + bunbo.ToString + "#", 5)

                            Case 2
                                gyou4(65 + 60 * i + 8 - 8, 45, midasi3 + "#" + Abs(bunsi).ToString + "/" + bunbo.ToString + "#", 5)
                            Case 3
                                gyou4(65 + 60 * i + 8 - 16, 45, midasi3 + "#" + Abs(bunsi).ToString + "/" + bunbo.ToString + "#", 5)
                            Case 4
                                gyou4(65 + 60 * i + 8 - 24, 45, midasi3 + "#" + Abs(bunsi).ToString + "/" + bunbo.ToString + "#", 5)
                        End Select

                    End If
            End Select
        Next i


        '空欄

        Do
            ' rnd.Next(0,8) yields 0–7, so column 8 is never hidden. Column 4 is excluded, and the
            ' second index must differ from the first.
            x(1) = rnd.Next(0, 8)
        Loop Until x(1) <> 4
        Do
            x(2) = rnd.Next(0, 8)
        Loop Until x(1) <> x(2) And x(2) <> 4

        ' x(4) serves only as a swap temporary, leaving x(1) < x(2).
        If x(1) > x(2) Then
            x(4) = x(2)
            x(2) = x(1)
            x(1) = x(4)
        End If


        Do
            x(3) = rnd.Next(0, 8)
        Loop Until x(1) <> x(3) And x(2) <> x(3) And x(3) <> 4

        ' These two swaps insert x(3) into the sorted pair, so ア, イ and ウ run left to right.
        If x(3) < x(2) Then
            x(4) = x(3)
            x(3) = x(2)
            x(2) = x(4)
        End If
        If x(2) < x(1) Then
            x(4) = x(2)
            x(2) = x(1)
            x(1) = x(4)
        End If


        ' Paints over the printed value, then draws the answer box and its label in the same cell.
        g4.FillRectangle(Brushes.White, 63 + 60 * x(1) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * x(1), 52, 47, 33)
        g4.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * x(1) - 11, 50 + y)
        g4.FillRectangle(Brushes.White, 63 + 60 * x(2) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * x(2), 52, 47, 33)
        g4.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * x(2) - 11, 50 + y)
        g4.FillRectangle(Brushes.White, 63 + 60 * x(3) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * x(3), 52, 47, 33)
        g4.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * x(3) - 11, 50 + y)

        ' Copies the finished table onto the problem surface just below the question text.
        g.DrawImage(img4, 0, 100, 600, 102)

        bunsi = bub
        ' Uses the same formula as the table loop for column x(1), so monkotas(1) equals the
        ' hidden value. Whole results are stored as plain numbers and the rest as "-#n/d#".
        bunbo = wari * Z * (x(1) - 4)
        If bunbo < 0 Then
            bunsi = -1 * bunsi
            bunbo = -1 * bunbo
        End If
        n = 1
        For m = 1 To 16
            If bunsi Mod m = 0 And bunbo Mod m = 0 Then
                n = m
            End If
        Next
        bunsi = bunsi / n
        bunbo = bunbo / n
        If bunsi < 0 Then
            midasi = "-"
        Else
            midasi = ""
        End If
        If bunbo = 1 Then
            monkotas(1) = bunsi.ToString
        Else
            monkotas(1) = midasi + "#" + Abs(bunsi).ToString + "/" + bunbo.ToString + "#"
        End If

        bunsi = bub
        bunbo = wari * Z * (x(2) - 4)
        If bunbo < 0 Then
            bunsi = -1 * bunsi
            bunbo = -1 * bunbo
        End If
        n = 1
        ' The limit of 100 only repeats extra checks. The largest common factor is still at most
        ' 8.
        For m = 1 To 100
            If bunsi Mod m = 0 And bunbo Mod m = 0 Then
                n = m
            End If
        Next
        bunsi = bunsi / n
        bunbo = bunbo / n
        If bunsi < 0 Then
            midasi = "-"
        Else
            midasi = ""
        End If
        If bunbo = 1 Then
            monkotas(2) = bunsi.ToString
        Else
            monkotas(2) = midasi + "#" + Abs(bunsi).ToString + "/" + bunbo.ToString + "#"
        End If

        bunsi = bub
        bunbo = wari * Z * (x(3) - 4)
        If bunbo < 0 Then
            bunsi = -1 * bunsi
            bunbo = -1 * bunbo
        End If
        n = 1
        For m = 1 To 100
            If bunsi Mod m = 0 And bunbo Mod m = 0 Then
                n = m
            End If
        Next
        bunsi = bunsi / n
        bunbo = bunbo / n
        If bunsi < 0 Then
            midasi = "-"
        Else
            midasi = ""
        End If
        If bunbo = 1 Then
            monkotas(3) = bunsi.ToString
        Else
            monkotas(3) = midasi + "#" + Abs(bunsi).ToString + "/" + bunbo.ToString + "#"
        End If

        ' bub and wari are already coprime here, so n stays 1 and the reduction changes nothing.
        bunsi = bub
        bunbo = wari
        n = 1
        For m = 1 To 100
            If bunsi Mod m = 0 And bunbo Mod m = 0 Then
                n = m
            End If
        Next
        bunsi = bunsi / n
        bunbo = bunbo / n
        If bunsi < 0 Then
            midasi = "-"
        Else
            midasi = ""
        End If
        ' Example: bub=-5, wari=2 gives "y=-#5/2x#". When wari is 1 it is rewritten, so bub=-6
        ' gives "y=-#6/x#".
        monkotas(4) = "y=" + midasi + "#" + Abs(bunsi).ToString + "/" + bunbo.ToString + "x#"
        If bunbo = 1 Then
            monkotas(4) = "y=" + midasi + "#" + Abs(bunsi).ToString + "/x#"
        End If

        ' Answer strip: the equation first, then the three blanks, each at a fixed horizontal
        ' offset.
        g44.FillRectangle(Brushes.White, 0, 0, 600, 102)
        gyou44(0, 0, monkotas(4), 5)
        gyou44(150, 0, "ｱ:" + monkotas(1), 5)
        gyou44(260, 0, "ｲ:" + monkotas(2), 5)
        gyou44(380, 0, "ｳ:" + monkotas(3), 5)

        g4c1.DrawImage(g4can, 0, 0, 600, 50)
        '''''''''''図のグラフ

        xo = 0 - 45
        ' Shifts the answer grid up and left so that it fits the pg surface.
        yo = 0 - 35

        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For i As Integer = 0 To 20
            pg.DrawLine(pen14b, 50 + xo, 70 + i * 25 + yo, 550 + xo, 70 + i * 25 + yo)
            pg.DrawLine(pen14b, 50 + xo + i * 25, 70 + yo, 50 + i * 25 + xo, 570 + yo)
        Next

        pg.DrawLine(pen3b, 50 + xo, 320 + yo, 550 + xo, 320 + yo)
        pg.DrawLine(pen3b, 50 + xo + 250, 70 + yo, 300 + xo, 570 + yo)
        pg.DrawString("5", fntg, Brushes.Black, 280 + xo, 183 + yo)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + xo, 433 + yo)
        pg.DrawString("5", fntg, Brushes.Black, 415 + xo, 324 + yo)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + xo, 324 + yo)
        pg.DrawString("O", fntg, Brushes.Black, 280 + xo, 324 + yo)

        ' bub / wari is a Double division, so the constant passed here keeps fractions (5/2 gives
        ' 2.5).
        graphwrite(xo, yo, bub / wari)

        pg.DrawString("x", fntge, Brushes.Black, 553 + xo, 306 + yo)
        pg.DrawString("y", fntge, Brushes.Black, 293 + xo, 45 + yo)

        gc1.DrawImage(pic, 0, 0, 600, 600)

        PictureBox1.Image = img


        '''''''''''''''共通
        midasi2 = "　yはxに反比例している表の空欄を埋め，" + "yをxの式で表しグラフを書きなさい。"

        ' The question number and text are written last, over the already drawn problem area.
        gyou2(0, 0, "１．", 5)
        gyou2(20, 0, midasi2, 20)

        ' Only this locally created dotted pen is disposed. The shared pens and fonts stay in use
        ' for later problems.
        pen14b.Dispose()
    End Sub
    ''' <summary>
    ''' Moves on to the second problem by running mon2.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub

End Class
