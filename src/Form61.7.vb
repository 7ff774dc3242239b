' Draws a dashed, bowed curve between two screen points on the form-level surface g4, puts a label
' beside its middle and returns the distance divided by a scale. G4Senatai builds six points that
' lean off segment AB by angles that shrink as AB gets longer, then finds the label anchor from a
' second pair of points set at a wider angle. The modori code picks the label: a given string (in
' mode 2 it may be a "#numerator/denominator#" fraction), text with "√" overlines, or the computed
' length. Drawing happens only when write is True, but the return value is computed either way.
' npen, pen2b, fnt1 and fntcc are shared form members.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' syurui 1 bows the curve and label to the side of positive angle offset (clockwise from A
    ''' toward B, since screen y points down); any other value bows them the other way. modori 0 and
    ''' 2 label with sh, and 1 and 3 label with the rounded length. Any other modori draws no label
    ''' and returns 0. bai must be nonzero: TW / bai is a Double, and assigning Infinity or NaN to
    ''' the Integer result raises OverflowException.
    ''' </summary>
    Function G4Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim rad_AB_B, rad_Bq_Ar, rad_Bq_As As Single
        Dim Str As String
        Dim Str1 As String
        Dim Str2 As String
        Dim Aqx, Aqy As Integer
        Dim As1x, As1y As Integer
        Dim smx, cmx As String
        Dim Ls215x, Ls215y, Ls205x, Ls205y As Integer
        Dim Ls225x, Ls225y, Ls230x, Ls230y, Ls235x, Ls235y As Integer
        Dim amx As Integer
        Dim ls10, ls20, ls30, sabaix, TW As Integer
        Dim ls17, ls27, ls25 As Integer
        Dim CenterX As Integer
        Dim CenterY As Integer
        Dim sab As Integer
        Dim smmx, s215Lg, xx1, s215nn, ARSx, ARSy, nn215 As Integer
        Dim t215X, t215Y, t205X, t205Y, ts215_205_H, ts215_205_S As Integer
        Dim a(7) As Point

        ' "/" is floating division and the Integer assignment rounds half to even, so (0 + 701) /
        ' 2 = 350.5 becomes 350.
        CenterX = (ax + bx) / 2
        CenterY = (ay + by) / 2
        ' The dash pattern is set on the shared npen even when write is False, and it stays set
        ' for any later use of npen.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        ' Direction of AB in degrees; every offset below is added in degrees and turned back into
        ' radians for each point.
        rad_AB_B = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI

        ' Straight distance rounded to an Integer; it sets the point spacing, the bow angles and
        ' the returned value.
        TW = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)

        ' Distances of 1/7, 2/7 and 3/7 of TW, measured from each end, so the middle seventh of
        ' the curve is left to the spline alone.
        ls10 = TW / 7
        ls20 = TW * 2 / 7
        ls30 = TW * 3 / 7

        ' The bow angle shrinks as the segment grows: about 6.52° for TW = 700 and 38.7° for TW =
        ' 100. The wider 110 angle places the label outside the curve.
        rad_Bq_Ar = Math.Abs(Math.Atan2(80, TW) * 180 / Math.PI)
        rad_Bq_As = Math.Abs(Math.Atan2(110, TW) * 180 / Math.PI)

        ' The offset is largest near each end (1.5×, then 1.2×, then 1×), so the curve leaves A
        ' and B steeply and flattens toward the middle. Points from B use 180° plus the direction
        ' with the offset sign flipped, which puts them on the same side as A's. Example A=(0,0),
        ' B=(700,0): Aq ≈ (99,17) at 9.78°, Ls215 ≈ (298,34) at 6.52°.
        If syurui = 1 Then
            Aqx = ax + ls10 * Math.Cos((rad_AB_B + rad_Bq_Ar * 1.5) / 180 * Math.PI)
            Aqy = ay + ls10 * Math.Sin((rad_AB_B + rad_Bq_Ar * 1.5) / 180 * Math.PI)
            Ls205x = ax + ls20 * Math.Cos((rad_AB_B + rad_Bq_Ar * 1.2) / 180 * Math.PI)
            Ls205y = ay + ls20 * Math.Sin((rad_AB_B + rad_Bq_Ar * 1.2) / 180 * Math.PI)
            Ls215x = ax + ls30 * Math.Cos((rad_AB_B + rad_Bq_Ar * 1) / 180 * Math.PI)
            Ls215y = ay + ls30 * Math.Sin((rad_AB_B + rad_Bq_Ar * 1) / 180 * Math.PI)
            Ls225x = bx + ls30 * Math.Cos((180 + rad_AB_B - rad_Bq_Ar * 1) / 180 * Math.PI)
            Ls225y = by + ls30 * Math.Sin((180 + rad_AB_B - rad_Bq_Ar * 1) / 180 * Math.PI)
            Ls230x = bx + ls20 * Math.Cos((180 + rad_AB_B - rad_Bq_Ar * 1.2) / 180 * Math.PI)
            Ls230y = by + ls20 * Math.Sin((180 + rad_AB_B - rad_Bq_Ar * 1.2) / 180 * Math.PI)
            Ls235x = bx + ls10 * Math.Cos((180 + rad_AB_B - rad_Bq_Ar * 1.5) / 180 * Math.PI)
            Ls235y = by + ls10 * Math.Sin((180 + rad_AB_B - rad_Bq_Ar * 1.5) / 180 * Math.PI)

            ' Label reference points sit 3/7 in from each end at the wider angle; in the 700-pixel
            ' example they are (296,47) and (404,47).
            t215X = ax + ls30 * Math.Cos((rad_AB_B + rad_Bq_As * 1) / 180 * Math.PI)
            t215Y = ay + ls30 * Math.Sin((rad_AB_B + rad_Bq_As * 1) / 180 * Math.PI)
            t205X = bx + ls30 * Math.Cos((180 + rad_AB_B - rad_Bq_As * 1) / 180 * Math.PI)
            t205Y = by + ls30 * Math.Sin((180 + rad_AB_B - rad_Bq_As * 1) / 180 * Math.PI)

        Else
            ' Mirror of the branch above with every offset sign reversed, so the curve and label
            ' bow to the other side of AB.
            Aqx = ax + ls10 * Math.Cos((rad_AB_B - rad_Bq_Ar * 1.5) / 180 * Math.PI)
            Aqy = ay + ls10 * Math.Sin((rad_AB_B - rad_Bq_Ar * 1.5) / 180 * Math.PI)
            Ls205x = ax + ls20 * Math.Cos((rad_AB_B - rad_Bq_Ar * 1.2) / 180 * Math.PI)
            Ls205y = ay + ls20 * Math.Sin((rad_AB_B - rad_Bq_Ar * 1.2) / 180 * Math.PI)
            Ls215x = ax + ls30 * Math.Cos((rad_AB_B - rad_Bq_Ar * 1) / 180 * Math.PI)
            Ls215y = ay + ls30 * Math.Sin((rad_AB_B - rad_Bq_Ar * 1) / 180 * Math.PI)
            Ls225x = bx + ls30 * Math.Cos((180 + rad_AB_B + rad_Bq_Ar * 1) / 180 * Math.PI)
            Ls225y = by + ls30 * Math.Sin((180 + rad_AB_B + rad_Bq_Ar * 1) / 180 * Math.PI)
            Ls230x = bx + ls20 * Math.Cos((180 + rad_AB_B + rad_Bq_Ar * 1.2) / 180 * Math.PI)
            Ls230y = by + ls20 * Math.Sin((180 + rad_AB_B + rad_Bq_Ar * 1.2) / 180 * Math.PI)
            Ls235x = bx + ls10 * Math.Cos((180 + rad_AB_B + rad_Bq_Ar * 1.5) / 180 * Math.PI)
            Ls235y = by + ls10 * Math.Sin((180 + rad_AB_B + rad_Bq_Ar * 1.5) / 180 * Math.PI)

            t215X = ax + ls30 * Math.Cos((rad_AB_B - rad_Bq_As * 1) / 180 * Math.PI)
            t215Y = ay + ls30 * Math.Sin((rad_AB_B - rad_Bq_As * 1) / 180 * Math.PI)
            t205X = bx + ls30 * Math.Cos((180 + rad_AB_B + rad_Bq_As * 1) / 180 * Math.PI)
            t205Y = by + ls30 * Math.Sin((180 + rad_AB_B + rad_Bq_As * 1) / 180 * Math.PI)

        End If
        ' The label anchor is the midpoint of the two reference points, (350,47) in the example.
        ts215_205_S = (t215X + t205X) / 2
        ts215_205_H = (t215Y + t205Y) / 2

        ' When the anchor lies within about 31.6 pixels of AB's midpoint (squared distance under
        ' 1000), only its x distance from the center is stretched 1.8×. In the example 47² = 2209,
        ' so nothing changes.
        If Math.Pow(ts215_205_S - CenterX, 2) + Math.Pow(ts215_205_H - CenterY, 2) < 1000 Then
            ts215_205_S = (ts215_205_S - CenterX) * 1.8 + CenterX
        End If

        ' Moves the anchor 10 pixels left for syurui 1 and right otherwise; the example anchor
        ' becomes x = 340.
        If syurui = 1 Then
            ts215_205_S = ts215_205_S - 10
        Else
            ts215_205_S = ts215_205_S + 10
        End If

        ' Str holds the unit suffix and stays empty unless sen, so the DrawString calls that pass
        ' Str draw nothing when sen is False.
        Str = ""
        Select Case modori
            Case 0
                Str1 = sh
                If sen Then
                    Str = "cm"
                End If
                Str2 = Str1 & Str
                ' Half the pixel width of label plus unit at 15 pixels per character, used to
                ' center the text on the anchor; a length of 3 gives 22.5, which rounds half to
                ' even to 22.
                sabaix = Str2.Length / 2 * 15
                If write Then
                    ' Under binary string comparison, the range from "a" to just before "{"
                    ' matches text that starts with a lowercase a–z letter. Such labels use fntcc,
                    ' drawn 6 pixels higher, and move 20 pixels right for syurui 1 or left
                    ' otherwise.
                    If sh >= "a" And Str1 < "{" Then
                        If syurui = 1 Then
                            ts215_205_S = ts215_205_S + 20
                        Else
                            ts215_205_S = ts215_205_S - 20
                        End If
                        g4.DrawString(Str1, fntcc, Brushes.Black, ts215_205_S - sabaix, ts215_205_H - 18)
                        g4.DrawString(Str, fnt1, Brushes.Black, ts215_205_S - sabaix + Str1.Length * 15 + 2, ts215_205_H - 12)
                    Else
                        ' Other labels are drawn one character at a time at a 14-pixel pitch. A
                        ' "√" advances 5 extra pixels and records where its radicand starts, so
                        ' ls27 to ls25 spans the radicand plus 7 pixels. With several radicals,
                        ' only the last start is kept.
                        Str1 = sh
                        sab = ts215_205_S - sabaix
                        ls27 = 0
                        ls25 = 0
                        While Str1 <> ""
                            If Microsoft.VisualBasic.Left(Str1, 1) = "√" Then
                                g4.DrawString("√", fnt1, Brushes.Black, sab, ts215_205_H - 12)
                                sab = sab + 14 + 5
                                ls27 = sab
                            Else
                                g4.DrawString(Microsoft.VisualBasic.Left(Str1, 1), fnt1, Brushes.Black, sab, ts215_205_H - 12)
                                sab = sab + 14
                            End If
                            Str1 = Str1.Substring(1)
                        End While
                        ls25 = sab + 7

                        ' ls27 stays 0 when the text has no "√", so no overline is drawn.
                        If ls27 <> 0 Then
                            g4.DrawLine(pen2b, ls27, ts215_205_H - 12 + 2, ls25, ts215_205_H - 12 + 1)
                        End If
                        g4.DrawString(Str, fnt1, Brushes.Black, sab + 5, ts215_205_H - 12)
                    End If
                End If
                ' Every label mode returns TW / bai, rounded half to even into the Integer result.
                G4Senatai = TW / bai

            Case 1
                ' Math.Round also rounds half to even, so 2.5 gives "2". A numeric string sorts
                ' before "a", so the fnt1 branch below draws it.
                Str1 = Math.Round(TW / bai).ToString
                If sen Then
                    Str = "cm"
                End If
                Str2 = Str1 & Str
                sabaix = Str2.Length / 2 * 15
                If write Then
                    ' Unlike mode 0, this mode applies the 20-pixel nudge to every label.
                    If syurui = 1 Then
                        ts215_205_S = ts215_205_S + 20
                    Else
                        ts215_205_S = ts215_205_S - 20
                    End If
                    If Str1 >= "a" And Str1 < "{" Then
                        g4.DrawString(Str1, fntcc, Brushes.Black, ts215_205_S - sabaix, ts215_205_H - 18)
                        g4.DrawString(Str, fnt1, Brushes.Black, ts215_205_S - sabaix + Str1.Length * 15 + 2, ts215_205_H - 12)
                    Else
                        g4.DrawString(Str1, fnt1, Brushes.Black, ts215_205_S - sabaix, ts215_205_H - 12)
                        g4.DrawString(Str, fnt1, Brushes.Black, ts215_205_S - sabaix + Str1.Length * 15, ts215_205_H - 12)
                    End If
                End If
                G4Senatai = TW / bai

            Case 2
                Str1 = sh
                If sen Then
                    Str = "cm"
                End If
                Str2 = Str1 & Str
                sabaix = Str2.Length / 2 * 15

                If write Then
                    ' A leading "#" marks a fraction written as "#numerator/denominator#". Both
                    ' the "/" and a second "#" must be present: otherwise IndexOf returns -1, and
                    ' Left with a negative length raises ArgumentException. For "#2/3#", smx is
                    ' "2" and cmx is "3".
                    If Microsoft.VisualBasic.Left(Str1, 1) = "#" Then
                        Str1 = sh
                        ' sab is an unassigned local, so it starts at 0 here. As1y sits 9 pixels
                        ' above the anchor; the numerator is drawn about 13 pixels above it and
                        ' the denominator 11 below.
                        As1x = ts215_205_S - sabaix
                        As1y = ts215_205_H - 20 + 11
                        Str1 = Str1.Remove(0, 1) & " "
                        amx = Str1.IndexOf("/")
                        smx = Microsoft.VisualBasic.Left(Str1, amx)
                        Str1 = Str1.Remove(0, amx + 1) & "   　  "
                        amx = Str1.IndexOf("#")
                        cmx = Microsoft.VisualBasic.Left(Str1, amx)
                        Str1 = Str1.Remove(0, amx) & "    　 "
                        ' A numerator of "0" draws just "0", and a denominator of "1" draws only
                        ' the numerator. Neither case draws a bar, and both leave s215Lg at 0.
                        If smx = "0" Then
                            g4.DrawString("0", fnt1, Brushes.Black, As1x + sab, As1y)
                            sab = sab + 15
                            ls17 = ls17 + 1
                        ElseIf cmx = "1" Then
                            g4.DrawString(smx, fnt1, Brushes.Black, As1x + sab, As1y)
                            sab = sab + smx.Length * 15
                            ls17 = ls17 + smx.ToString.Length
                        ElseIf smx.ToString.Length < cmx.ToString.Length Then
                            smmx = (cmx.ToString.Length - smx.ToString.Length) * 7
                            g4.DrawString(smx.ToString, fnt1, Brushes.Black, As1x + sab + 5 + smmx, As1y - 13)
                            g4.DrawString(cmx.ToString, fnt1, Brushes.Black, As1x + sab + 5, 23 + As1y - 12)
                            s215Lg = cmx.ToString.Length * 13 + 5
                            g4.DrawLine(pen2b, As1x + sab + 5, 25 + As1y - 12, As1x + sab + s215Lg + 7, 25 + As1y - 12)
                            ls17 = ls17 + cmx.ToString.Length + 1
                        Else
                            ' When the numerator is at least as long, its characters are drawn
                            ' singly at 14 pixels, so a "√" can take 3 extra pixels and an
                            ' overline running to 5 pixels past the end. s215nn widens the bar by
                            ' 6 and nn215 shifts the denominator 2 pixels right. For "#2/3#" the
                            ' bar runs from As1x+5 to As1x+25.
                            smmx = (smx.ToString.Length - cmx.ToString.Length) * 7
                            xx1 = As1x + sab + 5
                            s215nn = 0
                            ARSx = 0
                            ARSy = 0
                            nn215 = 0
                            For Ln As Integer = 0 To smx.Length - 1
                                If smx.Substring(Ln, 1) = "√" Then
                                    g4.DrawString("√", fnt1, Brushes.Black, xx1, As1y - 12)
                                    ARSx = xx1 + 15 + 5
                                    xx1 = xx1 + 15 + 2
                                    s215nn = 6
                                    nn215 = 2
                                Else
                                    g4.DrawString(smx.Substring(Ln, 1), fnt1, Brushes.Black, xx1, As1y - 13)
                                    xx1 = xx1 + 14
                                End If
                            Next
                            If s215nn = 6 Then
                                ARSy = xx1 + 5
                                g4.DrawLine(pen2b, ARSx, As1y - 10, ARSy, As1y - 10)
                            End If
                            g4.DrawString(cmx.ToString, fnt1, Brushes.Black, As1x + sab + 5 + smmx + nn215, 23 + As1y - 12)
                            s215Lg = smx.ToString.Length * 13 + 5
                            g4.DrawLine(pen2b, As1x + sab + 5, 25 + As1y - 12, As1x + sab + s215Lg + 7 + s215nn, 25 + As1y - 12)
                        End If
                        ' The unit sits 5 pixels past the bar's right end, at the anchor's text
                        ' height rather than the fraction's.
                        If sen Then
                            g4.DrawString(Str, fnt1, Brushes.Black, As1x + sab + s215Lg + 7 + s215nn + 5, ts215_205_H - 12)
                        End If
                    Else
                        ' The same lowercase test as mode 0, but the anchor moves 10 pixels
                        ' instead of 20. The plain branch matches mode 0 except that the unit is
                        ' drawn only when sen.
                        If sh >= "a" And Str1 < "{" Then
                            If syurui = 1 Then
                                ts215_205_S = ts215_205_S + 20 - 10
                            Else
                                ts215_205_S = ts215_205_S - 20 + 10
                            End If
                            g4.DrawString(Str1, fntcc, Brushes.Black, ts215_205_S - sabaix, ts215_205_H - 18)
                            g4.DrawString(Str, fnt1, Brushes.Black, ts215_205_S - sabaix + Str1.Length * 15 + 2, ts215_205_H - 12)
                        Else
                            Str1 = sh
                            sab = ts215_205_S - sabaix
                            ls27 = 0
                            ls25 = 0
                            While Str1 <> ""
                                If Microsoft.VisualBasic.Left(Str1, 1) = "√" Then
                                    g4.DrawString("√", fnt1, Brushes.Black, sab, ts215_205_H - 12)
                                    sab = sab + 14 + 5
                                    ls27 = sab
                                Else
                                    g4.DrawString(Microsoft.VisualBasic.Left(Str1, 1), fnt1, Brushes.Black, sab, ts215_205_H - 12)
                                    sab = sab + 14
                                End If
                                Str1 = Str1.Substring(1)
                            End While
                            ls25 = sab + 7

                            If ls27 <> 0 Then
                                g4.DrawLine(pen2b, ls27, ts215_205_H - 12 + 2, ls25, ts215_205_H - 12 + 1)
                            End If
                            If sen Then
                                g4.DrawString(Str, fnt1, Brushes.Black, sab + 5, ts215_205_H - 12)
                            End If
                        End If
                    End If
                End If
                G4Senatai = TW / bai

            Case 3
                ' Same as mode 1 but without the 20-pixel nudge, so the number stays at the anchor
                ' after the fixed 10-pixel shift.
                Str1 = Math.Round(TW / bai).ToString
                If sen Then
                    Str = "cm"
                End If
                Str2 = Str1 & Str
                sabaix = Str2.Length / 2 * 15
                If write Then
                    If Str1 >= "a" And Str1 < "{" Then
                        g4.DrawString(Str1, fntcc, Brushes.Black, ts215_205_S - sabaix, ts215_205_H - 18)
                        g4.DrawString(Str, fnt1, Brushes.Black, ts215_205_S - sabaix + Str1.Length * 15 + 2, ts215_205_H - 12)
                    Else
                        g4.DrawString(Str1, fnt1, Brushes.Black, ts215_205_S - sabaix, ts215_205_H - 12)
                        g4.DrawString(Str, fnt1, Brushes.Black, ts215_205_S - sabaix + Str1.Length * 15, ts215_205_H - 12)
                    End If
                End If
                G4Senatai = TW / bai

        End Select
        ' The eight points run A, three points near A, three near B, then B. A tension of 0.2
        ' keeps the spline close to the straight segments between them. The curve is drawn for
        ' every modori, including unlisted ones.
        If write Then
            a(0) = New Point(ax, ay)
            a(1) = New Point(Aqx, Aqy)
            a(2) = New Point(Ls205x, Ls205y)
            a(3) = New Point(Ls215x, Ls215y)
            a(4) = New Point(Ls225x, Ls225y)
            a(5) = New Point(Ls230x, Ls230y)
            a(6) = New Point(Ls235x, Ls235y)
            a(7) = New Point(bx, by)
            g4.DrawCurve(npen, a, 0.2)
        End If
        Return G4Senatai
    End Function

End Class
