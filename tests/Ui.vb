<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's windows as a user does: from the menu, by the names of their controls.
''' </summary>
Module Ui
    Function Open(menuButton As Integer, name As String) As Form
        Dim menu As New Form1()
        menu.Show()
        Click(menu, "Button" & menuButton)
        menu.Close()
        Dim f As Form = Application.OpenForms(name)
        Assert.NotNull(f)
        Return f
    End Function

    Sub Click(f As Form, name As String)
        CType(f.Controls.Find(name, True)(0), Button).PerformClick()
    End Sub

    Function Opened(name As String) As Form
        Return Application.OpenForms(name)
    End Function

    Function Picture(f As Form, name As String) As Bitmap
        Return CType(CType(f.Controls.Find(name, True)(0), PictureBox).Image, Bitmap)
    End Function

    Function Dark(b As Bitmap, x As Double, y As Double) As Boolean
        Dim c As Color = b.GetPixel(CInt(x), CInt(y))
        Return c.A > 0 AndAlso c.GetBrightness() < 0.5
    End Function

    ''' <summary>
    ''' True when no pixel of a 3 px lattice outside the rectangle skip is drawn: all are white
    ''' or transparent.
    ''' </summary>
    Function Blank(b As Bitmap, Optional skip As Rectangle = Nothing) As Boolean
        If b Is Nothing Then Return True
        For x = 0 To b.Width - 1 Step 3
            For y = 0 To b.Height - 1 Step 3
                Dim c As Color = b.GetPixel(x, y)
                If c.A > 0 AndAlso Not skip.Contains(x, y) AndAlso c.GetBrightness() < 0.9 Then Return False
            Next
        Next
        Return True
    End Function
End Module
