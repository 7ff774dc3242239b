' Builds a printable sheet of six numbered panels and lets the user print the form or copy the
' sheet to the clipboard. On Load the form takes six bitmaps and a string array from Form86, draws
' each bitmap scaled onto an 800 × 1600 canvas, and renders caption strings through gyou22, a
' markup interpreter that draws fractions, roots, superscripts and italic letters into a reused
' strip that is then scaled onto the canvas. All gyou routines share the class-level Graphics,
' fonts and pens, so they can run only between field initialisation and Form88_Disposed. Printing
' copies the form's on-screen pixels into memoryImage with BitBlt, and the PrintPage handler reads
' that snapshot, so the capture has to come before doc.Print.
Imports System.Runtime.InteropServices

Public Class Form88
#Region "印刷用"
    ''' <summary>
    ''' Copies a rectangle of pixels between two GDI device contexts; CaptureControl uses it to pull
    ''' the control's screen pixels into a memory bitmap.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, _
        ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean

    ''' <summary>
    ''' Raster operation that copies source pixels to the destination unchanged.
    ''' </summary>
    Const SRCCOPY As Integer = &HCC0020
    ''' <summary>
    ''' Snapshot written by PrintForm and read by PrintDocument1_PrintPage; PrintForm disposes it
    ''' afterwards, so it is valid only while PrintForm runs.
    ''' </summary>
    Dim memoryImage As Bitmap

    ''' <summary>
    ''' Shift_JIS byte count; the gyou routines compare it with the character count to tell one-byte
    ''' (half-width) characters from two-byte (full-width) ones, e.g. "a" gives 1 and "あ" gives 2.
    ''' </summary>
    Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". iLength must not be negative,
    ''' because a negative value passes the check and Substring then throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        If (iLength <= stTarget.Length) Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function

    ''' <summary>
    ''' sLeft("abcde", 2) gives "ab"; a shorter string comes back whole, and a negative iLength
    ''' makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If (iLength <= stTarget.Length) Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If

    End Function

    ''' <summary>
    ''' The form is captured before the dialog opens, so the dialog never appears in the printout.
    ''' The Finally block disposes the dialog, document and snapshot whether the user cancels,
    ''' prints, or printing throws.
    ''' </summary>
    Public Sub PrintForm(ByVal frm As Form)
        ' 印刷
        memoryImage = CaptureControl(frm)
        Dim doc As New Drawing.Printing.PrintDocument()
        ' A fresh document gets the handler on each call, so repeated prints do not accumulate
        ' handlers.
        AddHandler doc.PrintPage, AddressOf PrintDocument1_PrintPage

        Dim dlg As New PrintDialog
        dlg.Document = doc

        Try
            ' [OK] ボタンが選択された時の処理
            If dlg.ShowDialog() = DialogResult.OK Then
                doc.Print()
            End If
        Finally
            dlg.Dispose()
            doc.Dispose()
            ' The snapshot is gone after this, so every print takes a new capture.
            memoryImage.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' コントロールの画像を返す
    ''' </summary>
    ''' <param name="ctrl">Bitmapとして返すコントロール</param>
    ''' <returns>コントロールの画像</returns>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        ' Reads from the control's screen device context, so the result is whatever its client
        ' area currently shows on screen; the window has to be visible and painted first.
        Dim con As Graphics = ctrl.CreateGraphics()
        ' Sized to the client area and matched to the screen Graphics' resolution; a zero width or
        ' height, as with a minimised form, makes this constructor throw.
        Dim bmp As New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, con)
        Dim memg As Graphics = Graphics.FromImage(bmp)

        ' Both handles stay locked until ReleaseHdc, so no Graphics drawing on con or memg may
        ' happen in between.
        Dim dc1 As IntPtr = con.GetHdc()
        Dim dc2 As IntPtr = memg.GetHdc()

        BitBlt(dc2, 0, 0, bmp.Width, bmp.Height, dc1, 0, 0, SRCCOPY)

        ' Handles are released before their Graphics objects are disposed. The caller owns the
        ' returned bitmap and must dispose it, as PrintForm does.
        con.ReleaseHdc(dc1)
        memg.ReleaseHdc(dc2)
        memg.Dispose()
        con.Dispose()

        Return bmp
    End Function

    ''' <summary>
    ''' Draws the snapshot at its own size, offset 75 page units from the page's top-left corner.
    ''' HasMorePages is left unset, so one page is printed per job.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'Graphics オブジェクトを取得
        Dim g As Graphics = e.Graphics
        'ImageオブジェクトをPrintPageイベントハンドラのGraphicsオブジェクトに描画する
        g.DrawImage(memoryImage, 75, 75)
    End Sub

    ''' <summary>
    ''' Hides the button and whitens the background so neither appears in the capture. Refresh
    ''' forces a synchronous repaint, so the screen already shows that state when CaptureControl
    ''' copies it; without it the old appearance could be captured. The Finally block restores both
    ''' even if printing throws.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim prevBackColor As Color = Me.BackColor
        Button1.Hide()
        Me.BackColor = Color.White
        Me.Refresh()
        Try
            PrintForm(Me)
        Finally
            Me.BackColor = prevBackColor
            Button1.Show()
        End Try
    End Sub
#End Region

#Region "新..."
    Dim kotacan1 As Bitmap = New Bitmap(600, 600)
    Dim kotacan2 As Bitmap = New Bitmap(600, 600)
    Dim kotacan3 As Bitmap = New Bitmap(600, 600)
    Dim kotacan4 As Bitmap = New Bitmap(600, 600)
    Dim kotacan5 As Bitmap = New Bitmap(600, 600)
    Dim kotacan6 As Bitmap = New Bitmap(600, 600)
    Dim g4can1 As Bitmap = New Bitmap(600, 50)
    Dim g4can2 As Bitmap = New Bitmap(600, 50)
    Dim g4can3 As Bitmap = New Bitmap(600, 50)
    Dim g4can4 As Bitmap = New Bitmap(600, 50)
    Dim g4can5 As Bitmap = New Bitmap(600, 50)
    Dim g4can6 As Bitmap = New Bitmap(600, 50)
    ''' <summary>
    ''' Sheet canvas shown in PictureBox1; Form86_Load paints its panels into the top-left 620 × 925
    ''' area.
    ''' </summary>
    Dim img As New Bitmap(800, 1600)
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' Scratch strip for gyou22. It is cleared and copied onto img for each caption, so its
    ''' contents last only until the next caption.
    ''' </summary>
    Dim img2 As New Bitmap(170, 50)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Target canvas of gyou23.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 1600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' Shared fonts: fntcc draws lowercase Latin letters, fnt ordinary text, fntt superscripts and
    ''' panel labels, and fnti £-delimited text.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim pen1b As New System.Drawing.Pen(Color.Black, 1)
    Dim pen2b As New System.Drawing.Pen(Color.Black, 2)
    Dim monkota(27) As Integer
    Dim monkotas(27) As String

    ''' <summary>
    ''' Wraps st onto g from (0, 0). x advances 15 px per half-width character and 28 per full-width
    ''' one, and moji counts half-width units, so su is the line width in full-width characters:
    ''' with su = 5, ten half-width or five full-width characters fill a line, and the next line
    ''' starts 40 px lower. Lowercase letters are drawn italic and raised 6 px, and "^" is drawn as
    ''' a small 2.
    ''' </summary>
    Sub gyou(ByVal st As String, ByVal su As Integer)
        Dim x, y, number, moji, z As Integer
        y = 40
        number = 0
        x = 0
        moji = 0

        ' The pass count is fixed from the starting length, and each pass drops the first
        ' character at the bottom of the loop, so at the top of a pass st's first character is the
        ' current one.
        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, x, number - 6)
                x = x + 15
                moji = moji + 1
            Else
                If Strings.Left(st, 1) = "^" Then
                    g.DrawString("2", fntt, Brushes.Black, x + 3, number)
                    x = x + 12
                    moji = moji + 1
                Else
                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, x, number)
                    ' Equal character and Shift_JIS byte counts mean a one-byte (half-width)
                    ' character.
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        x = x + 15
                        moji = moji + 1
                    Else
                        x = x + 28
                        moji = moji + 2
                    End If
                End If
            End If

            ' Breaks once moji reaches su * 2, as in the other routines, but with no pixel limit.
            If moji >= su * 2 Then
                ' Hanging punctuation: a full-width or half-width comma or full stop that comes
                ' next is drawn at the end of this line instead of starting the next one. Dropping
                ' the current character and appending a space moves the punctuation to the front,
                ' so the removal at the bottom of the loop skips it while st keeps enough
                ' characters for the remaining passes.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, x, number)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                z = x
                moji = 0
                ' Here number is the vertical offset, and each line is 40 px tall.
                number = number + y
                x = 0
            End If

            st = st.Remove(0, 1)
        Next
    End Sub

    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim y, number, moji, z, hon, shite, cn As Integer
        Dim syo, bu, jou, shita As String
        y = 40
        ' The 12 px shift makes a fraction's numerator, which is drawn at yy - 12, start at the
        ' caller's yy.
        yy = 12 + yy
        number = 0
        moji = 0

        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + number, yy - 6)
                number = number + 15
                moji = moji + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g.DrawString("3", fntt, Brushes.Black, xx + number + 3, yy)
                    number = number + 12
                    moji = moji + 1
                Else
                    If Strings.Left(st, 1) = "@" Then
                        ' @text@ markup: hon is the index of the closing @, so jou is the enclosed
                        ' text. Removing hon characters leaves that @ at the front for the
                        ' bottom-of-loop removal, and the appended spaces keep st from running out
                        ' during the fixed pass count. Each character advances 16 px, so "@AB@"
                        ' moves the pen 32 px. Without a closing @, hon is -1 and Strings.Left
                        ' throws.
                        st = st.Remove(0, 1) + "   "
                        hon = st.IndexOf("@")
                        jou = Strings.Left(st, hon)
                        shita = ""
                        For j = 1 To jou.Length + 2
                            shita += " "
                        Next
                        st = st.Remove(0, hon) + shita
                        g.DrawString(jou, fnt, Brushes.Black, xx + number + 3, yy)
                        number = number + jou.Length * 16
                        moji = moji + jou.Length
                    Else
                        If Strings.Left(st, 1) = "&" Then
                            g.DrawString("+", fnt, Brushes.Black, xx + number + 3, yy - 2)
                            g.DrawString("-", fnt, Brushes.Black, xx + number + 3, yy + 8)
                            number = number + 17
                            moji = moji + 1
                        Else
                            If Strings.Left(st, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + number + 3, yy)
                                number = number + 12
                                moji = moji + 1
                            Else
                                If Strings.Left(st, 1) = "#" Then
                                    ' #a/b# markup: syo is the text before /, and bu is the text
                                    ' up to the closing #, which is left at the front. "#1/3#"
                                    ' draws 1 at yy - 12 and 3 at yy + 11, with a bar at yy + 13
                                    ' from number + 5 to number + 25 (cn = 1 * 13 + 5 = 18), then
                                    ' advances 30 px and 2 units. A numerator of 0 draws only 0,
                                    ' and a denominator of 1 draws only the numerator.
                                    st = st.Remove(0, 1) + " "
                                    hon = st.IndexOf("/")
                                    syo = Strings.Left(st, hon)
                                    st = st.Remove(0, hon + 1) + "   　  "
                                    hon = st.IndexOf("#")
                                    bu = Strings.Left(st, hon)
                                    st = st.Remove(0, hon) + "    　 " + Space(syo.Length + bu.Length)
                                    If syo = "0" Then
                                        g.DrawString("0", fnt, Brushes.Black, xx + number, yy)
                                        number = number + 15
                                        moji = moji + 1
                                    Else
                                        If bu = "1" Then
                                            g.DrawString(syo, fnt, Brushes.Black, xx + number, yy)
                                            number = number + syo.Length * 15
                                            moji = moji + syo.ToString.Length
                                        Else
                                            ' The longer part sets cn = length * 13 + 5, and the
                                            ' shorter part is shifted 7 px per missing character
                                            ' to centre it; "#1/12#" shifts the 1 by 7 px and
                                            ' gives cn = 31.
                                            If syo.ToString.Length < bu.ToString.Length Then
                                                shite = (bu.ToString.Length - syo.ToString.Length) * 7
                                                g.DrawString(syo.ToString, fnt, Brushes.Black, xx + number + 5 + shite, yy - 12)
                                                g.DrawString(bu.ToString, fnt, Brushes.Black, xx + number + 5, 23 + yy - 12)
                                                cn = bu.ToString.Length * 13 + 5
                                                g.DrawLine(pen1b, xx + number + 5, 25 + yy - 12, xx + number + cn + 7, 25 + yy - 12)
                                                number = number + cn + 7 + 5
                                                moji = moji + bu.ToString.Length + 1
                                            Else
                                                shite = (syo.ToString.Length - bu.ToString.Length) * 7
                                                g.DrawString(syo.ToString, fnt, Brushes.Black, xx + number + 5, yy - 12)
                                                g.DrawString(bu.ToString, fnt, Brushes.Black, xx + number + 5 + shite, 23 + yy - 12)
                                                cn = syo.ToString.Length * 13 + 5
                                                g.DrawLine(pen1b, xx + number + 5, 25 + yy - 12, xx + number + cn + 7, 25 + yy - 12)
                                                number = number + cn + 7 + 5
                                                moji = moji + syo.ToString.Length + 1
                                            End If
                                        End If
                                    End If
                                Else
                                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + number, yy)
                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                        number = number + 15
                                        moji = moji + 1
                                    Else
                                        number = number + 28
                                        moji = moji + 2
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Tested only after a whole character or markup unit is drawn, so a wide unit can pass
            ' 27 * su before the break; with su = 10 a line ends at 20 units or beyond 270 px.
            If moji >= su * 2 Or number > 27 * su Then
                ' Same hanging punctuation as in gyou, drawn at the current horizontal position.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + number, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                z = number
                moji = 0
                yy = yy + y
                number = 0
            End If

            st = st.Remove(0, 1)
        Next
    End Sub

    ''' <summary>
    ''' Same layout and markup as gyou2, but it draws onto img3 through g3; a change to the markup
    ''' rules of one routine does not carry over to the other.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim y, number, moji, z, hon, shite, cn As Integer
        Dim syo, bu, jou, shita As String
        y = 40
        yy = 12 + yy
        number = 0
        moji = 0

        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + number, yy - 6)
                number = number + 15
                moji = moji + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + number + 3, yy)
                    number = number + 12
                    moji = moji + 1
                Else
                    If Strings.Left(st, 1) = "@" Then
                        st = st.Remove(0, 1) + "   "
                        hon = st.IndexOf("@")
                        jou = Strings.Left(st, hon)
                        shita = ""
                        For j = 1 To jou.Length + 2
                            shita += " "
                        Next
                        st = st.Remove(0, hon) + shita
                        g3.DrawString(jou, fnt, Brushes.Black, xx + number + 3, yy)
                        number = number + jou.Length * 16
                        moji = moji + jou.Length
                    Else
                        If Strings.Left(st, 1) = "&" Then
                            g3.DrawString("+", fnt, Brushes.Black, xx + number + 3, yy - 2)
                            g3.DrawString("-", fnt, Brushes.Black, xx + number + 3, yy + 8)
                            number = number + 17
                            moji = moji + 1
                        Else
                            If Strings.Left(st, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, xx + number + 3, yy)
                                number = number + 12
                                moji = moji + 1
                            Else
                                If Strings.Left(st, 1) = "#" Then
                                    st = st.Remove(0, 1) + " "
                                    hon = st.IndexOf("/")
                                    syo = Strings.Left(st, hon)
                                    st = st.Remove(0, hon + 1) + "   　  "
                                    hon = st.IndexOf("#")
                                    bu = Strings.Left(st, hon)
                                    st = st.Remove(0, hon) + "    　 " + Space(syo.Length + bu.Length)
                                    If syo = "0" Then
                                        g3.DrawString("0", fnt, Brushes.Black, xx + number, yy)
                                        number = number + 15
                                        moji = moji + 1
                                    Else
                                        If bu = "1" Then
                                            g3.DrawString(syo, fnt, Brushes.Black, xx + number, yy)
                                            number = number + syo.Length * 15
                                            moji = moji + syo.ToString.Length
                                        Else
                                            If syo.ToString.Length < bu.ToString.Length Then
                                                shite = (bu.ToString.Length - syo.ToString.Length) * 7
                                                g3.DrawString(syo.ToString, fnt, Brushes.Black, xx + number + 5 + shite, yy - 12)
                                                g3.DrawString(bu.ToString, fnt, Brushes.Black, xx + number + 5, 23 + yy - 12)
                                                cn = bu.ToString.Length * 13 + 5
                                                g3.DrawLine(pen1b, xx + number + 5, 25 + yy - 12, xx + number + cn + 7, 25 + yy - 12)
                                                number = number + cn + 7 + 5
                                                moji = moji + bu.ToString.Length + 1
                                            Else
                                                shite = (syo.ToString.Length - bu.ToString.Length) * 7
                                                g3.DrawString(syo.ToString, fnt, Brushes.Black, xx + number + 5, yy - 12)
                                                g3.DrawString(bu.ToString, fnt, Brushes.Black, xx + number + 5 + shite, 23 + yy - 12)
                                                cn = syo.ToString.Length * 13 + 5
                                                g3.DrawLine(pen1b, xx + number + 5, 25 + yy - 12, xx + number + cn + 7, 25 + yy - 12)
                                                number = number + cn + 7 + 5
                                                moji = moji + syo.ToString.Length + 1
                                            End If
                                        End If
                                    End If
                                Else
                                    g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + number, yy)
                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                        number = number + 15
                                        moji = moji + 1
                                    Else
                                        number = number + 28
                                        moji = moji + 2
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Same break rule as gyou2; the next line starts 40 px lower at the same xx.
            If moji >= su * 2 Or number > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + number, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                z = number
                moji = 0
                yy = yy + y
                number = 0
            End If

            st = st.Remove(0, 1)
        Next
    End Sub

    Sub gyou22(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim y, number, moji, z, hon, shite, cn As Integer
        Dim syo, bu, jou, shita As String
        y = 40
        yy = 12 + yy
        number = 0
        moji = 0
        ' Root geometry while a numerator is walked: ben is the extra fraction width a root adds,
        ' ben2 the overline start, ben3 the numerator end, ben4 the position of an operator after
        ' the root, and ben5 the denominator shift.
        Dim ben, ben2, ben3, ben4, ben5 As Integer

        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g2.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + number, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    number = number + 22
                Else
                    number = number + 15
                End If
                moji = moji + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g2.DrawString("3", fntt, Brushes.Black, xx + number + 3, yy)
                    number = number + 12
                    moji = moji + 1
                Else
                    If Strings.Left(st, 1) = "&" Then
                        ' Unlike gyou2, & opens a root here, and ± is written Æ. For "&ab&" at
                        ' number 0, √ is drawn at 3 and ab at 22; the pen then advances 2 * 16 +
                        ' 24 = 56 px and 3 units, and the overline at yy + 1 runs from 24 to 56.
                        st = st.Remove(0, 1) + "   "
                        hon = st.IndexOf("&")
                        jou = Strings.Left(st, hon)
                        shita = ""
                        For j = 1 To jou.Length + 2
                            shita += " "
                        Next
                        st = st.Remove(0, hon) + shita
                        g2.DrawString("√", fnt, Brushes.Black, xx + number + 3, yy)
                        g2.DrawString(jou, fnt, Brushes.Black, xx + number + 3 + 19, yy)
                        number = number + jou.Length * 16 + 24
                        moji = moji + jou.Length + 1
                        g2.DrawLine(pen1b, xx + number - jou.Length * 16, yy + 1, xx + number, yy + 1)
                    Else
                        If Strings.Left(st, 1) = "@" Then
                            st = st.Remove(0, 1) + "   "
                            hon = st.IndexOf("@")
                            jou = Strings.Left(st, hon)
                            shita = ""
                            For j = 1 To jou.Length + 2
                                shita += " "
                            Next
                            st = st.Remove(0, hon) + shita
                            g2.DrawString(jou, fnt, Brushes.Black, xx + number + 3, yy)
                            number = number + jou.Length * 16
                            moji = moji + jou.Length
                        Else
                            ' Draws the text, then the upper part of a 10 px tall ellipse over it
                            ' (185° sweeping 170°). Two-character text gets a 24 px arc ending at
                            ' the text's right edge; any other length gets a 40 px arc starting
                            ' jou.Length * 8 + 17 px left of that edge.
                            If Strings.Left(st, 1) = "¢" Then
                                st = st.Remove(0, 1) + "   "
                                hon = st.IndexOf("¢")
                                jou = Strings.Left(st, hon)
                                shita = ""
                                For j = 1 To jou.Length + 2
                                    shita += " "
                                Next
                                st = st.Remove(0, hon) + shita
                                g2.DrawString(jou, fnt, Brushes.Black, xx + number + 3, yy)
                                number = number + jou.Length * 16
                                moji = moji + jou.Length
                                If jou.Length = 2 Then
                                    g2.DrawArc(pen1b, xx + number - jou.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
                                Else
                                    g2.DrawArc(pen1b, xx + number - jou.Length * 8 - 17, yy - 2, 40, 10, 185, 170)
                                End If
                            Else
                                ' If every character is one byte, the text advances 32 px per
                                ' character. Otherwise LenB - Len counts the two-byte characters,
                                ' at 32 px and 1 unit each, and the rest take 14 px and half a
                                ' unit each. "aあ" (Len 2, LenB 3) moves the pen 32 + 14 = 46 px
                                ' and adds 1.5 units, which is rounded when stored back in the
                                ' Integer moji.
                                If Strings.Left(st, 1) = "£" Then
                                    st = st.Remove(0, 1) + "   "
                                    hon = st.IndexOf("£")
                                    jou = Strings.Left(st, hon)
                                    shita = ""
                                    For j = 1 To jou.Length + 2
                                        shita += " "
                                    Next
                                    st = st.Remove(0, hon) + shita
                                    g2.DrawString(jou, fnti, Brushes.Black, xx + number + 3, yy)
                                    If jou.Length = LenB(jou) Then
                                        number = number + jou.Length * 32
                                        moji = moji + jou.Length
                                    Else
                                        number = number + (LenB(jou) - jou.Length) * 32 + (jou.Length - (LenB(jou) - jou.Length)) * 14
                                        moji = moji + (LenB(jou) - jou.Length) + (jou.Length - (LenB(jou) - jou.Length)) / 2
                                    End If
                                Else
                                    If Strings.Left(st, 1) = "Æ" Then
                                        g2.DrawString("+", fnt, Brushes.Black, xx + number + 3, yy - 2)
                                        g2.DrawString("-", fnt, Brushes.Black, xx + number + 3, yy + 8)
                                        number = number + 17
                                        moji = moji + 1
                                    Else
                                        If Strings.Left(st, 1) = "^" Then
                                            g2.DrawString("2", fntt, Brushes.Black, xx + number + 3, yy)
                                            number = number + 12
                                            moji = moji + 1
                                        Else
                                            If Strings.Left(st, 1) = "#" Then
                                                st = st.Remove(0, 1) + " "
                                                hon = st.IndexOf("/")
                                                syo = Strings.Left(st, hon)
                                                st = st.Remove(0, hon + 1) + "   　  "
                                                hon = st.IndexOf("#")
                                                bu = Strings.Left(st, hon)
                                                st = st.Remove(0, hon) + "    　 " + Space(syo.Length + bu.Length)
                                                If syo = "0" Then
                                                    g2.DrawString("0", fnt, Brushes.Black, xx + number, yy)
                                                    number = number + 15
                                                    moji = moji + 1
                                                Else
                                                    If bu = "1" Then
                                                        g2.DrawString(syo, fnt, Brushes.Black, xx + number, yy)
                                                        number = number + syo.Length * 15
                                                        moji = moji + syo.ToString.Length
                                                    Else
                                                        If syo.ToString.Length < bu.ToString.Length Then
                                                            shite = (bu.ToString.Length - syo.ToString.Length) * 7
                                                            ' In the short-numerator case, a numerator of x is
                                                            ' raised another 5 px.
                                                            If syo = "x" Then
                                                                g2.DrawString(syo.ToString, fnt, Brushes.Black, xx + number + 5 + shite, yy - 12 - 5)
                                                            Else
                                                                g2.DrawString(syo.ToString, fnt, Brushes.Black, xx + number + 5 + shite, yy - 12)
                                                            End If
                                                            g2.DrawString(bu.ToString, fnt, Brushes.Black, xx + number + 5, 23 + yy - 12)
                                                            cn = bu.ToString.Length * 13 + 5
                                                            g2.DrawLine(pen1b, xx + number + 5, 25 + yy - 12, xx + number + cn + 7, 25 + yy - 12)
                                                            number = number + cn + 7 + 5
                                                            moji = moji + bu.ToString.Length + 1
                                                        Else
                                                            shite = (syo.ToString.Length - bu.ToString.Length) * 7

                                                            ' Numerator walk for an equal or longer numerator:
                                                            ' each character is drawn 14 px apart from wx. √
                                                            ' starts an overline 20 px past its left edge and
                                                            ' sets the extra width, and Æ is drawn as a stacked
                                                            ' ±.
                                                            Dim wx As Integer
                                                            wx = xx + number + 5
                                                            ben = 0
                                                            ben2 = 0
                                                            ben3 = 0
                                                            ben5 = 0
                                                            ben4 = 0
                                                            For i111 = 0 To syo.Length - 1
                                                                If syo.Substring(i111, 1) = "√" Then
                                                                    g2.DrawString("√", fnt, Brushes.Black, wx, yy - 12)
                                                                    ben2 = wx + 15 + 5
                                                                    wx = wx + 15 + 2
                                                                    ben = 6
                                                                    ben5 = 2
                                                                    ben4 = 0
                                                                Else
                                                                    If syo.Substring(i111, 1) = "Æ" Then
                                                                        g2.DrawString("+", fnt, Brushes.Black, wx, yy - 14)
                                                                        g2.DrawString("-", fnt, Brushes.Black, wx, yy - 4)
                                                                        wx = wx + 14
                                                                    Else
                                                                        g2.DrawString(syo.Substring(i111, 1), fnt, Brushes.Black, wx, yy - 12)
                                                                        wx = wx + 14
                                                                    End If
                                                                    ' After a root, ben4 records where the latest + or -
                                                                    ' starts, so the overline can stop before it.
                                                                    If ben = 6 Then
                                                                        If syo.Substring(i111, 1) = "+" Or syo.Substring(i111, 1) = "-" Then
                                                                            ben4 = wx + 5 - 14
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next

                                                            ' Trace of "#√2+1/3#" with the numerator starting at
                                                            ' X: √ sets ben2 = X + 20, + is drawn at X + 31 so
                                                            ' ben4 = X + 36, and ben3 = X + 64. Since ben3 >
                                                            ' ben4 > 0, the overline covers only X + 20 to X +
                                                            ' 36, leaving +1 outside the root. With no operator,
                                                            ' ben4 stays 0 and the line runs to ben3.
                                                            If ben = 6 Then
                                                                ben3 = wx + 5
                                                                If ben3 > ben4 And ben4 > 0 Then
                                                                    g2.DrawLine(pen1b, ben2, yy - 11, ben4, yy - 11)
                                                                Else
                                                                    g2.DrawLine(pen1b, ben2, yy - 11, ben3, yy - 11)
                                                                End If
                                                            End If

                                                            ' A denominator of x uses the italic Latin font,
                                                            ' raised 5 px; ben5 moves the denominator 2 px right
                                                            ' when the numerator has a root.
                                                            If bu = "x" Then
                                                                g2.DrawString(bu.ToString, fntcc, Brushes.Black, xx + number + 5 + shite + ben5, 23 + yy - 12 - 5)
                                                            Else
                                                                g2.DrawString(bu.ToString, fnt, Brushes.Black, xx + number + 5 + shite + ben5, 23 + yy - 12)
                                                            End If
                                                            ' The bar and the advance both include ben, so a
                                                            ' root widens the fraction by 6 px.
                                                            cn = syo.ToString.Length * 13 + 5
                                                            g2.DrawLine(pen1b, xx + number + 5, 25 + yy - 12, xx + number + cn + 7 + ben, 25 + yy - 12)
                                                            number = number + cn + 7 + 5 + ben
                                                            moji = moji + syo.ToString.Length + 1
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                g2.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + number, yy)
                                                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                    number = number + 14
                                                    moji = moji + 1
                                                Else
                                                    If Strings.Left(st, 1) = "°" Then
                                                        number = number + 12
                                                    Else
                                                        number = number + 28
                                                    End If
                                                    moji = moji + 2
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

            ' Same break and hanging punctuation as gyou2. img2 is only 170 × 50, so only drawing
            ' inside that area reaches the caption.
            If moji >= su * 2 Or number > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g2.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + number, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                z = number
                moji = 0
                yy = yy + y
                number = 0
            End If

            st = st.Remove(0, 1)
        Next
    End Sub

    ''' <summary>
    ''' Handles this form's Load. It takes Form86's six bitmaps and monkotas entries 1 to 12, paints
    ''' img white, and fills a 2 × 3 grid with columns at x = 0 and 300 and rows at y = 0, 300 and
    ''' 600. Each panel gets a label, its kotacan bitmap scaled to 300 × 300 at (x + 20, y + 25),
    ''' and an even-numbered monkotas caption rendered by gyou22 and scaled to 96 × 35 at (x + 20,
    ''' y). Form86.monkotas needs at least 13 elements.
    ''' </summary>
    Private Sub Form86_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim xx As Integer
        Dim monkotax(12) As String

        ' Replaces the blank 600 × 600 bitmaps from field initialisation with the ones Form86
        ' exposes.
        kotacan1 = Form86.kotacan1
        kotacan2 = Form86.kotacan2
        kotacan3 = Form86.kotacan3
        kotacan4 = Form86.kotacan4
        kotacan5 = Form86.kotacan5
        kotacan6 = Form86.kotacan6

        ' Index 0 stays empty, and only entries 2, 4, …, 12 are drawn below.
        For i111 As Integer = 1 To 12
            monkotax(i111) = Form86.monkotas(i111)
        Next

        ' A new Bitmap starts transparent, so the fill makes undrawn areas display and copy as
        ' white.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        xx = 0
        g.DrawString("１．", fntt, Brushes.Black, xx, 0)
        g.DrawImage(kotacan1, 20 + xx, 25, 300, 300)
        ' img2 is reused for every caption, so it is cleared before each gyou22 call and copied
        ' onto img right after; the 200 × 100 fill covers the whole 170 × 50 strip.
        g2.FillRectangle(Brushes.White, 0, 0, 200, 100)
        gyou22(0, 0, monkotax(2), 10)
        ' Scaling the 170 × 50 strip to 96 × 35 prints captions at about 56% width and 70% height.
        g.DrawImage(img2, 20 + xx, 0, 96, 35)

        g.DrawString("２．", fntt, Brushes.Black, xx, 300)
        g.DrawImage(kotacan2, 20 + xx, 325, 300, 300)
        g2.FillRectangle(Brushes.White, 0, 0, 200, 100)
        gyou22(0, 0, monkotax(4), 10)
        g.DrawImage(img2, 20 + xx, 300, 96, 35)

        g.DrawString("３．", fntt, Brushes.Black, xx, 600)
        g.DrawImage(kotacan3, 20 + xx, 625, 300, 300)
        g2.FillRectangle(Brushes.White, 0, 0, 200, 100)
        gyou22(0, 0, monkotax(6), 10)
        g.DrawImage(img2, 20 + xx, 600, 96, 35)

        ' Second column, 300 px to the right, with the same three row offsets.
        xx = 300
        g.DrawString("４．", fntt, Brushes.Black, xx, 0)
        g.DrawImage(kotacan4, 20 + xx, 25, 300, 300)
        g2.FillRectangle(Brushes.White, 0, 0, 200, 100)
        gyou22(0, 0, monkotax(8), 10)
        g.DrawImage(img2, 20 + xx, 0, 96, 35)

        g.DrawString("５．", fntt, Brushes.Black, xx, 300)
        g.DrawImage(kotacan5, 20 + xx, 325, 300, 300)
        g2.FillRectangle(Brushes.White, 0, 0, 200, 100)
        gyou22(0, 0, monkotax(10), 10)
        g.DrawImage(img2, 20 + xx, 300, 96, 35)

        g.DrawString("６．", fntt, Brushes.Black, xx, 600)
        g.DrawImage(kotacan6, 20 + xx, 625, 300, 300)
        g2.FillRectangle(Brushes.White, 0, 0, 200, 100)
        gyou22(0, 0, monkotax(12), 10)
        g.DrawImage(img2, 20 + xx, 600, 96, 35)

        ' PictureBox1 shows img itself, which Form88_Disposed later disposes.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Releases the drawing objects shared by the gyou routines, disposing each Graphics before the
    ''' bitmap it draws on; none of those routines may run after this.
    ''' </summary>
    Private Sub Form88_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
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
    ''' Asks for confirmation before copying; passing True to SetDataObject keeps the image on the
    ''' clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, _
           ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        If ret = Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then Clipboard.SetDataObject(.Image, True)
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
#End Region
End Class
