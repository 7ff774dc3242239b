''' <summary>
''' Prints the image in PictureBox1 as one page, or copies that image to the clipboard when the
''' picture is clicked. Button1 wires pd_PrintPage to a new PrintDocument and shares that document
''' with both dialogs.
''' </summary>
Public Class Form72
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New Printing.PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim pdlg As New PrintDialog
        pdlg.Document = pd
        Dim sdlg As New PageSetupDialog

        sdlg.Document = pd

        ' Margins are in hundredths of an inch, so each margin is 1.5 inches.
        sdlg.PageSettings.Margins.Top = 150
        sdlg.PageSettings.Margins.Bottom = 150
        sdlg.PageSettings.Margins.Right = 150
        sdlg.PageSettings.Margins.Left = 150

        ' Printing happens only when both the print dialog and the page setup dialog return OK.
        If pdlg.ShowDialog() = DialogResult.OK Then
            If sdlg.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
        sdlg.Dispose()
        pdlg.Dispose()
        pd.Dispose()
    End Sub

    Private Sub pd_PrintPage(ByVal sender As Object, _
                             ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim ps As System.Drawing.Rectangle = e.MarginBounds

        ' The image is stretched to fill the margin bounds, so its aspect ratio follows the page.
        e.Graphics.DrawImage(PictureBox1.Image, ps)
        ' The whole image fits one page, so printing stops here.
        e.HasMorePages = False

    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim res As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Information)

        If res = DialogResult.Yes Then
            With PictureBox1
                'PictureBox1の画像をクリップボードにコピーする
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub

End Class
