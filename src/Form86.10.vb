' Builds a randomized exercise on the function y = c/x over a restricted x-interval, and also
' holds standalone integer geometry helpers. A click on Button1 runs mon1. mon1 picks the constant
' and the interval, draws the grid and axes, and calls graphwrite to plot both hyperbola branches.
' It then blanks everything outside the interval, marks each end as open or closed, and stores the
' question in monkotas(1) and the y-range answer in monkotas(2). The helpers draw right-angle
' marks, rotate a 3D point about the coordinate axes (chained by Turn), and find perpendicular
' points. Their results come back in elements 1 onward of an Integer array, rounded to Integer as
' they are assigned.
Partial Public Class Form86
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Draws a right-angle mark on g4 at vertex (fx2, fy2), between the rays toward (fx1, fy1) and
    ''' (fx3, fy3). It steps d = 20 pixels along each ray to r1 and r2, completes the parallelogram
    ''' with r3 = r1 + r2 - vertex, and draws r1-r3 and r2-r3. With vertex (0,0), (100,0) and
    ''' (0,100), a = 0 and b = 90 give r1 = (20,0), r2 = (0,20) and r3 = (20,20).
    ''' </summary>
    Sub G4rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim a, b As Integer
        Dim d As Integer = 20

        ' Atan2 gives the ray direction in -180 to 180 degrees, stored as whole degrees. A point
        ' equal to the vertex gives 0, so that ray falls along +x.
        a = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        b = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        Dim r1x1 As Integer = fx2 + d * Math.Cos(a / 180 * Math.PI)
        Dim r1y1 As Integer = fy2 + d * Math.Sin(a / 180 * Math.PI)
        Dim r2x1 As Integer = fx2 + d * Math.Cos(b / 180 * Math.PI)
        Dim r2y1 As Integer
        Dim r3x1 As Integer
        Dim r3y1 As Integer
        r2y1 = fy2 + d * Math.Sin(b / 180 * Math.PI)

        r3x1 = r1x1 + r2x1 - fx2
        r3y1 = r1y1 + r2y1 - fy2
        g4.DrawLine(pen1b, r1x1, r1y1, r3x1, r3y1)
        g4.DrawLine(pen1b, r2x1, r2y1, r3x1, r3y1)
    End Sub
    ''' <summary>
    ''' Same right-angle mark computation as G4rkaku3, but drawn on g instead of g4.
    ''' </summary>
    Sub rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim a, b As Integer
        Dim d As Integer = 20

        a = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        b = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        Dim r1x1 As Integer = fx2 + d * Math.Cos(a / 180 * Math.PI)
        Dim r1y1 As Integer = fy2 + d * Math.Sin(a / 180 * Math.PI)
        Dim r2x1 As Integer = fx2 + d * Math.Cos(b / 180 * Math.PI)
        Dim r2y1 As Integer
        Dim r3x1 As Integer
        Dim r3y1 As Integer
        r2y1 = fy2 + d * Math.Sin(b / 180 * Math.PI)

        r3x1 = r1x1 + r2x1 - fx2
        r3y1 = r1y1 + r2y1 - fy2
        g.DrawLine(pen1b, r1x1, r1y1, r3x1, r3y1)
        g.DrawLine(pen1b, r2x1, r2y1, r3x1, r3y1)
    End Sub
    ''' <summary>
    ''' Same computation as G4rkaku3 and, like it, draws on g4.
    ''' </summary>
    Sub Grkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim a, b As Integer
        Dim d As Integer = 20

        a = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        b = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        Dim r1x1 As Integer = fx2 + d * Math.Cos(a / 180 * Math.PI)
        Dim r1y1 As Integer = fy2 + d * Math.Sin(a / 180 * Math.PI)
        Dim r2x1 As Integer = fx2 + d * Math.Cos(b / 180 * Math.PI)
        Dim r2y1 As Integer
        Dim r3x1 As Integer
        Dim r3y1 As Integer
        r2y1 = fy2 + d * Math.Sin(b / 180 * Math.PI)

        r3x1 = r1x1 + r2x1 - fx2
        r3y1 = r1y1 + r2y1 - fy2
        g4.DrawLine(pen1b, r1x1, r1y1, r3x1, r3y1)
        g4.DrawLine(pen1b, r2x1, r2y1, r3x1, r3y1)
    End Sub
    ''' <summary>
    ''' Rotates (xx, yy, zz) by an degrees about the axis parallel to z through (xx0, yy0), and
    ''' keeps z. Centre (0,0), point (10,0,5) and an = 90 give (0,10,5), so positive angles turn +x
    ''' toward +y.
    ''' </summary>
    Function zturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim ax, ay, az As Integer
        Dim hantei(3) As Integer

        ' Each coordinate is computed in Double and rounded once on assignment, so chained
        ' rotations accumulate rounding error.
        ax = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        ay = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        az = zz
        hantei(1) = ax
        hantei(2) = ay
        hantei(3) = az
        zturn = hantei
    End Function
    ''' <summary>
    ''' Rotates by an degrees about the axis parallel to x through (yy0, zz0), turning +y toward +z,
    ''' and copies x through. Centre 0, point (3,10,0) and an = 90 give (3,0,10).
    ''' </summary>
    Function xturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim ax, ay, az As Integer
        Dim hantei(3) As Integer

        ay = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        az = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        ax = xx
        hantei(1) = ax
        hantei(2) = ay
        hantei(3) = az
        xturn = hantei
    End Function
    ''' <summary>
    ''' Rotates about the axis parallel to y through (xx0, zz0), with signs arranged so that +z
    ''' turns toward +x, and copies y through. Point (0,2,10) with an = 90 becomes (10,2,0).
    ''' </summary>
    Function yturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim ax, ay, az As Integer
        Dim hantei(3) As Integer

        ax = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        az = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        ay = yy
        hantei(1) = ax
        hantei(2) = ay
        hantei(3) = az
        yturn = hantei
    End Function
    ''' <summary>
    ''' Applies a3 about z first, then a1 about x, then a2 about y, each about the same centre and
    ''' each starting from the previous rounded result. The order matters: (10,0,0) with a3 = 90 and
    ''' a1 = 90 ends at (0,0,10), but the x turn first would give (0,10,0).
    ''' </summary>
    Function Turn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal a1 As Integer, ByVal a2 As Integer, ByVal a3 As Integer) As Integer()
        Dim hantei(3) As Integer
        Dim hantei2(3) As Integer
        Dim hantei3(3) As Integer

        hantei = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        hantei2 = xturn(xx0, yy0, zz0, hantei(1), hantei(2), hantei(3), a1)
        hantei3 = yturn(xx0, yy0, zz0, hantei2(1), hantei2(2), hantei2(3), a2)


        Turn = hantei3
    End Function
    ''' <summary>
    ''' Finds the foot of the perpendicular from (x3, y3) to the line through (x1, y1) and (x2, y2).
    ''' The line (0,0)-(4,0) and the point (2,3) give (2,0).
    ''' </summary>
    Function Tkten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer) As Integer()
        Dim tgx, tgy As Integer
        Dim hantei(2) As Integer
        Dim bunsi, bunbo As Integer

        ' Each numerator expands x1 + t*(x2-x1), or the y equivalent, over the squared segment
        ' length, so one division per coordinate suffices and the result is rounded once.
        bunsi = (y3 - y1) * (x2 - x1) * (y2 - y1) + x3 * (x2 - x1) * (x2 - x1) + x1 * (y2 - y1) * (y2 - y1)
        ' If the two line points coincide this is 0, the Double division gives NaN or infinity,
        ' and the Integer assignment raises an OverflowException. Very large coordinates can also
        ' overflow the Integer products first.
        bunbo = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        tgx = bunsi / bunbo
        bunsi = (x3 - x1) * (y2 - y1) * (x2 - x1) + y3 * (y2 - y1) * (y2 - y1) + y1 * (x2 - x1) * (x2 - x1)
        bunbo = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        tgy = bunsi / bunbo

        hantei(1) = tgx
        hantei(2) = tgy
        Tkten = hantei

    End Function
    ''' <summary>
    ''' Returns a second point that, together with (cx, cy), defines the line through (cx, cy)
    ''' perpendicular to the line through (x1, y1) and (x2, y2). Vertical and horizontal input lines
    ''' get a point 100 pixels away. Otherwise the perpendicular slope (x1-x2)/(y2-y1) is evaluated
    ''' at another x, so the line (0,0)-(2,2) with (1,1) gives (0,2).
    ''' </summary>
    Function Suisen(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal cx As Integer, ByVal cy As Integer) As Integer()
        Dim hantei(2) As Integer
        Dim x, y As Integer
        If x1 = x2 Then
            x = cx + 100
            y = cy
        ElseIf y1 = y2 Then
            x = cx
            y = cy + 100
        Else
            ' Using x = x1 when x1 equals cx would return (cx, cy) itself and define no line, so
            ' x2 is used instead; x2 differs from x1 in this branch.
            If x1 = cx Then
                x = x2
                y = (x1 - x2) * (x2 - cx) / (y2 - y1) + cy
            Else
                x = x1
                y = (x1 - x2) * (x1 - cx) / (y2 - y1) + cy
            End If
        End If
        hantei(1) = x
        hantei(2) = y
        Suisen = hantei
    End Function


    ''' <summary>
    ''' Plots both branches of y = a1/x on pg, with the origin at pixel (300 + xx, 320 + yy), 25
    ''' pixels per unit and y increasing upward. The point for x = k sits 25k pixels across and
    ''' a1*25/k above the origin: for a1 = 6 and k = 2 that is 50 right and 75 up. Samples crowd
    ''' toward x = 0, where the curve is steep.
    ''' </summary>
    Sub graphwrite(ByVal xx As Integer, ByVal yy As Integer, ByVal a1 As Single)

        Dim x As Integer = 300 + xx
        Dim y As Integer = 320 + yy


        ' Fractional offsets such as -32.5 are rounded to whole pixels when each Point is built.
        ' Points near x = 0 land far off the plot, e.g. 1500 pixels below the origin for a1 = 6 at
        ' x = -0.1.
        Dim p1 As New Point(-275 + x, y - a1 * 25 / -11)
        Dim p2 As New Point(-250 + x, y - a1 * 25 / -10)
        Dim p3 As New Point(-225 + x, y - a1 * 25 / -9)
        Dim p4 As New Point(-200 + x, y - a1 * 25 / -8)
        Dim p5 As New Point(-175 + x, y - a1 * 25 / -7)
        Dim p6 As New Point(-150 + x, y - a1 * 25 / -6)
        Dim p7 As New Point(-125 + x, y - a1 * 25 / -5)
        Dim p8 As New Point(-100 + x, y - a1 * 25 / -4)
        Dim p9 As New Point(-75 + x, y - a1 * 25 / -3)
        Dim p10 As New Point(-50 + x, y - a1 * 25 / -2)
        Dim p11 As New Point(-40 + x, y - a1 * 25 / -1.6)
        Dim p12 As New Point(-32.5 + x, y - a1 * 25 / -1.3)
        Dim p13 As New Point(-25 + x, y - a1 * 25 / -1)
        Dim p14 As New Point(-20 + x, y - a1 * 25 / -0.8)
        Dim p15 As New Point(-15 + x, y - a1 * 25 / -0.6)
        Dim p16 As New Point(-10 + x, y - a1 * 25 / -0.4)
        Dim p17 As New Point(-5 + x, y - a1 * 25 / -0.2)
        Dim p18 As New Point(-2.5 + x, y - a1 * 25 / -0.1)

        Dim p As Point() = {p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14, p15, p16, p17, p18}
        Dim MyPen As New Pen(Brushes.Black, 2)
        ' The left branch is drawn with curve tension 0.5 and the right with 0.9, so the two are
        ' smoothed differently.
        pg.DrawCurve(MyPen, p, 0.5)

        Dim p19 As New Point(275 + x, y - a1 * 25 / 11)
        Dim p20 As New Point(250 + x, y - a1 * 25 / 10)
        Dim p21 As New Point(225 + x, y - a1 * 25 / 9)
        Dim p22 As New Point(200 + x, y - a1 * 25 / 8)
        Dim p23 As New Point(175 + x, y - a1 * 25 / 7)
        Dim p24 As New Point(150 + x, y - a1 * 25 / 6)
        Dim p25 As New Point(125 + x, y - a1 * 25 / 5)
        Dim p26 As New Point(100 + x, y - a1 * 25 / 4)
        Dim p27 As New Point(90 + x, y - a1 * 25 / 3.6)
        Dim p28 As New Point(82.5 + x, y - a1 * 25 / 3.3)
        Dim p29 As New Point(75 + x, y - a1 * 25 / 3)
        Dim p30 As New Point(65 + x, y - a1 * 25 / 2.6)
        Dim p31 As New Point(57.49999999999999 + x, y - a1 * 25 / 2.3)
        Dim p32 As New Point(50 + x, y - a1 * 25 / 2)
        Dim p33 As New Point(40 + x, y - a1 * 25 / 1.6)
        Dim p34 As New Point(32.5 + x, y - a1 * 25 / 1.3)
        Dim p35 As New Point(25 + x, y - a1 * 25 / 1)
        Dim p36 As New Point(20 + x, y - a1 * 25 / 0.8)
        Dim p37 As New Point(15 + x, y - a1 * 25 / 0.6)
        Dim p38 As New Point(10 + x, y - a1 * 25 / 0.4)
        Dim p39 As New Point(5 + x, y - a1 * 25 / 0.2)
        Dim p40 As New Point(2.5 + x, y - a1 * 25 / 0.1)

        Dim p100 As Point() = {p19, p20, p21, p22, p23, p24, p25, p26, p27, p28, p29, p30, p31, p32, p33, p34, p35, p36, p37, p38, p39, p40}
        pg.DrawCurve(MyPen, p100, 0.9)

        ' Erases curve parts right of the plot (from x = 553 + xx), above it (y < 70 + yy) and
        ' below it (from y = 573 + yy). No strip is cleared on the left here; mon1 clears left of
        ' its interval itself.
        pg.FillRectangle(Brushes.White, 550 + xx + 3, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 0, 600, 70 + yy)
        pg.FillRectangle(Brushes.White, 0, 570 + yy + 3, 600, 600)


        MyPen.Dispose()
    End Sub


    ''' <summary>
    ''' Each click generates a new random problem, replacing the drawings and monkotas(1) and
    ''' monkotas(2).
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub

    ''' <summary>
    ''' Generates problem 1: y = c1/x on an x-interval with random open or closed ends. It draws the
    ''' restricted graph on pg and builds the question and its y-range answer. Values are drawn from
    ''' rnd in this order: the table step w2, the size and sign of c1, the interval, then the two
    ''' end styles.
    ''' </summary>
    Sub mon1()
        Dim shiki(10) As Integer
        Dim mon As String
        Dim x0, y0 As Integer
        Dim bunsibunbo(6) As String

        monnum = 1
        x0 = 25
        y0 = 28
        Dim pen2 As Pen = New Pen(Color.Black, 1.0F)
        pen2.DashStyle = Drawing2D.DashStyle.Dot

        ' Each run first clears g3, g and g2, so nothing from the previous problem remains.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        '背景白
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Dim i As Integer
        ' Draws 21 dotted lines each way, 25 pixels apart, over a 500-pixel square starting at
        ' (75, 98). The axes sit on the 11th line, so each square is one unit from -10 to 10.
        For i = 0 To 20
            g2.DrawLine(pen2, 50 + x0, 70 + i * 25 + y0, 550 + x0, 70 + i * 25 + y0)
            g2.DrawLine(pen2, 50 + x0 + i * 25, 70 + y0, 50 + i * 25 + x0, 570 + y0)
        Next
        g2.DrawLine(pen3b, 50 + x0, 320 + y0, 550 + x0, 320 + y0)
        g2.DrawLine(pen3b, 50 + x0 + 250, 70 + y0, 300 + x0, 570 + y0)


        g2.DrawString("5", fntg, Brushes.Black, 280 + x0, 183 + y0)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + x0, 433 + y0)
        g2.DrawString("5", fntg, Brushes.Black, 415 + x0, 324 + y0)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + x0, 324 + y0)
        g2.DrawString("O", fntg, Brushes.Black, 280 + x0, 324 + y0)
        g2.DrawString("x", fntge, Brushes.Black, 553 + x0, 306 + y0)
        g2.DrawString("y", fntge, Brushes.Black, 293 + x0, 45 + y0)

        g.DrawImage(img2, -20, -10, 600, 600)


        Dim j, c1, i2, i3, w2, xy As Integer
        ' Draws a value table header on g4: rows divided at y = 1, 40 and 100, a label column
        ' ending at x = 54, and x headings (j - 4) * w2 for j = 0 to 8. The headings therefore run
        ' from -4*w2 to 4*w2, with w2 equal to 1 or 2.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        xy = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - xy)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - xy)
        xy = 6
        w2 = rnd.Next(1, 3)
        For j = 0 To 8
            ' Headings from 0 upward have no minus sign, so they are shifted 8 pixels right to
            ' line up with the negative ones.
            If j > 3 Then
                g4.DrawString(((j - 4) * w2).ToString, fnt, Brushes.Black, 65 + 60 * j + 8, xy)
            Else
                g4.DrawString(((j - 4) * w2).ToString, fnt, Brushes.Black, 65 + 60 * j, xy)
            End If
        Next


        ' Next(0, 11) yields 0 to 10, which maps |c1| to 1 through 10 or 12; 11 never occurs.
        Select Case rnd.Next(0, 11)
            Case Is = 0
                c1 = 1
            Case Is = 1
                c1 = 2
            Case Is = 2
                c1 = 3
            Case Is = 3
                c1 = 4
            Case Is = 4
                c1 = 5
            Case Is = 5
                c1 = 6
            Case Is = 6
                c1 = 7
            Case Is = 7
                c1 = 8
            Case Is = 8
                c1 = 9
            Case Is = 9
                c1 = 10
            Case Is = 10
                c1 = 12
        End Select

        ' Half the time c1 is negated; it is never 0.
        If rnd.Next(0, 2) < 1 Then
            c1 = c1
        Else
            c1 = -1 * c1
        End If

        If c1 >= 0 Then
            mon = ""
        Else
            mon = "-"
        End If

        ' Fractions are written as #numerator/denominator# with any sign in front, the same form
        ' used for the answer below; c1 = -6 gives y=-#6/x#.
        monkotas(1) = "y=" + mon + "#" + Math.Abs(c1).ToString + "/x#"

        'y=c1/x

        x0 = -45
        ' Offsets for the graph on pg, which put the origin at pixel (255, 285).
        y0 = -35


        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Do
            ' Picks integer ends from 1 to 5 and from 3 to 9, at least 3 apart.
            Do
                shiki(1) = rnd.Next(1, 6)
                shiki(2) = rnd.Next(3, 9 + 1)
            Loop While shiki(2) - shiki(1) < 3

            ' Negating both ends and swapping them keeps shiki(1) < shiki(2), so (2, 6) becomes
            ' (-6, -2); shiki(3) is only a temporary here. Both ends share a sign, so the interval
            ' never contains 0.
            If rnd.Next(0, 2) < 1 Then
                shiki(1) = -1 * shiki(1)
                shiki(2) = -1 * shiki(2)
                shiki(3) = shiki(1)
                shiki(1) = shiki(2)
                shiki(2) = shiki(3)
            End If

            ' The end values of c1/x are rounded to Integer only for this check. The loop retries
            ' until both lie strictly between -10 and 10, so with c1 = 12 an end at 1 is rejected.
            shiki(3) = c1 / shiki(1)
            shiki(4) = c1 / shiki(2)

        Loop While Not (shiki(3) > -10 And shiki(3) < 10 And shiki(4) > -10 And shiki(4) < 10)


        ' Pixel positions of the interval ends: x = 50 + x0 + (x + 10) * 25, and y = 320 + y0 -
        ' c1/x * 25 computed from the exact quotient. With the offsets above, c1 = 6 and x = 2
        ' give (305, 210).
        shiki(5) = 50 + x0 + (shiki(1) + 10) * 25
        shiki(6) = 50 + x0 + (shiki(2) + 10) * 25

        shiki(7) = 320 + y0 - c1 / shiki(1) * 25
        shiki(8) = 320 + y0 - c1 / shiki(2) * 25


        ' graphwrite receives the same offsets, so its origin matches these endpoint pixels.
        graphwrite(x0, y0, c1)


        ' Blanking left of the first end and from the second end rightward leaves only the curve
        ' over the interval. This also erases the grid, axes and labels, so they are redrawn
        ' below.
        pg.FillRectangle(Brushes.White, 0, 0, shiki(5), 600)
        pg.FillRectangle(Brushes.White, shiki(6), 0, 600, 600)

        For i = 0 To 20
            pg.DrawLine(pen2, 50 + x0, 70 + i * 25 + y0, 550 + x0, 70 + i * 25 + y0)
            pg.DrawLine(pen2, 50 + x0 + i * 25, 70 + y0, 50 + i * 25 + x0, 570 + y0)
        Next


        pg.DrawLine(pen3b, 50 + x0, 320 + y0, 550 + x0, 320 + y0)
        pg.DrawLine(pen3b, 50 + x0 + 250, 70 + y0, 300 + x0, 570 + y0)

        pg.DrawString("5", fntg, Brushes.Black, 280 + x0, 183 + y0)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + x0, 433 + y0)
        pg.DrawString("5", fntg, Brushes.Black, 415 + x0, 324 + y0)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + x0, 324 + y0)
        pg.DrawString("O", fntg, Brushes.Black, 280 + x0, 324 + y0)
        pg.DrawString("x", fntge, Brushes.Black, 553 + x0, 306 + y0)
        pg.DrawString("y", fntge, Brushes.Black, 293 + x0, 45 + y0)


        ' Each end is drawn open (white disc with an outline, strict ＜) or closed (black disc, ≦).
        ' For c1 > 0 the curve falls on each branch, so the y-side inequality is reversed (＞, ≧);
        ' for c1 < 0 it rises and keeps the same direction.
        Select Case rnd.Next(0, 2)
            Case Is = 0
                bunsibunbo(1) = "＜"
                pg.FillEllipse(Brushes.White, shiki(5) - 4, shiki(7) - 4, 8, 8)
                pg.DrawArc(pen1b, shiki(5) - 4, shiki(7) - 4, 8, 8, 0, 360)
                If c1 < 0 Then
                    bunsibunbo(4) = "＜"
                Else
                    bunsibunbo(4) = "＞"
                End If
            Case Is = 1
                bunsibunbo(1) = "≦"
                pg.FillEllipse(Brushes.Black, shiki(5) - 4, shiki(7) - 4, 8, 8)
                If c1 < 0 Then
                    bunsibunbo(4) = "≦"
                Else
                    bunsibunbo(4) = "≧"
                End If
        End Select

        Select Case rnd.Next(0, 2)
            Case Is = 0
                bunsibunbo(2) = "＜"
                pg.FillEllipse(Brushes.White, shiki(6) - 4, shiki(8) - 4, 8, 8)
                pg.DrawArc(pen1b, shiki(6) - 4, shiki(8) - 4, 8, 8, 0, 360)
                If c1 < 0 Then
                    bunsibunbo(5) = "＜"
                Else
                    bunsibunbo(5) = "＞"
                End If
            Case Is = 1
                bunsibunbo(2) = "≦"
                pg.FillEllipse(Brushes.Black, shiki(6) - 4, shiki(8) - 4, 8, 8)
                If c1 < 0 Then
                    bunsibunbo(5) = "≦"
                Else
                    bunsibunbo(5) = "≧"
                End If
        End Select

        ' Builds the interval text, such as (2≦x＜6), which is appended to the question in
        ' monkotas(1).
        bunsibunbo(3) = "(" + shiki(1).ToString + bunsibunbo(1) + "x" + bunsibunbo(2) + shiki(2).ToString + ")"


        ' Writes y at the first end as the reduced fraction c1/shiki(1). The denominator is made
        ' positive, then both parts are divided by their largest common divisor up to 100, which
        ' is the full gcd since |c1| ≤ 12 and |shiki(1)| ≤ 9. For c1 = -6 and x = -4 this gives w
        ' = 6, h = 4, reibun = 2, and the text #3/2#.
        Dim w, h, reibun As Integer
        w = c1
        h = shiki(1)
        If h < 0 Then
            w = -1 * w
            h = -1 * h
        End If
        reibun = 1
        For i2 = 1 To 100
            If w Mod i2 = 0 And h Mod i2 = 0 Then
                reibun = i2
            End If
        Next

        w = w / reibun
        h = h / reibun
        If w > 0 Then
            mon = ""
        Else
            mon = "-"
        End If
        ' A denominator of 1 is written as a plain integer, whose ToString carries its own sign.
        If h = 1 Then
            bunsibunbo(6) = w.ToString + bunsibunbo(4) + "y"
        Else
            bunsibunbo(6) = mon + "#" + Math.Abs(w).ToString + "/" + h.ToString + "#" + bunsibunbo(4) + "y"
        End If


        ' Applies the same reduction to the second end and appends the result, so the answer runs
        ' from the first end to the second: for example 3≧y＞1 for c1 = 6 on (2≦x＜6).
        w = c1
        h = shiki(2)
        If h < 0 Then
            w = -1 * w
            h = -1 * h
        End If
        reibun = 1
        For i3 = 1 To 100
            If w Mod i3 = 0 And h Mod i3 = 0 Then
                reibun = i3
            End If
        Next
        w = w / reibun
        h = h / reibun
        If w > 0 Then
            mon = ""
        Else
            mon = "-"
        End If
        If h = 1 Then
            bunsibunbo(6) = bunsibunbo(6) + bunsibunbo(5) + w.ToString
        Else
            bunsibunbo(6) = bunsibunbo(6) + bunsibunbo(5) + mon + "#" + Math.Abs(w).ToString + "/" + h.ToString + "#"
        End If
        monkotas(2) = bunsibunbo(6)

        monkotas(1) = monkotas(1) + bunsibunbo(3)

        gc1.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img


        ' The prompt asks for the graph of the function on the interval and for the range of y.
        ' The item label goes to gyou2 first, then the text at x = 20.
        mon = "　関数" + monkotas(1) + "のグラフを書き，yの変域を求めなさい。"
        gyou2(0, 0, "１．", 5)
        gyou2(20, 0, mon, 20)


        pen2.Dispose()
    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub

End Class
