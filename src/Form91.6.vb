' Computes a curved dashed dimension mark between two points and, when asked, draws it and its
' label onto the form's graphics surface. The function builds eight control points for a symmetric
' bowed curve from the segment's angle and length and picks a label anchor just outside the bow.
' The modori selector decides what text is shown: a given label, the measured length divided by a
' scale, or a label that may hold a stacked fraction or a radical. The return value is the segment
' length divided by the scale, rounded, for modori 0 to 3, and 0 for any other value.
Imports System.Math
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ax/ay and bx/by are the ends, bai is the scale divisor, syurui picks the side the curve bows
    ''' to, sen appends "cm", and write=False computes the return value without drawing anything.
    ''' </summary>
    Public Function GSenatai(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer
        Dim bx1, by1, bx2, by2, bx3, by3, bx4, by4, bx5, by5, bx6, by6, kyokx, kyoky, havex, geta As Integer
        Dim taks, kens, kens2 As Single
        Dim soutai, sh1, syakuden, bunsi, bunbo As String
        Dim moji1, moji2, moji3, yx, sa, sb, ssx, syapenx, syape1, syape2 As Integer
        Dim num1, shix, syape3, shix0 As Integer
        Dim shi0, shi1, shi2, shi3 As Integer
        Dim mkaix1, mkaix2, mkaiy1 As Integer
        Dim assa As Integer
        ' The midpoint comes from "/" as a Double, rounded to the nearest integer (ties to even)
        ' when stored, so the midpoint of 0 and 5 is 2.
        kyokx = CType(ax + bx, Integer) / 2
        kyoky = CType(ay + by, Integer) / 2
        ' Every curve drawn with npen after this call is dashed.
        npen.DashPattern() = New Single() {4, 4, 4, 4}

        ' taks is the direction from A to B in degrees, and shix is their distance rounded to an
        ' integer.
        taks = Atan2(by - ay, bx - ax) * 180 / PI
        shix = Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        ' Control points sit at 1/7, 2/7 and 3/7 of the length from each end. For a length of 140
        ' these are 20, 40 and 60.
        shi0 = CType(shix / 7, Integer)
        shi1 = CType(shix * 2 / 7, Integer)
        shi2 = CType(shix * 3 / 7, Integer)

        ' The bend angle shrinks as the segment grows, so the bulge stays roughly the same height.
        ' A length of 80 gives 45°, and 140 gives about 29.7°. kens2 uses 110, so it is always the
        ' larger angle and lies further out.
        kens = Abs(Atan2(80, shix) * 180 / PI)
        kens2 = Abs(Atan2(110, shix) * 180 / PI)
        ' With A=(0,0), B=(140,0) and syurui=1, the first point is at angle 44.6° and radius 20,
        ' which gives (14,14), and the third is (52,30). Any other syurui mirrors every angle, so
        ' the curve bows to the other side.
        If syurui = 1 Then
            bx1 = ax + shi0 * Cos((taks + kens * 1.5) / 180 * PI)
            by1 = ay + shi0 * Sin((taks + kens * 1.5) / 180 * PI)
            bx2 = ax + shi1 * Cos((taks + kens * 1.2) / 180 * PI)
            by2 = ay + shi1 * Sin((taks + kens * 1.2) / 180 * PI)
            bx3 = ax + shi2 * Cos((taks + kens) / 180 * PI)
            by3 = ay + shi2 * Sin((taks + kens) / 180 * PI)

            ' These points mirror the ones near A, measured back from B with the direction
            ' reversed by 180°, which keeps the curve symmetric.
            bx4 = bx + shi2 * Cos(((180 + taks) - kens) / 180 * PI)
            by4 = by + shi2 * Sin(((180 + taks) - kens) / 180 * PI)
            bx5 = bx + shi1 * Cos(((180 + taks) - kens * 1.2) / 180 * PI)
            by5 = by + shi1 * Sin(((180 + taks) - kens * 1.2) / 180 * PI)
            bx6 = bx + shi0 * Cos(((180 + taks) - kens * 1.5) / 180 * PI)
            by6 = by + shi0 * Sin(((180 + taks) - kens * 1.5) / 180 * PI)

            ' These two points sit outside the curve at the 3/7 radius with the wider kens2 angle.
            ' In the example they are (47,37) and (93,37).
            syape1 = ax + shi2 * Cos((taks + kens2) / 180 * PI)
            syape2 = ay + shi2 * Sin((taks + kens2) / 180 * PI)
            syape3 = bx + shi2 * Cos((180 + taks - kens2) / 180 * PI)
            syapenx = by + shi2 * Sin((180 + taks - kens2) / 180 * PI)
        Else
            bx1 = ax + shi0 * Cos((taks - kens * 1.5) / 180 * PI)
            by1 = ay + shi0 * Sin((taks - kens * 1.5) / 180 * PI)
            bx2 = ax + shi1 * Cos((taks - kens * 1.2) / 180 * PI)
            by2 = ay + shi1 * Sin((taks - kens * 1.2) / 180 * PI)
            bx3 = ax + shi2 * Cos((taks - kens) / 180 * PI)
            by3 = ay + shi2 * Sin((taks - kens) / 180 * PI)

            bx4 = bx + shi2 * Cos(((180 + taks) + kens) / 180 * PI)
            by4 = by + shi2 * Sin(((180 + taks) + kens) / 180 * PI)
            bx5 = bx + shi1 * Cos(((180 + taks) + kens * 1.2) / 180 * PI)
            by5 = by + shi1 * Sin(((180 + taks) + kens * 1.2) / 180 * PI)
            bx6 = bx + shi0 * Cos(((180 + taks) + kens * 1.5) / 180 * PI)
            by6 = by + shi0 * Sin(((180 + taks) + kens * 1.5) / 180 * PI)

            syape1 = ax + shi2 * Cos((taks - kens2) / 180 * PI)
            syape2 = ay + shi2 * Sin((taks - kens2) / 180 * PI)
            syape3 = bx + shi2 * Cos((180 + taks + kens2) / 180 * PI)
            syapenx = by + shi2 * Sin((180 + taks + kens2) / 180 * PI)
        End If
        ' The label anchor is the midpoint of the two outer points, here (70,37).
        havex = CType(syape1 + syape3, Integer) / 2

        geta = CType(syape2 + syapenx, Integer) / 2
        ' If the anchor lies within about 31.6 px of the midpoint (squared distance below 1000),
        ' only its x offset is stretched by 1.8. For example, an offset of 20 becomes 36.
        If (((havex - kyokx) ^ 2 + (geta - kyoky) ^ 2) < 1000) Then
            havex = (havex - kyokx) * 1.8 + kyokx
        End If
        ' The anchor moves 10 px toward one side depending on syurui, so (70,37) becomes (60,37)
        ' for syurui=1.
        If syurui = 1 Then
            havex = havex - 10
        Else
            havex = havex + 10
        End If
        syakuden = ""
        ' Cases 0 and 2 show the caller's text sh, and cases 1 and 3 show the measured length.
        ' Each case stores the rounded shix/bai in assa for the return.
        Select Case modori
            Case 0
                sh1 = sh
                If sen Then
                    syakuden = "cm"
                End If
                soutai = sh1 + syakuden
                ' moji1 is half the text width at 15 px per character and is used to centre the
                ' label. For "5cm" it is 3/2*15 = 22.5, stored as 22.
                moji1 = CType(soutai.Length / 2 * 15, Integer)
                If write Then
                    ' A string that compares from "a" up to before "{" is drawn in fntcc 6 px
                    ' higher, with the unit placed right after it at 15 px per character.
                    If sh >= "a" And sh1 < "{" Then
                        If syurui = 1 Then
                            havex = havex + 20
                        Else
                            havex = havex - 20
                        End If
                        pg.DrawString(sh1, fntcc, Brushes.Black, havex - moji1, geta - 18)
                        pg.DrawString(syakuden, fnt1, Brushes.Black, havex - moji1 + sh1.Length * 15 + 2, geta - 12)

                    Else
                        sh1 = sh
                        sa = havex - moji1
                        ssx = 0
                        sb = 0
                        ' The loop draws one character at a time, 14 px apart. A "√" takes 19 px,
                        ' and ssx records where the text under the radical begins.
                        For num1 = 1 To sh1.Length
                            If Microsoft.VisualBasic.Left(sh1, 1) = "√" Then
                                pg.DrawString("√", fnt1, Brushes.Black, sa, geta - 12)
                                sa = sa + 14 + 5
                                ssx = sa
                            Else
                                pg.DrawString(Microsoft.VisualBasic.Left(sh1, 1), fnt1, Brushes.Black, sa, geta - 12)
                                sa = sa + 14
                            End If
                            sh1 = sh1.Substring(1)
                        Next
                        ' The overline runs from just after the last "√" to 7 px past the final
                        ' character. It is drawn only if a "√" appeared.
                        sb = sa + 7
                        If ssx <> 0 Then
                            pg.DrawLine(pen2b, ssx, geta - 12 + 2, sb, geta - 12 + 1)
                        End If
                        pg.DrawString(syakuden, fnt1, Brushes.Black, sa + 5, geta - 12)
                    End If
                End If
                ' With a length of 140 and bai=20, this returns 7.
                assa = CType(shix / bai, Integer)
            Case 1
                ' The label is the measured length in scale units, for example "7" for a length of
                ' 140 and bai=20.
                sh1 = Round(shix / bai).ToString
                If sen Then
                    syakuden = "cm"
                End If
                soutai = sh1 + syakuden
                moji1 = CType(soutai.Length / 2 * 15, Integer)

                If write Then
                    ' In this case the anchor moves a further 20 px outward on the syurui side
                    ' before drawing.
                    If syurui = 1 Then
                        havex = havex + 20
                    Else
                        havex = havex - 20
                    End If
                    If sh1 >= "a" And sh1 < "{" Then
                        pg.DrawString(sh1, fntcc, Brushes.Black, havex - moji1, geta - 18)
                        pg.DrawString(syakuden, fnt1, Brushes.Black, havex - moji1 + sh1.Length * 15 + 2, geta - 12)
                    Else
                        pg.DrawString(sh1, fnt1, Brushes.Black, havex - moji1, geta - 12)
                        pg.DrawString(syakuden, fnt1, Brushes.Black, havex - moji1 + sh1.Length * 15, geta - 12)
                    End If
                End If

                assa = CType(shix / bai, Integer)
            Case 2
                sh1 = sh

                If sen Then
                    syakuden = "cm"
                End If
                soutai = sh1 + syakuden

                moji1 = CType(soutai.Length / 2 * 15, Integer)
                If write Then

                    ' A label that starts with "#" is read as a fraction written
                    ' "#numerator/denominator#".
                    If Microsoft.VisualBasic.Left(sh1, 1) = "#" Then
                        sh1 = sh
                        yx = havex - moji1
                        syape3 = geta - 20 + 11
                        shix0 = 0
                        shi3 = 0

                        ' Tracing "#3/4#": removing "#" gives "3/4# ". "/" is at 1, so bunsi="3".
                        ' The rest is "4# " plus padding, "#" is at 1, so bunbo="4". Without a "/"
                        ' or a closing "#", IndexOf returns -1 and Left throws.
                        sh1 = sh1.Remove(0, 1) + " "
                        num1 = sh1.IndexOf("/")
                        bunsi = Microsoft.VisualBasic.Left(sh1, num1)
                        sh1 = sh1.Remove(0, num1 + 1) + "   　  "
                        num1 = sh1.IndexOf("#")
                        bunbo = Microsoft.VisualBasic.Left(sh1, num1)
                        sh1 = sh1.Remove(0, num1) + "    　 "
                        ' A numerator of "0" draws just "0", and a denominator of "1" draws only
                        ' the numerator, with no fraction bar.
                        If bunsi = "0" Then

                            pg.DrawString("0", fnt1, Brushes.Black, yx + shix0, syape3)
                            shix0 = shix0 + 15
                            shi3 = shi3 + 1

                        ElseIf bunbo = "1" Then
                            pg.DrawString(bunsi, fnt1, Brushes.Black, yx + shix0, syape3)
                            shix0 = shix0 + bunsi.Length * 15
                            shi3 = shi3 + bunsi.ToString.Length
                        Else
                            ' A shorter numerator is shifted right by 7 px per missing character
                            ' to centre it over the denominator. The denominator sits 23 px lower,
                            ' and the bar is 13 px per denominator character plus margins.
                            If bunsi.ToString.Length < bunbo.ToString.Length Then
                                moji2 = (bunbo.ToString.Length - bunsi.ToString.Length) * 7
                                pg.DrawString(bunsi.ToString, fnt1, Brushes.Black, yx + shix0 + 5 + moji2, syape3 - 13)
                                pg.DrawString(bunbo.ToString, fnt1, Brushes.Black, yx + shix0 + 5, 23 + syape3 - 12)
                                moji3 = bunbo.ToString.Length * 13 + 5
                                pg.DrawLine(pen2b, yx + shix0 + 5, 25 + syape3 - 12, yx + shix0 + moji3 + 7, 25 + syape3 - 12)
                                shi3 = shi3 + bunbo.ToString.Length + 1
                            Else
                                ' When the numerator is at least as long as the denominator, the
                                ' denominator is shifted instead. The numerator is drawn character
                                ' by character so that a "√" can widen the spacing.
                                moji2 = (bunsi.ToString.Length - bunbo.ToString.Length) * 7
                                sa = yx + shix0 + 5
                                assa = 0
                                mkaix1 = 0
                                mkaiy1 = 0
                                mkaix2 = 0

                                For num1 = 0 To bunsi.Length - 1
                                    If bunsi.Substring(num1, 1) = "√" Then
                                        pg.DrawString("√", fnt1, Brushes.Black, sa, syape3 - 12)
                                        mkaix1 = sa + 15 + 5
                                        sa = sa + 15 + 2
                                        assa = 6
                                        mkaix2 = 2

                                    Else
                                        pg.DrawString(bunsi.Substring(num1, 1), fnt1, Brushes.Black, sa, syape3 - 13)
                                        sa = sa + 14
                                    End If
                                Next

                                ' assa is set to 6 only after a "√", and it then triggers an
                                ' overline over the rest of the numerator. It also widens the bar
                                ' and the unit's position by 6 px.
                                If assa = 6 Then
                                    mkaiy1 = sa + 5
                                    pg.DrawLine(pen2b, mkaix1, syape3 - 10, mkaiy1, syape3 - 10)
                                End If
                                pg.DrawString(bunbo.ToString, fnt1, Brushes.Black, yx + shix0 + 5 + moji2 + mkaix2, 23 + syape3 - 12)

                                moji3 = bunsi.ToString.Length * 13 + 5
                                ' The bar length follows the numerator length, 13 px per character
                                ' plus 5, so "12" gives 31 px before the margins.
                                pg.DrawLine(pen2b, yx + shix0 + 5, 25 + syape3 - 12, yx + shix0 + moji3 + 7 + assa, 25 + syape3 - 12)

                            End If
                        End If
                        ' The unit is placed after the fraction using the bar width moji3 and the
                        ' extra width assa. Both keep their earlier values when a branch above did
                        ' not set them.
                        If sen Then
                            pg.DrawString(syakuden, fnt1, Brushes.Black, yx + shix0 + moji3 + 7 + assa + 5, geta - 12)
                        End If

                    Else

                        ' Lowercase labels here move only a net 10 px outward, half of case 0's
                        ' shift.
                        If sh >= "a" And sh1 < "{" Then
                            If syurui = 1 Then
                                havex = havex + 20 - 10
                            Else
                                havex = havex - 20 + 10
                            End If
                            pg.DrawString(sh1, fntcc, Brushes.Black, havex - moji1, geta - 18)
                            pg.DrawString(syakuden, fnt1, Brushes.Black, havex - moji1 + sh1.Length * 15 + 2, geta - 12)
                        Else

                            sh1 = sh
                            sa = havex - moji1
                            ssx = 0
                            sb = 0
                            For num1 = 1 To sh1.Length
                                If Microsoft.VisualBasic.Left(sh1, 1) = "√" Then
                                    pg.DrawString("√", fnt1, Brushes.Black, sa, geta - 12)
                                    sa = sa + 14 + 5
                                    ssx = sa
                                Else
                                    pg.DrawString(Microsoft.VisualBasic.Left(sh1, 1), fnt1, Brushes.Black, sa, geta - 12)
                                    sa = sa + 14
                                End If
                                sh1 = sh1.Substring(1)
                            Next
                            sb = sa + 7
                            If ssx <> 0 Then
                                pg.DrawLine(pen2b, ssx, geta - 12 + 2, sb, geta - 12 + 1)
                            End If

                            If sen Then
                                pg.DrawString(syakuden, fnt1, Brushes.Black, sa + 5, geta - 12)
                            End If
                        End If
                    End If

                End If
                assa = CType(shix / bai, Integer)
            Case 3
                ' This works like case 1, but the anchor is not shifted outward before drawing.
                sh1 = Round(shix / bai).ToString
                If sen Then
                    syakuden = "cm"
                End If
                soutai = sh1 + syakuden
                moji1 = CType(soutai.Length / 2 * 15, Integer)
                If write Then
                    If sh1 >= "a" And sh1 < "{" Then
                        pg.DrawString(sh1, fntcc, Brushes.Black, havex - moji1, geta - 18)
                        pg.DrawString(syakuden, fnt1, Brushes.Black, havex - moji1 + sh1.Length * 15 + 2, geta - 12)
                    Else
                        pg.DrawString(sh1, fnt1, Brushes.Black, havex - moji1, geta - 12)
                        pg.DrawString(syakuden, fnt1, Brushes.Black, havex - moji1 + sh1.Length * 15, geta - 12)
                    End If
                End If

                assa = CType(shix / bai, Integer)
        End Select


        ' The curve passes through A, the six bend points and B, with a low tension of 0.2 for a
        ' tight fit.
        If write Then
            Dim p() As Point = {New Point(ax, ay), New Point(bx1, by1), New Point(bx2, by2), New Point(bx3, by3), New Point(bx4, by4), New Point(bx5, by5), New Point(bx6, by6), New Point(bx, by)}
            '曲線を描画する (緩まない)
            pg.DrawCurve(npen, p, 0.2F)
        End If
        ' For a modori outside 0 to 3, no case sets assa, so the function returns 0.
        Return assa
    End Function

End Class
