''' <summary>
''' The menu: each button shows the default instance of its section form, which the print and
''' answer sheets read.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Show is called on the default instance each time, so a second click on an open section only
    ''' shows the same window and keeps its problems; once that window is closed, the next access
    ''' creates a new form with fresh state.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Form11.Show()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form21.Show()
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Form31.Show()
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Form41.Show()
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Form51.Show()
    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Form61.Show()
    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Form71.Show()
    End Sub
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Form81.Show()
    End Sub
    ''' <summary>
    ''' Menu button 9 opens section 9, whose form is Form86, and button 10 opens Form91, so form
    ''' numbers stop following the buttons after section 8.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Form86.Show()
    End Sub
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Form91.Show()
    End Sub
End Class
