' Draws annotations for a figure on the form's shared Graphics objects g and g4: a dashed curve
' bowing away from a segment with a text or length label, plus short single or double strokes
' across segments and arcs. Senatailong builds its curve and label points by rotating offsets off
' the chord by angles derived from the chord length. Senlonghyouji and Senhyouji repeat only the
' label-point step, so callers can place text without drawing. Tenkaiten is the rotation helper
' the stroke routines call, and Kouten intersects two lines. Functions that return a point use a
' three-slot Integer array with index 0 left at 0 and x and y in indices 1 and 2.
Imports System.Drawing.Drawing2D

Partial Public Class Form11
    Inherits Form

    ''' <summary>
    ''' When write is True, draws a dashed curve bowing to one side of the chord from (ax,ay) to
    ''' (bx,by) and a label near its bulge. It returns CInt(rr / bai) for modori 0 and 1, the raw
    ''' pixel length rr for modori 2 and 3, and 0 for any other modori. syurui = 1 bows one way and
    ''' any other value mirrors it. sh is the label for modori 0 and 2, while 1 and 3 print the
    ''' rounded rr / bai, and sen appends "cm". With write False nothing is drawn but the same value
    ''' is returned.
    ''' </summary>
    Function Senatailong(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer,
                         sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer

        Dim xc, yc As Integer

        Dim asita As Single
        xc = CInt((ax + bx) / 2)
        yc = CInt((ay + by) / 2)

        ' Changes the shared npen, so later drawing with npen stays dashed; the pattern is set
        ' even when write is False.
        npen.DashPattern = {4, 4, 4, 4}
        ' Chord direction in degrees from A toward B over the full −180..180 range, so swapping A
        ' and B reverses the direction and mirrors the bow.
        asita = CSng(Math.Atan2(by - ay, bx - ax) * 180 / Math.PI)

        Dim cx, cy, xx, yy, xx1, xx2, xx3, yy1, yy2, yy3, xxh, yyh, rr, ireturn As Integer
        Dim xx4, yy4, cx2, cy2 As Integer

        rr = CInt(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))
        Dim rr1, rr2, rr3 As Integer
        ' Control points sit 1/7, 2/7 and 3/7 of the chord length out from each end; for rr = 300
        ' that is 43, 86 and 129, since CInt rounds 42.86, 85.71 and 128.57.
        rr1 = CInt(rr / 7)
        rr2 = CInt(rr * 2 / 7)
        rr3 = CInt(rr * 3 / 7)
        Dim C170, C110 As Single
        ' C170 is the angle whose tangent is 150 / rr and C110 the one for 170 / rr, so they
        ' shrink as the chord grows: about 26.6° and 29.5° for rr = 300, but 56.3° and 59.5° for
        ' rr = 100. The bow height rr3·sin(C170) therefore tends toward about 64 px instead of
        ' growing with the chord.
        C170 = CSng(Math.Abs(Math.Atan2(150, rr) * 180 / Math.PI))
        C110 = CSng(Math.Abs(Math.Atan2(170, rr) * 180 / Math.PI))

        ' A-side points are turned off the chord by 1.5, 1.2 and 1.0 × C170 at rising distances,
        ' and B-side points mirror them from the reversed direction 180 + asita, so the curve
        ' leaves each end steeply and flattens in the middle. With y pointing down, syurui = 1
        ' bows below a left-to-right chord. Example A=(0,0), B=(300,0): (xx1,yy1) = (33,28),
        ' (xx3,yy3) = (115,58), (cx,cy) = (185,58).
        If syurui = 1 Then
            xx1 = CInt(ax + rr1 * Math.Cos((asita + C170 * 1.5) / 180 * Math.PI))
            yy1 = CInt(ay + rr1 * Math.Sin((asita + C170 * 1.5) / 180 * Math.PI))
            xx2 = CInt(ax + rr2 * Math.Cos((asita + C170 * 1.2) / 180 * Math.PI))
            yy2 = CInt(ay + rr2 * Math.Sin((asita + C170 * 1.2) / 180 * Math.PI))
            xx3 = CInt(ax + rr3 * Math.Cos((asita + C170 * 1) / 180 * Math.PI))
            yy3 = CInt(ay + rr3 * Math.Sin((asita + C170 * 1) / 180 * Math.PI))

            cx = CInt(bx + rr3 * Math.Cos((180 + asita - C170 * 1) / 180 * Math.PI))
            cy = CInt(by + rr3 * Math.Sin((180 + asita - C170 * 1) / 180 * Math.PI))

            xxh = CInt(bx + rr2 * Math.Cos((180 + asita - C170 * 1.2) / 180 * Math.PI))
            yyh = CInt(by + rr2 * Math.Sin((180 + asita - C170 * 1.2) / 180 * Math.PI))
            xx = CInt(bx + rr1 * Math.Cos((180 + asita - C170 * 1.5) / 180 * Math.PI))
            yy = CInt(by + rr1 * Math.Sin((180 + asita - C170 * 1.5) / 180 * Math.PI))

            ' These two points use the larger C110 angle at 3/7 distance; they are not on the
            ' curve and only place the label just outside the bulge.
            xx4 = CInt(ax + rr3 * Math.Cos((asita + C110 * 1) / 180 * Math.PI))
            yy4 = CInt(ay + rr3 * Math.Sin((asita + C110 * 1) / 180 * Math.PI))
            cx2 = CInt(bx + rr3 * Math.Cos((180 + asita - C110 * 1) / 180 * Math.PI))
            cy2 = CInt(by + rr3 * Math.Sin((180 + asita - C110 * 1) / 180 * Math.PI))

        Else
            ' Same construction with every rotation sign reversed, mirroring all points across the
            ' chord.
            xx1 = CInt(ax + rr1 * Math.Cos((asita - C170 * 1.5) / 180 * Math.PI))
            yy1 = CInt(ay + rr1 * Math.Sin((asita - C170 * 1.5) / 180 * Math.PI))
            xx2 = CInt(ax + rr2 * Math.Cos((asita - C170 * 1.2) / 180 * Math.PI))
            yy2 = CInt(ay + rr2 * Math.Sin((asita - C170 * 1.2) / 180 * Math.PI))
            xx3 = CInt(ax + rr3 * Math.Cos((asita - C170 * 1) / 180 * Math.PI))
            yy3 = CInt(ay + rr3 * Math.Sin((asita - C170 * 1) / 180 * Math.PI))


            cx = CInt(bx + rr3 * Math.Cos((180 + asita + C170 * 1) / 180 * Math.PI))
            cy = CInt(by + rr3 * Math.Sin((180 + asita + C170 * 1) / 180 * Math.PI))

            xxh = CInt(bx + rr2 * Math.Cos((180 + asita + C170 * 1.2) / 180 * Math.PI))
            yyh = CInt(by + rr2 * Math.Sin((180 + asita + C170 * 1.2) / 180 * Math.PI))
            xx = CInt(bx + rr1 * Math.Cos((180 + asita + C170 * 1.5) / 180 * Math.PI))
            yy = CInt(by + rr1 * Math.Sin((180 + asita + C170 * 1.5) / 180 * Math.PI))

            xx4 = CInt(ax + rr3 * Math.Cos((asita - C110 * 1) / 180 * Math.PI))
            yy4 = CInt(ay + rr3 * Math.Sin((asita - C110 * 1) / 180 * Math.PI))

            cx2 = CInt(bx + rr3 * Math.Cos((180 + asita + C110 * 1) / 180 * Math.PI))
            cy2 = CInt(by + rr3 * Math.Sin((180 + asita + C110 * 1) / 180 * Math.PI))
        End If

        Dim xc1, yc1 As Integer
        ' Label anchor is the midpoint of the two C110 points; in the 300-px example it is
        ' (150,64), beyond the 58-px height of the curve points nearest the middle.
        xc1 = CInt((xx4 + cx2) / 2)
        yc1 = CInt((yy4 + cy2) / 2)

        ' Within about 31.6 px of the chord midpoint (squared distance under 1000), only the
        ' anchor's x offset from that midpoint is stretched by 1.8 and yc1 is kept. An 80-px chord
        ' puts the anchor about 31 px out, inside this threshold.
        If (xc1 - xc) ^ 2 + (yc1 - yc) ^ 2 < 1000 Then
            xc1 = CInt((xc1 - xc) * 1.8 + xc)

        End If

        ' Shifts the label 20 px left for syurui 1 and right otherwise; the lowercase branches of
        ' cases 0 and 2 and all of case 1 cancel this shift before drawing.
        If syurui = 1 Then
            xc1 = xc1 - 20
        Else
            xc1 = xc1 + 20
        End If

        Dim x, y, sugaku As String
        Dim idori As Integer
        ' x is the unit suffix, empty unless sen is True.
        x = ""

        Select Case modori
            Case 0
                y = sh
                If sen = True Then x = "cm"
                sugaku = y & x
                ' idori is half the estimated label width at 15 px per character, used to centre
                ' text on xc1: "12cm" gives 30, and a single character gives CInt(7.5) = 8 because
                ' CInt rounds halves to even.
                idori = CInt(sugaku.Length / 2 * 15)
                If write = True Then
                    ' Comparing with "a" and "{" (the character after "z" in ASCII) picks labels
                    ' starting with a lowercase letter. Those are drawn as one string in fntcc, 6
                    ' px higher, with the unit placed 15 px per character after it.
                    If sh >= "a" And y < "{" Then
                        If syurui = 1 Then
                            xc1 = xc1 + 20
                        Else
                            xc1 = xc1 - 20
                        End If
                        g.DrawString(y, fntcc, Brushes.Black, CSng(xc1 - idori), CSng(yc1 - 18))
                        g.DrawString(x, fnt1, Brushes.Black, CSng(xc1 - idori + y.Length * 15 + 2), CSng(yc1 - 12))
                    Else
                        ' Other labels are laid out one character at a time at 14 px each so a "√"
                        ' can take 19 px and mark where its overbar begins. y is consumed from the
                        ' front, and the loop count is fixed from y's starting length.
                        y = sh
                        Dim point, point1, ooo As Integer
                        point = xc1 - idori
                        point1 = 0
                        ooo = 0

                        For i = 1 To y.Length
                            If Strings.Left(y, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, CSng(point), CSng(yc1 - 12))
                                point = CInt(point + 14 + 5)
                                ' point1 keeps the x just after the latest radical, so with
                                ' several "√" the overbar covers only what follows the last one.
                                point1 = point
                            Else
                                g.DrawString(Strings.Left(y, 1), fnt1, Brushes.Black, CSng(point), CSng(yc1 - 12))
                                point = point + 14
                            End If
                            y = y.Substring(1)
                        Next i

                        ' Overbar runs from after the radical to 7 px past the last character, 1
                        ' px higher at its end; with no radical point1 stays 0 and no bar is
                        ' drawn.
                        ooo = CInt(point + 7)
                        If point1 <> 0 Then
                            g.DrawLine(pen2b, CInt(point1), yc1 - 12 + 2, CInt(ooo), yc1 - 12 + 1)
                        End If
                        g.DrawString(x, fnt1, Brushes.Black, CSng(point + 5), CSng(yc1 - 12))
                    End If
                End If
                ' bai scales pixels to the displayed unit and must be nonzero here, since CInt of
                ' an infinite quotient throws OverflowException.
                ireturn = CInt(rr / bai)
            Case 1
                ' Math.Round rounds halves to even, so 12.5 prints "12"; rr = 300 with bai = 20
                ' prints "15", plus "cm" when sen.
                y = Math.Round(rr / bai).ToString
                If sen = True Then x = "cm"
                sugaku = y & x
                idori = CInt(sugaku.Length / 2 * 15)
                If write = True Then
                    ' Case 1 always cancels the ±20 shift, centring the number on the anchor.
                    If syurui = 1 Then
                        xc1 = xc1 + 20
                    Else
                        xc1 = xc1 - 20
                    End If
                    If y >= "a" And y < "{" Then
                        g.DrawString(y, fntcc, Brushes.Black, CSng(xc1 - idori), CSng(yc1 - 18))
                        g.DrawString(x, fnt1, Brushes.Black, CSng(xc1 - idori + y.Length * 15 + 2), CSng(yc1 - 12))
                    Else

                        g.DrawString(y, fnt1, Brushes.Black, CSng(xc1 - idori), CSng(yc1 - 12))
                        g.DrawString(x, fnt1, Brushes.Black, CSng(xc1 - idori + y.Length * 15), CSng(yc1 - 12))
                    End If
                End If
                ireturn = CInt(rr / bai)
            Case 2
                ' A leading "#" in sh selects a stacked-fraction layout; anything else is drawn as
                ' in case 0.
                y = sh
                If sen = True Then x = "cm"
                sugaku = y & x
                idori = CInt(sugaku.Length / 2 * 15)

                If write = True Then

                    If Strings.Left(y, 1) = "#" Then

                        ' Fraction text must look like "#numerator/denominator#": the first "#" is
                        ' dropped, text before "/" becomes idata and text up to the next "#"
                        ' becomes idata1. A missing "/" or closing "#" leaves i1 at −1, and
                        ' Strings.Left with a negative length throws ArgumentException.
                        y = sh
                        Dim point, point1 As Integer
                        point = xc1 - idori
                        ' point1 = yc1 − 9 is the fraction's reference line: numerator drawn at
                        ' point1 − 13, denominator at point1 + 11, bar at point1 + 13.
                        point1 = yc1 - 20 + 11
                        y = y.Remove(0, 1) + " "
                        Dim i1 As Integer
                        i1 = y.IndexOf("/")
                        Dim idata, idata1 As String
                        idata = Strings.Left(y, i1)
                        y = y.Remove(0, i1 + 1) + "   　  "
                        i1 = y.IndexOf("#")
                        idata1 = Strings.Left(y, i1)
                        y = y.Remove(0, i1) + "    　 "
                        ' These locals start at 0; point2 is the advance before the fraction and
                        ' point5 the bar length, and both stay 0 in the whole-number branches.
                        Dim point2, point3, point4 As Integer
                        Dim point5 As Integer
                        Dim point6, point7, point8, point9, point10 As Integer

                        ' A zero numerator prints only "0" and a denominator of "1" prints the
                        ' numerator alone, so "#0/5#" shows 0 and "#3/1#" shows 3.
                        If idata = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, CSng(point + point2), CSng(point1))
                            point2 = CInt(point2 + 15)
                            point3 = CInt(point3 + 1)
                        Else
                            If idata1 = "1" Then
                                g.DrawString(CStr(idata), fnt1, Brushes.Black, CSng(point + point2), CSng(point1))
                                point2 = CInt(point2 + idata.Length * 15)
                                point3 = CInt(point3 + idata.ToString.Length)
                            Else
                                ' A shorter numerator is centred over the denominator by 7 px
                                ' (half a 14-px character) per character of difference. For
                                ' "#1/12#", point4 = 7, point5 = 2·13 + 5 = 31, and the bar spans
                                ' point+5 to point+38.
                                If idata.ToString.Length < idata1.ToString.Length Then
                                    point4 = CInt((idata1.ToString.Length - idata.ToString.Length) * 7)
                                    g.DrawString(CStr(idata.ToString), fnt1, Brushes.Black, CSng(point + point2 + 5 + point4), CSng(point1 - 13))
                                    g.DrawString(CStr(idata1.ToString), fnt1, Brushes.Black, CSng(point + point2 + 5), CSng(23 + point1 - 12))
                                    point5 = CInt(idata1.ToString.Length * 13 + 5)
                                    g.DrawLine(pen2b, CInt(point + point2 + 5), CInt(25 + point1 - 12), CInt(point + point2 + point5 + 7), CInt(25 + point1 - 12))
                                    point3 = CInt(point3 + idata1.ToString.Length + 1)
                                Else
                                    ' When the numerator is at least as long, the denominator is
                                    ' centred instead, and the numerator is drawn per character so
                                    ' a radical gets its own overbar.
                                    point4 = CInt((idata.ToString.Length - idata1.ToString.Length) * 7)
                                    point6 = CInt(point + point2 + 5)
                                    point7 = 0
                                    point8 = 0
                                    point9 = 0
                                    point10 = 0
                                    For i As Integer = 0 To idata.Length - 1

                                        ' A radical advances 17 px and starts its overbar 20 px
                                        ' past its own left edge. It sets point7 = 6 to lengthen
                                        ' the fraction bar and point10 = 2 to shift the
                                        ' denominator right.
                                        If idata.Substring(i, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, CSng(point6), CSng(point1 - 12))
                                            point8 = CInt(point6 + 15 + 5)
                                            point6 = CInt(point6 + 15 + 2)
                                            point7 = 6
                                            point10 = 2
                                        Else
                                            g.DrawString(idata.Substring(i, 1), fnt1, Brushes.Black, CSng(point6), CSng(point1 - 13))
                                            point6 = CInt(point6 + 14)
                                        End If
                                    Next
                                    ' Overbar over the radicand runs from point8 to 5 px past the
                                    ' last numerator character.
                                    If point7 = 6 Then
                                        point9 = CInt(point6 + 5)
                                        g.DrawLine(pen2b, point8, point1 - 10, point9, point1 - 10)
                                    End If
                                    g.DrawString(CStr(idata1.ToString), fnt1, Brushes.Black, CSng(point + point2 + 5 + point4 + point10), CSng(23 + point1 - 12))
                                    ' Bar length follows the numerator: 13 px per character plus
                                    ' 5, extended by point7 when a radical is present.
                                    point5 = CInt(idata.ToString.Length * 13 + 5)
                                    g.DrawLine(pen2b, CInt(point + point2 + 5), CInt(25 + point1 - 12), CInt(point + point2 + point5 + 7 + point7), CInt(25 + point1 - 12))
                                End If
                            End If
                        End If

                        ' The unit goes at point + point2 + point5 + point7 + 12; in the "0" and
                        ' denominator-"1" branches point5 and point7 are 0, so it sits 12 px past
                        ' the whole number.
                        If sen = True Then
                            g.DrawString(x, fnt1, Brushes.Black, CSng(point + point2 + point5 + 7 + point7 + 5), CSng(yc1 - 12))
                        End If
                    Else
                        ' Non-fraction text is laid out as in case 0, except the unit is drawn
                        ' only when sen is True.
                        If sh >= "a" And y < "{" Then

                            If syurui = 1 Then
                                xc1 = xc1 + 20
                            Else
                                xc1 = xc1 - 20
                            End If
                            g.DrawString(y, fntcc, Brushes.Black, CSng(xc1 - idori), CSng(yc1 - 18))
                            g.DrawString(x, fnt1, Brushes.Black, CSng(xc1 - idori + y.Length * 15 + 2), CSng(yc1 - 12))
                        Else
                            y = sh
                            Dim point, point1, ooo As Integer
                            point = xc1 - idori
                            point1 = 0
                            ooo = 0

                            For i = 1 To y.Length

                                If Strings.Left(y, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, CSng(point), CSng(yc1 - 12))
                                    point = CInt(point + 14 + 5)
                                    point1 = point
                                Else
                                    g.DrawString(Strings.Left(y, 1), fnt1, Brushes.Black, CSng(point), CSng(yc1 - 12))
                                    point = point + 14
                                End If
                                y = y.Substring(1)
                            Next i

                            ooo = CInt(point + 7)
                            If point1 <> 0 Then
                                g.DrawLine(pen2b, CInt(point1), yc1 - 12 + 2, CInt(ooo), yc1 - 12 + 1)
                            End If
                            If sen = True Then
                                g.DrawString(x, fnt1, Brushes.Black, CSng(point + 5), CSng(yc1 - 12))
                            End If
                        End If
                    End If
                End If
                ' Cases 2 and 3 return the unscaled pixel length, so bai does not affect the
                ' result.
                ireturn = CInt(rr)
            ' Like case 1 except the ±20 shift applied above is kept, so the number sits 20 px off
            ' the anchor.
            Case 3
                y = Math.Round(rr / bai).ToString
                If sen = True Then x = "cm"
                sugaku = y & x
                idori = CInt(sugaku.Length / 2 * 15)
                If write = True Then
                    If y >= "a" And y < "{" Then
                        g.DrawString(y, fntcc, Brushes.Black, CSng(xc1 - idori), CSng(yc1 - 18))
                        g.DrawString(x, fnt1, Brushes.Black, CSng(xc1 - idori + y.Length * 15 + 2), CSng(yc1 - 12))
                    Else
                        g.DrawString(y, fnt1, Brushes.Black, CSng(xc1 - idori), CSng(yc1 - 12))
                        g.DrawString(x, fnt1, Brushes.Black, CSng(xc1 - idori + y.Length * 15), CSng(yc1 - 12))
                    End If
                End If
                ireturn = CInt(rr)
        End Select

        ' Points run A, three A-side points, three B-side points, B, so the cardinal spline
        ' follows the bow. Tension 0.2 keeps each span close to a straight segment, and the dash
        ' pattern set above makes the curve dashed.
        If write = True Then
            Dim m1 As New Point(ax, ay)
            Dim m2 As New Point(xx1, yy1)
            Dim m3 As New Point(xx2, yy2)
            Dim m4 As New Point(xx3, yy3)
            Dim m5 As New Point(cx, cy)
            Dim m6 As New Point(xxh, yyh)
            Dim m7 As New Point(xx, yy)
            Dim m8 As New Point(bx, by)
            Dim MyPoints() As Point = New Point() {m1, m2, m3, m4, m5, m6, m7, m8}
            g.DrawCurve(npen, MyPoints, 0.2)
        End If

        Return ireturn
    End Function

    ''' <summary>
    ''' Returns, without drawing, the label anchor Senatailong computes before its distance and ±20
    ''' adjustments: the midpoint of the two 3/7-distance points turned by atan(170 / rr). For
    ''' A=(0,0), B=(300,0), syurui=1 it gives (150,64).
    ''' </summary>
    Function Senlonghyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        Dim ireturn(2) As Integer

        Dim xc, yc As Integer
        Dim asita As Single
        xc = CInt((ax + bx) / 2)
        yc = CInt((ay + by) / 2)

        asita = CSng(Math.Atan2(by - ay, bx - ax) * 180 / Math.PI)

        Dim cx, cy, xx, yy, rr As Integer

        rr = CInt(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))

        Dim rr1, rr2, rr3 As Integer
        rr1 = CInt(rr / 7)
        rr2 = CInt(rr * 2 / 7)
        rr3 = CInt(rr * 3 / 7)
        Dim C170, C110 As Single

        C170 = CSng(Math.Abs(Math.Atan2(150, rr) * 180 / Math.PI))
        C110 = CSng(Math.Abs(Math.Atan2(170, rr) * 180 / Math.PI))

        ' syurui picks the side exactly as in Senatailong, so both agree on where the label sits.
        If syurui = 1 Then

            cx = CInt(ax + rr3 * Math.Cos((asita + C110 * 1) / 180 * Math.PI))
            cy = CInt(ay + rr3 * Math.Sin((asita + C110 * 1) / 180 * Math.PI))

            xx = CInt(bx + rr3 * Math.Cos((180 + asita - C110 * 1) / 180 * Math.PI))
            yy = CInt(by + rr3 * Math.Sin((180 + asita - C110 * 1) / 180 * Math.PI))
        Else
            cx = CInt(ax + rr3 * Math.Cos((asita - C110 * 1) / 180 * Math.PI))
            cy = CInt(ay + rr3 * Math.Sin((asita - C110 * 1) / 180 * Math.PI))

            xx = CInt(bx + rr3 * Math.Cos((180 + asita + C110 * 1) / 180 * Math.PI))
            yy = CInt(by + rr3 * Math.Sin((180 + asita + C110 * 1) / 180 * Math.PI))
        End If
        Dim x2, y2 As Integer
        x2 = CInt((cx + xx) / 2)
        y2 = CInt((cy + yy) / 2)

        ireturn(1) = x2
        ireturn(2) = y2

        Return ireturn
    End Function

    ''' <summary>
    ''' Same anchor construction as Senlonghyouji but with the angle from atan(110 / rr), giving a
    ''' point nearer the chord: the 300-px example yields (150,44) instead of (150,64).
    ''' </summary>
    Function Senhyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        Dim ireturn(2) As Integer

        Dim xc, yc As Integer
        Dim asita As Single
        xc = CInt((ax + bx) / 2)
        yc = CInt((ay + by) / 2)

        asita = CSng(Math.Atan2(by - ay, bx - ax) * 180 / Math.PI)

        Dim cx, cy, xx, yy, rr As Integer

        rr = CInt(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))

        Dim rr1, rr2, rr3 As Integer
        rr1 = CInt(rr / 7)
        rr2 = CInt(rr * 2 / 7)
        rr3 = CInt(rr * 3 / 7)
        Dim C170, C110 As Single

        C170 = CSng(Math.Abs(Math.Atan2(80, rr) * 180 / Math.PI))
        C110 = CSng(Math.Abs(Math.Atan2(110, rr) * 180 / Math.PI))

        If syurui = 1 Then

            cx = CInt(ax + rr3 * Math.Cos((asita + C110 * 1) / 180 * Math.PI))
            cy = CInt(ay + rr3 * Math.Sin((asita + C110 * 1) / 180 * Math.PI))

            xx = CInt(bx + rr3 * Math.Cos((180 + asita - C110 * 1) / 180 * Math.PI))
            yy = CInt(by + rr3 * Math.Sin((180 + asita - C110 * 1) / 180 * Math.PI))
        Else
            cx = CInt(ax + rr3 * Math.Cos((asita - C110 * 1) / 180 * Math.PI))
            cy = CInt(ay + rr3 * Math.Sin((asita - C110 * 1) / 180 * Math.PI))

            xx = CInt(bx + rr3 * Math.Cos((180 + asita + C110 * 1) / 180 * Math.PI))
            yy = CInt(by + rr3 * Math.Sin((180 + asita + C110 * 1) / 180 * Math.PI))
        End If

        Dim x2, y2 As Integer
        x2 = CInt((cx + xx) / 2)
        y2 = CInt((cy + yy) / 2)

        ireturn(1) = x2
        ireturn(2) = y2

        Return ireturn
    End Function

    ''' <summary>
    ''' Rotates (xx,yy) about (cx,cy) by an degrees with the standard rotation matrix; since screen
    ''' y points down, a positive angle turns clockwise on screen. Centre (0,0), point (10,0), an =
    ''' 90 gives (0,10). Results are rounded with CInt, so chained rotations accumulate rounding.
    ''' </summary>
    Function Tenkaiten(cx As Integer, cy As Integer, xx As Integer, yy As Integer, an As Single) As Integer()
        '回転
        Dim ireturn(2) As Integer
        Dim xx1, yy1 As Integer
        Dim ran As Single
        Rem           ラジアン
        ran = CSng(an / 180 * Math.PI)
        Rem  回転中心X座標とYがcx，cy  回転の座標がxx，yy 角度θがan　回転後の座標がx1,y1
        Dim xxx, yyy As Integer
        ' Translating to the centre first makes the rotation act about (cx,cy) rather than the
        ' origin.
        xxx = xx - cx : yyy = yy - cy
        xx1 = CInt(cx + xxx * Math.Cos(ran) - yyy * Math.Sin(ran))
        yy1 = CInt(cy + xxx * Math.Sin(ran) + yyy * Math.Cos(ran))

        ireturn(1) = xx1
        ireturn(2) = yy1
        Return ireturn

    End Function

    ''' <summary>
    ''' Returns the rounded intersection of the infinite line through (x1,y1),(x2,y2) with the one
    ''' through (x3,y3),(x4,y4), in indices 1 and 2.
    ''' </summary>
    Function Kouten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, x4 As Integer, y4 As Integer) As Integer()
        Dim ireturn(2) As Integer
        Dim bunbo, bunsi, xx, yy As Integer
        ' bKensyou is fixed at False, so the formulas in the Else branch are the ones that run.
        Dim bKensyou As Boolean = False
        If bKensyou = True Then
            '交点Qを求める A=(x1,y1)  B=(x2,y2)  C=(x3,y3)  D=(x4,y4)  とすればと
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunsi = (x2 - x1) * (x4 - x3) * (y3 - y1) _
                        + (y2 - y1) * (x4 - x3) * x1 - (y4 - y3) * (x2 - x1) * x3

            xx = CInt(bunsi / bunbo)

            If x1 <> x2 Then
                yy = CInt((y2 - y1) * (xx - x1) / (x2 - x1) + y1)
            Else
                yy = CInt((y4 - y3) * (xx - x3) / (x4 - x3) + y3)
            End If
        Else

            Dim A, B As Integer

            ' A is the cross product of the two direction vectors and is zero for parallel or
            ' coincident lines. The quotient is then infinite or NaN and CInt throws
            ' OverflowException, so lines must not be parallel. Example: (0,0)-(10,10) with
            ' (0,10)-(10,0) gives A = 200, B = 1000, x = 5.
            A = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            B = (y3 - y2) * (x2 - x1) * (x4 - x3) _
                      + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)

            xx = CInt(B / A)

            ' y is solved the same way with x and y roles swapped; the example gives B = −200, A =
            ' −1000, y = 5.
            B = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            A = (x3 - x2) * (y2 - y1) * (y4 - y3) _
                     + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)

            yy = CInt(A / B)
        End If
        ireturn(1) = xx
        ireturn(2) = yy
        Return ireturn
    End Function

    ''' <summary>
    ''' Draws two parallel 16-px strokes on g through the segment's midpoint, perpendicular to the
    ''' segment and 6 px apart along it.
    ''' </summary>
    Sub SenEkigo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim cx(4), cy(4), xx(4), yy(4), xxx, yyy As Integer
        Dim ireturn(2) As Integer
        xxx = CInt((x1 + x2) / 2)
        yyy = CInt((y1 + y2) / 2)
        Dim asita As Single
        asita = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI)
        ' Corners of a 16 × 6 box centred on the midpoint; pairs 1–2 and 3–4 are its long sides
        ' before rotation.
        cx(1) = -8 + xxx : cx(2) = 8 + xxx : cx(3) = -8 + xxx : cx(4) = 8 + xxx
        cy(1) = -3 + yyy : cy(2) = -3 + yyy : cy(3) = 3 + yyy : cy(4) = 3 + yyy
        For i = 1 To 4
            ' Turning by the segment angle plus 90° sets the strokes across the segment; asita
            ' points from the second point to the first, but a 180° difference yields the same
            ' strokes.
            ireturn = Tenkaiten(xxx, yyy, cx(i), cy(i), asita + 90)
            xx(i) = ireturn(1) : yy(i) = ireturn(2)
        Next

        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(4), yy(4))

    End Sub

    ''' <summary>
    ''' Draws two 16-px strokes on g4 straddling the circle of radius rr about (cx,cy) at the mid
    ''' angle (an1 + an2) / 2, 6 px apart. Angles are averaged directly, so an1 = 350 and an2 = 10
    ''' place the mark at 180°, not 0°.
    ''' </summary>
    Sub GKoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim x(4), y(4), xx(4), yy(4) As Integer
        Dim ireturn(2) As Integer
        ' Strokes start on the +x axis from rr − 8 to rr + 8, 3 px above and below it, and are
        ' rotated about the centre as a whole so they stay radial.
        x(1) = cx + rr - 8 : x(2) = cx + rr + 8 : x(3) = cx + rr - 8 : x(4) = cx + rr + 8
        y(1) = cy - 3 : y(2) = cy - 3 : y(3) = cy + 3 : y(4) = cy + 3

        For i = 1 To 4
            ireturn = Tenkaiten(cx, cy, x(i), y(i), (an1 + an2) / 2)
            xx(i) = ireturn(1) : yy(i) = ireturn(2)
        Next
        g4.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g4.DrawLine(pen2b, xx(3), yy(3), xx(4), yy(4))
    End Sub

    ''' <summary>
    ''' Same construction as GKoEkigo but drawn on g instead of g4.
    ''' </summary>
    Sub KoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim x(4), y(4), xx(4), yy(4) As Integer
        Dim ireturn(2) As Integer
        x(1) = cx + rr - 8 : x(2) = cx + rr + 8 : x(3) = cx + rr - 8 : x(4) = cx + rr + 8
        y(1) = cy - 3 : y(2) = cy - 3 : y(3) = cy + 3 : y(4) = cy + 3

        For i = 1 To 4
            ireturn = Tenkaiten(cx, cy, x(i), y(i), (an1 + an2) / 2)
            xx(i) = ireturn(1) : yy(i) = ireturn(2)
        Next
        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(4), yy(4))
    End Sub

    ''' <summary>
    ''' Single-stroke form: one 16-px radial stroke straddling the circle at the mid angle, drawn on
    ''' g.
    ''' </summary>
    Sub KoEkigo1(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim x(2), y(2), xx(2), yy(2) As Integer
        Dim ireturn(2) As Integer
        x(1) = cx + rr - 8 : x(2) = cx + rr + 8
        ' No ±3 offset here, so the stroke lies on the radius itself.
        y(1) = cy : y(2) = cy

        For i = 1 To 2
            ireturn = Tenkaiten(cx, cy, x(i), y(i), (an1 + an2) / 2)
            xx(i) = ireturn(1) : yy(i) = ireturn(2)
        Next

        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))

    End Sub

End Class
