' Draws a bowed marker curve along the segment from (ax, ay) to (bx, by) and places a text label
' off to one side of it. senho3 and Senatai share the same geometry. They take the segment's angle
' and length, then place points at 1/7, 2/7 and 3/7 of the length from each end, each rotated off
' the line by an angle that shrinks as the segment grows. A further pair of points farther out
' sets the label anchor. senho3 draws on every call with pen1b. Senatai draws a dashed npen curve
' only when write is True, chooses the label form by modori and returns an Integer.
Imports System.Math
Partial Public Class Form31
    Inherits Form

    '正三角形などの図の「辺」のところに値と端数ごとの直線を表示
    Sub senho3(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer,
       ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer,
       ByVal sh As String, ByVal sen As Boolean)
        '一個の長さ(bai)の値と、その「単位」(mなど)を表示
        'ax,ay,bx,by:区間の両端
        'bai:区間の長さに対する値の値
        'syurui:図形の種類

        Dim kaku As Single
        ' Draws the solid curve and its label for one segment. The label is the number of bai
        ' units when bai > 0 and the text sh otherwise, with "cm" appended when sen is True.
        ' syurui = 1 puts the bow on one side of the segment, and any other value puts it on the
        ' other side.
        Dim i, j, k, l, m, n, wax, way, wbx, wby As Integer
        Dim p, q, r, s, t, u, w, x, y, z As Integer
        Dim tx, ty As Integer
        Dim s3, s4 As String

        Dim kyori As Integer  '2点間の距離
        Dim x7, x2, x3 As Integer  'その距離の7分の1など
        Dim k1, k2 As Single   'その距離の角度

        ' kaku is the segment direction in degrees and kyori is its length rounded to an Integer.
        ' Example: from (0,0) to (700,0), kaku = 0, kyori = 700, x7 = 100, x2 = 200 and x3 = 300.
        kaku = Atan2(by - ay, bx - ax) * 180 / PI
        kyori = Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        x7 = kyori / 7
        x2 = kyori * 2 / 7
        x3 = kyori * 3 / 7
        ' k1 and k2 are the angles whose tangents are 80/kyori and 110/kyori. The point at x3
        ' therefore sits about 3/7·80 ≈ 34 px off the line, and the label about 3/7·110 ≈ 47 px
        ' off, whatever the length (for kyori 700, k1 ≈ 6.5° and k2 ≈ 8.9°).
        k1 = Math.Abs(Atan2(80, kyori) * 180 / PI)
        k2 = Math.Abs(Atan2(110, kyori) * 180 / PI)
        ' Rays from A use kaku plus the offset, and rays from B use 180 + kaku minus the offset,
        ' so both halves bend to the same side. The larger multipliers near the ends (1.3, 1.2)
        ' make the curve rise steeply from each endpoint.
        If syurui = 1 Then
            i = ax + x7 * Cos((kaku + k1 * 1.3) / 180 * PI)
            p = ay + x7 * Sin((kaku + k1 * 1.3) / 180 * PI)
            j = ax + x2 * Cos((kaku + k1 * 1.2) / 180 * PI)
            q = ay + x2 * Sin((kaku + k1 * 1.2) / 180 * PI)
            k = ax + x3 * Cos((kaku + k1 * 1) / 180 * PI)
            r = ay + x3 * Sin((kaku + k1 * 1) / 180 * PI)
            l = bx + x3 * Cos((180 + kaku - k1 * 1) / 180 * PI)
            s = by + x3 * Sin((180 + kaku - k1 * 1) / 180 * PI)
            m = bx + x2 * Cos((180 + kaku - k1 * 1.2) / 180 * PI)
            t = by + x2 * Sin((180 + kaku - k1 * 1.2) / 180 * PI)
            n = bx + x7 * Cos((180 + kaku - k1 * 1.3) / 180 * PI)
            u = by + x7 * Sin((180 + kaku - k1 * 1.3) / 180 * PI)
            ' (w, y) and (x, z) are the 3/7 points at the wider k2 angle. Their midpoint is the
            ' label anchor, just outside the curve's peak.
            w = ax + x3 * Cos((kaku + k2 * 1) / 180 * PI)
            y = ay + x3 * Sin((kaku + k2 * 1) / 180 * PI)
            x = bx + x3 * Cos((180 + kaku - k2 * 1) / 180 * PI)
            z = by + x3 * Sin((180 + kaku - k2 * 1) / 180 * PI)
        Else
            i = ax + x7 * Cos((kaku - k1 * 1.3) / 180 * PI)
            p = ay + x7 * Sin((kaku - k1 * 1.3) / 180 * PI)
            j = ax + x2 * Cos((kaku - k1 * 1.2) / 180 * PI)
            q = ay + x2 * Sin((kaku - k1 * 1.2) / 180 * PI)
            k = ax + x3 * Cos((kaku - k1 * 1) / 180 * PI)
            r = ay + x3 * Sin((kaku - k1 * 1) / 180 * PI)
            l = bx + x3 * Cos((180 + kaku + k1 * 1) / 180 * PI)
            s = by + x3 * Sin((180 + kaku + k1 * 1) / 180 * PI)
            m = bx + x2 * Cos((180 + kaku + k1 * 1.2) / 180 * PI)
            t = by + x2 * Sin((180 + kaku + k1 * 1.2) / 180 * PI)
            n = bx + x7 * Cos((180 + kaku + k1 * 1.3) / 180 * PI)
            u = by + x7 * Sin((180 + kaku + k1 * 1.3) / 180 * PI)
            w = ax + x3 * Cos((kaku - k2 * 1) / 180 * PI)
            y = ay + x3 * Sin((kaku - k2 * 1) / 180 * PI)
            x = bx + x3 * Cos((180 + kaku + k2 * 1) / 180 * PI)
            z = by + x3 * Sin((180 + kaku + k2 * 1) / 180 * PI)
        End If

        ' For the 700 px example with syurui = 1: w ≈ 296, x ≈ 404, y ≈ z ≈ 47, which gives an
        ' anchor of (350, 47).
        tx = (w + x) / 2
        ty = (y + z) / 2

        s4 = ""
        ' The bai > 0 test keeps the division out of the zero case. Example: kyori 700 with bai
        ' 100 gives the label "7".
        If bai > 0 Then
            '2点の間の長さが
            '基準となる値(bai)に何個分に当るかを計算
            s3 = Round(kyori / bai).ToString

            If sen = True Then
                s4 = "cm"
            End If
            s3 = s3 + s4
            ' Half the label width, at 15 px per character, centres the text on tx. Example:
            ' "12cm" gives (4/2)·15 = 30.
            wax = (s3.Length / 2) * 15

            ' Text that sorts from "a" up to just before "{" (under ordinal comparison, text
            ' starting with a lowercase letter) is drawn in fntcc and raised 20 px instead of 12.
            If s3 >= "a" And s3 < "{" Then
                g.DrawString(s3, fntcc, Brushes.Black, tx - wax, ty - 20)
            Else
                g.DrawString(s3, fnt1, Brushes.Black, tx - wax, ty - 12)
            End If
        Else
            ' When bai is zero or negative, the caller's text sh is shown as it is.
            s3 = sh

            If sen = True Then
                s4 = "cm"
            End If
            s3 = s3 + s4
            wax = (s3.Length / 2) * 15

            If s3 >= "a" And s3 < "{" Then
                g.DrawString(s3, fntcc, Brushes.Black, tx - wax, ty - 20)
            Else
                g.DrawString(s3, fnt1, Brushes.Black, tx - wax, ty - 12)
            End If
        End If
        Dim p1 As New Point(ax, ay)
        Dim p2 As New Point(i, p)
        Dim p3 As New Point(j, q)
        Dim p4 As New Point(k, r)
        Dim p5 As New Point(l, s)
        Dim p6 As New Point(m, t)
        Dim p7 As New Point(n, u)
        Dim p8 As New Point(bx, by)

        ' The eight points run A, three bow points near A, three near B, then B. DrawCurve with
        ' tension 0.2 fits a cardinal spline that stays close to straight pieces between them.
        Dim ppp As Point() = {p1, p2, p3, p4, p5, p6, p7, p8}
        g.DrawCurve(pen1b, ppp, 0.2)

    End Sub

    '区間の両端を指すを記号を、角度より単位長さ(1)を決めて描く関数
    'その指した位置の値を返す(動作選択で書かない)

    Function Senatai(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer,
                     ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer,
                     ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer,
                     ByVal write As Boolean) As Integer
        'ax,ay～bx,by:2点位置、bai:単位長さの値、syurui:図形の種類、sh:単位長さの値の単位
        'modori:文字列より演算した値を返す動作(0:単位の値を返す 1:分数の分子を返す
        '2数:*#/[,-]#...#の形式で返す 3:分数で[,-]N変換せずに返す)(動作選択で書く/書かない)
        'write:書く/書かないの制御(動作選択で書く/書かない)

        Dim kaku As Single
        ' Uses the same geometry as senho3, with a steeper end multiplier of 1.5. The label is
        ' pushed clear of the segment's midpoint, and modori selects both the label text and the
        ' return value.
        Dim i, j, k, l, m, n, o, wax, way, wbx, wby As Integer
        Dim p, q, r, s, t, u, w, x, y, z, aa As Integer
        Dim tx, ty As Integer
        Dim s3, s4, s5, sswork As String
        Dim sngo As Integer
        Dim xx, xxx, sg, www, waxx, xxxex, xxxdod, IRut, sgpls, jj As Integer

        Dim ax3 As Integer
        Dim kyori As Integer  '2点間の距離
        Dim x7, x2, x3 As Integer  'その距離の7分の1など
        Dim k1, k2 As Single   'その距離の角度

        ' The midpoint (ax3, ay3) is used only for the label-crowding test further down.
        ax3 = (ax + bx) / 2
        Dim ay3 As Integer = (ay + by) / 2
        ' The dash pattern is set on the shared npen at every call, even when write is False.
        ' Later users of npen keep it.
        npen.DashPattern = New Single() {4, 4, 4, 4}

        kaku = Atan2(by - ay, bx - ax) * 180 / PI
        kyori = Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        x7 = kyori / 7
        x2 = kyori * 2 / 7
        x3 = kyori * 3 / 7
        k1 = Math.Abs(Atan2(80, kyori) * 180 / PI)
        k2 = Math.Abs(Atan2(110, kyori) * 180 / PI)
        ' The curve pairs here are (j,p) through (o,u). The label points are (x,z) and (y,aa), so
        ' x and y play different roles than they do in senho3.
        If syurui = 1 Then
            '長さの既知のマーク
            j = ax + x7 * Cos((kaku + k1 * 1.5) / 180 * PI)
            p = ay + x7 * Sin((kaku + k1 * 1.5) / 180 * PI)
            k = ax + x2 * Cos((kaku + k1 * 1.2) / 180 * PI)
            q = ay + x2 * Sin((kaku + k1 * 1.2) / 180 * PI)
            l = ax + x3 * Cos((kaku + k1 * 1) / 180 * PI)
            r = ay + x3 * Sin((kaku + k1 * 1) / 180 * PI)
            m = bx + x3 * Cos((180 + kaku - k1 * 1) / 180 * PI)
            s = by + x3 * Sin((180 + kaku - k1 * 1) / 180 * PI)
            n = bx + x2 * Cos((180 + kaku - k1 * 1.2) / 180 * PI)
            t = by + x2 * Sin((180 + kaku - k1 * 1.2) / 180 * PI)
            o = bx + x7 * Cos((180 + kaku - k1 * 1.5) / 180 * PI)
            u = by + x7 * Sin((180 + kaku - k1 * 1.5) / 180 * PI)
            x = ax + x3 * Cos((kaku + k2 * 1) / 180 * PI)
            z = ay + x3 * Sin((kaku + k2 * 1) / 180 * PI)
            y = bx + x3 * Cos((180 + kaku - k2 * 1) / 180 * PI)
            aa = by + x3 * Sin((180 + kaku - k2 * 1) / 180 * PI)
        Else
            '長さの既知のマーク
            j = ax + x7 * Cos((kaku - k1 * 1.5) / 180 * PI)
            p = ay + x7 * Sin((kaku - k1 * 1.5) / 180 * PI)
            k = ax + x2 * Cos((kaku - k1 * 1.2) / 180 * PI)
            q = ay + x2 * Sin((kaku - k1 * 1.2) / 180 * PI)
            l = ax + x3 * Cos((kaku - k1 * 1) / 180 * PI)
            r = ay + x3 * Sin((kaku - k1 * 1) / 180 * PI)
            m = bx + x3 * Cos((180 + kaku + k1 * 1) / 180 * PI)
            s = by + x3 * Sin((180 + kaku + k1 * 1) / 180 * PI)
            n = bx + x2 * Cos((180 + kaku + k1 * 1.2) / 180 * PI)
            t = by + x2 * Sin((180 + kaku + k1 * 1.2) / 180 * PI)
            o = bx + x7 * Cos((180 + kaku + k1 * 1.5) / 180 * PI)
            u = by + x7 * Sin((180 + kaku + k1 * 1.5) / 180 * PI)
            x = ax + x3 * Cos((kaku - k2 * 1) / 180 * PI)
            z = ay + x3 * Sin((kaku - k2 * 1) / 180 * PI)
            y = bx + x3 * Cos((180 + kaku + k2 * 1) / 180 * PI)
            aa = by + x3 * Sin((180 + kaku + k2 * 1) / 180 * PI)
        End If

        tx = (x + y) / 2
        ty = (z + aa) / 2

        ' An anchor within about 31.6 px of the midpoint (squared distance under 1000) has its x
        ' offset stretched by 1.8. Only x moves. Example: for (0,0)–(0,50) with syurui = 1, the
        ' anchor is (-19, 25) and the squared distance is 361, so tx becomes -34, then -44 after
        ' the shift below.
        If (tx - ax3) ^ 2 + (ty - ay3) ^ 2 < 1000 Then
            '直線が引く長さと合成で、あまり近くならない
            tx = (tx - ax3) * 1.8 + ax3
        End If

        ' Nudges the label 10 px along x, in opposite directions for the two bow sides.
        If syurui = 1 Then
            tx = tx - 10
        Else
            tx = tx + 10
        End If

        'modori:文字列より演算した値を返す(0:単位の値を返す 1:分数の分子を返す
        '2数:*N1/N2,N3-N4+N5+...を返す 3:分数とN変換を返す)
        s4 = ""
        ' Any modori other than 0–3 draws no label and returns 0, the function's default value,
        ' although the curve is still drawn when write is True.
        Select Case modori
            Case 0  '0:単位の値を返す、1個の区間の長さを求める

                ' Case 0 labels the segment with sh plus the optional unit.
                s3 = sh

                If sen = True Then
                    s4 = "cm"
                End If
                s5 = s3 + s4
                wax = (s5.Length / 2) * 15
                If write = True Then
                    ' Lowercase-range text gets a ±20 shift, which nets ±10 against the earlier
                    ' ∓10. It is drawn in fntcc, and the unit follows at 15 px per character plus
                    ' 2.
                    If sh >= "a" And s3 < "{" Then
                        'sh は、単位のない値と単位を合わせたもの、s5も同じ
                        If syurui = 1 Then  '移動のための座標を調節
                            tx = tx + 20
                        Else
                            tx = tx - 20
                        End If
                        g.DrawString(s3, fntcc, Brushes.Black, tx - wax, ty - 18)
                        g.DrawString(s4, fnt1, Brushes.Black, tx - wax + s3.Length * 15 + 2, ty - 12)
                    Else  'sh を1文字ずつ表示

                        ' Other text is drawn one character at a time, advancing 14 px. A "√" adds
                        ' 5 px more, and w records where the radical's overbar starts.
                        s3 = sh
                        xx = (tx - wax)   '単位の書き始める座標
                        w = 0
                        x = 0
                        For jj = 1 To s3.Length
                            If Microsoft.VisualBasic.Left(s3, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, xx, ty - 12)
                                xx = xx + 14 + 5
                                w = xx
                            Else
                                g.DrawString(Microsoft.VisualBasic.Left(s3, 1), fnt1, Brushes.Black, xx, ty - 12)
                                xx = xx + 14
                            End If

                            s3 = s3.Substring(1)
                        Next
                        ' The overbar runs from just after the last "√" to 7 px past the text.
                        ' Example: for "2√3", starting at X it runs from X+33 to X+54, and the
                        ' unit goes at X+52.
                        x = xx + 7
                        If w <> 0 Then
                            g.DrawLine(pen2b, w, ty - 12 + 2, x, ty - 12 + 1)
                        End If
                        g.DrawString(s4, fnt1, Brushes.Black, xx + 5, ty - 12)
                    End If
                End If
                ' Returns kyori/bai rounded. bai must be nonzero, because the infinite or NaN
                ' quotient cannot be converted to Integer and the conversion throws an
                ' OverflowException.
                Senatai = kyori / bai

            Case 1  '1:分数の分子を返す、1個の区間の位置を求める

                '2点の間の長さが
                '基準となる値(bai)に何個分に当るかを計算
                s3 = Round(kyori / bai).ToString

                ' Case 1 labels the segment with the count of bai units rather than sh.
                If sen = True Then
                    s4 = "cm"
                End If
                s5 = s3 + s4
                wax = (s5.Length / 2) * 15
                If write = True Then
                    ' The label moves 20 px, which partly undoes or reinforces the earlier ±10
                    ' shift depending on syurui.
                    If syurui = 1 Then  '移動のための座標を調節
                        tx = tx + 20
                    Else
                        tx = tx - 20
                    End If
                    ' A numeric count sorts before "a", so numeric labels take the fnt1 branch,
                    ' with the unit placed 15 px per digit later.
                    If s3 >= "a" And s3 < "{" Then
                        'sh は、単位のない値と単位を合わせたもの、s5も同じ
                        g.DrawString(s3, fntcc, Brushes.Black, tx - wax, ty - 18)
                        g.DrawString(s4, fnt1, Brushes.Black, tx - wax + s3.Length * 15 + 2, ty - 12)
                    Else
                        g.DrawString(s3, fnt1, Brushes.Black, tx - wax, ty - 12)
                        g.DrawString(s4, fnt1, Brushes.Black, tx - wax + s3.Length * 15, ty - 12)
                    End If
                End If
                Senatai = kyori / bai

            Case 2  '2数:*#/[,-]#...#*の形式の文字列を返す、1個の区間と個数を求める

                ' Case 2 shows sh either as a stacked fraction (text starting with "#") or inline.
                ' It returns the rounded pixel length, so bai is never divided by here.
                s3 = sh

                If sen = True Then
                    s4 = "cm"
                End If
                s5 = s3 + s4
                wax = (s5.Length / 2) * 15
                If write = True Then
                    ' The fraction form is "#numerator/denominator#…". A missing "/" or missing
                    ' second "#" makes IndexOf return -1, and Left then throws.
                    If Microsoft.VisualBasic.Left(s3, 1) = "#" Then  '単位に#が含まれる
                        '#は文字と文字の間より1文字分左
                        '#/の間は文字1個分の長さ、#の後は必ず#が出る

                        s3 = sh
                        ' wax is reused as the label's left x, and way = ty - 9 is the middle line
                        ' that both fraction rows are placed from.
                        wax = (tx - wax)   '座標1  最初の文字列''''判断は中央
                        way = (ty - 20) + 11 '座標2  最初の文字列の高さ
                        ' Example: "#√3/2#" yields bunsi "√3" and bunbo "2".
                        s3 = s3.Remove(0, 1) + " "
                        sngo = s3.IndexOf("/")
                        '分子
                        Dim bunsi As String = Microsoft.VisualBasic.Left(s3, sngo)
                        s3 = s3.Remove(0, sngo + 1) + "   　  "
                        sngo = s3.IndexOf("#")
                        '分母
                        Dim bunbo As String = Microsoft.VisualBasic.Left(s3, sngo)
                        s3 = s3.Remove(0, sngo) + "    　 "

                        ' A zero numerator is drawn as a single "0", with no bar and no
                        ' denominator.
                        If bunsi = "0" Then
                            '分子が0
                            g.DrawString("0", fnt1, Brushes.Black, wax + xxx, way)
                            xxx = xxx + 15
                            sg = sg + 1
                        Else
                            ' A denominator of "1" prints only the numerator, inline, and advances
                            ' xxx by 15 px per character.
                            If bunbo = "1" Then
                                '分母が1
                                '分子を左詰めで表示
                                g.DrawString(bunsi, fnt1, Brushes.Black, wax + xxx, way)
                                xxx = xxx + bunsi.Length * 15
                                sg = sg + bunsi.ToString.Length
                            Else
                                '分子より分母の長さが長いとき  分子を左にずらして表示
                                If bunsi.ToString.Length < bunbo.ToString.Length Then
                                    ' A shorter numerator is shifted right 7 px per missing
                                    ' character (half of a 14 px advance), so it sits centred over
                                    ' the denominator.
                                    www = (bunbo.ToString.Length - bunsi.ToString.Length) * 7
                                    g.DrawString(bunsi.ToString, fnt1, Brushes.Black, wax + xxx + 5 + www, way - 13)
                                    '下段
                                    g.DrawString(bunbo.ToString, fnt1, Brushes.Black, wax + xxx + 5, 23 + way - 12)
                                    '線
                                    waxx = bunbo.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, wax + xxx + 5, 25 + way - 12, wax + xxx + waxx + 7, 25 + way - 12)
                                    sg = sg + bunbo.ToString.Length + 1
                                Else
                                    '分子より分母の長さが短いとき分母を左にずらして表示
                                    www = (bunsi.ToString.Length - bunbo.ToString.Length) * 7
                                    '上段
                                    xx = wax + xxx + 5
                                    ' These resets matter because IRut and sgpls widen the bar and
                                    ' nudge the denominator only when the numerator has a "√".
                                    IRut = 0
                                    xxxex = 0
                                    xxxdod = 0
                                    sgpls = 0

                                    For iii As Integer = 0 To bunsi.Length - 1

                                        If bunsi.Substring(iii, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, xx, way - 12)
                                            ' After a "√", the radical overbar starts 20 px past
                                            ' it. IRut = 6 extends the fraction bar, and sgpls = 2
                                            ' shifts the denominator right.
                                            xxxex = xx + 15 + 5
                                            xx = xx + 15 + 2
                                            IRut = 6
                                            sgpls = 2
                                        Else
                                            g.DrawString(bunsi.Substring(iii, 1), fnt1, Brushes.Black, xx, way - 13)
                                            xx = xx + 14
                                        End If

                                    Next
                                    ' For "√3/2" starting at W = wax + 5, the overbar runs from
                                    ' W+20 to W+36 at way - 10.
                                    If IRut = 6 Then
                                        xxxdod = xx + 5
                                        g.DrawLine(pen2b, xxxex, way - 10, xxxdod, way - 10)
                                    End If
                                    '下段
                                    g.DrawString(bunbo.ToString, fnt1, Brushes.Black, wax + xxx + 5 + www + sgpls, 23 + way - 12)

                                    '線
                                    waxx = bunsi.ToString.Length * 13 + 5
                                    ' For "√3/2", waxx = 31, so the bar runs from wax+5 to wax+44,
                                    ' and the denominator sits at wax+14. In the zero and
                                    ' denominator-1 paths, waxx and IRut stay 0, so any unit is
                                    ' placed just after xxx.
                                    g.DrawLine(pen2b, wax + xxx + 5, 25 + way - 12, wax + xxx + waxx + 7 + IRut, 25 + way - 12)

                                End If

                            End If
                        End If
                        '分子/分母  を図示した後  単位に相当する文字列

                        If sen = True Then  '単位に相当する文字列を表示（判断"cm"
                            '単位の開始座標
                            g.DrawString(s4, fnt1, Brushes.Black, wax + xxx + waxx + 7 + IRut + 5, ty - 12)
                        End If
                    Else  '単位に#が含まれない

                        '単位の文字列を1文字ずつ座標移動しながら表示
                        If sh >= "a" And s3 < "{" Then
                            'sh は、単位のない値と単位を合わせたもの、s5も同じ
                            If syurui = 1 Then  '移動のための座標を調節
                                ' In the non-fraction branch, the net shift cancels the earlier
                                ' ±10, so lowercase-range text sits on the raw anchor.
                                tx = tx + 20 - 10
                            Else
                                tx = tx - 20 + 10
                            End If
                            g.DrawString(s3, fntcc, Brushes.Black, tx - wax, ty - 18)
                            g.DrawString(s4, fnt1, Brushes.Black, tx - wax + s3.Length * 15 + 2, ty - 12)
                        Else
                            ' Same per-character drawing and radical overbar as case 0. The unit
                            ' is drawn only when sen is True.
                            s3 = sh
                            xx = (tx - wax)   '単位の書き始める座標
                            w = 0
                            x = 0
                            For jj = 1 To s3.Length
                                If Microsoft.VisualBasic.Left(s3, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, xx, ty - 12)
                                    xx = xx + 14 + 5
                                    w = xx
                                Else
                                    g.DrawString(Microsoft.VisualBasic.Left(s3, 1), fnt1, Brushes.Black, xx, ty - 12)
                                    xx = xx + 14
                                End If
                                s3 = s3.Substring(1)
                            Next
                            x = xx + 7
                            If w <> 0 Then
                                g.DrawLine(pen2b, w, ty - 12 + 2, x, ty - 12 + 1)
                            End If
                            If sen = True Then
                                g.DrawString(s4, fnt1, Brushes.Black, xx + 5, ty - 12)
                            End If

                        End If
                    End If
                End If
                ' Returns the segment length in pixels, ignoring bai.
                Senatai = Round(kyori)

            ' Case 3 matches case 1 except that the label gets no extra ±20 shift, and it returns
            ' the pixel length.
            Case 3    '3:分数で[,-]N変換して返す、N変換は**実装せず**、1個の区間の位置を求める

                '2点の間の長さが
                '基準となる値(bai)に何個分に当るかを計算
                s3 = Round(kyori / bai).ToString

                If sen = True Then
                    s4 = "cm"
                End If
                s5 = s3 + s4
                wax = (s5.Length / 2) * 15
                If write = True Then
                    ' Numeric counts take the else branch, so the unit follows at 15 px per digit.
                    If s3 >= "a" And s3 < "{" Then
                        'sh は、単位のない値と単位を合わせたもの、s5も同じ
                        g.DrawString(s3, fntcc, Brushes.Black, tx - wax, ty - 18)
                        g.DrawString(s4, fnt1, Brushes.Black, tx - wax + s3.Length * 15 + 2, ty - 12)
                    Else
                        g.DrawString(s3, fnt1, Brushes.Black, tx - wax, ty - 12)
                        g.DrawString(s4, fnt1, Brushes.Black, tx - wax + s3.Length * 15, ty - 12)
                    End If
                End If
                Senatai = Round(kyori)

        End Select

        '一定区間の長さを表す印の描画
        If write = True Then   '動作選択で書く/書かない
            ' The dashed curve is drawn only when write is True, through the same A, three-near-A,
            ' three-near-B, B sequence, with the outermost points at the wider 1.5·k1 angle.
            Dim p1 As New Point(ax, ay)
            Dim p2 As New Point(j, p)
            Dim p3 As New Point(k, q)
            Dim p4 As New Point(l, r)
            Dim p5 As New Point(m, s)
            Dim p6 As New Point(n, t)
            Dim p7 As New Point(o, u)
            Dim p8 As New Point(bx, by)

            Dim ppp As Point() = {p1, p2, p3, p4, p5, p6, p7, p8}
            ' A tension of 0.2 keeps the dashed spline close to straight pieces between the eight
            ' points.
            g.DrawCurve(npen, ppp, 0.2)

        End If

    End Function

End Class
