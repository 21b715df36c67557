Imports App_Extension_Dev.AppExtnMod
Imports App_Extension_Dev

'Run, Aux and Exit (jobs 5, 6, 7) through the module's own code, with AeTestApp.exe (the Notepad
'stand-in under another name) as the configured program.
<TestFixture>
Public Class RunTests

    ''' <summary>
    ''' A copy of the System32 notepad.exe under a name no other process uses. The tests can then
    ''' find and kill only their own instances by name.
    ''' </summary>
    Private Shared ReadOnly TestApp As String = RunDir & "/AeTestApp.exe"
    ''' <summary>
    ''' A Windows-style local app-data folder laid out below RunDir. The Aux tests look there for
    ''' GetActiveProcess.ps1.
    ''' </summary>
    Private Shared ReadOnly TempDir As String = RunDir & "/C:/users/" & Environment.UserName & "/AppData/Local/MelriBex"

    <OneTimeSetUp>
    Public Sub CopyTestApp()
        ' Overwrite True lets the copy repeat on every run.
        File.Copy(RunDir & "/System32/notepad.exe", TestApp, True)
    End Sub

    <SetUp>
    Public Sub LoadTestAppConfig()
        ' Kills leftovers first, so counts of AeTestApp processes start at zero.
        StopTestApps()
        Directory.CreateDirectory(TempDir)
        ' Resets module flags an earlier test may have changed. Setting 2 is the program path and
        ' setting 3 its process name.
        DiffNameFlag = False : GetAux = False
        LoadConfig(2, TestApp, 3, "AeTestApp.exe")
        SetConfigProps()
        ' Aux and Exit start disabled, so a test can see Run enable them.
        AppExtnFrm.BtnAux.Enabled = False : AppExtnFrm.BtnExit.Enabled = False
    End Sub

    <TearDown>
    Public Sub StopTestApps()
        For Each p As Process In TestApps()
            p.Kill()
            ' Waiting for exit keeps a dying instance out of the next test's process count.
            p.WaitForExit()
        Next
    End Sub

    Private Shared Function TestApps() As Process()
        ' GetProcessesByName takes the name without .exe.
        Return Process.GetProcessesByName("AeTestApp")
    End Function

    <Test>
    Public Sub Run_StartsTheProgram_EnablesAuxAndExit_AndRefusesASecondRun()
        LaunchAppExtn()

        ' Exactly one instance runs, and its id is the one the module saved in SaveActProcess.
        Assert.That(TestApps().Select(Function(p) CLng(p.Id)), [Is].EqualTo({SaveActProcess}))
        Assert.That(AppExtnFrm.BtnAux.Enabled And AppExtnFrm.BtnExit.Enabled, [Is].True)
        Assert.That(AppExtnFrm.PBar.Visible, [Is].False)

        Dim Dialog As Process = AnswerDialog("Application Extension Active Status")
        ' A second Run while the first is active shows the Active Status box and starts nothing,
        ' so the count stays 1.
        LaunchAppExtn()
        AssertAnswered(Dialog, "Application Extension Active Status")
        Assert.That(TestApps().Length, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub Run_GivesUpAfter60Seconds_WhenTheProcessNameNeverAppears()
        ' A name that never appears makes Run wait its full 60 seconds, so the watcher is given
        ' 90.
        ConfigProps(3) = "NeverThere.exe"
        Dim Dialog As Process = AnswerDialog("Runtime Startup Error", Seconds:=90)
        LaunchAppExtn()
        AssertAnswered(Dialog, "Runtime Startup Error")
        ' GetActProcess stays 0 when no process was found.
        Assert.That(GetActProcess, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub Run_WithSetting51_ClosesTheLauncherOnceTheProgramRuns()
        Dim Saved As String = SetSGPath
        ' Setting 51 removes the temp folder, so a throwaway folder replaces SetSGPath here and
        ' Finally restores it.
        SetSGPath = Path.Combine(RunDir, "temp51")
        Directory.CreateDirectory(SetSGPath)
        ConfigProps(51) = True
        Try
            LaunchAppExtn()
            Assert.That(SaveActProcess, [Is].GreaterThan(0))
            Assert.That(Directory.Exists(SetSGPath), [Is].False)
            ' With setting 51, the launcher closes once the program runs, so Exit is never
            ' enabled.
            Assert.That(AppExtnFrm.BtnExit.Enabled, [Is].False)
        Finally
            SetSGPath = Saved
        End Try
    End Sub

    <Test>
    Public Sub Aux_WritesTheScriptAndHandsThePowerShellStandInTheProcessId()
        LaunchAppExtn()
        ' Deleting the script first proves Aux writes it anew.
        File.Delete(TempDir & "/GetActiveProcess.ps1")
        AppExtnFrm.BtnAux.Enabled = False

        AuxBtnClick(SetSGPath & "\GetActiveProcess.ps1")

        Dim Log As String = File.ReadAllText(Environment.GetEnvironmentVariable("HOME") & "/stubs.log")
        ' The PowerShell recorder logs the command lower-cased, so the expected folder and script
        ' name are lower-cased too.
        Assert.That(Log, Does.Contain("-NoExit -Command cd c:\users\" & Environment.UserName.ToLower & "\appdata\local\melribex"))
        Assert.That(Log, Does.Contain("./getactiveprocess.ps1 " & SaveActProcess))
        Assert.That(File.ReadAllLines(TempDir & "/GetActiveProcess.ps1"), Has.Member("Show-Process((Get-Process -Id $Process))"))
        ' Aux ends enabled even though the test disabled it before the call.
        Assert.That(AppExtnFrm.BtnAux.Enabled, [Is].True)
    End Sub

    <Test>
    Public Sub Aux_SaysSoWhenTheProgramHasBeenClosed()
        LaunchAppExtn()
        StopTestApps()
        ' With the program killed, Aux reports through the Get Tray Application box.
        Dim Dialog As Process = AnswerDialog("Get Tray Application")
        AuxBtnClick(SetSGPath & "\GetActiveProcess.ps1")
        AssertAnswered(Dialog, "Get Tray Application")
    End Sub

    <Test>
    Public Sub Aux_InTrayMode_RunsTheProgramAgain()
        LaunchAppExtn()
        ' Setting 49 True makes Aux start a second instance of the program instead of running the
        ' script.
        ConfigProps(49) = True
        AuxBtnClick(SetSGPath & "\GetActiveProcess.ps1")
        Assert.That(TestApps().Length, [Is].EqualTo(2))
    End Sub

    'With the ps interface, Exit stops the PowerShell consoles that the module started and no other.
    <Test>
    Public Sub Exit_StopsTheLaunchedInstanceAndItsPowerShellOnly_AndRemovesTheTempFolder()
        ' An instance not started through the module. Exit must leave it running.
        Process.Start(TestApp)
        ' A copy named powershell.exe gives two consoles. Only OwnPS's id goes into PSProcIds, the
        ' set that Exit stops.
        File.Copy(TestApp, RunDir & "/powershell.exe", True)
        Dim OtherPS As Process = Process.Start(RunDir & "/powershell.exe")
        Dim OwnPS As Process = Process.Start(RunDir & "/powershell.exe")
        Regstrn_API_NetFramework.PSProcIds.Add(OwnPS.Id)
        System.Threading.Thread.Sleep(1000)
        Dim Other As Process = TestApps().Single()
        Dim Saved As String = SetSGPath
        SetSGPath = Path.Combine(RunDir, "temp-exit")
        Directory.CreateDirectory(SetSGPath)
        File.WriteAllText(SetSGPath & "/AppConfig.tmp", "")
        Try
            ' Setting 50 True and the ps interface make Exit stop the recorded PowerShell
            ' processes too.
            ConfigProps(50) = True
            ConfigProps(52) = "ps"
            ' SaveActProcess is set directly so UnloadApp targets this instance and not Other.
            SaveActProcess = Process.Start(TestApp).Id
            System.Threading.Thread.Sleep(1000)

            ' After UnloadApp and FrmsUnload, the launched instance and OwnPS should be gone,
            ' Other and OtherPS still running, and the temp folder removed.
            UnloadApp()
            FrmsUnload()

            Assert.That(TestApps().Select(Function(p) p.Id), [Is].EqualTo({Other.Id}))
            Assert.That(OwnPS.WaitForExit(5000), [Is].True)
            Assert.That(OtherPS.HasExited, [Is].False)
            Assert.That(Directory.Exists(SetSGPath), [Is].False)
        Finally
            SetSGPath = Saved
            ' OtherPS is killed here only if Exit left it running, as expected.
            If Not OtherPS.HasExited Then OtherPS.Kill()
        End Try
    End Sub

    'The ps interface runs a script from its folder: cd "folder" then ./"script" (Mono's Shell
    'splits the quotes off as a Unix shell does).
    <Test>
    Public Sub Run_WithThePsInterface_RunsTheScriptWhoseNameHoldsASpace()
        File.Delete(Environment.GetEnvironmentVariable("HOME") & "/stubs.log")
        ' Both the folder and the file name hold a space. The ps interface with a hidden window
        ' runs the script.
        Regstrn_API_NetFramework.AppShellStartupRev1(True, "C:\My Scripts\my go.ps1", "", "ps", AppWinStyle.Hide)
        System.Threading.Thread.Sleep(1500)
        Dim Log As String = File.ReadAllText(Environment.GetEnvironmentVariable("HOME") & "/stubs.log")
        ' For cd, the spaced folder part is single-quoted. The script is then run as ./ followed
        ' by its name, all lower-cased in the log.
        Assert.That(Log, Does.Contain("-command cd c:\'my scripts'"))
        Assert.That(Log, Does.Contain("./my go.ps1"))
    End Sub

    'Setting 2, setting 3, and the program path and arguments that Run takes from them.
    <TestCase("C:\T\tool.exe -a 1", "tool.exe", "C:\T\tool.exe", "-a 1")>
    <TestCase("C:\T\run.bat /q", "cmd.exe", "C:\T\run.bat", "/q")>
    <TestCase("C:\T\a.cmd x", "cmd.exe", "C:\T\a.cmd", "x")>
    <TestCase("C:\T\go.ps1 -n 2", "powershell.exe", "C:\T\go.ps1", "-n 2")>
    Public Sub GetArgs_SplitsAtTheFirstKnownExtension(Program As String, Process As String, AppPathWanted As String, Args As String)
        ' GetArgs splits setting 2 right after the first known extension. "C:\T\run.bat /q" gives
        ' the path C:\T\run.bat and the arguments /q.
        LoadConfig(2, Program, 3, Process)
        GetArgs()
        Assert.That(AppPath, [Is].EqualTo(AppPathWanted))
        Assert.That(strGetArgs, [Is].EqualTo(Args))
    End Sub

    <Test>
    Public Sub GetArgs_RefusesAScreenSaverPath()
        LoadConfig(2, "C:\T\saver.scr /s", 3, "saver.scr")
        ' A .scr program is refused with the Startup Error box.
        Dim Dialog As Process = AnswerDialog("Extended Application Startup Error")
        GetArgs()
        AssertAnswered(Dialog, "Extended Application Startup Error")
    End Sub

    <Test>
    Public Sub GetProcess_FindsTheNameInAnyCase()
        Dim App As Process = Process.Start(TestApp)
        System.Threading.Thread.Sleep(1000)
        ' The lower-case name still finds the instance, so the match ignores case. A name not
        ' running gives 0.
        Assert.That(GetProcess("aetestapp", False, False), [Is].EqualTo(App.Id))
        Assert.That(GetProcess("NotRunning", False, False), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub CheckObjShellspaces_QuotesTheFolderWithASpace()
        ' Quoting starts at the folder holding the space: C:\My Apps\x.ps1 becomes C:\'My
        ' Apps\x.ps1'.
        Assert.That(CheckObjShellspaces("C:\My Apps\x.ps1"), [Is].EqualTo("C:\'My Apps\x.ps1'"))
    End Sub

End Class
