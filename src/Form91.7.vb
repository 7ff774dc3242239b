' Draws measurement marks for a figure onto the form's shared Graphics objects g and g4: a dashed,
' bowed dimension curve between two points with its label, label anchor points for such curves,
' line intersections, and short equal-length ticks on segments and arcs. Senatailong works out the
' curve's points from the chord's angle and length, places and draws the label (plain text, a
' rounded length, a radical or a stacked fraction), then draws the curve. Senlonghyouji and
' Senhyouji repeat only its anchor calculation, and the tick routines build a small horizontal
' template and turn it into place with Tenkaiten. Coordinates are Integers, so each Double result
' is rounded when assigned, and returned arrays use only indices 1 and 2.
Partial Public Class Form91
    Inherits Form

    ''' <summary>
    ''' Returns a length and, only when write is True, draws the label and the curve. syurui 1 bows
    ''' the curve to one side of the chord and any other value bows it to the mirror side. modori
    ''' picks the label: 0 shows sh, 1 shows lngcm / bai rounded, 2 shows sh with fraction support,
    ''' and 3 is like 1 but keeps the 20 px side shift.
    ''' </summary>
    Function Senatailong(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        'lngは歪み線、ax,ax.bx,byは対象の角のX座標とY座標
        Dim kax, kay As Integer
        ' Chord midpoint, used only to test whether the label sits too close to the chord. Integer
        ' assignment rounds the half, so (3 + 4) / 2 = 3.5 becomes 4.
        kax = (ax + bx) / 2
        kay = (ay + by) / 2
        ' This is set on the shared npen before the write test, so every call leaves npen dashed,
        ' whether or not it draws.
        npen.DashPattern = New Single() {4, 4, 4, 4}    'ダッシュパターンを指定

        Dim x1, y1 As Integer
        Dim seax, seay, sebx, seby As Integer
        Dim hx, hy, hx2, hy2 As Integer
        Dim shakax, shakay, shakbx, shakby As Integer
        Dim tenri, tenriy As Integer
        Dim kakudo As Single
        Dim arckaku, arccm As Single
        Dim lngcm As Integer
        Dim lng2cm, lng3cm As Integer
        ' Chord direction in degrees, in screen coordinates where y grows downward.
        kakudo = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        ' Chord length in pixels, rounded to an Integer. The three lengths below are 1/7, 2/7 and
        ' 3/7 of it, so a 140 px chord gives 20, 40 and 60.
        lngcm = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        lng2cm = lngcm / 7
        lng3cm = lngcm * 2 / 7
        Dim lng4cm As Integer = lngcm * 3 / 7
        ' The turn angle shrinks as the chord grows, which keeps the bulge from growing in step
        ' with the length: a 150 px chord gives 45 degrees and a 300 px chord about 26.6. arccm
        ' uses 170, so the label anchor turns further off the chord than the curve points do.
        arckaku = Math.Abs(Math.Atan2(150, lngcm) * 180 / Math.PI)
        arccm = Math.Abs(Math.Atan2(170, lngcm) * 180 / Math.PI)

        ' Each side gets three points from a and three from b, at 1/7, 2/7 and 3/7 of the length,
        ' turned by 1.5, 1.2 and 1 times arckaku, so the points nearest the ends lean most. The
        ' b-side angles add 180 degrees to aim back toward a and flip the sign of the turn, so
        ' both halves bow the same way. The else branch mirrors every turn.
        If syurui = 1 Then
            seax = ax + lng2cm * Math.Cos((kakudo + arckaku * 1.5) / 180 * Math.PI)
            seay = ay + lng2cm * Math.Sin((kakudo + arckaku * 1.5) / 180 * Math.PI)
            shakax = ax + lng3cm * Math.Cos((kakudo + arckaku * 1.2) / 180 * Math.PI)
            shakay = ay + lng3cm * Math.Sin((kakudo + arckaku * 1.2) / 180 * Math.PI)
            hx = ax + lng4cm * Math.Cos((kakudo + arckaku * 1) / 180 * Math.PI)
            hy = ay + lng4cm * Math.Sin((kakudo + arckaku * 1) / 180 * Math.PI)

            sebx = bx + lng4cm * Math.Cos((180 + kakudo - arckaku * 1) / 180 * Math.PI)
            seby = by + lng4cm * Math.Sin((180 + kakudo - arckaku * 1) / 180 * Math.PI)
            shakbx = bx + lng3cm * Math.Cos((180 + kakudo - arckaku * 1.2) / 180 * Math.PI)
            shakby = by + lng3cm * Math.Sin((180 + kakudo - arckaku * 1.2) / 180 * Math.PI)
            tenri = bx + lng2cm * Math.Cos((180 + kakudo - arckaku * 1.5) / 180 * Math.PI)
            tenriy = by + lng2cm * Math.Sin((180 + kakudo - arckaku * 1.5) / 180 * Math.PI)

            ' Label anchor pair: one point 3/7 of the length from each end, turned by the wider
            ' arccm. Their midpoint becomes the label position.
            x1 = ax + lng4cm * Math.Cos((kakudo + arccm * 1) / 180 * Math.PI)
            y1 = ay + lng4cm * Math.Sin((kakudo + arccm * 1) / 180 * Math.PI)

            hx2 = bx + lng4cm * Math.Cos((180 + kakudo - arccm * 1) / 180 * Math.PI)
            hy2 = by + lng4cm * Math.Sin((180 + kakudo - arccm * 1) / 180 * Math.PI)


        Else
            seax = ax + lng2cm * Math.Cos((kakudo - arckaku * 1.5) / 180 * Math.PI)
            seay = ay + lng2cm * Math.Sin((kakudo - arckaku * 1.5) / 180 * Math.PI)
            shakax = ax + lng3cm * Math.Cos((kakudo - arckaku * 1.2) / 180 * Math.PI)
            shakay = ay + lng3cm * Math.Sin((kakudo - arckaku * 1.2) / 180 * Math.PI)
            hx = ax + lng4cm * Math.Cos((kakudo - arckaku * 1) / 180 * Math.PI)
            hy = ay + lng4cm * Math.Sin((kakudo - arckaku * 1) / 180 * Math.PI)

            sebx = bx + lng4cm * Math.Cos((180 + kakudo + arckaku * 1) / 180 * Math.PI)
            seby = by + lng4cm * Math.Sin((180 + kakudo + arckaku * 1) / 180 * Math.PI)
            shakbx = bx + lng3cm * Math.Cos((180 + kakudo + arckaku * 1.2) / 180 * Math.PI)
            shakby = by + lng3cm * Math.Sin((180 + kakudo + arckaku * 1.2) / 180 * Math.PI)
            tenri = bx + lng2cm * Math.Cos((180 + kakudo + arckaku * 1.5) / 180 * Math.PI)
            tenriy = by + lng2cm * Math.Sin((180 + kakudo + arckaku * 1.5) / 180 * Math.PI)

            x1 = ax + lng4cm * Math.Cos((kakudo - arccm * 1) / 180 * Math.PI)
            y1 = ay + lng4cm * Math.Sin((kakudo - arccm * 1) / 180 * Math.PI)

            hx2 = bx + lng4cm * Math.Cos((180 + kakudo + arccm * 1) / 180 * Math.PI)
            hy2 = by + lng4cm * Math.Sin((180 + kakudo + arccm * 1) / 180 * Math.PI)

        End If
        '　　　　　　　　　　　　　　　表示する位置
        Dim hyoujix, hyoujiy As Integer
        hyoujix = (x1 + hx2) / 2
        hyoujiy = (y1 + hy2) / 2
        ' If the anchor is within about 31.6 px of the chord midpoint (squared distance under
        ' 1000), only its horizontal offset from that midpoint is stretched 1.8 times. For
        ' example, an x offset of 10 becomes 18.
        If (hyoujix - kax) ^ 2 + (hyoujiy - kay) ^ 2 < 10 ^ 2 * 10 Then '角の近いか判定
            hyoujix = (hyoujix - kax) * 1.8 + kax '　　　　　　　　　　　角の近ければ位置調節
        End If

        ' Shifts the label 20 px left for syurui 1 and right otherwise. Case 1 and the letter
        ' branches of cases 0 and 2 undo this before drawing; case 3 keeps it.
        If syurui = 1 Then
            hyoujix = hyoujix - 20
        Else
            hyoujix = hyoujix + 20
        End If
        Dim str, strsen As String
        strsen = ""
        Dim x2, len2, pos, y2 As Integer

        Select Case modori
            Case 0
                str = sh
                If sen = True Then
                    strsen = "cm"
                End If
                ' sh2 joins the text and the unit only to measure the label's width.
                Dim sh2 As String = str & strsen


                ' Half the label width at an assumed 15 px per character, used to centre the text
                ' on the anchor. "12cm" gives 4 / 2 * 15 = 30.
                len2 = sh2.Length / 2 * 15
                If write = True Then
                    ' Text that sorts from "a" up to, but not including, "{" (the character after
                    ' "z") is drawn in fntcc, 6 px higher than other labels. The unit follows at
                    ' 15 px per character plus 2.
                    If sh >= "a" And str < "{" Then
                        If syurui = 1 Then
                            hyoujix = hyoujix + 20
                        Else
                            hyoujix = hyoujix - 20
                        End If
                        g.DrawString(str, fntcc, Brushes.Black, hyoujix - len2, hyoujiy - 18)
                        g.DrawString(strsen, fnt1, Brushes.Black, hyoujix - len2 + str.Length * 15 + 2, hyoujiy - 12)
                    Else    '斜体の計算内容を直立体に直して記入
                        str = sh
                        x2 = hyoujix - len2
                        Dim ruiseki As Integer = 0
                        Dim mari As Integer = 0
                        ' Draws one character per pass in fnt1 at 14 px steps, taking characters
                        ' off the front of str. A "√" takes 19 px and records in ruiseki where the
                        ' radicand starts; if there are several, the last one is kept.
                        For k As Integer = 1 To str.Length
                            '途切れないように直角マークとの組み合わせを直立体の状態で記入
                            '2-8更新

                            If Microsoft.VisualBasic.Left(str, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, x2, hyoujiy - (12))
                                x2 = x2 + 14 + 5
                                ruiseki = x2
                            Else
                                g.DrawString(Microsoft.VisualBasic.Left(str, 1), fnt1, Brushes.Black, x2 + 0, hyoujiy - (12))
                                x2 = x2 + 14
                            End If
                            str = str.Substring(1)

                        Next
                        mari = x2 + 7
                        ' When a radical was seen, its overline runs from the radicand start to 7
                        ' px past the last character, 1 to 2 px below the y used for the text.
                        If ruiseki <> 0 Then g.DrawLine(pen2b, ruiseki, hyoujiy - 12 + 2, mari, hyoujiy - 12 + 1)
                        ' In case 0 the unit is drawn even when sen is False; strsen is then
                        ' empty.
                        g.DrawString(strsen, fnt1, Brushes.Black, x2 + 5, hyoujiy - 12)
                    End If
                End If


                ' Returns lngcm / bai converted to Integer, not the text that is shown. bai must
                ' not be zero: otherwise the Double quotient cannot be converted and an overflow
                ' error is raised.
                Senatailong = lngcm / bai
            Case 1


                ' The label is the chord length scaled by bai and rounded, so a 140 px chord with
                ' bai 20 shows "7".
                str = Math.Round(lngcm / bai).ToString
                If sen = True Then
                    strsen = "cm"
                End If
                Dim sh2 As String = str & strsen


                len2 = sh2.Length / 2 * 15
                If write = True Then
                    ' Cancels the earlier 20 px side shift, so this label is centred on the
                    ' unshifted anchor.
                    If syurui = 1 Then
                        hyoujix = hyoujix + 20
                    Else
                        hyoujix = hyoujix - 20
                    End If
                    If str >= "a" And str < "{" Then
                        g.DrawString(str, fntcc, Brushes.Black, hyoujix - len2, hyoujiy - 18)
                        g.DrawString(strsen, fnt1, Brushes.Black, hyoujix - len2 + str.Length * 15 + 2, hyoujiy - 12)
                    Else
                        g.DrawString(str, fnt1, Brushes.Black, hyoujix - (len2), hyoujiy - 12)
                        ' The unit starts 15 px per digit after the number's left edge.
                        g.DrawString(strsen, fnt1, Brushes.Black, hyoujix - len2 + str.Length * 15, hyoujiy - 12)
                    End If
                End If

                Senatailong = lngcm / bai
            Case 2
                str = sh
                If sen = True Then
                    strsen = "cm"
                End If
                Dim sh2 As String = str & strsen


                len2 = sh2.Length / 2 * 15
                If write = True Then
                    ' Text starting with "#" is drawn as a stacked fraction; any other text
                    ' follows the same path as case 0.
                    If Microsoft.VisualBasic.Left(str, 1) = "#" Then
                        str = sh
                        Dim xk2 As Integer = hyoujix - len2
                        Dim ruiseki As Integer = 0
                        Dim zenkazu As Integer = 0
                        Dim len4 As Integer = 0
                        Dim mari As Integer = 0
                        ' Fraction layout around zzz, which is hyoujiy - 9: the numerator sits 13
                        ' px above it, the denominator 11 px below, and the bar 13 px below.
                        Dim zzz As Integer = hyoujiy - 20 + 11
                        ' Expects "#numerator/denominator#". After the leading "#" is dropped,
                        ' str2 is the text before "/" and str3 the text up to the next "#", so
                        ' "#3/4#" gives "3" and "4". If "/" or the second "#" is missing, IndexOf
                        ' returns -1, and Left with a negative length raises an error.
                        str = str.Remove(0, 1) + " "
                        Dim posbun As Integer = str.IndexOf("/")
                        Dim str2 As String = Microsoft.VisualBasic.Left(str, posbun)
                        str = str.Remove(0, posbun + 1) + "   　  "
                        posbun = str.IndexOf("#")
                        Dim str3 As String = Microsoft.VisualBasic.Left(str, posbun)
                        str = str.Remove(0, posbun) + "    　 "
                        ' A numerator of "0" shows only "0", and a denominator of "1" shows only
                        ' the numerator, both on zzz with no bar. len4 and mari stay 0, so the
                        ' unit lands 12 px past the advanced ruiseki.
                        If str2 = "0" Then      '2-22追加
                            g.DrawString("0", fnt1, Brushes.Black, xk2 + ruiseki, zzz)
                            ruiseki = ruiseki + 15
                            zenkazu = zenkazu + 1
                        ElseIf str3 = "1" Then
                            '1の場合は割る数を無視する　　２－２２追加

                            g.DrawString(str2, fnt1, Brushes.Black, xk2 + ruiseki, zzz)
                            ruiseki = ruiseki + str2.Length * 15
                            zenkazu = zenkazu + str2.ToString.Length
                        ElseIf str2.ToString.Length < str3.ToString.Length Then
                            ' A shorter numerator is indented 7 px per missing character so it
                            ' centres over the denominator. The bar is 13 px per denominator
                            ' character plus 7: for "1" over "12" the numerator moves 7 px right
                            ' and the bar spans 33 px.
                            Dim len3 As Integer = (str3.ToString.Length - str2.ToString.Length) * 7
                            g.DrawString(str2.ToString, fnt1, Brushes.Black, xk2 + ruiseki + 5 + len3, zzz - 13)
                            g.DrawString(str3.ToString, fnt1, Brushes.Black, xk2 + ruiseki + 5, 23 + zzz - 12)

                            len4 = str3.ToString.Length * 13 + 5 '7-9変更13と5を追加
                            g.DrawLine(pen2b, xk2 + ruiseki + 5, 25 + zzz - 12, xk2 + ruiseki + len4 + 7, 25 + zzz - 12)
                            zenkazu = zenkazu + str3.ToString.Length + 1
                        Else '##2-27変更
                            ' When the numerator is at least as long as the denominator, the
                            ' numerator is drawn one character at a time so a "√" can get an
                            ' overline, and the denominator is indented by len3 to centre it.
                            Dim len3 As Integer = (str2.ToString.Length - str3.ToString.Length) * 7
                            Dim xkk1 As Integer
                            mari = 0
                            Dim x As Integer
                            Dim xruiseki As Integer = 0
                            Dim ztotal As Integer = 0
                            xkk1 = xk2 + ruiseki + 5
                            For i = 0 To str2.Length - 1
                                ' After a "√", x (the overline start) is set 20 px past it, while
                                ' the next character moves only 17 px. mari widens the bar by 6 px
                                ' and ztotal moves the denominator 2 px right; if there are
                                ' several "√", the last sets x.
                                If str2.Substring(i, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, xkk1, zzz - 12)
                                    '7-11変更↑修正
                                    x = xkk1 + 15 + 5
                                    xkk1 = xkk1 + 15 + 2
                                    mari = 6
                                    ztotal = 2
                                Else
                                    '##7-9変更より10-18にす###################################
                                    g.DrawString(str2.Substring(i, 1), fnt1, Brushes.Black, xkk1, zzz - 13)
                                    xkk1 = xkk1 + 14
                                End If
                            Next
                            ' The overline runs from x to 5 px past the last numerator character,
                            ' 3 px below the numerator's top.
                            If mari = 6 Then  '7-12変更mari=1より変更
                                xruiseki = xkk1 + 5
                                g.DrawLine(pen2b, x, zzz - 10, xruiseki, zzz - 10)
                            End If

                            g.DrawString(str3.ToString, fnt1, Brushes.Black, xk2 + ruiseki + 5 + len3 + ztotal, 23 + zzz - 12)
                            ' The bar width follows the numerator length here, plus mari when a
                            ' radical was drawn.
                            len4 = str2.ToString.Length * 13 + 5
                            g.DrawLine(pen2b, xk2 + ruiseki + 5, 25 + zzz - 12, xk2 + ruiseki + len4 + 7 + mari, 25 + zzz - 12)
                        End If
                        ' The unit goes 5 px past the end of the fraction bar, level with ordinary
                        ' labels.
                        If sen = True Then g.DrawString(strsen, fnt1, Brushes.Black, xk2 + ruiseki + len4 + 7 + mari + 5, hyoujiy - 12)
                    Else
                        ' Same letter and radical handling as case 0, except that the unit is
                        ' drawn only when sen is True.
                        If sh >= "a" And str < "{" Then
                            If syurui = 1 Then
                                hyoujix = hyoujix + 20
                            Else
                                hyoujix = hyoujix - 20
                            End If
                            g.DrawString(str, fntcc, Brushes.Black, hyoujix - len2, hyoujiy - 18)
                            g.DrawString(strsen, fnt1, Brushes.Black, hyoujix - len2 + str.Length * 15 + 2, hyoujiy - 12)
                        Else    '斜体の計算内容を直立体に直して記入
                            str = sh
                            x2 = hyoujix - len2
                            Dim ruiseki As Integer = 0
                            Dim mari As Integer = 0
                            For k As Integer = 1 To str.Length
                                '途切れないように直角マークとの組み合わせを直立体の状態で記入
                                '2-8更新

                                If Microsoft.VisualBasic.Left(str, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, x2, hyoujiy - (12))
                                    x2 = x2 + 14 + 5
                                    ruiseki = x2
                                Else
                                    g.DrawString(Microsoft.VisualBasic.Left(str, 1), fnt1, Brushes.Black, x2 + 0, hyoujiy - (12))
                                    x2 = x2 + 14
                                End If
                                str = str.Substring(1)

                            Next
                            mari = x2 + 7
                            If ruiseki <> 0 Then g.DrawLine(pen2b, ruiseki, hyoujiy - 12 + 2, mari, hyoujiy - 12 + 1)
                            If sen = True Then g.DrawString(strsen, fnt1, Brushes.Black, x2 + 5, hyoujiy - 12)
                        End If
                    End If
                End If

                ' Cases 2 and 3 return the unscaled chord length in pixels and ignore bai.
                Senatailong = Math.Round(lngcm)
            Case 3
                str = Math.Round(lngcm / bai).ToString
                If sen = True Then
                    strsen = "cm"
                End If
                Dim sh2 As String = str & strsen


                len2 = sh2.Length / 2 * 15
                If write = True Then
                    ' Unlike case 1, nothing cancels the earlier side shift, so the label stays 20
                    ' px off the anchor.
                    If str >= "a" And str < "{" Then
                        g.DrawString(str, fntcc, Brushes.Black, hyoujix - len2, hyoujiy - 18)
                        g.DrawString(strsen, fnt1, Brushes.Black, hyoujix - len2 + str.Length * 15 + 2, hyoujiy - 12)
                    Else
                        g.DrawString(str, fnt1, Brushes.Black, hyoujix - (len2), hyoujiy - 12)
                        g.DrawString(strsen, fnt1, Brushes.Black, hyoujix - len2 + str.Length * 15, hyoujiy - 12)
                    End If
                End If


                Senatailong = Math.Round(lngcm)
        End Select
        If write = True Then
            Dim p1 As Point = New Point(ax, ay)
            Dim p2 As Point = New Point(seax, seay)
            Dim p3 As Point = New Point(shakax, shakay)
            Dim p4 As Point = New Point(hx, hy)
            Dim p5 As Point = New Point(sebx, seby)
            Dim p6 As Point = New Point(shakbx, shakby)
            Dim p7 As Point = New Point(tenri, tenriy)
            Dim p8 As Point = New Point(bx, by)

            ' The points run in order along the chord: a, the 1/7, 2/7 and 3/7 points from a, then
            ' the 3/7, 2/7 and 1/7 points from b, then b. A tension of 0.2 keeps the spline close
            ' to straight segments between them.
            Dim points As Point() = {p1, p2, p3, p4, p5, p6, p7, p8}
            g.DrawCurve(npen, points, 0.2)

        End If

    End Function


    ''' <summary>
    ''' Returns the label anchor that Senatailong computes from the same arguments, before the
    ''' closeness stretch and the 20 px shift: the midpoint of the two arccm points 3/7 from each
    ''' end. The result is in r(1) and r(2); r(0) stays 0.
    ''' </summary>
    Function Senlonghyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        '線を１／７歪ませて、歪ませた個所の中点を求める
        'lngは歪み線、ax,ax.bx,byは対象の角のX座標とY座標
        Dim r(2) As Integer
        Dim kax, kay As Integer
        kax = (ax + bx) / 2
        kay = (ay + by) / 2
        Dim x1, y1 As Integer
        Dim shakax, shakay, shakbx, shakby As Integer
        Dim tenri As Integer
        Dim kakudo As Single
        Dim arckaku, arccm As Single
        Dim lngcm As Integer
        Dim lng2cm, lng3cm As Integer
        kakudo = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        lngcm = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        lng2cm = lngcm / 7
        lng3cm = lngcm * 2 / 7
        Dim lng4cm As Integer = lngcm * 3 / 7
        arckaku = Math.Abs(Math.Atan2(150, lngcm) * 180 / Math.PI)
        arccm = Math.Abs(Math.Atan2(170, lngcm) * 180 / Math.PI)

        If syurui = 1 Then

            x1 = ax + lng4cm * Math.Cos((kakudo + arccm * 1) / 180 * Math.PI)
            y1 = ay + lng4cm * Math.Sin((kakudo + arccm * 1) / 180 * Math.PI)

            shakbx = bx + lng4cm * Math.Cos((180 + kakudo - arccm * 1) / 180 * Math.PI)
            shakby = by + lng4cm * Math.Sin((180 + kakudo - arccm * 1) / 180 * Math.PI)

        Else


            x1 = ax + lng4cm * Math.Cos((kakudo - arccm * 1) / 180 * Math.PI)
            y1 = ay + lng4cm * Math.Sin((kakudo - arccm * 1) / 180 * Math.PI)
            shakbx = bx + lng4cm * Math.Cos((180 + kakudo + arccm * 1) / 180 * Math.PI)
            shakby = by + lng4cm * Math.Sin((180 + kakudo + arccm * 1) / 180 * Math.PI)

        End If

        Dim hyoujix, hyoujiy As Integer
        hyoujix = (x1 + shakbx) / 2
        hyoujiy = (y1 + shakby) / 2

        r(1) = hyoujix '中点のX
        r(2) = hyoujiy '中点のY
        Return r
    End Function
    ''' <summary>
    ''' Same calculation as Senlonghyouji, but with 80 and 110 in place of 150 and 170, so for a
    ''' given chord the anchor turns less and sits closer to the chord. A 110 px chord turns the
    ''' anchor points by 45 degrees.
    ''' </summary>
    Function Senhyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        '線を１／７歪ませて、歪ませた個所の中点を求める
        'lngは歪み線、ax,ax.bx,byは対象の角のX座標とY座標
        Dim r(2) As Integer
        Dim kax, kay As Integer
        kax = (ax + bx) / 2
        kay = (ay + by) / 2
        Dim x1, y1 As Integer
        Dim shakax, shakay, shakbx, shakby As Integer
        Dim tenri As Integer
        Dim kakudo As Single
        Dim arckaku, arccm As Single
        Dim lngcm As Integer
        Dim lng2cm, lng3cm As Integer
        kakudo = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        lngcm = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        lng2cm = lngcm / 7
        lng3cm = lngcm * 2 / 7
        Dim lng4cm As Integer = lngcm * 3 / 7
        arckaku = Math.Abs(Math.Atan2(80, lngcm) * 180 / Math.PI)
        arccm = Math.Abs(Math.Atan2(110, lngcm) * 180 / Math.PI)

        If syurui = 1 Then

            x1 = ax + lng4cm * Math.Cos((kakudo + arccm * 1) / 180 * Math.PI)
            y1 = ay + lng4cm * Math.Sin((kakudo + arccm * 1) / 180 * Math.PI)

            shakbx = bx + lng4cm * Math.Cos((180 + kakudo - arccm * 1) / 180 * Math.PI)
            shakby = by + lng4cm * Math.Sin((180 + kakudo - arccm * 1) / 180 * Math.PI)

        Else


            x1 = ax + lng4cm * Math.Cos((kakudo - arccm * 1) / 180 * Math.PI)
            y1 = ay + lng4cm * Math.Sin((kakudo - arccm * 1) / 180 * Math.PI)
            shakbx = bx + lng4cm * Math.Cos((180 + kakudo + arccm * 1) / 180 * Math.PI)
            shakby = by + lng4cm * Math.Sin((180 + kakudo + arccm * 1) / 180 * Math.PI)

        End If

        Dim hyoujix, hyoujiy As Integer
        hyoujix = (x1 + shakbx) / 2
        hyoujiy = (y1 + shakby) / 2
        r(1) = hyoujix
        r(2) = hyoujiy
        Return r
    End Function

    ''' <summary>
    ''' Rotates (xx, yy) about (cx, cy) by an degrees using the standard rotation formulas; with y
    ''' pointing down on screen, a positive angle turns clockwise. Rotating (10, 0) about (0, 0) by
    ''' 90 gives (0, 10). Results are rounded into r(1) and r(2).
    ''' </summary>
    Function Tenkaiten(cx As Integer, cy As Integer, xx As Integer, yy As Integer, an As Single) As Integer()
        Dim r(2) As Integer
        Dim myan As Single
        Dim x1, y1 As Integer
        myan = an / 180 * Math.PI
        Dim x, y As Integer
        x = xx - cx
        y = yy - cy
        x1 = cx + x * Math.Cos(myan) - y * Math.Sin(myan)
        y1 = cy + x * Math.Sin(myan) + y * Math.Cos(myan)
        r(1) = x1
        r(2) = y1
        Return r
    End Function
    ''' <summary>
    ''' Finds where the infinite line through points 1 and 2 meets the line through points 3 and 4,
    ''' with closed-form Integer arithmetic, and returns the point in r(1) and r(2).
    ''' </summary>
    Function Kouten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, x4 As Integer, y4 As Integer) As Integer()
        '2直線の交点を求める
        Dim r(2) As Integer
        Dim bunshi, bunbo, tenx, teny As Integer
        Dim hantei As Boolean = False
        If hantei = True Then
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunshi = (x2 - x1) * (x4 - x3) * (y3 - y1) + (y2 - y1) * (x4 - x3) * x1 - (y4 - y3) * (x2 - x1) * x3
            tenx = bunshi / bunbo
            If x1 <> x2 Then
                teny = (y2 - y1) * (tenx - x1) / (x2 - x1) + y1
            Else
                teny = (y4 - y3) * (tenx - x3) / (x4 - x3) + y3
            End If
        Else

            ' Worked example for x: for y = x through (0,0),(1,1) and y = 2 - x through
            ' (0,2),(2,0), bunbo is 4 and bunshi is 4, so tenx = 1. Parallel lines make bunbo 0,
            ' and converting the infinite or NaN quotient to Integer raises an overflow error.
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunshi = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)
            tenx = bunshi / bunbo
            ' y uses the same form with the roles of x and y swapped: teny briefly holds the
            ' denominator and bunbo is reused for the numerator. In the example above this gives
            ' -4 / -4 = 1.
            teny = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            bunbo = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)
            teny = bunbo / teny
        End If


        r(1) = tenx
        r(2) = teny
        Return r
    End Function
    ''' <summary>
    ''' Draws an equal-length mark: two 16 px strokes, 6 px apart, centred on the segment's midpoint
    ''' and crossing the segment at right angles. The template strokes lie horizontal and are turned
    ''' by the segment angle plus 90 degrees.
    ''' </summary>
    Sub SenEkigo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim tempx(4) As Integer
        Dim tempy(4) As Integer
        Dim eax(4) As Integer
        Dim eay(4) As Integer
        Dim cx, cy As Integer
        Dim r(2) As Integer
        cx = (x1 + x2) / 2
        cy = (y1 + y2) / 2
        Dim an As Single
        ' Measured from point 2 toward point 1. Because the template is symmetric, reversing the
        ' points gives the same mark.
        an = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        tempx(1) = -8 + cx
        tempx(2) = +8 + cx
        tempx(3) = -8 + cx
        tempx(4) = +8 + cx
        tempy(1) = -3 + cy
        tempy(2) = -3 + cy
        tempy(3) = +3 + cy
        tempy(4) = +3 + cy
        For i = 1 To 4
            r = Tenkaiten(cx, cy, tempx(i), tempy(i), an + 90)
            eax(i) = r(1)
            eay(i) = r(2)
        Next
        g.DrawLine(pen2b, eax(1), eay(1), eax(2), eay(2))
        g.DrawLine(pen2b, eax(3), eay(3), eax(4), eay(4))
    End Sub
    ''' <summary>
    ''' Arc version of the equal mark, drawn on g4. The template sits rr px right of the centre, on
    ''' the circle at angle 0, and is turned to the plain average of an1 and an2, so 30 and 90 place
    ''' it at 60 degrees. The two 16 px strokes then lie along the radius, 6 px apart.
    ''' </summary>
    Sub GKoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim tempx(4) As Integer
        Dim tempy(4) As Integer
        Dim eax(4) As Integer
        Dim eay(4) As Integer
        Dim r(2) As Integer
        tempx(1) = cx + rr - 8
        tempx(2) = cx + rr + 8
        tempx(3) = cx + rr - 8
        tempx(4) = cx + rr + 8
        tempy(1) = cy - 3
        tempy(2) = cy - 3
        tempy(3) = cy + 3
        tempy(4) = cy + 3
        For i = 1 To 4
            r = Tenkaiten(cx, cy, tempx(i), tempy(i), (an1 + an2) / 2)
            eax(i) = r(1)
            eay(i) = r(2)
        Next
        g4.DrawLine(pen2b, eax(1), eay(1), eax(2), eay(2))
        g4.DrawLine(pen2b, eax(3), eay(3), eax(4), eay(4))
    End Sub
    ''' <summary>
    ''' Same mark as GKoEkigo, but drawn on g.
    ''' </summary>
    Sub KoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim tempx(4) As Integer
        Dim tempy(4) As Integer
        Dim eax(4) As Integer
        Dim eay(4) As Integer
        Dim r(2) As Integer
        tempx(1) = cx + rr - 8
        tempx(2) = cx + rr + 8
        tempx(3) = cx + rr - 8
        tempx(4) = cx + rr + 8
        tempy(1) = cy - 3
        tempy(2) = cy - 3
        tempy(3) = cy + 3
        tempy(4) = cy + 3
        For i = 1 To 4
            r = Tenkaiten(cx, cy, tempx(i), tempy(i), (an1 + an2) / 2)
            eax(i) = r(1)
            eay(i) = r(2)
        Next
        g.DrawLine(pen2b, eax(1), eay(1), eax(2), eay(2))
        g.DrawLine(pen2b, eax(3), eay(3), eax(4), eay(4))
    End Sub
    ''' <summary>
    ''' Single-stroke variant: one 16 px radial stroke on the circle at the average of an1 and an2,
    ''' drawn on g.
    ''' </summary>
    Sub KoEkigo1(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim tempx(2) As Integer
        Dim tempy(2) As Integer
        Dim eax(2) As Integer
        Dim eay(2) As Integer
        Dim r(2) As Integer
        tempx(1) = cx + rr - 8
        tempx(2) = cx + rr + 8
        tempy(1) = cy
        tempy(2) = cy

        For i = 1 To 2
            r = Tenkaiten(cx, cy, tempx(i), tempy(i), (an1 + an2) / 2)
            eax(i) = r(1)
            eay(i) = r(2)
        Next
        g.DrawLine(pen2b, eax(1), eay(1), eax(2), eay(2))
    End Sub

End Class
