Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Uninstall_Dev.frmUninstall
        End Sub
    End Class
End Namespace
