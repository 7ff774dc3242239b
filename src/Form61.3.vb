Partial Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws st from (xx, yy+12) through g4 and wraps it by su. st is ByVal, so trimming and
    ''' padding never reach the caller's string. The loop makes exactly as many passes as st first
    ''' had characters, and each pass removes one leading character at its end. The opening markers
    ''' &amp;, @, ¢, £ and # need a matching closer later in st, because the IndexOf result goes
    ''' straight into Left.
    ''' </summary>
    Sub gyou4(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim db As Integer
        Dim d As Integer
        ' Line pitch: each wrap moves yy down by 40 pixels.
        Dim ml As Integer = 40
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim o As Integer
        Dim p As Integer
        Dim q As String
        Dim r As String
        Dim s As String
        Dim t As String
        Dim uu As Integer
        Dim x As Integer
        Dim u As Integer
        Dim v As Integer
        Dim w As Integer
        Dim z As Integer
        yy = 12 + yy
        ' db is the pixel offset from xx on the current line. d counts width units: 1 for narrow
        ' glyphs and 2 for wide ones. Both reset at each wrap.
        db = 0
        d = 0
        uu = st.Length
        ' uu is fixed before any trimming, so groups that take several characters in one pass must
        ' append spaces to leave enough characters for every later removal.
        For v = 1 To uu
            ' Lowercase letters are drawn in fntcc, 6 pixels higher. m and w advance 22 pixels and
            ' other letters 15; each counts one unit.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g4.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + db, yy - 6)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    db = db + 22
                Else : db = db + 15
                End If
                d = d + 1
                GoTo t10
            Else
                ' "~" draws a 3 in fntt that is 12 pixels wide. "^" further down does the same
                ' with a 2.
                If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                    g4.DrawString("3", fntt, Brushes.Black, xx + db + 3, yy)
                    db = db + 12
                    d = d + 1
                    GoTo t10
                End If
                ' &text& draws a radical, then the text under a line. For "&ab&xy": s = "ab" and
                ' st becomes "&xy" plus seven spaces. The end-of-pass removal takes the closing &,
                ' leaving "xy" and seven spaces, 9 characters for the 5 passes still due.
                If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                    st = st.Remove(0, 1) + "   "
                    x = st.IndexOf("&")
                    s = Microsoft.VisualBasic.Left(st, x)
                    t = ""
                    For u = 1 To (s.Length + 2)
                        t = t + " "
                    Next u
                    st = st.Remove(0, x) + t
                    g4.DrawString("√", fnt, Brushes.Black, xx + db + 3, yy)
                    g4.DrawString(s, fnt, Brushes.Black, xx + db + 3 + 19, yy)
                    ' The radical takes 24 pixels and each character 16. For s = "12", db grows by
                    ' 56 and the line covers the last 32 of them, running from 24 to 56 pixels
                    ' past the old offset.
                    db = db + s.Length * 16 + 24
                    d = d + s.Length + 1
                    g4.DrawLine(pen1b, xx + db - s.Length * 16, yy + 1, xx + db, yy + 1)
                    GoTo t10
                End If
                ' @text@ draws the enclosed text plainly at 16 pixels per character. The wrap
                ' check runs only after the whole group, so a group is never split across lines.
                If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                    st = st.Remove(0, 1) + "   "
                    x = st.IndexOf("@")
                    s = Microsoft.VisualBasic.Left(st, x)
                    t = ""
                    For u = 1 To (s.Length + 2)
                        t = t + " "
                    Next u
                    st = st.Remove(0, x) + t
                    g4.DrawString(s, fnt, Brushes.Black, xx + db + 3, yy)
                    db = db + s.Length * 16
                    d = d + s.Length
                    GoTo t10
                End If
                ' ¢text¢ draws the text with an arc above it. The start angle of 185 and sweep of
                ' 170 keep the arc to the upper half of its 10-pixel-high ellipse.
                If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                    st = st.Remove(0, 1) + "   "
                    x = st.IndexOf("¢")
                    s = Microsoft.VisualBasic.Left(st, x)
                    t = ""
                    For u = 1 To (s.Length + 2)
                        t = t + " "
                    Next u
                    st = st.Remove(0, x) + t
                    g4.DrawString(s, fnt, Brushes.Black, xx + db + 3, yy)
                    db = db + s.Length * 16
                    d = d + s.Length
                    ' Places the arc near the centre of the text. For two characters the ellipse
                    ' is 24 wide and starts 8 pixels past the old offset. For three characters it
                    ' is 40 wide and starts at old offset + 48 - 24 - 17 = +7.
                    If s.Length = 2 Then
                        g4.DrawArc(pen1b, xx + db - s.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g4.DrawArc(pen1b, xx + db - s.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                    End If
                    GoTo t10
                End If
                ' £text£ is drawn in fnti. Its width depends on how LenB(s) compares with
                ' s.Length.
                If Microsoft.VisualBasic.Left(st, 1) = "£" Then
                    st = st.Remove(0, 1) + "   "
                    x = st.IndexOf("£")
                    s = Microsoft.VisualBasic.Left(st, x)
                    t = ""
                    For u = 1 To (s.Length + 2)
                        t = t + " "
                    Next u
                    st = st.Remove(0, x) + t
                    g4.DrawString(s, fnti, Brushes.Black, xx + db + 3, yy)
                    ' When LenB equals the length, each character gets 32 pixels and one unit.
                    ' Otherwise the excess (LenB minus length) is counted at 32 pixels and the
                    ' rest at 14. Example: if LenB gives 5 for a 3-character s, db grows by 2*32 +
                    ' 1*14 = 78.
                    If s.Length = LenB(s) Then
                        db = db + s.Length * 32
                        d = d + s.Length
                    Else
                        db = db + (LenB(s) - s.Length) * 32 + (s.Length - (LenB(s) - s.Length)) * 14
                        ' "/" is floating division, so this adds excess plus half the rest, 2.5 in
                        ' the example above. VB converts that back to Integer by rounding, and
                        ' halves go to the nearest even number.
                        d = d + (LenB(s) - s.Length) + (s.Length - (LenB(s) - s.Length)) / 2
                    End If
                    GoTo t10
                End If
                ' "Æ" draws a plus with a minus 10 pixels below it, a stacked pair 17 pixels wide.
                If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                    g4.DrawString("+", fnt, Brushes.Black, xx + db + 3, yy - 2)
                    g4.DrawString("-", fnt, Brushes.Black, xx + db + 3, yy + 8)
                    db = db + 17
                    d = d + 1
                    GoTo t10
                End If
                If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                    g4.DrawString("2", fntt, Brushes.Black, xx + db + 3, yy)
                    db = db + 12
                    d = d + 1
                    GoTo t10
                End If
                ' #q/r# is a fraction: q is the text before "/" and r the text before the closing
                ' "#". The padding added here, one space, two runs containing an ideographic space
                ' (U+3000), and q.Length+r.Length more spaces, replaces the characters this single
                ' pass consumes.
                If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                    st = st.Remove(0, 1) + " "
                    x = st.IndexOf("/")
                    q = Microsoft.VisualBasic.Left(st, x)
                    st = st.Remove(0, x + 1) + "   　  "
                    x = st.IndexOf("#")
                    r = Microsoft.VisualBasic.Left(st, x)
                    st = st.Remove(0, x) + "    　 " + Space(q.Length + r.Length)
                    ' A numerator of "0" draws a lone 0 and ignores r.
                    If q = "0" Then
                        g4.DrawString("0", fnt, Brushes.Black, xx + db, yy)
                        db = db + 15
                        d = d + 1
                        GoTo t10
                    End If
                    ' A denominator of "1" draws the numerator inline at 15 pixels per character.
                    If r = "1" Then
                        g4.DrawString(q, fnt, Brushes.Black, xx + db, yy)
                        db = db + q.Length * 15
                        d = d + q.ToString.Length
                        GoTo t10
                    End If
                    ' The numerator is shorter, so it is centred with 7 pixels per missing
                    ' character. Example q = "1", r = "12": k = 7, the numerator sits 12 pixels
                    ' in, the bar spans 5 to 38 at yy+13, db grows by 43 and d by 3.
                    If q.ToString.Length < r.ToString.Length Then
                        k = (r.ToString.Length - q.ToString.Length) * 7
                        ' A lone x numerator is lifted 5 more pixels.
                        If q = "x" Then
                            g4.DrawString(q.ToString, fnt, Brushes.Black, xx + db + 5 + k, yy - 12 - 5)
                        Else
                            g4.DrawString(q.ToString, fnt, Brushes.Black, xx + db + 5 + k, yy - 12)
                        End If
                        g4.DrawString(r.ToString, fnt, Brushes.Black, xx + db + 5, 23 + yy - 12)
                        i = r.ToString.Length * 13 + 5
                        g4.DrawLine(pen1b, xx + db + 5, 25 + yy - 12, xx + db + i + 7, 25 + yy - 12)
                        db = db + i + 7 + 5
                        d = d + r.ToString.Length + 1
                    Else
                        ' The numerator is at least as long as the denominator. It is drawn glyph
                        ' by glyph from l, and the denominator moves right by 7 pixels per extra
                        ' numerator character.
                        k = (q.ToString.Length - r.ToString.Length) * 7
                        l = xx + db + 5
                        n = 0
                        o = 0
                        p = 0
                        w = 0
                        m = 0
                        For z = 0 To q.Length - 1
                            ' A radical starts an overline at o, just past its glyph. n = 6 widens
                            ' the bar and the advance, w = 2 nudges the denominator, and m is
                            ' cleared so only signs after the latest radical count.
                            If q.Substring(z, 1) = "√" Then
                                g4.DrawString("√", fnt, Brushes.Black, l, yy - 12)
                                o = l + 15 + 5
                                l = l + 15 + 2
                                n = 6
                                w = 2
                                m = 0
                            ElseIf q.Substring(z, 1) = "Æ" Then
                                g4.DrawString("+", fnt, Brushes.Black, l, yy - 14)
                                g4.DrawString("-", fnt, Brushes.Black, l, yy - 4)
                                l = l + 14
                            Else
                                g4.DrawString(q.Substring(z, 1), fnt, Brushes.Black, l, yy - 12)
                                l = l + 14
                            End If
                            ' After a radical, each + or - sets m to its glyph's x plus 5, so m
                            ' ends on the last such sign.
                            If n = 6 Then
                                If q.Substring(z, 1) = "+" Or q.Substring(z, 1) = "-" Then m = l + 5 - 14
                            End If
                        Next
                        ' The overline stops at the last sign if there is one. For "√3+1" from L:
                        ' o = L+20, the + is drawn at L+31 so m = L+36, p = L+64, and the line
                        ' runs from L+20 to L+36, over the 3 only.
                        If n = 6 Then
                            p = l + 5
                            If p > m And m > 0 Then
                                g4.DrawLine(pen1b, o, yy - 11, m, yy - 11)
                            Else
                                g4.DrawLine(pen1b, o, yy - 11, p, yy - 11)
                            End If
                        End If
                        ' Denominators x, 2x and 3x draw the x in fntcc, lifted 5 pixels. Any
                        ' coefficient is drawn in fnt 15 pixels to its left.
                        If r = "x" Then
                            g4.DrawString(r.ToString, fntcc, Brushes.Black, xx + db + 5 + k + w, 23 + yy - 12 - 5)
                        ElseIf r = "2x" Then
                            g4.DrawString("2", fnt, Brushes.Black, xx + db + 5 + k + w, 23 + yy - 12)
                            g4.DrawString("x", fntcc, Brushes.Black, xx + db + 5 + k + w + 15, 23 + yy - 12 - 5)
                        ElseIf r = "3x" Then
                            g4.DrawString("3", fnt, Brushes.Black, xx + db + 5 + k + w, 23 + yy - 12)
                            g4.DrawString("x", fntcc, Brushes.Black, xx + db + 5 + k + w + 15, 23 + yy - 12 - 5)
                        Else
                            g4.DrawString(r.ToString, fnt, Brushes.Black, xx + db + 5 + k + w, 23 + yy - 12)
                        End If
                        ' The bar length comes from the numerator length. For q = "√3+1", i = 57,
                        ' the bar ends at 57+7+6 = 70, db grows by 75 and d by 5.
                        i = q.ToString.Length * 13 + 5
                        g4.DrawLine(pen1b, xx + db + 5, 25 + yy - 12, xx + db + i + 7 + n, 25 + yy - 12)
                        db = db + i + 7 + 5 + n
                        d = d + q.ToString.Length + 1
                    End If
                    GoTo t10
                End If
                ' Any other character is drawn in fnt. It takes 14 pixels and one unit when its
                ' LenB equals its length; otherwise it takes two units, with "°" at 12 pixels and
                ' the rest at 28.
                g4.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + db, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    db = db + 14
                    d = d + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        db = db + 12
                    Else
                        db = db + 28
                    End If
                    d = d + 2
                End If
t10:
            End If
            ' Wrap test after every pass. With su = 20, a break comes once d reaches 40 or db
            ' passes 540. A wide group can overrun before this fires.
            If d >= su * 2 Or db > 27 * su Then
                ' Mid(st, 2, 1) is the character after the one just drawn, which is still at the
                ' front. A following stop or comma is hung at the end of this line instead of
                ' opening the next one.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or
                    Mid(st, 2, 1) = "｡" Then
                    g4.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + db, yy)
                    ' Appending a space and dropping the front character, then removing again at
                    ' the end of the pass, uses up both characters and keeps the count for the
                    ' remaining passes.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                i = db
                d = 0
                ' The next line starts 40 pixels lower, back at xx.
                yy = yy + ml
                db = 0
            End If
            ' Drops the character just handled, or the closing marker of a group.
            st = st.Remove(0, 1)
        Next v
    End Sub

    ''' <summary>
    ''' Same layout as gyou4, but every drawing call goes to g. A change to markers, widths or the
    ''' wrap rule must be made in both routines, or the two outputs will differ.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim db As Integer
        Dim d As Integer
        Dim ml As Integer = 40
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim o As Integer
        Dim p As Integer
        Dim q As String
        Dim r As String
        Dim s As String
        Dim t As String
        Dim uu As Integer
        Dim x As Integer
        Dim u As Integer
        Dim v As Integer
        Dim w As Integer
        Dim z As Integer
        ' The same 12-pixel shift, so numerators at yy-12 sit on the given line.
        yy = 12 + yy
        db = 0
        d = 0
        uu = st.Length
        ' The pass count comes from the untrimmed length; group padding must keep st at least one
        ' character long through the last pass.
        For v = 1 To uu
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + db, yy - 6)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    db = db + 22
                Else : db = db + 15
                End If
                d = d + 1
                GoTo t10
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                    g.DrawString("3", fntt, Brushes.Black, xx + db + 3, yy)
                    db = db + 12
                    d = d + 1
                    GoTo t10
                End If
                ' Like gyou4, the radical text's line is computed from db after it has grown, so
                ' it covers only the text and not the radical glyph.
                If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                    st = st.Remove(0, 1) + "   "
                    x = st.IndexOf("&")
                    s = Microsoft.VisualBasic.Left(st, x)
                    t = ""
                    For u = 1 To (s.Length + 2)
                        t = t + " "
                    Next u
                    st = st.Remove(0, x) + t
                    g.DrawString("√", fnt, Brushes.Black, xx + db + 3, yy)
                    g.DrawString(s, fnt, Brushes.Black, xx + db + 3 + 19, yy)
                    db = db + s.Length * 16 + 24
                    d = d + s.Length + 1
                    g.DrawLine(pen1b, xx + db - s.Length * 16, yy + 1, xx + db, yy + 1)
                    GoTo t10
                End If
                If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                    st = st.Remove(0, 1) + "   "
                    x = st.IndexOf("@")
                    s = Microsoft.VisualBasic.Left(st, x)
                    t = ""
                    For u = 1 To (s.Length + 2)
                        t = t + " "
                    Next u
                    st = st.Remove(0, x) + t
                    g.DrawString(s, fnt, Brushes.Black, xx + db + 3, yy)
                    db = db + s.Length * 16
                    d = d + s.Length
                    GoTo t10
                End If
                ' The arc is drawn after db has grown, so its x is worked back from the end of the
                ' text.
                If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                    st = st.Remove(0, 1) + "   "
                    x = st.IndexOf("¢")
                    s = Microsoft.VisualBasic.Left(st, x)
                    t = ""
                    For u = 1 To (s.Length + 2)
                        t = t + " "
                    Next u
                    st = st.Remove(0, x) + t
                    g.DrawString(s, fnt, Brushes.Black, xx + db + 3, yy)
                    db = db + s.Length * 16
                    d = d + s.Length
                    If s.Length = 2 Then
                        g.DrawArc(pen1b, xx + db - s.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g.DrawArc(pen1b, xx + db - s.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                    End If
                    GoTo t10
                End If
                If Microsoft.VisualBasic.Left(st, 1) = "£" Then
                    st = st.Remove(0, 1) + "   "
                    x = st.IndexOf("£")
                    s = Microsoft.VisualBasic.Left(st, x)
                    t = ""
                    For u = 1 To (s.Length + 2)
                        t = t + " "
                    Next u
                    st = st.Remove(0, x) + t
                    g.DrawString(s, fnti, Brushes.Black, xx + db + 3, yy)
                    If s.Length = LenB(s) Then
                        db = db + s.Length * 32
                        d = d + s.Length
                    Else
                        db = db + (LenB(s) - s.Length) * 32 + (s.Length - (LenB(s) - s.Length)) * 14
                        ' As in gyou4, this sum is rounded on conversion to Integer, halves to
                        ' even.
                        d = d + (LenB(s) - s.Length) + (s.Length - (LenB(s) - s.Length)) / 2
                    End If
                    GoTo t10
                End If
                If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                    g.DrawString("+", fnt, Brushes.Black, xx + db + 3, yy - 2)
                    g.DrawString("-", fnt, Brushes.Black, xx + db + 3, yy + 8)
                    db = db + 17
                    d = d + 1
                    GoTo t10
                End If
                If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                    g.DrawString("2", fntt, Brushes.Black, xx + db + 3, yy)
                    db = db + 12
                    d = d + 1
                    GoTo t10
                End If
                ' q and r are read with IndexOf. A "/" missing before the closing "#" makes the
                ' parse fail.
                If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                    st = st.Remove(0, 1) + " "
                    x = st.IndexOf("/")
                    q = Microsoft.VisualBasic.Left(st, x)
                    st = st.Remove(0, x + 1) + "   　  "
                    x = st.IndexOf("#")
                    r = Microsoft.VisualBasic.Left(st, x)
                    st = st.Remove(0, x) + "    　 " + Space(q.Length + r.Length)
                    If q = "0" Then
                        g.DrawString("0", fnt, Brushes.Black, xx + db, yy)
                        db = db + 15
                        d = d + 1
                        GoTo t10
                    End If
                    If r = "1" Then
                        g.DrawString(q, fnt, Brushes.Black, xx + db, yy)
                        db = db + q.Length * 15
                        d = d + q.ToString.Length
                        GoTo t10
                    End If
                    ' The bar width comes from whichever of q and r is longer: r here, q in the
                    ' Else branch.
                    If q.ToString.Length < r.ToString.Length Then
                        k = (r.ToString.Length - q.ToString.Length) * 7
                        If q = "x" Then
                            g.DrawString(q.ToString, fnt, Brushes.Black, xx + db + 5 + k, yy - 12 - 5)
                        Else
                            g.DrawString(q.ToString, fnt, Brushes.Black, xx + db + 5 + k, yy - 12)
                        End If
                        g.DrawString(r.ToString, fnt, Brushes.Black, xx + db + 5, 23 + yy - 12)
                        i = r.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + db + 5, 25 + yy - 12, xx + db + i + 7, 25 + yy - 12)
                        db = db + i + 7 + 5
                        d = d + r.ToString.Length + 1
                    Else
                        k = (q.ToString.Length - r.ToString.Length) * 7
                        l = xx + db + 5
                        n = 0
                        o = 0
                        p = 0
                        w = 0
                        m = 0
                        ' l is an absolute x cursor, not an offset from xx, so o, m and p are
                        ' absolute too.
                        For z = 0 To q.Length - 1
                            If q.Substring(z, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, l, yy - 12)
                                o = l + 15 + 5
                                l = l + 15 + 2
                                n = 6
                                w = 2
                                m = 0
                            ElseIf q.Substring(z, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, l, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, l, yy - 4)
                                l = l + 14
                            Else
                                g.DrawString(q.Substring(z, 1), fnt, Brushes.Black, l, yy - 12)
                                l = l + 14
                            End If
                            If n = 6 Then
                                If q.Substring(z, 1) = "+" Or q.Substring(z, 1) = "-" Then m = l + 5 - 14
                            End If
                        Next
                        ' When no sign follows the latest radical, m stays 0 and the overline runs
                        ' to p, 5 pixels past the last numerator glyph.
                        If n = 6 Then
                            p = l + 5
                            If p > m And m > 0 Then
                                g.DrawLine(pen1b, o, yy - 11, m, yy - 11)
                            Else
                                g.DrawLine(pen1b, o, yy - 11, p, yy - 11)
                            End If
                        End If
                        If r = "x" Then
                            g.DrawString(r.ToString, fntcc, Brushes.Black, xx + db + 5 + k + w, 23 + yy - 12 - 5)
                        ElseIf r = "2x" Then
                            g.DrawString("2", fnt, Brushes.Black, xx + db + 5 + k + w, 23 + yy - 12)
                            g.DrawString("x", fntcc, Brushes.Black, xx + db + 5 + k + w + 15, 23 + yy - 12 - 5)
                        ElseIf r = "3x" Then
                            g.DrawString("3", fnt, Brushes.Black, xx + db + 5 + k + w, 23 + yy - 12)
                            g.DrawString("x", fntcc, Brushes.Black, xx + db + 5 + k + w + 15, 23 + yy - 12 - 5)
                        Else
                            g.DrawString(r.ToString, fnt, Brushes.Black, xx + db + 5 + k + w, 23 + yy - 12)
                        End If
                        i = q.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + db + 5, 25 + yy - 12, xx + db + i + 7 + n, 25 + yy - 12)
                        db = db + i + 7 + 5 + n
                        d = d + q.ToString.Length + 1
                    End If
                    GoTo t10
                End If
                ' The narrow or wide choice depends only on LenB of the single character.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + db, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    db = db + 14
                    d = d + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        db = db + 12
                    Else
                        db = db + 28
                    End If
                    d = d + 2
                End If
t10:
            End If
            ' d and db are checked together, so either many wide characters or a wide pixel run
            ' can end the line.
            If d >= su * 2 Or db > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or
                    Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + db, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                i = db
                d = 0
                yy = yy + ml
                db = 0
            End If
            ' Every pass, including group passes, removes exactly one leading character here.
            st = st.Remove(0, 1)
        Next v
    End Sub

End Class
