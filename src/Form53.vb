' Lays out a sheet of numbered items as an image: on load it copies item strings from Form51 and
' passes each one to gyou23, which draws it onto the 1000 × 1600 bitmap img3. That sheet is then
' shrunk onto img and shown in PictureBox1. gyou, gyou2 and gyou23 read the same small markup,
' where each character is either drawn as it is or opens an escape for superscripts, ±, verbatim
' runs, roots, arcs or stacked fractions. They wrap lines by a weight count in which LenB gives
' half-width characters 1 and full-width ones 2. Printing copies the form's client area from the
' screen into memoryImage, which the PrintPage handler draws and PrintForm then disposes.
Imports System.Text
Imports System.Runtime.InteropServices

Public Class Form53
    ''' <summary>
    ''' Capture of the form made by PrintForm. PrintDocument1_PrintPage draws it and PrintForm
    ''' disposes it when printing ends, so it is only usable during a PrintForm call.
    ''' </summary>
    Dim memoryImage As Bitmap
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
    ''' Canvas shown in PictureBox1. gyou and gyou2 draw on it directly through g, and Form53_Load
    ''' draws the finished img3 sheet onto it, scaled.
    ''' </summary>
    Dim img As New Bitmap(800, 1600)
    ''' <summary>
    ''' g, g2 and g3 live as long as the form and are released in Form53_Disposed.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(100, 100)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Full-size sheet that gyou23 draws on through g3 before it is scaled onto img.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 1600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' Italic face for lowercase Latin letters, which the layout routines draw 6 pixels higher than
    ''' other text so they line up with it.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    ''' <summary>
    ''' Body font for digits, kana, kanji and symbols. fntt below is the small font used for the
    ''' superscript 2 and 3.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    ''' <summary>
    ''' Filled from Form51 for indices 1 to 25 on load. monkotas supplies the text of each numbered
    ''' item.
    ''' </summary>
    Dim monkota(27) As Integer
    Dim monkotas(27) As String
    ''' <summary>
    ''' Counts Shift_JIS bytes, so a half-width character gives 1 and a full-width one gives 2. The
    ''' layout routines compare this with the string length to choose a narrow or wide advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. For example,
    ''' sRight("abcde", 2) is "de" and sRight("ab", 5) is "ab".
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If (iLength > stTarget.Length) Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function

    ''' <summary>
    ''' Same rule taken from the left end, so sLeft("abcde", 2) is "ab".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If (iLength > stTarget.Length) Then
            Return stTarget
        Else
            Return stTarget.Substring(0, iLength)
        End If
    End Function

    ''Printボタンがクリックされたとき、印刷するメソッド

    Public Sub PrintForm(ByVal frm As Form)
        ' The capture is taken before the print dialog opens, so the dialog does not appear in the
        ' image.
        memoryImage = CaptureControl(frm)

        Dim pd As New Printing.PrintDocument
        ' The handler reads memoryImage, which must already be set when Print is called.
        AddHandler pd.PrintPage, AddressOf PrintDocument1_PrintPage
        Dim pdi As New PrintDialog
        pdi.Document = pd
        Try
            ' Printing happens only when the user confirms. The printer settings chosen in the
            ' dialog reach pd through pdi.Document.
            If pdi.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        Finally
            pdi.Dispose()
            pd.Dispose()
            ' Disposed even when the user cancels, so each PrintForm call captures a fresh image.
            memoryImage.Dispose()
        End Try
    End Sub
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        ' Graphics on the control's window. The new bitmap takes its resolution from it, so the
        ' copy keeps the on-screen pixel size.
        Dim cg As Graphics = ctrl.CreateGraphics

        Dim canvas As New Bitmap(ctrl.ClientRectangle.Width, _
            ctrl.ClientRectangle.Height, cg)
        Dim mg As Graphics = Graphics.FromImage(canvas)

        ' GDI handles for source and destination. While an HDC is held its Graphics cannot be
        ' used, so both are released right after the copy and before disposal.
        Dim dc1 As IntPtr = cg.GetHdc
        Dim dc2 As IntPtr = mg.GetHdc

        ' Copies the client area pixel for pixel from the screen device context into the bitmap,
        ' so the result is whatever is painted there at that moment.
        BitBlt(dc2, 0, 0, canvas.Width, canvas.Height, _
            dc1, 0, 0, SRCCOPY)

        cg.ReleaseHdc(dc1)
        mg.ReleaseHdc(dc2)
        mg.Dispose()
        cg.Dispose()

        ' The caller owns the returned bitmap and must dispose it. PrintForm does this in its
        ' Finally block.
        Return canvas
    End Function
    ''' <summary>
    ''' Declaration of the Win32 GDI block-transfer call used by CaptureControl.
    ''' </summary>
    <DllImport("gdi32.dll")> _
    Private Shared Function BitBlt( _
            ByVal hdcDest As IntPtr, _
            ByVal nXDest As Integer, _
            ByVal nYDest As Integer, _
            ByVal nWidth As Integer, _
            ByVal nHeight As Integer, _
            ByVal hdcSrc As IntPtr, _
            ByVal nXSrc As Integer, _
            ByVal nYSrc As Integer, _
            ByVal dwRop As Integer) _
        As Boolean
    End Function


    ''' <summary>
    ''' Raster operation code that copies source pixels straight into the destination.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Draws the capture 75 units in from the page's top-left corner. HasMorePages stays False,
        ' so one page is printed.
        e.Graphics.DrawImage(memoryImage, 75, 75)
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim prevBackColor As Color = Me.BackColor
        ' Hiding the button, switching to white and forcing an immediate repaint makes the screen
        ' show the page without the button. The BitBlt capture then copies that view.
        Button1.Hide()
        Me.BackColor = Color.White
        Me.Refresh()
        Try
            'フォーム全体を印刷する
            PrintForm(Me)
        Finally
            ' After printing, the background returns to the color it had before the click.
            Me.BackColor = prevBackColor
            Button1.Show()
        End Try
    End Sub
    ''' <summary>
    ''' Draws st on img from its top-left corner, wrapping once a line reaches su full-width
    ''' characters' worth of weight.
    ''' </summary>
    Sub gyou(st As String, su As Integer)

        Dim yy, xx, rlen, retuint As Integer
        Dim mojisize As Integer = 40
        yy = 0
        xx = 0
        retuint = 0
        ' The pass count is fixed at st's starting length, and every pass ends by removing st's
        ' first character. Any step that consumes extra characters must therefore pad st.
        For i As Integer = 1 To st.Length
            ' Lowercase ASCII letters go in the italic face with a 15-pixel advance and weight 1.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx, yy - 6)
                xx = xx + 15
                retuint = retuint + 1
            Else

                ' ^ is drawn as a small superscript 2 next to the previous character.
                If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                    g.DrawString("2", fntt, Brushes.Black, xx + 3, yy)
                    xx = xx + 12
                    retuint = retuint + 1
                Else
                    g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx, yy)
                    ' A single Shift_JIS byte means half-width, which advances 15 pixels with
                    ' weight 1; otherwise it advances 28 pixels with weight 2. With su = 15 a line
                    ' breaks after 30 units, for example 15 kanji or 30 digits.
                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                        xx = xx + 15
                        retuint = retuint + 1
                    Else
                        xx = xx + 28
                        retuint = retuint + 2
                    End If
                End If
            End If
            ' The line is full. If the next character is a Japanese or Latin period or comma, it
            ' is hung on the end of this line instead of starting the next one.
            If retuint >= su * 2 Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx, yy)
                    ' The punctuation is consumed here along with the current character, so a
                    ' space is appended to keep st long enough for the fixed number of passes
                    ' left.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If


                rlen = xx
                retuint = 0
                ' Lines are 40 pixels apart, and rlen keeps the width of the line just finished.
                yy = yy + mojisize
                xx = 0
            End If
            st = st.Remove(0, 1)
        Next i
    End Sub

    ''' <summary>
    ''' Like gyou, but offset to (xx, yy) on img, with escapes for superscript 3, ±, verbatim runs
    ''' and stacked fractions. It also wraps once the line is wider than 27 × su pixels.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim xx1, yy2, rlen, retuint As Integer
        Dim mojisize As Integer = 40

        ' Moves the baseline down 12 so that a fraction's numerator, drawn 12 higher, stays inside
        ' the requested area.
        yy = 12 + yy
        xx1 = 0
        retuint = 0
        For i As Integer = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xx1, yy - 6)
                xx1 = xx1 + 15
                retuint = retuint + 1
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                    g.DrawString("3", fntt, Brushes.Black, xx + xx1 + 3, yy)
                    xx1 = xx1 + 12
                    retuint = retuint + 1
                Else
                    ' @text@ draws the enclosed text as one string at 16 pixels per character, and
                    ' the closing @ is required. That @ is left at the head of st for this pass's
                    ' final Remove. moji.Length + 5 spaces are appended against the moji.Length +
                    ' 2 characters consumed, so later passes never run out of text.
                    If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                        st = st.Remove(0, 1) & "   "
                        yy2 = st.IndexOf("@")
                        Dim moji As String = Microsoft.VisualBasic.Left(st, yy2)
                        Dim aki As String = ""
                        For k As Integer = 1 To moji.Length + 2
                            aki = aki & " "
                        Next k
                        st = st.Remove(0, yy2) & aki
                        g.DrawString(moji, fnt, Brushes.Black, xx + xx1 + 3, yy)
                        xx1 = xx1 + moji.Length * 16
                        retuint = retuint + moji.Length
                    Else
                        ' & draws ± by stacking a + above a - placed 10 pixels lower.
                        If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                            g.DrawString("+", fnt, Brushes.Black, xx + xx1 + 3, yy - 2)
                            g.DrawString("-", fnt, Brushes.Black, xx + xx1 + 3, yy + 8)
                            xx1 = xx1 + 17
                            retuint = retuint + 1
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + xx1 + 3, yy)
                                xx1 = xx1 + 12
                                retuint = retuint + 1
                            Else
                                ' #numerator/denominator# is a fraction, and both markers after
                                ' the first # are required. Parsing appends 13 + numerator length
                                ' + denominator length padding characters against numerator +
                                ' denominator + 3 consumed, for the same reason as in the @ case.
                                If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                    st = st.Remove(0, 1) & " "
                                    yy2 = st.IndexOf("/")
                                    Dim bunsi As String
                                    bunsi = Microsoft.VisualBasic.Left(st, yy2)
                                    st = st.Remove(0, yy2 + 1) & "   　  "
                                    yy2 = st.IndexOf("#")
                                    Dim bunbo As String
                                    bunbo = Microsoft.VisualBasic.Left(st, yy2)
                                    st = st.Remove(0, yy2) & "    　 " & Space(bunsi.Length + bunbo.Length)

                                    ' A zero numerator is drawn inline as a plain 0, and a
                                    ' denominator of 1 inline as the numerator alone.
                                    If bunsi = "0" Then
                                        g.DrawString("0", fnt, Brushes.Black, xx + xx1, yy)
                                        xx1 = xx1 + 15
                                        retuint = retuint + 1

                                    Else
                                        If bunbo = "1" Then
                                            g.DrawString(bunsi, fnt, Brushes.Black, xx + xx1, yy)
                                            xx1 = xx1 + bunsi.Length * 15
                                            retuint = retuint + bunsi.ToString.Length
                                        Else


                                            ' Stacked form: the numerator is raised 12 pixels, the
                                            ' denominator lowered 11, and the bar drawn between
                                            ' them. The shorter part shifts right 7 pixels per
                                            ' missing character to centre it. For #1/12# the gap
                                            ' is 7, the numerator sits at +12 and the denominator
                                            ' at +5, the bar runs from +5 to +38, and the pen
                                            ' advances 43 with weight 3.
                                            If bunsi.ToString.Length < bunbo.ToString.Length Then
                                                Dim gap As Integer
                                                gap = (bunbo.ToString.Length - bunsi.ToString.Length) * 7
                                                g.DrawString(bunsi.ToString, fnt, Brushes.Black, xx + xx1 + 5 + gap, yy - 12)
                                                g.DrawString(bunbo.ToString, fnt, Brushes.Black, xx + xx1 + 5, 23 + yy - 12)

                                                Dim bunsen As Integer
                                                bunsen = bunbo.ToString.Length * 13 + 5
                                                g.DrawLine(pen1b, xx + xx1 + 5, 25 + yy - 12, xx + xx1 + bunsen + 7, 25 + yy - 12)

                                                xx1 = xx1 + bunsen + 7 + 5
                                                retuint = retuint + bunbo.ToString.Length + 1
                                            Else
                                                Dim gap As Integer
                                                gap = (bunsi.ToString.Length - bunbo.ToString.Length) * 7
                                                g.DrawString(bunsi.ToString, fnt, Brushes.Black, xx + xx1 + 5, yy - 12)
                                                g.DrawString(bunbo.ToString, fnt, Brushes.Black, xx + xx1 + 5 + gap, 23 + yy - 12)

                                                Dim bunsen As Integer
                                                bunsen = bunsi.ToString.Length * 13 + 5
                                                g.DrawLine(pen1b, xx + xx1 + 5, 25 + yy - 12, xx + xx1 + bunsen + 7, 25 + yy - 12)

                                                xx1 = xx1 + bunsen + 7 + 5
                                                retuint = retuint + bunsi.ToString.Length + 1
                                            End If
                                        End If
                                    End If
                                Else
                                    g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xx1, yy)
                                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                        xx1 = xx1 + 15
                                        retuint = retuint + 1
                                    Else
                                        xx1 = xx1 + 28
                                        retuint = retuint + 2
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Wraps on the weight count or, for wide escapes, on pixel width. With su = 15 that is
            ' after 30 units or beyond 405 pixels.
            If retuint >= su * 2 Or xx1 > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xx1, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                rlen = xx1
                retuint = 0
                yy = yy + mojisize
                xx1 = 0
            End If
            ' Drops the character just handled, or an escape's closing marker that was left at the
            ' head of st.
            st = st.Remove(0, 1)
        Next i
    End Sub

    ''' <summary>
    ''' Version of gyou2 that draws on img3 and is the one Form53_Load calls. Here &amp; marks a
    ''' square root, Æ gives ±, ¢text¢ puts an arc over text, and fractions handle x, 2x, 3x and
    ''' roots in the numerator.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim xx1, yy2, rlen, retuint As Integer
        Dim mojisize As Integer = 40

        yy = 12 + yy
        xx1 = 0
        retuint = 0
        For i As Integer = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xx1, yy - 6)
                ' m and w are wider in the italic face, so they advance 22 pixels instead of 15.
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    xx1 = xx1 + 22
                Else
                    xx1 = xx1 + 15
                End If
                retuint = retuint + 1
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + xx1 + 3, yy)
                    xx1 = xx1 + 12
                    retuint = retuint + 1
                Else
                    ' &radicand& draws √ and then the radicand, followed by a bar at yy + 1 over
                    ' the radicand's moji.Length × 16 pixels, measured back from the new pen
                    ' position. For &3& the pen moves 40 pixels and the bar spans the last 16 of
                    ' them.
                    If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                        st = st.Remove(0, 1) & "   "
                        yy2 = st.IndexOf("&")
                        Dim moji As String = Microsoft.VisualBasic.Left(st, yy2)
                        Dim aki As String = ""
                        For k As Integer = 1 To moji.Length + 2
                            aki = aki & " "
                        Next k

                        st = st.Remove(0, yy2) & aki
                        g3.DrawString("√", fnt, Brushes.Black, xx + xx1 + 3, yy)
                        g3.DrawString(moji, fnt, Brushes.Black, xx + xx1 + 3 + 19, yy)
                        xx1 = xx1 + moji.Length * 16 + 24
                        retuint = retuint + moji.Length + 1

                        g3.DrawLine(pen1b, xx + xx1 - moji.Length * 16, yy + 1, xx + xx1, yy + 1)
                    Else
                        If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) & "   "
                            yy2 = st.IndexOf("@")
                            Dim moji As String = Microsoft.VisualBasic.Left(st, yy2)
                            Dim aki As String = ""
                            For k As Integer = 1 To moji.Length + 2
                                aki = aki & " "
                            Next k
                            st = st.Remove(0, yy2) & aki
                            g3.DrawString(moji, fnt, Brushes.Black, xx + xx1 + 3, yy)
                            xx1 = xx1 + moji.Length * 16
                            retuint = retuint + moji.Length
                        Else
                            ' ¢text¢ draws the text, then a 24 × 10 arc that starts at 185° and
                            ' sweeps 170°, which is its upper part. The arc is placed relative to
                            ' the text's midpoint, that is, its end minus moji.Length × 8.
                            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) & "   "
                                yy2 = st.IndexOf("¢")
                                Dim moji As String = Microsoft.VisualBasic.Left(st, yy2)
                                Dim aki As String = ""
                                For k As Integer = 1 To moji.Length + 2
                                    aki = aki & " "
                                Next k
                                st = st.Remove(0, yy2) & aki
                                g3.DrawString(moji, fnt, Brushes.Black, xx + xx1 + 3, yy)
                                xx1 = xx1 + moji.Length * 16
                                retuint = retuint + moji.Length
                                g3.DrawArc(pen1b, xx + xx1 - moji.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                            Else
                                ' Æ takes over the ± escape here because & is used for the square
                                ' root.
                                If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                    g3.DrawString("+", fnt, Brushes.Black, xx + xx1 + 3, yy - 2)
                                    g3.DrawString("-", fnt, Brushes.Black, xx + xx1 + 3, yy + 8)
                                    xx1 = xx1 + 17
                                    retuint = retuint + 1
                                Else
                                    If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                        g3.DrawString("2", fntt, Brushes.Black, xx + xx1 + 3, yy)
                                        xx1 = xx1 + 12
                                        retuint = retuint + 1
                                    Else
                                        If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                            st = st.Remove(0, 1) & " "
                                            yy2 = st.IndexOf("/")
                                            Dim bunsi As String
                                            bunsi = Microsoft.VisualBasic.Left(st, yy2)
                                            st = st.Remove(0, yy2 + 1) & "   　  "
                                            yy2 = st.IndexOf("#")
                                            Dim bunbo As String
                                            bunbo = Microsoft.VisualBasic.Left(st, yy2)
                                            st = st.Remove(0, yy2) & "    　 " & Space(bunsi.Length + bunbo.Length)


                                            If bunsi = "0" Then
                                                g3.DrawString("0", fnt, Brushes.Black, xx + xx1, yy)
                                                xx1 = xx1 + 15
                                                retuint = retuint + 1

                                            Else
                                                If bunbo = "1" Then
                                                    g3.DrawString(bunsi, fnt, Brushes.Black, xx + xx1, yy)
                                                    xx1 = xx1 + bunsi.Length * 15
                                                    retuint = retuint + bunsi.ToString.Length
                                                Else

                                                    If bunsi.ToString.Length < bunbo.ToString.Length Then
                                                        Dim gap As Integer
                                                        gap = (bunbo.ToString.Length - bunsi.ToString.Length) * 7
                                                        ' An x numerator, or an x, 2x or 3x denominator,
                                                        ' puts the letter in the italic face raised 5
                                                        ' pixels. The 2 or 3 stays upright, with the x 15
                                                        ' pixels to its right.
                                                        If bunsi = "x" Then
                                                            g3.DrawString(bunsi.ToString, fntcc, Brushes.Black, xx + xx1 + 5 + gap, yy - 12 - 5)
                                                        Else
                                                            g3.DrawString(bunsi.ToString, fnt, Brushes.Black, xx + xx1 + 5 + gap, yy - 12)

                                                        End If
                                                        If bunbo = "x" Then
                                                            g3.DrawString(bunbo.ToString, fntcc, Brushes.Black, xx + xx1 + 5, 23 + yy - 12 - 5)
                                                        Else
                                                            If bunbo = "2x" Then
                                                                g3.DrawString("2", fnt, Brushes.Black, xx + xx1 + 5, 23 + yy - 12)
                                                                g3.DrawString("x", fntcc, Brushes.Black, xx + xx1 + 5 + 15, 23 + yy - 12 - 5)
                                                            Else
                                                                If bunbo = "3x" Then
                                                                    g3.DrawString("3", fnt, Brushes.Black, xx + xx1 + 5, 23 + yy - 12)
                                                                    g3.DrawString("x", fntcc, Brushes.Black, xx + xx1 + 5 + 15, 23 + yy - 12 - 5)
                                                                Else
                                                                    g3.DrawString(bunbo.ToString, fnt, Brushes.Black, xx + xx1 + 5, 23 + yy - 12)
                                                                End If
                                                            End If
                                                        End If
                                                        Dim bunsen As Integer
                                                        bunsen = bunbo.ToString.Length * 13 + 5
                                                        g3.DrawLine(pen1b, xx + xx1 + 5, 25 + yy - 12, xx + xx1 + bunsen + 7, 25 + yy - 12)

                                                        xx1 = xx1 + bunsen + 7 + 5
                                                        retuint = retuint + bunbo.ToString.Length + 1
                                                    Else
                                                        ' The numerator is at least as long as the
                                                        ' denominator. It is drawn one character at a time,
                                                        ' 14 pixels each, so that a √ inside it can get its
                                                        ' own bar.
                                                        Dim gap As Integer
                                                        gap = (bunsi.ToString.Length - bunbo.ToString.Length) * 7
                                                        Dim xx2 As Integer
                                                        Dim xx3_gap As Integer
                                                        xx2 = xx + xx1 + 5
                                                        xx3_gap = 0
                                                        Dim gap_kei As Integer
                                                        gap_kei = 0
                                                        Dim gap_soe As Integer
                                                        gap_soe = 0
                                                        Dim gap_end As Integer
                                                        gap_end = 0
                                                        Dim gap_pm As Integer
                                                        gap_pm = 0
                                                        For p As Integer = 0 To bunsi.Length - 1
                                                            ' After a √, gap_soe marks where the root's bar
                                                            ' starts, and gap_kei widens the fraction bar and
                                                            ' the advance by 6. gap_pm shifts the denominator 2
                                                            ' pixels right.
                                                            If bunsi.Substring(p, 1) = "√" Then
                                                                g3.DrawString("√", fnt, Brushes.Black, xx2, yy - 12)
                                                                gap_soe = xx2 + 15 + 5
                                                                xx2 = xx2 + 15 + 2
                                                                gap_kei = 6 'gap_soeに対する
                                                                gap_pm = 2
                                                                xx3_gap = 0
                                                            Else
                                                                If bunsi.Substring(p, 1) = "Æ" Then
                                                                    g3.DrawString("+", fnt, Brushes.Black, xx2, yy - 14)
                                                                    g3.DrawString("-", fnt, Brushes.Black, xx2, yy - 4)
                                                                    xx2 = xx2 + 14
                                                                Else
                                                                    g3.DrawString(bunsi.Substring(p, 1), fnt, Brushes.Black, xx2, yy - 12)
                                                                    xx2 = xx2 + 14
                                                                End If
                                                            End If
                                                            ' Inside a root, the last + or - sets where the
                                                            ' root's bar stops, 5 pixels past that sign's left
                                                            ' edge.
                                                            If gap_kei = 6 Then
                                                                If bunsi.Substring(p, 1) = "+" Or bunsi.Substring(p, 1) = "-" Then
                                                                    xx3_gap = xx2 + 5 - 14
                                                                End If
                                                            End If
                                                        Next p
                                                        ' The bar over the radicand runs to that sign if one
                                                        ' followed the √, and otherwise to the end of the
                                                        ' numerator. For √3+1 starting at x0, the bar starts
                                                        ' at x0 + 20 and the + is drawn at x0 + 31, so the
                                                        ' bar ends at x0 + 36 and covers only the 3.
                                                        If gap_kei = 6 Then
                                                            gap_end = xx2 + 5
                                                            If gap_end > xx3_gap And xx3_gap > 0 Then
                                                                g3.DrawLine(pen1b, gap_soe, yy - 11, xx3_gap, yy - 11)
                                                            Else
                                                                g3.DrawLine(pen1b, gap_soe, yy - 11, gap_end, yy - 11)
                                                            End If
                                                        End If

                                                        If bunbo = "x" Then
                                                            g3.DrawString(bunbo.ToString, fntcc, Brushes.Black, xx + xx1 + 5 + gap + gap_pm, 23 + yy - 12 - 5)
                                                        Else
                                                            If bunbo = "2x" Then
                                                                g3.DrawString("2", fnt, Brushes.Black, xx + xx1 + 5 + gap + gap_pm, 23 + yy - 12)
                                                                g3.DrawString("x", fntcc, Brushes.Black, xx + xx1 + 5 + gap + gap_pm + 15, 23 + yy - 12 - 5)
                                                            Else
                                                                If bunbo = "3x" Then
                                                                    g3.DrawString("3", fnt, Brushes.Black, xx + xx1 + 5 + gap + gap_pm, 23 + yy - 12)
                                                                    g3.DrawString("x", fntcc, Brushes.Black, xx + xx1 + 5 + gap + gap_pm + 15, 23 + yy - 12 - 5)
                                                                Else
                                                                    g3.DrawString(bunbo.ToString, fnt, Brushes.Black, xx + xx1 + 5 + gap + gap_pm, 23 + yy - 12)
                                                                End If
                                                            End If
                                                        End If
                                                        Dim bunsen As Integer
                                                        ' The fraction bar and the advance use the
                                                        ' numerator's length plus the root's extra 6 pixels.
                                                        bunsen = bunsi.ToString.Length * 13 + 5

                                                        g3.DrawLine(pen1b, xx + xx1 + 5, 25 + yy - 12, xx + xx1 + bunsen + 7 + gap_kei, 25 + yy - 12)

                                                        xx1 = xx1 + bunsen + 7 + 5 + gap_kei
                                                        retuint = retuint + bunsi.ToString.Length + 1
                                                    End If
                                                End If
                                            End If
                                        Else

                                            g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xx1, yy)
                                            If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                ' Half-width characters advance 14 here, not 15. °
                                                ' lands in the multi-byte branch, but it gets a
                                                ' narrow 12-pixel advance and keeps weight 2.
                                                xx1 = xx1 + 14
                                                retuint = retuint + 1
                                            Else
                                                If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                    xx1 = xx1 + 12
                                                Else
                                                    xx1 = xx1 + 28
                                                End If
                                                retuint = retuint + 2
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Same wrap rule and hanging punctuation as in gyou2.
            If retuint >= su * 2 Or xx1 > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xx1, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If


                rlen = xx1
                retuint = 0
                yy = yy + mojisize
                xx1 = 0
            End If
            st = st.Remove(0, 1)
        Next i
    End Sub
    ''' <summary>
    ''' Copies the item data from Form51, draws sections １ to ７ onto img3 and shows the scaled
    ''' result.
    ''' </summary>
    Private Sub Form53_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Indices 1 to 25 are copied, while the layout below reads 1 to 24 and index 0 is never
        ' touched.
        For i As Integer = 1 To 25

            monkota(i) = Form51.monkota(i)
            monkotas(i) = Form51.monkotas(i)
        Next i


        ' A new Bitmap starts transparent, so the sheet is painted white before any text is drawn.
        g3.FillRectangle(Brushes.White, 0, 0, img3.Width, img3.Height)

        ' Sections are 110 pixels apart, items sit in columns 300 pixels apart, and a second row
        ' lies 50 pixels lower. Items start at zz - 13, so after gyou23 adds 12 they sit 1 pixel
        ' above the label's line.
        Dim tategap As Integer = 110
        Dim zz As Integer = 20

        g3.DrawString("１．", fnt, Brushes.Black, 0, zz)
        ' Item numbers and labels are joined onto the strings, so they count toward the wrap width
        ' of 15 full-width characters.
        gyou23(50, zz - 13, "(1) ア) " & monkotas(1).ToString, 15)
        gyou23(50 + 300, zz - 13, "    イ) " & monkotas(2).ToString, 15)
        gyou23(50 + 600, zz - 13, "    ウ) " & monkotas(3).ToString, 15)

        gyou23(50, zz - 13 + 50, "(2) " & monkotas(4), 15)
        gyou23(50 + 300, zz - 13 + 50, "(3) " & monkotas(5), 15)
        gyou23(50 + 600, zz - 13 + 50, "(4) " & monkotas(6), 15)

        zz = zz + tategap
        g3.DrawString("２．", fnt, Brushes.Black, 0, zz)
        gyou23(50, zz - 13, "(1) " & monkotas(7), 15)
        gyou23(50 + 300, zz - 13, "(2) " & monkotas(8), 15)
        gyou23(50 + 600, zz - 13, "(3) " & monkotas(9), 15)
        gyou23(50, zz - 13 + 50, "(4) " & monkotas(10), 15)


        zz = zz + tategap
        g3.DrawString("３．", fnt, Brushes.Black, 0, zz)
        gyou23(50, zz - 13, "(1) " & monkotas(11), 15)
        gyou23(50 + 300, zz - 13, "(2) " & monkotas(12), 15)
        gyou23(50 + 600, zz - 13, "(3) " & monkotas(13), 15)
        gyou23(50, zz - 13 + 50, "(4) " & monkotas(14), 15)

        zz = zz + tategap
        g3.DrawString("４．", fnt, Brushes.Black, 0, zz)
        gyou23(50, zz - 13, "(1) " & monkotas(15), 15)
        gyou23(50 + 300, zz - 13, "(2) " & monkotas(16), 15)
        gyou23(50 + 600, zz - 13, "(3) " & monkotas(17), 15)
        gyou23(50, zz - 13 + 50, "(4) " & monkotas(18), 15)

        zz = zz + tategap
        g3.DrawString("５．", fnt, Brushes.Black, 0, zz)
        gyou23(50, zz - 13, "(1) " & monkotas(19), 15)
        ' Section ５ puts four items on one row, 200 pixels apart.
        gyou23(50 + 200, zz - 13, "(2) " & monkotas(20), 15)
        gyou23(50 + 400, zz - 13, "(3) " & monkotas(21), 15)
        gyou23(50 + 600, zz - 13, "(4) " & monkotas(22), 15)

        ' Sections ６ and ７ share one row 60 pixels below section ５, with ７ starting at x = 400.
        zz = zz + tategap - 50
        g3.DrawString("６．", fnt, Brushes.Black, 0, zz)
        gyou23(50, zz - 13, monkotas(23), 15)

        g3.DrawString("７．", fnt, Brushes.Black, 400, zz)
        gyou23(50 + 400, zz - 13, monkotas(24), 15)


        ' Scales the 1000 × 1600 sheet into 600 × 1200 on img, a factor of 0.6 across and 0.75
        ' down, so text is narrowed more than it is shortened.
        g.DrawImage(img3, 0, 0, 600, 1200)
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Each Graphics object is disposed before the bitmap it draws on.
    ''' </summary>
    Private Sub Form53_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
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
        '共有メモリにコピーするかどうか確認する
        Dim result As DialogResult = MessageBox.Show( _
            "クリックボードにコピーしますか？", _
            "", _
            MessageBoxButtons.YesNo, _
            MessageBoxIcon.Information _
        )
        '何が選択されたか調べる
        If result = DialogResult.Yes Then
            'Yesが選択された時
            'クリップボードにコピーする
            With Me.PictureBox1
                If Not (.Image Is Nothing) Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
