' Renders formatted math text and geometry marks for Form11 using graphics, fonts and pens kept on
' the form. gyou23 lays out a markup string on g3 one character at a time, tracking a pixel cursor
' and a width count and wrapping lines. twoone computes where a point's perpendicular meets a line
' and can draw that perpendicular with a right-angle mark on g. senho3 draws a bowed spline
' between two points on g and writes a length or text label beside it. The three methods share no
' state except those drawing objects, so they can be called in any order once g, g3, the fonts and
' the pens exist.
Imports System.Math

Partial Public Class Form11
    Inherits Form

    ''' <summary>
    ''' Draws st on g3 starting at (xx, yy + 12). Lowercase letters, "~" and "^" superscripts, "Æ"
    ''' plus-minus signs, paired "&amp;…&amp;" roots, "@…@" groups, "¢…¢" arcs and "#num/den#"
    ''' fractions each get their own drawing and width. x is the pixel advance on the current line,
    ''' and x2 counts width units. The line wraps 40 px down when x2 reaches su*2 or x passes 27*su.
    ''' st and yy are ByVal, so the trimming and line moves here stay local.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim mark As Integer = 40
        yy = 12 + yy
        Dim x, x2 As Integer
        Dim x1, x3, x4, x5, x6, x7, x8, x9, y1, y2 As Integer
        Dim st1, st2, st3, st4 As String
        x = 0
        x2 = 0
        ' The bound is read once, so the loop runs once per character of the original text, and
        ' every pass ends by removing st's first character. Branches that consume a whole tag in
        ' one pass append spaces so later passes still have a character to remove. Those spaces go
        ' to the tail, so they are reached only after all real text.
        For zzzz = 1 To st.Length
            ' Lowercase letters use fntcc and sit 6 px higher; "m" and "w" take 22 px, other
            ' letters 15 px, each one unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                x2 = x2 + 1
            Else
                ' "~" draws a small "3" in fntt taking 12 px and one unit, the same way "^" below
                ' draws a "2".
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                    x = x + 12
                    x2 = x2 + 1
                Else
                    ' After the opening "&" is dropped, x1 is the index of the closing "&", so st3
                    ' is the radicand. Removing it leaves that "&" in front for the pass-end
                    ' Remove. A missing closing "&" gives -1 and Strings.Left throws. Example
                    ' "&12&": x grows by 2*16+24 = 56, x2 by 3, and the overbar spans the last 32
                    ' px, which is over the radicand drawn 22 px past the old cursor.
                    If Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) + "   "
                        x1 = st.IndexOf("&")
                        st3 = Strings.Left(st, x1)
                        st4 = ""
                        For i As Integer = 1 To st3.Length + 2
                            st4 += " "
                        Next i
                        st = st.Remove(0, x1) + st4

                        g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                        g3.DrawString(st3, fnt, Brushes.Black, xx + x + 3 + 19, yy)
                        x = x + st3.Length * 16 + 24
                        x2 = x2 + st3.Length + 1
                        g3.DrawLine(pen1b, xx + x - st3.Length * 16, yy + 1, xx + x, yy + 1)
                    Else
                        ' "@body@" draws the body as one block with no extra glyph, 16 px and one
                        ' unit per character.
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) + "   "
                            x1 = st.IndexOf("@")
                            st3 = Strings.Left(st, x1)
                            st4 = ""
                            For i As Integer = 1 To st3.Length + 2
                                st4 += " "
                            Next i
                            st = st.Remove(0, x1) + st4

                            g3.DrawString(st3, fnt, Brushes.Black, xx + x + 3, yy)
                            x = x + st3.Length * 16
                            x2 = x2 + st3.Length
                        Else
                            ' "¢body¢" draws like "@", then the top half of a 24×10 ellipse (185°
                            ' sweeping 170°, GDI+ angles turning clockwise from +x). The arc's
                            ' left edge is len*8+8 px left of the new cursor, putting its centre
                            ' within a pixel of the body's centre; with one character the body
                            ' centre is at old+11 and the arc centre at old+12.
                            If Strings.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) + "   "
                                x1 = st.IndexOf("¢")
                                st3 = Strings.Left(st, x1)
                                st4 = ""
                                For i As Integer = 1 To st3.Length + 2
                                    st4 += " "
                                Next i
                                st = st.Remove(0, x1) + st4

                                g3.DrawString(st3, fnt, Brushes.Black, xx + x + 3, yy)
                                x = x + st3.Length * 16
                                x2 = x2 + st3.Length
                                g3.DrawArc(pen1b, xx + x - st3.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                            Else
                                ' "Æ" stacks "+" 2 px above and "-" 8 px below the line to make a
                                ' 17 px plus-minus sign.
                                If Strings.Left(st, 1) = "Æ" Then
                                    g3.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                                    g3.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                                    x = x + 17
                                    x2 = x2 + 1
                                Else
                                    If Strings.Left(st, 1) = "^" Then
                                        g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                                        x = x + 12
                                        x2 = x2 + 1
                                    Else
                                        ' The numerator runs to "/" and the denominator to the
                                        ' closing "#", which stays in front for the pass-end
                                        ' Remove; both delimiters must be present or IndexOf gives
                                        ' -1 and Strings.Left throws. A numerator of "0" prints
                                        ' only 0, and a denominator of "1" prints only the
                                        ' numerator.
                                        If Strings.Left(st, 1) = "#" Then
                                            st = st.Remove(0, 1) + " "
                                            x1 = st.IndexOf("/")
                                            st1 = Strings.Left(st, x1)
                                            ' A fraction removes "#", both parts and "/", then
                                            ' adds 13 padding characters plus one per character of
                                            ' the two parts, so its net change in length is 11.
                                            st = st.Remove(0, x1 + 1) + "   　  "
                                            x1 = st.IndexOf("#")
                                            st2 = Strings.Left(st, x1)
                                            st = st.Remove(0, x1) + "    　 " + Space(st1.Length + st2.Length)
                                            If st1 = "0" Then
                                                g3.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                                                x = x + 15
                                                x2 = x2 + 1
                                            ElseIf st2 = "1" Then
                                                g3.DrawString(st1, fnt, Brushes.Black, xx + x, yy)
                                                x = x + st1.Length * 15
                                                x2 = x2 + st1.ToString().Length
                                            Else
                                                ' A shorter numerator is shifted right 7 px per
                                                ' missing character to centre it over the
                                                ' denominator, which is drawn 23 px lower. Example
                                                ' "#1/12#": x3 = 7, the bar is x4 = 31 px, the
                                                ' cursor moves 43 px and x2 grows by 3.
                                                If st1.ToString().Length < st2.ToString().Length Then
                                                    x3 = (st2.ToString().Length - st1.ToString().Length) * 7
                                                    g3.DrawString(st1.ToString(), fnt, Brushes.Black, xx + x + 5 + x3, yy - 12)
                                                    g3.DrawString(st2.ToString(), fnt, Brushes.Black, xx + x + 5, 23 + yy - 12)
                                                    x4 = st2.ToString().Length * 13 + 5
                                                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + x4 + 7, 25 + yy - 12)
                                                    x = x + x4 + 7 + 5
                                                    x2 = x2 + st2.ToString().Length + 1
                                                Else
                                                    ' A numerator at least as long as the denominator is
                                                    ' drawn 14 px per character, so "√" and "Æ" inside
                                                    ' it can be handled; y1 is the running x position. A
                                                    ' "√" sets x7 where its overbar starts, widens the
                                                    ' fraction by x6 = 6 and shifts the denominator
                                                    ' right by x9 = 2. It also resets y2, so only signs
                                                    ' after the latest root count.
                                                    x3 = (st1.ToString().Length - st2.ToString().Length) * 7
                                                    y1 = xx + x + 5
                                                    x6 = 0
                                                    x7 = 0
                                                    x8 = 0
                                                    x9 = 0
                                                    y2 = 0
                                                    For i As Integer = 0 To st1.Length - 1
                                                        If st1.Substring(i, 1) = "√" Then
                                                            g3.DrawString("√", fnt, Brushes.Black, y1, yy - 12)
                                                            x7 = y1 + 15 + 5
                                                            y1 = y1 + 15 + 2
                                                            x6 = 6
                                                            x9 = 2
                                                            y2 = 0
                                                        ElseIf st1.Substring(i, 1) = "Æ" Then
                                                            g3.DrawString("+", fnt, Brushes.Black, y1, yy - 14)
                                                            g3.DrawString("-", fnt, Brushes.Black, y1, yy - 4)
                                                            y1 = y1 + 14
                                                        Else
                                                            g3.DrawString(st1.Substring(i, 1), fnt, Brushes.Black, y1, yy - 12)
                                                            y1 = y1 + 14
                                                        End If
                                                        ' After a root, each "+" or "-" sets y2 to 5 px into
                                                        ' that sign's cell, and the last such sign decides
                                                        ' where the overbar stops.
                                                        If x6 = 6 Then
                                                            If st1.Substring(i, 1) = "+" Or st1.Substring(i, 1) = "-" Then
                                                                y2 = y1 + 5 - 14
                                                            End If
                                                        End If
                                                    Next
                                                    ' Example "√3+1" with the root at s: the bar starts
                                                    ' at s+20, "+" is drawn at s+31 so y2 = s+36, and x8
                                                    ' = s+64. Because y2 is set and smaller, the overbar
                                                    ' covers only the "3".
                                                    If x6 = 6 Then
                                                        x8 = y1 + 5
                                                        If x8 > y2 And y2 > 0 Then
                                                            g3.DrawLine(pen1b, x7, yy - 11, y2, yy - 11)
                                                        Else
                                                            g3.DrawLine(pen1b, x7, yy - 11, x8, yy - 11)
                                                        End If
                                                    End If
                                                    g3.DrawString(st2.ToString(), fnt, Brushes.Black, xx + x + 5 + x3 + x9, 23 + yy - 12)
                                                    ' Bar width comes from the character count: 13 px
                                                    ' per numerator character plus 5, plus the root
                                                    ' widening x6.
                                                    x4 = st1.ToString().Length * 13 + 5
                                                    g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + x4 + 7 + x6, 25 + yy - 12)
                                                    x = x + x4 + 7 + 5 + x6
                                                    x2 = x2 + st1.ToString().Length + 1
                                                End If
                                            End If
                                        Else
                                            ' Any other character, including the tail padding
                                            ' spaces, is drawn in fnt.
                                            g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                                            ' When LenB equals the length, the character counts as
                                            ' one unit and 14 px. Otherwise it counts as two units
                                            ' and 28 px, except "°", which takes only 12 px.
                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                x = x + 14
                                                x2 = x2 + 1
                                            Else
                                                If Strings.Left(st, 1) = "°" Then
                                                    x = x + 12
                                                Else
                                                    x = x + 28
                                                End If
                                                x2 = x2 + 2
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Example su = 10 wraps after 20 units or past 270 px. Mid(st, 2, 1) is the next
            ' character, since the current one is still first. If it is a comma or full stop, it
            ' is drawn at the end of this line, and appending a space before removing one
            ' character keeps st long enough for the remaining passes.
            If x2 >= su * 2 Or x > 27 * su Then
                If Strings.Mid(st, 2, 1) = "。" Or Strings.Mid(st, 2, 1) = "，" Or Strings.Mid(st, 2, 1) = "," Or Strings.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Strings.Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                x1 = x
                x2 = 0
                yy = yy + mark
                x = 0
            End If
            ' Drops the character just handled, or the closing tag mark left in front by a tag
            ' branch.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Returns the foot H of the perpendicular from C to line AB in x(1) and x(2), with x(0) left
    ''' at 0. kaku chooses what is drawn on g: 0 nothing, 1 segment CH with pen2b, and 2 or 3 also a
    ''' 20 px right-angle mark at H on one side of CH or the other. H is rounded to Integer when
    ''' stored.
    ''' </summary>
    Function twoone(ax As Integer, ay As Integer, bx As Integer, by As Integer, cx As Integer, cy As Integer, kaku As Integer) As Integer()
        Dim a, AH As Integer
        Dim x(2) As Integer     ' 座標値返し
        ' a is the squared length of AB, and AH / a is B's x plus BC projected onto BA, expanded
        ' into one fraction. Example A = (0,0), B = (10,0), C = (4,5): a = 100, AH = 400, so H =
        ' (4,0).
        a = (ay - by) ^ 2 + (ax - bx) ^ 2

        AH = (cy - by) * (ay - by) * (ax - bx) + ((ay - by) ^ 2) * bx + ((ax - bx) ^ 2) * cx
        x(1) = AH / a
        ' H's y is the y part of the same projection, so AB may be vertical. A must differ from B
        ' for a to be nonzero.
        x(2) = ((cx - bx) * (ax - bx) * (ay - by) + ((ax - bx) ^ 2) * by + ((ay - by) ^ 2) * cy) / a ' 直線 AB 上の点 H の座標
        Select Case kaku '90度
            Case 0
            Case 1
                g.DrawLine(pen2b, cx, cy, x(1), x(2))
            Case 2
                g.DrawLine(pen2b, cx, cy, x(1), x(2))
                Dim ang As Single
                Dim x0, y0, x1, y1, x2, y2, x3, y3 As Integer
                ' ang is the direction from H toward C in degrees, converted back to radians for
                ' each Cos and Sin.
                ang = Math.Atan2(cy - x(2), cx - x(1)) / Math.PI * 180
                x0 = 20
                ' (x1, y1) lies 20 px from H along HC and (x2, y2) 20 px along ang+90. (x3, y3),
                ' at ang+45 and 20*1.41 px, is the far corner of a 20 px square, and the two lines
                ' draw its outer sides. With H = (0,0) and ang = 0 the points are (20,0), (0,20)
                ' and, after rounding, (20,20).
                x1 = x(1) + x0 * Math.Cos(ang / 180 * Math.PI)
                y1 = x(2) + x0 * Math.Sin(ang / 180 * Math.PI)
                x2 = x0 * Math.Cos((90 + ang) / 180 * Math.PI)
                y2 = x0 * Math.Sin((90 + ang) / 180 * Math.PI)
                x2 = x(1) + x2
                y2 = x(2) + y2
                x3 = x0 * 1.41 * Math.Cos((ang + 45) / 180 * Math.PI)
                y3 = x0 * 1.41 * Math.Sin((ang + 45) / 180 * Math.PI)
                x3 = x(1) + x3
                y3 = x(2) + y3
                g.DrawLine(pen1b, x1, y1, x3, y3)
                g.DrawLine(pen1b, x2, y2, x3, y3)

            Case 3
                g.DrawLine(pen2b, cx, cy, x(1), x(2))
                Dim ang As Single
                Dim x0, y0, x1, y1, x2, y2, x3, y3 As Integer
                ang = Math.Atan2(cy - x(2), cx - x(1)) / Math.PI * 180
                x0 = 20
                x1 = x(1) + x0 * Math.Cos(ang / 180 * Math.PI)
                y1 = x(2) + x0 * Math.Sin(ang / 180 * Math.PI)
                ' Mirrors case 2 with the leg at ang-90 and the corner at ang-45, so the square
                ' lies on the other side of CH.
                x2 = x0 * Math.Cos((-90 + ang) / 180 * Math.PI)
                y2 = x0 * Math.Sin((-90 + ang) / 180 * Math.PI)
                x2 = x(1) + x2
                y2 = x(2) + y2
                x3 = x0 * 1.41 * Math.Cos((ang - 45) / 180 * Math.PI)
                y3 = x0 * 1.41 * Math.Sin((ang - 45) / 180 * Math.PI)
                x3 = x(1) + x3
                y3 = x(2) + y3
                g.DrawLine(pen1b, x1, y1, x3, y3)
                g.DrawLine(pen1b, x2, y2, x3, y3)

        End Select
        Return x
    End Function
    '--------------------------- 線分のマーカー（矢印記号）-----------------------------------
    Sub senho3(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean)

        ' Draws a spline from A to B bowed to one side, with syurui = 1 choosing one side and any
        ' other value the other. It writes a label near the crest: sh when bai <= 0, otherwise the
        ' pixel length divided by bai and rounded, with "cm" appended when sen is True.
        Dim s2, s3 As Integer
        Dim s5, s6 As Single
        Dim kakudo2, orikaeshi As Single
        Dim A() As Point


        ' kakudo2 is the direction from A to B in degrees, in screen coordinates where y grows
        ' downward.
        kakudo2 = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI


        Dim ll, s1, se, sn As Integer
        ' ll is the length rounded to Integer, and s1, s2 and s3 are 1/7, 2/7 and 3/7 of it,
        ' measured from each end; for ll = 140 they are 20, 40 and 60.
        ll = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        s1 = ll / 7
        s2 = ll * 2 / 7
        s3 = ll * 3 / 7


        '--------------- s5, s6　:  s1とのなす角度（度数法） --------------------------
        s5 = Math.Abs(Math.Atan2(80, ll) * 180 / Math.PI)
        ' Both angles shrink as the segment grows, which keeps the bow height similar. For ll =
        ' 140, s5 ≈ 29.7° and the middle points sit about 30 px off the segment; for ll = 700 they
        ' sit about 34 px off. At ll = 0 both angles are 90° and every point collapses onto A.
        s6 = Math.Abs(Math.Atan2(110, ll) * 180 / Math.PI)

        Dim ox1, oy1, ox2, oy2, ox3, oy3, ox4, oy4, ox5, oy5, ox6, oy6, ox7, oy7, ox8, oy8 As Integer

        ' Angles at A are turned from AB's direction, and angles at B from the reverse direction
        ' (180 + kakudo2) with the opposite sign, so both halves bow to the same side; the else
        ' branch flips every sign. The 1.3 and 1.2 factors turn points nearer the ends more
        ' steeply; for ll = 140 the offsets are about 12, 23 and 30 px.
        If syurui = 1 Then
            ox1 = ax + s1 * Cos((kakudo2 + s5 * 1.3) / 180 * Math.PI)
            oy1 = ay + s1 * Sin((kakudo2 + s5 * 1.3) / 180 * Math.PI)

            ox2 = ax + s2 * Cos((kakudo2 + s5 * 1.2) / 180 * Math.PI)
            oy2 = ay + s2 * Sin((kakudo2 + s5 * 1.2) / 180 * Math.PI)


            ox3 = ax + s3 * Cos((kakudo2 + s5 * 1) / 180 * Math.PI)
            oy3 = ay + s3 * Sin((kakudo2 + s5 * 1) / 180 * Math.PI)

            ox4 = bx + s3 * Cos((180 + kakudo2 - s5 * 1) / 180 * Math.PI)
            oy4 = by + s3 * Sin((180 + kakudo2 - s5 * 1) / 180 * Math.PI)

            ox5 = bx + s2 * Cos((180 + kakudo2 - s5 * 1.2) / 180 * Math.PI)
            oy5 = by + s2 * Sin((180 + kakudo2 - s5 * 1.2) / 180 * Math.PI)

            ox6 = bx + s1 * Cos((180 + kakudo2 - s5 * 1.3) / 180 * Math.PI)
            oy6 = by + s1 * Sin((180 + kakudo2 - s5 * 1.3) / 180 * Math.PI)

            ox7 = ax + s3 * Cos((kakudo2 + s6 * 1) / 180 * Math.PI)
            oy7 = ay + s3 * Sin((kakudo2 + s6 * 1) / 180 * Math.PI)

            ox8 = bx + s3 * Cos((180 + kakudo2 - s6 * 1) / 180 * Math.PI)
            oy8 = by + s3 * Sin((180 + kakudo2 - s6 * 1) / 180 * Math.PI)

        Else
            ox1 = ax + s1 * Cos((kakudo2 - s5 * 1.3) / 180 * Math.PI)
            oy1 = ay + s1 * Sin((kakudo2 - s5 * 1.3) / 180 * Math.PI)

            ox2 = ax + s2 * Cos((kakudo2 - s5 * 1.2) / 180 * Math.PI)
            oy2 = ay + s2 * Sin((kakudo2 - s5 * 1.2) / 180 * Math.PI)

            ox3 = ax + s3 * Cos((kakudo2 - s5 * 1) / 180 * Math.PI)
            oy3 = ay + s3 * Sin((kakudo2 - s5 * 1) / 180 * Math.PI)

            ox4 = bx + s3 * Cos((180 + kakudo2 + s5 * 1) / 180 * Math.PI)
            oy4 = by + s3 * Sin((180 + kakudo2 + s5 * 1) / 180 * Math.PI)

            ox5 = bx + s2 * Cos((180 + kakudo2 + s5 * 1.2) / 180 * Math.PI)
            oy5 = by + s2 * Sin((180 + kakudo2 + s5 * 1.2) / 180 * Math.PI)

            ox6 = bx + s1 * Cos((180 + kakudo2 + s5 * 1.3) / 180 * Math.PI)
            oy6 = by + s1 * Sin((180 + kakudo2 + s5 * 1.3) / 180 * Math.PI)

            ox7 = ax + s3 * Cos((kakudo2 - s6 * 1) / 180 * Math.PI)
            oy7 = ay + s3 * Sin((kakudo2 - s6 * 1) / 180 * Math.PI)

            ox8 = bx + s3 * Cos((180 + kakudo2 + s6 * 1) / 180 * Math.PI)
            oy8 = by + s3 * Sin((180 + kakudo2 + s6 * 1) / 180 * Math.PI)

        End If

        ' Points 7 and 8 use the larger angle s6, so their midpoint (sn, se) lies beyond the
        ' crest; for ll = 140 it is about 37 px off the segment.
        sn = (ox7 + ox8) / 2
        se = (oy7 + oy8) / 2

        Dim mt, st As String

        st = ""

        If bai <= 0 Then
            mt = sh '中に書く字


            If sen Then st = "cm"
            mt = mt + st
            ' s2 is reused as half the label width, assuming 15 px per character, to centre the
            ' text on sn; "12cm" gives 30.
            s2 = mt.Length / 2 * 15

            ' Under binary string comparison this holds when the label starts with a lowercase
            ' letter, which is then drawn in fntcc 20 px up instead of fnt1 12 px up.
            If mt >= "a" And mt < "{" Then
                g.DrawString(mt, fntcc, Brushes.Black, sn - s2, se - 20) 'センチの表示　中心 横位置合わせ

            Else
                g.DrawString(mt, fnt1, Brushes.Black, sn - s2, se - 12) 'センチの表示　中心 横位置合わせ
            End If

        Else
            ' The pixel length is converted to units of bai pixels; ll = 140 with bai = 20 gives
            ' "7", or "7cm" with sen.
            mt = Math.Round(ll / bai).ToString()  'センチの表示　中心 横位置合わせ

            If sen Then st = "cm"
            mt = mt + st
            s2 = mt.Length / 2 * 15

            If mt >= "a" And mt < "{" Then
                g.DrawString(mt, fntcc, Brushes.Black, sn - s2, se - 20) 'センチの表示　中心 横位置合わせ

            Else
                g.DrawString(mt, fnt1, Brushes.Black, sn - s2, se - 12) 'センチの表示　中心 横位置合わせ
            End If

        End If


        Dim p0, p1, p2, p3, p4, p5, p6, p7 As Point
        p0 = New Point(ax, ay)
        p1 = New Point(ox1, oy1)
        p2 = New Point(ox2, oy2)
        p3 = New Point(ox3, oy3)
        p4 = New Point(ox4, oy4)
        p5 = New Point(ox5, oy5)
        p6 = New Point(ox6, oy6)
        p7 = New Point(bx, by)
        A = New Point(7) {p0, p1, p2, p3, p4, p5, p6, p7}  '座標0から　7まで

        ' The spline passes through all eight points from A to B. A tension of 0.2 keeps it close
        ' to the polyline through them.
        g.DrawCurve(pen1b, A, 0.2)   ' p0からp7まで　カーブ

    End Sub


End Class
