' Shows a two-column sheet of six numbered pictures taken from Form71's bitmaps, and lets the user
' copy that sheet to the clipboard or print the form's visible client area. On Load, the form
' paints a white 800x1600 canvas (img) through the shared Graphics g, draws a label, a scaled
' 600x50 header and a scaled 600x600 picture for each item, and shows the result in PictureBox1.
' Printing works in three steps: Button1 prepares the screen, PrintForm captures it into
' memoryImage, and the PrintPage handler draws that image. The gyou routines lay out marked-up
' text with fractions, superscripts and line wrapping on g or g3.
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Public Class Form73
    ''' <summary>
    ''' Holds the screen capture between PrintForm and the PrintPage handler; it is valid only while
    ''' PrintForm runs, because PrintForm disposes it in its Finally block.
    ''' </summary>
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Win32 block transfer used by CaptureControl to copy pixels from the control's device context
    ''' into a bitmap's device context.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" _
    (ByVal hdcDest As IntPtr, _
     ByVal nXDest As Integer, _
     ByVal nYDest As Integer, _
     ByVal nWidth As Integer, _
     ByVal nHeight As Integer, _
     ByVal hdcSrc As IntPtr, _
     ByVal nXSrc As Integer, _
     ByVal nYSrc As Integer, _
     ByVal dwRop As Int32) As Boolean
    ''' <summary>
    ''' Raster operation that copies source pixels straight to the destination.
    ''' </summary>
    Private Const SRCCOPY As Int32 = &HCC0020
    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS, so a half-width character gives 1 and a
    ''' full-width character gives 2; the gyou routines compare this with Length to pick the advance
    ''' width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length;
    ''' iLength must not be negative.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        '全体の文字数より指定された文字数が大きかったら
        If iLength > stTarget.Length Then
            '全体の文字数を返す
            Return stTarget
        End If
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length;
    ''' iLength must not be negative.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then
            Return stTarget
        End If
        Return stTarget.Substring(0, iLength)
    End Function
    ''' <summary>
    ''' Captures frm's client area, then shows the print dialog and prints only if the user
    ''' confirms. The PrintPage handler reads memoryImage, so the capture has to happen before
    ''' Print.
    ''' </summary>
    Sub PrintForm(ByVal frm As Form)
        'ウィンドウ内のクライアント領域のコピーを取り込む
        memoryImage = CaptureControl(frm)

        Dim pd As New PrintDocument()
        'PrintPageイベントハンドラを追加
        AddHandler pd.PrintPage, AddressOf PrintDocument1_PrintPage

        '印刷ダイアログ
        Dim prDialog As New PrintDialog()
        prDialog.Document = pd
        ' pd.Print runs synchronously, so every page has been drawn before the Finally block
        ' disposes memoryImage, whether the user printed or cancelled.
        Try
            If prDialog.ShowDialog() = DialogResult.OK Then
                '印刷
                pd.Print()
            End If
        Finally
            prDialog.Dispose()
            pd.Dispose()
            memoryImage.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Copies the pixels currently painted in the control's client area into a new bitmap of the
    ''' same size, created with the screen Graphics' resolution.
    ''' </summary>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        'コントロールの幅と高さの画像を作成する
        Dim g As Graphics = ctrl.CreateGraphics()
        'コントロールの見える部分のみ取得

        Dim bmp As New Bitmap(ctrl.ClientRectangle.Width, _
            ctrl.ClientRectangle.Height, g)
        ' Both device contexts must be acquired with GetHdc before BitBlt and released with
        ' ReleaseHdc before the Graphics objects are disposed or the bitmap is used.
        Dim memg As Graphics = Graphics.FromImage(bmp)

        Dim dc1 As IntPtr = g.GetHdc()
        Dim dc2 As IntPtr = memg.GetHdc()
        ' Copies the whole client rectangle from source (0,0) to destination (0,0).
        BitBlt(dc2, 0, 0, bmp.Width, bmp.Height, dc1, 0, 0, SRCCOPY)
        g.ReleaseHdc(dc1)
        memg.ReleaseHdc(dc2)

        memg.Dispose()
        g.Dispose()

        Return bmp
    End Function
    ''' <summary>
    ''' Draws the capture at (75,75) in the printer's default unit of hundredths of an inch, which
    ''' gives a 0.75-inch offset at the image's own size. HasMorePages stays false, so exactly one
    ''' page prints.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, _
    ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        '印刷時の画像サイズ、余白指定
        e.Graphics.DrawImage(memoryImage, 75, 75)   '75は何倍するか
    End Sub

    ''' <summary>
    ''' Hides the button and switches to a white background only for the duration of the capture,
    ''' then restores both in Finally even if printing throws.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '印刷
        Dim prevBackColor As Color = BackColor
        Button1.Hide()
        BackColor = Color.White
        ' Refresh forces an immediate repaint, so the hidden button and the white background are
        ' on screen before CaptureControl copies the pixels.
        Refresh()
        Try
            PrintForm(Me)
        Finally
            BackColor = prevBackColor
            Button1.Show()
        End Try
    End Sub
    ''' <summary>
    ''' img is the canvas that g draws on and that Load puts into PictureBox1; img2/g2 and img3/g3
    ''' are further canvases, and gyou23 draws on g3.
    ''' </summary>
    Dim img As New Bitmap(800, 1600)      'キャンバス作成
    Dim g As Graphics = Graphics.FromImage(img)      'Graphicsオブジェクト作成

    Dim img2 As New Bitmap(100, 100)      'キャンバス作成
    Dim g2 As Graphics = Graphics.FromImage(img2)      'Graphicsオブジェクト作成

    Dim img3 As New Bitmap(1000, 1600)      'キャンバス作成
    Dim g3 As Graphics = Graphics.FromImage(img3)      'Graphicsオブジェクト作成

    ''' <summary>
    ''' fntcc (italic) is used for lowercase letters, fnt for ordinary characters and fractions, and
    ''' fntt for the small superscript digits and item labels.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)

    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)

    ''' <summary>
    ''' Draws st on g starting at (0,0), wrapping each line at su full-width characters. su2 counts
    ''' half-width units, so a full-width character adds 2, and a line breaks once su2 reaches su*2.
    ''' The For bound is fixed at the starting length, while each pass removes the first character
    ''' of st.
    ''' </summary>
    Sub gyou(st As String, su As Integer)
        Dim kai As Integer = 40
        Dim i As Integer
        Dim y As Integer = 0
        Dim x As Integer = 0
        Dim su2 As Integer = 0
        Dim sux As Integer
        Dim st2 As String

        For i = 1 To st.Length
            ' Lowercase letters are drawn in italic, 6 px higher, with a 15 px advance and one
            ' unit counted.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, x, y - 6)
                x = x + 15
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' A caret is drawn as a small "2" at the line's top, which makes it look like a
                ' superscript; it advances 12 px.
                g.DrawString("2", fntt, Brushes.Black, x + 3, y)
                x = x + 12
                su2 = su2 + 1
            Else
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, x, y)
                ' A character that takes one byte in Shift_JIS advances 15 px and one unit; any
                ' other character advances 28 px and two units.
                If (Strings.Left(st, 1)).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 15
                    su2 = su2 + 1
                Else
                    x = x + 28
                    su2 = su2 + 2
                End If
            End If
            ' With su = 20, a line breaks after 40 units, for example 20 full-width or 40
            ' half-width characters. The next line starts 40 px lower at x = 0.
            If su2 >= su * 2 Then

                ' When the next character is a comma or a full stop, it is drawn at the end of the
                ' current line instead of starting the next one. It is then removed, and a space
                ' is appended so the fixed-count loop still has characters to remove.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, x, y)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                sux = x
                su2 = 0
                y = y + kai
                x = 0
            End If
            st = st.Remove(0, 1)
        Next

    End Sub

    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim kai As Integer = 40
        Dim i As Integer

        ' The 12 px shift leaves room for a fraction's numerator, which is drawn 12 px above yy.
        yy = 12 + yy
        Dim x As Integer = 0
        Dim su2 As Integer = 0
        Dim sux As Integer

        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6)
                x = x + 15
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "@" Then
                ' Takes the text up to the closing "@" as a single run, so a closing "@" must
                ' follow. For "@abc@", st2 is "abc", drawn with a 16 px advance per character.
                st = st.Remove(0, 1) & "   "
                Dim su3 As Integer = st.IndexOf("@")
                Dim st2 As String = Strings.Left(st, su3)
                Dim st3 As String = ""
                For kkk = 1 To st2.Length + 2
                    st3 = st3 & " "
                Next

                ' Trailing spaces are appended so that characters consumed inside this pass do not
                ' run the fixed-count loop past the end of st; the closing "@" is removed by the
                ' Remove at the bottom of the loop.
                st = st.Remove(0, su3) & st3
                g.DrawString(st2, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + st2.Length * 16
                su2 = su2 + st2.Length

            ElseIf Strings.Left(st, 1) = "&" Then

                g.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Splits "#num/den#" into st2 (the text before "/") and st3 (the text up to the
                ' closing "#"); both delimiters must be present. The closing "#" is left at the
                ' front so the Remove at the loop's end discards it.
                st = st.Remove(0, 1) & " "
                Dim su3 As Integer = st.IndexOf("/")
                Dim st2 As String = Strings.Left(st, su3)
                st = st.Remove(0, su3 + 1) & "   　  "
                su3 = st.IndexOf("#")
                Dim st3 As String = Strings.Left(st, su3)
                st = st.Remove(0, su3) & "    　 " & Space(st2.Length + st3.Length)

                ' A numerator of "0" is drawn as a plain 0, and a denominator of "1" shows only
                ' the numerator; any other pair is stacked.
                If st2 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    su2 = su2 + 1
                ElseIf st3 = "1" Then
                    g.DrawString(st2, fnt, Brushes.Black, xx + x, yy)
                    x = x + st2.Length * 15
                    su2 = su2 + st2.ToString.Length
                Else
                    Dim kk1 As Integer
                    Dim syosen As Integer
                    Dim syosenhan As Integer
                    ' The shorter part is centred by 7 px for each character of length difference.
                    ' For "#3/16#": kk1 = 7, the 3 is drawn at x+12, the 16 at x+5, syosen = 31,
                    ' the bar runs from x+5 to x+38, x advances 43 and su2 grows by 3.
                    If st2.ToString.Length < st3.ToString.Length Then
                        kk1 = (st3.ToString.Length - st2.ToString.Length) * 7
                        g.DrawString(st2.ToString, fnt, Brushes.Black, xx + x + 5 + kk1, yy - 12)
                        g.DrawString(st3.ToString, fnt, Brushes.Black, xx + x + 5, 23 + yy - 12)
                        syosen = st3.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + syosen + 7, 25 + yy - 12)
                        x = x + syosen + 7 + 5
                        su2 = su2 + st3.ToString.Length + 1
                    Else
                        kk1 = (st2.ToString.Length - st3.ToString.Length) * 7
                        g.DrawString(st2.ToString, fnt, Brushes.Black, xx + x + 5, yy - 12)
                        g.DrawString(st3.ToString, fnt, Brushes.Black, xx + x + 5 + kk1, 23 + yy - 12)
                        syosen = st2.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + syosen + 7, 25 + yy - 12)
                        x = x + syosen + 7 + 5
                        su2 = su2 + st2.ToString.Length + 1
                    End If

                End If
            Else
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                If (Strings.Left(st, 1)).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 15
                    su2 = su2 + 1
                Else
                    x = x + 28
                    su2 = su2 + 2
                End If
            End If
            ' With su = 20, a break happens at 40 units or once x exceeds 540 px, whichever comes
            ' first; wide fractions can trigger the pixel test before the unit test.
            If su2 >= su * 2 Or x > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                sux = x
                su2 = 0
                yy = yy + kai
                x = 0
            End If
            st = st.Remove(0, 1)
        Next

    End Sub

    ''' <summary>
    ''' Same layout and markup rules as gyou2, but it draws on g3 and its 1000x1600 canvas img3.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim kai As Integer = 40
        Dim i As Integer

        yy = 12 + yy
        Dim x As Integer = 0
        Dim su2 As Integer = 0
        Dim sux As Integer

        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x, yy - 6)
                x = x + 15
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                Dim su3 As Integer = st.IndexOf("@")
                Dim st2 As String = Strings.Left(st, su3)
                Dim st3 As String = ""
                For kkk = 1 To st2.Length + 2
                    st3 = st3 & " "
                Next

                st = st.Remove(0, su3) & st3
                g3.DrawString(st2, fnt, Brushes.Black, xx + x + 3, yy)
                x = x + st2.Length * 16
                su2 = su2 + st2.Length

            ElseIf Strings.Left(st, 1) = "&" Then

                g3.DrawString("+", fnt, Brushes.Black, xx + x + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & " "
                Dim su3 As Integer = st.IndexOf("/")
                Dim st2 As String = Strings.Left(st, su3)
                st = st.Remove(0, su3 + 1) & "   　  "
                su3 = st.IndexOf("#")
                Dim st3 As String = Strings.Left(st, su3)
                st = st.Remove(0, su3) & "    　 " & Space(st2.Length + st3.Length)

                If st2 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + x, yy)
                    x = x + 15
                    su2 = su2 + 1
                ElseIf st3 = "1" Then
                    g3.DrawString(st2, fnt, Brushes.Black, xx + x, yy)
                    x = x + st2.Length * 15
                    su2 = su2 + st2.ToString.Length
                Else
                    Dim kk1 As Integer
                    Dim syosen As Integer
                    Dim syosenhan As Integer
                    If st2.ToString.Length < st3.ToString.Length Then
                        kk1 = (st3.ToString.Length - st2.ToString.Length) * 7
                        g3.DrawString(st2.ToString, fnt, Brushes.Black, xx + x + 5 + kk1, yy - 12)
                        g3.DrawString(st3.ToString, fnt, Brushes.Black, xx + x + 5, 23 + yy - 12)
                        syosen = st3.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + syosen + 7, 25 + yy - 12)
                        x = x + syosen + 7 + 5
                        su2 = su2 + st3.ToString.Length + 1
                    Else
                        kk1 = (st2.ToString.Length - st3.ToString.Length) * 7
                        g3.DrawString(st2.ToString, fnt, Brushes.Black, xx + x + 5, yy - 12)
                        g3.DrawString(st3.ToString, fnt, Brushes.Black, xx + x + 5 + kk1, 23 + yy - 12)
                        syosen = st2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + syosen + 7, 25 + yy - 12)
                        x = x + syosen + 7 + 5
                        su2 = su2 + st2.ToString.Length + 1
                    End If

                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x, yy)
                If (Strings.Left(st, 1)).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 15
                    su2 = su2 + 1
                Else
                    x = x + 28
                    su2 = su2 + 2
                End If
            End If
            If su2 >= su * 2 Or x > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                sux = x
                su2 = 0
                yy = yy + kai
                x = 0
            End If
            st = st.Remove(0, 1)
        Next

    End Sub

    ''' <summary>
    ''' Load replaces these with references to Form71's bitmaps, so the form draws from the same
    ''' objects, not copies.
    ''' </summary>
    Dim kotacan1 As New Bitmap(600, 600)      'キャンバス作成
    Dim kotacan2 As New Bitmap(600, 600)      'キャンバス作成
    Dim kotacan3 As New Bitmap(600, 600)      'キャンバス作成
    Dim kotacan4 As New Bitmap(600, 600)      'キャンバス作成
    Dim kotacan5 As New Bitmap(600, 600)      'キャンバス作成
    Dim kotacan6 As New Bitmap(600, 600)      'キャンバス作成


    ''' <summary>
    ''' Header strips, drawn scaled to 250x35 above each picture.
    ''' </summary>
    Dim g4can1 As New Bitmap(600, 50)      'キャンバス作成
    Dim g4can2 As New Bitmap(600, 50)      'キャンバス作成
    Dim g4can3 As New Bitmap(600, 50)      'キャンバス作成
    Dim g4can4 As New Bitmap(600, 50)      'キャンバス作成
    Dim g4can5 As New Bitmap(600, 50)      'キャンバス作成
    Dim g4can6 As New Bitmap(600, 50)      'キャンバス作成

    ''' <summary>
    ''' Arrays with 28 elements, indexes 0 to 27.
    ''' </summary>
    Dim monkota(27) As Integer      '27は必要なときに変更
    Dim monkotas(27) As String      '27は必要なときに変更

    ''' <summary>
    ''' Each item uses a row 300 px tall at y = 0, 300 or 600, in a column at x = 0 or 300. For item
    ''' 4: label at (300,0), header at (330,0) sized 250x35, picture at (320,25) sized 300x300.
    ''' </summary>
    Private Sub Form63_Load(sender As Object, e As EventArgs) Handles Me.Load
        kotacan1 = Form71.kotacan1
        kotacan2 = Form71.kotacan2
        kotacan3 = Form71.kotacan3
        kotacan4 = Form71.kotacan4
        kotacan5 = Form71.kotacan5
        kotacan6 = Form71.kotacan6

        g4can1 = Form71.g4can1
        g4can2 = Form71.g4can2
        g4can3 = Form71.g4can3
        g4can4 = Form71.g4can4
        g4can5 = Form71.g4can5
        g4can6 = Form71.g4can6

        ' The canvas starts transparent, so it is filled white to give copies and prints a white
        ' background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        Dim x As Integer = 0
        g.DrawString("１．", fntt, Brushes.Black, x, 0)
        g.DrawImage(kotacan1, 20 + x, 25, 300, 300)
        g.DrawImage(g4can1, 30 + x, 0, 250, 35)

        g.DrawString("２．", fntt, Brushes.Black, x, 300)
        g.DrawImage(kotacan2, 20 + x, 325, 300, 300)
        g.DrawImage(g4can2, 30 + x, 300, 250, 35)

        g.DrawString("３．", fntt, Brushes.Black, x, 600)
        g.DrawImage(kotacan3, 20 + x, 625, 300, 300)
        g.DrawImage(g4can3, 30 + x, 600, 250, 35)

        x = 300
        g.DrawString("４．", fntt, Brushes.Black, x, 0)
        g.DrawImage(kotacan4, 20 + x, 25, 300, 300)
        g.DrawImage(g4can4, 30 + x, 0, 250, 35)

        g.DrawString("５．", fntt, Brushes.Black, x, 300)
        g.DrawImage(kotacan5, 20 + x, 325, 300, 300)
        g.DrawImage(g4can5, 30 + x, 300, 250, 35)

        g.DrawString("６．", fntt, Brushes.Black, x, 600)
        g.DrawImage(kotacan6, 20 + x, 625, 300, 300)
        g.DrawImage(g4can6, 30 + x, 600, 250, 35)


        ' The PictureBox shows img itself, so Form73_Disposed disposes the same bitmap the box
        ' displays.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Releases the canvases, graphics, fonts and pens that this form's initializers create. The
    ''' kotacan and g4can fields, which refer to Form71's bitmaps after Load, are not disposed here.
    ''' </summary>
    Private Sub Form73_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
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
    ''' After a Yes answer, puts the displayed sheet on the clipboard.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        ' クリップボードにコピー

        Dim ans = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If ans = DialogResult.Yes Then

            With PictureBox1
                If Not .Image Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
