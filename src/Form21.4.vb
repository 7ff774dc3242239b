Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    Function Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim i As Integer
        Dim kakudo, kk1, kk2 As Single
        Dim sen2, sh2, a As String
        Dim goukei As Integer
        Dim cent2X, cent2Y As Integer
        Dim hx, hy As Integer
        Dim p2x, p2y As Integer
        Dim p3x, p3y As Integer
        Dim p4x, p4y As Integer
        Dim p5x, p5y As Integer
        Dim p6x, p6y As Integer
        Dim p7x, p7y As Integer
        Dim p8x, p8y As Integer
        Dim p9x, p9y As Integer
        Dim lx, ly As Integer
        Dim hiduke As Integer
        Dim x, y As Integer
        Dim l4, l6 As Integer
        Dim lx4, ly4 As Integer
        Dim iro2, iro2m, q As Integer
        Dim sen3, Kuuhaku0Kai As Integer

        ' Midpoint of the segment, used only to test whether the label anchor lies too close to
        ' it. With Option Strict Off, assigning the halves to Integer rounds them.
        cent2X = (ax + bx) / 2 : cent2Y = (ay + by) / 2

        ' Sets npen to dashes and gaps of 4 units before the curve is drawn at the end. The
        ' setting stays on npen after the call returns.
        npen.DashPattern = New Single() {4, 4, 4, 4}

        ' kakudo is the direction from (ax,ay) to (bx,by) in degrees, from -180 to 180. l4 is the
        ' segment length rounded to an integer. l6, lx4 and ly4 are 1/7, 2/7 and 3/7 of that
        ' length, the distances from each end at which the curve's points are placed.
        kakudo = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        l4 = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        l6 = l4 / 7
        lx4 = l4 * 2 / 7 : ly4 = l4 * 3 / 7
        ' The bend angles shrink as the segment grows, so the arc keeps a nearly fixed height.
        ' With l4=700, kk1≈6.52° and the point at 3/7 sits 300·sin(6.52°)≈34 off the line. With
        ' l4=1400, kk1≈3.27° and the offset is 600·sin(3.27°)≈34 again.
        kk1 = Math.Abs(Math.Atan2(80, l4) * 180.0 / Math.PI)
        kk2 = Math.Abs(Math.Atan2(110, l4) * 180.0 / Math.PI)

        ' syurui = 1 adds the bend angles at the a end and subtracts them at the b end, where the
        ' extra 180 mirrors the direction, so every point lies on one side. Any other value uses
        ' the other side. Example: a=(0,0), b=(700,0) gives kakudo=0, p2≈(99,17), p4≈(298,34),
        ' p5≈(402,34) and p7≈(601,17).
        If syurui = 1 Then
            p2x = ax + l6 * Math.Cos(((kakudo + kk1 * 1.5)) / 180 * Math.PI)
            p2y = ay + l6 * Math.Sin(((kakudo + kk1 * 1.5)) / 180 * Math.PI)
            p3x = ax + lx4 * Math.Cos(((kakudo + kk1 * 1.2)) / 180 * Math.PI)
            p3y = ay + lx4 * Math.Sin(((kakudo + kk1 * 1.2)) / 180 * Math.PI)
            p4x = ax + ly4 * Math.Cos(((kakudo + kk1 * 1)) / 180 * Math.PI)
            p4y = ay + ly4 * Math.Sin(((kakudo + kk1 * 1)) / 180 * Math.PI)
            p5x = bx + ly4 * Math.Cos(((180 + kakudo - kk1 * 1)) / 180 * Math.PI)
            p5y = by + ly4 * Math.Sin(((180 + kakudo - kk1 * 1)) / 180 * Math.PI)
            p6x = bx + lx4 * Math.Cos(((180 + kakudo - kk1 * 1.2)) / 180 * Math.PI)
            p6y = by + lx4 * Math.Sin(((180 + kakudo - kk1 * 1.2)) / 180 * Math.PI)
            p7x = bx + l6 * Math.Cos(((180 + kakudo - kk1 * 1.5)) / 180 * Math.PI)
            p7y = by + l6 * Math.Sin(((180 + kakudo - kk1 * 1.5)) / 180 * Math.PI)

            ' p8 and p9 use the wider kk2 angle and are not drawn. They only place the label
            ' beyond the arc. In the example, p8≈(296,47) and p9≈(404,47).
            p8x = ax + ly4 * Math.Cos(((kakudo + kk2 * 1)) / 180 * Math.PI)
            p8y = ay + ly4 * Math.Sin(((kakudo + kk2 * 1)) / 180 * Math.PI)
            p9x = bx + ly4 * Math.Cos(((180 + kakudo - kk2 * 1)) / 180 * Math.PI)
            p9y = by + ly4 * Math.Sin(((180 + kakudo - kk2 * 1)) / 180 * Math.PI)
        Else
            p2x = ax + l6 * Math.Cos(((kakudo - kk1 * 1.5)) / 180 * Math.PI)
            p2y = ay + l6 * Math.Sin(((kakudo - kk1 * 1.5)) / 180 * Math.PI)
            p3x = ax + lx4 * Math.Cos(((kakudo - kk1 * 1.2)) / 180 * Math.PI)
            p3y = ay + lx4 * Math.Sin(((kakudo - kk1 * 1.2)) / 180 * Math.PI)
            p4x = ax + ly4 * Math.Cos(((kakudo - kk1 * 1)) / 180 * Math.PI)
            p4y = ay + ly4 * Math.Sin(((kakudo - kk1 * 1)) / 180 * Math.PI)
            p5x = bx + ly4 * Math.Cos(((180 + kakudo + kk1 * 1)) / 180 * Math.PI)
            p5y = by + ly4 * Math.Sin(((180 + kakudo + kk1 * 1)) / 180 * Math.PI)
            p6x = bx + lx4 * Math.Cos(((180 + kakudo + kk1 * 1.2)) / 180 * Math.PI)
            p6y = by + lx4 * Math.Sin(((180 + kakudo + kk1 * 1.2)) / 180 * Math.PI)
            p7x = bx + l6 * Math.Cos(((180 + kakudo + kk1 * 1.5)) / 180 * Math.PI)
            p7y = by + l6 * Math.Sin(((180 + kakudo + kk1 * 1.5)) / 180 * Math.PI)

            p8x = ax + ly4 * Math.Cos(((kakudo - kk2 * 1)) / 180 * Math.PI)
            p8y = ay + ly4 * Math.Sin(((kakudo - kk2 * 1)) / 180 * Math.PI)
            p9x = bx + ly4 * Math.Cos(((180 + kakudo + kk2 * 1)) / 180 * Math.PI)
            p9y = by + ly4 * Math.Sin(((180 + kakudo + kk2 * 1)) / 180 * Math.PI)
        End If

        ' The label anchor is the midpoint of p8 and p9. In the example this gives lx=350 and
        ' ly=47.
        lx = (p8x + p9x) / 2 : ly = (p8y + p9y) / 2

        ' If the anchor is within about 31.6 units of the segment midpoint (squared distance under
        ' 1000), only its x offset from that midpoint is scaled by 1.8. In the example 47² = 2209,
        ' so nothing changes.
        If (lx - cent2X) ^ 2 + (ly - cent2Y) ^ 2 < 1000 Then
            lx = (lx - cent2X) * 1.8 + cent2X
        End If

        ' A fixed 10-unit sideways shift depends on the side chosen by syurui. In the example lx
        ' becomes 340.
        If syurui = 1 Then
            lx = lx - 10
        Else
            lx = lx + 10
        End If

        ' sen2 stays empty unless sen is True. In that case "cm" is drawn after the label in every
        ' branch.
        sen2 = ""
        ' modori picks the label and the result. Cases 0 and 2 draw the text sh, while 1 and 3
        ' draw the length l4/bai. Cases 0 and 1 return l4/bai, and 2 and 3 return l4. Any other
        ' value draws no label and returns 0.
        Select Case modori
            Case 0
                sh2 = sh : If sen = True Then sen2 = "cm"
                a = sh2 + sen2

                ' hiduke is half the estimated label width at 15 units per character, used to
                ' centre the label on lx. For example, "12cm" gives 4/2·15 = 30.
                hiduke = ((a.Length / 2) * 15)


                If write = True Then

                    ' Text sorting from "a" up to before "{" is drawn in fntcc, 6 units higher
                    ' than the other labels, and moved a further 20 units sideways.
                    If sh >= "a" And sh2 < "{" Then
                        If syurui = 1 Then
                            lx = lx + 20
                        Else
                            lx = lx - 20
                        End If
                        g.DrawString(sh2, fntcc, Brushes.Black, lx - hiduke, ly - 18)
                        g.DrawString(sen2, fnt1, Brushes.Black, lx - hiduke + (sh2.Length * 15) + 2, ly - 12)
                    Else

                        ' Characters are drawn one by one, 14 units apart. A "√" takes 19 units
                        ' and records in hx where the text after it begins.
                        sh2 = sh
                        x = lx - hiduke
                        hx = 0 : hy = 0
                        ' The loop runs once per character of sh, removing the leading character
                        ' on each pass.
                        For i = 1 To sh2.Length
                            If VB.Left(sh2, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, x, ly - 12)
                                x = x + 14 + 5
                                hx = x
                            Else
                                g.DrawString(VB.Left(sh2, 1), fnt1, Brushes.Black, x, ly - 12)
                                x = x + 14
                            End If
                            sh2 = sh2.Substring(1)
                        Next

                        ' The overbar runs from just after the last "√" to 7 units past the end of
                        ' the text. It is drawn only when a "√" was seen, because hx is otherwise
                        ' still 0.
                        hy = x + 7
                        If hx <> 0 Then g.DrawLine(pen2b, hx, ly - 12 + 2, hy, ly - 12 + 1)

                        g.DrawString(sen2, fnt1, Brushes.Black, x + 5, ly - 12)

                    End If

                End If

                ' The Double quotient is rounded on assignment to Integer, so bai must be nonzero.
                goukei = l4 / bai

            Case 1
                ' The label is the measured length in units of bai. For example, l4=700 and bai=35
                ' give "20", or "20cm" when sen is set.
                sh2 = Math.Round(l4 / bai).ToString : If sen = True Then sen2 = "cm"
                a = sh2 + sen2

                hiduke = ((a.Length / 2) * 15)

                If write = True Then
                    ' Numeric labels always get the 20-unit shift here, unlike case 3.
                    If syurui = 1 Then
                        lx = lx + 20
                    Else
                        lx = lx - 20
                    End If

                    If sh2 >= "a" And sh2 < "{" Then
                        g.DrawString(sh2, fntcc, Brushes.Black, lx - hiduke, ly - 18)
                        g.DrawString(sen2, fnt1, Brushes.Black, lx - hiduke + (sh2.Length * 15) + 2, ly - 12)
                    Else
                        g.DrawString(sh2, fnt1, Brushes.Black, lx - hiduke, ly - 12)
                        g.DrawString(sen2, fnt1, Brushes.Black, lx - hiduke + (sh2.Length * 15), ly - 12)
                    End If
                End If

                goukei = l4 / bai

            Case 2
                sh2 = sh : If sen = True Then sen2 = "cm"
                a = sh2 + sen2

                hiduke = ((a.Length / 2) * 15)

                If write = True Then

                    ' A label starting with "#" has the form "#numerator/denominator#". It needs a
                    ' "/" and a later "#", since IndexOf returns -1 otherwise and VB.Left rejects
                    ' a negative length. "#3/4#" yields b1 "3" and b2 "4". The spaces appended
                    ' afterwards do not reach b1 or b2.
                    If VB.Left(sh2, 1) = "#" Then
                        ' q is a local that starts at 0 and acts as the horizontal offset from x.
                        ' y lies 9 above ly.
                        sh2 = sh : x = lx - hiduke : y = ly - 20 + 11
                        sh2 = sh2.Remove(0, 1) + " "
                        iro2 = sh2.IndexOf("/")
                        Dim b1 As String = VB.Left(sh2, iro2)
                        sh2 = sh2.Remove(0, iro2 + 1) + "   " + "　" + "  "
                        iro2 = sh2.IndexOf("#")
                        Dim b2 As String = VB.Left(sh2, iro2)
                        sh2 = sh2.Remove(0, iro2) + "    " + "　" + " "

                        ' A numerator of "0" draws a plain 0, and a denominator of "1" draws the
                        ' numerator alone. Anything else draws a stacked fraction with its bar 13
                        ' below y.
                        If b1 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, x + q, y)
                            q = q + 15
                            iro2m = iro2m + 1
                        ElseIf b2 = "1" Then
                            g.DrawString(b1, fnt1, Brushes.Black, x + q, y)
                            q = q + (b1.Length * 15)
                            iro2m = iro2m + b1.ToString.Length
                        Else
                            Dim kuuhaku2 As Integer
                            ' A shorter numerator is indented 7 units per missing character to
                            ' centre it over the denominator. The bar length follows the
                            ' denominator at 13 units per character plus 5.
                            If b1.ToString.Length < b2.ToString.Length Then
                                kuuhaku2 = (b2.ToString.Length - b1.ToString.Length) * 7
                                g.DrawString(b1.ToString, fnt1, Brushes.Black, x + q + 5 + kuuhaku2, y - 13)
                                g.DrawString(b2.ToString, fnt1, Brushes.Black, x + q + 5, 23 + y - 12)
                                sen3 = b2.ToString.Length * 13 + 5
                                g.DrawLine(pen2b, x + q + 5, 25 + y - 12, x + q + sen3 + 7, 25 + y - 12)
                                iro2m = iro2m + b2.ToString.Length + 1
                            Else

                                ' A "√" in the numerator sets Kuuhaku0Kai to 6, which lengthens
                                ' the fraction bar. Kuuhaku3 = 2 nudges the denominator, and
                                ' Kuuhaku1 marks where the root's overbar starts. For "#3/4#",
                                ' kuuhaku2=0 and sen3=18, so the bar runs from x+5 to x+25.
                                kuuhaku2 = (b1.ToString.Length - b2.ToString.Length) * 7

                                Dim Bb2 As Integer = x + q + 5 : Kuuhaku0Kai = 0
                                Dim Kuuhaku1 As Integer = 0
                                Dim KuuhakuEnd As Integer = 0
                                Dim Kuuhaku3 As Integer = 0
                                For Bb1 As Integer = 0 To b1.Length - 1
                                    If b1.Substring(Bb1, 1) = "√" Then
                                        g.DrawString("√", fnt1, Brushes.Black, Bb2, y - 12)
                                        Kuuhaku1 = Bb2 + 15 + 5 : Bb2 = Bb2 + 15 + 2 : Kuuhaku0Kai = 6 : Kuuhaku3 = 2
                                    Else
                                        g.DrawString(b1.Substring(Bb1, 1), fnt1, Brushes.Black, Bb2, y - 13)
                                        Bb2 = Bb2 + 14
                                    End If
                                Next
                                If Kuuhaku0Kai = 6 Then
                                    KuuhakuEnd = Bb2 + 5 : g.DrawLine(pen2b, Kuuhaku1, y - 10, KuuhakuEnd, y - 10)
                                End If
                                g.DrawString(b2.ToString, fnt1, Brushes.Black, x + q + 5 + kuuhaku2 + Kuuhaku3, 23 + y - 12)
                                sen3 = b1.ToString.Length * 13 + 5
                                g.DrawLine(pen2b, x + q + 5, 25 + y - 12, x + q + sen3 + 7 + Kuuhaku0Kai, 25 + y - 12)
                            End If
                        End If
                        ' The unit follows the fraction at an offset built from q, the bar length
                        ' and any root widening.
                        If sen = True Then
                            g.DrawString(sen2, fnt1, Brushes.Black, x + q + sen3 + 7 + Kuuhaku0Kai + 5, ly - 12)
                        End If
                    Else   'Left(sh2, 1) = "#"
                        ' This path matches case 0's plain text path, except that the lowercase
                        ' shift nets 10 units and the unit is drawn only when sen is True.
                        If sh >= "a" And sh2 < "{" Then
                            If syurui = 1 Then
                                lx = lx + 20 - 10
                            Else
                                lx = lx - 20 + 10
                            End If
                            g.DrawString(sh2, fntcc, Brushes.Black, lx - hiduke, ly - 18)
                            g.DrawString(sen2, fnt1, Brushes.Black, lx - hiduke + (sh2.Length * 15) + 2, ly - 12)
                        Else
                            sh2 = sh
                            x = lx - hiduke
                            hx = 0 : hy = 0
                            For i = 1 To sh2.Length
                                If VB.Left(sh2, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, x, ly - 12)
                                    x = x + 14 + 5
                                    hx = x
                                Else
                                    g.DrawString(VB.Left(sh2, 1), fnt1, Brushes.Black, x, ly - 12)
                                    x = x + 14
                                End If
                                sh2 = sh2.Substring(1)
                            Next
                            hy = x + 7
                            If hx <> 0 Then g.DrawLine(pen2b, hx, ly - 12 + 2, hy, ly - 12 + 1)
                            If sen = True Then g.DrawString(sen2, fnt1, Brushes.Black, x + 5, ly - 12)
                        End If
                    End If
                End If

                ' The pixel length is returned whatever bai is. l4 is already an Integer, so
                ' Math.Round leaves it unchanged.
                goukei = Math.Round(l4)

            Case 3
                ' This matches case 1 but without the 20-unit sideways shift.
                sh2 = Math.Round(l4 / bai).ToString : If sen = True Then sen2 = "cm"
                a = sh2 + sen2

                hiduke = ((a.Length / 2) * 15)

                If write = True Then

                    If sh2 >= "a" And sh2 < "{" Then
                        g.DrawString(sh2, fntcc, Brushes.Black, lx - hiduke, ly - 18)
                        g.DrawString(sen2, fnt1, Brushes.Black, lx - hiduke + (sh2.Length * 15) + 2, ly - 12)
                    Else
                        g.DrawString(sh2, fnt1, Brushes.Black, lx - hiduke, ly - 12)
                        g.DrawString(sen2, fnt1, Brushes.Black, lx - hiduke + (sh2.Length * 15), ly - 12)
                    End If

                End If

                goukei = Math.Round(l4)
        End Select

        ' The curve passes through a, p2 to p7 and b in that order, with tension 0.2 keeping the
        ' pieces between points close to straight. It is drawn for any modori when write is True.
        If write = True Then

            Dim p5 As New Point(ax, ay)
            Dim p6 As New Point(p2x, p2y)
            Dim p7 As New Point(p3x, p3y)
            Dim p8 As New Point(p4x, p4y)
            Dim p9 As New Point(p5x, p5y)
            Dim p10 As New Point(p6x, p6y)
            Dim p11 As New Point(p7x, p7y)
            Dim p12 As New Point(bx, by)
            Dim myPointArray5() As Point = {p5, p6, p7, p8, p9, p10, p11, p12}
            g.DrawCurve(npen, myPointArray5, 0.2)

        End If
        ' With write False nothing is drawn, so a caller can get the length alone.
        Senatai = goukei
    End Function


End Class
