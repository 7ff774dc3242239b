' Draws right-angle marks, rotates 3D integer points about axis-parallel lines, finds
' perpendicular points, and builds an inequality worksheet on number lines. The drawing routines
' share the form's graphics surfaces (g, g3, g4), the pens pen1b and pen3b and the random source
' rnd. mon1 clears and redraws the whole worksheet, fills monkotas(1) to monkotas(5) with the
' answer text, and shows the result through PictureBox1 and PictureBox3. The point helpers return
' arrays that use index 1 onward and leave index 0 unused, so callers read (1), (2) and (3).
Imports System.Drawing.Imaging
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marks a right angle at vertex (fx2, fy2) between the rays to (fx1, fy1) and (fx3, fy3), on
    ''' g4. It steps 20 px along each ray and joins both points to the fourth corner of that
    ''' parallelogram. For vertex (100,100), p1 (200,100) and p3 (100,0), the angles are 0 and -90,
    ''' which gives (120,100), (100,80) and the corner (120,80).
    ''' </summary>
    Public Sub G4rkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, fy2 As Integer, fx3 As Integer, fy3 As Integer) '黒い直角
        Dim kaku1, kaku2 As Integer
        Dim d As Integer = 20
        ' kaku1 and kaku2 are Integer, so both ray angles are rounded to whole degrees before the
        ' cosine and sine are taken.
        kaku1 = Math.Atan2((fy1 - fy2), (fx1 - fx2)) * 180 / Math.PI
        kaku2 = Math.Atan2((fy3 - fy2), (fx3 - fx2)) * 180 / Math.PI
        Dim x1 As Integer = fx2 + d * Math.Cos(kaku1 / 180 * Math.PI)
        Dim x2, x3 As Integer
        Dim y1 As Integer = fy2 + d * Math.Sin(kaku1 / 180 * Math.PI)
        x2 = fx2 + d * Math.Cos(kaku2 / 180 * Math.PI)
        Dim y2 As Integer = fy2 + d * Math.Sin(kaku2 / 180 * Math.PI)
        ' The corner is the vertex offset by both 20 px steps together, so the two drawn lines
        ' close the small square against the rays.
        x3 = x1 + x2 - fx2
        Dim y3 As Integer = y1 + y2 - fy2
        g4.DrawLine(pen1b, x1, y1, x3, y3)
        g4.DrawLine(pen1b, x2, y2, x3, y3)
    End Sub
    ''' <summary>
    ''' Uses the same construction as G4rkaku3 but draws on g instead of g4.
    ''' </summary>
    Public Sub rkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, fy2 As Integer, fx3 As Integer, fy3 As Integer) '直角
        Dim kaku1, kaku2 As Integer
        Dim d As Integer = 20
        kaku1 = Math.Atan2((fy1 - fy2), (fx1 - fx2)) * 180 / Math.PI
        kaku2 = Math.Atan2((fy3 - fy2), (fx3 - fx2)) * 180 / Math.PI
        Dim x1 As Integer = fx2 + d * Math.Cos(kaku1 / 180 * Math.PI)
        Dim x2, x3 As Integer
        Dim y1 As Integer = fy2 + d * Math.Sin(kaku1 / 180 * Math.PI)
        x2 = fx2 + d * Math.Cos(kaku2 / 180 * Math.PI)
        Dim y2 As Integer = fy2 + d * Math.Sin(kaku2 / 180 * Math.PI)
        x3 = x1 + x2 - fx2
        Dim y3 As Integer = y1 + y2 - fy2
        g.DrawLine(pen1b, x1, y1, x3, y3)
        g.DrawLine(pen1b, x2, y2, x3, y3)
    End Sub
    ''' <summary>
    ''' Has a body identical to G4rkaku3: it draws with pen1b on g4.
    ''' </summary>
    Public Sub Grkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, fy2 As Integer, fx3 As Integer, fy3 As Integer) '灰色直角
        Dim kaku1, kaku2 As Integer
        Dim d As Integer = 20
        kaku1 = Math.Atan2((fy1 - fy2), (fx1 - fx2)) * 180 / Math.PI
        kaku2 = Math.Atan2((fy3 - fy2), (fx3 - fx2)) * 180 / Math.PI
        Dim x1 As Integer = fx2 + d * Math.Cos(kaku1 / 180 * Math.PI)
        Dim x2, x3 As Integer
        Dim y1 As Integer = fy2 + d * Math.Sin(kaku1 / 180 * Math.PI)
        x2 = fx2 + d * Math.Cos(kaku2 / 180 * Math.PI)
        Dim y2 As Integer = fy2 + d * Math.Sin(kaku2 / 180 * Math.PI)
        x3 = x1 + x2 - fx2
        Dim y3 As Integer = y1 + y2 - fy2
        g4.DrawLine(pen1b, x1, y1, x3, y3)
        g4.DrawLine(pen1b, x2, y2, x3, y3)
    End Sub

    ''' <summary>
    ''' Rotates (xx, yy, zz) by an degrees about the line through (xx0, yy0) parallel to the z axis,
    ''' and leaves z unchanged. Each result is rounded to Integer, so repeated rotations pile up
    ''' rounding error.
    ''' </summary>
    Function zturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, an As Integer) As Integer()
        Dim x1, y1, z1 As Integer
        Dim Tu(3) As Integer

        x1 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        y1 = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        z1 = zz
        Tu(1) = x1
        Tu(2) = y1
        Tu(3) = z1
        Return Tu
    End Function
    ''' <summary>
    ''' Rotates about the line through (yy0, zz0) parallel to the x axis. The local x1 holds the
    ''' rotated z, and z1 holds the unchanged x, so Tu still comes back in x, y, z order.
    ''' </summary>
    Function xturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, an As Integer) As Integer()
        Dim x1, y1, z1 As Integer
        Dim Tu(3) As Integer

        y1 = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        x1 = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        z1 = xx
        Tu(1) = z1
        Tu(2) = y1
        Tu(3) = x1
        Return Tu
    End Function
    ''' <summary>
    ''' Rotates about the line through (xx0, zz0) parallel to the y axis and keeps y as it is. The
    ''' sine signs are the reverse of xturn and zturn, which matches the usual right-handed y-axis
    ''' rotation.
    ''' </summary>
    Function yturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, an As Integer) As Integer()
        Dim x1, y1, z1 As Integer
        Dim Tu(3) As Integer

        x1 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        z1 = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        y1 = yy
        Tu(1) = x1
        Tu(2) = y1
        Tu(3) = z1
        Return Tu
    End Function
    ''' <summary>
    ''' Applies the z rotation (a3) first, then x (a1), then y (a2). Each step takes the previous
    ''' result as its input, and rotations do not commute, so changing this order changes the point.
    ''' </summary>
    Function Turn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, a1 As Integer, a2 As Integer, a3 As Integer) As Integer()
        Dim Tu1(3), Tu2(3), Tu3(3) As Integer
        Tu1 = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        Tu2 = xturn(xx0, yy0, zz0, Tu1(1), Tu1(2), Tu1(3), a1)
        Tu3 = yturn(xx0, yy0, zz0, Tu2(1), Tu2(2), Tu2(3), a2)

        Return Tu3

    End Function
    ''' <summary>
    ''' Returns the foot of the perpendicular from (x3, y3) onto the line through (x1, y1) and (x2,
    ''' y2), as in Keta(1) = x and Keta(2) = y. It uses the projection formula multiplied through by
    ''' the squared length. For the line (0,0)-(10,0) and the point (3,5): bb = 300 and bb2 = 100,
    ''' which gives x = 3, and y works out to 0.
    ''' </summary>
    Function Tkten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer) As Integer()
        Dim ss1, ss2 As Integer
        Dim Keta(2) As Integer
        Dim bb, bb2 As Integer
        bb = (y3 - y1) * (x2 - x1) * (y2 - y1) + x3 * (x2 - x1) * (x2 - x1) + x1 * (y2 - y1) * (y2 - y1)
        bb2 = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        ' bb2 is the squared distance between the two line points. It is zero when they coincide,
        ' so callers must pass two distinct points.
        ss1 = bb / bb2
        ' y is the y part of the same projection, so a vertical line needs no special case.
        bb = (x3 - x1) * (y2 - y1) * (x2 - x1) + y3 * (y2 - y1) * (y2 - y1) + y1 * (x2 - x1) * (x2 - x1)
        bb2 = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        ss2 = bb / bb2
        Keta(1) = ss1
        Keta(2) = ss2
        Return Keta

    End Function
    ''' <summary>
    ''' Returns a second point on the line through (cx, cy) that is perpendicular to the line (x1,
    ''' y1)-(x2, y2). The caller can draw that perpendicular from it.
    ''' </summary>
    Public Function Suisen(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, cx As Integer, cy As Integer) As Integer()
        Dim i(2) As Integer
        Dim x3, y3 As Integer
        ' A vertical line has a horizontal perpendicular, so the point lies 100 px to the right of
        ' (cx, cy).
        If x1 = x2 Then
            x3 = cx + 100
            y3 = cy
        ElseIf y1 = y2 Then
            x3 = cx
            y3 = cy + 100

        Else
            ' Uses x2 when x1 equals cx, so the point returned is not (cx, cy) itself. y1 = y2 is
            ' handled above, so y2 - y1 is not zero here.
            If x1 = cx Then
                x3 = x2
                ' The perpendicular slope is (x1 - x2) / (y2 - y1). For the line (0,0)-(10,10)
                ' with c = (5,5), the other branch gives (0, 10).
                y3 = ((x1 - x2) * (x2 - cx) / (y2 - y1)) + cy
            Else
                x3 = x1
                y3 = ((x1 - x2) * (x1 - cx) / (y2 - y1)) + cy

            End If
        End If
        i(1) = x3
        i(2) = y3
        Return i
    End Function


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub

    ''' <summary>
    ''' Builds problem set 1. It draws five number lines and marks a random range on each, with a
    ''' closed dot for an included end and an open dot for an excluded one. The matching inequality
    ''' goes into monkotas.
    ''' </summary>
    Public Sub mon1()
        Dim x(10), xx(10) As Integer
        Dim ch1 As Integer
        Dim i As Integer
        Dim MonAll As String
        monnum = 1
        ' Clears PictureBox3 to white before PictureBox1's drawing is rebuilt.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' Number line i sits at y = 24 + 100i (124 to 524). Tick index k sits at pixel 65 + 38k
        ' and stands for the value k - 7. For example, k = 9 is the value 2 at pixel 407.
        For i = 1 To 5
            g.DrawLine(pen1b, 80, 24 + 100 * i, 580, 24 + 100 * i)
            For ch1 = 1 To 13
                g.DrawLine(pen1b, 65 + ch1 * 38, 24 + 100 * i - 6, 65 + ch1 * 38, 24 + 100 * i + 6)
            Next
            ' This taller mark at 331 px is tick 7, the zero point.
            g.DrawLine(pen1b, 331, 24 + 100 * i - 8, 331, 24 + 100 * i + 8)

            ' Negative labels start 5 px further left than labels 0 to 6, which allows for their
            ' minus sign.
            For ch1 = 1 To 13
                If ch1 > 6 Then
                    g.DrawString((ch1 - 7).ToString, fntt, Brushes.Black, 60 + ch1 * 38, 33 + 100 * i)
                Else
                    g.DrawString((ch1 - 7).ToString, fntt, Brushes.Black, 55 + ch1 * 38, 33 + 100 * i)
                End If

            Next

        Next
        x(1) = rnd.Next(0, 13) + 1
        Select Case rnd.Next(0, 2)
            Case 0
                g.DrawLine(pen3b, 80, 124, x(1) * 38 + 65, 124)
                g.FillEllipse(Brushes.Black, x(1) * 38 + 65 - 4, 120, 8, 8)
                monkotas(1) = "x≦" + (x(1) - 7).ToString
            Case 1
                g.DrawLine(pen3b, 80, 124, x(1) * 38 + 65, 124)
                ' The white fill goes down before the outline so that it hides the ray under the
                ' dot, which leaves an open circle.
                g.FillEllipse(Brushes.White, x(1) * 38 + 65 - 4, 120, 8, 8)
                g.DrawArc(pen1b, 65 + x(1) * 38 - 4, 120, 8, 8, 0, 360)

                monkotas(1) = "x＜" + (x(1) - 7).ToString
        End Select
        x(2) = rnd.Next(0, 13) + 1
        Select Case rnd.Next(0, 2)
            Case 0
                g.DrawLine(pen3b, 580, 224, x(2) * 38 + 65, 224)
                g.FillEllipse(Brushes.Black, x(2) * 38 + 65 - 4, 220, 8, 8)
                monkotas(2) = "x≧" + (x(2) - 7).ToString
            Case 1
                g.DrawLine(pen3b, 580, 224, x(2) * 38 + 65, 224)
                g.FillEllipse(Brushes.White, x(2) * 38 + 65 - 4, 220, 8, 8)
                g.DrawArc(pen1b, 65 + x(2) * 38 - 4, 220, 8, 8, 0, 360)
                monkotas(2) = "x＞" + (x(2) - 7).ToString

        End Select
        ' The left end is drawn first, then xx is redrawn until it lies to its right. That keeps
        ' the segment at positive length and keeps the smaller value written first.
        x(3) = rnd.Next(0, 12) + 1
        Do
            xx(3) = rnd.Next(0, 13) + 1
        Loop Until x(3) < xx(3)
        g.DrawLine(pen3b, x(3) * 38 + 65, 324, xx(3) * 38 + 65, 324)
        ' Each of the four cases picks closed or open dots for the two ends. For example, ends 4
        ' and 9 in case 1 give "-3＜x≦2".
        Select Case rnd.Next(0, 4)
            Case 0
                g.FillEllipse(Brushes.Black, x(3) * 38 + 65 - 4, 320, 8, 8)
                g.FillEllipse(Brushes.Black, xx(3) * 38 + 65 - 4, 320, 8, 8)
                monkotas(3) = (x(3) - 7).ToString + "≦x≦" + (xx(3) - 7).ToString
            Case 1
                g.FillEllipse(Brushes.White, x(3) * 38 + 65 - 4, 320, 8, 8)
                g.DrawArc(pen1b, 65 + x(3) * 38 - 4, 320, 8, 8, 0, 360)
                g.FillEllipse(Brushes.Black, xx(3) * 38 + 65 - 4, 320, 8, 8)
                monkotas(3) = (x(3) - 7).ToString + "＜x≦" + (xx(3) - 7).ToString
            Case 2
                g.FillEllipse(Brushes.Black, x(3) * 38 + 65 - 4, 320, 8, 8)
                g.FillEllipse(Brushes.White, xx(3) * 38 + 65 - 4, 320, 8, 8)
                g.DrawArc(pen1b, 65 + xx(3) * 38 - 4, 320, 8, 8, 0, 360)
                monkotas(3) = (x(3) - 7).ToString + "≦x＜" + (xx(3) - 7).ToString

            Case 3
                g.FillEllipse(Brushes.White, x(3) * 38 + 65 - 4, 320, 8, 8)
                g.DrawArc(pen1b, 65 + x(3) * 38 - 4, 320, 8, 8, 0, 360)
                g.FillEllipse(Brushes.White, xx(3) * 38 + 65 - 4, 320, 8, 8)
                g.DrawArc(pen1b, 65 + xx(3) * 38 - 4, 320, 8, 8, 0, 360)

                monkotas(3) = (x(3) - 7).ToString + "＜x＜" + (xx(3) - 7).ToString

        End Select
        x(4) = rnd.Next(0, 12) + 1
        Do
            xx(4) = rnd.Next(0, 13) + 1
        Loop Until x(4) < xx(4)
        g.DrawLine(pen3b, x(4) * 38 + 65, 424, xx(4) * 38 + 65, 424)
        Select Case rnd.Next(0, 4)
            Case 0
                g.FillEllipse(Brushes.Black, x(4) * 38 + 65 - 4, 420, 8, 8)
                g.FillEllipse(Brushes.Black, xx(4) * 38 + 65 - 4, 420, 8, 8)
                monkotas(4) = (x(4) - 7).ToString + "≦x≦" + (xx(4) - 7).ToString
            Case 1
                g.FillEllipse(Brushes.White, x(4) * 38 + 65 - 4, 420, 8, 8)
                g.DrawArc(pen1b, 65 + x(4) * 38 - 4, 420, 8, 8, 0, 360)
                g.FillEllipse(Brushes.Black, xx(4) * 38 + 65 - 4, 420, 8, 8)
                monkotas(4) = (x(4) - 7).ToString + "＜x≦" + (xx(4) - 7).ToString
            Case 2
                g.FillEllipse(Brushes.Black, x(4) * 38 + 65 - 4, 420, 8, 8)
                g.FillEllipse(Brushes.White, xx(4) * 38 + 65 - 4, 420, 8, 8)
                g.DrawArc(pen1b, 65 + xx(4) * 38 - 4, 420, 8, 8, 0, 360)
                monkotas(4) = (x(4) - 7).ToString + "≦x＜" + (xx(4) - 7).ToString

            Case 3
                g.FillEllipse(Brushes.White, x(4) * 38 + 65 - 4, 420, 8, 8)
                g.DrawArc(pen1b, 65 + x(4) * 38 - 4, 420, 8, 8, 0, 360)
                g.FillEllipse(Brushes.White, xx(4) * 38 + 65 - 4, 420, 8, 8)
                g.DrawArc(pen1b, 65 + xx(4) * 38 - 4, 420, 8, 8, 0, 360)

                monkotas(4) = (x(4) - 7).ToString + "＜x＜" + (xx(4) - 7).ToString

        End Select
        x(5) = rnd.Next(0, 12) + 1
        Do
            xx(5) = rnd.Next(0, 13) + 1
        Loop Until x(5) < xx(5)
        g.DrawLine(pen3b, x(5) * 38 + 65, 524, xx(5) * 38 + 65, 524)
        Select Case rnd.Next(0, 4)
            Case 0
                g.FillEllipse(Brushes.Black, x(5) * 38 + 65 - 4, 520, 8, 8)
                g.FillEllipse(Brushes.Black, xx(5) * 38 + 65 - 4, 520, 8, 8)
                monkotas(5) = (x(5) - 7).ToString + "≦x≦" + (xx(5) - 7).ToString
            Case 1
                g.FillEllipse(Brushes.White, x(5) * 38 + 65 - 4, 520, 8, 8)
                g.DrawArc(pen1b, 65 + x(5) * 38 - 4, 520, 8, 8, 0, 360)
                g.FillEllipse(Brushes.Black, xx(5) * 38 + 65 - 4, 520, 8, 8)
                monkotas(5) = (x(5) - 7).ToString + "＜x≦" + (xx(5) - 7).ToString
            Case 2
                g.FillEllipse(Brushes.Black, x(5) * 38 + 65 - 4, 520, 8, 8)
                g.FillEllipse(Brushes.White, xx(5) * 38 + 65 - 4, 520, 8, 8)
                g.DrawArc(pen1b, 65 + xx(5) * 38 - 4, 520, 8, 8, 0, 360)

                monkotas(5) = (x(5) - 7).ToString + "≦x＜" + (xx(5) - 7).ToString

            Case 3
                g.FillEllipse(Brushes.White, x(5) * 38 + 65 - 4, 520, 8, 8)
                g.DrawArc(pen1b, 65 + x(5) * 38 - 4, 520, 8, 8, 0, 360)
                g.FillEllipse(Brushes.White, xx(5) * 38 + 65 - 4, 520, 8, 8)
                g.DrawArc(pen1b, 65 + xx(5) * 38 - 4, 520, 8, 8, 0, 360)

                monkotas(5) = (x(5) - 7).ToString + "＜x＜" + (xx(5) - 7).ToString

        End Select


        ' img is assigned only after all five lines are drawn, so PictureBox1 shows the finished
        ' sheet.
        PictureBox1.Image = img


        ' The instruction text asks the student to express each number-line range as an
        ' inequality. The gyou2 calls below step their y argument by 100, matching the spacing of
        ' the number lines.
        MonAll = "　次の数直線の変域を不等号を使って表しなさい。"
        gyou2(0, 0, "１．", 5)
        gyou2(30, 0, MonAll, 20)
        gyou2(20, 100, "(1)", 5)


        gyou2(20, 200, "(2)", 5)

        gyou2(20, 300, "(3)", 5)

        gyou2(20, 400, "(4)", 5)

        gyou2(20, 500, "(5)", 5)

    End Sub

    ''' <summary>
    ''' Button2 starts problem set 2 through mon2.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub
End Class
