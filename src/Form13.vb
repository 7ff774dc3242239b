' Renders a page of numbered items from values held by Form11 into off-screen bitmaps, shows the
' result in PictureBox1, and lets the user print the form or copy the image to the clipboard. On
' load, gyou23 lays the items out on img3, which is then scaled into img together with
' Form11.kotacan, and img is assigned to the picture box. The gyou routines walk a string one
' character at a time. For each character they pick a font and an advance width, interpret a small
' markup for superscripts, a plus-over-minus sign, stacked fractions and literal runs, and wrap
' after a unit or pixel budget. Printing copies the form's client area into memoryImage with
' BitBlt; the PrintPage handler draws it, and PrintForm disposes it once Print returns. The
' bitmaps, Graphics objects, fonts and pens are form fields, released in the Disposed handler.
Imports System.Drawing.Printing
Public Class Form13
    ''' <summary>
    ''' img is the bitmap shown in PictureBox1 and copied to the clipboard; g draws into it for
    ''' gyou, gyou2 and the final composition in Form13_Load.
    ''' </summary>
    Dim img As New Bitmap(800, 1600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(100, 100)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is the layout surface for gyou23. Form13_Load draws it into img at 600x1200, which
    ''' scales x by 0.6 and y by 0.75, so its text ends up narrower than it is tall.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 1600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim pen1b As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
    Dim pen2b As New System.Drawing.Pen(System.Drawing.Color.Black, 2)
    ''' <summary>
    ''' Form13_Load fills indices 1 to 25 from Form11; index 0 keeps its default value.
    ''' </summary>
    Dim monkota(25) As Integer
    Dim monkotas(25) As String
    ''' <summary>
    ''' GDI block transfer that CaptureControl uses to copy pixels from the control's device context
    ''' into a bitmap's device context.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" ( _
        ByVal hdcDest As IntPtr, _
        ByVal nXDest As Integer, _
        ByVal nYDest As Integer, _
        ByVal nWidth As Integer, _
        ByVal nHeight As Integer, _
        ByVal hdcSrc As IntPtr, _
        ByVal nXSrc As Integer, _
        ByVal nYSrc As Integer, _
        ByVal dwRop As Integer) As Boolean
    Private Const SRCCOPY As Integer = &HCC0020

    ''' <summary>
    ''' Counts bytes in Shift_JIS, so "A" gives 1 and a full-width character such as "あ" gives 2.
    ''' The gyou routines compare this count with the character count to tell half-width from
    ''' full-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    '右からiLength文字を取得
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A length past the end returns the whole string: sRight("abcde", 9) is "abcde" and
        ' sRight("abcde", 2) is "de". A negative length makes Substring throw.
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function
    '左からiLength文字を取得
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Clamps the same way as sRight but takes from the start, so sLeft("abcde", 2) is "ab".
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(0, iLength)
        End If
    End Function

    ''' <summary>
    ''' PrintForm sets this just before printing and the PrintPage handler reads it, so it holds a
    ''' live bitmap only while PrintForm is running.
    ''' </summary>
    Dim memoryImage As Bitmap
    Public Sub PrintForm(ByVal frm As Form)
        'フォームのイメージを取得
        memoryImage = CaptureControl(frm)
        '印刷ドキュメントの作成
        Dim pd As New PrintDocument()
        ' The handler is attached only to this local document, so memoryImage is drawn only by
        ' printing that starts here.
        AddHandler pd.PrintPage, AddressOf PrintDocument1_PrintPage
        '印刷ダイアログの作成
        Dim dlg As New PrintDialog()
        dlg.Document = pd
        ' Print runs synchronously, so every page has been drawn before the Finally block disposes
        ' memoryImage. The capture is also disposed when the user cancels the dialog.
        Try
            'ダイアログを表示する
            If dlg.ShowDialog() = DialogResult.OK Then
                '印刷開始
                pd.Print()
            End If
        Finally
            'Bitmapリソースの解放
            dlg.Dispose()
            pd.Dispose()
            memoryImage.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new bitmap the size of the control's client area, holding what is painted there at
    ''' the moment of the call; the caller owns it and must dispose it. The canvas is built from the
    ''' control's Graphics so it takes that surface's resolution. Its own Graphics then lends an HDC
    ''' as the BitBlt destination, with the control's HDC as the source.
    ''' </summary>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        'コントロールのGraphicsオブジェクトを作成する
        Dim ctrlG As Graphics = ctrl.CreateGraphics()

        '描画先とするImageオブジェクトを作成する
        Dim canvas As New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, ctrlG)

        'ImageオブジェクトのGraphicsオブジェクトを作成する
        Dim g As Graphics = Graphics.FromImage(canvas)

        'コントロールのHDCを取得する
        Dim dc2 As IntPtr = ctrlG.GetHdc()

        'ImageオブジェクトのGraphicsオブジェクトのHDCを取得する
        Dim dc1 As IntPtr = g.GetHdc()

        'コントロールのイメージをImageオブジェクトに描画する
        BitBlt(dc1, 0, 0, _
            canvas.Width, canvas.Height, dc2, 0, 0, SRCCOPY)

        'GraphicsのHDCを解放する
        ctrlG.ReleaseHdc(dc2)
        ' Both HDCs are released before the Graphics objects are disposed, because a Graphics that
        ' has handed out its HDC cannot draw or be cleaned up until it is given back.
        g.ReleaseHdc(dc1)

        'Graphicsオブジェクトの後片付け
        g.Dispose()
        ctrlG.Dispose()

        Return canvas
    End Function

    ''' <summary>
    ''' Draws the capture at offset 75,75 in the printer Graphics' page units; HasMorePages is never
    ''' set, so the job is a single page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage( _
            ByVal sender As System.Object, _
            ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'ページにイメージを描画する
        e.Graphics.DrawImage(memoryImage, 75, 75)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The button is hidden and the background set white so that neither shows in the capture.
        ' The button and the background are put back afterwards, even when printing fails.
        Dim prevBackColor As Color = Me.BackColor
        Button1.Hide()
        Me.BackColor = Color.White
        ' Refresh repaints at once, so the white background and the hidden button are on screen
        ' before CaptureControl copies the pixels.
        Me.Refresh()
        Try
            PrintForm(Me)
        Finally
            Me.BackColor = prevBackColor
            Button1.Show()
        End Try
    End Sub
    ''' <summary>
    ''' Draws st on img starting at 0,0 with a line pitch of 40 pixels. mx counts width units:
    ''' half-width characters count 1 and full-width ones count 2. With su = 15 a line breaks after
    ''' 30 units, for example 15 full-width characters.
    ''' </summary>
    Sub gyou(ByVal st As String, ByVal su As Integer)
        Dim yy As Integer
        Dim xx, mx As Integer
        Dim x As Integer = 40
        yy = 0
        xx = 0
        mx = 0
        ' The loop bound is fixed at entry, and each pass removes the first character at the
        ' bottom, so Left(st, 1) is always the character being drawn.
        For i = 1 To st.Length
            ' Characters that sort between "a" and "z" use the italic Times font, raised 6 pixels,
            ' with a 15-pixel advance.
            If (Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z") Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx, yy - 6)
                xx = xx + 15
                mx = mx + 1
            Else
                ' "^" is not drawn itself; a small "2" is drawn as a superscript with a 12-pixel
                ' advance.
                If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                    g.DrawString("2", fntt, Brushes.Black, xx + 3, yy)
                    xx = xx + 12
                    mx = mx + 1
                Else
                    g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx, yy)
                    ' A character whose byte count equals its length is half-width (15 pixels, 1
                    ' unit); otherwise it is full-width (28 pixels, 2 units).
                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                        xx = xx + 15
                        mx = mx + 1
                    Else
                        xx = xx + 28
                        mx = mx + 2
                    End If

                End If
            End If
            ' This breaks once su*2 units are reached, as gyou2 and gyou23 do.
            If mx >= su * 2 Then
                ' If the next character is one of these punctuation marks, it is drawn at the end
                ' of the current line instead of starting the next one. Removing the current
                ' character here lets the removal at the bottom drop the punctuation. The appended
                ' space makes up for the extra character consumed, so the string still has a
                ' character for each remaining pass.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                Dim xxxx As Integer
                xxxx = CType(xx, Integer)
                mx = 0
                yy = yy + x
                xx = 0
            End If
            st = st.Remove(0, 1)
        Next i
    End Sub
    ''' <summary>
    ''' Works like gyou, but draws at offset xx,yy (moved down 12) and understands more markup. A
    ''' line also breaks once xxx passes 27*su pixels, which is 405 for su = 15.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim xxx, mx As Integer
        Dim x As Integer = 40
        yy = 12 + yy
        xxx = 0
        mx = 0
        For i = 1 To st.Length
            If (Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z") Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xxx, yy - 6)
                xxx = xxx + 15
                mx = mx + 1
            Else
                ' "~" draws a superscript "3", just as "^" draws a superscript "2".
                If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                    g.DrawString("3", fntt, Brushes.Black, xx + xxx + 3, yy)
                    xxx = xxx + 12
                    mx = mx + 1
                Else
                    ' "@text@" draws the enclosed text as it stands in the Japanese font, so
                    ' lowercase letters inside it are not italicised. It advances 16 pixels and 1
                    ' unit per character. The text must have a closing "@", or IndexOf returns -1
                    ' and Left throws.
                    If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                        st = st.Remove(0, 1) & "   "
                        Dim sym As Integer = st.IndexOf("@")
                        Dim hen As String = Microsoft.VisualBasic.Left(st, sym)
                        Dim hents As String = ""
                        For ii = 1 To hen.Length + 2
                            hents = hents & " "
                        Next ii
                        ' After the enclosed text is cut, st starts with the closing "@", which
                        ' the removal at the bottom of the loop drops. The appended spaces keep st
                        ' long enough for the passes the loop still counts.
                        st = st.Remove(0, sym) & hents

                        g.DrawString(hen, fnt, Brushes.Black, xx + xxx + 3, yy)
                        xxx = xxx + hen.Length * 16
                        mx = mx + hen.Length
                    Else

                        ' "&" stacks "+" over "-", 10 pixels apart vertically, in one 17-pixel
                        ' cell.
                        If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                            g.DrawString("+", fnt, Brushes.Black, xx + xxx + 3, yy - 2)
                            g.DrawString("-", fnt, Brushes.Black, xx + xxx + 3, yy + 8)
                            xxx = xxx + 17
                            mx = mx + 1
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + xxx + 3, yy)
                                xxx = xxx + 12
                                mx = mx + 1
                            Else
                                ' "#top/bottom#" is a fraction: ue is the text before "/" and sita
                                ' the text before the closing "#". Both delimiters must be
                                ' present, or Left receives -1 and throws.
                                If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                    st = st.Remove(0, 1) & " "
                                    Dim sym As Integer = st.IndexOf("/")
                                    Dim ue As String = Microsoft.VisualBasic.Left(st, sym)
                                    st = st.Remove(0, sym + 1) & "   　  "
                                    sym = st.IndexOf("#")
                                    Dim sita As String = Microsoft.VisualBasic.Left(st, sym)
                                    st = st.Remove(0, sym) & "    　 " & Space(ue.Length + sita.Length)

                                    ' A top of "0" draws just "0", and a bottom of "1" draws the
                                    ' top inline. Only other fractions are stacked.
                                    If ue = "0" Then
                                        g.DrawString("0", fnt, Brushes.Black, xx + xxx, yy)
                                        xxx = xxx + 15
                                        mx = mx + 1
                                    Else
                                        If sita = "1" Then
                                            g.DrawString(ue, fnt, Brushes.Black, xx + xxx, yy)
                                            xxx = xxx + ue.Length * 15
                                            mx = mx + ue.ToString.Length
                                        Else
                                            Dim my, my2 As Integer
                                            ' The shorter part is shifted right 7 pixels per
                                            ' missing character to sit centred. For "#1/12#", my =
                                            ' 7, so "1" is drawn at +12 and "12" at +5. my2 = 31,
                                            ' so the bar runs from +5 to +38, xxx grows by 43 and
                                            ' mx by 3.
                                            If ue.ToString.Length < sita.ToString.Length Then
                                                my = (sita.ToString.Length - ue.ToString.Length) * 7

                                                g.DrawString(ue.ToString, fnt, Brushes.Black, xx + xxx + 5 + my, yy - 12)
                                                g.DrawString(sita.ToString, fnt, Brushes.Black, xx + xxx + 5, 23 + yy - 12)

                                                my2 = sita.ToString.Length * 13 + 5
                                                g.DrawLine(pen1b, xx + xxx + 5, 25 + yy - 12, xx + xxx + my2 + 7, 25 + yy - 12)
                                                xxx = xxx + my2 + 7 + 5
                                                mx = mx + sita.ToString.Length + 1
                                            Else
                                                ' For an equal-length fraction such as "#3/4#", my
                                                ' is 0 and my2 is 18. The bar then spans 25 pixels,
                                                ' xxx grows by 30, and mx grows by 2 (characters of
                                                ' the longer part plus 1).
                                                my = (ue.ToString.Length - sita.ToString.Length) * 7
                                                g.DrawString(ue.ToString, fnt, Brushes.Black, xx + xxx + 5, yy - 12)
                                                g.DrawString(sita.ToString, fnt, Brushes.Black, xx + xxx + 5 + my, 23 + yy - 12)
                                                my2 = ue.ToString.Length * 13 + 5
                                                g.DrawLine(pen1b, xx + xxx + 5, 25 + yy - 12, xx + xxx + my2 + 7, 25 + yy - 12)
                                                xxx = xxx + my2 + 7 + 5
                                                mx = mx + ue.ToString.Length + 1

                                            End If
                                        End If
                                    End If
                                Else

                                    g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xxx, yy)
                                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                        xxx = xxx + 15
                                        mx = mx + 1
                                    Else
                                        xxx = xxx + 28
                                        mx = mx + 2
                                    End If

                                End If
                            End If
                        End If

                    End If

                End If
            End If
            ' Either limit starts a new line. The unit count caps mixed text, and the pixel limit
            ' catches wide fractions whose unit count stays low.
            If mx >= su * 2 Or xxx > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xxx, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                Dim xxxx As Integer
                xxxx = CType(xxx, Integer)
                mx = 0
                yy = yy + x
                xxx = 0
            End If
            st = st.Remove(0, 1)
        Next i
    End Sub
    ''' <summary>
    ''' Identical to gyou2 except that it draws through g3 onto img3, the larger layout surface.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim xxx, mx As Integer
        Dim x As Integer = 40
        yy = 12 + yy
        xxx = 0
        mx = 0
        For i = 1 To st.Length
            If (Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z") Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xxx, yy - 6)
                xxx = xxx + 15
                mx = mx + 1
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + xxx + 3, yy)
                    xxx = xxx + 12
                    mx = mx + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                        st = st.Remove(0, 1) & "   "
                        Dim sym As Integer = st.IndexOf("@")
                        Dim hen As String = Microsoft.VisualBasic.Left(st, sym)
                        Dim hents As String = ""
                        For ii = 1 To hen.Length + 2
                            hents = hents & " "
                        Next ii
                        st = st.Remove(0, sym) & hents

                        g3.DrawString(hen, fnt, Brushes.Black, xx + xxx + 3, yy)
                        xxx = xxx + hen.Length * 16
                        mx = mx + hen.Length
                    Else

                        If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                            g3.DrawString("+", fnt, Brushes.Black, xx + xxx + 3, yy - 2)
                            g3.DrawString("-", fnt, Brushes.Black, xx + xxx + 3, yy + 8)
                            xxx = xxx + 17
                            mx = mx + 1
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, xx + xxx + 3, yy)
                                xxx = xxx + 12
                                mx = mx + 1
                            Else
                                If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                    st = st.Remove(0, 1) & " "
                                    Dim sym As Integer = st.IndexOf("/")
                                    Dim ue As String = Microsoft.VisualBasic.Left(st, sym)
                                    st = st.Remove(0, sym + 1) & "   　  "
                                    sym = st.IndexOf("#")
                                    Dim sita As String = Microsoft.VisualBasic.Left(st, sym)
                                    st = st.Remove(0, sym) & "    　 " & Space(ue.Length + sita.Length)

                                    If ue = "0" Then
                                        g3.DrawString("0", fnt, Brushes.Black, xx + xxx, yy)
                                        xxx = xxx + 15
                                        mx = mx + 1
                                    Else
                                        If sita = "1" Then
                                            g3.DrawString(ue, fnt, Brushes.Black, xx + xxx, yy)
                                            xxx = xxx + ue.Length * 15
                                            mx = mx + ue.ToString.Length
                                        Else
                                            Dim my, my2 As Integer
                                            If ue.ToString.Length < sita.ToString.Length Then
                                                my = (sita.ToString.Length - ue.ToString.Length) * 7

                                                g3.DrawString(ue.ToString, fnt, Brushes.Black, xx + xxx + 5 + my, yy - 12)
                                                g3.DrawString(sita.ToString, fnt, Brushes.Black, xx + xxx + 5, 23 + yy - 12)

                                                my2 = sita.ToString.Length * 13 + 5
                                                g3.DrawLine(pen1b, xx + xxx + 5, 25 + yy - 12, xx + xxx + my2 + 7, 25 + yy - 12)
                                                xxx = xxx + my2 + 7 + 5
                                                mx = mx + sita.ToString.Length + 1
                                            Else
                                                my = (ue.ToString.Length - sita.ToString.Length) * 7
                                                g3.DrawString(ue.ToString, fnt, Brushes.Black, xx + xxx + 5, yy - 12)
                                                g3.DrawString(sita.ToString, fnt, Brushes.Black, xx + xxx + 5 + my, 23 + yy - 12)
                                                my2 = ue.ToString.Length * 13 + 5
                                                g3.DrawLine(pen1b, xx + xxx + 5, 25 + yy - 12, xx + xxx + my2 + 7, 25 + yy - 12)
                                                xxx = xxx + my2 + 7 + 5
                                                mx = mx + ue.ToString.Length + 1

                                            End If
                                        End If
                                    End If
                                Else

                                    g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xxx, yy)
                                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                        xxx = xxx + 15
                                        mx = mx + 1
                                    Else
                                        xxx = xxx + 28
                                        mx = mx + 2
                                    End If

                                End If
                            End If
                        End If

                    End If

                End If
            End If
            If mx >= su * 2 Or xxx > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xxx, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                Dim xxxx As Integer
                xxxx = CType(xxx, Integer)
                mx = 0
                yy = yy + x
                xxx = 0
            End If
            st = st.Remove(0, 1)
        Next i
    End Sub

    Private Sub Form13_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Copies the shared arrays from Form11. Only monkota(1) to monkota(3) and monkotas(1) to
        ' monkotas(22) are drawn below.
        For i = 1 To 25
            monkota(i) = Form11.monkota(i)
            monkotas(i) = Form11.monkotas(i)
        Next i

        ' A new Bitmap starts transparent, so it is painted white before drawing. Otherwise the
        ' scaled copy in img would show a transparent background.
        g3.FillRectangle(Brushes.White, 0, 0, img3.Width, img3.Height)
        Dim yy As Integer = 20
        g3.DrawString("１．", fnt, Brushes.Black, 0, yy)
        ' Items sit in three columns at x = 50, 350 and 650, with a second row 50 pixels lower.
        ' Each call passes su = 15, so an item wraps after 30 units or 405 pixels.
        gyou23(50, yy - 13, "(1) " & monkotas(1), 15)
        gyou23(350, yy - 13, "(2) " & monkotas(2), 15)
        gyou23(650, yy - 13, "(3) " & monkotas(3), 15)
        gyou23(50, yy - 13 + 50, "(4) " & monkotas(4), 15)
        gyou23(350, yy - 13 + 50, "(5) " & monkotas(5), 15)

        yy = 150
        g3.DrawString("２．", fnt, Brushes.Black, 0, yy)


        yy = 560
        g3.DrawString("３．", fnt, Brushes.Black, 0, yy)
        ' monkota holds integers, so they are turned into text before being added to the labels.
        gyou23(50, yy - 13, "(1) ア) " & monkota(1).ToString, 15)
        gyou23(350, yy - 13, "    イ) " & monkota(2).ToString, 15)
        gyou23(650, yy - 13, "    ウ) " & monkota(3).ToString, 15)

        gyou23(50, yy - 13 + 50, "(2) " & monkotas(6), 15)
        gyou23(350, yy - 13 + 50, "(3) " & monkotas(7), 15)
        gyou23(650, yy - 13 + 50, "(4) " & monkotas(8), 15)

        yy = 670
        g3.DrawString("４．", fnt, Brushes.Black, 0, yy)
        gyou23(50, yy - 13, "(1) ア) " & monkotas(9).ToString, 15)
        gyou23(350, yy - 13, "    イ) " & monkotas(10).ToString, 15)
        gyou23(650, yy - 13, "    ウ) " & monkotas(11).ToString, 15)
        gyou23(50, yy - 13 + 50, "(2) " & monkotas(12), 15)
        gyou23(350, yy - 13 + 50, "(3) " & monkotas(13), 15)
        gyou23(650, yy - 13 + 50, "(4) " & monkotas(14), 15)


        yy = 780
        g3.DrawString("５．", fnt, Brushes.Black, 0, yy)

        gyou23(50, yy - 13, "(1) " & monkotas(15), 15)
        gyou23(350, yy - 13, "(2) " & monkotas(16), 15)
        gyou23(650, yy - 13, "(3) " & monkotas(17), 15)
        gyou23(50, yy - 13 + 50, "(4) " & monkotas(18), 15)

        yy = 890
        g3.DrawString("６．", fnt, Brushes.Black, 0, yy)
        gyou23(50, yy - 13, "(1) " & monkotas(19), 15)
        gyou23(350, yy - 13, "(2) " & monkotas(20), 15)
        gyou23(650, yy - 13, "(3) " & monkotas(21), 15)
        gyou23(50, yy - 13 + 50, "(4) " & monkotas(22), 15)

        ' Draws the whole 1000x1600 layout into the top 600x1200 of img, scaling it down.
        g.DrawImage(img3, 0, 0, 600, 1200)


        ' On img, y = 100 to 400 corresponds to about 133 to 533 on img3, given the 0.75 vertical
        ' scale. That range falls inside the gap left below the section 2 label.
        g.DrawImage(Form11.kotacan, 50, 100, 300, 300)


        ' The picture box shows img itself, so anything drawn into img later also appears there.
        PictureBox1.Image = img


    End Sub

    Private Sub Form13_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Each Graphics is disposed before the bitmap it draws into; the fonts and pens belong to
        ' the form and are released here too.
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

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim ret As DialogResult
        ' Asks for confirmation before replacing the clipboard contents.
        ret = MessageBox.Show("クリックボードにコピーしますか？", "", _
                           MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        If ret = DialogResult.Yes Then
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
