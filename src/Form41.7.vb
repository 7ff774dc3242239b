' Draws a dashed, bowed dimension arc between two points on one side of the segment, labels it
' beside the bulge, and returns the segment length divided by a scale factor. The segment's angle
' and pixel length are computed first. They give six spline control points and a label anchor,
' with syurui choosing the side. modori then picks the label: the caller's text (plain, with √
' overlines, or a #numerator/denominator# fraction) or the measured length rounded to an integer.
' "cm" is added when sen is set. write gates all drawing, so passing False only computes the
' return value; the arc is drawn last, after the label.
Imports System.Math
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A and B are the arc's ends in pixels and bai divides the pixel length into drawing units.
    ''' syurui = 1 bows the arc to one side and any other value to the other. modori 0–3 selects the
    ''' label mode.
    ''' </summary>
    Function G4Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer,
                     ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String,
                     ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer
        ' Midpoint of AB, used later to judge whether the label anchor sits too close to the
        ' segment.
        Dim kx As Integer = (ax + bx) / 2, ky As Integer = (ay + by) / 2
        Dim gtm As Integer
        Dim rad As Single, hirosa As Single, sita As Single
        Dim str1 As String, str2 As String, str3 As String
        ' Sets the dash pattern on the form's npen itself, so every later stroke with npen is
        ' dashed as well, not just this arc.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        Dim ax1 As Integer, ay1 As Integer, bx1 As Integer, by1 As Integer
        Dim px1 As Integer, py1 As Integer, px2 As Integer, py2 As Integer
        Dim px3 As Integer, py3 As Integer, px4 As Integer, py4 As Integer
        Dim px5 As Integer, py5 As Integer, px6 As Integer, py6 As Integer
        Dim px7 As Integer, py7 As Integer, px8 As Integer, py8 As Integer
        Dim mx As Integer, my As Integer, ex As Integer, ey As Integer
        Dim seki As Integer, hensa As Double, sa As Integer
        ' Segment direction in degrees. All later angles are in degrees and are converted back to
        ' radians at each Cos/Sin call.
        rad = Atan2(by - ay, bx - ax) * 180 / PI
        seki = CInt(Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))
        ' Control points lie at 1/7, 2/7 and 3/7 of the length, measured inward from each end.
        ax1 = CInt(seki / 7)
        bx1 = CInt(seki * 2 / 7)
        by1 = CInt(seki * 3 / 7)
        ' The angular offset whose tangent is 80/seki, so the bulge keeps a similar pixel height
        ' whatever the segment length. sita uses 110 to put the label anchor farther out than the
        ' arc. Example: A=(0,0), B=(280,0) gives seki=280, hirosa≈15.9°, sita≈21.4°.
        hirosa = Abs(Atan2(80, seki) * 180 / PI)
        sita = Abs(Atan2(110, seki) * 180 / PI)
        ' Points near each end are turned 1.5×, 1.2× and 1.0× hirosa off the segment, so the curve
        ' leaves steeply and flattens toward the middle. From B the base angle is rad+180, and the
        ' sign flips so both halves bow to the same side.
        If syurui = 1 Then
            px1 = CInt(ax + ax1 * Cos((rad + hirosa * 1.5) / 180 * PI))
            py1 = CInt(ay + ax1 * Sin((rad + hirosa * 1.5) / 180 * PI))
            px2 = CInt(ax + bx1 * Cos((rad + hirosa * 1.2) / 180 * PI))
            py2 = CInt(ay + bx1 * Sin((rad + hirosa * 1.2) / 180 * PI))
            px3 = CInt(ax + by1 * Cos((rad + hirosa * 1) / 180 * PI))
            py3 = CInt(ay + by1 * Sin((rad + hirosa * 1) / 180 * PI))
            px4 = CInt(bx + by1 * Cos((180 + rad - hirosa * 1) / 180 * PI))
            py4 = CInt(by + by1 * Sin((180 + rad - hirosa * 1) / 180 * PI))
            px5 = CInt(bx + bx1 * Cos((180 + rad - hirosa * 1.2) / 180 * PI))
            py5 = CInt(by + bx1 * Sin((180 + rad - hirosa * 1.2) / 180 * PI))
            px6 = CInt(bx + ax1 * Cos((180 + rad - hirosa * 1.5) / 180 * PI))
            py6 = CInt(by + ax1 * Sin((180 + rad - hirosa * 1.5) / 180 * PI))
            px7 = CInt(ax + by1 * Cos((rad + sita * 1) / 180 * PI))
            py7 = CInt(ay + by1 * Sin((rad + sita * 1) / 180 * PI))
            px8 = CInt(bx + by1 * Cos((180 + rad - sita * 1) / 180 * PI))
            py8 = CInt(by + by1 * Sin((180 + rad - sita * 1) / 180 * PI))
        Else
            px1 = CInt(ax + ax1 * Cos((rad - hirosa * 1.5) / 180 * PI))
            py1 = CInt(ay + ax1 * Sin((rad - hirosa * 1.5) / 180 * PI))
            px2 = CInt(ax + bx1 * Cos((rad - hirosa * 1.2) / 180 * PI))
            py2 = CInt(ay + bx1 * Sin((rad - hirosa * 1.2) / 180 * PI))
            px3 = CInt(ax + by1 * Cos((rad - hirosa * 1) / 180 * PI))
            py3 = CInt(ay + by1 * Sin((rad - hirosa * 1) / 180 * PI))
            px4 = CInt(bx + by1 * Cos((180 + rad + hirosa * 1) / 180 * PI))
            py4 = CInt(by + by1 * Sin((180 + rad + hirosa * 1) / 180 * PI))
            px5 = CInt(bx + bx1 * Cos((180 + rad + hirosa * 1.2) / 180 * PI))
            py5 = CInt(by + bx1 * Sin((180 + rad + hirosa * 1.2) / 180 * PI))
            px6 = CInt(bx + ax1 * Cos((180 + rad + hirosa * 1.5) / 180 * PI))
            py6 = CInt(by + ax1 * Sin((180 + rad + hirosa * 1.5) / 180 * PI))
            px7 = CInt(ax + by1 * Cos((rad - sita * 1) / 180 * PI))
            py7 = CInt(ay + by1 * Sin((rad - sita * 1) / 180 * PI))
            px8 = CInt(bx + by1 * Cos((180 + rad + sita * 1) / 180 * PI))
            py8 = CInt(by + by1 * Sin((180 + rad + sita * 1) / 180 * PI))
        End If
        ' The label anchor is the midpoint of the two sita points. In the 280-px example these are
        ' ≈(112,44) and (168,44), so the anchor is (140,44).
        mx = CInt((px7 + px8) / 2)
        my = CInt((py7 + py8) / 2)
        hensa = (mx - kx) ^ 2 + (my - ky) ^ 2
        ' If the anchor lies within about 31.6 px of the segment midpoint (squared distance under
        ' 1000), only its x offset is stretched 1.8×. In the example the squared distance is 1936,
        ' so nothing changes.
        If hensa < 1000 Then mx = CInt((mx - kx) * 1.8 + kx)
        ' Shifts the anchor 10 px horizontally toward the bow side. In the example the anchor
        ' becomes (130,44).
        If syurui = 1 Then
            mx = mx - 10
        Else
            mx = mx + 10
        End If
        str3 = ""
        Select Case modori
            Case 0
                str1 = sh
                If sen Then str3 = "cm"
                str2 = str1 + str3
                ' Label width is estimated at 15 px per character, and sa is half of it so the
                ' text centres on mx. For example, "14cm" gives sa=30.
                sa = CInt(str2.Length / 2 * 15)
                If write Then
                    ' A label sorting from "a" up to but not including "{" (lowercase-initial
                    ' under binary comparison) is drawn in fntcc, 6 px higher, and pushed 20 px
                    ' further out. Anything else goes through the character loop below.
                    If sh >= "a" And str1 < "{" Then
                        If syurui = 1 Then
                            mx = mx + 20
                        Else
                            mx = mx - 20
                        End If
                        g4.DrawString(str1, fntcc, Brushes.Black, mx - sa, my - 18)
                        g4.DrawString(str3, fnt1, Brushes.Black, mx - sa + str1.Length * 15 + 2, my - 12)
                    Else
                        str1 = sh
                        Dim ax2 As Integer = mx - sa, sx As Integer = 0, ex1 As Integer = 0
                        ' Draws one character per pass at a 14-px pitch, consuming str1 from the
                        ' left. After a "√" the pen skips 5 px more and sx remembers where the
                        ' radicand begins.
                        For i = 1 To str1.Length
                            If Microsoft.VisualBasic.Left(str1, 1) = "√" Then
                                g4.DrawString("√", fnt1, Brushes.Black, ax2, my - 12)
                                ax2 = ax2 + 14 + 5
                                sx = ax2
                            Else
                                g4.DrawString(Microsoft.VisualBasic.Left(str1, 1), fnt1, Brushes.Black, ax2, my - 12)
                                ax2 = ax2 + 14
                            End If
                            str1 = str1.Substring(1)
                        Next
                        ex1 = ax2 + 7
                        ' sx is nonzero only if a "√" occurred. Its overline then runs from the
                        ' radicand start to 7 px past the last character.
                        If sx Then g4.DrawLine(pen2b, sx, my - 12 + 2, ex1, my - 12 + 1)
                        g4.DrawString(str3, fnt1, Brushes.Black, ax2 + 5, my - 12)
                    End If
                End If
                ' The return value is the pixel length over bai, converted implicitly to Integer.
                ' It is computed the same way in every mode. If modori is outside 0–3, the
                ' function returns 0.
                gtm = (seki / bai) * 1
            Case 1
                ' Math.Round uses banker's rounding, so an exact .5 goes to the even integer. For
                ' example, seki=280 and bai=20 label as "14".
                str1 = Math.Round(seki / bai).ToString
                If sen Then str3 = "cm"
                str2 = str1 + str3
                sa = CInt(str2.Length / 2 * 15)
                If write Then
                    ' The numeric label always moves 20 px outward. Mode 3 below draws the same
                    ' label without this shift.
                    If syurui = 1 Then
                        mx = mx + 20
                    Else
                        mx = mx - 20
                    End If
                    If (str1 >= "a" And str1 < "{") Then
                        g4.DrawString(str1, fntcc, Brushes.Black, mx - sa, my - 18)
                        g4.DrawString(str3, fnt1, Brushes.Black, mx - sa + str1.Length * 15 + 2, my - 12)
                    Else
                        g4.DrawString(str1, fnt1, Brushes.Black, mx - sa, my - 12)
                        g4.DrawString(str3, fnt1, Brushes.Black, mx - sa + str1.Length * 15, my - 12)
                    End If
                End If
                gtm = (seki / bai) * 1
            Case 2
                str1 = sh
                If sen Then str3 = "cm"
                str2 = str1 + str3
                sa = CInt(str2.Length / 2 * 15)
                Dim 分子ax As Integer
                Dim 分数幅 As Integer, 分子y As Integer
                Dim i As Integer, tate As Integer
                Dim sx As Integer, ex1 As Integer
                Dim 分子 As String, 分数 As String, syuu As Integer
                Dim shifta As Integer, 分数長さ As Integer, 分数y As Integer
                Dim ii As Integer, 長さ As Integer, 終x As Integer, 開x As Integer
                If write Then
                    ' A label starting with "#" is parsed as #numerator/denominator#. The parse
                    ' needs both a "/" and a closing "#" after it.
                    If Microsoft.VisualBasic.Left(str1, 1) = "#" Then
                        str1 = sh
                        分子ax = mx - sa
                        分子y = my - 20 + 11
                        ' The leading "#" is dropped and padding is appended before each IndexOf.
                        ' With "#1/12#", 分子 becomes "1" and 分数 becomes "12".
                        str1 = str1.Remove(0, 1) + " "
                        tate = str1.IndexOf("/")
                        分子 = Microsoft.VisualBasic.Left(str1, tate)
                        str1 = str1.Remove(0, tate + 1) + "   　  "
                        tate = str1.IndexOf("#")
                        分数 = Microsoft.VisualBasic.Left(str1, tate)
                        str1 = str1.Remove(0, tate) + "    　 "
                        ' A zero numerator is drawn as a lone "0", and a denominator of "1" is
                        ' drawn as the bare numerator, so neither gets a fraction bar.
                        If 分子 = "0" Then
                            g4.DrawString("0", fnt1, Brushes.Black, 分子ax + 分数幅, 分子y)
                            分数幅 = 分数幅 + 15
                            syuu = syuu + 1
                        Else
                            If 分数 = "1" Then
                                g4.DrawString(分子, fnt1, Brushes.Black, 分子ax + 分数幅, 分子y)
                                分数幅 = 分数幅 + 分子.Length * 15
                                syuu = syuu + 分子.ToString.Length
                            Else
                                If 分子.ToString.Length < 分数.ToString.Length Then
                                    ' Centres the shorter numerator over the denominator at 7 px
                                    ' per missing character. For "1/12": shifta=7, the numerator
                                    ' sits 13 px above 分子y, the denominator 11 px below, and the
                                    ' bar is 2×13+5=31 px long.
                                    shifta = (分数.ToString.Length - 分子.ToString.Length) * 7
                                    g4.DrawString(分子.ToString, fnt1, Brushes.Black, 分子ax + 分数幅 + 5 + shifta, 分子y - 13)
                                    g4.DrawString(分数.ToString, fnt1, Brushes.Black, 分子ax + 分数幅 + 5, 23 + 分子y - 12)
                                    分数長さ = 分数.ToString.Length * 13 + 5
                                    g4.DrawLine(pen2b, 分子ax + 分数幅 + 5, 25 + 分子y - 12, 分子ax + 分数幅 + 分数長さ + 7, 25 + 分子y - 12)
                                    syuu = syuu + 分数.ToString.Length + 1
                                Else
                                    'ルート用
                                    shifta = (分子.ToString.Length - 分数.ToString.Length) * 7
                                    開x = 分子ax + 分数幅 + 5
                                    長さ = 0
                                    終x = 0
                                    sx = 0
                                    ex1 = 0
                                    ' When the numerator is at least as long as the denominator,
                                    ' it is drawn character by character so a "√" can be handled.
                                    ' 長さ=6 lengthens the fraction bar and ex1=2 nudges the
                                    ' denominator right.
                                    For i = 0 To 分子.Length - 1
                                        If 分子.Substring(i, 1) = "√" Then
                                            g4.DrawString("√", fnt1, Brushes.Black, 開x, 分子y - 12)
                                            終x = 開x + 15 + 5
                                            開x = 開x + 15 + 2
                                            長さ = 6
                                            ex1 = 2
                                        Else
                                            g4.DrawString(分子.Substring(i, 1), fnt1, Brushes.Black, 開x, 分子y - 13)
                                            開x = 開x + 14
                                        End If
                                    Next
                                    ' The overline starts 20 px after the √ glyph and ends 5 px
                                    ' past the last numerator character.
                                    If 長さ = 6 Then
                                        sx = 開x + 5
                                        g4.DrawLine(pen2b, 終x, 分子y - 10, sx, 分子y - 10)
                                    End If
                                    g4.DrawString(分数.ToString, fnt1, Brushes.Black, 分子ax + 分数幅 + 5 + shifta + ex1, 23 + 分子y - 12)
                                    分数長さ = 分子.ToString.Length * 13 + 5
                                    ' Here the bar length follows the numerator, at 13 px per
                                    ' character plus 5, extended by 長さ when a root is present.
                                    g4.DrawLine(pen2b, 分子ax + 分数幅 + 5, 25 + 分子y - 12, 分子ax + 分数幅 + 分数長さ + 7 + 長さ, 25 + 分子y - 12)
                                End If
                            End If
                        End If
                        If sen Then
                            ' "cm" is placed 5 px past the right end of the fraction bar.
                            g4.DrawString(str3, fnt1, Brushes.Black, 分子ax + 分数幅 + 分数長さ + 7 + 長さ + 5, my - 12)
                        End If
                    Else
                        ' Same as mode 0, but lowercase labels move only 10 px outward and "cm" is
                        ' drawn only when sen is set.
                        If (str1 >= "a" And str1 < "{") Then
                            If syurui = 1 Then
                                mx = mx + 20 - 10
                            Else
                                mx = mx - 20 + 10
                            End If
                            g4.DrawString(str1, fntcc, Brushes.Black, mx - sa, my - 18)
                            g4.DrawString(str3, fnt1, Brushes.Black, mx - sa + str1.Length * 15 + 2, my - 12)
                        Else
                            str1 = sh
                            Dim ax2 As Integer = mx - sa : sx = 0 : ex1 = 0
                            For ii = 1 To str1.Length
                                If Microsoft.VisualBasic.Left(str1, 1) = "√" Then
                                    g4.DrawString("√", fnt1, Brushes.Black, ax2, my - 12)
                                    ax2 = ax2 + 14 + 5
                                    sx = ax2
                                Else
                                    g4.DrawString(Microsoft.VisualBasic.Left(str1, 1), fnt1, Brushes.Black, ax2, my - 12)
                                    ax2 = ax2 + 14
                                End If
                                str1 = str1.Substring(1)
                            Next
                            ex1 = ax2 + 7
                            If sx Then g4.DrawLine(pen2b, sx, my - 12 + 2, ex1, my - 12 + 1)
                            If sen Then g4.DrawString(str3, fnt1, Brushes.Black, ax2 + 5, my - 12)
                        End If
                    End If
                End If
                gtm = (seki / bai) * 1
            Case 3
                str1 = Math.Round(seki / bai).ToString
                If sen Then str3 = "cm"
                str2 = str1 + str3
                sa = CInt(str2.Length / 2 * 15)
                ' Mode 3 has no outward shift, so the numeric label sits at the adjusted anchor.
                If write Then
                    If (str1 >= "a" And str1 < "{") Then
                        g4.DrawString(str1, fntcc, Brushes.Black, mx - sa, my - 18)
                        g4.DrawString(str3, fnt1, Brushes.Black, mx - sa + str1.Length * 15 + 2, my - 12)
                    Else
                        g4.DrawString(str1, fnt1, Brushes.Black, mx - sa, my - 12)
                        g4.DrawString(str3, fnt1, Brushes.Black, mx - sa + str1.Length * 15, my - 12)
                    End If
                End If
                gtm = (seki / bai) * 1
        End Select
        If write Then
            Dim p1 As New Point(ax, ay)
            Dim p2 As New Point(px1, py1)
            Dim p3 As New Point(px2, py2)
            Dim p4 As New Point(px3, py3)
            Dim p5 As New Point(px4, py4)
            Dim p6 As New Point(px5, py5)
            Dim p7 As New Point(px6, py6)
            Dim p8 As New Point(bx, by)
            Dim apts() As Point = {p1, p2, p3, p4, p5, p6, p7, p8}
            ' The spline passes through A, the six control points and B. Tension 0.2, below the
            ' usual 0.5, keeps it close to straight segments between those points.
            g4.DrawCurve(npen, apts, 0.2)
        End If
        ' gtm is filled in whether or not write is set, so callers can use write = False just to
        ' measure.
        Return gtm
    End Function
End Class
