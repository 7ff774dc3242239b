' Draws dimension annotations on g4: G4Senatai takes the segment from (ax, ay) to (bx, by), builds
' eight points that bow to one side of it, draws them as a dashed curve with npen, and writes a
' length label beside the middle of the bow. syurui picks the side for both the bow and the label,
' modori picks how the label text is built and laid out, and write decides whether anything is
' drawn. The method uses the form fields g4, npen, pen2b, fnt1 and fntcc, and sets npen's dash
' pattern on every call. Whatever write is, it returns the segment length divided by bai, rounded
' to an integer.
Partial Public Class Form51
    Inherits Form

    '寸法線

    '線分の長さを表す寸法線
    Public Function G4Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer

        ' Each call derives the bow geometry, picks a label anchor u2 just past the bow, lays out
        ' the label for the modori case, and draws the curve last. For modori 0 to 3, bai must be
        ' nonzero, because CInt of the infinite or NaN quotient kyori / bai raises an
        ' OverflowException.
        Dim kakudo, dkakudo, ekakudo As Single
        Dim tss As String
        Dim th, st As String

        Dim px, py, qx, qy, rx, ry, sx, sy, tx, ty, t3x, t3y, t4x, t4y As Integer
        Dim u1x, u1y, u2x, u2y As Integer
        Dim mx, my, kyori, hankei1, hankei2, hankei3 As Integer
        Dim tnaga, rtnaga, j As Integer
        Dim hosuu, hperiod As Integer
        Dim sb1, sb2, sb3, sb4, kb1, ib1, keta As Integer
        Dim mk1, rank, asx, asy As Integer

        ' The segment midpoint is used only to test whether the label anchor sits too close to the
        ' line.
        mx = CInt((ax + bx) / 2)
        my = CInt((ay + by) / 2)

        ' This dash pattern stays on npen after the method returns.
        npen.DashPattern = {4, 4, 4, 4}

        ' This is the direction from A to B in degrees. Points near A rotate away from it, and
        ' points near B rotate away from its reverse (kakudo + 180), so the two halves mirror each
        ' other.
        kakudo = CSng(Math.Atan2(by - ay, bx - ax) * 180 / Math.PI) '線分の傾き角（次数）
        kyori = CInt(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))
        ' The radii put points at 1/7, 2/7 and 3/7 of the length from each end; for kyori = 280
        ' they are 40, 80 and 120.
        hankei1 = CInt(kyori / 7)
        hankei2 = CInt(kyori * 2 / 7)
        hankei3 = CInt(kyori * 3 / 7)

        ' The spread is atan(80 / kyori), so short segments bow more steeply: about 15.9 degrees
        ' for kyori = 280 and 45 degrees for kyori = 80. ekakudo uses 110 instead, giving about
        ' 21.4 degrees at 280, for the label helpers.
        dkakudo = Math.Abs(CSng(Math.Atan2(80, kyori) * 180 / Math.PI))
        ekakudo = Math.Abs(CSng(Math.Atan2(110, kyori) * 180 / Math.PI))

        ' When syurui = 1 the offset is added at A and subtracted at B, which puts all six points
        ' on one side; any other value mirrors the bow. For a horizontal segment with kyori = 280,
        ' the points sit about 16, 26 and 33 px off the line.
        If syurui = 1 Then
            px = CInt(ax + hankei1 * Math.Cos((kakudo + dkakudo * 1.5) / 180 * Math.PI)) '1番目43.5
            py = CInt(ay + hankei1 * Math.Sin((kakudo + dkakudo * 1.5) / 180 * Math.PI))
            qx = CInt(ax + hankei2 * Math.Cos((kakudo + dkakudo * 1.2) / 180 * Math.PI)) '2番目40.5
            qy = CInt(ay + hankei2 * Math.Sin((kakudo + dkakudo * 1.2) / 180 * Math.PI))
            rx = CInt(ax + hankei3 * Math.Cos((kakudo + dkakudo * 1) / 180 * Math.PI)) '3番目 37.5
            ry = CInt(ay + hankei3 * Math.Sin((kakudo + dkakudo * 1) / 180 * Math.PI))
            sx = CInt(bx + hankei3 * Math.Cos((180 + kakudo - dkakudo * 1) / 180 * Math.PI)) '4番目37.5
            sy = CInt(by + hankei3 * Math.Sin((180 + kakudo - dkakudo * 1) / 180 * Math.PI))
            tx = CInt(bx + hankei2 * Math.Cos((180 + kakudo - dkakudo * 1.2) / 180 * Math.PI)) '5番目40.5
            ty = CInt(by + hankei2 * Math.Sin((180 + kakudo - dkakudo * 1.2) / 180 * Math.PI))
            t3x = CInt(bx + hankei1 * Math.Cos((180 + kakudo - dkakudo * 1.5) / 180 * Math.PI)) '6番目 43.5
            t3y = CInt(by + hankei1 * Math.Sin((180 + kakudo - dkakudo * 1.5) / 180 * Math.PI))

            ' These two helpers sit at 3/7 from each end but on the wider ekakudo angle, so their
            ' midpoint lies beyond the peak of the curve.
            t4x = CInt(ax + hankei3 * Math.Cos((kakudo + ekakudo * 1) / 180 * Math.PI)) 'ハート１
            t4y = CInt(ay + hankei3 * Math.Sin((kakudo + ekakudo * 1) / 180 * Math.PI))
            u1x = CInt(bx + hankei3 * Math.Cos((180 + kakudo - ekakudo * 1) / 180 * Math.PI)) 'ハート
            u1y = CInt(by + hankei3 * Math.Sin((180 + kakudo - ekakudo * 1) / 180 * Math.PI))
        Else
            px = CInt(ax + hankei1 * Math.Cos((kakudo - dkakudo * 1.5) / 180 * Math.PI)) '1番目43.5
            py = CInt(ay + hankei1 * Math.Sin((kakudo - dkakudo * 1.5) / 180 * Math.PI))
            qx = CInt(ax + hankei2 * Math.Cos((kakudo - dkakudo * 1.2) / 180 * Math.PI)) '2番目40.5
            qy = CInt(ay + hankei2 * Math.Sin((kakudo - dkakudo * 1.2) / 180 * Math.PI))
            rx = CInt(ax + hankei3 * Math.Cos((kakudo - dkakudo * 1) / 180 * Math.PI)) '3番目 37.5
            ry = CInt(ay + hankei3 * Math.Sin((kakudo - dkakudo * 1) / 180 * Math.PI))
            sx = CInt(bx + hankei3 * Math.Cos((180 + kakudo + dkakudo * 1) / 180 * Math.PI)) '4番目37.5
            sy = CInt(by + hankei3 * Math.Sin((180 + kakudo + dkakudo * 1) / 180 * Math.PI))
            tx = CInt(bx + hankei2 * Math.Cos((180 + kakudo + dkakudo * 1.2) / 180 * Math.PI)) '5番目40.5
            ty = CInt(by + hankei2 * Math.Sin((180 + kakudo + dkakudo * 1.2) / 180 * Math.PI))
            t3x = CInt(bx + hankei1 * Math.Cos((180 + kakudo + dkakudo * 1.5) / 180 * Math.PI)) '6番目 43.5
            t3y = CInt(by + hankei1 * Math.Sin((180 + kakudo + dkakudo * 1.5) / 180 * Math.PI))

            t4x = CInt(ax + hankei3 * Math.Cos((kakudo - ekakudo * 1) / 180 * Math.PI)) 'ハート１
            t4y = CInt(ay + hankei3 * Math.Sin((kakudo - ekakudo * 1) / 180 * Math.PI))
            u1x = CInt(bx + hankei3 * Math.Cos((180 + kakudo + ekakudo * 1) / 180 * Math.PI)) 'ハート
            u1y = CInt(by + hankei3 * Math.Sin((180 + kakudo + ekakudo * 1) / 180 * Math.PI))
        End If
        ' Example: A (0, 0), B (280, 0), syurui = 1 gives t4 ≈ (112, 44) and u1 ≈ (168, 44), so u2
        ' = (140, 44).
        u2x = CInt((t4x + u1x) / 2) 'ハート1,ハートの中間点
        u2y = CInt((t4y + u1y) / 2)

        ' If the anchor is within about 31.6 px of the midpoint (squared distance under 1000),
        ' only its x offset from the midpoint is stretched by 1.8. In the example the squared
        ' distance is 1936, so nothing changes.
        If Math.Pow((u2x - mx), 2) + Math.Pow((u2y - my), 2) < 1000 Then
            u2x = CInt((u2x - mx) * 1.8 + mx)
        End If

        ' The anchor is nudged 10 px; the example becomes (130, 44). The later 20 px shifts for
        ' letter and integer labels go the opposite way, for a net move of 10 px.
        If syurui = 1 Then
            u2x = u2x - 10
        Else
            u2x = u2x + 10
        End If

        ' The unit stays empty unless sen is True, in which case every case appends "cm".
        tss = ""

        ' Cases 0 and 2 print the caller's text sh, and cases 1 and 3 print the measured length in
        ' units of bai. Any other modori draws no label and leaves the return value at 0.
        Select Case modori
            Case 0 '分数
                th = sh
                If sen = True Then
                    tss = "cm"
                End If
                st = th & tss
                ' This is the half width of the whole label at 15 px per character, used to centre
                ' it on u2x. For "7cm", CInt(22.5) gives 22, because CInt rounds halves to even.
                tnaga = CInt(st.Length / 2 * 15)
                If write = True Then
                    ' The range test from "a" up to, but not including, "{" selects text such as a
                    ' lowercase letter name. Such text is drawn in fntcc, 6 px higher, with the
                    ' unit 2 px after a 15 px-per-character estimate.
                    If sh >= "a" And th < "{" Then
                        If syurui = 1 Then
                            u2x = u2x + 20
                        Else
                            u2x = u2x - 20
                        End If
                        g4.DrawString(th, fntcc, Brushes.Black, u2x - tnaga, u2y - 18)
                        g4.DrawString(tss, fnt1, Brushes.Black, u2x - tnaga + th.Length * 15 + 2, u2y - 12)
                    Else
                        th = sh
                        ' Other text is drawn one character at a time from the label's left edge.
                        ' sb2 records where the text after a "√" begins, so that an overbar can
                        ' cover it.
                        sb1 = u2x - tnaga
                        sb2 = 0
                        sb3 = 0
                        ' The loop bound is evaluated once, so the loop runs for the original
                        ' length while Substring(1) consumes th one character per pass.
                        For hosuu = 1 To th.Length
                            If Strings.Left(th, 1) = "√" Then
                                g4.DrawString("√", fnt1, Brushes.Black, sb1, u2y - 12)
                                sb1 = sb1 + 14 + 5
                                sb2 = sb1
                            Else
                                g4.DrawString(Strings.Left(th, 1), fnt1, Brushes.Black, sb1, u2y - 12)
                                sb1 = sb1 + 14
                            End If
                            th = th.Substring(1)
                        Next hosuu
                        ' The overbar runs from just after the last "√" to 7 px past the text,
                        ' rising 1 px. If there is no "√", sb2 stays 0 and no bar is drawn. For
                        ' example, "√2" starting at x = 100 gives a bar from 119 to 140.
                        sb3 = sb1 + 7
                        If sb2 <> 0 Then
                            g4.DrawLine(pen2b, sb2, u2y - 12 + 2, sb3, u2y - 12 + 1)
                        End If
                        g4.DrawString(tss, fnt1, Brushes.Black, sb1 + 5, u2y - 12)
                    End If
                End If

                ' CInt rounds halves to even: 140 / 40 = 3.5 gives 4, while 100 / 40 = 2.5 gives
                ' 2.
                hperiod = CInt(kyori / bai) '1目盛り
            Case 1 '整数
                ' Math.Round also rounds halves to even, so the printed number matches the
                ' returned period; kyori = 280 and bai = 40 prints "7".
                th = Math.Round(kyori / bai).ToString()
                If sen = True Then
                    tss = "cm"
                End If
                st = th & tss
                tnaga = CInt(st.Length / 2 * 15)
                If write = True Then
                    If syurui = 1 Then
                        u2x = u2x + 20
                    Else
                        u2x = u2x - 20
                    End If
                    If th >= "a" And th < "{" Then
                        g4.DrawString(th, fntcc, Brushes.Black, u2x - tnaga, u2y - 18)
                        g4.DrawString(tss, fnt1, Brushes.Black, u2x - tnaga + th.Length * 15 + 2, u2y - 12)
                    Else
                        g4.DrawString(th, fnt1, Brushes.Black, u2x - tnaga, u2y - 12)
                        g4.DrawString(tss, fnt1, Brushes.Black, u2x - tnaga + th.Length * 15, u2y - 12)
                    End If
                End If
                hperiod = CInt(kyori / bai) '1目盛り
            Case 2 '帯分数
                th = sh
                If sen = True Then
                    tss = "cm"
                End If
                st = th & tss
                tnaga = CInt(st.Length / 2 * 15)
                If write = True Then
                    ' A leading "#" marks text of the form "#numerator/denominator#". If the "/"
                    ' or the second "#" is missing, IndexOf returns -1 and Strings.Left throws an
                    ' ArgumentException.
                    If Strings.Left(th, 1) = "#" Then 'データの先頭が#の場合
                        th = sh
                        sb1 = u2x - tnaga
                        ' Relative to kb1, the numerator is drawn at kb1 - 13, the denominator at
                        ' kb1 + 11 and the bar at kb1 + 13.
                        kb1 = u2y - 20 + 11
                        '"#122/15"の形式のデータの場合、
                        th = th.Remove(0, 1) + " "  '頭の記号を削除する
                        ' Example "#3/4#": after the "#" is removed, th is "3/4# ", rank = 1 and
                        ' su1 = "3". Then th becomes "4# " plus padding, and su2 = "4".
                        rank = th.IndexOf("/") '　/の位置を見つける
                        Dim su1 As String = Strings.Left(th, rank)  'やっと　分子
                        th = th.Remove(0, rank + 1) + "   　  " '/をけす。
                        rank = th.IndexOf("#") '　#の位置を見つける
                        Dim su2 As String = Strings.Left(th, rank) '続の二番数をしゅとくする#の2番目位置に切り落とし。
                        th = th.Remove(0, rank) + "    　 " '帯を消す。
                        ' ib1 starts at 0 on each call. A numerator "0" or a denominator "1" is
                        ' drawn as a plain number; mk1 and sb4 then stay 0, so the unit lands 12
                        ' px past the advanced ib1.
                        If su1 = "0" Then
                            g4.DrawString("0", fnt1, Brushes.Black, sb1 + ib1, kb1)
                            ib1 = ib1 + 15

                            keta = keta + 1
                        ElseIf su2 = "1" Then
                            g4.DrawString(su1, fnt1, Brushes.Black, sb1 + ib1, kb1)
                            ib1 = ib1 + su1.Length * 15

                            keta = keta + su1.ToString().Length
                        Else
                            ' When the denominator has more digits, it sets the bar width, 13 px
                            ' per digit plus 7. The numerator shifts right 7 px per extra
                            ' denominator digit to centre it.
                            If su1.ToString().Length < su2.ToString().Length Then '分母が分子より大きい場合
                                sb2 = (su2.ToString().Length - su1.ToString().Length) * 7
                                g4.DrawString(su1.ToString(), fnt1, Brushes.Black, sb1 + ib1 + 5 + sb2, kb1 - 13)
                                g4.DrawString(su2.ToString(), fnt1, Brushes.Black, sb1 + ib1 + 5, 23 + kb1 - 12)
                                mk1 = su2.ToString().Length * 13 + 5
                                g4.DrawLine(pen2b, sb1 + ib1 + 5, 25 + kb1 - 12, sb1 + ib1 + mk1 + 7, 25 + kb1 - 12)
                                keta = keta + su2.ToString().Length + 1
                            Else
                                ' Otherwise the numerator sets the bar width, and it is drawn
                                ' character by character so that a "√" inside it can get its own
                                ' overbar.
                                sb2 = (su1.ToString().Length - su2.ToString().Length) * 7 '分子が分母より大きい場合
                                asx = sb1 + ib1 + 5
                                sb3 = 0 'ルート最初座標
                                sb4 = 0 'ルート最後座標
                                asy = 0 'たてぺんしょてん
                                rtnaga = 0 'たて棒より
                                'ルートが分子にある場合
                                For j = 0 To su1.Length - 1
                                    ' A "√" is drawn 1 px higher than the digits and advances 17
                                    ' px. sb3 starts its overbar 3 px into the next character, sb4
                                    ' = 6 lengthens the fraction bar, and rtnaga = 2 nudges the
                                    ' denominator right.
                                    If su1.Substring(j, 1) = "√" Then
                                        g4.DrawString("√", fnt1, Brushes.Black, asx, kb1 - 12)
                                        sb3 = asx + 15 + 5
                                        asx = asx + 15 + 2
                                        sb4 = 6
                                        rtnaga = 2
                                    Else
                                        g4.DrawString(su1.Substring(j, 1), fnt1, Brushes.Black, asx, kb1 - 13)
                                        asx = asx + 14
                                    End If
                                Next
                                If sb4 = 6 Then
                                    asy = asx + 5
                                    g4.DrawLine(pen2b, sb3, kb1 - 10, asy, kb1 - 10)
                                End If
                                g4.DrawString(su2.ToString(), fnt1, Brushes.Black, sb1 + ib1 + 5 + sb2 + rtnaga, 23 + kb1 - 12)
                                mk1 = su1.ToString().Length * 13 + 5
                                ' For "#3/4#" both parts have one digit, so sb2 = 0, mk1 = 18, and
                                ' the bar runs from sb1 + 5 to sb1 + 25.
                                g4.DrawLine(pen2b, sb1 + ib1 + 5, 25 + kb1 - 12, sb1 + ib1 + mk1 + 7 + sb4, 25 + kb1 - 12)
                            End If
                        End If
                        If sen = True Then
                            ' The unit is drawn 5 px past the end of the fraction bar.
                            g4.DrawString(tss, fnt1, Brushes.Black, sb1 + ib1 + mk1 + 7 + sb4 + 5, u2y - 12)
                        End If
                    Else
                        ' Text without a leading "#" follows case 0, except that a letter label
                        ' moves 10 px instead of 20 and the unit is drawn only when sen is True.
                        If sh >= "a" And th < "{" Then
                            If syurui = 1 Then
                                u2x = u2x + 20 - 10
                            Else
                                u2x = u2x - 20 + 10
                            End If
                            g4.DrawString(th, fntcc, Brushes.Black, u2x - tnaga, u2y - 18)
                            g4.DrawString(tss, fnt1, Brushes.Black, u2x - tnaga + th.Length * 15 + 2, u2y - 12)
                        Else
                            th = sh
                            sb1 = u2x - tnaga
                            sb2 = 0
                            sb3 = 0
                            For hosuu = 1 To th.Length
                                If Strings.Left(th, 1) = "√" Then
                                    g4.DrawString("√", fnt1, Brushes.Black, sb1, u2y - 12)
                                    sb1 = sb1 + 14 + 5
                                    sb2 = sb1
                                Else
                                    g4.DrawString(Strings.Left(th, 1), fnt1, Brushes.Black, sb1, u2y - 12)
                                    sb1 = sb1 + 14
                                End If
                                th = th.Substring(1)
                            Next hosuu
                            sb3 = sb1 + 7
                            If sb2 <> 0 Then
                                g4.DrawLine(pen2b, sb2, u2y - 12 + 2, sb3, u2y - 12 + 1)
                            End If
                            If sen = True Then
                                g4.DrawString(tss, fnt1, Brushes.Black, sb1 + 5, u2y - 12)
                            End If
                        End If
                    End If
                End If
                hperiod = CInt(kyori / bai) '1目盛り
            Case 3 '小数
                ' Case 3 prints the same rounded number as case 1 but skips the 20 px shift, so
                ' the label sits at the nudged anchor.
                th = Math.Round(kyori / bai).ToString()
                If sen = True Then
                    tss = "cm"
                End If
                st = th & tss
                tnaga = CInt(st.Length / 2 * 15)
                If write = True Then
                    If th >= "a" And th < "{" Then
                        g4.DrawString(th, fntcc, Brushes.Black, u2x - tnaga, u2y - 18)
                        g4.DrawString(tss, fnt1, Brushes.Black, u2x - tnaga + th.Length * 15 + 2, u2y - 12)
                    Else
                        g4.DrawString(th, fnt1, Brushes.Black, u2x - tnaga, u2y - 12)
                        g4.DrawString(tss, fnt1, Brushes.Black, u2x - tnaga + th.Length * 15, u2y - 12)
                    End If
                End If
                hperiod = CInt(kyori / bai) '1目盛り
        End Select

        ' With write False nothing is drawn and the call only yields the period, although npen's
        ' dash pattern has still been set.
        If write = True Then

            Dim p1 As New Point(ax, ay)
            Dim p2 As New Point(px, py)
            Dim p3 As New Point(qx, qy)
            Dim p4 As New Point(rx, ry)
            Dim p5 As New Point(sx, sy)
            Dim p6 As New Point(tx, ty)
            Dim p7 As New Point(t3x, t3y)
            Dim p8 As New Point(bx, by)
            ' The points run in order from A through the six bow points to B, so the curve starts
            ' and ends on the segment's endpoints.
            Dim data() As Point = {p1, p2, p3, p4, p5, p6, p7, p8}
            ' Tension 0.2 keeps the spline close to straight pieces between neighbouring points
            ' while still passing through each point.
            g4.DrawCurve(npen, data, 0.2)

        End If
        ' hperiod is set in cases 0 to 3 regardless of write; for any other modori it is still 0.
        Return hperiod

    End Function


End Class
