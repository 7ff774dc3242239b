' Draws annotations for geometry figures on the form's drawing surfaces and supplies the
' coordinate math they rely on. Senatailong draws a dashed, bowed arc between two points and
' writes a label beside it, then returns a length. The label can be a length, plain text, a square
' root or a fraction. Senlonghyouji and Senhyouji compute the same kind of label anchor without
' drawing anything. Tenkaiten rotates a point about a center; SenEkigo, GKoEkigo, KoEkigo and
' KoEkigo1 use it to turn their short tick segments into place, and Kouten intersects two lines.
' Point results come back in three-element arrays with x and y in elements 1 and 2, leaving
' element 0 unused; drawing goes to g with pen2b, fnt1 and fntcc, except GKoEkigo, which draws on
' g4.
Option Strict On

Partial Public Class Form21
    Inherits Form
    ''' <summary>
    ''' When write is False nothing is drawn, but the return value is still computed. modori 0 and 1
    ''' return the rounded pixel length divided by bai, 2 and 3 return the pixel length itself, and
    ''' any other modori returns 0 with no label. modori also picks the label: 0 and 2 show sh, 1
    ''' and 3 show the scaled length, and only 2 parses a fraction.
    ''' </summary>
    Function Senatailong(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer '2点A B 文字列shを長さ間隔baiで 付ける syurui=1 左側 syurui=2  右側、senはcmがあるか
        Dim atan, atan1, atan2 As Single
        Dim x1, y1, x1a, y1a, x1b, y1b, rr1, senn5, senn7, senn3, x2, y2, x2a, y2a, x2b, y2b As Integer
        Dim x1c, y1c, x2c, y2c, tx, ty, en, xk, xka, xkb As Integer
        Dim cx, cy As Integer
        cx = CInt((ax + bx) / 2) : cy = CInt((ay + by) / 2)
        ' The dash pattern is set on the shared npen even when write is False, and it stays on the
        ' pen after the call returns.
        npen.DashPattern = {4, 4, 4, 4}
        ' Direction from A to B in degrees; because screen y points down, a larger angle turns
        ' clockwise on screen.
        atan = CSng(Math.Atan2(by - ay, bx - ax) * 180 / Math.PI)
        rr1 = CInt(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))
        ' These are the distances of the curve's control points from each end; for rr1 = 140 they
        ' are 20, 40 and 60 pixels.
        senn7 = CInt(rr1 / 7) : senn5 = CInt(rr1 * 2 / 7) : senn3 = CInt(rr1 * 3 / 7)
        ' The side offset angle shrinks as the line grows, so short lines bow more: atan2(150,
        ' 140) is about 47 degrees and atan2(150, 300) about 26.6. atan2 uses 170 for the label
        ' points, which places them further from the line than the curve.
        atan1 = CSng(Math.Abs(Math.Atan2(150, rr1) * 180 / Math.PI))
        atan2 = CSng(Math.Abs(Math.Atan2(170, rr1) * 180 / Math.PI))
        ' For syurui = 1 the offsets are added, so with A = (0,0) and B = (100,0) the control
        ' points fall below the line (positive y); any other syurui mirrors them above. The B side
        ' starts from 180 + atan, so its offsets point back toward A on the same side.
        If syurui = 1 Then
            x1a = CInt(ax + senn7 * Math.Cos((atan + atan1 * 1.5) / 180 * Math.PI)) : y1a = CInt(ay + senn7 * Math.Sin((atan + atan1 * 1.5) / 180 * Math.PI))
            x1 = CInt(ax + senn5 * Math.Cos((atan + atan1 * 1.2) / 180 * Math.PI)) : y1 = CInt(ay + senn5 * Math.Sin((atan + atan1 * 1.2) / 180 * Math.PI))
            x1b = CInt(ax + senn3 * Math.Cos((atan + atan1 * 1) / 180 * Math.PI)) : y1b = CInt(ay + senn3 * Math.Sin((atan + atan1 * 1) / 180 * Math.PI))

            x2b = CInt(bx + senn3 * Math.Cos((180 + atan - atan1 * 1) / 180 * Math.PI)) : y2b = CInt(by + senn3 * Math.Sin((180 + atan - atan1 * 1) / 180 * Math.PI))
            x2 = CInt(bx + senn5 * Math.Cos((180 + atan - atan1 * 1.2) / 180 * Math.PI)) : y2 = CInt(by + senn5 * Math.Sin((180 + atan - atan1 * 1.2) / 180 * Math.PI))
            x2a = CInt(bx + senn7 * Math.Cos((180 + atan - atan1 * 1.5) / 180 * Math.PI)) : y2a = CInt(by + senn7 * Math.Sin((180 + atan - atan1 * 1.5) / 180 * Math.PI))

            x1c = CInt(ax + senn3 * Math.Cos((atan + atan2 * 1) / 180 * Math.PI)) : y1c = CInt(ay + senn3 * Math.Sin((atan + atan2 * 1) / 180 * Math.PI))
            x2c = CInt(bx + senn3 * Math.Cos((180 + atan - atan2 * 1) / 180 * Math.PI)) : y2c = CInt(by + senn3 * Math.Sin((180 + atan - atan2 * 1) / 180 * Math.PI))
        Else

            x1a = CInt(ax + senn7 * Math.Cos((atan - atan1 * 1.5) / 180 * Math.PI)) : y1a = CInt(ay + senn7 * Math.Sin((atan - atan1 * 1.5) / 180 * Math.PI))
            x1 = CInt(ax + senn5 * Math.Cos((atan - atan1 * 1.2) / 180 * Math.PI)) : y1 = CInt(ay + senn5 * Math.Sin((atan - atan1 * 1.2) / 180 * Math.PI))
            x1b = CInt(ax + senn3 * Math.Cos((atan - atan1 * 1) / 180 * Math.PI)) : y1b = CInt(ay + senn3 * Math.Sin((atan - atan1 * 1) / 180 * Math.PI))

            x2b = CInt(bx + senn3 * Math.Cos((180 + atan + atan1 * 1) / 180 * Math.PI)) : y2b = CInt(by + senn3 * Math.Sin((180 + atan + atan1 * 1) / 180 * Math.PI))
            x2 = CInt(bx + senn5 * Math.Cos((180 + atan + atan1 * 1.2) / 180 * Math.PI)) : y2 = CInt(by + senn5 * Math.Sin((180 + atan + atan1 * 1.2) / 180 * Math.PI))
            x2a = CInt(bx + senn7 * Math.Cos((180 + atan + atan1 * 1.5) / 180 * Math.PI)) : y2a = CInt(by + senn7 * Math.Sin((180 + atan + atan1 * 1.5) / 180 * Math.PI))

            x1c = CInt(ax + senn3 * Math.Cos((atan - atan2 * 1) / 180 * Math.PI)) : y1c = CInt(ay + senn3 * Math.Sin((atan - atan2 * 1) / 180 * Math.PI))
            x2c = CInt(bx + senn3 * Math.Cos((180 + atan + atan2 * 1) / 180 * Math.PI)) : y2c = CInt(by + senn3 * Math.Sin((180 + atan + atan2 * 1) / 180 * Math.PI))
        End If
        ' The label anchor is the midpoint of the two outer points placed three sevenths of the
        ' length from each end.
        tx = CInt((x1c + x2c) / 2) : ty = CInt((y1c + y2c) / 2)
        ' If the anchor is within about 31.6 pixels (the square root of 1000) of the line's
        ' midpoint, only its x offset from the midpoint is stretched by 1.8; y is kept.
        If (tx - cx) ^ 2 + (ty - cy) ^ 2 < 1000 Then tx = CInt((tx - cx) * 1.8 + cx)
        ' This outward shift is undone before drawing in the lowercase-letter branches of modori 0
        ' and 2 and always in modori 1. It is kept for modori 3 and for the other label forms.
        If syurui = 1 Then tx -= 20 Else tx += 20
        Dim sen2 As String = ""
        Select Case modori
            Case 0
                Dim so As String = sh
                If sen = True Then sen2 = "cm"
                Dim son As String = so & sen2
                ' en is half the label width at 15 pixels per character, including "cm", so the
                ' label is centered on tx; for "12cm" en = 30.
                en = CInt(son.Length / 2 * 15)
                If write = True Then
                    ' With binary string comparison this is true for text that starts with a
                    ' lowercase ASCII letter, because "{" sorts right after "z". Such labels use
                    ' fntcc, 6 pixels higher, and the unit follows at 15 pixels per character plus
                    ' 2.
                    If sh >= "a" And so < "{" Then
                        If syurui = 1 Then tx += 20 Else tx -= 20
                        g.DrawString(so, fntcc, Brushes.Black, tx - en, ty - 18)
                        g.DrawString(sen2, fnt1, Brushes.Black, tx - en + so.Length * 15 + 2, ty - 12)
                    Else


                        so = sh : xk = CInt(tx - en) : xka = 0 : xkb = 0
                        ' The loop count is fixed from the starting length, so cutting one
                        ' character off so on each pass still visits every character. For "2√3",
                        ' "2" advances 14, "√" advances 19 and sets xka to where "3" starts, and
                        ' "3" advances 14 more.
                        For y = 1 To so.Length
                            If Strings.Left(so, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, xk, ty - 12) : xk += 14 + 5
                                xka = xk
                            Else
                                g.DrawString(Strings.Left(so, 1), fnt1, Brushes.Black, xk, ty - 12) : xk += 14
                            End If
                            so = so.Substring(1)
                        Next
                        xkb = xk + 7
                        ' After a radical, the bar runs from the first character after the last
                        ' "√" to 7 pixels past the end of the text, across the top of the text
                        ' drawn at ty - 12.
                        If xka <> 0 Then g.DrawLine(pen2b, xka, ty - 12 + 2, xkb, ty - 12 + 1)

                        g.DrawString(sen2, fnt1, Brushes.Black, xk + 5, ty - 12)
                    End If
                End If

                ' bai must be nonzero, because the Double quotient would be infinite and CInt
                ' would throw OverflowException. CInt rounds halves to even, so rr1 = 125 with bai
                ' = 10 returns 12.
                Senatailong = CInt(rr1 / bai)
            Case 1
                ' Math.Round also rounds halves to even, so the written number matches the
                ' returned one: 12.5 is shown as "12".
                Dim so As String = Math.Round(rr1 / bai).ToString
                If sen = True Then sen2 = "cm"
                Dim son As String = so & sen2
                en = CInt(son.Length / 2 * 15)
                If write = True Then
                    ' Adding back the 20 pixels cancels the syurui shift, so the number is
                    ' centered on the anchor.
                    If syurui = 1 Then tx += 20 Else tx -= 20
                    If so >= "a" And so < "{" Then
                        g.DrawString(so, fntcc, Brushes.Black, tx - en, ty - 18)
                        g.DrawString(sen2, fnt1, Brushes.Black, tx - en + so.Length * 15 + 2, ty - 12)
                    Else
                        g.DrawString(so, fnt1, Brushes.Black, tx - en, ty - 12)
                        g.DrawString(sen2, fnt1, Brushes.Black, tx - en + so.Length * 15, ty - 12)
                    End If
                End If
                Senatailong = CInt(rr1 / bai)
            Case 2
                Dim so As String = sh
                If sen = True Then sen2 = "cm"
                Dim son As String = so & sen2
                en = CInt(son.Length / 2 * 15)
                If write = True Then
                    ' A label starting with "#" is a fraction written as
                    ' "#numerator/denominator#", such as "#3/4#". The "/" and the second "#" must
                    ' both be present: a missing one makes IndexOf return -1, and Strings.Left
                    ' rejects a negative length.
                    If Strings.Left(so, 1) = "#" Then
                        so = sh
                        ' x is the left edge, centered using the width of the whole raw string; xa
                        ' is a horizontal cursor starting at 0, and ub = ty - 9 is the row the
                        ' fraction is built around.
                        Dim x As Integer = tx - en, xa, ub As Integer : ub = CInt(ty - 20 + 11)
                        Dim mojisu, bun3, kaisplus As Integer
                        ' For "#3/4#" the leading "#" is dropped, the text before "/" becomes
                        ' sobun1 = "3", and the text between "/" and the next "#" becomes sobun2 =
                        ' "4".
                        so = so.Remove(0, 1) & " "
                        Dim kugiri As Integer
                        kugiri = CInt(so.IndexOf("/"))
                        Dim sobun1 As String = Strings.Left(so, kugiri)
                        so = so.Remove(0, CInt(kugiri + 1)) & "   　  "
                        kugiri = CInt(so.IndexOf("#"))
                        Dim sobun2 As String = Strings.Left(so, kugiri)
                        so = so.Remove(0, kugiri) & "    　 "
                        ' A zero numerator is drawn as a single "0", and a denominator of "1" as
                        ' the plain numerator; both stay on one line without a bar.
                        If sobun1 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, x + xa, ub) : xa += 15
                            mojisu += 1
                        Else
                            If sobun2 = "1" Then
                                g.DrawString(sobun1, fnt1, Brushes.Black, x + xa, ub) : xa += sobun1.Length * 15
                                mojisu += sobun1.ToString.Length
                            Else
                                Dim sb As Integer
                                ' A shorter numerator is shifted right by 7 pixels per missing
                                ' character to center it over the denominator. The bar length
                                ' comes from the denominator at 13 pixels per character plus 5.
                                If sobun1.ToString.Length < (sobun2.ToString).Length Then
                                    sb = CInt(((sobun2.ToString).Length - sobun1.ToString.Length) * 7)
                                    g.DrawString(sobun1.ToString, fnt1, Brushes.Black, x + xa + 5 + sb, CInt(ub - 13))
                                    g.DrawString(sobun2.ToString, fnt1, Brushes.Black, x + xa + 5, 23 + ub - 12)
                                    bun3 = CInt((sobun2.ToString).Length * 13 + 5)
                                    g.DrawLine(pen2b, x + xa + 5, 25 + ub - 12, x + xa + bun3 + 7, 25 + ub - 12)
                                    mojisu += sobun2.ToString.Length + 1
                                Else

                                    ' Otherwise the numerator sets the width and the denominator
                                    ' is centered under it. A "√" in the numerator adds 6 pixels
                                    ' to the bar (kaisplus) and 2 to the denominator offset
                                    ' (sbplus).
                                    sb = CInt(((sobun1.ToString).Length - sobun2.ToString.Length) * 7)
                                    Dim xkai As Integer = x + xa + 5, xkaia As Integer = 0
                                    kaisplus = 0
                                    Dim xkaia2 As Integer = 0, sbplus As Integer = 0
                                    For i1 = 0 To sobun1.Length - 1
                                        If sobun1.Substring(i1, 1) = "√" Then
                                            ' xkaia is where the radical's overline begins, 3
                                            ' pixels past where the next character is drawn; each
                                            ' later "√" overwrites it.
                                            g.DrawString("√", fnt1, Brushes.Black, xkai, CInt(ub - 12)) : xkaia = CInt(xkai + 15 + 5)
                                            xkai = CInt(xkai + 15 + 2) : kaisplus = 6
                                            sbplus = 2
                                        Else
                                            g.DrawString(sobun1.Substring(i1, 1), fnt1, Brushes.Black, xkai, CInt(ub - 13)) : xkai = CInt(xkai + 14)
                                        End If
                                    Next

                                    ' The overline over the radicand runs at ub - 10, from xkaia
                                    ' to 5 pixels past the last character.
                                    If kaisplus = 6 Then xkaia2 = CInt(xkai + 5) : g.DrawLine(pen2b, xkaia, ub - 10, xkaia2, ub - 10)

                                    g.DrawString(sobun2.ToString, fnt1, Brushes.Black, x + xa + 5 + sb + sbplus, 23 + ub - 12)
                                    bun3 = CInt((sobun1.ToString).Length * 13 + 5)
                                    g.DrawLine(pen2b, x + xa + 5, 25 + ub - 12, x + xa + bun3 + 7 + kaisplus, 25 + ub - 12)

                                End If
                            End If
                        End If
                        ' The unit goes after the bar's right end. In the "0" and "1" branches
                        ' bun3 and kaisplus stay 0, so the unit follows the numerator text through
                        ' xa.
                        If sen = True Then g.DrawString(sen2, fnt1, Brushes.Black, x + xa + bun3 + 7 + kaisplus + 5, ty - 12)
                    Else
                        If sh >= "a" And so < "{" Then
                            If syurui = 1 Then tx += 20 Else tx -= 20
                            g.DrawString(so, fntcc, Brushes.Black, tx - en, ty - 18)
                            g.DrawString(sen2, fnt1, Brushes.Black, tx - en + so.Length * 15 + 2, ty - 12)
                        Else

                            so = sh : xk = CInt(tx - en) : xka = 0 : xkb = 0
                            For y = 1 To so.Length
                                If Strings.Left(so, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, xk, ty - 12) : xk += 14 + 5
                                    xka = xk
                                Else
                                    g.DrawString(Strings.Left(so, 1), fnt1, Brushes.Black, xk, ty - 12) : xk += 14
                                End If
                                so = so.Substring(1)
                            Next
                            xkb = xk + 7
                            If xka <> 0 Then g.DrawLine(pen2b, xka, ty - 12 + 2, xkb, ty - 12 + 1)

                            If sen = True Then g.DrawString(sen2, fnt1, Brushes.Black, xk + 5, ty - 12)
                        End If
                    End If
                End If
                ' Unlike modori 0 and 1, the returned value is the pixel length, not divided by
                ' bai.
                Senatailong = Convert.ToInt32(rr1)
            Case 3
                ' This is the same number as modori 1, but it is written with the 20-pixel syurui
                ' shift still applied.
                Dim so As String = Math.Round(rr1 / bai).ToString
                If sen = True Then sen2 = "cm"
                Dim son As String = so & sen2
                en = CInt(son.Length / 2 * 15)
                If write = True Then
                    If so >= "a" And so < "{" Then
                        g.DrawString(so, fntcc, Brushes.Black, tx - en, ty - 18)
                        g.DrawString(sen2, fnt1, Brushes.Black, tx - en + so.Length * 15 + 2, ty - 12)
                    Else
                        g.DrawString(so, fnt1, Brushes.Black, tx - en, ty - 12)
                        g.DrawString(sen2, fnt1, Brushes.Black, tx - en + so.Length * 15, ty - 12)
                    End If
                End If
                Senatailong = Convert.ToInt32(rr1)
        End Select
        ' The curve is drawn after the label, so it is painted over the text where they overlap.
        If write = True Then
            Dim p1 As Point = New Point(ax, ay)
            Dim p2 As Point = New Point(x1a, y1a)
            Dim p3 As Point = New Point(x1, y1)
            Dim p4 As Point = New Point(x1b, y1b)
            Dim p5 As Point = New Point(x2b, y2b)
            Dim p6 As Point = New Point(x2, y2)
            Dim p7 As Point = New Point(x2a, y2a)
            Dim p8 As Point = New Point(bx, by)
            Dim ctrPoints() As Point = {p1, p2, p3, p4, p5, p6, p7, p8}
            ' The cardinal spline passes through all eight points, from A through three offset
            ' points at each end to B; a tension of 0.2 keeps the pieces between them close to
            ' straight.
            g.DrawCurve(npen, ctrPoints, 0.2F)
        End If


    End Function
    ''' <summary>
    ''' Returns the label anchor that Senatailong computes before its near-midpoint stretch and ±20
    ''' shift, using the same 170-based angle, so callers can place text there without drawing.
    ''' </summary>
    Function Senlonghyouji(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal syurui As Integer) As Integer() '線の長さ　2点A B 長さを求める 
        Dim atan, atan1, atan2 As Single
        Dim x1, y1, rr1, senn5, senn7, senn3, x2, y2 As Integer
        Dim cx, cy As Integer
        ' Elements 1 and 2 receive x and y; element 0 stays 0.
        Dim xy(2) As Integer
        cx = CInt((ax + bx) / 2) : cy = CInt((ay + by) / 2)
        atan = CSng(Math.Atan2(by - ay, bx - ax) * 180 / Math.PI)
        rr1 = CInt(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))
        senn7 = CInt(rr1 / 7) : senn5 = CInt(rr1 * 2 / 7) : senn3 = CInt(rr1 * 3 / 7)
        atan1 = CSng(Math.Abs(Math.Atan2(150, rr1) * 180 / Math.PI))
        atan2 = CSng(Math.Abs(Math.Atan2(170, rr1) * 180 / Math.PI))
        If syurui = 1 Then
            x1 = CInt(ax + senn3 * Math.Cos((atan + atan2 * 1) / 180 * Math.PI)) : y1 = CInt(ay + senn3 * Math.Sin((atan + atan2 * 1) / 180 * Math.PI))
            x2 = CInt(bx + senn3 * Math.Cos((180 + atan - atan2 * 1) / 180 * Math.PI)) : y2 = CInt(by + senn3 * Math.Sin((180 + atan - atan2 * 1) / 180 * Math.PI))
        Else

            x1 = CInt(ax + senn3 * Math.Cos((atan - atan2 * 1) / 180 * Math.PI)) : y1 = CInt(ay + senn3 * Math.Sin((atan - atan2 * 1) / 180 * Math.PI))
            x2 = CInt(bx + senn3 * Math.Cos((180 + atan + atan2 * 1) / 180 * Math.PI)) : y2 = CInt(by + senn3 * Math.Sin((180 + atan + atan2 * 1) / 180 * Math.PI))
        End If
        xy(1) = CInt((x1 + x2) / 2) : xy(2) = CInt((y1 + y2) / 2)
        Return xy
    End Function
    ''' <summary>
    ''' Same construction as Senlonghyouji, but the angle comes from atan2(110, rr1), so the point
    ''' sits closer to the line: for rr1 = 300 the offset is about 20.1 degrees instead of 29.5.
    ''' </summary>
    Function Senhyouji(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal syurui As Integer) As Integer() '2点A Bの線の脇の座標を求める 
        Dim atan, atan1, atan2 As Single
        Dim x1, y1, rr1, senn5, senn7, senn3, x2, y2 As Integer
        Dim cx, cy As Integer
        Dim xy(2) As Integer
        cx = CInt((ax + bx) / 2) : cy = CInt((ay + by) / 2)
        atan = CSng(Math.Atan2(by - ay, bx - ax) * 180 / Math.PI)
        rr1 = CInt(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))
        senn7 = CInt(rr1 / 7) : senn5 = CInt(rr1 * 2 / 7) : senn3 = CInt(rr1 * 3 / 7)
        atan1 = CSng(Math.Abs(Math.Atan2(80, rr1) * 180 / Math.PI))
        atan2 = CSng(Math.Abs(Math.Atan2(110, rr1) * 180 / Math.PI))
        If syurui = 1 Then
            x1 = CInt(ax + senn3 * Math.Cos((atan + atan2 * 1) / 180 * Math.PI)) : y1 = CInt(ay + senn3 * Math.Sin((atan + atan2 * 1) / 180 * Math.PI))
            x2 = CInt(bx + senn3 * Math.Cos((180 + atan - atan2 * 1) / 180 * Math.PI)) : y2 = CInt(by + senn3 * Math.Sin((180 + atan - atan2 * 1) / 180 * Math.PI))

        Else

            x1 = CInt(ax + senn3 * Math.Cos((atan - atan2 * 1) / 180 * Math.PI)) : y1 = CInt(ay + senn3 * Math.Sin((atan - atan2 * 1) / 180 * Math.PI))
            x2 = CInt(bx + senn3 * Math.Cos((180 + atan + atan2 * 1) / 180 * Math.PI)) : y2 = CInt(by + senn3 * Math.Sin((180 + atan + atan2 * 1) / 180 * Math.PI))
        End If
        xy(1) = CInt((x1 + x2) / 2) : xy(2) = CInt((y1 + y2) / 2)
        Return xy

    End Function
    ''' <summary>
    ''' The angle is in degrees, and the result holds the rotated x and y in elements 1 and 2.
    ''' </summary>
    Function Tenkaiten(ByVal cx As Integer, ByVal cy As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal an As Single) As Integer()  '（xx,yy)を（cx,cy)を中心にanだけ回転する座標を求める
        Dim nx As Integer, ny As Integer
        Dim xy(2) As Integer
        Dim an1 As Single
        an1 = CSng(an / 180 * Math.PI)
        Dim xxx As Integer, yyy As Integer '（cx,cy)を原点として座標変換する 
        xxx = CInt(xx - cx) : yyy = CInt(yy - cy)
        ' This is a rotation matrix about (cx, cy) with each coordinate rounded by CInt. Rotating
        ' (10, 0) about (0, 0) by 90 gives (0, 10), which is clockwise on a y-down screen.
        nx = CInt(cx + xxx * Math.Cos(an1) - yyy * Math.Sin(an1)) : ny = CInt(cy + xxx * Math.Sin(an1) + yyy * Math.Cos(an1))
        xy(1) = nx : xy(2) = ny
        Return xy
    End Function
    ''' <summary>
    ''' Intersects the infinite lines through (x1,y1)-(x2,y2) and (x3,y3)-(x4,y4); the result is not
    ''' limited to the segments between those points.
    ''' </summary>
    Function Kouten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer) As Integer() '直線の交点を求める
        Dim xy(2) As Integer
        Dim xan As Boolean = False
        If xan Then
            Dim kx, ky, kanbun1, kanbun2 As Integer
            kanbun1 = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            kanbun2 = (x2 - x1) * (x4 - x3) * (y3 - y1) + (y2 - y1) * (x4 - x3) * x1 - (y4 - y3) * (x2 - x1) * x3
            kx = CInt(kanbun2 / kanbun1)
            If x1 <> x2 Then
                ky = CInt((y2 - y1) * (kx - x1) / (x2 - x1) + y1)
            Else
                ky = CInt((y4 - y3) * (kx - x3) / (x4 - x3) + y3)
            End If
            xy(1) = kx : xy(2) = ky
        Else
            Dim kx, ky, kanbunx, kanbuny, kanbun As Integer
            ' kanbun is the cross product of the two direction vectors and is zero for parallel
            ' lines; CInt of the resulting infinite or NaN quotient then throws OverflowException.
            ' The three-factor products are Integer, so large coordinates can overflow before the
            ' division.
            kanbun = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            kanbunx = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)
            ' For (0,0)-(10,10) and (0,10)-(10,0), kanbun = 200 and the numerator is 1000, so kx =
            ' 5.
            kx = CInt(kanbunx / kanbun)
            ' The y denominator is the same cross product with its sign flipped; in the example it
            ' is -200 against a numerator of -1000, giving ky = 5.
            kanbunx = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            kanbuny = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)
            ky = CInt(kanbuny / kanbunx)
            xy(1) = kx : xy(2) = ky
        End If
        Return xy
    End Function
    ''' <summary>
    ''' Draws two short parallel ticks across the segment at its midpoint, 6 pixels apart along the
    ''' line.
    ''' </summary>
    Sub SenEkigo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) '線の中点に印をつける  
        Dim xn(4), yn(4), xna(4), yna(4) As Integer
        Dim x3, y3 As Integer
        Dim xy(2) As Integer
        x3 = CInt((x1 + x2) / 2) : y3 = CInt((y1 + y2) / 2)
        ' This is the angle from B to A. Adding 90 degrees later turns the horizontal ticks
        ' perpendicular to the line; the reversed direction does not matter because the tick pair
        ' is symmetric.
        Dim atan3 As Single = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI)
        ' Before rotation the ticks are horizontal 16-pixel segments at y offsets -3 and +3 around
        ' the midpoint.
        xn(1) = -8 + x3 : xn(2) = 8 + x3 : xn(3) = -8 + x3 : xn(4) = 8 + x3
        yn(1) = -3 + y3 : yn(2) = -3 + y3 : yn(3) = 3 + y3 : yn(4) = 3 + y3

        For y = 1 To 4
            xy = Tenkaiten(x3, y3, xn(y), yn(y), atan3 + 90)
            xna(y) = xy(1) : yna(y) = xy(2)
        Next
        g.DrawLine(pen2b, xna(1), yna(1), xna(2), yna(2))
        g.DrawLine(pen2b, xna(3), yna(3), xna(4), yna(4))

    End Sub
    ''' <summary>
    ''' Draws two ticks on g4 at distance rr from (cx, cy), in the direction (an1 + an2) / 2
    ''' degrees; KoEkigo does the same on g.
    ''' </summary>
    Sub GKoEkigo(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single) '角の二等分線と外接円の交点に矢印を描く
        Dim xn(4), yn(4), xna(4), yna(4) As Integer
        Dim xy(2) As Integer
        ' Unrotated, the ticks are horizontal 16-pixel segments centered rr pixels right of the
        ' center, so after rotation they lie along the radius, 6 pixels apart.
        xn(1) = cx + rr - 8 : xn(2) = cx + rr + 8 : xn(3) = cx + rr - 8 : xn(4) = cx + rr + 8
        yn(1) = cy - 3 : yn(2) = cy - 3 : yn(3) = cy + 3 : yn(4) = cy + 3
        For y = 1 To 4
            ' The direction is the plain mean of the two angles, so 350 and 10 give 180, not 0.
            xy = Tenkaiten(cx, cy, xn(y), yn(y), (an1 + an2) / 2)
            xna(y) = xy(1) : yna(y) = xy(2)
        Next
        g4.DrawLine(pen2b, xna(1), yna(1), xna(2), yna(2))
        g4.DrawLine(pen2b, xna(3), yna(3), xna(4), yna(4))
    End Sub
    Sub KoEkigo(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single) '角の二等分線と外接円の交点に矢印を描く
        Dim xn(4), yn(4), xna(4), yna(4) As Integer
        Dim xy(2) As Integer
        xn(1) = cx + rr - 8 : xn(2) = cx + rr + 8 : xn(3) = cx + rr - 8 : xn(4) = cx + rr + 8
        yn(1) = cy - 3 : yn(2) = cy - 3 : yn(3) = cy + 3 : yn(4) = cy + 3
        For y = 1 To 4
            xy = Tenkaiten(cx, cy, xn(y), yn(y), (an1 + an2) / 2)
            xna(y) = xy(1) : yna(y) = xy(2)
        Next
        g.DrawLine(pen2b, xna(1), yna(1), xna(2), yna(2))
        g.DrawLine(pen2b, xna(3), yna(3), xna(4), yna(4))
    End Sub
    ''' <summary>
    ''' Draws a single 16-pixel radial segment on g, centered on the point at distance rr along the
    ''' mean angle.
    ''' </summary>
    Sub KoEkigo1(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single) '角の二等分線と外接円の交点に矢印を描く
        Dim xn(2), yn(2), xna(2), yna(2) As Integer
        Dim xy(2) As Integer
        xn(1) = cx + rr - 8 : xn(2) = cx + rr + 8
        yn(1) = cy : yn(2) = cy
        For y = 1 To 2
            xy = Tenkaiten(cx, cy, xn(y), yn(y), (an1 + an2) / 2)
            xna(y) = xy(1) : yna(y) = xy(2)
        Next
        g.DrawLine(pen2b, xna(1), yna(1), xna(2), yna(2))

    End Sub

End Class
