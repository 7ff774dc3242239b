' Measures the angle at a vertex (x2,y2) between the arms to two other points and marks it, and
' separately extends a segment past its end point. Kakudo, GKakudo and G4Kakudo run identical
' steps and differ only in whether they draw through g, pg or g4. Each one turns both arms into
' screen directions with Atan2 and folds them so the gap is at most 180 degrees. It then
' optionally draws the arms, and when kei is True it draws an arc, a double arc, a right-angle
' corner or a text label, chosen by hyouji and sen. All three return the same five-slot Single
' array whether or not anything was drawn, while Entyou only does arithmetic and draws nothing.
Partial Public Class Form51
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Returns ki: ki(1) is the first arm's direction after folding, ki(2) the second arm's, ki(3)
    ''' their signed difference and ki(4) the rounded unsigned gap, while ki(0) is never set and
    ''' stays 0. Arms are drawn only when ka is True, and the arc or label only when kei is True.
    ''' sen picks the arc style, siti is the arc radius, hiti the label's distance from the vertex,
    ''' and st the caller's text used by hyouji 2 to 4.
    ''' </summary>
    Public Function Kakudo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, _
                           sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        '---------
        Dim ki(4) As Single

        '------------------------------------------------------------
        Dim kaku1 As Single = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        ' Directions are in degrees from -180 to 180. Screen y grows downward, so these angles
        ' increase clockwise, the same sense DrawArc uses, and they are passed to it unchanged. A
        ' point equal to the vertex gives Atan2(0,0) = 0.
        Dim kaku2 As Single = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI

        '-------------------------------------------------------------
        If ka = True Then
            ' The arms are stroked before any arc or label, so anything drawn later lies over
            ' them.
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)

        End If

        ' Atan2 jumps from 180 to -180 at the negative x-axis, so arms on either side of it look
        ' nearly a full turn apart. Shifting kaku1 by 360 toward kaku2 keeps the gap at most 180.
        ' For example, kaku1 = -170 and kaku2 = 170 differ by 340, kaku1 becomes 190 and the gap
        ' is 20. A gap of exactly 180 is left as it is.
        If Math.Abs(kaku2 - kaku1) > 180 Then
            ' This test holds exactly when kaku1 is negative: a negative kaku1 goes up a turn, and
            ' zero or positive goes down, so 170 against -170 becomes -190.
            If kaku1 + 360 < 360 Then
                kaku1 = 360 + kaku1
            Else
                kaku1 = -360 + kaku1

            End If
        End If

        Dim atob As Single
        Dim taiten As Single
        Dim hirakiKaku As Single

        ' atob, the smaller direction, becomes DrawArc's start angle, and hirakiKaku is the
        ' positive sweep up to taiten. The arc therefore always runs clockwise on screen across
        ' the inner angle. Continuing the example above, it starts at 170, sweeps 20 and ends at
        ' 190.
        If kaku1 > kaku2 Then
            taiten = kaku1
            atob = kaku2
            hirakiKaku = kaku1 - kaku2
        Else
            taiten = kaku2
            atob = kaku1
            hirakiKaku = kaku2 - kaku1

        End If

        '-------------------------------------------------------------
        Dim kakudo2 As String
        ' Both pens start as pen1b. Any sen outside 1 to 7 leaves them there, and penb changes
        ' only for the double-arc styles 5 to 7.
        Dim pena As Pen = pen1b
        Dim penb As Pen = pen1b
        '-------------------------------------------------------------
        If kei = True Then
            Select Case sen
                Case 1
                    pena = pen1b
                Case 2
                    pena = pen2b
                Case 3
                    pena = pen3b
                Case 4
                    pena = pen4b
                Case 5
                    pena = pen1b
                    penb = pen1b
                Case 6
                    pena = pen2b
                    penb = pen2b
                Case 7
                    pena = pen1b
                    penb = pen3b
            End Select
            '--------------------------------------
            kakudo2 = st
            '-----
            Dim kuutenx1 As Integer
            Dim kuuteny1 As Integer
            Dim kuutenx2 As Integer
            Dim kuuteny2 As Integer
            Dim kuutenx3 As Integer
            Dim kuuteny3 As Integer
            ' hyouji selects the marking. Negative draws nothing more; 0 draws only the arc; 1
            ' prints the measured angle or a corner mark; 2 and 4 print st without a degree sign;
            ' 3 prints st with one, or a corner when st is "90". Values above 4 draw nothing.
            Select Case hyouji
                Case Is < 0
                    '-----
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            ' The bounding square is centred on the vertex with side 2*siti, so
                            ' the arc radius is siti. sen 0, or any sen above 7, draws no arc.
                            g.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, hirakiKaku)
                        Case 5 To 7
                            g.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, hirakiKaku)
                            ' The second arc's square is grown by 3 pixels on every side, putting
                            ' a penb arc 3 pixels outside the first.
                            g.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, hirakiKaku)

                    End Select
                    '-----
                Case 1
                    ' The label is the measured gap rounded to a whole number, replacing st.
                    ' Math.Round rounds halves to even, so 89.5 and 90.5 both become "90" and get
                    ' the corner mark.
                    kakudo2 = Math.Round(Math.Abs(kaku2 - kaku1)).ToString
                    '--------------------------------------------------------------------
                    If kakudo2 = "90" Then
                        ' A right angle gets a square corner instead of a number. The two outer
                        ' points lie at radius siti on each arm, and the middle point lies at
                        ' siti*1.42 on direction atob + 45. With the vertex at (100,100), arms at
                        ' 0 and 90 and siti = 20, the points are (120,100), (120,120) and
                        ' (100,120).
                        kuutenx1 = x2 + siti * Math.Cos(atob / 180 * Math.PI)
                        kuuteny1 = y2 + siti * Math.Sin(atob / 180 * Math.PI)

                        kuutenx2 = x2 + siti * 1.42 * Math.Cos((atob + 45) / 180 * Math.PI)
                        kuuteny2 = y2 + siti * 1.42 * Math.Sin((atob + 45) / 180 * Math.PI)

                        kuutenx3 = x2 + siti * Math.Cos(taiten / 180 * Math.PI)
                        kuuteny3 = y2 + siti * Math.Sin(taiten / 180 * Math.PI)

                        g.DrawLine(pen2b, kuutenx1, kuuteny1, kuutenx2, kuuteny2)
                        g.DrawLine(pen2b, kuutenx3, kuuteny3, kuutenx2, kuuteny2)

                    Else
                        ' The label anchor lies on the mid-direction (atob + taiten)/2 at distance
                        ' hiti. With arms at 0 and 60 and hiti = 40, it is (x2+34.6, y2+20),
                        ' stored rounded as (x2+35, y2+20).
                        kuutenx1 = x2 + hiti * Math.Cos(((atob + taiten) / 2) / 180 * Math.PI)
                        kuuteny1 = y2 + hiti * Math.Sin(((atob + taiten) / 2) / 180 * Math.PI)

                        ' The text moves left by half its character count times 15, using floating
                        ' division, and up by 15. A two-character "45" therefore shifts 15 pixels
                        ' left.
                        g.DrawString(kakudo2 & "°", fnt1, Brushes.Black, kuutenx1 - kakudo2.Length / 2 * 15, kuuteny1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, hirakiKaku)
                            Case 5 To 7
                                g.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, hirakiKaku)
                                g.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, hirakiKaku)

                        End Select

                    End If
                    '-----
                Case 2
                    ' kakudo2 still holds st here, so this case prints the caller's text unchanged
                    ' with no degree sign, in fntcc, 5 pixels further left and 20 up.
                    kuutenx1 = x2 + hiti * Math.Cos(((atob + taiten) / 2) / 180 * Math.PI)
                    kuuteny1 = y2 + hiti * Math.Sin(((atob + taiten) / 2) / 180 * Math.PI)

                    g.DrawString(kakudo2, fntcc, Brushes.Black, kuutenx1 - (kakudo2.Length / 2) * 15 - 5, kuuteny1 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, hirakiKaku)
                        Case 5 To 7
                            g.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, hirakiKaku)
                            g.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, hirakiKaku)

                    End Select
                    '-----
                Case 3
                    ' This case mirrors hyouji 1 but takes both the text and the right-angle
                    ' decision from st. A caller passing "90" gets the corner mark whatever the
                    ' points are.
                    kakudo2 = st
                    If kakudo2 = "90" Then


                        kuutenx1 = x2 + siti * Math.Cos(atob / 180 * Math.PI)
                        kuuteny1 = y2 + siti * Math.Sin(atob / 180 * Math.PI)

                        kuutenx2 = x2 + siti * 1.42 * Math.Cos((atob + 45) / 180 * Math.PI)
                        kuuteny2 = y2 + siti * 1.42 * Math.Sin((atob + 45) / 180 * Math.PI)

                        kuutenx3 = x2 + siti * Math.Cos(taiten / 180 * Math.PI)
                        kuuteny3 = y2 + siti * Math.Sin(taiten / 180 * Math.PI)

                        g.DrawLine(pen2b, kuutenx1, kuuteny1, kuutenx2, kuuteny2)
                        g.DrawLine(pen2b, kuutenx3, kuuteny3, kuutenx2, kuuteny2)

                    Else

                        kuutenx1 = x2 + hiti * Math.Cos(((atob + taiten) / 2) / 180 * Math.PI)
                        kuuteny1 = y2 + hiti * Math.Sin(((atob + taiten) / 2) / 180 * Math.PI)

                        g.DrawString(kakudo2 & "°", fnt1, Brushes.Black, kuutenx1 - kakudo2.Length / 2 * 15, kuuteny1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, hirakiKaku)
                            Case 5 To 7
                                g.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, hirakiKaku)
                                g.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, hirakiKaku)

                        End Select

                    End If
                    '-----
                Case 4
                    ' This matches hyouji 2 except for the font fntc, an extra left shift of 10
                    ' and no upward shift, so the text's top edge sits at the anchor.
                    kakudo2 = st

                    kuutenx1 = x2 + hiti * Math.Cos(((atob + taiten) / 2) / 180 * Math.PI)
                    kuuteny1 = y2 + hiti * Math.Sin(((atob + taiten) / 2) / 180 * Math.PI)

                    g.DrawString(kakudo2, fntc, Brushes.Black, kuutenx1 - (kakudo2.Length / 2) * 15 - 10, kuuteny1)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, hirakiKaku)
                        Case 5 To 7
                            g.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, hirakiKaku)
                            g.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, hirakiKaku)

                    End Select
                    '-----
            End Select
        End If
        '----------
        ki(1) = kaku1
        ki(2) = kaku2
        ' ki(3) keeps its sign: it is positive when the second arm lies clockwise of the first
        ' after folding. ki(4) is the same rounded value that hyouji 1 prints.
        ki(3) = kaku2 - kaku1
        ki(4) = Math.Round(Math.Abs(kaku2 - kaku1))

        Return ki
    End Function

    ''' <summary>
    ''' Same computation, parameters and return array as Kakudo, but every line, arc and string goes
    ''' through pg instead of g. Here kakudo plays the role of hirakiKaku.
    ''' </summary>
    Public Function GKakudo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, _
                           sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        '---------
        Dim ki(4) As Single
        '------------------------------------------------------------
        Dim kaku1 As Single = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        ' These are screen-clockwise degrees, as in Kakudo, so they can feed pg.DrawArc directly.
        Dim kaku2 As Single = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI

        '-------------------------------------------------------------
        If ka = True Then
            ' When ka is True, the arms are stroked in pen2b before any arc, corner or label.
            pg.DrawLine(pen2b, x2, y2, x1, y1)
            pg.DrawLine(pen2b, x2, y2, x3, y3)

        End If

        ' This is the same half-turn fold: afterwards |kaku2 - kaku1| never exceeds 180, so the
        ' arc covers the inner angle, not the reflex one.
        If Math.Abs(kaku2 - kaku1) > 180 Then
            If kaku1 + 360 < 360 Then
                kaku1 = 360 + kaku1
            Else
                kaku1 = -360 + kaku1

            End If
        End If

        Dim atob As Single
        Dim taiten As Single
        Dim kakudo As Single

        ' kakudo is the non-negative sweep from atob to taiten. For arms at -30 and 45 it is 75,
        ' with the arc starting at -30.
        If kaku1 > kaku2 Then
            taiten = kaku1
            atob = kaku2
            kakudo = kaku1 - kaku2
        Else
            taiten = kaku2
            atob = kaku1
            kakudo = kaku2 - kaku1

        End If

        '-------------------------------------------------------------
        Dim kakudo2 As String
        Dim pena As Pen = pen1b
        Dim penb As Pen = pen1b
        '-------------------------------------------------------------
        If kei = True Then
            ' Styles 1 to 4 draw one arc in pen1b to pen4b. Styles 5 and 6 draw two arcs in one
            ' pen, and 7 draws an inner pen1b arc and an outer pen3b arc.
            Select Case sen
                Case 1
                    pena = pen1b
                Case 2
                    pena = pen2b
                Case 3
                    pena = pen3b
                Case 4
                    pena = pen4b
                Case 5
                    pena = pen1b
                    penb = pen1b
                Case 6
                    pena = pen2b
                    penb = pen2b
                Case 7
                    pena = pen1b
                    penb = pen3b
            End Select
            '--------------------------------------
            kakudo2 = st
            '-----
            Dim kuutenx1 As Integer
            Dim kuuteny1 As Integer
            Dim kuutenx2 As Integer
            Dim kuuteny2 As Integer
            Dim kuutenx3 As Integer
            Dim kuuteny3 As Integer
            ' Nothing below runs unless kei is True, and hyouji values above 4 match no case.
            Select Case hyouji
                Case Is < 0
                    '-----
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                        Case 5 To 7
                            pg.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                            pg.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, kakudo)

                    End Select
                    '-----
                Case 1
                    ' In this mode st is ignored and the rounded measured gap is printed instead.
                    kakudo2 = Math.Round(Math.Abs(kaku2 - kaku1)).ToString
                    '--------------------------------------------------------------------
                    If kakudo2 = "90" Then
                        kuutenx1 = x2 + siti * Math.Cos(atob / 180 * Math.PI)
                        kuuteny1 = y2 + siti * Math.Sin(atob / 180 * Math.PI)

                        ' The middle corner point sits at radius siti*1.42 on direction atob + 45,
                        ' which for a right angle completes a square with the two arm points.
                        kuutenx2 = x2 + siti * 1.42 * Math.Cos((atob + 45) / 180 * Math.PI)
                        kuuteny2 = y2 + siti * 1.42 * Math.Sin((atob + 45) / 180 * Math.PI)

                        kuutenx3 = x2 + siti * Math.Cos(taiten / 180 * Math.PI)
                        kuuteny3 = y2 + siti * Math.Sin(taiten / 180 * Math.PI)

                        pg.DrawLine(pen2b, kuutenx1, kuuteny1, kuutenx2, kuuteny2)
                        pg.DrawLine(pen2b, kuutenx3, kuuteny3, kuutenx2, kuuteny2)

                    Else
                        ' Angles other than a rounded 90 are labelled at distance hiti along the
                        ' direction halfway between the arms.
                        kuutenx1 = x2 + hiti * Math.Cos(((atob + taiten) / 2) / 180 * Math.PI)
                        kuuteny1 = y2 + hiti * Math.Sin(((atob + taiten) / 2) / 180 * Math.PI)

                        pg.DrawString(kakudo2 & "°", fnt1, Brushes.Black, kuutenx1 - kakudo2.Length / 2 * 15, kuuteny1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                pg.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                            Case 5 To 7
                                pg.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                                pg.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, kakudo)

                        End Select

                    End If
                    '-----
                Case 2
                    kuutenx1 = x2 + hiti * Math.Cos(((atob + taiten) / 2) / 180 * Math.PI)
                    kuuteny1 = y2 + hiti * Math.Sin(((atob + taiten) / 2) / 180 * Math.PI)

                    ' The text is drawn as given, moved left by 7.5 pixels per character plus 5,
                    ' and raised by 20.
                    pg.DrawString(kakudo2, fntcc, Brushes.Black, kuutenx1 - (kakudo2.Length / 2) * 15 - 5, kuuteny1 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                        Case 5 To 7
                            pg.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                            pg.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, kakudo)

                    End Select
                    '-----
                Case 3
                    kakudo2 = st
                    ' The corner mark here depends only on st being exactly the string "90".
                    If kakudo2 = "90" Then


                        kuutenx1 = x2 + siti * Math.Cos(atob / 180 * Math.PI)
                        kuuteny1 = y2 + siti * Math.Sin(atob / 180 * Math.PI)

                        kuutenx2 = x2 + siti * 1.42 * Math.Cos((atob + 45) / 180 * Math.PI)
                        kuuteny2 = y2 + siti * 1.42 * Math.Sin((atob + 45) / 180 * Math.PI)

                        kuutenx3 = x2 + siti * Math.Cos(taiten / 180 * Math.PI)
                        kuuteny3 = y2 + siti * Math.Sin(taiten / 180 * Math.PI)

                        pg.DrawLine(pen2b, kuutenx1, kuuteny1, kuutenx2, kuuteny2)
                        pg.DrawLine(pen2b, kuutenx3, kuuteny3, kuutenx2, kuuteny2)

                    Else

                        kuutenx1 = x2 + hiti * Math.Cos(((atob + taiten) / 2) / 180 * Math.PI)
                        kuuteny1 = y2 + hiti * Math.Sin(((atob + taiten) / 2) / 180 * Math.PI)

                        pg.DrawString(kakudo2 & "°", fnt1, Brushes.Black, kuutenx1 - kakudo2.Length / 2 * 15, kuuteny1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                pg.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                            Case 5 To 7
                                pg.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                                pg.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, kakudo)

                        End Select

                    End If
                    '-----
                Case 4
                    kakudo2 = st

                    kuutenx1 = x2 + hiti * Math.Cos(((atob + taiten) / 2) / 180 * Math.PI)
                    kuuteny1 = y2 + hiti * Math.Sin(((atob + taiten) / 2) / 180 * Math.PI)

                    ' The text is drawn below and left of the mid-direction anchor, using fntc.
                    pg.DrawString(kakudo2, fntc, Brushes.Black, kuutenx1 - (kakudo2.Length / 2) * 15 - 10, kuuteny1)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                        Case 5 To 7
                            pg.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                            pg.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, kakudo)

                    End Select
                    '-----
            End Select
        End If
        '----------
        ki(1) = kaku1
        ki(2) = kaku2
        ki(3) = kaku2 - kaku1
        ' Halves round to even here as well, so a gap of 44.5 gives 44.
        ki(4) = Math.Round(Math.Abs(kaku2 - kaku1))

        Return ki
    End Function

    ''' <summary>
    ''' Same computation, parameters and return array as Kakudo, with all drawing sent through g4.
    ''' kakudo is the sweep angle passed to each arc.
    ''' </summary>
    Public Function G4Kakudo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, _
                           sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        '---------
        Dim ki(4) As Single
        '------------------------------------------------------------
        Dim kaku1 As Single = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        ' Each direction runs from the vertex to an outer point, in degrees from -180 to 180.
        Dim kaku2 As Single = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI

        '-------------------------------------------------------------
        If ka = True Then
            ' The arms go through g4 whenever ka is True, regardless of kei.
            g4.DrawLine(pen2b, x2, y2, x1, y1)
            g4.DrawLine(pen2b, x2, y2, x3, y3)

        End If

        ' Another fold example: kaku1 = 150 and kaku2 = -100 differ by 250, so kaku1 becomes -210
        ' and the gap is 110.
        If Math.Abs(kaku2 - kaku1) > 180 Then
            If kaku1 + 360 < 360 Then
                kaku1 = 360 + kaku1
            Else
                kaku1 = -360 + kaku1

            End If
        End If

        Dim atob As Single
        Dim taiten As Single
        Dim kakudo As Single

        ' Continuing that example, atob = -210, taiten = -100 and kakudo = 110, and the negative
        ' start angle is passed to DrawArc as is.
        If kaku1 > kaku2 Then
            taiten = kaku1
            atob = kaku2
            kakudo = kaku1 - kaku2
        Else
            taiten = kaku2
            atob = kaku1
            kakudo = kaku2 - kaku1

        End If

        '-------------------------------------------------------------
        Dim kakudo2 As String
        Dim pena As Pen = pen1b
        Dim penb As Pen = pen1b
        '-------------------------------------------------------------
        If kei = True Then
            ' A sen of 0, or above 7, keeps pen1b in both pens and later draws no arc at all.
            Select Case sen
                Case 1
                    pena = pen1b
                Case 2
                    pena = pen2b
                Case 3
                    pena = pen3b
                Case 4
                    pena = pen4b
                Case 5
                    pena = pen1b
                    penb = pen1b
                Case 6
                    pena = pen2b
                    penb = pen2b
                Case 7
                    pena = pen1b
                    penb = pen3b
            End Select
            '--------------------------------------
            kakudo2 = st
            '-----
            Dim kuutenx1 As Integer
            Dim kuuteny1 As Integer
            Dim kuutenx2 As Integer
            Dim kuuteny2 As Integer
            Dim kuutenx3 As Integer
            Dim kuuteny3 As Integer
            ' The drawing branches below are the same as in Kakudo and GKakudo.
            Select Case hyouji
                Case Is < 0
                    '-----
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                        Case 5 To 7
                            g4.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                            g4.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, kakudo)

                    End Select
                    '-----
                Case 1
                    ' The measured gap replaces st as the printed text.
                    kakudo2 = Math.Round(Math.Abs(kaku2 - kaku1)).ToString
                    '--------------------------------------------------------------------
                    If kakudo2 = "90" Then
                        kuutenx1 = x2 + siti * Math.Cos(atob / 180 * Math.PI)
                        kuuteny1 = y2 + siti * Math.Sin(atob / 180 * Math.PI)

                        kuutenx2 = x2 + siti * 1.42 * Math.Cos((atob + 45) / 180 * Math.PI)
                        kuuteny2 = y2 + siti * 1.42 * Math.Sin((atob + 45) / 180 * Math.PI)

                        kuutenx3 = x2 + siti * Math.Cos(taiten / 180 * Math.PI)
                        kuuteny3 = y2 + siti * Math.Sin(taiten / 180 * Math.PI)

                        g4.DrawLine(pen2b, kuutenx1, kuuteny1, kuutenx2, kuuteny2)
                        g4.DrawLine(pen2b, kuutenx3, kuuteny3, kuutenx2, kuuteny2)

                    Else
                        ' The label is placed on the mid-direction at distance hiti, with the
                        ' result rounded to whole pixels.
                        kuutenx1 = x2 + hiti * Math.Cos(((atob + taiten) / 2) / 180 * Math.PI)
                        kuuteny1 = y2 + hiti * Math.Sin(((atob + taiten) / 2) / 180 * Math.PI)

                        g4.DrawString(kakudo2 & "°", fnt1, Brushes.Black, kuutenx1 - kakudo2.Length / 2 * 15, kuuteny1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g4.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                            Case 5 To 7
                                g4.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                                g4.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, kakudo)

                        End Select

                    End If
                    '-----
                Case 2
                    kuutenx1 = x2 + hiti * Math.Cos(((atob + taiten) / 2) / 180 * Math.PI)
                    kuuteny1 = y2 + hiti * Math.Sin(((atob + taiten) / 2) / 180 * Math.PI)

                    ' st is printed in fntcc without a degree sign.
                    g4.DrawString(kakudo2, fntcc, Brushes.Black, kuutenx1 - (kakudo2.Length / 2) * 15 - 5, kuuteny1 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                        Case 5 To 7
                            g4.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                            g4.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, kakudo)

                    End Select
                    '-----
                Case 3
                    kakudo2 = st
                    ' As in the other two methods, st decides whether a corner or a text label is
                    ' drawn.
                    If kakudo2 = "90" Then


                        kuutenx1 = x2 + siti * Math.Cos(atob / 180 * Math.PI)
                        kuuteny1 = y2 + siti * Math.Sin(atob / 180 * Math.PI)

                        kuutenx2 = x2 + siti * 1.42 * Math.Cos((atob + 45) / 180 * Math.PI)
                        kuuteny2 = y2 + siti * 1.42 * Math.Sin((atob + 45) / 180 * Math.PI)

                        kuutenx3 = x2 + siti * Math.Cos(taiten / 180 * Math.PI)
                        kuuteny3 = y2 + siti * Math.Sin(taiten / 180 * Math.PI)

                        g4.DrawLine(pen2b, kuutenx1, kuuteny1, kuutenx2, kuuteny2)
                        g4.DrawLine(pen2b, kuutenx3, kuuteny3, kuutenx2, kuuteny2)

                    Else

                        kuutenx1 = x2 + hiti * Math.Cos(((atob + taiten) / 2) / 180 * Math.PI)
                        kuuteny1 = y2 + hiti * Math.Sin(((atob + taiten) / 2) / 180 * Math.PI)

                        g4.DrawString(kakudo2 & "°", fnt1, Brushes.Black, kuutenx1 - kakudo2.Length / 2 * 15, kuuteny1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g4.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                            Case 5 To 7
                                g4.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                                g4.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, kakudo)

                        End Select

                    End If
                    '-----
                Case 4
                    kakudo2 = st

                    kuutenx1 = x2 + hiti * Math.Cos(((atob + taiten) / 2) / 180 * Math.PI)
                    kuuteny1 = y2 + hiti * Math.Sin(((atob + taiten) / 2) / 180 * Math.PI)

                    ' st is printed in fntc with its top edge at the anchor.
                    g4.DrawString(kakudo2, fntc, Brushes.Black, kuutenx1 - (kakudo2.Length / 2) * 15 - 10, kuuteny1)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                        Case 5 To 7
                            g4.DrawArc(pena, x2 - siti, y2 - siti, siti * 2, siti * 2, atob, kakudo)
                            g4.DrawArc(penb, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, atob, kakudo)

                    End Select
                    '-----
            End Select
        End If
        '----------
        ki(1) = kaku1
        ki(2) = kaku2
        ki(3) = kaku2 - kaku1
        ' ki(4) holds a whole number as a Single, the same text hyouji 1 would print.
        ki(4) = Math.Round(Math.Abs(kaku2 - kaku1))

        Return ki
    End Function


    ''' <summary>
    ''' Returns the point reached by continuing the line from (x1,y1) through (x2,y2) for a further
    ''' dd pixels past (x2,y2). The point is returned in ki(1) and ki(2); ki(0) stays 0, and nothing
    ''' is drawn.
    ''' </summary>
    Public Function Entyou(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal dd As Integer) As Integer()
        Dim ki(2) As Integer
        '------------------------------------------------------------
        Dim gx As Integer
        Dim gy As Integer
        ' kaku1 is the direction from the end point back toward the start point. If the two points
        ' coincide it is 0, and the result lands dd pixels left of (x2,y2).
        Dim kaku1 As Single = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI

        '-------------------------------------------------------------

        gx = x2 + dd * Math.Cos((180 - kaku1) / 180 * Math.PI)
        ' Because cos(180 - a) = -cos a and sin(180 - a) = sin a, these lines step dd opposite to
        ' kaku1, away from (x1,y1). For example, (0,0) to (10,0) with dd = 5 gives kaku1 = 180 and
        ' the point (15,0). A negative dd steps back toward the start point instead.
        gy = y2 - dd * Math.Sin((180 - kaku1) / 180 * Math.PI)


        ' Both coordinates were rounded to whole pixels when assigned to the Integer variables.
        ki(1) = gx
        ki(2) = gy
        Return ki
    End Function

End Class
