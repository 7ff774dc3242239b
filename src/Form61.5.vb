' Draws measurement annotations onto the form-level Graphics object g, using the form-level pens
' pen1b, pen2b and npen and the fonts fnt1 and fntcc. twoone projects a point onto a line, draws
' the perpendicular and can add a right-angle mark at its foot. senho3 and Senatai draw a curved
' arc between two points and label it at its peak. Both arc routines build the same eight-point
' spline with control points at 1/7, 2/7 and 3/7 of the span from each end. Senatai also returns a
' length and, when write is False, can measure without drawing.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the foot of the perpendicular from C onto line AB in ans(1) and ans(2), and ans(0)
    ''' stays 0. A and B must differ because a, the squared length of AB, is the divisor. kaku
    ''' chooses what is drawn in addition to the computation.
    ''' </summary>
    Function twoone(ax As Integer, ay As Integer, bx As Integer, by As Integer, cx As Integer, cy As Integer, kaku As Integer) As Integer()

        Dim a As Integer, b As Integer
        Dim ans(2) As Integer

        ' b is the x part of B + t(A−B) with t = ((C−B)·(A−B))/|A−B|², multiplied through by a so
        ' that only one division is needed.
        a = (ay - by) ^ 2 + (ax - bx) ^ 2
        b = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx + (ax - bx) ^ 2 * cx
        ' Example: A=(0,0), B=(10,0), C=(3,5) gives a=100 and b=300, so x=3, and the y formula
        ' gives 0, so the foot is (3,0). The Double quotient is rounded when it is stored into the
        ' Integer array.
        ans(1) = b / a
        ' y is the y part of the same projection, so AB may be vertical.
        ans(2) = ((cx - bx) * (ax - bx) * (ay - by) + (ax - bx) ^ 2 * by + (ay - by) ^ 2 * cy) / a

        ' 0 only computes, 1 draws the segment from C to the foot, and 2 and 3 also draw a
        ' 20-pixel square marker at the foot, one on each side of the perpendicular.
        Select Case kaku
            Case 0
            Case 1
                g.DrawLine(pen2b, cx, cy, ans(1), ans(2))
            Case 2
                g.DrawLine(pen2b, cx, cy, ans(1), ans(2))
                Dim kato As Single
                ' The direction from the foot toward C, in degrees. If C lies on AB, both
                ' differences are 0 and Atan2 returns 0.
                kato = Math.Atan2(cy - ans(2), cx - ans(1)) / Math.PI * 180
                Dim k As Integer = 20
                Dim abx, aby As Integer
                ' This corner lies k pixels up the perpendicular, toward C.
                abx = ans(1) + k * Math.Cos(kato / 180 * Math.PI)
                aby = ans(2) + k * Math.Sin(kato / 180 * Math.PI)
                Dim a1x, a1y As Integer
                ' Turning by +90° places this corner k pixels along AB from the foot.
                a1x = k * Math.Cos((90 + kato) / 180 * Math.PI)
                a1y = k * Math.Sin((90 + kato) / 180 * Math.PI)
                a1x = ans(1) + a1x
                a1y = ans(2) + a1y
                Dim bd1x, bd1y As Integer
                ' The diagonal corner of the square: 1.41 approximates √2, and the angle is
                ' halfway between the two sides. Example: with the foot at (3,0) and kato=90, the
                ' corners are (3,20), (−17,0) and (−17,20).
                bd1x = k * 1.41 * Math.Cos((kato + 45) / 180 * Math.PI)
                bd1y = k * 1.41 * Math.Sin((kato + 45) / 180 * Math.PI)
                bd1x = ans(1) + bd1x
                bd1y = ans(2) + bd1y
                ' Only the two sides away from the foot are drawn, because the other two lie along
                ' the perpendicular and along AB.
                g.DrawLine(pen1b, abx, aby, bd1x, bd1y)
                g.DrawLine(pen1b, a1x, a1y, bd1x, bd1y)

            Case 3
                g.DrawLine(pen2b, cx, cy, ans(1), ans(2))
                Dim kato As Single
                kato = Math.Atan2(cy - ans(2), cx - ans(1)) / Math.PI * 180
                Dim k As Integer = 20
                Dim abx, aby As Integer
                abx = ans(1) + k * Math.Cos(kato / 180 * Math.PI)
                aby = ans(2) + k * Math.Sin(kato / 180 * Math.PI)
                Dim a1x, a1y As Integer
                ' This mirrors case 2 with −90° and −45°, so the square sits on the other side of
                ' the perpendicular.
                a1x = k * Math.Cos((-90 + kato) / 180 * Math.PI)
                a1y = k * Math.Sin((-90 + kato) / 180 * Math.PI)
                a1x = ans(1) + a1x
                a1y = ans(2) + a1y
                Dim bd1x, bd1y As Integer
                bd1x = k * 1.41 * Math.Cos((kato - 45) / 180 * Math.PI)
                bd1y = k * 1.41 * Math.Sin((kato - 45) / 180 * Math.PI)
                bd1x = ans(1) + bd1x
                bd1y = ans(2) + bd1y
                g.DrawLine(pen1b, abx, aby, bd1x, bd1y)
                g.DrawLine(pen1b, a1x, a1y, bd1x, bd1y)
        End Select
        Return ans

    End Function
    ''' <summary>
    ''' Draws a solid spline from A to B that bulges to one side, with a label near its peak.
    ''' syurui=1 bends toward positive angles from AB, and any other value bends the other way. The
    ''' label is sh when bai&lt;=0, and otherwise the length divided by bai and rounded.
    ''' </summary>
    Sub senho3(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean)

        Dim kato As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim sho, bic, kas, ku1, hou As String

        Dim len, ae, ab, ac1, ad As Integer
        Dim ax1, ay1, bx1, by1, cx1, cy1, dx1, dy1, ix1, iy1 As Integer
        Dim kx0, ky0 As Integer
        Dim sx, sy, s1x, s1y As Integer
        Dim kaku, kaku1, kaku2 As Single

        ' Distances are stored as Integer, so each fraction of len is rounded.
        len = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        ae = len / 7
        ab = len * 2 / 7
        ac1 = len * 3 / 7
        ' Tilting by atan(80/len) keeps the bulge near the same pixel height on long spans.
        ' Example: at len=700, kaku1≈6.52°, and the points 100, 200 and 300 out rise about 15, 27
        ' and 34 pixels.
        kaku1 = Math.Abs(Math.Atan2(80, len) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(110, len) * 180 / Math.PI)

        ' Points from A tilt one way off kato. Points from B start at 180+kato, which points back
        ' toward A, and tilt the opposite way, so both halves land on the same side of AB.
        If syurui = 1 Then
            ax1 = ax + ae * Math.Cos((kato + kaku1 * 1.3) / 180 * Math.PI)
            ay1 = ay + ae * Math.Sin((kato + kaku1 * 1.3) / 180 * Math.PI)

            bx1 = ax + ab * Math.Cos((kato + kaku1 * 1.2) / 180 * Math.PI)
            by1 = ay + ab * Math.Sin((kato + kaku1 * 1.2) / 180 * Math.PI)

            cx1 = ax + ac1 * Math.Cos((kato + kaku1 * 1) / 180 * Math.PI)
            cy1 = ay + ac1 * Math.Sin((kato + kaku1 * 1) / 180 * Math.PI)

            dx1 = bx + ac1 * Math.Cos((180 + kato - kaku1 * 1) / 180 * Math.PI)
            dy1 = by + ac1 * Math.Sin((180 + kato - kaku1 * 1) / 180 * Math.PI)

            kx0 = bx + ab * Math.Cos((180 + kato - kaku1 * 1.2) / 180 * Math.PI)
            ky0 = by + ab * Math.Sin((180 + kato - kaku1 * 1.2) / 180 * Math.PI)

            ix1 = bx + ae * Math.Cos((180 + kato - kaku1 * 1.3) / 180 * Math.PI)
            iy1 = by + ae * Math.Sin((180 + kato - kaku1 * 1.3) / 180 * Math.PI)

            ' The anchors use the wider kaku2 angle so that the label sits beyond the curve. At
            ' len=700 the midpoint of the two anchors is about 47 pixels off AB.
            sx = ax + ac1 * Math.Cos((kato + kaku2 * 1) / 180 * Math.PI)
            sy = ay + ac1 * Math.Sin((kato + kaku2 * 1) / 180 * Math.PI)

            s1x = bx + ac1 * Math.Cos((180 + kato - kaku2 * 1) / 180 * Math.PI)
            s1y = by + ac1 * Math.Sin((180 + kato - kaku2 * 1) / 180 * Math.PI)
        Else
            ax1 = ax + ae * Math.Cos((kato - kaku1 * 1.3) / 180 * Math.PI)
            ay1 = ay + ae * Math.Sin((kato - kaku1 * 1.3) / 180 * Math.PI)

            bx1 = ax + ab * Math.Cos((kato - kaku1 * 1.2) / 180 * Math.PI)
            by1 = ay + ab * Math.Sin((kato - kaku1 * 1.2) / 180 * Math.PI)

            cx1 = ax + ac1 * Math.Cos((kato - kaku1 * 1) / 180 * Math.PI)
            cy1 = ay + ac1 * Math.Sin((kato - kaku1 * 1) / 180 * Math.PI)

            dx1 = bx + ac1 * Math.Cos((180 + kato + kaku1 * 1) / 180 * Math.PI)
            dy1 = by + ac1 * Math.Sin((180 + kato + kaku1 * 1) / 180 * Math.PI)

            kx0 = bx + ab * Math.Cos((180 + kato + kaku1 * 1.2) / 180 * Math.PI)
            ky0 = by + ab * Math.Sin((180 + kato + kaku1 * 1.2) / 180 * Math.PI)

            ix1 = bx + ae * Math.Cos((180 + kato + kaku1 * 1.3) / 180 * Math.PI)
            iy1 = by + ae * Math.Sin((180 + kato + kaku1 * 1.3) / 180 * Math.PI)

            sx = ax + ac1 * Math.Cos((kato - kaku2 * 1) / 180 * Math.PI)
            sy = ay + ac1 * Math.Sin((kato - kaku2 * 1) / 180 * Math.PI)

            s1x = bx + ac1 * Math.Cos((180 + kato + kaku2 * 1) / 180 * Math.PI)
            s1y = by + ac1 * Math.Sin((180 + kato + kaku2 * 1) / 180 * Math.PI)

        End If

        hou = ""

        Dim u, i0 As Integer
        ' The label centre is the midpoint of the two anchors.
        u = (sx + s1x) / 2
        i0 = (sy + s1y) / 2

        ' With bai<=0 the label is the given text, which also keeps a zero bai out of the division
        ' below.
        If bai <= 0 Then
            bic = sh
            If sen Then hou = "cm"
            bic = bic & hou
            Dim x As Integer
            ' The half-width estimate allows 15 pixels per character. Example: "12cm" gives 30, so
            ' the text is centred on u.
            x = bic.Length / 2 * 15
            ' Under VB's default binary comparison this selects text whose first character is a
            ' lowercase ASCII letter, because "{" follows "z". Such text uses fntcc and is raised
            ' 20 pixels instead of 12.
            If bic >= "a" And bic < "{" Then
                g.DrawString(bic, fntcc, Brushes.Black, u - x, i0 - 20)
            Else
                g.DrawString(bic, fnt1, Brushes.Black, u - x, i0 - 12)
            End If

        Else
            bic = Math.Round(len / bai).ToString
            If sen Then hou = "cm"
            bic = bic & hou
            Dim x As Integer
            x = bic.Length / 2 * 15
            If bic >= "a" And bic < "{" Then
                g.DrawString(bic, fntcc, Brushes.Black, u - x, i0 - 20)
            Else
                g.DrawString(bic, fnt1, Brushes.Black, u - x, i0 - 12)
            End If

        End If
        ' The curve runs A, three points rising, three points falling, then B.
        Dim a As New Point(ax, ay)
        Dim b As New Point(ax1, ay1)
        Dim c As New Point(bx1, by1)
        Dim d As New Point(cx1, cy1)
        Dim e As New Point(dx1, dy1)
        Dim f As New Point(kx0, ky0)
        Dim gg As New Point(ix1, iy1)
        Dim h As New Point(bx, by)

        Dim p() As Point = {a, b, c, d, e, f, gg, h}
        ' Tension 0.2 keeps the cardinal spline close to straight segments between the eight
        ' points.
        g.DrawCurve(pen1b, p, 0.2)

    End Sub


    ''' <summary>
    ''' Builds the same arc as senho3 with wider end tilts and draws it dashed with npen. When write
    ''' is False nothing is drawn but the length is still returned. modori selects the label source
    ''' and the return value.
    ''' </summary>
    Function Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer

        Dim kato As Single
        Dim sho, bic, kas, ku1, hou As String

        Dim len, ae, ab, ac1, ad As Integer
        Dim ax1, ay1, bx1, by1, cx1, cy1, dx1, dy1, ix1, iy1 As Integer
        Dim kx0, ky0 As Integer
        Dim sx, sy, s2x, s2y As Integer
        Dim kaku, kaku1, kaku2 As Single
        Dim mojilen As Integer

        Dim s1x, s1y As Integer
        Dim sen1 As Integer

        ' The midpoint of AB is used later to detect a label anchor that crowds the segment.
        s1x = (ax + bx) / 2
        s1y = (ay + by) / 2
        ' This sets the dash pattern on the shared npen on every call, so any later drawing with
        ' npen is dashed as well.
        npen.DashPattern = New Single() {4.0F, 4.0F, 4.0F, 4.0F}

        kato = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI

        len = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        ae = len / 7
        ab = len * 2 / 7
        ac1 = len * 3 / 7

        kaku1 = Math.Abs(Math.Atan2(80, len) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(110, len) * 180 / Math.PI)

        If syurui = 1 Then
            ' The end points tilt by 1.5×kaku1 here, against 1.3× in senho3, so the dashed arc
            ' leaves A and B more steeply.
            ax1 = ax + ae * Math.Cos((kato + kaku1 * 1.5) / 180 * Math.PI)
            ay1 = ay + ae * Math.Sin((kato + kaku1 * 1.5) / 180 * Math.PI)

            bx1 = ax + ab * Math.Cos((kato + kaku1 * 1.2) / 180 * Math.PI)
            by1 = ay + ab * Math.Sin((kato + kaku1 * 1.2) / 180 * Math.PI)

            cx1 = ax + ac1 * Math.Cos((kato + kaku1 * 1) / 180 * Math.PI)
            cy1 = ay + ac1 * Math.Sin((kato + kaku1 * 1) / 180 * Math.PI)

            dx1 = bx + ac1 * Math.Cos((180 + kato - kaku1 * 1) / 180 * Math.PI)
            dy1 = by + ac1 * Math.Sin((180 + kato - kaku1 * 1) / 180 * Math.PI)

            kx0 = bx + ab * Math.Cos((180 + kato - kaku1 * 1.2) / 180 * Math.PI)
            ky0 = by + ab * Math.Sin((180 + kato - kaku1 * 1.2) / 180 * Math.PI)

            ix1 = bx + ae * Math.Cos((180 + kato - kaku1 * 1.5) / 180 * Math.PI)
            iy1 = by + ae * Math.Sin((180 + kato - kaku1 * 1.5) / 180 * Math.PI)

            sx = ax + ac1 * Math.Cos((kato + kaku2 * 1) / 180 * Math.PI)
            sy = ay + ac1 * Math.Sin((kato + kaku2 * 1) / 180 * Math.PI)

            s2x = bx + ac1 * Math.Cos((180 + kato - kaku2 * 1) / 180 * Math.PI)
            s2y = by + ac1 * Math.Sin((180 + kato - kaku2 * 1) / 180 * Math.PI)
        Else
            ax1 = ax + ae * Math.Cos((kato - kaku1 * 1.5) / 180 * Math.PI)
            ay1 = ay + ae * Math.Sin((kato - kaku1 * 1.5) / 180 * Math.PI)

            bx1 = ax + ab * Math.Cos((kato - kaku1 * 1.2) / 180 * Math.PI)
            by1 = ay + ab * Math.Sin((kato - kaku1 * 1.2) / 180 * Math.PI)

            cx1 = ax + ac1 * Math.Cos((kato - kaku1 * 1) / 180 * Math.PI)
            cy1 = ay + ac1 * Math.Sin((kato - kaku1 * 1) / 180 * Math.PI)

            dx1 = bx + ac1 * Math.Cos((180 + kato + kaku1 * 1) / 180 * Math.PI)
            dy1 = by + ac1 * Math.Sin((180 + kato + kaku1 * 1) / 180 * Math.PI)

            kx0 = bx + ab * Math.Cos((180 + kato + kaku1 * 1.2) / 180 * Math.PI)
            ky0 = by + ab * Math.Sin((180 + kato + kaku1 * 1.2) / 180 * Math.PI)

            ix1 = bx + ae * Math.Cos((180 + kato + kaku1 * 1.5) / 180 * Math.PI)
            iy1 = by + ae * Math.Sin((180 + kato + kaku1 * 1.5) / 180 * Math.PI)

            sx = ax + ac1 * Math.Cos((kato - kaku2 * 1) / 180 * Math.PI)
            sy = ay + ac1 * Math.Sin((kato - kaku2 * 1) / 180 * Math.PI)

            s2x = bx + ac1 * Math.Cos((180 + kato + kaku2 * 1) / 180 * Math.PI)
            s2y = by + ac1 * Math.Sin((180 + kato + kaku2 * 1) / 180 * Math.PI)
        End If

        sho = ""
        Dim u, i0 As Integer
        u = (sx + s2x) / 2
        i0 = (sy + s2y) / 2

        ' On short spans the anchor falls within √1000 ≈ 32 pixels of the midpoint, and only its x
        ' offset is stretched by 1.8. Example: A=(0,0), B=(0,70), syurui=1 gives u=−25 and i0=35,
        ' with a squared distance of 625, so u becomes −45.
        If (u - s1x) ^ 2 + (i0 - s1y) ^ 2 < 1000 Then
            u = (u - s1x) * 1.8 + s1x
        End If
        ' A further 10-pixel nudge toward the bulge side, which the label cases below partly undo.
        If syurui = 1 Then
            u = u - 10
        Else
            u = u + 10
        End If

        ' 0 labels with sh and returns len/bai. 1 labels with the rounded len/bai and returns
        ' len/bai. 2 labels with sh, including fractions, and returns the pixel length. 3 labels
        ' with the rounded len/bai and returns the pixel length. Any other value draws no label
        ' and returns 0.
        Select Case modori

            Case 0
                bic = sh
                If sen Then sho = "cm"
                kas = bic & sho
                ' Centring uses the text together with its unit.
                mojilen = kas.Length / 2 * 15

                If write Then
                    ' Lowercase-initial labels move 20 pixels back toward the bulge side, a net
                    ' +10 after the earlier nudge.
                    If bic >= "a" And bic < "{" Then
                        If syurui = 1 Then
                            u = u + 20
                        Else
                            u = u - 20
                        End If
                        g.DrawString(bic, fntcc, Brushes.Black, u - mojilen, i0 - 18)
                        g.DrawString(sho, fnt1, Brushes.Black, u - mojilen + bic.Length * 15 + 2, i0 - 12)
                    Else
                        bic = sh
                        Dim c, ckam, x, ix As Integer
                        Dim ckas As String
                        c = u - mojilen
                        ckam = 0
                        x = 0
                        ix = bic.Length
                        ' Characters are drawn one at a time, 14 pixels apart. A "√" takes 19
                        ' pixels, and ckam records where its radicand starts.
                        For i = 1 To ix
                            ckas = Microsoft.VisualBasic.Left(bic, 1)
                            If ckas = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, c, i0 - 12)
                                c = c + 14 + 5

                                ckam = c
                            Else
                                g.DrawString(Microsoft.VisualBasic.Left(bic, 1), fnt1, Brushes.Black, c, i0 - 12)
                                c = c + 14
                            End If
                            bic = bic.Substring(1)
                        Next
                        ' The overbar runs from after the last "√" to 7 pixels past the end of the
                        ' text.
                        x = c + 7
                        If ckam <> 0 Then
                            g.DrawLine(pen2b, ckam, i0 - 12 + 2, x, i0 - 12 + 1)
                        End If
                        g.DrawString(sho, fnt1, Brushes.Black, c + 5, i0 - 12)
                    End If
                End If

                ' The Double quotient is converted to Integer, so bai must be nonzero here.
                ' Example: len=700 and bai=50 return 14.
                Senatai = len / bai


            Case 1

                bic = Math.Round(len / bai).ToString
                If sen Then sho = "cm"
                kas = bic & sho
                mojilen = kas.Length / 2 * 15

                If write Then
                    ' Numeric labels always shift 20 pixels, whatever their first character is.
                    If syurui = 1 Then
                        u = u + 20
                    Else
                        u = u - 20
                    End If

                    If bic >= "a" And bic < "{" Then
                        g.DrawString(bic, fntcc, Brushes.Black, u - mojilen, i0 - 18)
                        g.DrawString(sho, fnt1, Brushes.Black, u - mojilen + bic.Length * 15 + 2, i0 - 12)
                    Else
                        g.DrawString(bic, fnt1, Brushes.Black, u - mojilen, i0 - 12)
                        g.DrawString(sho, fnt1, Brushes.Black, u - mojilen + bic.Length * 15, i0 - 12)
                    End If
                End If

                Senatai = len / bai

            Case 2
                bic = sh
                If sen Then sho = "cm"
                kas = bic & sho
                mojilen = kas.Length / 2 * 15

                If write Then
                    ' A "#" marks fraction syntax "#numerator/denominator#". Example: "#3/4#"
                    ' becomes "3/4# ", giving bunsi "3", and the remainder "4#..." gives so "4".
                    ' The padding appended after each cut is never read again.
                    If Microsoft.VisualBasic.Left(bic, 1) = "#" Then
                        bic = sh
                        Dim c, d, e, f, g1, h, j, x, suu, sxi As Integer
                        Dim bunsi As String
                        c = u - mojilen
                        d = 0
                        e = 0
                        f = i0 - 20 + 11
                        bic = bic.Remove(0, 1) & " "
                        ' Without a "/", or without a closing "#" after it, IndexOf returns −1,
                        ' and Left rejects a negative length.
                        g1 = bic.IndexOf("/")
                        bunsi = Microsoft.VisualBasic.Left(bic, g1)
                        bic = bic.Remove(0, g1 + 1) & "   　  "
                        g1 = bic.IndexOf("#")
                        Dim so As String
                        so = Microsoft.VisualBasic.Left(bic, g1)
                        bic = bic.Remove(0, g1) & "    　 "
                        ' A zero numerator is drawn as "0", and a denominator of "1" draws the
                        ' numerator as a whole number. In both cases suu and sxi stay 0 for the
                        ' unit position.
                        If bunsi = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, c + d, f)
                            d = d + 15
                            e = e + 1
                        Else
                            If so = "1" Then
                                g.DrawString(bunsi, fnt1, Brushes.Black, c + d, f)
                                d = d + bunsi.Length * 15
                                e = e + bunsi.ToString.Length
                            Else
                                ' A shorter numerator is shifted 7 pixels per missing digit so
                                ' that it centres over the denominator. Example: "#1/12#" gives
                                ' su=7, and the bar then spans 2×13+5+7 pixels from c+d+5.
                                If bunsi.ToString.Length < so.ToString.Length Then
                                    Dim su As Integer
                                    su = (so.ToString.Length - bunsi.ToString.Length) * 7

                                    g.DrawString(bunsi.ToString, fnt1, Brushes.Black, c + d + 5 + su, f - 13)
                                    g.DrawString(so.ToString, fnt1, Brushes.Black, c + d + 5, 23 + f - 12)
                                    suu = so.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, c + d + 5, 25 + f - 12, c + d + suu + 7, 25 + f - 12)
                                    e = e + so.ToString.Length + 1
                                Else
                                    ' An equal or longer numerator is drawn character by character
                                    ' so that "√" can be handled. sxi widens the bar by 6 and sxq
                                    ' moves the denominator 2 pixels right when a root is present.
                                    Dim su, saix, xes, sxq As Integer
                                    su = (bunsi.ToString.Length - so.ToString.Length) * 7
                                    saix = c + d + 5
                                    sxi = 0
                                    xes = 0
                                    sxq = 0
                                    For x = 0 To bunsi.Length - 1
                                        If bunsi.Substring(x, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, saix, f - 12)
                                            xes = saix + 15 + 5
                                            saix = saix + 15 + 2
                                            sxi = 6
                                            sxq = 2
                                        Else
                                            g.DrawString(bunsi.Substring(x, 1), fnt1, Brushes.Black, saix, f - 13)
                                            saix = saix + 14
                                        End If

                                    Next
                                    ' The overbar covers the radicand, from 20 pixels after the
                                    ' "√" to 5 pixels past the last numerator character.
                                    If sxi = 6 Then
                                        suu = saix + 5
                                        g.DrawLine(pen2b, xes, f - 10, suu, f - 10)
                                    End If
                                    g.DrawString(so.ToString, fnt1, Brushes.Black, c + d + 5 + su + sxq, 23 + f - 12)
                                    ' The bar length follows the numerator. Example: "#12/5#"
                                    ' gives su=7 and suu=31, so the bar runs from c+5 to c+38.
                                    suu = bunsi.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, c + d + 5, 25 + f - 12, c + d + suu + 7 + sxi, 25 + f - 12)
                                End If
                            End If
                        End If
                        If sen Then
                            ' The unit goes after the bar end, computed from suu and sxi.
                            g.DrawString(sho, fnt1, Brushes.Black, c + d + suu + 7 + sxi + 5, i0 - 12)
                        End If
                    Else
                        ' Here the ±10 exactly cancels the earlier nudge, so these labels sit at
                        ' the plain anchor.
                        If bic >= "a" And bic < "{" Then
                            If syurui = 1 Then
                                u = u + 20 - 10
                            Else
                                u = u - 20 + 10
                            End If
                            g.DrawString(bic, fntcc, Brushes.Black, u - mojilen, i0 - 18)
                            g.DrawString(sho, fnt1, Brushes.Black, u - mojilen + bic.Length * 15 + 2, i0 - 12)
                        Else
                            bic = sh
                            Dim c, ckam, x, ix As Integer
                            Dim ckas As String
                            c = u - mojilen
                            ckam = 0
                            x = 0
                            ix = bic.Length
                            For i = 1 To ix
                                ckas = Microsoft.VisualBasic.Left(bic, 1)
                                If ckas = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, c, i0 - 12)
                                    c = c + 14 + 5

                                    ckam = c
                                Else
                                    g.DrawString(Microsoft.VisualBasic.Left(bic, 1), fnt1, Brushes.Black, c, i0 - 12)
                                    c = c + 14
                                End If
                                bic = bic.Substring(1)
                            Next
                            x = c + 7
                            If ckam <> 0 Then
                                g.DrawLine(pen2b, ckam, i0 - 12 + 2, x, i0 - 12 + 1)
                            End If


                            ' Unlike case 0, the unit is drawn only when sen is True.
                            If sen Then
                                g.DrawString(sho, fnt1, Brushes.Black, c + 5, i0 - 12)
                            End If
                        End If
                    End If


                End If
                ' The raw pixel length is returned, so bai is not used in this case.
                Senatai = Math.Round(len)

            Case 3
                ' No ±20 shift is applied in this case, so the label keeps the nudged anchor.
                bic = Math.Round(len / bai).ToString
                If sen Then sho = "cm"
                kas = bic & sho
                mojilen = kas.Length / 2 * 15

                If write Then
                    If bic >= "a" And bic < "{" Then
                        g.DrawString(bic, fntcc, Brushes.Black, u - mojilen, i0 - 18)
                        g.DrawString(sho, fnt1, Brushes.Black, u - mojilen + bic.Length * 15 + 2, i0 - 12)
                    Else
                        g.DrawString(bic, fnt1, Brushes.Black, u - mojilen, i0 - 12)
                        g.DrawString(sho, fnt1, Brushes.Black, u - mojilen + bic.Length * 15, i0 - 12)
                    End If
                End If

                Senatai = Math.Round(len)

        End Select


        ' The arc is drawn only when write is True, using the same eight-point layout as senho3.
        If write Then
            Dim rn As Integer
            Dim a As New Point(ax, ay)
            Dim b As New Point(ax1, ay1)
            Dim c As New Point(bx1, by1)
            Dim d As New Point(cx1, cy1)
            Dim e As New Point(dx1, dy1)
            Dim f As New Point(kx0, ky0)
            Dim gg As New Point(ix1, iy1)
            Dim h As New Point(bx, by)
            Dim p() As Point = {a, b, c, d, e, f, gg, h}
            g.DrawCurve(npen, p, 0.2)
        End If
    End Function

End Class
