' Draws a bowed arc between two points and places a text label just outside the arc's bulge. Both
' methods build the same geometry: a direction angle from a to b, the chord length split into
' sevenths, and a fan of points turned off the chord by small angles. The arc bulges to one side
' when syurui is 1 and to the mirror side otherwise. senho3 always draws with a solid pen. Senatai
' draws dashed, picks its label format from modori, can skip drawing when write is False, and
' returns a length. Both draw through the form's g, fonts and pens.
Partial Public Class Form91
    Inherits Form

    ''' <summary>
    ''' A bai of zero or below labels the arc with sh as given. A positive bai labels it with the
    ''' chord length divided by bai, rounded. When sen is True, "cm" is appended to the label.
    ''' </summary>
    Public Sub senho3(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean)
        Dim rad1, rad2 As Single, rad3 As Integer, aBC As String, tx As String
        Dim bx1, by1, bx2, by2, bx3, by3 As Integer
        Dim cx1, cy1, cx2, cy2, cx3, cy3, cx4, cy4, aaX1, aaY1, aaX2, aaY2 As Integer
        ' rad0 is the direction from a to b in degrees. The angle follows screen axes, so a
        ' positive turn from rad0 runs clockwise on screen.
        Dim rad0 As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim L0 As Integer = CInt(Math.Sqrt(Math.Pow(ax - bx, 2) + Math.Pow(ay - by, 2)))
        ' L3, L4 and L5 sit at 1/7, 2/7 and 3/7 of the chord length. For example, L0 = 700 gives
        ' 100, 200 and 300.
        Dim L3 As Integer = Math.Round(L0 / 7)
        Dim L4 As Integer = Math.Round(L0 * 2 / 7)
        Dim L5 As Integer = Math.Round(L0 * 3 / 7)

        ' Each turn angle is the angle whose tangent is 80/L0 (or 110/L0), so the sideways offset
        ' stays near constant as the chord grows. For L0 = 700, rad1 is about 6.5° and rad2 about
        ' 8.9°. The point at 3/7 then sits about 34 px off the chord, and the label anchor about
        ' 47 px off.
        rad1 = Math.Abs(Math.Atan2(80, L0) * 180 / Math.PI)
        rad2 = Math.Abs(Math.Atan2(110, L0) * 180 / Math.PI)
        ' Both branches are mirror images: only the sign of the turn angle changes. The three
        ' points near a turn by 1.3, 1.2 and 1.0 times rad1 at 1/7, 2/7 and 3/7. This keeps the
        ' arc steeper near the ends.
        If syurui = 1 Then
            bx1 = ax + L3 * Math.Cos((rad0 + rad1 * 1.3) / 180 * Math.PI)
            by1 = ay + L3 * Math.Sin((rad0 + rad1 * 1.3) / 180 * Math.PI)
            bx2 = ax + L4 * Math.Cos((rad0 + rad1 * 1.2) / 180 * Math.PI)
            by2 = ay + L4 * Math.Sin((rad0 + rad1 * 1.2) / 180 * Math.PI)
            bx3 = ax + L5 * Math.Cos((rad0 + rad1 * 1) / 180 * Math.PI)
            by3 = ay + L5 * Math.Sin((rad0 + rad1 * 1) / 180 * Math.PI)
            ' The c points are measured back from b, along rad0 + 180, with the opposite turn. cx1
            ' is the 3/7 point nearest the middle and cx3 the 1/7 point nearest b.
            cx1 = bx + L5 * Math.Cos((180 + rad0 - rad1 * 1) / 180 * Math.PI)
            cy1 = by + L5 * Math.Sin((180 + rad0 - rad1 * 1) / 180 * Math.PI)
            cx2 = bx + L4 * Math.Cos((180 + rad0 - rad1 * 1.2) / 180 * Math.PI)
            cy2 = by + L4 * Math.Sin((180 + rad0 - rad1 * 1.2) / 180 * Math.PI)
            cx3 = bx + L3 * Math.Cos((180 + rad0 - rad1 * 1.3) / 180 * Math.PI)
            cy3 = by + L3 * Math.Sin((180 + rad0 - rad1 * 1.3) / 180 * Math.PI)
            ' These two points use the wider angle rad2. They are used only to find the label
            ' anchor, so the label lands outside the drawn arc rather than on it.
            aaX1 = ax + L5 * Math.Cos((rad0 + rad2 * 1) / 180 * Math.PI)
            aaY1 = ay + L5 * Math.Sin((rad0 + rad2 * 1) / 180 * Math.PI)
            aaX2 = bx + L5 * Math.Cos((180 + rad0 - rad2 * 1) / 180 * Math.PI)
            aaY2 = by + L5 * Math.Sin((180 + rad0 - rad2 * 1) / 180 * Math.PI)
        Else
            bx1 = ax + L3 * Math.Cos((rad0 - rad1 * 1.3) / 180 * Math.PI)
            by1 = ay + L3 * Math.Sin((rad0 - rad1 * 1.3) / 180 * Math.PI)
            bx2 = ax + L4 * Math.Cos((rad0 - rad1 * 1.2) / 180 * Math.PI)
            by2 = ay + L4 * Math.Sin((rad0 - rad1 * 1.2) / 180 * Math.PI)
            bx3 = ax + L5 * Math.Cos((rad0 - rad1 * 1) / 180 * Math.PI)
            by3 = ay + L5 * Math.Sin((rad0 - rad1 * 1) / 180 * Math.PI)
            cx1 = bx + L5 * Math.Cos((180 + rad0 + rad1 * 1) / 180 * Math.PI)
            cy1 = by + L5 * Math.Sin((180 + rad0 + rad1 * 1) / 180 * Math.PI)
            cx2 = bx + L4 * Math.Cos((180 + rad0 + rad1 * 1.2) / 180 * Math.PI)
            cy2 = by + L4 * Math.Sin((180 + rad0 + rad1 * 1.2) / 180 * Math.PI)
            cx3 = bx + L3 * Math.Cos((180 + rad0 + rad1 * 1.3) / 180 * Math.PI)
            cy3 = by + L3 * Math.Sin((180 + rad0 + rad1 * 1.3) / 180 * Math.PI)
            aaX1 = ax + L5 * Math.Cos((rad0 - rad2 * 1) / 180 * Math.PI)
            aaY1 = ay + L5 * Math.Sin((rad0 - rad2 * 1) / 180 * Math.PI)
            aaX2 = bx + L5 * Math.Cos((180 + rad0 + rad2 * 1) / 180 * Math.PI)
            aaY2 = by + L5 * Math.Sin((180 + rad0 + rad2 * 1) / 180 * Math.PI)
        End If
        ' Assigning the midpoint to Integer rounds it, which gives the label anchor at mid-chord,
        ' beyond the bulge.
        cx4 = (aaX1 + aaX2) / 2
        cy4 = (aaY1 + aaY2) / 2
        tx = ""
        If bai <= 0 Then
            aBC = sh
            If sen Then tx = "cm"
            aBC = aBC & tx
            ' rad3 estimates half the label width at 15 px per character. For example, "12cm" has
            ' 4 characters and gives 30, which centres the text on cx4.
            rad3 = Math.Round(aBC.Length / 2 * 15)

            ' Under the default binary comparison, this test is true for labels whose first
            ' character is a lowercase letter, since "{" follows "z". Those labels use fntcc and
            ' sit 20 px above the anchor instead of 12.
            If aBC >= "a" And "{" > aBC Then
                g.DrawString(aBC, fntcc, Brushes.Black, cx4 - rad3, cy4 - 20)
            Else
                g.DrawString(aBC, fnt1, Brushes.Black, cx4 - rad3, cy4 - 12)
            End If
        Else
            aBC = Math.Round(L0 / bai).ToString
            If sen Then tx = "cm"
            aBC = aBC & tx
            rad3 = Math.Round(aBC.Length / 2 * 15)

            If aBC >= "a" And "{" > aBC Then
                g.DrawString(aBC, fntcc, Brushes.Black, cx4 - rad3, cy4 - 20)
            Else
                g.DrawString(aBC, fnt1, Brushes.Black, cx4 - rad3, cy4 - 12)
            End If
        End If
        ' The eight points run a, the 1/7, 2/7 and 3/7 points from a, then the 3/7, 2/7 and 1/7
        ' points from b, then b. Tension 0.2 makes the cardinal spline only slightly rounded
        ' between these points.
        Dim yen(7) As Point
        yen(0) = New Point(ax, ay) : yen(1) = New Point(bx1, by1) : yen(2) = New Point(bx2, by2) : yen(3) = New Point(bx3, by3)
        yen(4) = New Point(cx1, cy1) : yen(5) = New Point(cx2, cy2) : yen(6) = New Point(cx3, cy3) : yen(7) = New Point(bx, by)
        g.DrawCurve(pen1b, yen, 0.2)

    End Sub
    ''' <summary>
    ''' Same arc geometry as senho3, but the 1/7 points turn by 1.5 times rad1. modori picks the
    ''' label: 0 is sh as text, 1 and 3 are the rounded chord length over bai, and 2 is sh, with
    ''' "#numerator/denominator#" drawn as a stacked fraction. Cases 0 and 1 return the length over
    ''' bai; cases 2 and 3 return the raw rounded chord length. With write False, nothing is drawn
    ''' but the return value is still computed.
    ''' </summary>
    Public Function Senatai(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer
        Dim rad0, rad1, rad2 As Single, aBC, tx, aBC1 As String
        Dim bx1, by1, bx2, by2, bx3, by3, bx4, by4, bx5, by5 As Integer, lx1, lx2, lx3 As Integer
        Dim cx1, cy1, cx2, cy2, cx3, cy3, cx4, cy4 As Integer
        Dim L1, L2, L3, L4, L5, L11 As Integer, kBC As Integer, rad3 As Integer
        ' c1x and c1y are the chord midpoint, used below to push a label that lands too close to
        ' the chord.
        Dim c1x As Integer = (ax + bx) / 2
        Dim c1y As Integer = (ay + by) / 2

        ' This changes the dash pattern on the form's npen object itself, so the pattern stays set
        ' for any later drawing with npen, even when write is False.
        npen.DashPattern = {4, 4, 4, 4}
        rad0 = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        L1 = CInt(Math.Sqrt(Math.Pow(ax - bx, 2) + Math.Pow(ay - by, 2)))
        L2 = Math.Round(L1 / 7)
        L3 = Math.Round(L1 * 2 / 7)
        L4 = Math.Round(L1 * 3 / 7)

        rad1 = Math.Abs(Math.Atan2(80, L1) * 180 / Math.PI)
        rad2 = Math.Abs(Math.Atan2(110, L1) * 180 / Math.PI)
        If syurui = 1 Then
            bx1 = ax + L2 * Math.Cos((rad0 + rad1 * 1.5) / 180 * Math.PI)
            by1 = ay + L2 * Math.Sin((rad0 + rad1 * 1.5) / 180 * Math.PI)
            bx2 = ax + L3 * Math.Cos((rad0 + rad1 * 1.2) / 180 * Math.PI)
            by2 = ay + L3 * Math.Sin((rad0 + rad1 * 1.2) / 180 * Math.PI)
            bx3 = ax + L4 * Math.Cos((rad0 + rad1 * 1) / 180 * Math.PI)
            by3 = ay + L4 * Math.Sin((rad0 + rad1 * 1) / 180 * Math.PI)
            bx4 = bx + L4 * Math.Cos((180 + rad0 - rad1 * 1) / 180 * Math.PI)
            by4 = by + L4 * Math.Sin((180 + rad0 - rad1 * 1) / 180 * Math.PI)
            bx5 = bx + L3 * Math.Cos((180 + rad0 - rad1 * 1.2) / 180 * Math.PI)
            by5 = by + L3 * Math.Sin((180 + rad0 - rad1 * 1.2) / 180 * Math.PI)
            cx1 = bx + L2 * Math.Cos((180 + rad0 - rad1 * 1.5) / 180 * Math.PI)
            cy1 = by + L2 * Math.Sin((180 + rad0 - rad1 * 1.5) / 180 * Math.PI)
            cx2 = ax + L4 * Math.Cos((rad0 + rad2 * 1) / 180 * Math.PI)
            cy2 = ay + L4 * Math.Sin((rad0 + rad2 * 1) / 180 * Math.PI)
            cx3 = bx + L4 * Math.Cos((180 + rad0 - rad2 * 1) / 180 * Math.PI)
            cy3 = by + L4 * Math.Sin((180 + rad0 - rad2 * 1) / 180 * Math.PI)
        Else
            bx1 = ax + L2 * Math.Cos((rad0 - rad1 * 1.5) / 180 * Math.PI)
            by1 = ay + L2 * Math.Sin((rad0 - rad1 * 1.5) / 180 * Math.PI)
            bx2 = ax + L3 * Math.Cos((rad0 - rad1 * 1.2) / 180 * Math.PI)
            by2 = ay + L3 * Math.Sin((rad0 - rad1 * 1.2) / 180 * Math.PI)
            bx3 = ax + L4 * Math.Cos((rad0 - rad1 * 1) / 180 * Math.PI)
            by3 = ay + L4 * Math.Sin((rad0 - rad1 * 1) / 180 * Math.PI)
            bx4 = bx + L4 * Math.Cos((180 + rad0 + rad1 * 1) / 180 * Math.PI)
            by4 = by + L4 * Math.Sin((180 + rad0 + rad1 * 1) / 180 * Math.PI)
            bx5 = bx + L3 * Math.Cos((180 + rad0 + rad1 * 1.2) / 180 * Math.PI)
            by5 = by + L3 * Math.Sin((180 + rad0 + rad1 * 1.2) / 180 * Math.PI)
            cx1 = bx + L2 * Math.Cos((180 + rad0 + rad1 * 1.5) / 180 * Math.PI)
            cy1 = by + L2 * Math.Sin((180 + rad0 + rad1 * 1.5) / 180 * Math.PI)
            cx2 = ax + L4 * Math.Cos((rad0 - rad2 * 1) / 180 * Math.PI)
            cy2 = ay + L4 * Math.Sin((rad0 - rad2 * 1) / 180 * Math.PI)
            cx3 = bx + L4 * Math.Cos((180 + rad0 + rad2 * 1) / 180 * Math.PI)
            cy3 = by + L4 * Math.Sin((180 + rad0 + rad2 * 1) / 180 * Math.PI)
        End If
        ' The label anchor is the midpoint of the two rad2 points, as in senho3.
        cx4 = (cx2 + cx3) / 2
        cy4 = (cy2 + cy3) / 2
        ' When the anchor lies within about 31.6 px of the chord midpoint (squared distance under
        ' 1000), only its x offset is stretched by 1.8. Example: a=(0,0), b=(0,70) gives an anchor
        ' of (-25,35) and a midpoint of (0,35), so cx4 becomes -45. A horizontal chord has zero x
        ' offset here, so it is not moved.
        If Math.Pow(cx4 - c1x, 2) + Math.Pow(cy4 - c1y, 2) < 1000 Then
            cx4 = (cx4 - c1x) * 1.8 + c1x
        End If
        ' This shifts the label a further 10 px toward the bulge side, so the example above ends
        ' at -55.
        If syurui = 1 Then
            cx4 = cx4 - 10
        Else
            cx4 = cx4 + 10
        End If
        tx = ""
        Select Case modori
            Case 0
                aBC = sh
                If sen Then tx = "cm"
                aBC1 = (aBC & tx)
                rad3 = Math.Round(aBC1.Length / 2 * 15)

                If write Then
                    ' A label starting with a lowercase letter moves 20 px further out and is
                    ' drawn in fntcc. The unit follows in fnt1, 15 px per label character plus 2.
                    If sh >= "a" And "{" > aBC Then
                        If syurui = 1 Then
                            cx4 = cx4 + 20
                        Else
                            cx4 = cx4 - 20
                        End If
                        g.DrawString(aBC, fntcc, Brushes.Black, cx4 - rad3, cy4 - 18)
                        g.DrawString(tx, fnt1, Brushes.Black, cx4 - rad3 + aBC.Length * 15 + 2, cy4 - 12)

                    Else
                        ' The text is drawn one character at a time, each advancing 14 px. The
                        ' loop drops the first character after drawing it, so the loop runs
                        ' exactly Length times.
                        aBC = sh
                        lx1 = cx4 - rad3
                        lx2 = 0
                        kBC = 0
                        For iBC = 1 To aBC.Length
                            ' "√" advances 19 px, and lx2 records where the radicand starts so an
                            ' overline can be drawn over the rest.
                            If Strings.Left(aBC, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, lx1, cy4 - 12)
                                lx1 = lx1 + 14 + 5
                                lx2 = lx1
                            Else
                                g.DrawString(Strings.Left(aBC, 1), fnt1, Brushes.Black, lx1, cy4 - 12)
                                lx1 = lx1 + 14
                            End If
                            aBC = aBC.Substring(1)
                        Next
                        ' The overline runs from just after the last "√" to 7 px past the final
                        ' character. For example, sh="√2" with sen gives rad3 = 30. The line then
                        ' spans cx4-11 to cx4+10, and "cm" starts at cx4+8.
                        kBC = lx1 + 7
                        ' lx2 is converted to Boolean here, so the line is drawn when lx2 is
                        ' nonzero, that is, when a "√" was seen.
                        If lx2 Then
                            g.DrawLine(pen2b, lx2, cy4 - 12 + 2, kBC, cy4 - 12 + 1)
                        End If
                        g.DrawString(tx, fnt1, Brushes.Black, lx1 + 5, cy4 - 12)
                    End If
                End If
                ' bai must be nonzero here. L1/bai is a Double division, and converting Infinity
                ' or NaN to Integer raises OverflowException.
                Senatai = Math.Round(L1 / bai)
            Case 1   '補助として表記(bai以上　）
                aBC = Math.Round(L1 / bai).ToString
                If sen Then tx = "cm"
                aBC1 = (aBC & tx)
                rad3 = Math.Round(aBC1.Length / 2 * 15)
                If write Then
                    ' The numeric label sits 20 px further out than the base anchor on the bulge
                    ' side. Digits sort below "a", so the plain fnt1 branch handles ordinary
                    ' numbers.
                    If syurui = 1 Then
                        cx4 = cx4 + 20
                    Else
                        cx4 = cx4 - 20
                    End If
                    If aBC >= "a" And "{" > aBC Then
                        g.DrawString(aBC, fntcc, Brushes.Black, cx4 - rad3, cy4 - 18)
                        g.DrawString(tx, fnt1, Brushes.Black, cx4 - rad3 + aBC.Length * 15 + 2, cy4 - 12)

                    Else
                        g.DrawString(aBC, fnt1, Brushes.Black, cx4 - rad3, cy4 - 12)
                        g.DrawString(tx, fnt1, Brushes.Black, cx4 - rad3 + aBC.Length * 15, cy4 - 12)
                    End If
                End If
                Senatai = Math.Round(L1 / bai)
            Case 2    '分数表記
                aBC = sh
                If sen Then tx = "cm"
                aBC1 = (aBC & tx)
                rad3 = Math.Round(aBC1.Length / 2 * 15)


                If write Then
                    ' sh must hold a "/" and a second "#" after it. Otherwise IndexOf returns -1
                    ' and Strings.Left throws on the negative length. For "#3/4#", bbb1 becomes
                    ' "3" and bb1 becomes "4".
                    If Strings.Left(sh, 1) = "#" Then
                        aBC = sh
                        lx1 = cx4 - rad3
                        ' L11 is cy4 - 9. The numerator is drawn near L11 - 13, the denominator at
                        ' L11 + 11, and the bar at L11 + 13.
                        L11 = cy4 - 20 + 11
                        ' The padding appended after each Remove keeps the later IndexOf and Left
                        ' calls working on a string that never runs short.
                        aBC = aBC.Remove(0, 1) & " "
                        Dim L9 As Integer = aBC.IndexOf("/")
                        Dim bbb1 As String = Strings.Left(aBC, L9)
                        aBC = aBC.Remove(0, L9 + 1) & "   　  "
                        L9 = aBC.IndexOf("#")
                        Dim bb1 As String = Strings.Left(aBC, L9)
                        aBC = aBC.Remove(0, L9) & "    　 "
                        ' A zero numerator draws just "0", and a denominator of "1" draws the
                        ' numerator as a whole number. In both cases lx3 stays 0, so the unit
                        ' follows right after the text.
                        If bbb1 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, lx1 + lx2, L11)
                            lx2 = lx2 + 15
                            kBC = kBC + 1
                        Else
                            If bb1 = "1" Then
                                g.DrawString(bbb1, fnt1, Brushes.Black, lx1 + lx2, L11)
                                lx2 = lx2 + bbb1.Length * 15
                                kBC = kBC + bbb1.ToString.Length
                            Else
                                ' A shorter numerator is shifted right by 7 px (half a character)
                                ' per extra denominator digit, to centre it over the denominator.
                                If bbb1.ToString.Length < bb1.ToString.Length Then       '(分子<分母)
                                    Dim sa1 As Integer = (bb1.ToString.Length - bbb1.ToString.Length) * 7
                                    g.DrawString(bbb1.ToString, fnt1, Brushes.Black, lx1 + lx2 + 5 + sa1, L11 - 13)
                                    g.DrawString(bb1.ToString, fnt1, Brushes.Black, lx1 + lx2 + 5, 23 + L11 - 12)
                                    ' The bar is 13 px per denominator digit plus 7, so "1/12"
                                    ' gives 33 px. The unit text then follows 5 px past the end
                                    ' of the bar.
                                    lx3 = bb1.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, lx1 + lx2 + 5, 25 + L11 - 12, lx1 + lx2 + lx3 + 7, 25 + L11 - 12)
                                    kBC = kBC + bb1.ToString.Length + 1
                                Else                                                     '(分子≧分母)
                                    ' The numerator is drawn character by character at 14 px, and
                                    ' the denominator is centred under it using 7 px per extra
                                    ' numerator character. A "√" advances 17 px and starts its
                                    ' overline 20 px after the sign. It also sets L5 = 6 to widen
                                    ' the bar and L6 = 2 to nudge the denominator.
                                    Dim sa1 As Integer = (bbb1.ToString.Length - bb1.ToString.Length) * 7
                                    Dim L7, L8, L6 As Integer
                                    Dim sa2 As Integer = lx1 + lx2 + 5
                                    L5 = 0
                                    For i As Integer = 0 To bbb1.Length - 1
                                        If bbb1.Substring(i, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, sa2, L11 - 12)
                                            L7 = sa2 + 15 + 5
                                            sa2 = sa2 + 15 + 2
                                            L5 = 6
                                            L6 = 2
                                        Else
                                            g.DrawString(bbb1.Substring(i, 1), fnt1, Brushes.Black, sa2, L11 - 13)
                                            sa2 = sa2 + 14
                                        End If
                                    Next
                                    ' The radicand overline ends 5 px past the last numerator
                                    ' character.
                                    If L5 = 6 Then
                                        L8 = sa2 + 5
                                        g.DrawLine(pen2b, L7, L11 - 10, L8, L11 - 10)
                                    End If
                                    g.DrawString(bb1.ToString, fnt1, Brushes.Black, lx1 + lx2 + 5 + sa1 + L6, 23 + L11 - 12)
                                    ' The bar is 13 px per numerator character plus 7, widened by
                                    ' L5. For "#3/4#" the bar runs from lx1+5 to lx1+25, and "cm"
                                    ' lands at lx1+30.
                                    lx3 = bbb1.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, lx1 + lx2 + 5, 25 + L11 - 12, lx1 + lx2 + lx3 + 7 + L5, 25 + L11 - 12)
                                End If
                            End If
                        End If
                        ' The unit is placed after the bar's right end plus 5 px. lx3 and L5 are 0
                        ' unless a bar was drawn.
                        If sen Then g.DrawString(tx, fnt1, Brushes.Black, lx1 + lx2 + lx3 + 7 + L5 + 5, cy4 - 12)
                    Else
                        ' Here the lowercase case nets no sideways shift, because the ±10 here
                        ' cancels the earlier ∓10.
                        If aBC >= "a" And "{" > aBC Then
                            If syurui = 1 Then
                                cx4 = cx4 + 20 - 10
                            Else
                                cx4 = cx4 - 20 + 10
                            End If
                            g.DrawString(aBC, fntcc, Brushes.Black, cx4 - rad3, cy4 - 18)
                            g.DrawString(tx, fnt1, Brushes.Black, cx4 - rad3 + aBC.Length * 15 + 2, cy4 - 12)

                        Else
                            aBC = sh
                            lx1 = cx4 - rad3
                            lx2 = 0
                            kBC = 0
                            For iBC = 1 To aBC.Length
                                If Strings.Left(aBC, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, lx1, cy4 - 12)
                                    lx1 = lx1 + 14 + 5
                                    lx2 = lx1
                                Else
                                    g.DrawString(Strings.Left(aBC, 1), fnt1, Brushes.Black, lx1, cy4 - 12)
                                    lx1 = lx1 + 14
                                End If
                                aBC = aBC.Substring(1)
                            Next
                            kBC = lx1 + 7
                            If lx2 Then
                                g.DrawLine(pen2b, lx2, cy4 - 12 + 2, kBC, cy4 - 12 + 1)
                            End If
                            If sen Then g.DrawString(tx, fnt1, Brushes.Black, lx1 + 5, cy4 - 12)
                        End If
                    End If
                End If
                ' Cases 2 and 3 return the rounded chord length itself, not divided by bai.
                Senatai = Math.Round(L1)
            Case 3    '整数
                ' Case 3 still divides by bai for its label text, so bai must be nonzero here too.
                aBC = Math.Round(L1 / bai).ToString
                If sen Then tx = "cm"
                aBC1 = (aBC & tx)
                rad3 = Math.Round(aBC1.Length / 2 * 15)
                If write Then

                    If aBC >= "a" And "{" > aBC Then
                        g.DrawString(aBC, fntcc, Brushes.Black, cx4 - rad3, cy4 - 18)
                        g.DrawString(tx, fnt1, Brushes.Black, cx4 - rad3 + aBC.Length * 15 + 2, cy4 - 12)

                    Else
                        g.DrawString(aBC, fnt1, Brushes.Black, cx4 - rad3, cy4 - 12)
                        g.DrawString(tx, fnt1, Brushes.Black, cx4 - rad3 + aBC.Length * 15, cy4 - 12)
                    End If
                End If
                Senatai = Math.Round(L1)
        End Select

        ' The same eight-point spline as senho3, drawn dashed with npen and only when write is
        ' True.
        If write Then
            Dim yen(7) As Point

            yen(0) = New Point(ax, ay) : yen(1) = New Point(bx1, by1) : yen(2) = New Point(bx2, by2) : yen(3) = New Point(bx3, by3)
            yen(4) = New Point(bx4, by4) : yen(5) = New Point(bx5, by5) : yen(6) = New Point(cx1, cy1) : yen(7) = New Point(bx, by)
            g.DrawCurve(npen, yen, 0.2)
        End If
    End Function

End Class
