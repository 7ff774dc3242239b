' Measures the angle at a vertex between two other points and draws it with GDI+ (legs, arcs,
' labels or a right-angle mark), and also computes a point that extends a segment. Kakudo, GKakudo
' and G4Kakudo run the same steps and differ only in the surface they draw on: g, pg or g4. A
' change to one must be copied to the other two, or the three surfaces will show different output.
' Each converts both rays to degrees, folds them so the swept angle is at most 180, draws
' according to its flags, and returns the angles in a Single array whose index 0 is never set.
' They share the pens pen1b to pen4b and the fonts fnt1, fntc and fntcc, while Entyou draws
' nothing and only returns coordinates.
Partial Public Class Form71
    Inherits Form

    ''' <summary>
    ''' The vertex is (x2,y2), and the legs end at (x1,y1) and (x3,y3). ka draws the legs, kei gates
    ''' every arc and label, sen picks the arc style, siti is the arc radius, hiti is the label's
    ''' distance from the vertex, hyouji picks the label mode and st is the caller's label text. The
    ''' returned array is filled the same way whether or not anything is drawn.
    ''' </summary>
    Function Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim s(4) As Single
        ' Atan2 is taken in screen coordinates, where y grows downward, so the angles run
        ' clockwise in degrees within (-180,180]. That is the same direction DrawArc uses, so sd
        ' and kd below can be passed to it unchanged. A leg point equal to the vertex gives
        ' Atan2(0,0), which is 0.
        Dim rad1 As Single = Math.Atan2((y1 - y2), x1 - x2) * 180 / Math.PI
        Dim rad2 As Single = Math.Atan2((y3 - y2), x3 - x2) * 180 / Math.PI
        If ka Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' This folds rad1 by 360 so the two rays enclose the smaller angle. Example: rad1 = -170
        ' and rad2 = 170 differ by 340; rad1 is negative, so it becomes 190, and the sweep is now
        ' 20. The folded rad1 can lie outside (-180,180], and it is returned in that form.
        If Math.Abs(rad2 - rad1) > 180 Then
            If rad1 + 360 < 360 Then
                rad1 = 360 + rad1
            Else
                rad1 = -360 + rad1
            End If
        End If
        Dim sd, ed, kd As Single
        ' sd is the smaller ray angle and is used as DrawArc's start, and kd is the non-negative
        ' sweep. After the fold, kd is never more than 180.
        If rad1 > rad2 Then
            ed = rad1 : sd = rad2 : kd = rad1 - rad2
        Else : ed = rad2 : sd = rad1 : kd = rad2 - rad1
        End If
        Dim st1 As String
        Dim p1, p2 As Pen
        ' Both pens default to pen1b, so a sen of 0 or above 7 keeps pen1b for any arc. The
        ' drawing switches below draw no arc at all for those values.
        p1 = pen1b : p2 = pen1b
        ' With kei False, every arc, label and mark is skipped. The legs are still drawn first if
        ' ka is set, and the return array is still filled at label 1.
        If kei = False Then GoTo 1
        ' sen 1 to 4 select a single arc pen. sen 5 to 7 also set p2 for a second, outer arc, so 7
        ' gives a pen1b inner arc and a pen3b outer arc.
        Select Case sen
            Case 1 : p1 = pen1b
            Case 2 : p1 = pen2b
            Case 3 : p1 = pen3b
            Case 4 : p1 = pen4b
            Case 5 : p1 = pen1b : p2 = pen1b
            Case 6 : p1 = pen2b : p2 = pen2b
            Case 7 : p1 = pen1b : p2 = pen3b
        End Select
        st1 = st
        ' Each hyouji mode draws a different label. Below 0: nothing. 0: arc only. 1: the measured
        ' angle. 2: st in fntcc. 3: st with a degree sign. 4: st in fntc. Values above 4 match no
        ' case and draw nothing.
        Select Case hyouji
            Case Is < 0
            Case 0
                Select Case sen
                    Case 0
                    Case 1 To 4
                        ' The bounding square has side 2*siti and is centred on the vertex, so the
                        ' arc has radius siti.
                        g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                    Case 5 To 7
                        g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        ' The outer arc's rectangle grows by 3 on every side, which puts it 3
                        ' pixels outside the inner arc.
                        g.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)

                End Select
            Case 1
                ' Math.Round defaults to rounding halves to even, so any measured angle from 89.5
                ' to 90.5 becomes "90" and draws the right-angle mark instead of a number and arc.
                st1 = Math.Round(Math.Abs(rad2 - rad1)).ToString
                If st1 = "90" Then
                    ' x4/y4 lies on the sd leg and x5/y5 on the ed leg, both at radius siti.
                    ' x4a/y4a lies at siti*1.42, close to siti times the square root of 2, along
                    ' sd+45. When kd is 90, that point is the far corner of a square with side
                    ' siti. Example: with siti = 20, the corner is about 28 pixels from the
                    ' vertex.
                    Dim x4 As Integer = CInt(x2 + siti * Math.Cos((sd) / 180 * Math.PI))
                    Dim y4 As Integer = CInt(y2 + siti * Math.Sin((sd) / 180 * Math.PI))
                    Dim x4a As Integer = CInt(x2 + siti * 1.42 * Math.Cos((sd + 45) / 180 * Math.PI))
                    Dim y4a As Integer = CInt(y2 + siti * 1.42 * Math.Sin((sd + 45) / 180 * Math.PI))
                    Dim x5 As Integer = CInt(x2 + siti * Math.Cos((ed) / 180 * Math.PI))
                    Dim y5 As Integer = CInt(y2 + siti * Math.Sin((ed) / 180 * Math.PI))


                    ' The mark always uses pen2b whatever sen is, and no arc is drawn in this
                    ' branch.
                    g.DrawLine(pen2b, x4, y4, x4a, y4a)
                    g.DrawLine(pen2b, x5, y5, x4a, y4a)
                Else
                    ' The label anchor sits at distance hiti along the bisector (sd+ed)/2.
                    ' Example: sd = -90 and ed = 0 give -45, which is up and to the right on
                    ' screen.
                    Dim x4 As Integer = CInt(x2 + hiti * Math.Cos(((sd + ed) / 2) / 180 * Math.PI))
                    Dim y4 As Integer = CInt(y2 + hiti * Math.Sin(((sd + ed) / 2) / 180 * Math.PI))
                    ' The text is shifted left by 15 pixels per half character and up 15 to centre
                    ' it on the anchor. Example: "45" moves 15 left and 15 up. ChrW(176) appends
                    ' the degree sign.
                    g.DrawString(st1 & ChrW(176), fnt1, Brushes.Black, CSng(x4 - st1.Length / 2 * 15), CSng(y4 - 15))
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        Case 5 To 7
                            g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                            g.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)

                    End Select
                End If
            Case 2
                ' Mode 2 draws st exactly as passed, with no degree sign and with offsets of -5
                ' and -20, in fntcc.
                Dim x4 As Integer = CInt(x2 + hiti * Math.Cos(((sd + ed) / 2) / 180 * Math.PI))
                Dim y4 As Integer = CInt(y2 + hiti * Math.Sin(((sd + ed) / 2) / 180 * Math.PI))
                g.DrawString(st1, fntcc, Brushes.Black, CSng(x4 - st1.Length / 2 * 15 - 5), CSng(y4 - 20))
                Select Case sen
                    Case 0
                    Case 1 To 4
                        g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                    Case 5 To 7
                        g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        g.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)
                End Select
            Case 3
                ' Mode 3 is mode 1 with the caller's text. The right-angle mark appears only when
                ' st equals "90" exactly, so "90.0" or " 90" draws a text label instead.
                st1 = st
                If st1 = "90" Then
                    Dim x4 As Integer = CInt(x2 + siti * Math.Cos((sd) / 180 * Math.PI))
                    Dim y4 As Integer = CInt(y2 + siti * Math.Sin((sd) / 180 * Math.PI))
                    Dim x4a As Integer = CInt(x2 + siti * 1.42 * Math.Cos((sd + 45) / 180 * Math.PI))
                    Dim y4a As Integer = CInt(y2 + siti * 1.42 * Math.Sin((sd + 45) / 180 * Math.PI))
                    Dim x5 As Integer = CInt(x2 + siti * Math.Cos((ed) / 180 * Math.PI))
                    Dim y5 As Integer = CInt(y2 + siti * Math.Sin((ed) / 180 * Math.PI))

                    g.DrawLine(pen2b, x4, y4, x4a, y4a)
                    g.DrawLine(pen2b, x5, y5, x4a, y4a)
                Else
                    Dim x4 As Integer = CInt(x2 + hiti * Math.Cos(((sd + ed) / 2) / 180 * Math.PI))
                    Dim y4 As Integer = CInt(y2 + hiti * Math.Sin(((sd + ed) / 2) / 180 * Math.PI))
                    g.DrawString(st1 & ChrW(176), fnt1, Brushes.Black, CSng(x4 - st1.Length / 2 * 15), CSng(y4 - 15))
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        Case 5 To 7
                            g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                            g.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)

                    End Select
                End If
            Case 4
                ' Mode 4 uses fntc, moves the text 10 pixels further left than mode 1, and does
                ' not raise it, so it sits below the anchor.
                st1 = st
                Dim x4 As Integer = CInt(x2 + hiti * Math.Cos(((sd + ed) / 2) / 180 * Math.PI))
                Dim y4 As Integer = CInt(y2 + hiti * Math.Sin(((sd + ed) / 2) / 180 * Math.PI))
                g.DrawString(st1, fntc, Brushes.Black, CSng(x4 - st1.Length / 2 * 15 - 10), CSng(y4))
                Select Case sen
                    Case 0
                    Case 1 To 4
                        g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                    Case 5 To 7
                        g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        g.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)
                End Select
        End Select
1:        s(1) = rad1 : s(2) = rad2 : s(3) = rad2 - rad1 : s(4) = Math.Round(Math.Abs(rad2 - rad1))
        ' s(1) is the folded rad1, s(2) is rad2, s(3) is the signed difference whose sign tells
        ' which leg comes first clockwise, and s(4) is its rounded size. Example: vertex
        ' (100,100), (x1,y1) = (110,100), (x3,y3) = (100,90) gives s(1) = 0, s(2) = -90, s(3) =
        ' -90 and s(4) = 90.
        Return s
    End Function
    ''' <summary>
    ''' Repeats Kakudo step for step but draws everything on pg, with the same parameters, folding,
    ''' pen choice and return array.
    ''' </summary>
    Function GKakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim s(4) As Single
        Dim rad1 As Single = Math.Atan2((y1 - y2), x1 - x2) * 180 / Math.PI
        Dim rad2 As Single = Math.Atan2((y3 - y2), x3 - x2) * 180 / Math.PI
        If ka Then
            pg.DrawLine(pen2b, x2, y2, x1, y1)
            pg.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' The fold must happen before sd, ed and kd are set, because DrawArc's start and sweep
        ' come from the folded values. Without it, rays at -170 and 170 would draw a 340-degree
        ' arc.
        If Math.Abs(rad2 - rad1) > 180 Then
            If rad1 + 360 < 360 Then
                rad1 = 360 + rad1
            Else
                rad1 = -360 + rad1
            End If
        End If
        Dim sd, ed, kd As Single
        If rad1 > rad2 Then
            ed = rad1 : sd = rad2 : kd = rad1 - rad2
        Else : ed = rad2 : sd = rad1 : kd = rad2 - rad1
        End If
        Dim st1 As String
        Dim p1, p2 As Pen
        p1 = pen1b : p2 = pen1b
        ' The jump skips pen selection and all pg arc and label drawing, but the legs already
        ' drawn when ka is True stay on pg.
        If kei = False Then GoTo 1
        Select Case sen
            Case 1 : p1 = pen1b
            Case 2 : p1 = pen2b
            Case 3 : p1 = pen3b
            Case 4 : p1 = pen4b
            Case 5 : p1 = pen1b : p2 = pen1b
            Case 6 : p1 = pen2b : p2 = pen2b
            Case 7 : p1 = pen1b : p2 = pen3b
        End Select
        st1 = st
        Select Case hyouji
            Case Is < 0
            Case 0
                Select Case sen
                    Case 0
                    Case 1 To 4
                        pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                    Case 5 To 7
                        pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        pg.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)

                End Select
            Case 1
                ' The rounded measured angle decides between the right-angle mark and a numeric
                ' label with an arc.
                st1 = Math.Round(Math.Abs(rad2 - rad1)).ToString
                If st1 = "90" Then
                    Dim x4 As Integer = CInt(x2 + siti * Math.Cos((sd) / 180 * Math.PI))
                    Dim y4 As Integer = CInt(y2 + siti * Math.Sin((sd) / 180 * Math.PI))
                    ' 1.42 places the mark's corner at about siti times the square root of 2 along
                    ' sd+45, which is the true bisector only when the sweep is 90.
                    Dim x4a As Integer = CInt(x2 + siti * 1.42 * Math.Cos((sd + 45) / 180 * Math.PI))
                    Dim y4a As Integer = CInt(y2 + siti * 1.42 * Math.Sin((sd + 45) / 180 * Math.PI))
                    Dim x5 As Integer = CInt(x2 + siti * Math.Cos((ed) / 180 * Math.PI))
                    Dim y5 As Integer = CInt(y2 + siti * Math.Sin((ed) / 180 * Math.PI))


                    pg.DrawLine(pen2b, x4, y4, x4a, y4a)
                    pg.DrawLine(pen2b, x5, y5, x4a, y4a)
                Else
                    Dim x4 As Integer = CInt(x2 + hiti * Math.Cos(((sd + ed) / 2) / 180 * Math.PI))
                    Dim y4 As Integer = CInt(y2 + hiti * Math.Sin(((sd + ed) / 2) / 180 * Math.PI))
                    pg.DrawString(st1 & ChrW(176), fnt1, Brushes.Black, CSng(x4 - st1.Length / 2 * 15), CSng(y4 - 15))
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        Case 5 To 7
                            pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                            pg.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)

                    End Select
                End If
            Case 2
                Dim x4 As Integer = CInt(x2 + hiti * Math.Cos(((sd + ed) / 2) / 180 * Math.PI))
                Dim y4 As Integer = CInt(y2 + hiti * Math.Sin(((sd + ed) / 2) / 180 * Math.PI))
                ' The label anchor follows the bisector at distance hiti, so a larger hiti moves
                ' the text further from the vertex without changing the arc.
                pg.DrawString(st1, fntcc, Brushes.Black, CSng(x4 - st1.Length / 2 * 15 - 5), CSng(y4 - 20))
                Select Case sen
                    Case 0
                    Case 1 To 4
                        pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                    Case 5 To 7
                        pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        pg.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)
                End Select
            Case 3
                st1 = st
                If st1 = "90" Then
                    Dim x4 As Integer = CInt(x2 + siti * Math.Cos((sd) / 180 * Math.PI))
                    Dim y4 As Integer = CInt(y2 + siti * Math.Sin((sd) / 180 * Math.PI))
                    Dim x4a As Integer = CInt(x2 + siti * 1.42 * Math.Cos((sd + 45) / 180 * Math.PI))
                    Dim y4a As Integer = CInt(y2 + siti * 1.42 * Math.Sin((sd + 45) / 180 * Math.PI))
                    Dim x5 As Integer = CInt(x2 + siti * Math.Cos((ed) / 180 * Math.PI))
                    Dim y5 As Integer = CInt(y2 + siti * Math.Sin((ed) / 180 * Math.PI))

                    pg.DrawLine(pen2b, x4, y4, x4a, y4a)
                    pg.DrawLine(pen2b, x5, y5, x4a, y4a)
                Else
                    Dim x4 As Integer = CInt(x2 + hiti * Math.Cos(((sd + ed) / 2) / 180 * Math.PI))
                    Dim y4 As Integer = CInt(y2 + hiti * Math.Sin(((sd + ed) / 2) / 180 * Math.PI))
                    pg.DrawString(st1 & ChrW(176), fnt1, Brushes.Black, CSng(x4 - st1.Length / 2 * 15), CSng(y4 - 15))
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        Case 5 To 7
                            pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                            pg.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)

                    End Select
                End If
            Case 4
                st1 = st
                Dim x4 As Integer = CInt(x2 + hiti * Math.Cos(((sd + ed) / 2) / 180 * Math.PI))
                Dim y4 As Integer = CInt(y2 + hiti * Math.Sin(((sd + ed) / 2) / 180 * Math.PI))
                pg.DrawString(st1, fntc, Brushes.Black, CSng(x4 - st1.Length / 2 * 15 - 10), CSng(y4))
                Select Case sen
                    Case 0
                    Case 1 To 4
                        pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                    Case 5 To 7
                        pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        pg.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)
                End Select
        End Select
1:        s(1) = rad1 : s(2) = rad2 : s(3) = rad2 - rad1 : s(4) = Math.Round(Math.Abs(rad2 - rad1))
        Return s
    End Function
    ''' <summary>
    ''' Repeats Kakudo step for step, drawing on g4 instead of g. Return values match those of
    ''' Kakudo and GKakudo for the same points.
    ''' </summary>
    Function G4Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim s(4) As Single
        Dim rad1 As Single = Math.Atan2((y1 - y2), x1 - x2) * 180 / Math.PI
        Dim rad2 As Single = Math.Atan2((y3 - y2), x3 - x2) * 180 / Math.PI
        If ka Then
            g4.DrawLine(pen2b, x2, y2, x1, y1)
            g4.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Example: rad1 = 135 and rad2 = -135 differ by 270. rad1 is not negative, so it becomes
        ' -225, giving sd = -225, ed = -135 and a sweep of 90.
        If Math.Abs(rad2 - rad1) > 180 Then
            If rad1 + 360 < 360 Then
                rad1 = 360 + rad1
            Else
                rad1 = -360 + rad1
            End If
        End If
        Dim sd, ed, kd As Single
        If rad1 > rad2 Then
            ed = rad1 : sd = rad2 : kd = rad1 - rad2
        Else : ed = rad2 : sd = rad1 : kd = rad2 - rad1
        End If
        Dim st1 As String
        Dim p1, p2 As Pen
        p1 = pen1b : p2 = pen1b
        ' s still reflects the measured angle even when kei is False, so callers can measure
        ' without drawing arcs or labels.
        If kei = False Then GoTo 1
        Select Case sen
            Case 1 : p1 = pen1b
            Case 2 : p1 = pen2b
            Case 3 : p1 = pen3b
            Case 4 : p1 = pen4b
            Case 5 : p1 = pen1b : p2 = pen1b
            Case 6 : p1 = pen2b : p2 = pen2b
            Case 7 : p1 = pen1b : p2 = pen3b
        End Select
        st1 = st
        Select Case hyouji
            Case Is < 0
            Case 0
                Select Case sen
                    Case 0
                    Case 1 To 4
                        g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                    Case 5 To 7
                        g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        g4.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)

                End Select
            Case 1
                ' The text is built from the folded difference, so it never exceeds "180".
                st1 = Math.Round(Math.Abs(rad2 - rad1)).ToString
                If st1 = "90" Then
                    Dim x4 As Integer = CInt(x2 + siti * Math.Cos((sd) / 180 * Math.PI))
                    Dim y4 As Integer = CInt(y2 + siti * Math.Sin((sd) / 180 * Math.PI))
                    Dim x4a As Integer = CInt(x2 + siti * 1.42 * Math.Cos((sd + 45) / 180 * Math.PI))
                    Dim y4a As Integer = CInt(y2 + siti * 1.42 * Math.Sin((sd + 45) / 180 * Math.PI))
                    Dim x5 As Integer = CInt(x2 + siti * Math.Cos((ed) / 180 * Math.PI))
                    Dim y5 As Integer = CInt(y2 + siti * Math.Sin((ed) / 180 * Math.PI))


                    g4.DrawLine(pen2b, x4, y4, x4a, y4a)
                    g4.DrawLine(pen2b, x5, y5, x4a, y4a)
                Else
                    Dim x4 As Integer = CInt(x2 + hiti * Math.Cos(((sd + ed) / 2) / 180 * Math.PI))
                    Dim y4 As Integer = CInt(y2 + hiti * Math.Sin(((sd + ed) / 2) / 180 * Math.PI))
                    g4.DrawString(st1 & ChrW(176), fnt1, Brushes.Black, CSng(x4 - st1.Length / 2 * 15), CSng(y4 - 15))
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        Case 5 To 7
                            g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                            g4.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)

                    End Select
                End If
            Case 2
                Dim x4 As Integer = CInt(x2 + hiti * Math.Cos(((sd + ed) / 2) / 180 * Math.PI))
                Dim y4 As Integer = CInt(y2 + hiti * Math.Sin(((sd + ed) / 2) / 180 * Math.PI))
                ' The horizontal centring assumes about 15 pixels per character, whatever fntcc's
                ' real glyph widths are.
                g4.DrawString(st1, fntcc, Brushes.Black, CSng(x4 - st1.Length / 2 * 15 - 5), CSng(y4 - 20))
                Select Case sen
                    Case 0
                    Case 1 To 4
                        g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                    Case 5 To 7
                        g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        g4.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)
                End Select
            Case 3
                st1 = st
                If st1 = "90" Then
                    Dim x4 As Integer = CInt(x2 + siti * Math.Cos((sd) / 180 * Math.PI))
                    Dim y4 As Integer = CInt(y2 + siti * Math.Sin((sd) / 180 * Math.PI))
                    Dim x4a As Integer = CInt(x2 + siti * 1.42 * Math.Cos((sd + 45) / 180 * Math.PI))
                    Dim y4a As Integer = CInt(y2 + siti * 1.42 * Math.Sin((sd + 45) / 180 * Math.PI))
                    Dim x5 As Integer = CInt(x2 + siti * Math.Cos((ed) / 180 * Math.PI))
                    Dim y5 As Integer = CInt(y2 + siti * Math.Sin((ed) / 180 * Math.PI))

                    g4.DrawLine(pen2b, x4, y4, x4a, y4a)
                    g4.DrawLine(pen2b, x5, y5, x4a, y4a)
                Else
                    Dim x4 As Integer = CInt(x2 + hiti * Math.Cos(((sd + ed) / 2) / 180 * Math.PI))
                    Dim y4 As Integer = CInt(y2 + hiti * Math.Sin(((sd + ed) / 2) / 180 * Math.PI))
                    g4.DrawString(st1 & ChrW(176), fnt1, Brushes.Black, CSng(x4 - st1.Length / 2 * 15), CSng(y4 - 15))
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        Case 5 To 7
                            g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                            g4.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)

                    End Select
                End If
            Case 4
                st1 = st
                Dim x4 As Integer = CInt(x2 + hiti * Math.Cos(((sd + ed) / 2) / 180 * Math.PI))
                Dim y4 As Integer = CInt(y2 + hiti * Math.Sin(((sd + ed) / 2) / 180 * Math.PI))
                g4.DrawString(st1, fntc, Brushes.Black, CSng(x4 - st1.Length / 2 * 15 - 10), CSng(y4))
                Select Case sen
                    Case 0
                    Case 1 To 4
                        g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                    Case 5 To 7
                        g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, sd, kd)
                        g4.DrawArc(p2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sd, kd)
                End Select
        End Select
1:        s(1) = rad1 : s(2) = rad2 : s(3) = rad2 - rad1 : s(4) = Math.Round(Math.Abs(rad2 - rad1))
        ' The layout matches Kakudo: index 0 is never set, and indexes 1 to 4 hold both ray
        ' angles, the signed difference and its rounded size.
        Return s
    End Function
    ''' <summary>
    ''' Returns the point at distance dd beyond (x2,y2) on the line from (x1,y1) through (x2,y2), in
    ''' s(1) and s(2). s(0) is never set. A negative dd steps back toward (x1,y1).
    ''' </summary>
    Function Entyou(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, dd As Integer) As Integer()
        Dim x3, y3 As Integer
        Dim s(2) As Integer
        Dim rad1 As Single = Math.Atan2((y1 - y2), x1 - x2) * 180 / Math.PI
        ' cos(180-rad1) equals -cos(rad1) and the minus on sin(180-rad1) gives -sin(rad1), so the
        ' step points away from (x1,y1). Example: (x1,y1) = (0,0), (x2,y2) = (10,0), dd = 5 give
        ' rad1 = 180 and the point (15,0). If the two points coincide, rad1 is 0 and the result is
        ' (x2-dd, y2).
        x3 = CInt(x2 + dd * Math.Cos((180 - rad1) / 180 * Math.PI))
        y3 = CInt(y2 - dd * Math.Sin((180 - rad1) / 180 * Math.PI))
        s(1) = x3 : s(2) = y3
        Return s
    End Function


End Class
