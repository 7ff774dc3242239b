Partial Public Class Form81
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Draws st from (xx, yy + 12) through gc and wraps when the unit count gg reaches su * 2 or
    ''' the pixel offset cc passes 27 * su; with su = 20 a line ends at 40 units or beyond 540 px.
    ''' xx, yy and st are ByVal, so the caller's values are untouched while yy steps down per line
    ''' and st is consumed from the front.
    ''' </summary>
    Sub gyouc(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim tb As Integer = 40 '行の間隔
        yy = 12 + yy
        ' cc is the pixel offset from xx within the current line; gg tracks the same progress in
        ' half-width units (narrow glyph 1, wide glyph 2) and is what the su * 2 limit tests.
        Dim cc As Integer = 0
        Dim gg As Integer = 0
        ' The bound is taken once from the original length, so there is one pass per original
        ' character; branches that swallow a whole marked group in one pass append spaces so later
        ' passes still have a character to remove and only draw blanks.
        For i As Integer = 1 To st.Length
            ' Lowercase a to z, by string comparison, are drawn in fntcc 6 px higher than other
            ' text; m and w advance 22 px instead of 15, but every letter counts one unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                gc.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + cc, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    cc += 15 + 7
                Else
                    cc += 15
                End If
                gg += 1
            Else
                ' ~ here and ^ below are never drawn themselves; each becomes a digit (3 or 2) in
                ' fntt, 3 px to the right, advancing 12 px.
                If Strings.Left(st, 1) = "~" Then
                    gc.DrawString("3", fntt, Brushes.Black, xx + cc + 3, yy)
                    cc += 12
                    gg += 1
                Else
                    ' &text& draws a root sign with the text 19 px after it. Removing the opening
                    ' & makes n the text length; after Remove(0, n) the closing & is left at the
                    ' front for the shared Remove at the bottom of the loop. With no closing &,
                    ' IndexOf returns -1 and Strings.Left throws.
                    If Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) & "   "
                        Dim n As Integer = st.IndexOf("&")
                        Dim tu As String = Strings.Left(st, n)
                        Dim sp As String = ""
                        ' These tu.Length + 2 spaces plus the three added above stand in for the
                        ' tu.Length + 2 characters this single pass consumed, so st stays
                        ' non-empty for the remaining passes.
                        For j As Integer = 1 To tu.Length + 2
                            sp += " "
                        Next
                        st = st.Remove(0, n) + sp
                        gc.DrawString("√", fnt, Brushes.Black, xx + cc + 3, yy)
                        gc.DrawString(tu, fnt, Brushes.Black, xx + cc + 3 + 19, yy)
                        cc += tu.Length * 16 + 24
                        gg += tu.Length + 1
                        ' Runs after cc has advanced, so xx + cc - tu.Length * 16 is where the
                        ' text part begins (old cc + 24) and the bar ends at the new cc; for "&5&"
                        ' cc grows by 40 and the bar covers the last 16 px.
                        gc.DrawLine(pen1b, xx + cc - tu.Length * 16, yy + 1, xx + cc, yy + 1)
                    Else
                        ' @text@ draws the text in fnt at 16 px per character. The whole group is
                        ' handled before the wrap test runs, so a group is never split across
                        ' lines.
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) & "   "
                            Dim n As Integer = st.IndexOf("@")
                            Dim tu As String = Strings.Left(st, n)
                            Dim sp As String = ""
                            For j As Integer = 1 To tu.Length + 2
                                sp += " "
                            Next
                            st = st.Remove(0, n) + sp
                            gc.DrawString(tu, fnt, Brushes.Black, xx + cc + 3, yy)
                            cc += tu.Length * 16
                            gg += tu.Length
                        Else
                            ' ¢text¢ draws the text with an arc over it: DrawArc starting at 185
                            ' degrees and sweeping 170 covers the upper half of a 10 px tall
                            ' ellipse whose top is at yy - 2.
                            If Strings.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) & "   "
                                Dim n As Integer = st.IndexOf("¢")
                                Dim tu As String = Strings.Left(st, n)
                                Dim sp As String = ""
                                For j As Integer = 1 To tu.Length + 2
                                    sp += " "
                                Next
                                st = st.Remove(0, n) + sp
                                gc.DrawString(tu, fnt, Brushes.Black, xx + cc + 3, yy)
                                cc += tu.Length * 16
                                gg += tu.Length
                                ' cc has already grown by 32 for two characters, so xx + cc - 16 -
                                ' 8 is old cc + 8 and the 24 px arc ends exactly at the new cc.
                                ' Any other length gets a fixed 40 px arc starting at cc -
                                ' tu.Length * 8 - 17; for three characters that is old cc + 7.
                                If tu.Length = 2 Then
                                    gc.DrawArc(pen1b, xx + cc - tu.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    gc.DrawArc(pen1b, xx + cc - tu.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' £text£ is drawn in fnti with its own widths: when LenB(tu)
                                ' equals tu.Length, each character takes 32 px and one unit.
                                If Strings.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) & "   "
                                    Dim n As Integer = st.IndexOf("£")
                                    Dim tu As String = Strings.Left(st, n)
                                    Dim sp As String = ""
                                    For j As Integer = 1 To tu.Length + 2
                                        sp += " "
                                    Next
                                    st = st.Remove(0, n) + sp
                                    gc.DrawString(tu, fnti, Brushes.Black, xx + cc + 3, yy)
                                    If tu.Length = LenB(tu) Then
                                        cc += tu.Length * 32
                                        gg += tu.Length
                                    Else
                                        ' With d = LenB(tu) - tu.Length, d characters' worth get
                                        ' 32 px and the other tu.Length - d get 14 px. For "ab"
                                        ' with LenB 3, d = 1 and cc grows by 46. The / on the gg
                                        ' line gives a Double, so the sum is converted back to
                                        ' Integer with rounding to even: 0 + 1.5 becomes 2.
                                        cc += (LenB(tu) - tu.Length) * 32 + (tu.Length - (LenB(tu) - tu.Length)) * 14
                                        gg += (LenB(tu) - tu.Length) + (tu.Length - (LenB(tu) - tu.Length)) / 2
                                    End If
                                Else
                                    ' Æ becomes a plus drawn above a minus, 10 px apart, in one 17
                                    ' px cell.
                                    If Strings.Left(st, 1) = "Æ" Then
                                        gc.DrawString("+", fnt, Brushes.Black, xx + cc + 3, yy - 2)
                                        gc.DrawString("-", fnt, Brushes.Black, xx + cc + 3, yy + 8)
                                        cc += 17
                                        gg += 1

                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            gc.DrawString("2", fntt, Brushes.Black, xx + cc + 3, yy)
                                            cc += 12
                                            gg += 1
                                        Else
                                            ' #num/den# is a fraction. st1 takes the text before
                                            ' /, and st0 the text up to the closing #, which is
                                            ' left at the front. The appended ordinary and
                                            ' full-width spaces plus Space(st1.Length +
                                            ' st0.Length) supply blanks for the passes this branch
                                            ' skips. Both / and the closing # are required, or a
                                            ' -1 index makes Strings.Left throw.
                                            If Strings.Left(st, 1) = "#" Then
                                                st = st.Remove(0, 1) & " "
                                                Dim n As Integer = st.IndexOf("/")
                                                Dim st1 As String = Strings.Left(st, n)
                                                st = st.Remove(0, n + 1) & "   　  "
                                                n = st.IndexOf("#")
                                                Dim st0 As String = Strings.Left(st, n)
                                                st = st.Remove(0, n) + "    　 " + Space(st1.Length + st0.Length)
                                                ' A numerator of "0" collapses to a plain 0, and a
                                                ' denominator of "1" to the numerator alone at 15 px
                                                ' per character; neither case draws a bar.
                                                If st1 = "0" Then
                                                    gc.DrawString("0", fnt, Brushes.Black, xx + cc, yy)
                                                    cc += 15
                                                    gg += 1
                                                Else
                                                    If st0 = "1" Then
                                                        gc.DrawString(st1, fnt, Brushes.Black, xx + cc, yy)
                                                        cc += st1.Length * 15
                                                        gg += st1.ToString.Length
                                                    Else
                                                        Dim w As Integer

                                                        If st1.ToString.Length < st0.ToString.Length Then '分母の桁数が大きい場合   1/10,  10/100
                                                            w = (st0.ToString.Length - st1.ToString.Length) * 7  '桁数の差によるずれ分


                                                            ' The numerator sits 12 px above the line's y (17 px
                                                            ' if it is "x"), moved right by w to centre it over
                                                            ' the longer denominator, which is drawn 11 px
                                                            ' below.
                                                            If st1 = "x" Then
                                                                gc.DrawString(st1.ToString, fnt, Brushes.Black, xx + cc + 5 + w, yy - 12 - 5)
                                                            Else
                                                                gc.DrawString(st1.ToString, fnt, Brushes.Black, xx + cc + 5 + w, yy - 12)
                                                            End If
                                                            gc.DrawString(st0.ToString, fnt, Brushes.Black, xx + cc + 5, 23 + yy - 12)  '分母 2つ目
                                                            ' Example 1/10: w = 7 and ww = 2 * 13 + 5 = 31. The
                                                            ' bar runs from cc + 5 to cc + 38 at yy + 13, then
                                                            ' cc grows by 43 and gg by 3.
                                                            Dim ww As Integer = st0.ToString.Length * 13 + 5
                                                            gc.DrawLine(pen1b, xx + cc + 5, 25 + yy - 12, xx + cc + ww + 7, 25 + yy - 12)
                                                            '分数の線
                                                            cc += ww + 7 + 5
                                                            gg += st0.ToString.Length + 1
                                                        Else
                                                            w = (st1.ToString.Length - st0.ToString.Length) * 7  '桁数の差によるずれ分
                                                            ' Here the denominator is centred instead. sx walks
                                                            ' across the numerator at 14 px per character. After
                                                            ' a √, vv marks where its bar starts, v = 6 widens
                                                            ' the whole fraction, pp = 2 nudges the denominator
                                                            ' right, and sq records where the bar must stop.
                                                            Dim sx, v, vv, sq, tt, pp As Integer
                                                            sx = xx + cc + 5
                                                            v = 0
                                                            vv = 0
                                                            sq = 0
                                                            tt = 0
                                                            pp = 0

                                                            For k As Integer = 0 To st1.Length - 1
                                                                ' A √ takes 17 px and its bar starts 20 px after the
                                                                ' sign. A later √ overwrites vv and clears sq, so
                                                                ' only the last root in the numerator gets a bar.
                                                                If st1.Substring(k, 1) = "√" Then
                                                                    gc.DrawString("√", fnt, Brushes.Black, sx, yy - 12)

                                                                    vv = sx + 15 + 5
                                                                    sx = sx + 15 + 2
                                                                    v = 6
                                                                    pp = 2
                                                                    sq = 0
                                                                Else
                                                                    If st1.Substring(k, 1) = "Æ" Then
                                                                        gc.DrawString("+", fnt, Brushes.Black, sx, yy - 14)
                                                                        gc.DrawString("-", fnt, Brushes.Black, sx, yy - 4)
                                                                        sx = sx + 14
                                                                    Else
                                                                        gc.DrawString(st1.Substring(k, 1), fnt, Brushes.Black, sx, yy - 12)
                                                                        sx = sx + 14
                                                                    End If
                                                                    ' Once a root has been seen, each + or - sets sq 5
                                                                    ' px into that sign, because sx has already moved 14
                                                                    ' px past it. The bar therefore ends at the last
                                                                    ' such sign after the root, and in "√3+1" the "+1"
                                                                    ' is left outside the bar.
                                                                    If v = 6 Then
                                                                        If st1.Substring(k, 1) = "+" Or st1.Substring(k, 1) = "-" Then
                                                                            sq = sx + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                            ' tt is the numerator's end. The bar stops at sq
                                                            ' only if a sign was recorded (sq > 0) before tt;
                                                            ' otherwise it runs to tt. For "√2" the bar spans
                                                            ' start + 20 to start + 36.
                                                            If v = 6 Then
                                                                tt = sx + 5  '分の終了点のxの値
                                                                If tt > sq And sq > 0 Then
                                                                    gc.DrawLine(pen1b, vv, yy - 11, sq, yy - 11)
                                                                Else
                                                                    gc.DrawLine(pen1b, vv, yy - 11, tt, yy - 11)
                                                                End If
                                                            End If

                                                            ' An "x" denominator uses fntcc and is raised 5 px,
                                                            ' as bare lowercase letters are elsewhere. Both
                                                            ' forms are shifted w + pp so they sit centred under
                                                            ' the numerator, or under the part after a root.
                                                            If st0 = "x" Then
                                                                gc.DrawString(st0.ToString, fntcc, Brushes.Black, _
                                                                          xx + cc + 5 + w + pp, 23 + yy - 12 - 5)
                                                            Else
                                                                gc.DrawString(st0.ToString, fnt, Brushes.Black, _
                                                                          xx + cc + 5 + w + pp, 23 + yy - 12)
                                                            End If

                                                            ' The width comes from the numerator at 13 px per
                                                            ' character plus 5, widened by v when a root is
                                                            ' present. For "12/5", the bar runs from cc + 5 to
                                                            ' cc + 38 and cc grows by 43. For "√2/3" the bar
                                                            ' reaches cc + 44 and cc grows by 49.
                                                            Dim ww As Integer = st1.ToString.Length * 13 + 5
                                                            gc.DrawLine(pen1b, xx + cc + 5, 25 + yy - 12, xx + cc + ww + 7 + v, 25 + yy - 12)
                                                            '分数の線
                                                            cc += ww + 7 + 5 + v
                                                            gg += st1.ToString.Length + 1
                                                        End If

                                                    End If
                                                End If
                                            Else
                                                ' Any other character is drawn as is. When LenB
                                                ' equals its length it counts as narrow (14 px, one
                                                ' unit); otherwise it is wide (28 px, two units),
                                                ' except ° which advances only 12 px but still
                                                ' counts two units. Padding spaces from the branches
                                                ' above also land here, so they move cc and can
                                                ' trigger wraps.
                                                gc.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + cc, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    cc += 14
                                                    gg += 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        cc += 12
                                                    Else
                                                        cc += 28
                                                    End If
                                                    gg += 2
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The wrap test runs after every pass. If the character after the front one is 。，, or
            ' ｡, it is drawn at the end of this line rather than opening the next. st += " " and
            ' Remove(0, 1) drop the front character, so the shared Remove below drops the
            ' punctuation, and the added space fills the skipped pass. After a marked group the
            ' front character is its closing marker, so the look-ahead checks what follows the
            ' group.
            If gg >= su * 2 Or cc > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    gc.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + cc, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                Dim cy As Integer = cc
                ' The next line starts again at xx, tb pixels lower, with both counters cleared.
                gg = 0
                yy += tb
                cc = 0
            End If
            ' Drops the character handled in this pass, or the closing marker of a group, keeping
            ' one removal per pass to match the loop count.
            st = st.Remove(0, 1)
        Next
    End Sub

    ''' <summary>
    ''' Performs exactly the same layout as gyouc, with the same markers, widths and wrap rule, but
    ''' every draw call goes through g44. A change to either routine's widths or markers has to be
    ''' repeated in the other for both outputs to stay alike.
    ''' </summary>
    Sub gyou44(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim tb As Integer = 40 '行の間隔
        yy = 12 + yy
        ' For wide text the two limits agree: with su = 10, nine wide characters give gg 18 and cc
        ' 252, below 20 and 270, and the tenth reaches both limits, so the line wraps after it.
        ' Twenty narrow characters also end the line.
        Dim cc As Integer = 0
        Dim gg As Integer = 0
        ' Passes stay tied to the original length, so the padding added by group branches is what
        ' keeps Remove(0, 1) at the end of each pass from running on an empty string.
        For i As Integer = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g44.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + cc, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    cc += 15 + 7
                Else
                    cc += 15
                End If
                gg += 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g44.DrawString("3", fntt, Brushes.Black, xx + cc + 3, yy)
                    cc += 12
                    gg += 1
                Else
                    ' Example "&12&": tu = "12", cc grows by 56 and gg by 3, the bar covers the
                    ' last 32 px, and 7 spaces are appended in total.
                    If Strings.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) & "   "
                        Dim n As Integer = st.IndexOf("&")
                        Dim tu As String = Strings.Left(st, n)
                        Dim sp As String = ""
                        For j As Integer = 1 To tu.Length + 2
                            sp += " "
                        Next
                        st = st.Remove(0, n) + sp
                        g44.DrawString("√", fnt, Brushes.Black, xx + cc + 3, yy)
                        g44.DrawString(tu, fnt, Brushes.Black, xx + cc + 3 + 19, yy)
                        cc += tu.Length * 16 + 24
                        gg += tu.Length + 1
                        g44.DrawLine(pen1b, xx + cc - tu.Length * 16, yy + 1, xx + cc, yy + 1)
                    Else
                        ' Letters inside @..@ are drawn in fnt at the normal height, unlike bare
                        ' lowercase letters, which use fntcc raised 6 px; "@abc@" advances cc by
                        ' 48 and gg by 3.
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) & "   "
                            Dim n As Integer = st.IndexOf("@")
                            Dim tu As String = Strings.Left(st, n)
                            Dim sp As String = ""
                            For j As Integer = 1 To tu.Length + 2
                                sp += " "
                            Next
                            st = st.Remove(0, n) + sp
                            g44.DrawString(tu, fnt, Brushes.Black, xx + cc + 3, yy)
                            cc += tu.Length * 16
                            gg += tu.Length
                        Else
                            ' For four characters, cc grows by 64 and the arc starts at new cc -
                            ' 32 - 17 = old cc + 15. Its fixed 40 px width ends at old cc + 55,
                            ' short of the text's end.
                            If Strings.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) & "   "
                                Dim n As Integer = st.IndexOf("¢")
                                Dim tu As String = Strings.Left(st, n)
                                Dim sp As String = ""
                                For j As Integer = 1 To tu.Length + 2
                                    sp += " "
                                Next
                                st = st.Remove(0, n) + sp
                                g44.DrawString(tu, fnt, Brushes.Black, xx + cc + 3, yy)
                                cc += tu.Length * 16
                                gg += tu.Length
                                If tu.Length = 2 Then
                                    g44.DrawArc(pen1b, xx + cc - tu.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g44.DrawArc(pen1b, xx + cc - tu.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' Example "£12£" where LenB matches the length: cc grows by 64 and
                                ' gg by 2, much wider than the same digits drawn plainly (28 px).
                                If Strings.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) & "   "
                                    Dim n As Integer = st.IndexOf("£")
                                    Dim tu As String = Strings.Left(st, n)
                                    Dim sp As String = ""
                                    For j As Integer = 1 To tu.Length + 2
                                        sp += " "
                                    Next
                                    st = st.Remove(0, n) + sp
                                    g44.DrawString(tu, fnti, Brushes.Black, xx + cc + 3, yy)
                                    If tu.Length = LenB(tu) Then
                                        cc += tu.Length * 32
                                        gg += tu.Length
                                    Else
                                        cc += (LenB(tu) - tu.Length) * 32 + (tu.Length - (LenB(tu) - tu.Length)) * 14
                                        gg += (LenB(tu) - tu.Length) + (tu.Length - (LenB(tu) - tu.Length)) / 2
                                    End If
                                Else
                                    ' The stacked plus-minus counts only one unit in gg despite
                                    ' its 17 px width.
                                    If Strings.Left(st, 1) = "Æ" Then
                                        g44.DrawString("+", fnt, Brushes.Black, xx + cc + 3, yy - 2)
                                        g44.DrawString("-", fnt, Brushes.Black, xx + cc + 3, yy + 8)
                                        cc += 17
                                        gg += 1

                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            g44.DrawString("2", fntt, Brushes.Black, xx + cc + 3, yy)
                                            cc += 12
                                            gg += 1
                                        Else
                                            ' Example "#3/4#": st1 = "3" and st0 = "4". Equal
                                            ' lengths take the second layout with w = 0 and ww =
                                            ' 18, so the bar runs from cc + 5 to cc + 25, cc grows
                                            ' by 30 and gg by 2.
                                            If Strings.Left(st, 1) = "#" Then
                                                st = st.Remove(0, 1) & " "
                                                Dim n As Integer = st.IndexOf("/")
                                                Dim st1 As String = Strings.Left(st, n)
                                                st = st.Remove(0, n + 1) & "   　  "
                                                n = st.IndexOf("#")
                                                Dim st0 As String = Strings.Left(st, n)
                                                st = st.Remove(0, n) + "    　 " + Space(st1.Length + st0.Length)
                                                ' "#0/7#" draws just 0, and "#5/1#" draws just 5;
                                                ' each still removes its padding over the following
                                                ' passes.
                                                If st1 = "0" Then
                                                    g44.DrawString("0", fnt, Brushes.Black, xx + cc, yy)
                                                    cc += 15
                                                    gg += 1
                                                Else
                                                    If st0 = "1" Then
                                                        g44.DrawString(st1, fnt, Brushes.Black, xx + cc, yy)
                                                        cc += st1.Length * 15
                                                        gg += st1.ToString.Length
                                                    Else
                                                        Dim w As Integer

                                                        ' Example "#x/12#": w = 7 and the numerator x is
                                                        ' drawn at yy - 17, 5 px above other numerators.
                                                        If st1.ToString.Length < st0.ToString.Length Then '分母の桁数が大きい場合   1/10,  10/100
                                                            w = (st0.ToString.Length - st1.ToString.Length) * 7  '桁数の差によるずれ分


                                                            If st1 = "x" Then
                                                                g44.DrawString(st1.ToString, fnt, Brushes.Black, xx + cc + 5 + w, yy - 12 - 5)
                                                            Else
                                                                g44.DrawString(st1.ToString, fnt, Brushes.Black, xx + cc + 5 + w, yy - 12)
                                                            End If
                                                            g44.DrawString(st0.ToString, fnt, Brushes.Black, xx + cc + 5, 23 + yy - 12)  '分母 2つ目
                                                            Dim ww As Integer = st0.ToString.Length * 13 + 5
                                                            g44.DrawLine(pen1b, xx + cc + 5, 25 + yy - 12, xx + cc + ww + 7, 25 + yy - 12)
                                                            '分数の線
                                                            cc += ww + 7 + 5
                                                            gg += st0.ToString.Length + 1
                                                        Else
                                                            w = (st1.ToString.Length - st0.ToString.Length) * 7  '桁数の差によるずれ分
                                                            Dim sx, v, vv, sq, tt, pp As Integer
                                                            sx = xx + cc + 5
                                                            v = 0
                                                            vv = 0
                                                            sq = 0
                                                            tt = 0
                                                            pp = 0

                                                            ' In the numerator each character gets its own
                                                            ' DrawString, so sx decides spacing; √ is the only
                                                            ' character wider than 14 px.
                                                            For k As Integer = 0 To st1.Length - 1
                                                                If st1.Substring(k, 1) = "√" Then
                                                                    g44.DrawString("√", fnt, Brushes.Black, sx, yy - 12)

                                                                    vv = sx + 15 + 5
                                                                    sx = sx + 15 + 2
                                                                    v = 6
                                                                    pp = 2
                                                                    sq = 0
                                                                Else
                                                                    ' Inside a numerator the stacked plus-minus keeps
                                                                    ' the same 10 px gap relative to the numerator row
                                                                    ' (yy - 14 and yy - 4) but takes 14 px instead of
                                                                    ' the inline 17.
                                                                    If st1.Substring(k, 1) = "Æ" Then
                                                                        g44.DrawString("+", fnt, Brushes.Black, sx, yy - 14)
                                                                        g44.DrawString("-", fnt, Brushes.Black, sx, yy - 4)
                                                                        sx = sx + 14
                                                                    Else
                                                                        g44.DrawString(st1.Substring(k, 1), fnt, Brushes.Black, sx, yy - 12)
                                                                        sx = sx + 14
                                                                    End If
                                                                    If v = 6 Then
                                                                        If st1.Substring(k, 1) = "+" Or st1.Substring(k, 1) = "-" Then
                                                                            sq = sx + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                            ' Example "#√2+1/3#": the bar spans start + 20 to
                                                            ' start + 36, covering only "2". w = 21 and pp = 2
                                                            ' move the 3 right by 23 px, and ww = 57, so the
                                                            ' fraction bar reaches cc + 70, cc grows by 75 and
                                                            ' gg by 5.
                                                            If v = 6 Then
                                                                tt = sx + 5  '分の終了点のxの値
                                                                If tt > sq And sq > 0 Then
                                                                    g44.DrawLine(pen1b, vv, yy - 11, sq, yy - 11)
                                                                Else
                                                                    g44.DrawLine(pen1b, vv, yy - 11, tt, yy - 11)
                                                                End If
                                                            End If

                                                            If st0 = "x" Then
                                                                g44.DrawString(st0.ToString, fntcc, Brushes.Black, _
                                                                          xx + cc + 5 + w + pp, 23 + yy - 12 - 5)
                                                            Else
                                                                g44.DrawString(st0.ToString, fnt, Brushes.Black, _
                                                                          xx + cc + 5 + w + pp, 23 + yy - 12)
                                                            End If

                                                            Dim ww As Integer = st1.ToString.Length * 13 + 5
                                                            g44.DrawLine(pen1b, xx + cc + 5, 25 + yy - 12, xx + cc + ww + 7 + v, 25 + yy - 12)
                                                            '分数の線
                                                            cc += ww + 7 + 5 + v
                                                            gg += st1.ToString.Length + 1
                                                        End If

                                                    End If
                                                End If
                                            Else
                                                ' Characters not matched by any marker, including
                                                ' the blanks from padding, are measured here; ° is
                                                ' the only wide character given a narrower advance.
                                                g44.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + cc, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    cc += 14
                                                    gg += 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        cc += 12
                                                    Else
                                                        cc += 28
                                                    End If
                                                    gg += 2
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Example "ab。" with su = 1: after b, gg = 2 reaches the limit, 。 is drawn at cc = 30
            ' on the same line, and the third pass draws only the space added here.
            If gg >= su * 2 Or cc > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g44.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + cc, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                Dim cy As Integer = cc
                gg = 0
                yy += tb
                cc = 0
            End If
            ' Removing exactly one character per pass keeps the remaining string aligned with the
            ' loop counter set from the original length.
            st = st.Remove(0, 1)
        Next
    End Sub

End Class
