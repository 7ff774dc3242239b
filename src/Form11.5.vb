' Draws a dashed, bowed arc between two points on the form's drawing surface and writes a label
' beside it. It returns the point-to-point length divided by a scale factor. The function measures
' the segment and builds eight spline points that bow to the side chosen by syurui. It then places
' a label anchor further out on that same side. modori decides whether the label is the caller's
' text or the computed length, and how far the label is shifted sideways. All drawing goes through
' the shared pg surface with npen, pen2b, fnt1 and fntcc, and happens only when write is True; the
' length is returned either way.
Imports System.Math

Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' bai divides the pixel length in the result, so it must be nonzero. sh is the label text for
    ''' modori 0 and 2, and sen True appends "cm". A modori outside 0 to 3 matches no case, so the
    ''' function draws only the arc (when write is True) and returns 0.
    ''' </summary>
    Public Function GSenatai(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer
        ' Midpoint of the segment, used only to judge how close the label anchor ends up to the
        ' middle.
        Dim hx As Integer = ((ax + bx) / 2)
        Dim hy As Integer = ((ay + by) / 2)
        ' The dash pattern is set on the shared npen even when write is False, so later users of
        ' npen see it too.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        Dim bkaku As Single
        ' Direction from A to B in degrees; because screen y grows downward, adding to this angle
        ' turns clockwise on screen.
        bkaku = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim abk As Integer
        ' Length rounded to whole pixels; abk1 to abk3 are 1/7, 2/7 and 3/7 of it, the distances
        ' of the three spline points measured from each end.
        abk = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim abk1 As Integer
        abk1 = abk / 7
        Dim abk2 As Integer
        abk2 = (abk * 2) / 7
        Dim abk3 As Integer
        abk3 = (abk * 3) / 7
        Dim bkaku1 As Single
        ' Offset angle whose tangent is 80/abk, so longer segments get a flatter bow: about 15.9°
        ' for abk 280 and 48.8° for abk 70. bkaku2 uses 110 instead and sets the label anchor
        ' further out than the arc.
        bkaku1 = Math.Abs(Math.Atan2(80, abk) * 180 / Math.PI)
        Dim bkaku2 As Single
        bkaku2 = Math.Abs(Math.Atan2(110, abk) * 180 / Math.PI)
        Dim x0, y0, x1, y1, x2, y2 As Integer
        Dim w0, w1, w2, w3, w4, w5 As Integer
        Dim w6, w7, w8, w9 As Integer
        Dim wx, wy As Integer
        ' syurui 1 turns the A-side points by +angle from A and the B-side points by −angle from
        ' B's reversed direction, so all six fall on one side; any other value mirrors them.
        ' Nearer points get larger factors (1.5, 1.2, 1.0). Example A(0,0), B(280,0): abk1..3 =
        ' 40, 80, 120, giving x0,y0 = 37,16, x1,y1 = 76,26, x2,y2 = 115,33 and w0,w1 = 165,33.
        If syurui = 1 Then
            x0 = ax + abk1 * Math.Cos((bkaku + bkaku1 * 1.5) / 180 * Math.PI)
            y0 = ay + abk1 * Math.Sin((bkaku + bkaku1 * 1.5) / 180 * Math.PI)
            x1 = ax + abk2 * Math.Cos((bkaku + bkaku1 * 1.2) / 180 * Math.PI)
            y1 = ay + abk2 * Math.Sin((bkaku + bkaku1 * 1.2) / 180 * Math.PI)
            x2 = ax + abk3 * Math.Cos((bkaku + bkaku1 * 1) / 180 * Math.PI)
            y2 = ay + abk3 * Math.Sin((bkaku + bkaku1 * 1) / 180 * Math.PI)
            w0 = bx + abk3 * Math.Cos((180 + bkaku - bkaku1 * 1) / 180 * Math.PI)
            w1 = by + abk3 * Math.Sin((180 + bkaku - bkaku1 * 1) / 180 * Math.PI)
            w2 = bx + abk2 * Math.Cos((180 + bkaku - bkaku1 * 1.2) / 180 * Math.PI)
            w3 = by + abk2 * Math.Sin((180 + bkaku - bkaku1 * 1.2) / 180 * Math.PI)
            w4 = bx + abk1 * Math.Cos((180 + bkaku - bkaku1 * 1.5) / 180 * Math.PI)
            w5 = by + abk1 * Math.Sin((180 + bkaku - bkaku1 * 1.5) / 180 * Math.PI)
            ' w6 to w9 are not spline points: they mirror x2,y2 and w0,w1 at the wider bkaku2
            ' angle, and only their midpoint is used, as the label anchor.
            w6 = ax + abk3 * Math.Cos((bkaku + bkaku2 * 1) / 180 * Math.PI)
            w7 = ay + abk3 * Math.Sin((bkaku + bkaku2 * 1) / 180 * Math.PI)
            w8 = bx + abk3 * Math.Cos((180 + bkaku - bkaku2 * 1) / 180 * Math.PI)
            w9 = by + abk3 * Math.Sin((180 + bkaku - bkaku2 * 1) / 180 * Math.PI)
        Else
            x0 = ax + abk1 * Math.Cos((bkaku - bkaku1 * 1.5) / 180 * Math.PI)
            y0 = ay + abk1 * Math.Sin((bkaku - bkaku1 * 1.5) / 180 * Math.PI)
            x1 = ax + abk2 * Math.Cos((bkaku - bkaku1 * 1.2) / 180 * Math.PI)
            y1 = ay + abk2 * Math.Sin((bkaku - bkaku1 * 1.2) / 180 * Math.PI)
            x2 = ax + abk3 * Math.Cos((bkaku - bkaku1 * 1) / 180 * Math.PI)
            y2 = ay + abk3 * Math.Sin((bkaku - bkaku1 * 1) / 180 * Math.PI)
            w0 = bx + abk3 * Math.Cos((180 + bkaku + bkaku1 * 1) / 180 * Math.PI)
            w1 = by + abk3 * Math.Sin((180 + bkaku + bkaku1 * 1) / 180 * Math.PI)
            w2 = bx + abk2 * Math.Cos((180 + bkaku + bkaku1 * 1.2) / 180 * Math.PI)
            w3 = by + abk2 * Math.Sin((180 + bkaku + bkaku1 * 1.2) / 180 * Math.PI)
            w4 = bx + abk1 * Math.Cos((180 + bkaku + bkaku1 * 1.5) / 180 * Math.PI)
            w5 = by + abk1 * Math.Sin((180 + bkaku + bkaku1 * 1.5) / 180 * Math.PI)
            w6 = ax + abk3 * Math.Cos((bkaku - bkaku2 * 1) / 180 * Math.PI)
            w7 = ay + abk3 * Math.Sin((bkaku - bkaku2 * 1) / 180 * Math.PI)
            w8 = bx + abk3 * Math.Cos((180 + bkaku + bkaku2 * 1) / 180 * Math.PI)
            w9 = by + abk3 * Math.Sin((180 + bkaku + bkaku2 * 1) / 180 * Math.PI)
        End If
        ' In the 280 px example w6,w7 = 112,44 and w8,w9 = 168,44, so wx,wy = 140,44, which is 44
        ' px off the midpoint.
        wx = (w6 + w8) / 2
        wy = (w7 + w9) / 2
        ' When the anchor is within about 31.6 px of the midpoint (squared distance under 1000),
        ' as on short segments, only its horizontal offset is stretched 1.8 times; a horizontal
        ' segment has zero horizontal offset and is unchanged.
        If (wx - hx) ^ 2 + (wy - hy) ^ 2 < 1000 Then
            wx = (wx - hx) * 1.8 + hx
        End If
        ' Moves the anchor 10 px left for syurui 1 and right otherwise; the 280 px example ends at
        ' wx 130.
        If syurui = 1 Then
            wx = wx - 10
        Else
            wx = wx + 10
        End If
        Dim f As String = ""
        Dim f1 As String
        Dim i As String
        Dim s As Integer, w, h As Integer
        Dim h1, i1, s2, a, h2, b As Integer, m, m1, n, n1, k, a1 As Integer
        ' 0 and 2 draw the caller's sh, while 1 and 3 draw the rounded length. The extra 20 px
        ' shift (right for syurui 1, left otherwise) is always applied in 1, only for
        ' lowercase-letter labels in 0, and reduced to 10 px for those in 2.
        Select Case modori
            Case 0
                f1 = sh
                If sen = True Then
                    f = "cm"
                End If
                i = f1 & f
                ' Half the label width at an assumed 15 px per character, so text drawn from wx -
                ' s is roughly centred: "12cm" gives 4 / 2 * 15 = 30.
                s = i.Length / 2 * 15
                If write = True Then
                    ' A label sorting from "a" up to but not including "{", the character after
                    ' "z", is drawn in fntcc 6 px higher than plain text, with the unit 2 px past
                    ' an assumed 15 px per character.
                    If (sh >= "a" And f1 < "{") Then
                        If syurui = 1 Then
                            wx = wx + 20
                        Else
                            wx = wx - 20
                        End If
                        pg.DrawString(f1, fntcc, Brushes.Black, wx - s, wy - 18)
                        pg.DrawString(f, fnt1, Brushes.Black, wx - s + (f1.Length * 15) + 2, wy - 12)
                    Else
                        f1 = sh
                        w = wx - s
                        h = 0
                        h1 = 0
                        ' Draws sh one character at a time at 14 px each; a "√" takes 5 px extra
                        ' and h records where its radicand starts. For "√2" starting at W, the 2
                        ' lands at W+19, h1 becomes W+40 and the overline spans W+19 to W+40.
                        For i1 = 1 To f1.Length
                            If Strings.Left(f1, 1) = "√" Then
                                pg.DrawString("√", fnt1, Brushes.Black, w, wy - 12)
                                w = w + 14 + 5
                                h = w
                            Else
                                pg.DrawString(Strings.Left(f1, 1), fnt1, Brushes.Black, w, wy - 12)
                                w = w + 14
                            End If
                            f1 = f1.Substring(1)
                        Next
                        h1 = w + 7
                        ' Only drawn when a radical occurred; with several, the overline starts
                        ' after the last one.
                        If h <> 0 Then
                            pg.DrawLine(pen2b, h, wy - 12 + 2, h1, wy - 12 + 1)
                        End If
                        pg.DrawString(f, fnt1, Brushes.Black, w + 5, wy - 12)
                    End If
                End If
                ' Each listed case returns this whether or not anything was drawn; the Double
                ' quotient is rounded into the Integer result.
                GSenatai = abk / bai
            Case 1
                ' Label is the scaled length, rounded by Math.Round's default to-even rule; abk
                ' 280 with bai 20 gives "14".
                f1 = Math.Round(abk / bai).ToString
                If sen = True Then
                    f = "cm"
                End If
                i = f1 & f
                s = i.Length / 2 * 15
                If write = True Then
                    If syurui = 1 Then
                        wx = wx + 20
                    Else
                        wx = wx - 20
                    End If
                    If (f1 >= "a" And f1 < "{") Then
                        pg.DrawString(f1, fntcc, Brushes.Black, wx - s, wy - 18)
                        pg.DrawString(f, fnt1, Brushes.Black, wx - s + (f1.Length * 15) + 2, wy - 12)
                    Else
                        ' Digit labels use fnt1, with the unit directly after at 15 px per
                        ' character.
                        pg.DrawString(f1, fnt1, Brushes.Black, wx - s, wy - 12)
                        pg.DrawString(f, fnt1, Brushes.Black, wx - s + (f1.Length * 15), wy - 12)
                    End If
                End If
                GSenatai = abk / bai
            Case 2
                f1 = sh
                If sen = True Then
                    f = "cm"
                End If
                i = f1 & f
                s = i.Length / 2 * 15
                If write = True Then
                    ' A label of the form "#numerator/denominator#" is drawn as a stacked
                    ' fraction. For "#3/4#", dropping the "#" gives b = 1 and su1 "3"; dropping
                    ' "3/" gives b = 1 again and su2 "4". Both the "/" and the closing "#" must be
                    ' present, since an IndexOf of -1 makes Strings.Left reject the negative
                    ' length.
                    If Strings.Left(f1, 1) = "#" Then
                        f1 = sh
                        a = wx - s
                        ' Base row 9 px above wy: the numerator sits 13 px above it, the
                        ' denominator 11 px below and the bar 13 px below.
                        h2 = wy - 20 + 11
                        f1 = f1.Remove(0, 1) & " "
                        b = f1.IndexOf("/")
                        Dim su1 As String = Strings.Left(f1, b)
                        f1 = f1.Remove(0, b + 1) & "   " & "　" & "  "
                        b = f1.IndexOf("#")
                        Dim su2 As String = Strings.Left(f1, b)
                        f1 = f1.Remove(0, b) & "    " & "　" & " "
                        ' A numerator "0" is drawn alone and a denominator "1" shows only the
                        ' numerator; neither draws a bar, and n and n1 stay 0 for the unit's
                        ' position.
                        If su1 = "0" Then
                            pg.DrawString("0", fnt1, Brushes.Black, a + h1, h2)
                            h1 = h1 + 15
                            a1 = a1 + 1
                        Else
                            If su2 = "1" Then
                                pg.DrawString(su1, fnt1, Brushes.Black, a + h1, h2)
                                h1 = h1 + (su1.Length * 15)
                                a1 = a1 + su1.ToString.Length
                            Else
                                ' A shorter numerator is centred by 7 px per missing digit. The
                                ' bar is denominator length * 13 + 7 px long, so "1/12" gets m 7
                                ' and a 33 px bar.
                                If su1.ToString.Length < su2.ToString.Length Then
                                    m = (su2.ToString.Length - su1.ToString.Length) * 7
                                    pg.DrawString(su1.ToString, fnt1, Brushes.Black, a + h1 + 5 + m, h2 - 25 + 12)
                                    pg.DrawString(su2.ToString, fnt1, Brushes.Black, a + h1 + 5, 23 + h2 - 12)
                                    n = (su2.ToString.Length * 13) + 5
                                    pg.DrawLine(pen2b, a + h1 + 5, 25 + h2 - 12, a + h1 + n + 7, 25 + h2 - 12)
                                    a1 = a1 + su2.ToString.Length + 1
                                Else
                                    ' Equal or longer numerator: each "√" steps 17 px and sets k
                                    ' to 3 px past its end, n1 to 6 to lengthen the bar and a1 to
                                    ' 2 to nudge the denominator. For "3/4", m is 0 and the bar
                                    ' runs 20 px.
                                    m = (su1.ToString.Length - su2.ToString.Length) * 7
                                    m1 = a + h1 + 5
                                    n1 = 0
                                    k = 0
                                    s2 = 0
                                    a1 = 0
                                    For i1 = 0 To su1.Length - 1
                                        If su1.Substring(i1, 1) = "√" Then
                                            pg.DrawString("√", fnt1, Brushes.Black, m1, h2 - 12)
                                            k = m1 + 15 + 5
                                            m1 = m1 + 15 + 2
                                            n1 = 6
                                            a1 = 2
                                        Else
                                            pg.DrawString(su1.Substring(i1, 1), fnt1, Brushes.Black, m1, h2 - 13)
                                            m1 = m1 + 14
                                        End If
                                    Next
                                    ' Overline over the radicand, ending 5 px past the numerator's
                                    ' last character.
                                    If n1 = 6 Then
                                        s2 = m1 + 5
                                        pg.DrawLine(pen2b, k, h2 - 10, s2, h2 - 10)
                                    End If
                                    pg.DrawString(su2.ToString, fnt1, Brushes.Black, a + h1 + 5 + m + a1, 23 + h2 - 12)
                                    n = (su1.ToString.Length * 13) + 5
                                    pg.DrawLine(pen2b, a + h1 + 5, 25 + h2 - 12, a + h1 + n + 7 + n1, 25 + h2 - 12)
                                End If
                            End If
                        End If
                        ' The unit sits 5 px after the bar's end and is left out when sen is
                        ' False.
                        If sen = True Then
                            pg.DrawString(f, fnt1, Brushes.Black, a + h1 + n + 7 + n1 + 5, wy - 12)
                        End If
                    Else
                        ' Non-fraction labels repeat modori 0's drawing, except that
                        ' lowercase-letter labels shift only 10 px and the unit is drawn only when
                        ' sen is True.
                        If (sh >= "a" And f1 < "{") Then
                            If syurui = 1 Then
                                wx = wx + 20 - 10
                            Else
                                wx = wx - 20 + 10
                            End If
                            pg.DrawString(f1, fntcc, Brushes.Black, wx - s, wy - 18)
                            pg.DrawString(f, fnt1, Brushes.Black, wx - s + (f1.Length * 15) + 2, wy - 12)
                        Else
                            f1 = sh
                            w = wx - s
                            h = 0
                            h1 = 0
                            For i1 = 1 To f1.Length
                                If Strings.Left(f1, 1) = "√" Then
                                    pg.DrawString("√", fnt1, Brushes.Black, w, wy - 12)
                                    w = w + 14 + 5
                                    h = w
                                Else
                                    pg.DrawString(Strings.Left(f1, 1), fnt1, Brushes.Black, w, wy - 12)
                                    w = w + 14
                                End If
                                f1 = f1.Substring(1)
                            Next
                            h1 = w + 7
                            If h <> 0 Then
                                pg.DrawLine(pen2b, h, wy - 12 + 2, h1, wy - 12 + 1)
                            End If
                            If sen = True Then
                                pg.DrawString(f, fnt1, Brushes.Black, w + 5, wy - 12)
                            End If
                        End If
                    End If
                End If
                GSenatai = abk / bai
            Case 3
                ' Same numeric label as modori 1, but drawn at the anchor without the extra 20 px
                ' shift.
                f1 = Math.Round(abk / bai).ToString
                If sen = True Then
                    f = "cm"
                End If
                i = f1 & f
                s = i.Length / 2 * 15
                If write = True Then
                    If (f1 >= "a" And f1 < "{") Then
                        pg.DrawString(f1, fntcc, Brushes.Black, wx - s, wy - 18)
                        pg.DrawString(f, fnt1, Brushes.Black, wx - s + (f1.Length * 15) + 2, wy - 12)
                    Else
                        pg.DrawString(f1, fnt1, Brushes.Black, wx - s, wy - 12)
                        pg.DrawString(f, fnt1, Brushes.Black, wx - s + (f1.Length * 15), wy - 12)
                    End If
                End If
                GSenatai = abk / bai
        End Select
        ' The arc is drawn after the label, through A, three points near A, three near B and then
        ' B.
        If write = True Then
            Dim ptn1 As New Point(ax, ay)
            Dim ptn2 As New Point(x0, y0)
            Dim ptn3 As New Point(x1, y1)
            Dim ptn4 As New Point(x2, y2)
            Dim ptn5 As New Point(w0, w1)
            Dim ptn6 As New Point(w2, w3)
            Dim ptn7 As New Point(w4, w5)
            Dim ptn8 As New Point(bx, by)
            Dim p() As Point = {ptn1, ptn2, ptn3, ptn4, ptn5, ptn6, ptn7, ptn8}
            ' A cardinal spline at tension 0.2 bends only slightly between points, so the arc's
            ' shape comes mainly from the computed points.
            pg.DrawCurve(npen, p, 0.2)
        End If
    End Function
End Class
