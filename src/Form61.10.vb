' Draws geometry figures on the form's shared drawing surfaces g, g4 and pg, and does the integer
' coordinate math those figures need. The right-angle markers take three points, with the middle
' one as the vertex, and draw with pen1b. The rotation functions and the two perpendicular helpers
' return Integer arrays that use only indices 1 upward; index 0 is left at zero. graphwrite plots
' a reciprocal curve on pg and then whitens the margins. Every computed coordinate is rounded to
' whole pixels when it is stored in an Integer.
Partial Public Class Form61
    Inherits Form

    ''' <summary>
    ''' Draws a right-angle marker at vertex (fx2,fy2) on g4. It finds the points 20 px along each
    ''' arm toward (fx1,fy1) and (fx3,fy3), then the fourth corner of the parallelogram they span,
    ''' and draws the two far sides. For example, vertex (100,100) with arms toward (200,100) and
    ''' (100,0) gives (120,100), (100,80) and the corner (120,80).
    ''' </summary>
    Sub G4rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim lr As Integer
        Dim ud As Integer
        Dim ans As Integer

        ans = 20
        ' The angle is stored in an Integer, so it is rounded to a whole degree, and each arm
        ' direction can be off by up to half a degree.
        lr = (Math.Atan2(fy1 - fy2, fx1 - fx2) * 180) / Math.PI
        ud = (Math.Atan2(fy3 - fy2, fx3 - fx2) * 180) / Math.PI


        Dim x1 As Integer = fx2 + ans * Math.Cos(lr / 180 * Math.PI)
        Dim y1 As Integer = fy2 + ans * Math.Sin(lr / 180 * Math.PI)
        Dim x2 As Integer = fx2 + ans * Math.Cos(ud / 180 * Math.PI)
        Dim y2 As Integer = fy2 + ans * Math.Sin(ud / 180 * Math.PI)
        Dim x3 As Integer
        Dim y3 As Integer
        ' Adding both arm offsets to the vertex gives the corner opposite it; it is square only
        ' when the arms are perpendicular.
        x3 = x1 + x2 - fx2
        y3 = y1 + y2 - fy2

        g4.DrawLine(pen1b, x1, y1, x3, y3)
        g4.DrawLine(pen1b, x2, y2, x3, y3)
    End Sub


    ''' <summary>
    ''' Does the same computation as G4rkaku3, but draws the marker on g instead of g4.
    ''' </summary>
    Sub rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim lr As Integer
        Dim ud As Integer
        Dim ans As Integer

        ans = 20
        lr = (Math.Atan2(fy1 - fy2, fx1 - fx2) * 180) / Math.PI
        ud = (Math.Atan2(fy3 - fy2, fx3 - fx2) * 180) / Math.PI


        Dim x1 As Integer = fx2 + ans * Math.Cos(lr / 180 * Math.PI)
        Dim y1 As Integer = fy2 + ans * Math.Sin(lr / 180 * Math.PI)
        Dim x2 As Integer = fx2 + ans * Math.Cos(ud / 180 * Math.PI)
        Dim y2 As Integer = fy2 + ans * Math.Sin(ud / 180 * Math.PI)
        Dim x3 As Integer
        Dim y3 As Integer
        x3 = x1 + x2 - fx2
        y3 = y1 + y2 - fy2

        g.DrawLine(pen1b, x1, y1, x3, y3)
        g.DrawLine(pen1b, x2, y2, x3, y3)
    End Sub

    ''' <summary>
    ''' Uses the same steps and the same target, g4, as G4rkaku3.
    ''' </summary>
    Sub Grkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim lr As Integer
        Dim ud As Integer
        Dim ans As Integer

        ans = 20
        lr = (Math.Atan2(fy1 - fy2, fx1 - fx2) * 180) / Math.PI
        ud = (Math.Atan2(fy3 - fy2, fx3 - fx2) * 180) / Math.PI


        Dim x1 As Integer = fx2 + ans * Math.Cos(lr / 180 * Math.PI)
        Dim y1 As Integer = fy2 + ans * Math.Sin(lr / 180 * Math.PI)
        Dim x2 As Integer = fx2 + ans * Math.Cos(ud / 180 * Math.PI)
        Dim y2 As Integer = fy2 + ans * Math.Sin(ud / 180 * Math.PI)
        Dim x3 As Integer
        Dim y3 As Integer
        x3 = x1 + x2 - fx2
        y3 = y1 + y2 - fy2

        g4.DrawLine(pen1b, x1, y1, x3, y3)
        g4.DrawLine(pen1b, x2, y2, x3, y3)
    End Sub

    ''' <summary>
    ''' Rotates (xx,yy) by an degrees about (xx0,yy0) in the x-y plane and leaves z unchanged. It
    ''' returns x, y, z in indices 1 to 3, each rounded to Integer.
    ''' </summary>
    Function zturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim mx As Integer
        Dim my As Integer
        Dim mz As Integer
        Dim t(3) As Integer


        mx = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        my = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        mz = zz

        t(1) = mx
        t(2) = my
        t(3) = mz

        zturn = t

    End Function
    ''' <summary>
    ''' Rotates about an axis parallel to x through the centre, turning y and z by an degrees while
    ''' x is kept.
    ''' </summary>
    Function xturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()

        Dim mx As Integer
        Dim my As Integer
        Dim mz As Integer
        Dim t(3) As Integer

        my = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        mz = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        mx = xx
        t(1) = mx
        t(2) = my
        t(3) = mz

        xturn = t

    End Function

    ''' <summary>
    ''' Rotates in the x-z plane. The sine terms carry the opposite signs from zturn and xturn: x
    ''' gains z·sin, and z loses x·sin.
    ''' </summary>
    Function yturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()

        Dim mx As Integer
        Dim my As Integer
        Dim mz As Integer
        Dim t(3) As Integer

        mx = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        mz = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        my = yy

        t(1) = mx
        t(2) = my
        t(3) = mz

        yturn = t

    End Function

    ''' <summary>
    ''' Applies the z rotation (a3) first, then x (a1), then y (a2). Rotations do not commute, so
    ''' this order fixes the result, and each stage rounds before the next. Example: (10,0,0) about
    ''' the origin with a3=90 and a1=90 gives (0,10,0), then (0,0,10).
    ''' </summary>
    Function Turn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal a1 As Integer, ByVal a2 As Integer, ByVal a3 As Integer) As Integer()
        Dim t(3) As Integer
        Dim t1(3) As Integer
        Dim t2(3) As Integer

        t = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        t1 = xturn(xx0, yy0, zz0, t(1), t(2), t(3), a1)
        t2 = yturn(xx0, yy0, zz0, t1(1), t1(2), t1(3), a2)

        Turn = t2

    End Function

    ''' <summary>
    ''' Returns the foot of the perpendicular from (x3,y3) to the line through (x1,y1) and (x2,y2).
    ''' It projects onto the direction (x2-x1, y2-y1), whose squared length is B. Example: the line
    ''' (0,0)-(10,0) with the point (3,5) gives A=300, B=100, so x=3, and then y=0.
    ''' </summary>
    Function Tkten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer) As Integer()
        Dim x As Integer
        Dim y As Integer
        Dim tt(2) As Integer
        Dim A As Integer

        ' A is a product of three coordinate differences in Integer arithmetic, so large
        ' coordinates can exceed the Int32 range and throw OverflowException.
        A = (y3 - y1) * (x2 - x1) * (y2 - y1) + x3 * (x2 - x1) * (x2 - x1) + x1 * (y2 - y1) * (y2 - y1)
        Dim B As Integer
        B = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)

        x = A / B

        ' y is the y part of the same projection, so a vertical line needs no special case. If B =
        ' 0 above, converting the NaN result to Integer throws OverflowException.
        A = (x3 - x1) * (y2 - y1) * (x2 - x1) + y3 * (y2 - y1) * (y2 - y1) + y1 * (x2 - x1) * (x2 - x1)
        B = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)

        y = A / B

        tt(1) = x
        tt(2) = y
        Tkten = tt
    End Function

    ''' <summary>
    ''' Returns a point (px,py) such that the line from (cx,cy) to it is perpendicular to the line
    ''' (x1,y1)-(x2,y2). For a vertical or horizontal line it simply steps 100 px across.
    ''' </summary>
    Function Suisen(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal cx As Integer, ByVal cy As Integer) As Integer()
        Dim suikei(2) As Integer
        Dim px As Integer
        Dim py As Integer

        If x1 = x2 Then
            px = cx + 100
            py = cy
        ElseIf y1 = y2 Then
            px = cx
            py = cy + 100
        Else
            ' px is chosen from x1 or x2 so that it never equals cx, which keeps the two points
            ' apart. py then follows the perpendicular slope (x1-x2)/(y2-y1). Example: the line
            ' (0,0)-(10,10) with c=(5,0) gives px=0 and py=5.
            If x1 = cx Then
                px = x2
                ' y1 = y2 is handled above, so y2 - y1 is not zero here.
                py = (x1 - x2) * (x2 - cx) / (y2 - y1) + cy
            Else
                px = x1
                py = (x1 - x2) * (x1 - cx) / (y2 - y1) + cy
            End If

        End If

        suikei(1) = px
        suikei(2) = py
        Suisen = suikei
    End Function
    ''' <summary>
    ''' Plots y = a1/X on pg at 25 px per unit. The origin is at (300+xx, 320+yy), and up on screen
    ''' is positive. The left branch uses 18 points and the right branch 22, running toward X=0 from
    ''' both sides.
    ''' </summary>
    Sub graphwrite(ByVal xx As Integer, ByVal yy As Integer, ByVal a1 As Single)
        Dim x As Integer
        Dim y As Integer
        x = 300 + xx
        y = 320 + yy

        ' Each divisor is the pixel offset divided by 25, so the drawn height is 625·a1/offset.
        ' For example, with a1=1, the point at offset 25 lies 25 px above the origin.
        Dim p1 = New Point(-275 + x, y - (a1 * 25) / (-11))
        Dim p2 = New Point(-250 + x, y - (a1 * 25) / (-10))
        Dim p3 = New Point(-225 + x, y - (a1 * 25) / (-9))
        Dim p4 = New Point(-200 + x, y - (a1 * 25) / (-8))
        Dim p5 = New Point(-175 + x, y - (a1 * 25) / (-7))
        Dim p6 = New Point(-150 + x, y - (a1 * 25) / (-6))
        Dim p7 = New Point(-125 + x, y - (a1 * 25) / (-5))
        Dim p8 = New Point(-100 + x, y - (a1 * 25) / (-4))
        Dim p9 = New Point(-75 + x, y - (a1 * 25) / (-3))
        Dim p10 = New Point(-50 + x, y - (a1 * 25) / (-2))
        Dim p11 = New Point(-40 + x, y - (a1 * 25) / (-1.6))
        ' Half-pixel offsets such as -32.5 are rounded when the Point is built, so neighbouring
        ' samples can land on the same column.
        Dim p12 = New Point(-32.5 + x, y - (a1 * 25) / (-1.3))
        Dim p13 = New Point(-25 + x, y - (a1 * 25) / (-1))
        Dim p14 = New Point(-20 + x, y - (a1 * 25) / (-0.8))
        Dim p15 = New Point(-15 + x, y - (a1 * 25) / (-0.6))
        Dim p16 = New Point(-10 + x, y - (a1 * 25) / (-0.4))
        Dim p17 = New Point(-5 + x, y - (a1 * 25) / (-0.2))
        Dim p18 = New Point(-2.5 + x, y - (a1 * 25) / (-0.1))
        Dim pen = New Pen(Brushes.Black, 2)
        Dim pth() As Point = {p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14, p15, p16, p17, p18}
        pg.DrawCurve(pen, pth, 0.5)

        Dim p01 = New Point(275 + x, y - (a1 * 25) / (11))
        Dim p02 = New Point(250 + x, y - (a1 * 25) / (10))
        Dim p03 = New Point(225 + x, y - (a1 * 25) / (9))
        Dim p04 = New Point(200 + x, y - (a1 * 25) / (8))
        Dim p05 = New Point(175 + x, y - (a1 * 25) / (7))
        Dim p06 = New Point(150 + x, y - (a1 * 25) / (6))
        Dim p07 = New Point(125 + x, y - (a1 * 25) / (5))
        Dim p08 = New Point(100 + x, y - (a1 * 25) / (4))
        Dim p09 = New Point(90 + x, y - (a1 * 25) / (3.6))
        Dim p010 = New Point(82.5 + x, y - (a1 * 25) / (3.3))
        Dim p011 = New Point(75 + x, y - (a1 * 25) / (3))
        Dim p012 = New Point(65 + x, y - (a1 * 25) / (2.6))
        Dim p013 = New Point(57.49999999999999 + x, y - (a1 * 25) / (2.3))
        Dim p014 = New Point(50 + x, y - (a1 * 25) / (2))
        Dim p015 = New Point(40 + x, y - (a1 * 25) / (1.6))
        Dim p016 = New Point(32.5 + x, y - (a1 * 25) / (1.3))
        Dim p017 = New Point(25 + x, y - (a1 * 25) / (1))
        Dim p018 = New Point(20 + x, y - (a1 * 25) / (0.8))
        Dim p019 = New Point(15 + x, y - (a1 * 25) / (0.6))
        Dim p020 = New Point(10 + x, y - (a1 * 25) / (0.4))
        Dim p021 = New Point(5 + x, y - (a1 * 25) / (0.2))
        Dim p022 = New Point(2.5 + x, y - (a1 * 25) / (0.1))
        Dim pth2() As Point = {p01, p02, p03, p04, p05, p06, p07, p08, p09, p010, p011, p012, p013, p014, p015, p016, p017, p018, p019, p020, p021, p022}
        ' The right branch uses tension 0.9 rather than 0.5, so its curve bends more loosely
        ' through its denser points.
        pg.DrawCurve(pen, pth2, 0.9)
        pen.Dispose()




        '図形消し
        pg.FillRectangle(Brushes.White, 550 + xx + 3, 0, 600, 600)
        ' The curve is drawn first and then covered. The right margin from x 553+xx, the band
        ' above y 70+yy and the area below y 573+yy are whitened, which trims steep curve ends and
        ' anything else in those regions.
        pg.FillRectangle(Brushes.White, 0, 0, 600, 70 + yy)
        pg.FillRectangle(Brushes.White, 0, 570 + yy + 3, 600, 600)

    End Sub

    ''' <summary>
    ''' Clicking Button1 only calls mon1.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub

End Class
