Imports System.IO
Imports System.Threading

Public Class FrmAE

    Private Sub FrmAE_Load(sender As Object, e As EventArgs) Handles Me.Load

        Me.Visible = False

        'Calls Main Class
        MainClass.GetMain()

        If MissAppsFlag Or Not GetSaveFilePath.pFileReturned Then  'flag for missing files
            ' Closed still runs UnloadApp when only the save path failed; it skips it only when
            ' MissAppsFlag is set.
            Close()
            Return
        End If

        If LoadErrFlag Then  'flag for config load errors
            ' Returning without Close keeps the hidden form open, so the Closed handler and
            ' UnloadApp do not run yet.
            Return
        End If

        If CorruptTimerFlag Then
            Return
        End If

        If ConfigProps(48) > 5 Then
            Close()
            Return
        End If

        'if temp time still active, do not proceed
        If Not Convert.ToBoolean(ConfigProps(8)) Or Convert.ToBoolean(ConfigProps(48)) Then
            Close()
            Return
        End If

        'handles bad icon
        On Error Resume Next
        If ConfigProps(1).ToLower <> "default" Then
            Dim myfile As New FileInfo(ConfigProps(1).ToString)
            If myfile.Exists Then
                ' One icon instance is shared by the main window and the tray.
                Dim myicon As New Icon(ConfigProps(1).ToString)
                AppExtnFrm.Icon = myicon

                If ConfigProps(49) = True Then
                    NotifyIcon1.Icon = myicon
                    NotifyIcon1.Visible = True
                End If
            End If
        End If

        If Err.Number > 0 Then
            Err.Clear()
            ConfigProps(1) = "default"
        End If

        'start timer delay if TempDeadTimeStart = True And TempTimerDone = False
        'form will show allowed after temp timer done
        If Convert.ToBoolean(ConfigProps(8) = True) And Not Convert.ToBoolean(ConfigProps(48)) Then
            Call TimerDelay(2)
            AppExtnFrm.Visible = True
            AppExtnFrm.BtnLaunch.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Any attempt to show this form, including the one the message loop makes at startup, is
    ''' undone here so it stays hidden.
    ''' </summary>
    Private Sub FrmAE_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Me.Visible = False
    End Sub

    Private Sub FrmAE_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        If MissAppsFlag Then
            Return
        End If

        'App updates and shutdowns
        UnloadApp()
    End Sub

End Class
