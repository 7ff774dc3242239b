' Draws a dashed, bowed arc between two screen points and writes a measurement label beside its
' middle, returning the segment length divided by a scale factor. G4Senatai builds eight curve
' points: the two ends, plus three offsets fanned out from each end. Two further points set where
' the label goes, and syurui picks which side of the line the bow and label fall on. modori
' chooses what the label shows: the caller's text, the rounded scaled length, or a stacked
' fraction parsed from a "#num/den#" string. When write is False nothing is drawn, but the same
' value is returned, and the dash pattern set on npen stays on that pen after the call.
Partial Public Class Form31
    Inherits Form


    Function G4Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer

        Dim g4Kaku, g4Kakudo1, g4Kakudo2 As Single
        Dim g4Hyouji, g4Hyouji2 As String
        Dim g4moziretu As String
        Dim g4hanbai As Integer
        Dim g4x1, g4y1, g4x2, g4y2, g4x3, g4y3, g4x4, g4y4, g4x5, g4y5, g4x6, g4y6 As Integer
        Dim g4x7, g4y7, g4x8, g4y8, g4x9, g4y9, g4center17, g4center27, g4sen, g4len, g4len2_7, g4len3_7 As Integer
        Dim g4q As Integer

        Dim g4line As Integer
        Dim g4i As Integer
        Dim g4x As Integer

        Dim g4hako As Integer

        Dim g4hako3 As Integer

        Dim g4hako13 As Integer
        Dim g4hako14 As Integer


        ' Geometry is kept in Integer pixels, so each Double result is rounded on assignment: a
        ' midpoint of (1 + 4) / 2 = 2.5 stores 2 under banker's rounding.
        g4center17 = (ax + bx) / 2
        g4center27 = (ay + by) / 2

        'ピッチの設定
        npen.DashPattern = New Single() {4, 4, 4, 4}

        '傾斜の角度を求める
        g4Kaku = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI

        '''''''''''''''''''''''''''''''''''''
        '2点間の距離を求める
        '三平方の定理
        '''''''''''''''''''''''''''''''''''''
        g4sen = Math.Sqrt(Math.Pow(ax - bx, 2) + Math.Pow(ay - by, 2))

        ' The fractions 1/7, 2/7 and 3/7 of the length are the radii at which curve points sit
        ' from each end; a length of 280 gives 40, 80 and 120.
        g4len = g4sen / 7
        g4len2_7 = g4sen * 2 / 7
        g4len3_7 = g4sen * 3 / 7


        'カーブ高さを求める
        g4Kakudo1 = Math.Abs(Math.Atan2(80, g4sen) * 180 / Math.PI)

        ' Each angle is the one whose tangent is 80 (or 110) over the length, so shorter segments
        ' get wider fan angles and the bow stays visible: about 15.9 and 21.4 degrees at length
        ' 280, and 48.8 and 57.5 at length 70.
        g4Kakudo2 = Math.Abs(Math.Atan2(110, g4sen) * 180 / Math.PI)

        '次にオフセット設定の値を決める

        If syurui = 1 Then
            ' Points 1 to 3 leave A at growing radii with shrinking offsets from the line
            ' direction (1.5, 1.2 and 1.0 times the angle), giving a bulge that flattens toward
            ' the middle; adding the angle turns clockwise on screen because y grows downward.
            g4x1 = ax + g4len * Math.Cos((g4Kaku + g4Kakudo1 * 1.5) / 180 * Math.PI)
            g4y1 = ay + g4len * Math.Sin((g4Kaku + g4Kakudo1 * 1.5) / 180 * Math.PI)

            g4x2 = ax + g4len2_7 * Math.Cos((g4Kaku + g4Kakudo1 * 1.2) / 180 * Math.PI)
            g4y2 = ay + g4len2_7 * Math.Sin((g4Kaku + g4Kakudo1 * 1.2) / 180 * Math.PI)

            '3点目
            g4x3 = ax + g4len3_7 * Math.Cos((g4Kaku + g4Kakudo1 * 1) / 180 * Math.PI)
            g4y3 = ay + g4len3_7 * Math.Sin((g4Kaku + g4Kakudo1 * 1) / 180 * Math.PI)

            ' Points 4 to 6 mirror points 3 to 1 from B: adding 180 degrees reverses the direction
            ' and the offset sign flips, so both halves bend to the same side.
            g4x4 = bx + g4len3_7 * Math.Cos((180 + g4Kaku - g4Kakudo1 * 1) / 180 * Math.PI)
            g4y4 = by + g4len3_7 * Math.Sin((180 + g4Kaku - g4Kakudo1 * 1) / 180 * Math.PI)

            '2点目
            g4x5 = bx + g4len2_7 * Math.Cos((180 + g4Kaku - g4Kakudo1 * 1.2) / 180 * Math.PI)
            g4y5 = by + g4len2_7 * Math.Sin((180 + g4Kaku - g4Kakudo1 * 1.2) / 180 * Math.PI)

            '1点目
            g4x6 = bx + g4len * Math.Cos((180 + g4Kaku - g4Kakudo1 * 1.5) / 180 * Math.PI)
            g4y6 = by + g4len * Math.Sin((180 + g4Kaku - g4Kakudo1 * 1.5) / 180 * Math.PI)

            ' Points 7 and 8 use the wider 110-based angle and are not on the curve; they only
            ' place the label outside the bow.
            g4x7 = ax + g4len3_7 * Math.Cos((g4Kaku + g4Kakudo2 * 1) / 180 * Math.PI)
            g4y7 = ay + g4len3_7 * Math.Sin((g4Kaku + g4Kakudo2 * 1) / 180 * Math.PI)

            g4x8 = bx + g4len3_7 * Math.Cos((180 + g4Kaku - g4Kakudo2 * 1) / 180 * Math.PI)
            g4y8 = by + g4len3_7 * Math.Sin((180 + g4Kaku - g4Kakudo2 * 1) / 180 * Math.PI)

        Else
            ' Same construction with every offset sign reversed, so any syurui other than 1 bows
            ' to the opposite side.
            g4x1 = ax + g4len * Math.Cos((g4Kaku - g4Kakudo1 * 1.5) / 180 * Math.PI)
            g4y1 = ay + g4len * Math.Sin((g4Kaku - g4Kakudo1 * 1.5) / 180 * Math.PI)

            g4x2 = ax + g4len2_7 * Math.Cos((g4Kaku - g4Kakudo1 * 1.2) / 180 * Math.PI)
            g4y2 = ay + g4len2_7 * Math.Sin((g4Kaku - g4Kakudo1 * 1.2) / 180 * Math.PI)

            '3点目
            g4x3 = ax + g4len3_7 * Math.Cos((g4Kaku - g4Kakudo1 * 1) / 180 * Math.PI)
            g4y3 = ay + g4len3_7 * Math.Sin((g4Kaku - g4Kakudo1 * 1) / 180 * Math.PI)

            g4x4 = bx + g4len3_7 * Math.Cos((180 + g4Kaku + g4Kakudo1 * 1) / 180 * Math.PI)
            g4y4 = by + g4len3_7 * Math.Sin((180 + g4Kaku + g4Kakudo1 * 1) / 180 * Math.PI)

            '2点目
            g4x5 = bx + g4len2_7 * Math.Cos((180 + g4Kaku + g4Kakudo1 * 1.2) / 180 * Math.PI)
            g4y5 = by + g4len2_7 * Math.Sin((180 + g4Kaku + g4Kakudo1 * 1.2) / 180 * Math.PI)

            '1点目
            g4x6 = bx + g4len * Math.Cos((180 + g4Kaku + g4Kakudo1 * 1.5) / 180 * Math.PI)
            g4y6 = by + g4len * Math.Sin((180 + g4Kaku + g4Kakudo1 * 1.5) / 180 * Math.PI)

            g4x7 = ax + g4len3_7 * Math.Cos((g4Kaku - g4Kakudo2 * 1) / 180 * Math.PI)
            g4y7 = ay + g4len3_7 * Math.Sin((g4Kaku - g4Kakudo2 * 1) / 180 * Math.PI)

            g4x8 = bx + g4len3_7 * Math.Cos((180 + g4Kaku + g4Kakudo2 * 1) / 180 * Math.PI)
            g4y8 = by + g4len3_7 * Math.Sin((180 + g4Kaku + g4Kakudo2 * 1) / 180 * Math.PI)

        End If

        ' The anchor is the midpoint of points 7 and 8, on the perpendicular through the centre;
        ' at length 280 it sits about 120 × sin 21.4° ≈ 44 pixels out. Below a squared distance of
        ' 1000 (about 31.6 pixels) only its x offset is stretched by 1.8; at length 70 the offset
        ' is about 25, so the stretch applies.
        g4x9 = (g4x7 + g4x8) / 2
        g4y9 = (g4y7 + g4y8) / 2

        '表示位置が中心に近すぎる場合
        If Math.Pow(g4x9 - g4center17, 2) + Math.Pow(g4y9 - g4center27, 2) < 1000 Then

            'X軸のオフセットを求める
            g4x9 = (g4x9 - g4center17) * 1.8 + g4center17

        End If


        '真ん中の部分に場所を移動
        If syurui = 1 Then
            ' A fixed 10-pixel nudge in x toward the bow side; several branches below add more on
            ' top of it.
            g4x9 -= 10
        Else
            g4x9 += 10
        End If

        ' The unit stays empty unless sen is True, so the width estimates and unit draws below
        ' work either way.
        g4moziretu = ""

        Select Case modori

            Case 0   '正
                g4Hyouji = sh
                If sen = True Then g4moziretu = "cm"


                g4Hyouji2 = g4Hyouji + g4moziretu
                ' Half-width estimate at 15 pixels per character, used to centre the label on the
                ' anchor: "12cm" gives 30, and "5cm" gives 22.5, stored as 22.
                g4hanbai = g4Hyouji2.Length / 2 * 15

                If write Then
                    ' Labels sorting from "a" up to before "{" go in fntcc, 6 pixels higher and
                    ' pushed 20 more pixels out (30 in all), with the unit placed after 15 pixels
                    ' per character.
                    If (sh >= "a" And g4Hyouji < "{") Then
                        If syurui = 1 Then
                            g4x9 += 20
                        Else
                            g4x9 -= 20
                        End If

                        g4.DrawString(g4Hyouji, fntcc, Brushes.Black, g4x9 - g4hanbai, g4y9 - 18)

                        g4.DrawString(g4moziretu, fnt1, Brushes.Black, g4x9 - g4hanbai + g4Hyouji.Length * 15 + 2, g4y9 - 12)
                    Else
                        g4Hyouji = sh

                        '更に座標がかわるため値を保持する変数が必要
                        g4x = g4x9 - g4hanbai
                        g4hako13 = 0
                        g4hako14 = 0

                        ' Draws one character at a time, 14 pixels apart, consuming the string
                        ' from the front; a "√" takes 19 pixels and records where the text under
                        ' it starts, so a later "√" moves that start.
                        For g4line = 1 To g4Hyouji.Length
                            If Microsoft.VisualBasic.Left(g4Hyouji, 1) = "√" Then
                                g4.DrawString("√", fnt1, Brushes.Black, g4x, g4y9 - 12)
                                g4x += 14 + 5

                                g4hako13 = g4x
                            Else
                                g4.DrawString(Microsoft.VisualBasic.Left(g4Hyouji, 1), fnt1, Brushes.Black, g4x, g4y9 - 12)
                                g4x += 14
                            End If

                            g4Hyouji = g4Hyouji.Substring(1)

                        Next
                        ' The overline ends 7 pixels past the last character and is drawn only
                        ' when a "√" was seen, covering everything after the last one.
                        g4hako14 = g4x + 7

                        If g4hako13 <> 0 Then g4.DrawLine(pen2b, g4hako13, (g4y9 - 12) + 2, g4hako14, (g4y9 - 12) + 1)

                        ' The unit follows the last character with a 5-pixel gap; with sen False
                        ' the empty string is drawn.
                        g4.DrawString(g4moziretu, fnt1, Brushes.Black, g4x + 5, g4y9 - 12)

                    End If
                End If

                ' bai must be nonzero: with 0 the Double quotient is infinite or NaN and the
                ' Integer assignment throws OverflowException.
                g4hako = g4sen / bai

            Case 1  '逆
                ' The label is the scaled length rounded half to even, so 250 over 20 gives 12.5
                ' and shows 12.
                g4Hyouji = Math.Round(g4sen / bai).ToString()

                If sen = True Then g4moziretu = "cm"

                g4Hyouji2 = g4Hyouji + g4moziretu
                g4hanbai = g4Hyouji2.Length / 2 * 15

                If write Then
                    ' Numeric labels always get the extra 20-pixel outward push, 30 pixels in all
                    ' with the earlier 10.
                    If syurui = 1 Then
                        g4x9 += 20
                    Else
                        g4x9 -= 20
                    End If

                    If g4Hyouji >= "a" And g4Hyouji < "{" Then
                        g4.DrawString(g4Hyouji, fntcc, Brushes.Black, g4x9 - g4hanbai, g4y9 - 18)

                        g4.DrawString(g4moziretu, fnt1, Brushes.Black, g4x9 - g4hanbai + g4Hyouji.Length * 15 + 2, g4y9 - 12)
                    Else
                        g4.DrawString(g4Hyouji, fnt1, Brushes.Black, g4x9 - g4hanbai, g4y9 - 12)

                        g4.DrawString(g4moziretu, fnt1, Brushes.Black, g4x9 - g4hanbai + g4Hyouji.Length * 15, g4y9 - 12)

                    End If
                End If

                g4hako = g4sen / bai

            Case 2  '分比例の

                Dim hako2 As Integer
                Dim g4x9r As Integer
                Dim g4y9r As Integer
                Dim g4x10r As Integer
                Dim g4x11r As Integer
                Dim g4hako5r As Integer
                Dim g4hako6r As Integer
                Dim kesenakerebaiketa As Integer

                ' Case 2 shows sh as a fraction when it starts with "#", otherwise as plain text
                ' much like case 0.
                g4Hyouji = sh
                If sen = True Then g4moziretu = "cm"

                g4Hyouji2 = g4Hyouji + g4moziretu
                g4hanbai = g4Hyouji2.Length / 2 * 15

                If write Then
                    If Microsoft.VisualBasic.Left(g4Hyouji, 1) = "#" Then
                        g4Hyouji = sh

                        g4x9r = g4x9 - g4hanbai
                        ' Fraction origin: left edge from the centred width estimate, 9 pixels
                        ' above the anchor; the numerator is drawn 13 above it and the denominator
                        ' 11 below.
                        g4y9r = g4y9 - 20 + 11

                        '最初の１文字目を削除してからスペースをプラスする
                        g4Hyouji = g4Hyouji.Remove(0, 1) + " "

                        ' For "#3/4#", dropping the leading "#" leaves "3/4# ", so moji1 is "3";
                        ' the rest after "/" is padded and cut at the next "#", giving moji2 "4".
                        ' Both "/" and a second "#" must be present, since an index of -1 makes
                        ' Left throw ArgumentException.
                        hako2 = g4Hyouji.IndexOf("/")
                        Dim hako3, hako4, hako5 As Integer
                        Dim moji1 As String = Microsoft.VisualBasic.Left(g4Hyouji, hako2)

                        g4Hyouji = g4Hyouji.Remove(0, hako2 + 1) + "   　  "
                        hako2 = g4Hyouji.IndexOf("#")
                        Dim moji2 As String = Microsoft.VisualBasic.Left(g4Hyouji, hako2)

                        g4Hyouji = g4Hyouji.Remove(0, hako2) + "    　 "

                        ' A zero numerator prints just "0", and a denominator of "1" prints just
                        ' the numerator, both with no bar.
                        If moji1 = "0" Then

                            g4.DrawString("0", fnt1, Brushes.Black, g4x9r + g4x10r, g4y9r)
                            g4x10r += 15
                            kesenakerebaiketa += 1

                        ElseIf moji2 = "1" Then  '分母が１だったら
                            g4.DrawString(moji1, fnt1, Brushes.Black, g4x9r + g4x10r, g4y9r)
                            g4x10r += moji1.Length * 15
                            kesenakerebaiketa += moji1.ToString.Length

                        Else

                            ' A shorter numerator shifts right 7 pixels (half a character) per
                            ' missing character to centre it over the denominator; the bar spans
                            ' the denominator at 13 pixels per character plus 12.
                            If moji1.ToString.Length < moji2.ToString.Length Then
                                g4hako6r = (moji2.ToString.Length - moji1.ToString.Length) * 7

                                g4.DrawString(moji1.ToString, fnt1, Brushes.Black, g4x9r + g4x10r + 5 + g4hako6r, g4y9r - 13)
                                g4.DrawString(moji2.ToString, fnt1, Brushes.Black, g4x9r + g4x10r + 5, 23 + g4y9r - 12)

                                g4hako3 = moji2.ToString.Length * 13 + 5

                                '若干幅を伸ばしてる
                                g4.DrawLine(pen2b, g4x9r + g4x10r + 5, 25 + g4y9r - 12, g4x9r + g4x10r + g4hako3 + 7, 25 + g4y9r - 12)

                                kesenakerebaiketa += moji2.ToString.Length + 1
                            Else
                                ' Otherwise the numerator sets the width and is drawn character by
                                ' character so a "√" gets an overline; the denominator shifts
                                ' right 7 pixels per missing character, plus 2 after a root.
                                g4hako6r = (moji1.ToString.Length - moji2.ToString.Length) * 7

                                g4x11r = g4x9r + g4x10r + 5
                                g4hako5r = 0
                                hako3 = 0
                                hako4 = 0
                                hako5 = 0

                                For g4q = 0 To moji1.Length - 1
                                    If moji1.Substring(g4q, 1) = "√" Then
                                        g4.DrawString("√", fnt1, Brushes.Black, g4x11r, g4y9r - 12)
                                        hako3 = g4x11r + 15 + 5
                                        g4x11r += 15 + 2
                                        g4hako5r = 6
                                        hako5 = 2
                                    Else
                                        g4.DrawString(moji1.Substring(g4q, 1), fnt1, Brushes.Black, g4x11r, g4y9r - 13)
                                        g4x11r += 14
                                    End If
                                Next

                                ' g4hako5r is 6 only after a "√", so it both triggers the overline
                                ' and widens the fraction bar by 6 pixels.
                                If g4hako5r = 6 Then
                                    hako4 = g4x11r + 5
                                    g4.DrawLine(pen2b, hako3, g4y9r - 10, hako4, g4y9r - 10)
                                End If

                                g4.DrawString(moji2.ToString, fnt1, Brushes.Black, g4x9r + g4x10r + 5 + g4hako6r + hako5, 23 + g4y9r - 12)

                                g4hako3 = moji1.ToString.Length * 13 + 5

                                ' The bar lies 13 pixels below the origin, between numerator and
                                ' denominator, spanning 13 pixels per numerator character plus 12.
                                g4.DrawLine(pen2b, g4x9r + g4x10r + 5, 25 + g4y9r - 12, g4x9r + g4x10r + g4hako3 + 7 + g4hako5r, 25 + g4y9r - 12)
                            End If

                        End If

                        ' The unit goes 5 pixels past the bar end, at the anchor height rather
                        ' than the fraction origin.
                        If sen = True Then

                            g4.DrawString(g4moziretu, fnt1, Brushes.Black, g4x9r + g4x10r + g4hako3 + 7 + g4hako5r + 5, g4y9 - 12)

                        End If
                    Else
                        If sh >= "a" And g4Hyouji < "{" Then
                            If syurui = 1 Then
                                ' Letter labels here move a net 10 more, ending 20 pixels out in
                                ' all rather than 30 as in case 0.
                                g4x9 = g4x9 + 20 - 10
                            Else
                                g4x9 = g4x9 - 20 + 10
                            End If

                            g4.DrawString(g4Hyouji, fntcc, Brushes.Black, g4x9 - g4hanbai, g4y9 - 18)

                            g4.DrawString(g4moziretu, fnt1, Brushes.Black, g4x9 - g4hanbai + g4Hyouji.Length * 15 + 2, g4y9 - 12)
                        Else
                            g4Hyouji = sh

                            ' Same per-character drawing and root overline as case 0, except that
                            ' the unit is drawn only when sen is True.
                            g4x = g4x9 - g4hanbai
                            g4hako13 = 0
                            g4hako14 = 0

                            For g4i = 1 To g4Hyouji.Length
                                If Microsoft.VisualBasic.Left(g4Hyouji, 1) = "√" Then
                                    g4.DrawString("√", fnt1, Brushes.Black, g4x, g4y9 - 12)
                                    g4x += 14 + 5

                                    g4hako13 = g4x
                                Else
                                    g4.DrawString(Microsoft.VisualBasic.Left(g4Hyouji, 1), fnt1, Brushes.Black, g4x, g4y9 - 12)
                                    g4x += 14
                                End If

                                g4Hyouji = g4Hyouji.Substring(1)

                            Next
                            g4hako14 = g4x + 7

                            If g4hako13 <> 0 Then g4.DrawLine(pen2b, g4hako13, (g4y9 - 12) + 2, g4hako14, (g4y9 - 12) + 1)

                            If sen = True Then g4.DrawString(g4moziretu, fnt1, Brushes.Black, g4x + 5, g4y9 - 12)
                        End If
                    End If
                End If

                g4hako = g4sen / bai

            Case 3  '低正３角形

                ' Labels like case 1 but without the extra 20-pixel push, so the text stays 10
                ' pixels off the anchor's x.
                g4Hyouji = Math.Round(g4sen / bai).ToString()

                If sen = True Then g4moziretu = "cm"

                g4Hyouji2 = g4Hyouji + g4moziretu
                g4hanbai = g4Hyouji2.Length / 2 * 15

                If write Then
                    If g4Hyouji >= "a" And g4Hyouji < "{" Then

                        g4.DrawString(g4Hyouji, fntcc, Brushes.Black, g4x9 - g4hanbai, g4y9 - 18)

                        g4.DrawString(g4moziretu, fnt1, Brushes.Black, g4x9 - g4hanbai + g4Hyouji.Length * 15 + 2, g4y9 - 12)
                    Else
                        g4.DrawString(g4Hyouji, fnt1, Brushes.Black, g4x9 - g4hanbai, g4y9 - 12)

                        g4.DrawString(g4moziretu, fnt1, Brushes.Black, g4x9 - g4hanbai + g4Hyouji.Length * 15, g4y9 - 12)

                    End If
                End If

                g4hako = g4sen / bai


        End Select

        ' Eight points (A, points 1 to 6, then B) feed a cardinal spline; the 0.2 tension keeps it
        ' close to the polyline through them, so the offsets above set the bow height.
        Dim g4pa(7) As Point
        If write Then
            g4pa(0) = New Point(ax, ay)
            g4pa(1) = New Point(g4x1, g4y1)
            g4pa(2) = New Point(g4x2, g4y2)
            g4pa(3) = New Point(g4x3, g4y3)
            g4pa(4) = New Point(g4x4, g4y4)
            g4pa(5) = New Point(g4x5, g4y5)
            g4pa(6) = New Point(g4x6, g4y6)
            g4pa(7) = New Point(bx, by)
            g4.DrawCurve(npen, g4pa, 0.2)
        End If

        ' Each case returns the length over bai, rounded to Integer, whether or not anything was
        ' drawn; a modori outside 0 to 3 draws no label and returns 0.
        Return g4hako   '戻り値が必要（表示の際に必要）

    End Function


End Class
