' Builds a sheet of six figures from bitmaps held by Form61 and lets the user print the form or
' copy the sheet to the clipboard. On load, Form63_Load draws each figure, its header strip and a
' number label onto the bitmap img through g, in two columns of three, and shows img in
' PictureBox1. Printing runs from Button1_Click through PrintForm to CaptureControl, which copies
' the form's painted client area into memoryImage, and then PrintDocument1_PrintPage draws that
' image on the page. gyou, gyou2 and gyou23 lay out a marked-up string one character at a time
' onto g or g3, wrapping lines by a half-width character budget. The Graphics objects, fonts and
' pens are shared fields that Form63_Disposed releases.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Public Class Form63
    ''' <summary>
    ''' Holds the capture for the current print job. PrintForm sets it, the PrintPage handler reads
    ''' it, and PrintForm's Finally disposes it, so it is only usable while PrintForm is running.
    ''' </summary>
    Private memoryImage As Bitmap
    ''' <summary>
    ''' These twelve bitmaps are replaced by Form61's bitmaps in Form63_Load before anything is
    ''' drawn. The 600x600 ones are drawn scaled to 300x300, and the 600x50 ones are drawn scaled to
    ''' 250x35.
    ''' </summary>
    Private kotacan1 As Bitmap = New Bitmap(600, 600)
    Private kotacan2 As Bitmap = New Bitmap(600, 600)
    Private kotacan3 As Bitmap = New Bitmap(600, 600)
    Private kotacan4 As Bitmap = New Bitmap(600, 600)
    Private kotacan5 As Bitmap = New Bitmap(600, 600)
    Private kotacan6 As Bitmap = New Bitmap(600, 600)

    Private g4can1 As Bitmap = New Bitmap(600, 50)
    Private g4can2 As Bitmap = New Bitmap(600, 50)
    Private g4can3 As Bitmap = New Bitmap(600, 50)
    Private g4can4 As Bitmap = New Bitmap(600, 50)
    Private g4can5 As Bitmap = New Bitmap(600, 50)
    Private g4can6 As Bitmap = New Bitmap(600, 50)
    ''' <summary>
    ''' img is the sheet shown in PictureBox1, and g draws on it for Form63_Load, gyou and gyou2. g3
    ''' draws on img3 for gyou23.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(800, 1600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(100, 100)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    Dim img3 As Bitmap = New Bitmap(1000, 1600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' fntcc is used for lowercase a–z, fnt for every other character, and fntt for the small
    ''' superscript digits and the number labels.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)

    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim monkota(27) As Integer
    Dim monkotas(27) As String

    ''' <summary>
    ''' The raster operation passed to BitBlt, so that source pixels are copied unchanged to the
    ''' destination.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020

    <DllImport("gdi32.dll", EntryPoint:="BitBlt")>
    Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Counts bytes in Shift_JIS, which the layout routines use to tell a half-width character (1
    ''' byte, for example "A") from a full-width one (2 bytes, for example "あ").
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' For example, sRight("abcde", 2) gives "de", and sRight("ab", 5) gives "ab". A negative
    ''' iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        'もし、右から取り出したい文字数が、全体の文字数を超えていたら、文字列全体を返す。
        If iLength > stTarget.Length Then
            Return stTarget
        End If
        'Substringメソッドを使い、文字列全体から最後の指定文字数を切り取る
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function

    ''' <summary>
    ''' For example, sLeft("abcde", 2) gives "ab". A length beyond the end returns the whole string,
    ''' and a negative length makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        'もし、左から取り出したい文字数が、全体の文字数を超えていたら、文字列全体を返す。
        If iLength > stTarget.Length Then
            Return stTarget
        End If

        'Substringメソッドを使い、文字列全体から最初の指定文字数を切り取る
        Return stTarget.Substring(0, iLength)

    End Function

    ''' <summary>
    ''' The form is captured before the dialog opens, so the printout shows the form as it looked
    ''' when this was called. The dialog then covers it only after the pixels are already copied.
    ''' </summary>
    Public Sub PrintForm(ByVal frm As Form)
        '印刷する画像を取得
        memoryImage = CaptureControl(frm)
        'PrintDocumentオブジェクトを作成する
        Dim pd As New PrintDocument()
        'PrintPageイベントハンドラを追加する
        AddHandler pd.PrintPage,
            AddressOf PrintDocument1_PrintPage
        '印刷ダイアログを表示する
        Dim dlg As New PrintDialog()
        ' Assigning the document lets the dialog's printer and page choices apply to pd when Print
        ' runs.
        dlg.Document = pd
        Try
            If dlg.ShowDialog() = DialogResult.OK Then
                '印刷
                pd.Print()
            End If
        Finally
            '後始末
            dlg.Dispose()
            ' The Finally runs whether the user prints, cancels or an exception occurs, so
            ' memoryImage is released in every case and must be captured again before each print.
            pd.Dispose()
            memoryImage.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Makes a bitmap the size of the control's client area that is compatible with the control's
    ''' Graphics. It then copies the on-screen pixels with BitBlt between the two device contexts.
    ''' The caller owns the returned bitmap.
    ''' </summary>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        'コントロールのGraphicsオブジェクトを作成
        Dim ctrlG As Graphics = ctrl.CreateGraphics()
        'イメージの大きさを取得
        Dim bmp As New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, ctrlG)
        'Bitmapオブジェクトのグラフィックスオブジェクトを取得
        Dim memG As Graphics = Graphics.FromImage(bmp)
        'デバイスコンテキストを取得
        Dim dc1 As IntPtr = ctrlG.GetHdc()
        ' While an HDC is held, GDI+ drawing on that Graphics is blocked, so both HDCs are
        ' released before the Graphics objects are disposed.
        Dim dc2 As IntPtr = memG.GetHdc()
        BitBlt(dc2, 0, 0, bmp.Width, bmp.Height, dc1, 0, 0, SRCCOPY)
        ctrlG.ReleaseHdc(dc1)
        memG.ReleaseHdc(dc2)
        memG.Dispose()
        ctrlG.Dispose()
        Return bmp
    End Function
    ''' <summary>
    ''' Draws the capture at 75,75 in the page's default units. HasMorePages is left false, so the
    ''' job is always one page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object,
            ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'イメージを描画
        e.Graphics.DrawImage(memoryImage, 75, 75)
    End Sub

    ''' <summary>
    ''' Hides the button and switches to a white background so that neither appears in the capture.
    ''' The Finally restores both even if printing throws.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim prevBackColor As Color = BackColor
        Button1.Hide()
        BackColor = Color.White
        ' BitBlt copies what is currently painted, so the form must repaint now for the hidden
        ' button and white background to show up in the capture.
        Refresh()
        Try
            PrintForm(Me)
        Finally
            BackColor = prevBackColor
            Button1.Show()
        End Try
    End Sub
    ''' <summary>
    ''' Draws st at the top-left of img. The loop count is fixed at the original length, and each
    ''' pass removes the first character. a is the x position in pixels, al1 the y position, and al2
    ''' the width used on the current line in half-width units. su is the line width in full-width
    ''' characters, so a line wraps at su*2 units. With su=10, that is after twenty half-width or
    ''' ten full-width characters.
    ''' </summary>
    Public Sub gyou(ByVal st As String, ByVal su As Integer)

        Dim i As Integer
        Dim a, al1, al2 As Integer
        Dim x As Integer = 40
        al1 = 0 : a = 0 : al2 = 0
        Dim pre As Integer
        For i = 1 To st.Length
            ' Lowercase letters use the italic font, are raised 6 px to line up with the larger
            ' glyphs, and advance 15 px and 1 unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, CSng(a), CSng(al1 - 6))
                a += 15
                al2 += 1
            Else
                ' "^" is drawn as a small "2" in fntt and takes only 12 px.
                If Strings.Left(st, 1) = "^" Then
                    g.DrawString("2", fntt, Brushes.Black, CSng(a + 3), CSng(al1))
                    a += 12
                    al2 += 1
                Else
                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, CSng(a), CSng(al1))
                    ' A character whose Shift_JIS byte count equals its length is half-width and
                    ' advances 15 px and 1 unit. Otherwise it advances 28 px and 2 units.
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        a += 15
                        al2 += 1
                    Else
                        a += 28
                        al2 += 2
                    End If
                End If
            End If

            If al2 >= su * 2 Then
                ' Before wrapping, a following 。，,｡ is drawn at the end of the current line so
                ' that no line starts with it. The extra Remove drops the current character so
                ' that the Remove at the bottom drops the punctuation. The appended space keeps st
                ' as long as the remaining pass count.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, CSng(a), CSng(al1))
                    st &= " " : st = st.Remove(0, 1)
                End If
                ' The line height is 40 px, and a new line restarts at x 0 with an empty unit
                ' count.
                pre = a : al2 = 0 : al1 += x : a = 0
            End If

            st = st.Remove(0, 1)
        Next

    End Sub
    ''' <summary>
    ''' Like gyou, but it starts at xx,yy and understands more markup. yy is moved down 12 px
    ''' because fractions draw their numerator 12 px above the line. A line also wraps once a passes
    ''' 27*su px, so with su=10 that is at 20 units or past 270 px, whichever comes first.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim i As Integer
        Dim a, al2 As Integer
        Dim x As Integer = 40
        yy = 12 + yy
        a = 0 : al2 = 0
        Dim ck, pre, il As Integer
        Dim nr, dr, mojyr, ctr As String
        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, CSng(xx + a), CSng(yy - 6))
                a += 15
                al2 += 1
            Else


                ' "~" is drawn as a small "3", in the same way as "^" draws "2".
                If Strings.Left(st, 1) = "~" Then
                    g.DrawString("3", fntt, Brushes.Black, CSng(xx + a + 3), CSng(yy))
                    a += 12
                    al2 += 1
                Else
                    ' "@text@" draws text as a single string in fnt at 16 px per character. For
                    ' "@abc@x", mojyr is "abc", and the bottom Remove drops the closing "@".
                    ' Spaces are appended so that the fixed pass count still finds characters, and
                    ' these draw as blanks. A closing "@" is required, because without it IndexOf
                    ' gives -1 and Strings.Left throws.
                    If Strings.Left(st, 1) = "@" Then
                        st = st.Remove(0, 1) + "   "
                        ck = st.IndexOf("@")
                        mojyr = Strings.Left(st, ck) : ctr = ""
                        For il = 1 To mojyr.Length + 2
                            ctr += " "
                        Next
                        st = st.Remove(0, ck) + ctr

                        g.DrawString(mojyr, fnt, Brushes.Black, CSng(xx + a + 3), CSng(yy))
                        a += mojyr.Length * 16 : al2 += mojyr.Length
                    Else
                        ' "&" is drawn as ± by placing "+" and then "-" 10 px lower at the same x.
                        If Strings.Left(st, 1) = "&" Then
                            g.DrawString("+", fnt, Brushes.Black, CSng(xx + a + 3), CSng(yy - 2))
                            g.DrawString("-", fnt, Brushes.Black, CSng(xx + a + 3), CSng(yy + 8))
                            a += 17
                            al2 += 1
                        Else

                            If Strings.Left(st, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, CSng(xx + a + 3), CSng(yy))
                                a += 12
                                al2 += 1
                            Else
                                ' "#n/d#" draws a fraction, and both "/" and a closing "#" are
                                ' required. A numerator of "0" draws only "0", and a denominator
                                ' of "1" draws only the numerator. Padding is appended for the
                                ' same reason as in the "@" case.
                                If Strings.Left(st, 1) = "#" Then
                                    st = st.Remove(0, 1) + " "
                                    ck = st.IndexOf("/")
                                    nr = Strings.Left(st, ck)
                                    st = st.Remove(0, ck + 1) + "   　  "
                                    ck = st.IndexOf("#")
                                    dr = Strings.Left(st, ck)
                                    st = st.Remove(0, ck) + "    　 " + Space(nr.Length + dr.Length)
                                    If nr = "0" Then
                                        g.DrawString("0", fnt, Brushes.Black, CSng(xx + a), CSng(yy))
                                        a += 15
                                        al2 += 1
                                    ElseIf dr = "1" Then
                                        g.DrawString(nr, fnt, Brushes.Black, CSng(xx + a), CSng(yy))
                                        a += nr.Length * 15
                                        al2 += nr.ToString.Length
                                    Else
                                        ' The shorter part is shifted right 7 px per missing digit
                                        ' so that it sits centred. For "#1/12#", ck is 7 and pre
                                        ' is 2*13+5=31. The bar then runs from xx+a+5 to xx+a+38
                                        ' at yy+13, the denominator is at yy+11, a grows by 43 and
                                        ' al2 by 3.
                                        If nr.ToString.Length < dr.ToString.Length Then
                                            ck = (dr.ToString.Length - nr.ToString.Length) * 7
                                            g.DrawString(nr.ToString, fnt, Brushes.Black, CSng(xx + a + 5 + ck), CSng(yy - 12))
                                            g.DrawString(dr.ToString, fnt, Brushes.Black, CSng(xx + a + 5), CSng(23 + yy - 12))
                                            pre = dr.ToString.Length * 13 + 5
                                            g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + pre + 7, 25 + yy - 12)
                                            a += pre + 7 + 5
                                            al2 += dr.ToString.Length + 1
                                        Else
                                            ck = (nr.ToString.Length - dr.ToString.Length) * 7
                                            g.DrawString(nr.ToString, fnt, Brushes.Black, CSng(xx + a + 5), CSng(yy - 12))
                                            g.DrawString(dr.ToString, fnt, Brushes.Black, CSng(xx + a + 5 + ck), CSng(23 + yy - 12))
                                            pre = nr.ToString.Length * 13 + 5
                                            g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + pre + 7, 25 + yy - 12)

                                            a += pre + 7 + 5
                                            al2 += nr.ToString.Length + 1
                                        End If
                                    End If

                                Else
                                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, CSng(xx + a), CSng(yy))
                                    ' This uses the same half-width and full-width advance rule as
                                    ' gyou.
                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                        a += 15
                                        al2 += 1
                                    Else
                                        a += 28
                                        al2 += 2
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Wrapping happens on either the unit budget or the pixel limit, since the markup
            ' widths (12, 16, 17 px, and fractions) do not match the unit counts.
            If al2 >= su * 2 Or a > 27 * su Then
                ' Trailing punctuation is pulled onto the current line, as in gyou, with the same
                ' padding reasoning.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, CSng(xx + a), CSng(yy))
                    st &= " " : st = st.Remove(0, 1)
                End If
                pre = a : al2 = 0 : yy += x : a = 0
            End If


            st = st.Remove(0, 1)
        Next

    End Sub
    ''' <summary>
    ''' The markup handling matches gyou2 line for line, but drawing goes to g3 on the 1000x1600
    ''' img3. Any change to the markup rules has to be made in both to keep their layouts the same.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        Dim i As Integer
        Dim a, al2 As Integer
        Dim x As Integer = 40
        yy = 12 + yy
        a = 0 : al2 = 0
        Dim ck, pre, il As Integer
        Dim nr, dr, mojyr, ctr As String
        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, CSng(xx + a), CSng(yy - 6))
                a += 15
                al2 += 1
            Else


                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, CSng(xx + a + 3), CSng(yy))
                    a += 12
                    al2 += 1
                Else
                    ' The "@text@" span handling is the same as in gyou2, including the
                    ' requirement for a closing "@".
                    If Strings.Left(st, 1) = "@" Then
                        st = st.Remove(0, 1) + "   "
                        ck = st.IndexOf("@")
                        mojyr = Strings.Left(st, ck) : ctr = ""
                        For il = 1 To mojyr.Length + 2
                            ctr += " "
                        Next
                        st = st.Remove(0, ck) + ctr

                        g3.DrawString(mojyr, fnt, Brushes.Black, CSng(xx + a + 3), CSng(yy))
                        a += mojyr.Length * 16 : al2 += mojyr.Length
                    Else
                        If Strings.Left(st, 1) = "&" Then
                            g3.DrawString("+", fnt, Brushes.Black, CSng(xx + a + 3), CSng(yy - 2))
                            g3.DrawString("-", fnt, Brushes.Black, CSng(xx + a + 3), CSng(yy + 8))
                            a += 17
                            al2 += 1
                        Else

                            If Strings.Left(st, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, CSng(xx + a + 3), CSng(yy))
                                a += 12
                                al2 += 1
                            Else
                                ' The "#n/d#" fraction handling is the same as in gyou2, and both
                                ' "/" and a closing "#" are required.
                                If Strings.Left(st, 1) = "#" Then
                                    st = st.Remove(0, 1) + " "
                                    ck = st.IndexOf("/")
                                    nr = Strings.Left(st, ck)
                                    st = st.Remove(0, ck + 1) + "   　  "
                                    ck = st.IndexOf("#")
                                    dr = Strings.Left(st, ck)
                                    st = st.Remove(0, ck) + "    　 " + Space(nr.Length + dr.Length)
                                    If nr = "0" Then
                                        g3.DrawString("0", fnt, Brushes.Black, CSng(xx + a), CSng(yy))
                                        a += 15
                                        al2 += 1
                                    ElseIf dr = "1" Then
                                        g3.DrawString(nr, fnt, Brushes.Black, CSng(xx + a), CSng(yy))
                                        a += nr.Length * 15
                                        al2 += nr.ToString.Length
                                    Else
                                        If nr.ToString.Length < dr.ToString.Length Then
                                            ck = (dr.ToString.Length - nr.ToString.Length) * 7
                                            g3.DrawString(nr.ToString, fnt, Brushes.Black, CSng(xx + a + 5 + ck), CSng(yy - 12))
                                            g3.DrawString(dr.ToString, fnt, Brushes.Black, CSng(xx + a + 5), CSng(23 + yy - 12))
                                            pre = dr.ToString.Length * 13 + 5
                                            g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + pre + 7, 25 + yy - 12)
                                            a += pre + 7 + 5
                                            al2 += dr.ToString.Length + 1
                                        Else
                                            ck = (nr.ToString.Length - dr.ToString.Length) * 7
                                            g3.DrawString(nr.ToString, fnt, Brushes.Black, CSng(xx + a + 5), CSng(yy - 12))
                                            g3.DrawString(dr.ToString, fnt, Brushes.Black, CSng(xx + a + 5 + ck), CSng(23 + yy - 12))
                                            pre = nr.ToString.Length * 13 + 5
                                            g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + pre + 7, 25 + yy - 12)

                                            a += pre + 7 + 5
                                            al2 += nr.ToString.Length + 1
                                        End If
                                    End If

                                Else
                                    g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, CSng(xx + a), CSng(yy))
                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                        a += 15
                                        al2 += 1
                                    Else
                                        a += 28
                                        al2 += 2
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' This uses the same wrap rule as gyou2: su*2 units or more than 27*su pixels.
            If al2 >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, CSng(xx + a), CSng(yy))
                    st &= " " : st = st.Remove(0, 1)
                End If
                pre = a : al2 = 0 : yy += x : a = 0
            End If


            st = st.Remove(0, 1)
        Next

    End Sub

    ''' <summary>
    ''' The six figures go in two columns, at x offset 0 and x offset 300, with rows at y 0, 300 and
    ''' 600. Each figure is drawn 300x300 at 20+plus, y+25, and its header strip is drawn 250x35 at
    ''' 30+plus, y. The header is drawn after its own figure, so it covers the figure's top 10 px.
    ''' Each figure runs 25 px into the next row, where that row's label and header are drawn on top
    ''' of it.
    ''' </summary>
    Private Sub Form63_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        kotacan1 = Form61.kotacan1
        kotacan2 = Form61.kotacan2
        kotacan3 = Form61.kotacan3
        kotacan4 = Form61.kotacan4
        kotacan5 = Form61.kotacan5
        kotacan6 = Form61.kotacan6

        g4can1 = Form61.g4can1
        g4can2 = Form61.g4can2
        g4can3 = Form61.g4can3
        g4can4 = Form61.g4can4
        g4can5 = Form61.g4can5
        g4can6 = Form61.g4can6
        ' A new Bitmap starts transparent, so it is filled white first for the display and the
        ' clipboard copy.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        '１
        Dim plus As Integer = 0
        g.DrawString("１．", fntt, Brushes.Black, plus, 0)
        g.DrawImage(kotacan1, 20 + plus, 25, 300, 300)
        g.DrawImage(g4can1, 30 + plus, 0, 250, 35)
        '２

        g.DrawString("２．", fntt, Brushes.Black, plus, 300)
        g.DrawImage(kotacan2, 20 + plus, 325, 300, 300)
        g.DrawImage(g4can2, 30 + plus, 300, 250, 35)
        '３

        g.DrawString("３．", fntt, Brushes.Black, plus, 600)
        g.DrawImage(kotacan3, 20 + plus, 625, 300, 300)
        g.DrawImage(g4can3, 30 + plus, 600, 250, 35)
        '★
        plus = 300

        g.DrawString("４．", fntt, Brushes.Black, plus, 0)
        g.DrawImage(kotacan4, 20 + plus, 25, 300, 300)
        g.DrawImage(g4can4, 30 + plus, 0, 250, 35)

        g.DrawString("５．", fntt, Brushes.Black, plus, 300)
        g.DrawImage(kotacan5, 20 + plus, 325, 300, 300)
        g.DrawImage(g4can5, 30 + plus, 300, 250, 35)

        g.DrawString("６．", fntt, Brushes.Black, plus, 600)
        g.DrawImage(kotacan6, 20 + plus, 625, 300, 300)
        g.DrawImage(g4can6, 30 + plus, 600, 250, 35)

        ' Only about 620x925 of img is used, and the rest stays white.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Each Graphics is released before the bitmap it draws into. The bitmaps taken from Form61 are
    ''' not disposed here.
    ''' </summary>
    Private Sub Form63_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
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
    ''' Asks first, then copies the sheet shown in PictureBox1. Passing True to SetDataObject keeps
    ''' the image on the clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
                                           MessageBoxButtons.YesNo,
                                           MessageBoxIcon.Information)

        'はいボタンがクリックされたとき
        If ret = DialogResult.Yes Then
            'クリップボードにコピーする
            With PictureBox1
                ' Nothing is copied if no image is set, but the confirmation message is still
                ' shown.
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
