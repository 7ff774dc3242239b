' Builds randomized worksheet problems for Form81: a proportional function y = (a/b)x restricted
' to an x interval, with its graph, endpoint markers, a blank x/y table header and the answer
' text. It also holds geometry helpers: right-angle markers, 3D rotations about an axis, and
' perpendicular construction. mon1 and mon2 draw on the form's shared canvases (g, g2, g3, g4, pg,
' gc1, gc2) with the shared pens, fonts and rnd. They leave their results in monnum and the
' monkotas array. mon2 reads monkotas(1), so it only avoids repeating problem 1's function after
' mon1 has run.
Imports System.Drawing.Drawing2D
Partial Public Class Form81
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Draws a right-angle marker at vertex (fx2, fy2) between the rays toward (fx1, fy1) and (fx3,
    ''' fy3). It takes the point 20 px along each ray, adds both offsets to the vertex to get the
    ''' square's far corner, and draws the two outer sides on g4.
    ''' </summary>
    Sub G4rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)

        Dim daen, kaik, kaiks, fxa, fya, mmx1, mmy1, mmx, mmy As Integer
        Dim rr As Double
        ' Side length of the marker in pixels.
        daen = 20
        rr = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        ' Storing the Double in an Integer rounds the angle to the nearest whole degree, so the
        ' marker direction can be off by up to half a degree.
        kaik = rr
        rr = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        kaiks = rr
        fxa = fx2 + daen * Math.Cos(kaik / 180 * Math.PI)
        fya = fy2 + daen * Math.Sin(kaik / 180 * Math.PI)
        mmx1 = fx2 + daen * Math.Cos(kaiks / 180 * Math.PI)
        mmy1 = fy2 + daen * Math.Sin(kaiks / 180 * Math.PI)
        ' Far corner = vertex + offset along ray 1 + offset along ray 2. E.g. vertex (100,100),
        ' rays toward (200,100) and (100,0): angles 0 and -90, giving (120,100) and (100,80), so
        ' the corner is (120,80).
        mmx = fxa + mmx1 - fx2
        mmy = fya + mmy1 - fy2
        g4.DrawLine(pen1b, fxa, fya, mmx, mmy)
        g4.DrawLine(pen1b, mmx1, mmy1, mmx, mmy)
    End Sub
    ''' <summary>
    ''' Same construction as G4rkaku3, but the two sides are drawn on g.
    ''' </summary>
    Public Sub rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)

        Dim daen, kaik, kaiks, fxa, fya, mmx1, mmy1, mmx, mmy As Integer
        Dim rr As Double
        daen = 20
        rr = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        kaik = rr
        rr = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        kaiks = rr
        fxa = fx2 + daen * Math.Cos(kaik / 180 * Math.PI)
        fya = fy2 + daen * Math.Sin(kaik / 180 * Math.PI)
        mmx1 = fx2 + daen * Math.Cos(kaiks / 180 * Math.PI)
        mmy1 = fy2 + daen * Math.Sin(kaiks / 180 * Math.PI)
        mmx = fxa + mmx1 - fx2
        mmy = fya + mmy1 - fy2
        g.DrawLine(pen1b, fxa, fya, mmx, mmy)
        g.DrawLine(pen1b, mmx1, mmy1, mmx, mmy)
    End Sub
    ''' <summary>
    ''' Same construction as G4rkaku3, also drawn on g4.
    ''' </summary>
    Sub Grkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)

        Dim daen, kaik, kaiks, fxa, fya, mmx1, mmy1, mmx, mmy As Integer
        Dim rr As Double
        daen = 20
        rr = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        kaik = rr
        rr = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        kaiks = rr
        fxa = fx2 + daen * Math.Cos(kaik / 180 * Math.PI)
        fya = fy2 + daen * Math.Sin(kaik / 180 * Math.PI)
        mmx1 = fx2 + daen * Math.Cos(kaiks / 180 * Math.PI)
        mmy1 = fy2 + daen * Math.Sin(kaiks / 180 * Math.PI)
        mmx = fxa + mmx1 - fx2
        mmy = fya + mmy1 - fy2
        g4.DrawLine(pen1b, fxa, fya, mmx, mmy)
        g4.DrawLine(pen1b, mmx1, mmy1, mmx, mmy)
    End Sub
    ''' <summary>
    ''' Rotates (xx, yy, zz) by an degrees about the line parallel to the z axis through (xx0, yy0),
    ''' leaving z unchanged. The result is in elements 1 to 3, and element 0 stays 0. E.g. centre at
    ''' origin, point (1,0,5), an = 90 gives (0,1,5).
    ''' </summary>
    Function zturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim x2, y2, z2 As Integer
        Dim tn(3) As Integer
        ' Each coordinate is computed in Double and rounded when stored, so chained rotations
        ' accumulate rounding error.
        x2 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        y2 = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        z2 = zz
        tn(1) = x2
        tn(2) = y2
        tn(3) = z2

        Return tn
    End Function
    ''' <summary>
    ''' Rotates in the y-z plane about the line parallel to the x axis through (yy0, zz0); x is
    ''' passed through unchanged.
    ''' </summary>
    Function xturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim x2, y2, z2 As Integer
        Dim tn(3) As Integer
        y2 = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        z2 = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        x2 = xx
        tn(1) = x2
        tn(2) = y2
        tn(3) = z2

        Return tn
    End Function
    ''' <summary>
    ''' Rotates in the x-z plane about the line parallel to the y axis through (xx0, zz0). By this
    ''' sign convention, an = 90 takes (1,0,0) to (0,0,-1) about the origin.
    ''' </summary>
    Function yturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim x2, y2, z2 As Integer
        Dim tn(3) As Integer
        x2 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        z2 = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        y2 = yy
        tn(1) = x2
        tn(2) = y2
        tn(3) = z2

        Return tn
    End Function
    ''' <summary>
    ''' Applies the z rotation (a3), then the x rotation (a1), then the y rotation (a2), all about
    ''' the same centre. Each step gets the previous step's rounded output. Rotations do not
    ''' commute, so reordering the calls changes the result.
    ''' </summary>
    Function Turn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal a1 As Integer, ByVal a2 As Integer, ByVal a3 As Integer) As Integer()
        ' The sized arrays are replaced by the arrays each rotation returns.
        Dim tn2(3), tn(3), tn3(3) As Integer
        tn2 = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        tn = xturn(xx0, yy0, zz0, tn2(1), tn2(2), tn2(3), a1)
        tn3 = yturn(xx0, yy0, zz0, tn(1), tn(2), tn(3), a2)

        Return tn3
    End Function
    ''' <summary>
    ''' Returns the foot of the perpendicular from (x3, y3) to the line through (x1, y1) and (x2,
    ''' y2). x and y are the projection over the squared length, so the two points must differ.
    ''' E.g. line (0,0)-(2,2), point (0,2): a1 = 8/8 = 1, a2 = 8/8 = 1.
    ''' </summary>
    Function Tkten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer) As Integer()
        Dim a1, a2, a3, a4 As Integer
        Dim tn(2) As Integer
        ' Numerator of the foot's x coordinate. It multiplies three coordinate differences in
        ' Integer, so differences of about 1300 already exceed the Integer range.
        a3 = (y3 - y1) * (x2 - x1) * (y2 - y1) + x3 * (x2 - x1) * (x2 - x1) + x1 * (y2 - y1) * (y2 - y1)
        a4 = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        ' Integer / Integer yields a Double, which is rounded to the nearest whole pixel when
        ' stored.
        a1 = a3 / a4
        a3 = (x3 - x1) * (y2 - y1) * (x2 - x1) + y3 * (y2 - y1) * (y2 - y1) + y1 * (x2 - x1) * (x2 - x1)
        a4 = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        a2 = a3 / a4
        tn(1) = a1
        tn(2) = a2

        Return tn
    End Function
    ''' <summary>
    ''' Returns a second point that, with (cx, cy), defines the line through (cx, cy) perpendicular
    ''' to the line through (x1, y1) and (x2, y2). The point is in elements 1 and 2.
    ''' </summary>
    Function Suisen(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal cx As Integer, ByVal cy As Integer) As Integer()
        Dim tx(2) As Integer
        Dim tx1, ty1 As Integer
        ' A vertical line needs a horizontal perpendicular, so the point 100 px to the right is
        ' used.
        If x1 = x2 Then
            tx1 = cx + 100
            ty1 = cy
        ElseIf y1 = y2 Then
            tx1 = cx
            ty1 = cy + 100
        Else
            ' Evaluating the perpendicular at x = x1 would return (cx, cy) itself when x1 = cx, so
            ' x2 is used instead. x2 differs from cx here because x1 = x2 was handled above.
            If x1 = cx Then
                tx1 = x2
                ty1 = (x1 - x2) * (x2 - cx) / (y2 - y1) + cy
            Else
                tx1 = x1
                ' Perpendicular slope (x1 - x2)/(y2 - y1) evaluated at x = x1, rounded to Integer.
                ' E.g. line (0,0)-(2,2), centre (1,0): ty1 = (-2)(-1)/2 + 0 = 1, giving point
                ' (0,1).
                ty1 = (x1 - x2) * (x1 - cx) / (y2 - y1) + cy
            End If
        End If
        tx(1) = tx1
        tx(2) = ty1
        Return tx
    End Function
    ''' <summary>
    ''' Each click regenerates problem 1 with new random values.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call mon1()
    End Sub
    ''' <summary>
    ''' Generates problem 1. It draws the reference grid and the table header, chooses a reduced
    ''' slope and an x interval whose endpoint y values fit the grid, draws the segment with open or
    ''' closed endpoint dots, and builds the function-with-domain string and the y-range answer in
    ''' monkotas(1) and monkotas(2).
    ''' </summary>
    Public Sub mon1()
        Dim mar1, mar2 As Integer
        Dim txx(10) As Integer
        Dim npb As Integer
        Dim kotae(6) As String
        Dim mgen As String

        ' Records which problem was generated most recently.
        monnum = 1
        ' Pixel offsets for the first grid; they are reassigned before the second grid is drawn on
        ' pg.
        mar1 = 25
        mar2 = 28

        Dim pen1 As New Pen(Color.Black, 1)
        pen1.DashStyle = Drawing2D.DashStyle.Dot
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim gs1 As Integer
        For gs1 = 0 To 20
            g2.DrawLine(pen1, 50 + mar1, 70 + gs1 * 25 + mar2, 550 + mar1, 70 + gs1 * 25 + +mar2)
            g2.DrawLine(pen1, 50 + mar1 + gs1 * 25, 70 + mar2, 50 + gs1 * 25 + mar1, 570 + mar2)
        Next
        g2.DrawLine(pen3b, 50 + mar1, 320 + mar2, 550 + mar1, 320 + mar2)
        g2.DrawLine(pen3b, 50 + mar1 + 250, 70 + mar2, 300 + mar1, 570 + mar2)
        ' The "5" and "-5" labels sit 125 px (5 units) from the axes.
        g2.DrawString("5", fntg, Brushes.Black, 280 + mar1, 183 + mar2)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + mar1, 433 + mar2)
        g2.DrawString("5", fntg, Brushes.Black, 415 + mar1, 324 + mar2)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + mar1, 324 + mar2)
        g2.DrawString("O", fntg, Brushes.Black, 280 + mar1, 324 + mar2)
        g2.DrawString("x", fntge, Brushes.Black, 553 + mar1, 306 + mar2)
        g2.DrawString("y", fntge, Brushes.Black, 293 + mar1, 45 + mar2)
        ' img2 is copied onto g, shifted 20 px left and 10 px up.
        g.DrawImage(img2, -20, -10, 600, 600)

        ' Header of the value table: rows for x and y, separated by the horizontal rules.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        Dim ba2 As Integer
        ba2 = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - ba2)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - ba2)
        Dim ba3, ga22 As Integer
        ba3 = 6
        ' ga22 is 1 or 2: the step between the x values printed in the table.
        ga22 = rnd.Next(1, 3)
        Dim gs3 As Integer
        ' Prints x = -4·ga22 to 4·ga22. Columns for 0 and above get 8 extra pixels because those
        ' values have no minus sign.
        For gs3 = 0 To 8
            If gs3 > 3 Then
                g4.DrawString(((gs3 - 4) * ga22).ToString, fnt, Brushes.Black, 65 + 60 * gs3 + 8, ba3)
            Else
                g4.DrawString(((gs3 - 4) * ga22).ToString, fnt, Brushes.Black, 65 + 60 * gs3, ba3)
            End If

        Next
        Dim pa1, pa2 As Integer
        ' Numerator 1 to 10, denominator 1 to 5. The loop exits once the y value at the table's
        ' last x, 4·ga22, computed with this slope stays under 100.
        Do
            pa1 = rnd.Next(1, 11)
            pa2 = rnd.Next(1, 6)
        Loop Until pa1 * 4 * ga22 / pa2 < 100
        ' Coin flip for the slope's sign; the first branch leaves pa1 as it is.
        If rnd.Next(0, 2) < 1 Then
            pa1 = pa1
        Else
            pa1 = -1 * pa1
        End If
        '約分
        Dim ba1, ba4, ba5, ga1 As Integer
        ba1 = pa1
        ba4 = pa2
        ba5 = 1
        ' Keeps the largest divisor 1 to 16 shared by numerator and denominator, which is their
        ' gcd since |pa1| ≤ 10. Mod gives 0 for exact multiples even when ba1 is negative. E.g.
        ' -6/4 becomes -3/2.
        For ga1 = 1 To 16
            If ba1 Mod ga1 = 0 And ba4 Mod ga1 = 0 Then
                ba5 = ga1
            End If
        Next
        ba1 = ba1 / ba5
        ba4 = ba4 / ba5
        If ba1 < 0 Then
            mgen = "-"
        Else
            mgen = ""
        End If
        ' The fraction is wrapped in # marks, e.g. -3/2 gives "y=-#3/2#x". Apart from slopes 1 and
        ' -1, a denominator of 1 is kept in the string.
        monkotas(1) = "y=" + mgen + "#" + Math.Abs(ba1).ToString + "/" + ba4.ToString + "#x"
        If ba4 = 1 And ba1 = 1 Then
            monkotas(1) = "y=x"
        End If
        If ba4 = 1 And ba1 = -1 Then
            monkotas(1) = "y=-x"
        End If
        ' Second grid on pg, shifted so its origin lands at pixel (255, 285).
        mar1 = -45
        mar2 = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim gs4 As Integer
        For gs4 = 0 To 20
            pg.DrawLine(pen1, 50 + mar1, 70 + gs4 * 25 + mar2, 550 + mar1, 70 + gs4 * 25 + +mar2)
            pg.DrawLine(pen1, 50 + mar1 + gs4 * 25, 70 + mar2, 50 + gs4 * 25 + mar1, 570 + mar2)
        Next
        pg.DrawLine(pen3b, 50 + mar1, 320 + mar2, 550 + mar1, 320 + mar2)
        pg.DrawLine(pen3b, 50 + mar1 + 250, 70 + mar2, 300 + mar1, 570 + mar2)
        pg.DrawString("5", fntg, Brushes.Black, 280 + mar1, 183 + mar2)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + mar1, 433 + mar2)
        pg.DrawString("5", fntg, Brushes.Black, 415 + mar1, 324 + mar2)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + mar1, 324 + mar2)
        pg.DrawString("O", fntg, Brushes.Black, 280 + mar1, 324 + mar2)
        pg.DrawString("x", fntge, Brushes.Black, 553 + mar1, 306 + mar2)
        pg.DrawString("y", fntge, Brushes.Black, 293 + mar1, 45 + mar2)

        ' npb counts the interval attempts made with the current slope.
        npb = 1
        Do
            ' After 30 rejected intervals, a new slope is drawn, reduced and formatted exactly as
            ' above. E.g. slope 10 can never pass: every interval is at least 3 wide, so one
            ' endpoint has |y| ≥ 10.
            If npb > 30 Then
                Do
                    pa1 = rnd.Next(1, 11)
                    pa2 = rnd.Next(1, 6)
                Loop Until pa1 * 4 * ga22 / pa2 < 100
                If rnd.Next(0, 2) < 1 Then
                    pa1 = pa1
                Else
                    pa1 = -1 * pa1
                End If
                '約分

                ba1 = pa1
                ba4 = pa2
                ba5 = 1
                For ga1 = 1 To 16
                    If ba1 Mod ga1 = 0 And ba4 Mod ga1 = 0 Then
                        ba5 = ga1
                    End If
                Next
                ba1 = ba1 / ba5
                ba4 = ba4 / ba5
                If ba1 < 0 Then
                    mgen = "-"
                Else
                    mgen = ""
                End If
                monkotas(1) = "y=" + mgen + "#" + Math.Abs(ba1).ToString + "/" + ba4.ToString + "#x"
                If ba4 = 1 And ba1 = 1 Then
                    monkotas(1) = "y=x"
                End If
                If ba4 = 1 And ba1 = -1 Then
                    monkotas(1) = "y=-x"
                End If
                npb = 1
            End If
            ' Left end x1 is -8 to 8; 0 can come from either sign branch.
            txx(1) = rnd.Next(0, 9)
            If rnd.Next(0, 2) < 1 Then
                txx(1) = -1 * txx(1)
            End If
            ' Right end x2 is 3 to 8 units to the right of x1.
            txx(2) = txx(1) + rnd.Next(3, 9)
            ' Endpoint y values rounded to Integer. The loop keeps going until x2 < 9 and both
            ' rounded values lie strictly between -9 and 9.
            txx(3) = pa1 * txx(1) / pa2
            txx(4) = pa1 * txx(2) / pa2
            npb = npb + 1
        Loop Until txx(2) < 9 And txx(3) > -9 And txx(3) < 9 And txx(4) > -9 And txx(4) < 9

        ' Grid pixel x: x = -10 maps to the left edge, 25 px per unit.
        txx(5) = 50 + mar1 + (txx(1) + 10) * 25
        txx(6) = 50 + mar1 + (txx(2) + 10) * 25

        ' Pixel y uses the exact fraction, not the rounded txx(3). E.g. slope 3/2, x1 = -2: 285 -
        ' (-3)·25 = 360.
        txx(7) = 320 + mar2 - (txx(1) * pa1) / pa2 * 25
        txx(8) = 320 + mar2 - (txx(2) * pa1) / pa2 * 25

        pg.DrawLine(pen2b, txx(5), txx(7), txx(6), txx(8))


        ' Left endpoint style. An open circle is filled white first to hide the segment under it,
        ' then outlined.
        Select Case rnd.Next(0, 2)
            Case 0
                kotae(1) = "＜"
                pg.FillEllipse(Brushes.White, txx(5) - 4, txx(7) - 4, 8, 8)
                pg.DrawArc(pen1b, txx(5) - 4, txx(7) - 4, 8, 8, 0, 360)
                ' Relation between y1 and y. It matches the x side for a positive slope and flips
                ' for a negative one, because larger x then gives smaller y. The slope is never
                ' zero, since pa1 is at least 1 in size.
                If pa1 / pa2 > 0 Then
                    kotae(4) = "＜"
                Else
                    kotae(4) = "＞"
                End If


            ' Closed endpoint: a filled black dot, written with ≦.
            Case 1
                kotae(1) = "≦"
                pg.FillEllipse(Brushes.Black, txx(5) - 4, txx(7) - 4, 8, 8)
                If pa1 / pa2 > 0 Then
                    kotae(4) = "≦"
                Else
                    kotae(4) = "≧"
                End If
        End Select
        ' Right endpoint, chosen independently with the same rules.
        Select Case rnd.Next(0, 2)
            Case 0
                kotae(2) = "＜"
                pg.FillEllipse(Brushes.White, txx(6) - 4, txx(8) - 4, 8, 8)
                pg.DrawArc(pen1b, txx(6) - 4, txx(8) - 4, 8, 8, 0, 360)
                If pa1 / pa2 > 0 Then
                    kotae(5) = "＜"
                Else
                    kotae(5) = "＞"
                End If
            Case 1
                kotae(2) = "≦"
                pg.FillEllipse(Brushes.Black, txx(6) - 4, txx(8) - 4, 8, 8)
                If pa1 / pa2 > 0 Then
                    kotae(5) = "≦"
                Else
                    kotae(5) = "≧"
                End If
        End Select
        ' Domain string, e.g. "(-2＜x≦3)".
        kotae(3) = "(" + txx(1).ToString + kotae(1) + "x" + kotae(2) + txx(2).ToString + ")"

        ' Reduces y1 = pa1·x1/pa2. Divisors up to 100 cover |pa1·x1| ≤ 80. When x1 = 0, every
        ' divisor passes, so ba5 becomes pa2, ba4 becomes 1, and the value prints as "0".
        ba1 = pa1 * txx(1)
        ba4 = pa2
        ba5 = 1
        For ga1 = 1 To 100
            If ba1 Mod ga1 = 0 And ba4 Mod ga1 = 0 Then
                ba5 = ga1
            End If
        Next
        ba1 = ba1 / ba5
        ba4 = ba4 / ba5
        ' mgen only matters in the fraction branch, which a zero value never reaches.
        If ba1 > 0 Then
            mgen = ""
        Else
            mgen = "-"
        End If
        ' Whole values print through ToString, which carries their own sign.
        If ba4 = 1 Then
            kotae(6) = ba1.ToString + kotae(4) + "y"
        Else
            kotae(6) = mgen + "#" + Math.Abs(ba1).ToString + "/" + ba4.ToString + "#" + kotae(4) + "y"
        End If

        ' Same reduction for y2 = pa1·x2/pa2.
        ba1 = pa1 * txx(2)
        ba4 = pa2
        ba5 = 1
        For ga1 = 1 To 100
            If ba1 Mod ga1 = 0 And ba4 Mod ga1 = 0 Then
                ba5 = ga1
            End If
        Next
        ba1 = ba1 / ba5
        ba4 = ba4 / ba5
        If ba1 > 0 Then
            mgen = ""
        Else
            mgen = "-"
        End If
        If ba4 = 1 Then
            kotae(6) = kotae(6) + kotae(5) + ba1.ToString
        Else
            kotae(6) = kotae(6) + kotae(5) + mgen + "#" + Math.Abs(ba1).ToString + "/" + ba4.ToString + "#"
        End If
        ' E.g. slope 3/2, interval -1 to 3, open left and closed right, gives "-#3/2#＜y≦#9/2#".
        monkotas(2) = kotae(6)
        ' The domain is appended after "("; mon2 splits on "(" to recover the function part.
        monkotas(1) = monkotas(1) + kotae(3)

        ' Problem 1's picture goes to gc1, and PictureBox1 shows img.
        gc1.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img

        ' The text asks the student to draw the graph of the given function and find the range of
        ' y.
        mgen = "　関数" + monkotas(1) + "のグラフを書き，yの変域を求めなさい。"
        Call gyou2(0, 0, "１．", 5)
        Call gyou2(20, 0, mgen, 20)
        ' Only the locally created dotted pen is disposed; pen1b, pen2b and pen3b are shared.
        pen1.Dispose()

    End Sub
    ''' <summary>
    ''' Each click regenerates problem 2.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Call mon2()
    End Sub
    ''' <summary>
    ''' Same generator as mon1, but it writes monnum = 2, monkotas(3) and monkotas(4), draws on gc2
    ''' and uses the label "２．". Its interval loop also rejects problem 1's function.
    ''' </summary>
    Public Sub mon2()
        Dim mar1, mar2 As Integer
        Dim txx(10) As Integer
        Dim npb As Integer
        Dim kotae(6) As String
        Dim mgen As String

        ' Marks problem 2 as the most recently generated.
        monnum = 2
        mar1 = 25
        mar2 = 28

        Dim pen1 As New Pen(Color.Black, 1)
        pen1.DashStyle = Drawing2D.DashStyle.Dot
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim gs1 As Integer
        For gs1 = 0 To 20
            g2.DrawLine(pen1, 50 + mar1, 70 + gs1 * 25 + mar2, 550 + mar1, 70 + gs1 * 25 + +mar2)
            g2.DrawLine(pen1, 50 + mar1 + gs1 * 25, 70 + mar2, 50 + gs1 * 25 + mar1, 570 + mar2)
        Next
        g2.DrawLine(pen3b, 50 + mar1, 320 + mar2, 550 + mar1, 320 + mar2)
        g2.DrawLine(pen3b, 50 + mar1 + 250, 70 + mar2, 300 + mar1, 570 + mar2)
        g2.DrawString("5", fntg, Brushes.Black, 280 + mar1, 183 + mar2)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + mar1, 433 + mar2)
        g2.DrawString("5", fntg, Brushes.Black, 415 + mar1, 324 + mar2)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + mar1, 324 + mar2)
        g2.DrawString("O", fntg, Brushes.Black, 280 + mar1, 324 + mar2)
        g2.DrawString("x", fntge, Brushes.Black, 553 + mar1, 306 + mar2)
        g2.DrawString("y", fntge, Brushes.Black, 293 + mar1, 45 + mar2)
        g.DrawImage(img2, -20, -10, 600, 600)

        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        Dim ba2 As Integer
        ba2 = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - ba2)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - ba2)
        Dim ba3, ga22 As Integer
        ba3 = 6
        ga22 = rnd.Next(1, 3)
        Dim gs3 As Integer
        For gs3 = 0 To 8
            If gs3 > 3 Then
                g4.DrawString(((gs3 - 4) * ga22).ToString, fnt, Brushes.Black, 65 + 60 * gs3 + 8, ba3)
            Else
                g4.DrawString(((gs3 - 4) * ga22).ToString, fnt, Brushes.Black, 65 + 60 * gs3, ba3)
            End If

        Next
        Dim pa1, pa2 As Integer
        Do
            pa1 = rnd.Next(1, 11)
            pa2 = rnd.Next(1, 6)
        Loop Until pa1 * 4 * ga22 / pa2 < 100
        If rnd.Next(0, 2) < 1 Then
            pa1 = pa1
        Else
            pa1 = -1 * pa1
        End If
        '約分
        Dim ba1, ba4, ba5, ga1 As Integer
        ba1 = pa1
        ba4 = pa2
        ba5 = 1
        For ga1 = 1 To 16
            If ba1 Mod ga1 = 0 And ba4 Mod ga1 = 0 Then
                ba5 = ga1
            End If
        Next
        ba1 = ba1 / ba5
        ba4 = ba4 / ba5
        If ba1 < 0 Then
            mgen = "-"
        Else
            mgen = ""
        End If
        ' Problem 2's function string, formatted the same way as problem 1's.
        monkotas(3) = "y=" + mgen + "#" + Math.Abs(ba1).ToString + "/" + ba4.ToString + "#x"
        If ba4 = 1 And ba1 = 1 Then
            monkotas(3) = "y=x"
        End If
        If ba4 = 1 And ba1 = -1 Then
            monkotas(3) = "y=-x"
        End If
        mar1 = -45
        mar2 = -35
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim gs4 As Integer
        For gs4 = 0 To 20
            pg.DrawLine(pen1, 50 + mar1, 70 + gs4 * 25 + mar2, 550 + mar1, 70 + gs4 * 25 + +mar2)
            pg.DrawLine(pen1, 50 + mar1 + gs4 * 25, 70 + mar2, 50 + gs4 * 25 + mar1, 570 + mar2)
        Next
        pg.DrawLine(pen3b, 50 + mar1, 320 + mar2, 550 + mar1, 320 + mar2)
        pg.DrawLine(pen3b, 50 + mar1 + 250, 70 + mar2, 300 + mar1, 570 + mar2)
        pg.DrawString("5", fntg, Brushes.Black, 280 + mar1, 183 + mar2)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + mar1, 433 + mar2)
        pg.DrawString("5", fntg, Brushes.Black, 415 + mar1, 324 + mar2)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + mar1, 324 + mar2)
        pg.DrawString("O", fntg, Brushes.Black, 280 + mar1, 324 + mar2)
        pg.DrawString("x", fntge, Brushes.Black, 553 + mar1, 306 + mar2)
        pg.DrawString("y", fntge, Brushes.Black, 293 + mar1, 45 + mar2)

        npb = 1
        Do
            If npb > 30 Then
                Do
                    pa1 = rnd.Next(1, 11)
                    pa2 = rnd.Next(1, 6)
                Loop Until pa1 * 4 * ga22 / pa2 < 100
                If rnd.Next(0, 2) < 1 Then
                    pa1 = pa1
                Else
                    pa1 = -1 * pa1
                End If
                '約分

                ba1 = pa1
                ba4 = pa2
                ba5 = 1
                For ga1 = 1 To 16
                    If ba1 Mod ga1 = 0 And ba4 Mod ga1 = 0 Then
                        ba5 = ga1
                    End If
                Next
                ba1 = ba1 / ba5
                ba4 = ba4 / ba5
                If ba1 < 0 Then
                    mgen = "-"
                Else
                    mgen = ""
                End If
                ' Re-formats the new slope after 30 rejected intervals, as in mon1.
                monkotas(3) = "y=" + mgen + "#" + Math.Abs(ba1).ToString + "/" + ba4.ToString + "#x"
                If ba4 = 1 And ba1 = 1 Then
                    monkotas(3) = "y=x"
                End If
                If ba4 = 1 And ba1 = -1 Then
                    monkotas(3) = "y=-x"
                End If
                npb = 1
            End If
            txx(1) = rnd.Next(0, 9)
            If rnd.Next(0, 2) < 1 Then
                txx(1) = -1 * txx(1)
            End If
            txx(2) = txx(1) + rnd.Next(3, 9)
            txx(3) = pa1 * txx(1) / pa2
            txx(4) = pa1 * txx(2) / pa2
            ' On top of mon1's bounds, the exit test requires the reduced function text to differ
            ' from problem 1's text before "(". A repeated slope such as 2/4 vs 1/2 therefore
            ' keeps failing until npb passes 30 and a new slope is drawn.
            npb = npb + 1
        Loop Until txx(2) < 9 And txx(3) > -9 And txx(3) < 9 And txx(4) > -9 And txx(4) < 9 And monkotas(3) <> Split(monkotas(1), "(")(0)

        txx(5) = 50 + mar1 + (txx(1) + 10) * 25
        txx(6) = 50 + mar1 + (txx(2) + 10) * 25

        txx(7) = 320 + mar2 - (txx(1) * pa1) / pa2 * 25
        txx(8) = 320 + mar2 - (txx(2) * pa1) / pa2 * 25

        pg.DrawLine(pen2b, txx(5), txx(7), txx(6), txx(8))


        Select Case rnd.Next(0, 2)
            Case 0
                kotae(1) = "＜"
                pg.FillEllipse(Brushes.White, txx(5) - 4, txx(7) - 4, 8, 8)
                pg.DrawArc(pen1b, txx(5) - 4, txx(7) - 4, 8, 8, 0, 360)
                If pa1 / pa2 > 0 Then
                    kotae(4) = "＜"
                Else
                    kotae(4) = "＞"
                End If


            Case 1
                kotae(1) = "≦"
                pg.FillEllipse(Brushes.Black, txx(5) - 4, txx(7) - 4, 8, 8)
                If pa1 / pa2 > 0 Then
                    kotae(4) = "≦"
                Else
                    kotae(4) = "≧"
                End If
        End Select
        Select Case rnd.Next(0, 2)
            Case 0
                kotae(2) = "＜"
                pg.FillEllipse(Brushes.White, txx(6) - 4, txx(8) - 4, 8, 8)
                pg.DrawArc(pen1b, txx(6) - 4, txx(8) - 4, 8, 8, 0, 360)
                If pa1 / pa2 > 0 Then
                    kotae(5) = "＜"
                Else
                    kotae(5) = "＞"
                End If
            Case 1
                kotae(2) = "≦"
                pg.FillEllipse(Brushes.Black, txx(6) - 4, txx(8) - 4, 8, 8)
                If pa1 / pa2 > 0 Then
                    kotae(5) = "≦"
                Else
                    kotae(5) = "≧"
                End If
        End Select
        kotae(3) = "(" + txx(1).ToString + kotae(1) + "x" + kotae(2) + txx(2).ToString + ")"

        ba1 = pa1 * txx(1)
        ba4 = pa2
        ba5 = 1
        For ga1 = 1 To 100
            If ba1 Mod ga1 = 0 And ba4 Mod ga1 = 0 Then
                ba5 = ga1
            End If
        Next
        ba1 = ba1 / ba5
        ba4 = ba4 / ba5
        If ba1 > 0 Then
            mgen = ""
        Else
            mgen = "-"
        End If
        If ba4 = 1 Then
            kotae(6) = ba1.ToString + kotae(4) + "y"
        Else
            kotae(6) = mgen + "#" + Math.Abs(ba1).ToString + "/" + ba4.ToString + "#" + kotae(4) + "y"
        End If

        ba1 = pa1 * txx(2)
        ba4 = pa2
        ba5 = 1
        For ga1 = 1 To 100
            If ba1 Mod ga1 = 0 And ba4 Mod ga1 = 0 Then
                ba5 = ga1
            End If
        Next
        ba1 = ba1 / ba5
        ba4 = ba4 / ba5
        If ba1 > 0 Then
            mgen = ""
        Else
            mgen = "-"
        End If
        If ba4 = 1 Then
            kotae(6) = kotae(6) + kotae(5) + ba1.ToString
        Else
            kotae(6) = kotae(6) + kotae(5) + mgen + "#" + Math.Abs(ba1).ToString + "/" + ba4.ToString + "#"
        End If
        ' Problem 2's y-range answer.
        monkotas(4) = kotae(6)
        ' Problem 2's function with its domain appended.
        monkotas(3) = monkotas(3) + kotae(3)

        ' Problem 2's picture goes to gc2.
        gc2.DrawImage(pic, 0, 0, 600, 600)
        PictureBox1.Image = img

        mgen = "　関数" + monkotas(3) + "のグラフを書き，yの変域を求めなさい。"
        ' Number label "２．" followed by the question text.
        Call gyou2(0, 0, "２．", 5)
        Call gyou2(20, 0, mgen, 20)
        pen1.Dispose()

    End Sub
    ''' <summary>
    ''' Each click forwards to mon3 for problem 3.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Call mon3()
    End Sub
End Class
