Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Extract_3.Form_main
        End Sub
    End Class
End Namespace
