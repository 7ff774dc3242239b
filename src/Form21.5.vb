' Draws a dashed, bowed dimension curve between two points with a label beside its middle, and
' returns the point-to-point distance divided by bai. GSenatai first computes control points off
' the straight line on the side chosen by syurui. It then places the label using a second, wider
' set of offset points. The label is drawn according to modori and the spline last, both only when
' write is True. All drawing goes through the form's shared pg, npen, pen2b, fnt1 and fntcc
' members, and npen's dash pattern is reset on every call even when nothing is drawn.
Partial Public Class Form21
    Inherits Form


    ''' <summary>
    ''' With write False nothing is drawn and only the scaled length comes back. modori 0 and 2
    ''' label with sh, and 1 and 3 with the rounded scaled length. Any other modori draws no label
    ''' and returns 0, because the result is never assigned. syurui 1 adds the offset angles near a,
    ''' and any other value subtracts them, bending to the opposite side.
    ''' </summary>
    Function GSenatai(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer
        'syurui 1:左   2:下  3:SS
        Dim kx, ky As Integer
        Dim ang, pang, p2ang As Single
        Dim aa, aak As Integer
        Dim syaku As String
        Dim s, f As String
        Dim i, x, xx, y, Sstart, SS As Integer
        Dim ax1, ay1, ax2, ay2, ax3, ay3, ax4, ay4, ax5, ay5, ax6, ay6, ax7, ay7 As Integer
        Dim ax0, taxa, taxb, taya, tayb As Integer
        ' Midpoint of the line, used later to test whether the label anchor crowds it; the Double
        ' quotients round on assignment to Integer.
        kx = (ax + bx) / 2
        ky = (ay + by) / 2
        ' This changes the shared pen on every call, not only when drawing.
        npen.DashPattern = New Single() {4, 4, 4, 4}           '破線のパターン

        ang = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        SS = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        ' SS is split into sevenths: ax0, aa and aak are the distances 1/7, 2/7 and 3/7 from each
        ' end at which control points sit. For a=(0,0) and b=(400,0), SS=400 gives ax0=57, aa=114
        ' and aak=171 after rounding.
        ax0 = SS / 7
        aa = SS * 2 / 7
        aak = SS * 3 / 7


        ' pang and p2ang are the angles whose tangents are 80/SS and 110/SS, so the angular bulge
        ' shrinks as the line lengthens; for SS=400 they are about 11.31° and 15.38°. p2ang is
        ' larger, so the label points sit farther out than the curve.
        pang = Math.Abs(Math.Atan2(80, SS) * 180 / Math.PI)
        p2ang = Math.Abs(Math.Atan2(110, SS) * 180 / Math.PI)
        If syurui = 1 Then
            ' Near a, the offset angle steps down from 1.5 to 1.2 to 1 times pang as the distance
            ' grows, so the curve leaves a at a steep angle and flattens toward the middle.
            ax1 = ax + ax0 * Math.Cos((ang + pang * 1.5) / 180 * Math.PI)
            ay1 = ay + ax0 * Math.Sin((ang + pang * 1.5) / 180 * Math.PI)
            ax2 = ax + aa * Math.Cos((ang + pang * 1.2) / 180 * Math.PI)
            ay2 = ay + aa * Math.Sin((ang + pang * 1.2) / 180 * Math.PI)
            ax3 = ax + aak * Math.Cos((ang + pang * 1) / 180 * Math.PI)
            ay3 = ay + aak * Math.Sin((ang + pang * 1) / 180 * Math.PI)

            ' Points near b mirror those near a: measured from b along ang+180, with the offset
            ' subtracted so they fall on the same side. taxa/tayb hold the 3/7 point and taya/taxb
            ' the 2/7 point, and the final point array pairs them that way.
            taxa = bx + aak * Math.Cos((180 + ang - pang * 1) / 180 * Math.PI)
            tayb = by + aak * Math.Sin((180 + ang - pang * 1) / 180 * Math.PI)

            taya = bx + aa * Math.Cos((180 + ang - pang * 1.2) / 180 * Math.PI)
            taxb = by + aa * Math.Sin((180 + ang - pang * 1.2) / 180 * Math.PI)
            ax4 = bx + ax0 * Math.Cos((180 + ang - pang * 1.5) / 180 * Math.PI)
            ay4 = by + ax0 * Math.Sin((180 + ang - pang * 1.5) / 180 * Math.PI)

            'target point
            ax5 = ax + aak * Math.Cos((ang + p2ang * 1) / 180 * Math.PI)
            ' ax5/ay5 and ax6/ay6 lie 3/7 from each end at the wider p2ang offset, and their
            ' midpoint becomes the label anchor.
            ay5 = ay + aak * Math.Sin((ang + p2ang * 1) / 180 * Math.PI)
            ax6 = bx + aak * Math.Cos((180 + ang - p2ang * 1) / 180 * Math.PI)
            ay6 = by + aak * Math.Sin((180 + ang - p2ang * 1) / 180 * Math.PI)

        Else
            ' Mirror image of the branch above: offsets are subtracted near a and added near b.
            ax1 = ax + ax0 * Math.Cos((ang - pang * 1.5) / 180 * Math.PI)
            ay1 = ay + ax0 * Math.Sin((ang - pang * 1.5) / 180 * Math.PI)
            ax2 = ax + aa * Math.Cos((ang - pang * 1.2) / 180 * Math.PI)
            ay2 = ay + aa * Math.Sin((ang - pang * 1.2) / 180 * Math.PI)
            ax3 = ax + aak * Math.Cos((ang - pang * 1) / 180 * Math.PI)
            ay3 = ay + aak * Math.Sin((ang - pang * 1) / 180 * Math.PI)

            taxa = bx + aak * Math.Cos((180 + ang + pang * 1) / 180 * Math.PI)
            tayb = by + aak * Math.Sin((180 + ang + pang * 1) / 180 * Math.PI)
            taya = bx + aa * Math.Cos((180 + ang + pang * 1.2) / 180 * Math.PI)
            taxb = by + aa * Math.Sin((180 + ang + pang * 1.2) / 180 * Math.PI)
            ax4 = bx + ax0 * Math.Cos((180 + ang + pang * 1.5) / 180 * Math.PI)
            ay4 = by + ax0 * Math.Sin((180 + ang + pang * 1.5) / 180 * Math.PI)

            'target point
            ax5 = ax + aak * Math.Cos((ang - p2ang * 1) / 180 * Math.PI)
            ay5 = ay + aak * Math.Sin((ang - p2ang * 1) / 180 * Math.PI)
            ax6 = bx + aak * Math.Cos((180 + ang + p2ang * 1) / 180 * Math.PI)
            ay6 = by + aak * Math.Sin((180 + ang + p2ang * 1) / 180 * Math.PI)

        End If
        ' In the 400-long example with syurui 1, ax5≈165, ay5≈45, ax6≈235 and ay6≈45, so ax7=200
        ' and ay7=45.
        ax7 = (ax5 + ax6) / 2
        ay7 = (ay5 + ay6) / 2

        ' If the anchor lies within about 31.6 units of the midpoint (squared distance under
        ' 1000), only its x offset from kx is stretched by 1.8. The example's squared distance of
        ' 2025 skips this.
        If (ax7 - kx) ^ 2 + (ay7 - ky) ^ 2 < 1000 Then
            ax7 = (ax7 - kx) * 1.8 + kx
        End If


        ' Moves the label 10 units in x, negative for syurui 1; the example anchor becomes 190.
        If syurui = 1 Then
            ax7 = ax7 - 10
        Else
            ax7 = ax7 + 10
        End If

        s = ""


        Select Case modori
            Case 0
                syaku = sh                      '変更
                If sen Then s = "cm"                   '単位を付加

                f = syaku + s

                ' Half the label width at 15 units per character, so the text centres on ax7;
                ' "12cm" has 4 characters and gives 30.
                Sstart = f.Length / 2 * 15
                If write Then      'もどり値を求める。自動拡大の場合True
                    ' Under binary comparison, a string at or above "a" and below "{" starts with
                    ' a lowercase ASCII letter. Such labels use fntcc, sit 6 units higher and move
                    ' 20 further outward, outweighing the earlier 10-unit shift.
                    If sh >= "a" And syaku < "{" Then       '小文字の場合
                        If syurui = 1 Then
                            ax7 = ax7 + 20
                        Else
                            ax7 = ax7 - 20
                        End If
                        pg.DrawString(syaku, fntcc, Brushes.Black, ax7 - Sstart, ay7 - 18)
                        pg.DrawString(s, fnt1, Brushes.Black, ax7 - Sstart + syaku.Length * 15 + 2, ay7 - 12)

                    Else

                        syaku = sh
                        x = ax7 - Sstart

                        xx = 0
                        y = 0
                        ' Characters are drawn one at a time, 14 apart, while syaku is consumed
                        ' from the front. After a √ the step is 19, and xx remembers where the
                        ' radicand starts.
                        For i = 1 To syaku.Length

                            If Strings.Left(syaku, 1) = "√" Then
                                pg.DrawString("√", fnt1, Brushes.Black, x, ay7 - 12)
                                x = x + 14 + 5
                                xx = x
                            Else
                                pg.DrawString(Strings.Left(syaku, 1), fnt1, Brushes.Black, x, ay7 - 12)
                                x = x + 14
                            End If
                            syaku = syaku.Substring(1)
                        Next

                        ' The radical bar runs from the last radicand start to 7 past the final
                        ' character, dropping one unit. With no √, xx stays 0 and no bar is drawn.
                        y = x + 7
                        If xx <> 0 Then
                            pg.DrawLine(pen2b, xx, ay7 - 12 + 2, y, ay7 - 12 + 1)
                        End If
                        ' Here the unit is drawn even when sen is False, in which case s is empty.
                        pg.DrawString(s, fnt1, Brushes.Black, x + 5, ay7 - 12)
                    End If


                End If
                ' The Integer result rounds the scaled length, so SS=400 with bai=20 returns 20. A
                ' bai of 0 makes the quotient infinite or NaN, and converting that to Integer
                ' throws.
                GSenatai = (SS / bai)          'bai分の 1を返す
            Case 1
                syaku = Math.Round(SS / bai).ToString       '変更
                If sen Then s = "cm"                   '単位を付加
                f = syaku + s   '単位とSSを連結
                Sstart = f.Length / 2 * 15             'スタートまで
                If write Then      'もどり値を求める。自動拡大の場合True
                    ' Unlike case 3, the label always moves 20 outward before drawing.
                    If syurui = 1 Then ax7 = ax7 + 20 Else ax7 = ax7 - 20
                    ' A numeric label sorts below "a", so it normally takes the else branch.
                    If syaku >= "a" And syaku < "{" Then       '小文字の場合
                        pg.DrawString(syaku, fntcc, Brushes.Black, ax7 - Sstart, ay7 - 18)
                        pg.DrawString(s, fnt1, Brushes.Black, ax7 - Sstart + syaku.Length * 15 + 2, ay7 - 12)
                    Else
                        pg.DrawString(syaku, fnt1, Brushes.Black, ax7 - Sstart, ay7 - 12)
                        pg.DrawString(s, fnt1, Brushes.Black, ax7 - Sstart + syaku.Length * 15, ay7 - 12)
                    End If
                End If
                GSenatai = SS / bai          'bai分の 1を返す
            Case 2
                syaku = sh   '部分 回答
                If sen Then s = "cm"                   '単位を付加
                f = syaku + s   '単位とSSを連結
                Sstart = f.Length / 2 * 15             'スタートまで
                If write Then      'もどり値を求める。自動拡大の場合True

                    ' Fraction form expects sh as "#numerator/denominator#"; "#3/4#" yields ssh
                    ' "3" and bsh "4". Without a "/" or a following "#", IndexOf returns -1 and
                    ' Strings.Left throws.
                    If Strings.Left(sh, 1) = "#" Then        '分数形式の場合
                        syaku = sh
                        x = ax7 - Sstart
                        ' The numerator is drawn at about y-13, the denominator at y+11 and the
                        ' fraction bar at y+13.
                        y = ay7 - 20 + 11
                        Dim p1 As Integer  '分数形式の長さ
                        Dim p2 As Integer
                        Dim ssh, bsh As String
                        Dim fbk, gbk As Integer
                        Dim haba, konflag, pp, f2, f3, j As Integer

                        syaku = syaku.Remove(0, 1) + " "       '#を削除し後ろにスペースを加える
                        p1 = syaku.IndexOf("/")       'スラッシュの位置

                        ssh = Strings.Left(syaku, p1)         '第1項
                        syaku = syaku.Remove(0, p1 + 1) + "   　  "    '第1項とスラッシュを削除
                        p1 = syaku.IndexOf("#")     '次のｽﾄｯﾊﾟｰの位置
                        bsh = Strings.Left(syaku, p1)         '第2項
                        syaku = syaku.Remove(0, p1) + "    　 "     '第2項を削除
                        '二項の長さは bsh ssh


                        If ssh = "0" Then    '答えが0の場合
                            ' A zero numerator is shown as a plain 0 with no bar. fbk starts at 0
                            ' and advances 15, so a following unit clears the 0.
                            pg.DrawString("0", fnt1, Brushes.Black, x + fbk, y) : fbk = fbk + 15 : gbk = gbk + 1    '第１項を表示
                        ElseIf bsh = "1" Then '分母が1の場合
                            ' With a denominator of 1, the numerator is printed inline with no
                            ' bar, and fbk advances by its width.
                            pg.DrawString(ssh, fnt1, Brushes.Black, x + fbk, y)
                            fbk = fbk + ssh.Length * 15      '分母の位置
                            gbk = gbk + ssh.ToString.Length  'Jの大きさ
                        Else
                            ' gbk indents the shorter numerator by 7 per character of length
                            ' difference to centre it; "3" over "12" is indented 7.
                            If ssh.ToString.Length < bsh.ToString.Length Then    '第１項の方が短い場合

                                gbk = (bsh.ToString.Length - ssh.ToString.Length) * 7     '差0の場合は、0
                                pg.DrawString(ssh.ToString, fnt1, Brushes.Black, x + fbk + 5 + gbk, y - 13)     '第１項を表示
                                pg.DrawString(bsh.ToString, fnt1, Brushes.Black, x + fbk + 5, 23 + y - 12)     '第2項を表示

                                ' The bar width follows the denominator at 13 per character plus
                                ' 5, and the drawn line adds 7 more.
                                haba = bsh.ToString.Length * 13 + 5
                                pg.DrawLine(pen2b, x + fbk + 5, 25 + y - 12, x + fbk + haba + 7, 25 + y - 12)   'y座標
                                gbk = gbk + bsh.ToString.Length + 1

                            Else

                                ' For a numerator at least as long, gbk indents the denominator
                                ' instead. The numerator is drawn character by character so a √
                                ' can get its own bar.
                                gbk = (ssh.ToString.Length - bsh.ToString.Length) * 7
                                pp = x + fbk + 5   'スタートポイントp

                                f2 = 0 : konflag = 0 : p2 = 0 : f3 = 0
                                For j = 0 To ssh.Length - 1
                                    ' A √ stores its radicand start in f2. konflag=6 widens the
                                    ' fraction bar, and f3=2 nudges the denominator right.
                                    If ssh.Substring(j, 1) = "√" Then  '第1項に根号の場合
                                        pg.DrawString("√", fnt1, Brushes.Black, pp, y - 12) '第１項を表示
                                        f2 = pp + 15 + 5
                                        pp = pp + 15 + 2
                                        konflag = 6
                                        f3 = 2
                                    Else
                                        pg.DrawString(ssh.Substring(j, 1), fnt1, Brushes.Black, pp, y - 13) '第１項を表示
                                        pp = pp + 14
                                    End If
                                Next
                                ' The radical bar spans from f2 to 5 past the last numerator
                                ' character.
                                If konflag = 6 Then    '終点の決定
                                    p2 = pp + 5               '終点は根号・文字の開始位置に
                                    pg.DrawLine(pen2b, f2, y - 10, p2, y - 10)  '途中
                                End If
                                pg.DrawString(bsh.ToString, fnt1, Brushes.Black, x + fbk + 5 + gbk + f3, 23 + y - 12)     '第2項を表示
                                haba = ssh.ToString.Length * 13 + 5
                                pg.DrawLine(pen2b, x + fbk + 5, 25 + y - 12, x + fbk + haba + 7 + konflag, 25 + y - 12)   'y座標

                            End If
                        End If

                        ' The unit goes after the fraction bar. When the numerator is 0 or the
                        ' denominator is 1, haba and konflag stay 0, so the unit lands 12 past
                        ' fbk.
                        If sen Then
                            pg.DrawString(s, fnt1, Brushes.Black, x + fbk + haba + 7 + konflag + 5, ay7 - 12)
                        End If

                    Else

                        If sh >= "a" And syaku < "{" Then       '小文字の場合
                            ' Non-fraction lowercase labels move only 10 further outward, half the
                            ' case 0 amount.
                            If syurui = 1 Then ax7 = ax7 + 20 - 10 Else ax7 = ax7 - 20 + 10
                            pg.DrawString(syaku, fntcc, Brushes.Black, ax7 - Sstart, ay7 - 18)
                            pg.DrawString(s, fnt1, Brushes.Black, ax7 - Sstart + syaku.Length * 15 + 2, ay7 - 12)
                        Else

                            syaku = sh
                            x = ax7 - Sstart

                            xx = 0
                            y = 0
                            For i = 1 To syaku.Length

                                If Strings.Left(syaku, 1) = "√" Then
                                    pg.DrawString("√", fnt1, Brushes.Black, x, ay7 - 12)
                                    x = x + 14 + 5
                                    xx = x
                                Else
                                    pg.DrawString(Strings.Left(syaku, 1), fnt1, Brushes.Black, x, ay7 - 12)
                                    x = x + 14
                                End If
                                syaku = syaku.Substring(1)
                            Next

                            y = x + 7
                            If xx <> 0 Then
                                pg.DrawLine(pen2b, xx, ay7 - 12 + 2, y, ay7 - 12 + 1)
                            End If
                            ' Unlike case 0, the unit appears only when sen is True.
                            If sen Then
                                pg.DrawString(s, fnt1, Brushes.Black, x + 5, ay7 - 12)
                            End If

                        End If
                    End If
                End If
                GSenatai = (SS / bai)          'bai分の 1を返す
            Case 3
                ' Same label as case 1, but without the extra 20-unit shift.
                syaku = Math.Round(SS / bai).ToString       '変更
                If sen Then s = "cm"                   '単位を付加
                f = syaku + s   '単位とSSを連結
                Sstart = f.Length / 2 * 15             'スタートまで
                If write Then      'もどり値を求める。自動拡大の場合True

                    If syaku >= "a" And syaku < "{" Then       '小文字の場合
                        pg.DrawString(syaku, fntcc, Brushes.Black, ax7 - Sstart, ay7 - 18)
                        pg.DrawString(s, fnt1, Brushes.Black, ax7 - Sstart + syaku.Length * 15 + 2, ay7 - 12)
                    Else
                        pg.DrawString(syaku, fnt1, Brushes.Black, ax7 - Sstart, ay7 - 12)
                        pg.DrawString(s, fnt1, Brushes.Black, ax7 - Sstart + syaku.Length * 15, ay7 - 12)
                    End If

                End If
                GSenatai = SS / bai          'bai分の 1を返す
        End Select

        ' The curve is drawn after the label, so it lies over any text it crosses.
        If write Then              '書き込む場合
            Dim p_kara As New Point(ax, ay)
            Dim p1 As New Point(ax1, ay1)
            Dim p2 As New Point(ax2, ay2)
            Dim p3 As New Point(ax3, ay3)
            Dim pa As New Point(taxa, tayb)
            Dim pb As New Point(taya, taxb)
            Dim p4 As New Point(ax4, ay4)
            Dim p_made As New Point(bx, by)
            ' Eight points run from a to b. DrawCurve's tension of 0.2 keeps the spline close to
            ' straight segments between them, so the offsets above decide the bow.
            Dim p() As Point = {p_kara, p1, p2, p3, pa, pb, p4, p_made}
            pg.DrawCurve(npen, p, 0.2)       '曲線を描く

        End If

    End Function

End Class
