' Builds a printable worksheet image from 26 problem strings that Form21 supplies, and lets the
' user print the form or copy the image to the clipboard. On load, Form23_Load copies Form21's
' arrays and lays out six numbered sections on img3 through gyou23. gyou23 draws one character at
' a time, reads a small inline markup for powers, square-root bodies, ± and fractions, and wraps
' lines by column count or pixel width. The finished page is scaled onto img, Form21.kotacan is
' drawn on top, and the result is shown in PictureBox1. The bitmaps, Graphics objects, fonts and
' pens are form fields that the drawing routines share, and Form23_Disposed releases them.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Public Class Form23
    ''' <summary>
    ''' Carries the captured form image from PrintForm to the PrintPage handler; PrintForm disposes
    ''' it in its Finally block, so the handler can only run inside pd.Print.
    ''' </summary>
    Private memoryImage As Bitmap
    ''' <summary>
    ''' img is the 800x1600 canvas shown in PictureBox1, and g draws on it.
    ''' </summary>
    Dim img As New Bitmap(800, 1600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(100, 100)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is the full-size page that gyou23 writes through g3; Load later scales it into 600x1200
    ''' on img, a factor of 0.6 across and 0.75 down.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 1600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    ''' <summary>
    ''' fntcc (italic) is used for lowercase a–z, fnt for every other character, and fntt (small)
    ''' for the raised digits in superscripts.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    ''' <summary>
    ''' Sized 0..27, but Load fills only indexes 1 to 26, so index 0 and index 27 keep their default
    ''' values (0 or Nothing).
    ''' </summary>
    Dim monkota(27) As Integer
    Dim monkotas(27) As String

    ''' <summary>
    ''' BitBlt from gdi32 copies a block of pixels between two device contexts; SRCCOPY copies the
    ''' source pixels unchanged.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    Private Const SRCCOPY As Integer = &HCC0020

    ''' <summary>
    ''' Counts Shift_JIS bytes: a half-width character such as "A" gives 1 and a full-width
    ''' character such as "あ" gives 2. The gyou routines compare this count with the string length
    ''' to decide whether a character is narrow or wide.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger; for
    ''' example, sRight("abcde", 2) gives "de". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is larger; for
    ''' example, sLeft("abcde", 2) gives "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function

    ''' <summary>
    ''' Captures the form before the print dialog opens, so the dialog is not in the image. The
    ''' Finally block disposes the dialog, the document and the capture whether the user cancels or
    ''' printing throws.
    ''' </summary>
    Public Sub PrintForm(ByVal frm As Form)
        ' Get form image
        memoryImage = CaptureControl(frm)

        Dim pd As PrintDocument = New PrintDocument()
        AddHandler pd.PrintPage, AddressOf PrintDocument1_PrintPage

        Dim pdd As PrintDialog = New PrintDialog()
        pdd.Document = pd

        Try
            If pdd.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        Finally
            pdd.Dispose()
            pd.Dispose()
            memoryImage.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Creates a bitmap that matches the control's Graphics, then BitBlts the client area from the
    ''' control's device context into it. Both HDCs are released before either Graphics is disposed,
    ''' because a Graphics cannot be used while its HDC is held. The copy takes what the control
    ''' currently shows, which is why Button1_Click refreshes the form first. The caller owns the
    ''' returned bitmap.
    ''' </summary>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        Dim gg As Graphics = ctrl.CreateGraphics()
        Dim bmp As Bitmap = New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, gg)
        Dim ggg As Graphics = Graphics.FromImage(bmp)
        Dim hdc1 As IntPtr = gg.GetHdc()
        Dim hdc2 As IntPtr = ggg.GetHdc()

        BitBlt(hdc2, 0, 0, bmp.Width, bmp.Height, hdc1, 0, 0, SRCCOPY)

        gg.ReleaseHdc(hdc1)
        ggg.ReleaseHdc(hdc2)

        ggg.Dispose()
        gg.Dispose()

        Return bmp
    End Function

    ''' <summary>
    ''' Draws the capture 75 units in from the page's top-left corner; HasMorePages is left false,
    ''' so only one page prints.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        e.Graphics.DrawImage(memoryImage, 75, 75)
    End Sub


    ''' <summary>
    ''' Hides the button, whitens the background and refreshes before the capture, so the printout
    ''' shows neither the button nor the normal back colour; the Finally block restores both even if
    ''' printing fails.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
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


    ''' <summary>
    ''' Draws st on g starting at (0,0). Each pass draws the first character and then removes it, so
    ''' the loop count fixed from the original length matches one pass per character. rabel counts
    ''' half-width columns and a line wraps once it reaches su*2; with su = 15 a line holds 30
    ''' narrow or 15 wide characters, and lines are 40 px apart.
    ''' </summary>
    Sub gyou(ByVal st As String, ByVal su As Integer)
        Dim sx As Integer = 40
        Dim xx, yy As Integer

        yy = 0
        xx = 0
        Dim rabel As Integer = 0
        Dim i As Integer
        For i = 1 To st.Length
            ' Lowercase letters are drawn in italic, 6 px higher, and move the pen 15 px.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx, yy - 6)
                xx = xx + 15
                rabel = rabel + 1
            Else
                ' "^" draws a small raised "2" in place of the caret.
                If Strings.Left(st, 1) = "^" Then
                    g.DrawString("2", fntt, Brushes.Black, xx + 3, yy)
                    xx = xx + 12
                    rabel = rabel + 1
                Else
                    g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx, yy)
                    ' Equal length and byte count means a single-byte character: 15 px and one
                    ' column. Otherwise the character takes 28 px and two columns.
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        xx = xx + 15
                        rabel = rabel + 1 '英単語の場所
                    Else
                        xx = xx + 28
                        rabel = rabel + 2 '英単語の場所
                    End If
                End If
            End If


            If rabel >= su * 2 Then

                ' When the next character is closing punctuation, it is drawn at the end of the
                ' current line. Appending a space and removing the current character, followed by
                ' the Remove at the end of the pass, uses up two characters in one pass. The
                ' padding keeps st from running out before the fixed loop count ends.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                Dim yobi As Integer
                yobi = xx

                rabel = 0 '英単語の場所
                yy = yy + sx
                xx = 0


            End If
            st = st.Remove(0, 1)
        Next
    End Sub


    ''' <summary>
    ''' Works like gyou, but draws from (xx, yy + 12) and adds markup for "~", "@…@", "&amp;" and
    ''' "#a/b#". A line also wraps when the pixel offset passes 27*su (405 px when su = 15).
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim sx As Integer = 40
        yy = 12 + yy
        Dim xxt As Integer = 0
        Dim rabel As Integer = 0
        Dim i As Integer
        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + xxt, yy - 6)
                xxt = xxt + 15
                rabel = rabel + 1
            ElseIf Strings.Left(st, 1) = "~" Then 'ルート3
                g.DrawString("3", fntt, Brushes.Black, xx + xxt + 3, yy)
                xxt = xxt + 12
                rabel = rabel + 1 '英単語の場所
            ElseIf Strings.Left(st, 1) = "@" Then '√の中の数
                st = st.Remove(0, 1) + "   "
                Dim sa As Integer
                sa = st.IndexOf("@")
                Dim seisuu As String
                seisuu = Strings.Left(st, sa)
                Dim suu As String
                suu = ""
                For j As Integer = 1 To seisuu.Length + 2
                    suu = suu + " "
                Next
                st = st.Remove(0, sa) + suu

                g.DrawString(seisuu, fnt, Brushes.Black, xx + xxt + 3, yy)
                xxt = xxt + seisuu.Length * 16
                rabel = rabel + seisuu.Length '英単語の場所
            ElseIf Strings.Left(st, 1) = "&" Then '±
                g.DrawString("+", fnt, Brushes.Black, xx + xxt + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + xxt + 3, yy + 8)
                xxt = xxt + 17
                rabel = rabel + 1 '英単語の場所
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + xxt + 3, yy)
                xxt = xxt + 12
                rabel = rabel + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + " "
                Dim sa As Integer
                sa = st.IndexOf("/") '/の位置
                Dim seisuu As String
                seisuu = Strings.Left(st, sa)  '分子
                st = st.Remove(0, sa + 1) + "   　  "
                sa = st.IndexOf("#") '#の位置
                Dim bunbo As String
                bunbo = Strings.Left(st, sa)  '分母
                st = st.Remove(0, sa) + "    　 " + Space(seisuu.Length + bunbo.Length)
                If seisuu = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + xxt, yy)
                    xxt = xxt + 15
                    rabel = rabel + 1
                ElseIf bunbo = "1" Then
                    g.DrawString(seisuu, fnt, Brushes.Black, xx + xxt, yy)
                    xxt = xxt + seisuu.Length * 15
                    rabel = rabel + seisuu.ToString().Length
                ElseIf seisuu.ToString().Length < bunbo.ToString().Length Then
                    Dim zure As Integer
                    zure = (bunbo.ToString().Length - seisuu.ToString().Length) * 7
                    g.DrawString(seisuu.ToString(), fnt, Brushes.Black, xx + xxt + 5 + zure, yy - 12)
                    g.DrawString(bunbo.ToString(), fnt, Brushes.Black, xx + xxt + 5, 23 + yy - 12)
                    Dim seibunboyoko As Integer
                    seibunboyoko = (bunbo.ToString().Length) * 13 + 5
                    g.DrawLine(pen1b, xx + xxt + 5, 25 + yy - 12, xx + xxt + seibunboyoko + 7, 25 + yy - 12)
                    xxt = xxt + seibunboyoko + 7 + 5
                    rabel = rabel + bunbo.ToString().Length + 1
                Else
                    Dim zure As Integer
                    zure = (seisuu.ToString().Length - bunbo.ToString().Length) * 7
                    g.DrawString(seisuu.ToString(), fnt, Brushes.Black, xx + xxt + 5, yy - 12)
                    g.DrawString(bunbo.ToString(), fnt, Brushes.Black, xx + xxt + 5 + zure, 23 + yy - 12)
                    Dim seibunboyoko As Integer
                    seibunboyoko = (seisuu.ToString().Length) * 13 + 5
                    g.DrawLine(pen1b, xx + xxt + 5, 25 + yy - 12, xx + xxt + seibunboyoko + 7, 25 + yy - 12)
                    xxt = xxt + seibunboyoko + 7 + 5
                    rabel = rabel + seisuu.ToString().Length + 1
                End If
            Else
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + xxt, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xxt = xxt + 15
                    rabel = rabel + 1 '英単語の場所
                Else
                    xxt = xxt + 28
                    rabel = rabel + 2 '英単語の場所
                End If
            End If


            ' The pixel test catches stacked fractions, which use far more width than their column
            ' count suggests.
            If (rabel >= su * 2) Or (xxt > 27 * su) Then  ' 改行処理

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xxt, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                Dim yobi As Integer
                yobi = xxt

                rabel = 0 '英単語の場所
                yy = yy + sx
                xxt = 0


            End If
            st = st.Remove(0, 1)

        Next
    End Sub



    ''' <summary>
    ''' Identical to gyou2 except that it draws on g3 (img3), which is the routine Load uses to
    ''' build the page.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim sx As Integer = 40
        yy = 12 + yy
        Dim xxt As Integer = 0
        Dim rabel As Integer = 0
        Dim i As Integer
        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + xxt, yy - 6)
                xxt = xxt + 15
                rabel = rabel + 1
            ElseIf Strings.Left(st, 1) = "~" Then 'ルート3
                g3.DrawString("3", fntt, Brushes.Black, xx + xxt + 3, yy)
                xxt = xxt + 12
                rabel = rabel + 1 '英単語の場所
            ElseIf Strings.Left(st, 1) = "@" Then '√の中の数
                st = st.Remove(0, 1) + "   "
                Dim sa As Integer
                sa = st.IndexOf("@")
                Dim seisuu As String
                seisuu = Strings.Left(st, sa)
                Dim suu As String
                suu = ""
                For j As Integer = 1 To seisuu.Length + 2
                    suu = suu + " "
                Next
                st = st.Remove(0, sa) + suu

                g3.DrawString(seisuu, fnt, Brushes.Black, xx + xxt + 3, yy)
                xxt = xxt + seisuu.Length * 16
                rabel = rabel + seisuu.Length '英単語の場所
            ElseIf Strings.Left(st, 1) = "&" Then '±
                g3.DrawString("+", fnt, Brushes.Black, xx + xxt + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + xxt + 3, yy + 8)
                xxt = xxt + 17
                rabel = rabel + 1 '英単語の場所
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + xxt + 3, yy)
                xxt = xxt + 12
                rabel = rabel + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + " "
                Dim sa As Integer
                sa = st.IndexOf("/") '/の位置
                Dim seisuu As String
                seisuu = Strings.Left(st, sa)  '分子
                st = st.Remove(0, sa + 1) + "   　  "
                sa = st.IndexOf("#") '#の位置
                Dim bunbo As String
                bunbo = Strings.Left(st, sa)  '分母
                st = st.Remove(0, sa) + "    　 " + Space(seisuu.Length + bunbo.Length)
                If seisuu = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + xxt, yy)
                    xxt = xxt + 15
                    rabel = rabel + 1
                ElseIf bunbo = "1" Then
                    g3.DrawString(seisuu, fnt, Brushes.Black, xx + xxt, yy)
                    xxt = xxt + seisuu.Length * 15
                    rabel = rabel + seisuu.ToString().Length
                ElseIf seisuu.ToString().Length < bunbo.ToString().Length Then
                    Dim zure As Integer
                    zure = (bunbo.ToString().Length - seisuu.ToString().Length) * 7
                    g3.DrawString(seisuu.ToString(), fnt, Brushes.Black, xx + xxt + 5 + zure, yy - 12)
                    g3.DrawString(bunbo.ToString(), fnt, Brushes.Black, xx + xxt + 5, 23 + yy - 12)
                    Dim seibunboyoko As Integer
                    seibunboyoko = (bunbo.ToString().Length) * 13 + 5
                    g3.DrawLine(pen1b, xx + xxt + 5, 25 + yy - 12, xx + xxt + seibunboyoko + 7, 25 + yy - 12)
                    xxt = xxt + seibunboyoko + 7 + 5
                    rabel = rabel + bunbo.ToString().Length + 1
                Else
                    Dim zure As Integer
                    zure = (seisuu.ToString().Length - bunbo.ToString().Length) * 7
                    g3.DrawString(seisuu.ToString(), fnt, Brushes.Black, xx + xxt + 5, yy - 12)
                    g3.DrawString(bunbo.ToString(), fnt, Brushes.Black, xx + xxt + 5 + zure, 23 + yy - 12)
                    Dim seibunboyoko As Integer
                    seibunboyoko = (seisuu.ToString().Length) * 13 + 5
                    g3.DrawLine(pen1b, xx + xxt + 5, 25 + yy - 12, xx + xxt + seibunboyoko + 7, 25 + yy - 12)
                    xxt = xxt + seibunboyoko + 7 + 5
                    rabel = rabel + seisuu.ToString().Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + xxt, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    xxt = xxt + 15
                    rabel = rabel + 1 '英単語の場所
                Else
                    xxt = xxt + 28
                    rabel = rabel + 2 '英単語の場所
                End If
            End If


            If (rabel >= su * 2) Or (xxt > 27 * su) Then  ' 改行処理

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xxt, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                Dim yobi As Integer
                yobi = xxt

                rabel = 0 '英単語の場所
                yy = yy + sx
                xxt = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub


    ''' <summary>
    ''' The 26 entries are read from Form21, so Form21 must already hold them. The sections start
    ''' 110 px apart at y = 20 to 570. Items (1)–(3) sit at x = 50, 350 and 650, and item (4) sits
    ''' 50 px lower; section 5 adds a fifth item. gyou23 adds 12 to yy, so with yy = 20 the text
    ''' starts at 19.
    ''' </summary>
    Private Sub Form23_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        For i As Integer = 1 To 26
            monkota(i) = Form21.monkota(i)
            monkotas(i) = Form21.monkotas(i)
        Next
        ' A new Bitmap starts out transparent, so the page is whitened first; the scaled and
        ' copied image then has a white background.
        g3.FillRectangle(Brushes.White, 0, 0, img3.Width, img3.Height)
        Dim yy As Integer = 20
        g3.DrawString("１．", fnt, Brushes.Black, 0, yy)
        gyou23(50, yy - 13, "(1) " + monkotas(1), 15)
        gyou23(350, yy - 13, "(2) " + monkotas(2), 15)
        gyou23(650, yy - 13, "(3) " + monkotas(3), 15)
        gyou23(50, yy - 13 + 50, "(4) " + monkotas(4), 15)

        yy = 130
        g3.DrawString("２．", fnt, Brushes.Black, 0, yy)
        gyou23(50, yy - 13, "(1) " + monkotas(5), 15)
        gyou23(350, yy - 13, "(2) " + monkotas(6), 15)
        gyou23(650, yy - 13, "(3) " + monkotas(7), 15)
        gyou23(50, yy - 13 + 50, "(4) " + monkotas(8), 15)

        yy = 240
        g3.DrawString("３．", fnt, Brushes.Black, 0, yy)
        gyou23(50, yy - 13, "(1) " + monkotas(9), 15)
        gyou23(350, yy - 13, "(2) " + monkotas(10), 15)
        gyou23(650, yy - 13, "(3) " + monkotas(11), 15)
        gyou23(50, yy - 13 + 50, "(4) " + monkotas(12), 15)

        yy = 350
        g3.DrawString("４．", fnt, Brushes.Black, 0, yy)
        gyou23(50, yy - 13, "(1) " + monkotas(13), 15)
        gyou23(350, yy - 13, "(2) " + monkotas(14), 15)
        gyou23(650, yy - 13, "(3) " + monkotas(15), 15)
        gyou23(50, yy - 13 + 50, "(4) " + monkotas(16), 15)


        yy = 460
        g3.DrawString("５．", fnt, Brushes.Black, 0, yy)
        gyou23(50, yy - 13, "(1) " + monkotas(17), 15)
        gyou23(350, yy - 13, "(2) " + monkotas(18), 15)
        gyou23(650, yy - 13, "(3) " + monkotas(19), 15)
        gyou23(50, yy - 13 + 50, "(4) " + monkotas(20), 15)
        gyou23(350, yy - 13 + 50, "(5) " + monkotas(21), 15)

        yy = 570
        g3.DrawString("６．", fnt, Brushes.Black, 0, yy)

        ' Section 6 lists five unlabelled items, one per row, 40 px apart.
        gyou23(50, yy - 13 + 40, monkotas(22), 15)
        gyou23(50, yy - 13 + 80, monkotas(23), 15)
        gyou23(50, yy - 13 + 120, monkotas(24), 15)
        gyou23(50, yy - 13 + 160, monkotas(25), 15)
        gyou23(50, yy - 13 + 200, monkotas(26), 15)

        ' After scaling, section 6 at y 570 on img3 lands at about 427 on img. Form21.kotacan is
        ' drawn next, so it covers whatever part of the scaled page falls in its 300x300 square.
        g.DrawImage(img3, 0, 0, 600, 1200)
        g.DrawImage(Form21.kotacan, 150, 450, 300, 300)

        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Releases the GDI+ bitmaps, Graphics, fonts and pens that the form created as fields.
    ''' </summary>
    Private Sub Form23_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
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
    ''' Copies only after a Yes answer. Passing True to SetDataObject keeps the image on the
    ''' clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim Result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        If Result = System.Windows.Forms.DialogResult.Yes Then
            With Me.PictureBox1
                If Not .Image Is Nothing Then     'クリップボードにコピー 
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
