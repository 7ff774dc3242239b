' Draws a dashed arc that bulges to one side of the segment from A to B, places a length label
' near the arc's peak, and returns a length value for the segment. It derives the segment's angle
' and pixel length, lays six intermediate points symmetrically about the perpendicular bisector of
' AB, and puts the label near the midpoint of two wider reference points. The value of syurui
' picks the side: 1 gives one side, and any other value gives the mirror side. The value of modori
' picks the label: the given text, the length divided by bai, a stacked fraction parsed from
' "#numerator/denominator#", or the rounded length, each with a "cm" suffix when sen is set.
' Nothing is drawn unless write is True, but the return value is computed either way, using pens,
' fonts and a drawing surface declared outside this function.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Math

Partial Public Class Form11
    Inherits Form

    '扇形数
    Function Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer
        ' kaku holds AB's direction in degrees, taken with screen y growing downward; every offset
        ' angle below is measured from it.
        Dim kaku As Single
        Dim kaku1, kaku2 As Single, i As Integer
        Dim hh, jj As String
        Dim uu As String
        Dim sio As Integer
        Dim moji As Integer
        Dim ue As Integer
        Dim mm As Integer
        Dim mm2 As Integer
        Dim mmr As Integer
        Dim mmr2 As Integer
        Dim mm4 As Integer
        Dim mm3 As Integer
        Dim mmd As Integer
        Dim mmd2 As Integer
        Dim mmg As Integer
        Dim mmgd As Integer
        Dim mmg2 As Integer
        Dim mmgd2 As Integer
        Dim ddr As Integer
        Dim ddr2 As Integer
        Dim ddg As Integer
        Dim ddg2 As Integer
        ' kyori is an Integer, so the Sqrt result is rounded on assignment and all later distances
        ' work in whole pixels.
        Dim kyori As Integer
        Dim chu As Integer
        Dim chu2 As Integer
        Dim chudai As Integer
        Dim seki1 As Integer
        Dim seki1b As Integer
        Dim seki2 As Integer
        Dim kugiri As Integer
        Dim hidari As Integer
        Dim tate As Integer
        Dim zure As Integer
        Dim haba As Integer
        Dim ruto As Integer
        Dim user As Integer
        Dim syou As Integer
        Dim userg As Integer

        ' The Integer assignment rounds the half-sum half to even, so for example (1 + 4) / 2 =
        ' 2.5 becomes 2.
        Dim tyutenx As Integer = (ax + bx) / 2
        Dim tyuteny As Integer = (ay + by) / 2

        ' The dash pattern is set on the shared pen on every call, and it stays set for any later
        ' drawing done with npen.
        npen.DashPattern = {4, 4, 4, 4}

        '上のカーブ分割ラインの角度設定
        kaku = Math.Atan2(by - ay, bx - ax) * 180 / PI

        'AB間の距離を測る
        kyori = Sqrt(((ax - bx) ^ 2) + ((ay - by) ^ 2))
        ' For example, a kyori of 140 gives chu 20, chu2 40 and chudai 60, so points sit at 1/7,
        ' 2/7 and 3/7 of the way in from each end.
        chu = kyori / 7
        chu2 = kyori * 2 / 7
        chudai = kyori * 3 / 7

        '上のカーブ
        kaku1 = Math.Abs(Math.Atan2(80, kyori) * 180 / PI)
        ' Both angles shrink as AB grows, so longer segments bulge less in relative terms: kyori
        ' 140 gives about 29.7° and 38.2°, and kyori 400 gives about 11.3° and 15.4°.
        kaku2 = Math.Abs(Math.Atan2(110, kyori) * 180 / PI)


        '上カーブ
        If syurui = 1 Then
            ' From A, the three points are rotated away from AB by 1.5, 1.2 and 1.0 times kaku1,
            ' so the curve rises steeply near the end and then flattens; with kyori 140 the first
            ' point is 20 px out at about 44.6°.
            mm = ax + (chu * Cos((kaku + kaku1 * 1.5) / 180 * PI))
            mmd = ay + (chu * Sin((kaku + kaku1 * 1.5) / 180 * PI))
            mm2 = ax + (chu2 * Cos((kaku + kaku1 * 1.2) / 180 * PI))
            mmd2 = ay + (chu2 * Sin((kaku + kaku1 * 1.2) / 180 * PI))
            mmr = ax + (chudai * Cos((kaku + kaku1 * 1) / 180 * PI))
            mmr2 = ay + (chudai * Sin((kaku + kaku1 * 1) / 180 * PI))

            ' The B-side points use the reversed direction 180 + kaku with the rotation
            ' subtracted, which mirrors the A side across the perpendicular bisector of AB.
            mmg = bx + (chudai * Cos(((180 + kaku) - kaku1 * 1) / 180 * PI))
            mmgd = by + (chudai * Sin(((180 + kaku) - kaku1 * 1) / 180 * PI))
            mmg2 = bx + (chu2 * Cos(((180 + kaku) - kaku1 * 1.2) / 180 * PI))
            mmgd2 = by + (chu2 * Sin(((180 + kaku) - kaku1 * 1.2) / 180 * PI))
            mm4 = bx + (chu * Cos(((180 + kaku) - kaku1 * 1.5) / 180 * PI))
            mm3 = by + (chu * Sin(((180 + kaku) - kaku1 * 1.5) / 180 * PI))

            ' The ddr/ddg points use the wider angle kaku2, so they lie outside the curve; their
            ' midpoint becomes the label anchor.
            ddr = ax + (chudai * Cos((kaku + kaku2 * 1) / 180 * PI))
            ddr2 = ay + (chudai * Sin((kaku + kaku2 * 1) / 180 * PI))
            ddg = bx + (chudai * Cos(((180 + kaku) - kaku2 * 1) / 180 * PI))
            ddg2 = by + (chudai * Sin(((180 + kaku) - kaku2 * 1) / 180 * PI))

        Else
            '下カーブ
            mm = ax + (chu * Cos((kaku - kaku1 * 1.5) / 180 * PI))
            ' Every rotation sign is flipped relative to the syurui = 1 branch, so the curve and
            ' the label anchor move to the opposite side of AB.
            mmd = ay + (chu * Sin((kaku - kaku1 * 1.5) / 180 * PI))
            mm2 = ax + (chu2 * Cos((kaku - kaku1 * 1.2) / 180 * PI))
            mmd2 = ay + (chu2 * Sin((kaku - kaku1 * 1.2) / 180 * PI))
            mmr = ax + (chudai * Cos((kaku - kaku1 * 1) / 180 * PI))
            mmr2 = ay + (chudai * Sin((kaku - kaku1 * 1) / 180 * PI))

            mmg = bx + (chudai * Cos(((180 + kaku) + kaku1 * 1) / 180 * PI))
            mmgd = by + (chudai * Sin(((180 + kaku) + kaku1 * 1) / 180 * PI))
            mmg2 = bx + (chu2 * Cos(((180 + kaku) + kaku1 * 1.2) / 180 * PI))
            mmgd2 = by + (chu2 * Sin(((180 + kaku) + kaku1 * 1.2) / 180 * PI))
            mm4 = bx + (chu * Cos(((180 + kaku) + kaku1 * 1.5) / 180 * PI))
            mm3 = by + (chu * Sin(((180 + kaku) + kaku1 * 1.5) / 180 * PI))

            ddr = ax + (chudai * Cos((kaku - kaku2 * 1) / 180 * PI))
            ddr2 = ay + (chudai * Sin((kaku - kaku2 * 1) / 180 * PI))
            ddg = bx + (chudai * Cos(((180 + kaku) + kaku2 * 1) / 180 * PI))
            ddg2 = by + (chudai * Sin(((180 + kaku) + kaku2 * 1) / 180 * PI))
        End If

        '正円のラジアン
        moji = (ddr + ddg) / 2
        ' sio is the vertical midpoint of the two outer reference points and is used as the
        ' label's baseline anchor in every case.
        sio = (ddr2 + ddg2) / 2

        ' On short segments the anchor can fall within about 31.6 px of AB's midpoint (squared
        ' distance under 1000); its horizontal offset is then stretched by 1.8 so the label clears
        ' the line, while the vertical offset is left unchanged.
        If Pow(moji - tyutenx, 2) + Pow(sio - tyuteny, 2) < 1000 Then
            moji = ((moji - tyutenx) * 1.8) + tyutenx
        End If

        '角度文字位置設定
        If syurui = 1 Then
            ' This is a fixed 10 px horizontal nudge, with the opposite sign for each side.
            moji = moji - 10
        Else
            moji = moji + 10
        End If

        '単位（cm）設定
        uu = ""


        '上の長さ設定
        Select Case modori
            ' A modori outside 0–3 matches no case, so no label is drawn and the function returns
            ' its default of 0.
            Case 0 '答えを x で

                hh = sh
                If sen Then
                    uu = "cm"   '単位をつける
                End If
                jj = hh + uu
                ' This estimates the label's half-width at 15 px per character, used to centre it
                ' on moji; for example, "12cm" gives 4 / 2 * 15 = 30.
                user = (jj.Length / 2) * 15
                If write Then
                    ' The comparison with "a" and "{" (the character after "z") selects text
                    ' beginning with a lowercase letter under binary comparison; that text uses
                    ' fntcc, is raised 6 px and is pushed 20 px further outward.
                    If (sh >= "a" And (hh < "{")) Then
                        'アルファベットの場合

                        If syurui = 1 Then
                            '上カーブ
                            moji = moji + 20
                        Else
                            '下カーブ
                            moji = moji - 20
                        End If
                        g.DrawString(hh, fntcc, Brushes.Black, moji - user, sio - 18)
                        g.DrawString(uu, fnt1, Brushes.Black, moji - user + hh.Length * 15 + 2, sio - 12)
                    Else

                        ' Other text is drawn one character at a time at 14 px steps; a "√" takes
                        ' 19 px and records in syou where its radicand begins.
                        hh = sh
                        ue = moji - user
                        syou = 0
                        userg = 0
                        For i = 1 To hh.Length
                            If Strings.Left(hh, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, ue, sio - 12)
                                ue = ue + 14 + 5
                                syou = ue
                            Else
                                g.DrawString(Strings.Left(hh, 1), fnt1, Brushes.Black, ue, sio - 12)
                                ue = ue + 14
                            End If
                            ' Dropping the drawn character lets Strings.Left see the next one,
                            ' while the loop count stays fixed at the original length.
                            hh = hh.Substring(1)
                        Next
                        userg = ue + 7
                        If syou <> 0 Then
                            ' The overline runs from the radicand start to 7 px past the text;
                            ' only the last "√" counts, because syou is overwritten each time.
                            g.DrawLine(pen2b, syou, sio - 12 + 2, userg, sio - 12 + 1)
                        End If
                        g.DrawString(uu, fnt1, Brushes.Black, ue + 5, sio - 12)

                    End If
                End If
                ' The pixel length divided by bai is converted to Integer; a bai of 0 gives an
                ' infinite value that raises OverflowException on conversion.
                Senatai = kyori / bai
            Case 1 '答えを四角で

                ' The label is the scaled length rounded half to even, so 150 / 20 = 7.5 gives "8"
                ' and 130 / 20 = 6.5 gives "6".
                hh = Round(kyori / bai).ToString

                If sen Then
                    uu = "cm"   '単位をつける
                End If
                jj = hh + uu
                user = (jj.Length / 2) * 15
                If write Then
                    If syurui = 1 Then
                        '上カーブ
                        moji = moji + 20
                    Else
                        '下カーブ
                        moji = moji - 20
                    End If
                    If hh >= "a" And hh < "{" Then
                        g.DrawString(hh, fntcc, Brushes.Black, moji - user, sio - 18)
                        g.DrawString(uu, fnt1, Brushes.Black, moji - user + hh.Length * 15 + 2, sio - 12)
                    Else
                        ' A numeric label and its unit are spaced at 15 px per character from the
                        ' centred start.
                        g.DrawString(hh, fnt1, Brushes.Black, moji - user, sio - 12)
                        g.DrawString(uu, fnt1, Brushes.Black, moji - user + hh.Length * 15, sio - 12)
                    End If
                End If
                Senatai = kyori / bai
            Case 2 '答えを約分する

                hh = sh

                If sen Then
                    uu = "cm"   '単位をつける
                End If
                jj = hh + uu
                user = (jj.Length / 2) * 15
                If write Then
                    ' A leading "#" marks a fraction written as "#numerator/denominator#".
                    If Strings.Left(hh, 1) = "#" Then

                        hh = sh
                        hidari = moji - user
                        tate = sio - 20 + 11
                        ' Parsing "#3/4#" gives "3/4# ", so kugiri is 1 and buns is "3"; the
                        ' remainder "4# …" then gives bunb "4". A missing "/" or closing "#" makes
                        ' IndexOf return -1, and Strings.Left then throws ArgumentException.
                        hh = hh.Remove(0, 1) + " "
                        kugiri = hh.IndexOf("/")
                        Dim rutox, o, p As Integer
                        Dim buns As String = (Strings.Left(hh, kugiri))
                        hh = hh.Remove(0, kugiri + 1) + "   　  "
                        kugiri = hh.IndexOf("#")
                        Dim bunb As String = (Strings.Left(hh, kugiri))
                        hh = hh.Remove(0, kugiri) + "    　 "
                        If buns = "0" Then

                            ' seki1 is still 0 here as a fresh local, so every branch starts
                            ' drawing at hidari; a numerator of "0" prints only "0", whatever the
                            ' denominator.
                            g.DrawString("0", fnt1, Brushes.Black, hidari + seki1, tate)
                            seki1 = seki1 + 15
                            seki1b = seki1b + 1

                        Else
                            '------------------------------------
                            If bunb = "1" Then
                                ' A denominator of "1" prints the numerator alone, with no bar.
                                g.DrawString(buns, fnt1, Brushes.Black, hidari + seki1, tate)
                                seki1 = seki1 + (buns.Length * 15)
                                seki1b = seki1b + buns.ToString.Length
                            Else
                                '分母は1以外
                                If buns.ToString.Length < bunb.ToString.Length Then
                                    '分母の方が文字長い
                                    zure = (bunb.ToString.Length - buns.ToString.Length) * 7
                                    ' A shorter numerator is centred by shifting 7 px per missing
                                    ' character; "3" over "12" shifts 7 px, and the bar width haba
                                    ' = 2 * 13 + 5 = 31 runs from hidari + 5 to hidari + 38.
                                    g.DrawString(buns.ToString, fnt1, Brushes.Black, (hidari + seki1) + 5 + zure, tate - 13)
                                    g.DrawString(bunb.ToString, fnt1, Brushes.Black, (hidari + seki1) + 5, 23 + tate - 12)
                                    haba = ((bunb.ToString.Length * 13)) + 5
                                    g.DrawLine(pen2b, (hidari + seki1) + 5, 25 + tate - 12, (hidari + seki1) + haba + 7, 25 + tate - 12)
                                    seki1b = seki1b + bunb.ToString.Length + 1

                                Else
                                    '分子は分母より長い
                                    zure = (buns.ToString.Length - bunb.ToString.Length) * 7
                                    ' A numerator at least as long as the denominator is drawn
                                    ' character by character so a "√" can be handled; it advances
                                    ' 17 px, and the overline starts 3 px past the next character.
                                    seki2 = (hidari + seki1) + 5
                                    '分子の計算
                                    ruto = 0
                                    rutox = 0
                                    o = 0
                                    p = 0
                                    For k As Integer = 0 To buns.Length - 1
                                        If buns.Substring(k, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, seki2, tate - 12)
                                            rutox = seki2 + 15 + 5
                                            seki2 = seki2 + 15 + 2
                                            ruto = 6
                                            ' When a root is present, ruto lengthens the fraction
                                            ' bar by 6 px and p shifts the denominator 2 px right.
                                            p = 2
                                        Else
                                            g.DrawString(buns.Substring(k, 1), fnt1, Brushes.Black, seki2, tate - 13)
                                            seki2 = seki2 + 14
                                        End If
                                    Next
                                    If ruto = 6 Then
                                        o = seki2 + 5
                                        ' The root overline sits at tate - 10 and ends 5 px past
                                        ' the last numerator character.
                                        g.DrawLine(pen2b, rutox, tate - 10, o, tate - 10)
                                    End If
                                    g.DrawString(bunb.ToString, fnt1, Brushes.Black, (hidari + seki1) + 5 + zure + p, 23 + tate - 12)
                                    ' In this branch the bar width follows the numerator length,
                                    ' and the denominator is centred by zure.
                                    haba = ((buns.ToString.Length * 13)) + 5
                                    g.DrawLine(pen2b, (hidari + seki1) + 5, 25 + tate - 12, (hidari + seki1) + haba + 7 + ruto, 25 + tate - 12)

                                End If

                            End If
                            '------------------------------------
                        End If
                        If sen Then
                            ' The unit follows the bar's end plus 5 px; in the "0" and "1"
                            ' branches haba and ruto are still 0, which puts it at hidari + 12.
                            g.DrawString(uu, fnt1, Brushes.Black, (hidari + seki1) + haba + 7 + ruto + 5, sio - 12)
                        End If

                    Else
                        ' Here hh still equals sh, so both tests check the same text; the net
                        ' outward shift is 10 px instead of the 20 used in the other cases.
                        If sh >= "a" And hh < "{" Then

                            If syurui = 1 Then
                                '上カーブ
                                moji = moji + 20 - 10
                            Else
                                moji = moji - 20 + 10
                            End If

                            g.DrawString(hh, fntcc, Brushes.Black, moji - user, sio - 18)
                            g.DrawString(uu, fnt1, Brushes.Black, moji - user + hh.Length * 15 + 2, sio - 12)
                        Else

                            ' This path uses the same per-character drawing and "√" overline as
                            ' case 0, but draws the unit only when sen is set.
                            hh = sh
                            ue = moji - user
                            syou = 0
                            userg = 0
                            '分母が0の時はここに飛ぶ
                            For n As Integer = 1 To hh.Length
                                If Strings.Left(hh, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, ue, sio - 12)
                                    ue = ue + 14 + 5
                                    syou = ue
                                Else
                                    g.DrawString(Strings.Left(hh, 1), fnt1, Brushes.Black, ue, sio - 12)
                                    ue = ue + 14
                                End If
                                hh = hh.Substring(1)
                            Next
                            userg = ue + 7
                            If syou <> 0 Then
                                g.DrawLine(pen2b, syou, sio - 12 + 2, userg, sio - 12 + 1)
                            End If
                            If sen Then
                                g.DrawString(uu, fnt1, Brushes.Black, ue + 5, sio - 12)
                            End If

                        End If
                    End If

                End If


                ' This case returns the pixel length without dividing by bai; rounding the Integer
                ' kyori leaves it unchanged.
                Senatai = Round(kyori)
            Case 3 '分数を小数に

                ' This case works like case 1, but it applies no outward 20 px shift and returns
                ' the unscaled pixel length.
                hh = Round(kyori / bai).ToString
                If sen Then
                    uu = "cm"   '単位をつける
                End If
                jj = hh + uu
                user = (jj.Length / 2) * 15
                If write Then


                    If hh >= "a" And hh < "{" Then
                        g.DrawString(hh, fntcc, Brushes.Black, moji - user, sio - 18)
                        g.DrawString(uu, fnt1, Brushes.Black, moji - user + hh.Length * 15 + 2, sio - 12)
                    Else
                        g.DrawString(hh, fnt1, Brushes.Black, moji - user, sio - 12)
                        g.DrawString(uu, fnt1, Brushes.Black, moji - user + hh.Length * 15, sio - 12)
                    End If
                End If
                Senatai = Round(kyori)
        End Select

        'カーブ描写
        If write Then
            ' The eight points are A, the three A-side points, the three B-side points and B; a
            ' tension of 0.2 is close to 0, where the cardinal spline would become straight
            ' segments, so the curve passes through every point with gentle bends.
            Dim points As Point() = New Point() {New Point(ax, ay), New Point(mm, mmd), New Point(mm2, mmd2), New Point(mmr, mmr2), New Point(mmg, mmgd), New Point(mmg2, mmgd2), New Point(mm4, mm3), New Point(bx, by)}
            g.DrawCurve(npen, points, 0.2)
        End If
    End Function

End Class
