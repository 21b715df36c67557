Imports System.IO

'What the tests share: the run folder that run.sh lays out (RUN, with its registry in HOME), the
'programs started there by their Windows paths, and the message boxes answered with xdotool.
Module TestHelpers
    Public ReadOnly RunDir As String = Environment.GetEnvironmentVariable("RUN")
    Public ReadOnly InstDir As String = RunDir & "/C:/Program Files/MelriBex/AppExtension"

    'Starts a program of the install folder (or another) as a shortcut does: mono "C:\...\exe" args.
    '(Mono splits the arguments as a Unix shell does, where a backslash escapes.)
    Function StartProgram(Exe As String, Args As String, Optional Folder As String = "C:\Program Files\MelriBex\AppExtension",
                          Optional Home As String = Nothing) As Process
        Dim psi As New ProcessStartInfo("mono", """" & Folder & "\" & Exe & """ " & Replace(Args, "\", "\\"))
        psi.UseShellExecute = False
        psi.WorkingDirectory = RunDir
        If Home IsNot Nothing Then psi.EnvironmentVariables("HOME") = Home
        Return Process.Start(psi)
    End Function

    'Stops every run of a program that a test started (Mono names them by their whole Windows path).
    Sub StopProgram(Exe As String)
        Process.Start("pkill", "-f " & Exe).WaitForExit()
    End Sub

    'Shell lines that wait up to the seconds for a window of this title and leave its id in w. The
    'search is repeated, because xdotool ends with BadWindow when a window closes while it looks.
    Function WaitForWindow(Title As String, Seconds As Integer) As String
        Return "t=" & Seconds * 5 & "; until w=$(xdotool search --onlyvisible --name '^" & Title & "$' 2>/dev/null | head -1); " &
               "[ ${w:-0} -gt 0 ] || [ $t -eq 0 ]; do t=$((t - 1)); sleep 0.2; done; [ ${w:-0} -gt 0 ]"
    End Function

    'Waits for a window of this title and answers it with the key (Return takes the default
    'button). The process ends with 0 once it has answered, and with 1 when no such window came.
    Function AnswerDialog(Title As String, Optional Key As String = "Return", Optional Seconds As Integer = 30) As Process
        Return Process.Start("sh", "-c """ & WaitForWindow(Title, Seconds) & " && sleep 0.5 && timeout 10 xdotool windowfocus --sync $w key " & Key & """")
    End Function

    Sub AssertAnswered(Dialog As Process, Title As String)
        Dialog.WaitForExit()
        Assert.That(Dialog.ExitCode, [Is].EqualTo(0), "no """ & Title & """ window was shown")
    End Sub

    'True when a window of this title shows within the seconds.
    Function WindowShown(Title As String, Seconds As Integer) As Boolean
        Dim p As Process = Process.Start("sh", "-c """ & WaitForWindow(Title, Seconds) & """")
        p.WaitForExit()
        Return p.ExitCode = 0
    End Function

    'Mono keeps a registry key in memory from a process's first read on, so what a program that a
    'test started wrote there afterwards is read in a new AppDomain.
    Function RegValue(KeyName As String, ValueName As String) As String
        Dim Setup As New AppDomainSetup With {.ApplicationBase = Path.GetDirectoryName(GetType(TestHelpers).Assembly.Location)}
        Dim Dom As AppDomain = AppDomain.CreateDomain("RegValue", Nothing, Setup)
        Dom.SetData("Key", "HKEY_CURRENT_USER\Software\MelriBex\" & KeyName)
        Dom.SetData("Value", ValueName)
        Dom.DoCallBack(AddressOf ReadRegValue)
        RegValue = CStr(Dom.GetData("Result"))
        AppDomain.Unload(Dom)
    End Function

    'Writes a registry value in a new AppDomain, to be read by a program that a test starts.
    Sub SetRegValue(KeyName As String, ValueName As String, Value As String)
        Dim Setup As New AppDomainSetup With {.ApplicationBase = Path.GetDirectoryName(GetType(TestHelpers).Assembly.Location)}
        Dim Dom As AppDomain = AppDomain.CreateDomain("SetRegValue", Nothing, Setup)
        Dom.SetData("Key", "HKEY_CURRENT_USER\Software\MelriBex\" & KeyName)
        Dom.SetData("Value", ValueName)
        Dom.SetData("Result", Value)
        Dom.DoCallBack(AddressOf WriteRegValue)
        AppDomain.Unload(Dom)
    End Sub

    Private Sub WriteRegValue()
        Dim d As AppDomain = AppDomain.CurrentDomain
        Microsoft.Win32.Registry.SetValue(CStr(d.GetData("Key")), CStr(d.GetData("Value")), CStr(d.GetData("Result")))
    End Sub

    Private Sub ReadRegValue()
        Dim d As AppDomain = AppDomain.CurrentDomain
        d.SetData("Result", Microsoft.Win32.Registry.GetValue(CStr(d.GetData("Key")), CStr(d.GetData("Value")), Nothing))
    End Sub
End Module
