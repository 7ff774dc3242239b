' Draws annotations for figures: a dashed bow beside a segment with a label near it, the label
' anchor alone, and short tick strokes across segments and arcs, plus two point helpers.
' Senatailong takes the segment's angle and length, places six bow points and a label anchor, and
' returns a length value. Senlonghyouji and Senhyouji repeat only its anchor math, with a wider
' and a narrower offset. Tenkaiten rotates a point about a centre; the four tick methods use it to
' turn a fixed stroke template into place, and Kouten intersects two lines. Point results come
' back in Integer arrays with x in slot 1 and y in slot 2, and slot 0 is unused. All drawing goes
' through the shared objects g, g4, npen, pen2b, fnt1 and fntcc, so these must exist before any
' method here is called.
Partial Public Class Form61
    Inherits Form

    ''' <summary>
    ''' When write is True, draws a dashed curve bowing off segment A–B and a label near its middle,
    ''' then returns a length. That value is CInt(orien/bai) for modori 0 and 1, the raw pixel
    ''' length for modori 2 and 3, and 0 for any other modori, which draws no label. syurui 1 bows
    ''' to one side and any other value to the opposite side. With write False nothing is drawn but
    ''' the same value comes back. bai must be nonzero for modori 0 and 1, because CInt throws on an
    ''' infinite or NaN quotient.
    ''' </summary>
    Function Senatailong(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim kakudo1, kakudo2, kakudo3 As Single
        Dim c1, strr As String
        Dim j1x, k1x, l1x, m1x, n1x, o1x, p1x, q1x, r1x, s1x As Integer
        Dim j1y, k1y, l1y, m1y, n1y, o1y, p1y, q1y, r1y, s1y As Integer
        Dim j2x, k2x, l2x, m2x, n2x, c2x, c3x, j2y, k2y, l2y, m2y, n2y, c2y, c3y As Integer
        Dim kakundoherikan As Single
        Dim aaaa, bbbb, orien As Integer
        Dim j, k, l, m, p As Integer
        Dim kugiri, kugirisenX, kugirisenY2, kugirisenX2, bown, xx1, moji1, moji2, byosu, yy1, ku2X, ku3X As Integer
        Dim ruto, kugiri2 As Integer
        Dim writes(3) As Integer
        Dim senX, senY As Integer
        Dim sh1, sh2, sh3 As String
        Dim orien3 As Integer
        Dim senatailong1 As Integer

        ' The segment midpoint is used only by the spacing check on the label anchor further down.
        senX = CInt((ax + bx) / 2)
        senY = CInt((ay + by) / 2)

        ' This changes the shared npen itself, even when write is False, so the dash pattern stays
        ' in effect for anything drawn with npen afterwards.
        npen.DashPattern = New Single() {4, 4, 4, 4}

        ' Direction from A to B in degrees, from -180 to 180. Screen y grows downward, so positive
        ' angles turn clockwise on screen.
        kakudo2 = CSng(Math.Atan2(by - ay, bx - ax) * 180 / Math.PI)

        ' Straight pixel length of the segment, rounded to an Integer.
        orien = CInt(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))

        ' The bow points sit 1/7, 2/7 and 3/7 of the length out from each end. For example, orien
        ' 350 gives 50, 100 and 150.
        j1x = CInt(orien / 7)
        m1x = CInt(orien * 2 / 7)
        s1x = CInt(orien * 3 / 7)

        ' The side angle shrinks as the segment grows, which keeps the bow height bounded. For
        ' orien 350 it is about 23.2° here and about 25.9° for kakudo3. kakudo3 is slightly wider
        ' and is used only for the label points.
        kakundoherikan = CSng(Math.Abs(Math.Atan2(150, orien) * 180 / Math.PI))
        kakudo3 = CSng(Math.Abs(Math.Atan2(170, orien) * 180 / Math.PI))

        ' Angles taper by 1.5, 1.2 and 1.0 times the side angle, so the curve leaves each end
        ' steeply and flattens toward the middle. B's points start from the reversed direction
        ' (180 + kakudo2) with the offset's sign flipped, so both halves bulge to the same side.
        If syurui = 1 Then
            j2x = CInt(ax + j1x * Math.Cos((kakudo2 + kakundoherikan * 1.5) / 180 * Math.PI))
            j2y = CInt(ay + j1x * Math.Sin((kakudo2 + kakundoherikan * 1.5) / 180 * Math.PI))
            k2x = CInt(ax + m1x * Math.Cos((kakudo2 + kakundoherikan * 1.2) / 180 * Math.PI))
            k2y = CInt(ay + m1x * Math.Sin((kakudo2 + kakundoherikan * 1.2) / 180 * Math.PI))
            l2x = CInt(ax + s1x * Math.Cos((kakudo2 + kakundoherikan * 1) / 180 * Math.PI))
            l2y = CInt(ay + s1x * Math.Sin((kakudo2 + kakundoherikan * 1) / 180 * Math.PI))
            m2x = CInt(bx + s1x * Math.Cos((180 + kakudo2 - kakundoherikan * 1) / 180 * Math.PI))
            m2y = CInt(by + s1x * Math.Sin((180 + kakudo2 - kakundoherikan * 1) / 180 * Math.PI))
            n2x = CInt(bx + m1x * Math.Cos((180 + kakudo2 - kakundoherikan * 1.2) / 180 * Math.PI))
            n2y = CInt(by + m1x * Math.Sin((180 + kakudo2 - kakundoherikan * 1.2) / 180 * Math.PI))
            o1x = CInt(bx + j1x * Math.Cos((180 + kakudo2 - kakundoherikan * 1.5) / 180 * Math.PI))
            o1y = CInt(by + j1x * Math.Sin((180 + kakudo2 - kakundoherikan * 1.5) / 180 * Math.PI))

            ' c2 and c3 are at the same distance as l2 and m2 but at the wider angle, so their
            ' midpoint lies just outside the curve.
            c2x = CInt(ax + s1x * Math.Cos((kakudo2 + kakudo3 * 1) / 180 * Math.PI))
            c2y = CInt(ay + s1x * Math.Sin((kakudo2 + kakudo3 * 1) / 180 * Math.PI))


            c3x = CInt(bx + s1x * Math.Cos((180 + kakudo2 - kakudo3 * 1) / 180 * Math.PI))
            c3y = CInt(by + s1x * Math.Sin((180 + kakudo2 - kakudo3 * 1) / 180 * Math.PI))

        Else
            ' Mirror image of the branch above: each offset's sign is flipped, so the bow and the
            ' label fall on the other side.
            j2x = CInt(ax + j1x * Math.Cos((kakudo2 - kakundoherikan * 1.5) / 180 * Math.PI))
            j2y = CInt(ay + j1x * Math.Sin((kakudo2 - kakundoherikan * 1.5) / 180 * Math.PI))
            k2x = CInt(ax + m1x * Math.Cos((kakudo2 - kakundoherikan * 1.2) / 180 * Math.PI))
            k2y = CInt(ay + m1x * Math.Sin((kakudo2 - kakundoherikan * 1.2) / 180 * Math.PI))
            l2x = CInt(ax + s1x * Math.Cos((kakudo2 - kakundoherikan * 1) / 180 * Math.PI))
            l2y = CInt(ay + s1x * Math.Sin((kakudo2 - kakundoherikan * 1) / 180 * Math.PI))
            m2x = CInt(bx + s1x * Math.Cos((180 + kakudo2 + kakundoherikan * 1) / 180 * Math.PI))
            m2y = CInt(by + s1x * Math.Sin((180 + kakudo2 + kakundoherikan * 1) / 180 * Math.PI))
            n2x = CInt(bx + m1x * Math.Cos((180 + kakudo2 + kakundoherikan * 1.2) / 180 * Math.PI))
            n2y = CInt(by + m1x * Math.Sin((180 + kakudo2 + kakundoherikan * 1.2) / 180 * Math.PI))
            o1x = CInt(bx + j1x * Math.Cos((180 + kakudo2 + kakundoherikan * 1.5) / 180 * Math.PI))
            o1y = CInt(by + j1x * Math.Sin((180 + kakudo2 + kakundoherikan * 1.5) / 180 * Math.PI))

            c2x = CInt(ax + s1x * Math.Cos((kakudo2 - kakudo3 * 1) / 180 * Math.PI))
            c2y = CInt(ay + s1x * Math.Sin((kakudo2 - kakudo3 * 1) / 180 * Math.PI))

            c3x = CInt(bx + s1x * Math.Cos((180 + kakudo2 + kakudo3 * 1) / 180 * Math.PI))
            c3y = CInt(by + s1x * Math.Sin((180 + kakudo2 + kakudo3 * 1) / 180 * Math.PI))
        End If


        ' The label anchor is the midpoint of c2 and c3.
        kugirisenX = CInt((c2x + c3x) / 2)
        kugirisenY2 = CInt((c2y + c3y) / 2)


        ' If the anchor is within about 31.6 px of the segment midpoint (squared distance under
        ' 1000), its x offset from the midpoint is stretched by 1.8. For example, 20 px becomes 36
        ' px. y is left unchanged.
        If (kugirisenX - senX) ^ 2 + (kugirisenY2 - senY) ^ 2 < 1000 Then
            kugirisenX = CInt((kugirisenX - senX) * 1.8 + senX)
        End If

        ' Pushes the anchor a further 20 px, left for syurui 1 and right otherwise. Some label
        ' paths below add this shift back.
        If syurui = 1 Then
            kugirisenX = kugirisenX - 20
        Else
            kugirisenX = kugirisenX + 20
        End If

        ' c1 is the unit suffix and stays empty unless sen is True.
        c1 = ""
        Select Case modori
            ' modori 0 labels the bow with sh exactly as given.
            Case 0 'a/b
                sh1 = sh
                If sen Then
                    c1 = "cm"
                End If

                sh3 = sh1 & c1

                ' Half of the estimated label width at 15 px per character, used to centre the
                ' text. For example, "ab" & "cm" is 4 characters, so orien3 is 30.
                orien3 = CInt(sh3.Length / 2 * 15)

                If write Then
                    ' The range test takes text that sorts from "a" up to just before "{", such as
                    ' "x". Digit strings such as "12" sort before "a" and go to the per-character
                    ' path.
                    If sh >= "a" And sh1 < "{" Then

                        ' Takes back the 20-px push so that letter labels sit on the anchor
                        ' itself.
                        If syurui = 1 Then
                            kugirisenX = kugirisenX + 20
                        Else
                            kugirisenX = kugirisenX - 20
                        End If

                        ' The letter uses fntcc and is drawn 6 px higher than the unit. The unit
                        ' follows at 15 px per letter plus 2.
                        g.DrawString(sh1, fntcc, Brushes.Black, kugirisenX - orien3, kugirisenY2 - 18)
                        g.DrawString(c1, fnt1, Brushes.Black, kugirisenX - orien3 + sh1.Length * 15 + 2, kugirisenY2 - 12)
                    Else
                        ' Per-character layout: each character advances 14 px and a root sign
                        ' advances 19 px. xx1 keeps the x just after the latest root sign, which
                        ' is where the overline starts.
                        sh1 = sh
                        moji2 = kugirisenX - orien3
                        xx1 = 0
                        kugiri = 0
                        For byosu = 1 To sh1.Length
                            If Microsoft.VisualBasic.Left(sh1, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, moji2, kugirisenY2 - 12)
                                moji2 = moji2 + 14 + 5
                                xx1 = moji2
                            Else
                                g.DrawString(Microsoft.VisualBasic.Left(sh1, 1), fnt1, Brushes.Black, moji2, kugirisenY2 - 12)
                                moji2 = moji2 + 14
                            End If
                            ' Consumes the first character on each pass. The loop count was fixed
                            ' from the full length before the loop began.
                            sh1 = sh1.Substring(1)
                        Next

                        ' The overline ends 7 px past the last character drawn.
                        kugiri = moji2 + 7

                        ' Drawn only when a root sign was seen. It runs from xx1 to kugiri, with
                        ' its right end 1 px higher.
                        If xx1 <> 0 Then
                            g.DrawLine(pen2b, xx1, kugirisenY2 - 12 + 2, kugiri, kugirisenY2 - 12 + 1)
                        End If

                        ' The unit goes 5 px after the text. When sen is False, c1 is empty and
                        ' nothing visible is drawn.
                        g.DrawString(c1, fnt1, Brushes.Black, moji2 + 5, kugirisenY2 - 12)
                    End If

                End If '対照

                ' Scaled length. For example, orien 250 with bai 10 returns 25.
                senatailong1 = CInt(orien / bai)

            ' modori 1 ignores sh and labels the bow with the measured length, rounded by
            ' Math.Round to the nearest value, with halves going to even.
            Case 1 '誤答選択のとき

                sh1 = Math.Round(orien / bai).ToString()
                If sen Then
                    c1 = "cm"
                End If

                sh3 = sh1 & c1

                orien3 = CInt(sh3.Length / 2 * 15)

                If write Then


                    ' Takes back the 20-px push, so the number centres on the anchor.
                    If syurui = 1 Then
                        kugirisenX = kugirisenX + 20
                    Else
                        kugirisenX = kugirisenX - 20
                    End If

                    ' A numeric label fails this range test, so the plain branch below is the one
                    ' that runs for these labels.
                    If sh1 >= "a" And sh1 < "{" Then
                        g.DrawString(sh1, fntcc, Brushes.Black, kugirisenX - orien3, kugirisenY2 - 18)
                        g.DrawString(c1, fnt1, Brushes.Black, kugirisenX - orien3 + sh1.Length * 15 + 2, kugirisenY2 - 12)
                    Else
                        ' The number and the unit share one baseline, and the unit starts 15 px
                        ' per digit after the number's left edge.
                        g.DrawString(sh1, fnt1, Brushes.Black, kugirisenX - orien3, kugirisenY2 - 12)
                        g.DrawString(c1, fnt1, Brushes.Black, kugirisenX - orien3 + sh1.Length * 15, kugirisenY2 - 12)
                    End If

                End If '対照

                senatailong1 = CInt(orien / bai)

            ' modori 2 accepts fraction text written as "#num/den#"; any other text falls back to
            ' the plain layout.
            Case 2 '((11)/(11))
                sh1 = sh
                If sen Then
                    c1 = "cm"
                End If

                sh3 = sh1 & c1

                orien3 = CInt(sh3.Length / 2 * 15)

                If write Then
                    If Microsoft.VisualBasic.Left(sh1, 1) = "#" Then
                        sh1 = sh
                        ' The left edge and the raised baseline are saved before kugirisenX is
                        ' reused as a string index. bown is the running horizontal offset and
                        ' starts at 0 on every call.
                        ku2X = kugirisenX - orien3
                        ku3X = kugirisenY2 - 20 + 11
                        ' Example: "#3/4#" becomes "3/4# ", so sh2 is "3" and sh3 is "4". The text
                        ' must contain "/" and a closing "#"; otherwise IndexOf returns -1 and
                        ' Left throws on the negative length.
                        sh1 = sh1.Remove(0, 1) + " "

                        kugirisenX = sh1.IndexOf("/")
                        sh2 = Microsoft.VisualBasic.Left(sh1, kugirisenX)

                        sh1 = sh1.Remove(0, kugirisenX + 1) + "   　  "

                        kugirisenX = sh1.IndexOf("#")
                        sh3 = Microsoft.VisualBasic.Left(sh1, kugirisenX)
                        sh1 = sh1.Remove(0, kugirisenX) + "    　 "

                        ' A numerator of "0" is shown as a bare "0" with no bar.
                        If sh2 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, ku2X + bown, ku3X)
                            bown = bown + 15
                            byosu = byosu + 1
                        Else
                            ' A denominator of "1" shows the numerator alone as a whole number
                            ' with no bar.
                            If sh3 = "1" Then
                                g.DrawString(sh2, fnt1, Brushes.Black, ku2X + bown, ku3X)
                                bown = bown + sh2.Length * 15
                                byosu = byosu + sh2.ToString.Length
                            Else
                                ' A shorter numerator is centred over the denominator by 7 px per
                                ' missing character. For example, "1" over "12" gives an offset of
                                ' 7.
                                If sh2.ToString().Length < sh3.ToString().Length Then

                                    yy1 = (sh3.ToString().Length - sh2.ToString().Length) * 7

                                    g.DrawString(sh2.ToString(), fnt1, Brushes.Black, ku2X + bown + 5 + yy1, ku3X - 13)
                                    g.DrawString(sh3.ToString(), fnt1, Brushes.Black, ku2X + bown + 5, 23 + ku3X - 12)
                                    ' The bar is 13 px per denominator character plus 12. It sits
                                    ' at ku3X+13, between the numerator row at ku3X-13 and the
                                    ' denominator row at ku3X+11.
                                    kugirisenX2 = sh3.ToString().Length * 13 + 5
                                    g.DrawLine(pen2b, ku2X + bown + 5, 25 + ku3X - 12, ku2X + bown + kugirisenX2 + 7, 25 + ku3X - 12)
                                    byosu = byosu + sh3.ToString.Length + 1
                                Else

                                    ' When the numerator is at least as long as the denominator,
                                    ' the numerator is drawn one character at a time so that root
                                    ' signs can be placed, and the denominator is shifted right by
                                    ' yy1 to centre it.
                                    yy1 = (sh2.ToString().Length - sh3.ToString().Length) * 7
                                    moji1 = ku2X + bown + 5
                                    ruto = 0
                                    kugiri = 0
                                    kugiri2 = 0
                                    xx1 = 0
                                    For k = 0 To sh2.Length - 1
                                        ' A root sign starts the overline 20 px after its own x
                                        ' and advances the text 17 px. ruto lengthens the bar by 6
                                        ' px, and xx1 nudges the denominator right by 2 px.
                                        If sh2.Substring(k, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, moji1, ku3X - 12)
                                            kugiri = moji1 + 15 + 5
                                            moji1 = moji1 + 15 + 2
                                            ruto = 6
                                            xx1 = 2
                                        Else
                                            g.DrawString(sh2.Substring(k, 1), fnt1, Brushes.Black, moji1, ku3X - 13)
                                            moji1 = moji1 + 14
                                        End If
                                    Next
                                    ' The overline over the radicand runs at ku3X-10 to 5 px past
                                    ' the last numerator character.
                                    If ruto = 6 Then
                                        kugiri2 = moji1 + 5
                                        g.DrawLine(pen2b, kugiri, ku3X - 10, kugiri2, ku3X - 10)
                                    End If

                                    'write
                                    g.DrawString(sh3.ToString(), fnt1, Brushes.Black, ku2X + bown + 5 + yy1 + xx1, 23 + ku3X - 12)
                                    ' Here the bar is sized from the numerator, since it is the
                                    ' longer part.
                                    kugirisenX2 = sh2.ToString().Length * 13 + 5
                                    g.DrawLine(pen2b, ku2X + bown + 5, 25 + ku3X - 12, ku2X + bown + kugirisenX2 + 7 + ruto, 25 + ku3X - 12)

                                End If
                            End If
                        End If

                        ' The unit is placed after the bar. In the "0" and "1" cases kugirisenX2
                        ' and ruto are still 0, so the unit lands 12 px past bown, which has
                        ' already moved past the digits.
                        If sen Then
                            g.DrawString(c1, fnt1, Brushes.Black, ku2X + bown + kugirisenX2 + 7 + ruto + 5, kugirisenY2 - 12)
                        End If

                    Else 'えんすう
                        ' Non-fraction text follows the same layout as modori 0, except that the
                        ' unit is drawn only when sen is True.
                        If sh >= "a" And sh1 < "{" Then

                            If syurui = 1 Then
                                kugirisenX = kugirisenX + 20
                            Else
                                kugirisenX = kugirisenX - 20
                            End If

                            g.DrawString(sh1, fntcc, Brushes.Black, kugirisenX - orien3, kugirisenY2 - 18)
                            g.DrawString(c1, fnt1, Brushes.Black, kugirisenX - orien3 + sh1.Length * 15 + 2, kugirisenY2 - 12)
                        Else
                            sh1 = sh
                            moji2 = kugirisenX - orien3
                            xx1 = 0
                            kugiri = 0
                            For byosu = 1 To sh1.Length
                                If Microsoft.VisualBasic.Left(sh1, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, moji2, kugirisenY2 - 12)
                                    moji2 = moji2 + 14 + 5
                                    xx1 = moji2
                                Else
                                    g.DrawString(Microsoft.VisualBasic.Left(sh1, 1), fnt1, Brushes.Black, moji2, kugirisenY2 - 12)
                                    moji2 = moji2 + 14
                                End If
                                sh1 = sh1.Substring(1)
                            Next

                            kugiri = moji2 + 7

                            If xx1 <> 0 Then
                                g.DrawLine(pen2b, xx1, kugirisenY2 - 12 + 2, kugiri, kugirisenY2 - 12 + 1)
                            End If

                            If sen Then
                                g.DrawString(c1, fnt1, Brushes.Black, moji2 + 5, kugirisenY2 - 12)
                            End If
                        End If
                    End If
                End If '対照

                ' Returns the raw pixel length; bai is not used here.
                senatailong1 = orien

            ' Like modori 1, but the 20-px push is kept, so the label sits further out from the
            ' curve.
            Case 3
                sh1 = Math.Round(orien / bai).ToString()
                If sen Then
                    c1 = "cm"
                End If

                sh3 = sh1 & c1

                orien3 = CInt(sh3.Length / 2 * 15)

                If write Then

                    If sh1 >= "a" And sh1 < "{" Then
                        g.DrawString(sh1, fntcc, Brushes.Black, kugirisenX - orien3, kugirisenY2 - 18)
                        g.DrawString(c1, fnt1, Brushes.Black, kugirisenX - orien3 + sh1.Length * 15 + 2, kugirisenY2 - 12)
                    Else

                        g.DrawString(sh1, fnt1, Brushes.Black, kugirisenX - orien3, kugirisenY2 - 12)
                        g.DrawString(c1, fnt1, Brushes.Black, kugirisenX - orien3 + sh1.Length * 15, kugirisenY2 - 12)
                    End If


                End If '対照

                senatailong1 = orien

        End Select

        ' The spline runs through A, the six bow points and B. Tension 0.2 keeps it close to the
        ' straight pieces between them.
        If write Then
            Dim p1 As New Point(ax, ay)
            Dim p2 As New Point(j2x, j2y)
            Dim p3 As New Point(k2x, k2y)
            Dim p4 As New Point(l2x, l2y)
            Dim p5 As New Point(m2x, m2y)
            Dim p6 As New Point(n2x, n2y)
            Dim p7 As New Point(o1x, o1y)
            Dim p9 As New Point(bx, by)
            Dim senten As Point() = {p1, p2, p3, p4, p5, p6, p7, p9}
            g.DrawCurve(npen, senten, 0.2F)
        End If


        Return senatailong1
    End Function

    ''' <summary>
    ''' Returns the label anchor that Senatailong computes for the same endpoints and syurui, taken
    ''' before its distance check and 20-px push.
    ''' </summary>
    Function Senlonghyouji(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, syurui As Integer) As Integer()
        Dim kakudo2, kakudo3, kakundoherikan As Single
        Dim c3x, c3y, kugirisenX, kugirisenY2 As Integer
        Dim j2x, k2x, l2x, m2x, c2x, j2y, k2y, l2y, m2y, c2y As Integer
        Dim orien, orien3 As Integer
        Dim senX, senY As Integer
        Dim kugirisen(2) As Integer
        Dim j1x, m1x, s1x As Integer

        senX = CInt((ax + bx) / 2)
        senY = CInt((ay + by) / 2)
        kakudo2 = CSng(Math.Atan2(by - ay, bx - ax) * 180 / Math.PI)

        orien = CInt(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))

        j1x = CInt(orien / 7)
        m1x = CInt(orien * 2 / 7)
        s1x = CInt(orien * 3 / 7)

        kakundoherikan = CSng(Math.Abs(Math.Atan2(150, orien) * 180 / Math.PI))
        ' Only kakudo3 feeds the result. Its 170 constant matches the one in Senatailong, so the
        ' two anchors agree.
        kakudo3 = CSng(Math.Abs(Math.Atan2(170, orien) * 180 / Math.PI))

        If syurui = 1 Then
            c2x = CInt(ax + s1x * Math.Cos((kakudo2 + kakudo3 * 1) / 180 * Math.PI))
            c2y = CInt(ay + s1x * Math.Sin((kakudo2 + kakudo3 * 1) / 180 * Math.PI))
            c3x = CInt(bx + s1x * Math.Cos((180 + kakudo2 - kakudo3 * 1) / 180 * Math.PI))
            c3y = CInt(by + s1x * Math.Sin((180 + kakudo2 - kakudo3 * 1) / 180 * Math.PI))

        Else
            c2x = CInt(ax + s1x * Math.Cos((kakudo2 - kakudo3 * 1) / 180 * Math.PI))
            c2y = CInt(ay + s1x * Math.Sin((kakudo2 - kakudo3 * 1) / 180 * Math.PI))
            c3x = CInt(bx + s1x * Math.Cos((180 + kakudo2 + kakudo3 * 1) / 180 * Math.PI))
            c3y = CInt(by + s1x * Math.Sin((180 + kakudo2 + kakudo3 * 1) / 180 * Math.PI))

        End If

        kugirisenX = CInt((c2x + c3x) / 2)
        kugirisenY2 = CInt((c2y + c3y) / 2)

        kugirisen(1) = kugirisenX
        kugirisen(2) = kugirisenY2

        Return kugirisen
    End Function

    ''' <summary>
    ''' Same anchor math with a 110 constant, so the anchor sits nearer the segment. For orien 350
    ''' the angle is about 17.4° instead of 25.9°.
    ''' </summary>
    Function Senhyouji(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, syurui As Integer) As Integer()
        Dim kakudo2, kakudo3, kakundoherikan As Single
        Dim c3x, c3y, kugirisenX, kugirisenY2 As Integer
        Dim j2x, k2x, l2x, m2x, c2x, j2y, k2y, l2y, m2y, c2y As Integer
        Dim orien, orien3 As Integer
        Dim senX, senY As Integer
        Dim kugirisen(2) As Integer
        Dim j1x, m1x, s1x As Integer

        senX = CInt((ax + bx) / 2)
        senY = CInt((ay + by) / 2)
        kakudo2 = CSng(Math.Atan2(by - ay, bx - ax) * 180 / Math.PI)

        orien = CInt(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))

        j1x = CInt(orien / 7)
        m1x = CInt(orien * 2 / 7)
        s1x = CInt(orien * 3 / 7)

        kakundoherikan = CSng(Math.Abs(Math.Atan2(80, orien) * 180 / Math.PI))
        kakudo3 = CSng(Math.Abs(Math.Atan2(110, orien) * 180 / Math.PI))

        If syurui = 1 Then
            c2x = CInt(ax + s1x * Math.Cos((kakudo2 + kakudo3 * 1) / 180 * Math.PI))
            c2y = CInt(ay + s1x * Math.Sin((kakudo2 + kakudo3 * 1) / 180 * Math.PI))
            c3x = CInt(bx + s1x * Math.Cos((180 + kakudo2 - kakudo3 * 1) / 180 * Math.PI))
            c3y = CInt(by + s1x * Math.Sin((180 + kakudo2 - kakudo3 * 1) / 180 * Math.PI))

        Else
            c2x = CInt(ax + s1x * Math.Cos((kakudo2 - kakudo3 * 1) / 180 * Math.PI))
            c2y = CInt(ay + s1x * Math.Sin((kakudo2 - kakudo3 * 1) / 180 * Math.PI))
            c3x = CInt(bx + s1x * Math.Cos((180 + kakudo2 + kakudo3 * 1) / 180 * Math.PI))
            c3y = CInt(by + s1x * Math.Sin((180 + kakudo2 + kakudo3 * 1) / 180 * Math.PI))

        End If

        kugirisenX = CInt((c2x + c3x) / 2)
        kugirisenY2 = CInt((c2y + c3y) / 2)

        kugirisen(1) = kugirisenX
        kugirisen(2) = kugirisenY2

        Return kugirisen
    End Function

    ''' <summary>
    ''' Rotates (xx, yy) about (cx, cy) by an degrees, clockwise on screen because y grows downward.
    ''' Example: rotating (10, 0) about (0, 0) by 90 gives (0, 10). The result is x in slot 1 and y
    ''' in slot 2.
    ''' </summary>
    Function Tenkaiten(ByVal cx As Integer, ByVal cy As Integer, ByVal xx As Integer, ByVal yy As Integer, an As Single) As Integer()
        Dim anrad As Single
        Dim ex As Integer
        Dim ey As Integer
        Dim x1, y1 As Integer
        Dim hikaku(2) As Integer

        anrad = CSng(an / 180 * Math.PI)

        ex = xx - cx
        ey = yy - cy

        x1 = CInt(cx + ex * Math.Cos(anrad) - ey * Math.Sin(anrad))
        y1 = CInt(cy + ex * Math.Sin(anrad) + ey * Math.Cos(anrad))

        hikaku(1) = x1
        hikaku(2) = y1
        Return hikaku
    End Function

    ''' <summary>
    ''' Intersection of the infinite lines through P1–P2 and P3–P4, rounded to whole pixels.
    ''' Example: the lines (0,0)-(10,10) and (0,10)-(10,0) give Mex 200 and Mey 1000, so fx is 5,
    ''' and the y step gives -1000 / -200, so fy is 5.
    ''' </summary>
    Function Kouten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer) As Integer()
        Dim fx As Integer
        Dim fy As Integer
        Dim Mex As Integer
        Dim Mey As Integer
        Dim vv As Boolean
        Dim hikaku1(2) As Integer
        vv = False
        If vv Then
            Mex = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            Mey = (x2 - x1) * (x4 - x3) * (y3 - y1) + (y2 - y1) * (x4 - x3) * x1 - (y4 - y3) * (x2 - x1) * x3
            fx = CInt(Mey / Mex)

            If x1 <> x2 Then
                fy = CInt((y2 - y1) * (fx - x1) / (x2 - x1) + y1)
            Else
                fy = CInt((y4 - y3) * (fx - x3) / (x4 - x3) + y3)
            End If
        Else
            ' Mex is zero for parallel lines, and CInt then throws on the infinite or NaN
            ' quotient, so callers must pass lines that cross. The products are in checked Integer
            ' arithmetic, so very large coordinates also throw.
            Mex = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            Mey = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)

            fx = CInt(Mey / Mex)

            ' The roles of the names swap here: Mey now holds the denominator, which is the x one
            ' with its sign flipped, and Mex holds the numerator.
            Mey = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            Mex = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)

            fy = CInt(Mex / Mey)
        End If
        hikaku1(1) = fx
        hikaku1(2) = fy
        Return hikaku1
    End Function

    ''' <summary>
    ''' Draws two 16-px strokes across the midpoint of the segment, at right angles to it and 6 px
    ''' apart along it.
    ''' </summary>
    Sub SenEkigo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim nx(4), ny(4), nx2(4), ny2(4) As Integer
        Dim cx, cy As Integer
        Dim kaku As Single
        Dim hikaku(2) As Integer

        cx = CInt((x1 + x2) / 2)
        cy = CInt((y1 + y2) / 2)
        ' The direction runs from P2 toward P1. The template is symmetric, so the opposite
        ' direction would give the same strokes.
        kaku = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI)
        '=========================================
        nx(1) = -8 + cx
        ' Template: two horizontal strokes of ±8 px at y offsets of -3 and +3 around the midpoint.
        nx(2) = 8 + cx
        nx(3) = -8 + cx
        nx(4) = 8 + cx
        ny(1) = -3 + cy
        ny(2) = -3 + cy
        ny(3) = 3 + cy
        ny(4) = 3 + cy
        '=========================================
        For i As Integer = 1 To 4
            ' Rotating by the segment angle plus 90 makes the strokes cross the segment. For
            ' example, a horizontal segment gives kaku 180, so the rotation is 270 and the strokes
            ' stand vertical at cx±3.
            hikaku = Tenkaiten(cx, cy, nx(i), ny(i), kaku + 90)
            nx2(i) = hikaku(1)
            ny2(i) = hikaku(2)
        Next

        g.DrawLine(pen2b, nx2(1), ny2(1), nx2(2), ny2(2))
        g.DrawLine(pen2b, nx2(3), ny2(3), nx2(4), ny2(4))

    End Sub


    ''' <summary>
    ''' Draws two tick strokes on a circle of radius rr at the mean of an1 and an2. The strokes lie
    ''' along the radius, cross the arc and are 6 px apart. Unlike KoEkigo, this draws on g4.
    ''' </summary>
    Sub GKoEkigo(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)
        Dim nx(4), ny(4), nx2(4), ny2(4) As Integer
        Dim kaku As Single
        Dim hikaku(2) As Integer

        ' The template sits at angle 0, on the point (cx+rr, cy), with each stroke spanning 8 px
        ' inside and outside the circle.
        nx(1) = cx + rr - 8
        nx(2) = cx + rr + 8
        nx(3) = cx + rr - 8
        nx(4) = cx + rr + 8
        ny(1) = cy - 3
        ny(2) = cy - 3
        ny(3) = cy + 3
        ny(4) = cy + 3

        '=========================================
        For i As Integer = 1 To 4
            ' Turns the template to the mean angle. For example, an1 0 and an2 90 put the strokes
            ' at 45°.
            hikaku = Tenkaiten(cx, cy, nx(i), ny(i), (an1 + an2) / 2)
            nx2(i) = hikaku(1)
            ny2(i) = hikaku(2)
        Next

        g4.DrawLine(pen2b, nx2(1), ny2(1), nx2(2), ny2(2))
        g4.DrawLine(pen2b, nx2(3), ny2(3), nx2(4), ny2(4))

    End Sub

    ''' <summary>
    ''' Identical to GKoEkigo except that it draws on g.
    ''' </summary>
    Sub KoEkigo(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)
        Dim nx(4), ny(4), nx2(4), ny2(4) As Integer
        Dim kaku As Single
        Dim hikaku(2) As Integer

        nx(1) = cx + rr - 8
        nx(2) = cx + rr + 8
        nx(3) = cx + rr - 8
        nx(4) = cx + rr + 8
        ny(1) = cy - 3
        ny(2) = cy - 3
        ny(3) = cy + 3
        ny(4) = cy + 3

        '=========================================
        For i As Integer = 1 To 4
            hikaku = Tenkaiten(cx, cy, nx(i), ny(i), (an1 + an2) / 2)
            nx2(i) = hikaku(1)
            ny2(i) = hikaku(2)
        Next

        g.DrawLine(pen2b, nx2(1), ny2(1), nx2(2), ny2(2))
        g.DrawLine(pen2b, nx2(3), ny2(3), nx2(4), ny2(4))

    End Sub

    ''' <summary>
    ''' A single tick stroke along the radius at the mean angle, centred on the circle of radius rr.
    ''' </summary>
    Sub KoEkigo1(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)
        Dim nx(2), ny(2), nx2(2), ny2(2) As Integer
        Dim kaku As Single
        Dim hikaku(2) As Integer

        nx(1) = cx + rr - 8
        nx(2) = cx + rr + 8

        ny(1) = cy
        ny(2) = cy
        '=========================================
        For i As Integer = 1 To 2
            hikaku = Tenkaiten(cx, cy, nx(i), ny(i), (an1 + an2) / 2)
            nx2(i) = hikaku(1)
            ny2(i) = hikaku(2)
        Next

        g.DrawLine(pen2b, nx2(1), ny2(1), nx2(2), ny2(2))

    End Sub

End Class
