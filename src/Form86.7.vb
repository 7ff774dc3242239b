' Draws a dashed, bowed dimension arc between two points on the form's g4 surface, labels it, and
' returns the pixel length divided by a scale. G4Senatai first works out the chord length and
' angle. It then builds control points that bulge to one side and puts a label anchor beyond the
' bulge. Next it draws the label in one of four modes chosen by modori, and it draws the curve
' last. It sets npen's dash pattern on every call, so that shared pen stays dashed for any later
' drawing.
Option Strict Off
Option Explicit On

Partial Public Class Form86
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' ax,ay and bx,by are the ends and bai divides the pixel length. syurui = 1 bows to the
    ''' positive-angle side and any other value to the opposite side. sh is caller text for modes 0
    ''' and 2, and sen appends "cm". With write = False nothing is drawn, but the scaled length is
    ''' still returned. The result sh1 / bai is converted to Integer, so bai must be non-zero or the
    ''' conversion overflows.
    ''' </summary>
    Function G4Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim kakudo1, kakudoH, kakudoH2 As Single
        Dim sb1, sb3, sb4, sa2, sa1 As String
        Dim bunseki, sasu As Integer
        Dim kx1, kx2, kx3, kx4 As Integer
        Dim kx21, kx22, kx23, kx24 As Integer
        Dim ky1, ky2, ky3, ky4 As Integer
        Dim ky21, ky22, ky23, ky24 As Integer
        Dim sx, sy, sh1, cx, cy, sbai As Integer
        Dim kx5, ox1, oy1 As Integer
        Dim sk1, sk2 As Integer
        Dim sx2, sy2, oy2, keta As Integer
        Dim e1, e2, e3, e4, e5, ok6, ok7 As Integer

        ' Chord midpoint. Option Strict Off lets the Double quotient round into an Integer: ax +
        ' bx = 141 gives 70.5, which rounds to the even value 70.
        cx = (ax + bx) / 2
        cy = (ay + by) / 2

        Dim sjm(3) As Single

        sjm(0) = 4
        sjm(1) = 4
        sjm(2) = 4
        sjm(3) = 4

        ' Dashes of 4 on and 4 off, set on the shared pen used for the curve at the end.
        npen.DashPattern = sjm

        ' Direction from a to b in degrees, with screen y growing downward; sh1 is the chord
        ' length rounded to whole pixels.
        kakudo1 = Math.Atan2((by - ay), (bx - ax)) * 180 / Math.PI
        sh1 = Math.Sqrt(Math.Pow((ax - bx), 2) + Math.Pow((ay - by), 2))

        ' Control points sit at 1/7, 2/7 and 3/7 of the chord from each end, so sh1 = 140 gives
        ' 20, 40 and 60.
        sk1 = sh1 / 7
        sk2 = sh1 * 2 / 7
        sasu = sh1 * 3 / 7

        ' These angles have tangents 80/sh1 and 110/sh1, which keeps the bow height near constant
        ' in pixels. For sh1 = 140 they are about 29.7° and 38.2°, and longer chords get smaller
        ' angles. kakudoH shapes the curve, while kakudoH2 only places the label further out.
        kakudoH = Math.Abs(Math.Atan2(10 * 8, sh1) * 180 / Math.PI)
        kakudoH2 = Math.Abs(Math.Atan2(10 * 11, sh1) * 180 / Math.PI)

        ' Each point turns off the chord by kakudoH times a factor that falls from 1.5 to 1.0 as
        ' distance grows, so the arc rises steeply and then flattens. Points from b use the
        ' reversed direction 180 + kakudo1 with the opposite sign, so both halves bulge to the
        ' same side. For a = (0,0), b = (140,0) and syurui = 1, this gives kx1,ky1 ≈ (14,14) and
        ' kx3,ky3 ≈ (52,30).
        If syurui = 1 Then
            kx1 = ax + sk1 * Math.Cos((kakudo1 + kakudoH * 1.5) / 180 * Math.PI)
            ky1 = ay + sk1 * Math.Sin((kakudo1 + kakudoH * 1.5) / 180 * Math.PI)

            kx2 = ax + sk2 * Math.Cos((kakudo1 + kakudoH * 1.2) / 180 * Math.PI)
            ky2 = ay + sk2 * Math.Sin((kakudo1 + kakudoH * 1.2) / 180 * Math.PI)

            kx3 = ax + sasu * Math.Cos((kakudo1 + kakudoH * 1) / 180 * Math.PI)
            ky3 = ay + sasu * Math.Sin((kakudo1 + kakudoH * 1) / 180 * Math.PI)

            kx4 = bx + sasu * Math.Cos((180 + kakudo1 - kakudoH * 1) / 180 * Math.PI)
            ky4 = by + sasu * Math.Sin((180 + kakudo1 - kakudoH * 1) / 180 * Math.PI)

            kx21 = bx + sk2 * Math.Cos((180 + kakudo1 - kakudoH * 1.2) / 180 * Math.PI)
            ky21 = by + sk2 * Math.Sin((180 + kakudo1 - kakudoH * 1.2) / 180 * Math.PI)

            kx22 = bx + sk1 * Math.Cos((180 + kakudo1 - kakudoH * 1.5) / 180 * Math.PI)
            ky22 = by + sk1 * Math.Sin((180 + kakudo1 - kakudoH * 1.5) / 180 * Math.PI)

            ' kx23/kx24 are not on the curve; their midpoint becomes the label anchor. In the
            ' example they are (47,37) and (93,37).
            kx23 = ax + sasu * Math.Cos((kakudo1 + kakudoH2 * 1) / 180 * Math.PI)
            ky23 = ay + sasu * Math.Sin((kakudo1 + kakudoH2 * 1) / 180 * Math.PI)

            kx24 = bx + sasu * Math.Cos((180 + kakudo1 - kakudoH2 * 1) / 180 * Math.PI)
            ky24 = by + sasu * Math.Sin((180 + kakudo1 - kakudoH2 * 1) / 180 * Math.PI)

        Else
            ' Mirror image of the branch above: every angle sign flips, so the bow and label sit
            ' on the other side of the chord.
            kx1 = ax + sk1 * Math.Cos((kakudo1 - kakudoH * 1.5) / 180 * Math.PI)
            ky1 = ay + sk1 * Math.Sin((kakudo1 - kakudoH * 1.5) / 180 * Math.PI)

            kx2 = ax + sk2 * Math.Cos((kakudo1 - kakudoH * 1.2) / 180 * Math.PI)
            ky2 = ay + sk2 * Math.Sin((kakudo1 - kakudoH * 1.2) / 180 * Math.PI)

            kx3 = ax + sasu * Math.Cos((kakudo1 - kakudoH * 1) / 180 * Math.PI)
            ky3 = ay + sasu * Math.Sin((kakudo1 - kakudoH * 1) / 180 * Math.PI)

            kx4 = bx + sasu * Math.Cos((180 + kakudo1 + kakudoH * 1) / 180 * Math.PI)
            ky4 = by + sasu * Math.Sin((180 + kakudo1 + kakudoH * 1) / 180 * Math.PI)

            kx21 = bx + sk2 * Math.Cos((180 + kakudo1 + kakudoH * 1.2) / 180 * Math.PI)
            ky21 = by + sk2 * Math.Sin((180 + kakudo1 + kakudoH * 1.2) / 180 * Math.PI)

            kx22 = bx + sk1 * Math.Cos((180 + kakudo1 + kakudoH * 1.5) / 180 * Math.PI)
            ky22 = by + sk1 * Math.Sin((180 + kakudo1 + kakudoH * 1.5) / 180 * Math.PI)

            kx23 = ax + sasu * Math.Cos((kakudo1 - kakudoH2 * 1) / 180 * Math.PI)
            ky23 = ay + sasu * Math.Sin((kakudo1 - kakudoH2 * 1) / 180 * Math.PI)

            kx24 = bx + sasu * Math.Cos((180 + kakudo1 + kakudoH2 * 1) / 180 * Math.PI)
            ky24 = by + sasu * Math.Sin((180 + kakudo1 + kakudoH2 * 1) / 180 * Math.PI)
        End If

        ' Label anchor halfway between the two outer points, (70,37) in the example.
        sx = (kx23 + kx24) / 2
        sy = (ky23 + ky24) / 2

        ' When the anchor lies within about 31.6 px of the chord midpoint (squared distance under
        ' 1000), only its x offset from the midpoint is stretched by 1.8. The example's squared
        ' distance of 1369 leaves it unchanged.
        If (sx - cx) ^ 2 + (sy - cy) ^ 2 < 1000 Then
            sx = (sx - cx) * 1.8 + cx
        End If

        ' Fixed 10 px sideways nudge, to the left for syurui = 1 and to the right otherwise, so
        ' the example ends at sx = 60.
        If syurui = 1 Then
            sx = sx - 10
        Else
            sx = sx + 10
        End If

        sa1 = ""
        ' modori chooses the label: 0 draws sh, 1 draws the rounded scaled length shifted 20 px, 2
        ' draws sh with fraction syntax, and 3 draws the rounded length unshifted. Every listed
        ' case returns sh1 / bai; any other value draws no label and returns 0.
        Select Case modori
            Case 0
                sb1 = sh
                If sen = True Then sa1 = "cm"

                sa2 = sb1 & sa1
                ' Half the label width at 15 px per character, so the text is centred on sx. For
                ' example, "12cm" gives 4 / 2 * 15 = 30.
                sbai = sa2.Length / 2 * 15

                If write = True Then
                    ' Under binary ordering, text from "a" up to before "{" starts with a
                    ' lowercase letter a–z. Such text uses fntcc, sits 6 px higher, and moves 20
                    ' px against the earlier nudge, a net 10 px the other way.
                    If sh >= "a" And sb1 < "{" Then
                        If syurui = 1 Then
                            sx = sx + 20
                        Else
                            sx = sx - 20
                        End If
                        g4.DrawString(sb1, fntcc, Brushes.Black, ((sx) - sbai), ((sy) - 18)) '一時文字
                        ' The unit follows at 15 px per character plus a 2 px gap; sa1 is empty
                        ' when sen is False.
                        g4.DrawString(sa1, fnt1, Brushes.Black, ((sx) - sbai + sb1.Length * 15 + 2), ((sy) - 12))
                    Else

                        sb1 = sh
                        kx5 = sx - sbai
                        ox1 = 0
                        oy1 = 0

                        ' Draws the first remaining character on each pass, then trims it off. A
                        ' "√" advances 19 px instead of 14 and records in ox1 where the radicand
                        ' starts; with several roots, the last one wins.
                        For i As Integer = 1 To sb1.Length
                            If Microsoft.VisualBasic.Left(sb1, 1) = "√" Then
                                g4.DrawString("√", fnt1, Brushes.Black, kx5, ((sy) - 12))
                                kx5 = kx5 + 14 + 5
                                ox1 = kx5
                            Else
                                g4.DrawString(Microsoft.VisualBasic.Left(sb1, 1), fnt1, Brushes.Black, kx5, ((sy) - 12))
                                kx5 = kx5 + 14
                            End If
                            sb1 = sb1.Substring(1)
                        Next i
                        ' The overline runs from after the last root to 7 px past the final glyph,
                        ' 1 px higher at its right end. It is skipped when no root set ox1.
                        oy1 = kx5 + 7
                        If ox1 <> 0 Then
                            g4.DrawLine(pen2b, ox1, sy - 12 + 2, oy1, sy - 12 + 1)
                        End If
                        g4.DrawString(sa1, fnt1, Brushes.Black, kx5 + 5, ((sy) - 12))
                    End If


                End If
                G4Senatai = sh1 / bai

            Case 1
                ' Math.Round uses round-half-to-even by default, so a scaled length of 2.5 is
                ' labelled 2.
                sb1 = Math.Round(sh1 / bai).ToString
                If sen = True Then sa1 = "cm"
                sa2 = sb1 & sa1
                sbai = sa2.Length / 2 * 15

                If write = True Then
                    ' Numeric labels move 20 px against the 10 px nudge, ending a net 10 px on the
                    ' other side.
                    If syurui = 1 Then
                        sx = sx + 20
                    Else
                        sx = sx - 20
                    End If
                    If sb1 >= "a" And sb1 < "{" Then
                        g4.DrawString(sb1, fntcc, Brushes.Black, ((sx) - sbai), ((sy) - 18)) '一時文字
                        g4.DrawString(sa1, fnt1, Brushes.Black, ((sx) - sbai + sb1.Length * 15 + 2), ((sy) - 12))
                    Else
                        g4.DrawString(sb1, fnt1, Brushes.Black, ((sx) - sbai), ((sy) - 12))
                        g4.DrawString(sa1, fnt1, Brushes.Black, ((sx) - sbai + sb1.Length * 15), ((sy) - 12))
                    End If
                End If
                G4Senatai = sh1 / bai

            Case 2
                sb1 = sh
                If sen = True Then sa1 = "cm" Else sa1 = ""
                sa2 = sb1 & sa1

                sbai = sa2.Length / 2 * 15

                If write = True Then
                    ' Fraction syntax is "#numerator/denominator#". The text after the first "#"
                    ' must hold a "/" and then a closing "#"; otherwise IndexOf yields -1 and Left
                    ' raises an ArgumentException.
                    If Microsoft.VisualBasic.Left(sb1, 1) = "#" Then

                        sb1 = sh
                        sx2 = sx - sbai
                        sy2 = sy - 20 + 11
                        sb1 = sb1.Remove(0, 1) & " "
                        ' For "#5√38/3#", the text becomes "5√38/3# ", so sb3 = "5√38". The
                        ' remainder then starts "3#", giving sb4 = "3".
                        bunseki = sb1.IndexOf("/")
                        sb3 = Microsoft.VisualBasic.Left(sb1, bunseki)

                        sb1 = sb1.Remove(0, bunseki + 1) & "   　  "

                        bunseki = sb1.IndexOf("#")
                        sb4 = Microsoft.VisualBasic.Left(sb1, bunseki)

                        sb1 = sb1.Remove(0, bunseki) & "    　 "

                        ' A zero numerator prints "0", and a denominator of "1" prints the
                        ' numerator alone, both inline at sy2. Only other values get a stacked
                        ' fraction. oy2 starts at the local default of 0, so positions are
                        ' relative to sx2.
                        If sb3 = "0" Then
                            g4.DrawString("0", fnt1, Brushes.Black, sx2 + oy2, sy2) '一時文字
                            oy2 = oy2 + 15
                            keta = keta + 1
                        Else
                            If sb4 = "1" Then
                                g4.DrawString(sb3, fnt1, Brushes.Black, sx2 + oy2, sy2) '一時文字
                                oy2 = oy2 + (sb3.Length) * 15
                                keta = keta + sb3.ToString.Length
                            Else
                                ' A shorter numerator is centred by 7 px per missing character at
                                ' sy2 - 13. The denominator goes at sy2 + 11 and the bar at sy2 +
                                ' 13, spanning 13 px per denominator character plus 7.
                                If sb3.ToString.Length < sb4.ToString.Length Then
                                    e3 = (sb4.ToString.Length - sb3.ToString.Length) * 7
                                    g4.DrawString(sb3.ToString, fnt1, Brushes.Black, sx2 + oy2 + 5 + e3, sy2 - 13) '一時文字
                                    g4.DrawString(sb4.ToString, fnt1, Brushes.Black, sx2 + oy2 + 5, 23 + sy2 - 12) '一時文字
                                    e4 = sb4.ToString.Length * 13 + 5

                                    g4.DrawLine(pen2b, sx2 + oy2 + 5, 25 + sy2 - 12, sx2 + oy2 + e4 + 7, 25 + sy2 - 12)
                                    keta = keta + sb4.ToString.Length + 1

                                Else ' 5√38/3#
                                    ' When the numerator is at least as long, it is drawn glyph by
                                    ' glyph, with "√" taking 17 px. e5 = 6 lengthens the bar and
                                    ' ok7 = 2 moves the denominator right. The centring offset e3
                                    ' counts the root as one character.
                                    e3 = (sb3.ToString.Length - sb4.ToString.Length) * 7
                                    e1 = sx2 + oy2 + 5
                                    e5 = 0

                                    ok6 = 0
                                    e2 = 0
                                    ok7 = 0


                                    For i As Integer = 0 To sb3.Length - 1
                                        If sb3.Substring(i, 1) = "√" Then
                                            g4.DrawString("√", fnt1, Brushes.Black, e1, sy2 - 12) '一時文字
                                            ok6 = e1 + 15 + 5
                                            e1 = e1 + 15 + 2
                                            e5 = 6
                                            ok7 = 2
                                        Else
                                            g4.DrawString(sb3.Substring(i, 1), fnt1, Brushes.Black, e1, sy2 - 13) '一時文字
                                            e1 = e1 + 14
                                        End If
                                    Next i
                                    ' The root's overline runs from 3 px past the last √ advance
                                    ' to 5 px beyond the final numerator glyph, at sy2 - 10.
                                    If e5 = 6 Then
                                        e2 = e1 + 5
                                        g4.DrawLine(pen2b, ok6, sy2 - 10, e2, sy2 - 10)
                                    End If
                                    g4.DrawString(sb4.ToString, fnt1, Brushes.Black, sx2 + oy2 + 5 + e3 + ok7, 23 + sy2 - 12) '一時文字
                                    ' For "5√38" over "3": e3 = 21, e4 = 57, and the bar runs from
                                    ' sx2 + 5 to sx2 + 70 once e5 = 6 is added.
                                    e4 = sb3.ToString.Length * 13 + 5
                                    g4.DrawLine(pen2b, sx2 + oy2 + 5, 25 + sy2 - 12, sx2 + oy2 + e4 + 7 + e5, 25 + sy2 - 12)
                                End If
                            End If
                        End If

                        ' The unit sits 5 px after the bar's end, on the baseline sy - 12 rather
                        ' than on sy2.
                        If sen = True Then
                            g4.DrawString(sa1, fnt1, Brushes.Black, sx2 + oy2 + e4 + 7 + e5 + 5, ((sy) - 12))
                        End If
                    Else 'Left(sb1, 1) = "#"
                        ' Non-fraction text follows mode 0. The lowercase case here moves only 10
                        ' px, which cancels the earlier nudge, and the unit is drawn only when sen
                        ' is True.
                        If sh >= "a" And sb1 < "{" Then
                            If syurui = 1 Then
                                sx = sx + 20 - 10
                            Else
                                sx = sx - 20 + 10
                            End If
                            g4.DrawString(sb1, fntcc, Brushes.Black, ((sx) - sbai), ((sy) - 18)) '一時文字
                            g4.DrawString(sa1, fnt1, Brushes.Black, ((sx) - sbai + sb1.Length * 15 + 2), ((sy) - 12))
                        Else

                            sb1 = sh
                            kx5 = sx - sbai
                            ox1 = 0
                            oy1 = 0

                            For i As Integer = 1 To sb1.Length
                                If Microsoft.VisualBasic.Left(sb1, 1) = "√" Then
                                    g4.DrawString("√", fnt1, Brushes.Black, kx5, ((sy) - 12))
                                    kx5 = kx5 + 14 + 5
                                    ox1 = kx5
                                Else
                                    g4.DrawString(Microsoft.VisualBasic.Left(sb1, 1), fnt1, Brushes.Black, kx5, ((sy) - 12))
                                    kx5 = kx5 + 14
                                End If
                                sb1 = sb1.Substring(1)
                            Next i
                            oy1 = kx5 + 7
                            If ox1 <> 0 Then
                                g4.DrawLine(pen2b, ox1, sy - 12 + 2, oy1, sy - 12 + 1)
                            End If

                            If sen = True Then
                                g4.DrawString(sa1, fnt1, Brushes.Black, kx5 + 5, ((sy) - 12))
                            End If
                        End If
                    End If
                End If

                G4Senatai = sh1 / bai

            Case 3
                ' Same as mode 1 but without the 20 px shift, so the number stays at the nudged
                ' anchor.
                sb1 = Math.Round(sh1 / bai).ToString
                If sen = True Then sa1 = "cm"
                sa2 = sb1 & sa1
                sbai = sa2.Length / 2 * 15

                If write = True Then
                    If sb1 >= "a" And sb1 < "{" Then
                        g4.DrawString(sb1, fntcc, Brushes.Black, ((sx) - sbai), ((sy) - 18)) '一時文字
                        g4.DrawString(sa1, fnt1, Brushes.Black, ((sx) - sbai + sb1.Length * 15 + 2), ((sy) - 12))
                    Else
                        g4.DrawString(sb1, fnt1, Brushes.Black, ((sx) - sbai), ((sy) - 12))
                        g4.DrawString(sa1, fnt1, Brushes.Black, ((sx) - sbai + sb1.Length * 15), ((sy) - 12))
                    End If
                End If
                G4Senatai = sh1 / bai

        End Select

        ' The curve is drawn last, over the label, through a, the three a-side points, the three
        ' b-side points ordered toward b, and b. A tension of 0.2 keeps it close to the straight
        ' segments between them.
        If write = True Then
            Dim p0 As New Point(ax, ay)
            Dim p1 As New Point(kx1, ky1)
            Dim p2 As New Point(kx2, ky2)
            Dim p3 As New Point(kx3, ky3)
            Dim p4 As New Point(kx4, ky4)
            Dim p5 As New Point(kx21, ky21)
            Dim p6 As New Point(kx22, ky22)
            Dim p7 As New Point(bx, by)
            Dim curvePoints As Point() = New Point() {p0, p1, p2, p3, p4, p5, p6, p7}
            g4.DrawCurve(npen, curvePoints, 0.2)
        End If

    End Function

End Class
