' Measures the angle at a vertex between two arms and draws it as an arc, a number or a
' right-angle mark, and also finds the point that extends a line past its end. Kakudo, GKakudo and
' G4Kakudo run the same steps and differ only in drawing on g, pg or g4. Each converts both arm
' directions to degrees with Atan2 and shifts one of them by 360 so the gap is at most 180. It
' then orders the pair into a start angle and a sweep for DrawArc, picks pens from sen and a label
' mode from hyouji, and returns the angles in slots 1 to 4 of a five-slot array. Pens pen1b to
' pen4b and fonts fnt1, fntc and fntcc are not declared here and must exist before any call.
' Entyou is independent of the angle methods and only does arithmetic.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Vertex is (x2,y2) and the arms point to (x1,y1) and (x3,y3). sen picks the arc style: 0
    ''' draws no arc, 1 to 4 draw a single arc, 5 to 7 draw a double arc. siti is the arc radius,
    ''' hyouji the label mode, st the caller's label text and hiti the label's distance from the
    ''' vertex. ka draws the arms, and kei gates every arc and label.
    ''' </summary>
    Public Function Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        ' Five slots, 0 to 4; slot 0 is never assigned and stays 0.
        Dim ret(4) As Single
        Dim kakudo1, kakudo2, kakudo3 As Single

        ' Atan2 yields -180 to 180. Screen y grows downward, so a positive angle turns clockwise,
        ' the same way DrawArc measures, and these values feed DrawArc unchanged. Example: vertex
        ' (100,100) and point (110,100) gives 0, while point (100,110) gives 90, straight down.
        kakudo1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI)
        kakudo2 = CSng(Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI)

        ' The arms are stroked with pen2b whatever sen is, and they are drawn even when kei is
        ' False.
        If ka = True Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If

        ' A raw gap over 180 means the arms straddle the ±180 seam. kakudo1 + 360 < 360 is simply
        ' kakudo1 < 0. Example: kakudo1 -170 and kakudo2 170 give a gap of 340, so kakudo1 becomes
        ' 190 and the gap becomes 20. Only kakudo1 moves, so it may end outside -180 to 180.
        If Math.Abs(kakudo2 - kakudo1) > 180 Then
            If kakudo1 + 360 < 360 Then
                kakudo1 = 360 + kakudo1
            Else
                kakudo1 = -360 + kakudo1
            End If
        End If

        Dim k3, kk2, kk3 As Single
        ' k3 becomes the smaller angle and serves as the DrawArc start, and kk2 the larger. kk3 is
        ' the sweep, between 0 and 180. Example: kakudo1 190 and kakudo2 170 give k3 170 and kk3
        ' 20, an arc running clockwise from 170 to 190.
        If kakudo1 > kakudo2 Then
            kk2 = kakudo1
            k3 = kakudo2
            kk3 = kakudo1 - kakudo2
        Else
            kk2 = kakudo2
            k3 = kakudo1
            kk3 = kakudo2 - kakudo1
        End If

        Dim s As String
        Dim pen, pen1 As Pen

        ' These defaults hold when sen is outside 1 to 7.
        pen = pen1b
        pen1 = pen1b

        ' With kei False, sen, hyouji, st and hiti have no effect, but the return values are still
        ' computed.
        If kei = True Then
            ' Only sen 5 to 7 set pen1, the pen of the outer arc of the double style.
            Select Case sen
                Case 1
                    pen = pen1b
                Case 2
                    pen = pen2b
                Case 3
                    pen = pen3b
                Case 4
                    pen = pen4b
                Case 5
                    pen = pen1b
                    pen1 = pen1b
                Case 6
                    pen = pen2b
                    pen1 = pen2b
                Case 7
                    pen = pen1b
                    pen1 = pen3b
            End Select

            ' s begins as the caller's text. Mode 1 overwrites it with the measured value.
            s = st

            Select Case hyouji
                ' A negative hyouji draws no arc and no label.
                Case Is < 0

                Case 0

                    Select Case sen
                        Case 0

                        Case 1 To 4
                            ' The bounding square has side 2*siti and is centred on the vertex, so
                            ' the arc has radius siti.
                            g.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                        Case 5 To 7
                            g.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            ' The square grows by 3 on every side, so the outer arc has radius
                            ' siti+3 and lies 3 pixels outside the inner one.
                            g.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                    End Select

                Case 1
                    ' Math.Round rounds halves to even, so 89.5 and 90.5 both become "90".
                    s = CStr(Math.Round(Math.Abs(kakudo2 - kakudo1)))

                    Dim kx1, kx2, ky1, ky2, kx12, kx22, ky12, ky22 As Integer

                    ' A measured "90" draws only the right-angle mark. No arc and no number are
                    ' drawn in this branch.
                    If s = "90" Then
                        ' This is the point at radius siti on the start arm.
                        kx1 = CInt(x2 + siti * Math.Cos(k3 / 180 * Math.PI))
                        ky1 = CInt(y2 + siti * Math.Sin(k3 / 180 * Math.PI))

                        ' 1.42 is close to the square root of 2, so this point is the far corner
                        ' of a siti-by-siti square tucked between two perpendicular arms. Example:
                        ' vertex (100,100), siti 20 and k3 0 give a corner of 28.4 times 0.707,
                        ' about 20, so (120,120).
                        kx12 = CInt(x2 + siti * 1.42 * Math.Cos((k3 + 45) / 180 * Math.PI))
                        ky12 = CInt(y2 + siti * 1.42 * Math.Sin((k3 + 45) / 180 * Math.PI))

                        ' This is the point on the end arm. In the example above, kk2 90 gives
                        ' (100,120), so the two lines drawn next are (120,100) to (120,120) and
                        ' (100,120) to (120,120).
                        kx2 = CInt(x2 + siti * Math.Cos(kk2 / 180 * Math.PI))
                        ky2 = CInt(y2 + siti * Math.Sin(kk2 / 180 * Math.PI))

                        g.DrawLine(pen2b, kx1, ky1, kx12, ky12)
                        g.DrawLine(pen2b, kx2, ky2, kx12, ky12)
                    Else
                        Dim xx, yy As Integer

                        ' The label sits on the bisector (k3+kk2)/2 at distance hiti. Because k3 ≤
                        ' kk2 after the shift, the bisector lies inside the smaller angle.
                        ' Example: k3 170 and kk2 190 give 180, placing the label left of the
                        ' vertex.
                        xx = CInt(x2 + hiti * Math.Cos((k3 + kk2) / 2 / 180 * Math.PI))
                        yy = CInt(y2 + hiti * Math.Sin((k3 + kk2) / 2 / 180 * Math.PI))

                        ' The x shift assumes about 15 pixels per character, so the text is
                        ' roughly centred; the y is raised 15. A two-character label such as "45"
                        ' moves 15 pixels left.
                        g.DrawString(s + "°", fnt1, Brushes.Black, xx - s.Length / 2 * 15, yy - 15)

                        Select Case sen
                            Case 0

                            Case 1 To 4
                                g.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            Case 5 To 7
                                g.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                                g.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                        End Select
                    End If

                ' Mode 2 prints st in fntcc with no degree sign and no right-angle test. It sits 5
                ' pixels further left and 20 up from the bisector point.
                Case 2
                    Dim xx, yy As Integer

                    xx = CInt(x2 + hiti * Math.Cos((k3 + kk2) / 2 / 180 * Math.PI))
                    yy = CInt(y2 + hiti * Math.Sin((k3 + kk2) / 2 / 180 * Math.PI))
                    g.DrawString(s, fntcc, Brushes.Black, xx - s.Length / 2 * 15 - 5, yy - 20)

                    Select Case sen
                        Case 0

                        Case 1 To 4
                            g.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                        Case 5 To 7
                            g.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            g.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                    End Select
                ' Mode 3 behaves like mode 1 but uses the caller's text. An st of "90" draws the
                ' mark whatever the measured angle is.
                Case 3
                    s = st

                    Dim kx1, kx2, ky1, ky2, kx12, kx22, ky12, ky22 As Integer

                    If s = "90" Then
                        kx1 = CInt(x2 + siti * Math.Cos(k3 / 180 * Math.PI))
                        ky1 = CInt(y2 + siti * Math.Sin(k3 / 180 * Math.PI))

                        kx12 = CInt(x2 + siti * 1.42 * Math.Cos((k3 + 45) / 180 * Math.PI))
                        ky12 = CInt(y2 + siti * 1.42 * Math.Sin((k3 + 45) / 180 * Math.PI))

                        kx2 = CInt(x2 + siti * Math.Cos(kk2 / 180 * Math.PI))
                        ky2 = CInt(y2 + siti * Math.Sin(kk2 / 180 * Math.PI))

                        g.DrawLine(pen2b, kx1, ky1, kx12, ky12)
                        g.DrawLine(pen2b, kx2, ky2, kx12, ky12)
                    Else
                        Dim xx, yy As Integer

                        xx = CInt(x2 + hiti * Math.Cos((k3 + kk2) / 2 / 180 * Math.PI))
                        yy = CInt(y2 + hiti * Math.Sin((k3 + kk2) / 2 / 180 * Math.PI))

                        g.DrawString(s + "°", fnt1, Brushes.Black, xx - s.Length / 2 * 15, yy - 15)

                        Select Case sen
                            Case 0

                            Case 1 To 4
                                g.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            Case 5 To 7
                                g.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                                g.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                        End Select
                    End If
                ' Mode 4 prints st in fntc with no degree sign, 10 pixels further left and level
                ' with the bisector point instead of raised.
                Case 4
                    s = st

                    Dim xx, yy As Integer

                    xx = CInt(x2 + hiti * Math.Cos((k3 + kk2) / 2 / 180 * Math.PI))
                    yy = CInt(y2 + hiti * Math.Sin((k3 + kk2) / 2 / 180 * Math.PI))
                    g.DrawString(s, fntc, Brushes.Black, xx - s.Length / 2 * 15 - 10, yy)

                    Select Case sen
                        Case 0

                        Case 1 To 4
                            g.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                        Case 5 To 7
                            g.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            g.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                    End Select
            End Select
        End If

        ' ret(1) is kakudo1 after the shift and can be 190 or -190. ret(3) is the signed gap, at
        ' most 180 in size; a positive value means the (x3,y3) arm lies clockwise of the (x1,y1)
        ' arm on screen. ret(4) is the rounded size, the same number mode 1 prints.
        ret(1) = kakudo1
        ret(2) = kakudo2
        ret(3) = kakudo2 - kakudo1
        ret(4) = CSng(Math.Round(Math.Abs(kakudo2 - kakudo1)))
        Kakudo = ret
    End Function

    ''' <summary>
    ''' Same inputs and steps as Kakudo, but every line, arc and string goes to pg. Identical inputs
    ''' return identical arrays.
    ''' </summary>
    Public Function GKakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim ret(4) As Single
        Dim kakudo1, kakudo2, kakudo3 As Single

        ' Example: vertex (0,0) with arms toward (-10,1) and (-10,-1) gives about 174.3 and
        ' -174.3.
        kakudo1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI)
        kakudo2 = CSng(Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI)

        If ka = True Then
            ' The arms run exactly to the given points; their length does not depend on siti or
            ' hiti.
            pg.DrawLine(pen2b, x2, y2, x1, y1)
            pg.DrawLine(pen2b, x2, y2, x3, y3)
        End If

        ' Continuing the example, the gap is 348.6 and kakudo1 is positive, so it becomes 174.3 -
        ' 360 = -185.7. The gap then becomes 11.4, and ret(4) is 11.
        If Math.Abs(kakudo2 - kakudo1) > 180 Then
            If kakudo1 + 360 < 360 Then
                kakudo1 = 360 + kakudo1
            Else
                kakudo1 = -360 + kakudo1
            End If
        End If

        Dim k3, kk2, kk3 As Single
        ' When both points lie on one ray the angles are equal, the Else branch runs and the sweep
        ' is 0.
        If kakudo1 > kakudo2 Then
            kk2 = kakudo1
            k3 = kakudo2
            kk3 = kakudo1 - kakudo2
        Else
            kk2 = kakudo2
            k3 = kakudo1
            kk3 = kakudo2 - kakudo1
        End If

        Dim s As String
        Dim pen, pen1 As Pen

        pen = pen1b
        pen1 = pen1b

        If kei = True Then
            Select Case sen
                Case 1
                    pen = pen1b
                Case 2
                    pen = pen2b
                Case 3
                    pen = pen3b
                Case 4
                    pen = pen4b
                Case 5
                    pen = pen1b
                    pen1 = pen1b
                Case 6
                    pen = pen2b
                    pen1 = pen2b
                Case 7
                    pen = pen1b
                    pen1 = pen3b
            End Select

            s = st

            ' A hyouji above 4 matches no case, so nothing beyond the optional arms is drawn.
            Select Case hyouji
                Case Is < 0

                Case 0

                    Select Case sen
                        Case 0

                        Case 1 To 4
                            pg.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                        Case 5 To 7
                            pg.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            pg.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                    End Select

                Case 1
                    s = CStr(Math.Round(Math.Abs(kakudo2 - kakudo1)))

                    Dim kx1, kx2, ky1, ky2, kx12, kx22, ky12, ky22 As Integer

                    ' Because the test is on the rounded string, any gap from 89.5 to 90.5
                    ' inclusive counts as a right angle.
                    If s = "90" Then
                        kx1 = CInt(x2 + siti * Math.Cos(k3 / 180 * Math.PI))
                        ky1 = CInt(y2 + siti * Math.Sin(k3 / 180 * Math.PI))

                        ' The corner sits at k3+45, which is the bisector only when the sweep is
                        ' 90.
                        kx12 = CInt(x2 + siti * 1.42 * Math.Cos((k3 + 45) / 180 * Math.PI))
                        ky12 = CInt(y2 + siti * 1.42 * Math.Sin((k3 + 45) / 180 * Math.PI))

                        kx2 = CInt(x2 + siti * Math.Cos(kk2 / 180 * Math.PI))
                        ky2 = CInt(y2 + siti * Math.Sin(kk2 / 180 * Math.PI))

                        pg.DrawLine(pen2b, kx1, ky1, kx12, ky12)
                        pg.DrawLine(pen2b, kx2, ky2, kx12, ky12)
                    Else
                        Dim xx, yy As Integer

                        ' CInt rounds to the nearest integer, with halves going to even.
                        xx = CInt(x2 + hiti * Math.Cos((k3 + kk2) / 2 / 180 * Math.PI))
                        yy = CInt(y2 + hiti * Math.Sin((k3 + kk2) / 2 / 180 * Math.PI))

                        pg.DrawString(s + "°", fnt1, Brushes.Black, xx - s.Length / 2 * 15, yy - 15)

                        Select Case sen
                            Case 0

                            Case 1 To 4
                                pg.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            Case 5 To 7
                                pg.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                                pg.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                        End Select
                    End If

                ' At this point s still holds st, because only modes 1, 3 and 4 assign it.
                Case 2
                    Dim xx, yy As Integer

                    xx = CInt(x2 + hiti * Math.Cos((k3 + kk2) / 2 / 180 * Math.PI))
                    yy = CInt(y2 + hiti * Math.Sin((k3 + kk2) / 2 / 180 * Math.PI))
                    pg.DrawString(s, fntcc, Brushes.Black, xx - s.Length / 2 * 15 - 5, yy - 20)

                    Select Case sen
                        Case 0

                        Case 1 To 4
                            pg.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                        Case 5 To 7
                            pg.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            pg.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                    End Select
                Case 3
                    s = st

                    Dim kx1, kx2, ky1, ky2, kx12, kx22, ky12, ky22 As Integer

                    ' The legs end on the two arms at radius siti, while the corner stays 45
                    ' degrees past k3. With an st of "90" and a real sweep other than 90, the mark
                    ' is not a square.
                    If s = "90" Then
                        kx1 = CInt(x2 + siti * Math.Cos(k3 / 180 * Math.PI))
                        ky1 = CInt(y2 + siti * Math.Sin(k3 / 180 * Math.PI))

                        kx12 = CInt(x2 + siti * 1.42 * Math.Cos((k3 + 45) / 180 * Math.PI))
                        ky12 = CInt(y2 + siti * 1.42 * Math.Sin((k3 + 45) / 180 * Math.PI))

                        kx2 = CInt(x2 + siti * Math.Cos(kk2 / 180 * Math.PI))
                        ky2 = CInt(y2 + siti * Math.Sin(kk2 / 180 * Math.PI))

                        pg.DrawLine(pen2b, kx1, ky1, kx12, ky12)
                        pg.DrawLine(pen2b, kx2, ky2, kx12, ky12)
                    Else
                        Dim xx, yy As Integer

                        xx = CInt(x2 + hiti * Math.Cos((k3 + kk2) / 2 / 180 * Math.PI))
                        yy = CInt(y2 + hiti * Math.Sin((k3 + kk2) / 2 / 180 * Math.PI))

                        pg.DrawString(s + "°", fnt1, Brushes.Black, xx - s.Length / 2 * 15, yy - 15)

                        Select Case sen
                            Case 0

                            Case 1 To 4
                                pg.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            Case 5 To 7
                                pg.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                                pg.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                        End Select
                    End If
                Case 4
                    s = st

                    Dim xx, yy As Integer

                    xx = CInt(x2 + hiti * Math.Cos((k3 + kk2) / 2 / 180 * Math.PI))
                    yy = CInt(y2 + hiti * Math.Sin((k3 + kk2) / 2 / 180 * Math.PI))
                    ' Only modes 1 and 3 append a degree sign; modes 2 and 4 print st exactly as
                    ' given.
                    pg.DrawString(s, fntc, Brushes.Black, xx - s.Length / 2 * 15 - 10, yy)

                    Select Case sen
                        Case 0

                        Case 1 To 4
                            pg.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                        Case 5 To 7
                            pg.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            pg.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                    End Select
            End Select
        End If

        ' ret(3) equals kk3 when kakudo2 is the larger angle, and -kk3 otherwise.
        ret(1) = kakudo1
        ret(2) = kakudo2
        ret(3) = kakudo2 - kakudo1
        ret(4) = CSng(Math.Round(Math.Abs(kakudo2 - kakudo1)))
        GKakudo = ret
    End Function

    ''' <summary>
    ''' Same inputs, steps and return array as Kakudo, with all drawing sent to g4.
    ''' </summary>
    Public Function G4Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim ret(4) As Single
        Dim kakudo1, kakudo2, kakudo3 As Single

        ' The result is narrowed to Single by CSng, so ret(1) and ret(2) carry Single precision.
        kakudo1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI)
        kakudo2 = CSng(Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI)

        If ka = True Then
            g4.DrawLine(pen2b, x2, y2, x1, y1)
            g4.DrawLine(pen2b, x2, y2, x3, y3)
        End If

        ' The test is strictly greater than 180, so opposite arms such as 0 and 180 keep a gap of
        ' exactly 180. The arc then sweeps 180 clockwise from 0 through 90, the lower half on
        ' screen.
        If Math.Abs(kakudo2 - kakudo1) > 180 Then
            If kakudo1 + 360 < 360 Then
                kakudo1 = 360 + kakudo1
            Else
                kakudo1 = -360 + kakudo1
            End If
        End If

        Dim k3, kk2, kk3 As Single
        ' Ties go to the Else branch, which gives the same k3 and kk2 either way.
        If kakudo1 > kakudo2 Then
            kk2 = kakudo1
            k3 = kakudo2
            kk3 = kakudo1 - kakudo2
        Else
            kk2 = kakudo2
            k3 = kakudo1
            kk3 = kakudo2 - kakudo1
        End If

        Dim s As String
        Dim pen, pen1 As Pen

        pen = pen1b
        pen1 = pen1b

        If kei = True Then
            Select Case sen
                Case 1
                    pen = pen1b
                Case 2
                    pen = pen2b
                Case 3
                    pen = pen3b
                Case 4
                    pen = pen4b
                Case 5
                    pen = pen1b
                    pen1 = pen1b
                Case 6
                    pen = pen2b
                    pen1 = pen2b
                Case 7
                    pen = pen1b
                    pen1 = pen3b
            End Select

            s = st

            Select Case hyouji
                Case Is < 0

                Case 0

                    Select Case sen
                        Case 0

                        Case 1 To 4
                            g4.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                        Case 5 To 7
                            g4.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            g4.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                    End Select

                Case 1
                    ' The label here always reflects the real geometry, unlike modes 2 to 4, which
                    ' trust st.
                    s = CStr(Math.Round(Math.Abs(kakudo2 - kakudo1)))

                    Dim kx1, kx2, ky1, ky2, kx12, kx22, ky12, ky22 As Integer

                    If s = "90" Then
                        kx1 = CInt(x2 + siti * Math.Cos(k3 / 180 * Math.PI))
                        ky1 = CInt(y2 + siti * Math.Sin(k3 / 180 * Math.PI))

                        ' Example: k3 -90 (straight up) with siti 10 gives a corner at -45, about
                        ' (x2+10, y2-10).
                        kx12 = CInt(x2 + siti * 1.42 * Math.Cos((k3 + 45) / 180 * Math.PI))
                        ky12 = CInt(y2 + siti * 1.42 * Math.Sin((k3 + 45) / 180 * Math.PI))

                        kx2 = CInt(x2 + siti * Math.Cos(kk2 / 180 * Math.PI))
                        ky2 = CInt(y2 + siti * Math.Sin(kk2 / 180 * Math.PI))

                        g4.DrawLine(pen2b, kx1, ky1, kx12, ky12)
                        g4.DrawLine(pen2b, kx2, ky2, kx12, ky12)
                    Else
                        Dim xx, yy As Integer

                        xx = CInt(x2 + hiti * Math.Cos((k3 + kk2) / 2 / 180 * Math.PI))
                        yy = CInt(y2 + hiti * Math.Sin((k3 + kk2) / 2 / 180 * Math.PI))

                        g4.DrawString(s + "°", fnt1, Brushes.Black, xx - s.Length / 2 * 15, yy - 15)

                        Select Case sen
                            Case 0

                            Case 1 To 4
                                g4.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            Case 5 To 7
                                g4.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                                g4.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                        End Select
                    End If

                Case 2
                    Dim xx, yy As Integer

                    xx = CInt(x2 + hiti * Math.Cos((k3 + kk2) / 2 / 180 * Math.PI))
                    yy = CInt(y2 + hiti * Math.Sin((k3 + kk2) / 2 / 180 * Math.PI))
                    ' The offsets 5 and 20 are in pixels, applied after the character-width
                    ' centring.
                    g4.DrawString(s, fntcc, Brushes.Black, xx - s.Length / 2 * 15 - 5, yy - 20)

                    Select Case sen
                        Case 0

                        Case 1 To 4
                            g4.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                        Case 5 To 7
                            g4.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            g4.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                    End Select
                Case 3
                    s = st

                    Dim kx1, kx2, ky1, ky2, kx12, kx22, ky12, ky22 As Integer

                    If s = "90" Then
                        kx1 = CInt(x2 + siti * Math.Cos(k3 / 180 * Math.PI))
                        ky1 = CInt(y2 + siti * Math.Sin(k3 / 180 * Math.PI))

                        kx12 = CInt(x2 + siti * 1.42 * Math.Cos((k3 + 45) / 180 * Math.PI))
                        ky12 = CInt(y2 + siti * 1.42 * Math.Sin((k3 + 45) / 180 * Math.PI))

                        kx2 = CInt(x2 + siti * Math.Cos(kk2 / 180 * Math.PI))
                        ky2 = CInt(y2 + siti * Math.Sin(kk2 / 180 * Math.PI))

                        g4.DrawLine(pen2b, kx1, ky1, kx12, ky12)
                        g4.DrawLine(pen2b, kx2, ky2, kx12, ky12)
                    Else
                        Dim xx, yy As Integer

                        xx = CInt(x2 + hiti * Math.Cos((k3 + kk2) / 2 / 180 * Math.PI))
                        yy = CInt(y2 + hiti * Math.Sin((k3 + kk2) / 2 / 180 * Math.PI))

                        ' A non-"90" st is printed with a degree sign, so st should hold only the
                        ' number.
                        g4.DrawString(s + "°", fnt1, Brushes.Black, xx - s.Length / 2 * 15, yy - 15)

                        Select Case sen
                            Case 0

                            Case 1 To 4
                                g4.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            Case 5 To 7
                                g4.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                                g4.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                        End Select
                    End If
                Case 4
                    s = st

                    Dim xx, yy As Integer

                    xx = CInt(x2 + hiti * Math.Cos((k3 + kk2) / 2 / 180 * Math.PI))
                    yy = CInt(y2 + hiti * Math.Sin((k3 + kk2) / 2 / 180 * Math.PI))
                    ' Text length still drives the centring, so a long st moves further left of
                    ' the bisector.
                    g4.DrawString(s, fntc, Brushes.Black, xx - s.Length / 2 * 15 - 10, yy)

                    Select Case sen
                        Case 0

                        Case 1 To 4
                            g4.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                        Case 5 To 7
                            g4.DrawArc(pen, x2 - siti, y2 - siti, siti * 2, siti * 2, k3, kk3)
                            g4.DrawArc(pen1, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, k3, kk3)
                    End Select
            End Select
        End If

        ' The same four values are returned by all three angle methods for the same points.
        ret(1) = kakudo1
        ret(2) = kakudo2
        ret(3) = kakudo2 - kakudo1
        ret(4) = CSng(Math.Round(Math.Abs(kakudo2 - kakudo1)))
        G4Kakudo = ret
    End Function

    ''' <summary>
    ''' Returns the point dd pixels beyond (x2,y2) on the line coming from (x1,y1), in ret(1) and
    ''' ret(2); slot 0 stays 0.
    ''' </summary>
    Public Function Entyou(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, dd As Integer) As Integer()
        Dim ret(2) As Integer
        Dim kakudo1 As Single
        Dim x3, y3 As Integer

        ' a is the direction from the end point (x2,y2) back toward the start (x1,y1).
        kakudo1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI)

        ' cos(180-a) is -cos a and sin(180-a) is sin a, so x3 = x2 - dd·cos a and y3 = y2 - dd·sin
        ' a, one step of dd away from (x1,y1). Example: (0,0) to (10,0) with dd 5 gives a = 180
        ' and x3 = 15. Example: (0,0) to (0,10) gives a = -90 and y3 = 15.
        x3 = CInt(x2 + dd * Math.Cos((180 - kakudo1) / 180 * Math.PI))
        ' A negative dd steps back toward (x1,y1). Coincident points give Atan2(0,0) = 0, so the
        ' point lands dd to the left of (x2,y2).
        y3 = CInt(y2 - dd * Math.Sin((180 - kakudo1) / 180 * Math.PI))

        ret(1) = x3
        ret(2) = y3

        Entyou = ret
    End Function
End Class
