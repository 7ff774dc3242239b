' Generates inverse-proportion exercises as drawn images, alongside integer geometry helpers. The
' geometry routines work only on integer coordinates. Three routines draw a corner mark at a
' vertex. Rotation functions turn a 3D point about axes through a centre. Tkten and Suisen build
' perpendiculars to a line. Each button handler calls a mon routine, which picks a random
' proportionality constant, draws a problem through g and gyou2, and stores answer strings in
' monkotas for the same problem. Every fraction is reduced by trying each divisor up to a fixed
' bound and keeping the largest that divides both parts.
Imports System.Drawing.Drawing2D
Partial Public Class Form51
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a corner mark at vertex (fx2,Fy2) between the rays toward (fx1,fy1) and (fx3,fy3). It
    ''' takes points 20 pixels along each ray and joins both to a fourth corner. For rays that are
    ''' not perpendicular the mark is a parallelogram rather than a square. The mark is drawn on g4.
    ''' </summary>
    Sub G4rkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, Fy2 As Integer, fx3 As Integer, fy3 As Integer)
        Dim ax As Integer
        Dim bx As Integer
        Dim dw As Integer = 20
        ' Assigning the Atan2 result to an Integer rounds each ray direction to a whole degree
        ' before the offsets are computed, so the mark can deviate slightly from the true ray.
        ax = Math.Atan2(fy1 - Fy2, fx1 - fx2) * 180 / Math.PI
        bx = Math.Atan2(fy3 - Fy2, fx3 - fx2) * 180 / Math.PI
        Dim cx1 As Integer = fx2 + dw * Math.Cos(ax / 180 * Math.PI)
        Dim cx2 As Integer
        Dim cy1 As Integer = Fy2 + dw * Math.Sin(ax / 180 * Math.PI)
        Dim Cy2 As Integer
        cx2 = fx2 + dw * Math.Cos(bx / 180 * Math.PI)
        Cy2 = Fy2 + dw * Math.Sin(bx / 180 * Math.PI)
        ' The fourth corner completes the parallelogram formed by the vertex and the two offset
        ' points. For example, vertex (100,100) with rays toward (200,100) and (100,0) gives
        ' angles 0 and -90. The offset points are then (120,100) and (100,80), and the corner is
        ' (120,80).
        Dim cx3 As Integer = cx1 + cx2 - fx2
        Dim cy3 As Integer = cy1 + Cy2 - Fy2
        g4.DrawLine(pen1b, cx1, cy1, cx3, cy3)
        g4.DrawLine(pen1b, cx2, Cy2, cx3, cy3)
    End Sub
    ''' <summary>
    ''' Uses the same corner construction as G4rkaku3, but draws the two segments on g.
    ''' </summary>
    Sub rkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, Fy2 As Integer, fx3 As Integer, fy3 As Integer)
        Dim ax As Integer
        Dim bx As Integer
        Dim dw As Integer = 20
        ax = Math.Atan2(fy1 - Fy2, fx1 - fx2) * 180 / Math.PI
        bx = Math.Atan2(fy3 - Fy2, fx3 - fx2) * 180 / Math.PI
        Dim cx1 As Integer = fx2 + dw * Math.Cos(ax / 180 * Math.PI)
        Dim cx2 As Integer
        Dim cy1 As Integer = Fy2 + dw * Math.Sin(ax / 180 * Math.PI)
        Dim Cy2 As Integer
        cx2 = fx2 + dw * Math.Cos(bx / 180 * Math.PI)
        Cy2 = Fy2 + dw * Math.Sin(bx / 180 * Math.PI)
        Dim cx3 As Integer = cx1 + cx2 - fx2
        Dim cy3 As Integer = cy1 + Cy2 - Fy2
        g.DrawLine(pen1b, cx1, cy1, cx3, cy3)
        g.DrawLine(pen1b, cx2, Cy2, cx3, cy3)
    End Sub
    ''' <summary>
    ''' Uses the same corner construction as G4rkaku3 and also draws on g4.
    ''' </summary>
    Sub Grkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, Fy2 As Integer, fx3 As Integer, fy3 As Integer)
        Dim ax As Integer
        Dim bx As Integer
        Dim dw As Integer = 20
        ax = Math.Atan2(fy1 - Fy2, fx1 - fx2) * 180 / Math.PI
        bx = Math.Atan2(fy3 - Fy2, fx3 - fx2) * 180 / Math.PI
        Dim cx1 As Integer = fx2 + dw * Math.Cos(ax / 180 * Math.PI)
        Dim cx2 As Integer
        Dim cy1 As Integer = Fy2 + dw * Math.Sin(ax / 180 * Math.PI)
        Dim Cy2 As Integer
        cx2 = fx2 + dw * Math.Cos(bx / 180 * Math.PI)
        Cy2 = Fy2 + dw * Math.Sin(bx / 180 * Math.PI)
        Dim cx3 As Integer = cx1 + cx2 - fx2
        Dim cy3 As Integer = cy1 + Cy2 - Fy2
        g4.DrawLine(pen1b, cx1, cy1, cx3, cy3)
        g4.DrawLine(pen1b, cx2, Cy2, cx3, cy3)
    End Sub

    ''' <summary>
    ''' Rotates (xx,yy) by an degrees about (xx0,yy0) in the xy plane and keeps z. The result goes
    ''' into indices 1 to 3 of a four-element array. Each coordinate is rounded to Integer on
    ''' assignment. Example: centre (0,0), point (10,0), an=90 gives (0,10).
    ''' </summary>
    Public Function zturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer,
                          zz As Integer, an As Integer) As Integer()
        Dim xx1 As Integer
        Dim yy1 As Integer
        Dim zz1 As Integer
        Dim zz2(3) As Integer
        xx1 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        yy1 = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        zz1 = zz
        zz2(1) = xx1
        zz2(2) = yy1
        zz2(3) = zz1
        Return zz2
    End Function

    ''' <summary>
    ''' Rotates the point in the yz plane about (yy0,zz0) and keeps x as given. The result uses the
    ''' same 1-to-3 indexing as zturn.
    ''' </summary>
    Public Function xturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer,
                          zz As Integer, an As Integer) As Integer()
        Dim xx1 As Integer
        Dim yy1 As Integer
        Dim zz1 As Integer
        Dim zz2(3) As Integer

        yy1 = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        zz1 = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        xx1 = xx
        zz2(1) = xx1
        zz2(2) = yy1
        zz2(3) = zz1
        Return zz2
    End Function
    ''' <summary>
    ''' Rotates the point in the xz plane about (xx0,zz0) and keeps y. With this sign pattern,
    ''' (10,0,0) turned 90 degrees about the origin becomes (0,0,-10).
    ''' </summary>
    Public Function yturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer,
                          zz As Integer, an As Integer) As Integer()
        Dim xx1 As Integer
        Dim yy1 As Integer
        Dim zz1 As Integer
        Dim zz2(3) As Integer
        xx1 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        zz1 = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        yy1 = yy
        zz2(1) = xx1
        zz2(2) = yy1
        zz2(3) = zz1
        Return zz2
    End Function

    ''' <summary>
    ''' Applies the z rotation by a3, then the x rotation by a1, then the y rotation by a2. Each
    ''' step feeds its rounded Integer result into the next. The order matters because rotations
    ''' about different axes do not commute, and rounding error accumulates across the three steps.
    ''' </summary>
    Public Function Turn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer,
                          zz As Integer, a1 As Integer, a2 As Integer, a3 As Integer) As Integer()
        Dim r1(3) As Integer
        Dim r2(3) As Integer
        Dim r3(3) As Integer

        r1 = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        r2 = xturn(xx0, yy0, zz0, r1(1), r1(2), r1(3), a1)
        r3 = yturn(xx0, yy0, zz0, r2(1), r2(2), r2(3), a2)
        Return r3
    End Function

    ''' <summary>
    ''' Returns the foot of the perpendicular from (x3,y3) onto the line through (x1,y1) and
    ''' (x2,y2), in indices 1 and 2. Example: line (0,0)-(10,0) and point (3,5) give bun=300 and
    ''' bo=100 for x, and bun=0 for y, so the foot is (3,0).
    ''' </summary>
    Public Function Tkten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer) As Integer()
        Dim x4 As Integer
        Dim y4 As Integer
        Dim bun As Integer
        Dim bo As Integer
        Dim ccc(2) As Integer
        ' This is x1*L² + dx*((x3-x1)*dx + (y3-y1)*dy) expanded, with L² = dx²+dy². Dividing by bo
        ' therefore yields the projected x. The products are Integer, so coordinates of about a
        ' thousand or more can exceed Int32 and raise OverflowException.
        bun = ((y3 - y1) * (x2 - x1) * (y2 - y1) + x3 * (x2 - x1) * (x2 - x1) + x1 * (y2 - y1) * (y2 - y1))
        bo = ((y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1))
        x4 = CInt(bun / bo)
        bun = ((x3 - x1) * (y2 - y1) * (x2 - x1) + y3 * (y2 - y1) * (y2 - y1) + y1 * (x2 - x1) * (x2 - x1))
        ' y4 is the y part of the same projection. Two equal points (bo=0) give a NaN quotient,
        ' and CInt then throws OverflowException.
        bo = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        y4 = CInt(bun / bo)
        ccc(1) = x4
        ccc(2) = y4
        Return ccc
    End Function

    ''' <summary>
    ''' Returns a point (x3,y3) such that the line from (cx,cy) to it is perpendicular to the line
    ''' through (x1,y1) and (x2,y2). Example: line (0,0)-(10,10) with c=(5,0) gives (0,5); the
    ''' direction (-5,5) is perpendicular to (10,10).
    ''' </summary>
    Public Function Suisen(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, cx As Integer, cy As Integer) As Integer()
        Dim zzz(2) As Integer
        Dim x3 As Integer
        Dim y3 As Integer
        ' A vertical or horizontal line is handled apart from the general case. This keeps y2-y1
        ' away from zero in the general slope formula. The returned point lies 100 pixels from
        ' (cx,cy) along the perpendicular axis.
        If x1 = x2 Then
            x3 = cx + 100
            y3 = cy
        ElseIf y1 = y2 Then
            x3 = cx
            y3 = cy + 100
        Else
            ' x3 must differ from cx, or y3 would equal cy and the point would coincide with
            ' (cx,cy). Because x1 differs from x2 in this branch, x2 is a safe choice when x1
            ' equals cx.
            If x1 = cx Then
                x3 = x2
                ' The perpendicular slope is (x1-x2)/(y2-y1).
                y3 = CInt(((x1 - x2) * (x2 - cx)) / (y2 - y1) + cy)
            Else
                x3 = x1
                y3 = CInt(((x1 - x2) * (x1 - cx)) / (y2 - y1) + cy)
            End If
        End If
        zzz(1) = x3
        zzz(2) = y3
        Return zzz
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub
    ''' <summary>
    ''' Builds problem 1. It draws a table of x values and y=kotaa/(kotab*x), blanks three y cells
    ''' labelled ア, イ and ウ, and writes the questions below the table. The answers go into
    ''' monkotas(1) to monkotas(6), in the same string form used for drawing.
    ''' </summary>
    Sub mon1()
        Dim cc(10) As Integer
        Dim ii As Integer
        Dim pa As Integer
        Dim ia As Integer
        Dim nai As String
        Dim kotae As String
        Dim ccc As Integer
        Dim ooo As String
        Dim aaa As Integer
        Dim bbb As Integer
        Dim ouu As String
        Dim kin As String
        Dim ookin As String
        Dim syou As String
        monnum = 1
        ' The table grid has rows at y=100, 140 and 200, spans x 25 to 585, and has a label column
        ' ending at x=54. Cell i starts at x=65+60*i.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g.DrawLine(pen2b, 25, 100, 585, 100)
        g.DrawLine(pen2b, 25, 140, 585, 140)
        g.DrawLine(pen2b, 25, 200, 585, 200)
        g.DrawLine(pen2b, 54, 100, 54, 200)
        ccc = 1
        g.DrawString("x", fntcc, Brushes.Black, 28, 100 - ccc)
        g.DrawString("y", fntcc, Brushes.Black, 28, 150 - ccc)
        ccc = 6
        Dim kantan As Integer
        ' Assuming Random.Next semantics (upper bound excluded), kantan is 1 or 2. The x headers
        ' are then -4..4 or -8..8 in steps of kantan.
        kantan = rnd.Next(1, 3)
        For i = 0 To 8
            ' Headers for zero and positive x are shifted 8 pixels right because they have no
            ' minus sign.
            If i > 3 Then
                g.DrawString(((i - 4) * kantan).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 100 + ccc)
            Else
                g.DrawString(((i - 4) * kantan).ToString, fnt, Brushes.Black, 65 + 60 * i, 100 + ccc)
            End If
        Next
        Dim kotaa As Integer
        Dim kotab As Integer
        Dim dddd As Integer
        Dim ss As Integer
        Dim ss1 As Integer
        Dim ss2 As Integer
        Dim syosai As String
        Dim syosai1 As String
        Dim syosai2 As String
        ' kotaa is 1 to 81. The Select overrides the first kotab pick, making kotab 1 in nine of
        ' eleven cases and 2 or 3 otherwise. kotaa then gets a random sign.
        kotaa = rnd.Next(1, 82)
        kotab = rnd.Next(1, 4)
        Select Case rnd.Next(0, 11)
            Case 0 To 8
                kotab = 1
            Case 9
                kotab = 2
            Case 10
                kotab = 3
        End Select
        If rnd.Next(0, 2) < 1 Then
            kotaa = kotaa
        Else
            kotaa = -1 * kotaa
        End If
        For i = 0 To 8
            ' Column 4 is x=0, where no value is computed. ss and ss1 keep the previous column's
            ' values, but Case 4 draws only "/".
            If Not (i = 4) Then
                ss = kotaa
                ' y = kotaa/(kotab*x). The sign moves to the numerator so the denominator stays
                ' positive, then both are divided by their largest common divisor up to 100. For
                ' example, kotaa=-12, kotab=1, kantan=2, i=1 gives x=-6, and 12/6 reduces to 2/1,
                ' so "2" is drawn.
                ss1 = kotab * (i - 4) * kantan
                If ss1 < 0 Then
                    ss = -1 * ss
                    ss1 = -1 * ss1
                End If
                ss2 = 1
                For j = 1 To 100
                    If ss Mod j = 0 And ss1 Mod j = 0 Then
                        ss2 = j
                    End If
                Next
                ss = CInt(ss / ss2)
                ss1 = CInt(ss1 / ss2)
            End If
            Select Case i
                Case 0 To 3
                    ' A whole-number y is shifted left 8 pixels for each character past the first,
                    ' so widths up to 4 share one right edge.
                    If ss1 = 1 Then
                        Select Case ss.ToString.Length
                            Case 1
                                g.DrawString(ss.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 150 + ccc)
                            Case 2
                                g.DrawString(ss.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 150 + ccc)
                            Case 3
                                g.DrawString(ss.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 150 + ccc)
                            Case 4
                                g.DrawString(ss.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 24, 150 + ccc)
                        End Select
                    Else
                        ' aaa is the wider of the numerator and the denominator. The denominator
                        ' counts one extra place when the fraction is negative. The fraction is
                        ' shifted left 8 pixels per unit of aaa beyond 1.
                        If ss < 0 Then
                            bbb = ss1.ToString.Length + 1
                            aaa = ss1.ToString.Length + 1
                        Else
                            bbb = ss1.ToString.Length
                        End If
                        If ss.ToString.Length > bbb Then
                            aaa = ss.ToString.Length
                        Else
                            aaa = bbb
                        End If
                        If ss >= 0 Then
                            ouu = ""
                        Else
                            ouu = "-"
                        End If
                        ' Widths above 4 would draw nothing. Here |kotaa| is at most 81 and the
                        ' denominator at most 24, so aaa stays at 3 or less.
                        Select Case aaa
                            Case 1
                                gyou2(65 + 60 * i + 8, 145, ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#", 5)
                            Case 2
                                gyou2(65 + 60 * i + 8 - 8, 145, ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#", 5)
                            Case 3
                                gyou2(65 + 60 * i + 8 - 16, 145, ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#", 5)
                            Case 4
                                gyou2(65 + 60 * i + 8 - 24, 145, ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#", 5)
                        End Select
                    End If
                Case 4
                    g.DrawString("/", fnt, Brushes.Black, 312, 150 + 7)
                ' Columns 5 to 8 use exactly the same layout as columns 0 to 3.
                Case 5 To 8
                    If ss1 = 1 Then
                        Select Case ss.ToString.Length
                            Case 1
                                g.DrawString(ss.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 150 + ccc)
                            Case 2
                                g.DrawString(ss.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 150 + ccc)
                            Case 3
                                g.DrawString(ss.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 150 + ccc)
                            Case 4
                                g.DrawString(ss.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 24, 150 + ccc)
                        End Select
                    Else
                        If ss < 0 Then
                            bbb = ss1.ToString.Length + 1
                            aaa = ss1.ToString.Length + 1
                        Else
                            bbb = ss1.ToString.Length
                        End If
                        If ss.ToString.Length > bbb Then
                            aaa = ss.ToString.Length
                        Else
                            aaa = bbb
                        End If
                        If ss >= 0 Then
                            ouu = ""
                        Else
                            ouu = "-"
                        End If
                        Select Case aaa
                            Case 1
                                gyou2(65 + 60 * i + 8, 145, ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#", 5)
                            Case 2
                                gyou2(65 + 60 * i + 8 - 8, 145, ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#", 5)
                            Case 3
                                gyou2(65 + 60 * i + 8 - 16, 145, ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#", 5)
                            Case 4
                                gyou2(65 + 60 * i + 8 - 24, 145, ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#", 5)
                        End Select
                    End If
            End Select
        Next
        ' kotae
        Do
            ' The three blanked cells come from columns 0 to 7 other than 4 and are pairwise
            ' distinct. Column 8 is never picked, since the upper bound 8 is excluded.
            cc(1) = rnd.Next(0, 8)
        Loop Until Not (cc(1) = 4)
        Do
            cc(2) = rnd.Next(0, 8)
        Loop Until Not (cc(1) = cc(2)) And Not (cc(2) = 4)

        ' Three compare-and-swap steps sort cc(1..3) ascending, using cc(4) as scratch. This makes
        ' ア, イ and ウ run left to right.
        If cc(1) > cc(2) Then
            cc(4) = cc(2)
            cc(2) = cc(1)
            cc(1) = cc(4)
        End If

        Do
            cc(3) = rnd.Next(0, 8)
        Loop Until Not (cc(1) = cc(3)) And Not (cc(2) = cc(3)) And Not (cc(3) = 4)
        If cc(3) < cc(2) Then
            cc(4) = cc(3)
            cc(3) = cc(2)
            cc(2) = cc(4)
        End If

        If cc(2) < cc(1) Then
            cc(4) = cc(2)
            cc(2) = cc(1)
            cc(1) = cc(4)
        End If
        ' Each chosen cell is painted white over its drawn value, then boxed and labelled.
        g.FillRectangle(Brushes.White, 63 + 60 * cc(1) - 8, 142, 62, 53)
        g.DrawRectangle(pen1b, 63 + 60 * cc(1), 152, 47, 33)
        g.DrawString(" ア ", fnt, Brushes.Black, 65 + 60 * cc(1) - 11, 150 + ccc)

        g.FillRectangle(Brushes.White, 63 + 60 * cc(2) - 8, 142, 62, 53)
        g.DrawRectangle(pen1b, 63 + 60 * cc(2), 152, 47, 33)
        g.DrawString(" イ ", fnt, Brushes.Black, 65 + 60 * cc(2) - 11, 150 + ccc)

        g.FillRectangle(Brushes.White, 63 + 60 * cc(3) - 8, 142, 62, 53)
        g.DrawRectangle(pen1b, 63 + 60 * cc(3), 152, 47, 33)
        g.DrawString(" ウ ", fnt, Brushes.Black, 65 + 60 * cc(3) - 11, 150 + ccc)

        ' Each answer repeats the table's reduction and "#num/den#" form for its blanked column.
        ' This way monkotas(1) to monkotas(3) match exactly what the covered cells showed.
        ss = kotaa
        ss1 = kotab * kantan * (cc(1) - 4)
        If ss1 < 0 Then
            ss = -1 * ss
            ss1 = -1 * ss1
        End If
        ss2 = 1
        For j = 1 To 100
            If ss Mod j = 0 And ss1 Mod j = 0 Then
                ss2 = j
            End If
        Next
        ss = CInt(ss / ss2)
        ss1 = CInt(ss1 / ss2)
        If ss >= 0 Then
            ouu = ""
        Else
            ouu = "-"
        End If
        If ss1 = 1 Then
            monkotas(1) = ss.ToString
        Else
            monkotas(1) = ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#"
        End If

        ss = kotaa

        ss1 = kotab * kantan * (cc(2) - 4)
        If ss1 < 0 Then
            ss = -1 * ss
            ss1 = -1 * ss1
        End If
        ss2 = 1
        For j = 1 To 100
            If ss Mod j = 0 And ss1 Mod j = 0 Then
                ss2 = j
            End If
        Next
        ss = CInt(ss / ss2)
        ss1 = CInt(ss1 / ss2)
        If ss >= 0 Then
            ouu = ""
        Else
            ouu = "-"
        End If
        If ss1 = 1 Then
            monkotas(2) = ss.ToString
        Else
            monkotas(2) = ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#"
        End If


        ss = kotaa
        ss1 = kotab * kantan * (cc(3) - 4)
        If ss1 < 0 Then
            ss = -1 * ss
            ss1 = -1 * ss1
        End If
        ss2 = 1
        For j = 1 To 100
            If ss Mod j = 0 And ss1 Mod j = 0 Then
                ss2 = j
            End If
        Next
        ss = CInt(ss / ss2)
        ss1 = CInt(ss1 / ss2)
        If ss >= 0 Then
            ouu = ""
        Else
            ouu = "-"
        End If
        If ss1 = 1 Then
            monkotas(3) = ss.ToString
        Else
            monkotas(3) = ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#"
        End If


        ' The formula answer needs divisors only up to 16, because kotab is at most 3. Example:
        ' kotaa=-12 and kotab=3 reduce to -4/1, which gives "y=-#4/x#". kotaa=5 and kotab=2 give
        ' "y=#5/2x#".
        ss = kotaa
        ss1 = kotab
        ss2 = 1
        For j = 1 To 16
            If ss Mod j = 0 And ss1 Mod j = 0 Then
                ss2 = j
            End If
        Next
        ss = CInt(ss / ss2)
        ss1 = CInt(ss1 / ss2)
        If ss >= 0 Then
            ouu = ""
        Else
            ouu = "-"
        End If
        monkotas(4) = "y=" + ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "x#"

        ' A denominator of 1 replaces the default string so that no "1x" appears.
        If ss1 = 1 Then
            monkotas(4) = "y=" + ouu + "#" + Math.Abs(ss).ToString + "/x#"
        End If

        ' cc(5) has magnitude 5 to 9 when kantan is 1, or 10 to 19 when it is 2, with a random
        ' sign. monkotas(5) is the y value at that x.
        cc(5) = rnd.Next(5 * kantan, 10 * kantan)
        If rnd.Next(0, 2) < 1 Then
            cc(5) = cc(5)
        Else
            cc(5) = -1 * cc(5)
        End If
        ss = kotaa
        ss1 = kotab * cc(5)
        If ss1 < 0 Then
            ss = -1 * ss
            ss1 = -1 * ss1
        End If
        ss2 = 1
        For j = 1 To 100
            If ss Mod j = 0 And ss1 Mod j = 0 Then
                ss2 = j
            End If
        Next
        ss = CInt(ss / ss2)
        ss1 = CInt(ss1 / ss2)
        If ss >= 0 Then
            ouu = ""
        Else
            ouu = "-"
        End If
        If ss1 = 1 Then
            monkotas(5) = "y=" + ss.ToString
        Else
            monkotas(5) = "y=" + ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#"
        End If

        ' cc(6) must have a different magnitude from cc(5), so question (4) asks about a different
        ' x than question (3). ookin is the y value shown in the question, and monkotas(6) holds
        ' the expected x.
        Do
            cc(6) = rnd.Next(5 * kantan, 10 * kantan)
        Loop Until Not (Math.Abs(cc(5)) = cc(6))
        If rnd.Next(0, 2) < 1 Then
            cc(6) = cc(6)
        Else
            cc(6) = -1 * cc(6)
        End If
        ss = kotaa
        ss1 = kotab * cc(6)
        If ss1 < 0 Then
            ss = -1 * ss
            ss1 = -1 * ss1
        End If
        ss2 = 1
        For j = 1 To 100
            If ss Mod j = 0 And ss1 Mod j = 0 Then
                ss2 = j
            End If
        Next
        ss = CInt(ss / ss2)
        ss1 = CInt(ss1 / ss2)
        If ss >= 0 Then
            ouu = ""
        Else
            ouu = "-"
        End If
        If ss1 = 1 Then
            ookin = "y=" + ss.ToString
        Else
            ookin = "y=" + ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#"
        End If
        monkotas(6) = "x=" + cc(6).ToString
        PictureBox1.Image = img

        ' The question text is placed under the table at fixed heights, 95 pixels apart, with the
        ' value of x or y filled into (3) and (4).
        nai = "　下の表は，yがxに反比例している関数のものである。問いに答えなさい。"
        '表示文
        gyou2(0, 0, "１．", 5)
        gyou2(30, 0, nai, 20)

        gyou2(20, 0 + 220, "(1)　ア～ウの値を求めなさい。", 25)
        gyou2(20, 0 + 315, "(2)  yをxの式で表しなさい。", 25)
        gyou2(20, 0 + 410, "(3)  x=" + cc(5).ToString + "のときのyの値を求めなさい。", 25)
        gyou2(20, 0 + 505, "(4)  " + ookin + "のときのxの値を求めなさい。", 25)

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub
    ''' <summary>
    ''' Builds problem 2. It states the constant kotaa/kotab, then asks for the formula, y at one x,
    ''' x at one y, and the y range for an x range. The answers go into monkotas(7) to monkotas(10).
    ''' </summary>
    Sub mon2()
        Dim cc(10) As Integer
        Dim ii As Integer
        Dim pa As Integer
        Dim ia As Integer
        Dim nai As String
        Dim kotae As String
        Dim ccc As Integer
        Dim ooo As String
        Dim aaa As Integer
        Dim bbb As Integer
        Dim ouu As String
        Dim kin As String
        Dim ookin As String
        Dim syou As String
        monnum = 2
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim kotaa As Integer
        Dim kotab As Integer
        Dim dddd As Integer
        Dim ss As Integer
        Dim ss1 As Integer
        Dim ss2 As Integer
        Dim syosai As String
        Dim syosai1 As String
        Dim syosai2 As String
        Dim ku As Integer
        Dim kux1 As Integer
        Dim kux2 As Integer
        Dim yns As String
        Dim ans As String
        Dim kux3 As String
        Dim kuy1 As String
        Dim kuy2 As String
        Dim kuy3 As String
        kotaa = rnd.Next(1, 82)
        kotab = rnd.Next(1, 4)
        Select Case rnd.Next(0, 11)
            Case 0 To 8
                kotab = 1
            Case 9
                kotab = 2
            Case 10
                kotab = 3
        End Select
        If rnd.Next(0, 2) < 1 Then
            kotaa = kotaa
        Else
            kotaa = -1 * kotaa
        End If
        ' The constant is reduced with the same 16-divisor search as the formula in mon1. ans
        ' holds it as an integer or fraction for the problem sentence, and monkotas(7) holds the
        ' formula.
        ss = kotaa
        ss1 = kotab
        ss2 = 1
        For j = 1 To 16
            If ss Mod j = 0 And ss1 Mod j = 0 Then
                ss2 = j
            End If
        Next
        ss = CInt(ss / ss2)
        ss1 = CInt(ss1 / ss2)
        If ss >= 0 Then
            ouu = ""
        Else
            ouu = "-"
        End If
        If ss1 = 1 Then
            ans = ss.ToString
        Else
            ans = ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#"
        End If
        monkotas(7) = "y=" + ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "x#"

        If ss1 = 1 Then
            monkotas(7) = "y=" + ouu + "#" + Math.Abs(ss).ToString + "/x#"
        End If

        ' cc(1) is 1 to 30 with a random sign, and monkotas(8) is y at that x.
        cc(1) = rnd.Next(1, 31)
        If rnd.Next(0, 2) < 1 Then
            cc(1) = cc(1)
        Else
            cc(1) = -1 * cc(1)
        End If

        ss = kotaa
        ss1 = kotab * cc(1)
        If ss1 < 0 Then
            ss = -1 * ss
            ss1 = -1 * ss1
        End If
        ss2 = 1
        ' Divisors up to 100 are tried here, since kotab*|cc(1)| can reach 90. The loop for cc(2)
        ' below does the same.
        For j = 1 To 100
            If ss Mod j = 0 And ss1 Mod j = 0 Then
                ss2 = j
            End If
        Next
        ss = CInt(ss / ss2)
        ss1 = CInt(ss1 / ss2)
        If ss >= 0 Then
            ouu = ""
        Else
            ouu = "-"
        End If
        If ss1 = 1 Then
            monkotas(8) = "y=" + ss.ToString
        Else
            monkotas(8) = "y=" + ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#"
        End If

        ' cc(2) must have a different magnitude from cc(1). ookin is y at cc(2), shown in the
        ' question, and monkotas(9) is the expected x.
        Do
            cc(2) = rnd.Next(1, 31)
        Loop Until Not (Math.Abs(cc(1)) = cc(2))
        If rnd.Next(0, 2) < 1 Then
            cc(2) = cc(2)
        Else
            cc(2) = -1 * cc(2)
        End If
        ss = kotaa
        ss1 = kotab * cc(2)
        If ss1 < 0 Then
            ss = -1 * ss
            ss1 = -1 * ss1
        End If
        ss2 = 1
        For j = 1 To 100
            If ss Mod j = 0 And ss1 Mod j = 0 Then
                ss2 = j
            End If
        Next
        ss = CInt(ss / ss2)
        ss1 = CInt(ss1 / ss2)
        If ss >= 0 Then
            ouu = ""
        Else
            ouu = "-"
        End If
        If ss1 = 1 Then
            ookin = "y=" + ss.ToString
        Else
            ookin = "y=" + ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#"
        End If
        monkotas(9) = "x=" + cc(2).ToString

        ' The x range lies wholly on the positive side or wholly on the negative side, so it never
        ' contains x=0.
        If rnd.Next(0, 2) < 1 Then
            kux1 = rnd.Next(1, 11)
            ss = kotaa
            ss1 = kotab * kux1
            If ss1 < 0 Then
                ss = -1 * ss
                ss1 = -1 * ss1
            End If
            ss2 = 1
            For j = 1 To 100
                If ss Mod j = 0 And ss1 Mod j = 0 Then
                    ss2 = j
                End If
            Next
            ss = CInt(ss / ss2)
            ss1 = CInt(ss1 / ss2)
            If ss > 0 Then
                ouu = ""
            Else
                ouu = "-"
            End If
            If ss1 = 1 Then
                kuy1 = ss.ToString
            Else
                kuy1 = ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#"
            End If

            ' kux2 falls between 2*kux1 and 2*kux1+19, so it always exceeds kux1 and can reach 39.
            ' kotab*kux2 then reaches at most 117, but the common divisor is bounded by |kotaa|,
            ' which is at most 81.
            kux2 = kux1 + rnd.Next(kux1, kux1 + 20)
            ss = kotaa
            ss1 = kotab * kux2
            If ss1 < 0 Then
                ss = -1 * ss
                ss1 = -1 * ss1
            End If
            ss2 = 1
            For j = 1 To 100
                If ss Mod j = 0 And ss1 Mod j = 0 Then
                    ss2 = j
                End If
            Next
            ss = CInt(ss / ss2)
            ss1 = CInt(ss1 / ss2)
            ' kuy2 reuses the sign from kuy1. Both denominators are positive, so both reduced
            ' numerators carry the sign of kotaa.
            If ss1 = 1 Then
                kuy2 = ss.ToString
            Else
                kuy2 = ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#"
            End If
            kux3 = kux1.ToString + "≦x≦" + kux2.ToString
            ' For positive x, y rises with x when the constant is negative and falls when it is
            ' positive. Example: kotaa=12, kotab=1, range 2≦x≦6 gives "6≧y≧2".
            If ouu = "-" Then
                monkotas(10) = kuy1 + "≦y≦" + kuy2
            Else
                monkotas(10) = kuy1 + "≧y≧" + kuy2
            End If

        Else
            ' kux1 is -1 to -10 here. Making the denominator positive flips the numerator, so ouu
            ' is "-" when kotaa is positive.
            kux1 = -1 * rnd.Next(1, 11)
            ss = kotaa
            ss1 = kotab * kux1
            If ss1 < 0 Then
                ss = -1 * ss
                ss1 = -1 * ss1
            End If
            ss2 = 1
            For j = 1 To 100
                If ss Mod j = 0 And ss1 Mod j = 0 Then
                    ss2 = j
                End If
            Next
            ss = CInt(ss / ss2)
            ss1 = CInt(ss1 / ss2)
            If ss > 0 Then
                ouu = ""
            Else
                ouu = "-"
            End If
            If ss1 = 1 Then
                kuy1 = ss.ToString
            Else
                kuy1 = ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#"
            End If

            ' This mirrors the positive branch: |kux2| falls between 2*|kux1| and 2*|kux1|+19, so
            ' kux2 is the lower end of the x range.
            kux2 = -1 * (kux1 * -1 + rnd.Next(kux1 * -1, kux1 * -1 + 20))
            ss = kotaa
            ss1 = kotab * kux2
            If ss1 < 0 Then
                ss = -1 * ss
                ss1 = -1 * ss1
            End If
            ss2 = 1
            For j = 1 To 100
                If ss Mod j = 0 And ss1 Mod j = 0 Then
                    ss2 = j
                End If
            Next
            ss = CInt(ss / ss2)
            ss1 = CInt(ss1 / ss2)
            If ss1 = 1 Then
                kuy2 = ss.ToString
            Else
                kuy2 = ouu + "#" + Math.Abs(ss).ToString + "/" + ss1.ToString + "#"
            End If
            kux3 = kux2.ToString + "≦x≦" + kux1.ToString
            ' Example: kotaa=12, kotab=1, kux1=-2 and kux2=-6 give kuy1 "-6" and kuy2 "-2". The
            ' range is "-2≧y≧-6", written from the kux2 end first.
            If ouu = "-" Then
                monkotas(10) = kuy2 + "≧y≧" + kuy1
            Else
                monkotas(10) = kuy2 + "≦y≦" + kuy1
            End If

        End If

        ' The problem sentence embeds ans, so the constant appears in the same integer or fraction
        ' form as elsewhere.
        yns = "　yはxに反比例し,比例定数は" + ans.ToString + "であった。以下の問いに答えなさい。"

        gyou2(0, 0, "２．", 5)
        gyou2(30, 0, yns, 20)

        gyou2(20, 0 + 100, "(1)", 5)
        gyou2(20, 0 + 200, "(2)", 5)
        gyou2(20, 0 + 300, "(3)", 5)
        gyou2(20, 0 + 400, "(4)", 5)
        gyou2(60, 0 + 100, "　yをxの式で表しなさい。", 25)
        gyou2(60, 0 + 200, "  x=" + cc(1).ToString + "のとき，yの値を求めなさい。", 25)
        gyou2(60, 0 + 300, "  " + ookin + "のとき，xの値を求めなさい。", 25)
        gyou2(60, 0 + 400, "  xの変域が" + kux3 + "のときのyの変域を求めなさい。", 18)

        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Button3 runs mon3, following the same handler pattern as Button1 and Button2.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub

End Class
