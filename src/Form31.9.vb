' Measures and marks angles on GDI+ drawing surfaces, and finds a point that extends a segment
' beyond one end. Kakudo, GKakudo and G4Kakudo run the same steps but draw on different surfaces:
' g, pg and g4. They share the form's pens (pen1b to pen4b) and fonts (fnt1, fntc, fntcc). Each
' one reads the direction of two rays from a vertex and reduces them to the smaller angle between
' them. It then draws an arc, a label or a right-angle marker as the caller asks, and returns the
' raw directions and the angle. Entyou works only with coordinates and draws nothing.
Partial Public Class Form31
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The vertex is (x2,y2), and the rays run to (x1,y1) and (x3,y3). ka draws the two rays, and
    ''' kei turns on the arc and label drawing. sen picks the arc style, siti is the arc radius,
    ''' hiti is the label radius, and hyouji picks the label mode. The returned array has five
    ''' slots, and slot 0 is left unused. Drawing needs g to be non-null whenever ka or kei is True.
    ''' When both are False, the method only computes.
    ''' </summary>
    Public Function Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim hen(4) As Single
        Dim DEG1 As Single
        Dim DEG2 As Single
        Dim DEG3 As Single
        Dim DEG4 As Single
        Dim DEG5 As Single
        Dim x4 As Integer
        Dim y4 As Integer
        Dim x5 As Integer
        Dim y5 As Integer
        Dim x6 As Integer
        Dim y6 As Integer
        Dim x7 As Integer
        Dim y7 As Integer

        ' Atan2 gives values in (-180,180]. With screen y growing downward, these degrees turn
        ' clockwise, the same way DrawArc measures its angles, so no sign flip is needed. If a
        ' point equals the vertex, Atan2(0,0) gives 0.
        DEG1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI)
        DEG2 = CSng(Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI)
        ' The rays are always drawn with pen2b, whatever sen says.
        If ka = True Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' This wrap keeps the two directions within 180 of each other, so the arc sweeps the inner
        ' angle. Example: DEG1=-170 and DEG2=170 differ by 340. DEG1 is negative, so it becomes
        ' 190, and the difference drops to 20. After this step |DEG2-DEG1| is at most 180.
        If Math.Abs(DEG2 - DEG1) > 180 Then
            If DEG1 + 360 < 360 Then
                DEG1 = 360 + DEG1
            Else
                DEG1 = -360 + DEG1
            End If
        End If
        ' DrawArc needs a start angle and a sweep that is not negative. DEG3 is the smaller
        ' direction, DEG4 the larger, and DEG5 the sweep, which falls in 0 to 180.
        If DEG1 > DEG2 Then
            DEG4 = DEG1
            DEG3 = DEG2
            DEG5 = DEG1 - DEG2
        Else
            DEG4 = DEG2
            DEG3 = DEG1
            DEG5 = DEG2 - DEG1
        End If
        Dim deg6 As String
        Dim Pen1 As Pen
        Dim Pen5 As Pen
        ' Both pens start as pen1b, so a sen outside 1 to 7 leaves them at that default. Pen5 is
        ' only used for the outer arc when sen is 5 to 7.
        Pen1 = pen1b
        Pen5 = pen1b
        ' When kei is False, nothing but the optional rays is drawn. The return values are still
        ' filled in below.
        If kei = True Then

            ' Styles 1 to 4 draw one arc with the chosen pen. Styles 5 to 7 draw two arcs, and
            ' Pen5 sets the outer one. sen 0, or a value above 7, draws no arc in any hyouji mode.
            Select Case sen
                Case 1
                    Pen1 = pen1b
                Case 2
                    Pen1 = pen2b
                Case 3
                    Pen1 = pen3b
                Case 4
                    Pen1 = pen4b
                Case 5
                    Pen1 = pen1b
                    Pen5 = pen1b
                Case 6
                    Pen1 = pen2b
                    Pen5 = pen2b
                Case 7
                    Pen1 = pen1b
                    Pen5 = pen3b
            End Select
            ' Modes 2 and 4 print st exactly as given. Modes 1 and 3 assign deg6 again themselves.
            deg6 = st
            ' A negative hyouji draws nothing. Mode 0 draws the arc only. Mode 1 labels the
            ' measured angle, and mode 3 labels st, each with a degree sign or a right-angle
            ' marker. Modes 2 and 4 print st with other fonts and offsets. Values above 4 draw
            ' nothing.
            Select Case hyouji
                Case Is < 0
                Case 0

                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                        Case 5 To 7
                            g.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            ' The outer arc's bounding box grows by 3 on each side, so its radius
                            ' is siti+3 and it runs alongside the inner arc. Example: siti=20
                            ' gives a box of 46 wide starting at x2-23.
                            g.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)

                    End Select
                    Exit Select
                Case 1
                    ' Math.Round uses banker's rounding here, so 44.5 prints as 44 and 45.5 as 46.
                    ' The string test below also catches angles from 89.5 to 90.5. 89.5 rounds to
                    ' 90, but 90.5 rounds to 90 too.
                    deg6 = Math.Round(Math.Abs(DEG2 - DEG1)).ToString()
                    If deg6 = "90" Then
                        ' For a right angle, a small square is drawn in place of the arc and
                        ' label. This point lies at distance siti along the first ray.
                        x6 = CInt(x2 + siti * Math.Cos(DEG3 / 180 * Math.PI))
                        y6 = CInt(y2 + siti * Math.Sin(DEG3 / 180 * Math.PI))
                        ' The square's outer corner lies along the bisector DEG3+45, at siti*1.42,
                        ' which is about siti*√2 and so close to the diagonal. Example: siti=20,
                        ' DEG3=0 puts the corner near (x2+20, y2+20).
                        x4 = CInt(x2 + siti * 1.42 * Math.Cos((DEG3 + 45) / 180 * Math.PI))
                        y4 = CInt(y2 + siti * 1.42 * Math.Sin((DEG3 + 45) / 180 * Math.PI))
                        ' This point lies at distance siti along the second ray. Both marker edges
                        ' use pen2b, not Pen1.
                        x7 = CInt(x2 + siti * Math.Cos(DEG4 / 180 * Math.PI))
                        y7 = CInt(y2 + siti * Math.Sin(DEG4 / 180 * Math.PI))
                        g.DrawLine(pen2b, x6, y6, x4, y4)
                        g.DrawLine(pen2b, x7, y7, x4, y4)
                    Else
                        ' The label sits on the bisector (DEG3+DEG4)/2 at radius hiti. Example:
                        ' DEG3=0, DEG4=60, hiti=40 puts the anchor at about (x2+35, y2+20).
                        x5 = CInt(x2 + hiti * Math.Cos((DEG3 + DEG4) / 2 / 180 * Math.PI))
                        y5 = CInt(y2 + hiti * Math.Sin((DEG3 + DEG4) / 2 / 180 * Math.PI))
                        ' The text is moved left by 7.5 pixels per character to centre it roughly
                        ' on the anchor. Example: "45" shifts by 15. It is also raised by 15.
                        g.DrawString(deg6 + "°", fnt1, Brushes.Black, CSng(x5 - (deg6.Length / 2 * 15)), y5 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            Case 5 To 7
                                g.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                                g.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)

                        End Select
                    End If
                ' Mode 2 does not measure anything. It prints the caller's st text, with no degree
                ' sign and no special case for "90".
                Case 2
                    x5 = CInt(x2 + hiti * Math.Cos((DEG3 + DEG4) / 2 / 180 * Math.PI))
                    y5 = CInt(y2 + hiti * Math.Sin((DEG3 + DEG4) / 2 / 180 * Math.PI))
                    ' This mode's offsets are 5 pixels further left and 20 up, set for fntcc.
                    g.DrawString(deg6, fntcc, Brushes.Black, CSng(x5 - (deg6.Length / 2 * 15) - 5), y5 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                        Case 5 To 7
                            g.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            g.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)

                    End Select
                Case 3
                    deg6 = st
                    ' The right-angle marker is chosen by st equal to "90", not by the measured
                    ' angle. The square's corner uses DEG3+45 whatever the actual sweep is.
                    If deg6 = "90" Then
                        x6 = CInt(x2 + siti * Math.Cos(DEG3 / 180 * Math.PI))
                        y6 = CInt(y2 + siti * Math.Sin(DEG3 / 180 * Math.PI))
                        x4 = CInt(x2 + siti * 1.42 * Math.Cos((DEG3 + 45) / 180 * Math.PI))
                        y4 = CInt(y2 + siti * 1.42 * Math.Sin((DEG3 + 45) / 180 * Math.PI))
                        x7 = CInt(x2 + siti * Math.Cos(DEG4 / 180 * Math.PI))
                        y7 = CInt(y2 + siti * Math.Sin(DEG4 / 180 * Math.PI))
                        g.DrawLine(pen2b, x6, y6, x4, y4)
                        g.DrawLine(pen2b, x7, y7, x4, y4)
                    Else
                        x5 = CInt(x2 + hiti * Math.Cos((DEG3 + DEG4) / 2 / 180 * Math.PI))
                        y5 = CInt(y2 + hiti * Math.Sin((DEG3 + DEG4) / 2 / 180 * Math.PI))
                        g.DrawString(deg6 + "°", fnt1, Brushes.Black, CSng(x5 - (deg6.Length / 2 * 15)), y5 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            Case 5 To 7
                                g.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                                g.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)

                        End Select
                    End If
                ' Mode 4 prints st in fntc, 10 pixels further left, with no vertical lift. y5 is
                ' the top of the text.
                Case 4
                    deg6 = st
                    x5 = CInt(x2 + hiti * Math.Cos((DEG3 + DEG4) / 2 / 180 * Math.PI))
                    y5 = CInt(y2 + hiti * Math.Sin((DEG3 + DEG4) / 2 / 180 * Math.PI))
                    g.DrawString(deg6, fntc, Brushes.Black, CSng(x5 - (deg6.Length / 2 * 15) - 10), y5)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                        Case 5 To 7
                            g.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            g.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)


                    End Select
            End Select
        End If

        ' DEG1 is returned after the wrap above, so it may fall outside (-180,180]. Example: -170
        ' comes back as 190.
        hen(1) = DEG1
        hen(2) = DEG2
        ' This signed difference lies within [-180,180]. Its sign tells which side the second ray
        ' lies on, clockwise on screen, when it is positive.
        hen(3) = DEG2 - DEG1
        ' The rounded absolute value equals the number that mode 1 prints.
        hen(4) = CSng(Math.Round(Math.Abs(DEG2 - DEG1)))
        Return hen
    End Function
    ''' <summary>
    ''' Same inputs, steps and return array as Kakudo, but every line, arc and string goes to pg,
    ''' which must be non-null whenever ka or kei is True.
    ''' </summary>
    Public Function GKakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim hen(4) As Single
        Dim DEG1 As Single
        Dim DEG2 As Single
        Dim DEG3 As Single
        Dim DEG4 As Single
        Dim DEG5 As Single
        Dim x4 As Integer
        Dim y4 As Integer
        Dim x5 As Integer
        Dim y5 As Integer
        Dim x6 As Integer
        Dim y6 As Integer
        Dim x7 As Integer
        Dim y7 As Integer

        ' Example: a vertex at (100,100) with rays to (150,100) and (100,50) gives DEG1=0 and
        ' DEG2=-90, because y grows downward.
        DEG1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI)
        DEG2 = CSng(Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI)
        If ka = True Then
            pg.DrawLine(pen2b, x2, y2, x1, y1)
            pg.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' For the example, |−90−0| is 90, so no wrap happens. For DEG1=10 and DEG2=-175, DEG1 is
        ' positive and becomes -350, leaving a difference of 175.
        If Math.Abs(DEG2 - DEG1) > 180 Then
            If DEG1 + 360 < 360 Then
                DEG1 = 360 + DEG1
            Else
                DEG1 = -360 + DEG1
            End If
        End If
        ' In the 0/-90 example, DEG3=-90, DEG4=0 and DEG5=90, so the arc starts on the upward ray
        ' and sweeps clockwise to the right-hand ray.
        If DEG1 > DEG2 Then
            DEG4 = DEG1
            DEG3 = DEG2
            DEG5 = DEG1 - DEG2
        Else
            DEG4 = DEG2
            DEG3 = DEG1
            DEG5 = DEG2 - DEG1
        End If
        Dim deg6 As String
        Dim Pen1 As Pen
        Dim Pen5 As Pen
        Pen1 = pen1b
        Pen5 = pen1b
        If kei = True Then

            Select Case sen
                Case 1
                    Pen1 = pen1b
                Case 2
                    Pen1 = pen2b
                Case 3
                    Pen1 = pen3b
                Case 4
                    Pen1 = pen4b
                Case 5
                    Pen1 = pen1b
                    Pen5 = pen1b
                Case 6
                    Pen1 = pen2b
                    Pen5 = pen2b
                Case 7
                    Pen1 = pen1b
                    Pen5 = pen3b
            End Select
            deg6 = st
            ' The mode numbers mean the same here as in Kakudo. Only the surface differs.
            Select Case hyouji
                Case Is < 0
                Case 0

                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                        Case 5 To 7
                            pg.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            pg.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)

                    End Select
                    Exit Select
                Case 1
                    deg6 = Math.Round(Math.Abs(DEG2 - DEG1)).ToString()
                    ' In the 0/-90 example the rounded text is "90". The marker's corner lands at
                    ' angle -45, at about (114,86) for siti=10.
                    If deg6 = "90" Then
                        x6 = CInt(x2 + siti * Math.Cos(DEG3 / 180 * Math.PI))
                        y6 = CInt(y2 + siti * Math.Sin(DEG3 / 180 * Math.PI))
                        x4 = CInt(x2 + siti * 1.42 * Math.Cos((DEG3 + 45) / 180 * Math.PI))
                        y4 = CInt(y2 + siti * 1.42 * Math.Sin((DEG3 + 45) / 180 * Math.PI))
                        x7 = CInt(x2 + siti * Math.Cos(DEG4 / 180 * Math.PI))
                        y7 = CInt(y2 + siti * Math.Sin(DEG4 / 180 * Math.PI))
                        pg.DrawLine(pen2b, x6, y6, x4, y4)
                        pg.DrawLine(pen2b, x7, y7, x4, y4)
                    Else
                        x5 = CInt(x2 + hiti * Math.Cos((DEG3 + DEG4) / 2 / 180 * Math.PI))
                        y5 = CInt(y2 + hiti * Math.Sin((DEG3 + DEG4) / 2 / 180 * Math.PI))
                        ' In the non-right case the label gets a "°" appended. The centring width
                        ' counts only the digits, so the degree sign pushes the text slightly
                        ' right.
                        pg.DrawString(deg6 + "°", fnt1, Brushes.Black, CSng(x5 - (deg6.Length / 2 * 15)), y5 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                pg.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            Case 5 To 7
                                pg.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                                pg.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)

                        End Select
                    End If
                Case 2
                    x5 = CInt(x2 + hiti * Math.Cos((DEG3 + DEG4) / 2 / 180 * Math.PI))
                    y5 = CInt(y2 + hiti * Math.Sin((DEG3 + DEG4) / 2 / 180 * Math.PI))
                    ' deg6 still holds st here, set before the mode switch.
                    pg.DrawString(deg6, fntcc, Brushes.Black, CSng(x5 - (deg6.Length / 2 * 15) - 5), y5 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                        Case 5 To 7
                            pg.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            pg.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)

                    End Select
                Case 3
                    deg6 = st
                    If deg6 = "90" Then
                        x6 = CInt(x2 + siti * Math.Cos(DEG3 / 180 * Math.PI))
                        y6 = CInt(y2 + siti * Math.Sin(DEG3 / 180 * Math.PI))
                        x4 = CInt(x2 + siti * 1.42 * Math.Cos((DEG3 + 45) / 180 * Math.PI))
                        y4 = CInt(y2 + siti * 1.42 * Math.Sin((DEG3 + 45) / 180 * Math.PI))
                        x7 = CInt(x2 + siti * Math.Cos(DEG4 / 180 * Math.PI))
                        y7 = CInt(y2 + siti * Math.Sin(DEG4 / 180 * Math.PI))
                        pg.DrawLine(pen2b, x6, y6, x4, y4)
                        pg.DrawLine(pen2b, x7, y7, x4, y4)
                    Else
                        x5 = CInt(x2 + hiti * Math.Cos((DEG3 + DEG4) / 2 / 180 * Math.PI))
                        y5 = CInt(y2 + hiti * Math.Sin((DEG3 + DEG4) / 2 / 180 * Math.PI))
                        ' Mode 3 always prints st with a degree sign, whatever the two rays
                        ' actually measure.
                        pg.DrawString(deg6 + "°", fnt1, Brushes.Black, CSng(x5 - (deg6.Length / 2 * 15)), y5 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                pg.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            Case 5 To 7
                                pg.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                                pg.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)

                        End Select
                    End If
                Case 4
                    deg6 = st
                    x5 = CInt(x2 + hiti * Math.Cos((DEG3 + DEG4) / 2 / 180 * Math.PI))
                    y5 = CInt(y2 + hiti * Math.Sin((DEG3 + DEG4) / 2 / 180 * Math.PI))
                    ' A long st moves further left. Example: a six-character text shifts by 45+10
                    ' pixels.
                    pg.DrawString(deg6, fntc, Brushes.Black, CSng(x5 - (deg6.Length / 2 * 15) - 10), y5)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                        Case 5 To 7
                            pg.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            pg.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)


                    End Select
            End Select
        End If

        ' The return layout matches Kakudo, slots 1 to 4, so callers can read the results of
        ' either method the same way.
        hen(1) = DEG1
        hen(2) = DEG2
        hen(3) = DEG2 - DEG1
        hen(4) = CSng(Math.Round(Math.Abs(DEG2 - DEG1)))
        Return hen
    End Function

    ''' <summary>
    ''' This variant renders on g4 with the same logic and return layout as Kakudo and GKakudo. Any
    ''' change to the angle handling has to be copied to all three to keep their output the same.
    ''' </summary>
    Public Function G4Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim hen(4) As Single
        Dim DEG1 As Single
        Dim DEG2 As Single
        Dim DEG3 As Single
        Dim DEG4 As Single
        Dim DEG5 As Single
        Dim x4 As Integer
        Dim y4 As Integer
        Dim x5 As Integer
        Dim y5 As Integer
        Dim x6 As Integer
        Dim y6 As Integer
        Dim x7 As Integer
        Dim y7 As Integer

        DEG1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI)
        DEG2 = CSng(Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI)
        If ka = True Then
            g4.DrawLine(pen2b, x2, y2, x1, y1)
            g4.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Without this wrap, rays at 170 and -170 would give a 340-degree arc round the outside,
        ' not the 20-degree inner angle.
        If Math.Abs(DEG2 - DEG1) > 180 Then
            If DEG1 + 360 < 360 Then
                DEG1 = 360 + DEG1
            Else
                DEG1 = -360 + DEG1
            End If
        End If
        If DEG1 > DEG2 Then
            DEG4 = DEG1
            DEG3 = DEG2
            DEG5 = DEG1 - DEG2
        Else
            DEG4 = DEG2
            DEG3 = DEG1
            DEG5 = DEG2 - DEG1
        End If
        Dim deg6 As String
        Dim Pen1 As Pen
        Dim Pen5 As Pen
        Pen1 = pen1b
        Pen5 = pen1b
        If kei = True Then

            Select Case sen
                Case 1
                    Pen1 = pen1b
                Case 2
                    Pen1 = pen2b
                Case 3
                    Pen1 = pen3b
                Case 4
                    Pen1 = pen4b
                Case 5
                    Pen1 = pen1b
                    Pen5 = pen1b
                Case 6
                    Pen1 = pen2b
                    Pen5 = pen2b
                Case 7
                    Pen1 = pen1b
                    Pen5 = pen3b
            End Select
            deg6 = st
            Select Case hyouji
                Case Is < 0
                Case 0

                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                        Case 5 To 7
                            g4.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            g4.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)

                    End Select
                    Exit Select
                Case 1
                    deg6 = Math.Round(Math.Abs(DEG2 - DEG1)).ToString()
                    ' The marker is drawn only when the rounded text is exactly "90", so 89.4 gets
                    ' a normal "89°" label and arc.
                    If deg6 = "90" Then
                        x6 = CInt(x2 + siti * Math.Cos(DEG3 / 180 * Math.PI))
                        y6 = CInt(y2 + siti * Math.Sin(DEG3 / 180 * Math.PI))
                        x4 = CInt(x2 + siti * 1.42 * Math.Cos((DEG3 + 45) / 180 * Math.PI))
                        y4 = CInt(y2 + siti * 1.42 * Math.Sin((DEG3 + 45) / 180 * Math.PI))
                        x7 = CInt(x2 + siti * Math.Cos(DEG4 / 180 * Math.PI))
                        y7 = CInt(y2 + siti * Math.Sin(DEG4 / 180 * Math.PI))
                        g4.DrawLine(pen2b, x6, y6, x4, y4)
                        g4.DrawLine(pen2b, x7, y7, x4, y4)
                    Else
                        x5 = CInt(x2 + hiti * Math.Cos((DEG3 + DEG4) / 2 / 180 * Math.PI))
                        y5 = CInt(y2 + hiti * Math.Sin((DEG3 + DEG4) / 2 / 180 * Math.PI))
                        ' Example: a 120-degree angle prints "120°" at an anchor shifted left by
                        ' 22.5 pixels, after CSng.
                        g4.DrawString(deg6 + "°", fnt1, Brushes.Black, CSng(x5 - (deg6.Length / 2 * 15)), y5 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g4.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            Case 5 To 7
                                g4.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                                g4.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)

                        End Select
                    End If
                Case 2
                    x5 = CInt(x2 + hiti * Math.Cos((DEG3 + DEG4) / 2 / 180 * Math.PI))
                    y5 = CInt(y2 + hiti * Math.Sin((DEG3 + DEG4) / 2 / 180 * Math.PI))
                    ' Mode 2 uses the same bisector anchor as the other modes, so hiti sets how
                    ' far out along the inner angle the text sits.
                    g4.DrawString(deg6, fntcc, Brushes.Black, CSng(x5 - (deg6.Length / 2 * 15) - 5), y5 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                        Case 5 To 7
                            g4.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            g4.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)

                    End Select
                Case 3
                    deg6 = st
                    If deg6 = "90" Then
                        x6 = CInt(x2 + siti * Math.Cos(DEG3 / 180 * Math.PI))
                        y6 = CInt(y2 + siti * Math.Sin(DEG3 / 180 * Math.PI))
                        x4 = CInt(x2 + siti * 1.42 * Math.Cos((DEG3 + 45) / 180 * Math.PI))
                        y4 = CInt(y2 + siti * 1.42 * Math.Sin((DEG3 + 45) / 180 * Math.PI))
                        x7 = CInt(x2 + siti * Math.Cos(DEG4 / 180 * Math.PI))
                        y7 = CInt(y2 + siti * Math.Sin(DEG4 / 180 * Math.PI))
                        g4.DrawLine(pen2b, x6, y6, x4, y4)
                        g4.DrawLine(pen2b, x7, y7, x4, y4)
                    Else
                        x5 = CInt(x2 + hiti * Math.Cos((DEG3 + DEG4) / 2 / 180 * Math.PI))
                        y5 = CInt(y2 + hiti * Math.Sin((DEG3 + DEG4) / 2 / 180 * Math.PI))
                        g4.DrawString(deg6 + "°", fnt1, Brushes.Black, CSng(x5 - (deg6.Length / 2 * 15)), y5 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g4.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            Case 5 To 7
                                g4.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                                g4.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)

                        End Select
                    End If
                Case 4
                    deg6 = st
                    x5 = CInt(x2 + hiti * Math.Cos((DEG3 + DEG4) / 2 / 180 * Math.PI))
                    y5 = CInt(y2 + hiti * Math.Sin((DEG3 + DEG4) / 2 / 180 * Math.PI))
                    ' This mode does not check st, so a "90" here prints as text and gets an arc,
                    ' never the square.
                    g4.DrawString(deg6, fntc, Brushes.Black, CSng(x5 - (deg6.Length / 2 * 15) - 10), y5)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                        Case 5 To 7
                            g4.DrawArc(Pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, DEG3, DEG5)
                            g4.DrawArc(Pen5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, DEG3, DEG5)


                    End Select
            End Select
        End If

        ' The vertex coordinates are not returned. Only the angle values are, with slot 0 left at
        ' 0.
        hen(1) = DEG1
        hen(2) = DEG2
        hen(3) = DEG2 - DEG1
        hen(4) = CSng(Math.Round(Math.Abs(DEG2 - DEG1)))
        Return hen
    End Function

    ''' <summary>
    ''' Returns the point that lies dd pixels past (x2,y2) on the line from (x1,y1), in slots 1 and
    ''' 2, with slot 0 unused. A negative dd moves back toward (x1,y1).
    ''' </summary>
    Public Function Entyou(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, dd As Integer) As Integer()
        Dim hen(2) As Integer
        Dim xx As Integer
        Dim yy As Integer
        Dim deg3 As Single

        ' deg3 is the direction from the end point (x2,y2) back toward (x1,y1). If the two points
        ' are the same, Atan2(0,0) gives 0.
        deg3 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI)
        ' cos(180−θ) equals −cos θ, so this is x2 − dd·cos θ, a step away from (x1,y1). Example:
        ' (0,0) to (10,0) gives θ=180, so with dd=5, xx=15.
        xx = CInt(x2 + dd * Math.Cos((180 - deg3) / 180 * Math.PI))
        ' sin(180−θ) equals sin θ, so this is y2 − dd·sin θ, again pointing away from (x1,y1). In
        ' the example yy stays 0. CInt rounds the result to the nearest whole pixel.
        yy = CInt(y2 - dd * Math.Sin((180 - deg3) / 180 * Math.PI))
        hen(1) = xx
        hen(2) = yy

        Return hen
    End Function
End Class
