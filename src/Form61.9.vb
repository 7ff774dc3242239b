' Measures and marks angles for a drawing form. Kakudo, GKakudo and G4Kakudo each take two end
' points and a vertex and turn the two rays into screen-space degrees. They fold the pair so the
' span never exceeds 180, then optionally draw the sides, one or two arcs, a right-angle mark and
' a label. The three follow the same steps and differ only in their drawing target, g, pg or g4,
' so a change to one usually belongs in all three. Each returns its angles in a Single array
' filled from index 1, whether or not anything was drawn. Entyou is separate: it finds the point
' that extends a segment past its second end by a given length.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' (x2,y2) is the vertex and (x1,y1), (x3,y3) lie on the two sides. siti is the arc radius,
    ''' hiti the label's distance from the vertex and st the caller's label. ka draws the sides, kei
    ''' turns on arcs and labels, sen chooses pens and a single or double arc, and hyouji chooses
    ''' the label mode.
    ''' </summary>
    Function Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer,
                        sen As Integer, siti As Integer, hyouji As Integer, st As String,
                        hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim rad1, rad2 As Double
        Dim a1, a2, a3 As Single
        Dim a4 As Single
        Dim hiraki As Single
        Dim dst() As Single
        Dim sp As String
        Dim i1, i2, ix1, iy1, ix2, iy2, ix3, iy3 As Integer
        Dim pen5 As Pen
        Dim pen6 As Pen
        ' Only indexes 1 to 4 are filled; index 0 stays 0.
        ReDim dst(4)
        ' Atan2 on coordinates where y grows downward gives each ray's direction from the vertex,
        ' in -π to π; the degrees derived from it are passed straight to DrawArc as start and
        ' sweep. Example: vertex (100,100), (x1,y1) = (200,100) and (x3,y3) = (100,0) give a1 = 0
        ' and a2 = -90.
        rad1 = Math.Atan2(y1 - y2, x1 - x2)
        rad2 = Math.Atan2(y3 - y2, x3 - x2)

        a1 = rad1 * 180 / Math.PI
        a2 = rad2 * 180 / Math.PI

        ' The sides are drawn with pen2b whenever ka is set, independent of kei and hyouji.
        If ka Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If

        ' Fold the pair so that a2 - a1 is at most 180 in size, which makes the arc cover the
        ' inner angle rather than the reflex one. Only a1 moves: a negative a1 gains 360,
        ' otherwise it loses 360. Example: a1 = -170, a2 = 170 differ by 340, so a1 becomes 190
        ' and the span is 20; with a1 = 170, a2 = -170, a1 becomes -190. A difference of exactly
        ' 180 is left as is.
        If Math.Abs(a2 - a1) > 180 Then
            If a1 + 360 < 360 Then
                a1 = 360 + a1
            Else
                a1 = -360 + a1
            End If
        End If

        ' a4 is the smaller angle and becomes the arc's start, and hiraki is the positive sweep
        ' from a4 to a3; in the example above a4 = -90, a3 = 0 and hiraki = 90.
        If a1 > a2 Then
            a3 = a1
            a4 = a2
            hiraki = a1 - a2
        Else
            a3 = a2
            a4 = a1
            hiraki = a2 - a1
        End If

        ' Both pens default to pen1b, so sen = 0, sen above 7 or kei off leave pen1b; pen6 is used
        ' only for the outer arc when sen is 5 to 7.
        pen5 = pen1b
        pen6 = pen1b
        If kei Then
            ' sen 1 to 4 pick one pen for a single arc; sen 5 to 7 pick the inner (pen5) and outer
            ' (pen6) pens of a double arc.
            Select Case sen
                Case 1
                    pen5 = pen1b
                Case 2
                    pen5 = pen2b
                Case 3
                    pen5 = pen3b
                Case 4
                    pen5 = pen4b
                Case 5
                    pen5 = pen1b
                    pen6 = pen1b
                Case 6
                    pen5 = pen2b
                    pen6 = pen2b
                Case 7
                    pen5 = pen1b
                    pen6 = pen3b
            End Select


            ' sp starts as the caller's text; hyouji 2 draws it unchanged, while hyouji 1 replaces
            ' it with the measured angle.
            sp = st

            ' hyouji below 0 draws nothing further and 0 draws only the arc. 1 labels with the
            ' measured angle and 3 labels with st, both adding a degree sign. 2 and 4 draw st as
            ' plain text with other fonts and offsets. Any other value draws nothing here.
            Select Case hyouji
                Case Is < 0
                Case 0
                    Select Case sen
                        ' sen 0 means no arc even when kei is set.
                        Case 0
                        Case 1 To 4
                            ' The bounding square is centred on the vertex with side 2 × siti, so
                            ' siti is the arc radius.
                            g.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                        Case 5 To 7
                            g.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            ' The outer arc of a double mark has radius siti + 3, its square
                            ' growing 3 on each side, over the same start and sweep.
                            g.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                    End Select

                Case 1

                    ' The label is the unsigned span rounded to a whole number. Math.Round sends
                    ' midpoints to the even value, so any span from 89.5 through 90.5 yields "90"
                    ' and takes the right-angle branch.
                    sp = Math.Round(Math.Abs(a2 - a1)).ToString

                    If sp = "90" Then
                        ' Right-angle mark: ix1/iy1 lies on the start ray at radius siti and
                        ' ix3/iy3 on the end ray at the same radius. ix2/iy2 lies siti × 1.42
                        ' along a4 + 45, near the far corner of a square of side siti. The two
                        ' lines form that square's outer corner in place of an arc. Assigning the
                        ' Double results to Integer rounds them to whole coordinates.
                        ix1 = x2 + siti * Math.Cos(a4 / 180 * Math.PI)
                        iy1 = y2 + siti * Math.Sin(a4 / 180 * Math.PI)
                        ix2 = x2 + siti * 1.42 * Math.Cos((a4 + 45) / 180 * Math.PI)
                        iy2 = y2 + siti * 1.42 * Math.Sin((a4 + 45) / 180 * Math.PI)

                        ix3 = x2 + siti * Math.Cos(a3 / 180 * Math.PI)
                        iy3 = y2 + siti * Math.Sin(a3 / 180 * Math.PI)

                        g.DrawLine(pen2b, ix1, iy1, ix2, iy2)
                        g.DrawLine(pen2b, ix3, iy3, ix2, iy2)
                    Else
                        ' The label anchor sits hiti from the vertex along the bisector (a4 + a3)
                        ' / 2. For a4 = -90, a3 = 0 that is -45 degrees, giving about (x2 + 0.707
                        ' × hiti, y2 - 0.707 × hiti).
                        i1 = x2 + hiti * Math.Cos((a4 + a3) / 2 / 180 * Math.PI)
                        i2 = y2 + hiti * Math.Sin((a4 + a3) / 2 / 180 * Math.PI)

                        ' The text is shifted left by 7.5 per character to roughly centre it on
                        ' the anchor, for example 15 for "45", and shifted up by 15.
                        g.DrawString(sp & "°", fnt1, Brushes.Black, i1 - (sp.Length / 2 * 15), i2 - 15)

                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            Case 5 To 7
                                g.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                                g.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                        End Select
                    End If

                Case 2
                    i1 = x2 + hiti * Math.Cos((a4 + a3) / 2 / 180 * Math.PI)
                    i2 = y2 + hiti * Math.Sin((a4 + a3) / 2 / 180 * Math.PI)

                    ' Same bisector anchor as mode 1, but no degree sign is added, and the text
                    ' goes 5 further left and 20 up, in fntcc.
                    g.DrawString(sp, fntcc, Brushes.Black, i1 - (sp.Length / 2 * 15) - 5, i2 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                        Case 5 To 7
                            g.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            g.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                    End Select

                Case 3

                    sp = st
                    ' Here the right-angle mark depends on the caller's st being exactly "90", not
                    ' on the measured span; the mark's corner is still placed at a4 + 45.
                    If sp = "90" Then
                        ix1 = x2 + siti * Math.Cos(a4 / 180 * Math.PI)
                        iy1 = y2 + siti * Math.Sin(a4 / 180 * Math.PI)
                        ix2 = x2 + siti * 1.42 * Math.Cos((a4 + 45) / 180 * Math.PI)
                        iy2 = y2 + siti * 1.42 * Math.Sin((a4 + 45) / 180 * Math.PI)

                        ix3 = x2 + siti * Math.Cos(a3 / 180 * Math.PI)
                        iy3 = y2 + siti * Math.Sin(a3 / 180 * Math.PI)

                        g.DrawLine(pen2b, ix1, iy1, ix2, iy2)
                        g.DrawLine(pen2b, ix3, iy3, ix2, iy2)
                    Else
                        i1 = x2 + hiti * Math.Cos((a4 + a3) / 2 / 180 * Math.PI)
                        i2 = y2 + hiti * Math.Sin((a4 + a3) / 2 / 180 * Math.PI)

                        g.DrawString(sp & "°", fnt1, Brushes.Black, i1 - (sp.Length / 2 * 15), i2 - 15)

                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            Case 5 To 7
                                g.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                                g.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                        End Select
                    End If
                Case 4

                    sp = st
                    i1 = x2 + hiti * Math.Cos((a4 + a3) / 2 / 180 * Math.PI)
                    i2 = y2 + hiti * Math.Sin((a4 + a3) / 2 / 180 * Math.PI)

                    ' Mode 4 uses fntc and places the text 10 further left, at the anchor's own
                    ' height rather than 15 or 20 above it.
                    g.DrawString(sp, fntc, Brushes.Black, i1 - (sp.Length / 2 * 15) - 10, i2)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                        Case 5 To 7
                            g.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            g.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                    End Select
            End Select
        End If

        ' The result holds a1 after folding, a2 as measured, the signed span a2 - a1 (within -180
        ' to 180) and its rounded size. It is filled whatever ka, kei and hyouji were; the first
        ' example gives 0, -90, -90 and 90.
        dst(1) = a1
        dst(2) = a2
        dst(3) = a2 - a1
        dst(4) = Math.Round(Math.Abs(a2 - a1))
        Kakudo = dst
    End Function
    ''' <summary>
    ''' Same computation and drawing as Kakudo, step for step, but on pg; for the same inputs the
    ''' returned array is identical.
    ''' </summary>
    Function GKakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer,
                        sen As Integer, siti As Integer, hyouji As Integer, st As String,
                        hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim rad1, rad2 As Double
        Dim a1, a2, a3 As Single
        Dim a4 As Single
        Dim hiraki As Single
        Dim dst() As Single
        Dim sp As String
        Dim i1, i2, ix1, iy1, ix2, iy2, ix3, iy3 As Integer
        Dim pen5 As Pen
        Dim pen6 As Pen
        ReDim dst(4)
        rad1 = Math.Atan2(y1 - y2, x1 - x2)
        rad2 = Math.Atan2(y3 - y2, x3 - x2)

        a1 = rad1 * 180 / Math.PI
        a2 = rad2 * 180 / Math.PI

        ' Every drawing call in this copy goes to pg, so this method draws nothing on g.
        If ka Then
            pg.DrawLine(pen2b, x2, y2, x1, y1)
            pg.DrawLine(pen2b, x2, y2, x3, y3)
        End If

        If Math.Abs(a2 - a1) > 180 Then
            If a1 + 360 < 360 Then
                a1 = 360 + a1
            Else
                a1 = -360 + a1
            End If
        End If

        If a1 > a2 Then
            a3 = a1
            a4 = a2
            hiraki = a1 - a2
        Else
            a3 = a2
            a4 = a1
            hiraki = a2 - a1
        End If

        pen5 = pen1b
        pen6 = pen1b
        If kei Then
            Select Case sen
                Case 1
                    pen5 = pen1b
                Case 2
                    pen5 = pen2b
                Case 3
                    pen5 = pen3b
                Case 4
                    pen5 = pen4b
                Case 5
                    pen5 = pen1b
                    pen6 = pen1b
                Case 6
                    pen5 = pen2b
                    pen6 = pen2b
                Case 7
                    pen5 = pen1b
                    pen6 = pen3b
            End Select


            sp = st

            ' When kei is False this whole block is skipped, so only the sides appear, and only if
            ' ka is set; hyouji values above 4 likewise add nothing.
            Select Case hyouji
                Case Is < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                        Case 5 To 7
                            pg.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            pg.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                    End Select

                Case 1

                    sp = Math.Round(Math.Abs(a2 - a1)).ToString

                    If sp = "90" Then
                        ix1 = x2 + siti * Math.Cos(a4 / 180 * Math.PI)
                        iy1 = y2 + siti * Math.Sin(a4 / 180 * Math.PI)
                        ix2 = x2 + siti * 1.42 * Math.Cos((a4 + 45) / 180 * Math.PI)
                        iy2 = y2 + siti * 1.42 * Math.Sin((a4 + 45) / 180 * Math.PI)

                        ix3 = x2 + siti * Math.Cos(a3 / 180 * Math.PI)
                        iy3 = y2 + siti * Math.Sin(a3 / 180 * Math.PI)

                        pg.DrawLine(pen2b, ix1, iy1, ix2, iy2)
                        pg.DrawLine(pen2b, ix3, iy3, ix2, iy2)
                    Else
                        i1 = x2 + hiti * Math.Cos((a4 + a3) / 2 / 180 * Math.PI)
                        i2 = y2 + hiti * Math.Sin((a4 + a3) / 2 / 180 * Math.PI)

                        pg.DrawString(sp & "°", fnt1, Brushes.Black, i1 - (sp.Length / 2 * 15), i2 - 15)

                        Select Case sen
                            Case 0
                            Case 1 To 4
                                pg.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            Case 5 To 7
                                pg.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                                pg.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                        End Select
                    End If

                Case 2
                    i1 = x2 + hiti * Math.Cos((a4 + a3) / 2 / 180 * Math.PI)
                    i2 = y2 + hiti * Math.Sin((a4 + a3) / 2 / 180 * Math.PI)

                    pg.DrawString(sp, fntcc, Brushes.Black, i1 - (sp.Length / 2 * 15) - 5, i2 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                        Case 5 To 7
                            pg.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            pg.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                    End Select

                Case 3

                    sp = st
                    If sp = "90" Then
                        ix1 = x2 + siti * Math.Cos(a4 / 180 * Math.PI)
                        iy1 = y2 + siti * Math.Sin(a4 / 180 * Math.PI)
                        ix2 = x2 + siti * 1.42 * Math.Cos((a4 + 45) / 180 * Math.PI)
                        iy2 = y2 + siti * 1.42 * Math.Sin((a4 + 45) / 180 * Math.PI)

                        ix3 = x2 + siti * Math.Cos(a3 / 180 * Math.PI)
                        iy3 = y2 + siti * Math.Sin(a3 / 180 * Math.PI)

                        pg.DrawLine(pen2b, ix1, iy1, ix2, iy2)
                        pg.DrawLine(pen2b, ix3, iy3, ix2, iy2)
                    Else
                        i1 = x2 + hiti * Math.Cos((a4 + a3) / 2 / 180 * Math.PI)
                        i2 = y2 + hiti * Math.Sin((a4 + a3) / 2 / 180 * Math.PI)

                        pg.DrawString(sp & "°", fnt1, Brushes.Black, i1 - (sp.Length / 2 * 15), i2 - 15)

                        Select Case sen
                            Case 0
                            Case 1 To 4
                                pg.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            Case 5 To 7
                                pg.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                                pg.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                        End Select
                    End If
                Case 4

                    sp = st
                    i1 = x2 + hiti * Math.Cos((a4 + a3) / 2 / 180 * Math.PI)
                    i2 = y2 + hiti * Math.Sin((a4 + a3) / 2 / 180 * Math.PI)

                    pg.DrawString(sp, fntc, Brushes.Black, i1 - (sp.Length / 2 * 15) - 10, i2)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                        Case 5 To 7
                            pg.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            pg.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                    End Select
            End Select
        End If

        ' The returned values do not depend on which target was drawn on.
        dst(1) = a1
        dst(2) = a2
        dst(3) = a2 - a1
        dst(4) = Math.Round(Math.Abs(a2 - a1))
        GKakudo = dst
    End Function
    ''' <summary>
    ''' Third copy of the same steps, with g4 as the drawing target.
    ''' </summary>
    Function G4Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer,
                        sen As Integer, siti As Integer, hyouji As Integer, st As String,
                        hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim rad1, rad2 As Double
        Dim a1, a2, a3 As Single
        Dim a4 As Single
        Dim hiraki As Single
        Dim dst() As Single
        Dim sp As String
        Dim i1, i2, ix1, iy1, ix2, iy2, ix3, iy3 As Integer
        Dim pen5 As Pen
        Dim pen6 As Pen
        ReDim dst(4)
        rad1 = Math.Atan2(y1 - y2, x1 - x2)
        rad2 = Math.Atan2(y3 - y2, x3 - x2)

        a1 = rad1 * 180 / Math.PI
        a2 = rad2 * 180 / Math.PI

        If ka Then
            g4.DrawLine(pen2b, x2, y2, x1, y1)
            g4.DrawLine(pen2b, x2, y2, x3, y3)
        End If

        ' As in the other two copies, only a1 is folded, so dst(2) is always the unmodified
        ' direction toward (x3,y3).
        If Math.Abs(a2 - a1) > 180 Then
            If a1 + 360 < 360 Then
                a1 = 360 + a1
            Else
                a1 = -360 + a1
            End If
        End If

        If a1 > a2 Then
            a3 = a1
            a4 = a2
            hiraki = a1 - a2
        Else
            a3 = a2
            a4 = a1
            hiraki = a2 - a1
        End If

        pen5 = pen1b
        pen6 = pen1b
        If kei Then
            Select Case sen
                Case 1
                    pen5 = pen1b
                Case 2
                    pen5 = pen2b
                Case 3
                    pen5 = pen3b
                Case 4
                    pen5 = pen4b
                Case 5
                    pen5 = pen1b
                    pen6 = pen1b
                Case 6
                    pen5 = pen2b
                    pen6 = pen2b
                Case 7
                    pen5 = pen1b
                    pen6 = pen3b
            End Select


            sp = st

            Select Case hyouji
                Case Is < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                        Case 5 To 7
                            g4.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            g4.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                    End Select

                Case 1

                    sp = Math.Round(Math.Abs(a2 - a1)).ToString

                    If sp = "90" Then
                        ix1 = x2 + siti * Math.Cos(a4 / 180 * Math.PI)
                        iy1 = y2 + siti * Math.Sin(a4 / 180 * Math.PI)
                        ix2 = x2 + siti * 1.42 * Math.Cos((a4 + 45) / 180 * Math.PI)
                        iy2 = y2 + siti * 1.42 * Math.Sin((a4 + 45) / 180 * Math.PI)

                        ix3 = x2 + siti * Math.Cos(a3 / 180 * Math.PI)
                        iy3 = y2 + siti * Math.Sin(a3 / 180 * Math.PI)

                        g4.DrawLine(pen2b, ix1, iy1, ix2, iy2)
                        g4.DrawLine(pen2b, ix3, iy3, ix2, iy2)
                    Else
                        i1 = x2 + hiti * Math.Cos((a4 + a3) / 2 / 180 * Math.PI)
                        i2 = y2 + hiti * Math.Sin((a4 + a3) / 2 / 180 * Math.PI)

                        g4.DrawString(sp & "°", fnt1, Brushes.Black, i1 - (sp.Length / 2 * 15), i2 - 15)

                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g4.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            Case 5 To 7
                                g4.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                                g4.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                        End Select
                    End If

                Case 2
                    i1 = x2 + hiti * Math.Cos((a4 + a3) / 2 / 180 * Math.PI)
                    i2 = y2 + hiti * Math.Sin((a4 + a3) / 2 / 180 * Math.PI)

                    g4.DrawString(sp, fntcc, Brushes.Black, i1 - (sp.Length / 2 * 15) - 5, i2 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                        Case 5 To 7
                            g4.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            g4.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                    End Select

                Case 3

                    sp = st
                    If sp = "90" Then
                        ix1 = x2 + siti * Math.Cos(a4 / 180 * Math.PI)
                        iy1 = y2 + siti * Math.Sin(a4 / 180 * Math.PI)
                        ix2 = x2 + siti * 1.42 * Math.Cos((a4 + 45) / 180 * Math.PI)
                        iy2 = y2 + siti * 1.42 * Math.Sin((a4 + 45) / 180 * Math.PI)

                        ix3 = x2 + siti * Math.Cos(a3 / 180 * Math.PI)
                        iy3 = y2 + siti * Math.Sin(a3 / 180 * Math.PI)

                        g4.DrawLine(pen2b, ix1, iy1, ix2, iy2)
                        g4.DrawLine(pen2b, ix3, iy3, ix2, iy2)
                    Else
                        i1 = x2 + hiti * Math.Cos((a4 + a3) / 2 / 180 * Math.PI)
                        i2 = y2 + hiti * Math.Sin((a4 + a3) / 2 / 180 * Math.PI)

                        g4.DrawString(sp & "°", fnt1, Brushes.Black, i1 - (sp.Length / 2 * 15), i2 - 15)

                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g4.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            Case 5 To 7
                                g4.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                                g4.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                        End Select
                    End If
                Case 4

                    sp = st
                    i1 = x2 + hiti * Math.Cos((a4 + a3) / 2 / 180 * Math.PI)
                    i2 = y2 + hiti * Math.Sin((a4 + a3) / 2 / 180 * Math.PI)

                    g4.DrawString(sp, fntc, Brushes.Black, i1 - (sp.Length / 2 * 15) - 10, i2)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                        Case 5 To 7
                            g4.DrawArc(pen5, x2 - siti, y2 - siti, siti * 2, siti * 2, a4, hiraki)
                            g4.DrawArc(pen6, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, a4, hiraki)
                    End Select
            End Select
        End If

        dst(1) = a1
        dst(2) = a2
        dst(3) = a2 - a1
        dst(4) = Math.Round(Math.Abs(a2 - a1))
        G4Kakudo = dst
    End Function

    ''' <summary>
    ''' Returns the point reached by continuing the line from (x1,y1) through (x2,y2) a further dd
    ''' beyond (x2,y2), in dst(1) and dst(2); dst(0) is unused.
    ''' </summary>
    Function Entyou(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, dd As Integer) As Integer()
        Dim x4, y4 As Integer
        Dim rad1 As Double
        Dim a1 As Single
        Dim dst() As Integer
        ReDim dst(2)
        ' a1 is the direction from the second point back toward the first.
        rad1 = Math.Atan2(y1 - y2, x1 - x2)
        a1 = rad1 * 180 / Math.PI
        ' cos(180 - a1) = -cos a1 and sin(180 - a1) = sin a1, so the point is (x2 - dd cos a1, y2
        ' - dd sin a1), dd along the opposite direction. Example: (0,0), (10,0) with dd = 5 gives
        ' a1 = 180 and the point (15, 0). When both points coincide, Atan2 gives 0 and the result
        ' lies dd to the left of x2. A negative dd moves back toward the first point.
        x4 = x2 + dd * Math.Cos((180 - a1) / 180 * Math.PI)
        y4 = y2 - dd * Math.Sin((180 - a1) / 180 * Math.PI)

        dst(1) = x4
        dst(2) = y4

        Entyou = dst
    End Function

End Class
