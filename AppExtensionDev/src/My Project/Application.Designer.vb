Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.App_Extension_Dev.FrmAE
        End Sub
    End Class
End Namespace
