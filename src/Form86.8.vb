' Draws annotations for a geometry figure: dashed curved dimension lines with length labels, plus
' double or single stroke marks on segments and arcs. It also provides helpers to rotate a point
' and to intersect two lines. Senatailong builds an eight-point spline that bows to one side of
' segment a–b and places its label near the bulge. Senlonghyouji and Senhyouji recompute a bulge
' anchor point without drawing anything. The stroke routines lay out a small template around a
' point and turn it with Tenkaiten. Point results come back as Integer arrays with x in element 1
' and y in element 2, and element 0 is left at zero. Drawing uses the form members g, g4, npen,
' pen2b, fnt1 and fntcc.
Imports System.Math

Partial Public Class Form86
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a dashed curve from (ax, ay) to (bx, by) with a label, or only measures when write is
    ''' False. syurui = 1 bows the curve to the side reached by turning the a→b direction through a
    ''' positive angle, and any other value bows it the other way. modori 0 and 2 draw sh as the
    ''' label, while 1 and 3 draw the rounded length divided by bai. Cases 0 and 1 return Kyori /
    ''' bai, cases 2 and 3 return the pixel length, and any other modori draws no label and returns
    ''' 0.
    ''' </summary>
    Function Senatailong(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim tere, jip1, nana1, counter As Integer
        Dim KakudoSen As Single
        Dim Kakudo1, Kakudo2 As Single
        Dim kobun, bunsi, hari, moji, strY As String
        Dim dx1, dy1, dx2, dy2, dx3, dy3, dx4, dy4, ccx, ccy, Kyori, huku, huku1, huku2 As Integer
        Dim Kyori1, Kyori2, Kyori3 As Integer
        Dim angle1 As Integer
        Dim estart, e2start, eend, e2end As Integer
        Dim xx, yy, kinnbunn, subunn, suubunn, zure, haba, nana As Integer
        Dim sisaSpc As Integer
        Dim Byy As Integer
        Dim pp0 As Point
        Dim pp1 As Point
        Dim pp2 As Point
        Dim pp3 As Point
        Dim pp4 As Point
        Dim pp5 As Point
        Dim pp6 As Point
        Dim pp7 As Point
        ' Chord midpoint, rounded to Integer on assignment. It is the reference for the label push
        ' below.
        ccx = (ax + bx) / 2
        ccy = (ay + by) / 2
        ' Changes the dash pattern of npen itself, so anything drawn later with npen is dashed as
        ' well.
        npen.DashPattern = {4, 4, 4, 4}

        'X軸の正方向と直線の角度
        KakudoSen = Atan2(by - ay, bx - ax) * 180 / PI
        ' Kyori is the chord length rounded to whole pixels.
        Kyori = Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        ' The curve's inner points lie at 1/7, 2/7 and 3/7 of the length, measured from each end.
        Kyori1 = Kyori / 7
        Kyori2 = Kyori * 2 / 7
        Kyori3 = Kyori * 3 / 7
        ' The side angle shrinks as the segment grows: Kyori 150 gives 45°, and Kyori 300 gives
        ' about 26.6°, so long curves bow less steeply. Kakudo2 uses 170 and is always a little
        ' larger, so the label anchor sits just outside the curve.
        Kakudo1 = Abs(Atan2(150, Kyori) * 180 / PI)
        Kakudo2 = Abs(Atan2(170, Kyori) * 180 / PI)
        If syurui = 1 Then
            ' Points from a turn off the chord by 1.5, 1.2 and 1 times Kakudo1 as they move
            ' outward. The matching points from b use 180 + KakudoSen with the offset sign
            ' reversed, which mirrors them across the chord's perpendicular bisector. huku1/huku2
            ' and huku/angle1 are x/y pairs.
            dx1 = ax + Kyori1 * Cos((KakudoSen + Kakudo1 * 1.5) / 180 * PI)
            dy1 = ay + Kyori1 * Sin((KakudoSen + Kakudo1 * 1.5) / 180 * PI)
            dx2 = ax + Kyori2 * Cos((KakudoSen + Kakudo1 * 1.2) / 180 * PI)
            dy2 = ay + Kyori2 * Sin((KakudoSen + Kakudo1 * 1.2) / 180 * PI)
            dx3 = ax + Kyori3 * Cos((KakudoSen + Kakudo1 * 1) / 180 * PI)
            dy3 = ay + Kyori3 * Sin((KakudoSen + Kakudo1 * 1) / 180 * PI)
            dx4 = bx + Kyori3 * Cos((180 + KakudoSen - Kakudo1 * 1) / 180 * PI)
            dy4 = by + Kyori3 * Sin((180 + KakudoSen - Kakudo1 * 1) / 180 * PI)
            huku1 = bx + Kyori2 * Cos((180 + KakudoSen - Kakudo1 * 1.2) / 180 * PI)
            huku2 = by + Kyori2 * Sin((180 + KakudoSen - Kakudo1 * 1.2) / 180 * PI)
            huku = bx + Kyori1 * Cos((180 + KakudoSen - Kakudo1 * 1.5) / 180 * PI)
            angle1 = by + Kyori1 * Sin((180 + KakudoSen - Kakudo1 * 1.5) / 180 * PI)
            ' estart/eend is the x/y of the anchor point off a, and e2start/e2end is its mirror
            ' off b. Their midpoint positions the label.
            estart = ax + Kyori3 * Cos((KakudoSen + Kakudo2 * 1) / 180 * PI)
            eend = ay + Kyori3 * Sin((KakudoSen + Kakudo2 * 1) / 180 * PI)
            e2start = bx + Kyori3 * Cos((180 + KakudoSen - Kakudo2 * 1) / 180 * PI)
            e2end = by + Kyori3 * Sin((180 + KakudoSen - Kakudo2 * 1) / 180 * PI)
        Else
            ' This branch mirrors the syurui = 1 branch with every offset sign flipped, so the
            ' curve bows the other way.
            dx1 = ax + Kyori1 * Cos((KakudoSen - Kakudo1 * 1.5) / 180 * PI)
            dy1 = ay + Kyori1 * Sin((KakudoSen - Kakudo1 * 1.5) / 180 * PI)
            dx2 = ax + Kyori2 * Cos((KakudoSen - Kakudo1 * 1.2) / 180 * PI)
            dy2 = ay + Kyori2 * Sin((KakudoSen - Kakudo1 * 1.2) / 180 * PI)
            dx3 = ax + Kyori3 * Cos((KakudoSen - Kakudo1 * 1) / 180 * PI)
            dy3 = ay + Kyori3 * Sin((KakudoSen - Kakudo1 * 1) / 180 * PI)
            dx4 = bx + Kyori3 * Cos((180 + KakudoSen + Kakudo1 * 1) / 180 * PI)
            dy4 = by + Kyori3 * Sin((180 + KakudoSen + Kakudo1 * 1) / 180 * PI)
            huku1 = bx + Kyori2 * Cos((180 + KakudoSen + Kakudo1 * 1.2) / 180 * PI)
            huku2 = by + Kyori2 * Sin((180 + KakudoSen + Kakudo1 * 1.2) / 180 * PI)
            huku = bx + Kyori1 * Cos((180 + KakudoSen + Kakudo1 * 1.5) / 180 * PI)
            angle1 = by + Kyori1 * Sin((180 + KakudoSen + Kakudo1 * 1.5) / 180 * PI)
            estart = ax + Kyori3 * Cos((KakudoSen - Kakudo2 * 1) / 180 * PI)
            eend = ay + Kyori3 * Sin((KakudoSen - Kakudo2 * 1) / 180 * PI)
            e2start = bx + Kyori3 * Cos((180 + KakudoSen + Kakudo2 * 1) / 180 * PI)
            e2end = by + Kyori3 * Sin((180 + KakudoSen + Kakudo2 * 1) / 180 * PI)
        End If

        hari = ""
        ' Example: with a (0,0), b (170,0) and syurui 1, the two anchor points are (52,52) and
        ' (118,52), giving (85,52).
        xx = (estart + e2start) / 2
        yy = (eend + e2end) / 2
        ' If the anchor is within about 31.6 px of the chord midpoint (squared distance under
        ' 1000, typical for short segments), its x offset is stretched by 1.8 so the label clears
        ' the line. y is left unchanged. In the example 52² = 2704, so there is no push.
        If (xx - ccx) ^ 2 + (yy - ccy) ^ 2 < 1000 Then
            xx = (xx - ccx) * 1.8 + ccx
        End If
        ' A 20 px sideways shift. Some label branches below undo it so their text centres on the
        ' anchor.
        If syurui = 1 Then
            xx = xx - 20
        Else
            xx = xx + 20
        End If
        Select Case modori
            Case 0
                moji = sh
                If sen = True Then
                    hari = "cm"
                End If
                strY = moji + hari
                ' Half the text width at 15 px per character, used for centring. "12cm" gives 4 /
                ' 2 * 15 = 30.
                subunn = strY.Length / 2 * 15
                If write = True Then

                    ' Text that sorts from "a" up to just before "{" (under binary comparison,
                    ' text starting with a lowercase letter) is drawn in fntcc, 6 px higher. The
                    ' 20 px shift is undone first so the text centres on the anchor.
                    If sh >= "a" And moji < "{" Then
                        If syurui = 1 Then
                            xx = xx + 20
                        Else
                            xx = xx - 20
                        End If
                        g.DrawString(moji, fntcc, Brushes.Black, xx - subunn, yy - 18)
                        g.DrawString(hari, fnt1, Brushes.Black, xx - subunn + moji.Length * 15 + 2, yy - 12)
                    Else
                        moji = sh
                        kinnbunn = xx - subunn
                        jip1 = 0
                        nana1 = 0
                        ' Draws sh one character at a time. Each √ advances 19 px and records in
                        ' jip1 where its radicand starts, and other characters advance 14 px. The
                        ' loop count is fixed at the start, so consuming moji from the left is
                        ' safe.
                        For counter = 1 To moji.Length
                            If Microsoft.VisualBasic.Left(moji, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, kinnbunn, yy - 12)
                                kinnbunn = kinnbunn + 14 + 5
                                jip1 = kinnbunn
                            Else
                                g.DrawString(Microsoft.VisualBasic.Left(moji, 1), fnt1, Brushes.Black, kinnbunn, yy - 12)
                                kinnbunn = kinnbunn + 15 - 1
                            End If
                            moji = moji.Substring(1)
                        Next
                        ' The bar runs from just after the last √ to 7 px past the text, forming
                        ' the root's overline. jip1 stays 0 when sh has no √, so no bar is drawn.
                        nana1 = kinnbunn + 7
                        If jip1 <> 0 Then
                            g.DrawLine(pen2b, jip1, yy - 12 + 2, nana1, yy - 12 + 1)
                        End If
                        g.DrawString(hari, fnt1, Brushes.Black, kinnbunn + 5, yy - 12)
                    End If
                End If

                ' bai must be nonzero. The quotient is rounded to Integer on return.
                Senatailong = ((Kyori) / (bai))
            Case 1
                ' Round uses banker's rounding: Kyori 250 with bai 20 gives 12.5, which is shown
                ' as 12.
                moji = Round(Kyori / (bai)).ToString
                If sen = True Then
                    hari = "cm"
                End If
                strY = moji + hari
                subunn = strY.Length / 2 * 15
                If write = True Then
                    ' Cancels the earlier 20 px shift, so the number centres on the anchor.
                    If syurui = 1 Then
                        xx = xx + 20
                    Else
                        xx = xx - 20
                    End If
                    If moji >= "a" And moji < "{" Then
                        g.DrawString(moji, fntcc, Brushes.Black, xx - subunn, yy - 18)
                        g.DrawString(hari, fnt1, Brushes.Black, xx - subunn + moji.Length * 15 + 2, yy - 12)
                    Else
                        g.DrawString(moji, fnt1, Brushes.Black, xx - subunn, yy - 12)
                        g.DrawString(hari, fnt1, Brushes.Black, xx - subunn + moji.Length * 15, yy - 12)
                    End If
                End If
                Senatailong = ((Kyori) / (bai))
            Case 2
                moji = sh
                If sen = True Then
                    hari = "cm"
                End If
                strY = moji + hari
                subunn = strY.Length / 2 * 15
                If write = True Then
                    ' A leading # marks a fraction written as #numerator/denominator#. Both "/"
                    ' and a closing "#" must be present, because a missing one makes IndexOf
                    ' return -1 and Left then raises an error.
                    If Microsoft.VisualBasic.Left(moji, 1) = "#" Then
                        '帯分数表記
                        moji = sh
                        kinnbunn = xx - subunn
                        ' Fraction baseline at yy - 9. The numerator is drawn above it and the
                        ' denominator below, with the bar between them.
                        sisaSpc = yy - 20 + 11
                        ' Trace for "#3/4#": moji becomes "3/4# ", bunsi is "3", then moji becomes
                        ' "4# " plus padding, and kobun is "4".
                        moji = moji.Remove(0, 1) + " "
                        tere = moji.IndexOf("/")
                        bunsi = Microsoft.VisualBasic.Left(moji, tere)
                        moji = moji.Remove(0, tere + 1) + "   　  "
                        tere = moji.IndexOf("#")
                        kobun = Microsoft.VisualBasic.Left(moji, tere)
                        moji = moji.Remove(0, tere) + "    　 "

                        ' A zero numerator is drawn as a plain "0", and a denominator of 1 draws
                        ' only the numerator. In both cases haba and nana stay 0, so the unit
                        ' lands 12 px after the number's start.
                        If bunsi = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, kinnbunn + Byy, sisaSpc)
                            Byy = Byy + 15
                            suubunn = suubunn + 1
                        ElseIf kobun = "1" Then

                            g.DrawString(bunsi, fnt1, Brushes.Black, kinnbunn + Byy, sisaSpc)
                            Byy = Byy + bunsi.Length * 15
                            suubunn = suubunn + bunsi.ToString.Length
                        ElseIf bunsi.ToString.Length < kobun.ToString.Length Then

                            ' A shorter numerator is moved right 7 px per missing digit to centre
                            ' it over the denominator. The bar is 13 px per denominator digit plus
                            ' 12. For "1/12", zure = 7 and the bar spans 5 to 38 px from kinnbunn.
                            zure = (kobun.ToString.Length - bunsi.ToString.Length) * 7 + 0

                            g.DrawString(bunsi.ToString, fnt1, Brushes.Black, kinnbunn + Byy + 5 + zure, sisaSpc - 13)
                            g.DrawString(kobun.ToString, fnt1, Brushes.Black, kinnbunn + Byy + 5, 23 + sisaSpc - 12)

                            haba = kobun.ToString.Length * 13 + 5
                            g.DrawLine(pen2b, kinnbunn + Byy + 5, 25 + sisaSpc - 12, kinnbunn + Byy + haba + 7, 25 + sisaSpc - 12)
                            suubunn = suubunn + kobun.ToString.Length + 1
                        Else
                            ' When the numerator is at least as long, its width sets the bar
                            ' length. The numerator is drawn character by character so that a √
                            ' inside it can get its own overline.
                            zure = (bunsi.ToString.Length - kobun.ToString.Length) * 7 + 0
                            Dim jika1, iti, ima0, mzero As Integer
                            jika1 = kinnbunn + Byy + 5
                            nana = 0
                            iti = 0
                            ima0 = 0
                            mzero = 0
                            For kaz As Integer = 0 To bunsi.Length - 1
                                ' A √ widens the bar by 6 px (nana) and moves the denominator 2 px
                                ' right (mzero). iti records the start of the radicand's overline.
                                If bunsi.Substring(kaz, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, jika1, sisaSpc - 12)
                                    iti = jika1 + 15 + 5
                                    jika1 = jika1 + 15 + 2
                                    nana = 6
                                    mzero = 2
                                Else
                                    g.DrawString(bunsi.Substring(kaz, 1), fnt1, Brushes.Black, jika1, sisaSpc - 13)
                                    jika1 = jika1 + 15 - 1
                                End If
                            Next
                            ' The overline is drawn at sisaSpc - 10 and runs from the radicand
                            ' start to 5 px past the numerator.
                            If nana = 6 Then
                                ima0 = jika1 + 5
                                g.DrawLine(pen2b, iti, sisaSpc - 10, ima0, sisaSpc - 10)
                            End If

                            g.DrawString(kobun.ToString, fnt1, Brushes.Black, kinnbunn + Byy + 5 + zure + mzero, 23 + sisaSpc - 12)

                            haba = bunsi.ToString.Length * 13 + 5
                            g.DrawLine(pen2b, kinnbunn + Byy + 5, 25 + sisaSpc - 12, kinnbunn + Byy + haba + 7 + nana, 25 + sisaSpc - 12)
                        End If
                        ' The unit is placed 5 px after the end of the fraction bar, on the normal
                        ' label line.
                        If sen = True Then
                            g.DrawString(hari, fnt1, Brushes.Black, kinnbunn + Byy + haba + 7 + nana + 5, yy - 12)
                        End If
                    Else
                        ' Non-fraction text follows case 0, except that the unit is drawn only
                        ' when sen is True.
                        If sh >= "a" And moji < "{" Then
                            If syurui = 1 Then
                                xx = xx + 20
                            Else
                                xx = xx - 20
                            End If
                            g.DrawString(moji, fntcc, Brushes.Black, xx - subunn, yy - 18)
                            g.DrawString(hari, fnt1, Brushes.Black, xx - subunn + moji.Length * 15 + 2, yy - 12)
                        Else
                            moji = sh
                            kinnbunn = xx - subunn
                            jip1 = 0
                            nana1 = 0
                            For counter = 1 To moji.Length
                                If Microsoft.VisualBasic.Left(moji, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, kinnbunn, yy - 12)
                                    kinnbunn = kinnbunn + 14 + 5
                                    jip1 = kinnbunn
                                Else
                                    g.DrawString(Microsoft.VisualBasic.Left(moji, 1), fnt1, Brushes.Black, kinnbunn, yy - 12)
                                    kinnbunn = kinnbunn + 15 - 1
                                End If
                                moji = moji.Substring(1)
                            Next
                            nana1 = kinnbunn + 7
                            If jip1 <> 0 Then
                                g.DrawLine(pen2b, jip1, yy - 12 + 2, nana1, yy - 12 + 1)
                            End If

                            If sen = True Then
                                g.DrawString(hari, fnt1, Brushes.Black, kinnbunn + 5, yy - 12)
                            End If
                        End If


                    End If
                End If
                ' Case 2 returns the pixel length without dividing by bai.
                Senatailong = Kyori
            ' Same label as case 1, but the 20 px side shift is kept, so the number sits beside
            ' the anchor.
            Case 3
                moji = Round(Kyori / (bai)).ToString
                If sen = True Then
                    hari = "cm"
                End If
                strY = moji + hari
                subunn = strY.Length / 2 * 15
                If write = True Then
                    If moji >= "a" And moji < "{" Then
                        g.DrawString(moji, fntcc, Brushes.Black, xx - subunn, yy - 18)
                        g.DrawString(hari, fnt1, Brushes.Black, xx - subunn + moji.Length * 15 + 2, yy - 12)
                    Else
                        g.DrawString(moji, fnt1, Brushes.Black, xx - subunn, yy - 12)
                        g.DrawString(hari, fnt1, Brushes.Black, xx - subunn + moji.Length * 15, yy - 12)
                    End If
                End If
                Senatailong = Kyori
        End Select
        If write = True Then
            '矢印線を描写
            pp0 = New Point(ax, ay)
            pp1 = New Point(dx1, dy1)
            pp2 = New Point(dx2, dy2)
            pp3 = New Point(dx3, dy3)
            pp4 = New Point(dx4, dy4)
            pp5 = New Point(huku1, huku2)
            pp6 = New Point(huku, angle1)
            pp7 = New Point(bx, by)
            ' The points run in order: a, three points off a, three points off b, then b.
            ' DrawCurve passes through all eight with tension 0.2, giving a gently rounded dashed
            ' bow.
            Dim p() As Point = {pp0, pp1, pp2, pp3, pp4, pp5, pp6, pp7}
            g.DrawCurve(npen, p, 0.2)
        End If

    End Function

    ''' <summary>
    ''' Returns the label anchor that Senatailong computes before its push and side shift, using the
    ''' same 150/170 angles and drawing nothing. Example: a (0,0), b (170,0), syurui 1 gives dy2 =
    ''' 73, Kakudo2 = 45°, and points (52,52) and (118,52). Elements 1 and 2 then hold (85, 52).
    ''' </summary>
    Function Senlonghyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        Dim dx1, lx1, ly1, lx2, ly2, sencx, sency, Kyori, syox, syoy, dx2, dy2 As Integer
        Dim KakudoSen As Single
        Dim Kakudo1, Kakudo2 As Single
        Dim Hyouji(2) As Integer
        sencx = (ax + bx) / 2
        sency = (ay + by) / 2
        KakudoSen = Atan2(by - ay, bx - ax) * 180 / PI
        Kyori = Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        dx1 = Kyori / 7
        dx2 = Kyori * 2 / 7
        dy2 = Kyori * 3 / 7
        Kakudo1 = Abs(Atan2(150, Kyori) * 180 / PI)
        Kakudo2 = Abs(Atan2(170, Kyori) * 180 / PI)
        If syurui = 1 Then

            lx1 = ax + dy2 * Cos((KakudoSen + Kakudo2 * 1) / 180 * PI)
            ly1 = ay + dy2 * Sin((KakudoSen + Kakudo2 * 1) / 180 * PI)
            lx2 = bx + dy2 * Cos((180 + KakudoSen - Kakudo2 * 1) / 180 * PI)
            ly2 = by + dy2 * Sin((180 + KakudoSen - Kakudo2 * 1) / 180 * PI)

        Else
            lx1 = ax + dy2 * Cos((KakudoSen - Kakudo2 * 1) / 180 * PI)
            ly1 = ay + dy2 * Sin((KakudoSen - Kakudo2 * 1) / 180 * PI)
            lx2 = bx + dy2 * Cos((180 + KakudoSen + Kakudo2 * 1) / 180 * PI)
            ly2 = by + dy2 * Sin((180 + KakudoSen + Kakudo2 * 1) / 180 * PI)

        End If

        syox = (lx1 + lx2) / 2
        syoy = (ly1 + ly2) / 2

        Hyouji(1) = syox
        Hyouji(2) = syoy
        Senlonghyouji = Hyouji
    End Function
    ''' <summary>
    ''' Same computation as Senlonghyouji with 80 and 110 in place of 150 and 170, so the anchor
    ''' lies closer to the chord for the same length. For Kyori 110, Kakudo2 is 45° here against
    ''' about 57° there.
    ''' </summary>
    Function Senhyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        Dim dx1, lx1, ly1, lx2, ly2, sencx, sency, Kyori, syox, syoy, dx2, dy2 As Integer
        Dim KakudoSen As Single
        Dim Kakudo1, Kakudo2 As Single
        Dim Hyouji(2) As Integer
        sencx = (ax + bx) / 2
        sency = (ay + by) / 2
        KakudoSen = Atan2(by - ay, bx - ax) * 180 / PI
        Kyori = Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        dx1 = Kyori / 7
        dx2 = Kyori * 2 / 7
        dy2 = Kyori * 3 / 7
        Kakudo1 = Abs(Atan2(80, Kyori) * 180 / PI)
        Kakudo2 = Abs(Atan2(110, Kyori) * 180 / PI)
        If syurui = 1 Then

            lx1 = ax + dy2 * Cos((KakudoSen + Kakudo2 * 1) / 180 * PI)
            ly1 = ay + dy2 * Sin((KakudoSen + Kakudo2 * 1) / 180 * PI)
            lx2 = bx + dy2 * Cos((180 + KakudoSen - Kakudo2 * 1) / 180 * PI)
            ly2 = by + dy2 * Sin((180 + KakudoSen - Kakudo2 * 1) / 180 * PI)

        Else
            lx1 = ax + dy2 * Cos((KakudoSen - Kakudo2 * 1) / 180 * PI)
            ly1 = ay + dy2 * Sin((KakudoSen - Kakudo2 * 1) / 180 * PI)
            lx2 = bx + dy2 * Cos((180 + KakudoSen + Kakudo2 * 1) / 180 * PI)
            ly2 = by + dy2 * Sin((180 + KakudoSen + Kakudo2 * 1) / 180 * PI)

        End If

        syox = (lx1 + lx2) / 2
        syoy = (ly1 + ly2) / 2

        Hyouji(1) = syox
        Hyouji(2) = syoy
        Senhyouji = Hyouji
    End Function
    ''' <summary>
    ''' Rotates (xx, yy) about (cx, cy) by an degrees using the standard rotation matrix. On screen,
    ''' where y grows downward, a positive an turns clockwise. Example: (10,0) about (0,0) by 90
    ''' gives (0,10). Results are rounded to Integer and returned in elements 1 and 2.
    ''' </summary>
    Function Tenkaiten(cx As Integer, cy As Integer, xx As Integer, yy As Integer, an As Single) As Integer()
        Dim x0, y0 As Integer
        Dim rex(2) As Integer
        Dim tap1 As Single
        tap1 = an / 180 * PI
        Dim x1, y1 As Integer
        x1 = xx - cx
        y1 = yy - cy
        x0 = cx + x1 * Cos(tap1) - y1 * Sin(tap1)
        y0 = cy + x1 * Sin(tap1) + y1 * Cos(tap1)
        rex(1) = x0
        rex(2) = y0

        Tenkaiten = rex
    End Function
    ''' <summary>
    ''' Returns, in elements 1 and 2, the point where the infinite line through (x1,y1),(x2,y2)
    ''' meets the line through (x3,y3),(x4,y4).
    ''' </summary>
    Function Kouten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, x4 As Integer, y4 As Integer) As Integer()
        'kouten
        Dim kout(2) As Integer
        Dim bunbo, bunshi, x0, y0 As Integer
        Dim sw As Boolean = False
        If sw = True Then
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunshi = (x2 - x1) * (x4 - x3) * (y3 - y1) + (y2 - y1) * (x4 - x3) * x1 - (y4 - y3) * (x2 - x1) * x3
            x0 = bunshi / bunbo
            If x1 <> x2 Then
                y0 = (y2 - y1) * (x0 - x1) / (x2 - x1) + y1
            Else
                y0 = (y4 - y3) * (x0 - x3) / (x4 - x3) + y3
            End If
        Else
            ' The slope equations are cross-multiplied by both run lengths, so vertical lines need
            ' no special case. The lines must not be parallel, because bunbo is then zero. The
            ' triple products are computed in Integer and must stay within its range. Example:
            ' (0,0)-(10,10) with (0,10)-(10,0) gives bunbo 200, bunshi 1000 and x0 = 5.
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunshi = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)
            x0 = bunshi / bunbo
            ' For y the roles swap: bunshi holds the denominator, which is the negative of the x
            ' one, and bunbo holds the numerator. The same example gives -1000 / -200 = 5.
            bunshi = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            bunbo = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)
            y0 = bunbo / bunshi
        End If
        kout(1) = x0
        kout(2) = y0
        Kouten = kout
    End Function

    ''' <summary>
    ''' Draws, on g, two parallel 16 px strokes 6 px apart across the midpoint of segment
    ''' (x1,y1)-(x2,y2). The template is two horizontal strokes around the midpoint, rotated by the
    ''' segment direction plus 90°, so the strokes stand perpendicular to the segment.
    ''' </summary>
    Public Sub SenEkigo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim lx(4) As Integer
        Dim ly(4) As Integer
        Dim ax(4) As Integer
        Dim ay(4) As Integer
        Dim rex(2) As Integer
        Dim x0, y0 As Integer
        Dim an As Single
        x0 = (x1 + x2) / 2
        y0 = (y1 + y2) / 2
        ' an is the direction from point 2 to point 1. Swapping the endpoints turns it by 180°,
        ' which leaves the symmetric mark unchanged.
        an = Atan2(y1 - y2, x1 - x2) * 180 / PI
        lx(1) = -8 + x0
        lx(2) = 8 + x0
        lx(3) = -8 + x0
        lx(4) = 8 + x0
        ly(1) = -3 + y0
        ly(2) = -3 + y0
        ly(3) = 3 + y0
        ly(4) = 3 + y0
        For i As Integer = 1 To 4
            rex = Tenkaiten(x0, y0, lx(i), ly(i), an + 90)
            ax(i) = rex(1)
            ay(i) = rex(2)
        Next
        g.DrawLine(pen2b, ax(1), ay(1), ax(2), ay(2))
        g.DrawLine(pen2b, ax(3), ay(3), ax(4), ay(4))

    End Sub

    ''' <summary>
    ''' Draws the same double stroke on g4 at radius rr about (cx, cy), at the mid-angle of an1 and
    ''' an2 in degrees (Tenkaiten's convention). The template sits at angle 0 on the circle and is
    ''' rotated into place, so the strokes run radially across the arc. Example: an1 0 and an2 90
    ''' rotate the template by 45°.
    ''' </summary>
    Public Sub GKoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim lx(4) As Integer
        Dim ly(4) As Integer
        Dim ax(4) As Integer
        Dim ay(4) As Integer

        Dim rex(2) As Integer
        lx(1) = cx + rr - 8
        lx(2) = cx + rr + 8
        lx(3) = cx + rr - 8
        lx(4) = cx + rr + 8
        ly(1) = cy - 3
        ly(2) = cy - 3
        ly(3) = cy + 3
        ly(4) = cy + 3
        For i As Integer = 1 To 4
            ' The mid-angle is a plain average with no wrap-around, so an1 350 and an2 10 give
            ' 180.
            rex = Tenkaiten(cx, cy, lx(i), ly(i), (an1 + an2) / 2)
            ax(i) = rex(1)
            ay(i) = rex(2)
        Next
        g4.DrawLine(pen2b, ax(1), ay(1), ax(2), ay(2))
        g4.DrawLine(pen2b, ax(3), ay(3), ax(4), ay(4))

    End Sub
    ''' <summary>
    ''' Same layout as GKoEkigo, but drawn on g.
    ''' </summary>
    Public Sub KoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim lx(4) As Integer
        Dim ly(4) As Integer
        Dim ax(4) As Integer
        Dim ay(4) As Integer

        Dim rex(2) As Integer
        lx(1) = cx + rr - 8
        lx(2) = cx + rr + 8
        lx(3) = cx + rr - 8
        lx(4) = cx + rr + 8
        ly(1) = cy - 3
        ly(2) = cy - 3
        ly(3) = cy + 3
        ly(4) = cy + 3
        For i As Integer = 1 To 4
            rex = Tenkaiten(cx, cy, lx(i), ly(i), (an1 + an2) / 2)
            ax(i) = rex(1)
            ay(i) = rex(2)
        Next
        g.DrawLine(pen2b, ax(1), ay(1), ax(2), ay(2))
        g.DrawLine(pen2b, ax(3), ay(3), ax(4), ay(4))

    End Sub
    ''' <summary>
    ''' Draws a single radial stroke through the arc point at the mid-angle, on g, with no vertical
    ''' offset in the template.
    ''' </summary>
    Public Sub KoEkigo1(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim lx(2) As Integer
        Dim ly(2) As Integer
        Dim ax(2) As Integer
        Dim ay(2) As Integer

        Dim rex(2) As Integer
        lx(1) = cx + rr - 8
        lx(2) = cx + rr + 8
        ly(1) = cy
        ly(2) = cy
        For i As Integer = 1 To 2
            rex = Tenkaiten(cx, cy, lx(i), ly(i), (an1 + an2) / 2)
            ax(i) = rex(1)
            ay(i) = rex(2)
        Next
        g.DrawLine(pen2b, ax(1), ay(1), ax(2), ay(2))

    End Sub
End Class
