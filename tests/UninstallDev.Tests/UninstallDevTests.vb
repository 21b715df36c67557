Imports System.IO
Imports Uninstall_Dev
Imports Uninstall_Dev.UnstallerMod

'UninstallDev: the window's list, an uninstall from the window after Yes (and nothing after No),
'the command line, and DelRegKey's flags. Main reads Command(), which under the test runner is
'never empty, so the window and the command line are run as UninstallDev.exe itself.
<TestFixture>
Public Class UninstallDevTests

    ''' <summary>
    ''' Mono keeps the current user's MelriBex key as this folder, so deleting it clears every tool
    ''' at once.
    ''' </summary>
    Private Shared ReadOnly MelriBexDir As String = Environment.GetEnvironmentVariable("HOME") & "/.mono/registry/CurrentUser/software/melribex"

    'Mono keeps key names in lower case and gives them back so (README); a link under the tool's
    'own name stands for a key as Windows keeps it.
    Private Shared Sub AddTool(Tool As String)
        ' A tool counts as installed by a value named after the tool in its own key, and Installed
        ' checks only that this value exists.
        SetRegValue(Tool, Tool, "{496E7374616C6C6564497354727565}")
        ' For a mixed-case name, the link points from that name to the lower-case folder that Mono
        ' made.
        If Tool <> Tool.ToLower Then Process.Start("ln", "-sfn '" & Tool.ToLower & "' '" & MelriBexDir & "/" & Tool & "'").WaitForExit()
    End Sub

    'Leaves only the tools given, and a key of another program so that MelriBex itself stays.
    Private Shared Sub SetTools(ParamArray Tools() As String)
        If Directory.Exists(MelriBexDir) Then Directory.Delete(MelriBexDir, True)
        ' This is written after the delete, so the MelriBex key exists even when no tool is given.
        SetRegValue("other", "other", "")
        For Each Tool As String In Tools
            AddTool(Tool)
        Next
    End Sub

    ''' <summary>
    ''' This runs after each test, so a window left open by a failed assertion is closed before the
    ''' next one.
    ''' </summary>
    <TearDown>
    Public Sub StopUninstallDev()
        StopProgram("UninstallDev.exe")
    End Sub

    Private Shared Function Installed(Tool As String) As Boolean
        ' Nothing read back means the flag value, and so the install, is gone.
        Return RegValue(Tool, Tool) IsNot Nothing
    End Function

    Private Shared Sub XDo(Script As String)
        Process.Start("sh", "-c """ & Script & """").WaitForExit()
    End Sub

    Private Shared Sub ClickButton(Title As String)
        ' The button is found as a window of its own by its caption, ampersand included, and is
        ' clicked near its top-left corner after a one-second pause.
        XDo("sleep 1; " & WaitForWindow(Title, 5) & " && xdotool mousemove --window $w 10 10 click 1")
    End Sub

    Private Shared Function StartWindow() As Process
        Dim App As Process = StartProgram("UninstallDev.exe", "")
        Assert.That(WindowShown("MelriBex Uninstall", 20), [Is].True)
        Return App
    End Function

    <Test>
    Public Sub Window_ListsTheInstalledToolsAndAll_OrSaysNoneAreInstalled()
        SetTools("AppExtension", "RegSR")
        ' The form is made in the test process through My.Forms and never shown, so GetAppList can
        ' be called and its controls read directly.
        Dim Form As frmUninstall = Uninstall_Dev.My.MyProject.Forms.frmUninstall

        Form.GetAppList()
        ' Each key name maps to a display name, and All comes after them.
        Assert.That(Form.AppList.Items, [Is].EquivalentTo({"Application Extension", "Registry Search & Removal", "All"}))
        Assert.That(Form.BtnUninstall.Enabled, [Is].True)
        Assert.That(Installed("AppExtension") And Installed("RegSR"), [Is].True)

        ' With only the other program's key left, the list empties, its text says so and the
        ' button is disabled.
        SetTools()
        Form.GetAppList()
        Assert.That(Form.AppList.Items, [Is].Empty)
        Assert.That(Form.AppList.Text, [Is].EqualTo("No Applications Installed"))
        Assert.That(Form.BtnUninstall.Enabled, [Is].False)
        Form.Dispose()
    End Sub

    <Test>
    Public Sub Window_UninstallsTheChosenToolAfterYes_AndNothingAfterNo()
        SetTools("SGBPlan")
        Dim App As Process = StartWindow()

        ' The first confirm is answered with n, and the tool must still be installed.
        Dim Confirm As Process = AnswerDialog("Confirm Uninstall", "n")
        ClickButton("&Uninstall")
        AssertAnswered(Confirm, "Confirm Uninstall")
        Assert.That(Installed("SGBPlan"), [Is].True)

        ' Both watchers start before the click, because the confirm and the completion boxes come
        ' one after the other.
        Confirm = AnswerDialog("Confirm Uninstall")
        Dim Done As Process = AnswerDialog("Uninstall Complete")
        ClickButton("&Uninstall")
        AssertAnswered(Confirm, "Confirm Uninstall")
        AssertAnswered(Done, "Uninstall Complete")
        Assert.That(Installed("SGBPlan"), [Is].False)

        ClickButton("&Exit")
        Assert.That(App.WaitForExit(20000), [Is].True)
    End Sub

    'The longer names stand after the shorter ones that they hold, so they are the ones taken; the
    'names with spaces are the tools' key names too.
    <TestCase("Registry Search & Removal Service", "RegSRSV", "RegSR")>
    <TestCase("Clear All Event Logs", "ClearAllEventLogs", "RegSR")>
    <TestCase("Web Links", "Web Links", "RegSR")>
    <TestCase("Visual Powershell Demo", "Visual Powershell Demo", "RegSR")>
    Public Sub Window_TakesTheToolOfTheTypedName(Typed As String, Removed As String, Kept As String)
        SetTools(Removed, Kept)
        StartWindow()

        ' The combo box text is cleared with ctrl+a and BackSpace, and the full name is typed
        ' instead of picked from the list.
        XDo(WaitForWindow("MelriBex Uninstall", 5) & " && xdotool windowfocus --sync $w key ctrl+a BackSpace type '" & Typed & "'")
        Dim Confirm As Process = AnswerDialog("Confirm Uninstall")
        Dim Done As Process = AnswerDialog("Uninstall Complete")
        ClickButton("&Uninstall")
        AssertAnswered(Confirm, "Confirm Uninstall")
        AssertAnswered(Done, "Uninstall Complete")

        Assert.That(Installed(Removed), [Is].False)
        Assert.That(Installed(Kept), [Is].True)
    End Sub

    <Test>
    Public Sub CommandLine_UninstallsThatToolWithoutAsking()
        SetTools("RegSRSV", "RegSR")
        ' The watcher starts before the program, because a command-line run shows the completion
        ' box without any confirm.
        Dim Done As Process = AnswerDialog("Uninstall Complete")

        Dim App As Process = StartProgram("UninstallDev.exe", "RegSRSV")

        AssertAnswered(Done, "Uninstall Complete")
        Assert.That(App.WaitForExit(20000), [Is].True)
        Assert.That(Installed("RegSRSV"), [Is].False)
        ' RegSR, whose name begins RegSRSV, must survive an uninstall of RegSRSV.
        Assert.That(Installed("RegSR"), [Is].True)
    End Sub

    <Test>
    Public Sub CommandLine_All_UninstallsEveryToolAndMelriBex()
        ' With no tools set, only the other program's key and a RegSR key with an empty flag
        ' remain.
        SetTools()
        SetRegValue("RegSR", "RegSR", "")
        Dim Done As Process = AnswerDialog("Uninstall Complete")

        Dim App As Process = StartProgram("UninstallDev.exe", "All")

        AssertAnswered(Done, "Uninstall Complete")
        Assert.That(App.WaitForExit(20000), [Is].True)
        ' All removes the whole MelriBex key, the other program's key included, so Mono's folder
        ' is gone.
        Assert.That(Directory.Exists(MelriBexDir), [Is].False)
    End Sub

    <Test>
    Public Sub CommandLine_SaysSoWhenTheToolKeyCantBeDeleted()
        SetTools("SGBPlan")
        ' A subkey under the tool's key is added, and the test expects the key's deletion to fail
        ' and the tool to stay installed.
        SetRegValue("SGBPlan\Options", "x", "")
        Dim Failed As Process = AnswerDialog("Uninstall Not Completed")

        Dim App As Process = StartProgram("UninstallDev.exe", "SGBPlan")

        AssertAnswered(Failed, "Uninstall Not Completed")
        Assert.That(App.WaitForExit(20000), [Is].True)
        Assert.That(Installed("SGBPlan"), [Is].True)
    End Sub

    <Test>
    Public Sub DelRegKey_CheckRegSetsNoRegFlagOnlyForAToolThatIsNotInstalled()
        SetTools("RegSR")
        ' DelRegKey runs in this process on the module's RegApp and NoRegFlag, so NoRegFlag is
        ' reset first.
        RegApp = "RegSR" : NoRegFlag = False
        DelRegKey(True, True, False)
        Assert.That(NoRegFlag, [Is].False)

        RegApp = "VTSCmd"
        ' VTSCmd has no key here, so the same call sets NoRegFlag.
        DelRegKey(True, True, False)
        Assert.That(NoRegFlag, [Is].True)
        ' Neither call removed RegSR.
        Assert.That(Installed("RegSR"), [Is].True)
    End Sub

End Class
