' Form31 holds drawing and geometry helpers plus the generator for problem 1. The helpers draw
' right-angle marks, rotate integer 3-D points about axes through a centre, and find perpendicular
' feet and perpendicular directions. Each helper returns its point in elements 1 to 3 of an
' Integer array and leaves element 0 unused. mon1 picks a random proportion y = (gen/bunsi)x and
' draws the grid, a value table with three blanked y cells and the question text. It also stores
' the answer strings in monkotas and draws the answer graph. All drawing goes through form-level
' Graphics objects, pens, fonts and the shared rnd.
Partial Public Class Form31
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a right-angle mark on g4 at the vertex (fx2, fy2), between the rays towards (fx1, fy1)
    ''' and (fx3, fy3). It completes a parallelogram whose sides are 20 px along each ray.
    ''' </summary>
    Sub G4rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim ano As Integer
        Dim ano2 As Integer
        Dim hen As Integer = 20
        ' Assigning to an Integer rounds each ray direction to whole degrees, so the mark's sides
        ' can be off by up to half a degree.
        ano = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        ano2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        Dim fx4 As Integer = fx2 + hen * Math.Cos(ano / 180 * Math.PI)
        Dim fy4 As Integer = fy2 + hen * Math.Sin(ano / 180 * Math.PI)

        Dim fx5 As Integer = fx2 + hen * Math.Cos(ano2 / 180 * Math.PI)
        Dim fy5 As Integer = fy2 + hen * Math.Sin(ano2 / 180 * Math.PI)
        Dim fx6 As Integer
        Dim fy6 As Integer
        ' The fourth corner is fx4 + fx5 - fx2. Example: vertex (0,0) with rays to (10,0) and
        ' (0,10) gives fx4 = (20,0), fx5 = (0,20) and fx6 = (20,20), so the two lines close a
        ' 20-px square corner.
        fx6 = fx4 + fx5 - fx2
        fy6 = fy4 + fy5 - fy2
        g4.DrawLine(pen1b, fx4, fy4, fx6, fy6)
        g4.DrawLine(pen1b, fx5, fy5, fx6, fy6)
    End Sub

    ''' <summary>
    ''' Builds the same mark as G4rkaku3 but draws it on g instead of g4.
    ''' </summary>
    Sub rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim ano As Integer
        Dim ano2 As Integer
        Dim hen As Integer = 20
        ano = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        ano2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI

        Dim fx4 As Integer = fx2 + hen * Math.Cos(ano / 180 * Math.PI)
        Dim fy4 As Integer = fy2 + hen * Math.Sin(ano / 180 * Math.PI)

        Dim fx5 As Integer = fx2 + hen * Math.Cos(ano2 / 180 * Math.PI)
        Dim fy5 As Integer = fy2 + hen * Math.Sin(ano2 / 180 * Math.PI)
        Dim fx6 As Integer
        Dim fy6 As Integer
        fx6 = fx4 + fx5 - fx2
        fy6 = fy4 + fy5 - fy2
        g.DrawLine(pen1b, fx4, fy4, fx6, fy6)
        g.DrawLine(pen1b, fx5, fy5, fx6, fy6)
    End Sub

    ''' <summary>
    ''' Builds and draws the same mark on g4 as G4rkaku3.
    ''' </summary>
    Sub Grkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim ano As Integer
        Dim ano2 As Integer
        Dim hen As Integer = 20
        ano = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        ano2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI

        Dim fx4 As Integer = fx2 + hen * Math.Cos(ano / 180 * Math.PI)
        Dim fy4 As Integer = fy2 + hen * Math.Sin(ano / 180 * Math.PI)

        Dim fx5 As Integer = fx2 + hen * Math.Cos(ano2 / 180 * Math.PI)
        Dim fy5 As Integer = fy2 + hen * Math.Sin(ano2 / 180 * Math.PI)
        Dim fx6 As Integer
        Dim fy6 As Integer
        fx6 = fx4 + fx5 - fx2
        fy6 = fy4 + fy5 - fy2
        g4.DrawLine(pen1b, fx4, fy4, fx6, fy6)
        g4.DrawLine(pen1b, fx5, fy5, fx6, fy6)
    End Sub
    ''' <summary>
    ''' Rotates (xx, yy) by an degrees about the axis parallel to z through (xx0, yy0). z passes
    ''' through unchanged, and zz0 is not used.
    ''' </summary>
    Function zturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()

        Dim cx1 As Integer
        Dim cy1 As Integer
        Dim cz1 As Integer
        ' Example: centre (0,0,0), point (10,0,5) and an = 90 give (0,10,5). Each result is
        ' rounded to Integer, so repeated calls drift.
        cx1 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        cy1 = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        cz1 = zz
        Dim a(3) As Integer
        a(1) = cx1
        a(2) = cy1
        a(3) = cz1
        Return a
    End Function

    Function xturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        'X'座標（回転の中心座標，点の座標，角度）の関数
        Dim cx1 As Integer
        Dim cy1 As Integer
        Dim cz1 As Integer
        ' Rotates in the y-z plane about (yy0, zz0). Example: centre at the origin, point (0,10,0)
        ' and an = 90 give (0,0,10).
        cy1 = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        cz1 = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        cx1 = xx
        Dim a(3) As Integer
        a(1) = cx1
        a(2) = cy1
        a(3) = cz1
        Return a
    End Function

    Function yturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        'Y'座標（回転の中心座標，点の座標，角度）の関数
        Dim cx1 As Integer
        Dim cy1 As Integer
        Dim cz1 As Integer
        ' The sine signs are swapped compared with zturn and xturn. Example: centre at the origin,
        ' point (10,0,0) and an = 90 give (0,0,-10).
        cx1 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        cz1 = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        cy1 = yy
        Dim a(3) As Integer
        a(1) = cx1
        a(2) = cy1
        a(3) = cz1
        Return a
    End Function

    Function Turn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal a1 As Integer, ByVal a2 As Integer, ByVal a3 As Integer) As Integer()
        '対象座標（回転の中心座標，点の座標，X'角度，Y'角度，Z'角度）の関数
        Dim a(3) As Integer
        Dim ga(3) As Integer
        Dim gb(3) As Integer
        ' The rotations apply in the order z (a3), then x (a1), then y (a2). Rotations do not
        ' commute, so reordering these calls moves the result, and each stage rounds to Integer
        ' before the next.
        ga = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        gb = xturn(xx0, yy0, zz0, ga(1), ga(2), ga(3), a1)
        a = yturn(xx0, yy0, zz0, gb(1), gb(2), gb(3), a2)
        Return a
    End Function

    ''' <summary>
    ''' Returns the foot of the perpendicular from (x3, y3) to the line through (x1, y1) and (x2,
    ''' y2), in elements 1 and 2. Example: the line (0,0)-(10,0) and the point (3,5) give (3,0).
    ''' </summary>
    Function Tkten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer) As Integer()
        Dim cx As Integer
        Dim cy As Integer
        Dim a(2) As Integer
        Dim suu As Integer
        ' With d = (x2 - x1, y2 - y1), the foot is P1 + d·((P3 - P1)·d)/|d|². Multiplying out
        ' gives this numerator over bun = |d|². The two line points must differ, or bun is zero.
        suu = (y3 - y1) * (x2 - x1) * (y2 - y1) + x3 * (x2 - x1) * (x2 - x1) + x1 * (y2 - y1) * (y2 - y1)
        Dim bun As Integer
        bun = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        ' "/" divides as Double, so the coordinate is rounded to the nearest integer on
        ' assignment.
        cx = suu / bun
        suu = (x3 - x1) * (y2 - y1) * (x2 - x1) + y3 * (y2 - y1) * (y2 - y1) + y1 * (x2 - x1) * (x2 - x1)
        bun = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        cy = suu / bun
        a(1) = cx
        a(2) = cy
        Return a
    End Function
    ''' <summary>
    ''' Returns a point (px, py) such that the line from (cx, cy) to it is perpendicular to the line
    ''' through (x1, y1) and (x2, y2).
    ''' </summary>
    Function Suisen(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal cx As Integer, ByVal cy As Integer) As Integer()
        Dim a(2) As Integer
        Dim px As Integer
        Dim py As Integer
        ' A vertical line has a horizontal perpendicular, so the point is 100 px to the right of
        ' the centre.
        If x1 = x2 Then
            px = cx + 100
            py = cy
        ElseIf y1 = y2 Then
            ' A horizontal line has a vertical perpendicular, so the point is 100 px below the
            ' centre in screen coordinates.
            px = cx
            py = cy + 100
        Else
            ' (x1 - x2)/(y2 - y1) is the perpendicular slope. px is taken at x2 or x1, whichever
            ' differs from cx, so the two points are distinct.
            ' Example: the line (0,0)-(2,2) and the centre (1,1) give (0,2).
            If x1 = cx Then
                px = x2
                py = ((x1 - x2) * (x2 - cx)) / (y2 - y1) + cy
            Else
                px = x1
                py = ((x1 - x2) * (x1 - cx)) / (y2 - y1) + cy

            End If
        End If
        a(1) = px
        a(2) = py
        Return a
    End Function


    ''' <summary>
    ''' Generates and draws problem 1.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        mon1()
    End Sub
    ''' <summary>
    ''' Builds one random proportion problem, its answer strings and its answer graph. The question
    ''' grid, the table and the answer graph are drawn on separate surfaces.
    ''' </summary>
    Sub mon1()
        '問題その１
        Dim x0 As Integer = 25
        Dim y0 As Integer = 28

        Dim xa(6) As Integer

        ' monnum records that problem 1 is the one now shown.
        monnum = 1
        Dim moji As String
        Dim gen, bunbo, bunsi, bai, a, keta, bketa, nketa, suu As Integer
        Dim pen4 As New Pen(Color.Black, 1)
        Dim moji2 As String
        pen4.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

        ' Clears every surface before drawing so that nothing from an earlier problem remains.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3   '表示

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        '目盛線----------------------
        For ix = 0 To 20
            ' 21 lines, 25 px apart, span 500 px, which gives ten units on each side of the origin
            ' at (300 + x0, 320 + y0). The labels "5" sit 125 px from the axes.
            g2.DrawLine(pen4, 50 + x0, 70 + ix * 25 + y0, 550 + x0, 70 + ix * 25 + y0)
            g2.DrawLine(pen4, 50 + x0 + ix * 25, 70 + y0, 50 + ix * 25 + x0, 570 + y0)
        Next
        'x y軸---------------------------
        g2.DrawLine(pen3b, 50 + x0, 320 + y0, 550 + x0, 320 + y0)
        g2.DrawLine(pen3b, 50 + x0 + 250, 70 + y0, 300 + x0, 570 + y0)

        '数字----------------
        g2.DrawString("5", fntg, Brushes.Black, 280 + x0, 183 + y0)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + x0, 433 + y0)
        g2.DrawString("5", fntg, Brushes.Black, 415 + x0, 324 + y0)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + x0, 324 + y0)
        g2.DrawString("O", fntg, Brushes.Black, 280 + x0, 324 + y0)
        g2.DrawString("x", fntge, Brushes.Black, 553 + x0, 306 + y0)
        g2.DrawString("y", fntge, Brushes.Black, 293 + x0, 45 + y0)

        ' The 600-px question surface img2 is drawn onto g, scaled into a 400-by-400 square.
        g.DrawImage(img2, 100, 160, 400, 400)

        '表描き
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        ' The table frame has a header row between y = 1 and 40, a value row from 40 to 100, and a
        ' label column to the left of x = 54.
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)

        '表の上部/x　yの空欄--------------------
        a = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - a)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - a)
        '表の上部/数字------------------------------------
        a = 6
        ' rnd.Next(1, 3) yields 1 or 2, so the x header runs from -4 to 4 or from -8 to 8 in steps
        ' of 2 across nine columns that are 60 px apart.
        bai = rnd.Next(1, 3)
        For ix = 0 To 8
            If ix > 3 Then
                ' Non-negative values are shifted 8 px right so that their digits line up with the
                ' negative ones, which carry a minus sign.
                g4.DrawString(((ix - 4) * bai).ToString, fnt, Brushes.Black, 65 + 60 * ix + 8, a)
            Else
                g4.DrawString(((ix - 4) * bai).ToString, fnt, Brushes.Black, 65 + 60 * ix, a)
            End If
        Next

        '表の下部/数字決め-----------------------------------------------
        Do
            ' gen lies in 1 to 10 and bunsi in 1 to 5, so the slope is gen/bunsi. The test keeps
            ' the value at the table's end column, x = 4·bai, below 100.
            gen = rnd.Next(1, 11)
            bunsi = rnd.Next(1, 6)
        Loop Until gen * 4 * bai / bunsi < 100
        ' rnd.Next(0, 2) returns 0 or 1, which gives each sign an even chance.
        If rnd.Next(0, 2) < 1 Then
            gen = gen
        Else
            gen = -1 * gen
        End If
        '表の下部/数字書き--------
        For ix = 0 To 8
            ' The y value of each column is the fraction suu/bunbo, which is reduced before it is
            ' drawn.
            suu = gen * (ix - 4) * bai
            bunbo = bunsi
            keta = 1
            ' keta ends as the largest i up to 16 that divides both numbers. That is their gcd,
            ' since bunbo is at most 5. Example: suu = -12, bunbo = 4 gives keta = 4 and then
            ' -3/1. For suu = 0, keta becomes bunbo, so the cell shows 0.
            For i = 1 To 16
                If suu Mod i = 0 And bunbo Mod i = 0 Then keta = i
            Next
            ' Both divisions are exact because keta divides each number, so converting the Double
            ' back to Integer loses nothing.
            suu = suu / keta
            bunbo = bunbo / keta

            If ix > 3 Then
                If bunbo = 1 Then
                    ' The x offset moves 8 px left per extra character, counting the minus sign,
                    ' so 1 to 3 character values stay roughly centred.
                    Select Case suu.ToString.Length
                        Case 1
                            g4.DrawString(suu.ToString, fnt, Brushes.Black, 65 + 60 * ix + 8, 50 + a)
                        Case 2
                            g4.DrawString(suu.ToString, fnt, Brushes.Black, 65 + 60 * ix + 8 - 8, 50 + a)
                        Case 3
                            g4.DrawString(suu.ToString, fnt, Brushes.Black, 65 + 60 * ix + 8 - 16, 50 + a)
                    End Select
                Else

                    If suu < 0 Then bketa = (nketa = bunbo.ToString.Length + 1)
                    If suu.ToString.Length > bketa Then
                        nketa = suu.ToString.Length
                    Else
                        nketa = bketa
                    End If

                    If suu < 0 Then
                        moji2 = "-"
                    Else
                        moji2 = ""
                    End If

                    Select Case nketa
                        Case 1
                            ' A fraction goes to gyou4 as an optional "-", then
                            ' numerator/denominator between "#" marks, with the sign kept outside
                            ' the marks. monkotas uses the same format.
                            gyou4(65 + 60 * ix + 8, 45, moji2 & "#" & Math.Abs(suu).ToString & "/" & bunbo.ToString & "#", 5)
                        Case 2
                            gyou4(65 + 60 * ix + 8 - 8, 45, moji2 & "#" & Math.Abs(suu).ToString & "/" & bunbo.ToString & "#", 5)
                        Case 3
                            gyou4(65 + 60 * ix + 8 - 16, 45, moji2 & "#" & Math.Abs(suu).ToString & "/" & bunbo.ToString & "#", 5)
                    End Select
                End If
            Else
                If bunbo = 1 Then
                    Select Case suu.ToString.Length
                        Case 1
                            g4.DrawString(suu.ToString, fnt, Brushes.Black, 65 + 60 * ix + 8, 50 + a)
                        Case 2
                            g4.DrawString(suu.ToString, fnt, Brushes.Black, 65 + 60 * ix + 8 - 8, 50 + a)
                        Case 3
                            g4.DrawString(suu.ToString, fnt, Brushes.Black, 65 + 60 * ix + 8 - 16, 50 + a)
                    End Select
                Else

                    If suu < 0 Then bketa = (nketa = bunbo.ToString.Length + 1)
                    If suu.ToString.Length > bketa Then
                        nketa = suu.ToString.Length
                    Else
                        nketa = bketa
                    End If

                    If suu < 0 Then
                        moji2 = "-"
                    Else
                        moji2 = ""
                    End If

                    Select Case nketa
                        Case 1
                            gyou4(65 + 60 * ix + 8, 45, moji2 & "#" & Math.Abs(suu).ToString & "/" & bunbo.ToString & "#", 5)
                        Case 2
                            gyou4(65 + 60 * ix + 8 - 8, 45, moji2 & "#" & Math.Abs(suu).ToString & "/" & bunbo.ToString & "#", 5)
                        Case 3
                            gyou4(65 + 60 * ix + 8 - 16, 45, moji2 & "#" & Math.Abs(suu).ToString & "/" & bunbo.ToString & "#", 5)
                    End Select
                End If

            End If
        Next

        'ア　イ　ウ-------------------------------
        '番号決め
        xa(1) = rnd.Next(0, 8)
        ' Picks three distinct columns from 0 to 7. Column 8, the largest x, is never blanked.
        Do
            xa(2) = rnd.Next(0, 8)
        Loop Until xa(1) <> xa(2)

        ' xa(4) serves as a temporary for swaps. With the later swaps, xa(1) < xa(2) < xa(3)
        ' holds, so ア, イ and ウ run left to right. Example: 2, 5, 1 becomes 1, 2, 5.
        If xa(1) > xa(2) Then
            xa(4) = xa(2)
            xa(2) = xa(1)
            xa(1) = xa(4)
        End If
        Do
            xa(3) = rnd.Next(0, 8)

        Loop Until xa(1) <> xa(3) And xa(2) <> xa(3)

        If xa(3) < xa(2) Then
            xa(4) = xa(3)
            xa(3) = xa(2)
            xa(2) = xa(4)
        End If
        If xa(2) < xa(1) Then
            xa(4) = xa(2)
            xa(2) = xa(1)
            xa(1) = xa(4)
        End If

        'ア　イ　ウ　書き－------------------------

        '書いた回答を消すのを防ぐため
        g4.FillRectangle(Brushes.White, 65 + 60 * xa(1) - 8 - 2, 42, 62, 53)
        ' The white rectangle covers the value already drawn in that y cell, and then an answer
        ' box and its label replace it.
        g4.DrawRectangle(pen1b, 65 + 60 * xa(1) - 2, 52, 47, 33)
        g4.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * xa(1) - 8 - 3, 50 + a)

        g4.FillRectangle(Brushes.White, 65 + 60 * xa(2) - 8 - 2, 42, 62, 53)
        g4.DrawRectangle(pen1b, 65 + 60 * xa(2) - 2, 52, 47, 33)
        g4.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * xa(2) - 8 - 3, 50 + a)

        g4.FillRectangle(Brushes.White, 65 + 60 * xa(3) - 8 - 2, 42, 62, 53)
        g4.DrawRectangle(pen1b, 65 + 60 * xa(3) - 2, 52, 47, 33)
        g4.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * xa(3) - 8 - 3, 50 + a)

        ' The finished table is drawn onto g, 100 px from its top.
        g.DrawImage(img4, 0, 100, 600, 102)
        '表示
        suu = bai * gen * (xa(1) - 4)
        bunbo = bunsi
        keta = 1
        For i = 1 To 16
            If suu Mod i = 0 And bunbo Mod i = 0 Then keta = i
        Next
        suu = suu / keta
        bunbo = bunbo / keta

        If suu < 0 Then
            moji2 = "-"
        Else
            moji2 = ""
        End If

        If bunbo = 1 Then
            monkotas(2) = suu.ToString
        Else
            monkotas(2) = moji2 & "#" & Math.Abs(suu).ToString & "/" & bunbo.ToString & "#"
        End If

        suu = bai * gen * (xa(2) - 4)
        bunbo = bunsi
        keta = 1
        For i = 1 To 16
            If suu Mod i = 0 And bunbo Mod i = 0 Then keta = i
        Next
        suu = suu / keta
        bunbo = bunbo / keta

        If suu < 0 Then
            moji2 = "-"
        Else
            moji2 = ""
        End If

        If bunbo = 1 Then
            monkotas(3) = suu.ToString
        Else
            monkotas(3) = moji2 & "#" & Math.Abs(suu).ToString & "/" & bunbo.ToString & "#"
        End If

        suu = bai * gen * (xa(3) - 4)
        bunbo = bunsi
        keta = 1
        For i = 1 To 16
            If suu Mod i = 0 And bunbo Mod i = 0 Then keta = i
        Next
        suu = suu / keta
        bunbo = bunbo / keta

        If suu < 0 Then
            moji2 = "-"
        Else
            moji2 = ""
        End If

        If bunbo = 1 Then
            monkotas(4) = suu.ToString
        Else
            monkotas(4) = moji2 & "#" & Math.Abs(suu).ToString & "/" & bunbo.ToString & "#"
        End If

        ' The slope gen/bunsi is reduced the same way for the equation answer.
        suu = gen
        bunbo = bunsi
        keta = 1
        For i = 1 To 16
            If suu Mod i = 0 And bunbo Mod i = 0 Then keta = i
        Next
        suu = suu / keta
        bunbo = bunbo / keta

        If suu < 0 Then
            moji2 = "-"
        Else
            moji2 = ""
        End If

        monkotas(1) = "y=" & moji2 & "#" & Math.Abs(suu).ToString & "/" & bunbo.ToString & "#x"
        ' The coefficients 1 and -1 are written without a fraction.
        If bunbo = 1 And suu = 1 Then monkotas(1) = "y=x"
        If bunbo = 1 And suu = -1 Then monkotas(1) = "y=-x"

        '画面上段表示-----------------------------------

        g44.FillRectangle(Brushes.White, 0, 0, 600, 102)


        ' The formula and the three cell answers are written on one line at fixed x positions.
        gyou44(0, 0, monkotas(1), 5)
        gyou44(150, 0, "ｱ:" & monkotas(2), 5)
        gyou44(260, 0, "ｲ:" & monkotas(3), 5)
        gyou44(380, 0, "ｳ:" & monkotas(4), 5)

        g4c1.DrawImage(g4can, 0, 0, 600, 50)

        ' 解答------------------------------------------

        '目盛線----------------------
        x0 = -45
        ' The answer grid is shifted so that it spans x from 5 to 505 and y from 35 to 535, with
        ' the origin at (255, 285).
        y0 = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For ix = 0 To 20
            pg.DrawLine(pen4, 50 + x0, 70 + ix * 25 + y0, 550 + x0, 70 + ix * 25 + y0)
            pg.DrawLine(pen4, 50 + x0 + ix * 25, 70 + y0, 50 + ix * 25 + x0, 570 + y0)
        Next
        'x y軸---------------------------
        pg.DrawLine(pen3b, 50 + x0, 320 + y0, 550 + x0, 320 + y0)
        pg.DrawLine(pen3b, 50 + x0 + 250, 70 + y0, 300 + x0, 570 + y0)

        '数字----------------
        pg.DrawString("5", fntg, Brushes.Black, 280 + x0, 183 + y0)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + x0, 433 + y0)
        pg.DrawString("5", fntg, Brushes.Black, 415 + x0, 324 + y0)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + x0, 324 + y0)
        pg.DrawString("O", fntg, Brushes.Black, 280 + x0, 324 + y0)
        pg.DrawString("x", fntge, Brushes.Black, 553 + x0, 306 + y0)
        pg.DrawString("y", fntge, Brushes.Black, 293 + x0, 45 + y0)

        '線
        If Math.Abs(gen / bunsi) < 1 Then
            xa(5) = gen * 10 * 25 / bunsi + 70 + y0 + 250
            xa(6) = -gen * 10 * 25 / bunsi + 70 + y0 + 250
            pg.DrawLine(pen2b, 50 + x0, xa(5), 550 + x0, xa(6))
        Else
            xa(5) = bunsi * 10 * 25 / gen + 50 + x0 + 250
            xa(6) = -bunsi * 10 * 25 / gen + 50 + x0 + 250
            pg.DrawLine(pen2b, xa(5), 70 + y0, xa(6), 570 + y0)
        End If
        ' The finished answer graph pic is drawn onto gc1 at full 600-px size.
        gc1.DrawImage(pic, 0, 0, 600, 600)   '表示

        PictureBox1.Image = img   '表示

        '文字表示----
        moji = "　yはxに比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。"
        ' The question asks the student to fill in the blanks of a table where y is proportional
        ' to x, write y in terms of x, and draw the graph.
        gyou2(0, 0, "１．", 5)
        gyou2(20, 0, moji, 20)
        ' Only pen4 is created here, so it is the only pen disposed. The other pens belong to the
        ' form.
        pen4.Dispose()
    End Sub
    ''' <summary>
    ''' Generates and draws problem 2.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        mon2()
    End Sub
End Class
