' Generates randomized worksheet problems on direct proportion (y = ax) and holds a few integer
' geometry helpers for right-angle marks, 3D rotation, perpendicular feet and perpendicular
' directions. Each ButtonN click calls monN, and each of mon1 to mon4 follows one order. It sets
' monnum, blanks PictureBox3 through g3 and a 600x600 area through g, and draws fresh random
' numbers from rnd. It then writes the answer text into fixed slots of monkotas, lays the question
' text out with gyou2, and finally hands img to PictureBox1. Every geometry helper works in
' Integer, so each Double intermediate is rounded when it is stored.
Partial Public Class Form21
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Same construction as rkaku3, but it draws on g4 instead of g. Grkaku3 also targets g4 with
    ''' the same steps.
    ''' </summary>
    Public Sub G4rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim p1, p2 As Integer
        Dim dx, dy As Integer
        Dim haba As Integer = 20
        ' The two ray angles from the vertex (fx2, fy2) are converted to degrees and stored as
        ' Integer, so they are rounded to whole degrees before being turned back into radians
        ' below.
        p1 = System.Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / System.Math.PI
        p2 = System.Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / System.Math.PI
        Dim x1, y1 As Integer
        x1 = fx2 + haba * System.Math.Cos(p1 / 180 * System.Math.PI)
        y1 = fy2 + haba * System.Math.Sin(p1 / 180 * System.Math.PI)
        Dim x2, y2 As Integer
        x2 = fx2 + haba * System.Math.Cos(p2 / 180 * System.Math.PI)
        y2 = fy2 + haba * System.Math.Sin(p2 / 180 * System.Math.PI)

        ' The fourth corner of the parallelogram spanned by the two offset points and the vertex.
        ' Example: vertex (0,0), fx1,fy1 = (100,0), fx3,fy3 = (0,100). Then p1 = 0 and p2 = 90,
        ' giving (20,0) and (0,20), so this corner is (20,20). The two lines form the usual small
        ' square at a right angle. For other angles they form a rhombus with side haba.
        dx = x1 + x2 - fx2
        dy = y1 + y2 - fy2
        g4.DrawLine(pen1b, x1, y1, dx, dy)
        g4.DrawLine(pen1b, x2, y2, dx, dy)
    End Sub

    ''' <summary>
    ''' Draws on g the marker that G4rkaku3 draws on g4, with identical geometry.
    ''' </summary>
    Public Sub rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim p1, p2 As Integer
        Dim dx, dy As Integer
        Dim haba As Integer = 20
        p1 = System.Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / System.Math.PI
        p2 = System.Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / System.Math.PI
        Dim x1, y1 As Integer
        x1 = fx2 + haba * System.Math.Cos(p1 / 180 * System.Math.PI)
        y1 = fy2 + haba * System.Math.Sin(p1 / 180 * System.Math.PI)
        Dim x2, y2 As Integer
        x2 = fx2 + haba * System.Math.Cos(p2 / 180 * System.Math.PI)
        y2 = fy2 + haba * System.Math.Sin(p2 / 180 * System.Math.PI)

        dx = x1 + x2 - fx2
        dy = y1 + y2 - fy2
        g.DrawLine(pen1b, x1, y1, dx, dy)
        g.DrawLine(pen1b, x2, y2, dx, dy)
    End Sub

    ''' <summary>
    ''' Draws on g4 with the same steps as G4rkaku3.
    ''' </summary>
    Public Sub Grkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim p1, p2 As Integer
        Dim dx, dy As Integer
        Dim haba As Integer = 20
        p1 = System.Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / System.Math.PI
        p2 = System.Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / System.Math.PI
        Dim x1, y1 As Integer
        x1 = fx2 + haba * System.Math.Cos(p1 / 180 * System.Math.PI)
        y1 = fy2 + haba * System.Math.Sin(p1 / 180 * System.Math.PI)
        Dim x2, y2 As Integer
        x2 = fx2 + haba * System.Math.Cos(p2 / 180 * System.Math.PI)
        y2 = fy2 + haba * System.Math.Sin(p2 / 180 * System.Math.PI)

        dx = x1 + x2 - fx2
        dy = y1 + y2 - fy2
        g4.DrawLine(pen1b, x1, y1, dx, dy)
        g4.DrawLine(pen1b, x2, y2, dx, dy)
    End Sub

    ''' <summary>
    ''' Rotates (xx, yy) by an degrees about (xx0, yy0) in the xy-plane and passes zz through
    ''' unchanged; zz0 takes no part. The result uses indexes 1 to 3 and leaves index 0 at zero.
    ''' Example: (10,0,5) about the origin by 90 gives (0,10,5) once cos 90° rounds to 0.
    ''' </summary>
    Public Function zturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim kx, ky, kz As Integer
        Dim x(3) As Integer
        kx = xx0 + (xx - xx0) * System.Math.Cos(an * System.Math.PI / 180) - (yy - yy0) * System.Math.Sin(an * System.Math.PI / 180)
        ky = yy0 + (xx - xx0) * System.Math.Sin(an * System.Math.PI / 180) + (yy - yy0) * System.Math.Cos(an * System.Math.PI / 180)
        kz = zz
        x(1) = kx
        x(2) = ky
        x(3) = kz
        Return x
    End Function

    ''' <summary>
    ''' Rotates in the yz-plane about (yy0, zz0), keeping x. It uses the same sign pattern as zturn,
    ''' so a positive an turns y toward z.
    ''' </summary>
    Public Function xturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim kx, ky, kz As Integer
        Dim x(3) As Integer
        ky = yy0 + (yy - yy0) * System.Math.Cos(an * System.Math.PI / 180) - (zz - zz0) * System.Math.Sin(an * System.Math.PI / 180)
        kz = zz0 + (yy - yy0) * System.Math.Sin(an * System.Math.PI / 180) + (zz - zz0) * System.Math.Cos(an * System.Math.PI / 180)
        kx = xx
        x(1) = kx
        x(2) = ky
        x(3) = kz
        Return x
    End Function

    ''' <summary>
    ''' Rotates in the xz-plane about (xx0, zz0), keeping y. The sine sign is flipped relative to
    ''' xturn, so a positive an turns z toward x.
    ''' </summary>
    Public Function yturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim kx, ky, kz As Integer
        Dim x(3) As Integer
        kx = xx0 + (xx - xx0) * System.Math.Cos(an * System.Math.PI / 180) + (zz - zz0) * System.Math.Sin(an * System.Math.PI / 180)
        kz = zz0 - (xx - xx0) * System.Math.Sin(an * System.Math.PI / 180) + (zz - zz0) * System.Math.Cos(an * System.Math.PI / 180)
        ky = yy
        x(1) = kx
        x(2) = ky
        x(3) = kz
        Return x
    End Function
    ''' <summary>
    ''' Composes the three rotations in a fixed order: about z by a3, then about x by a1, then about
    ''' y by a2. Reordering changes the result, because rotations do not commute. Each stage rounds
    ''' to Integer, so small errors can build up across the three steps.
    ''' </summary>
    Public Function Turn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal a1 As Integer, ByVal a2 As Integer, ByVal a3 As Integer) As Integer()
        Dim x(3) As Integer
        Dim y(3) As Integer
        Dim z(3) As Integer
        x = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        y = xturn(xx0, yy0, zz0, x(1), x(2), x(3), a1)
        z = yturn(xx0, yy0, zz0, y(1), y(2), y(3), a2)
        Return z
    End Function


    ''' <summary>
    ''' Returns in indexes 1 and 2 the foot of the perpendicular from (x3, y3) onto the line through
    ''' (x1, y1) and (x2, y2). kc is the numerator of the projection expanded over the squared
    ''' length kb. Example: line (0,0)-(10,0) and point (3,7) give kc = 300 and kb = 100, so kx = 3;
    ''' ky works out to 0, giving (3,0).
    ''' </summary>
    Public Function Tkten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer) As Integer()
        Dim kx, ky As Integer
        Dim k(2) As Integer
        Dim kc As Integer
        kc = (y3 - y1) * (x2 - x1) * (y2 - y1) + x3 * (x2 - x1) * (x2 - x1) + x1 * (y2 - y1) * (y2 - y1)
        Dim kb As Integer
        kb = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        kx = kc / kb
        kc = (x3 - x1) * (y2 - y1) * (x2 - x1) + y3 * (y2 - y1) * (y2 - y1) + y1 * (x2 - x1) * (x2 - x1)
        ' ky is the y part of the same projection. Two equal points make kb zero, the division
        ' NaN, and converting that to Integer raises OverflowException.
        kb = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        ky = kc / kb
        k(1) = kx
        k(2) = ky
        Return k
    End Function

    ''' <summary>
    ''' Returns a second point that, together with (cx, cy), lies on the line through (cx, cy)
    ''' perpendicular to segment (x1,y1)-(x2,y2). Vertical and horizontal segments get a point
    ''' offset by 100 along the other axis. Otherwise it uses the perpendicular slope (x1 - x2)/(y2
    ''' - y1).
    ''' </summary>
    Public Function Suisen(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal cx As Integer, ByVal cy As Integer) As Integer()
        Dim k(2) As Integer
        Dim dx, dy As Integer
        If x1 = x2 Then
            dx = cx + 100
            dy = cy
        ElseIf y1 = y2 Then
            dx = cx
            dy = cy + 100
        Else
            ' The point is placed at whichever of x1, x2 is not cx, so it never coincides with
            ' (cx, cy).
            If x1 = cx Then
                dx = x2
                ' Example: segment (0,0)-(10,10) with (cx,cy) = (5,5) takes the Else branch,
                ' giving dx = 0 and dy = (-10)(-5)/10 + 5 = 10. The line (5,5)-(0,10) has slope
                ' -1, which is perpendicular to slope 1.
                dy = (x1 - x2) * (x2 - cx) / (y2 - y1) + cy
            Else
                dx = x1
                dy = (x1 - x2) * (x1 - cx) / (y2 - y1) + cy
            End If
        End If
        k(1) = dx
        k(2) = dy
        Return k
    End Function


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub

    ''' <summary>
    ''' Problem 1 uses an integer coefficient. Slots 1 to 4 of monkotas receive the answers to parts
    ''' (1) to (4) in the order they are printed.
    ''' </summary>
    Public Sub mon1()
        monnum = 1
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim aa As Integer
        ' aa ends up in ±1..±9 and is never zero, which the later division by gsybb relies on.
        aa = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            aa = -1 * aa
        End If

        monkotas(1) = "y=" + aa.ToString + "x"
        If aa = 1 Then
            monkotas(1) = "y=x"
        End If
        If aa = -1 Then
            monkotas(1) = "y=-x"
        End If

        Dim dx2, dy2 As Integer
        ' dx2 lies in -13..12. monkotas(2) is built with y = aa*dx2 before dy2 is reused for a
        ' separate value in part (3).
        dx2 = rnd.Next(0, 26) - 13
        dy2 = aa * dx2
        monkotas(2) = "y=" + dy2.ToString
        ' dy2 is redrawn in -10..10 as the given y for part (3). Its answer x = dy2/aa is kept as
        ' a fraction.
        dy2 = rnd.Next(0, 21) - 10
        Dim gsyaa, gsybb, gkk As Integer
        gsyaa = dy2
        gsybb = aa
        ' The sign moves to the numerator so the denominator is positive. The reduced form then
        ' prints as a single leading minus.
        If gsybb < 0 Then
            gsybb = -1 * gsybb
            gsyaa = -1 * gsyaa
        End If
        gkk = 1
        Dim ccb As Integer
        ' gkk becomes the largest common divisor up to 100, which covers the largest possible |aa|
        ' of 9. If gsyaa is 0, every ccb divides it, so gkk becomes gsybb and the answer reads
        ' "x=0".
        For ccb = 1 To 100
            If gsyaa Mod ccb = 0 And gsybb Mod ccb = 0 Then
                gkk = ccb
            End If
        Next ccb
        ' Example: dy2 = -6 and aa = -4 become 6 and 4, then gkk = 2, giving "x=#3/2#". With gsybb
        ' = 1 the fraction form is skipped.
        gsyaa = gsyaa / gkk
        gsybb = gsybb / gkk
        Dim mae1 As String
        If gsyaa < 0 Then
            mae1 = "-"
        Else
            mae1 = ""
        End If
        If gsybb = 1 Then
            monkotas(3) = "x=" + gsyaa.ToString
        Else
            monkotas(3) = "x=" + mae1 + "#" + Math.Abs(gsyaa).ToString + "/" + gsybb.ToString + "#"
        End If

        Dim dx3, dy3 As Integer
        ' The point given in the statement must differ from the x asked about in part (2) and from
        ' the reduced numerator from part (3). dx3 lies in -7..8.
        Do
            dx3 = rnd.Next(0, 16) - 7
        Loop Until dx3 <> dx2 And gsyaa <> dx3
        Dim chck3 As String
        chck3 = "x=" + dx3.ToString + "のときy=" + (aa * dx3).ToString

        Dim xbb1, xbb2 As Integer
        Dim ybb1, ybb2 As Integer
        Dim ybbs1, ybbs2 As String
        ' xbb1 lies in -15..-5 and xbb2 sits 5 to 19 above it, so the interval is never empty.
        xbb1 = rnd.Next(0, 11) - 15
        xbb2 = xbb1 + rnd.Next(5, 20)
        ybb1 = aa * xbb1
        ybb2 = aa * xbb2
        ' A negative aa reverses the range, so the endpoints stay in x order but the inequalities
        ' flip. Example: aa = -2 over -10..3 gives "20≧y≧-6".
        If aa > 0 Then
            monkotas(4) = ybb1.ToString + "≦y≦" + ybb2.ToString
        Else
            monkotas(4) = ybb1.ToString + "≧y≧" + ybb2.ToString
        End If

        Dim tame2 As String
        tame2 = "　yはxに比例し," + chck3 + "であった。以下の問いに答えなさい。"

        gyou2(0, 0, "１．", 5)
        gyou2(30, 0, tame2, 20)

        gyou2(20, 100, "(1)", 5)
        gyou2(20, 200, "(2)", 5)
        gyou2(20, 300, "(3)", 5)
        gyou2(20, 400, "(4)", 5)

        gyou2(60, 100, "　yをxの式で表しなさい。", 25)
        gyou2(60, 200, "  x=" + dx2.ToString + "のとき，yの値を求めなさい。", 25)
        gyou2(60, 300, "  y=" + dy2.ToString + "のとき，xの値を求めなさい。", 25)
        gyou2(60, 400, "  xの変域が" + xbb1.ToString + "≦x≦" + xbb2.ToString + "のときのyの変域を求めなさい。", 18)

        ' img is assigned to PictureBox1 only after all gyou2 calls have run.
        PictureBox1.Image = img
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub
    ''' <summary>
    ''' Problem 2 is the fractional-coefficient version of problem 1. Slots 5 to 8 of monkotas hold
    ''' the answers, and every value is reduced with the same trial-divisor loop before formatting.
    ''' </summary>
    Public Sub mon2()
        monnum = 2
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim pa, pb As Integer

        Dim aa As Integer
        aa = rnd.Next(1, 10)
        Dim nom, denom As Integer
        ' Reduces aa/denom and retries while the reduced denominator is 1, so the coefficient is
        ' never a whole number. Example: 6/4 reduces to 3/2 and is kept. 8/4 reduces to 2/1 and
        ' forces another draw, which starts from the reduced aa = 2.
        Do
            denom = rnd.Next(2, 16)
            nom = 1
            Dim acc2 As Integer
            For acc2 = 1 To 15
                If aa Mod acc2 = 0 And denom Mod acc2 = 0 Then
                    nom = acc2
                End If
            Next acc2
            aa = aa / nom
            denom = denom / nom
        Loop While denom = 1
        ' The sign is applied after reduction, so the divisor loops above only ever see positive
        ' values.
        If rnd.Next(0, 2) < 1 Then
            aa = -1 * aa
        End If
        Dim mae1 As String
        If aa < 0 Then
            mae1 = "-"
        Else
            mae1 = ""
        End If
        monkotas(5) = "y=" + mae1 + "#" + Math.Abs(aa).ToString + "/" + denom.ToString + "#x"

        Dim xka, yka As Integer
        Dim xga, yga As Integer
        xka = rnd.Next(0, 21) - 10
        ' Part (2) answer: y = aa*xka/denom. pb is positive, so any minus sign stays in pa, and
        ' Mod gives 0 for exact divisors of negative values as well.
        yga = xka * aa
        pa = yga
        pb = denom
        nom = 1
        For acc2 = 1 To 200
            If pa Mod acc2 = 0 And pb Mod acc2 = 0 Then
                nom = acc2
            End If
        Next acc2
        pa = pa / nom
        pb = pb / nom

        ' xka = 0 makes pa zero, so nom becomes denom and pb becomes 1, giving "y=0".
        If pb = 1 Then
            monkotas(6) = "y=" + pa.ToString
        Else
            If pa < 0 Then
                mae1 = "-"
            Else
                mae1 = ""
            End If
            monkotas(6) = "y=" + mae1 + "#" + Math.Abs(pa).ToString + "/" + pb.ToString + "#"
        End If

        yka = rnd.Next(0, 21) - 10
        ' Part (3) solves x = yka*denom/aa. The sign of aa moves to the numerator before
        ' reduction.
        xga = yka * denom
        pa = xga
        pb = aa
        If pb < 0 Then
            pb = -1 * pb
            pa = -1 * pa
        End If
        nom = 1
        For acc2 = 1 To 200
            If pa Mod acc2 = 0 And pb Mod acc2 = 0 Then
                nom = acc2
            End If
        Next acc2
        pa = pa / nom
        pb = pb / nom
        If pa < 0 Then
            mae1 = "-"
        Else
            mae1 = ""
        End If
        If pb = 1 Then
            monkotas(7) = "x=" + pa.ToString
        Else
            monkotas(7) = "x=" + mae1 + "#" + Math.Abs(pa).ToString + "/" + pb.ToString + "#"
        End If

        Dim xgb, ygb As Integer

        ' The given point uses xgb in -25..0 and must differ from the part (2) x and the reduced
        ' part (3) numerator. Its y value is then reduced like the other answers.
        Do
            xgb = rnd.Next(0, 26) - 25
        Loop Until xka <> xgb And pa <> xgb

        pa = aa * xgb
        pb = denom
        nom = 1
        For acc2 = 1 To 200
            If pa Mod acc2 = 0 And pb Mod acc2 = 0 Then
                nom = acc2
            End If
        Next acc2
        pa = pa / nom
        pb = pb / nom

        Dim chck3, bunsu3 As String
        If pb = 1 Then
            bunsu3 = pa.ToString
        Else
            If pa < 0 Then
                mae1 = "-"
            Else
                mae1 = ""
            End If
            bunsu3 = mae1 + "#" + Math.Abs(pa).ToString + "/" + pb.ToString + "#"
        End If

        chck3 = "x=" + xgb.ToString + "のときy=" + bunsu3


        Dim xbb1, xbb2 As Integer

        ' Range endpoints are each turned into reduced fractions separately. ybbs1 first holds
        ' only the sign and then the whole fraction text.
        xbb1 = rnd.Next(0, 11) - 15
        xbb2 = xbb1 + rnd.Next(5, 20)
        pa = xbb1 * aa
        pb = denom
        nom = 1
        For acc2 = 1 To 200
            If pa Mod acc2 = 0 And pb Mod acc2 = 0 Then
                nom = acc2
            End If
        Next acc2
        pa = pa / nom
        pb = pb / nom
        Dim ybbs1, ybbs2 As String
        If pb = 1 Then
            ybbs1 = pa.ToString
        Else
            If pa < 0 Then
                ybbs1 = "-"
            Else
                ybbs1 = ""
            End If
            ybbs1 = ybbs1 + "#" + Math.Abs(pa).ToString + "/" + pb.ToString + "#"
        End If
        pa = xbb2 * aa
        pb = denom
        nom = 1
        For acc2 = 1 To 200
            If pa Mod acc2 = 0 And pb Mod acc2 = 0 Then
                nom = acc2
            End If
        Next acc2
        pa = pa / nom
        pb = pb / nom
        Dim maex As String
        If pb = 1 Then
            ybbs2 = pa.ToString
        Else
            If pa < 0 Then
                maex = "-"
            Else
                maex = ""
            End If
            ybbs2 = maex + "#" + Math.Abs(pa).ToString + "/" + pb.ToString + "#"
        End If

        ' As in mon1, a negative aa writes the range in x order with reversed inequalities.
        If aa > 0 Then
            monkotas(8) = ybbs1 + "≦y≦" + ybbs2
        Else
            monkotas(8) = ybbs1 + "≧y≧" + ybbs2
        End If

        Dim tame2 As String
        tame2 = "　yはxに比例し，" + chck3 + "であった。以下の問いに答えなさい。"

        gyou2(0, 0, "２．", 5)
        gyou2(30, 0, tame2, 20)

        gyou2(20, 100, "(1)", 5)
        gyou2(20, 200, "(2)", 5)
        gyou2(20, 300, "(3)", 5)
        gyou2(20, 400, "(4)", 5)

        gyou2(60, 100, "　yをxの式で表しなさい。", 25)
        gyou2(60, 200, "  x=" + xka.ToString + "のとき，yの値を求めなさい。", 25)
        gyou2(60, 300, "  y=" + yka.ToString + "のとき，xの値を求めなさい。", 25)
        gyou2(60, 400, "  xの変域が" + xbb1.ToString + "≦x≦" + xbb2.ToString + "のときのyの変域を求めなさい。", 18)

        PictureBox1.Image = img
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()

    End Sub

    ''' <summary>
    ''' Problem 3 builds four word problems, each chosen from three variants. A "○" is appended to
    ''' the answer text in monkotas(9) to (12) exactly when the relation is y = kx. ch is scratch
    ''' storage reused by every variant, so values from one Select do not carry into the next.
    ''' </summary>
    Public Sub mon3()
        Dim ch(3) As Integer
        monnum = 3
        Dim tame2, cc1, cc2, cc3, cc4 As String
        cc1 = ""
        cc2 = ""
        cc3 = ""
        cc4 = ""

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Select Case rnd.Next(0, 3)
            Case 0
                ' Each variant here is a unit price times a quantity, so all three end in "○".
                ch(1) = rnd.Next(70, 100)
                cc1 = "　１Lが" + ch(1).ToString + "円の灯油xLの代金y円"
                monkotas(9) = "y=" + ch(1).ToString + "x   ○"
            Case 1
                ch(1) = rnd.Next(5, 30)
                cc1 = "　１個が" + ch(1).ToString + "円のねじx個の代金y円"
                monkotas(9) = "y=" + ch(1).ToString + "x   ○"

            Case 2
                ch(1) = rnd.Next(5, 11) * 10
                cc1 = "　１@m@が" + ch(1).ToString + "円のホースx@m@の代金y円"
                monkotas(9) = "y=" + ch(1).ToString + "x   ○"

        End Select

        ' Only the second variant is proportional: pages read per day times days. The first and
        ' third subtract from a total and carry no mark.
        Select Case rnd.Next(0, 3)
            Case 0
                ch(1) = rnd.Next(200, 300)
                cc2 = "　" + ch(1).ToString + "ページの本を，xページ読んだときの残りのyページ"
                monkotas(10) = "y=" + ch(1).ToString + "-x"

            Case 1
                ch(1) = rnd.Next(200, 300)
                ch(2) = rnd.Next(10, 30)
                cc2 = "　" + ch(1).ToString + "ページの本を，１日" + ch(2).ToString + "ページずつ読んだとき，x日後に読み終わったyページ"
                monkotas(10) = "y=" + ch(2).ToString + "x   ○"
            Case 2
                ch(1) = rnd.Next(5, 11) * 10
                ch(2) = rnd.Next(10, 30)
                cc2 = "　" + ch(1).ToString + "ページの本を，１日" + ch(2).ToString + "ページずつ読んだとき，x日後の残りのyページ"
                monkotas(10) = "y=" + ch(1).ToString + "-" + ch(2).ToString + "x"
        End Select

        ' Case 1 gives time = distance/speed, written as "#x/k#" and still marked proportional.
        ' Case 2 gives speed = distance/time, which is inverse and unmarked.
        Select Case rnd.Next(0, 3)
            Case 0
                ch(1) = rnd.Next(80, 150)
                cc3 = "　分速" + ch(1).ToString + "@m@の速さで進んだとき，x分後に進んだ距離y@m@"
                monkotas(11) = "y=" + ch(1).ToString + "x  ○"
            Case 1
                ch(1) = rnd.Next(40, 60)
                cc3 = "　時速" + ch(1).ToString + "@km@で走行している車が，x@km@離れたところに着くまでにかかるy時間"
                monkotas(11) = "y=#x/" + ch(1).ToString + "#  ○"
            Case 2
                ' rnd.Next(10, 11) can only return 10, so the distance here is always 100.
                ch(1) = rnd.Next(10, 11) * 10
                ch(2) = rnd.Next(10, 30)
                cc3 = "　距離" + ch(1).ToString + "@km@をx時間で進んだときの速さ時速y@km@"
                monkotas(11) = "y=#" + ch(1).ToString + "/x#"

        End Select

        Select Case rnd.Next(0, 3)
            Case 0
                ch(1) = rnd.Next(5, 20)
                cc4 = "　底辺がx@cm@，高さ" + ch(1).ToString + "@cm@の三角形の面積y@cm@^"
                ' The area is h*x/2. An even height reduces to an integer coefficient, for example
                ' h = 8 gives "y=4x", and an odd height keeps "/2".
                If ch(1) Mod 2 = 0 Then
                    ch(1) = ch(1) / 2
                    monkotas(12) = "y=" + ch(1).ToString + "x  ○"
                Else

                    monkotas(12) = "y=#" + ch(1).ToString + "/2#x  ○"
                End If



            Case 1
                ch(1) = rnd.Next(5, 10)
                ch(2) = rnd.Next(10, 20)
                cc4 = "　横が" + ch(1).ToString + "@cm@，縦が" + ch(2).ToString + "@cm@，高さがx@cm@の直方体の体積y@cm@~"
                monkotas(12) = "y=" + (ch(1) * ch(2)).ToString + "x  ○"

            Case 2
                ' The area is even, from 10 to 60. Height y = 2*area/x is inverse, so no mark is
                ' added.
                ch(1) = rnd.Next(5, 31) * 2
                cc4 = "　面積" + ch(1).ToString + "@cm@^，底辺がx@cm@の三角形の高さy@cm@"
                monkotas(12) = "y=#" + (ch(1) * 2).ToString + "/x#"

        End Select
        ' Unlike mon1 and mon2, img is assigned before the text is laid out.
        PictureBox1.Image = img
        tame2 = "　次の(1)～(4)について，yをxの式で表し，yがxに比例しているとき○を付けなさい。"
        gyou2(0, 0, "３．", 5)
        gyou2(30, 0, tame2, 20)

        gyou2(20, 120, "(1)", 5)
        gyou2(20, 240, "(2)", 5)
        gyou2(20, 360, "(3)", 5)
        gyou2(20, 480, "(4)", 5)
        gyou2(60, 120, cc1, 18)
        gyou2(60, 240, cc2, 18)
        gyou2(60, 360, cc3, 18)
        gyou2(60, 480, cc4, 18)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub

    ''' <summary>
    ''' Problem 4 follows the same pattern as problem 3, with answers in monkotas(13) to (16). It
    ''' mixes proportional cases with linear relations that have a constant term and carry no "○".
    ''' </summary>
    Public Sub mon4()
        Dim ch(3) As Integer
        monnum = 4
        Dim tame2 As String
        Dim cc1, cc2, cc3, cc4 As String
        Dim denom, nom, memo As Integer
        cc1 = ""
        cc2 = ""
        cc3 = ""
        cc4 = ""

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Select Case rnd.Next(0, 3)
            Case 0
                ' The price is ch(1) yen per 100 g, so y = ch(1)/100 · x, reduced by the largest
                ' common divisor up to 100. Example: 120 gives memo = 20, which prints "#6/5#".
                ch(1) = rnd.Next(100, 150)
                cc1 = "　100@g@" + ch(1).ToString + "円の豚肉x@g@の代金y円"
                denom = ch(1)
                nom = 100
                memo = 1
                For cc1a = 1 To 100
                    If denom Mod cc1a = 0 And nom Mod cc1a = 0 Then
                        memo = cc1a
                    End If
                Next cc1a
                denom = denom / memo
                nom = nom / memo
                If nom = 1 Then

                    monkotas(13) = "y=" + denom.ToString + "x   ○"
                Else
                    monkotas(13) = "y=#" + denom.ToString + "/" + nom.ToString + "#x   ○"
                End If
            Case 1
                ch(1) = rnd.Next(5, 15) * 10
                cc1 = "　5個" + ch(1).ToString + "円のチョコレートx個の代金y円"

                ' ch(1) is a multiple of 10, so ch(1)/5 is a whole number even though "/" yields
                ' Double. For example, 70 gives 14.
                monkotas(13) = "y=" + (ch(1) / 5).ToString + "x   ○"
            Case 2
                ch(1) = rnd.Next(5, 21)
                cc1 = "　海抜0@m@で" + ch(1).ToString + "℃の地点で，高さが100@m@高くなる毎に0.6℃温度が下がるとき，高さx@m@のところの温度y℃"

                ' The temperature falls 0.6 per 100 m, or 0.006 per metre, and starts at ch(1).
                ' The constant term is why there is no "○".
                monkotas(13) = "y=-0.006x+" + ch(1).ToString

        End Select

        Select Case rnd.Next(0, 2)
            Case 0
                ch(1) = rnd.Next(5, 11) * 10
                ch(2) = rnd.Next(2, 6) * 100
                cc2 = "　使用料が2時間まで" + ch(2).ToString + "円で，その後1時間増す毎に" + ch(1).ToString + "円使用料が加算されるとき使用時間x時間の使用料y円(x≧2)"

                ' The fee is fixed up to 2 hours and then rises per hour, so the answer is linear
                ' with an offset and unmarked (valid for x ≥ 2).
                monkotas(14) = "y=" + ch(1).ToString + "(x-2)+" + ch(2).ToString

            Case 1
                ch(1) = rnd.Next(1, 6)
                cc2 = "　１分間に" + ch(1).ToString + "ℓの水が減るとき，x分間に減った水の量yℓ"

                monkotas(14) = "y=" + ch(1).ToString + "x   ○"
                ' A coefficient of 1 is written as "y=x" rather than "y=1x".
                If ch(1) = 1 Then
                    monkotas(14) = "y=x   ○"
                End If
        End Select

        Select Case rnd.Next(0, 3)
            Case 0
                ch(1) = rnd.Next(80, 150)
                cc3 = "　分速" + ch(1).ToString + "@m@の速さで進んだとき，x時間で進んだ距離y@m@"
                ' The speed is per minute and x is in hours, so the coefficient is ch(1)*60. For
                ' example, 100 gives "y=6000x".
                monkotas(15) = "y=" + (ch(1) * 60).ToString + "x  ○"
            Case 1
                ch(1) = rnd.Next(8, 15) * 10
                cc3 = "　分速" + ch(1).ToString + "@m@で進んだとき，x@km@離れたところに着くまでにかかった時間y分"

                ' The time in minutes is 1000x/ch(1) because x is in km. Example: ch(1) = 120
                ' shares 40 with 1000, giving "#25/3#".
                denom = 1000
                nom = ch(1)
                memo = 1
                For cc1a = 1 To 200
                    If denom Mod cc1a = 0 And nom Mod cc1a = 0 Then
                        memo = cc1a
                    End If
                Next cc1a
                denom = denom / memo
                nom = nom / memo
                If nom = 1 Then

                    monkotas(15) = "y=" + denom.ToString + "x  ○"
                Else
                    monkotas(15) = "y=#" + denom.ToString + "/" + nom.ToString + "#x　○"
                End If

            Case 2
                ' rnd.Next(10, 11) can only return 10, so the total distance is always 100 and the
                ' remainder 100 - ch(2)x is unmarked.
                ch(1) = rnd.Next(10, 11) * 10
                ch(2) = rnd.Next(2, 10)
                cc3 = "　距離" + ch(1).ToString + "@km@を時速" + ch(2).ToString + "@km@で進んだときの残りの距離y@km@"
                monkotas(15) = "y=" + ch(1).ToString + "-" + ch(2).ToString + "x"

        End Select

        Select Case rnd.Next(0, 3)
            Case 0
                ch(1) = rnd.Next(5, 20)
                cc4 = "　横がx@cm@，高さ" + ch(1).ToString + "@cm@の長方形の周囲の長さy@cm@"
                ' The perimeter is 2x + 2h, which is linear with a constant, so it carries no
                ' mark.
                monkotas(16) = "y=2x+" + (2 * ch(1)).ToString


            Case 1
                ch(1) = rnd.Next(5, 10)
                cc4 = "　底辺が" + ch(1).ToString + "@cm@，高さがx@cm@の平行四辺形の面積y@cm@^"
                monkotas(16) = "y=" + ch(1).ToString + "x  ○"


            Case 2
                ch(1) = rnd.Next(5, 11)
                ' The two bases are forced to differ so the trapezoid is not a rectangle.
                Do
                    ch(2) = rnd.Next(5, 11)
                Loop While ch(1) = ch(2)
                cc4 = "　上底が" + ch(1).ToString + "@cm@，下底が" + ch(2).ToString + "@cm@，高さがx@cm@の台形の面積y@cm@^"

                ' The area is (a+b)/2 · x. An even sum gives an integer, for example 5 and 9 give
                ' "7x", and an odd sum keeps "/2", for example 5 and 8 give "#13/2#".
                If (ch(1) + ch(2)) Mod 2 = 0 Then
                    monkotas(16) = "y=" + ((ch(1) + ch(2)) / 2).ToString + "x　○　"

                Else
                    monkotas(16) = "y=#" + (ch(1) + ch(2)).ToString + "/2#x  ○"
                End If


        End Select

        PictureBox1.Image = img
        tame2 = "　次の(1)～(4)について，yをxの式で表し，yがxに比例しているとき○を付けなさい。"
        gyou2(0, 0, "４．", 5)
        gyou2(30, 0, tame2, 20)

        gyou2(20, 120, "(1)", 5)
        gyou2(20, 240, "(2)", 5)
        gyou2(20, 360, "(3)", 5)
        gyou2(20, 480, "(4)", 5)

        gyou2(60, 120, cc1, 18)
        gyou2(60, 240, cc2, 18)
        gyou2(60, 360, cc3, 18)
        gyou2(60, 480, cc4, 18)


    End Sub


    ''' <summary>
    ''' Button5 routes to mon5 in the same way the other buttons route to their monN routine.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub
End Class
