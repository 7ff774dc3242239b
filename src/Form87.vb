' Shows the finished worksheet image and lets the user print it, scaled into the page margins, or
' copy it to the clipboard.
Option Explicit On
Imports System.Drawing.Printing
Public Class Form87
    ''' <summary>
    ''' The print dialog comes first, then page setup; cancelling either skips printing, and all
    ''' three objects are disposed either way.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, New PrintPageEventHandler(AddressOf pd_PrintPage)

        Dim dialog As New PrintDialog()
        dialog.Document = pd

        Dim setup As New PageSetupDialog()
        setup.Document = pd
        ' Margins are in hundredths of an inch, so page setup starts at 1.5 inches on each side.
        setup.PageSettings.Margins.Top = 150
        setup.PageSettings.Margins.Bottom = 150
        setup.PageSettings.Margins.Right = 150
        setup.PageSettings.Margins.Left = 150

        'OKボタンをクリックしたときは印刷
        If dialog.ShowDialog() = DialogResult.OK Then
            If setup.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
        setup.Dispose()
        dialog.Dispose()
        pd.Dispose()

    End Sub

    ''' <summary>
    ''' The image is stretched to fill MarginBounds, so its shape follows the page rather than the
    ''' image, and printing ends after one page.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim margin As Rectangle = e.MarginBounds
        e.Graphics.DrawImage(PictureBox1.Image, margin)
        ' マージンに合わせて描画
        ' 印刷結果を1ページのみにする
        e.HasMorePages = False
    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
