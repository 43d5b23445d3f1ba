Namespace My

    Partial Friend Class MyApplication

        'The start: Form1 is the main form.
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SignTool.Form1
        End Sub
    End Class
End Namespace
