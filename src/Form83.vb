' Builds a printable sheet of six answer panels and lets the user print the form or copy the sheet
' to the clipboard. On load, six answer bitmaps and twelve strings are copied from Form81. Each
' panel is a 300x300 scaled answer image placed in a two-column, three-row grid on img through g.
' Each panel gets a caption that gyou22 renders from a marked-up string into the small img2
' bitmap, which is then scaled onto the sheet. The gyou routines share the form-level fonts, pens
' and Graphics objects, which the Disposed handler releases.
Imports System.Drawing.Printing
Public Class Form83

    ''' <summary>
    ''' Win32 GDI block copy between two device contexts; CaptureControl uses it to copy the form's
    ''' on-screen pixels into a bitmap.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" (
    ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer,
    ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr,
    ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    ''' <summary>
    ''' Holds the screen capture from the moment PrintForm takes it until the PrintPage handler
    ''' draws it. PrintForm disposes it in its Finally block, so it is only usable during a
    ''' PrintForm call.
    ''' </summary>
    Private memoryImage As Bitmap
    ''' <summary>
    ''' These six fields are reassigned in Form83_Load to the bitmaps held by Form81, so the 600x600
    ''' images created here are what is drawn only if Load has not run.
    ''' </summary>
    Dim kotacan1 As New Bitmap(600, 600) '回答
    Dim kotacan2 As New Bitmap(600, 600) '回答
    Dim kotacan3 As New Bitmap(600, 600) '回答
    Dim kotacan4 As New Bitmap(600, 600) '回答
    Dim kotacan5 As New Bitmap(600, 600) '回答
    Dim kotacan6 As New Bitmap(600, 600) '回答
    Dim g4can1 As New Bitmap(600, 50) '描画先とするImageオブジェクトを作成
    Dim g4can2 As New Bitmap(600, 50) '描画先とするImageオブジェクトを作成
    Dim g4can3 As New Bitmap(600, 50) '描画先とするImageオブジェクトを作成
    Dim g4can4 As New Bitmap(600, 50) '描画先とするImageオブジェクトを作成
    Dim g4can5 As New Bitmap(600, 50) '描画先とするImageオブジェクトを作成
    Dim g4can6 As New Bitmap(600, 50) '描画先とするImageオブジェクトを作成
    ''' <summary>
    ''' The whole answer sheet. g draws on it for the life of the form, and Load assigns it to
    ''' PictureBox1, so it is also what the clipboard copy receives.
    ''' </summary>
    Dim img As New Bitmap(800, 1600) '描画先とするImageオブジェクトを作成
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' Scratch bitmap for one panel caption. Load clears it before each gyou22 call and then draws
    ''' it scaled down to 96x35 on the sheet.
    ''' </summary>
    Dim img2 As New Bitmap(170, 50) '描画先とするImageオブジェクトを作成
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Drawing target of gyou23 through g3.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 1600) '描画先とするImageオブジェクトを作成
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' Font roles in the gyou routines: fntcc (italic) for lowercase letters, fntt (small) for the
    ''' raised 2 and 3, fnt for ordinary text, and fnti for text marked with £ in gyou22.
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
    ''' Counts the bytes the string takes in Shift_JIS. The gyou routines compare this with Length
    ''' to tell single-byte characters (for example "a": 1 byte, length 1) from double-byte ones (a
    ''' kana: 2 bytes, length 1) and give them 15 or 28 pixels of width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer than it. A
    ''' negative iLength makes the start index exceed the length, and Substring throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer than it. A
    ''' negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' The form is captured before the print dialog opens, so the dialog is not on screen when the
    ''' pixels are copied. Only when the user confirms with OK is Print called, which raises
    ''' PrintPage once per page.
    ''' </summary>
    Public Sub PrintForm(ByVal frm As Form)
        'フォームの内容を取得する
        memoryImage = CaptureControl(frm)
        'PrintDocumentオブジェクトの作成
        Dim pd As New PrintDocument()
        'イベントハンドラの追加
        AddHandler pd.PrintPage, AddressOf PrintDocument1_PrintPage
        'PrintDialogオブジェクトの作成
        Dim dlg As New PrintDialog()
        ' The Finally block runs whether the user cancels, prints, or printing throws, so the
        ' dialog, the document and the captured bitmap are always released.
        Try
            dlg.Document = pd
            'ダイアログを表示する（印刷設定画面が別途開く）
            If dlg.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        Finally
            dlg.Dispose()
            pd.Dispose()
            memoryImage.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Copies what the control's client area currently shows on screen into a new bitmap of the
    ''' same size. The copy reads from the window's device context, so anything covering the control
    ''' at that moment is copied as well. The caller owns the returned bitmap and must dispose it;
    ''' PrintForm does.
    ''' </summary>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        'コントロールの見た目をキャプチャする
        Dim ccg1 As Graphics = ctrl.CreateGraphics()
        Dim ccbmp1 As New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, ccg1)
        Dim ccg2 As Graphics = Graphics.FromImage(ccbmp1)
        ' While an HDC is held, GDI+ calls on the owning Graphics fail, so both handles are
        ' released before either Graphics is disposed.
        Dim hdc1 As IntPtr = ccg1.GetHdc()
        Dim hdc2 As IntPtr = ccg2.GetHdc()
        ' Copies the full client rectangle from the window (source, at 0,0) into the bitmap
        ' (destination, at 0,0), using SRCCOPY as the raster operation.
        BitBlt(hdc2, 0, 0, ccbmp1.Width, ccbmp1.Height, hdc1, 0, 0, SRCCOPY)
        ccg1.ReleaseHdc(hdc1)
        ccg2.ReleaseHdc(hdc2)
        ccg2.Dispose()
        ccg1.Dispose()

        Return ccbmp1
    End Function
    ''' <summary>
    ''' Raster operation code passed to BitBlt in CaptureControl.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020
    ''' <summary>
    ''' Draws the captured form 75 page units in from the top-left corner. HasMorePages is never
    ''' set, so the job is a single page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        e.Graphics.DrawImage(memoryImage, 75, 75)
    End Sub

    ''' <summary>
    ''' Hides the button and whitens the background so the printed capture shows neither. The
    ''' Finally block restores both even if printing throws.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim prevBackColor As Color = Me.BackColor
        Button1.Hide()
        Me.BackColor = Color.White
        ' Refresh repaints right away, so the hidden button and the white background are already
        ' on screen when CaptureControl copies the pixels.
        Me.Refresh()
        Try
            PrintForm(Me)
        Finally
            Me.BackColor = prevBackColor
            Button1.Show()
        End Try
    End Sub
    ''' <summary>
    ''' Wraps plain text on g starting at (0, 0) and handles only lowercase letters and "^". It
    ''' breaks when su1 reaches su * 2, as the other variants do.
    ''' </summary>
    Sub gyou(ByVal st As String, ByVal su As Integer)
        Dim xxn As Integer
        Dim xx As Integer = 0
        Dim xx0 As Integer
        Dim yy As Integer = 0
        Dim yy0 As Integer = 0
        Dim su1, su2 As Integer
        su = su
        ' yy is the line height (40 px). yy0 is the top of the current line, and xx is the pen
        ' position within the line.
        yy = 40
        yy0 = 0
        xx = 0
        su1 = 0
        ' The loop bound is fixed at the starting length. Each pass draws the first character of
        ' st and then removes it.
        For ii = 1 To st.Length
            ' Lowercase letters use the italic font and are raised 6 px. Each advances 15 px and
            ' counts one unit toward the wrap limit.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx, yy0 - 6)
                xx = xx + 15
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + 3, yy0)
                xx = xx + 12
                su1 = su1 + 1
            Else
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx, yy0)
                ' A single-byte character counts 1 unit and 15 px; a double-byte character counts
                ' 2 units and 28 px.
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    '１バイト文字の場合
                    xx = xx + 15
                    su1 = su1 + 1
                Else
                    xx = xx + 28
                    su1 = su1 + 2
                End If
            End If
            ' With su = 10, a line breaks once 20 units are used, for example after ten
            ' double-byte characters.
            If su1 >= su * 2 Then
                ' If the character after the current one is a period or comma, it is drawn at the
                ' end of this line instead of starting the next. Padding st with one space and
                ' removing one character leaves the punctuation first, so the Remove at the end of
                ' the loop consumes it.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx, yy0)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                xxn = xx
                su1 = 0
                yy0 = yy0 + yy
                xx = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim xx0 As Integer
        Dim yy0 As Integer = yy
        Dim su1, su2 As Integer
        Dim xxn As Integer
        Dim knum, knum2, sabun, urabun As Integer
        Dim moji1, moji2, mojis, mojis2 As String
        yy = 40
        ' The 12 px offset leaves room for fraction numerators, which are drawn 12 px above yy0.
        yy0 = 12 + yy0
        xx0 = 0
        su1 = 0
        For ii = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xx0, yy0 - 6)
                xx0 = xx0 + 15
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + xx0 + 3, yy0)
                xx0 = xx0 + 12
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                ' The opening @ is dropped and st is padded. After the text and closing @ are cut
                ' out, it is padded again by the text length + 2, so st never runs out before the
                ' fixed loop count ends. The closing @ is left first and is removed at the end of
                ' the loop. A missing closing @ gives IndexOf -1, which Left rejects with an
                ' exception.
                st = st.Remove(0, 1) + "   "
                knum = st.IndexOf("@")
                moji1 = Microsoft.VisualBasic.Left(st, knum)
                mojis = ""
                For k = 1 To moji1.Length + 2
                    mojis = mojis + " "
                Next
                st = st.Remove(0, knum) + mojis
                g.DrawString(moji1, fnt, Brushes.Black, xx + xx0 + 3, yy0)
                xx0 = xx0 + moji1.Length * 16
                su1 = su1 + moji1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                g.DrawString("+", fnt, Brushes.Black, xx + xx0 + 3, yy0 - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + xx0 + 3, yy0 + 8)
                xx0 = xx0 + 17
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + xx0 + 3, yy0)
                xx0 = xx0 + 12
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                ' Splits #num/den# into moji1 (before the "/") and moji2 (up to the closing #),
                ' padding st at each cut as in the @ case. Both the "/" and the closing # must be
                ' present, or Left receives -1 and throws.
                st = st.Remove(0, 1) + " "
                knum = st.IndexOf("/")
                moji1 = Microsoft.VisualBasic.Left(st, knum)
                st = st.Remove(0, knum + 1) + "   　  "
                knum = st.IndexOf("#")
                moji2 = Microsoft.VisualBasic.Left(st, knum)
                st = st.Remove(0, knum) + "    　 " + Space(moji1.Length + moji2.Length)
                ' A numerator of "0" is drawn as a single 0, and a denominator of "1" draws only
                ' the numerator. Otherwise the fraction is stacked: the denominator 23 px below
                ' the numerator and the bar 25 px below the numerator's top.
                If moji1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + xx0, yy0)
                    xx0 = xx0 + 15
                    su1 = su1 + 1
                ElseIf moji2 = "1" Then
                    g.DrawString(moji1, fnt, Brushes.Black, xx + xx0, yy0)
                    xx0 = xx0 + moji1.Length * 15
                    su1 = su1 + moji1.ToString.Length
                ElseIf moji1.ToString.Length < moji2.ToString.Length Then
                    ' The shorter part is moved right 7 px per missing character to center it. For
                    ' "#1/12#": sabun = 7, urabun = 2*13+5 = 31, the bar runs from +5 to +38, and
                    ' xx0 grows by 43.
                    sabun = (moji2.ToString.Length - moji1.ToString.Length) * 7
                    g.DrawString(moji1.ToString, fnt, Brushes.Black, xx + xx0 + 5 + sabun, yy0 - 12)
                    g.DrawString(moji2.ToString, fnt, Brushes.Black, xx + xx0 + 5, 23 + yy0 - 12)
                    urabun = moji2.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + xx0 + 5, 25 + yy0 - 12, xx + xx0 + urabun + 7, 25 + yy0 - 12)
                    xx0 = xx0 + urabun + 7 + 5
                    su1 = su1 + moji2.ToString.Length + 1
                Else
                    sabun = (moji1.ToString.Length - moji2.ToString.Length) * 7
                    g.DrawString(moji1.ToString, fnt, Brushes.Black, xx + xx0 + 5, yy0 - 12)
                    g.DrawString(moji2.ToString, fnt, Brushes.Black, xx + xx0 + 5 + sabun, 23 + yy0 - 12)
                    urabun = moji1.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + xx0 + 5, 25 + yy0 - 12, xx + xx0 + urabun + 7, 25 + yy0 - 12)
                    xx0 = xx0 + urabun + 7 + 5
                    su1 = su1 + moji1.ToString.Length + 1
                End If
            Else
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xx0, yy0)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    '１バイト文字の場合
                    xx0 = xx0 + 15
                    su1 = su1 + 1
                Else
                    xx0 = xx0 + 28
                    su1 = su1 + 2
                End If
            End If
            ' Besides the unit count, a line also breaks once the pen passes 27 * su pixels (270
            ' px for su = 10). This catches wide fractions and markup that count fewer units than
            ' their width.
            If su1 >= su * 2 Or xx0 > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + xx0, yy0)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                xxn = xx0
                su1 = 0
                yy0 = yy0 + yy
                xx0 = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Same layout and markup as gyou2, but draws on g3, and therefore into img3.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim xx0 As Integer
        Dim yy0 As Integer = yy
        Dim su1, su2 As Integer
        Dim xxn As Integer
        Dim knum, knum2, sabun, urabun As Integer
        Dim moji1, moji2, mojis, mojis2 As String
        yy = 40
        yy0 = 12 + yy0
        xx0 = 0
        su1 = 0
        For ii = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xx0, yy0 - 6)
                xx0 = xx0 + 15
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + xx0 + 3, yy0)
                xx0 = xx0 + 12
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                knum = st.IndexOf("@")
                moji1 = Microsoft.VisualBasic.Left(st, knum)
                mojis = ""
                For k = 1 To moji1.Length + 2
                    mojis = mojis + " "
                Next
                st = st.Remove(0, knum) + mojis
                g3.DrawString(moji1, fnt, Brushes.Black, xx + xx0 + 3, yy0)
                xx0 = xx0 + moji1.Length * 16
                su1 = su1 + moji1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + xx0 + 3, yy0 - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + xx0 + 3, yy0 + 8)
                xx0 = xx0 + 17
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + xx0 + 3, yy0)
                xx0 = xx0 + 12
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + " "
                knum = st.IndexOf("/")
                moji1 = Microsoft.VisualBasic.Left(st, knum)
                st = st.Remove(0, knum + 1) + "   　  "
                knum = st.IndexOf("#")
                moji2 = Microsoft.VisualBasic.Left(st, knum)
                st = st.Remove(0, knum) + "    　 " + Space(moji1.Length + moji2.Length)
                If moji1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + xx0, yy0)
                    xx0 = xx0 + 15
                    su1 = su1 + 1
                ElseIf moji2 = "1" Then
                    g3.DrawString(moji1, fnt, Brushes.Black, xx + xx0, yy0)
                    xx0 = xx0 + moji1.Length * 15
                    su1 = su1 + moji1.ToString.Length
                ElseIf moji1.ToString.Length < moji2.ToString.Length Then
                    sabun = (moji2.ToString.Length - moji1.ToString.Length) * 7
                    g3.DrawString(moji1.ToString, fnt, Brushes.Black, xx + xx0 + 5 + sabun, yy0 - 12)
                    g3.DrawString(moji2.ToString, fnt, Brushes.Black, xx + xx0 + 5, 23 + yy0 - 12)
                    urabun = moji2.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + xx0 + 5, 25 + yy0 - 12, xx + xx0 + urabun + 7, 25 + yy0 - 12)
                    xx0 = xx0 + urabun + 7 + 5
                    su1 = su1 + moji2.ToString.Length + 1
                Else
                    sabun = (moji1.ToString.Length - moji2.ToString.Length) * 7
                    g3.DrawString(moji1.ToString, fnt, Brushes.Black, xx + xx0 + 5, yy0 - 12)
                    g3.DrawString(moji2.ToString, fnt, Brushes.Black, xx + xx0 + 5 + sabun, 23 + yy0 - 12)
                    urabun = moji1.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + xx0 + 5, 25 + yy0 - 12, xx + xx0 + urabun + 7, 25 + yy0 - 12)
                    xx0 = xx0 + urabun + 7 + 5
                    su1 = su1 + moji1.ToString.Length + 1
                End If
            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xx0, yy0)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    '１バイト文字の場合
                    xx0 = xx0 + 15
                    su1 = su1 + 1
                Else
                    xx0 = xx0 + 28
                    su1 = su1 + 2
                End If
            End If
            If su1 >= su * 2 Or xx0 > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + xx0, yy0)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                xxn = xx0
                su1 = 0
                yy0 = yy0 + yy
                xx0 = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Caption renderer used by Form83_Load, drawing on g2 (img2). It extends the gyou2 markup:
    ''' &amp;text&amp; is a square root with an overline, ¢text¢ puts an arc over the text, £text£
    ''' is italic text, Æ is plus-minus, and numerators longer than their denominators may contain √
    ''' and Æ.
    ''' </summary>
    Sub gyou22(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim xx0 As Integer
        Dim yy0 As Integer = yy
        Dim su1, su2 As Integer
        Dim xxn As Integer
        Dim knum, knum2, sabun, urabun As Integer
        Dim knumk, kxx, ktxx, kkx, ktx As Integer
        Dim moji1, moji2, mojis, mojis2 As String
        yy = 40
        yy0 = 12 + yy0
        xx0 = 0
        su1 = 0
        For ii = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g2.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + xx0, yy0 - 6)
                ' m and w are wider in the italic font, so they advance 22 px instead of 15.
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    xx0 = xx0 + 22
                Else
                    xx0 = xx0 + 15
                End If
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g2.DrawString("3", fntt, Brushes.Black, xx + xx0 + 3, yy0)
                xx0 = xx0 + 12
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' Parsed and padded like @text@. For "&2&", the √ is drawn at +3, the 2 at +22,
                ' and xx0 grows by 1*16+24 = 40.
                st = st.Remove(0, 1) + "   "
                knum = st.IndexOf("&")
                moji1 = Microsoft.VisualBasic.Left(st, knum)
                mojis = ""
                For k = 1 To moji1.Length + 2
                    mojis = mojis + " "
                Next
                st = st.Remove(0, knum) + mojis
                g2.DrawString("√", fnt, Brushes.Black, xx + xx0 + 3, yy0)
                g2.DrawString(moji1, fnt, Brushes.Black, xx + xx0 + 3 + 19, yy0)
                xx0 = xx0 + moji1.Length * 16 + 24
                su1 = su1 + moji1.Length + 1
                ' The overline runs from the end of the text back by 16 px per character, which is
                ' 24 to 40 for the "&2&" example, just above the line top.
                g2.DrawLine(pen1b, xx + xx0 - moji1.Length * 16, yy0 + 1, xx + xx0, yy0 + 1)

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                knum = st.IndexOf("@")
                moji1 = Microsoft.VisualBasic.Left(st, knum)
                mojis = ""
                For k = 1 To moji1.Length + 2
                    mojis = mojis + " "
                Next
                st = st.Remove(0, knum) + mojis
                g2.DrawString(moji1, fnt, Brushes.Black, xx + xx0 + 3, yy0)
                xx0 = xx0 + moji1.Length * 16
                su1 = su1 + moji1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                ' The arc's ellipse is centered over the text just drawn. The 185° start and 170°
                ' sweep keep only its upper half, so it curves above the text.
                st = st.Remove(0, 1) + "   "
                knum = st.IndexOf("¢")
                moji1 = Microsoft.VisualBasic.Left(st, knum)
                mojis = ""
                For k = 1 To moji1.Length + 2
                    mojis = mojis + " "
                Next
                st = st.Remove(0, knum) + mojis
                g2.DrawString(moji1, fnt, Brushes.Black, xx + xx0 + 3, yy0)
                xx0 = xx0 + moji1.Length * 16
                su1 = su1 + moji1.Length
                If moji1.Length = 2 Then
                    ' Two-character text uses a 24 px arc. For "¢AB¢" from xx0 = 0: xx0 becomes
                    ' 32, and the arc spans x 8 to 32. Any other length gets a 40 px arc shifted
                    ' left 17 px from the text center.
                    g2.DrawArc(pen1b, xx + xx0 - moji1.Length * 8 - 8, yy0 - 2, 24, 10, 185, 170)
                Else
                    g2.DrawArc(pen1b, xx + xx0 - moji1.Length * 8 - 17, yy0 - 2, 40, 10, 185, 170)
                End If

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) + "   "
                knum = st.IndexOf("£")
                moji1 = Microsoft.VisualBasic.Left(st, knum)
                mojis = ""
                For k = 1 To moji1.Length + 2
                    mojis = mojis + " "
                Next
                st = st.Remove(0, knum) + mojis
                g2.DrawString(moji1, fnti, Brushes.Black, xx + xx0 + 3, yy0)
                ' All single-byte text gets 32 px per character. Otherwise LenB - Length is the
                ' number of double-byte characters, each given 32 px, and the remaining
                ' single-byte characters get 14 px. "角a" gives 32 + 14 = 46 px.
                If moji1.Length = LenB(moji1) Then
                    xx0 = xx0 + moji1.Length * 32
                    su1 = su1 + moji1.Length
                Else
                    xx0 = xx0 + (LenB(moji1) - moji1.Length) * 32 + (moji1.Length - (LenB(moji1) - moji1.Length)) * 14
                    ' The single-byte count is halved with floating division, and the sum is
                    ' rounded back into the Integer su1.
                    su1 = su1 + (LenB(moji1) - moji1.Length) + (moji1.Length - (LenB(moji1) - moji1.Length)) / 2

                End If
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g2.DrawString("+", fnt, Brushes.Black, xx + xx0 + 3, yy0 - 2)
                g2.DrawString("-", fnt, Brushes.Black, xx + xx0 + 3, yy0 + 8)
                xx0 = xx0 + 17
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g2.DrawString("2", fntt, Brushes.Black, xx + xx0 + 3, yy0)
                xx0 = xx0 + 12
                su1 = su1 + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + " "
                knum = st.IndexOf("/")
                moji1 = Microsoft.VisualBasic.Left(st, knum)
                st = st.Remove(0, knum + 1) + "   　  "
                knum = st.IndexOf("#")
                moji2 = Microsoft.VisualBasic.Left(st, knum)
                st = st.Remove(0, knum) + "    　 " + Space(moji1.Length + moji2.Length)
                If moji1 = "0" Then
                    g2.DrawString("0", fnt, Brushes.Black, xx + xx0, yy0)
                    xx0 = xx0 + 15
                    su1 = su1 + 1
                ElseIf moji2 = "1" Then
                    g2.DrawString(moji1, fnt, Brushes.Black, xx + xx0, yy0)
                    xx0 = xx0 + moji1.Length * 15
                    su1 = su1 + moji1.ToString.Length
                ElseIf moji1.ToString.Length < moji2.ToString.Length Then
                    sabun = (moji2.ToString.Length - moji1.ToString.Length) * 7
                    ' A lone x in the numerator is raised 5 px.
                    If moji1 = "x" Then
                        g2.DrawString(moji1.ToString, fnt, Brushes.Black, xx + xx0 + 5 + sabun, yy0 - 12 - 5)
                    Else
                        g2.DrawString(moji1.ToString, fnt, Brushes.Black, xx + xx0 + 5 + sabun, yy0 - 12)
                    End If
                    g2.DrawString(moji2.ToString, fnt, Brushes.Black, xx + xx0 + 5, 23 + yy0 - 12)
                    urabun = moji2.ToString.Length * 13 + 5
                    g2.DrawLine(pen1b, xx + xx0 + 5, 25 + yy0 - 12, xx + xx0 + urabun + 7, 25 + yy0 - 12)
                    xx0 = xx0 + urabun + 7 + 5
                    su1 = su1 + moji2.ToString.Length + 1
                Else
                    ' The numerator is the longer or equal part. It is drawn character by
                    ' character, 14 px apart, so that √ and Æ inside it can be drawn specially.
                    sabun = (moji1.ToString.Length - moji2.ToString.Length) * 7
                    kxx = xx + xx0 + 5
                    ktx = 0
                    kkx = 0
                    ktxx = 0
                    knumk = 0
                    knum = 0
                    ' kkx marks where the overline starts (20 px after the √), ktx = 6 widens the
                    ' fraction bar and the advance, and knumk = 2 shifts the denominator right.
                    For j = 0 To moji1.Length - 1
                        If moji1.Substring(j, 1) = "√" Then
                            g2.DrawString("√", fnt, Brushes.Black, kxx, yy0 - 12)
                            kkx = kxx + 15 + 5
                            kxx = kxx + 15 + 2
                            ktx = 6
                            knumk = 2
                            ktxx = 0
                        ElseIf moji1.Substring(j, 1) = "Æ" Then
                            g2.DrawString("+", fnt, Brushes.Black, kxx, yy0 - 12 - 2)
                            g2.DrawString("-", fnt, Brushes.Black, kxx, yy0 - 12 + 8)
                            kxx = kxx + 14
                        Else
                            g2.DrawString(moji1.Substring(j, 1), fnt, Brushes.Black, kxx, yy0 - 12)
                            kxx = kxx + 14
                        End If
                        ' After a √, each + or - records ktxx just before that sign, so the last
                        ' sign seen ends the overline.
                        If ktx = 6 Then
                            If moji1.Substring(j, 1) = "+" Or moji1.Substring(j, 1) = "-" Then
                                ktxx = kxx + 5 - 14
                            End If
                        End If

                    Next
                    ' For "√3" over "2", with b = xx + xx0 + 5: the overline runs from b+20 to
                    ' b+36, the bar ends at xx + xx0 + 44, and xx0 grows by 49.
                    If ktx = 6 Then
                        knum = kxx + 5
                        If knum > ktxx And ktxx > 0 Then
                            g2.DrawLine(pen1b, kkx, yy0 - 12 + 1, ktxx, yy0 - 12 + 1)
                        Else
                            g2.DrawLine(pen1b, kkx, yy0 - 12 + 1, knum, yy0 - 12 + 1)
                        End If
                    End If
                    ' A denominator of x is drawn in the italic letter font and raised 5 px.
                    If moji2 = "x" Then
                        g2.DrawString(moji2.ToString, fntcc, Brushes.Black, xx + xx0 + 5 + sabun + knumk, 23 + yy0 - 12 - 5)
                    Else
                        g2.DrawString(moji2.ToString, fnt, Brushes.Black, xx + xx0 + 5 + sabun + knumk, 23 + yy0 - 12)
                    End If
                    urabun = moji1.ToString.Length * 13 + 5
                    g2.DrawLine(pen1b, xx + xx0 + 5, 25 + yy0 - 12, xx + xx0 + urabun + 7 + ktx, 25 + yy0 - 12)
                    xx0 = xx0 + urabun + 7 + 5 + ktx
                    su1 = su1 + moji1.ToString.Length + 1
                End If
            Else
                g2.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + xx0, yy0)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    '１バイト文字の場合
                    xx0 = xx0 + 14

                    su1 = su1 + 1
                Else
                    ' Double-byte characters advance 28 px, except the degree sign, which is
                    ' narrow and advances 12 px.
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        xx0 = xx0 + 12
                    Else
                        xx0 = xx0 + 28
                    End If
                    su1 = su1 + 2
                End If
            End If
            ' Same wrap and punctuation handling as gyou2, applied to g2.
            If su1 >= su * 2 Or xx0 > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g2.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fnt, Brushes.Black, xx + xx0, yy0)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                xxn = xx0
                su1 = 0
                yy0 = yy0 + yy
                xx0 = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub

    ''' <summary>
    ''' Panels are 300 px apart, in columns at x 0 and 300 and rows at y 0, 300 and 600. Each panel
    ''' has a small number label, the answer image scaled to 300x300 starting 25 px down, and its
    ''' caption scaled from 170x50 to 96x35 beside the label.
    ''' </summary>
    Private Sub Form83_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim kbangou As Integer
        Dim koko(12) As String
        kotacan1 = Form81.kotacan1    '回答１
        kotacan2 = Form81.kotacan2    '回答２
        kotacan3 = Form81.kotacan3    '回答３
        kotacan4 = Form81.kotacan4    '回答４
        kotacan5 = Form81.kotacan5    '回答５
        kotacan6 = Form81.kotacan6    '回答６
        ' Entries 1 to 12 are copied, but only the even-numbered ones are passed to gyou22 below,
        ' one per panel.
        For j = 1 To 12
            koko(j) = Form81.monkotas(j)
        Next
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        kbangou = 0 '開始点
        g.DrawString("１．", fntt, Brushes.Black, kbangou, 0)
        g.DrawImage(kotacan1, 20 + kbangou, 25, 300, 300)
        ' img2 must be cleared before each caption, because gyou22 draws over whatever the
        ' previous caption left. The 200x100 fill covers the whole 170x50 bitmap.
        g2.FillRectangle(Brushes.White, 0, 0, 200, 100)
        gyou22(0, 0, koko(2), 10)
        g.DrawImage(img2, 20 + kbangou, 0, 96, 35)
        g.DrawString("２．", fntt, Brushes.Black, kbangou, 300)
        g.DrawImage(kotacan2, 20 + kbangou, 325, 300, 300)
        g2.FillRectangle(Brushes.White, 0, 0, 200, 100)
        gyou22(0, 0, koko(4), 10)
        g.DrawImage(img2, 20 + kbangou, 300, 96, 35)
        g.DrawString("３．", fntt, Brushes.Black, kbangou, 600)
        g.DrawImage(kotacan3, 20 + kbangou, 625, 300, 300)
        g2.FillRectangle(Brushes.White, 0, 0, 200, 100)
        gyou22(0, 0, koko(6), 10)
        g.DrawImage(img2, 20 + kbangou, 600, 96, 35)
        ' The second column starts at x 300, with the same three row offsets.
        kbangou = 300 '開始点
        g.DrawString("４．", fntt, Brushes.Black, kbangou, 0)
        g.DrawImage(kotacan4, 20 + kbangou, 25, 300, 300)
        g2.FillRectangle(Brushes.White, 0, 0, 200, 100)
        gyou22(0, 0, koko(8), 10)
        g.DrawImage(img2, 20 + kbangou, 0, 96, 35)
        g.DrawString("５．", fntt, Brushes.Black, kbangou, 300)
        g.DrawImage(kotacan5, 20 + kbangou, 325, 300, 300)
        g2.FillRectangle(Brushes.White, 0, 0, 200, 100)
        gyou22(0, 0, koko(10), 10)
        g.DrawImage(img2, 20 + kbangou, 300, 96, 35)
        g.DrawString("６．", fntt, Brushes.Black, kbangou, 600)
        g.DrawImage(kotacan6, 20 + kbangou, 625, 300, 300)
        g2.FillRectangle(Brushes.White, 0, 0, 200, 100)
        gyou22(0, 0, koko(12), 10)
        g.DrawImage(img2, 20 + kbangou, 600, 96, 35)
        ' The finished bitmap is shown directly. The PictureBox references img rather than a copy,
        ' so img must stay alive while the form is open.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' The Graphics objects are disposed before the bitmaps they were created from, and then the
    ''' fonts and pens shared by the gyou routines are released.
    ''' </summary>
    Private Sub Form83_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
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
    ''' Asks for confirmation, then copies the sheet shown in PictureBox1 to the clipboard as an
    ''' image.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        'クリックボードにコピーをしますか？
        Dim YN As DialogResult = MessageBox.Show(
                                "クリックボードにコピーしますか？",
                                "",
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Information)

        If YN = DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    'PictureBoxの画像をクリップボードにコピーする
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
