Partial Public Class Form21
    Inherits Form

    ''' <summary>
    ''' Draws st onto g3 one character at a time, starting at (xx, yy). It wraps lines and turns
    ''' marker characters into maths layout. Spans between paired &amp;, @ or ¢ are drawn as a unit.
    ''' A #num/den# span becomes a fraction. ~ and ^ draw 3 and 2 in fntt, and Æ draws a plus above
    ''' a minus. aaa is the pixel offset within the current line. rr is a width count where most
    ''' characters add 1 and wide ones add 2. su sets the wrap limit.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim aaa, rr As Integer
        ' Vertical distance in pixels between wrapped lines.
        Dim yos As Integer = 40
        Dim jk As Integer
        Dim so As Integer
        ' Shifts everything down 12 px, so the fraction branch, which draws numerators at yy - 12,
        ' lands on the caller's y while ordinary text sits 12 px lower.
        yy = 12 + yy
        aaa = 0 : rr = 0
        Dim i, ki, k2 As Integer
        Dim h1, h2 As String
        ' The loop count is fixed at the original length, and every pass removes the first
        ' character of st at its end. Branches that consume a whole marked span therefore pad st
        ' with spaces, so later passes still have a character to remove (Remove on an empty string
        ' would throw).
        For i = 1 To st.Length
            ' Lowercase Latin letters use fntcc, raised 6 px. m and w are given a wider advance.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + aaa, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    aaa = aaa + 22
                Else
                    aaa = aaa + 15
                End If
                rr = rr + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + aaa + 3, yy)
                    aaa = aaa + 12
                    rr = rr + 1
                Else
                    ' &text& draws a radical sign followed by text. The closing marker must be
                    ' present, because IndexOf returning -1 would make Strings.Left throw.
                    If Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) & "   "
                        jk = st.IndexOf("&")
                        h1 = Strings.Left(st, jk)

                        h2 = ""
                        For jjk = 1 To h1.Length + 2
                            h2 = h2 & " "
                        Next
                        ' Leaves the closing & as the first character, so the Remove at the end of
                        ' the pass drops it.
                        st = st.Remove(0, jk) & h2
                        g3.DrawString("√", fnt, Brushes.Black, xx + aaa + 3, yy)
                        g3.DrawString(h1, fnt, Brushes.Black, xx + aaa + 3 + 19, yy)
                        ' Example: for &2&, the radical sits at +3 and "2" at +22. aaa advances 16
                        ' + 24 = 40, and the bar below covers the last 16 px, which is the span
                        ' holding the "2".
                        aaa = aaa + h1.Length * 16 + 24
                        rr = rr + h1.Length + 1
                        g3.DrawLine(pen1b, xx + aaa - h1.Length * 16, yy + 1, xx + aaa, yy + 1)
                    Else
                        ' @text@ draws the enclosed text as one block at 16 px per character, with
                        ' no extra mark.
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) & "   "
                            jk = st.IndexOf("@")
                            h1 = Strings.Left(st, jk)
                            h2 = ""
                            For jjk = 1 To h1.Length + 2
                                h2 = h2 & " "
                            Next
                            st = st.Remove(0, jk) & h2
                            g3.DrawString(h1, fnt, Brushes.Black, xx + aaa + 3, yy)
                            aaa = aaa + h1.Length * 16
                            rr = rr + h1.Length
                        Else
                            ' ¢text¢ draws the text and then an arc over it.
                            If Strings.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) & "   "
                                jk = st.IndexOf("¢")
                                h1 = Strings.Left(st, jk)
                                h2 = ""
                                For jjk = 1 To h1.Length + 2
                                    h2 = h2 & " "
                                Next
                                st = st.Remove(0, jk) & h2
                                g3.DrawString(h1, fnt, Brushes.Black, xx + aaa + 3, yy)
                                aaa = aaa + h1.Length * 16
                                rr = rr + h1.Length
                                ' The arc is 24 by 10 px and sweeps 170 degrees clockwise from
                                ' 185. That covers the upper half of the ellipse, centred near the
                                ' middle of h1.
                                g3.DrawArc(pen1b, xx + aaa - h1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                            Else
                                ' Stacks a plus at yy - 2 above a minus at yy + 8 in one 17 px
                                ' cell.
                                If Strings.Left(st, 1) = "Æ" Then
                                    g3.DrawString("+", fnt, Brushes.Black, xx + aaa + 3, yy - 2)
                                    g3.DrawString("-", fnt, Brushes.Black, xx + aaa + 3, yy + 8)
                                    aaa = aaa + 17
                                    rr = rr + 1
                                Else
                                    If Strings.Left(st, 1) = "^" Then
                                        g3.DrawString("2", fntt, Brushes.Black, xx + aaa + 3, yy)
                                        aaa = aaa + 12
                                        rr = rr + 1
                                    Else
                                        ' #num/den# is read as a fraction. h1 is the text before
                                        ' "/" and h2 the text up to the closing #. Both markers
                                        ' must be present for the IndexOf calls to succeed.
                                        If Strings.Left(st, 1) = "#" Then
                                            st = st.Remove(0, 1) & " "
                                            jk = st.IndexOf("/")
                                            h1 = Strings.Left(st, jk)
                                            st = st.Remove(0, jk + 1) & "   　  "
                                            jk = st.IndexOf("#")
                                            h2 = Strings.Left(st, jk)
                                            ' The extra spaces (some full-width) keep st long
                                            ' enough for the remaining passes. st now starts with
                                            ' the closing #, which the end-of-pass Remove drops.
                                            st = st.Remove(0, jk) & "    　 " & Space(h1.Length + h2.Length)
                                            ' Degenerate fractions draw no bar. #0/5# draws only
                                            ' "0", and #3/1# draws only "3".
                                            If h1 = "0" Then
                                                g3.DrawString("0", fnt, Brushes.Black, xx + aaa, yy)
                                                aaa = aaa + 15
                                                rr = rr + 1
                                            Else
                                                If h2 = "1" Then
                                                    g3.DrawString(h1, fnt, Brushes.Black, xx + aaa, yy)
                                                    aaa = aaa + h1.Length * 15
                                                    rr = rr + h1.ToString.Length
                                                Else
                                                    If h1.ToString.Length < h2.ToString.Length Then
                                                        ' A shorter numerator is centred over the
                                                        ' denominator at 7 px per missing character.
                                                        ' Example: #1/12# gives jk = 7 and k2 = 2*13 + 5 =
                                                        ' 31. The bar then runs from +5 to +43 at the
                                                        ' caller's y + 13, and aaa advances 43.
                                                        jk = (h2.ToString.Length - h1.ToString.Length) * 7
                                                        If h1 = "x" Then
                                                            g3.DrawString(h1.ToString, fntcc, Brushes.Black, xx + aaa + 5 + jk, yy - 12 - 5)
                                                        Else
                                                            g3.DrawString(h1.ToString, fnt, Brushes.Black, xx + aaa + 5 + jk, yy - 12)
                                                        End If
                                                        If h2 = "x" Then
                                                            g3.DrawString(h2.ToString, fntcc, Brushes.Black, xx + aaa + 5, 23 + yy - 12 - 5)
                                                        Else
                                                            g3.DrawString(h2.ToString, fnt, Brushes.Black, xx + aaa + 5, 23 + yy - 12)
                                                        End If
                                                        ' The bar length follows the longer part, here the
                                                        ' denominator, at 13 px per character.
                                                        k2 = h2.ToString.Length * 13 + 5
                                                        g3.DrawLine(pen1b, xx + aaa + 5, 25 + yy - 12, xx + aaa + k2 + 7, 25 + yy - 12)
                                                        aaa = aaa + k2 + 7 + 5
                                                        rr = rr + h2.ToString.Length + 1
                                                    Else
                                                        ' Equal lengths also come here. The numerator is
                                                        ' laid out one character at a time so a radical
                                                        ' inside it can be drawn. jk now centres the
                                                        ' denominator under it.
                                                        jk = (h1.ToString.Length - h2.ToString.Length) * 7
                                                        ki = xx + aaa + 5
                                                        Dim haic As Integer = 0
                                                        Dim piri As Integer = 0
                                                        Dim keu As Integer = 0
                                                        Dim kei As Integer = 0
                                                        Dim ca As Integer = 0
                                                        ' Example: h1 = "√3+1" starting at X. √ sets piri =
                                                        ' X+20 and ki = X+17. "3" moves ki to X+31. "+"
                                                        ' moves ki to X+45 and sets ca = X+36. "1" ends at
                                                        ' ki = X+59. The radical bar then spans X+20 to
                                                        ' X+36, covering only the 3.
                                                        For mjj = 0 To h1.Length - 1
                                                            ' A radical widens the fraction by haic = 6 px,
                                                            ' shifts the denominator by kei = 2 px, and clears
                                                            ' ca. The bar therefore ends at the last + or -
                                                            ' after the most recent radical.
                                                            If h1.Substring(mjj, 1) = "√" Then
                                                                g3.DrawString("√", fnt, Brushes.Black, ki, yy - 12)
                                                                piri = ki + 15 + 5
                                                                ki = ki + 15 + 2
                                                                haic = 6
                                                                kei = 2
                                                                ca = 0
                                                            Else
                                                                If h1.Substring(mjj, 1) = "Æ" Then
                                                                    g3.DrawString("+", fnt, Brushes.Black, ki, yy - 14)
                                                                    g3.DrawString("-", fnt, Brushes.Black, ki, yy - 4)
                                                                    ki = ki + 14
                                                                Else
                                                                    g3.DrawString(h1.Substring(mjj, 1), fnt, Brushes.Black, ki, yy - 12)
                                                                    ki = ki + 14
                                                                End If
                                                                If haic = 6 Then
                                                                    If h1.Substring(mjj, 1) = "+" Or h1.Substring(mjj, 1) = "-" Then
                                                                        ca = ki + 5 - 14
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                        ' keu is the end of the numerator. The bar at yy -
                                                        ' 11 stops at ca when an operator followed the
                                                        ' radical, and otherwise runs to the end.
                                                        If haic = 6 Then
                                                            keu = ki + 5
                                                            If keu > ca And ca > 0 Then
                                                                g3.DrawLine(pen1b, piri, yy - 11, ca, yy - 11)
                                                            Else
                                                                g3.DrawLine(pen1b, piri, yy - 11, keu, yy - 11)
                                                            End If
                                                        End If
                                                        ' A denominator of exactly "x" uses fntcc raised 5
                                                        ' px, matching the lowercase-letter handling
                                                        ' elsewhere.
                                                        If h2 = "x" Then
                                                            g3.DrawString(h2.ToString, fntcc, Brushes.Black, xx + aaa + 5 + jk + kei, 23 + yy - 12 - 5)
                                                        Else
                                                            g3.DrawString(h2.ToString, fnt, Brushes.Black, xx + aaa + 5 + jk + kei, 23 + yy - 12)
                                                        End If
                                                        k2 = h1.ToString.Length * 13 + 5
                                                        g3.DrawLine(pen1b, xx + aaa + 5, 25 + yy - 12, xx + aaa + k2 + 7 + haic, 25 + yy - 12)
                                                        ' The advance includes haic, so a radical in the
                                                        ' numerator makes the fraction 6 px wider than a
                                                        ' plain one.
                                                        aaa = aaa + k2 + 7 + 5 + haic
                                                        rr = rr + h1.ToString.Length + 1
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' Any other character is drawn with fnt. Its advance
                                            ' depends on how LenB measures it.
                                            g3.DrawString(Strings.Left(st, 1), fnt,
                                                          Brushes.Black, xx + aaa, yy)
                                            ' Characters whose LenB equals their length advance 14
                                            ' px and count 1. Others count 2 and advance 28 px,
                                            ' except ° at 12 px.
                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                aaa = aaa + 14
                                                rr = rr + 1
                                            Else
                                                If Strings.Left(st, 1) = "°" Then
                                                    aaa = aaa + 12
                                                Else
                                                    aaa = aaa + 28
                                                End If
                                                rr = rr + 2
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' The line wraps when the width count reaches twice su or the pixel offset passes 27
            ' px per unit of su. Example: with su = 10, it wraps at rr = 20 or aaa > 270.
            If rr >= su * 2 Or aaa > 27 * su Then
                ' The current character has not been removed yet, so Mid(st, 2, 1) is the next
                ' one. A following comma or full stop is drawn at the end of this line instead of
                ' starting the next.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or
                    Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + aaa, yy)
                    ' Padding then removing makes the punctuation the first character, so the
                    ' end-of-pass Remove consumes it while st keeps its length.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                so = aaa
                rr = 0 : yy = yy + yos : aaa = 0
            End If
            st = st.Remove(0, 1)
        Next

    End Sub
    ''' <summary>
    ''' Returns the foot of the perpendicular from C to the line through A and B in xx(1) and xx(2);
    ''' xx(0) stays 0. kaku chooses the drawing on g. 0 draws nothing, 1 draws the perpendicular
    ''' from C, and 2 or 3 also add a 20 px right-angle mark on opposite sides.
    ''' </summary>
    Public Function twoone(ax As Integer, ay As Integer, bx As Integer, by As Integer, cx As Integer, cy As Integer, kaku As Integer) As Integer()
        Dim ABxy, ABhaba As Integer
        Dim xx(2) As Integer
        ' Squared length of AB, the common divisor. A and B must differ, or the divisor is zero.
        ABxy = ((ay - by) ^ 2 + (ax - bx) ^ 2)
        ABhaba = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx + (ax - bx) ^ 2 * cx
        ' Projects C onto AB. The quotient is rounded to Integer on assignment. Example: A(0,0),
        ' B(100,0), C(30,40) gives ABxy = 10000 and ABhaba = 300000, so x = 30 and y = 0.
        xx(1) = ABhaba / ABxy
        ' y is the y part of the same projection, so a vertical AB (ax = bx) needs no special case.
        xx(2) = ((cx - bx) * (ax - bx) * (ay - by) + (ax - bx) ^ 2 * by + (ay - by) ^ 2 * cy) / ABxy
        Dim kp As Single
        Dim hankei, p1, p2, p3, p4, p5, p6 As Integer
        Select Case kaku
            Case 0
            Case 1
                g.DrawLine(pen2b, cx, cy, xx(1), xx(2))
            Case 2

                g.DrawLine(pen2b, cx, cy, xx(1), xx(2))
                ' kp is the direction, in degrees, from the foot toward C.
                kp = Math.Atan2(cy - xx(2), cx - xx(1)) / Math.PI * 180
                hankei = 20
                p1 = (xx(1) + hankei * Math.Cos(kp / 180 * Math.PI))
                p2 = (xx(2) + hankei * Math.Sin(kp / 180 * Math.PI))
                ' p1,p2 is 20 px along the perpendicular and p3,p4 is 20 px turned by +90 degrees.
                ' p5,p6 is the far corner of the square, at 45 degrees and 20 × 1.41 px. Example:
                ' foot (100,100), C (100,50) gives kp = -90. The mark then joins (100,80)-(120,80)
                ' and (120,100)-(120,80).
                p3 = (hankei * Math.Cos((90 + kp) / 180 * Math.PI))
                p4 = (hankei * Math.Sin((90 + kp) / 180 * Math.PI))
                p3 = xx(1) + p3
                p4 = xx(2) + p4
                p5 = hankei * 1.41 * Math.Cos((kp + 45) / 180 * Math.PI)
                p6 = hankei * 1.41 * Math.Sin((kp + 45) / 180 * Math.PI)
                p5 = xx(1) + p5
                p6 = xx(2) + p6
                g.DrawLine(pen1b, p1, p2, p5, p6)
                g.DrawLine(pen1b, p3, p4, p5, p6)
            ' Same mark turned by -90 degrees, so the square sits on the other side of the
            ' perpendicular.
            Case 3
                g.DrawLine(pen2b, cx, cy, xx(1), xx(2))
                kp = Math.Atan2(cy - xx(2), cx - xx(1)) / Math.PI * 180
                hankei = 20
                p1 = (xx(1) + hankei * Math.Cos(kp / 180 * Math.PI))
                p2 = (xx(2) + hankei * Math.Sin(kp / 180 * Math.PI))
                p3 = (hankei * Math.Cos((-90 + kp) / 180 * Math.PI))
                p4 = (hankei * Math.Sin((-90 + kp) / 180 * Math.PI))
                p3 = xx(1) + p3
                p4 = xx(2) + p4
                p5 = hankei * 1.41 * Math.Cos((kp - 45) / 180 * Math.PI)
                p6 = hankei * 1.41 * Math.Sin((kp - 45) / 180 * Math.PI)
                p5 = xx(1) + p5
                p6 = xx(2) + p6
                g.DrawLine(pen1b, p1, p2, p5, p6)
                g.DrawLine(pen1b, p3, p4, p5, p6)
        End Select
        Return xx
    End Function
    ''' <summary>
    ''' Draws a curved bow from A to B on g with a label beyond its middle. syurui chooses which
    ''' side the bow bulges. bai &gt; 0 labels the rounded length divided by bai, otherwise the
    ''' label is sh. sen appends "cm".
    ''' </summary>
    Public Sub senho3(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean)
        Dim kp As Single
        Dim p1, p2 As Single
        Dim sg, h1 As String
        ' Direction from A to B in degrees. Positive offsets from it turn clockwise on screen,
        ' because y grows downward.
        kp = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim cyo, p11, p22, p33, p44, p55, p66, p77, p88, p99 As Integer
        Dim p111, p222, p333, p444, p555, p666, p777, p888, p999 As Integer
        Dim bun1, bun2, bun3, ki As Integer
        ' Length of AB, rounded to Integer. The curve's control points sit at 1/7, 2/7 and 3/7 of
        ' it from each end.
        cyo = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        bun1 = cyo / 7
        bun2 = cyo * 2 / 7
        bun3 = cyo * 3 / 7
        ' Offset angles that shrink as AB grows, so the bulge stays roughly 80 to 110 px high.
        ' Example: for cyo = 140, p1 is about 29.7 degrees and p2 about 38.2 degrees.
        p1 = Math.Abs(Math.Atan2(80, cyo) * 180 / Math.PI)
        p2 = Math.Abs(Math.Atan2(110, cyo) * 180 / Math.PI)
        ' syurui = 1 adds the offsets and any other value subtracts them. Points from A turn by
        ' 1.3, 1.2 and 1.0 × p1 as they move inward, and the points from B mirror them.
        If syurui = 1 Then
            p11 = ax + bun1 * Math.Cos((kp + p1 * 1.3) / 180 * Math.PI)
            p111 = ay + bun1 * Math.Sin((kp + p1 * 1.3) / 180 * Math.PI)
            p22 = ax + bun2 * Math.Cos((kp + p1 * 1.2) / 180 * Math.PI)
            p222 = ay + bun2 * Math.Sin((kp + p1 * 1.2) / 180 * Math.PI)
            p33 = ax + bun3 * Math.Cos((kp + p1 * 1) / 180 * Math.PI)
            p333 = ay + bun3 * Math.Sin((kp + p1 * 1) / 180 * Math.PI)
            ' Points measured back from B use kp + 180, so the curve is symmetric about the middle
            ' of AB.
            p44 = bx + bun3 * Math.Cos((180 + kp - p1 * 1) / 180 * Math.PI)
            p444 = by + bun3 * Math.Sin((180 + kp - p1 * 1) / 180 * Math.PI)
            p55 = bx + bun2 * Math.Cos((180 + kp - p1 * 1.2) / 180 * Math.PI)
            p555 = by + bun2 * Math.Sin((180 + kp - p1 * 1.2) / 180 * Math.PI)
            p66 = bx + bun1 * Math.Cos((180 + kp - p1 * 1.3) / 180 * Math.PI)
            p666 = by + bun1 * Math.Sin((180 + kp - p1 * 1.3) / 180 * Math.PI)
            p77 = ax + bun3 * Math.Cos((kp + p2 * 1) / 180 * Math.PI)
            p777 = ay + bun3 * Math.Sin((kp + p2 * 1) / 180 * Math.PI)
            p88 = bx + bun3 * Math.Cos((180 + kp - p2 * 1) / 180 * Math.PI)
            p888 = by + bun3 * Math.Sin((180 + kp - p2 * 1) / 180 * Math.PI)
        Else
            p11 = ax + bun1 * Math.Cos((kp - p1 * 1.3) / 180 * Math.PI)
            p111 = ay + bun1 * Math.Sin((kp - p1 * 1.3) / 180 * Math.PI)
            p22 = ax + bun2 * Math.Cos((kp - p1 * 1.2) / 180 * Math.PI)
            p222 = ay + bun2 * Math.Sin((kp - p1 * 1.2) / 180 * Math.PI)
            p33 = ax + bun3 * Math.Cos((kp - p1 * 1) / 180 * Math.PI)
            p333 = ay + bun3 * Math.Sin((kp - p1 * 1) / 180 * Math.PI)
            p44 = bx + bun3 * Math.Cos((180 + kp + p1 * 1) / 180 * Math.PI)
            p444 = by + bun3 * Math.Sin((180 + kp + p1 * 1) / 180 * Math.PI)
            p55 = bx + bun2 * Math.Cos((180 + kp + p1 * 1.2) / 180 * Math.PI)
            p555 = by + bun2 * Math.Sin((180 + kp + p1 * 1.2) / 180 * Math.PI)
            p66 = bx + bun1 * Math.Cos((180 + kp + p1 * 1.3) / 180 * Math.PI)
            p666 = by + bun1 * Math.Sin((180 + kp + p1 * 1.3) / 180 * Math.PI)
            p77 = ax + bun3 * Math.Cos((kp - p2 * 1) / 180 * Math.PI)
            p777 = ay + bun3 * Math.Sin((kp - p2 * 1) / 180 * Math.PI)
            p88 = bx + bun3 * Math.Cos((180 + kp + p2 * 1) / 180 * Math.PI)
            p888 = by + bun3 * Math.Sin((180 + kp + p2 * 1) / 180 * Math.PI)
        End If
        ' The label anchor is the midpoint of two points offset by the larger angle p2, so it lies
        ' outside the curve. Example: A(0,0), B(140,0), syurui = 1 gives (70,37). The curve's
        ' nearest control point there is about (52,30).
        p99 = (p77 + p88) / 2
        p999 = (p777 + p888) / 2


        sg = ""
        If bai <= 0 Then
            h1 = sh
            If sen Then sg = "cm"
            h1 = h1 & sg
            ' Centres the label at an estimated 15 px per character.
            ki = h1.Length / 2 * 15
            ' Under binary string comparison, this range holds labels starting with a lowercase
            ' letter. Those use fntcc, 8 px higher.
            If h1 >= "a" And h1 < "{" Then
                g.DrawString(h1, fntcc, Brushes.Black, p99 - ki, p999 - 20)
            Else
                g.DrawString(h1, fnt1, Brushes.Black, p99 - ki, p999 - 12)
            End If
        Else
            ' Math.Round uses banker's rounding. Example: cyo = 250 and bai = 20 give 12.5, which
            ' becomes "12", or "12cm" when sen is set.
            h1 = Math.Round(cyo / bai).ToString
            If sen Then sg = "cm"
            h1 = h1 & sg
            ki = h1.Length / 2 * 15
            If h1 >= "a" And h1 < "{" Then
                g.DrawString(h1, fntcc, Brushes.Black, p99 - ki, p999 - 20)
            Else
                g.DrawString(h1, fnt1, Brushes.Black, p99 - ki, p999 - 12)
            End If
        End If
        Dim A As New Point(ax, ay)
        Dim B As New Point(p11, p111)
        Dim C As New Point(p22, p222)
        Dim p5555 As New Point(p33, p333)
        Dim p6666 As New Point(p44, p444)

        Dim p7777 As New Point(p55, p555)
        Dim p8888 As New Point(p66, p666)
        Dim p9999 As New Point(bx, by)
        ' The curve passes through A, the six offset points and B, in that order.
        Dim pt() As Point = {A, B, C, p5555, p6666, p7777, p8888, p9999}
        ' Tension 0.2 keeps the curve close to straight segments between the given points.
        g.DrawCurve(pen1b, pt, 0.2)

    End Sub

End Class
