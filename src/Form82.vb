' Prints the picture box image scaled to the page margins, and offers to copy that image to the
' clipboard when it is clicked. The button handler shares one PrintDocument between both dialogs,
' so the printer and page settings chosen there reach pd_PrintPage, which draws a single page.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.WindowsRuntime
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class Form82
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        Dim pdialog As New PrintDialog
        pdialog.Document = pd

        Dim setup As New PageSetupDialog
        setup.Document = pd
        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches per side unless the user
        ' changes them.
        setup.PageSettings.Margins.Top = 150
        setup.PageSettings.Margins.Bottom = 150
        setup.PageSettings.Margins.Right = 150
        setup.PageSettings.Margins.Left = 150

        If pdialog.ShowDialog() = DialogResult.OK Then
            If setup.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
        setup.Dispose()
        pdialog.Dispose()
        pd.Dispose()
    End Sub

    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim bounds As Rectangle = e.MarginBounds
        ' The image is stretched to fill the margin rectangle, so its aspect ratio is not kept.
        e.Graphics.DrawImage(PictureBox1.Image, bounds)
        e.HasMorePages = False
    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim result = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        Select Case result
            Case DialogResult.Yes
                With PictureBox1
                    If .Image IsNot Nothing Then
                        ' Passing True keeps the image on the clipboard after the application
                        ' exits.
                        Clipboard.SetDataObject(.Image, True)
                    End If
                End With
                MessageBox.Show("クリックボードにコピーしました。")
        End Select
    End Sub
End Class
