''' <summary>
''' Shows the worksheet image placed in PictureBox1 by Form61, and prints it or copies it to the
''' clipboard. Button1 attaches pd_PrintPage to a PrintDocument, asks for a printer and then for
''' page setup, and prints only if both dialogs return OK.
''' </summary>
Public Class Form62
    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        Dim pd As New System.Drawing.Printing.PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        Dim pdl As New PrintDialog()
        pdl.Document = pd
        Dim pdlp As New PageSetupDialog()
        pdlp.Document = pd
        ' Margins are in hundredths of an inch, so 150 means 1.5 inches on each side; the page
        ' setup dialog can still change them.
        pdlp.PageSettings.Margins.Top = 150
        pdlp.PageSettings.Margins.Bottom = 150
        pdlp.PageSettings.Margins.Right = 150
        pdlp.PageSettings.Margins.Left = 150
        If pdl.ShowDialog() = DialogResult.OK Then
            If pdlp.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If
        pdlp.Dispose()
        pdl.Dispose()
        pd.Dispose()


    End Sub
    ''' <summary>
    ''' Stretches the image to the margin rectangle, so the page decides its aspect ratio, and
    ''' prints exactly one page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, _
    ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        '印刷する領域の長方形を取得
        Dim r As Rectangle = e.MarginBounds

        'PictureBox1の画像を印刷
        e.Graphics.DrawImage(PictureBox1.Image, r)

        '次のページがないことを設定
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Uses the same Yes/No prompt and clipboard copy as Form61's picture boxes.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim result As DialogResult
        result = MessageBox.Show("クリックボードにコピーしますか？", _
        "", _
         MessageBoxButtons.YesNo, _
         MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If (.Image IsNot Nothing) Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
