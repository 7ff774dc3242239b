' Shows six problem images from Form41 as a two-column sheet, and lets the user print the form or
' copy the sheet to the clipboard. The load handler draws the images at half size onto the canvas
' img and puts it in PictureBox1. Printing runs from Button1_Click to PrintForm to CaptureControl,
' which copies the form's on-screen client area into memoryImage. The PrintPage handler then draws
' that bitmap, so memoryImage must be set before Print and disposed only afterwards. The gyou
' routines lay out marked-up text one character at a time onto img or img3, wrapping rows by width
' counters.
Imports System
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices


Public Class Form43


    ''' <summary>
    ''' Capture of the form, written by PrintForm and read by PrintDocument1_PrintPage during Print;
    ''' it is only valid between those two points.
    ''' </summary>
    Private memoryImage As Bitmap

    ''' <summary>
    ''' Six 600x600 images, replaced in Form43_Load with Form41's images and drawn there at 300x300,
    ''' half size.
    ''' </summary>
    Dim kotacan1 As New Bitmap(600, 600)   '作問
    Dim kotacan2 As New Bitmap(600, 600)
    Dim kotacan3 As New Bitmap(600, 600)
    Dim kotacan4 As New Bitmap(600, 600)
    Dim kotacan5 As New Bitmap(600, 600)
    Dim kotacan6 As New Bitmap(600, 600)

    Dim g4can1 As New Bitmap(600, 50)  '整列用
    Dim g4can2 As New Bitmap(600, 50)
    Dim g4can3 As New Bitmap(600, 50)
    Dim g4can4 As New Bitmap(600, 50)
    Dim g4can5 As New Bitmap(600, 50)
    Dim g4can6 As New Bitmap(600, 50)

    ''' <summary>
    ''' Sheet canvas: Form43_Load fills and draws it, gyou and gyou2 write to it through g, and
    ''' PictureBox1 shows it.
    ''' </summary>
    Dim img As New Bitmap(800, 1600)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(100, 100)       'pictureBox7 PRINT
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' Second canvas, drawn only through g3 by gyou23.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 1600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim fntc As Font = New Font("Times New Roman", 26)
    ''' <summary>
    ''' Italic font for half-width lowercase letters; fnt is the body font and fntt the small font
    ''' for superscripts and item numbers.
    ''' </summary>
    Dim fntcc As Font = New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As Font = New Font("ＭＳ 明朝", 20)
    Dim fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    ''' <summary>
    ''' pen1b draws the fraction bars in gyou2 and gyou23.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)

    Dim monkota(27) As Integer
    Dim monkotas(27) As String


    ''' <summary>
    ''' Counts bytes in Shift_JIS, where half-width characters take one byte and full-width two.
    ''' Callers compare it with Length on a one-character string to choose a half- or full-width
    ''' advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Example: sRight("abc", 5) gives "abc" and sRight("abc", 2) gives "bc".
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' 指定された文字数が文字列長より小さければ、後ろから指定された文字数を返す
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' 指定された文字数が文字列長より小さければ、先頭から指定された文字数を返す
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function


    ''' <summary>
    ''' Captures first, then shows the printer dialog. Print raises PrintPage, which reads
    ''' memoryImage, so the Finally disposes the bitmap only after Print returns; it also runs when
    ''' the dialog is cancelled or printing throws.
    ''' </summary>
    Sub PrintForm(ByVal frm As Form)
        'Bitmapを作成する
        memoryImage = CaptureControl(frm)

        '印刷する
        Dim pd As New System.Drawing.Printing.PrintDocument()
        AddHandler pd.PrintPage, AddressOf PrintDocument1_PrintPage
        Dim pdi As New PrintDialog()
        pdi.Document = pd
        Try
            If pdi.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        Finally
            'Bitmapを解放する
            pdi.Dispose()
            pd.Dispose()
            memoryImage.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' GDI raster operation code for a straight source-to-destination copy, passed to BitBlt.
    ''' </summary>
    Const SRCCOPY As Integer = &HCC0020

    <DllImport("gdi32.dll")>
    Private Shared Function BitBlt(
        ByVal hdcDest As IntPtr,
        ByVal nXDest As Integer,
        ByVal nYDest As Integer,
        ByVal nWidth As Integer,
        ByVal nHeight As Integer,
        ByVal hdcSrc As IntPtr,
        ByVal nXSrc As Integer,
        ByVal nYSrc As Integer,
        ByVal dwRop As Integer) As Boolean
    End Function


    ''' <summary>
    ''' Copies the pixels the control currently shows on screen rather than rendering it afresh, so
    ''' the caller must repaint first. The bitmap is created from the control's Graphics so it takes
    ''' that resolution. The caller owns the returned bitmap and must dispose it.
    ''' </summary>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap

        Dim cGra As Graphics = ctrl.CreateGraphics()

        Dim canvas As New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, cGra)

        Dim memoryGrahics As Graphics = Graphics.FromImage(canvas)

        ' Each device context is released before its Graphics object is disposed, in the order
        ' below.
        Dim dc1 As IntPtr = cGra.GetHdc()
        Dim dc2 As IntPtr = memoryGrahics.GetHdc()

        ' Copies the whole client area from the control's origin to the bitmap's origin.
        BitBlt(dc2, 0, 0, canvas.Width, canvas.Height, dc1, 0, 0, SRCCOPY)

        cGra.ReleaseHdc(dc1)
        memoryGrahics.ReleaseHdc(dc2)

        memoryGrahics.Dispose()
        cGra.Dispose()

        Return canvas
    End Function

    ''' <summary>
    ''' Draws the capture 75 units in from the page's top-left corner; HasMorePages stays False, so
    ''' one page prints.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        '1枚に印刷する
        e.Graphics.DrawImage(memoryImage, 75, 75)
    End Sub

    ''' <summary>
    ''' The button is hidden so it does not appear in the capture. Afterwards the button and the
    ''' background it had before come back, even when printing fails.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim prevBackColor As Color = Me.BackColor
        Me.Button1.Hide()
        Me.BackColor = Color.White
        ' Forces the hidden button and white background to paint now, because CaptureControl
        ' copies what is on screen.
        Me.Refresh()
        Try
            PrintForm(Me)
        Finally
            Me.BackColor = prevBackColor
            Me.Button1.Show()
        End Try
    End Sub

    ''' <summary>
    ''' Draws st onto img from its top-left corner, one character per pass. Lowercase a–z are
    ''' italic, ^ is a small superscript 2, and anything else uses fnt. k counts half-width units,
    ''' bb is the pen's x in pixels, and rows are 40 pixels apart. The loop runs a fixed st.Length
    ''' times and removes one character each pass, so any extra removal must be matched by padding.
    ''' </summary>
    Sub gyou(ByVal st As String, ByVal su As Integer)

        Dim bb, j, k, ww, zz As Integer
        Dim yy As Integer = 40  '行幅

        zz = 0
        bb = 0
        k = 0

        Dim i As Integer = st.Length
        For j = 1 To i

            ' Italic letters are drawn 6 pixels higher than other characters and advance 15
            ' pixels.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then  '半角英文字は斜め

                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, bb, zz - 6)

                bb += 15
                k += 1

            Else

                If Strings.Left(st, 1) = "^" Then

                    g.DrawString("2", fntt, Brushes.Black, bb + 3, zz)
                    bb += 12
                    k += 1

                Else

                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, bb, zz)

                    ' A character whose Shift_JIS byte count equals its length is half-width: 15
                    ' pixels and 1 unit. Otherwise it takes 28 pixels and 2 units, so su
                    ' full-width characters fill a row.
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        bb += 15
                        k += 1
                    Else
                        bb += 28
                        k += 2
                    End If
                End If

            End If

            ' This breaks once k reaches su*2, as gyou2 and gyou23 do.
            If k >= su * 2 Then

                ' If the next character is a period or comma, it hangs at the end of this row
                ' instead of opening the next. It is drawn here, the current character is removed
                ' with a space appended, and the removal below takes the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then

                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, bb, zz)

                    st += " "
                    st = st.Remove(0, 1)
                End If

                ww = bb
                k = 0
                zz += yy
                bb = 0

            End If

            st = st.Remove(0, 1)

        Next

    End Sub

    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim bb, st2, j, k, ww As Integer
        Dim yyy As Integer = 40  '行幅
        ' Moves the row down 12 pixels, so a fraction numerator drawn 12 pixels above the row
        ' lands at the yy passed in.
        yy = 12 + yy

        bb = 0
        k = 0

        Dim i As Integer = st.Length
        For j = 1 To i

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then  '半角英文字は斜め

                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + bb, yy - 6)
                bb += 15
                k += 1

            Else
                If Strings.Left(st, 1) = "~" Then

                    g.DrawString("3", fntt, Brushes.Black, xx + bb + 3, yy)
                    bb += 12
                    k += 1
                Else

                    If Strings.Left(st, 1) = "@" Then

                        ' @text@ needs a closing @, because IndexOf returning -1 makes
                        ' Strings.Left throw. Example "@AB@c": st becomes "AB@c   " and st3 is
                        ' "AB". st is then "@c" plus 7 spaces, so the removal at the loop's end
                        ' drops the closing @. The run advances 16 pixels and 1 unit per
                        ' character.
                        st = st.Remove(0, 1) + "   "
                        st2 = st.IndexOf("@")
                        Dim st3 As String = Strings.Left(st, st2)
                        Dim st4 As String = ""

                        For k3 = 1 To st3.Length + 2
                            st4 += " "
                        Next

                        st = st.Remove(0, st2) + st4

                        g.DrawString(st3, fnt, Brushes.Black, xx + bb + 3, yy)
                        bb += st3.Length * 16
                        k += st3.Length

                    Else

                        If Strings.Left(st, 1) = "&" Then

                            ' & is drawn as + over - to form a plus-minus sign 17 pixels wide.
                            g.DrawString("+", fnt, Brushes.Black, xx + bb + 3, yy - 2)
                            g.DrawString("-", fnt, Brushes.Black, xx + bb + 3, yy + 8)
                            bb += 17
                            k += 1
                        Else

                            If Strings.Left(st, 1) = "^" Then

                                g.DrawString("2", fntt, Brushes.Black, xx + bb + 3, yy)
                                bb += 12
                                k += 1
                            Else

                                If Strings.Left(st, 1) = "#" Then

                                    Dim st3 As String
                                    Dim st4 As String
                                    Dim st6 As Integer
                                    Dim st7 As Integer

                                    ' For #a/b#, the numerator is the text up to / and the
                                    ' denominator runs up to the next #; both markers are
                                    ' required. Example "#3/4#": st3 is "3", st4 is "4", and st is
                                    ' cut to the closing # plus padding.
                                    st = st.Remove(0, 1) + " "  '/の前の数字を取り出す
                                    st2 = st.IndexOf("/")
                                    st3 = Strings.Left(st, st2)

                                    st = st.Remove(0, st2 + 1) + "   　  "
                                    st2 = st.IndexOf("#")
                                    st4 = Strings.Left(st, st2)
                                    st = st.Remove(0, st2) + "    　 " + Space(st3.Length + st4.Length)

                                    ' A numerator of 0 draws just 0. A denominator of 1 draws the
                                    ' numerator as a whole number, with no bar.
                                    If st3 = "0" Then   '中身の処理                               
                                        g.DrawString("0", fnt, Brushes.Black, xx + bb, yy)
                                        bb += 15
                                        k += 1
                                    Else
                                        If st4 = "1" Then
                                            g.DrawString(st3, fnt, Brushes.Black, xx + bb, yy)
                                            bb += st3.Length * 15
                                            k += st3.ToString.Length

                                        Else
                                            ' The shorter part is shifted 7 pixels per missing
                                            ' digit to center it. The bar spans 13 pixels per
                                            ' digit of the longer part, plus 5. Example "#1/12#":
                                            ' the numerator shifts 7, st7 is 31, bb grows by 43
                                            ' and k by 3.
                                            If st3.ToString.Length < st4.ToString.Length Then
                                                st6 = (st4.ToString.Length - st3.ToString.Length) * 7
                                                g.DrawString(st3.ToString, fnt, Brushes.Black, xx + bb + 5 + st6, yy - 12)
                                                g.DrawString(st4.ToString, fnt, Brushes.Black, xx + bb + 5, 23 + yy - 12)
                                                st7 = st4.ToString.Length * 13 + 5
                                                g.DrawLine(pen1b, xx + bb + 5, 25 + yy - 12, xx + bb + st7 + 7, 25 + yy - 12)
                                                bb += st7 + 7 + 5
                                                k += st4.ToString.Length + 1
                                            Else
                                                ' Equal lengths come here with no shift: "#3/4#"
                                                ' gives st7 = 18, bb + 30 and k + 2.
                                                st6 = (st3.ToString.Length - st4.ToString.Length) * 7
                                                g.DrawString(st3.ToString, fnt, Brushes.Black, xx + bb + 5, yy - 12)
                                                g.DrawString(st4.ToString, fnt, Brushes.Black, xx + bb + 5 + st6, 23 + yy - 12)
                                                st7 = st3.ToString.Length * 13 + 5
                                                g.DrawLine(pen1b, xx + bb + 5, 25 + yy - 12, xx + bb + st7 + 7, 25 + yy - 12)
                                                bb += st7 + 7 + 5
                                                k += st3.ToString.Length + 1
                                            End If

                                        End If   '$線から後ろ
                                    End If   '$線

                                Else

                                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + bb, yy)
                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                        bb += 15
                                        k += 1
                                    Else
                                        bb += 28
                                        k += 2
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If


            ' Pixels can break a row before units do. With su = 5, eight & signs reach bb = 136,
            ' past 135, while k is only 8 of 10.
            If k >= su * 2 Or bb > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + bb, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If

                ww = bb
                k = 0
                yy += yyy
                bb = 0

            End If

            st = st.Remove(0, 1)

        Next


    End Sub


    ''' <summary>
    ''' Lays text out line for line as gyou2 does, except that every draw goes through g3 onto img3.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim bb, st2, j, k, ww As Integer
        Dim yyy As Integer = 40  '行幅
        yy = 12 + yy

        bb = 0
        k = 0

        Dim i As Integer = st.Length
        For j = 1 To i

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then  '半角英文字は斜め

                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + bb, yy - 6)
                bb += 15
                k += 1

            Else
                If Strings.Left(st, 1) = "~" Then

                    g3.DrawString("3", fntt, Brushes.Black, xx + bb + 3, yy)
                    bb += 12
                    k += 1
                Else

                    If Strings.Left(st, 1) = "@" Then

                        st = st.Remove(0, 1) + "   "
                        st2 = st.IndexOf("@")
                        Dim st3 As String = Strings.Left(st, st2)
                        Dim st4 As String = ""

                        For k3 = 1 To st3.Length + 2
                            st4 += " "
                        Next

                        st = st.Remove(0, st2) + st4

                        g3.DrawString(st3, fnt, Brushes.Black, xx + bb + 3, yy)
                        bb += st3.Length * 16
                        k += st3.Length

                    Else

                        If Strings.Left(st, 1) = "&" Then

                            g3.DrawString("+", fnt, Brushes.Black, xx + bb + 3, yy - 2)
                            g3.DrawString("-", fnt, Brushes.Black, xx + bb + 3, yy + 8)
                            bb += 17
                            k += 1
                        Else

                            If Strings.Left(st, 1) = "^" Then

                                g3.DrawString("2", fntt, Brushes.Black, xx + bb + 3, yy)
                                bb += 12
                                k += 1
                            Else

                                If Strings.Left(st, 1) = "#" Then

                                    Dim st3 As String
                                    Dim st4 As String
                                    Dim st6 As Integer
                                    Dim st7 As Integer

                                    st = st.Remove(0, 1) + " "  '/の前の数字を取り出す
                                    st2 = st.IndexOf("/")
                                    st3 = Strings.Left(st, st2)

                                    st = st.Remove(0, st2 + 1) + "   　  "
                                    st2 = st.IndexOf("#")
                                    st4 = Strings.Left(st, st2)
                                    st = st.Remove(0, st2) + "    　 " + Space(st3.Length + st4.Length)

                                    If st3 = "0" Then   '中身の処理                               
                                        g3.DrawString("0", fnt, Brushes.Black, xx + bb, yy)
                                        bb += 15
                                        k += 1
                                    Else
                                        If st4 = "1" Then
                                            g3.DrawString(st3, fnt, Brushes.Black, xx + bb, yy)
                                            bb += st3.Length * 15
                                            k += st3.ToString.Length

                                        Else
                                            If st3.ToString.Length < st4.ToString.Length Then
                                                st6 = (st4.ToString.Length - st3.ToString.Length) * 7
                                                g3.DrawString(st3.ToString, fnt, Brushes.Black, xx + bb + 5 + st6, yy - 12)
                                                g3.DrawString(st4.ToString, fnt, Brushes.Black, xx + bb + 5, 23 + yy - 12)
                                                st7 = st4.ToString.Length * 13 + 5
                                                g3.DrawLine(pen1b, xx + bb + 5, 25 + yy - 12, xx + bb + st7 + 7, 25 + yy - 12)
                                                bb += st7 + 7 + 5
                                                k += st4.ToString.Length + 1
                                            Else
                                                st6 = (st3.ToString.Length - st4.ToString.Length) * 7
                                                g3.DrawString(st3.ToString, fnt, Brushes.Black, xx + bb + 5, yy - 12)
                                                g3.DrawString(st4.ToString, fnt, Brushes.Black, xx + bb + 5 + st6, 23 + yy - 12)
                                                st7 = st3.ToString.Length * 13 + 5
                                                g3.DrawLine(pen1b, xx + bb + 5, 25 + yy - 12, xx + bb + st7 + 7, 25 + yy - 12)
                                                bb += st7 + 7 + 5
                                                k += st3.ToString.Length + 1
                                            End If

                                        End If   '$線から後ろ
                                    End If   '$線

                                Else

                                    g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + bb, yy)
                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                        bb += 15
                                        k += 1
                                    Else
                                        bb += 28
                                        k += 2
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            If k >= su * 2 Or bb > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + bb, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If

                ww = bb
                k = 0
                yy += yyy
                bb = 0

            End If

            st = st.Remove(0, 1)

        Next


    End Sub


    Private Sub Form43_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Takes the six images from Form41, so Form41 must have drawn them before this form loads.
        kotacan1 = Form41.kotacan1  '並替問題表示


        kotacan2 = Form41.kotacan2   '並替問題表示

        kotacan3 = Form41.kotacan3

        kotacan4 = Form41.kotacan4   '並替問題表示

        kotacan5 = Form41.kotacan5

        kotacan6 = Form41.kotacan6   '並替問題表示

        ' A new Bitmap starts fully transparent; filling it white gives the sheet, the screen and
        ' the clipboard copy a white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        Dim xx As Integer

        ' Two columns sit at x = 0 and 300, with rows at y = 0, 300 and 600. Each label sits at
        ' the cell's corner, and its image sits 20 pixels right and 25 down, scaled from 600x600
        ' to 300x300. Only the top 620 by 925 pixels of the 800x1600 canvas are drawn on.
        xx = 0
        g.DrawString("１．", fntt, Brushes.Black, xx, 0)
        g.DrawImage(kotacan1, 20 + xx, 25, 300, 300)
        g.DrawString("２．", fntt, Brushes.Black, xx, 300)
        g.DrawImage(kotacan2, 20 + xx, 325, 300, 300)
        g.DrawString("３．", fntt, Brushes.Black, xx, 600)
        g.DrawImage(kotacan3, 20 + xx, 625, 300, 300)

        xx = 300
        g.DrawString("４．", fntt, Brushes.Black, xx, 0)
        g.DrawImage(kotacan4, 20 + xx, 25, 300, 300)
        g.DrawString("５．", fntt, Brushes.Black, xx, 300)
        g.DrawImage(kotacan5, 20 + xx, 325, 300, 300)
        g.DrawString("６．", fntt, Brushes.Black, xx, 600)
        g.DrawImage(kotacan6, 20 + xx, 625, 300, 300)

        ' PictureBox1 shows img itself, so later drawing through g appears after a repaint.
        PictureBox1.Image = img
    End Sub

    Private Sub Form43_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Disposes the Graphics objects before their bitmaps, then the fonts and pens created as
        ' fields.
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
        'PictureBox1のImageプロパティがNothingでないときは、
        '確認メッセージを表示し、OKなら画像をクリップボードにコピー

        'メッセージを表示する
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？",
             "",
             MessageBoxButtons.YesNo,
             MessageBoxIcon.Asterisk)
        'コピーする
        If result = DialogResult.Yes Then
            With Me.PictureBox1
                If Not (.Image Is Nothing) Then
                    ' True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            'メッセージを表示する
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub


End Class
