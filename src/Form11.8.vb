' Measures and marks the angle at the vertex (x2,y2) between the rays to (x1,y1) and (x3,y3), and
' finds a point that extends a segment. Kakudo, GKakudo and G4Kakudo run the same steps and differ
' only in whether their drawing calls go to g, pg or g4. Each converts both rays to degrees, folds
' the pair so they span at most 180 degrees, and then, when kei is True, picks pens from sen and
' draws an arc, a label or a right-angle square chosen by hyouji. Each returns its angles in a
' Single array whose index 0 is left at 0, and Entyou only computes a point and draws nothing.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class Form11
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Only the code gives these parameters their roles: siti is the arc radius in pixels, hiti is
    ''' the label's distance from the vertex, sen picks the pens and single or double arcs, and
    ''' hyouji picks the label mode. st is caller text, ka draws the two rays, and kei enables every
    ''' mark except those rays.
    ''' </summary>
    Public Function Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, _
    siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim c(4) As Single
        Dim kaku1, kaku2, kaku3, kaku4, kaku5 As Single
        ' On y-down screen coordinates Atan2 gives -180 to 180 degrees increasing clockwise, the
        ' same sense DrawArc uses, so these values feed DrawArc's start and sweep unchanged; the
        ' results are stored as Single.
        kaku1 = Atan2(y1 - y2, x1 - x2) * 180 / PI
        kaku2 = Atan2(y3 - y2, x3 - x2) * 180 / PI
        ' The rays are drawn with pen2b before folding and whatever kei is, so ka alone controls
        ' them.
        If ka = True Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Folding keeps the smaller angle: kaku1 = -170 and kaku2 = 170 differ by 340, kaku1
        ' becomes 190, and the span is 20 degrees across the -180/180 seam instead of 340 the long
        ' way round.
        If Abs(kaku2 - kaku1) > 180 Then
            ' The test is simply kaku1 < 0, so a negative kaku1 moves up by 360 and a zero or
            ' positive one moves down by 360; either way the difference drops to 180 or less.
            If kaku1 + 360 < 360 Then
                kaku1 = 360 + kaku1
            Else
                kaku1 = -360 + kaku1
            End If
        End If
        ' kaku4 is the smaller angle and the arc's start, kaku3 the larger, and kaku5 the sweep,
        ' always zero or positive after folding.
        If kaku1 > kaku2 Then
            kaku3 = kaku1
            kaku4 = kaku2
            kaku5 = kaku1 - kaku2
        Else
            kaku3 = kaku2
            kaku4 = kaku1
            kaku5 = kaku2 - kaku1
        End If
        Dim s As String
        Dim p4 As Pen
        Dim p5 As Pen
        ' Both pens default to pen1b, so a sen of 0 or outside 1 to 7 still has valid pens,
        ' although no arc is drawn for those values.
        p4 = pen1b
        p5 = pen1b
        If kei = True Then
            ' Values 1 to 4 pick one pen for a single arc; 5 to 7 also set p5 for a second, outer
            ' arc, and 7 pairs pen1b inside with pen3b outside.
            Select Case sen
                Case 1
                    p4 = pen1b
                Case 2
                    p4 = pen2b
                Case 3
                    p4 = pen3b
                Case 4
                    p4 = pen4b
                Case 5
                    p4 = pen1b
                    p5 = pen1b
                Case 6
                    p4 = pen2b
                    p5 = pen2b
                Case 7
                    p4 = pen1b
                    p5 = pen3b
            End Select
            ' s starts as the caller's text; modes 1, 3 and 4 may reassign it, but mode 2 prints
            ' it exactly as passed.
            s = st
            ' These are Integer, so each trigonometric result assigned to them is rounded to a
            ' whole pixel by VB's implicit conversion.
            Dim r1x, r1y, r2x, r2y, sx1, sx2, sy1, sy2 As Integer
            ' A negative hyouji draws nothing and 0 draws only the arc; 1 labels the measured
            ' angle, 2 and 4 print st in other fonts and positions, and 3 labels with st; any
            ' value above 4 matches no case and draws nothing.
            Select Case hyouji
                Case < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            ' The bounding square is centred on the vertex with side 2*siti, so
                            ' the arc has radius siti and runs from kaku4 through kaku5 degrees
                            ' clockwise.
                            g.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                        Case 5 To 7
                            g.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            ' The outer square is enlarged by 3 on each side, giving radius siti +
                            ' 3 over the same angles, so the two arcs sit 3 pixels apart.
                            g.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                    End Select
                Case 1
                    ' Math.Round rounds halves to even, so a span of 44.5 becomes "44" and 45.5
                    ' becomes "46"; the text is compared with "90" next.
                    s = Round(Abs(kaku2 - kaku1)).ToString
                    ' A rounded 90 gets the square corner mark instead of a label, and no arc is
                    ' drawn in this branch.
                    If s = "90" Then
                        r2x = x2 + siti * Cos(kaku4 / 180 * PI)
                        r2y = y2 + siti * Sin(kaku4 / 180 * PI)
                        ' With vertex (100,100), kaku4 = 0, kaku3 = 90 and siti = 20: r2 =
                        ' (120,100), r1 = (100,120), and the corner 20*1.42 along 45 degrees is
                        ' (120,120), closing a square because 1.42 is close to the square root of
                        ' 2.
                        sx2 = x2 + siti * 1.42 * Cos((kaku4 + 45) / 180 * PI)
                        sy2 = y2 + siti * 1.42 * Sin((kaku4 + 45) / 180 * PI)
                        r1x = x2 + siti * Cos(kaku3 / 180 * PI)
                        r1y = y2 + siti * Sin(kaku3 / 180 * PI)
                        g.DrawLine(pen2b, r2x, r2y, sx2, sy2)
                        g.DrawLine(pen2b, r1x, r1y, sx2, sy2)
                    Else
                        ' The label goes on the bisector at radius hiti: rays at 0 and 60 with
                        ' hiti = 40 place it at the 30 degree direction, (135,120) for vertex
                        ' (100,100).
                        sx1 = x2 + hiti * Cos(((kaku3 + kaku4) / 2) / 180 * PI)
                        sy1 = y2 + hiti * Sin(((kaku3 + kaku4) / 2) / 180 * PI)
                        ' The x shift of s.Length/2*15 treats each character as about 15 pixels
                        ' wide to roughly centre the text, and the 15 pixels up lifts it; "60"
                        ' shifts by 15, so it is drawn at (120,105).
                        g.DrawString(s + "°", fnt1, Brushes.Black, sx1 - (s.Length / 2 * 15), sy1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            Case 5 To 7
                                g.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                                g.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                        End Select
                    End If
                Case 2
                    sx1 = x2 + hiti * Cos(((kaku3 + kaku4) / 2) / 180 * PI)
                    sy1 = y2 + hiti * Sin(((kaku3 + kaku4) / 2) / 180 * PI)
                    ' Mode 2 adds no degree sign, uses fntcc, and moves the text a further 5 left
                    ' and 20 up compared with mode 1.
                    g.DrawString(s, fntcc, Brushes.Black, sx1 - (s.Length / 2 * 15) - 5, sy1 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                        Case 5 To 7
                            g.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            g.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                    End Select
                Case 3
                    ' Mode 3 matches mode 1 except that the text comes from st, so the square mark
                    ' appears only when st is exactly "90", whatever the measured angle.
                    s = st
                    If s = "90" Then
                        r2x = x2 + siti * Cos(kaku4 / 180 * PI)
                        r2y = y2 + siti * Sin(kaku4 / 180 * PI)
                        sx2 = x2 + siti * 1.42 * Cos((kaku4 + 45) / 180 * PI)
                        sy2 = y2 + siti * 1.42 * Sin((kaku4 + 45) / 180 * PI)
                        r1x = x2 + siti * Cos(kaku3 / 180 * PI)
                        r1y = y2 + siti * Sin(kaku3 / 180 * PI)
                        g.DrawLine(pen2b, r2x, r2y, sx2, sy2)
                        g.DrawLine(pen2b, r1x, r1y, sx2, sy2)
                    Else
                        sx1 = x2 + hiti * Cos(((kaku3 + kaku4) / 2) / 180 * PI)
                        sy1 = y2 + hiti * Sin(((kaku3 + kaku4) / 2) / 180 * PI)
                        g.DrawString(s + "°", fnt1, Brushes.Black, sx1 - (s.Length / 2 * 15), sy1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            Case 5 To 7
                                g.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                                g.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                        End Select
                    End If
                Case 4
                    ' Mode 4 prints st in fntc with no degree sign, 10 pixels further left than
                    ' mode 1, and its top edge sits on the bisector point with no upward lift.
                    s = st
                    sx1 = x2 + hiti * Cos(((kaku3 + kaku4) / 2) / 180 * PI)
                    sy1 = y2 + hiti * Sin(((kaku3 + kaku4) / 2) / 180 * PI)
                    g.DrawString(s, fntc, Brushes.Black, sx1 - (s.Length / 2 * 15) - 10, sy1)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                        Case 5 To 7
                            g.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            g.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                    End Select
            End Select
        End If
        ' Angles are returned whether or not anything was drawn; c(1) is the folded kaku1, so it
        ' can lie outside -180 to 180, such as 190 in the earlier example.
        c(1) = kaku1
        c(2) = kaku2
        ' c(3) is signed and its sign shows which ray lies clockwise of the other; c(4) is its
        ' rounded magnitude, the same number mode 1 prints.
        c(3) = kaku2 - kaku1
        c(4) = Round(Abs(kaku2 - kaku1))
        Return c
    End Function
    ''' <summary>
    ''' Same steps, branches and return values as Kakudo, with every drawing call going to pg
    ''' instead of g.
    ''' </summary>
    Public Function GKakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, _
    siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim c(4) As Single
        Dim kaku1, kaku2, kaku3, kaku4, kaku5 As Single
        kaku1 = Atan2(y1 - y2, x1 - x2) * 180 / PI
        kaku2 = Atan2(y3 - y2, x3 - x2) * 180 / PI
        If ka = True Then
            pg.DrawLine(pen2b, x2, y2, x1, y1)
            pg.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Same folding as in Kakudo: a difference over 180 moves kaku1 by 360 toward kaku2, so the
        ' arc below spans at most 180 degrees.
        If Abs(kaku2 - kaku1) > 180 Then
            If kaku1 + 360 < 360 Then
                kaku1 = 360 + kaku1
            Else
                kaku1 = -360 + kaku1
            End If
        End If
        If kaku1 > kaku2 Then
            kaku3 = kaku1
            kaku4 = kaku2
            kaku5 = kaku1 - kaku2
        Else
            kaku3 = kaku2
            kaku4 = kaku1
            kaku5 = kaku2 - kaku1
        End If
        Dim s As String
        Dim p4 As Pen
        Dim p5 As Pen
        p4 = pen1b
        p5 = pen1b
        ' With kei False only the rays (when ka is True) are drawn here, yet the returned angles
        ' are still filled in.
        If kei = True Then
            Select Case sen
                Case 1
                    p4 = pen1b
                Case 2
                    p4 = pen2b
                Case 3
                    p4 = pen3b
                Case 4
                    p4 = pen4b
                Case 5
                    p4 = pen1b
                    p5 = pen1b
                Case 6
                    p4 = pen2b
                    p5 = pen2b
                Case 7
                    p4 = pen1b
                    p5 = pen3b
            End Select
            s = st
            Dim r1x, r1y, r2x, r2y, sx1, sx2, sy1, sy2 As Integer
            Select Case hyouji
                Case < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                        Case 5 To 7
                            pg.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            pg.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                    End Select
                Case 1
                    ' Rounds half to even before the "90" test, exactly as Kakudo does, so both
                    ' methods choose the same mark for the same points.
                    s = Round(Abs(kaku2 - kaku1)).ToString
                    If s = "90" Then
                        r2x = x2 + siti * Cos(kaku4 / 180 * PI)
                        r2y = y2 + siti * Sin(kaku4 / 180 * PI)
                        sx2 = x2 + siti * 1.42 * Cos((kaku4 + 45) / 180 * PI)
                        sy2 = y2 + siti * 1.42 * Sin((kaku4 + 45) / 180 * PI)
                        r1x = x2 + siti * Cos(kaku3 / 180 * PI)
                        r1y = y2 + siti * Sin(kaku3 / 180 * PI)
                        pg.DrawLine(pen2b, r2x, r2y, sx2, sy2)
                        pg.DrawLine(pen2b, r1x, r1y, sx2, sy2)
                    Else
                        sx1 = x2 + hiti * Cos(((kaku3 + kaku4) / 2) / 180 * PI)
                        sy1 = y2 + hiti * Sin(((kaku3 + kaku4) / 2) / 180 * PI)
                        pg.DrawString(s + "°", fnt1, Brushes.Black, sx1 - (s.Length / 2 * 15), sy1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                pg.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            Case 5 To 7
                                pg.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                                pg.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                        End Select
                    End If
                Case 2
                    sx1 = x2 + hiti * Cos(((kaku3 + kaku4) / 2) / 180 * PI)
                    sy1 = y2 + hiti * Sin(((kaku3 + kaku4) / 2) / 180 * PI)
                    ' Prints st unchanged with fntcc; an empty st draws nothing visible, but the
                    ' arc below is still drawn according to sen.
                    pg.DrawString(s, fntcc, Brushes.Black, sx1 - (s.Length / 2 * 15) - 5, sy1 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                        Case 5 To 7
                            pg.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            pg.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                    End Select
                Case 3
                    s = st
                    If s = "90" Then
                        r2x = x2 + siti * Cos(kaku4 / 180 * PI)
                        r2y = y2 + siti * Sin(kaku4 / 180 * PI)
                        sx2 = x2 + siti * 1.42 * Cos((kaku4 + 45) / 180 * PI)
                        sy2 = y2 + siti * 1.42 * Sin((kaku4 + 45) / 180 * PI)
                        r1x = x2 + siti * Cos(kaku3 / 180 * PI)
                        r1y = y2 + siti * Sin(kaku3 / 180 * PI)
                        pg.DrawLine(pen2b, r2x, r2y, sx2, sy2)
                        pg.DrawLine(pen2b, r1x, r1y, sx2, sy2)
                    Else
                        sx1 = x2 + hiti * Cos(((kaku3 + kaku4) / 2) / 180 * PI)
                        sy1 = y2 + hiti * Sin(((kaku3 + kaku4) / 2) / 180 * PI)
                        pg.DrawString(s + "°", fnt1, Brushes.Black, sx1 - (s.Length / 2 * 15), sy1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                pg.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            Case 5 To 7
                                pg.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                                pg.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                        End Select
                    End If
                Case 4
                    s = st
                    sx1 = x2 + hiti * Cos(((kaku3 + kaku4) / 2) / 180 * PI)
                    sy1 = y2 + hiti * Sin(((kaku3 + kaku4) / 2) / 180 * PI)
                    pg.DrawString(s, fntc, Brushes.Black, sx1 - (s.Length / 2 * 15) - 10, sy1)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                        Case 5 To 7
                            pg.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            pg.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                    End Select
            End Select
        End If
        ' The array layout matches Kakudo's, so callers can read any of the three methods' results
        ' the same way.
        c(1) = kaku1
        c(2) = kaku2
        c(3) = kaku2 - kaku1
        c(4) = Round(Abs(kaku2 - kaku1))
        Return c
    End Function
    ''' <summary>
    ''' Same steps, branches and return values as Kakudo, with every drawing call going to g4.
    ''' </summary>
    Public Function G4Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, _
    siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim c(4) As Single
        Dim kaku1, kaku2, kaku3, kaku4, kaku5 As Single
        kaku1 = Atan2(y1 - y2, x1 - x2) * 180 / PI
        kaku2 = Atan2(y3 - y2, x3 - x2) * 180 / PI
        If ka = True Then
            g4.DrawLine(pen2b, x2, y2, x1, y1)
            g4.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Same fold as Kakudo; without it, rays at -170 and 170 would get a 340 degree arc instead
        ' of the 20 degree one.
        If Abs(kaku2 - kaku1) > 180 Then
            If kaku1 + 360 < 360 Then
                kaku1 = 360 + kaku1
            Else
                kaku1 = -360 + kaku1
            End If
        End If
        If kaku1 > kaku2 Then
            kaku3 = kaku1
            kaku4 = kaku2
            kaku5 = kaku1 - kaku2
        Else
            kaku3 = kaku2
            kaku4 = kaku1
            kaku5 = kaku2 - kaku1
        End If
        Dim s As String
        Dim p4 As Pen
        Dim p5 As Pen
        p4 = pen1b
        p5 = pen1b
        If kei = True Then
            Select Case sen
                Case 1
                    p4 = pen1b
                Case 2
                    p4 = pen2b
                Case 3
                    p4 = pen3b
                Case 4
                    p4 = pen4b
                Case 5
                    p4 = pen1b
                    p5 = pen1b
                Case 6
                    p4 = pen2b
                    p5 = pen2b
                Case 7
                    p4 = pen1b
                    p5 = pen3b
            End Select
            s = st
            Dim r1x, r1y, r2x, r2y, sx1, sx2, sy1, sy2 As Integer
            Select Case hyouji
                Case < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                        Case 5 To 7
                            g4.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            g4.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                    End Select
                Case 1
                    ' The same rounded value is stored in c(4) below, so the printed label and the
                    ' returned number always agree.
                    s = Round(Abs(kaku2 - kaku1)).ToString
                    If s = "90" Then
                        r2x = x2 + siti * Cos(kaku4 / 180 * PI)
                        r2y = y2 + siti * Sin(kaku4 / 180 * PI)
                        sx2 = x2 + siti * 1.42 * Cos((kaku4 + 45) / 180 * PI)
                        sy2 = y2 + siti * 1.42 * Sin((kaku4 + 45) / 180 * PI)
                        r1x = x2 + siti * Cos(kaku3 / 180 * PI)
                        r1y = y2 + siti * Sin(kaku3 / 180 * PI)
                        g4.DrawLine(pen2b, r2x, r2y, sx2, sy2)
                        g4.DrawLine(pen2b, r1x, r1y, sx2, sy2)
                    Else
                        sx1 = x2 + hiti * Cos(((kaku3 + kaku4) / 2) / 180 * PI)
                        sy1 = y2 + hiti * Sin(((kaku3 + kaku4) / 2) / 180 * PI)
                        g4.DrawString(s + "°", fnt1, Brushes.Black, sx1 - (s.Length / 2 * 15), sy1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g4.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            Case 5 To 7
                                g4.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                                g4.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                        End Select
                    End If
                Case 2
                    sx1 = x2 + hiti * Cos(((kaku3 + kaku4) / 2) / 180 * PI)
                    sy1 = y2 + hiti * Sin(((kaku3 + kaku4) / 2) / 180 * PI)
                    g4.DrawString(s, fntcc, Brushes.Black, sx1 - (s.Length / 2 * 15) - 5, sy1 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                        Case 5 To 7
                            g4.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            g4.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                    End Select
                Case 3
                    s = st
                    If s = "90" Then
                        r2x = x2 + siti * Cos(kaku4 / 180 * PI)
                        r2y = y2 + siti * Sin(kaku4 / 180 * PI)
                        sx2 = x2 + siti * 1.42 * Cos((kaku4 + 45) / 180 * PI)
                        sy2 = y2 + siti * 1.42 * Sin((kaku4 + 45) / 180 * PI)
                        r1x = x2 + siti * Cos(kaku3 / 180 * PI)
                        r1y = y2 + siti * Sin(kaku3 / 180 * PI)
                        g4.DrawLine(pen2b, r2x, r2y, sx2, sy2)
                        g4.DrawLine(pen2b, r1x, r1y, sx2, sy2)
                    Else
                        sx1 = x2 + hiti * Cos(((kaku3 + kaku4) / 2) / 180 * PI)
                        sy1 = y2 + hiti * Sin(((kaku3 + kaku4) / 2) / 180 * PI)
                        g4.DrawString(s + "°", fnt1, Brushes.Black, sx1 - (s.Length / 2 * 15), sy1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g4.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            Case 5 To 7
                                g4.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                                g4.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                        End Select
                    End If
                Case 4
                    s = st
                    sx1 = x2 + hiti * Cos(((kaku3 + kaku4) / 2) / 180 * PI)
                    sy1 = y2 + hiti * Sin(((kaku3 + kaku4) / 2) / 180 * PI)
                    ' Like mode 4 in Kakudo, the text is placed 10 pixels left of the rough
                    ' centring and not lifted.
                    g4.DrawString(s, fntc, Brushes.Black, sx1 - (s.Length / 2 * 15) - 10, sy1)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                        Case 5 To 7
                            g4.DrawArc(p4, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku4, kaku5)
                            g4.DrawArc(p5, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku4, kaku5)
                    End Select
            End Select
        End If
        ' Index 0 stays 0 because the array is declared with bounds 0 to 4 and only 1 to 4 are
        ' set.
        c(1) = kaku1
        c(2) = kaku2
        c(3) = kaku2 - kaku1
        c(4) = Round(Abs(kaku2 - kaku1))
        Return c
    End Function
    ''' <summary>
    ''' Returns the point dd pixels beyond (x2,y2) on the line from (x1,y1) through (x2,y2), in c(1)
    ''' and c(2) with c(0) left 0; a negative dd moves the point back toward (x1,y1).
    ''' </summary>
    Public Function Entyou(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, dd As Integer) As Integer()
        Dim c(2) As Integer
        Dim x, y As Integer
        Dim patt As Single
        ' patt is the direction from (x2,y2) toward (x1,y1) in degrees; when the two points
        ' coincide Atan2(0,0) gives 0 and the point is placed dd to the left of (x2,y2).
        patt = Atan2(y1 - y2, x1 - x2) * 180 / PI
        ' cos(180 - patt) equals -cos(patt) and sin(180 - patt) equals sin(patt), so both lines
        ' step away from (x1,y1): from (0,0) through (10,0) with dd = 5, patt is 180 and the
        ' result is (15,0).
        x = x2 + dd * Cos((180 - patt) / 180 * PI)
        y = y2 - dd * Sin((180 - patt) / 180 * PI)
        ' x and y are Integer, so the coordinates are rounded to whole pixels, which also drops
        ' the tiny sine left over at 180 degrees.
        c(1) = x
        c(2) = y
        Return c
    End Function
End Class
