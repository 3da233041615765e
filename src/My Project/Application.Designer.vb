Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PririVio.Form1
        End Sub
    End Class
End Namespace
