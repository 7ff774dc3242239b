' Draws a dashed curved dimension arc between two points on the shared g4 Graphics, puts a length
' label beside it, and returns the length divided by a scale. G4Senatai builds the arc's control
' points from the segment's angle and length, then picks a label anchor beyond the arc on the side
' chosen by syurui. modori selects the label text: modes 0 and 2 use the caller's text sh, and
' modes 1 and 3 use the rounded scaled length. Drawing happens only when write is True, but the
' return value is computed either way. Each call sets npen's dash pattern before anything is
' drawn.
Partial Public Class Form21
    Inherits Form

#Disable Warning IDE1006 ' 命名スタイル
#Enable Warning IDE1006 ' 命名スタイル

    ''' <summary>
    ''' Returns sgx1 / bai converted to Integer for modori 0 to 3. Any other modori assigns nothing,
    ''' so the function returns 0. syurui 1 selects one side of the segment, and any other value
    ''' selects the mirrored side.
    ''' </summary>
    Function G4Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim sx, sy As Integer
        Dim c, d, e As Single
        Dim st, str1, str2 As String
        Dim x7, x5, x3, y7, y5, y3, gx1, gy1, gx2, gy2, sgx1, sgx2, sgx3, sgy1 As Integer
        Dim x8, x6, x4, y8, y6, y4, kx, ky As Integer
        Dim len5 As Integer
        Dim sx1 As Integer

        ' The segment midpoint is used later to test how far the label anchor is from it. The
        ' division is floating point, and assigning it to Integer rounds to nearest even.
        sx = (ax + bx) / 2
        sy = (ay + by) / 2
        npen.DashPattern = New Single() {4.0F, 4.0F, 4.0F, 4.0F}
        ' c is the segment's direction in degrees. Every point below adds an angular offset to c
        ' and converts the sum back to radians.
        c = CSng(Math.Atan2(by - ay, bx - ax) * 180 / Math.PI)
        ' sgx1 is the segment length rounded to Integer. sgx2, sgx3 and sgy1 are 1/7, 2/7 and 3/7
        ' of it, the distances of the control points from each end.
        sgx1 = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        sgx2 = sgx1 / 7
        sgx3 = sgx1 * 2 / 7
        sgy1 = sgx1 * 3 / 7
        ' d is the angle that 80 px subtends at distance sgx1, so shorter segments get a wider
        ' angle and the bulge stays about the same height. e uses 110 px and so places the label
        ' anchor further out. Example: sgx1 = 140 gives d ≈ 29.7° and e ≈ 38.2°.
        d = Math.Abs(Math.Atan2(80, sgx1) * 180 / Math.PI)
        e = Math.Abs(Math.Atan2(110, sgx1) * 180 / Math.PI)
        ' Points off A turn by +d from c and points off B turn by -d from the reverse direction,
        ' which puts both sets on the same side. The else branch mirrors this. The factors 1.5,
        ' 1.2 and 1 make the curve rise steeply near the ends and flatten toward the middle. Trace
        ' for A = (0,0), B = (140,0), syurui 1: (x7,y7) = (14,14), (x3,y3) = (52,30), (x4,y4) =
        ' (88,30).
        If syurui = 1 Then
            x7 = ax + sgx2 * Math.Cos((c + d * 1.5) / 180 * Math.PI)
            y7 = ay + sgx2 * Math.Sin((c + d * 1.5) / 180 * Math.PI)
            x5 = ax + sgx3 * Math.Cos((c + d * 1.2) / 180 * Math.PI)
            y5 = ay + sgx3 * Math.Sin((c + d * 1.2) / 180 * Math.PI)
            x3 = ax + sgy1 * Math.Cos((c + d * 1) / 180 * Math.PI)
            y3 = ay + sgy1 * Math.Sin((c + d * 1) / 180 * Math.PI)
            x4 = bx + sgy1 * Math.Cos((180 + c - d * 1) / 180 * Math.PI)
            y4 = by + sgy1 * Math.Sin((180 + c - d * 1) / 180 * Math.PI)
            x6 = bx + sgx3 * Math.Cos((180 + c - d * 1.2) / 180 * Math.PI)
            y6 = by + sgx3 * Math.Sin((180 + c - d * 1.2) / 180 * Math.PI)
            x8 = bx + sgx2 * Math.Cos((180 + c - d * 1.5) / 180 * Math.PI)
            y8 = by + sgx2 * Math.Sin((180 + c - d * 1.5) / 180 * Math.PI)
            ' The label anchor points sit at the same 3/7 distance as x3 and x4 but at the steeper
            ' angle e. In the trace, g1 = (47,37) and g2 = (93,37).
            gx1 = ax + sgy1 * Math.Cos((c + e * 1) / 180 * Math.PI)
            gy1 = ay + sgy1 * Math.Sin((c + e * 1) / 180 * Math.PI)
            gx2 = bx + sgy1 * Math.Cos((180 + c - e * 1) / 180 * Math.PI)
            gy2 = by + sgy1 * Math.Sin((180 + c - e * 1) / 180 * Math.PI)
        Else
            x7 = ax + sgx2 * Math.Cos((c - d * 1.5) / 180 * Math.PI)
            y7 = ay + sgx2 * Math.Sin((c - d * 1.5) / 180 * Math.PI)
            x5 = ax + sgx3 * Math.Cos((c - d * 1.2) / 180 * Math.PI)
            y5 = ay + sgx3 * Math.Sin((c - d * 1.2) / 180 * Math.PI)
            x3 = ax + sgy1 * Math.Cos((c - d * 1) / 180 * Math.PI)
            y3 = ay + sgy1 * Math.Sin((c - d * 1) / 180 * Math.PI)
            x4 = bx + sgy1 * Math.Cos((180 + c + d * 1) / 180 * Math.PI)
            y4 = by + sgy1 * Math.Sin((180 + c + d * 1) / 180 * Math.PI)
            x6 = bx + sgx3 * Math.Cos((180 + c + d * 1.2) / 180 * Math.PI)
            y6 = by + sgx3 * Math.Sin((180 + c + d * 1.2) / 180 * Math.PI)
            x8 = bx + sgx2 * Math.Cos((180 + c + d * 1.5) / 180 * Math.PI)
            y8 = by + sgx2 * Math.Sin((180 + c + d * 1.5) / 180 * Math.PI)
            gx1 = ax + sgy1 * Math.Cos((c - e * 1) / 180 * Math.PI)
            gy1 = ay + sgy1 * Math.Sin((c - e * 1) / 180 * Math.PI)
            gx2 = bx + sgy1 * Math.Cos((180 + c + e * 1) / 180 * Math.PI)
            gy2 = by + sgy1 * Math.Sin((180 + c + e * 1) / 180 * Math.PI)
        End If

        ' The anchor is the midpoint of g1 and g2. In the trace this gives kx = 70, ky = 37.
        kx = (gx1 + gx2) / 2
        ky = (gy1 + gy2) / 2
        ' When the anchor lies within about 31.6 px of the segment midpoint (squared distance
        ' under 1000), only its horizontal offset is stretched by 1.8. In the trace the squared
        ' distance is 1369, so nothing changes. A horizontal segment has kx − sx ≈ 0, so the
        ' stretch has no effect there.
        If (kx - sx) ^ 2 + (ky - sy) ^ 2 < 1000 Then
            kx = CInt((kx - sx) * 1.8 + sx)
        End If
        ' Shifts the anchor 10 px left for syurui 1 and right otherwise. Some modes then add a
        ' further shift. In the trace kx becomes 60.
        If syurui = 1 Then
            kx = kx - 10
        Else
            kx = kx + 10
        End If
        ' str2 stays empty unless sen is True, so both the width estimate and the unit drawing
        ' leave out "cm".
        str2 = ""

        Select Case modori
            Case 0
                str1 = sh
                If sen = True Then
                    str2 = "cm"
                End If
                st = str1 + str2
                ' len5 is half the estimated label width at 15 px per character and is subtracted
                ' from kx to centre the label. For "12cm", len5 = 30.
                len5 = st.Length / 2 * 15
                If write = True Then
                    ' Under binary string comparison this holds for labels that start with a
                    ' lowercase a–z, because "{" sorts right after "z". Such labels use fntcc, sit
                    ' 6 px higher and move 20 px further out. Here str1 equals sh.
                    If sh >= "a" And str1 < "{" Then
                        If syurui = 1 Then
                            kx = kx + 20
                        Else
                            kx = kx - 20
                        End If
                        g4.DrawString(str1, fntcc, Brushes.Black, kx - len5, ky - 18)
                        g4.DrawString(str2, fnt1, Brushes.Black, kx - len5 + str1.Length * 15 + 2, ky - 12)
                    Else
                        ' Other labels are drawn one character at a time, 14 px apart. A √ gets 5
                        ' extra px, and sx2 records where its radicand starts.
                        str1 = sh
                        sx1 = kx - len5
                        Dim sx2, sx4 As Integer
                        For i As Integer = 1 To str1.Length
                            If Strings.Left(str1, 1) = "√" Then
                                g4.DrawString("√", fnt1, Brushes.Black, sx1, ky - 12)
                                sx1 = sx1 + 14 + 5
                                sx2 = sx1
                            Else
                                g4.DrawString(Strings.Left(str1, 1), fnt1, Brushes.Black, sx1, ky - 12)
                                sx1 = sx1 + 14
                            End If
                            ' Drops the character just drawn. The loop count was fixed from the
                            ' original length.
                            str1 = str1.Substring(1)
                        Next
                        ' Draws the radical overline from just after the last √ to 7 px past the
                        ' final character. It is skipped while sx2 is still 0, meaning no √
                        ' appeared.
                        sx4 = sx1 + 7
                        If sx2 <> 0 Then
                            g4.DrawLine(pen2b, sx2, ky - 10, sx4, ky - 11)
                        End If
                        g4.DrawString(str2, fnt1, Brushes.Black, sx1 + 5, ky - 12)
                    End If
                End If
                G4Senatai = sgx1 / bai

            Case 1
                ' The label is the length in units of bai, rounded. For example, 140 px with bai
                ' 10 gives "14".
                str1 = Math.Round(sgx1 / bai).ToString
                If sen = True Then
                    str2 = "cm"
                End If
                st = str1 + str2
                len5 = st.Length / 2 * 15
                If write = True Then
                    ' Numeric labels in this mode always move 20 px further out, unlike mode 3.
                    If syurui = 1 Then
                        kx = kx + 20
                    Else
                        kx = kx - 20
                    End If
                    ' Digits sort before "a", so ordinary numbers take the else branch and are
                    ' drawn in fnt1 at ky − 12.
                    If str1 >= "a" And str1 < "{" Then
                        g4.DrawString(str1, fntcc, Brushes.Black, kx - len5, ky - 18)
                        g4.DrawString(str2, fnt1, Brushes.Black, kx - len5 + str1.Length * 15 + 2, ky - 12)
                    Else
                        g4.DrawString(str1, fnt1, Brushes.Black, kx - len5, ky - 12)
                        g4.DrawString(str2, fnt1, Brushes.Black, kx - len5 + str1.Length * 15, ky - 12)
                    End If
                End If
                G4Senatai = sgx1 / bai

            Case 2
                str1 = sh
                If sen = True Then
                    str2 = "cm"
                End If
                st = str1 + str2
                len5 = st.Length / 2 * 15
                If write = True Then
                    ' A label of the form "#numerator/denominator#" is drawn as a stacked
                    ' fraction.
                    If Strings.Left(sh, 1) = "#" Then
                        str1 = sh
                        Dim fx1, sy1, sx2, sx5 As Integer
                        Dim sh1, sh2 As String
                        Dim sx6, sy3 As Integer
                        Dim sx9, ed2 As Integer
                        ' fx1 is the left edge. sy1 = ky − 9 is the line between the numerator
                        ' (drawn at sy1 − 13) and the denominator (sy1 + 11). sx6 starts at 0
                        ' because it is an uninitialised VB local.
                        fx1 = kx - len5
                        sy1 = ky - 20 + 11
                        ' Strips the leading "#" and pads the text so the cuts below have
                        ' characters to work on. For "#2/3#", sh1 becomes "2" and sh2 becomes "3".
                        str1 = Mid(str1, 2) + " "
                        sx2 = str1.IndexOf("/")
                        sh1 = Strings.Left(str1, sx2)
                        str1 = str1.Remove(0, sx2 + 1) + "   　  "

                        ' The denominator ends at the next "#".
                        sx2 = str1.IndexOf("#")
                        sh2 = Strings.Left(str1, sx2)
                        str1 = str1.Remove(0, sx2) + "    　 "
                        ' A numerator of "0" draws just "0", and a denominator of "1" draws only
                        ' the numerator. In both cases sx9 and ed2 stay 0, so the unit follows 12
                        ' px after the advanced sx6.
                        If sh1 = "0" Then
                            g4.DrawString("0", fnt1, Brushes.Black, fx1 + sx6, sy1)
                            sx6 = sx6 + 15
                            sy3 = sy3 + 1
                        Else
                            If sh2 = "1" Then
                                g4.DrawString(sh1, fnt1, Brushes.Black, fx1 + sx6, sy1)
                                sx6 = sx6 + sh1.Length * 15
                                sy3 = sy3 + sh1.ToString.Length
                            Else
                                ' A shorter numerator is indented 7 px per missing character to
                                ' centre it over the denominator. The bar length comes from the
                                ' denominator at 13 px per character.
                                If sh1.ToString.Length < sh2.ToString.Length Then
                                    sx5 = (sh2.ToString.Length - sh1.ToString.Length) * 7
                                    g4.DrawString(sh1.ToString, fnt1, Brushes.Black, fx1 + sx6 + 5 + sx5, sy1 - 13)
                                    g4.DrawString(sh2.ToString, fnt1, Brushes.Black, fx1 + sx6 + 5, 23 + sy1 - 12)
                                    sx9 = sh2.ToString.Length * 13 + 5
                                    g4.DrawLine(pen2b, fx1 + sx6 + 5, 25 + sy1 - 12, fx1 + sx6 + sx9 + 7, 25 + sy1 - 12)
                                    sy3 = sy3 + sh2.ToString.Length + 1
                                Else
                                    sx5 = (sh1.ToString.Length - sh2.ToString.Length) * 7
                                    Dim sx7, sx8 As Integer
                                    sx8 = fx1 + sx6 + 5
                                    ed2 = 0
                                    Dim sx10, edp As Integer
                                    sx10 = 0
                                    sx7 = 0
                                    edp = 0
                                    ' The numerator is drawn per character so a √ can begin an
                                    ' overline at sx10. ed2 = 6 lengthens the fraction bar, and
                                    ' edp = 2 nudges the denominator right.
                                    For i As Integer = 0 To sh1.Length - 1
                                        If sh1.Substring(i, 1) = "√" Then
                                            g4.DrawString("√", fnt1, Brushes.Black, sx8, sy1 - 12)
                                            sx10 = sx8 + 15 + 5
                                            sx8 = sx8 + 15 + 2
                                            ed2 = 6
                                            edp = 2
                                        Else
                                            g4.DrawString(sh1.Substring(i, 1), fnt1, Brushes.Black, sx8, sy1 - 13)
                                            sx8 = sx8 + 14
                                        End If
                                    Next
                                    If ed2 = 6 Then
                                        sx7 = sx8 + 5
                                        g4.DrawLine(pen2b, sx10, sy1 - 10, sx7, sy1 - 10)
                                    End If
                                    g4.DrawString(sh2.ToString, fnt1, Brushes.Black, fx1 + sx6 + 5 + sx5 + edp, 23 + sy1 - 12)
                                    ' Trace for "#2/3#": sx5 = 0 and sx9 = 18, so the bar runs
                                    ' from fx1 + 5 to fx1 + 25.
                                    sx9 = sh1.ToString.Length * 13 + 5

                                    g4.DrawLine(pen2b, fx1 + sx6 + 5, 25 + sy1 - 12, fx1 + sx6 + sx9 + 7 + ed2, 25 + sy1 - 12)
                                End If
                            End If
                        End If
                        ' The unit goes right after the fraction bar, at the normal label height
                        ' ky − 12.
                        If sen = True Then
                            g4.DrawString(str2, fnt1, Brushes.Black, fx1 + sx6 + sx9 + 7 + ed2 + 5, ky - 12)
                        End If
                    Else
                        ' Lowercase labels in this mode shift a net 10 px rather than the 20 px
                        ' used in mode 0.
                        If sh >= "a" And str1 < "{" Then
                            If syurui = 1 Then
                                kx = kx + 20 - 10
                            Else
                                kx = kx - 20 + 10
                            End If
                            g4.DrawString(str1, fntcc, Brushes.Black, kx - len5, ky - 18)
                            g4.DrawString(str2, fnt1, Brushes.Black, kx - len5 + str1.Length * 15 + 2, ky - 12)
                        Else
                            str1 = sh
                            sx1 = kx - len5
                            Dim sx2, sx4 As Integer
                            For i As Integer = 1 To str1.Length
                                If Strings.Left(str1, 1) = "√" Then
                                    g4.DrawString("√", fnt1, Brushes.Black, sx1, ky - 12)
                                    sx1 = sx1 + 14 + 5
                                    sx2 = sx1
                                Else
                                    g4.DrawString(Strings.Left(str1, 1), fnt1, Brushes.Black, sx1, ky - 12)
                                    sx1 = sx1 + 14
                                End If
                                str1 = str1.Substring(1)
                            Next
                            sx4 = sx1 + 7
                            If sx2 <> 0 Then
                                g4.DrawLine(pen2b, sx2, ky - 10, sx4, ky - 11)
                            End If
                            ' Unlike mode 0, the unit is drawn here only when sen is True.
                            If sen = True Then
                                g4.DrawString(str2, fnt1, Brushes.Black, sx1 + 5, ky - 12)
                            End If
                        End If

                    End If

                End If


                G4Senatai = sgx1 / bai

            Case 3
                ' Same as mode 1, but without the extra 20 px shift.
                str1 = Math.Round(sgx1 / bai).ToString
                If sen = True Then
                    str2 = "cm"
                End If
                st = str1 + str2
                len5 = st.Length / 2 * 15
                If write = True Then
                    If str1 >= "a" And str1 < "{" Then
                        g4.DrawString(str1, fntcc, Brushes.Black, kx - len5, ky - 18)
                        g4.DrawString(str2, fnt1, Brushes.Black, kx - len5 + str1.Length * 15 + 2, ky - 12)
                    Else
                        g4.DrawString(str1, fnt1, Brushes.Black, kx - len5, ky - 12)
                        g4.DrawString(str2, fnt1, Brushes.Black, kx - len5 + str1.Length * 15, ky - 12)
                    End If
                End If
                G4Senatai = sgx1 / bai
        End Select
        ' The curve passes through A, three points off A, three points off B, and then B. A
        ' tension of 0.2 keeps it close to the polyline, and it is drawn with the dashed npen set
        ' up at the start.
        If write = True Then
            Dim pts = New Point() {
            New Point(ax, ay),
            New Point(x7, y7),
            New Point(x5, y5),
            New Point(x3, y3),
            New Point(x4, y4),
            New Point(x6, y6),
            New Point(x8, y8),
            New Point(bx, by)
        }
            g4.DrawCurve(npen, pts, 0.2F)
        End If

    End Function

End Class
