' Lays out a marked-up string as drawn text, one character per pass, starting at (xx, yy+12). A
' horizontal offset k grows by a fixed width for each character, and a unit count i grows
' alongside it. A line wraps 40 pixels lower once i reaches 2·su or k passes 27·su. Marker
' characters start special forms: "&", "@", "¢" and "£" enclose a segment, "#…/…#" is a fraction,
' and "~", "^" and "Æ" are single symbols. gyou4 and gyou2 match step for step except that gyou4
' draws through g4 and gyou2 through g. Both use the class's fnt, fntcc, fntt, fnti and pen1b, and
' take their arguments by value, so their edits to st and yy never reach the caller.
Partial Public Class Form86
    Inherits Form

    ''' <summary>
    ''' Draws st through g4. xx is the left edge of every line, yy is the top before the 12-pixel
    ''' shift, and su sets the wrap limits. Nothing is returned; all output is drawing calls.
    ''' </summary>
    Public Sub gyou4(xx As Integer, yy As Integer, st As String, su As Integer)
        'ひっ算
        'xxはひっ算を記入するテキストファイルの記入開始位置

        'ｙに「あ」の位置をそろえる
        Dim ko As Integer = 40
        Dim su4 As Integer
        Dim i1, i2, i3, i4, i5, i6, i7, i8, i9, i10 As Integer
        ' Shifts the baseline down 12 pixels once at entry. Every later y offset, such as yy - 12
        ' for a numerator or 23 + yy - 12 for a denominator, is measured from this shifted value.
        yy = 12 + yy

        'ｋｋは１つのユニットの全体の長さ、ｋはスペース、ｉは全体の文字数、ｒはその文字の種類の長さに対する量、ｍはｔｅのｔｅの長さ、ｓｎ3は下に入れる数字の桁の量
        Dim kk, k, i, r, m, sn3 As Integer
        ' k is the pixel offset from xx within the current line and i is the unit count used for
        ' wrapping. Both start at zero and are reset to zero on every wrap.
        k = 0
        i = 0

        Dim ii As Integer

        Dim ts, sn1, sn2, t4 As String

        'su4はひっ算を記入するテキストファイルの文字の字数
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        su4 = st.Length

        'kはスペース
        'iはカウンター
        For ix As Integer = 1 To su4
            ' The loop runs su4 times, the length st had on entry. Each pass reads only the first
            ' character of st and removes it at the end of the pass. A multi-character segment is
            ' swallowed in one pass, so those branches append spaces to keep enough characters for
            ' the remaining passes. The leftover passes then reach the final branch with those
            ' spaces.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                'アルファベットの場合

                g4.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + k, yy - 6)
                ' Lowercase letters are drawn with fntcc, 6 pixels above the baseline. "m" and "w"
                ' advance 22 pixels and every other letter advances 15; each counts as one unit.
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    k = k + 22
                Else
                    k = k + 15
                End If
                i = i + 1
            Else
                ' "~" draws a "3" with fntt, 3 pixels right of the cursor, advancing 12 pixels and
                ' one unit.
                If Strings.Left(st, 1) = "~" Then
                    '3乗の場合は1倍 3 倍の下記
                    g4.DrawString("3", fntt, Brushes.Black, CSng(xx + k + 3), CSng(yy))
                    k = k + 12
                    i = i + 1
                Else
                    ' Trace for st = "&ab&rest". Dropping the marker and adding three spaces gives
                    ' "ab&rest   ", and m = 2 gives ts = "ab". Removing ts and adding four spaces
                    ' leaves "&rest" plus padding. The end-of-pass Remove then drops the closing
                    ' "&", so "rest" is handled in the next passes.
                    If Strings.Left(st, 1) = "&" Then
                        'シグマが見つけったらａｔｅの処理
                        '前置き
                        '頭に付いている記号を取り除く
                        st = st.Remove(0, 1) & "   "
                        'ｔｅの位置をサーチする
                        m = st.IndexOf("&")

                        'ｔｅを取る
                        ts = Strings.Left(st, m)

                        Dim yy2 As String = ""

                        ' The padding is ts.Length + 2 spaces. Together with the three added
                        ' earlier, this replaces the ts.Length + 2 characters (both markers and
                        ' ts) that the pass consumes, plus three more.
                        For yy1 As Integer = 1 To ts.Length + 2
                            yy2 = yy2 & " "
                        Next
                        'ｔｅを取ったあとの空白を入れる 前置き終わり
                        st = st.Remove(0, m) & yy2
                        '次の処理
                        g4.DrawString("√", fnt, Brushes.Black, xx + k + 3, yy)
                        '下をここに入れる
                        g4.DrawString(ts, fnt, Brushes.Black, xx + k + 3 + 19, yy)

                        ' The "√" takes 24 pixels including the 19-pixel gap before ts, and each
                        ' character of ts takes 16 pixels. The unit count grows by ts.Length + 1.
                        k = k + ts.Length * 16 + 24
                        i = i + ts.Length + 1
                        ' The line runs at yy + 1 over exactly the ts part, ending at the new
                        ' cursor. For ts = "ab": k grows by 56, and the line spans from the new k
                        ' - 32 to the new k.
                        g4.DrawLine(pen1b, xx + k - ts.Length * 16, yy + 1, xx + k, yy + 1)

                    Else
                        ''''''''''''''''''''''''''''
                        If Strings.Left(st, 1) = "@" Then
                            '前置き
                            '頭に付いている記号を取り除く
                            st = st.Remove(0, 1) & "   "
                            'ｔｅの位置をサーチする
                            m = st.IndexOf("@")

                            'ｔｅを取る
                            ts = Strings.Left(st, m)
                            Dim yy2 As String = ""
                            For yy1 As Integer = 1 To ts.Length + 2
                                yy2 = yy2 & " "
                            Next
                            'ｔｅを取ったあとの空白を入れる
                            st = st.Remove(0, m) & yy2
                            '次の処理
                            g4.DrawString(ts, fnt, Brushes.Black, xx + k + 3, yy)
                            ' "@" handles its segment the same way as "&" but draws only ts, with
                            ' no "√" and no line. It advances 16 pixels and one unit per character
                            ' of ts.
                            k = k + ts.Length * 16
                            i = i + ts.Length

                        Else
                            ' "¢" extracts its enclosed segment the same way and draws it,
                            ' advancing 16 pixels per character, then adds an arc above or beside
                            ' it.
                            If Strings.Left(st, 1) = "¢" Then
                                'アーチを書く
                                st = st.Remove(0, 1) & "   "
                                'アーチの位置をサーチする
                                m = st.IndexOf("¢")
                                'アーチを取る
                                ts = Strings.Left(st, m)
                                Dim yy2 As String = ""
                                For yy1 As Integer = 1 To ts.Length + 2
                                    yy2 = yy2 & " "
                                Next
                                'アーチを取ったあとの空白を入れる
                                st = st.Remove(0, m) & yy2
                                g4.DrawString(ts, fnt, Brushes.Black, xx + k + 3, yy)
                                k = k + ts.Length * 16
                                i = i + ts.Length

                                ' The arc box is 10 pixels high, sweeps 170 degrees from 185
                                ' degrees, and is placed back from the new cursor. For a
                                ' 2-character ts, k grows by 32 and the 24-wide box starts 24
                                ' pixels before k. Otherwise the box is 40 wide; with 3 characters
                                ' it starts 41 pixels before k.
                                If ts.Length = 2 Then
                                    g4.DrawArc(pen1b, xx + k - ts.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g4.DrawArc(pen1b, xx + k - ts.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If

                            Else
                                ''''''''''''''''''
                                If Strings.Left(st, 1) = "£" Then
                                    ' "£" extracts its segment as the other enclosing markers do,
                                    ' but draws it with fnti.
                                    st = st.Remove(0, 1) & "   "
                                    '　'ｔｅの位置をサーチする
                                    m = st.IndexOf("£")

                                    'ｔｅを取る
                                    ts = Strings.Left(st, m)
                                    Dim yy2 As String = ""
                                    For yy1 As Integer = 1 To ts.Length + 2
                                        yy2 = yy2 & " "
                                    Next
                                    'ｔｅを取ったあとの空白を入れる残りはそのままの文
                                    st = st.Remove(0, m) & yy2
                                    '次の処理
                                    g4.DrawString(ts, fnti, Brushes.Black, xx + k + 3, yy)

                                    ' When LenB(ts) equals ts.Length, each character gets 32
                                    ' pixels and one unit.
                                    If ts.Length = LenB(ts) Then
                                        k = k + ts.Length * 32
                                        i = i + ts.Length
                                    Else
                                        ' Otherwise d = LenB(ts) - ts.Length characters get 32
                                        ' pixels and one unit each, and the other ts.Length - d
                                        ' get 14 pixels and half a unit each. Example: Length 4
                                        ' and LenB 6 give d = 2, so k grows by 2·32 + 2·14 = 92
                                        ' and i by 2 + 1 = 3.
                                        k = k + (LenB(ts) - ts.Length) * 32 + (ts.Length - (LenB(ts) - ts.Length)) * 14
                                        i = i + (LenB(ts) - ts.Length) + (ts.Length - (LenB(ts) - ts.Length)) / 2
                                    End If
                                Else
                                    ' "Æ" stacks a "+" 2 pixels above the baseline over a "-" 8
                                    ' pixels below it in one 17-pixel slot, counting as one unit.
                                    If Strings.Left(st, 1) = "Æ" Then
                                        g4.DrawString("+", fnt, Brushes.Black, xx + k + 3, yy - 2)
                                        g4.DrawString("-", fnt, Brushes.Black, xx + k + 3, yy + 8)
                                        k = k + 17
                                        i = i + 1
                                    Else
                                        ' "^" draws a "2" with fntt, advancing 12 pixels and one
                                        ' unit, in the same way as "~" draws a "3".
                                        If Strings.Left(st, 1) = "^" Then
                                            '2乗の場合は1倍 2倍の下記
                                            g4.DrawString("2", fntt, Brushes.Black, CSng(xx + k + 3), CSng(yy))
                                            k = k + 12
                                            i = i + 1
                                        Else
                                            ' Trace for st = "#12/5#x". Dropping "#" and adding a
                                            ' space gives "12/5#x ", and the "/" at m = 2 makes
                                            ' sn1 = "12". Removing through the "/" and padding
                                            ' leaves "5#x" plus spaces.
                                            If Strings.Left(st, 1) = "#" Then
                                                '分数


                                                '【#５#4/#３】
                                                '＃を取りのぞく
                                                st = st.Remove(0, 1) & " "
                                                'サーチｎ１位置をサーチする
                                                m = st.IndexOf("/")
                                                '左の部分を取り出し
                                                sn1 = Strings.Left(st, m)
                                                'サーチする
                                                st = st.Remove(0, m + 1) & "   　  " & Space(m)
                                                ' Now "#" is found at m = 1, so sn2 = "5". Removing
                                                ' sn2 and padding again leaves the closing "#"
                                                ' first, and the end-of-pass Remove drops it.
                                                m = st.IndexOf("#")
                                                '右の部分を取り出し
                                                sn2 = Strings.Left(st, m)
                                                'サーチする
                                                st = st.Remove(0, m) & "    　 " & Space(m)
                                                '左が０だったとき
                                                If sn1 = "0" Then
                                                    ' A numerator of "0" is drawn as a plain "0" with no
                                                    ' bar, taking one 15-pixel slot; the denominator is
                                                    ' not drawn.
                                                    g4.DrawString("0", fnt, Brushes.Black, xx + k, yy)
                                                    k = k + 15
                                                    i = i + 1
                                                ElseIf sn2 = "1" Then
                                                    ' A denominator of "1" shows only the numerator on
                                                    ' the baseline, at 15 pixels and one unit per
                                                    ' character.
                                                    g4.DrawString(sn1, fnt, Brushes.Black, xx + k, yy)
                                                    k = k + sn1.Length * 15
                                                    i = i + sn1.ToString.Length


                                                Else
                                                    ' When the denominator is longer, the numerator is
                                                    ' moved right by i1 = 7 pixels per extra character
                                                    ' to centre it. The numerator sits 12 pixels above
                                                    ' the baseline, or 17 when it is exactly "x".
                                                    If sn1.ToString.Length < sn2.ToString.Length Then
                                                        'ｎ１がｎ２よりみじかいとき
                                                        i1 = (sn2.ToString.Length - sn1.ToString.Length) * 7
                                                        '　ｉ１は長い方からはばだ引いた量
                                                        If sn1 = "x" Then
                                                            g4.DrawString(sn1.ToString, fnt, Brushes.Black, xx + k + 5 + i1, yy - 12 - 5)
                                                        Else
                                                            g4.DrawString(sn1.ToString, fnt, Brushes.Black, xx + k + 5 + i1, yy - 12)
                                                        End If

                                                        g4.DrawString(sn2.ToString, fnt, Brushes.Black, xx + k + 5, 23 + yy - 12)
                                                        ' The bar width comes from the longer part: i2 = 13
                                                        ' per denominator character plus 5. Example: sn1 =
                                                        ' "1" and sn2 = "12" give i1 = 7 and i2 = 31. The
                                                        ' bar runs from xx+k+5 to xx+k+38 and k grows by 43.
                                                        i2 = sn2.ToString.Length * 13 + 5

                                                        g4.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + i2 + 7, 25 + yy - 12)
                                                        k = k + i2 + 7 + 5
                                                        i = i + sn2.ToString.Length + 1

                                                    Else
                                                        ' Here the numerator is at least as long as the
                                                        ' denominator, so i1 now moves the denominator
                                                        ' right. i5 is the drawing cursor for the
                                                        ' numerator's characters, and i3, i4, i6, i7 and i8
                                                        ' are cleared because they carry radical state only
                                                        ' within this fraction.
                                                        i1 = (sn1.ToString.Length - sn2.ToString.Length) * 7
                                                        '　ｉ１は長い方からはばだ引いた量
                                                        '　ｉ２は分数の長い方の幅
                                                        '　ｋは分数の長い方の文字列の左のスペース　ｋ１はｋｋに足す+から始まって下文字列が入る
                                                        '　ｋ３はｋ２が入ったあとの左の位置

                                                        i5 = xx + k + 5
                                                        i8 = 0
                                                        i3 = 0
                                                        i4 = 0
                                                        i6 = 0
                                                        i7 = 0

                                                        ' The numerator is drawn one character at a time, 14
                                                        ' pixels apart, so "√" and "Æ" can be drawn
                                                        ' specially and their positions tracked.
                                                        For ij As Integer = 0 To sn1.Length - 1
                                                            ' A "√" marks where an overline starts (i3, 5 pixels
                                                            ' past its right edge), takes 17 pixels, and sets i8
                                                            ' = 6 extra bar width and i6 = 2 denominator shift.
                                                            ' It also clears any earlier end point in i7.
                                                            If sn1.Substring(ij, 1) = "√" Then
                                                                g4.DrawString("√", fnt, Brushes.Black, i5, yy - 12)
                                                                i3 = i5 + 15 + 5
                                                                '   左平行線を右に移動

                                                                i5 = i5 + 15 + 2
                                                                i8 = 6
                                                                i6 = 2

                                                                i7 = 0
                                                            ElseIf sn1.Substring(ij, 1) = "Æ" Then
                                                                g4.DrawString("+", fnt, Brushes.Black, i5, yy - 14)
                                                                g4.DrawString("-", fnt, Brushes.Black, i5, yy - 4)
                                                                i5 = i5 + 14
                                                            Else

                                                                g4.DrawString(sn1.Substring(ij, 1), fnt, Brushes.Black, i5, yy - 12)
                                                                i5 = i5 + 14
                                                            End If
                                                            ' Once a "√" has been seen, every later "+" or "-"
                                                            ' overwrites i7 with a position 5 pixels into that
                                                            ' sign. The last such sign therefore decides where
                                                            ' the overline ends.
                                                            If i8 = 6 Then
                                                                If sn1.Substring(ij, 1) = "+" Or sn1.Substring(ij, 1) = "-" Then
                                                                    i7 = i5 + 5 - 14
                                                                End If
                                                            End If
                                                        Next
                                                        ' The overline runs 11 pixels above the baseline
                                                        ' from i3. It ends at i7 when a sign follows the
                                                        ' radical, and otherwise 5 pixels past the
                                                        ' numerator's end.
                                                        If i8 = 6 Then
                                                            i4 = i5 + 5
                                                            If i4 > i7 And i7 > 0 Then

                                                                g4.DrawLine(pen1b, i3, yy - 11, i7, yy - 11)
                                                            Else

                                                                g4.DrawLine(pen1b, i3, yy - 11, i4, yy - 11)
                                                            End If
                                                        End If
                                                        ' The denominator sits 23 pixels below the numerator
                                                        ' row, shifted by i1 for centring and i6 for a
                                                        ' radical. Only an "x" denominator is drawn with
                                                        ' fntcc and lifted 5 pixels.
                                                        If sn2 = "x" Then
                                                            g4.DrawString(sn2.ToString, fntcc, Brushes.Black, xx + k + 5 + i1 + i6, 23 + yy - 12 - 5)
                                                        Else

                                                            g4.DrawString(sn2.ToString, fnt, Brushes.Black, xx + k + 5 + i1 + i6, 23 + yy - 12)
                                                        End If

                                                        ' Example for sn1 = "√2" and sn2 = "3": i1 = 7 and
                                                        ' i2 = 31. The overline runs from xx+k+25 to
                                                        ' xx+k+41, and the bar ends at xx+k+44 after adding
                                                        ' i8 = 6. The cursor then moves 49 pixels and three
                                                        ' units.
                                                        i2 = sn1.ToString.Length * 13 + 5

                                                        g4.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + i2 + 7 + i8, 25 + yy - 12)
                                                        k = k + i2 + 7 + 5 + i8
                                                        i = i + sn1.ToString.Length + 1

                                                    End If
                                                End If

                                            Else

                                                ' Every other character, including the padding
                                                ' spaces, is drawn on the baseline with fnt.
                                                g4.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + k, yy)

                                                ' When LenB of the character equals its length, it
                                                ' takes a 14-pixel slot and one unit. Otherwise it
                                                ' counts as two units, taking 12 pixels if it is "°"
                                                ' and 28 pixels for anything else.
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    '普通なら
                                                    '基本文字は15
                                                    k = k + 14
                                                    i = i + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        k = k + 12
                                                    Else
                                                        k = k + 28
                                                    End If

                                                    i = i + 2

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
            ' The wrap is decided after the current character has been placed. Example: su = 10
            ' wraps once 20 units are reached or the offset passes 270 pixels.
            If i >= su * 2 Or k > 27 * su Then

                '。があった時
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    '。があった時
                    g4.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + k, yy)
                    ' If the next character is one of the listed period or comma marks, it is
                    ' drawn at the end of the line being closed rather than opening the next line.
                    ' Appending a space and removing the current character lets the Remove below
                    ' drop the mark while keeping the string length.
                    st = st & " "
                    st = st.Remove(0, 1)

                End If

                ' The new line starts 40 pixels lower with k and i back at zero. ii keeps the
                ' closed line's width.
                ii = k
                i = 0
                yy = yy + ko
                k = 0

            End If
            ' Removing the first character is what moves the loop forward. Every branch leaves the
            ' character to be dropped at the front: the letter itself, or the closing marker of an
            ' enclosed segment.
            st = st.Remove(0, 1)
        Next

    End Sub
    ''' <summary>
    ''' Applies the same layout rules as gyou4 but draws through g. Any change to one method's
    ''' widths, offsets or markers has to be made in the other as well, or the two outputs will
    ''' differ.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        'ひっ算
        'xxはひっ算を記入するテキストファイルの記入開始位置
        'su4はひっ算を記入するテキストファイルの文字の字数

        'ｙに「あ」の位置をそろえる
        Dim ko As Integer = 40
        Dim su4 As Integer
        Dim i1, i2, i3, i4, i5, i6, i7, i8, i9, i10 As Integer
        ' Same 12-pixel shift as in gyou4; later offsets depend on it.
        yy = 12 + yy

        'ｋｋは１つのユニットの全体の長さ、ｋはスペース、ｉは全体の文字数、ｒはその文字の種類の長さに対する量、ｍはｔｅのｔｅの長さ、ｓｎ3は下に入れる数字の桁の量
        Dim kk, k, i, r, m, sn3 As Integer
        k = 0
        i = 0

        Dim ii As Integer

        Dim ts, sn1, sn2, t4 As String

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        su4 = st.Length
        ' The pass count is fixed at the entry length of st, and each pass consumes the first
        ' character, as in gyou4.
        For ix As Integer = 1 To su4
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                'アルファベットの場合

                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + k, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    k = k + 22
                Else
                    k = k + 15
                End If
                i = i + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    'ウェーブのあった場合の処理
                    '3乗の場合は1倍 3 倍の下記
                    g.DrawString("3", fntt, Brushes.Black, CSng(xx + k + 3), CSng(yy))
                    k = k + 12
                    i = i + 1
                Else
                    ' Same "&" handling as gyou4: a "√" followed by ts 19 pixels later, with a
                    ' line under the ts part at yy + 1. For ts = "ab" the cursor moves 56 pixels
                    ' and three units.
                    If Strings.Left(st, 1) = "&" Then
                        'シグマの場合は前置き
                        '頭に付いている記号を取り除く
                        st = st.Remove(0, 1) & "   "
                        'ｔｅの位置をサーチする
                        m = st.IndexOf("&")

                        'ｔｅを取る
                        ts = Strings.Left(st, m)

                        Dim yy2 As String = ""

                        For yy1 As Integer = 1 To ts.Length + 2
                            yy2 = yy2 & " "
                        Next
                        'ｔｅを取ったあとの空白を入れる 前置き終わり
                        st = st.Remove(0, m) & yy2
                        '次の処理
                        g.DrawString("√", fnt, Brushes.Black, xx + k + 3, yy)
                        '下をここに入れる
                        g.DrawString(ts, fnt, Brushes.Black, xx + k + 3 + 19, yy)

                        k = k + ts.Length * 16 + 24
                        i = i + ts.Length + 1
                        g.DrawLine(pen1b, xx + k - ts.Length * 16, yy + 1, xx + k, yy + 1)

                    Else
                        ''''''''''''''''''''''''''''
                        If Strings.Left(st, 1) = "@" Then
                            '根号のつづきの前置き
                            '頭に付いている記号を取り除く
                            st = st.Remove(0, 1) & "   "
                            '　'ｔｅの位置をサーチする
                            m = st.IndexOf("@")

                            'ｔｅを取る
                            ts = Strings.Left(st, m)
                            Dim yy2 As String = ""
                            For yy1 As Integer = 1 To ts.Length + 2
                                yy2 = yy2 & " "
                            Next
                            'ｔｅを取ったあとの空白を入れる
                            st = st.Remove(0, m) & yy2
                            '次の処理
                            g.DrawString(ts, fnt, Brushes.Black, xx + k + 3, yy)
                            k = k + ts.Length * 16
                            i = i + ts.Length

                        Else
                            ' For a 2-character arc segment, k grows by 32 and the 24-wide arc box
                            ' starts 24 pixels before the new cursor; longer segments use a
                            ' 40-wide box.
                            If Strings.Left(st, 1) = "¢" Then
                                'アーチを書く
                                st = st.Remove(0, 1) & "   "
                                'アーチの位置をサーチする
                                m = st.IndexOf("¢")
                                'アーチを取る
                                ts = Strings.Left(st, m)
                                Dim yy2 As String = ""
                                For yy1 As Integer = 1 To ts.Length + 2
                                    yy2 = yy2 & " "
                                Next
                                'アーチを取ったあとの空白を入れる
                                st = st.Remove(0, m) & yy2

                                g.DrawString(ts, fnt, Brushes.Black, xx + k + 3, yy)
                                k = k + ts.Length * 16
                                i = i + ts.Length
                                If ts.Length = 2 Then
                                    g.DrawArc(pen1b, xx + k - ts.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else

                                    g.DrawArc(pen1b, xx + k - ts.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If


                            Else
                                ''''''''''''''''''
                                If Strings.Left(st, 1) = "£" Then
                                    ' Width rule as in gyou4: 32 pixels per character when LenB
                                    ' matches the length, otherwise the mixed 32 and 14 split on
                                    ' the difference between LenB and the length.
                                    st = st.Remove(0, 1) & "   "
                                    '　'ｔｅの位置をサーチする
                                    m = st.IndexOf("£")

                                    'ｔｅを取る
                                    ts = Strings.Left(st, m)
                                    Dim yy2 As String = ""
                                    For yy1 As Integer = 1 To ts.Length + 2
                                        yy2 = yy2 & " "
                                    Next
                                    'ｔｅを取ったあとの空白を入れる残りはそのままの文
                                    st = st.Remove(0, m) & yy2
                                    '次の処理
                                    g.DrawString(ts, fnti, Brushes.Black, xx + k + 3, yy)

                                    If ts.Length = LenB(ts) Then
                                        k = k + ts.Length * 32
                                        i = i + ts.Length
                                    Else
                                        k = k + (LenB(ts) - ts.Length) * 32 + (ts.Length - (LenB(ts) - ts.Length)) * 14
                                        i = i + (LenB(ts) - ts.Length) + (ts.Length - (LenB(ts) - ts.Length)) / 2
                                    End If
                                Else
                                    If Strings.Left(st, 1) = "Æ" Then
                                        g.DrawString("+", fnt, Brushes.Black, xx + k + 3, yy - 2)
                                        g.DrawString("-", fnt, Brushes.Black, xx + k + 3, yy + 8)
                                        k = k + 17
                                        i = i + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            '2乗の場合は1倍 2倍の下記
                                            g.DrawString("2", fntt, Brushes.Black, CSng(xx + k + 3), CSng(yy))
                                            k = k + 12
                                            i = i + 1
                                        Else
                                            '分数の前置き
                                            If Strings.Left(st, 1) = "#" Then
                                                '【#５#4/#３】
                                                '＃を取りのぞく
                                                st = st.Remove(0, 1) & " "
                                                'サーチｎ１位置をサーチする
                                                m = st.IndexOf("/")
                                                '左の部分を取り出し
                                                sn1 = Strings.Left(st, m)
                                                'サーチする
                                                st = st.Remove(0, m + 1) & "   　  " & Space(m)
                                                ' The denominator runs up to the closing "#". The
                                                ' padding appended here and in the step before keeps
                                                ' enough characters for the later passes.
                                                m = st.IndexOf("#")
                                                '右の部分を取り出し
                                                sn2 = Strings.Left(st, m)
                                                'サーチする
                                                st = st.Remove(0, m) & "    　 " & Space(m)
                                                '左が０だったとき
                                                If sn1 = "0" Then
                                                    g.DrawString("0", fnt, Brushes.Black, xx + k, yy)
                                                    k = k + 15
                                                    i = i + 1
                                                ElseIf sn2 = "1" Then
                                                    g.DrawString(sn1, fnt, Brushes.Black, xx + k, yy)
                                                    k = k + sn1.Length * 15
                                                    i = i + sn1.ToString.Length

                                                Else
                                                    ' A shorter numerator is centred by 7 pixels per
                                                    ' missing character, with a bar of 13 pixels per
                                                    ' denominator character plus 12, as traced in gyou4.
                                                    If sn1.ToString.Length < sn2.ToString.Length Then
                                                        'ｎ１がｎ２よりみじかいとき
                                                        i1 = (sn2.ToString.Length - sn1.ToString.Length) * 7
                                                        '　ｉ１は長い方からはばだ引いた量
                                                        If sn1 = "x" Then
                                                            g.DrawString(sn1.ToString, fnt, Brushes.Black, xx + k + 5 + i1, yy - 12 - 5)
                                                        Else
                                                            g.DrawString(sn1.ToString, fnt, Brushes.Black, xx + k + 5 + i1, yy - 12)
                                                        End If

                                                        g.DrawString(sn2.ToString, fnt, Brushes.Black, xx + k + 5, 23 + yy - 12)
                                                        i2 = sn2.ToString.Length * 13 + 5

                                                        g.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + i2 + 7, 25 + yy - 12)
                                                        k = k + i2 + 7 + 5
                                                        i = i + sn2.ToString.Length + 1
                                                    Else
                                                        '長い方が分数x
                                                        i1 = (sn1.ToString.Length - sn2.ToString.Length) * 7
                                                        '　ｉ１は長い方からはばだ引いた量
                                                        '　ｉ２は分数の長い方の幅
                                                        '　ｋは分数の長い方の文字列の左のスペース　ｋ１はｋｋに足す+から始まって下文字列が入る
                                                        '　ｋ３はｋ２が入ったあとの左の位置

                                                        i5 = xx + k + 5
                                                        i8 = 0
                                                        i3 = 0
                                                        i4 = 0
                                                        i6 = 0
                                                        i7 = 0

                                                        ' Character-by-character numerator drawing with
                                                        ' radical tracking in i3, i5, i6, i7 and i8,
                                                        ' matching gyou4 step for step.
                                                        For ij As Integer = 0 To sn1.Length - 1
                                                            If sn1.Substring(ij, 1) = "√" Then
                                                                g.DrawString("√", fnt, Brushes.Black, i5, yy - 12)
                                                                i3 = i5 + 15 + 5
                                                                '   左平行線を右に移動

                                                                i5 = i5 + 15 + 2
                                                                i8 = 6
                                                                i6 = 2

                                                                i7 = 0
                                                            ElseIf sn1.Substring(ij, 1) = "Æ" Then
                                                                g.DrawString("+", fnt, Brushes.Black, i5, yy - 14)
                                                                g.DrawString("-", fnt, Brushes.Black, i5, yy - 4)
                                                                i5 = i5 + 14
                                                            Else

                                                                g.DrawString(sn1.Substring(ij, 1), fnt, Brushes.Black, i5, yy - 12)
                                                                i5 = i5 + 14
                                                            End If
                                                            If i8 = 6 Then
                                                                If sn1.Substring(ij, 1) = "+" Or sn1.Substring(ij, 1) = "-" Then
                                                                    i7 = i5 + 5 - 14
                                                                End If
                                                            End If
                                                        Next
                                                        ' The overline ends at the last sign after the "√"
                                                        ' when one exists, and otherwise 5 pixels past the
                                                        ' numerator.
                                                        If i8 = 6 Then
                                                            i4 = i5 + 5
                                                            If i4 > i7 And i7 > 0 Then

                                                                g.DrawLine(pen1b, i3, yy - 11, i7, yy - 11)
                                                            Else

                                                                g.DrawLine(pen1b, i3, yy - 11, i4, yy - 11)
                                                            End If
                                                        End If


                                                        If sn2 = "x" Then
                                                            g.DrawString(sn2.ToString, fntcc, Brushes.Black, xx + k + 5 + i1 + i6, 23 + yy - 12 - 5)
                                                        Else

                                                            g.DrawString(sn2.ToString, fnt, Brushes.Black, xx + k + 5 + i1 + i6, 23 + yy - 12)
                                                        End If

                                                        i2 = sn1.ToString.Length * 13 + 5

                                                        g.DrawLine(pen1b, xx + k + 5, 25 + yy - 12, xx + k + i2 + 7 + i8, 25 + yy - 12)
                                                        k = k + i2 + 7 + 5 + i8
                                                        i = i + sn1.ToString.Length + 1

                                                    End If
                                                End If
                                            Else

                                                ' Fallback for every other character, including
                                                ' padding spaces: a 14-pixel slot, or 12 or 28
                                                ' pixels with two units when LenB differs from the
                                                ' length.
                                                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + k, yy)

                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    '普通なら
                                                    '基本文字は15
                                                    k = k + 14
                                                    i = i + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        k = k + 12
                                                    Else
                                                        k = k + 28
                                                    End If

                                                    i = i + 2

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
            ' Same wrap limits as gyou4, checked after each character: 2·su units or more than
            ' 27·su pixels.
            If i >= su * 2 Or k > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    '。があった時
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + k, yy)
                    ' Keeps st's length while letting the trailing period or comma be consumed by
                    ' the Remove at the end of the pass.
                    st = st & " "
                    st = st.Remove(0, 1)

                End If

                ii = k
                i = 0
                yy = yy + ko
                k = 0

            End If
            ' Drops the handled character, or the closing marker of a segment, so the next pass
            ' starts at the following character.
            st = st.Remove(0, 1)

        Next

    End Sub


End Class
