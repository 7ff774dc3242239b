' Draws a dashed, bowed curve between points A and B with a label near its bulge, and returns the
' A–B length divided by the scale bai. The curve's points are offsets from A and B at 1/7, 2/7 and
' 3/7 of the length, turned off the A–B direction to the side chosen by syurui, and a wider-angled
' pair of offsets sets the label anchor. modori picks the label: the string sh in cases 0 and 2
' (case 2 also reads "#numerator/denominator#" as a stacked fraction), or the rounded scaled
' length in cases 1 and 3. All output goes to the form's pg using npen, pen2b, fnt1 and fntcc, and
' happens only when write is True, so a call with write False just computes the return value.
Partial Public Class Form31
    Inherits Form

    ''' <summary>
    ''' The result is tyoku / bai converted to Integer with round-half-to-even; a modori outside 0
    ''' to 3 draws no label and returns 0, and a bai of 0 gives an infinite quotient whose
    ''' conversion throws OverflowException.
    ''' </summary>
    Public Function GSenatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim 座標 As Integer
        ' The / operator yields a Double that is rounded on assignment, so a midpoint of 2.5
        ' becomes 2.
        Dim midx As Integer = (ax + bx) / 2
        Dim midy As Integer = (ay + by) / 2
        ' This dash pattern stays on the shared npen after the call returns, even when write is
        ' False.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        ' tyo is the A-to-B direction in degrees; every later angle is added to it in degrees and
        ' converted back to radians.
        Dim tyo As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI '線分AB方向

        Dim tyoku As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)

        ' For a 700 px segment N, M and B are 100, 200 and 300, so the offset points stop at 3/7
        ' from each end and the spline bridges the middle seventh.
        Dim N As Integer = Math.Round(tyoku / 7)
        Dim M As Integer = Math.Round(tyoku * 2 / 7)
        Dim B As Integer = Math.Round(tyoku * 3 / 7)

        ' These are the angles of a fixed 80 or 110 px rise over the whole length, so the bow's
        ' angle shrinks as the segment grows: about 6.52 and 8.93 degrees for 700 px.
        Dim kaku1 As Single = Math.Abs(Math.Atan2(80, tyoku) * 180 / Math.PI)
        Dim kaku2 As Single = Math.Abs(Math.Atan2(110, tyoku) * 180 / Math.PI)

        Dim cx, cy, dx, dy, ex, ey, fx, fy, gx, gy, hx, hy, ff, f2, gg, ag As Integer
        ' syurui = 1 turns the offsets by positive angles, any other value by negative ones,
        ' putting the bow on the other side. C, D and E use factors 1.5, 1.2 and 1.0, so points
        ' nearer A lean out more steeply; F, G and H mirror them from B along 180 + tyo.
        If syurui = 1 Then

            ' Example with A = (0,0) and B = (700,0): C is 100 px out at about 9.78 degrees,
            ' giving (99, 17).
            cx = ax + N * Math.Cos((tyo + kaku1 * 1.5) / 180 * Math.PI)
            cy = ay + N * Math.Sin((tyo + kaku1 * 1.5) / 180 * Math.PI)
            dx = ax + M * Math.Cos((tyo + kaku1 * 1.2) / 180 * Math.PI)
            dy = ay + M * Math.Sin((tyo + kaku1 * 1.2) / 180 * Math.PI)
            ex = ax + B * Math.Cos((tyo + kaku1 * 1) / 180 * Math.PI)
            ey = ay + B * Math.Sin((tyo + kaku1 * 1) / 180 * Math.PI)
            fx = bx + B * Math.Cos((180 + tyo - kaku1 * 1) / 180 * Math.PI)
            fy = by + B * Math.Sin((180 + tyo - kaku1 * 1) / 180 * Math.PI)
            gx = bx + M * Math.Cos((180 + tyo - kaku1 * 1.2) / 180 * Math.PI)
            gy = by + M * Math.Sin((180 + tyo - kaku1 * 1.2) / 180 * Math.PI)
            hx = bx + N * Math.Cos((180 + tyo - kaku1 * 1.5) / 180 * Math.PI)
            hy = by + N * Math.Sin((180 + tyo - kaku1 * 1.5) / 180 * Math.PI)
            ' ff,f2 and gg,ag are 3/7 points at the wider kaku2 angle, lying beyond the curve;
            ' they are never drawn, only averaged into the label anchor.
            ff = ax + B * Math.Cos((tyo + kaku2 * 1) / 180 * Math.PI)
            f2 = ay + B * Math.Sin((tyo + kaku2 * 1) / 180 * Math.PI)
            gg = bx + B * Math.Cos((180 + tyo - kaku2 * 1) / 180 * Math.PI)
            ag = by + B * Math.Sin((180 + tyo - kaku2 * 1) / 180 * Math.PI)
        Else

            cx = ax + N * Math.Cos((tyo - kaku1 * 1.5) / 180 * Math.PI)
            cy = ay + N * Math.Sin((tyo - kaku1 * 1.5) / 180 * Math.PI)
            dx = ax + M * Math.Cos((tyo - kaku1 * 1.2) / 180 * Math.PI)
            dy = ay + M * Math.Sin((tyo - kaku1 * 1.2) / 180 * Math.PI)
            ex = ax + B * Math.Cos((tyo - kaku1 * 1) / 180 * Math.PI)
            ey = ay + B * Math.Sin((tyo - kaku1 * 1) / 180 * Math.PI)
            fx = bx + B * Math.Cos((180 + tyo + kaku1 * 1) / 180 * Math.PI)
            fy = by + B * Math.Sin((180 + tyo + kaku1 * 1) / 180 * Math.PI)
            gx = bx + M * Math.Cos((180 + tyo + kaku1 * 1.2) / 180 * Math.PI)
            gy = by + M * Math.Sin((180 + tyo + kaku1 * 1.2) / 180 * Math.PI)
            hx = bx + N * Math.Cos((180 + tyo + kaku1 * 1.5) / 180 * Math.PI)
            hy = by + N * Math.Sin((180 + tyo + kaku1 * 1.5) / 180 * Math.PI)

            ff = ax + B * Math.Cos((tyo - kaku2 * 1) / 180 * Math.PI)
            f2 = ay + B * Math.Sin((tyo - kaku2 * 1) / 180 * Math.PI)
            gg = bx + B * Math.Cos((180 + tyo + kaku2 * 1) / 180 * Math.PI)
            ag = by + B * Math.Sin((180 + tyo + kaku2 * 1) / 180 * Math.PI)
        End If
        Dim nx, ny As Integer


        ' In the 700 px example ff,f2 = (296, 47) and gg,ag = (404, 47), so the anchor is (350,
        ' 47).
        nx = (ff + gg) / 2
        ny = (f2 + ag) / 2
        ' Within about 31.6 px of the midpoint (squared distance under 1000) only the x offset is
        ' stretched by 1.8 and y is kept; the example's 2209 leaves it unchanged.
        If (nx - midx) ^ 2 + (ny - midy) ^ 2 < 1000 Then
            nx = (nx - midx) * 1.8 + midx
        End If
        ' The 10 px x shift gives 340 in the example for syurui = 1.
        If syurui = 1 Then
            nx -= 10
        Else
            nx += 10
        End If


        Dim Msg, Msgc, Msgc1, Msg1 As String
        ' Msgc1 stays empty unless sen is True, so the suffix draws then output nothing.
        Msgc1 = ""
        ' Each case ends by overwriting 座標 with the return value, so the half-width stored in it
        ' only serves positioning.
        Select Case modori
            Case 0
                Msgc = sh
                If sen = True Then
                    Msgc1 = "cm"
                End If
                Msg1 = Msgc + Msgc1
                座標 = Msg1.Length / 2 * 15
                If write = True Then
                    ' Text sorting from "a" up to before "{" is drawn in fntcc 6 px higher and
                    ' moved 20 px in x, opposite to the earlier 10 px shift.
                    If sh >= "a" And Msgc < "{" Then
                        If syurui = 1 Then
                            nx += 20
                        Else
                            nx -= 20
                        End If
                        pg.DrawString(Msgc, fntcc, Brushes.Black, nx - 座標, ny - 18)
                        pg.DrawString(Msgc1, fnt1, Brushes.Black, nx - 座標 + Msgc.Length * 15 + 2, ny - 12)
                    Else
                        ' Other labels are drawn one character at a time from k1, advancing 14 px
                        ' per character and 19 px after a √; s2 keeps the x just after the last √.
                        Msgc = sh
                        Dim k2, s2, k1 As Integer
                        k1 = nx - 座標
                        s2 = 0
                        k2 = 0
                        For i = 1 To Msgc.Length
                            If Strings.Left(Msgc, 1) = "√" Then
                                pg.DrawString("√", fnt1, Brushes.Black, k1, ny - 12)
                                k1 += 15 - 1 + 5
                                s2 = k1
                            Else
                                pg.DrawString(Strings.Left(Msgc, 1), fnt1, Brushes.Black, k1, ny - 12)
                                k1 += 15 - 1
                            End If
                            ' Dropping the first character lets Strings.Left read the next one;
                            ' the For bound was taken from the initial length.
                            Msgc = Msgc.Substring(1)
                        Next
                        k2 = k1 + 7
                        ' A √ gets an overline from just after it to 7 px past the last character;
                        ' with no √, s2 stays 0 and nothing is drawn.
                        If s2 <> 0 Then
                            pg.DrawLine(pen2b, s2, ny - 12 + 2, k2, ny - 12 + 1)
                        End If
                        pg.DrawString(Msgc1, fnt1, Brushes.Black, k1 + 5, ny - 12)
                    End If
                End If
                座標 = tyoku / bai

            Case 1
                ' Math.Round rounds half to even, so 700 / 50 gives "14" and 25 / 10 gives "2".
                Msg = Math.Round(tyoku / bai).ToString
                If sen = True Then
                    Msgc1 = "cm"
                End If
                Msg1 = Msg + Msgc1
                座標 = Msg1.Length / 2 * 15
                If write = True Then '左やら右やら訳わからなくなるので・・
                    ' Unlike case 3, the anchor moves 20 px in x whatever the label text.
                    If syurui = 1 Then
                        nx += 20
                    Else
                        nx -= 20
                    End If
                    If Msg >= "a" And Msg < "{" Then
                        pg.DrawString(Msg, fntcc, Brushes.Black, nx - 座標, ny - 18)
                        pg.DrawString(Msgc1, fnt1, Brushes.Black, nx - 座標 + Msg.Length * 15 + 2, ny - 12)
                    Else
                        pg.DrawString(Msg, fnt1, Brushes.Black, nx - 座標, ny - 12)
                        pg.DrawString(Msgc1, fnt1, Brushes.Black, nx - 座標 + Msg.Length * 15, ny - 12)
                    End If


                End If
                座標 = tyoku / bai
            Case 2
                Msgc = sh
                If sen = True Then
                    Msgc1 = "cm"
                End If
                Msg1 = Msgc + Msgc1

                座標 = Msg1.Length / 2 * 15
                If write = True Then '左やら右やら訳わからなくなるので・・
                    ' A "#" label must read "#numerator/denominator#"; without the "/" or closing
                    ' "#", IndexOf returns -1 and Strings.Left throws ArgumentException.
                    If Strings.Left(Msgc, 1) = "#" Then
                        Msgc = sh
                        Dim x, y As Integer
                        x = nx - 座標
                        ' y is ny - 9; numerators are drawn near y - 13, denominators at y + 11
                        ' and the fraction bar at y + 13.
                        y = (ny + 11) - 20
                        Dim fpos As Integer
                        Dim Msgasu As String
                        Dim Msgho As String
                        Dim ss As Integer
                        Dim su1, su2, sennn, a1, a2, a3, a4, a5 As Integer
                        su1 = 0
                        su2 = 0
                        ' "#3/4#" becomes "3/4# ", giving numerator "3"; the remainder "4# " plus
                        ' padding gives denominator "4" up to the next "#".
                        Msgc = Msgc.Remove(0, 1) + " "
                        fpos = Msgc.IndexOf("/")
                        Msgasu = Strings.Left(Msgc, fpos) '分子(#と/の間の数値)
                        Msgc = Msgc.Remove(0, fpos + 1) + "   　  "
                        fpos = Msgc.IndexOf("#")
                        Msgho = Strings.Left(Msgc, fpos)
                        Msgc = Msgc.Remove(0, fpos) + "    　 " '＃から↑の捨てた値が来るまで
                        ' A numerator of exactly "0" draws a lone 0, and a denominator of exactly
                        ' "1" draws the numerator inline; both leave sennn and a2 at 0, so the
                        ' suffix lands at x + su1 + 12.
                        If Msgasu = "0" Then
                            pg.DrawString("0", fnt1, Brushes.Black, x + su1, y)
                            su1 += 15 '0幅15
                            su2 += 1
                        Else
                            If Msgho = "1" Then
                                pg.DrawString(Msgasu, fnt1, Brushes.Black, x + su1, y) '15*数値文字数
                                su1 += Msgasu.Length * 15
                                su2 += Msgasu.ToString.Length
                            Else
                                ' A shorter numerator moves right 7 px per character of difference
                                ' to sit centred over the denominator; the bar is 13 px per
                                ' denominator character plus 7, so "3/12" gets a 33 px bar.
                                If Msgasu.ToString.Length < Msgho.ToString.Length Then
                                    ss = (Msgho.ToString.Length - Msgasu.ToString.Length) * 7   '(文字数2-文字数3)*7
                                    pg.DrawString(Msgasu.ToString, fnt1, Brushes.Black, x + su1 + 5 + ss, y - 13) '左文字

                                    pg.DrawString(Msgho.ToString, fnt1, Brushes.Black, x + su1 + 5, 23 + y - 12) '右文字
                                    sennn = Msgho.ToString.Length * 13 + 5
                                    pg.DrawLine(pen2b, x + su1 + 5, (25 + y) - 12, x + su1 + sennn + 7, (25 + y) - 12)
                                    su2 += Msgho.ToString.Length + 1
                                Else
                                    ' Otherwise the denominator moves right 7 px per extra
                                    ' numerator character, and the numerator is drawn character by
                                    ' character so a √ can be spaced and overlined.
                                    ss = (Msgasu.ToString.Length - Msgho.ToString.Length) * 7  '文字数2
                                    a1 = x + su1 + 5
                                    a2 = 0
                                    a3 = 0  '√の上線挿入位置
                                    a5 = 0
                                    a4 = 0
                                    For f = 0 To Msgasu.Length - 1
                                        ' A √ records in a3 where its overline starts and sets a2
                                        ' = 6 and a4 = 2, lengthening the bar and nudging the
                                        ' denominator right.
                                        If Msgasu.Substring(f, 1) = "√" Then
                                            pg.DrawString("√", fnt1, Brushes.Black, a1, y - 12)
                                            a3 = (a1) + 15 + 5
                                            a1 += 15 + 2 '1文字+
                                            a2 = 6
                                            a4 = 2
                                        Else
                                            pg.DrawString(Msgasu.Substring(f, 1), fnt1, Brushes.Black, a1, y - 13)
                                            a1 += 14 '1文字幅14
                                        End If
                                    Next
                                    If a2 = 6 Then
                                        a5 = a1 + 5
                                        pg.DrawLine(pen2b, a3, y - 10, a5, y - 10)
                                    End If

                                    pg.DrawString(Msgho.ToString, fnt1, Brushes.Black, x + su1 + 5 + ss + a4, 23 + y - 12)
                                    sennn = Msgasu.ToString.Length * 13 + 5 '幅(横線長さ)
                                    ' The bar follows the numerator length, plus 6 px after a √;
                                    ' "√2" over "2" gives ss = 7 and a bar from x + su1 + 5 to x +
                                    ' su1 + 44.
                                    pg.DrawLine(pen2b, x + su1 + 5, (25 + y) - 12, x + su1 + sennn + 7 + a2, (25 + y) - 12)
                                End If
                            End If
                        End If
                        If sen = True Then
                            ' The suffix sits 5 px past the bar end, at ny - 12 rather than the
                            ' fraction's y.
                            pg.DrawString(Msgc1, fnt1, Brushes.Black, x + su1 + sennn + 7 + a2 + 5, ny - 12)
                        End If
                    Else
                        If sh >= "a" And Msgc < "{" Then
                            If syurui = 1 Then
                                ' In case 2 a lowercase label moves only 10 px in x instead of 20.
                                nx += 20 - 10
                            Else
                                nx -= 20 - 10
                            End If

                            pg.DrawString(Msgc, fntcc, Brushes.Black, nx - 座標, ny - 18)
                            pg.DrawString(Msgc1, fnt1, Brushes.Black, nx - 座標 + Msgc.Length * 15 + 2, ny - 12)
                        Else
                            Msgc = sh
                            Dim k2, s2, k1 As Integer
                            k1 = nx - 座標
                            s2 = 0
                            k2 = 0
                            For i = 1 To Msgc.Length
                                If Strings.Left(Msgc, 1) = "√" Then
                                    pg.DrawString("√", fnt1, Brushes.Black, k1, ny - 12)
                                    k1 += 15 - 1 + 5
                                    s2 = k1
                                Else
                                    pg.DrawString(Strings.Left(Msgc, 1), fnt1, Brushes.Black, k1, ny - 12)
                                    k1 += 15 - 1
                                End If
                                Msgc = Msgc.Substring(1)
                            Next
                            k2 = k1 + 7
                            If s2 <> 0 Then
                                pg.DrawLine(pen2b, s2, ny - 12 + 2, k2, ny - 12 + 1)
                            End If
                            ' Unlike case 0, this branch draws the suffix only when sen is True.
                            If sen = True Then
                                pg.DrawString(Msgc1, fnt1, Brushes.Black, k1 + 5, ny - 12)
                            End If
                        End If

                    End If
                End If
                座標 = tyoku / bai

            Case 3
                ' Same as case 1 but without the extra 20 px move, so the label stays centred on
                ' nx.
                Msg = Math.Round(tyoku / bai).ToString
                If sen = True Then
                    Msgc1 = "cm"
                End If
                Msg1 = Msg + Msgc1
                座標 = Msg1.Length / 2 * 15
                If write = True Then '左やら右やら訳わからなくなるので・・
                    If Msg >= "a" And Msg < "{" Then
                        pg.DrawString(Msg, fntcc, Brushes.Black, nx - 座標, ny - 18)
                        pg.DrawString(Msgc1, fnt1, Brushes.Black, nx - 座標 + Msg.Length * 15 + 2, ny - 12)
                    Else
                        pg.DrawString(Msg, fnt1, Brushes.Black, nx - 座標, ny - 12)
                        pg.DrawString(Msgc1, fnt1, Brushes.Black, nx - 座標 + Msg.Length * 15, ny - 12)
                    End If

                End If
                座標 = tyoku / bai
        End Select
        If write = True Then
            ' The spline passes through A, C, D, E, F, G, H, B in that order; tension 0.2 keeps it
            ' close to the straight joins while rounding corners, and npen's dash pattern makes it
            ' dashed.
            Dim point1, point2, point3, point4, point5, point6, point7, point8 As New Point
            point1.X = ax : point1.Y = ay
            point2.X = cx : point2.Y = cy
            point3.X = dx : point3.Y = dy
            point4.X = ex : point4.Y = ey
            point5.X = fx : point5.Y = fy
            point6.X = gx : point6.Y = gy
            point7.X = hx : point7.Y = hy
            point8.X = bx : point8.Y = by
            Dim p As Point() = {point1, point2, point3, point4, point5, point6, point7, point8}
            pg.DrawCurve(npen, p, 0.2)
        End If
        GSenatai = 座標
    End Function
End Class
