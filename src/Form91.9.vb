' Builds two randomly varied math problems with their figures and model answers, and holds
' geometry helpers for drawing and rotating points. Each button handler calls a mon routine that
' sets monnum, wipes g3, g and g2, draws axes and a graph on g2, picks numbers from fixed tables,
' writes answer strings into monkotas and passes the question text to gyou2. After the figure is
' done, img2 is drawn onto g at (750, 0) and PictureBox1 is given img. The rotation helpers return
' 1-based Integer arrays, so Turn can chain zturn, xturn and yturn. The rkaku3 variants draw
' right-angle marks.
Imports System.Drawing.Drawing2D


Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a 20-pixel right-angle mark at the vertex (fx2, fy2), between the rays toward (fx1,
    ''' fy1) and (fx3, fy3), on g4 with pen1b. It steps 20 pixels along each ray, then adds both
    ''' steps to the vertex to get the mark's far corner. Example: vertex (0, 0) with rays to (100,
    ''' 0) and (0, 100) gives angles 0 and 90, side points (20, 0) and (0, 20), and corner (20, 20).
    ''' </summary>
    Public Sub G4rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim as1 As Integer, as2 As Integer
        Dim length As Integer = 20
        ' The angles are held as Integer, so each ray direction is rounded to a whole degree
        ' before its cosine and sine are taken.
        as1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        as2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        Dim fz1x As Integer = fx2 + length * Math.Cos(as1 / 180 * Math.PI)
        Dim fz1y As Integer = fy2 + length * Math.Sin(as1 / 180 * Math.PI)
        Dim fz3x As Integer = fx2 + length * Math.Cos(as2 / 180 * Math.PI)
        Dim fz3y As Integer = fy2 + length * Math.Sin(as2 / 180 * Math.PI)
        Dim fzx As Integer
        Dim fzy As Integer
        ' Vertex + (fz1 - vertex) + (fz3 - vertex) is the fourth corner of the parallelogram on
        ' the two side points, which is a square when the rays are perpendicular.
        fzx = fz1x + fz3x - fx2
        fzy = fz1y + fz3y - fy2
        g4.DrawLine(pen1b, fz1x, fz1y, fzx, fzy)
        g4.DrawLine(pen1b, fz3x, fz3y, fzx, fzy)
    End Sub
    ''' <summary>
    ''' Same construction as G4rkaku3, but drawn on g instead of g4.
    ''' </summary>
    Public Sub rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim as1 As Integer, as2 As Integer
        Dim length As Integer = 20
        as1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        as2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        Dim fz1x As Integer = fx2 + length * Math.Cos(as1 / 180 * Math.PI)
        Dim fz1y As Integer = fy2 + length * Math.Sin(as1 / 180 * Math.PI)
        Dim fz3x As Integer = fx2 + length * Math.Cos(as2 / 180 * Math.PI)
        Dim fz3y As Integer = fy2 + length * Math.Sin(as2 / 180 * Math.PI)
        Dim fzx As Integer
        Dim fzy As Integer
        fzx = fz1x + fz3x - fx2
        fzy = fz1y + fz3y - fy2
        g.DrawLine(pen1b, fz1x, fz1y, fzx, fzy)
        g.DrawLine(pen1b, fz3x, fz3y, fzx, fzy)
    End Sub
    ''' <summary>
    ''' Same steps and same target as G4rkaku3: both draw on g4 with pen1b.
    ''' </summary>
    Public Sub Grkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim as1 As Integer, as2 As Integer
        Dim length As Integer = 20
        as1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        as2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        Dim fz1x As Integer = fx2 + length * Math.Cos(as1 / 180 * Math.PI)
        Dim fz1y As Integer = fy2 + length * Math.Sin(as1 / 180 * Math.PI)
        Dim fz3x As Integer = fx2 + length * Math.Cos(as2 / 180 * Math.PI)
        Dim fz3y As Integer = fy2 + length * Math.Sin(as2 / 180 * Math.PI)
        Dim fzx As Integer
        Dim fzy As Integer
        fzx = fz1x + fz3x - fx2
        fzy = fz1y + fz3y - fy2
        g4.DrawLine(pen1b, fz1x, fz1y, fzx, fzy)
        g4.DrawLine(pen1b, fz3x, fz3y, fzx, fzy)
    End Sub

    ''' <summary>
    ''' Rotates (xx, yy, zz) by an degrees about the axis parallel to z through (xx0, yy0); z is
    ''' kept and zz0 is unused. Results are in indexes 1 to 3, index 0 stays 0, and each value is
    ''' rounded to Integer. Example: (1, 0, 5) turned about the origin by 90 gives (0, 1, 5).
    ''' </summary>
    Public Function zturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim nx As Integer
        Dim ny As Integer
        Dim nz As Integer
        Dim re(3) As Integer
        nx = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        ny = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        nz = zz
        re(1) = nx
        re(2) = ny
        re(3) = nz
        Return re
    End Function
    ''' <summary>
    ''' Rotates about the axis parallel to x through (yy0, zz0), changing only y and z; xx0 is
    ''' unused. Example: (0, 1, 0) turned about the origin by 90 gives (0, 0, 1).
    ''' </summary>
    Public Function xturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim nx As Integer
        Dim ny As Integer
        Dim nz As Integer
        Dim re(3) As Integer
        ny = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        nz = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        nx = xx
        re(1) = nx
        re(2) = ny
        re(3) = nz
        Return re
    End Function
    ''' <summary>
    ''' Rotates about the axis parallel to y through (xx0, zz0). The sine signs are placed opposite
    ''' to zturn's pattern, so (1, 0, 0) turned about the origin by 90 goes to (0, 0, -1).
    ''' </summary>
    Public Function yturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim nx As Integer
        Dim ny As Integer
        Dim nz As Integer
        Dim re(3) As Integer
        nx = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        nz = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        ny = yy
        re(1) = nx
        re(2) = ny
        re(3) = nz
        Return re
    End Function
    ''' <summary>
    ''' Applies the z rotation by a3 first, then the x rotation by a1 to that result, then the y
    ''' rotation by a2. The order matters because rotations about different axes do not commute.
    ''' Each stage rounds to Integer and reads indexes 1 to 3 of the stage before.
    ''' </summary>
    Public Function Turn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal a1 As Integer, ByVal a2 As Integer, ByVal a3 As Integer) As Integer()
        Dim nnn(3) As Integer
        Dim aa1(3) As Integer
        Dim aa2(3) As Integer
        aa1 = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        aa2 = xturn(xx0, yy0, zz0, aa1(1), aa1(2), aa1(3), a1)
        nnn = yturn(xx0, yy0, zz0, aa2(1), aa2(2), aa2(3), a2)

        Return nnn
    End Function

    ''' <summary>
    ''' Returns the foot of the perpendicular from (x3, y3) to the line through (x1, y1) and (x2,
    ''' y2), in indexes 1 and 2. Example: line (0, 0)–(4, 4) and point (4, 0) give 64 / 32 = 2 for
    ''' both, so the foot is (2, 2).
    ''' </summary>
    Public Function Tkten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer) As Integer()
        Dim re(2) As Integer
        Dim nx As Integer
        Dim ny As Integer
        ' This is the foot's x times the squared length ss2. The products are Integer math and
        ' throw OverflowException beyond Integer.MaxValue. ss2 is 0 when both line points
        ' coincide, and converting the resulting division to Integer then throws.
        Dim ss As Integer = (y3 - y1) * (x2 - x1) * (y2 - y1) + x3 * (x2 - x1) * (x2 - x1) + x1 * (y2 - y1) * (y2 - y1)
        Dim ss2 As Integer = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        ' The / operator gives a Double here, which is rounded to the nearest integer when stored
        ' in nx.
        nx = ss / ss2
        ss = (x3 - x1) * (y2 - y1) * (x2 - x1) + y3 * (y2 - y1) * (y2 - y1) + y1 * (x2 - x1) * (x2 - x1)
        ss2 = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        ny = ss / ss2
        re(1) = nx
        re(2) = ny
        Return re
    End Function
    ''' <summary>
    ''' Returns a second point on the line through (cx, cy) at right angles to the segment, with
    ''' slope (x1 - x2)/(y2 - y1). Its x is x1, or x2 when x1 equals cx, so its x never equals cx.
    ''' Example: segment (0, 0)–(2, 2) and c = (1, 1) give (0, 2).
    ''' </summary>
    Public Function Suisen(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal cx As Integer, ByVal cy As Integer) As Integer()
        Dim re(2) As Integer
        Dim nx As Integer
        Dim ny As Integer

        ' A vertical segment has a horizontal perpendicular, so the point is simply 100 to the
        ' right of c; a horizontal segment gets a point 100 further in y. These branches also keep
        ' y2 - y1 from being 0 in the divisions below.
        If x1 = x2 Then
            nx = cx + 100
            ny = cy
        ElseIf y1 = y2 Then
            nx = cx
            ny = cy + 100
        Else
            ' The y offset is the slope times the x distance from cx, rounded to Integer.
            If x1 = cx Then
                nx = x2
                ny = (x1 - x2) * (x2 - cx) / (y2 - y1) + cy
            Else
                nx = x1
                ny = (x1 - x2) * (x1 - cx) / (y2 - y1) + cy

            End If
        End If


        re(1) = nx
        re(2) = ny
        Return re
    End Function

    ''' <summary>
    ''' Plots y = a1 / x on g2 as a smooth curve, at 50 pixels per unit with the origin at (50 + xx,
    ''' 570 + yy). It then paints white to the right of, above and below the plot area, trimming the
    ''' parts of the curve that run off it. Example: a1 = 10 and x = 2 put the point 100 pixels
    ''' right of the origin and 250 above it.
    ''' </summary>
    Public Sub graphwrite(ByVal xx As Integer, ByVal yy As Integer, ByVal a1 As Single)
        Dim sx As Integer = 50 + xx 'x座標原点
        Dim sy As Integer = 570 + yy 'y座標原点
        Dim gs As Integer = 50 'グラフ間隔

        Dim gapen4 As New Pen(Brushes.Black, 2)
        ' The sample x values run from 11 down to 0.1 and lie closer together near 0, where the
        ' curve climbs fastest. Each coordinate is rounded to a whole pixel when the Point is
        ' built.
        Dim gp1 As New Point(11 * gs + sx, sy - a1 * gs / 11)
        Dim gp2 As New Point(10 * gs + sx, sy - a1 * gs / 10)
        Dim gp3 As New Point(9 * gs + sx, sy - a1 * gs / 9)
        Dim gp4 As New Point(8 * gs + sx, sy - a1 * gs / 8)
        Dim gp5 As New Point(7 * gs + sx, sy - a1 * gs / 7)
        Dim gp6 As New Point(6 * gs + sx, sy - a1 * gs / 6)
        Dim gp7 As New Point(5 * gs + sx, sy - a1 * gs / 5)
        Dim gp8 As New Point(4 * gs + sx, sy - a1 * gs / 4)
        Dim gp9 As New Point(3.6 * gs + sx, sy - a1 * gs / 3.6)
        Dim gp10 As New Point(3.3 * gs + sx, sy - a1 * gs / 3.3)
        Dim gp11 As New Point(3 * gs + sx, sy - a1 * gs / 3)
        Dim gp12 As New Point(2.6 * gs + sx, sy - a1 * gs / 2.6)
        Dim gp13 As New Point(2.3 * gs + sx, sy - a1 * gs / 2.3)
        Dim gp14 As New Point(2 * gs + sx, sy - a1 * gs / 2)
        Dim gp15 As New Point(1.6 * gs + sx, sy - a1 * gs / 1.6)
        Dim gp16 As New Point(1.3 * gs + sx, sy - a1 * gs / 1.3)
        Dim gp17 As New Point(1 * gs + sx, sy - a1 * gs / 1)
        Dim gp18 As New Point(0.8 * gs + sx, sy - a1 * gs / 0.8)
        Dim gp19 As New Point(0.6 * gs + sx, sy - a1 * gs / 0.6)
        Dim gp20 As New Point(0.4 * gs + sx, sy - a1 * gs / 0.4)
        Dim gp21 As New Point(0.2 * gs + sx, sy - a1 * gs / 0.2)
        Dim gp22 As New Point(0.1 * gs + sx, sy - a1 * gs / 0.1)

        Dim ppp() As Point = {gp1, gp2, gp3, gp4, gp5, gp6, gp7, gp8, gp9, gp10, gp11, gp12, gp13, gp14, gp15, gp16, gp17, gp18, gp19, gp20, gp21, gp22}
        ' Tension 0.9 bends the path smoothly between samples. With a1 = 10, the point at x = 0.1
        ' is 5000 pixels above the origin, which the fills below cover.
        g2.DrawCurve(gapen4, ppp, 0.9)
        gapen4.Dispose()
        ' These fills must come after the curve. They cover x past the right end of the x axis
        ' plus 3, y above the top of the y axis, and y from 3 below the x axis.
        g2.FillRectangle(Brushes.White, 550 + xx + 3, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 70 + yy)
        g2.FillRectangle(Brushes.White, 0, 570 + yy + 3, 600, 600)


    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub
    ''' <summary>
    ''' Draws the figure for problem 1 and stores the area of triangle ABC in monkotas(1). The
    ''' figure is the curve y = 10 / x with A at (2, 5), B at (0, 2.5) and C on the x axis at 2a or
    ''' 3a. Its pixel positions are fixed; only the C label, C's position and the worded numbers
    ''' change with the random draws.
    ''' </summary>
    Public Sub mon1()
        Dim a(3) As Integer
        Dim b(2) As Integer
        monnum = 1
        Dim startx As Integer = 25
        Dim starty As Integer = 5
        Dim makitori$
        Dim ans1, ans11, ans2, ans3 As Integer
        Dim ans$
        Dim gpendash As New Pen(Color.Black, 1)
        gpendash.DashStyle = Drawing.Drawing2D.DashStyle.Dot

        ' Clears PictureBox3's canvas and both drawing surfaces, so nothing from the previous
        ' problem remains.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 1300, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        g2.DrawLine(pen3b, 50 + startx, 570 + starty, 550 + startx, 570 + starty) 'x軸
        g2.DrawLine(pen3b, 50 + startx + 0, 70 + starty, 50 + startx, 570 + starty) 'y軸

        graphwrite(startx, starty, 10)

        If rnd.Next(0, 1 + 1) > 5 Then
            For i = 0 To 20 Step 2
                g2.DrawLine(gpendash, 50 + startx, 70 + i * 25 + starty, 550 + startx, 70 + i * 25 + starty)
                g2.DrawLine(gpendash, 50 + startx + i * 25, 70 + starty, 50 + i * 25 + startx, 570 + starty)
            Next
            For i = 1 To 9
                g2.DrawString((10 - i).ToString, fntg, Brushes.Black, 30 + startx, 60 + starty + 50 * i)
            Next
            g2.DrawString("10", fntg, Brushes.Black, 15 + startx, 60 + starty)
            For i = 1 To 9
                g2.DrawString(i.ToString, fntg, Brushes.Black, 40 + startx + 50 * i, 575 + starty)
            Next
            g2.DrawString("10", fntg, Brushes.Black, 30 + startx + 500, 575 + starty)

        End If


        g2.DrawString("O", fntg, Brushes.Black, 30 + startx, 575 + starty)
        g2.DrawString("x", fntge, Brushes.Black, 553 + startx, 556 + starty)
        g2.DrawString("y", fntge, Brushes.Black, 40 + startx, 45 + starty)

        ' These are dotted guides from A to both axes. At 50 pixels per unit, A sits 100 pixels
        ' right and 250 up, which is (2, 5) on y = 10 / x.
        g2.DrawLine(gpendash, 50 + startx + 0, 320 + starty, 50 + startx + 100, 320 + starty)
        g2.DrawLine(gpendash, 50 + startx + 100, 320 + starty, 50 + startx + 100, 570 + starty) '点A
        gpendash.Dispose()

        g2.DrawString("A", fnt, Brushes.Black, 50 + startx + 100 + 10, 320 + starty - 15)
        ' B is placed 125 pixels up, half of A's height, matching the b with 1 over 2 written
        ' beside it.
        g2.DrawString("B", fnt, Brushes.Black, 50 + startx + 0 + 10, 445 + starty - 15)
        g2.DrawString("b", fntge, Brushes.Black, 30 + startx, 320 + starty - 7)
        g2.DrawString("b", fntge, Brushes.Black, 30 + startx, 445.0 + starty - 7)
        g2.DrawString("＿", fntg, Brushes.Black, 30 + startx - 23, 445.0 + starty - 15)
        g2.DrawString("1", fntg, Brushes.Black, 30 + startx - 23 + 5, 445.0 + starty - 15)
        g2.DrawString("2", fntg, Brushes.Black, 30 + startx - 23 + 5, 445.0 + starty + 5)

        ' Each case sets a constant ans1 and two points on its graph, where a(1) × b(1) and a(2) ×
        ' b(2) both equal ans1. Example: case 10 gives 3 × 8 = 2 × 12 = 24. a(1) and b(1) become
        ' point A, while a(2) and b(2) are the pair given in the text.
        Select Case rnd.Next(0, 14 + 1)
            Case 0
                ans1 = 6
                a(1) = 2 : b(1) = 3
                a(2) = 3 : b(2) = 2
            Case 1
                ans1 = 8
                a(1) = 2 : b(1) = 4
                a(2) = 8 : b(2) = 1
            Case 2
                ans1 = 10
                a(1) = 2 : b(1) = 5
                a(2) = 10 : b(2) = 1
            Case 3
                ans1 = 12
                a(1) = 2 : b(1) = 6
                a(2) = 4 : b(2) = 3
            Case 4
                ans1 = 12
                a(1) = 3 : b(1) = 4
                a(2) = 6 : b(2) = 2
            Case 5
                ans1 = 15
                a(1) = 3 : b(1) = 5
                a(2) = 5 : b(2) = 3
            Case 6
                ans1 = 16
                a(1) = 2 : b(1) = 8
                a(2) = 4 : b(2) = 4
            Case 7
                ans1 = 20
                a(1) = 2 : b(1) = 10
                a(2) = 5 : b(2) = 4
            Case 8
                ans1 = 20
                a(1) = 4 : b(1) = 5
                a(2) = 10 : b(2) = 2
            Case 9
                ans1 = 21
                a(1) = 3 : b(1) = 7
                a(2) = 7 : b(2) = 3
            Case 10
                ans1 = 24
                a(1) = 3 : b(1) = 8
                a(2) = 2 : b(2) = 12
            Case 11
                ans1 = 24
                a(1) = 4 : b(1) = 6
                a(2) = 8 : b(2) = 3
            Case 12
                ans1 = 28
                a(1) = 4 : b(1) = 7
                a(2) = 7 : b(2) = 4
            Case 13
                ans1 = 30
                a(1) = 3 : b(1) = 10
                a(2) = 15 : b(2) = 2
            Case 14
                ans1 = 30
                a(1) = 5 : b(1) = 6
                a(2) = 10 : b(2) = 3
        End Select
        makitori = "#1/2#"

        ' a(3) decides whether C lies at 2 or 3 times A's x.
        a(3) = rnd.Next(2, 3 + 1)
        Select Case a(3)
            Case 2
                ' With A = (a, b), B = (0, b/2) and C = (2a, 0), the shoelace area is 3ab/4, so
                ' the fraction starts as 3ab over 4.
                ans2 = 3 * a(1) * b(1)
                ans3 = 4
                ans11 = 1
                ' Keeps the largest i from 1 to 4 that divides both numbers, which is their
                ' greatest common divisor, and then reduces the fraction. Example: a = 2, b = 3
                ' gives 18/4, i = 2 and the answer 9/2. Example: a = 2, b = 4 gives 24/4, which
                ' reduces to 6, so the whole-number form is written.
                For i = 1 To 4
                    If ans2 Mod i = 0 And ans3 Mod i = 0 Then ans11 = i
                Next
                ans2 = ans2 / ans11
                ans3 = ans3 / ans11
                If ans3 = 1 Then
                    monkotas(1) = ans2.ToString + "@cm@^"
                Else
                    monkotas(1) = "#" + ans2.ToString + "/" + ans3.ToString + "#@cm@^"
                End If

                g2.DrawString("a", fntge, Brushes.Black, 40 + startx + 100, 575 + starty)
                g2.DrawString("2", fntg, Brushes.Black, 40 + startx + 200, 575 + starty + 2)
                g2.DrawString("a", fntge, Brushes.Black, 40 + startx + 200 + 12, 575 + starty)

                g2.DrawLine(pen2b, 50 + startx + 0, 445 + starty, 50 + startx + 200, 570 + starty) '点C
                g2.DrawLine(pen2b, 50 + startx + 0, 445 + starty, 50 + startx + 100, 320 + starty) '点A
                g2.DrawLine(pen2b, 50 + startx + 100, 320 + starty, 50 + startx + 200, 570 + starty) '点A

                g2.DrawString("C", fnt, Brushes.Black, 50 + startx + 200, 575 + starty - 30)
            Case 3
                ' With C = (3a, 0), the area is exactly ab, which is always a whole number.
                monkotas(1) = (a(1) * b(1)).ToString + "@cm@^"

                g2.DrawString("a", fntge, Brushes.Black, 40 + startx + 100, 575 + starty)
                g2.DrawString("3", fntg, Brushes.Black, 40 + startx + 300, 575 + starty + 2)
                g2.DrawString("a", fntge, Brushes.Black, 40 + startx + 300 + 12, 575 + starty)

                g2.DrawLine(pen2b, 50 + startx + 0, 445 + starty, 50 + startx + 300, 570 + starty) '点C
                g2.DrawLine(pen2b, 50 + startx + 0, 445 + starty, 50 + startx + 100, 320 + starty) '点A
                g2.DrawLine(pen2b, 50 + startx + 100, 320 + starty, 50 + startx + 300, 570 + starty) '点A

                g2.DrawString("C", fnt, Brushes.Black, 50 + startx + 300, 575 + starty - 30)

        End Select
        ' Scales img2 to 500 by 500 at (750, 0) on g, after every g2 drawing step above.
        g.DrawImage(img2, 750, 0, 500, 500)

        PictureBox1.Image = img

        ' The question is built from the same a, b and a(3) values used for the answer, so the
        ' text and monkotas(1) stay in step.
        ans$ = "　yはxに反比例し，x=" + a(2).ToString + "のときy=" + b(2).ToString + "であった。このときx=" + a(1).ToString + "のグラフ上の座標を点A，点Aのy座標の" + makitori$ + "の点を点B，x座標の" + a(3).ToString + "倍の点を点Cとしたとき，△ABCの面積を求めなさい。ただし，座標1の距離を1@cm@とする。"

        gyou2(0, 0, "１．", 5)
        gyou2(20, 0, ans$, 25)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub
    ''' <summary>
    ''' Builds problem 2, where two walkers start together at p and q metres per minute; in every
    ''' table row p &lt; q. The graph shows both distance lines, and three sub-questions get their
    ''' answers in monkotas(2) to monkotas(5).
    ''' </summary>
    Public Sub mon2()
        monnum = 2
        Dim startx As Integer = 25
        Dim starty As Integer = 5
        Dim ans1, ans2, ans3, ans4, ans5 As Integer
        Dim ya As Integer
        Dim yb As Integer

        Dim p As Integer
        Dim q As Integer
        Dim mondai$
        Dim toi1$
        Dim r$
        Dim ans$

        Dim gpendash As New Pen(Color.Black, 1)
        gpendash.DashStyle = Drawing.Drawing2D.DashStyle.Dot

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 1300, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)

        g2.DrawLine(pen3b, 50 + startx, 570 + starty, 550 + startx, 570 + starty) 'x軸
        g2.DrawLine(pen3b, 50 + startx + 0, 70 + starty, 50 + startx, 570 + starty) 'y軸

        ' Draws a grid of 25 × 25 cells at 20 pixels each. One cell is 1 minute across and 100
        ' metres up, as the labels from 5 to 20 minutes and from 500 to 2500 metres show.
        If rnd.Next(0, 1 + 1) > -1 Then
            For i = 0 To 25 Step 1
                g2.DrawLine(gpendash, 50 + startx, 70 + i * 20 + starty, 550 + startx, 70 + i * 20 + starty)
                g2.DrawLine(gpendash, 50 + startx + i * 20, 70 + starty, 50 + i * 20 + startx, 570 + starty)
            Next
            For i = 0 To 15 Step 5
                g2.DrawString(((25 - i) * 100).ToString, fntg, Brushes.Black, 30 + startx - 10 - 22, 60 + starty + 20 * i)
            Next
            g2.DrawString("500", fntg, Brushes.Black, 15 + startx + 16 - 21, 60 + starty + 400)
            g2.DrawString("m", fntg, Brushes.Black, 15 + startx + 16, 60 + starty + 0 + 13)

            For i = 10 To 20 Step 5
                g2.DrawString(i.ToString, fntg, Brushes.Black, 40 + startx + 20 * i - 6, 575 + starty)
            Next
            g2.DrawString("5", fntg, Brushes.Black, 30 + startx + 100 + 10, 575 + starty)
            g2.DrawString("分", fntg, Brushes.Black, 30 + startx + 500 + 10, 575 + starty)
        End If
        gpendash.Dispose()

        g2.DrawString("O", fntg, Brushes.Black, 30 + startx, 575 + starty)
        g2.DrawString("x", fntge, Brushes.Black, 553 + startx, 556 + starty)
        g2.DrawString("y", fntge, Brushes.Black, 40 + startx + 3, 45 + starty)

        ' This table of speed pairs appears three times in this method, so an edit to it must be
        ' made in all three places.
        Select Case rnd.Next(0, 5 + 1)
            Case 0
                p = 100 : q = 200
            Case 1
                p = 100 : q = 150
            Case 2
                p = 120 : q = 150
            Case 3
                p = 120 : q = 180
            Case 4
                p = 120 : q = 210

            Case 5
                p = 120 : q = 240

        End Select
        Dim taf As Boolean
        Dim yuf As Boolean
        Dim baio As Integer
        ' Retries until both sub-answers are whole numbers. The inner loop draws a distance baio
        ' from 100 to 1200, in hundreds, that both speeds divide, giving whole arrival times ans3
        ' for B and ans4 for A; a failed draw also redraws the pair. Example: p = 100, q = 200 and
        ' baio = 400 give 2 and 4 minutes. Pairs such as 120 and 210, which share no multiple of
        ' 100 up to 1200, can only leave by being redrawn.
        Do
            taf = False
            Do
                baio = rnd.Next(1, 12 + 1) * 100
                If baio Mod p = 0 And baio Mod q = 0 Then
                    ans3 = baio / q
                    ans4 = baio / p

                    taf = True
                End If
                If Not taf Then
                    Select Case rnd.Next(0, 5 + 1)
                        Case 0
                            p = 100 : q = 200
                        Case 1
                            p = 100 : q = 150
                        Case 2
                            p = 120 : q = 150
                        Case 3
                            p = 120 : q = 180
                        Case 4
                            p = 120 : q = 210

                        Case 5
                            p = 120 : q = 240

                    End Select
                End If
            Loop Until taf = True
            yuf = False
            ' ans1 is the number of minutes B takes to reach 2500 m, rounded to Integer, and it
            ' bounds the search for a whole minute i where the gap (q - p) × i equals ans2. ans2
            ' is drawn from 300 to 900 in hundreds. Example: p = 100, q = 200 and ans2 = 300 give
            ' i = 3.
            ans1 = 2500 / q
            ans2 = rnd.Next(3, 9 + 1) * 100
            For i = 1 To ans1
                If q * i - p * i = ans2 Then
                    ans5 = i
                    yuf = True
                    Exit For
                End If
            Next
            ' With no match, a new pair is drawn and the outer loop runs again. This also redraws
            ' baio, so the final values all fit the final p and q.
            If Not yuf Then
                Select Case rnd.Next(0, 5 + 1)
                    Case 0
                        p = 100 : q = 200
                    Case 1
                        p = 100 : q = 150
                    Case 2
                        p = 120 : q = 150
                    Case 3
                        p = 120 : q = 180
                    Case 4
                        p = 120 : q = 210

                    Case 5
                        p = 120 : q = 240

                End Select
            End If
        Loop Until yuf = True And taf = True

        ' This is the pixel y at which each line ends, at 25 minutes. A distance of 25p metres is
        ' p × 25 / 100 cells of 20 pixels above the x axis. Example: p = 100 gives 2500 m, 500
        ' pixels, and ya = 75 with starty 5; faster speeds end above the grid.
        ya = 70 + starty + 500 - p * 20 * 25 / 100
        yb = 70 + starty + 500 - q * 20 * 25 / 100
        g2.DrawLine(pen1b, 50 + startx + 0, 570 + starty, 550 + startx, ya)
        g2.DrawLine(pen2b, 50 + startx + 0, 570 + starty, 550 + startx, yb)

        ' Paints over the parts of the lines that rise above the top of the grid, so it must
        ' follow both DrawLine calls.
        g2.FillRectangle(Brushes.White, 200, 0, 600, 72)

        ' Each label sits where its line meets 2500 m, at 2500 / speed minutes times 20 pixels.
        ' Example: p = 120 puts A near 20.8 minutes.
        g2.DrawString("A", fnt, Brushes.Black, 40 + startx + 3 + 2500 / p * 20, 45 + starty)
        g2.DrawString("B", fnt, Brushes.Black, 40 + startx + 3 + 2500 / q * 20, 45 + starty)

        g.DrawImage(img2, 750, 0, 500, 500)


        toi1$ = "　Aさん，Bさんの速さを答え，距離と時間の関係をx,yを使って式で表しなさい。"

        ' These are the answers to (1): each speed and the formula for distance as speed times
        ' minutes.
        monkotas(2) = "分速" + p.ToString + "@m@  y=" + p.ToString + "x"
        monkotas(3) = "分速" + q.ToString + "@m@  y=" + q.ToString + "x"
        ' (2) gives the difference in arrival times, ans4 - ans3, and asks for the distance baio.
        r$ = "　ＡさんとBさんが通過した時間の差が" + (ans4 - ans3).ToString + "分であった。出発点から何@m@離れた地点か答えなさい。"
        monkotas(4) = baio.ToString + "@m@"
        ' (3) gives the distance gap ans2 and asks for the minute ans5 found in the search above.
        ans$ = "　出発してからのAさんとBさんの距離の差が" + ans2.ToString + "@m@になるのは，出発してから何分後か答えなさい。"
        monkotas(5) = ans5.ToString + "分後"
        PictureBox1.Image = img

        mondai$ = "　AさんとBさんは，出発点出発時間は同じで同じ道を進んでおり，グラフAの直線はAさんの進んだ時間と距離，BのグラフはBさんの進んだ時間と距離の関係を表している。ただし，x軸の単位が分で，y軸の単位が@m@である。以下の問いに答えなさい。"

        ' The question number, the stem and the three sub-questions go to gyou2 in this order,
        ' each sub-question 120 units below the one before.
        gyou2(0, 0, "２．", 5)
        gyou2(20, 0, mondai$, 25)
        gyou2(50, 200, "(1)", 5)
        gyou2(70, 200, toi1$, 22)
        gyou2(50, 320, "(2)", 5)
        gyou2(70, 320, r$, 22)
        gyou2(50, 440, "(3)", 5)
        gyou2(70, 440, ans$, 22)
    End Sub

    ''' <summary>
    ''' Shows problem 3 by calling mon3.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub
End Class
