' Measures and marks angles on a drawing surface, and extends line segments. Kakudo, GKakudo and
' G4Kakudo run identical steps and differ only in drawing onto g, pg or g4. Each takes three
' points with the vertex in the middle and works out the two arm directions in degrees. It can
' draw the arms, then, when kei is True, draws an arc (single or doubled, picked by sen) and a
' label or right-angle marker picked by hyouji. Each returns the arm angles and the angle between
' them whether or not anything is drawn. Entyou separately returns the point reached by continuing
' a segment past its end.
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' (x2,y2) is the vertex and (x1,y1), (x3,y3) are the arm ends. sen picks the arc pens, siti is
    ''' the arc radius and marker size, hiti is the label's distance from the vertex, st is the
    ''' caller's label text, ka draws the arms and kei enables arc and label. Indices 1 to 4 of the
    ''' returned Single array hold the results.
    ''' </summary>
    Public Function Kakudo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal sen As Integer, ByVal siti As Integer, ByVal hyouji As Integer, ByVal st As String, ByVal hiti As Integer, ByVal ka As Boolean, ByVal kei As Boolean) As Single()
        Dim t(4) As Single
        Dim mx, my As Integer
        ' Atan2 gives each arm's direction in -180..180 degrees from the positive x axis; with
        ' screen y growing downward these angles turn clockwise, the same convention DrawArc uses
        ' below.
        Dim a As Single = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        Dim b As Single = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI
        If ka = True Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Brings the two directions within 180 degrees of each other so the arc spans the inner
        ' angle rather than the outer one; a + 360 < 360 is just a < 0. Example: a = 170, b = -170
        ' differ by 340, a is not negative so it becomes -190, and b - a is now 20.
        If Math.Abs(b - a) > 180 Then
            If a + 360 < 360 Then a = 360 + a Else a = -360 + a
        End If
        Dim aa, aaa, s As Single
        ' aa is the smaller direction and becomes the arc's start angle, and s is the non-negative
        ' sweep from aa to the larger direction aaa.
        If a > b Then
            aaa = a
            aa = b
            s = a - b
        Else
            aaa = b
            aa = a
            s = b - a
        End If
        Dim st2 As String
        ' pk2 is drawn only in the sen 5 to 7 branches, where it traces a second arc just outside
        ' the first.
        Dim pk As Pen = pen1b
        Dim pk2 As Pen = pen1b
        ' When kei is False nothing beyond the optional arms is drawn, but the angles are still
        ' computed and returned.
        If kei = True Then
            Select Case sen
                Case 1
                    pk = pen1b
                Case 2
                    pk = pen2b
                Case 3
                    pk = pen3b
                Case 4
                    pk = pen4b
                Case 5
                    pk = pen1b
                    pk2 = pen1b
                Case 6
                    pk = pen2b
                    pk2 = pen2b
                Case 7
                    pk = pen1b
                    pk2 = pen3b
            End Select
            ' st2 starts as the caller's text; hyouji 1 replaces it with the measured value, while
            ' 3 and 4 reset it to st.
            st2 = st
            ' hyouji 0 draws the arc only, 1 the measured degrees or a right-angle marker, 2 the
            ' caller's text in fntcc, 3 the caller's text with a degree sign or a marker, 4 the
            ' caller's text in fntc; other values draw nothing more. In every mode sen 0 draws no
            ' arc.
            Select Case hyouji
                Case 0
                    Select Case sen
                        Case 0

                        Case 1 To 4
                            ' The bounding square is centred on the vertex with side 2 * siti, so
                            ' the arc has radius siti and sweeps s degrees from aa.
                            g.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                        Case 5 To 7
                            g.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            ' The outer arc's square is 3 pixels larger on every side, giving
                            ' radius siti + 3 over the same span.
                            g.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                    End Select
                Case 1
                    ' Math.Round's default rounds halves to even, so both 89.5 and 90.5 become
                    ' "90" and get the right-angle marker instead of a number.
                    st2 = Math.Round(Math.Abs(b - a)).ToString
                    If st2 = "90" Then
                        ' The marker is two segments forming a square corner: (x4,y4) and (x6,y6)
                        ' lie siti out along each arm and (x5,y5) sits on the 45-degree diagonal
                        ' at about siti times the square root of 2. Example: vertex (100,100),
                        ' siti 20, aa 0, aaa 90 gives (120,100), (120,120) and (100,120). No arc
                        ' is drawn in this case, whatever sen is.
                        Dim x4 As Integer = x2 + siti * Math.Cos(aa / 180 * Math.PI)
                        Dim y4 As Integer = y2 + siti * Math.Sin(aa / 180 * Math.PI)
                        Dim x5 As Integer = x2 + siti * 1.42 * Math.Cos((aa + 45) / 180 * Math.PI)
                        Dim y5 As Integer = y2 + siti * 1.42 * Math.Sin((aa + 45) / 180 * Math.PI)
                        Dim x6 As Integer = x2 + siti * Math.Cos(aaa / 180 * Math.PI)
                        Dim y6 As Integer = y2 + siti * Math.Sin(aaa / 180 * Math.PI)
                        g.DrawLine(pen2b, x4, y4, x5, y5)
                        g.DrawLine(pen2b, x6, y6, x5, y5)
                    Else
                        ' The label anchor lies hiti pixels from the vertex along the bisector (aa
                        ' + aaa) / 2, which falls inside the angle because the two directions were
                        ' brought within 180 degrees above.
                        mx = x2 + hiti * Math.Cos((aa + aaa) / 2 / 180 * Math.PI)
                        my = y2 + hiti * Math.Sin((aa + aaa) / 2 / 180 * Math.PI)
                        ' Moving left by half the character count times 15 roughly centres the
                        ' text on the anchor; for "45" the shift is 15 pixels, and the text is
                        ' raised 15 pixels.
                        g.DrawString(st2 & "°", fnt1, Brushes.Black, mx - st2.Length / 2 * 15, my - 15)
                        Select Case sen
                            Case 0

                            Case 1 To 4
                                g.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            Case 5 To 7
                                g.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                                g.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                        End Select
                    End If
                Case 2
                    mx = x2 + hiti * Math.Cos((aa + aaa) / 2 / 180 * Math.PI)
                    my = y2 + hiti * Math.Sin((aa + aaa) / 2 / 180 * Math.PI)
                    ' Unlike modes 1 and 3 no degree sign is added and no right-angle marker is
                    ' tried; the text sits 5 pixels further left and 20 pixels up.
                    g.DrawString(st2, fntcc, Brushes.Black, mx - st2.Length / 2 * 15 - 5, my - 20)
                    Select Case sen
                        Case 0

                        Case 1 To 4
                            g.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                        Case 5 To 7
                            g.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            g.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                    End Select
                Case 3
                    st2 = st
                    ' Here the right-angle test reads the caller's text, not the measured angle,
                    ' so a text of "90" draws the marker even when the arms are not square, and a
                    ' measured 90 with other text gets a label.
                    If st2 = "90" Then
                        Dim x4 As Integer = x2 + siti * Math.Cos(aa / 180 * Math.PI)
                        Dim y4 As Integer = y2 + siti * Math.Sin(aa / 180 * Math.PI)
                        Dim x5 As Integer = x2 + siti * 1.42 * Math.Cos((aa + 45) / 180 * Math.PI)
                        Dim y5 As Integer = y2 + siti * 1.42 * Math.Sin((aa + 45) / 180 * Math.PI)
                        Dim x6 As Integer = x2 + siti * Math.Cos(aaa / 180 * Math.PI)
                        Dim y6 As Integer = y2 + siti * Math.Sin(aaa / 180 * Math.PI)
                        g.DrawLine(pen2b, x4, y4, x5, y5)
                        g.DrawLine(pen2b, x6, y6, x5, y5)
                    Else
                        mx = x2 + hiti * Math.Cos((aa + aaa) / 2 / 180 * Math.PI)
                        my = y2 + hiti * Math.Sin((aa + aaa) / 2 / 180 * Math.PI)
                        g.DrawString(st2 & "°", fnt1, Brushes.Black, mx - st2.Length / 2 * 15, my - 15)
                        Select Case sen
                            Case 0

                            Case 1 To 4
                                g.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            Case 5 To 7
                                g.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                                g.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                        End Select
                    End If
                Case 4
                    st2 = st
                    mx = x2 + hiti * Math.Cos((aa + aaa) / 2 / 180 * Math.PI)
                    my = y2 + hiti * Math.Sin((aa + aaa) / 2 / 180 * Math.PI)
                    ' Mode 4 places the text 10 pixels further left than the centring shift and at
                    ' the anchor's own height, in fntc.
                    g.DrawString(st2, fntc, Brushes.Black, mx - st2.Length / 2 * 15 - 10, my)
                    Select Case sen
                        Case 0

                        Case 1 To 4
                            g.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                        Case 5 To 7
                            g.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            g.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                    End Select
            End Select
        End If
        ' t(1) is a after any shift, so it can lie outside -180..180, for example -190. t(3) keeps
        ' its sign, positive when the third point's arm is clockwise on screen from the first.
        ' t(4) is the same rounded size that mode 1 prints.
        t(1) = a
        t(2) = b
        t(3) = b - a
        t(4) = Math.Round(Math.Abs(b - a))
        Return t
    End Function

    ''' <summary>
    ''' Same parameters, steps and return array as Kakudo, but every line, arc and string goes onto
    ''' pg; the three methods match line for line, so a change to one needs the same change in the
    ''' others to keep them drawing alike.
    ''' </summary>
    Public Function GKakudo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal sen As Integer, ByVal siti As Integer, ByVal hyouji As Integer, ByVal st As String, ByVal hiti As Integer, ByVal ka As Boolean, ByVal kei As Boolean) As Single()
        Dim t(4) As Single
        Dim mx, my As Integer
        Dim a As Single = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        Dim b As Single = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI
        If ka = True Then
            pg.DrawLine(pen2b, x2, y2, x1, y1)
            pg.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Example of the negative branch: a = -100, b = 120 differ by 220, a becomes 260, and b -
        ' a is -140, so the inner angle is 140 degrees.
        If Math.Abs(b - a) > 180 Then
            If a + 360 < 360 Then a = 360 + a Else a = -360 + a
        End If
        Dim aa, aaa, s As Single
        ' Continuing that example, aa = 120, aaa = 260 and s = 140, so the arc starts at 120
        ' degrees and sweeps 140 degrees clockwise on screen.
        If a > b Then
            aaa = a
            aa = b
            s = a - b
        Else
            aaa = b
            aa = a
            s = b - a
        End If
        Dim st2 As String
        Dim pk As Pen = pen1b
        Dim pk2 As Pen = pen1b
        If kei = True Then
            Select Case sen
                Case 1
                    pk = pen1b
                Case 2
                    pk = pen2b
                Case 3
                    pk = pen3b
                Case 4
                    pk = pen4b
                Case 5
                    pk = pen1b
                    pk2 = pen1b
                Case 6
                    pk = pen2b
                    pk2 = pen2b
                Case 7
                    pk = pen1b
                    pk2 = pen3b
            End Select
            st2 = st
            Select Case hyouji
                Case 0
                    Select Case sen
                        Case 0

                        Case 1 To 4
                            pg.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                        Case 5 To 7
                            pg.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            pg.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                    End Select
                Case 1
                    ' The printed value is the rounded size of the inner angle, so 44.6 shows as
                    ' 45° and a negative b - a still prints as positive.
                    st2 = Math.Round(Math.Abs(b - a)).ToString
                    If st2 = "90" Then
                        Dim x4 As Integer = x2 + siti * Math.Cos(aa / 180 * Math.PI)
                        Dim y4 As Integer = y2 + siti * Math.Sin(aa / 180 * Math.PI)
                        Dim x5 As Integer = x2 + siti * 1.42 * Math.Cos((aa + 45) / 180 * Math.PI)
                        Dim y5 As Integer = y2 + siti * 1.42 * Math.Sin((aa + 45) / 180 * Math.PI)
                        Dim x6 As Integer = x2 + siti * Math.Cos(aaa / 180 * Math.PI)
                        Dim y6 As Integer = y2 + siti * Math.Sin(aaa / 180 * Math.PI)
                        pg.DrawLine(pen2b, x4, y4, x5, y5)
                        pg.DrawLine(pen2b, x6, y6, x5, y5)
                    Else
                        ' With aa 120 and aaa 260 the bisector is 190 degrees, so with hiti 40 the
                        ' anchor lands about 39 pixels left of and 7 pixels above the vertex on
                        ' screen.
                        mx = x2 + hiti * Math.Cos((aa + aaa) / 2 / 180 * Math.PI)
                        my = y2 + hiti * Math.Sin((aa + aaa) / 2 / 180 * Math.PI)
                        pg.DrawString(st2 & "°", fnt1, Brushes.Black, mx - st2.Length / 2 * 15, my - 15)
                        Select Case sen
                            Case 0

                            Case 1 To 4
                                pg.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            Case 5 To 7
                                pg.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                                pg.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                        End Select
                    End If
                Case 2
                    mx = x2 + hiti * Math.Cos((aa + aaa) / 2 / 180 * Math.PI)
                    my = y2 + hiti * Math.Sin((aa + aaa) / 2 / 180 * Math.PI)
                    ' st2 still holds st here, because mode 2 does not overwrite it.
                    pg.DrawString(st2, fntcc, Brushes.Black, mx - st2.Length / 2 * 15 - 5, my - 20)
                    Select Case sen
                        Case 0

                        Case 1 To 4
                            pg.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                        Case 5 To 7
                            pg.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            pg.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                    End Select
                Case 3
                    st2 = st
                    If st2 = "90" Then
                        Dim x4 As Integer = x2 + siti * Math.Cos(aa / 180 * Math.PI)
                        Dim y4 As Integer = y2 + siti * Math.Sin(aa / 180 * Math.PI)
                        Dim x5 As Integer = x2 + siti * 1.42 * Math.Cos((aa + 45) / 180 * Math.PI)
                        Dim y5 As Integer = y2 + siti * 1.42 * Math.Sin((aa + 45) / 180 * Math.PI)
                        Dim x6 As Integer = x2 + siti * Math.Cos(aaa / 180 * Math.PI)
                        Dim y6 As Integer = y2 + siti * Math.Sin(aaa / 180 * Math.PI)
                        pg.DrawLine(pen2b, x4, y4, x5, y5)
                        pg.DrawLine(pen2b, x6, y6, x5, y5)
                    Else
                        mx = x2 + hiti * Math.Cos((aa + aaa) / 2 / 180 * Math.PI)
                        my = y2 + hiti * Math.Sin((aa + aaa) / 2 / 180 * Math.PI)
                        pg.DrawString(st2 & "°", fnt1, Brushes.Black, mx - st2.Length / 2 * 15, my - 15)
                        Select Case sen
                            Case 0

                            Case 1 To 4
                                pg.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            Case 5 To 7
                                pg.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                                pg.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                        End Select
                    End If
                Case 4
                    st2 = st
                    mx = x2 + hiti * Math.Cos((aa + aaa) / 2 / 180 * Math.PI)
                    my = y2 + hiti * Math.Sin((aa + aaa) / 2 / 180 * Math.PI)
                    pg.DrawString(st2, fntc, Brushes.Black, mx - st2.Length / 2 * 15 - 10, my)
                    Select Case sen
                        Case 0

                        Case 1 To 4
                            pg.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                        Case 5 To 7
                            pg.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            pg.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                    End Select
            End Select
        End If
        t(1) = a
        t(2) = b
        t(3) = b - a
        t(4) = Math.Round(Math.Abs(b - a))
        Return t
    End Function

    ''' <summary>
    ''' Same parameters, steps and return array as Kakudo and GKakudo, drawing onto g4.
    ''' </summary>
    Public Function G4Kakudo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal sen As Integer, ByVal siti As Integer, ByVal hyouji As Integer, ByVal st As String, ByVal hiti As Integer, ByVal ka As Boolean, ByVal kei As Boolean) As Single()
        Dim t(4) As Single
        Dim mx, my As Integer
        Dim a As Single = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        Dim b As Single = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI
        If ka = True Then
            g4.DrawLine(pen2b, x2, y2, x1, y1)
            g4.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Directions exactly 180 apart, such as a = 0 and b = 180, are not shifted because the
        ' test is strictly greater, so the arc sweeps a full 180 degrees from 0.
        If Math.Abs(b - a) > 180 Then
            If a + 360 < 360 Then a = 360 + a Else a = -360 + a
        End If
        Dim aa, aaa, s As Single
        If a > b Then
            aaa = a
            aa = b
            s = a - b
        Else
            aaa = b
            aa = a
            s = b - a
        End If
        Dim st2 As String
        Dim pk As Pen = pen1b
        Dim pk2 As Pen = pen1b
        If kei = True Then
            Select Case sen
                Case 1
                    pk = pen1b
                Case 2
                    pk = pen2b
                Case 3
                    pk = pen3b
                Case 4
                    pk = pen4b
                Case 5
                    pk = pen1b
                    pk2 = pen1b
                Case 6
                    pk = pen2b
                    pk2 = pen2b
                Case 7
                    pk = pen1b
                    pk2 = pen3b
            End Select
            st2 = st
            Select Case hyouji
                Case 0
                    Select Case sen
                        Case 0

                        Case 1 To 4
                            g4.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                        Case 5 To 7
                            g4.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            g4.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                    End Select
                Case 1
                    st2 = Math.Round(Math.Abs(b - a)).ToString
                    ' The comparison is against the text form of the rounded value, which for a
                    ' whole number like 90 has no decimal part, so "90" matches exactly.
                    If st2 = "90" Then
                        Dim x4 As Integer = x2 + siti * Math.Cos(aa / 180 * Math.PI)
                        Dim y4 As Integer = y2 + siti * Math.Sin(aa / 180 * Math.PI)
                        Dim x5 As Integer = x2 + siti * 1.42 * Math.Cos((aa + 45) / 180 * Math.PI)
                        Dim y5 As Integer = y2 + siti * 1.42 * Math.Sin((aa + 45) / 180 * Math.PI)
                        Dim x6 As Integer = x2 + siti * Math.Cos(aaa / 180 * Math.PI)
                        Dim y6 As Integer = y2 + siti * Math.Sin(aaa / 180 * Math.PI)
                        g4.DrawLine(pen2b, x4, y4, x5, y5)
                        g4.DrawLine(pen2b, x6, y6, x5, y5)
                    Else
                        mx = x2 + hiti * Math.Cos((aa + aaa) / 2 / 180 * Math.PI)
                        my = y2 + hiti * Math.Sin((aa + aaa) / 2 / 180 * Math.PI)
                        g4.DrawString(st2 & "°", fnt1, Brushes.Black, mx - st2.Length / 2 * 15, my - 15)
                        Select Case sen
                            Case 0

                            Case 1 To 4
                                g4.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            Case 5 To 7
                                g4.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                                g4.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                        End Select
                    End If
                Case 2
                    mx = x2 + hiti * Math.Cos((aa + aaa) / 2 / 180 * Math.PI)
                    my = y2 + hiti * Math.Sin((aa + aaa) / 2 / 180 * Math.PI)
                    g4.DrawString(st2, fntcc, Brushes.Black, mx - st2.Length / 2 * 15 - 5, my - 20)
                    Select Case sen
                        Case 0

                        Case 1 To 4
                            g4.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                        Case 5 To 7
                            g4.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            g4.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                    End Select
                Case 3
                    st2 = st
                    ' An empty st fails this test and goes to the label branch, which then draws
                    ' only the degree sign.
                    If st2 = "90" Then
                        Dim x4 As Integer = x2 + siti * Math.Cos(aa / 180 * Math.PI)
                        Dim y4 As Integer = y2 + siti * Math.Sin(aa / 180 * Math.PI)
                        Dim x5 As Integer = x2 + siti * 1.42 * Math.Cos((aa + 45) / 180 * Math.PI)
                        Dim y5 As Integer = y2 + siti * 1.42 * Math.Sin((aa + 45) / 180 * Math.PI)
                        Dim x6 As Integer = x2 + siti * Math.Cos(aaa / 180 * Math.PI)
                        Dim y6 As Integer = y2 + siti * Math.Sin(aaa / 180 * Math.PI)
                        g4.DrawLine(pen2b, x4, y4, x5, y5)
                        g4.DrawLine(pen2b, x6, y6, x5, y5)
                    Else
                        mx = x2 + hiti * Math.Cos((aa + aaa) / 2 / 180 * Math.PI)
                        my = y2 + hiti * Math.Sin((aa + aaa) / 2 / 180 * Math.PI)
                        g4.DrawString(st2 & "°", fnt1, Brushes.Black, mx - st2.Length / 2 * 15, my - 15)
                        Select Case sen
                            Case 0

                            Case 1 To 4
                                g4.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            Case 5 To 7
                                g4.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                                g4.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                        End Select
                    End If
                Case 4
                    st2 = st
                    mx = x2 + hiti * Math.Cos((aa + aaa) / 2 / 180 * Math.PI)
                    my = y2 + hiti * Math.Sin((aa + aaa) / 2 / 180 * Math.PI)
                    g4.DrawString(st2, fntc, Brushes.Black, mx - st2.Length / 2 * 15 - 10, my)
                    Select Case sen
                        Case 0

                        Case 1 To 4
                            g4.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                        Case 5 To 7
                            g4.DrawArc(pk, x2 - siti, y2 - siti, siti * 2, siti * 2, aa, s)
                            g4.DrawArc(pk2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, aa, s)
                    End Select
            End Select
        End If
        t(1) = a
        t(2) = b
        t(3) = b - a
        t(4) = Math.Round(Math.Abs(b - a))
        Return t
    End Function

    ''' <summary>
    ''' Returns in t(1) and t(2) the point dd pixels beyond (x2,y2) on the line running from (x1,y1)
    ''' through (x2,y2).
    ''' </summary>
    Public Function Entyou(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal dd As Integer) As Integer()
        Dim dx, dy As Integer
        Dim t(2) As Integer
        Dim d As Single
        ' d is the direction in degrees from the end point back toward (x1,y1).
        d = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        ' cos(180 - d) equals -cos d and sin(180 - d) equals sin d, so the step is dd along the
        ' reverse of that direction, away from (x1,y1). Example: (0,0), (10,0), dd 5 gives d = 180
        ' and the point (15,0). If the two points coincide, Atan2 gives 0 and the result is (x2 -
        ' dd, y2).
        dx = x2 + dd * Math.Cos((180 - d) / 180 * Math.PI)
        dy = y2 - dd * Math.Sin((180 - d) / 180 * Math.PI)
        ' dx and dy are Integers, so the computed position is rounded to whole pixels before being
        ' returned.
        t(1) = dx
        t(2) = dy
        Return t
    End Function
End Class
