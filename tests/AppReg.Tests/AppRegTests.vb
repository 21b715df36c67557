Imports AppReg.AppRegModule

'AppRegstn: the install registration and the lookup through its own Main (as separate runs, as
'the installer and AppExtsn start it), then the rules that KeyLookUp rests on.
<TestFixture>
Public Class AppRegTests

    ''' <summary>
    ''' The machine name and the user name are joined around a fixed text, and an installed tool's
    ''' trial text is expected to end with this, followed by the status.
    ''' </summary>
    Private Shared ReadOnly CName As String = Environment.MachineName & "EkZgriKyDaWyYnHz" & Environment.UserName

    ''' <summary>
    ''' AppRegstn runs as its own process and is waited for, so its registry writes are finished
    ''' before the test reads them.
    ''' </summary>
    Private Shared Function RunAppRegstn(Args As String) As Integer
        Dim p As Process = StartProgram("AppRegstn.exe", Args)
        p.WaitForExit()
        Return p.ExitCode
    End Function

    Private Shared Function HexValue(Tool As String, Name As String) As String
        ' Names and values are stored hex-encoded in braces, so the value is looked up by the hex
        ' of Name, stripped of its braces and decoded back to text.
        Return HexToASCII(Replace(Replace(RegValue(Tool, "{" & ASCIIToHex(Name) & "}"), "{", ""), "}", ""))
    End Function

    <Test>
    Public Sub Install_WritesTheInstalledFlagPathAndTrial_AndRefusesASecondInstall()
        ' An install run takes the tool's folder, a fixed word and MSIInstall, and the key read
        ' below is InstTest, the folder's last part.
        Assert.That(RunAppRegstn("C:\Program Files\MelriBex\InstTest QwFyNjUdYkIRRmzU MSIInstall"), [Is].EqualTo(0))

        ' The install flag is named after the tool itself in plain text, while its content is hex
        ' in braces.
        Assert.That(RegValue("InstTest", "InstTest"), [Is].EqualTo("{" & ASCIIToHex("InstalledIsTrue") & "}"))
        Assert.That(HexValue("InstTest", "Installer"), [Is].EqualTo("C:\Program Files\MelriBex\InstTest"))
        Dim Trial As String = HexValue("InstTest", "AppExtsnKey")
        Assert.That(Trial, Does.StartWith("TrAtSlAiRt ").And.EndWith(CName & "Status:0"))
        ' The stored trial start lies 744 hours ahead of now, and 743 allows for an hour boundary
        ' passing between the run and this read.
        Assert.That(DateDiff("h", Now, CDate(RegValue("InstTest", "ts"))), [Is].InRange(743, 744))
        Assert.That(RegValue("InstTest", "ctf"), [Is].EqualTo("False"))
        Assert.That(RegValue("InstTest", "rlc"), [Is].EqualTo("0"))

        ' The watcher starts before the second run, because that run waits in its message box
        ' until the box is answered.
        Dim Dialog As Process = AnswerDialog("App Registration: Installation Error")
        RunAppRegstn("C:\Program Files\MelriBex\InstTest QwFyNjUdYkIRRmzU MSIInstall")
        AssertAnswered(Dialog, "App Registration: Installation Error")
    End Sub

    <Test>
    Public Sub Lookup_WritesTrialStartTimerFlagAndLicenceState()
        ' LookTest is installed first, then its three values are blanked so the lookup must write
        ' them again.
        RunAppRegstn("C:\Program Files\MelriBex\LookTest QwFyNjUdYkIRRmzU MSIInstall")
        For Each Name As String In {"ts", "ctf", "rlc"}
            SetRegValue("LookTest", Name, "")
        Next

        ' The tool name with 0 appended starts Main's lookup, not an install.
        Assert.That(RunAppRegstn("LookTest0"), [Is].EqualTo(0))
        ' RegApp is set in this process for GetTimerRegInfo, which removes the tool name from the
        ' trial text.
        RegApp = "LookTest"

        ' The lookup's ts must equal the start read from the stored trial text once the
        ' machine-user part is removed.
        Assert.That(RegValue("LookTest", "ts"), [Is].EqualTo(GetTimerRegInfo(Replace(HexValue("LookTest", "AppExtsnKey"), CName, ""))))
        Assert.That(RegValue("LookTest", "ctf"), [Is].EqualTo("False"))
        Assert.That(RegValue("LookTest", "rlc"), [Is].EqualTo("0"))
    End Sub

    <Test>
    Public Sub HexCoding_RoundTripsAndStopsAtZero()
        Assert.That(ASCIIToHex("Installer"), [Is].EqualTo("496E7374616C6C6572"))
        Assert.That(HexToASCII(ASCIIToHex("C:\Program Files\MelriBex\Tool")), [Is].EqualTo("C:\Program Files\MelriBex\Tool"))
        ' Decoding ends at the first 00 pair, so the bytes after it are dropped.
        Assert.That(HexToASCII("4142004344"), [Is].EqualTo("AB"))
    End Sub

    <Test>
    Public Sub ScrambleTime_ReplacesDigitsAndSeparators()
        ' Traced from the expected text, 0 becomes H, each / becomes x, the colon becomes z and
        ' the space stays.
        Assert.That(ScrambleTime("01/23/4567 8:9"), [Is].EqualTo("HGxnKxWbjY dzE"))
    End Sub

    <Test>
    Public Sub TrialStartTime_Is744HoursAhead_OrNowForACorruptTimer()
        Assert.That(DateDiff("h", Now, TrialStartTime(False)), [Is].InRange(743, 744))
        ' For a corrupt timer the start is now, checked to within one second either way.
        Assert.That(DateDiff("s", Now, TrialStartTime(True)), [Is].InRange(-1, 1))
    End Sub

    <Test>
    Public Sub GetTimerRegInfo_LeavesTheTrialStartTime()
        RegApp = "Tool"
        ' The date and the time each follow the marker word, with the tool name between them, and
        ' the result joins them with one space.
        Assert.That(GetTimerRegInfo("TrAtSlAiRt 01/16/2027Tool TrAtSlAiRt 03:15:24Status:0"), [Is].EqualTo("01/16/2027 03:15:24"))
    End Sub

    'Installs in this process (so its registry reads stay current), changes the stored trial text,
    'and looks it up as Main's lookup does.
    Private Shared Sub LookUpChanged(Tool As String, OldText As String, NewText As String)
        ' With InstApp set to install, KeyLookUp installs the tool inside this process.
        RegApp = Tool : AppPath = "C:\Program Files\MelriBex" : InstApp = "install"
        KeyLookUp()
        Dim Trial As String = HexValue(Tool, "AppExtsnKey")
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\MelriBex\" & Tool, "{" & ASCIIToHex("AppExtsnKey") & "}",
                                          "{" & ASCIIToHex(Replace(Trial, OldText, NewText)) & "}")
        ' The second lookup then runs as a normal start, expecting this machine-user name and with
        ' the timer not yet marked corrupt.
        InstApp = "" : LicPaidBit = 3 : GetCName = CName : CorruptTimerFlag = False
        KeyLookUp()
    End Sub

    <Test>
    Public Sub KeyLookUp_ReportsAnotherMachineOrUser_AndMarksTheTimerCorrupt()
        Dim Dialog As Process = AnswerDialog("App Registration: Runtime Error")
        ' Another user name replaces this one in the stored text, so it no longer matches CName.
        LookUpChanged("MisTest", "EkZgriKyDaWyYnHz" & Environment.UserName, "EkZgriKyDaWyYnHzsomeoneelse")
        AssertAnswered(Dialog, "App Registration: Runtime Error")
        Assert.That(CorruptTimerFlag, [Is].True)
    End Sub

    <Test>
    Public Sub KeyLookUp_ReportsAnEndedTrial()
        Dim Dialog As Process = AnswerDialog("License Information - 30 Day Trial Has Ended")
        ' Moving the start back to 2020, long past thirty days, makes the lookup report the trial
        ' as ended.
        LookUpChanged("EndTest", "TrAtSlAiRt " & Format(TrialStartTime(False), "MM/dd/yyyy"), "TrAtSlAiRt 01/01/2020")
        AssertAnswered(Dialog, "License Information - 30 Day Trial Has Ended")
        ' TrialStart keeps the changed stored start rather than a new one.
        Assert.That(CDate(TrialStart).Year, [Is].EqualTo(2020))
    End Sub

End Class
