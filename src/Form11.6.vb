' Draws a dashed curve that bows to one side of the segment from (ax, ay) to (bx, by), labels it
' beside the bulge, and returns the segment length divided by bai. syurui picks the side and
' modori picks the label style: the caller's text sh, a fraction, or the rounded scaled length.
' The curve points and the label anchor come from the same direction, length and offset angles, so
' the text sits just outside the arc. Nothing is drawn unless write is True, so passing False only
' computes the result. The dash pattern is set on npen and stays on it after the call.
Imports System.Drawing.Drawing2D

Partial Public Class Form11
    Inherits Form

    Public Function G4Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        ' Midpoint of the segment; assigning to Integer rounds each half to the nearest integer,
        ' ties to even.
        Dim sx As Integer = (ax + bx) / 2
        Dim sy As Integer = (ay + by) / 2
        ' Set here rather than by the caller, so npen keeps these 4-unit dashes and gaps for any
        ' later drawing.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        ' Direction from A to B in degrees, in screen coordinates where y grows downward.
        Dim kurve As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim llen As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        ' Control points sit 1/7, 2/7 and 3/7 of the length from each end, so the points taken
        ' from A and from B meet near the middle.
        Dim ise As Integer = llen / 7
        Dim isoe As Integer = llen * 2 / 7
        Dim sanke As Integer = llen * 3 / 7
        ' Offset angle that shrinks as the segment grows: llen 700 gives about 6.5 degrees.
        ' kansyab uses 110 instead of 80 to reach farther out, about 8.9 degrees for the same
        ' length.
        Dim kansya As Single = Math.Abs(Math.Atan2(80, llen) * 180 / Math.PI)
        Dim kansyab As Single = Math.Abs(Math.Atan2(110, llen) * 180 / Math.PI)
        Dim x0, y0, x1, y1, x2, y2, x3, y3, x4, y4, x5, y5, x6, y6, x7, y7, cx, cy As Integer
        ' Branch 1 turns A's rays by +angle and B's reversed rays by -angle; the else branch flips
        ' both signs, giving the mirror side. Multipliers 1.5, 1.2 and 1 make the perpendicular
        ' offsets grow toward the middle: for llen 700 they are about 17, 27 and 34 pixels.
        If syurui = 1 Then
            x1 = ax + ise * Math.Cos((kurve + kansya * 1.5) / 180 * Math.PI)
            y1 = ay + ise * Math.Sin((kurve + kansya * 1.5) / 180 * Math.PI)
            x2 = ax + isoe * Math.Cos((kurve + kansya * 1.2) / 180 * Math.PI)
            y2 = ay + isoe * Math.Sin((kurve + kansya * 1.2) / 180 * Math.PI)
            x3 = ax + sanke * Math.Cos((kurve + kansya * 1) / 180 * Math.PI)
            y3 = ay + sanke * Math.Sin((kurve + kansya * 1) / 180 * Math.PI)
            x4 = bx + sanke * Math.Cos((180 + kurve - kansya * 1) / 180 * Math.PI)
            y4 = by + sanke * Math.Sin((180 + kurve - kansya * 1) / 180 * Math.PI)
            x5 = bx + isoe * Math.Cos((180 + kurve - kansya * 1.2) / 180 * Math.PI)
            y5 = by + isoe * Math.Sin((180 + kurve - kansya * 1.2) / 180 * Math.PI)
            x6 = bx + ise * Math.Cos((180 + kurve - kansya * 1.5) / 180 * Math.PI)
            y6 = by + ise * Math.Sin((180 + kurve - kansya * 1.5) / 180 * Math.PI)
            ' x7/y7 and x0/y0 are not on the curve; they use the wider kansyab, so their midpoint
            ' lies beyond the arc and anchors the label, about 47 pixels off the line for llen 700
            ' against the curve's 34.
            x7 = ax + sanke * Math.Cos((kurve + kansyab * 1) / 180 * Math.PI)
            y7 = ay + sanke * Math.Sin((kurve + kansyab * 1) / 180 * Math.PI)
            x0 = bx + sanke * Math.Cos((180 + kurve - kansyab * 1) / 180 * Math.PI)
            y0 = by + sanke * Math.Sin((180 + kurve - kansyab * 1) / 180 * Math.PI)
        Else
            x1 = ax + ise * Math.Cos((kurve - kansya * 1.5) / 180 * Math.PI)
            y1 = ay + ise * Math.Sin((kurve - kansya * 1.5) / 180 * Math.PI)
            x2 = ax + isoe * Math.Cos((kurve - kansya * 1.2) / 180 * Math.PI)
            y2 = ay + isoe * Math.Sin((kurve - kansya * 1.2) / 180 * Math.PI)
            x3 = ax + sanke * Math.Cos((kurve - kansya * 1) / 180 * Math.PI)
            y3 = ay + sanke * Math.Sin((kurve - kansya * 1) / 180 * Math.PI)
            x4 = bx + sanke * Math.Cos((180 + kurve + kansya * 1) / 180 * Math.PI)
            y4 = by + sanke * Math.Sin((180 + kurve + kansya * 1) / 180 * Math.PI)
            x5 = bx + isoe * Math.Cos((180 + kurve + kansya * 1.2) / 180 * Math.PI)
            y5 = by + isoe * Math.Sin((180 + kurve + kansya * 1.2) / 180 * Math.PI)
            x6 = bx + ise * Math.Cos((180 + kurve + kansya * 1.5) / 180 * Math.PI)
            y6 = by + ise * Math.Sin((180 + kurve + kansya * 1.5) / 180 * Math.PI)
            x7 = ax + sanke * Math.Cos((kurve - kansyab * 1) / 180 * Math.PI)
            y7 = ay + sanke * Math.Sin((kurve - kansyab * 1) / 180 * Math.PI)
            x0 = bx + sanke * Math.Cos((180 + kurve + kansyab * 1) / 180 * Math.PI)
            y0 = by + sanke * Math.Sin((180 + kurve + kansyab * 1) / 180 * Math.PI)
        End If
        cx = (x7 + x0) / 2
        cy = (y7 + y0) / 2
        ' If the anchor is within about 31.6 pixels of the midpoint (squared distance under 1000),
        ' only its x offset is stretched by 1.8; y is left unchanged.
        If (cx - sx) ^ 2 + (cy - sy) ^ 2 < 1000 Then
            cx = (cx - sx) * 1.8 + sx
        End If
        ' A fixed 10-pixel horizontal nudge whose direction follows syurui, whatever the segment's
        ' orientation.
        If syurui = 1 Then
            cx -= 10
        Else
            cx += 10
        End If
        '数値
        Dim sa As String = ""
        ' Modes 0 and 2 label with sh, while 1 and 3 label with the rounded scaled length. Any
        ' other modori draws no label and returns the default 0, though the curve is still drawn.
        If modori = 0 Then
            Dim ha As String = sh
            If sen Then sa = "cm"
            Dim a As String = ha + sa
            ' Estimated half width of label plus unit at 15 pixels per character, used to centre
            ' on cx: "12cm" has 4 characters and gives 30.
            Dim center As Integer = a.Length / 2 * 15
            If write Then
                ' Under binary comparison, this range runs up to the character after "z" and picks
                ' labels starting with a lowercase letter. Such labels are drawn in fntcc, 6
                ' pixels higher and 20 more pixels sideways, with the unit after them.
                If sh >= "a" And ha < "{" Then
                    If syurui = 1 Then
                        cx += 20
                    Else
                        cx -= 20
                    End If
                    g4.DrawString(ha, fntcc, Brushes.Black, cx - center, cy - 18)
                    g4.DrawString(sa, fnt1, Brushes.Black, cx - center + ha.Length * 15 + 2, cy - 12)
                Else
                    ha = sh
                    Dim x As Integer = cx - center
                    Dim root As Integer = 0
                    Dim rootend As Integer = 0

                    ' The loop bound is read once, so cutting one character off ha each pass still
                    ' walks the whole string; each character advances 14 pixels and a "√" advances
                    ' 19.
                    For i = 1 To ha.Length
                        If Microsoft.VisualBasic.Left(ha, 1) = "√" Then
                            g4.DrawString("√", fnt1, Brushes.Black, x, cy - 12)
                            x += 14 + 5
                            ' root keeps the x just after the last "√", and the bar below runs
                            ' from there to 7 pixels past the end of the text.
                            root = x
                        Else
                            g4.DrawString(Microsoft.VisualBasic.Left(ha, 1), fnt1, Brushes.Black, x, cy - 12)
                            x += 14
                        End If
                        ha = ha.Substring(1)
                    Next
                    rootend = x + 7
                    If root <> 0 Then
                        g4.DrawLine(pen2b, root, cy - 12 + 2, rootend, cy - 12 + 1)
                    End If
                    g4.DrawString(sa, fnt1, Brushes.Black, x + 5, cy - 12)
                End If
            End If
            G4Senatai = llen / bai '使わない
        ElseIf modori = 1 Then
            ' For llen 350 and bai 100 the label is "4", because Math.Round takes ties to even:
            ' 3.5 becomes 4 and 2.5 becomes 2.
            Dim ha As String = Math.Round(llen / bai).ToString
            If sen Then sa = "cm"
            Dim a As String = ha + sa
            Dim center As Integer = a.Length / 2 * 15
            If write Then
                ' Unlike mode 3, this mode moves the label 20 more pixels sideways.
                If syurui = 1 Then
                    cx += 20
                Else
                    cx -= 20
                End If
                If ha >= "a" And ha < "{" Then
                    g4.DrawString(ha, fntcc, Brushes.Black, cx - center, cy - 18)
                    g4.DrawString(sa, fnt1, Brushes.Black, cx - center + ha.Length * 15 + 2, cy - 12)
                Else
                    g4.DrawString(ha, fnt1, Brushes.Black, cx - center, cy - 12)
                    g4.DrawString(sa, fnt1, Brushes.Black, cx - center + ha.Length * 15, cy - 12)
                End If
            End If
            ' Assigning the Double quotient to the Integer result also rounds ties to even, so the
            ' return value matches the drawn number.
            G4Senatai = llen / bai
        ElseIf modori = 2 Then
            Dim ha As String = sh
            If sen Then sa = "cm"
            Dim a As String = ha + sa
            Dim center As Integer = a.Length / 2 * 15
            If write Then
                ' A leading "#" marks a fraction written as #numerator/denominator#. The text
                ' needs "/" and a later "#", since IndexOf otherwise returns -1 and Left rejects a
                ' negative length.
                If Microsoft.VisualBasic.Left(ha, 1) = "#" Then
                    ha = sh
                    Dim x As Integer = cx - center
                    ' y is 9 pixels above cy: numerators sit 13 above y, denominators 11 below it
                    ' and the fraction bar 13 below it.
                    Dim y As Integer = cy - 20 + 11
                    Dim indexcount As Integer = 0
                    Dim xoffset As Integer = 0
                    Dim l As Integer
                    Dim rootyes As Integer
                    ' The appended spaces only pad ha, and whatever follows the second "#" is
                    ' never drawn.
                    ha = ha.Remove(0, 1) + " "
                    Dim stringindex As Integer = ha.IndexOf("/")
                    Dim saa As String = Microsoft.VisualBasic.Left(ha, stringindex)
                    Dim sb As String
                    ha = ha.Remove(0, stringindex + 1) + "   　  "
                    stringindex = ha.IndexOf("#")
                    sb = Microsoft.VisualBasic.Left(ha, stringindex)
                    ha = ha.Remove(0, stringindex) + "    　 "

                    ' A numerator "0", or any numerator over "1", is drawn alone. l and rootyes
                    ' then stay 0, so the unit lands 12 pixels past xoffset.
                    If saa = "0" Then
                        g4.DrawString("0", fnt1, Brushes.Black, x + xoffset, y)
                        xoffset += 15
                        indexcount += 1
                    ElseIf sb = "1" Then
                        g4.DrawString(saa, fnt1, Brushes.Black, x + xoffset, y)
                        xoffset += saa.Length * 15
                        indexcount += saa.ToString.Length
                    Else
                        ' A shorter numerator is centred by shifting it 7 pixels per missing
                        ' character, and the bar width follows the denominator's length.
                        If saa.ToString.Length < sb.ToString.Length Then
                            Dim offset As Integer = (sb.ToString.Length - saa.ToString.Length) * 7
                            g4.DrawString(saa.ToString, fnt1, Brushes.Black, x + xoffset + 5 + offset, y - 13)
                            g4.DrawString(sb.ToString, fnt1, Brushes.Black, x + xoffset + 5, 23 + y - 12)
                            l = sb.ToString.Length * 13 + 5
                            g4.DrawLine(pen2b, x + xoffset + 5, 25 + y - 12, x + xoffset + l + 7, 25 + y - 12)
                            indexcount += sb.ToString.Length + 1
                        Else
                            Dim offset As Integer = (saa.ToString.Length - sb.ToString.Length) * 7
                            Dim saaX As Integer = x + xoffset + 5
                            rootyes = 0
                            Dim rootstartX As Integer = 0
                            Dim rootendX As Integer = 0
                            Dim rootleft As Integer = 0
                            For i = 0 To saa.Length - 1
                                ' A "√" in the numerator gets an overbar from 5 pixels past the
                                ' glyph to 5 past the last character. rootyes widens the fraction
                                ' bar and moves the unit by 6, while rootleft moves the
                                ' denominator 2 right.
                                If saa.Substring(i, 1) = "√" Then
                                    g4.DrawString("√", fnt1, Brushes.Black, saaX, y - 12)
                                    rootstartX = saaX + 15 + 5
                                    saaX = saaX + 15 + 2
                                    rootyes = 6
                                    rootleft = 2
                                Else
                                    g4.DrawString(saa.Substring(i, 1), fnt1, Brushes.Black, saaX, y - 13)
                                    saaX += 14
                                End If
                            Next
                            If rootyes = 6 Then
                                rootendX = saaX + 5
                                g4.DrawLine(pen2b, rootstartX, y - 10, rootendX, y - 10)
                            End If
                            g4.DrawString(sb.ToString, fnt1, Brushes.Black, x + xoffset + 5 + offset + rootleft, 23 + y - 12)
                            l = saa.ToString.Length * 13 + 5
                            g4.DrawLine(pen2b, x + xoffset + 5, 25 + y - 12, x + xoffset + l + 7 + rootyes, 25 + y - 12)
                        End If
                    End If

                    ' The unit's x is the fraction bar's right end plus 5, so it follows whichever
                    ' branch set l and rootyes.
                    If sen Then g4.DrawString(sa, fnt1, Brushes.Black, x + xoffset + l + 7 + rootyes + 5, cy - 12)

                ElseIf sh >= "a" And ha < "{" Then
                    If syurui = 1 Then
                        cx = cx + 20 - 10
                    Else
                        cx = cx - 20 + 10
                    End If
                    g4.DrawString(ha, fntcc, Brushes.Black, cx - center, cy - 18)
                    g4.DrawString(sa, fnt1, Brushes.Black, cx - center + ha.Length * 15 + 2, cy - 12)
                Else
                    ' Plain text with optional "√", drawn as in mode 0; guarding the unit with sen
                    ' changes nothing, since sa is empty when sen is False.
                    ha = sh
                    Dim x As Integer = cx - center
                    Dim root As Integer = 0
                    Dim rootend As Integer = 0

                    For i = 1 To ha.Length
                        If Microsoft.VisualBasic.Left(ha, 1) = "√" Then
                            g4.DrawString("√", fnt1, Brushes.Black, x, cy - 12)
                            x += 14 + 5
                            root = x
                        Else
                            g4.DrawString(Microsoft.VisualBasic.Left(ha, 1), fnt1, Brushes.Black, x, cy - 12)
                            x += 14
                        End If
                        ha = ha.Substring(1)
                    Next
                    rootend = x + 7
                    If root <> 0 Then
                        g4.DrawLine(pen2b, root, cy - 12 + 2, rootend, cy - 12 + 1)
                    End If
                    If sen Then g4.DrawString(sa, fnt1, Brushes.Black, x + 5, cy - 12)
                End If
            End If
            G4Senatai = llen / bai
        ElseIf modori = 3 Then
            ' Same as mode 1, except the label does not get the extra 20-pixel shift.
            Dim ha As String = Math.Round(llen / bai).ToString
            If sen Then sa = "cm"
            Dim a As String = ha + sa
            Dim center As Integer = a.Length / 2 * 15

            If write Then
                If ha >= "a" And ha < "{" Then
                    g4.DrawString(ha, fntcc, Brushes.Black, cx - center, cy - 18)
                    g4.DrawString(sa, fnt1, Brushes.Black, cx - center + ha.Length * 15 + 2, cy - 12)
                Else
                    g4.DrawString(ha, fnt1, Brushes.Black, cx - center, cy - 12)
                    g4.DrawString(sa, fnt1, Brushes.Black, cx - center + ha.Length * 15, cy - 12)
                End If
            End If
            G4Senatai = llen / bai
        End If
        ' The curve passes through both ends and the six offset points, leaving out the anchor
        ' points x7/x0. Tension 0.2 keeps the spline close to straight segments between the
        ' points.
        If write Then
            Dim p0 As New Point(ax, ay)
            Dim p1 As New Point(x1, y1)
            Dim p2 As New Point(x2, y2)
            Dim p3 As New Point(x3, y3)
            Dim p4 As New Point(x4, y4)
            Dim p5 As New Point(x5, y5)
            Dim p6 As New Point(x6, y6)
            Dim p7 As New Point(bx, by)
            Dim pa() As Point = {p0, p1, p2, p3, p4, p5, p6, p7}
            g4.DrawCurve(npen, pa, 0.2)
        End If
    End Function
End Class
