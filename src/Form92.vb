' Shows the assembled worksheet image in PictureBox1 and lets the user print it or copy it to the
' clipboard. Button1 hooks pd_PrintPage to a new PrintDocument and prints only after both the
' printer dialog and the page-setup dialog return OK. pd_PrintPage then stretches the image over
' the margin area as a single page.
Imports System.Drawing.Printing

Public Class Form92

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim DocPrnt As New PrintDocument
        Dim dlgPrnt As New PrintDialog
        Dim dlgSetup As New PageSetupDialog


        ' プリンターとページの設定のイベント処理
        ' （開始ボタンが押されたときの処理）
        AddHandler DocPrnt.PrintPage, AddressOf pd_PrintPage

        ' ドキュメントオブジェクトの設定
        dlgPrnt.Document = DocPrnt
        dlgSetup.Document = DocPrnt

        ' Margins are in hundredths of an inch, so 150 gives 1.5 inches on each side before the
        ' page-setup dialog opens.
        dlgSetup.PageSettings.Margins.Top = 150
        dlgSetup.PageSettings.Margins.Bottom = 150
        dlgSetup.PageSettings.Margins.Right = 150
        dlgSetup.PageSettings.Margins.Left = 150

        ' プリンタを選択
        If dlgPrnt.ShowDialog() = DialogResult.OK Then
            ' ページの設定
            If dlgSetup.ShowDialog() = DialogResult.OK Then
                ' 印刷開始
                DocPrnt.Print()
            End If
        End If
        ' Released whether or not printing happened.
        dlgSetup.Dispose()
        dlgPrnt.Dispose()
        DocPrnt.Dispose()
    End Sub

    'イベントハンドラ：PrintPageイベント
    Private Sub pd_PrintPage(ByVal sender As Object, _
                             ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' ページの描画可能域の大きさの領域を取得する
        Dim rect As Rectangle = e.MarginBounds

        ' Drawing into the rectangle stretches the image to fill the margin area, so its
        ' proportions follow the page.
        e.Graphics.DrawImage(PictureBox1.Image, rect)

        ' PrintPageイベントの発生を繰り返さない
        e.HasMorePages = False

    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim res As DialogResult

        res = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If res = DialogResult.Yes Then
            With PictureBox1
                ' True keeps the image on the clipboard after the program exits.
                If Not .Image Is Nothing Then Clipboard.SetDataObject(.Image, True)
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
