' Draws a marked-up expression string, with roots, fractions, raised 2 and 3, ± signs and
' bracketed spans written as marker characters, as text that wraps onto new lines. gyou2 and
' gyou2pg hold the same layout logic and differ only in drawing through g or pg, so any change to
' measuring or markup must be made in both. Each method walks the string by its leading character
' and cuts that character off at the end of every pass. A marker that opens a span takes the whole
' span in one pass and pads the string with spaces, because the pass count was fixed at the start.
' Two running totals, a pixel offset and a width count, decide when a line wraps; the fonts and
' pen are shared members of the form.
Partial Public Class Form11
    Inherits Form

    ''' <summary>
    ''' xx and yy are the top-left start; su is a line width in wide characters, so a line wraps
    ''' once the width count reaches su*2 or the pixel offset passes su*27 (for su = 10: 20 count
    ''' units or more than 270 px).
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) '数式
        '検索用
        '       xx=x座標 yy=y座標 
        '       st=表示文字 su=行の字数
        Dim hpic As Integer = 40 ' 行の大きさ

        ' The 12 px shift is undone for fraction numerators, which draw at yy-12, so a numerator
        ' lands on the caller's yy while ordinary text sits 12 px lower.
        yy = 12 + yy ' yy-12にするとうまくいく 
        ' bangou counts narrow characters as 1 and wide ones as 2 for the wrap test; leng is the
        ' pixel offset from xx on the current line, and both are reset at each wrap.
        Dim bangou, leng As Integer
        bangou = 0 : leng = 0
        Dim r3 As Integer
        '   分数の式
        Dim bubun1, bubun2 As String, i3, h3, i1, i2, i5, i6, i7, i8, i9, i10 As Integer

        ' The upper bound is read once from the original length, so the loop makes that many
        ' passes however st changes; each pass must leave at least one character for the Remove
        ' below, which is why span handlers append spaces.
        For I = 1 To st.Length
            ' Lowercase letters are tested before any marker, so no marker can be a lowercase
            ' letter. They use fntcc, 6 px higher than other text, and advance 22 px for m and w
            ' and 15 px for the rest, counting 1 each.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then '表示文字が英語（小文字）か判定
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + leng, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    leng = leng + 22
                Else
                    leng = leng + 15
                End If
                bangou = bangou + 1
            Else
                ' "~" draws a small "3" in fntt beside the previous character and advances only 12
                ' px, counting 1.
                If Strings.Left(st, 1) = "~" Then  '天
                    g.DrawString("3", fntt, Brushes.Black, xx + leng + 3, yy)
                    leng = leng + 12
                    bangou = bangou + 1

                Else
                    ' Root span "&...&": the text between the two markers goes under one root
                    ' sign. For "&12&", leng grows by 2*16+24 = 56 and bangou by 3.
                    If Strings.Left(st, 1) = "&" Then '根号
                        ' Dropping the opening marker and adding three spaces keeps the string
                        ' long enough for the extra passes that the one-pass span consumption
                        ' leaves.
                        st = st.Remove(0, 1) + "   "
                        ' The closing marker must follow; if it is missing, IndexOf returns -1 and
                        ' Strings.Left throws on the negative length.
                        i1 = st.IndexOf("&")
                        bubun1 = Strings.Left(st, i1)
                        bubun2 = ""
                        For i2 = 1 To bubun1.Length + 2
                            bubun2 = bubun2 + " "
                        Next
                        ' bubun2 is only a padding buffer here, content length + 2 spaces.
                        ' Afterwards st begins with the closing marker, which the Remove at the
                        ' end of the pass drops, so neither marker is ever drawn.
                        st = st.Remove(0, i1) + bubun2

                        g.DrawString("√", fnt, Brushes.Black, xx + leng + 3, yy)
                        g.DrawString(bubun1, fnt, Brushes.Black, xx + leng + 3 + 19, yy)
                        ' leng is advanced before the overbar, so the bar below is measured back
                        ' from the new end of the root.
                        leng = leng + bubun1.Length * 16 + 24
                        bangou = bangou + bubun1.Length + 1
                        ' The bar at yy+1 spans the last len*16 px, covering the content but not
                        ' the 24 px allowed for the sign; for "&12&" it runs from 32 px before the
                        ' new end to the end.
                        g.DrawLine(pen1b, xx + leng - bubun1.Length * 16, yy + 1, xx + leng, yy + 1)

                    Else
                        ' "@" span: the content is drawn as one string with fnt at 16 px per
                        ' character, and neither marker is drawn. Only the content counts toward
                        ' the width, at 1 per character.
                        If Strings.Left(st, 1) = "@" Then  '括弧
                            st = st.Remove(0, 1) + "   "
                            i1 = st.IndexOf("@")
                            bubun1 = Strings.Left(st, i1)
                            bubun2 = ""
                            For i2 = 1 To bubun1.Length + 2
                                bubun2 = bubun2 + " "
                            Next
                            st = st.Remove(0, i1) + bubun2
                            g.DrawString(bubun1, fnt, Brushes.Black, xx + leng + 3, yy)
                            leng = leng + bubun1.Length * 16
                            bangou = bangou + bubun1.Length
                        Else
                            ' "¢" span: like "@", but a flat arc, the top half of a 10 px high
                            ' ellipse swept from 185° through 170°, is drawn just above the
                            ' content.
                            If Strings.Left(st, 1) = "¢" Then  '小括弧
                                st = st.Remove(0, 1) + "   "
                                i1 = st.IndexOf("¢")
                                bubun1 = Strings.Left(st, i1)
                                bubun2 = ""
                                For i2 = 1 To bubun1.Length + 2
                                    bubun2 = bubun2 + " "
                                Next
                                st = st.Remove(0, i1) + bubun2
                                g.DrawString(bubun1, fnt, Brushes.Black, xx + leng + 3, yy)
                                leng = leng + bubun1.Length * 16
                                bangou = bangou + bubun1.Length
                                If bubun1.Length = 2 Then
                                    ' For two characters, leng has grown by 32, and the 24 px arc
                                    ' starts 24 px before the new end. Any other length uses a 40
                                    ' px arc placed len*8+17 px back, so for three characters it
                                    ' runs from 41 px to 1 px before the end.
                                    g.DrawArc(pen1b, xx + leng - bubun1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g.DrawArc(pen1b, xx + leng - bubun1.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' "£" span: drawn with fnti. If LenB matches Length, each
                                ' character is taken as 32 px wide; otherwise LenB - Length
                                ' characters are taken as wide at 32 px and the rest as narrow at
                                ' 14 px.
                                If Strings.Left(st, 1) = "£" Then  '［］）
                                    st = st.Remove(0, 1) + "   "
                                    i1 = st.IndexOf("£")
                                    bubun1 = Strings.Left(st, i1)
                                    bubun2 = ""
                                    For i2 = 1 To bubun1.Length + 2
                                        bubun2 = bubun2 + " "
                                    Next
                                    st = st.Remove(0, i1) + bubun2
                                    g.DrawString(bubun1, fnti, Brushes.Black, xx + leng + 3, yy)
                                    If bubun1.Length = LenB(bubun1) Then
                                        leng = leng + bubun1.Length * 32
                                        bangou = bangou + bubun1.Length
                                    Else
                                        ' Example: three characters with LenB 4 give one wide and
                                        ' two narrow, so leng grows by 32 + 28 = 60 and bangou by
                                        ' 1 + 2/2 = 2.
                                        leng = leng + (LenB(bubun1) - bubun1.Length) * 32 + (bubun1.Length - (LenB(bubun1) - bubun1.Length)) * 14
                                        ' The halved narrow count can be fractional (one narrow
                                        ' gives 0.5), and the result is rounded when stored back
                                        ' into the Integer bangou.
                                        bangou = bangou + (LenB(bubun1) - bubun1.Length) + (bubun1.Length - (LenB(bubun1) - bubun1.Length)) / 2
                                    End If

                                Else
                                    ' ± is built from a "+" raised 2 px and a "-" 8 px lower in
                                    ' the same 17 px slot, counting 1.
                                    If Strings.Left(st, 1) = "Æ" Then ' ±
                                        g.DrawString("+", fnt, Brushes.Black, xx + leng + 3, yy - 2)
                                        g.DrawString("-", fnt, Brushes.Black, xx + leng + 3, yy + 8)
                                        leng = leng + 17
                                        bangou = bangou + 1
                                    Else
                                        ' "^" works like "~" but draws a small "2".
                                        If Strings.Left(st, 1) = "^" Then  '二乗
                                            g.DrawString("2", fntt, Brushes.Black, xx + leng + 3, yy)
                                            leng = leng + 12
                                            bangou = bangou + 1
                                        Else

                                            ' Fraction "#num/den#": the numerator runs to the
                                            ' first "/" and the denominator to the next "#". Both
                                            ' must be present, or Strings.Left receives -1 and
                                            ' throws.
                                            If Strings.Left(st, 1) = "#" Then    '分数　例  #√56/1.5＃
                                                st = st.Remove(0, 1) + " "
                                                i1 = st.IndexOf("/")
                                                bubun1 = Strings.Left(st, i1) '分子を抜き取る
                                                ' Fixed runs of padding (one space, then six
                                                ' characters, then six more, each run including a
                                                ' full-width space) replace the characters the
                                                ' fraction takes in this single pass. Afterwards st
                                                ' starts with the closing "#", which the end of the
                                                ' pass removes.
                                                st = st.Remove(0, i1 + 1) + "   　  " '分子を除く
                                                i1 = st.IndexOf("#")
                                                bubun2 = Strings.Left(st, i1) '分母を抜き取る
                                                st = st.Remove(0, i1) + "    　 " '分母を除く
                                                ' A zero numerator is tested before a denominator of
                                                ' 1, so "#0/5#" draws a plain "0" (15 px, count 1)
                                                ' and the denominator is dropped.
                                                If bubun1 = "0" Then
                                                    g.DrawString("0", fnt, Brushes.Black, xx + leng, yy)
                                                    leng = leng + 15
                                                    bangou = bangou + 1
                                                Else
                                                    ' A denominator of 1 prints the numerator inline at
                                                    ' 15 px per character with no bar; "#7/1#" draws
                                                    ' "7".
                                                    If bubun2 = "1" Then
                                                        g.DrawString(bubun1, fnt, Brushes.Black, xx + leng, yy)
                                                        leng = leng + bubun1.Length * 15
                                                        bangou = bangou + bubun1.ToString.Length
                                                    Else
                                                        ' Example "#3/12#": i3 = (2-1)*7 = 7, so the
                                                        ' numerator starts 12 px in. h3 = 2*13+5 = 31, the
                                                        ' bar runs from 5 to 38 px, leng grows by 43 and
                                                        ' bangou by 3.
                                                        If bubun1.ToString.Length < bubun2.ToString.Length Then

                                                            i3 = (bubun2.ToString.Length - bubun1.ToString.Length) * 7 '上に表示する文字長さの数だけ横に動かす
                                                            g.DrawString(bubun1.ToString, fnt, Brushes.Black, xx + leng + 5 + i3, yy - 12)
                                                            g.DrawString(bubun2.ToString, fnt, Brushes.Black, xx + leng + 5, 23 + yy - 12)
                                                            ' When the denominator is longer, the bar length
                                                            ' comes from the denominator; the numerator is only
                                                            ' shifted to sit centred over it.
                                                            h3 = bubun2.ToString.Length * 13 + 5 '数字の文字分の長さに2行足す
                                                            g.DrawLine(pen1b, xx + leng + 5, 25 + yy - 12, xx + leng + h3 + 7, 25 + yy - 12)
                                                            leng = leng + h3 + 7 + 5
                                                            bangou = bangou + bubun2.ToString.Length + 1
                                                        Else
                                                            ' Numerators at least as long as the denominator,
                                                            ' equal lengths included, are drawn one character at
                                                            ' a time so that a root sign inside can get its own
                                                            ' overbar. i6 is the pen position, i8 and i9 are the
                                                            ' ends of that overbar, i7 is extra width and i10
                                                            ' shifts the denominator.
                                                            i3 = (bubun1.ToString.Length - bubun2.ToString.Length) * 7   '上に表示する文字長さの数だけ横に動かす
                                                            i6 = xx + leng + 5 : i7 = 0 : i8 = 0 : i9 = 0 : i10 = 0 : i5 = 0
                                                            For K = 0 To bubun1.Length - 1 'bubun1の長さ分ループする
                                                                ' A root sign sets the overbar start 20 px past its
                                                                ' own position and moves on 17 px. It also adds 6 px
                                                                ' (i7) to the fraction width and 2 px (i10) to the
                                                                ' denominator offset, and clears any earlier end
                                                                ' point.
                                                                If bubun1.Substring(K, 1) = "√" Then
                                                                    g.DrawString("√", fnt, Brushes.Black, i6, yy - 12)
                                                                    i8 = i6 + 15 + 5
                                                                    i6 = i6 + 15 + 2
                                                                    i7 = 6
                                                                    i10 = 2
                                                                    i9 = 0
                                                                Else
                                                                    If bubun1.Substring(K, 1) = "Æ" Then
                                                                        g.DrawString("+", fnt, Brushes.Black, i6, yy - 14)
                                                                        g.DrawString("-", fnt, Brushes.Black, i6, yy - 4)
                                                                        i6 = i6 + 14
                                                                    Else
                                                                        g.DrawString(bubun1.Substring(K, 1), fnt, Brushes.Black, i6, yy - 12)
                                                                        i6 = i6 + 14
                                                                    End If
                                                                    ' After a root, each "+" or "-" moves the overbar
                                                                    ' end to 5 px past that sign's left edge, so the
                                                                    ' root covers only the terms before the last such
                                                                    ' sign; "Æ" does not count as one.
                                                                    If i7 = 6 Then '分子に分子が有る時
                                                                        If bubun1.Substring(K, 1) = "+" Or bubun1.Substring(K, 1) = "-" Then
                                                                            i9 = i6 + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next K
                                                            ' Example "#√3+1/2#" with S = xx+leng+5: root at S,
                                                            ' i8 = S+20; "3" at S+17; "+" at S+31 sets i9 =
                                                            ' S+36; "1" ends at S+59, so i5 = S+64 and the
                                                            ' overbar runs from S+20 to S+36. With no sign after
                                                            ' the root, i9 stays 0 and the bar runs to i5.
                                                            If i7 = 6 Then '分子に分子が有る時
                                                                i5 = i6 + 5
                                                                If i5 > i9 And i9 > 0 Then
                                                                    g.DrawLine(pen1b, i8, yy - 11, i9, yy - 11)
                                                                Else
                                                                    g.DrawLine(pen1b, i8, yy - 11, i5, yy - 11)
                                                                End If
                                                            End If
                                                            ' The denominator is centred by i3, computed from
                                                            ' character counts at 7 px each, plus the 2 px root
                                                            ' shift; in the example it starts at S+21+2.
                                                            g.DrawString(bubun2.ToString, fnt, Brushes.Black, xx + leng + 5 + i3 + i10, 23 + yy - 12)
                                                            h3 = bubun1.ToString.Length * 13 + 5  '数字の文字分の長さに2行足す
                                                            ' h3 is taken from the numerator's character count
                                                            ' at 13 px each. In the example h3 = 4*13+5 = 57,
                                                            ' the bar runs from S to S+65, leng grows by
                                                            ' 57+7+5+6 = 75 and bangou by 5.
                                                            g.DrawLine(pen1b, xx + leng + 5, 25 + yy - 12, xx + leng + h3 + 7 + i7, 25 + yy - 12)
                                                            leng = leng + h3 + 7 + 5 + i7
                                                            bangou = bangou + bubun1.ToString.Length + 1
                                                        End If
                                                    End If
                                                End If

                                            Else
                                                ' Every other character, digits, symbols and spaces
                                                ' (the padding spaces included), is drawn with fnt.
                                                ' It is taken as narrow (14 px, count 1) when LenB
                                                ' matches Length and as wide (28 px, count 2)
                                                ' otherwise.
                                                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + leng, yy)  '表示文字がその他の記号や漢字や数字の場合
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    leng = leng + 14
                                                    bangou = bangou + 1
                                                Else
                                                    ' "°" takes the wide path but advances only 12 px,
                                                    ' while still counting 2 toward the wrap test.
                                                    If Strings.Left(st, 1) = "°" Then
                                                        leng = leng + 12
                                                    Else
                                                        leng = leng + 14 * 2
                                                    End If
                                                    bangou = bangou + 2
                                                End If
                                            End If  '#
                                        End If  'f
                                    End If  'ab
                                End If ')
                            End If '］
                        End If
                    End If
                End If
            End If
            ' The wrap test runs after every pass, including one that drew a whole span, so a span
            ' is never split across lines and can run past the limit before the wrap.
            If bangou >= su * 2 Or leng > 27 * su Then '改行
                ' st still starts with the character just handled (or a span's closing marker), so
                ' Mid(st, 2, 1) is the next one. Listed punctuation is pulled back onto the end of
                ' this line instead of starting the next.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + leng, yy)
                    ' Appending a space and then removing the current character leaves the
                    ' punctuation first, so the Remove at the end of the pass discards it and the
                    ' length stays the same for the remaining passes.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                r3 = leng
                bangou = 0
                ' Lines are a fixed 40 px apart (hpic), whatever fonts the line used.
                yy = yy + hpic '行数足し算　一行 
                leng = 0
            End If
            ' Removing exactly one leading character per pass keeps the character-by-character
            ' walk in step with the loop count.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Same layout as gyou2, step for step, but every draw call goes through pg instead of g; keep
    ''' the widths, markers and wrap rule identical so both outputs lay out alike.
    ''' </summary>
    Sub gyou2pg(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) '数式
        '検索用
        '       xx=x座標 yy=y座標 
        '       st=表示文字 su=行の字数
        Dim hpic As Integer = 40 ' 行の大きさ

        yy = 12 + yy ' yy-12にするとうまくいく 
        Dim bangou, leng As Integer
        bangou = 0 : leng = 0
        Dim r3 As Integer
        '   分数の式
        Dim bubun1, bubun2 As String, i3, h3, i1, i2, i5, i6, i7, i8, i9, i10 As Integer

        ' As in gyou2, the pass count is fixed at the original length, and the padding spaces left
        ' at the end are drawn as ordinary narrow characters on the last passes.
        For I = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then '表示文字が英語（小文字）か判定
                pg.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + leng, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    leng = leng + 22
                Else
                    leng = leng + 15
                End If
                bangou = bangou + 1
            Else
                If Strings.Left(st, 1) = "~" Then  '天
                    pg.DrawString("3", fntt, Brushes.Black, xx + leng + 3, yy)
                    leng = leng + 12
                    bangou = bangou + 1

                Else
                    If Strings.Left(st, 1) = "&" Then '根号
                        st = st.Remove(0, 1) + "   "
                        i1 = st.IndexOf("&")
                        bubun1 = Strings.Left(st, i1)
                        bubun2 = ""
                        For i2 = 1 To bubun1.Length + 2
                            bubun2 = bubun2 + " "
                        Next
                        st = st.Remove(0, i1) + bubun2

                        pg.DrawString("√", fnt, Brushes.Black, xx + leng + 3, yy)
                        pg.DrawString(bubun1, fnt, Brushes.Black, xx + leng + 3 + 19, yy)
                        ' Example "&2&": leng grows by 1*16+24 = 40 and bangou by 2, and the
                        ' overbar covers the last 16 px.
                        leng = leng + bubun1.Length * 16 + 24
                        bangou = bangou + bubun1.Length + 1
                        pg.DrawLine(pen1b, xx + leng - bubun1.Length * 16, yy + 1, xx + leng, yy + 1)

                    Else
                        If Strings.Left(st, 1) = "@" Then  '括弧
                            st = st.Remove(0, 1) + "   "
                            i1 = st.IndexOf("@")
                            bubun1 = Strings.Left(st, i1)
                            bubun2 = ""
                            For i2 = 1 To bubun1.Length + 2
                                bubun2 = bubun2 + " "
                            Next
                            st = st.Remove(0, i1) + bubun2
                            pg.DrawString(bubun1, fnt, Brushes.Black, xx + leng + 3, yy)
                            leng = leng + bubun1.Length * 16
                            bangou = bangou + bubun1.Length
                        Else
                            If Strings.Left(st, 1) = "¢" Then  '小括弧
                                st = st.Remove(0, 1) + "   "
                                i1 = st.IndexOf("¢")
                                bubun1 = Strings.Left(st, i1)
                                bubun2 = ""
                                For i2 = 1 To bubun1.Length + 2
                                    bubun2 = bubun2 + " "
                                Next
                                st = st.Remove(0, i1) + bubun2
                                pg.DrawString(bubun1, fnt, Brushes.Black, xx + leng + 3, yy)
                                leng = leng + bubun1.Length * 16
                                bangou = bangou + bubun1.Length
                                If bubun1.Length = 2 Then
                                    ' The arc's left edge is computed from leng after the span's
                                    ' width was added, so both cases place it relative to the end
                                    ' of the content.
                                    pg.DrawArc(pen1b, xx + leng - bubun1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    pg.DrawArc(pen1b, xx + leng - bubun1.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                If Strings.Left(st, 1) = "£" Then  '［］）
                                    st = st.Remove(0, 1) + "   "
                                    i1 = st.IndexOf("£")
                                    bubun1 = Strings.Left(st, i1)
                                    bubun2 = ""
                                    For i2 = 1 To bubun1.Length + 2
                                        bubun2 = bubun2 + " "
                                    Next
                                    st = st.Remove(0, i1) + bubun2
                                    pg.DrawString(bubun1, fnti, Brushes.Black, xx + leng + 3, yy)
                                    If bubun1.Length = LenB(bubun1) Then
                                        leng = leng + bubun1.Length * 32
                                        bangou = bangou + bubun1.Length
                                    Else
                                        ' Example: two characters, one wide and one narrow (LenB
                                        ' 3), give 1*32 + 1*14 = 46 px.
                                        leng = leng + (LenB(bubun1) - bubun1.Length) * 32 + (bubun1.Length - (LenB(bubun1) - bubun1.Length)) * 14
                                        bangou = bangou + (LenB(bubun1) - bubun1.Length) + (bubun1.Length - (LenB(bubun1) - bubun1.Length)) / 2
                                    End If

                                Else
                                    If Strings.Left(st, 1) = "Æ" Then ' ±
                                        pg.DrawString("+", fnt, Brushes.Black, xx + leng + 3, yy - 2)
                                        pg.DrawString("-", fnt, Brushes.Black, xx + leng + 3, yy + 8)
                                        leng = leng + 17
                                        bangou = bangou + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then  '二乗
                                            pg.DrawString("2", fntt, Brushes.Black, xx + leng + 3, yy)
                                            leng = leng + 12
                                            bangou = bangou + 1
                                        Else

                                            If Strings.Left(st, 1) = "#" Then    '分数　例  #√56/1.5＃
                                                st = st.Remove(0, 1) + " "
                                                i1 = st.IndexOf("/")
                                                bubun1 = Strings.Left(st, i1) '分子を抜き取る
                                                st = st.Remove(0, i1 + 1) + "   　  " '分子を除く
                                                i1 = st.IndexOf("#")
                                                bubun2 = Strings.Left(st, i1) '分母を抜き取る
                                                st = st.Remove(0, i1) + "    　 " '分母を除く
                                                ' The same order of special cases applies: "0"
                                                ' numerator first, then "1" denominator, then the
                                                ' two bar layouts.
                                                If bubun1 = "0" Then
                                                    pg.DrawString("0", fnt, Brushes.Black, xx + leng, yy)
                                                    leng = leng + 15
                                                    bangou = bangou + 1
                                                Else
                                                    If bubun2 = "1" Then
                                                        pg.DrawString(bubun1, fnt, Brushes.Black, xx + leng, yy)
                                                        leng = leng + bubun1.Length * 15
                                                        bangou = bangou + bubun1.ToString.Length
                                                    Else
                                                        If bubun1.ToString.Length < bubun2.ToString.Length Then

                                                            i3 = (bubun2.ToString.Length - bubun1.ToString.Length) * 7 '上に表示する文字長さの数だけ横に動かす
                                                            pg.DrawString(bubun1.ToString, fnt, Brushes.Black, xx + leng + 5 + i3, yy - 12)
                                                            pg.DrawString(bubun2.ToString, fnt, Brushes.Black, xx + leng + 5, 23 + yy - 12)
                                                            h3 = bubun2.ToString.Length * 13 + 5 '数字の文字分の長さに2行足す
                                                            pg.DrawLine(pen1b, xx + leng + 5, 25 + yy - 12, xx + leng + h3 + 7, 25 + yy - 12)
                                                            leng = leng + h3 + 7 + 5
                                                            bangou = bangou + bubun2.ToString.Length + 1
                                                        Else
                                                            i3 = (bubun1.ToString.Length - bubun2.ToString.Length) * 7   '上に表示する文字長さの数だけ横に動かす
                                                            i6 = xx + leng + 5 : i7 = 0 : i8 = 0 : i9 = 0 : i10 = 0 : i5 = 0
                                                            ' Without a root in the numerator, i7 and i10 stay
                                                            ' 0. For "#12/3#", i3 = 7, the digits step 14 px
                                                            ' from S, h3 = 31, the bar runs from S to S+33 and
                                                            ' leng grows by 43.
                                                            For K = 0 To bubun1.Length - 1 'bubun1の長さ分ループする
                                                                If bubun1.Substring(K, 1) = "√" Then
                                                                    pg.DrawString("√", fnt, Brushes.Black, i6, yy - 12)
                                                                    i8 = i6 + 15 + 5
                                                                    i6 = i6 + 15 + 2
                                                                    i7 = 6
                                                                    i10 = 2
                                                                    i9 = 0
                                                                Else
                                                                    If bubun1.Substring(K, 1) = "Æ" Then
                                                                        pg.DrawString("+", fnt, Brushes.Black, i6, yy - 14)
                                                                        pg.DrawString("-", fnt, Brushes.Black, i6, yy - 4)
                                                                        i6 = i6 + 14
                                                                    Else
                                                                        pg.DrawString(bubun1.Substring(K, 1), fnt, Brushes.Black, i6, yy - 12)
                                                                        i6 = i6 + 14
                                                                    End If
                                                                    If i7 = 6 Then '分子に分子が有る時
                                                                        If bubun1.Substring(K, 1) = "+" Or bubun1.Substring(K, 1) = "-" Then
                                                                            i9 = i6 + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next K
                                                            If i7 = 6 Then '分子に分子が有る時
                                                                i5 = i6 + 5
                                                                ' i9 > 0 tells whether a sign followed the root,
                                                                ' because it is reset to 0 at each root.
                                                                If i5 > i9 And i9 > 0 Then
                                                                    pg.DrawLine(pen1b, i8, yy - 11, i9, yy - 11)
                                                                Else
                                                                    pg.DrawLine(pen1b, i8, yy - 11, i5, yy - 11)
                                                                End If
                                                            End If
                                                            pg.DrawString(bubun2.ToString, fnt, Brushes.Black, xx + leng + 5 + i3 + i10, 23 + yy - 12)
                                                            h3 = bubun1.ToString.Length * 13 + 5  '数字の文字分の長さに2行足す
                                                            pg.DrawLine(pen1b, xx + leng + 5, 25 + yy - 12, xx + leng + h3 + 7 + i7, 25 + yy - 12)
                                                            leng = leng + h3 + 7 + 5 + i7
                                                            bangou = bangou + bubun1.ToString.Length + 1
                                                        End If
                                                    End If
                                                End If

                                            Else
                                                pg.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + leng, yy)  '表示文字がその他の記号や漢字や数字の場合
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    leng = leng + 14
                                                    bangou = bangou + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        leng = leng + 12
                                                    Else
                                                        leng = leng + 14 * 2
                                                    End If
                                                    bangou = bangou + 2
                                                End If
                                            End If  '#
                                        End If  'f
                                    End If  'ab
                                End If ')
                            End If '］
                        End If
                    End If
                End If
            End If
            ' Example with su = 5: a line of only wide characters wraps after the fifth (count
            ' 10), while narrow 14 px characters wrap on the 10th, when the count reaches 10.
            If bangou >= su * 2 Or leng > 27 * su Then '改行
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    pg.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + leng, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                r3 = leng
                bangou = 0
                yy = yy + hpic '行数足し算　一行 
                leng = 0
            End If
            ' After a punctuation pull-back, this Remove drops the punctuation already drawn, so
            ' it is not printed again at the start of the next line.
            st = st.Remove(0, 1)
        Next
    End Sub
End Class
