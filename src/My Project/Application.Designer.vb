Namespace My
    ' The program starts with the menu Form1; closing it ends the program.
    Partial Friend Class MyApplication
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.比例反比例.Form1
        End Sub
    End Class
End Namespace
