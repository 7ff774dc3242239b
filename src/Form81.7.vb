' Draws a dashed curve that bows to one side of the segment from (ax, ay) to (bx, by) on the
' form's g4 surface, labels it near the middle of the bow, and returns the segment's pixel length
' divided by bai. The code first builds six control points bent to the side chosen by syurui, then
' places a label anchor a little farther out on that side. modori picks the label text: the
' caller's string sh in modes 0 and 2, or the rounded scaled length in modes 1 and 3, with "cm"
' added when sen is True. With write False no drawing call is made and only the return value is
' computed. It uses the form's g4 graphics, the npen and pen2b pens and the fnt1 and fntcc fonts,
' which must be ready before the call.
Option Explicit On

Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' bai must be nonzero: a zero makes kyori / bai infinite or NaN, and the conversion to Integer
    ''' at the end of the Select then throws OverflowException.
    ''' </summary>
    Public Function G4Senatai(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer
        ' 基本情報
        Dim m1x As Integer = CType(((ax + bx) / 2), Integer)
        Dim m1y As Integer = CType(((ay + by) / 2), Integer)
        ' This runs on every call, even when write is False, and the change stays on npen. Each
        ' dash and each gap is four pen widths long.
        npen.DashPattern = {4.0F, 4.0F, 4.0F, 4.0F}
        Dim kx As Single
        Dim kx1 As Single
        Dim ky2 As Integer
        Dim ky3 As Integer
        ' kak is the direction from A to B in degrees, between -180 and 180. Because screen y
        ' grows downward, a larger angle turns clockwise on screen.
        Dim kak As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim kyori As Integer = CType(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2), Integer)
        ' These fractions set how far each control point sits from its end; a 700 px segment gives
        ' 100, 200 and 300.
        Dim kyori7 As Integer = CType(kyori / 7, Integer)
        Dim kyori72 As Integer = CType((kyori * 2) / 7, Integer)
        Dim kyori73 As Integer = CType((kyori * 3) / 7, Integer)
        ' These angles shrink as the segment grows, so the bow stays a similar size in pixels. For
        ' 700 px, kx is about 6.5° and kx1 about 8.9°; for 80 px, kx is 45°. With any nonzero
        ' length, kx1 is the larger one, which puts the label outside the curve.
        kx = Math.Abs(Math.Atan2(80, kyori) * 180 / Math.PI)
        kx1 = Math.Abs(Math.Atan2(110, kyori) * 180 / Math.PI)
        Dim nx1 As Integer
        Dim ny1 As Integer
        Dim nx2 As Integer
        Dim ny2 As Integer
        Dim nx3 As Integer
        Dim ny3 As Integer
        Dim nx4 As Integer
        Dim ny4 As Integer
        Dim nx5 As Integer
        Dim ny5 As Integer
        Dim nx6 As Integer
        Dim ny6 As Integer
        Dim nx7 As Integer
        Dim ny7 As Integer
        Dim nx8 As Integer
        Dim ny8 As Integer
        ' With syurui 1, the points from A turn by +angle and the points from B turn by -angle
        ' from the reverse direction, so all of them fall on the same side. Any other value
        ' mirrors them to the other side. For A=(0,0), B=(700,0), points 1, 3, 4 and 6 come to
        ' about (99,17), (298,34), (402,34) and (602,17), a bow toward larger y.
        If syurui = 1 Then
            ' 点座標
            nx1 = CType(ax + kyori7 * Math.Cos((kak + kx * 1.5) / 180 * Math.PI), Integer)
            ny1 = CType(ay + kyori7 * Math.Sin((kak + kx * 1.5) / 180 * Math.PI), Integer)
            nx2 = CType(ax + kyori72 * Math.Cos((kak + kx * 1.2) / 180 * Math.PI), Integer)
            ny2 = CType(ay + kyori72 * Math.Sin((kak + kx * 1.2) / 180 * Math.PI), Integer)
            nx3 = CType(ax + kyori73 * Math.Cos((kak + kx * 1) / 180 * Math.PI), Integer)
            ny3 = CType(ay + kyori73 * Math.Sin((kak + kx * 1) / 180 * Math.PI), Integer)
            nx4 = CType(bx + kyori73 * Math.Cos((180 + kak - kx * 1) / 180 * Math.PI), Integer)
            ny4 = CType(by + kyori73 * Math.Sin((180 + kak - kx * 1) / 180 * Math.PI), Integer)
            nx5 = CType(bx + kyori72 * Math.Cos((180 + kak - kx * 1.2) / 180 * Math.PI), Integer)
            ny5 = CType(by + kyori72 * Math.Sin((180 + kak - kx * 1.2) / 180 * Math.PI), Integer)
            nx6 = CType(bx + kyori7 * Math.Cos((180 + kak - kx * 1.5) / 180 * Math.PI), Integer)
            ny6 = CType(by + kyori7 * Math.Sin((180 + kak - kx * 1.5) / 180 * Math.PI), Integer)
            nx7 = CType(ax + kyori73 * Math.Cos((kak + kx1 * 1) / 180 * Math.PI), Integer)
            ny7 = CType(ay + kyori73 * Math.Sin((kak + kx1 * 1) / 180 * Math.PI), Integer)
            nx8 = CType(bx + kyori73 * Math.Cos((180 + kak - kx1 * 1) / 180 * Math.PI), Integer)
            ny8 = CType(by + kyori73 * Math.Sin((180 + kak - kx1 * 1) / 180 * Math.PI), Integer)
            ' 数字、中点の設定
            ky3 = CType((nx7 + nx8) / 2, Integer)
            ky2 = CType((ny7 + ny8) / 2, Integer)
            ' ほかの点と近い場合ずらす
            If (ky3 - m1x) ^ 2 + (ky2 - m1y) ^ 2 < 1000 Then ky3 = CType((ky3 - m1x) * 1.8 + m1x, Integer)
            ' The anchor is nudged 10 px left here; the mirrored branch nudges it 10 px right.
            ky3 = ky3 - 10
        Else
            ' 点座標
            nx1 = CType(ax + kyori7 * Math.Cos((kak - kx * 1.5) / 180 * Math.PI), Integer)
            ny1 = CType(ay + kyori7 * Math.Sin((kak - kx * 1.5) / 180 * Math.PI), Integer)
            nx2 = CType(ax + kyori72 * Math.Cos((kak - kx * 1.2) / 180 * Math.PI), Integer)
            ny2 = CType(ay + kyori72 * Math.Sin((kak - kx * 1.2) / 180 * Math.PI), Integer)
            nx3 = CType(ax + kyori73 * Math.Cos((kak - kx * 1) / 180 * Math.PI), Integer)
            ny3 = CType(ay + kyori73 * Math.Sin((kak - kx * 1) / 180 * Math.PI), Integer)
            nx4 = CType(bx + kyori73 * Math.Cos((180 + kak + kx * 1) / 180 * Math.PI), Integer)
            ny4 = CType(by + kyori73 * Math.Sin((180 + kak + kx * 1) / 180 * Math.PI), Integer)
            nx5 = CType(bx + kyori72 * Math.Cos((180 + kak + kx * 1.2) / 180 * Math.PI), Integer)
            ny5 = CType(by + kyori72 * Math.Sin((180 + kak + kx * 1.2) / 180 * Math.PI), Integer)
            nx6 = CType(bx + kyori7 * Math.Cos((180 + kak + kx * 1.5) / 180 * Math.PI), Integer)
            ny6 = CType(by + kyori7 * Math.Sin((180 + kak + kx * 1.5) / 180 * Math.PI), Integer)
            nx7 = CType(ax + kyori73 * Math.Cos((kak - kx1 * 1) / 180 * Math.PI), Integer)
            ny7 = CType(ay + kyori73 * Math.Sin((kak - kx1 * 1) / 180 * Math.PI), Integer)
            nx8 = CType(bx + kyori73 * Math.Cos((180 + kak + kx1 * 1) / 180 * Math.PI), Integer)
            ny8 = CType(by + kyori73 * Math.Sin((180 + kak + kx1 * 1) / 180 * Math.PI), Integer)
            ' 数字、中点の設定
            ky3 = CType((nx7 + nx8) / 2, Integer)
            ky2 = CType((ny7 + ny8) / 2, Integer)
            ' ほかの点と近い場合ずらす
            If (ky3 - m1x) ^ 2 + (ky2 - m1y) ^ 2 < 1000 Then ky3 = CType((ky3 - m1x) * 1.8 + m1x, Integer)
            ky3 = ky3 + 10
        End If

        Dim mo As String
        Dim ta As String = ""
        Dim gokei1 As String
        Dim bunbo As String
        Dim lr As Integer
        Dim rl1 As Integer
        Dim rl2 As Integer
        Dim rl3 As Integer
        Dim rl4 As Integer
        Dim rl5 As Integer
        Dim rl6 As Integer
        Dim rl7 As Integer
        Dim rl8 As Integer
        Dim rl9 As Integer
        Dim rl10 As Integer
        Dim int1 As Integer
        Dim int2 As Integer
        Dim ks1 As Integer
        ' rsashi stays 0 only when modori is outside 0 to 3.
        Dim rsashi As Integer = 0
        ' 淵の設定はしていない
        ' 計算するだけなら
        ' 現在　計算モード：０、表示モード：０、淵の設定あり以外はすべて表示する
        ' モード設定　0:笹:0　0:笹:1　0:笹:2　1:笹:0　1:笹:1　1:笹:2　2:笹:0　2:笹:1　2:笹:2　3:笹:0　3:笹:1　3：笹:2
        Select Case modori
            Case 0      '表示　計算
                mo = sh
                If sen = True Then ta = "cm"
                gokei1 = mo & ta
                ' lr is half the label width, estimated at 15 px per character, so text drawn from
                ' ky3 - lr is centred. For example, "12cm" gives 30.
                lr = CType(gokei1.Length / 2 * 15, Integer)
                If write = True Then
                    ' These string comparisons accept text that sorts from "a" up to "{". Under
                    ' binary comparison, that means text starting with a lowercase letter, which
                    ' is drawn in fntcc.
                    If sh >= "a" And mo < "{" Then
                        If syurui = 1 Then
                            ' This moves the label 20 px against the earlier 10 px nudge, a net
                            ' shift of 10 px the other way.
                            ky3 = ky3 + 20
                        Else
                            ky3 = ky3 - 20
                        End If
                        ' fntcc text is set 6 px higher than fnt1 text. The unit follows it at 15
                        ' px per character plus 2.
                        g4.DrawString(mo, fntcc, System.Drawing.Brushes.Black, CType(ky3 - lr, Integer), CType(ky2 - 18, Integer))
                        g4.DrawString(ta, fnt1, System.Drawing.Brushes.Black, CType(ky3 - lr + mo.Length * 15 + 2, Integer), CType(ky2 - 12, Integer))
                    Else
                        mo = sh
                        rl1 = ky3 - lr
                        rl2 = 0
                        rl3 = 0
                        ' Characters are drawn one at a time: √ advances 19 px and any other
                        ' character 14 px. rl2 ends at the x just after the last √. For "√2"
                        ' starting at x0, the 2 sits at x0+19 and the overline runs from x0+19 to
                        ' x0+40.
                        For ii = 1 To mo.Length
                            If Strings.Left(mo, 1) = "√" Then
                                g4.DrawString("√", fnt1, System.Drawing.Brushes.Black, rl1, CType(ky2 - 12, Integer))
                                rl1 = rl1 + 14 + 5
                                rl2 = rl1
                            Else
                                g4.DrawString(Strings.Left(mo, 1), fnt1, System.Drawing.Brushes.Black, rl1, CType(ky2 - 12, Integer))
                                rl1 = rl1 + 14
                            End If
                            mo = mo.Substring(1)
                        Next
                        rl3 = rl1 + 7
                        ' The overline over the radicand is drawn only when a √ was found, sloping
                        ' by 1 px from ky2-10 to ky2-11.
                        If rl2 <> 0 Then
                            g4.DrawLine(pen2b, CType(rl2, Integer), CType(ky2 - 12 + 2, Integer), CType(rl3, Integer), CType(ky2 - 12 + 1, Integer))
                        End If
                        ' ta is empty when sen is False, so this then draws nothing visible.
                        g4.DrawString(ta, fnt1, System.Drawing.Brushes.Black, rl1 + 5, CType(ky2 - 12, Integer))
                    End If
                End If
                ' Math.Round in modes 1 and 3 also rounds half to even, so the number shown there
                ' matches this return value.
                rsashi = CType(kyori / bai, Integer)
            Case 1      '表示　計算
                ' The label is the scaled length; for example, kyori 700 with bai 10 gives "70".
                mo = Math.Round(kyori / bai).ToString
                If sen = True Then ta = "cm"
                gokei1 = mo & ta
                lr = CType(gokei1.Length / 2 * 15, Integer)
                If write = True Then
                    If syurui = 1 Then
                        ky3 = ky3 + 20
                    Else
                        ky3 = ky3 - 20
                    End If
                    ' A digit string sorts below "a", so a numeric label takes the fnt1 branch.
                    If mo >= "a" And mo < "{" Then
                        g4.DrawString(mo, fntcc, System.Drawing.Brushes.Black, CType(ky3 - lr, Integer), CType(ky2 - 18, Integer))
                        g4.DrawString(ta, fnt1, System.Drawing.Brushes.Black, CType(ky3 - lr + mo.Length * 15 + 2, Integer), CType(ky2 - 12, Integer))
                    Else
                        g4.DrawString(mo, fnt1, System.Drawing.Brushes.Black, CType(ky3 - lr, Integer), CType(ky2 - 12, Integer))
                        g4.DrawString(ta, fnt1, System.Drawing.Brushes.Black, CType(ky3 - lr + mo.Length * 15, Integer), CType(ky2 - 12, Integer))
                    End If
                End If
                rsashi = CType(kyori / bai, Integer)
            Case 2      '表示　計算
                mo = sh
                If sen = True Then ta = "cm"
                gokei1 = mo & ta
                lr = CType(gokei1.Length / 2 * 15, Integer)
                If write = True Then
                    ' A leading "#" marks a fraction written as "#numerator/denominator#". sh must
                    ' contain "/" and then a "#"; otherwise IndexOf returns -1 and Strings.Left
                    ' throws ArgumentException.
                    If Strings.Left(mo, 1) = "#" Then
                        mo = sh
                        rl1 = ky3 - lr
                        rl2 = 0
                        ' rl5 is the fraction's reference line: numerators are drawn above it,
                        ' denominators below it.
                        rl5 = ky2 - 20 + 11
                        ks1 = 0
                        ' For "#3/4#": mo becomes "3/4# ", the numerator is "3", mo becomes "4# "
                        ' plus padding, and the denominator is "4".
                        mo = mo.Remove(0, 1) + " "
                        ks1 = mo.IndexOf("/")
                        gokei1 = Strings.Left(mo, ks1)
                        mo = mo.Remove(0, ks1 + 1) + "   　  "
                        ks1 = mo.IndexOf("#")
                        bunbo = Strings.Left(mo, ks1)
                        mo = mo.Remove(0, ks1) + "    　 "

                        ' A numerator of "0" is drawn as a plain 0 whatever the denominator is.
                        If gokei1 = "0" Then
                            g4.DrawString("0", fnt1, System.Drawing.Brushes.Black, CType(rl1 + rl2, Integer), CType(rl5, Integer))
                            rl2 = rl2 + 15
                            rl4 = rl4 + 1
                        Else
                            ' A denominator of "1" is drawn as a whole number with no bar.
                            If bunbo = "1" Then
                                g4.DrawString(gokei1, fnt1, System.Drawing.Brushes.Black, CType(rl1 + rl2, Integer), CType(rl5, Integer))
                                rl2 = rl2 + gokei1.Length * 15
                                rl4 = rl4 + gokei1.ToString.Length
                            Else
                                ' A shorter numerator is centred by 7 px per missing digit. The
                                ' numerator is drawn 13 px above rl5 and the denominator 11 px
                                ' below, with the bar 13 px below. For "1/12", the shift is 7 px
                                ' and the bar is 33 px wide.
                                If gokei1.ToString.Length < bunbo.ToString.Length Then
                                    rl8 = (bunbo.ToString.Length - gokei1.ToString.Length) * 7
                                    g4.DrawString(gokei1.ToString, fnt1, System.Drawing.Brushes.Black, CType(rl1 + rl2 + 5 + rl8, Integer), CType(rl5 - 13, Integer))
                                    g4.DrawString(bunbo.ToString, fnt1, System.Drawing.Brushes.Black, CType(rl1 + rl2 + 5, Integer), CType(23 + rl5 - 12, Integer))
                                    rl6 = bunbo.ToString.Length * 13 + 5
                                    g4.DrawLine(pen2b, CType(rl1 + rl2 + 5, Integer), CType(25 + rl5 - 12, Integer), CType(rl1 + rl2 + rl6 + 7, Integer), CType(25 + rl5 - 12, Integer))
                                    rl4 = rl4 + bunbo.ToString.Length + 1
                                Else
                                    ' The numerator is drawn one character at a time so it can
                                    ' begin with √. rl3 marks where its overline starts, rl9 = 6
                                    ' widens the fraction bar, and int2 = 2 moves the denominator
                                    ' right.
                                    rl8 = (gokei1.ToString.Length - bunbo.ToString.Length) * 7
                                    rl7 = rl1 + rl2 + 5
                                    rl9 = 0
                                    rl3 = 0
                                    rl10 = 0
                                    int2 = 0
                                    For int1 = 0 To gokei1.Length - 1
                                        If gokei1.Substring(int1, 1) = "√" Then
                                            g4.DrawString("√", fnt1, System.Drawing.Brushes.Black, CType(rl7, Integer), CType(rl5 - 12, Integer))
                                            rl3 = rl7 + 15 + 5
                                            rl7 = rl7 + 15 + 2
                                            rl9 = 6
                                            int2 = 2
                                        Else
                                            g4.DrawString(gokei1.Substring(int1, 1), fnt1, System.Drawing.Brushes.Black, CType(rl7, Integer), CType(rl5 - 13, Integer))
                                            rl7 = rl7 + 14
                                        End If
                                    Next
                                    If rl9 = 6 Then
                                        rl10 = rl7 + 5
                                        ' The overline covers the rest of the numerator after the
                                        ' √ and extends 5 px past its end.
                                        g4.DrawLine(pen2b, CType(rl3, Integer), CType(rl5 - 10, Integer), CType(rl10, Integer), CType(rl5 - 10, Integer))

                                    End If
                                    g4.DrawString(bunbo.ToString, fnt1, System.Drawing.Brushes.Black, CType(rl1 + rl2 + 5 + rl8 + int2, Integer), CType(23 + rl5 - 12, Integer))
                                    ' Here the bar width follows the numerator, at 13 px per
                                    ' character plus 7.
                                    rl6 = gokei1.ToString.Length * 13 + 5
                                    g4.DrawLine(pen2b, CType(rl1 + rl2 + 5, Integer), CType(25 + rl5 - 12, Integer), CType(rl1 + rl2 + rl6 + 7 + rl9, Integer), CType(25 + rl5 - 12, Integer))
                                End If
                            End If
                        End If

                        ' In the "0" and "1" branches, rl6 and rl9 stay 0 because locals start at
                        ' zero, so the unit lands 12 px after the drawn number.
                        If sen = True Then g4.DrawString(ta, fnt1, System.Drawing.Brushes.Black, CType(rl1 + rl2 + rl6 + 7 + rl9 + 5, Integer), CType(ky2 - 12, Integer))
                    Else
                        ' For lowercase text in mode 2, this shift cancels the earlier 10 px
                        ' nudge.
                        If sh >= "a" And mo < "{" Then
                            If syurui = 1 Then
                                ky3 = ky3 + 20 - 10
                            Else
                                ky3 = ky3 - 20 + 10
                            End If
                            g4.DrawString(mo, fntcc, System.Drawing.Brushes.Black, CType(ky3 - lr, Integer), CType(ky2 - 18, Integer))
                            g4.DrawString(ta, fnt1, System.Drawing.Brushes.Black, CType(ky3 - lr + mo.Length * 15 + 2, Integer), CType(ky2 - 12, Integer))
                        Else
                            ' This is the same √ layout as in mode 0, except that the unit is
                            ' drawn only when sen is True.
                            mo = sh
                            rl1 = ky3 - lr
                            rl2 = 0
                            rl3 = 0
                            For ii = 1 To mo.Length
                                If Strings.Left(mo, 1) = "√" Then
                                    g4.DrawString("√", fnt1, System.Drawing.Brushes.Black, rl1, CType(ky2 - 12, Integer))
                                    rl1 = rl1 + 14 + 5
                                    rl2 = rl1
                                Else
                                    g4.DrawString(Strings.Left(mo, 1), fnt1, System.Drawing.Brushes.Black, rl1, CType(ky2 - 12, Integer))
                                    rl1 = rl1 + 14
                                End If
                                mo = mo.Substring(1)
                            Next
                            rl3 = rl1 + 7
                            If rl2 <> 0 Then
                                g4.DrawLine(pen2b, CType(rl2, Integer), CType(ky2 - 12 + 2, Integer), CType(rl3, Integer), CType(ky2 - 12 + 1, Integer))
                            End If
                            If sen = True Then g4.DrawString(ta, fnt1, System.Drawing.Brushes.Black, rl1 + 5, CType(ky2 - 12, Integer))
                        End If
                    End If
                End If
                rsashi = CType(kyori / bai, Integer)
            ' Mode 3 is mode 1 without the 20 px shift, so the label stays at the nudged anchor.
            Case 3      '表示　計算
                mo = Math.Round(kyori / bai).ToString
                If sen = True Then ta = "cm"
                gokei1 = mo & ta
                lr = CType(gokei1.Length / 2 * 15, Integer)
                If write = True Then
                    If mo >= "a" And mo < "{" Then
                        g4.DrawString(mo, fntcc, System.Drawing.Brushes.Black, CType(ky3 - lr, Integer), CType(ky2 - 18, Integer))
                        g4.DrawString(ta, fnt1, System.Drawing.Brushes.Black, CType(ky3 - lr + mo.Length * 15 + 2, Integer), CType(ky2 - 12, Integer))
                    Else
                        g4.DrawString(mo, fnt1, System.Drawing.Brushes.Black, CType(ky3 - lr, Integer), CType(ky2 - 12, Integer))
                        g4.DrawString(ta, fnt1, System.Drawing.Brushes.Black, CType(ky3 - lr + mo.Length * 15, Integer), CType(ky2 - 12, Integer))
                    End If
                End If
                rsashi = CType(kyori / bai, Integer)
        End Select
        If write = True Then
            ' 描くだけなら
            Dim ft1 As New System.Drawing.Point(ax, ay)
            Dim ft2 As New System.Drawing.Point(nx1, ny1)
            Dim ft3 As New System.Drawing.Point(nx2, ny2)
            Dim ft4 As New System.Drawing.Point(nx3, ny3)
            Dim ft5 As New System.Drawing.Point(nx4, ny4)
            Dim ft6 As New System.Drawing.Point(nx5, ny5)
            Dim ft7 As New System.Drawing.Point(nx6, ny6)
            Dim ft8 As New System.Drawing.Point(bx, by)
            ' The curve passes through A, the six bent points and B, in that order from A to B.
            Dim Pts() As System.Drawing.Point = {ft1, ft2, ft3, ft4, ft5, ft6, ft7, ft8}
            ' 描く曲線を描画する 
            g4.DrawCurve(npen, Pts, 0.2F)
        End If

        ' The return value is kyori / bai rounded half to even, computed the same way in all four
        ' modes.
        Return rsashi
    End Function
End Class
