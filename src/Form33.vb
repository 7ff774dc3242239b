' Shows six pictures, each with a caption strip, taken from Form31 in a two-column grid on one
' canvas, and lets the user print the form or copy the canvas to the clipboard. Load draws
' everything into img through g and hands it to PictureBox1. Printing goes Button1_Click →
' PrintForm → CaptureControl, which copies the form's on-screen pixels with GDI BitBlt, and the
' PrintPage handler then draws that capture. The gyou routines lay out text one character at a
' time, reading a small inline markup for italic letters, superscripts, ± and stacked fractions,
' and wrap lines while drawing onto g or g3. The shared canvases, fonts and pens live for the
' form's lifetime and are released in the Disposed handler.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Public Class Form33
    Private memoryImage As Bitmap
    ''' <summary>
    ''' Form33_Load reassigns this and the other kotacan and g4can fields to Form31's bitmaps before
    ''' anything is drawn from them.
    ''' </summary>
    Dim kotacan1 As New Bitmap(600, 600)
    Dim kotacan2 As New Bitmap(600, 600)
    Dim kotacan3 As New Bitmap(600, 600)
    Dim kotacan4 As New Bitmap(600, 600)
    Dim kotacan5 As New Bitmap(600, 600)
    Dim kotacan6 As New Bitmap(600, 600)
    Dim g4can1 As New Bitmap(600, 50)
    Dim g4can2 As New Bitmap(600, 50)
    Dim g4can3 As New Bitmap(600, 50)
    Dim g4can4 As New Bitmap(600, 50)
    Dim g4can5 As New Bitmap(600, 50)
    Dim g4can6 As New Bitmap(600, 50)
    ''' <summary>
    ''' Main canvas: Load paints it, PictureBox1 displays it, and gyou and gyou2 also draw onto it
    ''' through g.
    ''' </summary>
    Dim img As New Bitmap(800, 1600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(100, 100)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Drawn on only by gyou23, through g3.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 1600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' Italic face for lowercase a–z in the gyou routines, drawn 6 px higher than the body font so
    ''' it lines up.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' Small font for superscript digits and for the cell number labels drawn in Load.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)

    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)

    ''' <summary>
    ''' Both arrays hold 28 elements, indexes 0 to 27.
    ''' </summary>
    Dim monkota(27) As Integer
    Dim monkotas(27) As String
    ''' <summary>
    ''' GDI block copy between two device contexts; CaptureControl uses it to copy screen pixels
    ''' into a bitmap.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" Alias "BitBlt" _
            (ByVal hdcDest As IntPtr, ByVal nXDest As Integer,
            ByVal nYDest As Integer, ByVal nWidth As Integer,
            ByVal nHeight As Integer, ByVal hdcSrc As IntPtr,
            ByVal nXSrc As Integer, ByVal nYSrc As Integer,
            ByVal dwRop As Integer) As Boolean

    ''' <summary>
    ''' Raster operation that copies source pixels unchanged to the destination.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020

    ''' <summary>
    ''' Counts the Shift_JIS bytes of a string. For a single character, 1 means half-width (e.g.
    ''' "A") and 2 means full-width (e.g. "あ"), which the gyou routines use to choose a 15 px or 28
    ''' px advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length;
    ''' e.g. sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab".
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If (iLength <= stTarget.Length) Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer; e.g.
    ''' sLeft("abcde", 2) gives "ab".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If (iLength <= stTarget.Length) Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function


    ''' <summary>
    ''' Captures the form before the print dialog opens, so the dialog never appears in the image.
    ''' PrintDocument.Print raises PrintPage before it returns, so the handler still sees a live
    ''' memoryImage, which Finally disposes afterwards. Cancelling the dialog skips printing but
    ''' still frees everything.
    ''' </summary>
    Sub PrintForm(ByVal frm As Form)
        'フォーム全体のイメージをキャプチャし、Bitmapオブジェクトを取得する
        memoryImage = CaptureControl(frm)
        'PrintDocumentオブジェクトの作成
        Dim pd As New PrintDocument()
        'PrintPageイベントハンドラの追加
        AddHandler pd.PrintPage, AddressOf PrintDocument1_PrintPage
        'PrintDialogオブジェクトの作成
        Dim ppd As New PrintDialog()
        'PrintDocumentの指定
        ppd.Document = pd
        Try
            '印刷ダイアログを表示し、OKを押されたときは印刷する
            If ppd.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        Finally
            'リソースを解放する
            ppd.Dispose()
            pd.Dispose()
            memoryImage.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Copies the control's client area, as it currently appears on screen, into a new bitmap of
    ''' the same size by BitBlt from the control's window DC to a DC on the bitmap. Passing g to the
    ''' Bitmap constructor gives the bitmap the control's screen resolution. The caller owns the
    ''' returned bitmap; PrintForm disposes it.
    ''' </summary>
    Function CaptureControl(ByVal ctrl As Control) As Bitmap

        'コントロールのGraphicsオブジェクトを取得する
        Dim g As Graphics = ctrl.CreateGraphics
        'コントロールの外観を描画するBitmapの作成
        Dim img As New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, g)
        'BitBltがGraphicsオブジェクトのHDCを必要とするため、取得する
        Dim memg As Graphics = Graphics.FromImage(img)
        ' While an HDC is held, its Graphics object is locked against GDI+ calls, so both HDCs are
        ' released before the Graphics objects are disposed.
        Dim dc1 As IntPtr = g.GetHdc
        Dim dc2 As IntPtr = memg.GetHdc
        'コントロールのイメージをBitmapに描画する
        BitBlt(dc2, 0, 0, img.Width, img.Height, dc1, 0, 0, SRCCOPY)
        g.ReleaseHdc(dc1)
        memg.ReleaseHdc(dc2)

        memg.Dispose()
        g.Dispose()

        Return img

    End Function
    ''' <summary>
    ''' Draws the capture at (75, 75) in page units; HasMorePages is left False, so each job is one
    ''' page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        '余白部分を少し開ける
        e.Graphics.DrawImage(Me.memoryImage, 75, 75)

    End Sub
    ''' <summary>
    ''' Hides the button and turns the background white for the capture. Finally puts both back even
    ''' when printing throws or the dialog is cancelled.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim prevBackColor As Color = Me.BackColor
        Button1.Hide()
        Me.BackColor = Color.White
        ' Refresh forces the repaint before PrintForm runs; because the capture reads what is on
        ' screen, skipping it could capture the button and the old colour.
        Me.Refresh()
        Try
            '印刷のメソッドを呼び出し
            PrintForm(Me)
        Finally
            ' After printing, the form background returns to what it was.
            Me.BackColor = prevBackColor

            Button1.Show()
        End Try

    End Sub


    '行揃え
    Sub gyou(ByVal st As String, ByVal su As Integer)
        'すべてのデータを正座表示
        'st：データ su：1行の文字数
        Dim x1, sumL, sumLL As Integer
        ' Lays out st from (0, 0) on g. x1 is the pen x, sumL the current line's y, and sumLL the
        ' line width in half-width units; lines are 40 px apart.
        Dim dya2 = 40
        Dim mae As Integer
        sumL = 0
        sumLL = 0
        x1 = 0

        ' The bound is fixed from the starting length, and each pass removes exactly one leading
        ' character, so st is consumed completely; e.g. "ab" runs twice.
        For i = 1 To st.Length
            ' Lowercase letters use the italic font, advancing 15 px; "^" draws a small
            ' superscript 2 and advances 12 px.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, x1, sumL - 6)
                x1 += 15
                sumLL += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, x1 + 3, sumL)
                x1 += 12
                sumLL += 1
            Else
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, x1, sumL)
                ' A byte count equal to the character count marks a half-width character (15 px, 1
                ' unit); otherwise 28 px and 2 units.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x1 += 15
                    sumLL += 1
                Else
                    x1 += 28
                    sumLL += 2
                End If
            End If
            ' Wraps once the line reaches su full-width characters; e.g. su = 10 wraps at 20
            ' units, which is ten full-width or twenty half-width characters.
            If sumLL >= su * 2 Then
                ' If the next character is a comma or full stop, it is drawn at the end of this
                ' line instead of starting the next one. Appending a space and dropping the
                ' current character leaves the punctuation first, so the removal at loop end
                ' consumes it and st still shrinks by one per pass.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, x1, sumL)
                    st += " "
                    st = Strings.Right(st, st.Length - 1)
                End If
                mae = x1
                sumLL = 0
                sumL = sumL + dya2
                x1 = 0
            End If
            st = Strings.Right(st, st.Length - 1)
        Next

    End Sub
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        'xx：横バリュー  yy：縦バリュー   st：データ     su：1行の文字数
        Dim sum1, sumL, sumLL As Integer
        Dim dya2 = 40
        Dim str1, str2 As String
        Dim msbn, msum, msr As Integer

        yy = 12 + yy
        sumL = 0
        sumLL = 0

        ' Markup branches consume several characters in one pass, so they append spaces to st; the
        ' fixed pass count then draws those spaces as blank advances instead of running past the
        ' end.
        For i = 1 To st.Length

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + sumL, yy - 6)
                sumL += 15
                sumLL += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + sumL + 3, yy)
                sumL += 12
                sumLL += 1
            ElseIf Strings.Left(st, 1) = "@" Then
                ' Text up to the next @ is drawn verbatim, 16 px and 1 unit per character. E.g.
                ' "@ab@c": st becomes "ab@c   ", msbn = 2, str1 = "ab", and st is left as "@c"
                ' plus seven spaces, so the loop-end removal drops the closing @. Without a
                ' closing @, IndexOf returns -1 and Strings.Left throws.
                st = Strings.Right(st, st.Length - 1) + "   "
                msbn = st.IndexOf("@")
                str1 = Strings.Left(st, msbn)
                str2 = ""
                For I1 = 1 To str1.Length + 2
                    str2 += " "
                Next
                st = Strings.Right(st, st.Length - msbn) + str2
                g.DrawString(str1, fnt, Brushes.Black, xx + sumL + 3, yy)
                sumL += str1.Length * 16
                sumLL += str1.Length
            ElseIf Strings.Left(st, 1) = "&" Then
                ' The plus, drawn 2 px up, and the minus, drawn 8 px down, overlap to form a ±
                ' sign 17 px wide.
                g.DrawString("+", fnt, Brushes.Black, xx + sumL + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + sumL + 3, yy + 8)
                sumL += 17
                sumLL += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + sumL + 3, yy)
                sumL += 12
                sumLL += 1
            ElseIf Strings.Left(st, 1) = "#" Then

                ' str1 is the text up to /, and str2 the text up to the closing #. E.g. "#3/4#x"
                ' gives str1 = "3" and str2 = "4" and leaves st starting "#x", followed by padding
                ' that includes full-width spaces. If / or the closing # is missing, IndexOf gives
                ' -1 and Strings.Left throws.
                st = Strings.Right(st, st.Length - 1) + " "
                msbn = st.IndexOf("/")
                str1 = Strings.Left(st, msbn)
                st = Strings.Right(st, st.Length - (msbn + 1)) + "   　  "
                msbn = st.IndexOf("#")
                str2 = Strings.Left(st, msbn)
                st = Strings.Right(st, st.Length - msbn) + "    　 " + Space(str1.Length + str2.Length)

                ' A zero numerator is drawn as a plain 0, and a denominator of 1 as the numerator
                ' inline, without a bar.
                If str1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + sumL, yy)
                    sumL += 15
                    sumLL += 1
                ElseIf str2 = "1" Then
                    g.DrawString(str1, fnt, Brushes.Black, xx + sumL, yy)
                    sumL += str1.Length * 15
                    sumLL += str1.ToString.Length
                Else
                    ' The numerator sits 12 px above and the denominator 11 px below the line,
                    ' with the bar between; the shorter part moves right 7 px per missing
                    ' character to centre it. For "3/4": msum = 0, msr = 1 * 13 + 5 = 18, the bar
                    ' is 20 px long, sumL advances 30 px and sumLL gains 2.
                    If str1.ToString.Length < str2.ToString.Length Then
                        msum = (str2.ToString.Length - str1.ToString.Length) * 7
                        g.DrawString(str1.ToString, fnt, Brushes.Black, xx + sumL + 5 + msum, yy - 12)
                        g.DrawString(str2.ToString, fnt, Brushes.Black, xx + sumL + 5, 23 + yy - 12)
                        msr = str2.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + sumL + 5, 25 + yy - 12, xx + sumL + msr + 7, 25 + yy - 12)
                        sumL += msr + 7 + 5
                        sumLL += str2.ToString.Length + 1
                    Else
                        msum = (str1.ToString.Length - str2.ToString.Length) * 7
                        g.DrawString(str1.ToString, fnt, Brushes.Black, xx + sumL + 5, yy - 12)
                        g.DrawString(str2.ToString, fnt, Brushes.Black, xx + sumL + 5 + msum, 23 + yy - 12)
                        msr = str1.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + sumL + 5, 25 + yy - 12, xx + sumL + msr + 7, 25 + yy - 12)
                        sumL += msr + 7 + 5
                        sumLL += str1.ToString.Length + 1
                    End If
                End If
            Else
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + sumL, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    sumL += 15
                    sumLL += 1
                Else
                    sumL += 28
                    sumLL += 2
                End If
            End If
            ' Wraps on either the unit count or the pixel width passing 27 * su, since fractions
            ' and @ runs advance more pixels per unit; e.g. su = 20 wraps beyond 540 px.
            If sumLL >= su * 2 Or sumL > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + sumL, yy)
                    st += " "
                    st = Strings.Right(st, st.Length - 1)
                End If
                sum1 = sumL
                sumLL = 0
                yy = yy + dya2
                sumL = 0
            End If
            st = Strings.Right(st, st.Length - 1)
        Next

    End Sub
    ''' <summary>
    ''' Identical to gyou2 except that it draws on img3 through g3; a change to either routine has
    ''' to be made in both to keep them in step.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        'xx：横バリュー  yy：縦バリュー   st：データ     su：1行の文字数
        Dim sum1, sumL, sumLL As Integer
        Dim dya2 = 40
        Dim str1, str2 As String
        Dim msbn, msum, msr As Integer

        yy = 12 + yy
        sumL = 0
        sumLL = 0

        For i = 1 To st.Length

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + sumL, yy - 6)
                sumL += 15
                sumLL += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + sumL + 3, yy)
                sumL += 12
                sumLL += 1
            ElseIf Strings.Left(st, 1) = "@" Then
                st = Strings.Right(st, st.Length - 1) + "   "
                msbn = st.IndexOf("@")
                str1 = Strings.Left(st, msbn)
                str2 = ""
                For I1 = 1 To str1.Length + 2
                    str2 += " "
                Next
                st = Strings.Right(st, st.Length - msbn) + str2
                g3.DrawString(str1, fnt, Brushes.Black, xx + sumL + 3, yy)
                sumL += str1.Length * 16
                sumLL += str1.Length
            ElseIf Strings.Left(st, 1) = "&" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + sumL + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + sumL + 3, yy + 8)
                sumL += 17
                sumLL += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + sumL + 3, yy)
                sumL += 12
                sumLL += 1
            ElseIf Strings.Left(st, 1) = "#" Then

                ' Same fraction parsing as gyou2, with the same need for both / and a closing #.
                st = Strings.Right(st, st.Length - 1) + " "
                msbn = st.IndexOf("/")
                str1 = Strings.Left(st, msbn)
                st = Strings.Right(st, st.Length - (msbn + 1)) + "   　  "
                msbn = st.IndexOf("#")
                str2 = Strings.Left(st, msbn)
                st = Strings.Right(st, st.Length - msbn) + "    　 " + Space(str1.Length + str2.Length)

                If str1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + sumL, yy)
                    sumL += 15
                    sumLL += 1
                ElseIf str2 = "1" Then
                    g3.DrawString(str1, fnt, Brushes.Black, xx + sumL, yy)
                    sumL += str1.Length * 15
                    sumLL += str1.ToString.Length
                Else
                    If str1.ToString.Length < str2.ToString.Length Then
                        msum = (str2.ToString.Length - str1.ToString.Length) * 7
                        g3.DrawString(str1.ToString, fnt, Brushes.Black, xx + sumL + 5 + msum, yy - 12)
                        g3.DrawString(str2.ToString, fnt, Brushes.Black, xx + sumL + 5, 23 + yy - 12)
                        msr = str2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + sumL + 5, 25 + yy - 12, xx + sumL + msr + 7, 25 + yy - 12)
                        sumL += msr + 7 + 5
                        sumLL += str2.ToString.Length + 1
                    Else
                        msum = (str1.ToString.Length - str2.ToString.Length) * 7
                        g3.DrawString(str1.ToString, fnt, Brushes.Black, xx + sumL + 5, yy - 12)
                        g3.DrawString(str2.ToString, fnt, Brushes.Black, xx + sumL + 5 + msum, 23 + yy - 12)
                        msr = str1.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + sumL + 5, 25 + yy - 12, xx + sumL + msr + 7, 25 + yy - 12)
                        sumL += msr + 7 + 5
                        sumLL += str1.ToString.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + sumL, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    sumL += 15
                    sumLL += 1
                Else
                    sumL += 28
                    sumLL += 2
                End If
            End If
            ' Same wrapping and end-of-line punctuation rule as gyou2, measured from xx.
            If sumLL >= su * 2 Or sumL > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + sumL, yy)
                    st += " "
                    st = Strings.Right(st, st.Length - 1)
                End If
                sum1 = sumL
                sumLL = 0
                yy = yy + dya2
                sumL = 0
            End If
            st = Strings.Right(st, st.Length - 1)
        Next

    End Sub
    ''' <summary>
    ''' Takes the six square images and six caption strips from Form31 by reference, then composes
    ''' them on img in columns at x = 0 and 300 and rows at y = 0, 300 and 600. Each cell gets a
    ''' number label, the image scaled to 300x300 at (x + 20, y + 25), and the strip scaled to
    ''' 250x35 at (x + 30, y).
    ''' </summary>
    Private Sub Form33_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        kotacan1 = Form31.kotacan1
        kotacan2 = Form31.kotacan2
        kotacan3 = Form31.kotacan3
        kotacan4 = Form31.kotacan4
        kotacan5 = Form31.kotacan5
        kotacan6 = Form31.kotacan6
        g4can1 = Form31.g4can1
        g4can2 = Form31.g4can2
        g4can3 = Form31.g4can3
        g4can4 = Form31.g4can4
        g4can5 = Form31.g4can5
        g4can6 = Form31.g4can6



        ' Fills the whole canvas white first, since a new bitmap starts out transparent.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        Dim u1 = 0

        g.DrawString("１．", fntt, Brushes.Black, u1, 0)
        g.DrawImage(kotacan1, 20 + u1, 25, 300, 300)
        g.DrawImage(g4can1, 30 + u1, 0, 250, 35)

        ' Rows overlap by 25 px (an image ends at y + 325), so each later row's label and strip
        ' are drawn over the bottom of the image above.
        g.DrawString("２．", fntt, Brushes.Black, u1, 300)
        g.DrawImage(kotacan2, 20 + u1, 325, 300, 300)
        g.DrawImage(g4can2, 30 + u1, 300, 250, 35)

        g.DrawString("３．", fntt, Brushes.Black, u1, 600)
        g.DrawImage(kotacan3, 20 + u1, 625, 300, 300)
        g.DrawImage(g4can3, 30 + u1, 600, 250, 35)

        ' Second column: the same three rows, shifted 300 px right.
        u1 = 300
        g.DrawString("４．", fntt, Brushes.Black, u1, 0)
        g.DrawImage(kotacan4, 20 + u1, 25, 300, 300)
        g.DrawImage(g4can4, 30 + u1, 0, 250, 35)

        g.DrawString("５．", fntt, Brushes.Black, u1, 300)
        g.DrawImage(kotacan5, 20 + u1, 325, 300, 300)
        g.DrawImage(g4can5, 30 + u1, 300, 250, 35)

        g.DrawString("６．", fntt, Brushes.Black, u1, 600)
        g.DrawImage(kotacan6, 20 + u1, 625, 300, 300)
        g.DrawImage(g4can6, 30 + u1, 600, 250, 35)


        ' PictureBox1 displays img itself, not a copy; img is disposed in Form33_Disposed.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Releases the Graphics objects before their bitmaps, then the fonts and pens. The kotacan and
    ''' g4can fields refer to Form31's bitmaps and are not disposed here.
    ''' </summary>
    Private Sub Form33_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        g.Dispose()
        g2.Dispose()
        g3.Dispose()
        img.Dispose()
        img2.Dispose()
        img3.Dispose()
        fntc.Dispose()
        fntcc.Dispose()
        fnt.Dispose()
        fntt.Dispose()
        pen1b.Dispose()
        pen2b.Dispose()
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then places the displayed image on the clipboard; passing True keeps
    ''' it there after the application exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick

        Dim result As DialogResult

        result = MessageBox.Show("クリックボードにコピーしますか？",
                                 "",
                                 MessageBoxButtons.YesNo,
                                 MessageBoxIcon.Information)

        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
