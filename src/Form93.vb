Imports System.Runtime.InteropServices
Public Class Form93
    ''' <summary>
    ''' Holds the form capture between PrintForm and PrintDocument1_PrintPage, which draws it.
    ''' PrintForm disposes it after printing ends.
    ''' </summary>
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Form93_Load replaces this with the bitmap reference read from Form91.kotacan1.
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
    ''' img is the final 800x1600 canvas assigned to PictureBox1. Its Graphics g is where gyou and
    ''' gyou2 draw.
    ''' </summary>
    Dim img As New Bitmap(800, 1600)
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' img2 is a 170x50 strip, and its Graphics g2 is the drawing target of gyou22.
    ''' </summary>
    Dim img2 As New Bitmap(170, 50)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is a 1000x1600 canvas whose Graphics g3 is the target of gyou23. Form93_Load later
    ''' scales it onto img.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 1600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    ''' <summary>
    ''' fntcc is used for italic lowercase letters, fntt for small superscript digits, fnt for all
    ''' other characters, and fnti for the £-delimited groups in gyou22.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim monkota(27) As Integer
    Dim monkotas(27) As String

    ''' <summary>
    ''' SRCCOPY is the standard GDI raster operation that copies source pixels unchanged to the
    ''' destination.
    ''' </summary>
    Private Const SRCCOPY As Integer = 13369376

    ''' <summary>
    ''' BitBlt copies a rectangle of pixels from one device context to another. CaptureControl
    ''' ignores its Boolean result.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="BitBlt")>
    Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer,
                                   ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr,
                                   ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS. A single-byte character gives 1 and a
    ''' full-width one gives 2. The layout routines compare this with Length to choose a narrow or
    ''' wide advance: "A" gives Length 1 and LenB 1, so it is narrow; "あ" gives 1 against 2, so it
    ''' is wide.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters. For example, sRight("abcde", 2) gives "de", and an
    ''' iLength beyond the length returns the whole string. A negative iLength makes Substring start
    ''' past the end and throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String,
                               ByVal iLength As Integer) _
                        As String

        ' 引数の文字長が対象の文字列長より大きい場合
        If iLength > stTarget.Length Then

            Return stTarget
        End If

        ' 対象の文字列の右から指定された文字数を取り出して返す
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer. For
    ''' example, sLeft("abcde", 2) gives "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, _
                                ByVal iLength As Integer) _
                                    As String

        ' 引数の文字長が対象の文字列長より大きい場合
        If iLength > stTarget.Length Then

            Return stTarget
        End If

        ' 対象の文字列の左から指定された文字数を取り出して返す
        Return stTarget.Substring(0, iLength)
    End Function


    ''' <summary>
    ''' Takes the capture before the print dialog opens, so the image shows the form as
    ''' Button1_Click prepared it and not the dialog.
    ''' </summary>
    Public Sub PrintForm(ByVal frm As Form)

        'フォームのイメージを取得する
        memoryImage = CaptureControl(frm)

        '印刷を行うPrintDocumentオブジェクトを作成
        Dim pd As New Printing.PrintDocument()
        '印刷時のイベントハンドラを指定
        AddHandler pd.PrintPage, AddressOf PrintDocument1_PrintPage

        '印刷ダイアログを表示する
        Dim dlg As New PrintDialog()
        dlg.Document = pd
        ' The Finally block runs whether printing completes, is cancelled or throws.
        ' PrintDocument.Print runs synchronously, so the capture is no longer needed once this
        ' block is reached.
        Try
            If dlg.ShowDialog() = DialogResult.OK Then
                '印刷ボタンが押された時は印刷
                pd.Print()
            End If
        Finally
            'リソースを解放する
            dlg.Dispose()
            pd.Dispose()
            memoryImage.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Creates a bitmap compatible with the control's Graphics and sized to its client rectangle,
    ''' then blits the on-screen pixels into it. Because it copies what the screen shows, any window
    ''' covering the control also appears in the image. The caller owns the returned bitmap and must
    ''' dispose it.
    ''' </summary>
    Public Function CaptureControl(ctrl As Control) As Bitmap
        'Graphicsオブジェクトの作成
        Dim ctrlImg As Graphics = ctrl.CreateGraphics()

        'Bitmapの作成
        Dim mImg As New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, ctrlImg)
        'Graphicsオブジェクトの作成
        Dim mImgg As Graphics = Graphics.FromImage(mImg)

        'Graphicsのデバイスコンテキストを取得
        Dim dc As IntPtr = ctrlImg.GetHdc()
        ' Both device contexts stay held only for the BitBlt call. They must be released before
        ' the Graphics objects are disposed, because GDI+ drawing on a Graphics fails while its
        ' HDC is out.
        Dim mdc As IntPtr = mImgg.GetHdc()

        'Bitmapに描画
        BitBlt(mdc, 0, 0, mImg.Width, mImg.Height, dc, 0, 0, SRCCOPY)

        ctrlImg.ReleaseHdc(dc)
        mImgg.ReleaseHdc(mdc)

        'リソースを解放する
        mImgg.Dispose()
        ctrlImg.Dispose()

        Return mImg

    End Function


    ''' <summary>
    ''' Draws the capture with its top-left corner 75 units in from the page corner. HasMorePages is
    ''' never set, so the job is always a single page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, _
            ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        '用紙の印刷可能範囲内に、フォームのイメージを描画する
        e.Graphics.DrawImage(memoryImage, 75, 75)
    End Sub

    ''' <summary>
    ''' The button is hidden and the background made white before the capture, so the printed image
    ''' shows only the sheet. Afterwards the button and the background it had before come back.
    ''' </summary>
    Private Sub Button1_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim prevBackColor As Color = Me.BackColor
        Button1.Hide()
        Me.BackColor = Color.White
        ' Refresh repaints the form synchronously. BitBlt copies whatever is currently on screen,
        ' so without this repaint the capture could still show the button and the old background.
        Me.Refresh()
        Try
            'フォームを印刷
            PrintForm(Me)
        Finally
            Me.BackColor = prevBackColor
            Button1.Show()
        End Try
    End Sub
    ''' <summary>
    ''' Draws st onto g from (0,0). su is the line width in full-width characters, and each one
    ''' counts 2. The loop count is fixed from the starting length, and each pass removes the
    ''' character it has just drawn.
    ''' </summary>
    Sub gyou(st As String, su As Integer)
        Dim x, yy, i, w As Integer
        Dim yy2 As Integer = 40
        i = 0
        x = 0
        yy = 0
        For j = 1 To st.Length
            ' In this routine i is the vertical offset and yy the width counter. A line breaks
            ' once yy reaches su*2, as in the other routines.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, x, i - 6)
                x = x + 15
                yy = yy + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, x + 3, i)
                x = x + 12
                yy = yy + 1
            Else
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, x, i)
                ' Characters that take one byte in Shift_JIS advance 15 px and 1 unit. Two-byte
                ' characters advance 28 px and 2 units.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 15
                    yy = yy + 1
                Else
                    x = x + 28
                    yy = yy + 2
                End If
            End If
            ' With su = 15 the line wraps after 30 units, which is 15 full-width or 30 single-byte
            ' characters.
            If yy >= su * 2 Then
                ' If the next character is a period or comma, it is drawn at the end of the
                ' current line so that no line starts with punctuation. Appending a space and then
                ' removing the current character lets the removal at the loop end skip the
                ' punctuation while st keeps one character per remaining pass. For example, with
                ' "あ。い" and su = 1, the string becomes "い " with two passes left.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, x, i)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                w = x
                yy = 0
                i += yy2
                x = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim x, i, w As Integer
        Dim yy2 As Integer = 40
        ' The extra 12 px leaves room for a fraction's numerator, which is drawn 12 px above yy.
        yy = 12 + yy
        x = 0
        i = 0
        For n = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6)
                x = x + 15
                i = i + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "@" Then
                ' The text up to the next "@" is drawn as one string at 16 px per character.
                ' Spaces are added to the rest of st so that the remaining passes of the
                ' fixed-count loop consume padding. For example, "@ab@c" becomes "c" followed by
                ' spaces. If the closing "@" is missing, co is -1 and Strings.Left throws.
                Dim co As Integer
                Dim uuu As Integer
                Dim vvv As String
                Dim kokka As String
                st = st.Remove(0, 1) & "   "
                co = st.IndexOf("@")
                vvv = Strings.Left(st, co)
                kokka = ""
                For uuu = 1 To vvv.Length + 2
                    kokka += " "
                Next

                st = st.Remove(0, co) & kokka
                g.DrawString(vvv, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + vvv.Length * 16
                i = i + vvv.Length
            ElseIf Strings.Left(st, 1) = "&" Then
                g.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                i = i + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                Dim co As Integer
                Dim hi1, hi2 As String
                Dim s1, j As Integer
                st = st.Remove(0, 1) & " "
                co = st.IndexOf("/")
                hi1 = Strings.Left(st, co)
                st = st.Remove(0, co + 1) & "   　  "
                co = st.IndexOf("#")
                hi2 = Strings.Left(st, co)
                st = st.Remove(0, co) & "    　 " & Space(hi1.Length + hi2.Length)
                ' A numerator of "0" draws just "0", and a denominator of "1" draws the numerator
                ' inline. Otherwise both parts are stacked over a bar.
                If hi1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    i = i + 1
                ElseIf hi2 = "1" Then
                    g.DrawString(hi1, fnt, Brushes.Black, xx + x, yy)
                    x = x + hi1.Length * 15
                    i = i + hi1.ToString.Length
                Else
                    ' The shorter part is shifted 7 px for each missing character so it sits
                    ' centred. For 1/12, s1 = 7 and j = 31, so the bar runs from x+5 to x+38, x
                    ' advances 43 and the count grows by 3.
                    If hi1.ToString.Length < hi2.ToString.Length Then
                        s1 = (hi2.ToString.Length - hi1.ToString.Length) * 7
                        g.DrawString(hi1.ToString, fnt, Brushes.Black, xx + x + 5 + s1, yy - 12)
                        g.DrawString(hi2.ToString, fnt, Brushes.Black, xx + x + 5, 23 + yy - 12)
                        j = hi2.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + j + 7, 25 + yy - 12)
                        x = x + j + 7 + 5
                        i = i + hi2.ToString.Length + 1
                    Else
                        s1 = (hi1.ToString.Length - hi2.ToString.Length) * 7

                        g.DrawString(hi1.ToString, fnt, Brushes.Black, xx + x + 5, yy - 12)
                        g.DrawString(hi2.ToString, fnt, Brushes.Black, xx + x + 5 + s1, 23 + yy - 12)
                        j = hi1.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + j + 7, 25 + yy - 12)
                        x = x + j + 7 + 5
                        i = i + hi1.ToString.Length + 1
                    End If
                End If
            Else
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 15
                    i = i + 1
                Else
                    x = x + 28
                    i = i + 2
                End If
            End If
            ' Wraps when either limit is reached. With su = 15 that means 30 units or more than
            ' 405 px.
            If i >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st &= " "
                    st = st.Remove(0, 1)
                End If
                w = x
                i = 0
                yy += yy2
                x = 0
            End If
            st = st.Remove(0, 1)
        Next

    End Sub

    ''' <summary>
    ''' Does the same as gyou2 but draws on g3 and img3. Form93_Load uses this variant for every
    ''' item.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim x, i, w As Integer
        Dim yy2 As Integer = 40
        yy = 12 + yy
        x = 0
        i = 0
        For n = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6)
                x = x + 15
                i = i + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "@" Then
                Dim co As Integer
                Dim uuu As Integer
                Dim vvv As String
                Dim kokka As String
                st = st.Remove(0, 1) & "   "
                co = st.IndexOf("@")
                vvv = Strings.Left(st, co)
                kokka = ""
                For uuu = 1 To vvv.Length + 2
                    kokka += " "
                Next

                st = st.Remove(0, co) & kokka
                g3.DrawString(vvv, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + vvv.Length * 16
                i = i + vvv.Length
            ElseIf Strings.Left(st, 1) = "&" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                i = i + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                Dim co As Integer
                Dim hi1, hi2 As String
                Dim s1, j As Integer
                st = st.Remove(0, 1) & " "
                co = st.IndexOf("/")
                hi1 = Strings.Left(st, co)
                st = st.Remove(0, co + 1) & "   　  "
                co = st.IndexOf("#")
                hi2 = Strings.Left(st, co)
                st = st.Remove(0, co) & "    　 " & Space(hi1.Length + hi2.Length)
                If hi1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    i = i + 1
                ElseIf hi2 = "1" Then
                    g3.DrawString(hi1, fnt, Brushes.Black, xx + x, yy)
                    x = x + hi1.Length * 15
                    i = i + hi1.ToString.Length
                Else
                    If hi1.ToString.Length < hi2.ToString.Length Then
                        s1 = (hi2.ToString.Length - hi1.ToString.Length) * 7
                        g3.DrawString(hi1.ToString, fnt, Brushes.Black, xx + x + 5 + s1, yy - 12)
                        g3.DrawString(hi2.ToString, fnt, Brushes.Black, xx + x + 5, 23 + yy - 12)
                        j = hi2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + j + 7, 25 + yy - 12)
                        x = x + j + 7 + 5
                        i = i + hi2.ToString.Length + 1
                    Else
                        s1 = (hi1.ToString.Length - hi2.ToString.Length) * 7

                        g3.DrawString(hi1.ToString, fnt, Brushes.Black, xx + x + 5, yy - 12)
                        g3.DrawString(hi2.ToString, fnt, Brushes.Black, xx + x + 5 + s1, 23 + yy - 12)
                        j = hi1.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + j + 7, 25 + yy - 12)
                        x = x + j + 7 + 5
                        i = i + hi1.ToString.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 15
                    i = i + 1
                Else
                    x = x + 28
                    i = i + 2
                End If
            End If
            If i >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st &= " "
                    st = st.Remove(0, 1)
                End If
                w = x
                i = 0
                yy += yy2
                x = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub

    ''' <summary>
    ''' Does the same as gyou2 but draws on g2. It adds wider m and w letters, "&amp;text&amp;" for
    ''' a square root, "¢text¢" for text under an arc, "£text£" in italic, and "Æ" for ± (because
    ''' "&amp;" now marks a root). Its fraction numerators may contain √ and Æ.
    ''' </summary>
    Sub gyou22(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim x, i, w As Integer
        Dim yy2 As Integer = 40

        yy = 12 + yy
        x = 0
        i = 0
        For n = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g2.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If
                i = i + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g2.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                i = i + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                Dim co As Integer
                Dim uuu As Integer
                Dim vvv As String
                Dim kokka As String
                st = st.Remove(0, 1) & "   "
                co = st.IndexOf("&")
                vvv = Strings.Left(st, co)
                kokka = ""
                For uuu = 1 To vvv.Length + 2
                    kokka += " "
                Next

                st = st.Remove(0, co) & kokka

                ' The √ glyph takes 24 px before the text. The overline starts after it and spans
                ' len*16 px: for "2", x advances 40 and the line runs from the old x+24 to the old
                ' x+40.
                g2.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                g2.DrawString(vvv, fnt, Brushes.Black, xx + x + 3 + 19, yy)
                x = x + vvv.Length * 16 + 24
                i = i + vvv.Length + 1
                g2.DrawLine(pen1b, xx + x - vvv.Length * 16, yy + 1, xx + x, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                Dim co As Integer
                Dim uuu As Integer
                Dim vvv As String
                Dim kokka As String
                st = st.Remove(0, 1) & "   "
                co = st.IndexOf("@")
                vvv = Strings.Left(st, co)
                kokka = ""
                For uuu = 1 To vvv.Length + 2
                    kokka += " "
                Next

                st = st.Remove(0, co) & kokka

                g2.DrawString(vvv, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + vvv.Length * 16
                i = i + vvv.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                Dim co As Integer
                Dim uuu As Integer
                Dim vvv As String
                Dim kokka As String
                st = st.Remove(0, 1) & "   "
                co = st.IndexOf("¢")
                vvv = Strings.Left(st, co)
                kokka = ""
                For uuu = 1 To vvv.Length + 2
                    kokka += " "
                Next

                st = st.Remove(0, co) & kokka

                g2.DrawString(vvv, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + vvv.Length * 16
                i = i + vvv.Length
                ' The arc sweeps from 185° to 355°, which is the upper half of its ellipse, so it
                ' bows over the text. A two-character group gets a 24-px-wide arc starting 8 px
                ' past the text's start. Any other length gets a 40-px arc starting 17 px before
                ' its centre.
                If vvv.Length = 2 Then
                    g2.DrawArc(pen1b, xx + x - vvv.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                Else
                    g2.DrawArc(pen1b, xx + x - vvv.Length * 8 - 17, yy - 2, 40, 10, 185, 170)

                End If
            ElseIf Strings.Left(st, 1) = "£" Then
                Dim co As Integer
                Dim uuu As Integer
                Dim vvv As String
                Dim kokka As String
                st = st.Remove(0, 1) & "   "
                co = st.IndexOf("£")
                vvv = Strings.Left(st, co)
                kokka = ""
                For uuu = 1 To vvv.Length + 2
                    kokka += " "
                Next

                st = st.Remove(0, co) & kokka

                g2.DrawString(vvv, fnti, Brushes.Black, xx + x + 3, yy)
                ' LenB minus Length counts the two-byte characters, and the rest are single-byte.
                ' Wide characters advance 32 px and narrow ones 14 px. For "あa" there is 1 wide
                ' and 1 narrow, so x grows by 46. The count adds 1.5, which is rounded when stored
                ' in the Integer i.
                If vvv.Length = LenB(vvv) Then
                    x = x + vvv.Length * 32
                    i = i + vvv.Length
                Else
                    x = x + (LenB(vvv) - vvv.Length) * 32 + (vvv.Length - (LenB(vvv) - vvv.Length)) * 14
                    i = i + (LenB(vvv) - vvv.Length) + (vvv.Length - (LenB(vvv) - vvv.Length)) / 2
                End If
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g2.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                g2.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                i = i + 1

            ElseIf Strings.Left(st, 1) = "^" Then
                g2.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy) '文字描画
                x = x + 12
                i = i + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                Dim co As Integer
                Dim hi1, hi2 As String
                Dim s1, j As Integer

                st = st.Remove(0, 1) & " "
                co = st.IndexOf("/")
                hi1 = Strings.Left(st, co)
                st = st.Remove(0, co + 1) & "   　  "
                co = st.IndexOf("#")
                hi2 = Strings.Left(st, co)
                st = st.Remove(0, co) & "    　 " & Space(hi1.Length + hi2.Length)
                If hi1 = "0" Then
                    g2.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    i = i + 1
                ElseIf hi2 = "1" Then
                    g2.DrawString(hi1, fnt, Brushes.Black, xx + x, yy)
                    x = x + hi1.Length * 15
                    i = i + hi1.ToString.Length
                Else
                    If hi1.ToString.Length < hi2.ToString.Length Then
                        s1 = (hi2.ToString.Length - hi1.ToString.Length) * 7
                        If hi1 = "x" Then
                            g2.DrawString(hi1.ToString, fnt, Brushes.Black, xx + x + 5 + s1, yy - 12 - 5)
                        Else
                            g2.DrawString(hi1.ToString, fnt, Brushes.Black, xx + x + 5 + s1, yy - 12)
                        End If
                        g2.DrawString(hi2.ToString, fnt, Brushes.Black, xx + x + 5, 23 + yy - 12)
                        j = hi2.ToString.Length * 13 + 5
                        g2.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + j + 7, 25 + yy - 12)
                        x = x + j + 7 + 5
                        i = i + hi2.ToString.Length + 1
                    Else
                        s1 = (hi1.ToString.Length - hi2.ToString.Length) * 7
                        Dim sq As Integer
                        sq = x + xx + 5
                        Dim sukima As Integer
                        Dim ww As Integer
                        Dim t1 As Integer
                        Dim sq2 As Integer
                        Dim zz As Integer
                        sukima = 0
                        t1 = 0
                        ww = 0
                        sq2 = 0
                        zz = 0
                        ' Draws the numerator one character at a time, 14 px apart. A "√" sets ww
                        ' as the start of the overline, adds 6 px (sukima) to the bar and the
                        ' advance, shifts the denominator 2 px, and resets zz.
                        For xb = 0 To hi1.Length - 1
                            If hi1.Substring(xb, 1) = "√" Then
                                g2.DrawString("√", fnt, Brushes.Black, sq, yy - 12)
                                ww = sq + 15 + 5
                                sq = sq + 15 + 2
                                sukima = 6
                                sq2 = 2
                                zz = 0
                            ElseIf hi1.Substring(xb, 1) = "Æ" Then
                                g2.DrawString("+", fnt, Brushes.Black, sq, yy - 14)
                                g2.DrawString("-", fnt, Brushes.Black, sq, yy - 4)
                                sq = sq + 14
                            Else
                                g2.DrawString(hi1.Substring(xb, 1), fnt, Brushes.Black, sq, yy - 12)
                                sq = sq + 14
                            End If
                            ' After a root, zz marks the left edge of the latest + or -, so the
                            ' overline stops before that operator. For "√2+1" it runs from base+20
                            ' to base+36 and covers only the "2".
                            If sukima = 6 Then
                                If hi1.Substring(xb, 1) = "+" Or hi1.Substring(xb, 1) = "-" Then
                                    zz = sq + 5 - 14
                                End If
                            End If
                        Next

                        If sukima = 6 Then
                            t1 = sq + 5
                            If t1 > zz And zz > 0 Then
                                g2.DrawLine(pen1b, ww, yy - 11, zz, yy - 11)
                            Else
                                g2.DrawLine(pen1b, ww, yy - 11, t1, yy - 11)
                            End If
                        End If

                        ' An "x" denominator uses the italic letter font and is raised 5 px to
                        ' line up with the other text.
                        If hi2 = "x" Then
                            g2.DrawString(hi2.ToString, fntcc, Brushes.Black, xx + x + 5 + s1 + sq2, 23 + yy - 12 - 5)
                        Else
                            g2.DrawString(hi2.ToString, fnt, Brushes.Black, xx + x + 5 + s1 + sq2, 23 + yy - 12)
                        End If
                        j = hi1.ToString.Length * 13 + 5
                        g2.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + j + 7 + sukima, 25 + yy - 12)
                        x = x + j + 7 + 5 + sukima
                        i = i + hi1.ToString.Length + 1
                    End If
                End If
            Else
                ' Narrow characters advance 14 px here rather than 15. The two-byte "°" gets only
                ' 12 px.
                g2.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy) '文字描画
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    i = i + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else
                        x = x + 28
                    End If
                    i = i + 2
                End If
            End If
            If i >= su * 2 Or x > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g2.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy) '文字描画
                    st &= " "
                    st = st.Remove(0, 1)
                End If
                w = x
                i = 0
                yy += yy2
                x = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub

    ''' <summary>
    ''' Copies entries 1 to 12 of Form91.monkotas into issu, leaving index 0 unused, and clears both
    ''' canvases to white before drawing. Items 1 to 3 are laid out on img3 with their labels at x =
    ''' 0 and their text at x = 50 or further right.
    ''' </summary>
    Private Sub Form93_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim yy As Integer
        Dim j As Integer


        Dim issu(12) As String
        kotacan1 = Form91.kotacan1
        For j = 1 To 12
            issu(j) = Form91.monkotas(j)
        Next

        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        g3.FillRectangle(Brushes.White, 0, 0, img3.Width, img3.Height)

        'ソース作成
        yy = 20
        g3.DrawString("１．", fnt, Brushes.Black, 0, yy) '文字描画

        gyou23(50, yy, issu(1), 15)

        yy = 100
        g3.DrawString("２．", fnt, Brushes.Black, 0, yy) '文字描画
        ' Passing yy - 13 cancels the 12 px that gyou23 adds, so the text sits 1 px above the
        ' label's y. Two answers share this row at x = 50 and x = 600, and parts (2) and (3) go 30
        ' px lower.
        gyou23(50, yy - 13, "(1)　Aさん　" + issu(2), 15)
        gyou23(600, yy - 13, "Bさん　" + issu(3), 15)
        gyou23(50, yy - 13 + 30, "(2)" + issu(4), 15)
        ' su = 30 lets part (3) run to 60 units, or 810 px, before it wraps.
        gyou23(400, yy - 13 + 30, "(3)" + issu(5), 30)


        yy = 210
        g3.DrawString("３．", fnt, Brushes.Black, 0, yy) '文字描画
        gyou23(50, yy - 13, issu(6), 15)
        ' Scaling 1000x1600 into 600x1200 shrinks the width to 0.6 and the height to 0.75, so the
        ' text is narrowed more than it is shortened.
        g.DrawImage(img3, 0, 0, 600, 1200)

        ' Form91's picture is drawn over the text at (100,150), scaled to 300x300.
        g.DrawImage(Form91.kotacan1, 100, 150, 300, 300)
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' The Graphics objects are disposed before the bitmaps they draw on. img is also the image
    ''' PictureBox1 shows, so this runs only as the form goes away.
    ''' </summary>
    Private Sub Form93_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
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
        fnti.Dispose()
        pen1b.Dispose()
        pen2b.Dispose()
    End Sub

    ''' <summary>
    ''' On Yes, the displayed image is put on the clipboard with copy set to True, so the data stays
    ''' available after this program exits. If there is no image, only the confirmation message
    ''' appears.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim r As DialogResult =
            MessageBox.Show("クリックボードにコピーしますか？", "",
                MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        '何が選択されたか調べる
        If r = System.Windows.Forms.DialogResult.Yes Then
            'Yesならクリップボードにコピー
            With PictureBox1
                If Not (.Image Is Nothing) Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
