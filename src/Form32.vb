' Prints the sheet image held in PictureBox1. Button1 attaches pd_PrintPage to a PrintDocument,
' runs the print dialog and then the page setup dialog, and prints only if both return OK.
' pd_PrintPage draws the image over the margin area as one page, and clicking the picture offers a
' clipboard copy.
Imports System.Drawing.Printing

Public Class Form32

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim pd As New PrintDocument '()引数を省略することができる

        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        'PrintDialogを作成する
        Dim ppd As New PrintDialog
        'PrintDocumentを指定する
        ppd.Document = pd

        Dim psd As New PageSetupDialog()
        psd.Document = pd

        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on each side; the dialog's
        ' PageSettings are the document's default page settings once Document is set.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150

        If ppd.ShowDialog() = DialogResult.OK Then
            If psd.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If

        psd.Dispose()
        ppd.Dispose()
        pd.Dispose()

    End Sub

    Private Sub pd_PrintPage(ByVal sender As Object,
    ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim mgRect As Rectangle = e.MarginBounds

        ' Drawing into the margin rectangle stretches the image to fill it, so its proportions
        ' follow the page, not the image.
        e.Graphics.DrawImage(PictureBox1.Image, mgRect)

        '次のページはない
        e.HasMorePages = False

    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick

        Dim result As DialogResult =
            MessageBox.Show("クリックボードにコピーしますか？", "",
                            MessageBoxButtons.YesNo,
                            MessageBoxIcon.Information)
        If (result = DialogResult.Yes) Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub

End Class
