' Measures the angle at a vertex between two rays and optionally marks it, and separately computes
' a point that extends a line through a given point. Kakudo, GKakudo and G4Kakudo run the same
' steps. Each turns both rays into degree headings with Atan2 and folds them so they differ by at
' most 180. Each then draws, as selected, the rays, a single or double arc, a right-angle square
' or a text label. They differ only in the object they draw on (g, pg or g4), and all three return
' the folded headings and the angle in a Single array whose slot 0 stays zero. The pens and fonts
' they use, such as pen1b and fnt1, are read from the class, so they must be set up before any
' call.
Imports System.Drawing.Drawing2D

Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Measures the angle at vertex (x2,y2) between the rays toward (x1,y1) and (x3,y3). ka draws
    ''' the two rays and kei enables the marking on g. sen picks the arc style: 0 none, 1 to 4 a
    ''' single arc, 5 to 7 a double arc. siti is the arc radius, hiti is the label distance from the
    ''' vertex, and hyouji is the label mode. The angles are returned even when nothing is drawn, so
    ''' the call also works as a pure angle calculation.
    ''' </summary>
    Public Function Kakudo(ByVal x1 As Integer, ByVal y1 As Integer,
                           ByVal x2 As Integer, ByVal y2 As Integer,
                           ByVal x3 As Integer, ByVal y3 As Integer,
                           ByVal sen As Integer,
                           ByVal siti As Integer,
                           ByVal hyouji As Integer,
                           ByVal st As String,
                           ByVal hiti As Integer,
                           ByVal ka As Boolean,
                           ByVal kei As Boolean) As Single()
        ' Only indices 1 to 4 are filled; index 0 stays 0, so callers read from index 1.
        Dim c(4) As Single
        ' Screen y grows downward, so Atan2 here gives headings in -180..180 measured clockwise
        ' from the positive x axis. DrawArc uses that same convention for its start angle, so
        ' these values can be passed to it unchanged. Example: vertex (0,0) and point (0,10) give
        ' 90.
        Dim min0 As Single = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        Dim min1 As Single = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI
        If ka Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' When the raw headings are more than 180 apart, the difference measures the long way
        ' round, so min0 is moved by a full turn. Example: min0 = -170 and min1 = 170 differ by
        ' 340; min0 is negative, so it becomes 190 and the difference drops to 20.
        If Math.Abs(min1 - min0) > 180 Then
            ' min0 + 360 < 360 is just min0 < 0: a negative heading gains 360 and a non-negative
            ' one loses 360. Either way the folded difference ends up between 0 and 180.
            If min0 + 360 < 360 Then
                min0 = 360 + min0
            Else
                min0 = -360 + min0
            End If
        End If
        Dim min As Single
        Dim max As Single
        Dim dd As Single
        ' min is where the arc starts, max is where it ends, and dd is the non-negative clockwise
        ' sweep between them. After the fold above, dd is at most 180.
        If min0 > min1 Then
            max = min0
            min = min1
            dd = min0 - min1
        Else
            max = min1
            min = min0
            dd = min1 - min0
        End If
        ' Both pens default to pen1b, so a sen value with no Case below keeps that pen. penB is
        ' drawn only for sen 5 to 7.
        Dim penA As Pen = pen1b
        Dim penB As Pen = pen1b
        Dim s2 As String
        If kei Then
            Select Case sen
                Case 1
                    penA = pen1b
                Case 2
                    penA = pen2b
                Case 3
                    penA = pen3b
                Case 4
                    penA = pen4b
                Case 5
                    penA = pen1b
                    penB = pen1b
                Case 6
                    penA = pen2b
                    penB = pen2b
                Case 7
                    penA = pen1b
                    penB = pen3b
            End Select
            ' St and st are the same parameter because Visual Basic names ignore case. Mode 2
            ' draws this text as given, while modes 1, 3 and 4 reassign s2 themselves.
            s2 = St
            '文字の書式に書き変わる：短縮+”°”
            Dim x, y As Integer
            ' hyouji values below 0 draw nothing, and values above 4 match no Case and also draw
            ' nothing, even when sen asks for an arc.
            Select Case hyouji
                Case Is < 0
                Case 0 '何もなし
                    Select Case sen
                        Case Is = 0
                        Case 1 To 4 '角のみ
                            ' The bounding square is centred on the vertex with side 2*siti, so
                            ' the arc has radius siti. It starts at heading min and sweeps dd
                            ' clockwise, covering exactly the angle between the rays.
                            g.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                        Case 5 To 7 '角と直角
                            g.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            ' The second arc's square is grown by 3 pixels on every side, giving a
                            ' parallel arc 3 pixels further out. sen 5 uses pen1b for both arcs, 6
                            ' uses pen2b for both, and 7 uses pen1b inside and pen3b outside.
                            g.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                    End Select
                Case 1 '角度 小数点以下短縮する
                    ' Uses the folded difference, so the number is at most 180. Math.Round rounds
                    ' halves to even, so 89.5 becomes "90" and takes the right-angle branch.
                    s2 = Math.Round(Math.Abs(min1 - min0)).ToString() '（小数点以下短縮する）
                    ' Only the exact text "90" counts, so 89.4 rounds to 89 and gets a normal
                    ' label. For a right angle this branch draws only the square corner: no number
                    ' and no arc, whatever sen is.
                    If s2 = "90" Then  '（小数点以下短縮する場合該当しないNoを修正する)
                        ' The corner square has side siti: (xx1,yy1) lies siti along the first ray
                        ' and (xx3,yy3) lies siti along the second.
                        Dim xx1 As Integer = x2 + siti * Math.Cos(min / 180 * Math.PI)
                        Dim yy1 As Integer = y2 + siti * Math.Sin(min / 180 * Math.PI)
                        ' The far corner sits on the bisector, which for a 90-degree sweep is min
                        ' + 45, at the diagonal siti * 1.42, about siti times root two. Example:
                        ' vertex (0,0), rays at 0 and 90 and siti 20 give (20,0), (20,20) and
                        ' (0,20), so the two lines trace the corner of a 20-pixel square.
                        Dim xx2 As Integer = x2 + siti * 1.42 * Math.Cos((min + 45) / 180 * Math.PI)
                        Dim yy2 As Integer = y2 + siti * 1.42 * Math.Sin((min + 45) / 180 * Math.PI)
                        Dim xx3 As Integer = x2 + siti * Math.Cos(max / 180 * Math.PI)
                        Dim yy3 As Integer = y2 + siti * Math.Sin(max / 180 * Math.PI)
                        g.DrawLine(pen2b, xx1, yy1, xx2, yy2)
                        g.DrawLine(pen2b, xx3, yy3, xx2, yy2)
                    Else
                        ' The label anchor lies hiti pixels from the vertex along the bisector
                        ' (min+max)/2. Assigning the result to an Integer rounds the coordinate.
                        x = x2 + hiti * Math.Cos(((min + max) / 2) / 180 * Math.PI)
                        y = y2 + hiti * Math.Sin(((min + max) / 2) / 180 * Math.PI)
                        ' The text is shifted left 7.5 pixels per character and 15 pixels up to
                        ' sit roughly centred on the anchor. For "45" that is 15 pixels left.
                        g.DrawString(s2 & "°", fnt1, Brushes.Black, x - s2.Length / 2 * 15, y - 15)
                        Select Case sen
                            Case Is = 0
                            Case 1 To 4 '角のみ
                                g.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            Case 5 To 7 '角と直角
                                g.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                                g.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                        End Select
                    End If
                ' Unlike modes 1 and 3, this mode draws the caller's text with no degree sign and
                ' no right-angle check. The arc therefore always follows when sen is 1 to 7.
                Case 2  '角度描画
                    x = x2 + hiti * Math.Cos(((min + max) / 2) / 180 * Math.PI)
                    y = y2 + hiti * Math.Sin(((min + max) / 2) / 180 * Math.PI)
                    ' This mode uses fntcc and moves the text an extra 5 pixels left and 20 pixels
                    ' up instead of 15.
                    g.DrawString(s2, fntcc, Brushes.Black, x - s2.Length / 2 * 15 - 5, y - 20)
                    Select Case sen
                        Case Is = 0
                        Case 1 To 4 '角のみ
                            g.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                        Case 5 To 7 '角と直角
                            g.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            g.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                    End Select
                Case 3 '角度 小数点以下短縮されたStringをそのまま書く
                    ' Mode 3 relies on the caller's already shortened text instead of computing
                    ' it. The square marker appears only when that text is exactly "90", whatever
                    ' the measured angle is.
                    s2 = St
                    If s2 = "90" Then  '（短縮された角度が90°の場合に補正する)
                        Dim xx1 As Integer = x2 + siti * Math.Cos(min / 180 * Math.PI)
                        Dim yy1 As Integer = y2 + siti * Math.Sin(min / 180 * Math.PI)
                        Dim xx2 As Integer = x2 + siti * 1.42 * Math.Cos((min + 45) / 180 * Math.PI)
                        Dim yy2 As Integer = y2 + siti * 1.42 * Math.Sin((min + 45) / 180 * Math.PI)
                        Dim xx3 As Integer = x2 + siti * Math.Cos(max / 180 * Math.PI)
                        Dim yy3 As Integer = y2 + siti * Math.Sin(max / 180 * Math.PI)
                        g.DrawLine(pen2b, xx1, yy1, xx2, yy2)
                        g.DrawLine(pen2b, xx3, yy3, xx2, yy2)
                    Else
                        x = x2 + hiti * Math.Cos(((min + max) / 2) / 180 * Math.PI)
                        y = y2 + hiti * Math.Sin(((min + max) / 2) / 180 * Math.PI)
                        ' Same placement and font as mode 1, so callers that round the angle
                        ' themselves get the same look as mode 1.
                        g.DrawString(s2 & "°", fnt1, Brushes.Black, x - s2.Length / 2 * 15, y - 15)
                        Select Case sen
                            Case Is = 0
                            Case 1 To 4 '角のみ
                                g.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            Case 5 To 7 '角と直角
                                g.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                                g.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                        End Select
                    End If
                ' Free text is drawn in fntc without a degree sign.
                Case 4 '自由文字列
                    s2 = St
                    x = x2 + hiti * Math.Cos(((min + max) / 2) / 180 * Math.PI)
                    y = y2 + hiti * Math.Sin(((min + max) / 2) / 180 * Math.PI)
                    ' The text top sits level with the anchor, with no upward shift, and moves 10
                    ' extra pixels left.
                    g.DrawString(s2, fntc, Brushes.Black, x - s2.Length / 2 * 15 - 10, y)
                    Select Case sen
                        Case Is = 0
                        Case 1 To 4 '角のみ
                            g.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                        Case 5 To 7 '角と直角
                            g.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            g.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                    End Select
            End Select
        End If
        ' c(1) and c(2) are the headings after folding, so c(1) can lie outside -180..180, for
        ' example 190. c(3) is signed and is positive when the second ray's heading is the larger
        ' one.
        c(1) = min0
        c(2) = min1
        c(3) = min1 - min0
        ' c(4) is the rounded magnitude, the same number mode 1 draws, so callers can test it
        ' against 90 to match the marker.
        c(4) = Math.Round(Math.Abs(min1 - min0))
        Return (c)
    End Function
    ''' <summary>
    ''' Runs the same steps as Kakudo but sends every line, arc and string to pg instead of g. Any
    ''' change to the logic has to be repeated in all three angle methods to keep their results
    ''' alike.
    ''' </summary>
    Public Function GKakudo(ByVal x1 As Integer, ByVal y1 As Integer,
                           ByVal x2 As Integer, ByVal y2 As Integer,
                           ByVal x3 As Integer, ByVal y3 As Integer,
                           ByVal sen As Integer,
                           ByVal siti As Integer,
                           ByVal hyouji As Integer,
                           ByVal st As String,
                           ByVal hiti As Integer,
                           ByVal ka As Boolean,
                           ByVal kei As Boolean) As Single()
        Dim c(4) As Single
        ' If (x1,y1) equals the vertex, Atan2(0,0) gives 0, so that ray counts as heading 0 along
        ' positive x. The same holds for (x3,y3) on the next line.
        Dim min0 As Single = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        Dim min1 As Single = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI
        If ka Then
            pg.DrawLine(pen2b, x2, y2, x1, y1)
            pg.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Same fold as above. Example: headings -90 and 120 differ by 210, so min0 becomes 270,
        ' leaving a difference of 150.
        If Math.Abs(min1 - min0) > 180 Then
            If min0 + 360 < 360 Then
                min0 = 360 + min0
            Else
                min0 = -360 + min0
            End If
        End If
        Dim min As Single
        Dim max As Single
        Dim dd As Single
        If min0 > min1 Then
            max = min0
            min = min1
            dd = min0 - min1
        Else
            max = min1
            min = min0
            dd = min1 - min0
        End If
        Dim penA As Pen = pen1b
        Dim penB As Pen = pen1b
        Dim s2 As String
        ' With kei False nothing beyond the optional rays reaches pg, but the array is still
        ' filled and returned.
        If kei Then
            Select Case sen
                Case 1
                    penA = pen1b
                Case 2
                    penA = pen2b
                Case 3
                    penA = pen3b
                Case 4
                    penA = pen4b
                Case 5
                    penA = pen1b
                    penB = pen1b
                Case 6
                    penA = pen2b
                    penB = pen2b
                Case 7
                    penA = pen1b
                    penB = pen3b
            End Select
            ' s2 has to be set before the Select because mode 2 reads it without assigning it.
            s2 = St
            '文字の書式に書き変わる：短縮+”°”
            Dim x, y As Integer
            Select Case hyouji
                Case Is < 0
                Case 0 '何もなし
                    Select Case sen
                        Case Is = 0
                        Case 1 To 4 '角のみ
                            pg.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                        Case 5 To 7 '角と直角
                            pg.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            pg.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                    End Select
                Case 1 '角度 小数点以下短縮する
                    s2 = Math.Round(Math.Abs(min1 - min0)).ToString() '（小数点以下短縮する）
                    ' The right-angle square is drawn with pen2b no matter which pen sen selects.
                    If s2 = "90" Then  '（小数点以下短縮する場合該当しないNoを修正する)
                        Dim xx1 As Integer = x2 + siti * Math.Cos(min / 180 * Math.PI)
                        Dim yy1 As Integer = y2 + siti * Math.Sin(min / 180 * Math.PI)
                        Dim xx2 As Integer = x2 + siti * 1.42 * Math.Cos((min + 45) / 180 * Math.PI)
                        Dim yy2 As Integer = y2 + siti * 1.42 * Math.Sin((min + 45) / 180 * Math.PI)
                        Dim xx3 As Integer = x2 + siti * Math.Cos(max / 180 * Math.PI)
                        Dim yy3 As Integer = y2 + siti * Math.Sin(max / 180 * Math.PI)
                        pg.DrawLine(pen2b, xx1, yy1, xx2, yy2)
                        pg.DrawLine(pen2b, xx3, yy3, xx2, yy2)
                    Else
                        x = x2 + hiti * Math.Cos(((min + max) / 2) / 180 * Math.PI)
                        y = y2 + hiti * Math.Sin(((min + max) / 2) / 180 * Math.PI)
                        pg.DrawString(s2 & "°", fnt1, Brushes.Black, x - s2.Length / 2 * 15, y - 15)
                        Select Case sen
                            Case Is = 0
                            Case 1 To 4 '角のみ
                                pg.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            Case 5 To 7 '角と直角
                                pg.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                                pg.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                        End Select
                    End If
                Case 2  '角度描画
                    x = x2 + hiti * Math.Cos(((min + max) / 2) / 180 * Math.PI)
                    y = y2 + hiti * Math.Sin(((min + max) / 2) / 180 * Math.PI)
                    ' This is the same placement as Kakudo mode 2, drawn on pg.
                    pg.DrawString(s2, fntcc, Brushes.Black, x - s2.Length / 2 * 15 - 5, y - 20)
                    Select Case sen
                        Case Is = 0
                        Case 1 To 4 '角のみ
                            pg.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                        Case 5 To 7 '角と直角
                            pg.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            pg.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                    End Select
                Case 3 '角度 小数点以下短縮されたStringをそのまま書く
                    ' Only mode 1 computes the number itself; modes 3 and 4 use the caller's
                    ' string.
                    s2 = St
                    If s2 = "90" Then  '（短縮された角度が90°の場合に補正する)
                        Dim xx1 As Integer = x2 + siti * Math.Cos(min / 180 * Math.PI)
                        Dim yy1 As Integer = y2 + siti * Math.Sin(min / 180 * Math.PI)
                        Dim xx2 As Integer = x2 + siti * 1.42 * Math.Cos((min + 45) / 180 * Math.PI)
                        Dim yy2 As Integer = y2 + siti * 1.42 * Math.Sin((min + 45) / 180 * Math.PI)
                        Dim xx3 As Integer = x2 + siti * Math.Cos(max / 180 * Math.PI)
                        Dim yy3 As Integer = y2 + siti * Math.Sin(max / 180 * Math.PI)
                        pg.DrawLine(pen2b, xx1, yy1, xx2, yy2)
                        pg.DrawLine(pen2b, xx3, yy3, xx2, yy2)
                    Else
                        x = x2 + hiti * Math.Cos(((min + max) / 2) / 180 * Math.PI)
                        y = y2 + hiti * Math.Sin(((min + max) / 2) / 180 * Math.PI)
                        pg.DrawString(s2 & "°", fnt1, Brushes.Black, x - s2.Length / 2 * 15, y - 15)
                        Select Case sen
                            Case Is = 0
                            Case 1 To 4 '角のみ
                                pg.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            Case 5 To 7 '角と直角
                                pg.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                                pg.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                        End Select
                    End If
                Case 4 '自由文字列
                    s2 = St
                    x = x2 + hiti * Math.Cos(((min + max) / 2) / 180 * Math.PI)
                    y = y2 + hiti * Math.Sin(((min + max) / 2) / 180 * Math.PI)
                    ' The free text goes to pg in fntc with the same offsets as in Kakudo.
                    pg.DrawString(s2, fntc, Brushes.Black, x - s2.Length / 2 * 15 - 10, y)
                    Select Case sen
                        Case Is = 0
                        Case 1 To 4 '角のみ
                            pg.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                        Case 5 To 7 '角と直角
                            pg.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            pg.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                    End Select
            End Select
        End If
        ' c is created anew on each call, so successive results never share an array.
        c(1) = min0
        c(2) = min1
        c(3) = min1 - min0
        c(4) = Math.Round(Math.Abs(min1 - min0))
        Return (c)
    End Function
    ''' <summary>
    ''' Third copy of the same angle logic, drawing on g4; the parameters mean the same as in
    ''' Kakudo.
    ''' </summary>
    Public Function G4Kakudo(ByVal x1 As Integer, ByVal y1 As Integer,
                           ByVal x2 As Integer, ByVal y2 As Integer,
                           ByVal x3 As Integer, ByVal y3 As Integer,
                           ByVal sen As Integer,
                           ByVal siti As Integer,
                           ByVal hyouji As Integer,
                           ByVal st As String,
                           ByVal hiti As Integer,
                           ByVal ka As Boolean,
                           ByVal kei As Boolean) As Single()
        Dim c(4) As Single
        Dim min0 As Single = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        Dim min1 As Single = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI
        If ka Then
            g4.DrawLine(pen2b, x2, y2, x1, y1)
            g4.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' After this fold the two headings are never more than 180 apart, which keeps every arc on
        ' the inner side of the angle.
        If Math.Abs(min1 - min0) > 180 Then
            If min0 + 360 < 360 Then
                min0 = 360 + min0
            Else
                min0 = -360 + min0
            End If
        End If
        Dim min As Single
        Dim max As Single
        Dim dd As Single
        If min0 > min1 Then
            max = min0
            min = min1
            dd = min0 - min1
        Else
            max = min1
            min = min0
            dd = min1 - min0
        End If
        Dim penA As Pen = pen1b
        Dim penB As Pen = pen1b
        Dim s2 As String
        ' A sen outside 0 to 7, such as 8, matches no pen Case and no arc Case. Labels and the
        ' right-angle square are still drawn, but no arc is.
        If kei Then
            Select Case sen
                Case 1
                    penA = pen1b
                Case 2
                    penA = pen2b
                Case 3
                    penA = pen3b
                Case 4
                    penA = pen4b
                Case 5
                    penA = pen1b
                    penB = pen1b
                Case 6
                    penA = pen2b
                    penB = pen2b
                Case 7
                    penA = pen1b
                    penB = pen3b
            End Select
            s2 = St
            '文字の書式に書き変わる：短縮+”°”
            Dim x, y As Integer
            Select Case hyouji
                Case Is < 0
                Case 0 '何もなし
                    Select Case sen
                        Case Is = 0
                        Case 1 To 4 '角のみ
                            g4.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                        Case 5 To 7 '角と直角
                            g4.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            g4.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                    End Select
                Case 1 '角度 小数点以下短縮する
                    s2 = Math.Round(Math.Abs(min1 - min0)).ToString() '（小数点以下短縮する）
                    ' In mode 1 the string comes from the folded angle, so the st argument is
                    ' ignored here.
                    If s2 = "90" Then  '（小数点以下短縮する場合該当しないNoを修正する)
                        Dim xx1 As Integer = x2 + siti * Math.Cos(min / 180 * Math.PI)
                        Dim yy1 As Integer = y2 + siti * Math.Sin(min / 180 * Math.PI)
                        Dim xx2 As Integer = x2 + siti * 1.42 * Math.Cos((min + 45) / 180 * Math.PI)
                        Dim yy2 As Integer = y2 + siti * 1.42 * Math.Sin((min + 45) / 180 * Math.PI)
                        Dim xx3 As Integer = x2 + siti * Math.Cos(max / 180 * Math.PI)
                        Dim yy3 As Integer = y2 + siti * Math.Sin(max / 180 * Math.PI)
                        g4.DrawLine(pen2b, xx1, yy1, xx2, yy2)
                        g4.DrawLine(pen2b, xx3, yy3, xx2, yy2)
                    Else
                        x = x2 + hiti * Math.Cos(((min + max) / 2) / 180 * Math.PI)
                        y = y2 + hiti * Math.Sin(((min + max) / 2) / 180 * Math.PI)
                        g4.DrawString(s2 & "°", fnt1, Brushes.Black, x - s2.Length / 2 * 15, y - 15)
                        Select Case sen
                            Case Is = 0
                            Case 1 To 4 '角のみ
                                g4.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            Case 5 To 7 '角と直角
                                g4.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                                g4.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                        End Select
                    End If
                Case 2  '角度描画
                    x = x2 + hiti * Math.Cos(((min + max) / 2) / 180 * Math.PI)
                    y = y2 + hiti * Math.Sin(((min + max) / 2) / 180 * Math.PI)
                    ' Mode 2 on g4: the caller's text in fntcc, placed 5 pixels further left and
                    ' 20 pixels up from the anchor.
                    g4.DrawString(s2, fntcc, Brushes.Black, x - s2.Length / 2 * 15 - 5, y - 20)
                    Select Case sen
                        Case Is = 0
                        Case 1 To 4 '角のみ
                            g4.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                        Case 5 To 7 '角と直角
                            g4.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            g4.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                    End Select
                Case 3 '角度 小数点以下短縮されたStringをそのまま書く
                    s2 = St
                    ' As in the other copies, the square uses min + 45 as its diagonal. This
                    ' matches the bisector only when the real sweep is about 90, which is what the
                    ' "90" text is taken to mean.
                    If s2 = "90" Then  '（短縮された角度が90°の場合に補正する)
                        Dim xx1 As Integer = x2 + siti * Math.Cos(min / 180 * Math.PI)
                        Dim yy1 As Integer = y2 + siti * Math.Sin(min / 180 * Math.PI)
                        Dim xx2 As Integer = x2 + siti * 1.42 * Math.Cos((min + 45) / 180 * Math.PI)
                        Dim yy2 As Integer = y2 + siti * 1.42 * Math.Sin((min + 45) / 180 * Math.PI)
                        Dim xx3 As Integer = x2 + siti * Math.Cos(max / 180 * Math.PI)
                        Dim yy3 As Integer = y2 + siti * Math.Sin(max / 180 * Math.PI)
                        g4.DrawLine(pen2b, xx1, yy1, xx2, yy2)
                        g4.DrawLine(pen2b, xx3, yy3, xx2, yy2)
                    Else
                        x = x2 + hiti * Math.Cos(((min + max) / 2) / 180 * Math.PI)
                        y = y2 + hiti * Math.Sin(((min + max) / 2) / 180 * Math.PI)
                        g4.DrawString(s2 & "°", fnt1, Brushes.Black, x - s2.Length / 2 * 15, y - 15)
                        Select Case sen
                            Case Is = 0
                            Case 1 To 4 '角のみ
                                g4.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            Case 5 To 7 '角と直角
                                g4.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                                g4.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                        End Select
                    End If
                Case 4 '自由文字列
                    s2 = St
                    x = x2 + hiti * Math.Cos(((min + max) / 2) / 180 * Math.PI)
                    y = y2 + hiti * Math.Sin(((min + max) / 2) / 180 * Math.PI)
                    ' The free text goes to g4 in fntc, top-aligned with the anchor and 10 extra
                    ' pixels left.
                    g4.DrawString(s2, fntc, Brushes.Black, x - s2.Length / 2 * 15 - 10, y)
                    Select Case sen
                        Case Is = 0
                        Case 1 To 4 '角のみ
                            g4.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                        Case 5 To 7 '角と直角
                            g4.DrawArc(penA, x2 - siti, y2 - siti, siti * 2, siti * 2, min, dd)
                            g4.DrawArc(penB, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, min, dd)
                    End Select
            End Select
        End If
        ' The returned values do not depend on which object was drawn on, so all three methods
        ' give the same array for the same points.
        c(1) = min0
        c(2) = min1
        c(3) = min1 - min0
        c(4) = Math.Round(Math.Abs(min1 - min0))
        Return (c)
    End Function
    ''' <summary>
    ''' Returns the point dd pixels from (x2,y2) on the line from (x1,y1) through (x2,y2), on the
    ''' far side from (x1,y1). When dd equals the distance between the two points, the result is
    ''' (x1,y1) mirrored through (x2,y2).
    ''' </summary>
    Public Function Entyou(ByVal x1 As Integer, ByVal y1 As Integer,
                           ByVal x2 As Integer, ByVal y2 As Integer,
                           ByVal dd As Integer) As Integer()
        '①:x2,y2をてんとした点(x1,y1)の対称点を求める。
        'dd=2*√((x1-x2)^ +(y1-y2)^2)
        '半径の表現は不要なので
        'dd=√((x1-x2)^ +(y1-y2)^2)とすればいい。
        ';補正は下記IFを追加したので対応する
        Dim c(2) As Integer
        ' Heading in degrees of (x1,y1) as seen from (x2,y2), in the same clockwise screen
        ' convention as the angle methods.
        Dim min0 As Single
        Dim x, y As Integer
        min0 = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI '始点(Radの角度)
        '(180-θ)△=対角線(180-θ)
        'x=cos(180-θ)*対角長
        'y=sin(180-θ)*対角長
        'であるから、座標(x,y)+中心=求める座標
        x = x2 + dd * Math.Cos((180 - min0) / 180 * Math.PI)
        ' Because cos(180-θ) = -cos θ and sin(180-θ) = sin θ, x and y reduce to x2 - dd·cos θ and
        ' y2 - dd·sin θ, a step of dd directly away from (x1,y1). Example: (x1,y1) = (10,0),
        ' (x2,y2) = (0,0) and dd = 10 give θ = 0 and the point (-10,0). If the two points
        ' coincide, θ is 0 and the result is (x2 - dd, y2).
        y = y2 - dd * Math.Sin((180 - min0) / 180 * Math.PI)
        ' Both coordinates are rounded to Integer. Index 0 of the result stays 0, as in the angle
        ' methods.
        c(1) = x
        c(2) = y
        Return (c)
    End Function
End Class
