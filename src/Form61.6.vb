' Draws a dashed curved bracket between two points with a label beside it, and returns the
' straight-line distance between the points divided by a scale. GSenatai first builds an
' eight-point curve from A through six offset control points to B, bowing to one side or the other
' according to syurui. It then anchors the label at the midpoint of two points further out on the
' same side. The modori value chooses whether the label is the caller's text or the scaled,
' rounded length, and whether fractions and root signs are laid out. The write flag lets a caller
' get the value without drawing anything, and all drawing goes through the class members pg, npen,
' pen2b, fnt1 and fntcc.
Option Explicit On
Option Strict On
Imports System.IO.File
Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports Microsoft.Win32

Partial Public Class Form61
    Inherits Form

    ''' <summary>
    ''' ax, ay and bx, by are the segment ends, bai divides the pixel length into displayed units,
    ''' sh is the label text for modori 0 and 2, and sen appends cm. A modori outside 0 to 3 matches
    ''' no Case, so no label is drawn and 0 is returned, though the curve is still drawn when write
    ''' is True.
    ''' </summary>
    Public Function GSenatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer,
         syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer 'syurui=1:D B
        '---------------
        Dim sx, sy As Integer  '線分の中点
        Dim x1, x2, x3, x4, x5, x6, x7, x8 As Integer
        Dim y1, y2, y3, y4, y5, y6, y7, y8 As Integer
        Dim rad As Single
        Dim rd1, rd2 As Single
        Dim s, s1, s2 As String
        Dim bunsi As String  '分子
        Dim ichi As Integer  '区切り位置
        Dim sx1, sx2, sx3, sx4, sy1, sy2, sy3, sy4 As Integer '座標
        Dim sx5, sx7, sx9, pw1, pw2, rootlin As Integer
        Dim syooa, syoob As Single
        '-----------
        Dim phx, phy As Integer
        Dim sw1 As Integer  'horizontal width
        '--------
        Dim shx1, shx2 As Integer
        Dim sasadeX, sasadeY As Integer
        '-------- senbunnO tyuuten
        sx = CInt((ax + bx) / 2)
        sy = CInt((ay + by) / 2)
        '-----kyokusenn----
        npen.DashPattern = New Single() {4.0F, 4.0F, 4.0F, 4.0F}  ' dash   
        ' Direction of AB in degrees, so the offset angles below can be added in degrees and
        ' converted back with /180*PI.
        rad = CSng(Atan2(by - ay, bx - ax) * 180 / PI)
        ' Segment length in pixels, rounded. For example, A=(0,0) and B=(400,0) give 400, so
        ' shx2=57, sasadeX=114 and sasadeY=171.
        shx1 = CInt(Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))
        shx2 = CInt(shx1 / 7)  'small hankei
        sasadeX = CInt(shx1 * 2 / 7) 'sasuga de x syoudann tyuuten 2tubunn no 1
        sasadeY = CInt(shx1 * 3 / 7) 'tyokuteninn no tyuuten  
        ' Offset angles shrink as the segment grows, because the opposite side is a fixed 80 or
        ' 110 px. For shx1=400, rd1 is about 11.3 degrees and rd2 about 15.4; for shx1=100 they
        ' are about 38.7 and 47.7, so short segments bow more sharply.
        rd1 = CSng(Abs(Atan2(80, shx1) * 180 / PI))  '4/5 abc no kaku
        rd2 = CSng(Abs(Atan2(110, shx1) * 180 / PI)) '4/5 d no kaku
        '----------------------------
        If syurui = 1 Then
            ' For syurui=1 the three A-side points sit at 1/7, 2/7 and 3/7 of the length from A,
            ' turned by 1.5, 1.2 and 1 times rd1. The curve therefore leaves A steeply and
            ' flattens toward the middle.
            x1 = CInt(ax + shx2 * Cos((rad + rd1 * 1.5) / 180 * PI))
            y1 = CInt(ay + shx2 * Sin((rad + rd1 * 1.5) / 180 * PI))

            x2 = CInt(ax + sasadeX * Cos((rad + rd1 * 1.2) / 180 * PI))
            y2 = CInt(ay + sasadeX * Sin((rad + rd1 * 1.2) / 180 * PI))

            x3 = CInt(ax + sasadeY * Cos((rad + rd1 * 1) / 180 * PI))
            y3 = CInt(ay + sasadeY * Sin((rad + rd1 * 1) / 180 * PI))

            ' B-side points mirror the A side: they are measured from B back along AB (rad+180)
            ' and turned the opposite way, so both ends bow to the same side.
            x4 = CInt(bx + sasadeY * Cos((180 + rad - rd1 * 1) / 180 * PI))
            y4 = CInt(by + sasadeY * Sin((180 + rad - rd1 * 1) / 180 * PI))

            x5 = CInt(bx + sasadeX * Cos((180 + rad - rd1 * 1.2) / 180 * PI))
            y5 = CInt(by + sasadeX * Sin((180 + rad - rd1 * 1.2) / 180 * PI))

            x6 = CInt(bx + shx2 * Cos((180 + rad - rd1 * 1.5) / 180 * PI))
            y6 = CInt(by + shx2 * Sin((180 + rad - rd1 * 1.5) / 180 * PI))

            'd
            x7 = CInt(ax + sasadeY * Cos((rad + rd2 * 1) / 180 * PI))
            y7 = CInt(ay + sasadeY * Sin((rad + rd2 * 1) / 180 * PI))

            ' These two points use the larger angle rd2, so their midpoint lies beyond the curve's
            ' peak; it becomes the label anchor rather than a curve point.
            x8 = CInt(bx + sasadeY * Cos((180 + rad - rd2 * 1) / 180 * PI))
            y8 = CInt(by + sasadeY * Sin((180 + rad - rd2 * 1) / 180 * PI))


        Else
            ' Same construction with every turn negated, which bows the curve to the other side of
            ' AB.
            x1 = CInt(ax + shx2 * Cos((rad - rd1 * 1.5) / 180 * PI))
            y1 = CInt(ay + shx2 * Sin((rad - rd1 * 1.5) / 180 * PI))

            x2 = CInt(ax + sasadeX * Cos((rad - rd1 * 1.2) / 180 * PI))
            y2 = CInt(ay + sasadeX * Sin((rad - rd1 * 1.2) / 180 * PI))

            x3 = CInt(ax + sasadeY * Cos((rad - rd1 * 1) / 180 * PI))
            y3 = CInt(ay + sasadeY * Sin((rad - rd1 * 1) / 180 * PI))

            x4 = CInt(bx + sasadeY * Cos((180 + rad + rd1 * 1) / 180 * PI))
            y4 = CInt(by + sasadeY * Sin((180 + rad + rd1 * 1) / 180 * PI))

            x5 = CInt(bx + sasadeX * Cos((180 + rad + rd1 * 1.2) / 180 * PI))
            y5 = CInt(by + sasadeX * Sin((180 + rad + rd1 * 1.2) / 180 * PI))

            x6 = CInt(bx + shx2 * Cos((180 + rad + rd1 * 1.5) / 180 * PI))
            y6 = CInt(by + shx2 * Sin((180 + rad + rd1 * 1.5) / 180 * PI))

            'd 
            x7 = CInt(ax + sasadeY * Cos((rad - rd2 * 1) / 180 * PI))
            y7 = CInt(ay + sasadeY * Sin((rad - rd2 * 1) / 180 * PI))

            x8 = CInt(bx + sasadeY * Cos((180 + rad + rd2 * 1) / 180 * PI))
            y8 = CInt(by + sasadeY * Sin((180 + rad + rd2 * 1) / 180 * PI))


        End If
        ' Label anchor. In the 400 px example with syurui=1 this is (200,45), while the segment
        ' midpoint is (200,0).
        sx1 = CInt((x7 + x8) / 2)
        sy1 = CInt((y7 + y8) / 2)
        '----  吹き出し位置確認---
        If (sx1 - sx) ^ 2 + (sy1 - sy) ^ 2 < 1000 Then
            ' When the anchor is within about 31.6 px of the midpoint (squared distance under
            ' 1000), only its x offset is stretched 1.8 times and the y offset is kept. The 400 px
            ' example gives 2025, so it is not moved.
            sx1 = CInt((sx1 - sx) * 1.8 + sx)
        End If
        '---------------
        If syurui = 1 Then sx1 = sx1 - 10 Else sx1 = sx1 + 10

        s = "" '単位
        ' modori 0 and 2 label with sh, while 1 and 3 label with the scaled length. All four
        ' return CInt(shx1 / bai), which rounds half to even and raises OverflowException when bai
        ' is 0.
        Select Case modori
            Case 0
                s1 = sh   '数値

                If (sen = True) Then s = "cm"
                s2 = s1 & s '数値 + 単位

                ' Estimated label width at 15 px per character, halved so the text is centred on
                ' sx1; for example, "12cm" gives 4/2*15 = 30.
                sw1 = CInt(s2.Length / 2 * 15)
                If write = True Then
                    ' The test compares whole strings against a and {, so the labels that take the
                    ' fntcc branch depend on their first characters. Those labels are moved 20 px
                    ' further out and drawn 6 px higher than the unit.
                    If (sh >= "a" And s1 < "{") Then
                        If syurui = 1 Then sx1 = sx1 + 20 Else sx1 = sx1 - 20
                        pg.DrawString(s1, fntcc, Brushes.Black, sx1 - sw1, sy1 - 18)
                        pg.DrawString(s, fnt1, Brushes.Black, sx1 - sw1 + s1.Length * 15 + 2, sy1 - 12)
                    Else
                        s1 = sh
                        sx2 = sx1 - sw1
                        sx3 = 0
                        sx4 = 0
                        ' Draws sh one character at a time, 14 px apart. A √ advances 19 px and
                        ' sx3 records where its radicand starts, so after several √ signs only the
                        ' last one is remembered.
                        For h As Integer = 1 To s1.Length
                            If CStr(Strings.Left(s1, 1)) = "√" Then
                                pg.DrawString(CStr("√"), fnt1, Brushes.Black, (sx2), (sy1 - 12))
                                sx2 = sx2 + 14 + 5
                                sx3 = sx2
                            Else
                                pg.DrawString(CStr(Strings.Left(s1, 1)), fnt1, Brushes.Black, (sx2), (sy1 - 12))
                                sx2 = sx2 + 14
                            End If

                            s1 = s1.Substring(1)
                        Next

                        sx4 = sx2 + 7
                        If sx3 <> 0 Then
                            ' Bar over the radicand, drawn only when a √ was seen. It runs from
                            ' just after the √ to 7 px beyond the last character and slants by 1
                            ' px.
                            pg.DrawLine(pen2b, sx3, sy1 - 12 + 2, sx4, sy1 - 12 + 1) ' pen atumi  x1,y1, x2,y2, outerkari? has to +2
                        End If

                        pg.DrawString(s, fnt1, Brushes.Black, sx2 + 5, sy1 - 12)
                    End If

                End If
                '------

                GSenatai = CInt(shx1 / bai)

            Case 1
                ' The label is the scaled length rounded half to even by Math.Round, which agrees
                ' with the CInt used for the return; for example, 400 px with bai 20 shows 20.
                s1 = Round(shx1 / bai).ToString '数値

                If (sen = True) Then s = "cm"
                s2 = s1 & s '数値 + 単位

                sw1 = CInt(s2.Length / 2 * 15)
                If write = True Then
                    ' Unlike modori 3, this case moves the anchor 20 px further to the bowed side
                    ' before drawing.
                    If syurui = 1 Then sx1 = sx1 + 20 Else sx1 = sx1 - 20
                    If (s1 >= "a" And s1 < "{") Then  ' a se karenn???
                        pg.DrawString(s1, fntcc, Brushes.Black, sx1 - sw1, sy1 - 18)
                        pg.DrawString(s, fnt1, Brushes.Black, sx1 - sw1 + s1.Length * 15 + 2, sy1 - 12)
                    Else
                        pg.DrawString(s1, fnt1, Brushes.Black, sx1 - sw1, sy1 - 12)
                        pg.DrawString(s, fnt1, Brushes.Black, sx1 - sw1 + s1.Length * 15, sy1 - 12)
                    End If

                End If
                '------
                GSenatai = CInt(shx1 / bai)
            ' Like modori 0, except that text starting with # is laid out as a fraction and the
            ' unit is drawn only when sen is True.
            Case 2

                s1 = sh    '数値
                If (sen = True) Then s = "cm"
                s2 = s1 & s '数値 + 単位

                sw1 = CInt(s2.Length / 2 * 15)
                If write = True Then

                    ' Fraction text has the form #numerator/denominator#. For #3/4#, once the
                    ' leading # is removed, bunsi becomes 3 and s2 becomes 4; the appended padding
                    ' keeps the later Remove calls in range.
                    If (Strings.Left(s1, 1) = "#") Then     'bunsu kinn
                        s1 = sh
                        sx2 = sx1 - sw1
                        sy2 = sy1 - 20 + 11
                        s1 = s1.Remove(0, 1) & " "
                        ' Without a / here, or a closing # later for s2, IndexOf gives -1 and
                        ' Strings.Left raises ArgumentException, so both marks must be present.
                        ichi = s1.IndexOf("/")
                        bunsi = Strings.Left(s1, ichi)
                        s1 = s1.Remove(0, ichi + 1) & "   　  "
                        ichi = s1.IndexOf("#")
                        s2 = Strings.Left(s1, ichi)
                        s1 = s1.Remove(0, ichi) & "    　 "

                        ' A zero numerator is drawn as a plain 0 with no bar. sx3 and sx4 start at
                        ' 0 on every call, since nothing sets them before this branch.
                        If bunsi = "0" Then
                            pg.DrawString("0", fnt1, Brushes.Black, sx2 + sx3, sy2)
                            sx3 = sx3 + 15
                            sx4 = sx4 + 1
                        Else
                            ' A denominator of 1 draws only the numerator, with no bar.
                            If s2 = "1" Then
                                pg.DrawString(bunsi, fnt1, Brushes.Black, sx2 + sx3, sy2)
                                sx3 = sx3 + bunsi.Length * 15
                                sx4 = sx4 + bunsi.ToString.Length
                            Else
                                If bunsi.ToString.Length < s2.ToString.Length Then

                                    ' When the numerator is shorter, it is centred over the
                                    ' denominator by 7 px per extra character; for example, 3 over
                                    ' 12 shifts it 7 px. The denominator goes 23 px lower.
                                    sasadeY = (s2.ToString.Length - bunsi.ToString.Length) * 7

                                    pg.DrawString(CStr(bunsi.ToString), fnt1, Brushes.Black, sx2 + sx3 + 5 + sasadeY, sy2 - 13)
                                    pg.DrawString(CStr(s2.ToString), fnt1, Brushes.Black, sx2 + sx3 + 5, 23 + sy2 - 12)

                                    ' Bar width is 13 px per denominator character plus 5, ending
                                    ' 7 px further along. sx5 is reused later to place the unit.
                                    sx5 = (s2.ToString.Length * 13) + 5
                                    pg.DrawLine(pen2b, sx2 + sx3 + 5, 25 + sy2 - 12, sx2 + sx3 + sx5 + 7, 25 + sy2 - 12)

                                    sx4 = sx4 + s2.ToString.Length + 1

                                Else

                                    ' When the numerator is as long or longer, the denominator is
                                    ' the part that gets shifted. The numerator is drawn character
                                    ' by character so that a √ gets its own bar.
                                    sasadeY = (bunsi.ToString.Length - s2.ToString.Length) * 7

                                    'rutole(2bun)
                                    pw1 = sx2 + sx3 + 5
                                    rootlin = 0
                                    '--2bunn
                                    sx7 = 0
                                    pw2 = 0
                                    sx9 = 0 '= sxz7kara sxi6ti
                                    ' Each √ moves later characters 17 px and marks where its bar
                                    ' starts in sx7. rootlin and sx9 then widen the fraction bar
                                    ' by 6 px and shift the denominator by 2 px.
                                    For i6 As Integer = 0 To bunsi.Length - 1
                                        If bunsi.Substring(i6, 1) = "√" Then
                                            pg.DrawString(CStr("√"), fnt1, Brushes.Black, (pw1), (sy2 - 12))
                                            sx7 = pw1 + 15 + 5  'atumi
                                            pw1 = pw1 + 15 + 2
                                            rootlin = 6
                                            sx9 = 2
                                        Else
                                            pg.DrawString(CStr(bunsi.Substring(i6, 1)), fnt1, Brushes.Black, (pw1), (sy2 - 13))
                                            pw1 = pw1 + 14
                                        End If
                                    Next
                                    If rootlin = 6 Then
                                        pw2 = pw1 + 5
                                        pg.DrawLine(pen2b, sx7, sy2 - 10, pw2, sy2 - 10)
                                    End If


                                    '--
                                    pg.DrawString(CStr(s2.ToString), fnt1, Brushes.Black, sx2 + sx3 + 5 + sasadeY + sx9, 23 + sy2 - 12)

                                    ' In this branch the fraction bar width comes from the
                                    ' numerator length, at 13 px per character plus 5.
                                    sx5 = (bunsi.ToString.Length * 13) + 5
                                    pg.DrawLine(pen2b, sx2 + sx3 + 5, 25 + sy2 - 12, sx2 + sx3 + sx5 + 7 + rootlin, 25 + sy2 - 12)

                                End If

                            End If
                        End If

                        ' The unit sits 5 px past the fraction bar. In the zero and denominator-1
                        ' branches sx5 and rootlin are still 0, so the unit is placed from sx3
                        ' alone.
                        If sen = True Then pg.DrawString(s, fnt1, Brushes.Black, sx2 + sx3 + sx5 + 7 + rootlin + 5, sy1 - 12)

                    Else

                        ' Non-fraction text follows modori 0, except that the fntcc branch moves
                        ' the anchor only 10 px outward.
                        If (sh >= "a" And s1 < "{") Then
                            If syurui = 1 Then sx1 = sx1 + 20 - 10 Else sx1 = sx1 - 20 + 10
                            pg.DrawString(s1, fntcc, Brushes.Black, sx1 - sw1, sy1 - 18)
                            pg.DrawString(s, fnt1, Brushes.Black, sx1 - sw1 + s1.Length * 15 + 2, sy1 - 12)
                        Else
                            s1 = sh
                            sx2 = sx1 - sw1
                            sx3 = 0
                            sx4 = 0
                            For h As Integer = 1 To s1.Length
                                If CStr(Strings.Left(s1, 1)) = "√" Then
                                    pg.DrawString(CStr("√"), fnt1, Brushes.Black, (sx2), (sy1 - 12))
                                    sx2 = sx2 + 14 + 5
                                    sx3 = sx2
                                Else
                                    pg.DrawString(CStr(Strings.Left(s1, 1)), fnt1, Brushes.Black, (sx2), (sy1 - 12))
                                    sx2 = sx2 + 14
                                End If

                                s1 = s1.Substring(1)
                            Next

                            sx4 = sx2 + 7
                            If sx3 <> 0 Then
                                pg.DrawLine(pen2b, sx3, sy1 - 12 + 2, sx4, sy1 - 12 + 1) ' pen atumi  x1,y1, x2,y2, outerkari? has to +2
                            End If

                            If sen = True Then pg.DrawString(s, fnt1, Brushes.Black, sx2 + 5, sy1 - 12)
                            '------
                        End If
                    End If

                End If
                GSenatai = CInt(shx1 / bai)
            ' Same as modori 1, but the anchor is not moved 20 px before drawing.
            Case 3
                s1 = Round(shx1 / bai).ToString '数値

                If (sen = True) Then s = "cm"
                s2 = s1 & s '数値 + 単位

                sw1 = CInt(s2.Length / 2 * 15)
                If write = True Then
                    If (s1 >= "a" And s1 < "{") Then  ' a se karenn???
                        pg.DrawString(s1, fntcc, Brushes.Black, sx1 - sw1, sy1 - 18)
                        pg.DrawString(s, fnt1, Brushes.Black, sx1 - sw1 + s1.Length * 15 + 2, sy1 - 12)
                    Else
                        pg.DrawString(s1, fnt1, Brushes.Black, sx1 - sw1, sy1 - 12)
                        pg.DrawString(s, fnt1, Brushes.Black, sx1 - sw1 + s1.Length * 15, sy1 - 12)
                    End If

                End If
                '------
                GSenatai = CInt(shx1 / bai)
        End Select

        ' The curve is drawn last, through A, the six control points and B in order, as a cardinal
        ' spline with tension 0.2. Because the label is drawn first, the dashes lie over any text
        ' they overlap.
        If write = True Then
            Dim shape1 As Point = New Point(ax, ay)
            Dim shape2 As Point = New Point(x1, y1)
            Dim shape3 As Point = New Point(x2, y2)
            Dim shape4 As Point = New Point(x3, y3)
            Dim shape5 As Point = New Point(x4, y4)
            Dim shape6 As Point = New Point(x5, y5)
            Dim shape7 As Point = New Point(x6, y6)
            Dim shape8 As Point = New Point(bx, by)
            Dim shaper() As Point = {shape1, shape2, shape3, shape4, shape5, shape6, shape7, shape8}
            pg.DrawCurve(npen, shaper, 0.2F)

        End If
    End Function
    '----------
End Class
