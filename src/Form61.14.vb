' Generates and draws problem 4 of a worksheet on inverse proportion, y = k/x, where k is a random
' reduced fraction, and a click handler that moves on to problem 5. mon4 clears the shared drawing
' surfaces and draws a blank grid. It builds a value table whose x row steps by 1 or 2, fills the
' y row from k, then hides three random y cells behind the labels ア, イ and ウ. The same k gives the
' answer strings in monkotas slots 1 to 4, an answer line drawn by gyou44 and an answer graph
' drawn on pg through graphwrite. monkotas(28) records k so the retry loop can keep it different
' from slots 25 to 27.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    Public Sub mon4()

        Dim htai As String

        Dim tai(6) As Integer

        Dim bb As Integer
        Dim cc As Integer
        Dim bunsi As Integer
        Dim bunbo As Integer
        Dim keta As Integer
        Dim bunsibunbo As Integer
        Dim chanouchano As Integer
        Dim xbai As Integer
        Dim yo As Integer


        ' monnum is form-level state and is set to 4 before any drawing.
        monnum = 4


        Dim myPen As Pen = New Pen(Color.Black, 1)
        myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)


        Dim zx As Integer = 25
        Dim zy As Integer = 28

        For i As Integer = 0 To 20
            g2.DrawLine(myPen, 50 + zx, 70 + i * 25 + zy, 550 + zx, 70 + i * 25 + zy)
        Next i
        For i As Integer = 0 To 20
            g2.DrawLine(myPen, 50 + zx + i * 25, 70 + zy, 50 + i * 25 + zx, 570 + zy)
        Next i
        g2.DrawLine(pen3b, 50 + zx, 320 + zy, 550 + zx, 320 + zy)
        g2.DrawLine(pen3b, 50 + zx + 250, 70 + zy, 300 + zx, 570 + zy)

        g2.DrawString("5", fntg, Brushes.Black, 280 + zx, 183 + zy)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + zx, 433 + zy)

        g2.DrawString("5", fntg, Brushes.Black, 415 + zx, 324 + zy)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + zx, 324 + zy)

        g2.DrawString("O", fntg, Brushes.Black, 280 + zx, 324 + zy)
        g2.DrawString("x", fntge, Brushes.Black, 553 + zx, 306 + zy)
        g2.DrawString("y", fntge, Brushes.Black, 293 + zx, 45 + zy)

        ' Draws img2 scaled into a 400 px square at (100,160) on the main image.
        g.DrawImage(img2, 100, 160, 400, 400)

        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)

        ' Table frame: rows at y = 1, 40 and 100, and a divider at x = 54 that separates the x and
        ' y headers from the values.
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)

        yo = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - yo)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - yo)

        yo = 6
        ' The upper bound is exclusive, so xbai is 1 or 2 and the x row reads -4..4 or -8..8 in
        ' steps of 2. Column i = 4 is always x = 0.
        xbai = rnd.Next(1, 3)
        For i As Integer = 0 To 8
            ' Non-negative values have no minus sign, so they are shifted 8 px right to line up
            ' with the negative ones.
            If i <= 3 Then
                g4.DrawString(((i - 4) * xbai).ToString, fnt, Brushes.Black, 65 + 60 * i, yo)
            Else
                g4.DrawString(((i - 4) * xbai).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, yo)
            End If
        Next i

        ' Picks the constant k = bunsibunbo/chanouchano and retries until its "a,b" string differs
        ' from the strings in monkotas slots 25, 26 and 27.
        Do
            ' Numerator magnitude comes from a fixed list of 20 values between 1 and 32.
            Select Case rnd.Next(0, 20)
                Case 0
                    bunsibunbo = 1
                Case 1
                    bunsibunbo = 2
                Case 2
                    bunsibunbo = 3
                Case 3
                    bunsibunbo = 4
                Case 4
                    bunsibunbo = 5
                Case 5
                    bunsibunbo = 6
                Case 6
                    bunsibunbo = 8
                Case 7
                    bunsibunbo = 9
                Case 8
                    bunsibunbo = 10
                Case 9
                    bunsibunbo = 12
                Case 10
                    bunsibunbo = 15
                Case 11
                    bunsibunbo = 16
                Case 12
                    bunsibunbo = 18
                Case 13
                    bunsibunbo = 20
                Case 14
                    bunsibunbo = 21
                Case 15
                    bunsibunbo = 24
                Case 16
                    bunsibunbo = 25
                Case 17
                    bunsibunbo = 27
                Case 18
                    bunsibunbo = 30
                Case 19
                    bunsibunbo = 32
            End Select

            chanouchano = rnd.Next(1, 4)
            ' The denominator is 1 for 9 of the 11 outcomes and 2 or 3 otherwise, so k is usually
            ' a whole number.
            Select Case rnd.Next(0, 11)
                Case 0 To 8
                    chanouchano = 1
                Case 9
                    chanouchano = 2
                Case 10
                    chanouchano = 3
            End Select

            ' Even odds of a negative constant.
            If rnd.Next(0, 2) < 1 Then
                bunsibunbo = bunsibunbo
            Else
                bunsibunbo = -1 * bunsibunbo
            End If

            ' cc ends as the largest i up to 32 that divides both values. VB Mod returns 0 for
            ' negative multiples, so the sign does not matter. Example: -6 and 3 give cc = 3, and
            ' k becomes -2/1. The divisions are exact, so converting back to Integer loses
            ' nothing.
            cc = 1
            For i As Integer = 1 To 32
                If bunsibunbo Mod i = 0 And chanouchano Mod i = 0 Then
                    cc = i
                End If
            Next i
            bunsibunbo = bunsibunbo / cc
            chanouchano = chanouchano / cc

            ' Stored as, for example, "-2,1" for the Until test below.
            monkotas(28) = bunsibunbo.ToString & "," & chanouchano.ToString

        Loop Until monkotas(28) <> monkotas(26) And monkotas(28) <> monkotas(25) And monkotas(28) <> monkotas(27)


        ' Fills the y row: for x = (i-4)*xbai, y = bunsibunbo/(chanouchano*x), kept as a fraction.
        For i As Integer = 0 To 8
            If i <> 4 Then

                ' Example: k = -6/1, xbai = 2, i = 1 gives x = -6 and bunbo = -6. The sign moves
                ' to the numerator, 6/6 reduces by 6, and the cell shows "1".
                bunsi = bunsibunbo
                bunbo = chanouchano * (i - 4) * xbai
                ' Keeps the denominator positive so any minus sign belongs to the numerator.
                If bunbo < 0 Then
                    bunsi = -1 * bunsi
                    bunbo = -1 * bunbo
                End If
                cc = 1
                ' Reduces by the largest common divisor found among 1 to 16.
                For j As Integer = 1 To 16
                    If bunsi Mod j = 0 And bunbo Mod j = 0 Then
                        cc = j
                    End If
                Next j
                bunsi = bunsi / cc
                bunbo = bunbo / cc

            End If

            ' Columns 0-3 and 5-8 are drawn the same way. Column 4 (x = 0) has no y value and
            ' shows "/".
            Select Case i
                Case 0 To 3
                    ' Whole numbers are drawn directly and moved 8 px left for each extra
                    ' character.
                    If bunbo = 1 Then
                        Select Case bunsi.ToString.Length
                            Case 1
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 50 + yo)
                            Case 2
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 50 + yo)
                            Case 3
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 50 + yo)
                            Case 4
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 24, 50 + yo)
                        End Select
                    Else

                        ' bb is the denominator width, plus one for the minus sign drawn before
                        ' the fraction. keta is the wider of that and the numerator text, which
                        ' counts its own sign, and it chooses the left shift passed to gyou4.
                        If bunsi < 0 Then
                            bb = bunbo.ToString.Length + 1
                            keta = bunbo.ToString.Length + 1
                        Else
                            bb = bunbo.ToString.Length
                        End If
                        If bunsi.ToString.Length > bb Then
                            keta = bunsi.ToString.Length
                        Else
                            keta = bb
                        End If
                        If bunsi >= 0 Then
                            htai = ""
                        Else
                            htai = "-"
                        End If

                        ' gyou4 receives the sign, then numerator/denominator wrapped in #...#. A
                        ' keta above 4 matches no Case and draws nothing.
                        Select Case keta
                            Case 1
                                gyou4(65 + 60 * i + 8, 45, htai & "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#", 5)
                            Case 2
                                gyou4(65 + 60 * i + 8 - 8, 45, htai & "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#", 5)
                            Case 3
                                gyou4(65 + 60 * i + 8 - 16, 45, htai & "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#", 5)
                            Case 4
                                gyou4(65 + 60 * i + 8 - 24, 45, htai & "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#", 5)
                        End Select

                    End If


                Case 4
                    g4.DrawString("/", fnt, Brushes.Black, 313, 50 + yo)
                Case 5 To 8
                    If bunbo = 1 Then
                        Select Case bunsi.ToString.Length
                            Case 1
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 50 + yo)
                            Case 2
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 50 + yo)
                            Case 3
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 50 + yo)
                            Case 4
                                g4.DrawString(bunsi.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 24, 50 + yo)
                        End Select
                    Else
                        ' Same width and sign logic as for columns 0 to 3.
                        If bunsi < 0 Then
                            bb = bunbo.ToString.Length + 1
                            keta = bunbo.ToString.Length + 1
                        Else
                            bb = bunbo.ToString.Length
                        End If
                        If bunsi.ToString.Length > bb Then
                            keta = bunsi.ToString.Length
                        Else
                            keta = bb
                        End If
                        If bunsi >= 0 Then
                            htai = ""
                        Else
                            htai = "-"
                        End If

                        Select Case keta
                            Case 1
                                gyou4(65 + 60 * i + 8, 45, htai & "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#", 5)
                            Case 2
                                gyou4(65 + 60 * i + 8 - 8, 45, htai & "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#", 5)
                            Case 3
                                gyou4(65 + 60 * i + 8 - 16, 45, htai & "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#", 5)
                            Case 4
                                gyou4(65 + 60 * i + 8 - 24, 45, htai & "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#", 5)
                        End Select
                    End If
            End Select




        Next i

        ' Chooses three distinct hidden columns from 0 to 7, excluding 4. The x = 0 column and
        ' column 8 are never hidden.
        Do
            tai(1) = rnd.Next(0, 8)
        Loop Until tai(1) <> 4
        Do
            tai(2) = rnd.Next(0, 8)

        Loop Until tai(1) <> tai(2) And tai(2) <> 4
        ' tai(4) is only a swap slot. These swaps sort the three picks so that ア, イ and ウ run left
        ' to right. Example: picks 6, 2, 0 become 2, 6, then 2, 0, 6, then 0, 2, 6.
        If tai(1) > tai(2) Then
            tai(4) = tai(2)
            tai(2) = tai(1)
            tai(1) = tai(4)
        End If

        Do
            tai(3) = rnd.Next(0, 8)
        Loop Until tai(1) <> tai(3) And tai(2) <> tai(3) And tai(3) <> 4
        If tai(3) < tai(2) Then
            tai(4) = tai(3)
            tai(3) = tai(2)
            tai(2) = tai(4)
        End If

        If tai(2) < tai(1) Then
            tai(4) = tai(2)
            tai(2) = tai(1)
            tai(1) = tai(4)
        End If
        ' Blanks the y cell, frames it and writes the label. The white fill is wider than the
        ' frame so it covers any value drawn there.
        g4.FillRectangle(Brushes.White, 63 + 60 * tai(1) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * tai(1), 52, 47, 33)
        g4.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * tai(1) - 11, 50 + yo)
        g4.FillRectangle(Brushes.White, 63 + 60 * tai(2) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * tai(2), 52, 47, 33)
        g4.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * tai(2) - 11, 50 + yo)
        g4.FillRectangle(Brushes.White, 63 + 60 * tai(3) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * tai(3), 52, 47, 33)
        g4.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * tai(3) - 11, 50 + yo)

        ' Places the finished table on the main image at y = 100.
        g.DrawImage(img4, 0, 100, 600, 102)


        ' Answer for ア: the same fraction as the table cell at column tai(1), stored as a plain
        ' integer or in the #...# form that gyou44 draws.
        bunsi = bunsibunbo
        bunbo = chanouchano * xbai * (tai(1) - 4)
        If bunbo < 0 Then
            bunsi = -1 * bunsi
            bunbo = -1 * bunbo
        End If
        cc = 1
        For j As Integer = 1 To 16
            If bunsi Mod j = 0 And bunbo Mod j = 0 Then
                cc = j
            End If
        Next j
        bunsi = bunsi / cc
        bunbo = bunbo / cc
        If bunsi >= 0 Then
            htai = ""
        Else
            htai = "-"
        End If

        If bunbo = 1 Then
            monkotas(1) = bunsi.ToString
        Else
            monkotas(1) = htai & "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#"
        End If

        ' Answer for イ, computed the same way but searching divisors up to 100.
        bunsi = bunsibunbo
        bunbo = chanouchano * xbai * (tai(2) - 4)
        If bunbo < 0 Then
            bunsi = -1 * bunsi
            bunbo = -1 * bunbo
        End If
        cc = 1
        For j As Integer = 1 To 100
            If bunsi Mod j = 0 And bunbo Mod j = 0 Then
                cc = j
            End If
        Next j
        bunsi = bunsi / cc
        bunbo = bunbo / cc
        If bunsi >= 0 Then
            htai = ""
        Else
            htai = "-"
        End If

        If bunbo = 1 Then
            monkotas(2) = bunsi.ToString
        Else
            monkotas(2) = htai & "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#"
        End If

        ' Answer for ウ, computed the same way as イ.
        bunsi = bunsibunbo
        bunbo = chanouchano * xbai * (tai(3) - 4)
        If bunbo < 0 Then
            bunsi = -1 * bunsi
            bunbo = -1 * bunbo
        End If
        cc = 1
        For j As Integer = 1 To 100
            If bunsi Mod j = 0 And bunbo Mod j = 0 Then
                cc = j
            End If
        Next j
        bunsi = bunsi / cc
        bunbo = bunbo / cc
        If bunsi >= 0 Then
            htai = ""
        Else
            htai = "-"
        End If

        If bunbo = 1 Then
            monkotas(3) = bunsi.ToString
        Else
            monkotas(3) = htai & "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "#"
        End If


        ' Formula answer built from k itself. Example: -6/1 gives "y=-#6/x#", and 5/2 gives
        ' "y=#5/2x#".
        bunsi = bunsibunbo
        bunbo = chanouchano
        cc = 1
        For j As Integer = 1 To 100
            If bunsi Mod j = 0 And bunbo Mod j = 0 Then
                cc = j
            End If
        Next j
        bunsi = bunsi / cc
        bunbo = bunbo / cc
        If bunsi >= 0 Then
            htai = ""
        Else
            htai = "-"
        End If

        monkotas(4) = "y=" & htai & "#" & Math.Abs(bunsi).ToString & "/" & bunbo.ToString & "x#"
        If bunbo = 1 Then
            monkotas(4) = "y=" & htai & "#" & Math.Abs(bunsi).ToString & "/x#"
        End If
        ' Answer line: the formula first, then the three cell answers at fixed x offsets of 150,
        ' 260 and 380.
        g44.FillRectangle(Brushes.White, 0, 0, 600, 102)

        gyou44(0, 0, monkotas(4), 5)
        gyou44(150, 0, "ｱ:" & monkotas(1), 5)
        gyou44(260, 0, "ｲ:" & monkotas(2), 5)
        gyou44(380, 0, "ｳ:" & monkotas(3), 5)

        g4c4.DrawImage(g4can, 0, 0, 600, 50)

        ' Second grid for the answer graph, with a new offset and the same 25 px unit.
        zx = -45
        zy = -35


        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For i As Integer = 0 To 20
            pg.DrawLine(myPen, 50 + zx, 70 + i * 25 + zy, 550 + zx, 70 + i * 25 + zy)
        Next i
        For i As Integer = 0 To 20
            pg.DrawLine(myPen, 50 + zx + i * 25, 70 + zy, 50 + i * 25 + zx, 570 + zy)
        Next i
        pg.DrawLine(pen3b, 50 + zx, 320 + zy, 550 + zx, 320 + zy)
        pg.DrawLine(pen3b, 50 + zx + 250, 70 + zy, 300 + zx, 570 + zy)

        pg.DrawString("5", fntg, Brushes.Black, 280 + zx, 183 + zy)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + zx, 433 + zy)

        pg.DrawString("5", fntg, Brushes.Black, 415 + zx, 324 + zy)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + zx, 324 + zy)

        pg.DrawString("O", fntg, Brushes.Black, 280 + zx, 324 + zy)

        ' The / operator on two Integers yields a Double, so k is passed unrounded (5/2 gives
        ' 2.5).
        graphwrite(zx, zy, bunsibunbo / chanouchano)


        pg.DrawString("x", fntge, Brushes.Black, 553 + zx, 306 + zy)
        pg.DrawString("y", fntge, Brushes.Black, 293 + zx, 45 + zy)


        ' Copies pic onto gc4 at full 600 px size.
        gc4.DrawImage(pic, 0, 0, 600, 600)

        PictureBox1.Image = img

        ' Prompt text, led by a full-width space: y is inversely proportional to x in the table;
        ' fill the blanks, express y in terms of x and draw the graph.
        htai = "　" & "yはxに反比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。"

        ' The problem number is drawn at x = 0 and the prompt at x = 20.
        gyou2(0, 0, "４．", 5)
        gyou2(20, 0, htai, 20)

        ' myPen is created in this method, so it is disposed here after both grids are drawn.
        myPen.Dispose()


    End Sub

    ''' <summary>
    ''' Moves on to problem 5.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub

End Class
