' Generates linear-function graph exercises and also provides small geometry helpers. Each mon
' routine does the following in order: clears the shared drawing surfaces; draws a dotted
' coordinate grid and an empty x/y value table; picks a random reduced slope kb/ks; draws the
' answer line on pg and copies it to that problem's gc surface; then writes the question text
' through gyou2. Shared form state links the routines: the surfaces g, g2, g3, g4 and pg, the pens
' and fonts, rnd, monnum, and monkotas. monkotas holds each problem's equation text so later
' problems can reject a repeat, which is only useful when mon1 runs before mon2 and mon2 before
' mon3. The helpers draw right-angle marks, rotate integer points about a centre, and find
' perpendicular feet and perpendicular directions, rounding to Integer at each step.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a right-angle mark on g4 at the vertex (fx2, fy2) between the arms toward (fx1, fy1)
    ''' and (fx3, fy3). It steps 20 px along each arm and joins both of those points to the fourth
    ''' corner of the parallelogram they span, so the mark is a square only when the arms are
    ''' perpendicular.
    ''' </summary>
    Public Sub G4rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim ar1, ar2 As Integer
        Dim lx As Integer = 20
        ' ar1 and ar2 are Integer, so each angle is rounded to a whole degree before being
        ' converted back to radians. If a point coincides with the vertex, Atan2(0, 0) gives 0 and
        ' that arm is taken along +x.
        ar1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI  '１辺とx軸とのなす角度
        ar2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI  '頂点からもう１方の角度
        Dim lx1, lx2, lx3, ly1, ly2, ly3 As Integer
        lx1 = fx2 + lx * Math.Cos(ar1 / 180 * Math.PI)
        ly1 = fy2 + lx * Math.Sin(ar1 / 180 * Math.PI)
        lx2 = fx2 + lx * Math.Cos(ar2 / 180 * Math.PI)
        ly2 = fy2 + lx * Math.Sin(ar2 / 180 * Math.PI)
        ' The corner is found by vector addition from the vertex. Example: vertex (0,0), arms
        ' toward (100,0) and (0,100) give ar1 = 0 and ar2 = 90, so (lx1,ly1) = (20,0), (lx2,ly2) =
        ' (0,20) and (lx3,ly3) = (20,20).
        lx3 = lx1 + lx2 - fx2
        ly3 = ly1 + ly2 - fy2
        g4.DrawLine(pen1b, lx1, ly1, lx3, ly3)
        g4.DrawLine(pen1b, lx2, ly2, lx3, ly3)

    End Sub
    ''' <summary>
    ''' Same right-angle mark computation as G4rkaku3, but it draws on g instead of g4.
    ''' </summary>
    Public Sub rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim ar1, ar2 As Integer
        Dim lx As Integer = 20
        ar1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI  '１辺とx軸とのなす角度
        ar2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI  '頂点からもう１方の角度
        Dim lx1, lx2, lx3, ly1, ly2, ly3 As Integer
        lx1 = fx2 + lx * Math.Cos(ar1 / 180 * Math.PI)
        ly1 = fy2 + lx * Math.Sin(ar1 / 180 * Math.PI)
        lx2 = fx2 + lx * Math.Cos(ar2 / 180 * Math.PI)
        ly2 = fy2 + lx * Math.Sin(ar2 / 180 * Math.PI)
        lx3 = lx1 + lx2 - fx2
        ly3 = ly1 + ly2 - fy2
        g.DrawLine(pen1b, lx1, ly1, lx3, ly3)
        g.DrawLine(pen1b, lx2, ly2, lx3, ly3)

    End Sub
    ''' <summary>
    ''' Same computation and target surface (g4) as G4rkaku3.
    ''' </summary>
    Public Sub Grkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim ar1, ar2 As Integer
        Dim lx As Integer = 20
        ar1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI  '１辺とx軸とのなす角度
        ar2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI  '頂点からもう１方の角度
        Dim lx1, lx2, lx3, ly1, ly2, ly3 As Integer
        lx1 = fx2 + lx * Math.Cos(ar1 / 180 * Math.PI)
        ly1 = fy2 + lx * Math.Sin(ar1 / 180 * Math.PI)
        lx2 = fx2 + lx * Math.Cos(ar2 / 180 * Math.PI)
        ly2 = fy2 + lx * Math.Sin(ar2 / 180 * Math.PI)
        lx3 = lx1 + lx2 - fx2
        ly3 = ly1 + ly2 - fy2
        g4.DrawLine(pen1b, lx1, ly1, lx3, ly3)
        g4.DrawLine(pen1b, lx2, ly2, lx3, ly3)
    End Sub
    ''' <summary>
    ''' Rotates (xx, yy) by an degrees about (xx0, yy0) in the xy plane and keeps zz. The result
    ''' sits in indices 1 to 3 of a four-slot array, and index 0 stays 0. Example: centre (0,0,0),
    ''' point (10,0,5), an = 90 gives (0,10,5); each coordinate is rounded to Integer.
    ''' </summary>
    Public Function zturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim x2, y2, z2 As Integer
        Dim kaiten(3) As Integer
        x2 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        y2 = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        z2 = zz
        kaiten(1) = x2
        kaiten(2) = y2
        kaiten(3) = z2
        Return kaiten
    End Function
    ''' <summary>
    ''' Rotates (yy, zz) by an degrees about (yy0, zz0) and keeps xx. It returns x, y, z in indices
    ''' 1 to 3, with the same rounding as zturn.
    ''' </summary>
    Public Function xturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim x2, y2, z2 As Integer
        Dim kaiten(3) As Integer
        y2 = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        z2 = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        x2 = xx
        kaiten(1) = x2
        kaiten(2) = y2
        kaiten(3) = z2
        Return kaiten
    End Function
    ''' <summary>
    ''' Rotates about an axis parallel to y, and the sign pattern differs from zturn. With centre
    ''' (0,0,0), point (10,0,0) and an = 90, x2 = 0 and z2 = -10, so +x turns toward -z.
    ''' </summary>
    Public Function yturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim x2, y2, z2 As Integer
        Dim kaiten(3) As Integer
        x2 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        z2 = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        y2 = yy
        kaiten(1) = x2
        kaiten(2) = y2
        kaiten(3) = z2
        Return kaiten
    End Function
    ''' <summary>
    ''' Applies the z rotation by a3 first, then x by a1, then y by a2, all about the same centre.
    ''' Changing this order changes the result for non-zero angles. Because every stage rounds to
    ''' Integer, rounding errors build up across the three stages.
    ''' </summary>
    Public Function Turn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal a1 As Integer, ByVal a2 As Integer, ByVal a3 As Integer) As Integer()
        Dim tmpuu(3) As Integer
        Dim tmpu(3) As Integer
        Dim uu(3) As Integer
        tmpuu = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        tmpu = xturn(xx0, yy0, zz0, tmpuu(1), tmpuu(2), tmpuu(3), a1)
        uu = yturn(xx0, yy0, zz0, tmpu(1), tmpu(2), tmpu(3), a2)
        Return uu
    End Function
    ''' <summary>
    ''' Returns in indices 1 and 2 the foot of the perpendicular from (x3, y3) onto the line through
    ''' (x1, y1) and (x2, y2). Each coordinate is the projection written over the squared length dx²
    ''' + dy², then rounded. Example: line (0,0)-(4,0) and point (2,3) give a numerator of 2*16 =
    ''' 32, and 32/16 = 2, so the x part is 2. The y numerator is 0, so the foot is (2,0).
    ''' </summary>
    Public Function Tkten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer) As Integer()
        Dim pu As Integer
        Dim tkten1(2) As Integer
        Dim x0, y0 As Integer
        ' All products here are Integer, so each three-factor term must fit in 32 bits;
        ' coordinates near 1300 or more in magnitude can overflow.
        pu = (y3 - y1) * (x2 - x1) * (y2 - y1) + x3 * (x2 - x1) * (x2 - x1) + x1 * (y2 - y1) * (y2 - y1)
        ' The two line points must differ.
        pu = pu / ((y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1))
        x0 = pu
        pu = (x3 - x1) * (y2 - y1) * (x2 - x1) + y3 * (y2 - y1) * (y2 - y1) + y1 * (x2 - x1) * (x2 - x1)
        ' y0 is the y part of the same projection, so a vertical line needs no special case.
        pu = pu / ((y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1))
        y0 = pu
        tkten1(1) = x0
        tkten1(2) = y0
        Return tkten1
    End Function
    ''' <summary>
    ''' Returns in indices 1 and 2 a second point (sx, sy) such that the line from the centre (cx,
    ''' cy) to it is perpendicular to the line (x1, y1)-(x2, y2).
    ''' </summary>
    Public Function Suisen(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal cx As Integer, ByVal cy As Integer) As Integer()
        Dim suis(2) As Integer
        Dim sx, sy As Integer
        ' Axis-parallel lines are handled first, which keeps (y2 - y1) below from being zero. A
        ' vertical line gives a point 100 px to the right of the centre, and a horizontal line
        ' gives a point 100 px below it.
        If x1 = x2 Then
            sx = cx + 100
            sy = cy
        ElseIf y1 = y2 Then
            sx = cx
            sy = cy + 100
        Else
            ' Here the perpendicular's slope is (x1 - x2) / (y2 - y1). Example: (0,0)-(4,2) with
            ' centre (0,0) gives sx = 4, sy = -4*4/2 = -8.
            If x1 = cx Then
                sx = x2
                sy = (x1 - x2) * (x2 - cx) / (y2 - y1) + cy
            Else
                sx = x1
                sy = (x1 - x2) * (x1 - cx) / (y2 - y1) + cy
            End If
        End If
        suis(1) = sx
        suis(2) = sy
        Return suis
    End Function
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        mon1()
    End Sub
    ''' <summary>
    ''' Builds problem 1. It sets monnum to 1, redraws the grid and table, picks a slope, draws the
    ''' answer line into gc1 and prints the question text.
    ''' </summary>
    Public Sub mon1()
        Dim Pax, Pay As Integer
        Dim Koss(6) As Integer
        Dim monkot As String
        Dim i, tmpminmain, kinsyu, ks, kb, kd, xx As Integer
        Dim monz As String
        monnum = 1
        Pax = 25 '原点x
        Pay = 28 '原点y
        Dim pen3 As New Pen(Color.Black, 1)
        pen3.DashStyle = Drawing2D.DashStyle.Dot
        ' Every surface this routine draws on is cleared first, so leftovers from the previous
        ' problem do not remain.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' Produces 21 dotted lines each way, spaced 25 px, so one grid cell is one unit and the
        ' grid runs from -10 to 10 around the origin pixel (300 + Pax, 320 + Pay).
        For i = 0 To 20
            g2.DrawLine(pen3, 50 + Pax, 70 + i * 25 + Pay, 550 + Pax, 70 + i * 25 + Pay)
            g2.DrawLine(pen3, 50 + Pax + i * 25, 70 + Pay, 50 + i * 25 + Pax, 570 + Pay)
        Next

        ' The axes pass through the grid centre, and each "5" label sits 125 px (five cells) from
        ' the origin.
        g2.DrawLine(pen3b, 50 + Pax, 320 + Pay, 550 + Pax, 320 + Pay)
        g2.DrawLine(pen3b, 50 + Pax + 250, 70 + Pay, 300 + Pax, 570 + Pay)
        g2.DrawString("5", fntg, Brushes.Black, 280 + Pax, 183 + Pay)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + Pax, 433 + Pay)
        g2.DrawString("5", fntg, Brushes.Black, 415 + Pax, 324 + Pay)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + Pax, 324 + Pay)
        g2.DrawString("O", fntg, Brushes.Black, 280 + Pax, 324 + Pay)
        ' 横軸「Ｘ」ラベルの作成

        g2.DrawString("x", fntge, Brushes.Black, 553 + Pax, 306 + Pay)
        ' 縦軸Ｙラベルの作成

        g2.DrawString("y", fntge, Brushes.Black, 293 + Pax, 45 + Pay)
        ' Copies img2 onto g shifted 20 px up and left, so the grid drawn on g2 is displayed with
        ' that offset.
        g.DrawImage(img2, -20, -20, 600, 600)

        ' Draws the empty x/y value table. The row lines at y = 1, 40 and 100 form an x row and a
        ' y row, and the vertical line at x = 54 separates the header column holding the "x" and
        ' "y" labels.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 25 + 560, 1)
        g4.DrawLine(pen2b, 25, 1 + 39, 25 + 560, 1 + 39)
        g4.DrawLine(pen2b, 25, 1 + 99, 25 + 560, 1 + 99)
        g4.DrawLine(pen2b, 25 + 29, 0, 25 + 29, 0 + 100)
        Dim hei As Integer
        hei = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - hei)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - hei)
        hei = 6
        Dim ui As Integer
        Dim utu As Integer

        ' ui is the step between x values in the table, so the header runs -4 to 4 or -8 to 8 over
        ' nine columns 60 px apart.
        ui = rnd.Next(1, 3)
        For utu = 0 To 8
            ' Zero and positive values have no minus sign, so they are shifted 8 px to sit roughly
            ' centred like the negative ones.
            If utu > 3 Then
                g4.DrawString(((utu - 4) * ui).ToString, fnt, Brushes.Black, 65 + 60 * utu + 8, hei)
            Else
                g4.DrawString(((utu - 4) * ui).ToString, fnt, Brushes.Black, 65 + 60 * utu, hei)
            End If
        Next

        ' Picks numerator kb in 1 to 10 and denominator ks in 1 to 5. The loop rejects slopes
        ' whose y at the table's right end, 4 * ui * kb / ks, reaches 100; with the current ranges
        ' that value peaks at 10 * 8 / 1 = 80.
        Do
            kb = rnd.Next(1, 11)
            ks = rnd.Next(1, 6)
        Loop While (kb * 4 * ui / ks) >= 100
        ' Makes the slope negative about half of the time.
        If rnd.Next(0, 2) < 1 Then
            kb = kb
        Else
            kb = -1 * kb
        End If
        kd = kb
        kinsyu = ks
        tmpminmain = 1
        ' tmpminmain ends as the largest xx up to 16 that divides both values, which is their
        ' greatest common divisor because ks is at most 5. VB's Mod gives 0 for negative
        ' multiples, so a negative kd is handled too.
        For xx = 1 To 16
            If kd Mod xx = 0 And kinsyu Mod xx = 0 Then tmpminmain = xx
        Next
        kd = kd / tmpminmain
        kinsyu = kinsyu / tmpminmain

        If kd < 0 Then
            monz = "-"
        Else
            monz = ""
        End If

        ' Example: kb = -6 and ks = 4 reduce to kd = -3 and kinsyu = 2, producing "y=-#3/2#x".
        ' Only the slopes 1 and -1 are rewritten to the plain forms below.
        monkot = "y=" & monz & "#" & Math.Abs(kd).ToString & "/" & kinsyu.ToString & "#x"
        If kinsyu = 1 And kd = 1 Then monkot = "y=x"
        If kinsyu = 1 And kd = -1 Then monkot = "y=-x"

        ' The equation text is kept so mon2 and mon3 can refuse to generate the same equation
        ' again.
        monkotas(1) = monkot
        ' The answer sheet uses a different offset, which puts the grid origin at pixel (255, 285)
        ' on pg.
        Pax = -25 - 20 '原点x
        Pay = -7 - 28 '原点y
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For i = 0 To 20
            pg.DrawLine(pen3, 50 + Pax, 70 + i * 25 + Pay, 550 + Pax, 70 + i * 25 + Pay)
            pg.DrawLine(pen3, 50 + Pax + i * 25, 70 + Pay, 50 + i * 25 + Pax, 570 + Pay)
        Next
        pg.DrawLine(pen3b, 50 + Pax, 320 + Pay, 550 + Pax, 320 + Pay)
        pg.DrawLine(pen3b, 50 + Pax + 250, 70 + Pay, 300 + Pax, 570 + Pay)
        pg.DrawString("5", fntg, Brushes.Black, 280 + Pax, 183 + Pay)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + Pax, 433 + Pay)
        pg.DrawString("5", fntg, Brushes.Black, 415 + Pax, 324 + Pay)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + Pax, 324 + Pay)
        pg.DrawString("O", fntg, Brushes.Black, 280 + Pax, 324 + Pay)
        ' 横軸「Ｘ」ラベルの作成

        pg.DrawString("x", fntge, Brushes.Black, 553 + Pax, 306 + Pay)
        ' 縦軸Ｙラベルの作成

        pg.DrawString("y", fntge, Brushes.Black, 293 + Pax, 45 + Pay)


        ' For a gentle slope the line is drawn between the left and right grid edges (x = -10 and
        ' x = 10); otherwise it is drawn between the top and bottom edges. This keeps both
        ' endpoints inside the 20-cell grid.
        If Math.Abs(kb / ks) < 1 Then
            ' Koss(5) is the pixel y at x = -10 and Koss(6) the pixel y at x = 10. Example: kb = 1
            ' and ks = 2 give 125 + 285 = 410 and -125 + 285 = 160, so the line runs from (5,410)
            ' to (505,160).
            Koss(5) = (10 * kb * 25) / (ks) + 70 + Pay + 250
            Koss(6) = (-10 * kb * 25) / (ks) + 70 + Pay + 250
            pg.DrawLine(pen2b, 50 + Pax, Koss(5), 550 + Pax, Koss(6))

        Else
            ' In the steep case Koss(5) is the pixel x where the line meets the top edge (y = 10)
            ' and Koss(6) where it meets the bottom edge (y = -10). kb is never 0, so the division
            ' is defined.
            Koss(5) = (10 * ks * 25) / (kb) + 50 + Pax + 250
            Koss(6) = (-10 * ks * 25) / (kb) + 50 + Pax + 250
            pg.DrawLine(pen2b, Koss(5), 70 + Pay, Koss(6), 570 + Pay)

        End If
        ' The finished answer image from pic is kept on gc1, the surface for problem 1.
        gc1.DrawImage(pic, 0, 0, 600, 600)

        PictureBox1.Image = img

        ' Builds the question "Draw the graph of the function y=…", printing the number label at
        ' column 0 and the question text from column 20.
        monz = "　関数" & monkotas(1) & "のグラフを書きなさい。"
        gyou2(0, 0, "１．", 5)
        gyou2(20, 0, monz, 20)
        ' pen3 is created by this routine and not stored, so it is released here.
        pen3.Dispose()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        mon2()
    End Sub

    ''' <summary>
    ''' Builds problem 2 the same way as mon1, but stores its equation in monkotas(5) and its answer
    ''' image in gc2.
    ''' </summary>
    Public Sub mon2()
        Dim Pax, Pay As Integer
        Dim Koss(6) As Integer
        Dim monkot As String
        Dim i, tmpminmain, kinsyu, ks, kb, kd, xx As Integer
        Dim monz As String
        monnum = 2
        Pax = 25 '原点x
        Pay = 28 '原点y
        Dim pen3 As New Pen(Color.Black, 1)
        pen3.DashStyle = Drawing2D.DashStyle.Dot
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For i = 0 To 20
            g2.DrawLine(pen3, 50 + Pax, 70 + i * 25 + Pay, 550 + Pax, 70 + i * 25 + Pay)
            g2.DrawLine(pen3, 50 + Pax + i * 25, 70 + Pay, 50 + i * 25 + Pax, 570 + Pay)
        Next

        g2.DrawLine(pen3b, 50 + Pax, 320 + Pay, 550 + Pax, 320 + Pay)
        g2.DrawLine(pen3b, 50 + Pax + 250, 70 + Pay, 300 + Pax, 570 + Pay)
        g2.DrawString("5", fntg, Brushes.Black, 280 + Pax, 183 + Pay)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + Pax, 433 + Pay)
        g2.DrawString("5", fntg, Brushes.Black, 415 + Pax, 324 + Pay)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + Pax, 324 + Pay)
        g2.DrawString("O", fntg, Brushes.Black, 280 + Pax, 324 + Pay)
        ' 横軸「Ｘ」ラベルの作成

        g2.DrawString("x", fntge, Brushes.Black, 553 + Pax, 306 + Pay)
        ' 縦軸Ｙラベルの作成

        g2.DrawString("y", fntge, Brushes.Black, 293 + Pax, 45 + Pay)
        g.DrawImage(img2, -20, -20, 600, 600)

        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 25 + 560, 1)
        g4.DrawLine(pen2b, 25, 1 + 39, 25 + 560, 1 + 39)
        g4.DrawLine(pen2b, 25, 1 + 99, 25 + 560, 1 + 99)
        g4.DrawLine(pen2b, 25 + 29, 0, 25 + 29, 0 + 100)
        Dim hei As Integer
        hei = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - hei)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - hei)
        hei = 6
        Dim ui As Integer
        Dim utu As Integer

        ui = rnd.Next(1, 3)
        For utu = 0 To 8
            If utu > 3 Then
                g4.DrawString(((utu - 4) * ui).ToString, fnt, Brushes.Black, 65 + 60 * utu + 8, hei)
            Else
                g4.DrawString(((utu - 4) * ui).ToString, fnt, Brushes.Black, 65 + 60 * utu, hei)
            End If
        Next

        ' Unlike mon1, the sign choice and reduction sit inside the loop, because the equation
        ' text is needed for the repeat test. The loop also repeats while the text equals problem
        ' 1's monkotas(1); if that slot is still Nothing, VB compares it as an empty string, which
        ' never matches.
        Do
            kb = rnd.Next(1, 11)
            ks = rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then
                kb = kb
            Else
                kb = -1 * kb
            End If
            kd = kb
            kinsyu = ks
            tmpminmain = 1
            For xx = 1 To 16
                If kd Mod xx = 0 And kinsyu Mod xx = 0 Then tmpminmain = xx
            Next
            kd = kd / tmpminmain
            kinsyu = kinsyu / tmpminmain

            If kd < 0 Then
                monz = "-"
            Else
                monz = ""
            End If

            monkot = "y=" & monz & "#" & Math.Abs(kd).ToString & "/" & kinsyu.ToString & "#x"
            If kinsyu = 1 And kd = 1 Then monkot = "y=x"
            If kinsyu = 1 And kd = -1 Then monkot = "y=-x"
            monkotas(5) = monkot
        Loop While (kb * 4 * ui / ks) >= 100 Or monkotas(1) = monkotas(5)


        Pax = -25 - 20 '原点x
        Pay = -7 - 28 '原点y
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For i = 0 To 20
            pg.DrawLine(pen3, 50 + Pax, 70 + i * 25 + Pay, 550 + Pax, 70 + i * 25 + Pay)
            pg.DrawLine(pen3, 50 + Pax + i * 25, 70 + Pay, 50 + i * 25 + Pax, 570 + Pay)
        Next
        pg.DrawLine(pen3b, 50 + Pax, 320 + Pay, 550 + Pax, 320 + Pay)
        pg.DrawLine(pen3b, 50 + Pax + 250, 70 + Pay, 300 + Pax, 570 + Pay)
        pg.DrawString("5", fntg, Brushes.Black, 280 + Pax, 183 + Pay)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + Pax, 433 + Pay)
        pg.DrawString("5", fntg, Brushes.Black, 415 + Pax, 324 + Pay)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + Pax, 324 + Pay)
        pg.DrawString("O", fntg, Brushes.Black, 280 + Pax, 324 + Pay)
        ' 横軸「Ｘ」ラベルの作成

        pg.DrawString("x", fntge, Brushes.Black, 553 + Pax, 306 + Pay)
        ' 縦軸Ｙラベルの作成

        pg.DrawString("y", fntge, Brushes.Black, 293 + Pax, 45 + Pay)


        If Math.Abs(kb / ks) < 1 Then
            Koss(5) = (10 * kb * 25) / (ks) + 70 + Pay + 250
            Koss(6) = (-10 * kb * 25) / (ks) + 70 + Pay + 250
            pg.DrawLine(pen2b, 50 + Pax, Koss(5), 550 + Pax, Koss(6))

        Else
            Koss(5) = (10 * ks * 25) / (kb) + 50 + Pax + 250
            Koss(6) = (-10 * ks * 25) / (kb) + 50 + Pax + 250
            pg.DrawLine(pen2b, Koss(5), 70 + Pay, Koss(6), 570 + Pay)

        End If
        ' The answer for problem 2 goes to gc2, so problem 1's image on gc1 is left intact.
        gc2.DrawImage(pic, 0, 0, 600, 600)

        PictureBox1.Image = img

        monz = "　関数" & monkotas(5) & "のグラフを書きなさい。"
        gyou2(0, 0, "２．", 5)
        gyou2(20, 0, monz, 20)
        pen3.Dispose()

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        mon3()
    End Sub
    ''' <summary>
    ''' Builds problem 3 like mon2, storing its equation in monkotas(9) and its answer image in gc3.
    ''' </summary>
    Public Sub mon3()
        Dim Pax, Pay As Integer
        Dim Koss(6) As Integer
        Dim monkot As String
        Dim i, tmpminmain, kinsyu, ks, kb, kd, xx As Integer
        Dim monz As String
        monnum = 3
        Pax = 25 '原点x
        Pay = 28 '原点y
        Dim pen3 As New Pen(Color.Black, 1)
        pen3.DashStyle = Drawing2D.DashStyle.Dot
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For i = 0 To 20
            g2.DrawLine(pen3, 50 + Pax, 70 + i * 25 + Pay, 550 + Pax, 70 + i * 25 + Pay)
            g2.DrawLine(pen3, 50 + Pax + i * 25, 70 + Pay, 50 + i * 25 + Pax, 570 + Pay)
        Next

        g2.DrawLine(pen3b, 50 + Pax, 320 + Pay, 550 + Pax, 320 + Pay)
        g2.DrawLine(pen3b, 50 + Pax + 250, 70 + Pay, 300 + Pax, 570 + Pay)
        g2.DrawString("5", fntg, Brushes.Black, 280 + Pax, 183 + Pay)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + Pax, 433 + Pay)
        g2.DrawString("5", fntg, Brushes.Black, 415 + Pax, 324 + Pay)
        g2.DrawString("-5", fntg, Brushes.Black, 161 + Pax, 324 + Pay)
        g2.DrawString("O", fntg, Brushes.Black, 280 + Pax, 324 + Pay)
        ' 横軸「Ｘ」ラベルの作成

        g2.DrawString("x", fntge, Brushes.Black, 553 + Pax, 306 + Pay)
        ' 縦軸Ｙラベルの作成

        g2.DrawString("y", fntge, Brushes.Black, 293 + Pax, 45 + Pay)
        g.DrawImage(img2, -20, -20, 600, 600)

        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 25 + 560, 1)
        g4.DrawLine(pen2b, 25, 1 + 39, 25 + 560, 1 + 39)
        g4.DrawLine(pen2b, 25, 1 + 99, 25 + 560, 1 + 99)
        g4.DrawLine(pen2b, 25 + 29, 0, 25 + 29, 0 + 100)
        Dim hei As Integer
        hei = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - hei)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - hei)
        hei = 6
        Dim ui As Integer
        Dim utu As Integer

        ui = rnd.Next(1, 3)
        For utu = 0 To 8
            If utu > 3 Then
                g4.DrawString(((utu - 4) * ui).ToString, fnt, Brushes.Black, 65 + 60 * utu + 8, hei)
            Else
                g4.DrawString(((utu - 4) * ui).ToString, fnt, Brushes.Black, 65 + 60 * utu, hei)
            End If
        Next

        ' The loop rejects an equation matching either problem 1 or problem 2. With 20 possible
        ' slope values (ten numerators, two signs) minus reductions, there are enough distinct
        ' choices left for the loop to end.
        Do
            kb = rnd.Next(1, 11)
            ks = rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then
                kb = kb
            Else
                kb = -1 * kb
            End If
            kd = kb
            kinsyu = ks
            tmpminmain = 1
            For xx = 1 To 16
                If kd Mod xx = 0 And kinsyu Mod xx = 0 Then tmpminmain = xx
            Next
            kd = kd / tmpminmain
            kinsyu = kinsyu / tmpminmain

            If kd < 0 Then
                monz = "-"
            Else
                monz = ""
            End If

            monkot = "y=" & monz & "#" & Math.Abs(kd).ToString & "/" & kinsyu.ToString & "#x"
            If kinsyu = 1 And kd = 1 Then monkot = "y=x"
            If kinsyu = 1 And kd = -1 Then monkot = "y=-x"
            monkotas(9) = monkot
        Loop While (kb * 4 * ui / ks) >= 100 Or (monkotas(9) = monkotas(1) Or monkotas(9) = monkotas(5))

        Pax = -25 - 20 '原点x
        Pay = -7 - 28 '原点y
        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)

        For i = 0 To 20
            pg.DrawLine(pen3, 50 + Pax, 70 + i * 25 + Pay, 550 + Pax, 70 + i * 25 + Pay)
            pg.DrawLine(pen3, 50 + Pax + i * 25, 70 + Pay, 50 + i * 25 + Pax, 570 + Pay)
        Next
        pg.DrawLine(pen3b, 50 + Pax, 320 + Pay, 550 + Pax, 320 + Pay)
        pg.DrawLine(pen3b, 50 + Pax + 250, 70 + Pay, 300 + Pax, 570 + Pay)
        pg.DrawString("5", fntg, Brushes.Black, 280 + Pax, 183 + Pay)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + Pax, 433 + Pay)
        pg.DrawString("5", fntg, Brushes.Black, 415 + Pax, 324 + Pay)
        pg.DrawString("-5", fntg, Brushes.Black, 161 + Pax, 324 + Pay)
        pg.DrawString("O", fntg, Brushes.Black, 280 + Pax, 324 + Pay)
        ' 横軸「Ｘ」ラベルの作成

        pg.DrawString("x", fntge, Brushes.Black, 553 + Pax, 306 + Pay)
        ' 縦軸Ｙラベルの作成

        pg.DrawString("y", fntge, Brushes.Black, 293 + Pax, 45 + Pay)


        If Math.Abs(kb / ks) < 1 Then
            Koss(5) = (10 * kb * 25) / (ks) + 70 + Pay + 250
            Koss(6) = (-10 * kb * 25) / (ks) + 70 + Pay + 250
            pg.DrawLine(pen2b, 50 + Pax, Koss(5), 550 + Pax, Koss(6))

        Else
            Koss(5) = (10 * ks * 25) / (kb) + 50 + Pax + 250
            Koss(6) = (-10 * ks * 25) / (kb) + 50 + Pax + 250
            pg.DrawLine(pen2b, Koss(5), 70 + Pay, Koss(6), 570 + Pay)

        End If
        ' The answer for problem 3 goes to gc3, leaving gc1 and gc2 as they are.
        gc3.DrawImage(pic, 0, 0, 600, 600)

        PictureBox1.Image = img

        monz = "　関数" & monkotas(9) & "のグラフを書きなさい。"
        gyou2(0, 0, "３．", 5)
        gyou2(20, 0, monz, 20)
        pen3.Dispose()


    End Sub
    ''' <summary>
    ''' Like the other buttons, this one only forwards the click, so each problem can be regenerated
    ''' on its own without touching the others' stored text.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        mon4()
    End Sub
End Class
