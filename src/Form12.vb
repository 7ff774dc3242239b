' Prints the picture box image stretched into the page margins, and copies it to the clipboard on
' click. Button1_Click wires pd_PrintPage to a new PrintDocument and shares that document with a
' print dialog and a page setup dialog.
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Public Class Form12
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim prtdoc As New PrintDocument()
        AddHandler prtdoc.PrintPage, AddressOf pd_PrintPage

        Dim prtdlg As New PrintDialog()
        prtdlg.Document = prtdoc

        Dim pgdlg As New PageSetupDialog()
        pgdlg.Document = prtdoc
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on each side.
        pgdlg.PageSettings.Margins.Top = 150
        pgdlg.PageSettings.Margins.Bottom = 150
        pgdlg.PageSettings.Margins.Right = 150
        pgdlg.PageSettings.Margins.Left = 150


        ' Print runs only if both dialogs return OK; cancelling either one skips printing.
        If prtdlg.ShowDialog() = DialogResult.OK Then
            If pgdlg.ShowDialog() = DialogResult.OK Then
                prtdoc.Print()
            End If

        End If
        pgdlg.Dispose()
        prtdlg.Dispose()
        prtdoc.Dispose()

    End Sub
    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim margins As Rectangle = e.MarginBounds
        ' The image is stretched to fill MarginBounds, so its aspect ratio is not kept.
        e.Graphics.DrawImage(PictureBox1.Image, margins)
        ' Setting this to False ends the job after one page.
        e.HasMorePages = False
    End Sub
    'マウスクリックでクリップボードにコピー
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim r As DialogResult = MessageBox.Show(
        "クリックボードにコピーしますか？", "",
        MessageBoxButtons.YesNo,
        MessageBoxIcon.Information)
        If (r = System.Windows.Forms.DialogResult.Yes) Then
            With Me.PictureBox1
                If Not (.Image Is Nothing) Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(Me.PictureBox1.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
