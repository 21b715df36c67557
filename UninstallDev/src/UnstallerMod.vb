' Removes the registry subkeys that tools keep under HKCU Software\MelriBex, plus a settings ini
' file for Web Links or All, and reports the result in message boxes. Main takes the target either
' from the command-line argument, with no confirmation, or from the selection in
' frmUninstall.AppList after a Yes/No prompt. It then calls Uninstall, which runs DelRegKey as a
' check pass, a delete and a cleanup pass that removes the empty parent key. The passes share
' state through the module fields RegApp, strMsgApp and NoRegFlag. Failures do not throw out of
' Main: its On Error Resume Next absorbs them, and Err.Number is read afterwards to choose the
' message.
Imports System.IO
Imports System.Diagnostics
Imports System.Threading
Imports System.Reflection
Imports System.Environment

Module UnstallerMod
    ''' <summary>
    ''' RegApp holds the registry subkey name, strMsgApp a copy of it tested against "All", and
    ''' strFullName the display name used for command-line runs.
    ''' </summary>
    Public RegApp As String, ReturnMsg As Object, strMsg, strMsgApp, strFullName As String
    ''' <summary>
    ''' Only DelRegKey's check pass assigns this, and only to True; nothing in this module sets it
    ''' back to False.
    ''' </summary>
    Public NoRegFlag As Boolean


    Sub Main()
        ' Exceptions raised inside Uninstall and DelRegKey also land here, so Main continues at
        ' its next statement and the Err.Number test after Uninstall detects them.
        On Error Resume Next
        ' Command() returns the whole argument string, so any non-empty argument selects silent
        ' mode with no confirmation prompt.
        If Command() <> "" Then
            RegApp = Command()
            strMsgApp = RegApp
            ' These are substring tests run in order, and the last match wins: "ClearAllEventLogs"
            ' first sets "All" and is then overwritten, and "RegSRSV" matches RegSR before
            ' RegSRSV. A name that contains another name must stay below it.
            If InStr(1, RegApp, "All") >= 1 Then strFullName = "All"
            If InStr(1, RegApp, "APIThread") >= 1 Then strFullName = "API Thread"
            If InStr(1, RegApp, "AppExtension") >= 1 Then strFullName = "Application Extension"
            If InStr(1, RegApp, "ClearAllEventLogs") >= 1 Then strFullName = "Clear All Event Logs"
            If InStr(1, RegApp, "CMDThread") >= 1 Then strFullName = "Open & Save Dialog"
            If InStr(1, RegApp, "ESTranslator") >= 1 Then strFullName = "Embedded Syntax Translator"
            If InStr(1, RegApp, "Hello Web EXE") >= 1 Then strFullName = "Hello Web EXE"
            If InStr(1, RegApp, "Hello Web MSI") >= 1 Then strFullName = "Hello Web MSI"
            If InStr(1, RegApp, "RegSR") >= 1 Then strFullName = "Registry Search & Removal"
            If InStr(1, RegApp, "RegSRSV") >= 1 Then strFullName = "Registry Search & Removal Service"
            If InStr(1, RegApp, "RGBDCPalette") >= 1 Then strFullName = "RGB Dynamic Color Palette"
            If InStr(1, RegApp, "SGBPlan") >= 1 Then strFullName = "SG Business Plan"
            If InStr(1, RegApp, "VTSCmd") >= 1 Then strFullName = "Virus Threat Scan"
            If InStr(1, RegApp, "VisualPWSDemo") >= 1 Then strFullName = "Visual Powershell Demo"
            If InStr(1, RegApp, "WebLinks") >= 1 Then strFullName = "Web Links"
        Else
            ' The same ordering rule applies here: "Clear All Event Logs" contains "All" and
            ' "Registry Search & Removal Service" contains "Registry Search & Removal". If nothing
            ' matches, RegApp keeps its earlier value.
            If InStr(1, frmUninstall.AppList.Text, "All") >= 1 Then RegApp = "All"
            If InStr(1, frmUninstall.AppList.Text, "API Thread") >= 1 Then RegApp = "APIThread"
            If InStr(1, frmUninstall.AppList.Text, "Application Extension") >= 1 Then RegApp = "AppExtension"
            If InStr(1, frmUninstall.AppList.Text, "Clear All Event Logs") >= 1 Then RegApp = "ClearAllEventLogs"
            If InStr(1, frmUninstall.AppList.Text, "Open & Save Dialog") >= 1 Then RegApp = "CMDThread"
            If InStr(1, frmUninstall.AppList.Text, "Embedded Syntax Translator") >= 1 Then RegApp = "ESTranslator"
            If InStr(1, frmUninstall.AppList.Text, "Hello Web EXE") >= 1 Then RegApp = "Hello Web EXE"
            If InStr(1, frmUninstall.AppList.Text, "Hello Web MSI") >= 1 Then RegApp = "Hello Web MSI"
            If InStr(1, frmUninstall.AppList.Text, "Registry Search & Removal") >= 1 Then RegApp = "RegSR"
            If InStr(1, frmUninstall.AppList.Text, "Registry Search & Removal Service") >= 1 Then RegApp = "RegSRSV"
            If InStr(1, frmUninstall.AppList.Text, "RGB Dynamic Color Palette") >= 1 Then RegApp = "RGBDCPalette"
            If InStr(1, frmUninstall.AppList.Text, "SG Business Plan") >= 1 Then RegApp = "SGBPlan"
            If InStr(1, frmUninstall.AppList.Text, "Virus Threat Scan") >= 1 Then RegApp = "VTSCmd"
            If InStr(1, frmUninstall.AppList.Text, "Visual Powershell Demo") >= 1 Then RegApp = "Visual Powershell Demo"
            If InStr(1, frmUninstall.AppList.Text, "Web Links") >= 1 Then RegApp = "Web Links"
            strMsgApp = RegApp

            ' Answering No returns before any file or registry key is touched.
            If strMsgApp <> "All" Then strMsg = "Are you sure you delete" & vbLf & vbLf & frmUninstall.AppList.Text & "?"
            If strMsgApp = "All" Then strMsg = "Are you sure you delete " & strMsgApp & " applications?"
            ReturnMsg = MsgBox(strMsg, vbYesNo, "Confirm Uninstall")
            If ReturnMsg = vbNo Then
                Return
            End If
            frmUninstall.BtnCancel.Text = "&Exit"
            If Err.Number > 0 Then Err.Clear()
        End If
        If RegApp = "Web Links" Or RegApp = "All" Then
            ' Any failure deleting the file is cleared on the next statement, so it is not
            ' reported as an uninstall failure.
            If File.Exists("C:\ProgramData\Temp\WebLinkSettings.ini") Then File.Delete("C:\ProgramData\Temp\WebLinkSettings.ini")
        End If
        If Err.Number > 0 Then Err.Clear()
        ' Err is cleared just before this call, so a non-zero Err.Number afterwards can only come
        ' from Uninstall.
        Uninstall()
        If Command() <> "" Then
            strMsg = strFullName
        Else
            strMsg = frmUninstall.AppList.Text
        End If
        If Err.Number > 0 Then
            Err.Clear()
            If strMsgApp <> "All" Then strMsg = strMsg & vbLf & vbLf & "was not sucessfully uninstalled." & vbLf & "Check folder permissions, log off" & vbLf & "back on or reboot computer."
            ' For "All" the failure text replaces strMsg entirely instead of being appended to the
            ' name.
            If strMsgApp = "All" Then strMsg = "All applications were" & " not sucessfully" & vbLf & "uninstalled. Check folder permissions," & vbLf & "log off and back on or reboot computer."
            ReturnMsg = MsgBox(strMsg, vbCritical, "Uninstall Not Completed")
        Else
            ' NoRegFlag is set by the CheckReg pass in Uninstall when the tool's subkey is not
            ' under Software\MelriBex.
            If NoRegFlag = True Then strMsg = strMsg & vbLf & vbLf & "was not uninstalled. Check Current" & vbLf & "user registry Software\MelriBex Key." & vbLf & "Registry key may not exist."
            If strMsgApp <> "All" And NoRegFlag = False Then strMsg = strMsg & vbLf & vbLf & "was sucessfully uninstalled."
            ' This assignment comes last, so for "All" it also replaces any NoRegFlag text.
            If strMsgApp = "All" Then strMsg = "All applications were" & vbLf & "sucessfully uninstalled."
            ReturnMsg = MsgBox(strMsg, vbInformation, "Uninstall Complete")
        End If
    End Sub

    ''' <summary>
    ''' For a single tool there are three steps. First it confirms the subkey exists, then deletes
    ''' it, then calls DelRegKey on the now-missing key so the empty MelriBex parent gets removed.
    ''' "All" deletes every subkey and then the parent.
    ''' </summary>
    Sub Uninstall()
        If strMsgApp = "All" Then
            DelRegKey(True, False, False)
        Else
            If strMsgApp <> "All" Then
                DelRegKey(True, True, False)
                ' RegistryKey.DeleteSubKey(name) throws when the subkey is missing, so the delete
                ' runs only when the check pass found it.
                If NoRegFlag = False Then
                    My.Computer.Registry.CurrentUser.DeleteSubKey("SOFTWARE\MelriBex\" & RegApp)
                End If
                ' The tool key is gone by now, so DelRegKey takes its missing-key branch and can
                ' delete MelriBex once it has no subkeys left.
                DelRegKey(False, False, False)
            End If
        End If
    End Sub


    ''' <summary>
    ''' ProcessName has no ".exe" extension, so callers pass the bare name; every process with that
    ''' exact name is killed.
    ''' </summary>
    Sub StopProcess(GetProcessName As String)
        Dim myProc As Process
        Dim ProcessList() As Process = System.Diagnostics.Process.GetProcesses()
        For Each myProc In ProcessList
            If myProc.ProcessName = GetProcessName Then
                myProc.Kill()
            End If
        Next
    End Sub

    ''' <summary>
    ''' AllKeysFlag opens Software\MelriBex instead of the tool's key. CheckReg only looks for RegApp
    ''' and sets NoRegFlag. ComboListFlag fills AppList from the subkey names and deletes nothing.
    ''' </summary>
    Sub DelRegKey(AllKeysFlag As Boolean, CheckReg As Boolean, ComboListFlag As Boolean)
        Dim RegKey, RegKeySub As String
        Dim RegKeyFlag, Cnt As Integer
        ' This reads the 64-bit registry view of HKCU regardless of the process's bitness.
        Dim rkBase As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry64)
        Dim rkRegKey As Microsoft.Win32.RegistryKey
        Dim rkMelriBex As Microsoft.Win32.RegistryKey
        If AllKeysFlag = False Then
            RegKey = "Software\MelriBex\" & RegApp
        Else
            RegKey = "Software\MelriBex"
        End If
        If rkBase Is Nothing Then Return
        ' OpenSubKey returns Nothing for a missing key and opens it read-only; deletions go
        ' through My.Computer.Registry instead.
        rkRegKey = rkBase.OpenSubKey(RegKey)
        rkMelriBex = rkBase.OpenSubKey("Software\MelriBex")
        If rkRegKey Is Nothing Then
            If ComboListFlag = False Then
                ' An empty AppList means nothing is left to remove, so the form shows a
                ' placeholder and disables the Uninstall button.
                Cnt = frmUninstall.AppList.Items.Count
                If Cnt = 0 Then
                    frmUninstall.AppList.Text = "No Applications Installed"
                    frmUninstall.BtnUninstall.Enabled = False
                Else
                    ' No tool subkeys are left, so the MelriBex key itself is deleted.
                    If rkMelriBex.SubKeyCount = 0 Then
                        My.Computer.Registry.CurrentUser.DeleteSubKey("SOFTWARE\MelriBex")
                    End If
                End If
            End If
        Else
            RegKeyFlag = 0
            ' GetSubKeyNames returns an array, so deleting keys inside this loop does not disturb
            ' the iteration.
            For Each RegKeySub In rkRegKey.GetSubKeyNames
                If AllKeysFlag = True And CheckReg = False And ComboListFlag = False Then
                    My.Computer.Registry.CurrentUser.DeleteSubKey("SOFTWARE\MelriBex\" & RegKeySub)
                End If
                ' Subkey names not listed here are ignored, and the display names match the ones
                ' Main maps back to subkey names.
                If ComboListFlag = True Then
                    If RegKeySub = "APIThread" Then frmUninstall.AppList.Items.Add("API Thread")
                    If RegKeySub = "AppExtension" Then frmUninstall.AppList.Items.Add("Application Extension")
                    If RegKeySub = "ClearAllEventLogs" Then frmUninstall.AppList.Items.Add("Clear All Event Logs")
                    If RegKeySub = "CMDThread" Then frmUninstall.AppList.Items.Add("Open & Save Dialog")
                    If RegKeySub = "ESTranslator" Then frmUninstall.AppList.Items.Add("Embedded Syntax Translator")
                    If RegKeySub = "Hello Web EXE" Then frmUninstall.AppList.Items.Add("Hello Web EXE")
                    If RegKeySub = "Hello Web MSI" Then frmUninstall.AppList.Items.Add("Hello Web MSI")
                    If RegKeySub = "RegSR" Then frmUninstall.AppList.Items.Add("Registry Search & Removal")
                    If RegKeySub = "RegSRSV" Then frmUninstall.AppList.Items.Add("Registry Search & Removal Service")
                    If RegKeySub = "RGBDCPalette" Then frmUninstall.AppList.Items.Add("RGB Dynamic Color Palette")
                    If RegKeySub = "SGBPlan" Then frmUninstall.AppList.Items.Add("SG Business Plan")
                    If RegKeySub = "VTSCmd" Then frmUninstall.AppList.Items.Add("Virus Threat Scan")
                    If RegKeySub = "Visual Powershell Demo" Then frmUninstall.AppList.Items.Add("Visual Powershell Demo")
                    If RegKeySub = "Web Links" Then frmUninstall.AppList.Items.Add("Web Links")
                Else
                    ' The check pass stops at the first exact match with RegApp.
                    If RegKeySub = RegApp And CheckReg = True Then
                        RegKeyFlag = 1
                        Exit For
                    End If
                End If
            Next
            ' Filling the list must never delete anything, so this mode leaves before the delete
            ' logic.
            If ComboListFlag = True Then Return

            If CheckReg = True Then
                If RegKeyFlag = 0 Then
                    NoRegFlag = True
                End If
            Else
                ' RegKeyFlag is set to 1 only in the check pass, so here the last clause reduces
                ' to NoRegFlag = False. DeleteSubKey throws if MelriBex still has subkeys, and in
                ' "All" mode the loop has already emptied it.
                If rkMelriBex.SubKeyCount = 0 Or AllKeysFlag = True Or (RegKeyFlag = 0 And NoRegFlag = False) Then
                    My.Computer.Registry.CurrentUser.DeleteSubKey("SOFTWARE\MelriBex")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The private constructor prevents instances; GetMain runs the whole of Main and returns True
    ''' whatever the outcome, which is reported only through message boxes.
    ''' </summary>
    Class MainClass
        Private Sub New()
        End Sub

        Public Shared Function GetMain() As Boolean
            Main()
            Return True
        End Function
    End Class
End Module
