' Draws a dashed, bowed arc between two points on the form's Graphics pg and labels it with a
' length or a given text, returning the straight-line length divided by a scale. The steps run in
' a fixed order. First it computes the arc's eight control points and a label anchor from the
' segment's angle and length. Then it draws the label according to the mode, and last it strokes
' the curve. It uses the form-level pg, npen, pen2b, fnt1 and fntcc, which must exist before the
' call, and it permanently changes npen's dash pattern.
Imports System.Windows.Forms
Partial Public Class Form86
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' syurui = 1 bows the arc to one side and any other value bows it to the other. modori picks
    ''' the label: 0 or 2 draw sh, and 1 or 3 draw the rounded length divided by bai. sen appends
    ''' "cm". write = False draws nothing but still returns the value. Any modori outside 0–3 draws
    ''' no label and returns 0. bai must be nonzero, because dividing by zero gives Infinity and its
    ''' conversion to Integer overflows.
    ''' </summary>
    Public Function GSenatai(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer
        Dim kaku, kana, owari As Single
        Dim wr, wr1, wr3, wrs As String
        Dim ax1, pax1, ax2, pax2, ax3, pax3, ax4, pax4, bx1, pbx1, bx2, pbx2, bx3, pbx3, bx4, pbx4, bw, bws, bw1, bw2 As Integer
        Dim ax5, pax5, ax6, pax6, bx5, pbx5, bx6, pbx6 As Integer
        Dim mx, my, mx2, my2, mx3, my3 As Integer
        Dim gensyou, bunsi As String
        Dim hirosa, kenbo, haiti As Integer
        Dim ten, sen1, sen2, w4 As Integer
        Dim i, k, l, mojisu, hasen, sum, rai, tas, ten5p, larec, larel As Integer
        Dim rainiti, raitie As Integer
        Dim Kx1, Kx2, Kx1k, Ky1, Ky2, Ky1k As Integer

        ' Integer midpoint of the chord, used later to tell whether the label anchor sits too
        ' close to the segment.
        Kx1 = (ax + bx) / 2
        Ky1 = (ay + by) / 2
        ' Sets the dash pattern even when write is False, so the change to the shared pen happens
        ' on every call.
        npen.DashPattern = New Single() {4, 4, 4, 4}

        'x軸に対しての角度を求める
        kaku = (Math.Atan2(by - ay, bx - ax)) * 180 / Math.PI
        ' Chord length truncated to Integer. sen1, sen2 and w4 below split it into 1/7, 2/7 and
        ' 3/7 along the chord.
        bw = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        sen1 = bw / 7
        sen2 = bw * 2 / 7
        w4 = bw * 3 / 7
        ' The bow angles shrink as the chord grows, so long arcs bulge relatively less. For
        ' example, bw = 100 gives kana ≈ 38.7° and owari ≈ 47.7°.
        kana = Math.Abs(Math.Atan2(80, bw) * 180 / Math.PI)
        owari = Math.Abs(Math.Atan2(110, bw) * 180 / Math.PI)

        ' Three points leave a at widening angles (1.5, 1.2 and 1.0 × kana) and three mirror them
        ' from b, measured from the reverse direction 180 + kaku. This keeps all six points on one
        ' side of the chord. The else branch flips every sign to bow the arc the other way.
        If syurui = 1 Then
            ax1 = ax + sen1 * Math.Cos((kaku + kana * 1.5) / 180 * Math.PI)
            pax1 = ay + sen1 * Math.Sin((kaku + kana * 1.5) / 180 * Math.PI)
            ax2 = ax + sen2 * Math.Cos((kaku + kana * 1.2) / 180 * Math.PI)
            pax2 = ay + sen2 * Math.Sin((kaku + kana * 1.2) / 180 * Math.PI)
            ax3 = ax + w4 * Math.Cos((kaku + kana * 1) / 180 * Math.PI)
            pax3 = ay + w4 * Math.Sin((kaku + kana * 1) / 180 * Math.PI)
            bx1 = bx + w4 * Math.Cos((180 + kaku - kana * 1) / 180 * Math.PI)
            pbx1 = by + w4 * Math.Sin((180 + kaku - kana * 1) / 180 * Math.PI)
            bx2 = bx + sen2 * Math.Cos((180 + kaku - kana * 1.2) / 180 * Math.PI)
            pbx2 = by + sen2 * Math.Sin((180 + kaku - kana * 1.2) / 180 * Math.PI)
            bx3 = bx + sen1 * Math.Cos((180 + kaku - kana * 1.5) / 180 * Math.PI)
            pbx3 = by + sen1 * Math.Sin((180 + kaku - kana * 1.5) / 180 * Math.PI)
            ' ax5 and bx5 use the larger owari angle at 3/7 of the chord, so their midpoint lies
            ' beyond the curve's bulge, where the label will go.
            ax5 = ax + w4 * Math.Cos((kaku + owari * 1) / 180 * Math.PI)
            pax5 = ay + w4 * Math.Sin((kaku + owari * 1) / 180 * Math.PI)
            bx5 = bx + w4 * Math.Cos((180 + kaku - owari * 1) / 180 * Math.PI)
            pbx5 = by + w4 * Math.Sin((180 + kaku - owari * 1) / 180 * Math.PI)
        Else
            ax1 = ax + sen1 * Math.Cos((kaku - kana * 1.5) / 180 * Math.PI)
            pax1 = ay + sen1 * Math.Sin((kaku - kana * 1.5) / 180 * Math.PI)
            ax2 = ax + sen2 * Math.Cos((kaku - kana * 1.2) / 180 * Math.PI)
            pax2 = ay + sen2 * Math.Sin((kaku - kana * 1.2) / 180 * Math.PI)
            ax3 = ax + w4 * Math.Cos((kaku - kana * 1) / 180 * Math.PI)
            pax3 = ay + w4 * Math.Sin((kaku - kana * 1) / 180 * Math.PI)
            bx1 = bx + w4 * Math.Cos((180 + kaku + kana * 1) / 180 * Math.PI)
            pbx1 = by + w4 * Math.Sin((180 + kaku + kana * 1) / 180 * Math.PI)
            bx2 = bx + sen2 * Math.Cos((180 + kaku + kana * 1.2) / 180 * Math.PI)
            pbx2 = by + sen2 * Math.Sin((180 + kaku + kana * 1.2) / 180 * Math.PI)
            bx3 = bx + sen1 * Math.Cos((180 + kaku + kana * 1.5) / 180 * Math.PI)
            pbx3 = by + sen1 * Math.Sin((180 + kaku + kana * 1.5) / 180 * Math.PI)
            ax5 = ax + w4 * Math.Cos((kaku - owari * 1) / 180 * Math.PI)
            pax5 = ay + w4 * Math.Sin((kaku - owari * 1) / 180 * Math.PI)
            bx5 = bx + w4 * Math.Cos((180 + kaku + owari * 1) / 180 * Math.PI)
            pbx5 = by + w4 * Math.Sin((180 + kaku + owari * 1) / 180 * Math.PI)
        End If
        ' The label anchor is the midpoint of the two owari points.
        ax6 = (ax5 + bx5) / 2
        pax6 = (pax5 + pbx5) / 2
        ' If the anchor lies within about 31.6 px of the chord midpoint (squared distance < 1000),
        ' only its x offset is stretched by 1.8. The y value stays as it is.
        If ((ax6 - Kx1) ^ 2 + (pax6 - Ky1) ^ 2) < 1000 Then
            ax6 = (ax6 - Kx1) * 1.8 + Kx1
        End If
        ' Nudges the label 10 px further toward the bowed side.
        If syurui = 1 Then
            ax6 = ax6 - 10
        Else
            ax6 = ax6 + 10
        End If

        ' The unit suffix stays empty unless sen is True, so later DrawString calls with wrs draw
        ' nothing when it is empty.
        wrs = ""

        Select Case modori
            Case 0
                wr = sh
                If sen = True Then
                    wrs = "cm"
                End If
                wr3 = wr + wrs
                ' Half the label width, estimated at 15 px per character, used to centre the label
                ' on ax6. For example, "5cm" gives 3 / 2 * 15 = 22.5, which rounds to 22 on
                ' assignment.
                larel = wr3.Length / 2 * 15
                If write = True Then
                    ' Text that sorts from "a" up to before "{" is drawn with fntcc. The unit is
                    ' then placed after it at 15 px per character plus 2, and 6 px lower.
                    If sh >= "a" And wr < "{" Then
                        If syurui = 1 Then
                            ax6 = ax6 + 20
                        Else
                            ax6 = ax6 - 20
                        End If
                        pg.DrawString(wr, fntcc, Brushes.Black, ax6 - larel, pax6 - 18)
                        pg.DrawString(wrs, fnt1, Brushes.Black, ax6 - larel + wr.Length * 15 + 2, pax6 - 18 + 6)
                    Else
                        wr = sh
                        ' All other text is laid out one character at a time in fnt1 at 14 px
                        ' steps, consuming wr from the left.
                        rainiti = ax6 - larel
                        hasen = 0
                        raitie = 0
                        For i = 1 To wr.Length
                            ' A root sign takes 19 px and records where its overbar starts. With
                            ' several root signs, only the last one's position is kept.
                            If Microsoft.VisualBasic.Left(wr, 1) = "√" Then
                                pg.DrawString("√", fnt1, Brushes.Black, rainiti, pax6 - 18 + 6)
                                rainiti = rainiti + 14 + 5
                                hasen = rainiti
                            Else
                                pg.DrawString(Microsoft.VisualBasic.Left(wr, 1), fnt1, Brushes.Black, rainiti, pax6 - 18 + 6)
                                rainiti = rainiti + 14
                            End If
                            wr = wr.Substring(1)
                        Next
                        ' The overbar runs from just after the root sign to 7 px past the last
                        ' character, dropping 1 px at its end.
                        raitie = rainiti + 7
                        If hasen <> 0 Then
                            pg.DrawLine(pen2b, hasen, pax6 - 18 + 6 + 2, raitie, pax6 - 18 + 6 + 1) 'x6,y6に線を引く
                        End If
                        ' The unit is drawn here whether or not sen is set. When sen is False it
                        ' is empty.
                        pg.DrawString(wrs, fnt1, Brushes.Black, rainiti + 5, pax6 - 18 + 6)
                    End If
                End If
                ' The return value is the chord length over bai, rounded to Integer on assignment.
                mojisu = bw / CDbl(bai)
            Case 1
                ' The label is the measured length in scale units, e.g. bw = 150 with bai = 30
                ' gives "5".
                wr = Math.Round(bw / CDbl(bai)).ToString
                If sen = True Then
                    wrs = "cm"
                End If
                wr3 = wr + wrs
                larel = wr3.Length / 2 * 15
                If write = True Then
                    ' Unlike mode 3, this mode pushes the numeric label 20 px further from the
                    ' chord.
                    If syurui = 1 Then
                        ax6 = ax6 + 20
                    Else
                        ax6 = ax6 - 20
                    End If
                    If wr >= "a" And wr < "{" Then
                        pg.DrawString(wr, fntcc, Brushes.Black, ax6 - larel, pax6 - 18)
                        pg.DrawString(wrs, fnt1, Brushes.Black, ax6 - larel + wr.Length * 15 + 2, pax6 - 18 + 6)
                    Else
                        pg.DrawString(wr, fnt1, Brushes.Black, ax6 - larel, pax6 - 18 + 6)
                        pg.DrawString(wrs, fnt1, Brushes.Black, ax6 - larel + wr.Length * 15, pax6 - 18 + 6)
                    End If

                End If
                mojisu = bw / CDbl(bai)
            Case 2
                wr = sh
                If sen = True Then
                    wrs = "cm"
                End If
                wr3 = wr + wrs
                larel = wr3.Length / 2 * 15
                If write = True Then
                    ' Text starting with "#" is parsed as "#top/bottom#" and drawn as a stacked
                    ' fraction. sh must contain "/" and a later "#". Otherwise IndexOf returns -1
                    ' and Left rejects the negative length.
                    If Microsoft.VisualBasic.Left(wr, 1) = "#" Then
                        wr = sh
                        rainiti = ax6 - larel
                        raitie = pax6 - 20 + 11
                        ' Example: "#3/4#" loses its first "#", so gensyou becomes "3" (before
                        ' "/") and bunsi becomes "4" (before the next "#"). The padding appended
                        ' to wr is never read afterwards.
                        wr = wr.Remove(0, 1) + " "
                        k = wr.IndexOf("/")
                        gensyou = Microsoft.VisualBasic.Left(wr, k)
                        wr = wr.Remove(0, k + 1) + "   " + "　" + "  "
                        k = wr.IndexOf("#")
                        bunsi = Microsoft.VisualBasic.Left(wr, k)
                        wr = wr.Remove(0, k) + "    " + "　" + " "
                        ' A top part of "0" is drawn alone. tas and haiti stay 0 here, so the unit
                        ' goes just 12 px past rainiti.
                        If gensyou = "0" Then
                            pg.DrawString("0", fnt1, Brushes.Black, rainiti + sum, raitie)
                            sum = sum + 15
                            rai = rai + 1
                        Else
                            ' A bottom part of "1" shows only the top part as a whole number.
                            If bunsi = "1" Then
                                pg.DrawString(gensyou, fnt1, Brushes.Black, rainiti + sum, raitie)
                                sum = sum + gensyou.Length * 15
                                rai = rai + gensyou.ToString.Length
                            Else
                                ' When the top part is shorter, it is indented 7 px per missing
                                ' character so it centres over the bottom part. The bar spans 13
                                ' px per bottom character plus 5.
                                If gensyou.ToString.Length < bunsi.ToString.Length Then
                                    hirosa = (bunsi.ToString.Length - gensyou.ToString.Length) * 7
                                    pg.DrawString(gensyou.ToString, fnt1, Brushes.Black, rainiti + sum + 5 + hirosa, raitie - 13)
                                    pg.DrawString(bunsi.ToString, fnt1, Brushes.Black, rainiti + sum + 5, 23 + raitie - 12)
                                    tas = bunsi.ToString.Length * 13 + 5
                                    pg.DrawLine(pen2b, rainiti + sum + 5, 25 + raitie - 12, rainiti + sum + tas + 7, 25 + raitie - 12)
                                    rai = rai + bunsi.ToString.Length + 1
                                Else
                                    ' When the top part is as long or longer, the bottom part is
                                    ' indented instead. For "3/4", hirosa is 0 and the bar runs
                                    ' from +5 to +25.
                                    hirosa = (gensyou.ToString.Length - bunsi.ToString.Length) * 7
                                    kenbo = rainiti + sum + 5
                                    haiti = 0
                                    hasen = 0
                                    ten5p = 0
                                    larec = 0


                                    ' Top characters are placed individually so that a root sign
                                    ' can get its own overbar. haiti = 6 widens the fraction bar
                                    ' and larec = 2 shifts the bottom part right to make room.
                                    For i = 0 To gensyou.Length - 1
                                        If gensyou.Substring(i, 1) = "√" Then
                                            pg.DrawString("√", fnt1, Brushes.Black, kenbo, raitie - 12)
                                            hasen = kenbo + 15 + 5
                                            kenbo = kenbo + 15 + 2
                                            haiti = 6
                                            larec = 2
                                        Else
                                            pg.DrawString(gensyou.Substring(i, 1), fnt1, Brushes.Black, kenbo, raitie - 13)
                                            kenbo = kenbo + 14
                                        End If
                                    Next
                                    ' The overbar goes from after the root sign to 5 px past the
                                    ' last top character, 3 px above where the top digits are
                                    ' drawn.
                                    If haiti = 6 Then
                                        ten5p = kenbo + 5
                                        pg.DrawLine(pen2b, hasen, raitie - 10, ten5p, raitie - 10)
                                    End If

                                    pg.DrawString(bunsi.ToString, fnt1, Brushes.Black, rainiti + sum + 5 + hirosa + larec, 23 + raitie - 12)
                                    tas = gensyou.ToString.Length * 13 + 5
                                    pg.DrawLine(pen2b, rainiti + sum + 5, 25 + raitie - 12, rainiti + sum + tas + 7 + haiti, 25 + raitie - 12)
                                End If
                            End If
                        End If
                        ' The unit follows the fraction's right edge, which is bar end plus 5.
                        If sen = True Then
                            pg.DrawString(wrs, fnt1, Brushes.Black, rainiti + sum + tas + 7 + haiti + 5, pax6 - 18 + 6)
                        End If
                    Else
                        ' Non-fraction text in this mode gets a net 10 px extra shift instead of
                        ' 20. Other text uses the same per-character layout as mode 0, but draws
                        ' the unit only when sen is set.
                        If sh >= "a" And wr < "{" Then
                            If syurui = 1 Then
                                ax6 = ax6 + 20 - 10
                            Else
                                ax6 = ax6 - 20 + 10
                            End If
                            pg.DrawString(wr, fntcc, Brushes.Black, ax6 - larel, pax6 - 18)
                            pg.DrawString(wrs, fnt1, Brushes.Black, ax6 - larel + wr.Length * 15 + 2, pax6 - 18 + 6)
                        Else
                            wr = sh
                            rainiti = ax6 - larel
                            hasen = 0
                            raitie = 0
                            For i = 1 To wr.Length
                                If Microsoft.VisualBasic.Left(wr, 1) = "√" Then
                                    pg.DrawString("√", fnt1, Brushes.Black, rainiti, pax6 - 18 + 6)
                                    rainiti = rainiti + 14 + 5
                                    hasen = rainiti
                                Else
                                    pg.DrawString(Microsoft.VisualBasic.Left(wr, 1), fnt1, Brushes.Black, rainiti, pax6 - 18 + 6)
                                    rainiti = rainiti + 14
                                End If
                                wr = wr.Substring(1)
                            Next
                            raitie = rainiti + 7
                            If hasen <> 0 Then
                                pg.DrawLine(pen2b, hasen, pax6 - 18 + 6 + 2, raitie, pax6 - 18 + 6 + 1) 'x6,y6に線を引く
                            End If
                            If sen = True Then
                                pg.DrawString(wrs, fnt1, Brushes.Black, rainiti + 5, pax6 - 18 + 6)
                            End If
                        End If
                    End If
                End If
                mojisu = bw / CDbl(bai)

            Case 3
                ' Same numeric label as mode 1 but without the extra 20 px shift, so it stays at
                ' the anchor computed above.
                wr = Math.Round(bw / CDbl(bai)).ToString

                If sen = True Then
                    wrs = "cm"
                End If
                wr3 = wr + wrs
                larel = wr3.Length / 2 * 15
                If write = True Then
                    If wr >= "a" And wr < "{" Then
                        pg.DrawString(wr, fntcc, Brushes.Black, ax6 - larel, pax6 - 18)
                        pg.DrawString(wrs, fnt1, Brushes.Black, ax6 - larel + wr.Length * 15 + 2, pax6 - 18 + 6)
                    Else
                        pg.DrawString(wr, fnt1, Brushes.Black, ax6 - larel, pax6 - 18 + 6)
                        pg.DrawString(wrs, fnt1, Brushes.Black, ax6 - larel + wr.Length * 15, pax6 - 18 + 6)
                    End If

                End If
                mojisu = bw / CDbl(bai)
        End Select
        ' Points run a, three a-side points, three b-side points, b. A tension of 0.2 keeps the
        ' cardinal spline close to this polyline.
        If write = True Then
            Dim pp1 As Point = New Point(ax, ay)
            Dim pp2 As Point = New Point(ax1, pax1)
            Dim pp3 As Point = New Point(ax2, pax2)
            Dim pp4 As Point = New Point(ax3, pax3)
            Dim pp5 As Point = New Point(bx1, pbx1)
            Dim pp6 As Point = New Point(bx2, pbx2)
            Dim pp7 As Point = New Point(bx3, pbx3)
            Dim pp8 As Point = New Point(bx, by)
            Dim points As Point() = New Point() {pp1, pp2, pp3, pp4, pp5, pp6, pp7, pp8}
            pg.DrawCurve(npen, points, 0.2)
        End If
        ' Zero when modori is outside 0–3, because mojisu is never assigned.
        Return mojisu
    End Function
End Class
