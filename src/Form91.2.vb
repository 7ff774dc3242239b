' Lays out a marked-up text string on a drawing surface one character at a time, turning marker
' characters into math notation (square roots, stacked fractions, small 2 and 3 superscripts, ±
' signs and runs with an arc over them) and wrapping to a new 40-pixel line when the current one
' grows too wide. gyouc and gyou44 hold the same logic and differ only in drawing to gc or to g44,
' so a change to one usually has to be copied into the other. Each call loops exactly as many
' times as st had characters on entry and removes the handled character from the front after every
' pass. Markers that consume a whole run in one pass append spaces so st never runs empty before
' the loop ends. Two counters are kept for the current line: xxx in pixels and wxx in narrow-cell
' units, and either one reaching its limit derived from su triggers the wrap.
Partial Public Class Form91
    Inherits Form

    ''' <summary>
    ''' Draws st on gc starting at (xx, yy). su sets the line width, so with su = 10 a line wraps
    ''' once wxx reaches 20 units or xxx passes 270 pixels. Both positions are ByVal, so the caller
    ''' never sees the final yy.
    ''' </summary>
    Public Sub gyouc(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) '行の書き出し

        Dim xxx, wxx As Integer
        ' Line pitch: every wrap moves yy down by this many pixels.
        Dim gyou As Integer = 40
        ' Shifting the text row 12 pixels down lets the fraction branch draw numerators at yy -
        ' 12, which is exactly the caller's y.
        yy = 12 + yy
        xxx = 0
        wxx = 0 '文字の横占有数
        Dim hu As Integer

        Dim i, j, fu2, ln, sy, sy2, k As Integer
        Dim zzz, zz3 As Integer
        Dim bunsu1, bunsu2 As String

        ' The pass count is fixed here even though st is rewritten inside the loop, which is why
        ' every multi-character marker pads st with spaces.
        Dim len As Integer = st.Length
        For i = 1 To len
            ' Every branch looks only at the first character of st. Lowercase a–z are drawn in
            ' fntcc, lifted 6 pixels, with a wider 22-pixel step for m and w.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then '英小文字だったら
                gc.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xxx, yy - 6)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    xxx = xxx + 22
                Else
                    xxx = xxx + 15
                End If
                wxx = wxx + 1
            Else
                ' ~ and ^ each consume one character and draw a small 3 or 2 in fntt, advancing 12
                ' pixels and one unit.
                If Microsoft.VisualBasic.Left(st, 1) = "~" Then '上付き文字
                    gc.DrawString("3", fntt, Brushes.Black, xx + xxx + 3, yy)
                    xxx = xxx + 12
                    wxx = wxx + 1
                Else
                    ' &text& draws a √ with the text 19 pixels to its right and a bar over the
                    ' text.
                    If Microsoft.VisualBasic.Left(st, 1) = "&" Then 'ルート
                        ' The closing & must be present; otherwise IndexOf returns -1 and Left
                        ' raises an exception. The 3 spaces added here plus Length + 2 more below
                        ' make up for the characters this single pass consumes.
                        st = st.Remove(0, 1) + "   "
                        fu2 = st.IndexOf("&")
                        bunsu1 = Microsoft.VisualBasic.Left(st, fu2)
                        bunsu2 = ""
                        For j = 1 To (bunsu1.Length + 2)
                            bunsu2 = bunsu2 + " "
                        Next
                        ' st now begins with the closing &, which the Remove(0, 1) at the bottom
                        ' of the loop discards.
                        st = st.Remove(0, fu2) + bunsu2
                        gc.DrawString("√", fnt, Brushes.Black, xx + xxx + 3, yy)
                        gc.DrawString(bunsu1, fnt, Brushes.Black, xx + xxx + 3 + 19, yy)
                        ' Example: &12& advances 2 × 16 + 24 = 56 pixels and 3 units, and the bar
                        ' then covers the last 32 pixels, the span of the digits.
                        xxx = xxx + bunsu1.Length * 16 + 24
                        wxx = wxx + bunsu1.Length + 1
                        ' The bar is placed from the already advanced xxx, so it has to stay after
                        ' the advance.
                        gc.DrawLine(pen1b, xx + xxx - bunsu1.Length * 16, yy + 1, xx + xxx, yy + 1)
                    Else
                        ' @text@ draws the run as one string at 16 pixels per character. The wrap
                        ' test runs only after the whole pass, so the run is never split across
                        ' lines.
                        If Microsoft.VisualBasic.Left(st, 1) = "@" Then '横一列
                            st = st.Remove(0, 1) + "   "
                            fu2 = st.IndexOf("@")
                            bunsu1 = Microsoft.VisualBasic.Left(st, fu2)
                            bunsu2 = ""
                            For j = 1 To (bunsu1.Length + 2)
                                bunsu2 = bunsu2 + " "
                            Next
                            st = st.Remove(0, fu2) + bunsu2
                            gc.DrawString(bunsu1, fnt, Brushes.Black, xx + xxx + 3, yy)
                            xxx = xxx + bunsu1.Length * 16
                            wxx = wxx + bunsu1.Length
                        Else
                            ' ¢text¢ draws the run like @ and then adds an arc 10 pixels high,
                            ' from 185 through 355 degrees, which is the upper half of the
                            ' ellipse.
                            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then '横一列
                                st = st.Remove(0, 1) + "   "
                                fu2 = st.IndexOf("¢")
                                bunsu1 = Microsoft.VisualBasic.Left(st, fu2)
                                bunsu2 = ""
                                For j = 1 To (bunsu1.Length + 2)
                                    bunsu2 = bunsu2 + " "
                                Next
                                st = st.Remove(0, fu2) + bunsu2
                                gc.DrawString(bunsu1, fnt, Brushes.Black, xx + xxx + 3, yy)
                                xxx = xxx + bunsu1.Length * 16
                                wxx = wxx + bunsu1.Length
                                ' A two-character run, 32 pixels wide, gets a 24-pixel arc
                                ' starting 8 pixels in. Any other length gets a 40-pixel arc
                                ' starting 17 pixels left of the run's midpoint; for three
                                ' characters (48 pixels) that runs from 7 pixels in to 1 pixel
                                ' short of the end.
                                If bunsu1.Length = 2 Then
                                    gc.DrawArc(pen1b, xx + xxx - bunsu1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    gc.DrawArc(pen1b, xx + xxx - bunsu1.Length * 8 - 17, yy - 2, 40, 10, 185, 170)

                                End If
                            Else

                                ' £text£ draws the run in fnti. How far it advances depends on how
                                ' LenB(bunsu1) compares with the character count.
                                If Microsoft.VisualBasic.Left(st, 1) = "£" Then '中央に揃える
                                    st = st.Remove(0, 1) + "   "
                                    fu2 = st.IndexOf("£")
                                    bunsu1 = Microsoft.VisualBasic.Left(st, fu2)
                                    bunsu2 = ""
                                    For j = 1 To (bunsu1.Length + 2)
                                        bunsu2 = bunsu2 + " "
                                    Next
                                    st = st.Remove(0, fu2) + bunsu2
                                    gc.DrawString(bunsu1, fnti, Brushes.Black, xx + xxx + 3, yy)
                                    'もし全部全角なら
                                    If bunsu1.Length = LenB(bunsu1) Then
                                        ' When LenB equals the character count, each character
                                        ' gets a 32-pixel cell and one unit.
                                        xxx = xxx + bunsu1.Length * 32
                                        wxx = wxx + bunsu1.Length
                                    Else
                                        ' Otherwise d = LenB - Length characters count at 32
                                        ' pixels and the rest at 14. For example, 3 characters
                                        ' with LenB 4 give d = 1, so 32 + 2 × 14 = 60 pixels and 1
                                        ' + 2 / 2 = 2 units. The / is floating-point, so an odd
                                        ' remainder leaves a .5 that is rounded to even when it is
                                        ' stored back into the Integer wxx.
                                        xxx = xxx + (LenB(bunsu1) - bunsu1.Length) * 32 + (bunsu1.Length - (LenB(bunsu1) - bunsu1.Length)) * 14
                                        '英語のつもりが全部数字なら
                                        wxx = wxx + (LenB(bunsu1) - bunsu1.Length) + (bunsu1.Length - (LenB(bunsu1) - bunsu1.Length)) / 2
                                    End If
                                Else
                                    ' Æ becomes a ± made by stacking + over a - drawn 10 pixels
                                    ' lower. It takes 17 pixels and one unit.
                                    If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then '±記号
                                        gc.DrawString("+", fnt, Brushes.Black, xx + xxx + 3, yy - 2)
                                        gc.DrawString("-", fnt, Brushes.Black, xx + xxx + 3, yy + 8)
                                        xxx = xxx + 17
                                        wxx = wxx + 1
                                    Else
                                        If Microsoft.VisualBasic.Left(st, 1) = "^" Then '上付き文字
                                            gc.DrawString("2", fntt, Brushes.Black, xx + xxx + 3, yy)
                                            xxx = xxx + 12
                                            wxx = wxx + 1
                                        Else
                                            ' #numerator/denominator# draws a fraction. A / and a
                                            ' closing # must follow, or IndexOf returns -1 and
                                            ' Left throws.
                                            If Microsoft.VisualBasic.Left(st, 1) = "#" Then '分数リスト　#分子/分母#単独でリストにある場合には分母への再利用ができない
                                                st = st.Remove(0, 1) + " "
                                                fu2 = st.IndexOf("/")
                                                ' The numerator ends at the first /, so it cannot
                                                ' contain one.
                                                bunsu1 = Microsoft.VisualBasic.Left(st, fu2)
                                                ' A fraction uses numerator + denominator + 3
                                                ' characters in one pass and adds at least 1 + 6 + 6 = 13
                                                ' padding characters, some of them ideographic
                                                ' spaces.
                                                st = st.Remove(0, fu2 + 1) + "   　  "
                                                ' The denominator runs up to the next #, so it
                                                ' cannot contain #.
                                                fu2 = st.IndexOf("#")
                                                bunsu2 = Microsoft.VisualBasic.Left(st, fu2)
                                                ' st now starts at the closing #, which is removed
                                                ' at the end of the pass. The Space term adds
                                                ' padding only when numerator and denominator
                                                ' together exceed 11 characters.
                                                st = st.Remove(0, fu2) + "    　 " + Space(Math.Max(0, bunsu1.Length + bunsu2.Length - 11))
                                                ' A zero numerator is drawn as a lone 0, with no bar
                                                ' and no denominator.
                                                If bunsu1 = "0" Then '分子が0の場合
                                                    gc.DrawString("0", fnt, Brushes.Black, xx + xxx, yy)
                                                    xxx = xxx + 15
                                                    wxx = wxx + 1
                                                Else
                                                    ' A denominator of exactly "1" collapses to the
                                                    ' numerator drawn inline at 15 pixels per character.
                                                    If bunsu2 = "1" Then
                                                        gc.DrawString(bunsu1, fnt, Brushes.Black, xx + xxx, yy)
                                                        xxx = xxx + bunsu1.Length * 15
                                                        wxx = wxx + bunsu1.ToString.Length
                                                    Else
                                                        If bunsu1.ToString.Length < bunsu2.ToString.Length Then '分子の文字数が分母より少ない場合
                                                            ' The numerator moves right 7 pixels per character
                                                            ' it lacks, which centres it over the denominator.
                                                            ' For 1/12: j = 7, the bar runs from +5 to +38, and
                                                            ' the fraction takes 43 pixels and 3 units.
                                                            j = (bunsu2.ToString.Length - bunsu1.ToString.Length) * 7

                                                            ' A lone x numerator is drawn 5 pixels higher than
                                                            ' other numerators.
                                                            If bunsu1 = "x" Then
                                                                gc.DrawString(bunsu1.ToString, fnt, Brushes.Black, xx + xxx + 5 + j, yy - 12 - 5)
                                                            Else
                                                                gc.DrawString(bunsu1.ToString, fnt, Brushes.Black, xx + xxx + 5 + j, yy - 12)

                                                            End If
                                                            ' The denominator sits 23 pixels below the caller's
                                                            ' y, and the bar 2 pixels below that.
                                                            gc.DrawString(bunsu2.ToString, fnt, Brushes.Black, xx + xxx + 5, 23 + yy - 12)
                                                            ' Bar length is 13 pixels per denominator character
                                                            ' plus 5. The advance adds 7 + 5 more.
                                                            fu2 = bunsu2.ToString.Length * 13 + 5
                                                            gc.DrawLine(pen1b, xx + xxx + 5, 25 + yy - 12, xx + xxx + fu2 + 7, 25 + yy - 12)
                                                            xxx = xxx + fu2 + 7 + 5

                                                            wxx = wxx + bunsu2.ToString.Length + 1
                                                        Else ' 分子の文字数が分母より長い場合
                                                            ' This branch is reached when the numerator is at
                                                            ' least as long as the denominator, including equal
                                                            ' lengths, and j now centres the denominator. The
                                                            ' numerator is drawn character by character at
                                                            ' 14-pixel steps from fu2 so that √ and Æ inside it
                                                            ' can be handled.
                                                            j = (bunsu1.ToString.Length - bunsu2.ToString.Length) * 7
                                                            fu2 = xx + xxx + 5
                                                            ' sy is where a radical bar starts, zzz is where it
                                                            ' stops early, zz3 nudges the denominator, and ln
                                                            ' widens the fraction once a √ appears.
                                                            sy = 0
                                                            zzz = 0
                                                            zz3 = 0
                                                            ln = 0
                                                            sy2 = 0
                                                            For k = 0 To bunsu1.Length - 1
                                                                ' After a √ the radical bar will start 5 pixels past
                                                                ' the 15-pixel glyph and the pen moves 17. zzz is
                                                                ' reset, so only a sign after the latest √ can cut
                                                                ' the bar short.
                                                                If bunsu1.Substring(k, 1) = "√" Then
                                                                    gc.DrawString("√", fnt, Brushes.Black, fu2, yy - 12)
                                                                    sy = fu2 + 15 + 5
                                                                    fu2 = fu2 + 15 + 2
                                                                    ln = 6
                                                                    zz3 = 2
                                                                    zzz = 0
                                                                Else
                                                                    'ルート以外の文字の変換
                                                                    If bunsu1.Substring(k, 1) = "Æ" Then
                                                                        gc.DrawString("+", fnt, Brushes.Black, fu2, yy - 2 - 12)
                                                                        gc.DrawString("-", fnt, Brushes.Black, fu2, yy - 4)
                                                                        fu2 = fu2 + 14
                                                                    Else
                                                                        gc.DrawString(bunsu1.Substring(k, 1), fnt, Brushes.Black, fu2, yy - 12)
                                                                        fu2 = fu2 + 14
                                                                    End If
                                                                    ' Once a √ has been seen, a + or - sets zzz to 5
                                                                    ' pixels into that sign, ending the radical bar
                                                                    ' there. A later sign overwrites an earlier one.
                                                                    If ln = 6 Then
                                                                        '+と-が分数のケースがあるかも
                                                                        If bunsu1.Substring(k, 1) = "+" Or bunsu1.Substring(k, 1) = "-" Then
                                                                            zzz = fu2 + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next

                                                            ' Example, √3+1 over 2 with X = xx + xxx: sy = X+25,
                                                            ' the + sets zzz = X+41, and sy2 = X+69. The bar
                                                            ' runs from X+25 to X+41, covering only the 3.
                                                            If ln = 6 Then
                                                                sy2 = fu2 + 5
                                                                ' zzz > 0 means a sign followed the √. Without one,
                                                                ' the bar runs to 5 pixels past the last character.
                                                                If sy2 > zzz And zzz > 0 Then
                                                                    gc.DrawLine(pen1b, sy, yy - 11, zzz, yy - 11)
                                                                Else
                                                                    gc.DrawLine(pen1b, sy, yy - 11, sy2, yy - 11)
                                                                End If
                                                            End If

                                                            ' The denominator is shifted by j plus zz3, which is
                                                            ' 2 when a √ was drawn. A lone x uses fntcc, raised
                                                            ' 5 pixels.
                                                            If bunsu2 = "x" Then
                                                                gc.DrawString(bunsu2.ToString, fntcc, Brushes.Black, xx + xxx + 5 + j + zz3, 23 + yy - 12 - 5)
                                                            Else
                                                                gc.DrawString(bunsu2.ToString, fnt, Brushes.Black, xx + xxx + 5 + j + zz3, 23 + yy - 12)
                                                            End If
                                                            ' The bar and the advance both use 13 pixels per
                                                            ' numerator character plus 5, widened by ln = 6 when
                                                            ' a √ was drawn. For √3+1 over 2 that is a 75-pixel
                                                            ' advance.
                                                            fu2 = bunsu1.ToString.Length * 13 + 5

                                                            gc.DrawLine(pen1b, xx + xxx + 5, 25 + yy - 12, xx + xxx + fu2 + 7 + ln, 25 + yy - 12)
                                                            xxx = xxx + fu2 + 7 + 5 + ln
                                                            ' Width units are the numerator length plus one, so
                                                            ' √3+1 adds 5.
                                                            wxx = wxx + bunsu1.ToString.Length + 1
                                                        End If

                                                    End If
                                                End If

                                            Else '普通に出力
                                                ' Any other character is drawn in fnt, including the
                                                ' padding spaces that reach the front late in the
                                                ' loop. When LenB equals its length it takes 14
                                                ' pixels and one unit; otherwise it takes two units
                                                ' and 28 pixels, or 12 for °.
                                                gc.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xxx, yy)
                                                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                    xxx = xxx + 14
                                                    wxx = wxx + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                        xxx = xxx + 12
                                                    Else
                                                        xxx = xxx + 28
                                                    End If
                                                    wxx = wxx + 2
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
            ' The wrap test runs after every pass. Mid(st, 2, 1) is the character after the one
            ' just handled, because the current one is only removed at the end of the pass.
            If wxx >= su * 2 Or xxx > 27 * su Then
                ' A following 。，, or ｡ is drawn at the end of this line rather than starting the
                ' next one. The Remove here drops the current character, the appended space keeps
                ' st long enough, and the Remove at the end of the pass drops the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    gc.DrawString((Mid(st, 2, 1)), fnt, Brushes.Black, xx + xxx, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                hu = xxx
                wxx = 0
                ' The next line starts 40 pixels down at the left edge xx.
                yy = yy + gyou
                xxx = 0
            End If
            ' Drops the character handled in this pass, or the closing marker of a run. Trailing
            ' padding spaces are still drawn and advance xxx and wxx, so they can trigger a wrap.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Same layout as gyouc, step for step, but drawing on g44. xx, yy and su mean the same, and
    ''' any change to marker handling must be made in both methods to keep their output alike.
    ''' </summary>
    Public Sub gyou44(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) '行の書き出し

        Dim xxx, wxx As Integer
        ' 40-pixel line pitch for wraps.
        Dim gyou As Integer = 40
        ' The 12-pixel shift leaves room for fraction numerators, which are drawn 12 pixels above
        ' the text row.
        yy = 12 + yy
        xxx = 0
        wxx = 0 '文字の横占有数
        Dim hu As Integer

        Dim i, j, fu2, ln, sy, sy2, k As Integer
        Dim zzz, zz3 As Integer
        Dim bunsu1, bunsu2 As String

        ' Fixed pass count. Markers that consume several characters in one pass rely on the
        ' padding they append.
        Dim len As Integer = st.Length
        For i = 1 To len
            ' One character or one whole marker run is handled per pass, chosen by the first
            ' character of st.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then '英小文字だったら
                g44.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xxx, yy - 6)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    xxx = xxx + 22
                Else
                    xxx = xxx + 15
                End If
                wxx = wxx + 1
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "~" Then '上付き文字
                    g44.DrawString("3", fntt, Brushes.Black, xx + xxx + 3, yy)
                    xxx = xxx + 12
                    wxx = wxx + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "&" Then 'ルート
                        ' For &23& this pass consumes 4 characters (three more than one pass's
                        ' share), while 3 + 4 = 7 spaces are appended. A missing closing & makes
                        ' IndexOf return -1, and Left throws.
                        st = st.Remove(0, 1) + "   "
                        fu2 = st.IndexOf("&")
                        bunsu1 = Microsoft.VisualBasic.Left(st, fu2)
                        bunsu2 = ""
                        For j = 1 To (bunsu1.Length + 2)
                            bunsu2 = bunsu2 + " "
                        Next
                        st = st.Remove(0, fu2) + bunsu2
                        g44.DrawString("√", fnt, Brushes.Black, xx + xxx + 3, yy)
                        g44.DrawString(bunsu1, fnt, Brushes.Black, xx + xxx + 3 + 19, yy)
                        ' Example: &2& advances 16 + 24 = 40 pixels and 2 units, and the bar
                        ' covers the last 16 pixels.
                        xxx = xxx + bunsu1.Length * 16 + 24
                        wxx = wxx + bunsu1.Length + 1
                        g44.DrawLine(pen1b, xx + xxx - bunsu1.Length * 16, yy + 1, xx + xxx, yy + 1)
                    Else
                        ' @ run: drawn whole on the current line at 16 pixels per character, with
                        ' no wrap inside it.
                        If Microsoft.VisualBasic.Left(st, 1) = "@" Then '横一列
                            st = st.Remove(0, 1) + "   "
                            fu2 = st.IndexOf("@")
                            bunsu1 = Microsoft.VisualBasic.Left(st, fu2)
                            bunsu2 = ""
                            For j = 1 To (bunsu1.Length + 2)
                                bunsu2 = bunsu2 + " "
                            Next
                            st = st.Remove(0, fu2) + bunsu2
                            g44.DrawString(bunsu1, fnt, Brushes.Black, xx + xxx + 3, yy)
                            xxx = xxx + bunsu1.Length * 16
                            wxx = wxx + bunsu1.Length
                        Else
                            ' ¢ run with an upper-half arc over it. A two-character run gets a
                            ' 24-pixel arc; any other length gets a fixed 40-pixel arc around the
                            ' run's midpoint.
                            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then '横一列
                                st = st.Remove(0, 1) + "   "
                                fu2 = st.IndexOf("¢")
                                bunsu1 = Microsoft.VisualBasic.Left(st, fu2)
                                bunsu2 = ""
                                For j = 1 To (bunsu1.Length + 2)
                                    bunsu2 = bunsu2 + " "
                                Next
                                st = st.Remove(0, fu2) + bunsu2
                                g44.DrawString(bunsu1, fnt, Brushes.Black, xx + xxx + 3, yy)
                                xxx = xxx + bunsu1.Length * 16
                                wxx = wxx + bunsu1.Length
                                If bunsu1.Length = 2 Then
                                    g44.DrawArc(pen1b, xx + xxx - bunsu1.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g44.DrawArc(pen1b, xx + xxx - bunsu1.Length * 8 - 17, yy - 2, 40, 10, 185, 170)

                                End If
                            Else

                                ' £ run drawn in fnti, padded exactly like the other run markers.
                                If Microsoft.VisualBasic.Left(st, 1) = "£" Then '中央に揃える
                                    st = st.Remove(0, 1) + "   "
                                    fu2 = st.IndexOf("£")
                                    bunsu1 = Microsoft.VisualBasic.Left(st, fu2)
                                    bunsu2 = ""
                                    For j = 1 To (bunsu1.Length + 2)
                                        bunsu2 = bunsu2 + " "
                                    Next
                                    st = st.Remove(0, fu2) + bunsu2
                                    g44.DrawString(bunsu1, fnti, Brushes.Black, xx + xxx + 3, yy)
                                    'もし全部全角なら
                                    If bunsu1.Length = LenB(bunsu1) Then
                                        ' Example: two characters with LenB 2 advance 64 pixels
                                        ' and 2 units.
                                        xxx = xxx + bunsu1.Length * 32
                                        wxx = wxx + bunsu1.Length
                                    Else
                                        ' Example: 2 characters with LenB 3 give d = 1, so 32 + 14
                                        ' = 46 pixels and 1 + 0.5 units. The half is rounded to
                                        ' even when it is stored in wxx.
                                        xxx = xxx + (LenB(bunsu1) - bunsu1.Length) * 32 + (bunsu1.Length - (LenB(bunsu1) - bunsu1.Length)) * 14
                                        '英語のつもりが全部数字なら
                                        wxx = wxx + (LenB(bunsu1) - bunsu1.Length) + (bunsu1.Length - (LenB(bunsu1) - bunsu1.Length)) / 2
                                    End If
                                Else
                                    ' ± built from + over -, 17 pixels wide.
                                    If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then '±記号
                                        g44.DrawString("+", fnt, Brushes.Black, xx + xxx + 3, yy - 2)
                                        g44.DrawString("-", fnt, Brushes.Black, xx + xxx + 3, yy + 8)
                                        xxx = xxx + 17
                                        wxx = wxx + 1
                                    Else
                                        ' Small 2 in fntt, as ~ gives a small 3.
                                        If Microsoft.VisualBasic.Left(st, 1) = "^" Then '上付き文字
                                            g44.DrawString("2", fntt, Brushes.Black, xx + xxx + 3, yy)
                                            xxx = xxx + 12
                                            wxx = wxx + 1
                                        Else
                                            If Microsoft.VisualBasic.Left(st, 1) = "#" Then '分数リスト　#分子/分母#単独でリストにある場合には分母への再利用ができない
                                                ' Fraction marker: the / and the closing # must both
                                                ' exist after it.
                                                st = st.Remove(0, 1) + " "
                                                fu2 = st.IndexOf("/")
                                                bunsu1 = Microsoft.VisualBasic.Left(st, fu2)
                                                ' For #12/5# the pass consumes 6 characters while 1
                                                ' + 6 + 6 = 13 padding characters are appended.
                                                ' Space(...) adds more only beyond 11 combined
                                                ' characters.
                                                st = st.Remove(0, fu2 + 1) + "   　  "
                                                fu2 = st.IndexOf("#")
                                                bunsu2 = Microsoft.VisualBasic.Left(st, fu2)
                                                st = st.Remove(0, fu2) + "    　 " + Space(Math.Max(0, bunsu1.Length + bunsu2.Length - 11))
                                                ' A numerator of 0 prints just 0. A denominator of 1
                                                ' prints the numerator inline.
                                                If bunsu1 = "0" Then '分子が0の場合
                                                    g44.DrawString("0", fnt, Brushes.Black, xx + xxx, yy)
                                                    xxx = xxx + 15
                                                    wxx = wxx + 1
                                                Else
                                                    If bunsu2 = "1" Then
                                                        g44.DrawString(bunsu1, fnt, Brushes.Black, xx + xxx, yy)
                                                        xxx = xxx + bunsu1.Length * 15
                                                        wxx = wxx + bunsu1.ToString.Length
                                                    Else
                                                        If bunsu1.ToString.Length < bunsu2.ToString.Length Then '分子の文字数が分母より少ない場合
                                                            ' Example 3/100: j = 14, fu2 = 44, the bar runs from
                                                            ' +5 to +51, and the fraction takes 56 pixels and 4
                                                            ' units.
                                                            j = (bunsu2.ToString.Length - bunsu1.ToString.Length) * 7

                                                            If bunsu1 = "x" Then
                                                                g44.DrawString(bunsu1.ToString, fnt, Brushes.Black, xx + xxx + 5 + j, yy - 12 - 5)
                                                            Else
                                                                g44.DrawString(bunsu1.ToString, fnt, Brushes.Black, xx + xxx + 5 + j, yy - 12)

                                                            End If
                                                            g44.DrawString(bunsu2.ToString, fnt, Brushes.Black, xx + xxx + 5, 23 + yy - 12)
                                                            fu2 = bunsu2.ToString.Length * 13 + 5
                                                            g44.DrawLine(pen1b, xx + xxx + 5, 25 + yy - 12, xx + xxx + fu2 + 7, 25 + yy - 12)
                                                            xxx = xxx + fu2 + 7 + 5

                                                            wxx = wxx + bunsu2.ToString.Length + 1
                                                        Else ' 分子の文字数が分母より長い場合
                                                            ' Numerator at least as long as the denominator:
                                                            ' drawn per character so that √ and Æ can be handled
                                                            ' inside it.
                                                            j = (bunsu1.ToString.Length - bunsu2.ToString.Length) * 7
                                                            fu2 = xx + xxx + 5
                                                            sy = 0
                                                            zzz = 0
                                                            zz3 = 0
                                                            ln = 0
                                                            sy2 = 0
                                                            For k = 0 To bunsu1.Length - 1
                                                                ' √ sets where the radical bar begins and adds ln =
                                                                ' 6 to the fraction width.
                                                                If bunsu1.Substring(k, 1) = "√" Then
                                                                    g44.DrawString("√", fnt, Brushes.Black, fu2, yy - 12)
                                                                    sy = fu2 + 15 + 5
                                                                    fu2 = fu2 + 15 + 2
                                                                    ln = 6
                                                                    zz3 = 2
                                                                    zzz = 0
                                                                Else
                                                                    'ルート以外の文字の変換
                                                                    If bunsu1.Substring(k, 1) = "Æ" Then
                                                                        g44.DrawString("+", fnt, Brushes.Black, fu2, yy - 2 - 12)
                                                                        g44.DrawString("-", fnt, Brushes.Black, fu2, yy - 4)
                                                                        fu2 = fu2 + 14
                                                                    Else
                                                                        g44.DrawString(bunsu1.Substring(k, 1), fnt, Brushes.Black, fu2, yy - 12)
                                                                        fu2 = fu2 + 14
                                                                    End If
                                                                    ' A + or - after a √ ends the radical bar at that
                                                                    ' sign.
                                                                    If ln = 6 Then
                                                                        '+と-が分数のケースがあるかも
                                                                        If bunsu1.Substring(k, 1) = "+" Or bunsu1.Substring(k, 1) = "-" Then
                                                                            zzz = fu2 + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next

                                                            ' sy2 is 5 pixels past the last numerator character
                                                            ' and is used unless a sign cut the bar shorter.
                                                            If ln = 6 Then
                                                                sy2 = fu2 + 5
                                                                If sy2 > zzz And zzz > 0 Then
                                                                    g44.DrawLine(pen1b, sy, yy - 11, zzz, yy - 11)
                                                                Else
                                                                    g44.DrawLine(pen1b, sy, yy - 11, sy2, yy - 11)
                                                                End If
                                                            End If

                                                            ' Denominator centred by j, plus 2 after a √.
                                                            If bunsu2 = "x" Then
                                                                g44.DrawString(bunsu2.ToString, fntcc, Brushes.Black, xx + xxx + 5 + j + zz3, 23 + yy - 12 - 5)
                                                            Else
                                                                g44.DrawString(bunsu2.ToString, fnt, Brushes.Black, xx + xxx + 5 + j + zz3, 23 + yy - 12)
                                                            End If
                                                            ' 13 pixels per numerator character plus 5, plus ln,
                                                            ' sets both the bar and the advance.
                                                            fu2 = bunsu1.ToString.Length * 13 + 5

                                                            g44.DrawLine(pen1b, xx + xxx + 5, 25 + yy - 12, xx + xxx + fu2 + 7 + ln, 25 + yy - 12)
                                                            xxx = xxx + fu2 + 7 + 5 + ln
                                                            wxx = wxx + bunsu1.ToString.Length + 1
                                                        End If

                                                    End If
                                                End If

                                            Else '普通に出力
                                                ' Plain characters are drawn in fnt. ° gets a narrow
                                                ' 12-pixel step even though it counts two units.
                                                g44.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xxx, yy)
                                                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                    xxx = xxx + 14
                                                    wxx = wxx + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                        xxx = xxx + 12
                                                    Else
                                                        xxx = xxx + 28
                                                    End If
                                                    wxx = wxx + 2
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
            ' With su = 8 a line wraps once wxx reaches 16 or xxx exceeds 216 pixels.
            If wxx >= su * 2 Or xxx > 27 * su Then
                ' Punctuation that would start the next line is drawn at the end of this one and
                ' consumed together with the current character.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g44.DrawString((Mid(st, 2, 1)), fnt, Brushes.Black, xx + xxx, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                hu = xxx
                wxx = 0
                ' Move down one line pitch and restart at xx with both counters cleared.
                yy = yy + gyou
                xxx = 0
            End If
            ' Removes this pass's character. The loop ends after the original length in passes,
            ' whatever padding is left in st.
            st = st.Remove(0, 1)
        Next
    End Sub
End Class
