' Draws dashed, bowed length markers between two points with a label beside the bow, plus related
' geometry helpers. Senatailong computes six bow points and a label anchor from the chord, then
' draws the curve and text as selected by modori. Senlonghyouji and Senhyouji recompute only that
' anchor, so callers can place a label without drawing. Tenkaiten rotates a point about a centre;
' the tick routines SenEkigo, GKoEkigo, KoEkigo and KoEkigo1 use it to turn marks built on
' horizontal offsets into place across a segment or an arc. Kouten intersects two lines, and the
' array-returning helpers put x in index 1 and y in index 2.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class Form81
    Inherits System.Windows.Forms.Form


    '生徒用Ｔの関数
    Public Function Senatailong(ax As Integer, ay As Integer, bx As Integer, by As Integer,
         bai As Integer, syurui As Integer, sh As String, sen As Boolean,
         modori As Integer, write As Boolean) As Integer

        ' Senatailong draws a dashed curve from (ax,ay) to (bx,by) that bows to one side: syurui =
        ' 1 gives one side and any other value the opposite side. Depending on modori, it also
        ' writes a label near the bow. Drawing happens only when write is True, but the return
        ' value is computed either way. It is syu/bai rounded for modori 0 and 1, syu for 2 and 3,
        ' and 0 for any other modori. bai must be nonzero for modori 0 and 1, because the infinity
        ' or NaN from dividing by zero overflows on conversion to Integer.
        Dim sakax As Integer '中点
        Dim sakay As Integer '中点
        ' With Option Strict Off, the Double from / is rounded to Integer half to even, so (2 + 3)
        ' / 2 gives 2 and (3 + 4) / 2 gives 4.
        sakax = (ax + bx) / 2
        sakay = (ay + by) / 2
        Dim hyoukax As Integer '表記する位置さき
        Dim hyoukay As Integer
        Dim itix As Integer '書き込み位置
        ' The dash pattern is reset on every call, alternating 4 units of dash and 4 of gap, so
        ' the final curve is dashed however npen was left by other code.
        npen.DashPattern = New Single() {4F, 4F, 4F, 4F}

        Dim th As Single '傾き
        ' th is the direction from a to b in degrees; every later angle is an offset from it and
        ' is converted back to radians by /180*PI.
        th = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim syu As Integer '辺の距離
        ' syu is the rounded chord length; a = (0,0), b = (350,0) gives syu = 350, which the
        ' worked numbers below use.
        syu = Math.Sqrt((Math.Abs(ax - bx) ^ 2) + (Math.Abs(ay - by) ^ 2))

        Dim sa1 As Integer '7等分
        Dim sa2 As Integer '7等分
        Dim sa3 As Integer '7等分

        ' The three distances are 1/7, 2/7 and 3/7 of the chord, laid out from each end; for syu =
        ' 350 they are 50, 100 and 150.
        sa1 = syu / 7
        sa2 = syu * 2 / 7
        sa3 = syu * 3 / 7

        Dim kakudo1 As Single
        Dim kakudo2 As Single
        ' The bow angles shrink as the chord grows because the opposite side is fixed at 150 or
        ' 170. syu = 350 gives kakudo1 ≈ 23.2° and kakudo2 ≈ 25.9°, while syu = 70 gives about 65°
        ' and 67.6°. On long chords the middle points' offset therefore approaches 3/7 of 150.
        kakudo1 = Math.Abs(Math.Atan2(150, syu) * 180 / Math.PI)
        kakudo2 = Math.Abs(Math.Atan2(170, syu) * 180 / Math.PI)

        Dim b1x As Integer
        Dim b1y As Integer
        Dim b2x As Integer
        Dim b2y As Integer
        Dim b3x As Integer
        Dim b3y As Integer
        Dim b4x As Integer
        Dim b4y As Integer

        Dim b5x As Integer
        Dim b5y As Integer
        Dim b6x As Integer
        Dim b6y As Integer

        Dim b7x As Integer
        Dim b7y As Integer
        Dim b8x As Integer
        Dim b8y As Integer

        ' b1–b3 step out from a at growing distances and shrinking angle offsets (1.5, 1.2 and 1.0
        ' times kakudo1). b4–b6 mirror them from b by starting at 180 + th and subtracting the
        ' offset, so the curve is symmetric about the chord's perpendicular bisector. For syu =
        ' 350 on the x axis, b1 ≈ (41,29), b2 ≈ (88,47), b3 ≈ (138,59), b4 ≈ (212,59), b5 ≈
        ' (262,47) and b6 ≈ (309,29).
        If syurui = 1 Then
            b1x = ax + sa1 * Cos((th + kakudo1 * 1.5) / 180 * Math.PI)
            b1y = ay + sa1 * Sin((th + kakudo1 * 1.5) / 180 * Math.PI)

            b2x = ax + sa2 * Cos((th + kakudo1 * 1.2) / 180 * Math.PI)
            b2y = ay + sa2 * Sin((th + kakudo1 * 1.2) / 180 * Math.PI)

            b3x = ax + sa3 * Cos((th + kakudo1 * 1) / 180 * Math.PI)
            b3y = ay + sa3 * Sin((th + kakudo1 * 1) / 180 * Math.PI)

            '角度
            b4x = bx + sa3 * Cos((180 + th - kakudo1 * 1) / 180 * Math.PI)
            b4y = by + sa3 * Sin((180 + th - kakudo1 * 1) / 180 * Math.PI)

            b5x = bx + sa2 * Cos((180 + th - kakudo1 * 1.2) / 180 * Math.PI)
            b5y = by + sa2 * Sin((180 + th - kakudo1 * 1.2) / 180 * Math.PI)

            b6x = bx + sa1 * Cos((180 + th - kakudo1 * 1.5) / 180 * Math.PI)
            b6y = by + sa1 * Sin((180 + th - kakudo1 * 1.5) / 180 * Math.PI)


            ' b7 and b8 use the wider kakudo2 angle and are not on the curve; their midpoint
            ' becomes the label anchor, slightly beyond the bow's peak. For syu = 350, b7 ≈
            ' (135,66) and b8 ≈ (215,66), giving an anchor of (175,66).
            b7x = ax + sa3 * Cos((th + kakudo2 * 1) / 180 * Math.PI)
            b7y = ay + sa3 * Sin((th + kakudo2 * 1) / 180 * Math.PI)

            b8x = bx + sa3 * Cos((180 + th - kakudo2 * 1) / 180 * Math.PI)
            b8y = by + sa3 * Sin((180 + th - kakudo2 * 1) / 180 * Math.PI)

        Else
            ' Same layout with every angle offset negated, which bows the curve to the opposite
            ' side of the chord.
            b1x = ax + sa1 * Cos((th - kakudo1 * 1.5) / 180 * Math.PI)
            b1y = ay + sa1 * Sin((th - kakudo1 * 1.5) / 180 * Math.PI)

            b2x = ax + sa2 * Cos((th - kakudo1 * 1.2) / 180 * Math.PI)
            b2y = ay + sa2 * Sin((th - kakudo1 * 1.2) / 180 * Math.PI)

            b3x = ax + sa3 * Cos((th - kakudo1 * 1) / 180 * Math.PI)
            b3y = ay + sa3 * Sin((th - kakudo1 * 1) / 180 * Math.PI)

            '角度
            b4x = bx + sa3 * Cos((180 + th + kakudo1 * 1) / 180 * Math.PI)
            b4y = by + sa3 * Sin((180 + th + kakudo1 * 1) / 180 * Math.PI)

            b5x = bx + sa2 * Cos((180 + th + kakudo1 * 1.2) / 180 * Math.PI)
            b5y = by + sa2 * Sin((180 + th + kakudo1 * 1.2) / 180 * Math.PI)

            b6x = bx + sa1 * Cos((180 + th + kakudo1 * 1.5) / 180 * Math.PI)
            b6y = by + sa1 * Sin((180 + th + kakudo1 * 1.5) / 180 * Math.PI)
            b7x = ax + sa3 * Cos((th - kakudo2 * 1) / 180 * Math.PI)
            b7y = ay + sa3 * Sin((th - kakudo2 * 1) / 180 * Math.PI)

            b8x = bx + sa3 * Cos((180 + th + kakudo2 * 1) / 180 * Math.PI)
            b8y = by + sa3 * Sin((180 + th + kakudo2 * 1) / 180 * Math.PI)
        End If

        hyoukax = (b7x + b8x) / 2
        hyoukay = (b7y + b8y) / 2
        ' When the anchor lies within about 31.6 px of the chord midpoint (squared distance under
        ' 1000), only its x offset from the midpoint is scaled by 1.8. This happens on short
        ' chords: syu = 70 gives an offset near 28 px, squared 784. On a horizontal chord the x
        ' offset is 0, so the label does not move.
        If (hyoukax - sakax) ^ 2 + (hyoukay - sakay) ^ 2 < 1000 Then
            hyoukax = (hyoukax - sakax) * 1.8 + sakax
        End If

        ' The label is pushed 20 px left for syurui = 1 and right otherwise. The lowercase
        ' branches of modori 0 and 2, and all of modori 1, undo this push before drawing; modori 3
        ' and the other branches keep it.
        If syurui = 1 Then
            hyoukax = hyoukax - 20
        Else
            hyoukax = hyoukax + 20
        End If

        Dim moziretu, moziretu1, moziretu2 As String
        moziretu = ""

        Dim kanou As Integer 'それが有効なら。
        ' modori 0 writes the caller's text sh, with "cm" appended when sen is True.
        If modori = 0 Then

            moziretu1 = sh
            If sen = True Then moziretu = "cm"
            moziretu2 = moziretu1 & moziretu

            ' sa centres the text by assuming 15 px per character: "12cm" has 4 characters, so it
            ' starts 30 px left of the anchor.
            Dim sa As Integer = moziretu2.Length / 2 * 15

            If write = True Then

                ' The range test picks strings that sort from "a" up to just below "{", which
                ' under binary comparison means those starting with a lowercase ASCII letter. They
                ' are drawn in fntcc 6 px higher, with the unit placed 2 px after 15 px per
                ' letter.
                If sh >= "a" And moziretu1 < "{" Then
                    If syurui = 1 Then
                        hyoukax = hyoukax + 20
                    Else
                        hyoukax = hyoukax - 20
                    End If
                    g.DrawString(moziretu1, fntcc, Brushes.Black, hyoukax - sa, hyoukay - 18)
                    g.DrawString(moziretu, fnt1, Brushes.Black, hyoukax - sa + moziretu1.Length * 15 + 2, hyoukay - 12)
                Else
                    '  段　モトノ
                    moziretu1 = sh
                    ' Other text is drawn one character at a time in 14 px steps, but a "√" takes
                    ' 19 px and sets AA just past itself. The overline therefore starts after the
                    ' last "√" and ends 7 px past the final character. For "2√3" starting at X,
                    ' the line runs from X+33 to X+54.
                    itix = hyoukax - sa
                    Dim AA As Integer = 0
                    Dim BB As Integer = 0

                    Dim itil As Integer
                    itil = moziretu1.Length
                    For i = 1 To itil
                        If Strings.Left(moziretu1, 1) = "√" Then
                            g.DrawString("√", fnt1, Brushes.Black, itix, hyoukay - 12)
                            itix = itix + 14 + 5
                            AA = itix
                        Else
                            g.DrawString(Strings.Left(moziretu1, 1), fnt1, Brushes.Black, itix, hyoukay - 12)
                            itix = itix + 14
                        End If
                        ' Dropping the first character each pass keeps Strings.Left(moziretu1, 1)
                        ' on the next character, while the loop count stays fixed at the original
                        ' length.
                        moziretu1 = moziretu1.Substring(1)

                    Next
                    BB = itix + 7
                    ' AA stays 0 when no "√" was seen, which suppresses the overline.
                    If AA <> 0 Then
                        g.DrawLine(pen2b, AA, hyoukay - 12 + 2, BB, hyoukay - 12 + 1)
                    End If
                    g.DrawString(moziretu, fnt1, Brushes.Black, itix + 5, hyoukay - 12)
                End If
            End If

            ' The scaled length is the rounded chord length divided by bai, e.g. syu = 350 and bai
            ' = 35 give 10.
            kanou = (syu / bai)

        End If

        ' modori 1 writes the scaled length instead of sh and always undoes the 20 px side push
        ' before drawing.
        If modori = 1 Then

            ' Math.Round rounds half to even, so 12.5 becomes "12"; the unit is then drawn right
            ' after 15 px per digit.
            moziretu1 = Math.Round(syu / bai).ToString
            If sen = True Then moziretu = "cm"
            moziretu2 = moziretu1 & moziretu
            Dim sa As Integer = moziretu2.Length / 2 * 15

            If write = True Then
                If syurui = 1 Then
                    hyoukax = hyoukax + 20
                Else
                    hyoukax = hyoukax - 20
                End If

                If moziretu1 >= "a" And moziretu1 < "{" Then
                    g.DrawString(moziretu1, fntcc, Brushes.Black, hyoukax - sa, hyoukay - 18)
                    g.DrawString(moziretu, fnt1, Brushes.Black, (hyoukax - sa) + moziretu1.Length * 15 + 2, hyoukay - 12)
                Else
                    g.DrawString(moziretu1, fnt1, Brushes.Black, hyoukax - sa, hyoukay - 12)
                    g.DrawString(moziretu, fnt1, Brushes.Black, (hyoukax - sa) + moziretu1.Length * 15, hyoukay - 12)
                End If
            End If

            kanou = (syu / bai)

        End If

        ' modori 2 writes sh like modori 0 but also accepts a "#numerator/denominator#" fraction
        ' form, and it returns the raw syu without using bai.
        If modori = 2 Then

            moziretu1 = sh
            If sen = True Then moziretu = "cm"
            moziretu2 = moziretu1 & moziretu
            Dim sa As Integer = moziretu2.Length / 2 * 15

            If write = True Then
                Dim saii As Integer
                If Strings.Left(moziretu1, 1) = "#" Then
                    '分数のﾀｲﾌﾟ"#"

                    moziretu1 = sh

                    Dim stax As Integer
                    Dim stay As Integer
                    stax = hyoukax - sa
                    ' stay = hyoukay - 9 is the reference for the fraction: the numerator is drawn
                    ' at stay - 13, the denominator at stay + 11 and the bar at stay + 13.
                    stay = hyoukay - 20 + 11

                    Dim sawatax As Integer
                    Dim sawatay As Integer
                    Dim kuretyaa As Integer  '分子のキャラクター数をカウント
                    Dim hutosa As Integer
                    Dim rut As Integer '√の総数

                    ' Parsing needs sh to hold "#", then "/", then a closing "#". The leading "#"
                    ' is removed, bunsi is everything before the first "/", and bunbo is
                    ' everything between that "/" and the next "#". If either marker is missing,
                    ' IndexOf returns -1 and Strings.Left throws ArgumentException. For "#3/12#",
                    ' bunsi = "3" and bunbo = "12".
                    moziretu1 = moziretu1.Remove(0, 1) & " "

                    Dim cc As Integer '/の位置を調べる
                    cc = moziretu1.IndexOf("/")
                    Dim ketaicc As Integer

                    Dim bunsi, bunbo As String

                    bunsi = Strings.Left(moziretu1, cc)

                    moziretu1 = moziretu1.Remove(0, cc + 1) & "   　  "

                    cc = moziretu1.IndexOf("#")
                    bunbo = Strings.Left(moziretu1, cc)


                    moziretu1 = moziretu1.Remove(0, cc) & "    　 "

                    ' A numerator of "0" is written as a single "0" 15 px wide, and a denominator
                    ' of "1" writes the numerator inline. Both cases skip the bar and leave hutosa
                    ' at 0.
                    If bunsi = "0" Then
                        g.DrawString("0", fnt1, Brushes.Black, stax + sawatax, stay)
                        sawatax = sawatax + 15
                        kuretyaa = kuretyaa + 1
                    Else

                        If bunbo = "1" Then
                            g.DrawString(bunsi, fnt1, Brushes.Black, stax + sawatax, stay)
                            sawatax = sawatax + bunsi.Length * 15
                            kuretyaa = kuretyaa + bunsi.ToString.Length
                        Else


                            ' A shorter numerator is shifted right 7 px per missing character, and
                            ' the bar length is 13 px per denominator character plus 5. For
                            ' "#3/12#", ketaicc = 7 and hutosa = 31, so the bar runs from stax+5
                            ' to stax+38.
                            If bunsi.ToString.Length < bunbo.ToString.Length Then

                                ketaicc = (bunbo.ToString.Length - bunsi.ToString.Length) * 7


                                '分子の書き込み開始
                                g.DrawString(bunsi.ToString, fnt1, Brushes.Black, stax + sawatax + 5 + ketaicc, stay - 13)


                                '分母の書き込み
                                g.DrawString(bunbo.ToString, fnt1, Brushes.Black, stax + sawatax + 5, 23 + stay - 12)

                                'ウエノ線の太さと長さを計算して書き込み
                                Dim ethuto As Integer
                                hutosa = bunbo.ToString.Length * 13 + 5
                                g.DrawLine(pen2b, stax + sawatax + 5, 25 + stay - 12,
                     stax + sawatax + hutosa + 7, 25 + stay - 12)

                                kuretyaa = kuretyaa + bunbo.ToString.Length + 1

                            Else

                                ' Otherwise the numerator is drawn character by character. Each
                                ' "√" advances 17 px and puts rsw 3 px beyond that point; it also
                                ' sets rut to 6 and ruak to 2, which lengthen the bar by 6 px and
                                ' nudge the denominator 2 px right. The overline runs from after
                                ' the last "√" to 5 px past the numerator.
                                ketaicc = (bunsi.ToString.Length - bunbo.ToString.Length) * 7

                                Dim rsw As Integer '√の総長さ
                                Dim stax2 As Integer '新しい始まりの位置
                                Dim ruak As Integer
                                Dim rillc As Integer

                                stax2 = stax + sawatax + 5

                                rut = 0 '"√"の合計数
                                rsw = 0 '"√"とスペースの長さ合計
                                rillc = 0
                                ruak = 0

                                ' kuretyaa serves as the character index in this loop, replacing
                                ' its earlier count.
                                For kuretyaa = 0 To bunsi.Length - 1

                                    If bunsi.Substring(kuretyaa, 1) = "√" Then
                                        g.DrawString("√", fnt1, Brushes.Black, stax2, stay - 12)
                                        rsw = stax2 + 15 + 5
                                        stax2 = stax2 + 15 + 2
                                        rut = 6
                                        ruak = 2
                                    Else
                                        g.DrawString(bunsi.Substring(kuretyaa, 1), fnt1, Brushes.Black, stax2, stay - 13)
                                        stax2 = stax2 + 14
                                    End If

                                Next

                                If rut = 6 Then
                                    rillc = stax2 + 5
                                    g.DrawLine(pen2b, rsw, stay - 10, rillc, stay - 10)

                                End If

                                '分母の書き込み
                                g.DrawString(bunbo.ToString, fnt1, Brushes.Black, stax + sawatax + 5 + ketaicc + ruak, 23 + stay - 12)

                                'ウエノ線の太さと長さを計算して書き込み
                                Dim ethuto As Integer
                                ' Here the bar is sized from the numerator, plus rut. For "√12"
                                ' over "5", hutosa = 44 and the bar runs from stax+5 to stax+57,
                                ' with the denominator at stax+21.
                                hutosa = bunsi.ToString.Length * 13 + 5
                                g.DrawLine(pen2b, stax + sawatax + 5, 25 + stay - 12,
                     stax + sawatax + hutosa + 7 + rut, 25 + stay - 12)

                            End If

                        End If

                    End If

                    ' The unit follows the fraction at stax + sawatax + hutosa + 12 + rut, on the
                    ' label's line hyoukay - 12.
                    If sen = True Then
                        g.DrawString(moziretu, fnt1, Brushes.Black, stax + sawatax + hutosa + 7 + rut + 5, hyoukay - 12)
                    End If
                Else

                    'もとのﾀｲﾌﾟ
                    If moziretu1 >= "a" And moziretu1 < "{" Then
                        ' As in modori 0, a lowercase name undoes the side push and is drawn in
                        ' fntcc.
                        If syurui = 1 Then
                            hyoukax = hyoukax + 20
                        Else
                            hyoukax = hyoukax - 20
                        End If
                        g.DrawString(moziretu1, fntcc, Brushes.Black, hyoukax - sa, hyoukay - 18)
                        g.DrawString(moziretu, fnt1, Brushes.Black, hyoukax - sa + moziretu1.Length * 15 + 2, hyoukay - 12)
                    Else
                        '  段　モトノ
                        moziretu1 = sh
                        itix = hyoukax - sa
                        Dim AA As Integer = 0
                        Dim BB As Integer = 0

                        Dim itil As Integer
                        itil = moziretu1.Length
                        For i = 1 To itil
                            If Strings.Left(moziretu1, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, itix, hyoukay - 12)
                                itix = itix + 14 + 5
                                AA = itix
                            Else
                                g.DrawString(Strings.Left(moziretu1, 1), fnt1, Brushes.Black, itix, hyoukay - 12)
                                itix = itix + 14
                            End If
                            moziretu1 = moziretu1.Substring(1)

                        Next
                        BB = itix + 7
                        If AA <> 0 Then
                            g.DrawLine(pen2b, AA, hyoukay - 12 + 2, BB, hyoukay - 12 + 1)
                        End If
                        ' Unlike the modori 0 path, the unit here is drawn only when sen is True.
                        If sen = True Then
                            g.DrawString(moziretu, fnt1, Brushes.Black, itix + 5, hyoukay - 12)
                        End If

                    End If

                End If
            End If

            ' modori 2 returns the unscaled chord length.
            kanou = syu

        End If


        ' modori 3 writes the scaled length like modori 1 but keeps the 20 px side push, and it
        ' returns the unscaled syu.
        If modori = 3 Then

            moziretu1 = Math.Round(syu / bai).ToString
            If sen = True Then moziretu = "cm"
            moziretu2 = moziretu1 & moziretu
            Dim sa As Integer = moziretu2.Length / 2 * 15

            If write = True Then
                If moziretu1 >= "a" And moziretu1 < "{" Then
                    g.DrawString(moziretu1, fntcc, Brushes.Black, hyoukax - sa, hyoukay - 18)
                    g.DrawString(moziretu, fnt1, Brushes.Black, (hyoukax - sa) + moziretu1.Length * 15 + 2, hyoukay - 12)
                Else
                    g.DrawString(moziretu1, fnt1, Brushes.Black, hyoukax - sa, hyoukay - 12)
                    g.DrawString(moziretu, fnt1, Brushes.Black, (hyoukax - sa) + moziretu1.Length * 15, hyoukay - 12)
                End If
            End If

            kanou = syu

        End If

        If write = True Then
            ' The curve passes through eight points in order: a, b1–b6, then b. A DrawCurve
            ' tension of 0.2 keeps the spline close to straight segments between them.
            Dim sp As Point = New Point(ax, ay)
            Dim sp1 As Point = New Point(b1x, b1y)
            Dim sp2 As Point = New Point(b2x, b2y)
            Dim sp3 As Point = New Point(b3x, b3y)
            Dim sp4 As Point = New Point(b4x, b4y)
            Dim sp5 As Point = New Point(b5x, b5y)
            Dim sp6 As Point = New Point(b6x, b6y)
            Dim sp7 As Point = New Point(bx, by)

            '曲線を描く
            Dim Dpoint() As Point = {sp, sp1, sp2, sp3, sp4, sp5, sp6, sp7}
            g.DrawCurve(npen, Dpoint, 0.2F) '←最後の値は手描き風の乱れ。

        End If
        Return kanou

    End Function

    ''' <summary>
    ''' Senlonghyouji returns the label anchor Senatailong computes before its short-chord stretch
    ''' and side push. That anchor is the midpoint of the points 3/7 of the chord from each end at
    ''' the kakudo2 angle. Index 0 of the result stays 0. For a = (0,0), b = (350,0) and syurui = 1,
    ''' it returns (175,66).
    ''' </summary>
    Public Function Senlonghyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()

        Dim kakudo1 As Single
        Dim kakudo2 As Single
        Dim sa2 As Integer '7等分
        Dim sa3 As Integer '7等分
        Dim syu As Integer '辺の距離
        Dim th As Single '傾き
        Dim b3x, b3y, b4x, b4y, sa1 As Integer
        Dim sakax, sakay As Integer '中点
        Dim hyoukax, hyoukay As Integer


        sakax = (ax + bx) / 2
        sakay = (ay + by) / 2

        th = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        syu = Math.Sqrt((Math.Abs(ax - bx) ^ 2) + (Math.Abs(ay - by) ^ 2))
        sa1 = syu / 7
        sa2 = syu * 2 / 7
        sa3 = syu * 3 / 7

        kakudo1 = Math.Abs(Math.Atan2(150, syu) * 180 / Math.PI)
        kakudo2 = Math.Abs(Math.Atan2(170, syu) * 180 / Math.PI)

        If syurui = 1 Then
            b3x = ax + sa3 * Cos((th + kakudo2 * 1) / 180 * Math.PI)
            b3y = ay + sa3 * Sin((th + kakudo2 * 1) / 180 * Math.PI)

            b4x = bx + sa3 * Cos((180 + th - kakudo2 * 1) / 180 * Math.PI)
            b4y = by + sa3 * Sin((180 + th - kakudo2 * 1) / 180 * Math.PI)

        Else

            b3x = ax + sa3 * Cos((th - kakudo2 * 1) / 180 * Math.PI)
            b3y = ay + sa3 * Sin((th - kakudo2 * 1) / 180 * Math.PI)

            b4x = bx + sa3 * Cos((180 + th + kakudo2 * 1) / 180 * Math.PI)
            b4y = by + sa3 * Sin((180 + th + kakudo2 * 1) / 180 * Math.PI)

        End If

        hyoukax = (b3x + b4x) / 2
        hyoukay = (b3y + b4y) / 2


        Dim W(2) As Integer
        W(1) = hyoukax
        W(2) = hyoukay
        Return W

    End Function

    ''' <summary>
    ''' Senhyouji computes the same kind of anchor with 110 in place of 170 for kakudo2, so the
    ''' point sits closer to the chord. For a 350 px horizontal chord, kakudo2 ≈ 17.4° and the
    ''' anchor is about (175,45).
    ''' </summary>
    Public Function Senhyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()

        Dim kakudo1 As Single
        Dim kakudo2 As Single
        Dim sa2 As Integer
        Dim sa3 As Integer
        Dim syu As Integer
        Dim th As Single
        Dim b3x, b3y, b4x, b4y, sa1 As Integer
        Dim sakax, sakay As Integer
        Dim hyoukax, hyoukay As Integer

        sakax = (ax + bx) / 2
        sakay = (ay + by) / 2

        th = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        syu = Math.Sqrt((Math.Abs(ax - bx) ^ 2) + (Math.Abs(ay - by) ^ 2))

        sa1 = syu / 7
        sa2 = syu * 2 / 7
        sa3 = syu * 3 / 7

        kakudo1 = Math.Abs(Math.Atan2(80, syu) * 180 / Math.PI)
        kakudo2 = Math.Abs(Math.Atan2(110, syu) * 180 / Math.PI)

        If syurui = 1 Then
            b3x = ax + sa3 * Cos((th + kakudo2 * 1) / 180 * Math.PI)
            b3y = ay + sa3 * Sin((th + kakudo2 * 1) / 180 * Math.PI)

            b4x = bx + sa3 * Cos((180 + th - kakudo2 * 1) / 180 * Math.PI)
            b4y = by + sa3 * Sin((180 + th - kakudo2 * 1) / 180 * Math.PI)

        Else

            b3x = ax + sa3 * Cos((th - kakudo2 * 1) / 180 * Math.PI)
            b3y = ay + sa3 * Sin((th - kakudo2 * 1) / 180 * Math.PI)

            b4x = bx + sa3 * Cos((180 + th + kakudo2 * 1) / 180 * Math.PI)
            b4y = by + sa3 * Sin((180 + th + kakudo2 * 1) / 180 * Math.PI)

        End If

        hyoukax = (b3x + b4x) / 2
        hyoukay = (b3y + b4y) / 2


        Dim W(2) As Integer
        W(1) = hyoukax
        W(2) = hyoukay
        Return W

    End Function

    ''' <summary>
    ''' Tenkaiten rotates (xx,yy) about (cx,cy) by an degrees using the standard rotation matrix and
    ''' rounds the result to Integer. Rotating (10,0) about (0,0) by 90 gives (0,10); positive
    ''' angles turn the same way as increasing Atan2 angles in these coordinates.
    ''' </summary>
    Public Function Tenkaiten(cx As Integer, cy As Integer, xx As Integer, yy As Integer, an As Single) As Integer()

        Dim sx, sy As Integer
        Dim radian As Single    'ラジアン
        Dim bx, by As Integer
        Dim nx, ny As Integer

        radian = an / 180 * Math.PI
        nx = xx - cx
        ny = yy - cy

        bx = cx + nx * Cos(radian) - ny * Math.Sin(radian)
        by = cy + nx * Math.Sin(radian) + ny * Math.Cos(radian)


        Dim W(2) As Integer
        W(1) = bx
        W(2) = by
        Return W

    End Function

    ''' <summary>
    ''' Kouten returns the intersection of the line through (x1,y1) and (x2,y2) with the line
    ''' through (x3,y3) and (x4,y4). x and y are each solved as a ratio of cross products of the
    ''' direction differences.
    ''' </summary>
    Public Function Kouten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, x4 As Integer, y4 As Integer) As Integer()

        Dim sx, sy As Integer
        Dim i, j As Integer
        Dim a, b As Integer
        Dim err As Boolean

        err = False

        If err Then

            a = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            b = (x2 - x1) * (x4 - x3) * (y3 - y1) + (y2 - y1) * (x4 - x3) * x1 - (y4 - y3) * (x2 - x1) * x3
            sx = b / a

            If x1 <> x2 Then
                sy = (y2 - y1) * (sx - x1) / (x2 - x1) + y1
            Else
                sy = (y4 - y3) * (sx - x3) / (x4 - x3) + y3
            End If

        Else

            ' For (0,0)-(2,2) and (0,2)-(2,0): a = 8 and b = 8 give sx = 1, then b = -8 and a = -8
            ' give sy = 1. For parallel lines the divisor is 0, and the resulting infinity or NaN
            ' overflows on conversion to Integer.
            a = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            b = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)
            sx = b / a
            b = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            a = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)
            sy = a / b

        End If


        Dim W(2) As Integer
        W(1) = sx
        W(2) = sy
        Return W

    End Function

    ''' <summary>
    ''' SenEkigo draws two 16 px marks, 6 px apart, across the midpoint of the segment. They are
    ''' built horizontally around the midpoint and rotated by the segment direction plus 90°. The
    ''' result is two marks perpendicular to the segment, spaced 6 px apart along it.
    ''' </summary>
    Public Sub SenEkigo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)

        Dim kax(4) As Integer
        Dim kay(4) As Integer
        Dim i, sx, sy As Integer
        Dim W(2) As Integer
        Dim radian As Single

        Dim aax(4) As Integer
        Dim aay(4) As Integer

        sx = (x1 + x2) / 2
        sy = (y1 + y2) / 2

        ' radian holds degrees here, as Tenkaiten expects. The direction runs from the second
        ' point to the first, but reversing it changes nothing, because the four corners are
        ' symmetric about the midpoint.
        radian = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI

        kax(1) = -8 + sx
        kax(2) = +8 + sx
        kax(3) = -8 + sx
        kax(4) = +8 + sx

        kay(1) = -3 + sy
        kay(2) = -3 + sy
        kay(3) = +3 + sy
        kay(4) = +3 + sy

        For i = 1 To 4
            W = Tenkaiten(sx, sy, kax(i), kay(i), radian + 90)
            aax(i) = W(1)
            aay(i) = W(2)
        Next
        g.DrawLine(pen2b, aax(1), aay(1), aax(2), aay(2))
        g.DrawLine(pen2b, aax(3), aay(3), aax(4), aay(4))

    End Sub

    ''' <summary>
    ''' GKoEkigo draws two 16 px marks across the circle of radius rr about (cx,cy), at the mean of
    ''' an1 and an2. They are built along the positive x direction from rr - 8 to rr + 8, 6 px
    ''' apart, then rotated about the centre, so they lie along the radius and straddle the arc. For
    ''' an1 = 30 and an2 = 90 they sit at 60°.
    ''' </summary>
    Public Sub GKoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)

        Dim kax(4) As Integer
        Dim kay(4) As Integer
        Dim i, x1, y1, x2, y2 As Integer
        Dim W(2) As Integer

        Dim aax(4) As Integer
        Dim aay(4) As Integer


        kax(1) = cx + rr - 8
        kax(2) = cx + rr + 8
        kax(3) = cx + rr - 8
        kax(4) = cx + rr + 8

        kay(1) = cy - 3
        kay(2) = cy - 3
        kay(3) = cy + 3
        kay(4) = cy + 3

        For i = 1 To 4
            ' The mean is taken arithmetically, so an1 = 350 and an2 = 10 place the marks at 180°.
            W = Tenkaiten(cx, cy, kax(i), kay(i), (an1 + an2) / 2)
            aax(i) = W(1)
            aay(i) = W(2)
        Next
        g4.DrawLine(pen2b, aax(1), aay(1), aax(2), aay(2))
        g4.DrawLine(pen2b, aax(3), aay(3), aax(4), aay(4))

    End Sub
    ''' <summary>
    ''' KoEkigo uses the same geometry as GKoEkigo but draws through g instead of g4.
    ''' </summary>
    Public Sub KoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)

        Dim kax(4) As Integer
        Dim kay(4) As Integer
        Dim i, x1, y1, x2, y2 As Integer
        Dim W(2) As Integer

        Dim aax(4) As Integer
        Dim aay(4) As Integer


        kax(1) = cx + rr - 8
        kax(2) = cx + rr + 8
        kax(3) = cx + rr - 8
        kax(4) = cx + rr + 8

        kay(1) = cy - 3
        kay(2) = cy - 3
        kay(3) = cy + 3
        kay(4) = cy + 3

        For i = 1 To 4
            W = Tenkaiten(cx, cy, kax(i), kay(i), (an1 + an2) / 2)
            aax(i) = W(1)
            aay(i) = W(2)
        Next
        g.DrawLine(pen2b, aax(1), aay(1), aax(2), aay(2))
        g.DrawLine(pen2b, aax(3), aay(3), aax(4), aay(4))

    End Sub
    ''' <summary>
    ''' KoEkigo1 draws a single 16 px radial mark centred on the arc at radius rr, at the mean of
    ''' an1 and an2, using the same rotation as KoEkigo.
    ''' </summary>
    Public Sub KoEkigo1(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)

        Dim kax(2) As Integer
        Dim kay(2) As Integer
        Dim i, x1, y1, x2, y2 As Integer
        Dim W(2) As Integer

        Dim aax(2) As Integer
        Dim aay(2) As Integer


        kax(1) = cx + rr - 8
        kax(2) = cx + rr + 8

        kay(1) = cy
        kay(2) = cy


        For i = 1 To 2
            W = Tenkaiten(cx, cy, kax(i), kay(i), (an1 + an2) / 2)
            aax(i) = W(1)
            aay(i) = W(2)
        Next
        g.DrawLine(pen2b, aax(1), aay(1), aax(2), aay(2))

    End Sub


End Class
