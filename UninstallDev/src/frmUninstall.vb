''' <summary>
''' Gives the uninstaller its window. Without a command-line argument, loading fills AppList from
''' the registry subkeys through GetAppList. Each Uninstall click runs the module's Main and then
''' rebuilds the list, so removed tools drop out. With an argument, Main runs once and the form
''' closes before it is shown.
''' </summary>
Public Class frmUninstall

    Private Sub frmUninstall_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Uninstall from the command line without the window.
        If Command() <> "" Then
            MainClass.GetMain()
            ' Closing inside Load ends the form before it appears, and Return keeps GetAppList
            ' from filling a list nobody will see.
            Close()
            Return
        End If

        GetAppList()
    End Sub

    'Fill the list from the installed Software\MelriBex keys.
    Friend Sub GetAppList()
        AppList.Items.Clear()
        ' With ComboListFlag True, DelRegKey only adds display names for subkeys it knows. An
        ' unknown subkey adds nothing, so the count can be 0 while the key still has children.
        DelRegKey(True, False, True)
        If AppList.Items.Count > 0 Then
            ' All goes last, after the tool names, so index 0 selects the first tool and not All.
            AppList.Items.Add("All")
            AppList.SelectedIndex = 0
        Else
            AppList.Text = "No Applications Installed"
            BtnUninstall.Enabled = False
        End If
    End Sub

    Private Sub BtnUninstall_Click(sender As Object, e As EventArgs) Handles BtnUninstall.Click
        ' Main takes the tool from AppList.Text, so the selection must be set before this call.
        ' GetAppList afterwards clears the list and refills it from whatever keys remain.
        MainClass.GetMain()
        GetAppList()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Close()
    End Sub

End Class
