' Draws a dimension-style marker between two points: a dashed, bulging spline from (ax,ay) to
' (bx,by), plus a text label just outside its middle. It also returns the straight distance
' between the points divided by a scale factor. G4Senatai first derives the segment's angle and
' length, then builds six control points on the side chosen by syurui, then picks a label anchor
' further out on that same side. modori chooses between the caller's text (in plain, square-root
' or stacked-fraction layout) and the computed scaled length, and write decides whether anything
' is drawn. All drawing goes to the form-level g4 with the form's pens and fonts, and the dash
' pattern set on npen stays on that pen after the call.
Partial Public Class Form71
    Inherits Form

    ''' <summary>
    ''' bai is the scale divisor and must be nonzero: tyukndis / bai is converted to Integer for the
    ''' return value, and a zero divisor yields Infinity or NaN, which that conversion rejects with
    ''' an OverflowException. syurui = 1 puts the bulge and label on one side; any other value puts
    ''' them on the opposite side. sen appends the unit suffix "cm". A modori outside 0 to 3 matches
    ''' no case, so no label is drawn and 0 is returned.
    ''' </summary>
    Public Function G4Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer,
                               syurui As Integer, sh As String, sen As Boolean, modori As Integer,
                               write As Boolean) As Integer
        Dim harikaku As Single
        Dim warikaku As Single
        Dim whalikaku As Single
        Dim soeji As String
        Dim soeji2 As String
        Dim soeji3 As String
        Dim c1x As Integer
        Dim c1y As Integer
        Dim c2x As Integer
        Dim c2y As Integer
        Dim c3x As Integer
        Dim c3y As Integer
        Dim c4x As Integer
        Dim c4y As Integer
        Dim c5x As Integer
        Dim c5y As Integer
        Dim c6x As Integer
        Dim c6y As Integer
        Dim c7x As Integer
        Dim c7y As Integer
        Dim bx1 As Integer
        Dim by1 As Integer
        Dim czx As Integer
        Dim czy As Integer
        Dim tskx As Integer
        Dim tsky As Integer
        Dim whal As Integer
        Dim whal2 As Integer
        Dim whal3 As Integer
        Dim z1x As Integer
        Dim z1y As Integer
        Dim z2x As Integer
        Dim z2y As Integer
        Dim tyuknx As Integer
        Dim tyukny As Integer
        Dim tskl As Integer
        Dim kurox As Integer
        Dim kuroy As Integer
        Dim f As Single
        Dim g As Single
        Dim siya As Integer
        Dim siya2 As Integer
        Dim siya3 As Integer
        Dim tyukn As Integer
        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim p As Integer
        Dim p1 As Integer
        Dim p2 As Integer
        Dim p3 As Integer
        Dim p4 As Integer
        Dim p5 As Integer
        Dim p6 As Integer
        Dim per As Integer
        Dim tyukny1 As Integer
        Dim tyukny2 As Integer
        Dim tyukny3 As Integer
        Dim midasi_kurohaba As Integer
        Dim midasikoex As Integer
        Dim juni As Integer
        Dim N As String
        Dim O As String
        Dim lenN As Integer
        Dim smpm_yu As Integer
        Dim time As Integer

        Dim G4_tyukny As Integer
        '円中新選択方法です。
        Dim tyukngh As Integer
        Dim tyukngv As Integer
        Dim tyukndis As Integer
        ' Midpoint of the straight segment, used below only to test whether the label anchor sits
        ' too close to the line; assigning to Integer rounds half to even, so (1 + 2) / 2 = 1.5
        ' becomes 2.
        tyukngh = (ax + bx) / 2 'みきのクロスの橋のことです。
        tyukngv = (ay + by) / 2 'みきのクロスの橋のことです。

        ' Sets a 4-on, 4-off dash on the shared pen for the curve drawn at the end; this happens
        ' even when write is False.
        npen.DashPattern = New Single() {4, 4, 4, 4}

        '辺の長さ
        harikaku = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        ' The straight length, rounded to Integer, drives the control-point spacing in sevenths,
        ' the label value in modes 1 and 3 and the return value. Coincident endpoints give 0,
        ' which collapses every control point onto the endpoints.
        tyukndis = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        whal = tyukndis / 7
        whal2 = tyukndis * 2 / 7
        whal3 = tyukndis * 3 / 7
        ' The sideways tilt of the control points is atan2(80, length) in degrees, so short
        ' segments bend steeply and long ones bow gently: about 6.5 degrees for a 700-pixel
        ' segment and 90 for length 0. whalikaku uses 110 instead of 80, so it is always the
        ' larger angle and puts the label points further out than the curve.
        warikaku = Math.Abs(Math.Atan2(80, tyukndis) * 180 / Math.PI)
        whalikaku = Math.Abs(Math.Atan2(110, tyukndis) * 180 / Math.PI)


        ' Control points sit at 1/7, 2/7 and 3/7 of the length from A and from B, rotated by 1.5,
        ' 1.2 and 1.0 times warikaku. The B-side points use the reversed direction (180 + angle)
        ' with the opposite rotation sign, so both halves bend to the same side and the curve is
        ' mirror-symmetric. For A(0,0), B(700,0) and syurui 1, c3 is about (298, 34) and c4 about
        ' (402, 34).
        If syurui = 1 Then
            c1x = ax + whal * Math.Cos((harikaku + warikaku * 1.5) / 180 * Math.PI)
            c1y = ay + whal * Math.Sin((harikaku + warikaku * 1.5) / 180 * Math.PI)
            c2x = ax + whal2 * Math.Cos((harikaku + warikaku * 1.2) / 180 * Math.PI)
            c2y = ay + whal2 * Math.Sin((harikaku + warikaku * 1.2) / 180 * Math.PI)
            c3x = ax + whal3 * Math.Cos((harikaku + warikaku * 1) / 180 * Math.PI)
            c3y = ay + whal3 * Math.Sin((harikaku + warikaku * 1) / 180 * Math.PI)
            c4x = bx + whal3 * Math.Cos((180 + harikaku - warikaku * 1) / 180 * Math.PI)
            c4y = by + whal3 * Math.Sin((180 + harikaku - warikaku * 1) / 180 * Math.PI)
            c5x = bx + whal2 * Math.Cos((180 + harikaku - warikaku * 1.2) / 180 * Math.PI)
            c5y = by + whal2 * Math.Sin((180 + harikaku - warikaku * 1.2) / 180 * Math.PI)
            c6x = bx + whal * Math.Cos((180 + harikaku - warikaku * 1.5) / 180 * Math.PI)
            c6y = by + whal * Math.Sin((180 + harikaku - warikaku * 1.5) / 180 * Math.PI)

            'くろの点
            z1x = ax + whal3 * Math.Cos((harikaku + whalikaku * 1) / 180 * Math.PI)
            z1y = ay + whal3 * Math.Sin((harikaku + whalikaku * 1) / 180 * Math.PI)
            z2x = bx + whal3 * Math.Cos((180 + harikaku - whalikaku * 1) / 180 * Math.PI)
            z2y = by + whal3 * Math.Sin((180 + harikaku - whalikaku * 1) / 180 * Math.PI)
        Else

            ' Mirror of the branch above: every rotation sign is flipped, so the curve and the
            ' label points fall on the other side of the segment.
            c1x = ax + whal * Math.Cos((harikaku - warikaku * 1.5) / 180 * Math.PI)
            c1y = ay + whal * Math.Sin((harikaku - warikaku * 1.5) / 180 * Math.PI)
            c2x = ax + whal2 * Math.Cos((harikaku - warikaku * 1.2) / 180 * Math.PI)
            c2y = ay + whal2 * Math.Sin((harikaku - warikaku * 1.2) / 180 * Math.PI)
            c3x = ax + whal3 * Math.Cos((harikaku - warikaku * 1) / 180 * Math.PI)
            c3y = ay + whal3 * Math.Sin((harikaku - warikaku * 1) / 180 * Math.PI)
            c4x = bx + whal3 * Math.Cos((180 + harikaku + warikaku * 1) / 180 * Math.PI)
            c4y = by + whal3 * Math.Sin((180 + harikaku + warikaku * 1) / 180 * Math.PI)
            c5x = bx + whal2 * Math.Cos((180 + harikaku + warikaku * 1.2) / 180 * Math.PI)
            c5y = by + whal2 * Math.Sin((180 + harikaku + warikaku * 1.2) / 180 * Math.PI)
            c6x = bx + whal * Math.Cos((180 + harikaku + warikaku * 1.5) / 180 * Math.PI)
            c6y = by + whal * Math.Sin((180 + harikaku + warikaku * 1.5) / 180 * Math.PI)

            'くろの点
            z1x = ax + whal3 * Math.Cos((harikaku - whalikaku * 1) / 180 * Math.PI)
            z1y = ay + whal3 * Math.Sin((harikaku - whalikaku * 1) / 180 * Math.PI)
            z2x = bx + whal3 * Math.Cos((180 + harikaku + whalikaku * 1) / 180 * Math.PI)
            z2y = by + whal3 * Math.Sin((180 + harikaku + whalikaku * 1) / 180 * Math.PI)
        End If

        ' The label anchor is the midpoint of z1 and z2, off the segment midpoint on the bulge
        ' side; for the 700-pixel example it is (350, 47).
        tyuknx = (z1x + z2x) / 2 '丸の本の面積
        tyukny = (z1y + z2y) / 2 '丸の本の面積

        '円の中心を判断計算
        If (tyuknx - tyukngh) ^ 2 + (tyukny - tyukngv) ^ 2 < 1000 Then
            tyuknx = (tyuknx - tyukngh) * 1.8 + tyukngh
        End If

        ' A further 10-pixel horizontal nudge toward the syurui side, applied before every mode.
        If syurui = 1 Then
            tyuknx = tyuknx - 10
        Else
            tyuknx = tyuknx + 10
        End If


        ' soeji stays empty unless sen is True, so without sen the suffix drawn below is an empty
        ' string.
        soeji = ""
        Select Case modori
            Case 0
                soeji2 = sh
                If sen = True Then
                    soeji = "cm"
                End If
                soeji3 = soeji2 + soeji
                ' Half the estimated text width at 15 pixels per character, subtracted from the
                ' anchor x to centre the label; "12cm" has 4 characters, so siya = 30.
                siya = soeji3.Length / 2 * 15
                If write = True Then
                    ' The comparisons with "a" and "{" (the character after "z") pass for text
                    ' sorting between them under the default binary comparison, such as a
                    ' lowercase letter. Such labels get the larger font fntcc, an extra 20-pixel
                    ' outward shift and a drawing y 6 pixels higher than plain text.
                    If sh >= "a" And soeji2 < "{" Then
                        If syurui = 1 Then
                            tyuknx = tyuknx + 20
                        Else
                            tyuknx = tyuknx - 20
                        End If
                        '太いフォント                                                           '   符号          
                        g4.DrawString(soeji2, fntcc, Brushes.Black, tyuknx - siya, tyukny - 18) '文字と記号をセットで出力

                        '符号を細いフォント
                        g4.DrawString(soeji, fnt1, Brushes.Black, tyuknx - siya + 15 * soeji2.Length + 2, tyukny - 12) '文字と記号をセットで出力
                    Else
                        ' Other text is drawn one character at a time, consuming the string from
                        ' the front, with tyukny1 holding the running x position. Ordinary
                        ' characters advance 14 pixels and "√" advances 19, and i records the x
                        ' just after the last root sign.
                        soeji2 = sh
                        tyukny1 = tyuknx - siya
                        i = 0
                        midasi_kurohaba = 0
                        For i1 = 1 To soeji2.Length
                            If Microsoft.VisualBasic.Left(soeji2, 1) = "√" Then
                                g4.DrawString("√", fnt1, Brushes.Black, tyukny1, tyukny - 12) '文字と記号をセットで出力
                                tyukny1 = tyukny1 + 14 + 5
                                i = tyukny1
                            Else
                                g4.DrawString(Microsoft.VisualBasic.Left(soeji2, 1), fnt1, Brushes.Black, tyukny1, tyukny - 12) '文字と記号をセットで出力
                                tyukny1 = tyukny1 + 14
                            End If
                            soeji2 = soeji2.Substring(1)
                        Next i1
                        ' The overline runs from just after the last "√" to 7 pixels past the
                        ' final character. For "2√3" starting at x0, the root sits at x0+14, i =
                        ' x0+33, the text ends at x0+47 and the line spans x0+33 to x0+54. Without
                        ' a root sign i stays 0, which suppresses the line.
                        midasi_kurohaba = tyukny1 + 7
                        If i <> 0 Then
                            g4.DrawLine(pen2b, i, tyukny - 12 + 2, midasi_kurohaba, tyukny - 12 + 1)
                        End If
                        g4.DrawString(soeji, fnt1, Brushes.Black, tyukny1 + 5, tyukny - 12) '文字と記号をセットで出力
                    End If
                End If

                ' Modes 0 and 2 draw the caller's text but still return the measured length
                ' divided by bai.
                tyukn = tyukndis / bai

            Case 1
                ' Modes 1 and 3 label the curve with the scaled length itself; Math.Round rounds
                ' half to even, so 350 / 100 shows "4" but 250 / 100 shows "2".
                soeji2 = Math.Round(tyukndis / bai).ToString
                If sen = True Then
                    soeji = "cm"
                End If
                soeji3 = soeji2 + soeji
                siya = soeji3.Length / 2 * 15
                If write = True Then
                    ' In mode 1 the 20-pixel outward shift applies to every label, not only to
                    ' letters.
                    If syurui = 1 Then
                        tyuknx = tyuknx + 20
                    Else
                        tyuknx = tyuknx - 20
                    End If
                    If soeji2 >= "a" And soeji2 < "{" Then
                        '太いフォント
                        g4.DrawString(soeji2, fntcc, Brushes.Black, tyuknx - siya, tyukny - 18) '文字と記号をセットで出力
                        '符号を細いフォント
                        g4.DrawString(soeji, fnt1, Brushes.Black, tyuknx - siya + 15 * soeji2.Length + 2, tyukny - 12) '文字と記号をセットで出力
                    Else
                        '分子
                        g4.DrawString(soeji2, fnt1, Brushes.Black, tyuknx - siya, tyukny - 12) '文字と記号をセットで出力
                        '符号を細いフォント
                        g4.DrawString(soeji, fnt1, Brushes.Black, tyuknx - siya + 15 * soeji2.Length, tyukny - 12) '文字と記号をセットで出力
                    End If
                End If
                tyukn = tyukndis / bai

            ' Mode 2 adds a stacked-fraction syntax for text starting with "#"; other text is laid
            ' out as in mode 0 with a smaller letter shift.
            Case 2
                soeji2 = sh
                If sen = True Then
                    soeji = "cm"
                End If
                soeji3 = soeji2 + soeji
                siya = soeji3.Length / 2 * 15
                If write = True Then
                    ' Fraction text has the form "#N/O#": the leading "#" is dropped, N is read up
                    ' to "/" and O up to the next "#", on strings padded with spaces. Both
                    ' separators are required, because a missing one makes IndexOf return -1 and
                    ' Left raise an ArgumentException. For "#1/12#", N = "1" and O = "12".
                    If Microsoft.VisualBasic.Left(soeji2, 1) = "#" Then
                        soeji2 = sh
                        tyukny1 = tyuknx - siya
                        ' tyukny2 is 9 pixels above the anchor y. The numerator is drawn 13 above
                        ' it, the denominator 11 below it and the fraction bar 13 below it.
                        tyukny2 = tyukny - 20 + 11
                        soeji2 = soeji2.Remove(0, 1) + " "
                        p = soeji2.IndexOf("/")
                        N = Microsoft.VisualBasic.Left(soeji2, p) '最初の文字列 
                        soeji2 = soeji2.Remove(0, p + 1) + "   　  "
                        p = soeji2.IndexOf("#")
                        O = Microsoft.VisualBasic.Left(soeji2, p) '最初の文字列 
                        soeji2 = soeji2.Remove(0, p) + "    　 "
                        ' A numerator of "0" shows just "0", and a denominator of "1" shows only
                        ' the numerator. Both are drawn at tyukny2 and advance lenN, which starts
                        ' at 0 on each call, by 15 pixels per character.
                        If N = "0" Then
                            g4.DrawString("0", fnt1, Brushes.Black, tyukny1 + lenN, tyukny2) '文字と記号をセットで出力
                            lenN = lenN + 15

                            juni = juni + 1
                        ElseIf O = "1" Then
                            g4.DrawString(N, fnt1, Brushes.Black, tyukny1 + lenN, tyukny2) '文字と記号をセットで出力
                            lenN = lenN + N.Length * 15
                            juni = juni + N.ToString.Length
                        Else
                            ' A shorter numerator is indented 7 pixels per character of difference
                            ' to centre it, and the bar spans the denominator at 13 pixels per
                            ' character plus 12. For "#1/12#" at x, the numerator goes at x+12,
                            ' the denominator at x+5, and the bar runs from x+5 to x+38.
                            If N.ToString.Length < O.ToString.Length Then
                                midasikoex = (O.ToString.Length - N.ToString.Length) * 7
                                g4.DrawString(N.ToString, fnt1, Brushes.Black, tyukny1 + lenN + 5 + midasikoex, tyukny2 - 13) '文字と記号をセットで出力
                                g4.DrawString(O.ToString, fnt1, Brushes.Black, tyukny1 + lenN + 5, 23 + tyukny2 - 12) '文字と記号をセットで出力
                                smpm_yu = O.ToString.Length * 13 + 5
                                g4.DrawLine(pen2b, tyukny1 + lenN + 5, 25 + tyukny2 - 12, tyukny1 + lenN + smpm_yu + 7, 25 + tyukny2 - 12)
                                juni = juni + O.ToString.Length + 1
                            Else
                                ' Otherwise the denominator is indented instead, and the numerator
                                ' is drawn character by character so a "√" in it gets an overline;
                                ' time is the running x.
                                midasikoex = (N.ToString.Length - O.ToString.Length) * 7
                                time = tyukny1 + lenN + 5
                                per = 0
                                p2 = 0
                                p3 = 0

                                p4 = 0
                                For i2 = 0 To N.Length - 1
                                    ' A root sign advances 17 pixels and starts the overline 3
                                    ' pixels beyond that. It also widens the bar by per = 6 and
                                    ' moves the denominator right by p4 = 2. A later "√" replaces
                                    ' an earlier one's start point.
                                    If N.Substring(i2, 1) = "√" Then
                                        g4.DrawString("√", fnt1, Brushes.Black, time, tyukny2 - 12) '文字と記号をセットで出力
                                        p2 = time + 15 + 5
                                        time = time + 15 + 2
                                        per = 6
                                        p4 = 2
                                    Else
                                        g4.DrawString(N.Substring(i2, 1), fnt1, Brushes.Black, time, tyukny2 - 13) '文字と記号をセットで出力
                                        time = time + 14
                                    End If
                                Next i2
                                ' The numerator's overline ends 5 pixels after its last character.
                                If per = 6 Then
                                    p3 = time + 5
                                    g4.DrawLine(pen2b, p2, tyukny2 - 10, p3, tyukny2 - 10)
                                End If
                                g4.DrawString(O.ToString, fnt1, Brushes.Black, tyukny1 + lenN + 5 + midasikoex + p4, 23 + tyukny2 - 12) '文字と記号をセットで出力
                                ' Here the bar length follows the numerator, 13 pixels per
                                ' character plus 12, plus per when a root sign widened it.
                                smpm_yu = N.ToString.Length * 13 + 5
                                g4.DrawLine(pen2b, tyukny1 + lenN + 5, 25 + tyukny2 - 12, tyukny1 + lenN + smpm_yu + 7 + per, 25 + tyukny2 - 12)

                            End If
                        End If

                        ' The suffix goes just past the bar's end. smpm_yu and per stay 0 in the
                        ' "0" and denominator-1 cases, where lenN carries the width instead, so
                        ' "#0/5#" puts the suffix at tyukny1 + 27.
                        If sen = True Then
                            g4.DrawString(soeji, fnt1, Brushes.Black, tyukny1 + lenN + smpm_yu + 7 + per + 5, tyukny - 12) '文字と記号をセットで出力
                        End If
                    Else
                        ' Non-fraction mode-2 text follows mode 0, except that letters shift only
                        ' 10 pixels outward and the suffix is drawn only when sen is True.
                        If sh >= "a" And soeji2 < "{" Then
                            If syurui = 1 Then
                                tyuknx = tyuknx + 20 - 10
                            Else
                                tyuknx = tyuknx - 20 + 10
                            End If
                            '太いフォント                                                           '   符号          
                            g4.DrawString(soeji2, fntcc, Brushes.Black, tyuknx - siya, tyukny - 18) '文字と記号をセットで出力

                            '符号を細いフォント
                            g4.DrawString(soeji, fnt1, Brushes.Black, tyuknx - siya + 15 * soeji2.Length + 2, tyukny - 12) '文字と記号をセットで出力
                        Else
                            soeji2 = sh
                            tyukny1 = tyuknx - siya
                            i = 0
                            midasi_kurohaba = 0
                            For i1 = 1 To soeji2.Length
                                If Microsoft.VisualBasic.Left(soeji2, 1) = "√" Then
                                    g4.DrawString("√", fnt1, Brushes.Black, tyukny1, tyukny - 12) '文字と記号をセットで出力
                                    tyukny1 = tyukny1 + 14 + 5
                                    i = tyukny1
                                Else
                                    g4.DrawString(Microsoft.VisualBasic.Left(soeji2, 1), fnt1, Brushes.Black, tyukny1, tyukny - 12) '文字と記号をセットで出力
                                    tyukny1 = tyukny1 + 14
                                End If
                                soeji2 = soeji2.Substring(1)
                            Next i1
                            midasi_kurohaba = tyukny1 + 7
                            If i <> 0 Then
                                g4.DrawLine(pen2b, i, tyukny - 12 + 2, midasi_kurohaba, tyukny - 12 + 1)
                            End If
                            If sen = True Then
                                g4.DrawString(soeji, fnt1, Brushes.Black, tyukny1 + 5, tyukny - 12) '文字と記号をセットで出力
                            End If

                        End If

                    End If
                End If

                tyukn = tyukndis / bai


            Case 3
                ' Mode 3 is mode 1 without the extra 20-pixel outward shift, so the number sits
                ' closer to the curve.
                soeji2 = Math.Round(tyukndis / bai).ToString
                If sen = True Then
                    soeji = "cm"
                End If
                soeji3 = soeji2 + soeji
                siya = soeji3.Length / 2 * 15
                If write = True Then
                    If soeji2 >= "a" And soeji2 < "{" Then

                        '太いフォント
                        g4.DrawString(soeji2, fntcc, Brushes.Black, tyuknx - siya, tyukny - 18) '文字と記号をセットで出力
                        '符号を細いフォント
                        g4.DrawString(soeji, fnt1, Brushes.Black, tyuknx - siya + 15 * soeji2.Length + 2, tyukny - 12) '文字と記号をセットで出力
                    Else
                        '分子
                        g4.DrawString(soeji2, fnt1, Brushes.Black, tyuknx - siya, tyukny - 12) '文字と記号をセットで出力
                        '符号を細いフォント
                        g4.DrawString(soeji, fnt1, Brushes.Black, tyuknx - siya + 15 * soeji2.Length, tyukny - 12) '文字と記号をセットで出力
                    End If
                End If

                tyukn = tyukndis / bai
        End Select

        ' The curve is drawn after the label, as a cardinal spline through A, the six control
        ' points and B; the low tension 0.2 keeps it tight to those points.
        If write = True Then
            Dim point1 As New Point(ax, ay)
            Dim point2 As New Point(c1x, c1y)
            Dim point3 As New Point(c2x, c2y)
            Dim point4 As New Point(c3x, c3y)
            Dim point5 As New Point(c4x, c4y)
            Dim point6 As New Point(c5x, c5y)
            Dim point7 As New Point(c6x, c6y)
            Dim point8 As New Point(bx, by)

            Dim myPoints() As Point = New Point() {point1, point2, point3, point4, point5, point6, point7, point8}
            g4.DrawCurve(npen, myPoints, 0.2F)
        End If
        ' The result is independent of write, so a call with write False only measures; tyukn was
        ' rounded half to even when assigned, so 250 / 100 returns 2.
        Return tyukn
    End Function
End Class
