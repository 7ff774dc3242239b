' Generates two randomized worksheet problems: problem 2 asks for ranges of x to be drawn on
' number lines, and problem 3 is a table of a proportional relationship with hidden cells. Each
' generator clears the drawing surfaces, draws the question artwork through g onto img, draws the
' matching answer artwork through pg, and then writes the text with gyou2 (and, for problem 2,
' gyou2pg on the answer side). Random values come from the shared rnd. Results stay in shared
' fields: monnum holds the current problem number, and problem 3 stores the values behind its
' questions in monkota and monkotas. The button handlers simply rerun a generator, so each click
' gives a new set of numbers.
Imports System.Drawing.Drawing2D

Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    '２．変域
    Public Sub mon2()
        ' Slots 1 to 5 of each array belong to sub-questions (1) to (5), and slot 0 is not used.
        ' iranum holds the left or only endpoint and iranum2 holds the right endpoint, both as
        ' tick indices 1 to 13.
        Const numw = 10
        Dim iranum(numw) As Integer
        Dim iranum2(numw) As Integer
        Dim mon As String   '問題文
        Dim mon1(numw) As String

        ' Records the current problem number in the shared monnum field before anything is drawn.
        monnum = 2
        ' Blanks the third picture box's image and reattaches it, so nothing left over from an
        ' earlier problem stays visible there.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' Draws five blank number lines, 100 px apart, at y = 124, 224, ..., 524. Each line has 13
        ' ticks at x = 65 + 38i, with labels i - 7, so they run from -6 to 6.
        For j = 1 To 5
            g.DrawLine(pen1b, 80, 24 + 100 * j, 580, 24 + 100 * j)
            For i = 1 To 13
                g.DrawLine(pen1b, 65 + i * 38, 24 + 100 * j - 6, 65 + i * 38, 24 + 100 * j + 6)
            Next
            ' Draws a taller tick at i = 7 (65 + 7*38 = 331) to mark zero.
            g.DrawLine(pen1b, 331, 24 + 100 * j - 8, 331, 24 + 100 * j + 8)    '0
            For i = 1 To 13
                ' Negative labels (i <= 6) start 5 px further left so that their minus sign does
                ' not push the digit off its tick.
                If i <= 6 Then
                    g.DrawString((i - 7).ToString, fntt, Brushes.Black, 55 + i * 38, 33 + 100 * j)
                Else
                    g.DrawString((i - 7).ToString, fntt, Brushes.Black, 60 + i * 38, 33 + 100 * j)
                End If
            Next

        Next

        ' Repeats the same five number lines on the answer surface, shifted 60 px left. Zero sits
        ' at 271, and tick i is at 5 + 38i.
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For j = 1 To 5
            pg.DrawLine(pen1b, 20, 24 + 100 * j, 520, 24 + 100 * j)
            For i = 1 To 13
                pg.DrawLine(pen1b, 65 + i * 38 - 60, 24 + 100 * j - 6, 65 + i * 38 - 60, 24 + 100 * j + 6)
            Next
            pg.DrawLine(pen1b, 271, 24 + 100 * j - 8, 271, 24 + 100 * j + 8)
            For i = 1 To 13
                If i <= 6 Then
                    pg.DrawString((i - 7).ToString, fntt, Brushes.Black, 55 + i * 38 - 60, 33 + 100 * j)
                Else
                    pg.DrawString((i - 7).ToString, fntt, Brushes.Black, 60 + i * 38 - 60, 33 + 100 * j)
                End If
            Next

        Next

        '(1)
        iranum(1) = rnd.Next(0, 13) + 1
        ' Picks a point from -6 to 6 and draws a thick ray from the left end (x = 20) to it. A
        ' filled dot means the point is included (≦), and a white dot with an outline means it is
        ' excluded (＜). For example, iranum(1) = 9 gives the value 2, a dot at x = 5 + 342 = 347,
        ' and the text "x≦2".
        Select Case rnd.Next(0, 2)
            Case 0
                pg.DrawLine(pen3b, 20, 24 + 100, 65 + iranum(1) * 38 - 60, 24 + 100)
                pg.FillEllipse(Brushes.Black, 65 + iranum(1) * 38 - 4 - 60, 24 + 100 - 4, 8, 8)
                mon1(1) = "x≦" + (iranum(1) - 7).ToString


            Case 1
                pg.DrawLine(pen3b, 20, 24 + 100, 65 + iranum(1) * 38 - 60, 24 + 100)
                ' The white fill is drawn over the end of the ray and then outlined, so the open
                ' circle hides the line under it.
                pg.FillEllipse(Brushes.White, 65 + iranum(1) * 38 - 4 - 60, 24 + 100 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum(1) * 38 - 4 - 60, 24 + 100 - 4, 8, 8, 0, 360)
                mon1(1) = "x＜" + (iranum(1) - 7).ToString


        End Select
        '(2)
        iranum(2) = rnd.Next(0, 13) + 1
        ' Mirrors problem (1) with a ray from the right end (x = 520) to the point, for ≧ or ＞.
        Select Case rnd.Next(0, 2)
            Case 0
                pg.DrawLine(pen3b, 520, 24 + 100 * 2, 65 + iranum(2) * 38 - 60, 24 + 100 * 2)
                pg.FillEllipse(Brushes.Black, 65 + iranum(2) * 38 - 4 - 60, 24 + 100 * 2 - 4, 8, 8)
                mon1(2) = "x≧" + (iranum(2) - 7).ToString


            Case 1
                pg.DrawLine(pen3b, 520, 24 + 100 * 2, 65 + iranum(2) * 38 - 60, 24 + 100 * 2)
                pg.FillEllipse(Brushes.White, 65 + iranum(2) * 38 - 4 - 60, 24 + 100 * 2 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum(2) * 38 - 4 - 60, 24 + 100 * 2 - 4, 8, 8, 0, 360)
                mon1(2) = "x＞" + (iranum(2) - 7).ToString

        End Select
        '(3)
        iranum(3) = rnd.Next(0, 12) + 1
        Do
            iranum2(3) = rnd.Next(0, 13) + 1
        Loop While Not (iranum(3) < iranum2(3))
        ' The segment is drawn before the endpoint markers, so white open circles can cover its
        ' ends.
        pg.DrawLine(pen3b, 65 + iranum(3) * 38 - 60, 24 + 100 * 3, 65 + iranum2(3) * 38 - 60, 24 + 100 * 3)
        ' Four cases cover each inclusive/exclusive pairing of the two ends. The text uses ≦ for a
        ' filled end and ＜ for an open one, in the same order as the markers.
        Select Case rnd.Next(0, 4)
            Case 0
                pg.FillEllipse(Brushes.Black, 65 + iranum(3) * 38 - 4 - 60, 24 + 100 * 3 - 4, 8, 8)
                pg.FillEllipse(Brushes.Black, 65 + iranum2(3) * 38 - 4 - 60, 24 + 100 * 3 - 4, 8, 8)
                mon1(3) = (iranum(3) - 7).ToString + "≦x≦" + (iranum2(3) - 7).ToString
            Case 1
                pg.FillEllipse(Brushes.White, 65 + iranum(3) * 38 - 4 - 60, 24 + 100 * 3 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum(3) * 38 - 4 - 60, 24 + 100 * 3 - 4, 8, 8, 0, 360)
                pg.FillEllipse(Brushes.Black, 65 + iranum2(3) * 38 - 4 - 60, 24 + 100 * 3 - 4, 8, 8)
                mon1(3) = (iranum(3) - 7).ToString + "＜x≦" + (iranum2(3) - 7).ToString
            Case 2
                pg.FillEllipse(Brushes.Black, 65 + iranum(3) * 38 - 4 - 60, 24 + 100 * 3 - 4, 8, 8)
                pg.FillEllipse(Brushes.White, 65 + iranum2(3) * 38 - 4 - 60, 24 + 100 * 3 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum2(3) * 38 - 4 - 60, 24 + 100 * 3 - 4, 8, 8, 0, 360)
                mon1(3) = (iranum(3) - 7).ToString + "≦x＜" + (iranum2(3) - 7).ToString
            Case 3
                pg.FillEllipse(Brushes.White, 65 + iranum(3) * 38 - 4 - 60, 24 + 100 * 3 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum(3) * 38 - 4 - 60, 24 + 100 * 3 - 4, 8, 8, 0, 360)
                pg.FillEllipse(Brushes.White, 65 + iranum2(3) * 38 - 4 - 60, 24 + 100 * 3 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum2(3) * 38 - 4 - 60, 24 + 100 * 3 - 4, 8, 8, 0, 360)
                mon1(3) = (iranum(3) - 7).ToString + "＜x＜" + (iranum2(3) - 7).ToString
        End Select

        '(4)
        iranum(4) = rnd.Next(0, 12) + 1
        Do
            iranum2(4) = rnd.Next(0, 13) + 1
        Loop While Not (iranum(4) < iranum2(4))
        pg.DrawLine(pen3b, 65 + iranum(4) * 38 - 60, 24 + 100 * 4, 65 + iranum2(4) * 38 - 60, 24 + 100 * 4)
        Select Case rnd.Next(0, 4)
            Case 0
                pg.FillEllipse(Brushes.Black, 65 + iranum(4) * 38 - 4 - 60, 24 + 100 * 4 - 4, 8, 8)
                pg.FillEllipse(Brushes.Black, 65 + iranum2(4) * 38 - 4 - 60, 24 + 100 * 4 - 4, 8, 8)
                mon1(4) = (iranum(4) - 7).ToString + "≦x≦" + (iranum2(4) - 7).ToString
            Case 1
                pg.FillEllipse(Brushes.White, 65 + iranum(4) * 38 - 4 - 60, 24 + 100 * 4 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum(4) * 38 - 4 - 60, 24 + 100 * 4 - 4, 8, 8, 0, 360)
                pg.FillEllipse(Brushes.Black, 65 + iranum2(4) * 38 - 4 - 60, 24 + 100 * 4 - 4, 8, 8)
                mon1(4) = (iranum(4) - 7).ToString + "＜x≦" + (iranum2(4) - 7).ToString
            Case 2
                pg.FillEllipse(Brushes.Black, 65 + iranum(4) * 38 - 4 - 60, 24 + 100 * 4 - 4, 8, 8)
                pg.FillEllipse(Brushes.White, 65 + iranum2(4) * 38 - 4 - 60, 24 + 100 * 4 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum2(4) * 38 - 4 - 60, 24 + 100 * 4 - 4, 8, 8, 0, 360)
                mon1(4) = (iranum(4) - 7).ToString + "≦x＜" + (iranum2(4) - 7).ToString
            Case 3
                pg.FillEllipse(Brushes.White, 65 + iranum(4) * 38 - 4 - 60, 24 + 100 * 4 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum(4) * 38 - 4 - 60, 24 + 100 * 4 - 4, 8, 8, 0, 360)
                pg.FillEllipse(Brushes.White, 65 + iranum2(4) * 38 - 4 - 60, 24 + 100 * 4 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum2(4) * 38 - 4 - 60, 24 + 100 * 4 - 4, 8, 8, 0, 360)
                mon1(4) = (iranum(4) - 7).ToString + "＜x＜" + (iranum2(4) - 7).ToString
        End Select

        '(5)
        iranum(5) = rnd.Next(0, 12) + 1
        Do
            iranum2(5) = rnd.Next(0, 13) + 1
        Loop While Not (iranum(5) < iranum2(5))
        pg.DrawLine(pen3b, 65 + iranum(5) * 38 - 60, 24 + 100 * 5, 65 + iranum2(5) * 38 - 60, 24 + 100 * 5)
        Select Case rnd.Next(0, 4)
            Case 0
                pg.FillEllipse(Brushes.Black, 65 + iranum(5) * 38 - 4 - 60, 24 + 100 * 5 - 4, 8, 8)
                pg.FillEllipse(Brushes.Black, 65 + iranum2(5) * 38 - 4 - 60, 24 + 100 * 5 - 4, 8, 8)
                mon1(5) = (iranum(5) - 7).ToString + "≦x≦" + (iranum2(5) - 7).ToString
            Case 1
                pg.FillEllipse(Brushes.White, 65 + iranum(5) * 38 - 4 - 60, 24 + 100 * 5 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum(5) * 38 - 4 - 60, 24 + 100 * 5 - 4, 8, 8, 0, 360)
                pg.FillEllipse(Brushes.Black, 65 + iranum2(5) * 38 - 4 - 60, 24 + 100 * 5 - 4, 8, 8)
                mon1(5) = (iranum(5) - 7).ToString + "＜x≦" + (iranum2(5) - 7).ToString
            Case 2
                pg.FillEllipse(Brushes.Black, 65 + iranum(5) * 38 - 4 - 60, 24 + 100 * 5 - 4, 8, 8)
                pg.FillEllipse(Brushes.White, 65 + iranum2(5) * 38 - 4 - 60, 24 + 100 * 5 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum2(5) * 38 - 4 - 60, 24 + 100 * 5 - 4, 8, 8, 0, 360)
                mon1(5) = (iranum(5) - 7).ToString + "≦x＜" + (iranum2(5) - 7).ToString
            Case 3
                pg.FillEllipse(Brushes.White, 65 + iranum(5) * 38 - 4 - 60, 24 + 100 * 5 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum(5) * 38 - 4 - 60, 24 + 100 * 5 - 4, 8, 8, 0, 360)
                pg.FillEllipse(Brushes.White, 65 + iranum2(5) * 38 - 4 - 60, 24 + 100 * 5 - 4, 8, 8)
                pg.DrawArc(pen1b, 65 + iranum2(5) * 38 - 4 - 60, 24 + 100 * 5 - 4, 8, 8, 0, 360)
                mon1(5) = (iranum(5) - 7).ToString + "＜x＜" + (iranum2(5) - 7).ToString
        End Select


        ' Assigns pic to kotacan once all answer drawing on pg is finished.
        kotacan = pic


        ' Shows the question image, which by now holds only the blank number lines.
        PictureBox1.Image = (img) '問題文

        mon = "　次のxの変域を数直線上に表しなさい。"


        ' Text rows are placed at y = 60, 160, ..., 460, each about 64 px above its number line,
        ' and each label "(n)" is followed by the inequality it asks about.
        gyou2(0, 0, "２．", 5)
        gyou2(30, 0, mon, 20) '問題文
        gyou2(20, 60, "(1)", 5)
        gyou2(80, 60, mon1(1), 10)
        gyou2(20, 160, "(2)", 5)
        gyou2(80, 160, mon1(2), 10)
        gyou2(20, 260, "(3)", 5)
        gyou2(80, 260, mon1(3), 10)
        gyou2(20, 360, "(4)", 5)
        gyou2(80, 360, mon1(4), 10)
        gyou2(20, 460, "(5)", 5)
        gyou2(80, 460, mon1(5), 10)

        ' Writes the same labels and inequalities onto the answer surface, so that it pairs each
        ' inequality with its drawn solution.
        gyou2pg(20, 60, "(1)", 5)
        gyou2pg(80, 60, mon1(1), 10)
        gyou2pg(20, 160, "(2)", 5)
        gyou2pg(80, 160, mon1(2), 10)
        gyou2pg(20, 260, "(3)", 5)
        gyou2pg(80, 260, mon1(3), 10)
        gyou2pg(20, 360, "(4)", 5)
        gyou2pg(80, 360, mon1(4), 10)
        gyou2pg(20, 460, "(5)", 5)
        gyou2pg(80, 460, mon1(5), 10)


    End Sub

    ''' <summary>
    ''' Each click regenerates problem 3 with new random numbers.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub
    '３．比例
    Public Sub mon3()
        ' iranum(1..3) are the table columns to hide, iranum(4) is a scratch slot for swaps, and
        ' iranum(5) and iranum(6) are the x values used in questions (3) and (4).
        Const numw = 10
        Dim iranum(numw) As Integer
        Dim mon As String   '問題文
        monnum = 3
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' Draws a three-line grid with an x row (y 100 to 140) and a y row (140 to 180), plus a
        ' divider at x = 55 after the row headers.
        g.DrawLine(pen2b, 25, 100, 585, 100)
        g.DrawLine(pen2b, 25, 140, 585, 140)
        g.DrawLine(pen2b, 25, 180, 585, 180)
        g.DrawLine(pen2b, 55, 100, 55, 180)
        Dim hosei As Integer
        hosei = 1
        g.DrawString("x", fntcc, Brushes.Black, 28, 100 - hosei)
        g.DrawString("y", fntcc, Brushes.Black, 28, 140 - hosei)
        hosei = 6
        Dim m As Integer
        Dim s As Integer
        ' m is 1 or 2 and sets the x step. Column i (0 to 8) shows x = (i - 4)m, so with m = 2 the
        ' row reads -8, -6, ..., 8.
        m = rnd.Next(1, 3)
        For i = 0 To 8
            ' Columns from x = 0 onward shift 8 px right, because they have no minus sign to take
            ' up width.
            If i > 3 Then
                g.DrawString(((i - 4) * m).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 100 + hosei)
            Else
                g.DrawString(((i - 4) * m).ToString, fnt, Brushes.Black, 65 + 60 * i, 100 + hosei)
            End If
        Next

        ' Chooses |s| from 2 to 15 so that the largest |y| = 4|s|m stays below 100. This keeps
        ' every y value to two digits plus an optional sign, so the 1-to-3-character cases below
        ' cover every entry.
        Do
            s = rnd.Next(2, 16)
        Loop While Not (s * 4 * m < 100)
        ' Gives s a random sign, so the table may be increasing or decreasing.
        If rnd.Next(0, 2) < 1 Then
            s = s
        Else
            s = -1 * s
        End If
        For i = 0 To 8
            If i > 3 Then
                ' For columns with x >= 0, wider numbers move 8 px left per extra character so
                ' they stay roughly centered.
                Select Case ((i - 4) * s * m).ToString.Length
                    Case 1
                        g.DrawString(((i - 4) * s * m).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 140 + hosei)
                    Case 2
                        g.DrawString(((i - 4) * s * m).ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 140 + hosei)
                    Case 3
                        g.DrawString(((i - 4) * s * m).ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 140 + hosei)
                End Select
            Else
                ' For columns with x < 0, the start point shifts by string length in the same way,
                ' but from a base 8 px further left.
                Select Case ((i - 4) * s * m).ToString.Length
                    Case 1
                        g.DrawString(((i - 4) * s * m).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 140 + hosei)
                    Case 2
                        g.DrawString(((i - 4) * s * m).ToString, fnt, Brushes.Black, 65 + 60 * i, 140 + hosei)
                    Case 3
                        g.DrawString(((i - 4) * s * m).ToString, fnt, Brushes.Black, 65 + 60 * i - 8, 140 + hosei)
                End Select
            End If

        Next
        ' Chooses three different columns from 0 to 7 to hide. Column 8 is never chosen. iranum(4)
        ' is the temporary slot for each swap.
        iranum(1) = rnd.Next(0, 8)
        Do
            iranum(2) = rnd.Next(0, 8)
        Loop While iranum(1) = iranum(2)

        ' This swap and the two below sort the three columns into ascending order, so ア, イ and ウ
        ' appear left to right. For example, a draw of 5, 2, 3 becomes 2, 5 after the first swap,
        ' then 2, 3, 5.
        If iranum(1) > iranum(2) Then
            iranum(4) = iranum(2)
            iranum(2) = iranum(1)
            iranum(1) = iranum(4)
        End If
        Do
            iranum(3) = rnd.Next(0, 8)
        Loop While Not ((iranum(1) <> iranum(3)) And (iranum(2) <> iranum(3)))
        If iranum(3) < iranum(2) Then
            iranum(4) = iranum(3)
            iranum(3) = iranum(2)
            iranum(2) = iranum(4)
        End If

        If iranum(2) < iranum(1) Then
            iranum(4) = iranum(2)
            iranum(2) = iranum(1)
            iranum(1) = iranum(4)
        End If
        ' Whites out the printed y value under a hidden cell, then draws a box and its label in
        ' the same place.
        g.FillRectangle(Brushes.White, 63 + 60 * iranum(1) - 8, 142, 60, 33)
        g.DrawRectangle(pen1b, 63 + 60 * iranum(1), 142, 47, 33)

        g.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * iranum(1) - 11, 140 + hosei)

        g.FillRectangle(Brushes.White, 63 + 60 * iranum(2) - 8, 142, 60, 33)
        g.DrawRectangle(pen1b, 63 + 60 * iranum(2), 142, 47, 33)

        g.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * iranum(2) - 11, 140 + hosei)

        g.FillRectangle(Brushes.White, 63 + 60 * iranum(3) - 8, 142, 60, 33)
        g.DrawRectangle(pen1b, 63 + 60 * iranum(3), 142, 47, 33)

        g.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * iranum(3) - 11, 140 + hosei)

        ' Stores the hidden y values as m·s·(column − 4). For example, m = 2, s = -3 and column 1
        ' give 2·(-3)·(-3) = 18.
        monkota(1) = m * s * (iranum(1) - 4)
        monkota(2) = m * s * (iranum(2) - 4)
        monkota(3) = m * s * (iranum(3) - 4)


        ' Stores the expected equation text as y = sx.
        monkotas(6) = "y=" + s.ToString + "x"

        If s = 1 Then
            monkotas(6) = "y=x"
        End If
        If s = -1 Then
            monkotas(6) = "y=-x"
        End If


        ' Chooses an x value from 5m to 10m−1 with a random sign for question (3), and stores its
        ' y = x·s as the expected answer.
        iranum(5) = rnd.Next(5 * m, 10 * m)
        If rnd.Next(0, 2) < 1 Then
            iranum(5) = iranum(5)
        Else
            iranum(5) = -1 * iranum(5)
        End If
        monkotas(7) = "y=" + (iranum(5) * s).ToString
        ' The magnitude for question (4) is drawn again until it differs from the one in question
        ' (3), so the two questions never use the same |x|.
        Do
            iranum(6) = rnd.Next(5 * m, 10 * m)
        Loop While (Math.Abs(iranum(5)) = iranum(6))

        If rnd.Next(0, 2) < 1 Then
            iranum(6) = iranum(6)
        Else
            iranum(6) = -1 * iranum(6)
        End If
        ' For question (4) the stored answer is the x value itself, while the prompt shows y =
        ' x·s.
        monkotas(8) = "x=" + (iranum(6)).ToString


        PictureBox1.Image = (img) '問題文

        mon = "　下の表は，yがxに比例している関数のものである。問いに答えなさい。"


        gyou2(0, 0, "３．", 5)
        gyou2(30, 0, mon, 20) '問題文
        gyou2(20, 200, "(1)　ア～ウの値を求めなさい。", 25)
        gyou2(20, 300, "(2)  yをxの式で表しなさい。", 25)
        ' The prompt shows iranum(5), whose y value was stored in monkotas(7) above.
        gyou2(20, 400, "(3)  x=" + iranum(5).ToString + "のときのyの値を求めなさい。", 25)
        gyou2(20, 500, "(4)  y=" + (iranum(6) * s).ToString + "のときのxの値を求めなさい。", 25)

    End Sub

    ''' <summary>
    ''' Each click calls mon4 to produce the next problem.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
End Class
