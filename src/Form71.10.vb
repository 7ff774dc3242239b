' Builds random "draw the graph" questions for y = k/x and holds integer-pixel geometry helpers.
' Each question builder clears its drawing targets and draws a dotted 25-pixel grid with axes. It
' also writes an x row from -4 to 4 times a random step of 1 or 2 on g4, then picks a reduced
' fraction k = a/b. It records k in monkotas as an "a,b" key and a formula string. graphwrite then
' plots both branches of y = k/x on pg and whites out the margins, so anything drawn there
' afterwards must come after it. The right-angle mark, rotation, foot-of-perpendicular and
' perpendicular-point helpers stand alone and share only pen1b and the targets g and g4.
Partial Public Class Form71
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a right-angle mark at the vertex (fx2, fy2) of the angle toward (fx1, fy1) and (fx3,
    ''' fy3). It steps 20 pixels from the vertex along each arm, then draws two short sides on g4
    ''' that meet at a far corner. The arm angles are held as Integer degrees, so each direction is
    ''' rounded to the nearest degree. Example: vertex (0,0) with arms toward (10,0) and (0,10)
    ''' gives steps (20,0) and (0,20) and corner (20,20).
    ''' </summary>
    Public Sub G4rkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, fy2 As Integer, fx3 As Integer, fy3 As Integer)
        Dim an1 As Integer
        Dim an2 As Integer
        Dim kijun As Integer = 20
        an1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI 'アークタンジェント
        an2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI 'アークタンジェント

        Dim ax1 As Integer = fx2 + kijun * Math.Cos(an1 / 180 * Math.PI)
        Dim ay1 As Integer = fy2 + kijun * Math.Sin(an1 / 180 * Math.PI)
        Dim ax2 As Integer = fx2 + kijun * Math.Cos(an2 / 180 * Math.PI)
        Dim ay2 As Integer = fy2 + kijun * Math.Sin(an2 / 180 * Math.PI)
        Dim ax3 As Integer
        Dim ay3 As Integer

        ' The corner is step1 + step2 - vertex, the fourth point of the parallelogram spanned by
        ' the two 20-pixel steps; for perpendicular arms this closes a small square.
        ax3 = ax1 + ax2 - fx2
        ay3 = ay1 + ay2 - fy2

        g4.DrawLine(pen1b, ax1, ay1, ax3, ay3)
        g4.DrawLine(pen1b, ax2, ay2, ax3, ay3)

    End Sub
    ''' <summary>
    ''' Same right-angle mark and arithmetic as G4rkaku3, but drawn on g instead of g4.
    ''' </summary>
    Public Sub rkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, fy2 As Integer, fx3 As Integer, fy3 As Integer)
        Dim an1 As Integer
        Dim an2 As Integer
        Dim kijun As Integer = 20
        an1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI 'アークタンジェント
        an2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI 'アークタンジェント

        Dim ax1 As Integer = fx2 + kijun * Math.Cos(an1 / 180 * Math.PI)
        Dim ay1 As Integer = fy2 + kijun * Math.Sin(an1 / 180 * Math.PI)
        Dim ax2 As Integer = fx2 + kijun * Math.Cos(an2 / 180 * Math.PI)
        Dim ay2 As Integer = fy2 + kijun * Math.Sin(an2 / 180 * Math.PI)
        Dim ax3 As Integer
        Dim ay3 As Integer

        ax3 = ax1 + ax2 - fx2
        ay3 = ay1 + ay2 - fy2

        g.DrawLine(pen1b, ax1, ay1, ax3, ay3)
        g.DrawLine(pen1b, ax2, ay2, ax3, ay3)

    End Sub
    ''' <summary>
    ''' Same arithmetic as G4rkaku3 and also draws on g4, so both produce the same lines for the
    ''' same arguments.
    ''' </summary>
    Public Sub Grkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, fy2 As Integer, fx3 As Integer, fy3 As Integer)
        Dim an1 As Integer
        Dim an2 As Integer
        Dim kijun As Integer = 20
        an1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI 'アークタンジェント
        an2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI 'アークタンジェント

        Dim ax1 As Integer = fx2 + kijun * Math.Cos(an1 / 180 * Math.PI)
        Dim ay1 As Integer = fy2 + kijun * Math.Sin(an1 / 180 * Math.PI)
        Dim ax2 As Integer = fx2 + kijun * Math.Cos(an2 / 180 * Math.PI)
        Dim ay2 As Integer = fy2 + kijun * Math.Sin(an2 / 180 * Math.PI)
        Dim ax3 As Integer
        Dim ay3 As Integer

        ax3 = ax1 + ax2 - fx2
        ay3 = ay1 + ay2 - fy2

        g4.DrawLine(pen1b, ax1, ay1, ax3, ay3)
        g4.DrawLine(pen1b, ax2, ay2, ax3, ay3)

    End Sub

    ''' <summary>
    ''' Rotates (xx, yy, zz) by an degrees about the line parallel to z through (xx0, yy0), and z
    ''' passes through unchanged. Results go in indexes 1 to 3 of a four-element array, and index 0
    ''' stays 0. Each coordinate is rounded to an Integer. Example: center (0,0,0) and point
    ''' (10,0,5) with an = 90 give (0,10,5).
    ''' </summary>
    Public Function zturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim outx, outy, outz As Integer
        Dim outnb(3) As Integer

        outx = xx0 + ((xx - xx0) * Math.Cos(an * Math.PI / 180)) - ((yy - yy0) * Math.Sin(an * Math.PI / 180))
        outy = yy0 + ((xx - xx0) * Math.Sin(an * Math.PI / 180)) + ((yy - yy0) * Math.Cos(an * Math.PI / 180))
        outz = zz
        outnb(1) = outx
        outnb(2) = outy
        outnb(3) = outz
        Return outnb

    End Function
    ''' <summary>
    ''' Rotates in the y-z plane about the line parallel to x through (yy0, zz0), and x is copied.
    ''' Example: center at the origin and point (0,10,0) with an = 90 give (0,0,10).
    ''' </summary>
    Public Function xturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim outx, outy, outz As Integer
        Dim outnb(3) As Integer

        outy = yy0 + ((yy - yy0) * Math.Cos(an * Math.PI / 180)) - ((zz - zz0) * Math.Sin(an * Math.PI / 180))
        outz = zz0 + ((yy - yy0) * Math.Sin(an * Math.PI / 180)) + ((zz - zz0) * Math.Cos(an * Math.PI / 180))
        outx = xx
        outnb(1) = outx
        outnb(2) = outy
        outnb(3) = outz

        Return outnb

    End Function
    ''' <summary>
    ''' Rotates in the x-z plane about the line parallel to y through (xx0, zz0), and y is copied.
    ''' The signs send +x toward -z: center at the origin and point (10,0,0) with an = 90 give
    ''' (0,0,-10).
    ''' </summary>
    Public Function yturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim outx, outy, outz As Integer
        Dim outnb(3) As Integer

        outx = xx0 + ((xx - xx0) * Math.Cos(an * Math.PI / 180)) + ((zz - zz0) * Math.Sin(an * Math.PI / 180))
        outz = zz0 - ((xx - xx0) * Math.Sin(an * Math.PI / 180)) + ((zz - zz0) * Math.Cos(an * Math.PI / 180))
        outy = yy
        outnb(1) = outx
        outnb(2) = outy
        outnb(3) = outz

        Return outnb

    End Function

    ''' <summary>
    ''' Applies the rotations in a fixed order around one center: a3 about z, then a1 about x, then
    ''' a2 about y. Swapping the order changes the result because rotations do not commute. Each
    ''' stage rounds to integers before the next stage, so rounding errors can add up.
    ''' </summary>
    Public Function Turn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal a1 As Integer, ByVal a2 As Integer, ByVal a3 As Integer) As Integer()
        Dim out1(3), out2(3), out3(3) As Integer

        out1 = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        out2 = xturn(xx0, yy0, zz0, out1(1), out1(2), out1(3), a1)
        out3 = yturn(xx0, yy0, zz0, out2(1), out2(2), out2(3), a2)

        Return out3

    End Function

    ''' <summary>
    ''' Returns the foot of the perpendicular from (x3, y3) to the line through (x1, y1) and (x2,
    ''' y2). Example: line (0,0)-(10,0) and point (4,7) give a = 400 and b = 100, so the result is
    ''' (4, 0).
    ''' </summary>
    Public Function Tkten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer) As Integer()
        Dim x, y As Integer
        Dim outnb(2) As Integer

        Dim a, b As Integer
        ' Each coordinate is a / b, where b is the squared length of the given segment, so the two
        ' line points must differ. The products are Integer, and the floating quotient is rounded
        ' to the nearest whole number when stored.
        a = (y3 - y1) * (x2 - x1) * (y2 - y1) + x3 * (x2 - x1) * (x2 - x1) + x1 * (y2 - y1) * (y2 - y1)
        b = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        x = a / b

        a = (x3 - x1) * (y2 - y1) * (x2 - x1) + y3 * (y2 - y1) * (y2 - y1) + y1 * (x2 - x1) * (x2 - x1)
        b = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        y = a / b
        ' Like the rotation helpers, results use indexes 1 and 2 and leave index 0 at 0.
        outnb(1) = x
        outnb(2) = y
        Return outnb
    End Function

    Public Function Suisen(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal cx As Integer, ByVal cy As Integer) As Integer()
        Dim outnb(2) As Integer
        Dim x, y As Integer

        ' A vertical segment gets a point 100 pixels to the right of (cx, cy), and a horizontal
        ' one gets a point 100 pixels below it. The horizontal case keeps the general branch from
        ' dividing by y2 - y1 when it is zero.
        If (x1 = x2) Then
            x = cx + 100
            y = cy
        ElseIf (y1 = y2) Then
            x = cx
            y = cy + 100
        Else
            ' Returns a second point on the line through (cx, cy) perpendicular to the segment. It
            ' uses an endpoint's x that differs from cx so the two points are distinct. Example:
            ' (0,0)-(10,5) with c = (2,1) gives (0,5).
            If (x1 = cx) Then
                x = x2
                y = (x1 - x2) * (x2 - cx) / (y2 - y1) + cy
            Else
                x = x1
                y = (x1 - x2) * (x1 - cx) / (y2 - y1) + cy
            End If

        End If
        outnb(1) = x
        outnb(2) = y
        Return outnb
    End Function

    ''' <summary>
    ''' Plots y = a1 / x on pg as two spline branches, with the origin at (xx + 300, yy + 320) and
    ''' 25 pixels per unit. This matches the axes the builders draw at 300 + gx0 and 320 + gy0. For
    ''' a pixel offset d, the y pixel is origin - a1 * 25 / (d / 25). Example: a1 = 2 and d = -50
    ''' mean x = -2 and y = -1, so the point sits 25 pixels below the origin.
    ''' </summary>
    Public Sub graphwrite(ByVal xx As Integer, ByVal yy As Integer, ByVal a1 As Single)

        Dim gx0, gy0 As Integer

        gx0 = xx + 300

        gy0 = yy + 320
        ' The sample offsets get denser toward zero, where the curve bends fastest. Point takes
        ' Integers, so half-pixel offsets such as -32.5 are rounded.
        Dim pt1 As Point = New Point(-275 + gx0, (gy0 - a1 * 25 / (-275 / 25)))
        Dim pt2 As Point = New Point(-250 + gx0, (gy0 - a1 * 25 / (-250 / 25)))
        Dim pt3 As Point = New Point(-225 + gx0, (gy0 - a1 * 25 / (-225 / 25)))
        Dim pt4 As Point = New Point(-200 + gx0, (gy0 - a1 * 25 / (-200 / 25)))
        Dim pt5 As Point = New Point(-175 + gx0, (gy0 - a1 * 25 / (-175 / 25)))
        Dim pt6 As Point = New Point(-150 + gx0, (gy0 - a1 * 25 / (-150 / 25)))
        Dim pt7 As Point = New Point(-125 + gx0, (gy0 - a1 * 25 / (-125 / 25)))
        Dim pt8 As Point = New Point(-100 + gx0, (gy0 - a1 * 25 / (-100 / 25)))
        Dim pt9 As Point = New Point(-75 + gx0, (gy0 - a1 * 25 / (-75 / 25)))
        Dim pt10 As Point = New Point(-50 + gx0, (gy0 - a1 * 25 / (-50 / 25)))
        Dim pt11 As Point = New Point(-40 + gx0, (gy0 - a1 * 25 / (-40 / 25)))
        Dim pt12 As Point = New Point(-32.5 + gx0, (gy0 - a1 * 25 / (-32.5 / 25)))
        Dim pt13 As Point = New Point(-25 + gx0, (gy0 - a1 * 25 / (-25 / 25)))
        Dim pt14 As Point = New Point(-20 + gx0, (gy0 - a1 * 25 / (-20 / 25)))
        Dim pt15 As Point = New Point(-15 + gx0, (gy0 - a1 * 25 / (-15 / 25)))
        Dim pt16 As Point = New Point(-10 + gx0, (gy0 - a1 * 25 / (-10 / 25)))
        Dim pt17 As Point = New Point(-5 + gx0, (gy0 - a1 * 25 / (-5 / 25)))
        Dim pt18 As Point = New Point(-2.5 + gx0, (gy0 - a1 * 25 / (-2.5 / 25)))
        Dim points As Point() = {pt1, pt2, pt3, pt4, pt5, pt6, pt7, pt8, pt9, pt10,
                                 pt11, pt12, pt13, pt14, pt15, pt16, pt17, pt18}
        Dim pn As Pen = New Pen(Brushes.Black, 2.0F)
        pg.DrawCurve(pn, points, 0.5F)
        ' The right branch reuses pt1 to pt18 and adds four more points, sampling from 275 down to
        ' 2.5 pixels.
        pt1 = New Point(275 + gx0, (gy0 - a1 * 25 / (275 / 25)))
        pt2 = New Point(250 + gx0, (gy0 - a1 * 25 / (250 / 25)))
        pt3 = New Point(225 + gx0, (gy0 - a1 * 25 / (225 / 25)))
        pt4 = New Point(200 + gx0, (gy0 - a1 * 25 / (200 / 25)))
        pt5 = New Point(175 + gx0, (gy0 - a1 * 25 / (175 / 25)))
        pt6 = New Point(150 + gx0, (gy0 - a1 * 25 / (150 / 25)))
        pt7 = New Point(125 + gx0, (gy0 - a1 * 25 / (125 / 25)))
        pt8 = New Point(100 + gx0, (gy0 - a1 * 25 / (100 / 25)))
        pt9 = New Point(90 + gx0, (gy0 - a1 * 25 / (90 / 25)))
        pt10 = New Point(82.5 + gx0, (gy0 - a1 * 25 / (82.5 / 25)))
        pt11 = New Point(75 + gx0, (gy0 - a1 * 25 / (75 / 25)))
        pt12 = New Point(65 + gx0, (gy0 - a1 * 25 / (65 / 25)))
        pt13 = New Point(57.5 + gx0, (gy0 - a1 * 25 / (57.5 / 25)))
        pt14 = New Point(50 + gx0, (gy0 - a1 * 25 / (50 / 25)))
        pt15 = New Point(40 + gx0, (gy0 - a1 * 25 / (40 / 25)))
        pt16 = New Point(32.5 + gx0, (gy0 - a1 * 25 / (32.5 / 25)))
        pt17 = New Point(25 + gx0, (gy0 - a1 * 25 / (25 / 25)))
        pt18 = New Point(20 + gx0, (gy0 - a1 * 25 / (20 / 25)))
        Dim pt19 As Point = New Point(15 + gx0, (gy0 - a1 * 25 / (15 / 25)))
        Dim pt20 As Point = New Point(10 + gx0, (gy0 - a1 * 25 / (10 / 25)))
        Dim pt21 As Point = New Point(5 + gx0, (gy0 - a1 * 25 / (5 / 25)))
        Dim pt22 As Point = New Point(2.5 + gx0, (gy0 - a1 * 25 / (2.5 / 25)))
        Dim points2 As Point() = {pt1, pt2, pt3, pt4, pt5, pt6, pt7, pt8, pt9, pt10,
                                  pt11, pt12, pt13, pt14, pt15, pt16, pt17, pt18, pt19, pt20, pt21, pt22}
        pg.DrawCurve(pn, points2, 0.9F)
        pn.Dispose()
        ' Near the y axis the samples land far outside the grid; at d = 2.5 the point is a1 * 250
        ' pixels from the origin. These three white rectangles cover everything right of, above
        ' and below the grid lines drawn by the builders.
        pg.FillRectangle(Brushes.White, 550 + xx + 3, 0, 600, 600)
        pg.FillRectangle(Brushes.White, 0, 0, 600, 70 + yy)
        pg.FillRectangle(Brushes.White, 0, 570 + yy + 3, 600, 600)
    End Sub
    ''' <summary>
    ''' Each button handler only forwards to its question builder.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub
    ''' <summary>
    ''' Builds question 1 and sets monnum to 1. It stores the reduced pair in monkotas(25) and the
    ''' formula in monkotas(1), then copies the plotted pg image onto gc1.
    ''' </summary>
    Sub mon1()
        Dim gx0, gy0 As Integer
        Dim gyou3(6) As Integer
        Dim dnen1 As Integer
        Dim ax1, ay1 As Integer
        Dim gyousuu As Integer
        Dim num1 As Integer
        Dim kuho1 As String
        Dim moka As String
        Dim a3, a2 As Integer
        Dim cat As Integer
        Dim ss As Integer
        Dim ay11 As Integer
        monnum = 1
        gx0 = 25
        gy0 = 28

        Dim pen4 As New Pen(Color.Black, 1)
        pen4.DashStyle = Drawing2D.DashStyle.Dot

        g3.FillRectangle(Brushes.White, 0, 0, Me.PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' Each loop draws 21 dotted lines in both directions, 25 pixels apart, to make a 500-pixel
        ' square. The axes cross 250 pixels in, so the grid spans -10 to 10 units each way.
        For gyousuu = 0 To 20
            '横線
            g2.DrawLine(pen4, 50 + gx0, 70 + gyousuu * 25 + gy0, 550 + gx0, 70 + gyousuu * 25 + gy0)
            'y線
            g2.DrawLine(pen4, 50 + gx0 + gyousuu * 25, 70 + gy0, 50 + gyousuu * 25 + gx0, 570 + gy0)
        Next
        'x軸
        g2.DrawLine(pen3b, 50 + gx0, 320 + gy0, 550 + gx0, 320 + gy0) 'x軸
        'y軸
        g2.DrawLine(pen3b, 50 + gx0 + 250, 70 + gy0, 300 + gx0, 570 + gy0) 'y軸
        ' The "5" and "-5" labels sit about 125 pixels, or 5 units, from the origin at (300 + gx0,
        ' 320 + gy0).
        g2.DrawString("5", fntg, Brushes.Black, 280 + gx0, 183 + gy0) 'y軸
        g2.DrawString("-5", fntg, Brushes.Black, 270 + gx0, 433 + gy0) 'y軸
        g2.DrawString("5", fntg, Brushes.Black, 415 + gx0, 324 + gy0) 'x軸
        g2.DrawString("-5", fntg, Brushes.Black, 161 + gx0, 324 + gy0) 'x軸
        g2.DrawString("O", fntg, Brushes.Black, 280 + gx0, 324 + gy0)
        g2.DrawString("x", fntge, Brushes.Black, 553 + gx0, 306 + gy0) 'x軸
        g2.DrawString("y", fntge, Brushes.Black, 293 + gx0, 45 + gy0) 'y軸
        g.DrawImage(img2, -20, -20, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        dnen1 = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - dnen1)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - dnen1)
        dnen1 = 6
        ' ss is 1 or 2 because the upper bound of Random.Next is exclusive. The x entries are -4
        ' to 4, or -8 to 8 in steps of 2, placed 60 pixels apart.
        ss = rnd.Next(1, 3)
        For num1 = 0 To 8
            'x軸数字
            If num1 <= 3 Then
                g4.DrawString(((num1 - 4) * ss).ToString, fnt, Brushes.Black, 65 + 60 * num1, dnen1)
            Else
                ' Entries from 0 upward have no minus sign and are shifted 8 pixels right of the
                ' negative ones.
                g4.DrawString(((num1 - 4) * ss).ToString, fnt, Brushes.Black, 65 + 60 * num1 + 8, dnen1)
            End If

        Next
        '数字セット
        ax1 = rnd.Next(1, 82)
        ' This Select covers every result of rnd.Next(0, 20), so ax1 ends as one of these 20
        ' values, each with chance 1/20.
        Select Case rnd.Next(0, 20)
            Case 0
                ax1 = 1
            Case 1
                ax1 = 2
            Case 2
                ax1 = 3
            Case 3
                ax1 = 4
            Case 4
                ax1 = 5
            Case 5
                ax1 = 6
            Case 6
                ax1 = 8
            Case 7
                ax1 = 9
            Case 8
                ax1 = 10
            Case 9
                ax1 = 12
            Case 10
                ax1 = 15
            Case 11
                ax1 = 16
            Case 12
                ax1 = 18
            Case 13
                ax1 = 20
            Case 14
                ax1 = 21
            Case 15
                ax1 = 24
            Case 16
                ax1 = 25
            Case 17
                ax1 = 27
            Case 18
                ax1 = 30
            Case 19
                ax1 = 32
        End Select
        ay1 = rnd.Next(1, 4)


        ' rnd.Next(0, 11) returns 0 to 10. Nine of those eleven results give ay1 = 1, one gives 2
        ' and one gives 3, so most constants are whole numbers.
        Select Case rnd.Next(0, 3 + 3 + 3 + 2)
            Case 0 To 8
                ay1 = 1
            Case 9
                ay1 = 2
            Case 10
                ay1 = 3
        End Select
        ' Half the draws make the numerator negative, which puts the curve in the second and
        ' fourth quadrants.
        If rnd.Next(0, 2) >= 1 Then ax1 = -1 * ax1 Else ax1 = ax1
        ay11 = 1
        ' The loop keeps the largest cat that divides both numbers, their greatest common divisor.
        ' Mod keeps the dividend's sign, but the zero test still holds for negatives. Example: -6
        ' and 3 give ay11 = 3, so the pair becomes -2 and 1.
        For cat = 1 To 32
            If ax1 Mod cat = 0 And ay1 Mod cat = 0 Then
                ay11 = cat
            End If
        Next
        ax1 = ax1 / ay11
        ay1 = ay1 / ay11

        ' The reduced pair is stored as text so mon2 can compare against it and reject the same
        ' constant.
        monkotas(25) = ax1.ToString + "," + ay1.ToString

        a2 = ax1
        a3 = ay1

        ay11 = 1
        For cat = 1 To 100
            If a2 Mod cat = 0 And a3 Mod cat = 0 Then
                ay11 = cat
            End If
        Next
        a2 = a2 / ay11
        a3 = a3 / ay11
        If a2 >= 0 Then
            kuho1 = ""
        Else
            kuho1 = "-"
        End If
        ' The formula puts the sign before # marks that enclose the absolute numerator: -2 and 3
        ' give y=-#2/3x#. A denominator of 1 uses the short form instead, so 5 and 1 give y=#5/x#.
        monkotas(1) = "y=" + kuho1 + "#" + Math.Abs(a2).ToString + "/" + a3.ToString + "x#"
        If a3 = 1 Then
            monkotas(1) = "y=" + kuho1 + "#" + Math.Abs(a2).ToString + "/x#"
        End If
        ' These offsets move the pg grid's origin to (255, 285). graphwrite adds 300 and 320 to
        ' the same offsets, so the curve lines up with the axes.
        gx0 = -45
        gy0 = -35
        '目盛り
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For gyousuu = 0 To 20
            '横線
            pg.DrawLine(pen4, 50 + gx0, 70 + gyousuu * 25 + gy0, 550 + gx0, 70 + gyousuu * 25 + gy0)
            'y線
            pg.DrawLine(pen4, 50 + gx0 + gyousuu * 25, 70 + gy0, 50 + gyousuu * 25 + gx0, 570 + gy0)
        Next
        'x軸
        pg.DrawLine(pen3b, 50 + gx0, 320 + gy0, 550 + gx0, 320 + gy0) 'x軸
        'y軸
        pg.DrawLine(pen3b, 50 + gx0 + 250, 70 + gy0, 300 + gx0, 570 + gy0) 'y軸
        pg.DrawString("5", fntg, Brushes.Black, 280 + gx0, 183 + gy0) 'y軸
        pg.DrawString("-5", fntg, Brushes.Black, 270 + gx0, 433 + gy0) 'y軸
        pg.DrawString("5", fntg, Brushes.Black, 415 + gx0, 324 + gy0) 'x軸
        pg.DrawString("-5", fntg, Brushes.Black, 161 + gx0, 324 + gy0) 'x軸
        pg.DrawString("O", fntg, Brushes.Black, 280 + gx0, 324 + gy0)

        ' ax1 / ay1 uses floating division, so a constant such as -2/3 reaches graphwrite as about
        ' -0.667 instead of being truncated.
        graphwrite(gx0, gy0, ax1 / ay1)
        ' The axis letters are drawn after graphwrite because its white margin fill covers their
        ' positions and would erase them.
        pg.DrawString("x", fntge, Brushes.Black, 553 + gx0, 306 + gy0) 'x軸
        pg.DrawString("y", fntge, Brushes.Black, 293 + gx0, 45 + gy0) 'y軸

        '目盛り
        gc1.DrawImage(pic, 0, 0, 600, 600)
        pen4.Dispose()
        '式
        PictureBox1.Image = img
        ' The question text wraps monkotas(1) in Japanese that reads "Draw the graph of the
        ' function".
        moka = "　関数" + monkotas(1) + "のグラフを書きなさい。"
        gyou2(0, 0, "１．", 5)
        gyou2(20, 0, moka, 20)
        Exit Sub

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub
    ''' <summary>
    ''' Builds question 2 in the same steps as mon1, using monnum = 2, monkotas(26) and monkotas(2),
    ''' and gc2 as the final target. Unlike mon1, it retries the constant until it differs from the
    ''' one mon1 stored.
    ''' </summary>
    Sub mon2()
        Dim gx0, gy0 As Integer
        Dim gyou3(6) As Integer
        Dim dnen1 As Integer
        Dim ax2, ay2 As Integer
        Dim gyousuu As Integer
        Dim num1 As Integer
        Dim kuho2 As String
        Dim moka As String '問題文文字列セット
        Dim a3, a2 As Integer
        Dim cat As Integer
        Dim ss As Integer
        Dim ay22 As Integer
        monnum = 2
        gx0 = 25
        gy0 = 28

        Dim pen4 As New Pen(Color.Black, 1)
        pen4.DashStyle = Drawing2D.DashStyle.Dot

        g3.FillRectangle(Brushes.White, 0, 0, Me.PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For gyousuu = 0 To 20
            '横線
            g2.DrawLine(pen4, 50 + gx0, 70 + gyousuu * 25 + gy0, 550 + gx0, 70 + gyousuu * 25 + gy0)
            'y線
            g2.DrawLine(pen4, 50 + gx0 + gyousuu * 25, 70 + gy0, 50 + gyousuu * 25 + gx0, 570 + gy0)
        Next
        'x軸
        g2.DrawLine(pen3b, 50 + gx0, 320 + gy0, 550 + gx0, 320 + gy0) 'x軸
        'y軸
        g2.DrawLine(pen3b, 50 + gx0 + 250, 70 + gy0, 300 + gx0, 570 + gy0) 'y軸
        g2.DrawString("5", fntg, Brushes.Black, 280 + gx0, 183 + gy0) 'y軸
        g2.DrawString("-5", fntg, Brushes.Black, 270 + gx0, 433 + gy0) 'y軸
        g2.DrawString("5", fntg, Brushes.Black, 415 + gx0, 324 + gy0) 'x軸
        g2.DrawString("-5", fntg, Brushes.Black, 161 + gx0, 324 + gy0) 'x軸
        g2.DrawString("O", fntg, Brushes.Black, 280 + gx0, 324 + gy0)
        g2.DrawString("x", fntge, Brushes.Black, 553 + gx0, 306 + gy0) 'x軸
        g2.DrawString("y", fntge, Brushes.Black, 293 + gx0, 45 + gy0) 'y軸
        g.DrawImage(img2, -20, -20, 600, 600)
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 585, 1)
        g4.DrawLine(pen2b, 25, 40, 585, 40)
        g4.DrawLine(pen2b, 25, 100, 585, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 100)
        dnen1 = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - dnen1)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - dnen1)
        dnen1 = 6
        ss = rnd.Next(1, 3)
        For num1 = 0 To 8
            'x軸数字
            If num1 <= 3 Then
                g4.DrawString(((num1 - 4) * ss).ToString, fnt, Brushes.Black, 65 + 60 * num1, dnen1)
            Else
                g4.DrawString(((num1 - 4) * ss).ToString, fnt, Brushes.Black, 65 + 60 * num1 + 8, dnen1)
            End If

        Next
        '数字セット
zhikai2:
        ' Each retry from this label redraws the numerator, the denominator and the sign.
        ax2 = rnd.Next(1, 82)
        Select Case rnd.Next(0, 20)
            Case 0
                ax2 = 1
            Case 1
                ax2 = 2
            Case 2
                ax2 = 3
            Case 3
                ax2 = 4
            Case 4
                ax2 = 5
            Case 5
                ax2 = 6
            Case 6
                ax2 = 8
            Case 7
                ax2 = 9
            Case 8
                ax2 = 10
            Case 9
                ax2 = 12
            Case 10
                ax2 = 15
            Case 11
                ax2 = 16
            Case 12
                ax2 = 18
            Case 13
                ax2 = 20
            Case 14
                ax2 = 21
            Case 15
                ax2 = 24
            Case 16
                ax2 = 25
            Case 17
                ax2 = 27
            Case 18
                ax2 = 30
            Case 19
                ax2 = 32
        End Select
        ay2 = rnd.Next(1, 4)
        Select Case rnd.Next(0, 3 + 3 + 3 + 2)
            Case 0 To 8
                ay2 = 1
            Case 9
                ay2 = 2
            Case 10
                ay2 = 3
        End Select
        If rnd.Next(0, 2) >= 1 Then ax2 = -1 * ax2 Else ax2 = ax2
        ay22 = 1
        For cat = 1 To 32
            If ax2 Mod cat = 0 And ay2 Mod cat = 0 Then
                ay22 = cat
            End If
        Next
        ax2 = ax2 / ay22
        ay2 = ay2 / ay22
        monkotas(26) = ax2.ToString + "," + ay2.ToString
        ' The comparison uses the reduced "a,b" text. Draws that reduce to the same fraction count
        ' as a repeat, so question 2's constant differs from the one held in monkotas(25).
        If monkotas(25) = monkotas(26) Then GoTo zhikai2
        a2 = ax2
        a3 = ay2

        ay22 = 1
        For cat = 1 To 100
            If a2 Mod cat = 0 And a3 Mod cat = 0 Then
                ay22 = cat
            End If
        Next
        a2 = a2 / ay22
        a3 = a3 / ay22
        If a2 >= 0 Then
            kuho2 = ""
        Else
            kuho2 = "-"
        End If
        monkotas(2) = "y=" + kuho2 + "#" + Math.Abs(a2).ToString + "/" + a3.ToString + "x#"
        If a3 = 1 Then
            monkotas(2) = "y=" + kuho2 + "#" + Math.Abs(a2).ToString + "/x#"
        End If
        gx0 = -45
        gy0 = -35
        '目盛り
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For gyousuu = 0 To 20
            '横線
            pg.DrawLine(pen4, 50 + gx0, 70 + gyousuu * 25 + gy0, 550 + gx0, 70 + gyousuu * 25 + gy0)
            'y線
            pg.DrawLine(pen4, 50 + gx0 + gyousuu * 25, 70 + gy0, 50 + gyousuu * 25 + gx0, 570 + gy0)
        Next
        'x軸
        pg.DrawLine(pen3b, 50 + gx0, 320 + gy0, 550 + gx0, 320 + gy0) 'x軸
        'y軸
        pg.DrawLine(pen3b, 50 + gx0 + 250, 70 + gy0, 300 + gx0, 570 + gy0) 'y軸
        pg.DrawString("5", fntg, Brushes.Black, 280 + gx0, 183 + gy0) 'y軸
        pg.DrawString("-5", fntg, Brushes.Black, 270 + gx0, 433 + gy0) 'y軸
        pg.DrawString("5", fntg, Brushes.Black, 415 + gx0, 324 + gy0) 'x軸
        pg.DrawString("-5", fntg, Brushes.Black, 161 + gx0, 324 + gy0) 'x軸
        pg.DrawString("O", fntg, Brushes.Black, 280 + gx0, 324 + gy0)

        ' Same floating division as in mon1, so 5 and 2 plot y = 2.5/x.
        graphwrite(gx0, gy0, ax2 / ay2)
        pg.DrawString("x", fntge, Brushes.Black, 553 + gx0, 306 + gy0) 'x軸
        pg.DrawString("y", fntge, Brushes.Black, 293 + gx0, 45 + gy0) 'y軸

        '目盛り
        gc2.DrawImage(pic, 0, 0, 600, 600)
        pen4.Dispose()
        '式
        PictureBox1.Image = img
        moka = "　関数" + monkotas(2) + "のグラフを書きなさい。"
        gyou2(0, 0, "２．", 5)
        gyou2(20, 0, moka, 20)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Button3 passes control to mon3 the same way.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub
End Class
