'AppExtsn's start (job 4) as a user starts it: AppExtsnStartUp with the install folder, and the
'load errors that Main and SetConfigProps report, each from a run of AppExtsn.exe with the token.
<TestFixture>
Public Class StartTests

    Private Shared ReadOnly Config As String = InstDir & "/AppConfig.dat"

    'The temp folder as run.sh start leaves it (README: Mono makes it under its literal name too,
    'and the copy of AppConfig.tmp is linked to its literal name).
    Private Shared Sub ResetTempFolder()
        Dim Literal As String = RunDir & "/C:\users\" & Environment.UserName & "\AppData\Local\MelriBex"
        Process.Start("rm", "-rf '" & Literal & "' '" & Literal & "\AppConfig.tmp'").WaitForExit()
        Directory.CreateDirectory(RunDir & "/C:/users/" & Environment.UserName & "/AppData/Local/MelriBex")
        Process.Start("ln", "-sf '" & Literal & "\AppConfig.tmp' '" & RunDir & "/C:/users/" & Environment.UserName & "/AppData/Local/MelriBex/AppConfig.tmp'").WaitForExit()
    End Sub

    <Test>
    Public Sub StartUp_ShowsTheWindowWithTheTrialDaysInItsCaption()
        ResetTempFolder()
        StartProgram("AppRegstn.exe", "AppExtension0").WaitForExit()
        Try
            StartProgram("AppExtsnStartUp.exe", "C:\Program Files\MelriBex\AppExtension").WaitForExit()
            Assert.That(WindowShown("30 Days Left In Trial - Application Extension - Add On", 120), [Is].True)
            Assert.That(WindowShown("Notepad Add On", 5), [Is].True)
        Finally
            StopProgram("AppExtsn.exe")
        End Try
    End Sub

    'An icon file (setting 1) that holds no icon leaves the default icon, and the window shows.
    <Test>
    Public Sub Start_WithAnIconFileThatIsNoIcon_StillShowsTheWindow()
        Dim Saved() As String = File.ReadAllLines(Config)
        Dim Lines() As String = CType(Saved.Clone(), String())
        File.WriteAllText(RunDir & "/not-an-icon.ico", "text")
        Lines(1) = RunDir & "/not-an-icon.ico"
        File.WriteAllLines(Config, Lines)
        ResetTempFolder()
        StartProgram("AppRegstn.exe", "AppExtension0").WaitForExit()
        Try
            StartProgram("AppExtsn.exe", "AESGHTUYWMYZOQUSTUVSTXVZX")
            Assert.That(WindowShown("30 Days Left In Trial - Application Extension - Add On", 120), [Is].True)
        Finally
            File.WriteAllLines(Config, Saved)
            StopProgram("AppExtsn.exe")
        End Try
    End Sub

    'Each case changes the install folder's AppConfig.dat (line, new text) and expects that title.
    <TestCase(-1, "", "App Load Error", Description:="fewer than 54 records")>
    <TestCase(2, "C:\Tools\tool.txt", "Config.dat Load Error", Description:="unsupported program type")>
    <TestCase(2, "C:\Tools\missing.exe", "Runtime Error", Description:="program path not found")>
    <TestCase(3, "default", "App Load Error", Description:="no process name")>
    Public Sub Main_ReportsAConfigThatCantBeLoaded(Line As Integer, Text As String, Title As String)
        Dim Saved() As String = File.ReadAllLines(Config)
        Dim Lines() As String = CType(Saved.Clone(), String())
        If Line < 0 Then ReDim Preserve Lines(9) Else Lines(Line) = Text
        File.WriteAllLines(Config, Lines)
        ResetTempFolder()
        Try
            Dim Dialog As Process = AnswerDialog(Title)
            Dim App As Process = StartProgram("AppExtsn.exe", "AESGHTUYWMYZOQUSTUVSTXVZX")
            AssertAnswered(Dialog, Title)
            'A missing process name is reported from SetConfigProps, and Main goes on into LoadApp.
            Assert.That(App.WaitForExit(60000), [Is].True)
        Finally
            File.WriteAllLines(Config, Saved)
            StopProgram("AppExtsn.exe")
        End Try
    End Sub

    <Test>
    Public Sub Main_WithoutTheToken_EndsWithoutAWindow()
        ResetTempFolder()
        Dim App As Process = StartProgram("AppExtsn.exe", "")
        Assert.That(App.WaitForExit(20000), [Is].True)
        Assert.That(WindowShown("Application Extension.*", 1), [Is].False)
    End Sub

    <Test>
    Public Sub CheckRegistn_RefusesAStartThatIsNotInstalled()
        Dim Dialog As Process = AnswerDialog("AppExtension Runtime Error")
        Dim App As Process = StartProgram("AppExtsn.exe", "AESGHTUYWMYZOQUSTUVSTXVZX", Home:=Path.Combine(RunDir, "empty-home"))
        AssertAnswered(Dialog, "AppExtension Runtime Error")
        Assert.That(App.WaitForExit(20000), [Is].True)
    End Sub

    <Test>
    Public Sub CheckRegistn_RefusesAnotherFolderThanProgramFilesMelriBex()
        Directory.CreateDirectory(RunDir & "/C:/Tools")
        File.Copy(InstDir & "/AppExtsn.exe", RunDir & "/C:/Tools/AppExtsn.exe", True)
        Dim Dialog As Process = AnswerDialog("Tools Installation Error")
        Dim App As Process = StartProgram("AppExtsn.exe", "AESGHTUYWMYZOQUSTUVSTXVZX", Folder:="C:\Tools")
        AssertAnswered(Dialog, "Tools Installation Error")
        Assert.That(App.WaitForExit(20000), [Is].True)
    End Sub

    <Test>
    Public Sub CheckRegistn_RefusesAStartWithoutAppRegstn()
        File.Move(InstDir & "/AppRegstn.exe", InstDir & "/AppRegstn.moved")
        Try
            Dim Dialog As Process = AnswerDialog("AppExtension Application Missing Error")
            Dim App As Process = StartProgram("AppExtsn.exe", "AESGHTUYWMYZOQUSTUVSTXVZX")
            AssertAnswered(Dialog, "AppExtension Application Missing Error")
            Assert.That(App.WaitForExit(20000), [Is].True)
        Finally
            File.Move(InstDir & "/AppRegstn.moved", InstDir & "/AppRegstn.exe")
        End Try
    End Sub

End Class
