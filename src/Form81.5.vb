' Draws dimension-style annotations for a segment from A to B on the shared Graphics g: a smooth
' curve bowed out to one side of AB, plus a length label near the middle of the bow. senho3 draws
' a solid curve with pen1b and labels it. Senatai draws a dashed curve with npen, offers several
' label layouts (plain, per-character with a √ overbar, or a stacked fraction), can skip all
' drawing, and returns a length. Both build the curve the same way, from points at 1/7, 2/7 and
' 3/7 of the length in from each end, turned off the AB direction. g, the fonts fnt1 and fntcc,
' and the pens are form state that must exist before either routine is called.
Partial Public Class Form81
    Inherits System.Windows.Forms.Form

#Region "線段図"

    '''<summary>
    ''' 線分ABに沿って弧線を描き、その中央に長さを表示する
    ''' </summary>
    ''' <param name="ax">A座標のx</param>
    ''' <param name="ay">A座標のy</param>
    ''' <param name="bx">B座標のx</param>
    ''' <param name="by">B座標のy</param>
    ''' <param name="bai">1区間の長さ</param>
    ''' <param name="syurui">弧を描く側(1とそれ以外)</param>
    ''' <param name="sh">長さの表示</param>
    ''' <param name="sen">単位を表示する場合「cm」</param>
    Public Sub senho3(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean)

        ' r is the direction from A to B in degrees, from -180 to 180. Every control point below
        ' is placed by turning away from this direction (at A) or from its reverse, 180 + r (at
        ' B).
        Dim r As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI 'AとBの角度
        Dim kaku1 As Single
        Dim kaku2 As Single
        Dim ss As String '単位の文字列
        Dim sss As Integer '文字列の長さを入れる
        Dim aob As Integer 'aとbの長さ
        Dim t1x, t1y, t2x, t2y, t3x, t3y, t4x, t4y, t5x, t5y, t6x, t6y As Integer
        Dim v1x, v1y, v2x, v2y As Integer
        Dim b, c As Integer
        Dim cpx, cpy As Integer

        ' The distance is stored as an Integer, so it is rounded. If A and B coincide, aob is 0
        ' and every offset below is 0, so the curve collapses onto A.
        aob = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)

        ' b, c and aic are the distances from each end at which the control points sit. For aob =
        ' 140 they are 20, 40 and 60.
        b = aob / 7
        c = aob * 2 / 7

        Dim aic As Integer = aob * 3 / 7
        ' The turn angle shrinks as AB grows, which keeps the bow height roughly constant. For aob
        ' = 140, kaku1 is about 29.7°, and t3 sits about 60·sin(29.7°) ≈ 30 px off the line. For
        ' aob = 700 it sits about 34 px off. The height never exceeds 3/7 of 80 ≈ 34 px. kaku2
        ' uses 110 instead of 80, so the label anchor lies farther out than the curve.
        kaku1 = Math.Abs(Math.Atan2(50 * 1.6, aob) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(110, aob) * 180 / Math.PI)

        ' When syurui is 1, the angle is added at A and subtracted at B's reversed direction, so
        ' all six points land on the same side of AB. Any other value mirrors them to the other
        ' side. The larger factors near the ends (1.3, then 1.2, then 1) make the curve leave A
        ' and B more steeply than it runs in the middle.
        If syurui = 1 Then
            t1x = (ax + (b * Math.Cos((r + kaku1 * 1.3) / 180 * Math.PI)))
            t1y = (ay + (b * Math.Sin((r + kaku1 * 1.3) / 180 * Math.PI)))
            t2x = (ax + (c * Math.Cos((r + kaku1 * 1.2) / 180 * Math.PI)))
            t2y = (ay + (c * Math.Sin((r + kaku1 * 1.2) / 180 * Math.PI)))
            t3x = (ax + (aic * Math.Cos((r + kaku1 * 1) / 180 * Math.PI)))
            t3y = (ay + (aic * Math.Sin((r + kaku1 * 1) / 180 * Math.PI)))
            t4x = (bx + (aic * Math.Cos((180 + r - kaku1 * 1) / 180 * Math.PI)))
            t4y = (by + (aic * Math.Sin((180 + r - kaku1 * 1) / 180 * Math.PI)))
            t5x = (bx + (c * Math.Cos((180 + r - kaku1 * 1.2) / 180 * Math.PI)))
            t5y = (by + (c * Math.Sin((180 + r - kaku1 * 1.2) / 180 * Math.PI)))
            t6x = (bx + (b * Math.Cos((180 + r - kaku1 * 1.3) / 180 * Math.PI)))
            t6y = (by + (b * Math.Sin((180 + r - kaku1 * 1.3) / 180 * Math.PI)))

            ' v1 and v2 are used only to find the label position, as their midpoint. For aob = 140
            ' that point is about 60·sin(38.2°) ≈ 37 px from AB, just outside the curve's 30 px.
            v1x = (ax + (aic * Math.Cos((r + kaku2 * 1) / 180 * Math.PI)))
            v1y = (ay + (aic * Math.Sin((r + kaku2 * 1) / 180 * Math.PI)))
            v2x = (bx + (aic * Math.Cos((180 + r - kaku2 * 1) / 180 * Math.PI)))
            v2y = (by + (aic * Math.Sin((180 + r - kaku2 * 1) / 180 * Math.PI)))
        Else
            t1x = (ax + (b * Math.Cos((r - kaku1 * 1.3) / 180 * Math.PI)))
            t1y = (ay + (b * Math.Sin((r - kaku1 * 1.3) / 180 * Math.PI)))
            t2x = (ax + (c * Math.Cos((r - kaku1 * 1.2) / 180 * Math.PI)))
            t2y = (ay + (c * Math.Sin((r - kaku1 * 1.2) / 180 * Math.PI)))
            t3x = (ax + (aic * Math.Cos((r - kaku1 * 1) / 180 * Math.PI)))
            t3y = (ay + (aic * Math.Sin((r - kaku1 * 1) / 180 * Math.PI)))
            t4x = (bx + (aic * Math.Cos((180 + r + kaku1 * 1) / 180 * Math.PI)))
            t4y = (by + (aic * Math.Sin((180 + r + kaku1 * 1) / 180 * Math.PI)))
            t5x = (bx + (c * Math.Cos((180 + r + kaku1 * 1.2) / 180 * Math.PI)))
            t5y = (by + (c * Math.Sin((180 + r + kaku1 * 1.2) / 180 * Math.PI)))
            t6x = (bx + (b * Math.Cos((180 + r + kaku1 * 1.3) / 180 * Math.PI)))
            t6y = (by + (b * Math.Sin((180 + r + kaku1 * 1.3) / 180 * Math.PI)))

            v1x = (ax + (aic * Math.Cos((r - kaku2 * 1) / 180 * Math.PI)))
            v1y = (ay + (aic * Math.Sin((r - kaku2 * 1) / 180 * Math.PI)))
            v2x = (bx + (aic * Math.Cos((180 + r + kaku2 * 1) / 180 * Math.PI)))
            v2y = (by + (aic * Math.Sin((180 + r + kaku2 * 1) / 180 * Math.PI)))

        End If

        cpx = (v1x + v2x) / 2

        cpy = (v1y + v2y) / 2
        ss = ""

        ' With a positive bai, the caller's sh is replaced by the length in units, rounded
        ' half-to-even. For example, aob = 140 and bai = 20 give "7", or "7cm" when sen is True.
        ' Otherwise the caller's text is shown as given.
        If bai > 0 Then
            sh = Math.Round(aob / bai).ToString
            If sen = True Then ss = "cm"
            sh = sh & ss
            ' sss is half the label width, estimated at 15 px per character, and is used to center
            ' the text on cpx. For "7cm" it is 3/2·15 = 22.5, stored as 22.
            sss = sh.Length / 2 * 15
            ' This is a string comparison, and "{" follows "z" in character order. So under binary
            ' comparison, text starting with a lowercase a–z uses fntcc and sits 8 px higher than
            ' other text.
            If sh >= "a" And sh < "{" Then
                g.DrawString(sh, fntcc, Brushes.Black, cpx - sss, cpy - 20)
            Else

                g.DrawString(sh, fnt1, Brushes.Black, cpx - sss, cpy - 12)
            End If

        Else
            ' When bai is not positive, sh is drawn as supplied, with only the optional unit
            ' appended.
            If sen = True Then ss = "cm"
            sh = sh & ss
            sss = sh.Length / 2 * 15
            If sh >= "a" And sh < "{" Then
                g.DrawString(sh, fntcc, Brushes.Black, cpx - sss, cpy - 20)
            Else

                g.DrawString(sh, fnt1, Brushes.Black, cpx - sss, cpy - 12)
            End If

        End If

        Dim sP = New Point(ax, ay)
        Dim tP1 = New Point(t1x, t1y)
        Dim tP2 = New Point(t2x, t2y)
        Dim tP3 = New Point(t3x, t3y)
        Dim tP4 = New Point(t4x, t4y)
        Dim tP5 = New Point(t5x, t5y)
        Dim tP6 = New Point(t6x, t6y)
        Dim tP7 = New Point(bx, by)
        ' There are eight points: A, the six bow points, and B. The curve therefore starts and
        ' ends exactly at the segment's endpoints.
        Dim apts() As Point = {sP, tP1, tP2, tP3, tP4, tP5, tP6, tP7}
        ' A tension of 0.2 keeps the cardinal spline close to straight runs between the points.
        ' The label was drawn first, so the curve is painted over it.
        g.DrawCurve(pen1b, apts, 0.2)

    End Sub

    ''' <summary>
    ''' 線分ABに沿って点線の弧線を描き、その中央に長さを表示する
    ''' </summary>
    ''' <param name="ax">A座標のx</param>
    ''' <param name="ay">A座標のy</param>
    ''' <param name="bx">B座標のx</param>
    ''' <param name="by">B座標のy</param>
    ''' <param name="bai">1区間の長さ</param>
    ''' <param name="syurui">弧を描く側(1とそれ以外)</param>
    ''' <param name="sh">長さの表示</param>
    ''' <param name="sen">単位を表示する場合「cm」</param>
    ''' <param name="modori">表示の方法(0～3)</param>
    ''' <param name="write">描画する場合True</param>
    Public Function Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        ' The midpoint of AB is used below to push the label outward when it lands too close to
        ' the segment.
        Dim senx As Integer = (ax + bx) / 2
        Dim seny As Integer = (ay + by) / 2
        ' The dash pattern is set on the shared npen and stays set after this call returns, even
        ' when write is False.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        Dim r As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI 'AとBの角度
        Dim kaku1, kaku2 As Single
        Dim ss As String '単位の文字列
        Dim aob As Integer 'aとbの長さ
        Dim t1, t1x, t1y, t2x, t2y, t3x, t3y, t4x, t4y, t5x, t5y, t6x, t6y As Integer
        Dim v1x, v1y, v2x, v2y As Integer
        Dim y1 As Integer
        Dim b, c, d As Integer
        Dim cpx, cpy As Integer

        aob = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)

        b = aob / 7
        c = aob * 2 / 7
        d = aob * 3 / 7
        kaku1 = Math.Abs(Math.Atan2(50 * 1.6, aob) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(110, aob) * 180 / Math.PI)

        ' This matches senho3's geometry, except the end factor is 1.5 instead of 1.3, which gives
        ' a steeper take-off at A and B.
        If syurui = 1 Then
            t1x = (ax + (b * Math.Cos((r + kaku1 * 1.5) / 180 * Math.PI)))
            t1y = (ay + (b * Math.Sin((r + kaku1 * 1.5) / 180 * Math.PI)))
            t2x = (ax + (c * Math.Cos((r + kaku1 * 1.2) / 180 * Math.PI)))
            t2y = (ay + (c * Math.Sin((r + kaku1 * 1.2) / 180 * Math.PI)))
            t3x = (ax + (d * Math.Cos((r + kaku1 * 1) / 180 * Math.PI)))
            t3y = (ay + (d * Math.Sin((r + kaku1 * 1) / 180 * Math.PI)))
            t4x = (bx + (d * Math.Cos((180 + r - kaku1 * 1) / 180 * Math.PI)))
            t4y = (by + (d * Math.Sin((180 + r - kaku1 * 1) / 180 * Math.PI)))
            t5x = (bx + (c * Math.Cos((180 + r - kaku1 * 1.2) / 180 * Math.PI)))
            t5y = (by + (c * Math.Sin((180 + r - kaku1 * 1.2) / 180 * Math.PI)))
            t6x = (bx + (b * Math.Cos((180 + r - kaku1 * 1.5) / 180 * Math.PI)))
            t6y = (by + (b * Math.Sin((180 + r - kaku1 * 1.5) / 180 * Math.PI)))

            v1x = (ax + (d * Math.Cos((r + kaku2 * 1) / 180 * Math.PI)))
            v1y = (ay + (d * Math.Sin((r + kaku2 * 1) / 180 * Math.PI)))
            v2x = (bx + (d * Math.Cos((180 + r - kaku2 * 1) / 180 * Math.PI)))
            v2y = (by + (d * Math.Sin((180 + r - kaku2 * 1) / 180 * Math.PI)))

        Else
            t1x = (ax + (b * Math.Cos((r - kaku1 * 1.5) / 180 * Math.PI)))
            t1y = (ay + (b * Math.Sin((r - kaku1 * 1.5) / 180 * Math.PI)))
            t2x = (ax + (c * Math.Cos((r - kaku1 * 1.2) / 180 * Math.PI)))
            t2y = (ay + (c * Math.Sin((r - kaku1 * 1.2) / 180 * Math.PI)))
            t3x = (ax + (d * Math.Cos((r - kaku1 * 1) / 180 * Math.PI)))
            t3y = (ay + (d * Math.Sin((r - kaku1 * 1) / 180 * Math.PI)))
            t4x = (bx + (d * Math.Cos((180 + r + kaku1 * 1) / 180 * Math.PI)))
            t4y = (by + (d * Math.Sin((180 + r + kaku1 * 1) / 180 * Math.PI)))
            t5x = (bx + (c * Math.Cos((180 + r + kaku1 * 1.2) / 180 * Math.PI)))
            t5y = (by + (c * Math.Sin((180 + r + kaku1 * 1.2) / 180 * Math.PI)))
            t6x = (bx + (b * Math.Cos((180 + r + kaku1 * 1.5) / 180 * Math.PI)))
            t6y = (by + (b * Math.Sin((180 + r + kaku1 * 1.5) / 180 * Math.PI)))

            v1x = (ax + (d * Math.Cos((r - kaku2 * 1) / 180 * Math.PI)))
            v1y = (ay + (d * Math.Sin((r - kaku2 * 1) / 180 * Math.PI)))
            v2x = (bx + (d * Math.Cos((180 + r + kaku2 * 1) / 180 * Math.PI)))
            v2y = (by + (d * Math.Sin((180 + r + kaku2 * 1) / 180 * Math.PI)))

        End If


        cpx = (v1x + v2x) / 2


        cpy = (v1y + v2y) / 2
        ' If the label anchor lies within √1000 ≈ 31.6 px of AB's midpoint, only its x offset is
        ' stretched by 1.8. For example, an x offset of 20 becomes 36; cpy is unchanged.
        If ((cpx - senx) ^ 2 + (cpy - seny) ^ 2) < 1000 Then
            cpx = ((cpx - senx) * 1.8) + senx
        End If
        ' The label is nudged 10 px left for side 1 and 10 px right for the other side. Several
        ' branches below adjust this nudge again.
        If syurui = 1 Then
            cpx = cpx - 10

        Else
            cpx = cpx + 10
        End If


        ss = ""

        Dim sh2 As String
        Dim shi As Integer
        ' modori picks the label layout and the return value. Modes 0 and 1 return aob/bai. Modes
        ' 2 and 3 return the rounded pixel length. Any other value draws no label and returns 0.
        ' In modes 0, 1 and 3, bai must be nonzero, because an infinite or undefined quotient
        ' cannot be converted to Integer.
        Select Case modori
            Case 0

                sh2 = sh
                If sen = True Then ss = "cm"
                sh2 = sh2 & ss
                shi = sh2.Length / 2 * 15
                If write = True Then
                    If sh >= "a" And sh < "{" Then
                        ' For side 1 this turns the earlier -10 into a net +10, and the other side
                        ' gets the mirror. The unit is then drawn in fnt1 just after an estimated
                        ' 15 px per character of sh.
                        If syurui = 1 Then cpx = cpx + 20 Else cpx = cpx - 20
                        g.DrawString(sh, fntcc, Brushes.Black, cpx - shi, cpy - 18)
                        g.DrawString(ss, fnt1, Brushes.Black, cpx - shi + (sh.Length * 15) + 2, cpy - 12)
                    Else
                        ' Non-lowercase text is drawn one character at a time, 14 px apart. A √
                        ' advances 19 px and records where its overbar starts. The loop bound is
                        ' fixed at the start, and each pass consumes the first character of sh2.
                        sh2 = sh
                        t1 = cpx - shi
                        Dim 結んだ位置 As Integer = 0
                        Dim 結び끝 As Integer = 0
                        For i As Integer = 1 To sh2.Length
                            If Microsoft.VisualBasic.Left(sh2, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, t1, cpy - 12)
                                t1 = t1 + 14 + 5
                                結んだ位置 = t1
                            Else
                                g.DrawString(Microsoft.VisualBasic.Left(sh2, 1), fnt1, Brushes.Black, t1, cpy - 12)
                                t1 = t1 + 14

                            End If
                            sh2 = sh2.Substring(1)
                        Next
                        結び끝 = t1 + 7
                        ' The overbar runs from just after the last √ to 7 px past the final
                        ' character. For "2√3", the √ sits at t1+14, the bar starts at t1+33, and
                        ' the text ends at t1+47, so the bar reaches t1+54.
                        If 結んだ位置 <> 0 Then
                            g.DrawLine(pen2b, 結んだ位置, cpy - 12 + 2, 結び끝, cpy - 12 + 1)
                        End If

                        ' ss is empty when sen is False, so this draws nothing in that case.
                        g.DrawString(ss, fnt1, Brushes.Black, t1 + 5, cpy - 12)
                    End If
                End If

                ' This is the ratio of pixels to unit length, converted to Integer with
                ' half-to-even rounding.
                Senatai = aob / bai

            Case 1

                ' Mode 1 ignores the caller's sh and shows the rounded unit count. sh is a
                ' by-value parameter, so the caller's variable is untouched.
                sh = Math.Round(aob / bai).ToString
                If sen = True Then ss = "cm"
                sh2 = sh & ss
                shi = sh2.Length / 2 * 15
                If write = True Then
                    ' Unlike mode 0, this 20 px shift applies to every label in mode 1, not only
                    ' lowercase text.
                    If syurui = 1 Then cpx = cpx + 20 Else cpx = cpx - 20

                    If sh >= "a" And sh < "{" Then
                        g.DrawString(sh, fntcc, Brushes.Black, cpx - shi, cpy - 18)
                        g.DrawString(ss, fnt1, Brushes.Black, cpx - shi + (sh.Length * 15) + 2, cpy - 12)

                    Else
                        g.DrawString(sh, fnt1, Brushes.Black, cpx - shi, cpy - 12)
                        g.DrawString(ss, fnt1, Brushes.Black, cpx - shi + (sh.Length * 15), cpy - 12)
                    End If

                End If

                Senatai = aob / bai

            Case 2

                sh2 = sh
                If sen = True Then ss = "cm"
                sh2 = sh2 & ss
                shi = sh2.Length / 2 * 15
                If write = True Then
                    ' Text of the form "#numerator/denominator#" is drawn as a stacked fraction.
                    ' Both the "/" and a closing "#" must be present, otherwise a negative length
                    ' reaches Left.
                    If Microsoft.VisualBasic.Left(sh, 1) = "#" Then

                        sh2 = sh

                        '上寄せ

                        t1 = cpx - shi
                        ' y1 is cpy - 9. The numerator is drawn at about cpy - 22, the denominator
                        ' at cpy + 2, and the bar at cpy + 4.
                        y1 = (cpy - 20) + 11
                        sh2 = sh2.Remove(0, 1) + " "
                        Dim shi1 As Integer = sh2.IndexOf("/")
                        Dim a1 As String = Microsoft.VisualBasic.Left(sh2, shi1)
                        sh2 = sh2.Remove(0, shi1 + 1) + "   　  "
                        shi1 = sh2.IndexOf("#")
                        Dim a2 As String = Microsoft.VisualBasic.Left(sh2, shi1)
                        sh2 = sh2.Remove(0, shi1) + "    　 "
                        Dim syoku1 As Integer = 0
                        Dim syoku2 As Integer = 0
                        Dim korab As Integer = 0
                        Dim ルート1関 As Integer = 0
                        ' A numerator of "0" is drawn alone as 0, and a denominator of "1" shows
                        ' just the numerator. In both cases no bar is drawn and korab stays 0.
                        If a1 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, t1 + syoku1, y1)
                            syoku1 = syoku1 + 15
                            syoku2 = syoku2 + 1
                        ElseIf a2 = "1" Then
                            g.DrawString(a1, fnt1, Brushes.Black, t1 + syoku1, y1)
                            syoku1 = syoku1 + (a1.Length * 15)
                            syoku2 = syoku2 + a1.ToString.Length
                        ElseIf (a1.ToString.Length < a2.ToString.Length) Then
                            Dim kuhaku As Integer = a2.ToString.Length - a1.ToString.Length
                            kuhaku = kuhaku * 7
                            g.DrawString((a1.ToString), fnt1, Brushes.Black, t1 + syoku1 + 5 + kuhaku, y1 - 13)
                            g.DrawString((a2.ToString), fnt1, Brushes.Black, t1 + syoku1 + 5, (23 + y1) - 12)

                            korab = ((a2.ToString.Length * 13) + 5)
                            g.DrawLine(pen2b, t1 + syoku1 + 5, (25 + y1) - 12, t1 + syoku1 + korab + 7, (25 + y1) - 12)
                            syoku2 = syoku2 + a2.ToString.Length + 1
                        Else
                            ' Here the numerator is at least as long as the denominator and may
                            ' contain √. Each √ advances 17 px and starts an overbar 3 px further
                            ' on. ルート1関 then widens the fraction bar by 6 px, and ルート2動 moves the
                            ' denominator 2 px right.
                            Dim kuhaku As Integer = a1.ToString.Length - a2.ToString.Length
                            kuhaku = kuhaku * 7
                            Dim ルート1 As Integer
                            Dim ルート2 As Integer
                            Dim ルート2関 As Integer
                            Dim ルート2動 As Integer = 0
                            ルート1 = t1 + syoku1 + 5
                            ルート1関 = 0
                            ルート2 = 0
                            ルート2関 = 0
                            For i As Integer = 0 To a1.Length - 1
                                If a1.Substring(i, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, ルート1, y1 - 12)
                                    ルート2 = ルート1 + 15 + 5
                                    ルート1 = ルート1 + 15 + 2
                                    ルート1関 = 6
                                    ルート2動 = 2
                                Else
                                    g.DrawString((a1.Substring(i, 1)), fnt1, Brushes.Black, ルート1, y1 - 13)
                                    ルート1 = ルート1 + 14
                                End If
                            Next
                            ' The overbar covers the radicand up to 5 px past the last numerator
                            ' character, 3 px below the numerator's top line.
                            If ルート1関 = 6 Then
                                ルート2関 = ルート1 + 5
                                g.DrawLine(pen2b, ルート2, y1 - 10, ルート2関, y1 - 10)
                            End If
                            g.DrawString((a2.ToString), fnt1, Brushes.Black, t1 + syoku1 + 5 + kuhaku + ルート2動, (23 + y1) - 12)

                            korab = ((a1.ToString.Length * 13) + 5)
                            g.DrawLine(pen2b, t1 + syoku1 + 5, (25 + y1) - 12, t1 + syoku1 + korab + 7 + ルート1関, (25 + y1) - 12)
                        End If
                        ' The unit sits 5 px after the fraction bar's right end, on the normal
                        ' label line.
                        If sen = True Then
                            g.DrawString(ss, fnt1, Brushes.Black, t1 + syoku1 + korab + 7 + ルート1関 + 5, cpy - 12)
                        End If
                    Else
                        If sh >= "a" And sh < "{" Then

                            ' For lowercase text in mode 2, this cancels the earlier 10 px nudge,
                            ' so the label is centered on the anchor itself.
                            If syurui = 1 Then cpx = cpx + 20 - 10 Else cpx = cpx - 20 + 10
                            g.DrawString(sh, fntcc, Brushes.Black, cpx - shi, cpy - 18)
                            g.DrawString(ss, fnt1, Brushes.Black, cpx - shi + (sh.Length * 15) + 2, cpy - 12)
                        Else

                            ' Apart from its lowercase shift, this repeats mode 0's per-character
                            ' √ layout, except that the unit is drawn only when sen is True.
                            sh2 = sh
                            t1 = cpx - shi
                            Dim 結んだ位置 As Integer = 0
                            Dim 結び끝 As Integer = 0
                            For i As Integer = 1 To sh2.Length
                                If Microsoft.VisualBasic.Left(sh2, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, t1, cpy - 12)
                                    t1 = t1 + 14 + 5
                                    結んだ位置 = t1
                                Else
                                    g.DrawString(Microsoft.VisualBasic.Left(sh2, 1), fnt1, Brushes.Black, t1, cpy - 12)
                                    t1 = t1 + 14

                                End If
                                sh2 = sh2.Substring(1)
                            Next
                            結び끝 = t1 + 7
                            If 結んだ位置 <> 0 Then
                                g.DrawLine(pen2b, 結んだ位置, cpy - 12 + 2, 結び끝, cpy - 12 + 1)
                            End If

                            If sen = True Then
                                g.DrawString(ss, fnt1, Brushes.Black, t1 + 5, cpy - 12)
                            End If


                        End If

                    End If
                End If

                ' Mode 2 returns the on-screen length in pixels rather than a unit count.
                Senatai = Math.Round(aob)
            Case 3

                ' Mode 3 labels like mode 1 but keeps the label on the nudged anchor without the
                ' extra 20 px shift, and returns pixels.
                sh = Math.Round(aob / bai).ToString
                If sen = True Then ss = "cm"
                sh2 = sh & ss
                shi = sh2.Length / 2 * 15
                If write = True Then
                    If sh >= "a" And sh < "{" Then
                        g.DrawString(sh, fntcc, Brushes.Black, cpx - shi, cpy - 18)
                        g.DrawString(ss, fnt1, Brushes.Black, cpx - shi + (sh.Length * 15) + 2, cpy - 12)

                    Else
                        g.DrawString(sh, fnt1, Brushes.Black, cpx - shi, cpy - 12)
                        g.DrawString(ss, fnt1, Brushes.Black, cpx - shi + (sh.Length * 15), cpy - 12)
                    End If
                End If

                Senatai = Math.Round(aob)
        End Select
        ' With write False, nothing is drawn and only the return value is produced. This lets
        ' callers measure a segment without painting it.
        If write = True Then
            Dim sP = New Point(ax, ay)
            Dim tP1 = New Point(t1x, t1y)
            Dim tP2 = New Point(t2x, t2y)
            Dim tP3 = New Point(t3x, t3y)
            Dim tP4 = New Point(t4x, t4y)
            Dim tP5 = New Point(t5x, t5y)
            Dim tP6 = New Point(t6x, t6y)
            Dim tP7 = New Point(bx, by)
            Dim apts() As Point = {sP, tP1, tP2, tP3, tP4, tP5, tP6, tP7}
            g.DrawCurve(npen, apts, 0.2)
        End If

    End Function

#End Region


End Class
