' Measures the angle at vertex (x2,y2) between the rays to (x1,y1) and (x3,y3), can draw the rays,
' an arc marker, a right-angle box or a label there, and also extends a segment past its end
' point. Kakudo, GKakudo and G4Kakudo share one algorithm. Atan2 gives each ray's screen
' direction, the first direction is shifted by 360 so the marked angle is at most 180 degrees, sen
' picks the pens, hyouji picks the marking, and a Single array returns the results in slots 1 to
' 4. The three differ only in which of the form's g, pg and g4 surfaces they draw on. All read the
' shared pens pen1b to pen4b and fonts fnt1, fntc and fntcc, which must be set before any drawing
' call.
Partial Public Class Form86
    Inherits Form

    ''' <summary>
    ''' Draws on g. Inputs: sen chooses the arc style (0 none, 1 to 4 single arc, 5 to 7 double
    ''' arc), siti is the arc radius, hyouji the marking mode, st caller text, hiti the label
    ''' distance from the vertex, ka draws the two rays and kei enables all marking.
    ''' </summary>
    Public Function Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        ' Only slots 1 to 4 are filled, so slot 0 stays zero.
        Dim kk(4) As Single
        Dim n1, n2, k, k2, k1 As Single
        ' Atan2 runs on screen coordinates, where y grows downward, so directions grow clockwise,
        ' which is the same sense DrawArc uses for its angles. The range is -180 to 180, and a
        ' point straight below the vertex gives 90.
        n1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / (Math.PI))
        n2 = CSng(Math.Atan2(y3 - y2, x3 - x2) * 180 / (Math.PI))
        ' The rays are drawn from the raw points before the 360 shift below, so that shift never
        ' changes them.
        If ka = True Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Shifting n1 by a full turn keeps the same ray but selects the angle of at most 180
        ' degrees. For example n1 = -170 and n2 = 170 differ by 340, so n1 becomes 190 and the gap
        ' drops to 20.
        If Math.Abs(n2 - n1) > 180 Then
            If n1 + 360 < 360 Then
                n1 = 360 + n1
            Else
                n1 = -360 + n1
            End If
        End If
        ' k is the start direction, k2 the end direction and k1 the positive sweep, so DrawArc
        ' always runs clockwise from the smaller direction. With n1 = 190 and n2 = 170 this gives
        ' k = 170, k2 = 190 and k1 = 20.
        If n1 > n2 Then
            k2 = n1
            k = n2
            k1 = n1 - n2
        Else
            k2 = n2
            k = n1
            k1 = n2 - n1
        End If
        Dim d As String
        ' s draws the inner arc and k11 the outer arc of sen 5 to 7. Both default to pen1b, so
        ' neither is unset when sen falls outside 1 to 7.
        Dim s, k11 As Pen
        s = pen1b
        k11 = pen1b
        ' With kei False nothing past the rays is drawn, but the directions are still computed and
        ' returned.
        If kei = True Then
            If sen = 1 Then
                s = pen1b
            ElseIf sen = 2 Then
                s = pen2b
            ElseIf sen = 3 Then
                s = pen3b
            ElseIf sen = 4 Then
                s = pen4b
            ElseIf sen = 5 Then
                s = pen1b
                k11 = pen1b
            ElseIf sen = 6 Then
                s = pen2b
                k11 = pen2b
            ElseIf sen = 7 Then
                s = pen1b
                k11 = pen3b
            End If
            ' d starts as the caller's text. Mode 2 prints it unchanged, and mode 1 overwrites it
            ' with the measured value.
            d = st
            Dim hx, hy, tx, ty, tx1, ty1, tx2, ty2 As Integer
            ' hyouji below 0 or above 4 draws nothing. Mode 0 draws the arc only, 1 labels the
            ' measured degrees, 3 labels st the same way, and 2 and 4 print st in other fonts and
            ' offsets.
            Select Case hyouji
                Case Is < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            ' The bounding square has side 2*siti and is centred on the vertex, so
                            ' the arc has radius siti.
                            g.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                        Case 5 To 7
                            g.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            ' The second arc's rectangle is 3 pixels larger on every side, so it
                            ' sits at radius siti+3 and forms a double arc drawn with k11.
                            g.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                    End Select
                Case 1
                    ' Math.Round rounds halves to even by default, so both 89.5 and 90.5 become
                    ' "90" and produce the right-angle box.
                    d = Math.Round(Math.Abs(n2 - n1)).ToString()
                    ' For a right angle the box replaces both the label and the arc.
                    If d = "90" Then
                        ' The box runs from a point at radius siti on each ray to a corner at
                        ' radius siti*1.42, about siti times the square root of 2, on the bisector
                        ' k+45. Example: vertex (100,100), siti 20, k 0 gives tx1 (120,100), tx
                        ' (120,120) and tx2 (100,120).
                        tx1 = CInt(x2 + siti * Math.Cos(k / 180 * Math.PI))
                        ty1 = CInt(y2 + siti * Math.Sin(k / 180 * Math.PI))
                        tx = CInt(x2 + siti * 1.42 * Math.Cos((k + 45) / 180 * Math.PI))
                        ty = CInt(y2 + siti * 1.42 * Math.Sin((k + 45) / 180 * Math.PI))
                        tx2 = CInt(x2 + siti * Math.Cos(k2 / 180 * Math.PI))
                        ty2 = CInt(y2 + siti * Math.Sin(k2 / 180 * Math.PI))
                        g.DrawLine(pen2b, tx1, ty1, tx, ty)
                        g.DrawLine(pen2b, tx2, ty2, tx, ty)
                    Else
                        ' The label anchor lies hiti along the bisector (k+k2)/2. Example: k 0, k2
                        ' 60 and hiti 40 give 30 degrees, so hx = x2+35 and hy = y2+20.
                        hx = CInt(x2 + hiti * Math.Cos(((k + k2) / 2) / 180 * Math.PI))
                        hy = CInt(y2 + hiti * Math.Sin(((k + k2) / 2) / 180 * Math.PI))
                        ' The x shift of half the text length times 15 roughly centres the text;
                        ' "/" is floating division, so "45" moves 15 pixels left and "135" moves
                        ' 22.5. The text also rises 15 pixels and carries a degree sign.
                        g.DrawString(d + "°", fnt1, Brushes.Black, CSng(hx - d.Length / 2 * 15), CSng(hy - 15))
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            Case 5 To 7
                                g.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                                g.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                        End Select
                    End If
                Case 2
                    hx = CInt(x2 + hiti * Math.Cos(((k + k2) / 2) / 180 * Math.PI))
                    hy = CInt(y2 + hiti * Math.Sin(((k + k2) / 2) / 180 * Math.PI))
                    ' Mode 2 prints st as given, without a degree sign, in fntcc, 5 pixels further
                    ' left and 20 up.
                    g.DrawString(d, fntcc, Brushes.Black, CSng(hx - d.Length / 2 * 15 - 5), CSng(hy - 20))
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                        Case 5 To 7
                            g.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            g.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                    End Select
                Case 3
                    ' Mode 3 treats st as the value to show, so the right-angle box appears only
                    ' when the caller passes exactly the text "90", whatever the measured angle.
                    d = st
                    If d = "90" Then
                        tx1 = CInt(x2 + siti * Math.Cos(k / 180 * Math.PI))
                        ty1 = CInt(y2 + siti * Math.Sin(k / 180 * Math.PI))
                        tx = CInt(x2 + siti * 1.42 * Math.Cos((k + 45) / 180 * Math.PI))
                        ty = CInt(y2 + siti * 1.42 * Math.Sin((k + 45) / 180 * Math.PI))
                        tx2 = CInt(x2 + siti * Math.Cos(k2 / 180 * Math.PI))
                        ty2 = CInt(y2 + siti * Math.Sin(k2 / 180 * Math.PI))
                        g.DrawLine(pen2b, tx1, ty1, tx, ty)
                        g.DrawLine(pen2b, tx2, ty2, tx, ty)
                    Else
                        hx = CInt(x2 + hiti * Math.Cos(((k + k2) / 2) / 180 * Math.PI))
                        hy = CInt(y2 + hiti * Math.Sin(((k + k2) / 2) / 180 * Math.PI))
                        g.DrawString(d + "°", fnt1, Brushes.Black, CSng(hx - d.Length / 2 * 15), CSng(hy - 15))
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            Case 5 To 7
                                g.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                                g.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                        End Select
                    End If
                Case 4
                    d = st
                    ' Same bisector anchor as the other label modes.
                    hx = CInt(x2 + hiti * Math.Cos(((k + k2) / 2) / 180 * Math.PI))
                    hy = CInt(y2 + hiti * Math.Sin(((k + k2) / 2) / 180 * Math.PI))
                    ' Mode 4 uses fntc, moves the text 10 extra pixels left and does not lift it,
                    ' so the text starts at the anchor's height.
                    g.DrawString(d, fntc, Brushes.Black, CSng(hx - d.Length / 2 * 15 - 10), CSng(hy))
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                        Case 5 To 7
                            g.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            g.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                    End Select
            End Select
        End If
        ' kk(1) is n1 after the shift and may lie outside -180 to 180, for example 190. kk(3) is
        ' signed and positive when the second ray lies clockwise on screen from the first, with
        ' magnitude at most 180. kk(4) is that magnitude rounded the same way as the mode 1 label.
        kk(1) = CSng(n1)
        kk(2) = CSng(n2)
        kk(3) = CSng(n2 - n1)
        kk(4) = CSng(Math.Round(Math.Abs(n2 - n1)))
        Return kk
    End Function
    ''' <summary>
    ''' Same measurement and marking as Kakudo, drawn on pg. The right-angle box for hyouji 1 goes
    ''' to pg as well.
    ''' </summary>
    Public Function GKakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim kk(4) As Single
        Dim n1, n2, k, k2, k1 As Single
        ' The direction and shift steps match Kakudo line for line, so a change to them must be
        ' copied to all three functions or their returned values will disagree.
        n1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / (Math.PI))
        n2 = CSng(Math.Atan2(y3 - y2, x3 - x2) * 180 / (Math.PI))
        If ka = True Then
            pg.DrawLine(pen2b, x2, y2, x1, y1)
            pg.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Same 360 shift as Kakudo: only n1 moves, so kk(2) always equals the raw Atan2 direction
        ' of the second ray.
        If Math.Abs(n2 - n1) > 180 Then
            If n1 + 360 < 360 Then
                n1 = 360 + n1
            Else
                n1 = -360 + n1
            End If
        End If
        ' k, k2 and k1 drive every arc and label placement below, so they must be set before the
        ' kei block.
        If n1 > n2 Then
            k2 = n1
            k = n2
            k1 = n1 - n2
        Else
            k2 = n2
            k = n1
            k1 = n2 - n1
        End If
        Dim d As String
        Dim s, k11 As Pen
        s = pen1b
        k11 = pen1b
        ' The pen choice is the same as in Kakudo. A sen above 7 keeps pen1b but draws no arc,
        ' because the inner Select Case only lists 0 to 7.
        If kei = True Then
            If sen = 1 Then
                s = pen1b
            ElseIf sen = 2 Then
                s = pen2b
            ElseIf sen = 3 Then
                s = pen3b
            ElseIf sen = 4 Then
                s = pen4b
            ElseIf sen = 5 Then
                s = pen1b
                k11 = pen1b
            ElseIf sen = 6 Then
                s = pen2b
                k11 = pen2b
            ElseIf sen = 7 Then
                s = pen1b
                k11 = pen3b
            End If
            d = st
            Dim hx, hy, tx, ty, tx1, ty1, tx2, ty2 As Integer
            Select Case hyouji
                Case Is < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                        Case 5 To 7
                            pg.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            pg.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                    End Select
                Case 1
                    ' The measured value is rounded before the comparison with "90", so a
                    ' near-right angle on pg also gets the box instead of a label.
                    d = Math.Round(Math.Abs(n2 - n1)).ToString()
                    If d = "90" Then
                        tx1 = CInt(x2 + siti * Math.Cos(k / 180 * Math.PI))
                        ty1 = CInt(y2 + siti * Math.Sin(k / 180 * Math.PI))
                        tx = CInt(x2 + siti * 1.42 * Math.Cos((k + 45) / 180 * Math.PI))
                        ty = CInt(y2 + siti * 1.42 * Math.Sin((k + 45) / 180 * Math.PI))
                        tx2 = CInt(x2 + siti * Math.Cos(k2 / 180 * Math.PI))
                        ty2 = CInt(y2 + siti * Math.Sin(k2 / 180 * Math.PI))
                        pg.DrawLine(pen2b, tx1, ty1, tx, ty)
                        pg.DrawLine(pen2b, tx2, ty2, tx, ty)
                    Else
                        hx = CInt(x2 + hiti * Math.Cos(((k + k2) / 2) / 180 * Math.PI))
                        hy = CInt(y2 + hiti * Math.Sin(((k + k2) / 2) / 180 * Math.PI))
                        pg.DrawString(d + "°", fnt1, Brushes.Black, CSng(hx - d.Length / 2 * 15), CSng(hy - 15))
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                pg.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            Case 5 To 7
                                pg.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                                pg.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                        End Select
                    End If
                Case 2
                    hx = CInt(x2 + hiti * Math.Cos(((k + k2) / 2) / 180 * Math.PI))
                    hy = CInt(y2 + hiti * Math.Sin(((k + k2) / 2) / 180 * Math.PI))
                    pg.DrawString(d, fntcc, Brushes.Black, CSng(hx - d.Length / 2 * 15 - 5), CSng(hy - 20))
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                        Case 5 To 7
                            pg.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            pg.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                    End Select
                Case 3
                    d = st
                    ' As in Kakudo's mode 3, the test is on the caller's text, not on the
                    ' geometry.
                    If d = "90" Then
                        tx1 = CInt(x2 + siti * Math.Cos(k / 180 * Math.PI))
                        ty1 = CInt(y2 + siti * Math.Sin(k / 180 * Math.PI))
                        tx = CInt(x2 + siti * 1.42 * Math.Cos((k + 45) / 180 * Math.PI))
                        ty = CInt(y2 + siti * 1.42 * Math.Sin((k + 45) / 180 * Math.PI))
                        tx2 = CInt(x2 + siti * Math.Cos(k2 / 180 * Math.PI))
                        ty2 = CInt(y2 + siti * Math.Sin(k2 / 180 * Math.PI))
                        pg.DrawLine(pen2b, tx1, ty1, tx, ty)
                        pg.DrawLine(pen2b, tx2, ty2, tx, ty)
                    Else
                        hx = CInt(x2 + hiti * Math.Cos(((k + k2) / 2) / 180 * Math.PI))
                        hy = CInt(y2 + hiti * Math.Sin(((k + k2) / 2) / 180 * Math.PI))
                        pg.DrawString(d + "°", fnt1, Brushes.Black, CSng(hx - d.Length / 2 * 15), CSng(hy - 15))
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                pg.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            Case 5 To 7
                                pg.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                                pg.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                        End Select
                    End If
                Case 4
                    d = st
                    hx = CInt(x2 + hiti * Math.Cos(((k + k2) / 2) / 180 * Math.PI))
                    hy = CInt(y2 + hiti * Math.Sin(((k + k2) / 2) / 180 * Math.PI))
                    pg.DrawString(d, fntc, Brushes.Black, CSng(hx - d.Length / 2 * 15 - 10), CSng(hy))
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                        Case 5 To 7
                            pg.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            pg.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                    End Select
            End Select
        End If
        ' The results are filled whether or not kei or ka drew anything, so the function also
        ' serves as a pure angle query when both are False.
        kk(1) = CSng(n1)
        kk(2) = CSng(n2)
        kk(3) = CSng(n2 - n1)
        kk(4) = CSng(Math.Round(Math.Abs(n2 - n1)))
        Return kk
    End Function
    ''' <summary>
    ''' Same as Kakudo, drawn mostly on g4. With ka the first ray goes to pg and the second to g4.
    ''' The hyouji 1 right-angle box goes to g4, so pg and g4 must both be assigned.
    ''' </summary>
    Public Function G4Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim kk(4) As Single
        Dim n1, n2, k, k2, k1 As Single
        n1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / (Math.PI))
        n2 = CSng(Math.Atan2(y3 - y2, x3 - x2) * 180 / (Math.PI))
        ' The two rays go to different surfaces, so with ka True both pg and g4 must be usable.
        If ka = True Then
            pg.DrawLine(pen2b, x2, y2, x1, y1)
            g4.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Same normalization as the other two functions; the returned values depend only on the
        ' coordinates, not on the surfaces.
        If Math.Abs(n2 - n1) > 180 Then
            If n1 + 360 < 360 Then
                n1 = 360 + n1
            Else
                n1 = -360 + n1
            End If
        End If
        If n1 > n2 Then
            k2 = n1
            k = n2
            k1 = n1 - n2
        Else
            k2 = n2
            k = n1
            k1 = n2 - n1
        End If
        Dim d As String
        Dim s, k11 As Pen
        s = pen1b
        k11 = pen1b
        If kei = True Then
            If sen = 1 Then
                s = pen1b
            ElseIf sen = 2 Then
                s = pen2b
            ElseIf sen = 3 Then
                s = pen3b
            ElseIf sen = 4 Then
                s = pen4b
            ElseIf sen = 5 Then
                s = pen1b
                k11 = pen1b
            ElseIf sen = 6 Then
                s = pen2b
                k11 = pen2b
            ElseIf sen = 7 Then
                s = pen1b
                k11 = pen3b
            End If
            d = st
            Dim hx, hy, tx, ty, tx1, ty1, tx2, ty2 As Integer
            ' Every marking in this function goes to g4, including the arcs, labels and
            ' right-angle box.
            Select Case hyouji
                Case Is < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                        Case 5 To 7
                            g4.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            g4.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                    End Select
                Case 1
                    ' Rounded to whole degrees as in Kakudo, so an angle of 90.4 prints no label
                    ' but draws the box on g4.
                    d = Math.Round(Math.Abs(n2 - n1)).ToString()
                    If d = "90" Then
                        tx1 = CInt(x2 + siti * Math.Cos(k / 180 * Math.PI))
                        ty1 = CInt(y2 + siti * Math.Sin(k / 180 * Math.PI))
                        tx = CInt(x2 + siti * 1.42 * Math.Cos((k + 45) / 180 * Math.PI))
                        ty = CInt(y2 + siti * 1.42 * Math.Sin((k + 45) / 180 * Math.PI))
                        tx2 = CInt(x2 + siti * Math.Cos(k2 / 180 * Math.PI))
                        ty2 = CInt(y2 + siti * Math.Sin(k2 / 180 * Math.PI))
                        g4.DrawLine(pen2b, tx1, ty1, tx, ty)
                        g4.DrawLine(pen2b, tx2, ty2, tx, ty)
                    Else
                        hx = CInt(x2 + hiti * Math.Cos(((k + k2) / 2) / 180 * Math.PI))
                        hy = CInt(y2 + hiti * Math.Sin(((k + k2) / 2) / 180 * Math.PI))
                        g4.DrawString(d + "°", fnt1, Brushes.Black, CSng(hx - d.Length / 2 * 15), CSng(hy - 15))
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g4.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            Case 5 To 7
                                g4.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                                g4.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                        End Select
                    End If
                Case 2
                    hx = CInt(x2 + hiti * Math.Cos(((k + k2) / 2) / 180 * Math.PI))
                    hy = CInt(y2 + hiti * Math.Sin(((k + k2) / 2) / 180 * Math.PI))
                    g4.DrawString(d, fntcc, Brushes.Black, CSng(hx - d.Length / 2 * 15 - 5), CSng(hy - 20))
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                        Case 5 To 7
                            g4.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            g4.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                    End Select
                Case 3
                    d = st
                    If d = "90" Then
                        tx1 = CInt(x2 + siti * Math.Cos(k / 180 * Math.PI))
                        ty1 = CInt(y2 + siti * Math.Sin(k / 180 * Math.PI))
                        tx = CInt(x2 + siti * 1.42 * Math.Cos((k + 45) / 180 * Math.PI))
                        ty = CInt(y2 + siti * 1.42 * Math.Sin((k + 45) / 180 * Math.PI))
                        tx2 = CInt(x2 + siti * Math.Cos(k2 / 180 * Math.PI))
                        ty2 = CInt(y2 + siti * Math.Sin(k2 / 180 * Math.PI))
                        g4.DrawLine(pen2b, tx1, ty1, tx, ty)
                        g4.DrawLine(pen2b, tx2, ty2, tx, ty)
                    Else
                        hx = CInt(x2 + hiti * Math.Cos(((k + k2) / 2) / 180 * Math.PI))
                        hy = CInt(y2 + hiti * Math.Sin(((k + k2) / 2) / 180 * Math.PI))
                        g4.DrawString(d + "°", fnt1, Brushes.Black, CSng(hx - d.Length / 2 * 15), CSng(hy - 15))
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g4.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            Case 5 To 7
                                g4.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                                g4.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                        End Select
                    End If
                Case 4
                    d = st
                    hx = CInt(x2 + hiti * Math.Cos(((k + k2) / 2) / 180 * Math.PI))
                    hy = CInt(y2 + hiti * Math.Sin(((k + k2) / 2) / 180 * Math.PI))
                    g4.DrawString(d, fntc, Brushes.Black, CSng(hx - d.Length / 2 * 15 - 10), CSng(hy))
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                        Case 5 To 7
                            g4.DrawArc(s, x2 - siti, y2 - siti, siti * 2, siti * 2, k, k1)
                            g4.DrawArc(k11, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k, k1)
                    End Select
            End Select
        End If
        ' Slot layout matches Kakudo, so callers can swap between the three functions without
        ' changing how they read the results.
        kk(1) = CSng(n1)
        kk(2) = CSng(n2)
        kk(3) = CSng(n2 - n1)
        kk(4) = CSng(Math.Round(Math.Abs(n2 - n1)))
        Return kk
    End Function
    ''' <summary>
    ''' Returns in p(1) and p(2) the point at distance dd from (x2,y2) on the far side from (x1,y1),
    ''' extending the segment from (x1,y1) through (x2,y2); p(0) stays zero. A negative dd points
    ''' back toward (x1,y1).
    ''' </summary>
    Public Function Entyou(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, dd As Integer) As Integer()
        Dim p(2) As Integer
        Dim dx, dy As Integer
        Dim n As Single
        ' n is the screen direction from the end point back to the start point. When the two
        ' points coincide Atan2(0,0) gives 0, so the result lands dd to the left of (x2,y2).
        n = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / (Math.PI))
        ' cos(180-n) equals -cos(n) and sin(180-n) equals sin(n), so this step moves by -dd*cos(n)
        ' and -dd*sin(n), opposite to n. Example: (0,0) to (10,0) with dd 5 gives n 180 and the
        ' point (15,0).
        dx = CInt(x2 + dd * Math.Cos((180 - n) / 180 * Math.PI))
        dy = CInt(y2 - dd * Math.Sin((180 - n) / 180 * Math.PI))
        ' CInt rounds each coordinate to the nearest integer, with halves going to even.
        p(1) = dx
        p(2) = dy
        Return p
    End Function

End Class
