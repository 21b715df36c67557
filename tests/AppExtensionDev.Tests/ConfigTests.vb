Imports App_Extension_Dev.AppExtnMod

'The template AppConfig.dat of the install folder as Main holds it, with some lines changed.
Module TemplateConfig
    ''' <summary>
    ''' Each call reads the template afresh, so one test's changes never carry into the next.
    ''' Changes must come in index/value pairs. For example, LoadConfig(2, path, 3, name) sets
    ''' ConfigProps(2) to path and ConfigProps(3) to name.
    ''' </summary>
    Sub LoadConfig(ParamArray Changes() As Object)
        ' Cast to Object so entries can later hold Booleans and numbers, as the normalisation
        ' checks below expect.
        ConfigProps = File.ReadAllLines(InstDir & "/AppConfig.dat").Cast(Of Object).ToArray()
        For i As Integer = 0 To UBound(Changes) Step 2
            ConfigProps(Changes(i)) = Changes(i + 1)
        Next
    End Sub
End Module

'How Main reads AppConfig.dat and SetConfigProps applies and normalises its 54 settings (job 4).
<TestFixture>
Public Class ConfigTests

    <Test>
    Public Sub SetConfigProps_AppliesTheSettingsToTheWindow()
        ' Per the assertions below, settings 14 and 22 give the font names of the two title
        ' labels. Everything else comes from the template unchanged.
        LoadConfig(14, "DejaVu Serif", 22, "DejaVu Sans Mono")
        SetConfigProps()

        Assert.That(AppExtnFrm.Text, [Is].EqualTo("Application Extension"))
        Assert.That(AppExtnFrm.BackColor.ToArgb(), [Is].EqualTo(Color.FromArgb(40, 60, 90).ToArgb()))
        ' The expected title has a line feed between its words, the same result FormatTitles gives
        ' for a break token.
        Assert.That(AppExtnFrm.Title_Lbl.Text, [Is].EqualTo("Application" & vbLf & "Extension"))
        Assert.That(AppExtnFrm.Title_Lbl.Font.Name, [Is].EqualTo("DejaVu Serif"))
        Assert.That(AppExtnFrm.Title_Lbl.Font.Bold And AppExtnFrm.Title_Lbl.Font.Size = 28, [Is].True)
        Assert.That(AppExtnFrm.Title_Lbl2.Font.Name, [Is].EqualTo("DejaVu Sans Mono"))
        Assert.That(AppExtnFrm.Title_Lbl2.Font.Italic And AppExtnFrm.Title_Lbl2.Font.Size = 12, [Is].True)
        Assert.That(AppExtnFrm.Title_Lbl2.Text, [Is].EqualTo("Notepad Add On"))
        Assert.That(AppExtnFrm.BtnLaunch.Left, [Is].EqualTo(173))
    End Sub

    <Test>
    Public Sub SetConfigProps_NormalisesValuesOutOfRange()
        ' Each pair puts a setting outside what it accepts. The assertions show the replacement: 3
        ' at index 4 becomes 2.1, "maybe" at 39 becomes False and "bash" at 52 becomes "cmd".
        LoadConfig(4, "3", 7, "6", 39, "maybe", 45, "no", 46, "9", 48, "True", 49, "x", 52, "bash")
        SetConfigProps()

        Assert.That(ConfigProps(4), [Is].EqualTo(2.1))
        Assert.That(ConfigProps(7), [Is].EqualTo(5.1))
        Assert.That(ConfigProps(39), [Is].False)
        Assert.That(ConfigProps(45), [Is].False)
        Assert.That(ConfigProps(46), [Is].EqualTo(5.1))
        ' This expects the string "9", while indexes 4, 7 and 46 become numbers, so the check pins
        ' each value's type as well as its value.
        Assert.That(ConfigProps(48), [Is].EqualTo("9"))
        Assert.That(ConfigProps(49), [Is].False)
        Assert.That(ConfigProps(52), [Is].EqualTo("cmd"))
    End Sub

    <Test>
    Public Sub FormatTitles_BreaksLinesAtEitherToken()
        ' The token and its surrounding " & " are replaced in both upper and lower case, so no
        ' spaces are left around the breaks. "Line A & CHR(13) & Line B" becomes "Line A" & vbLf &
        ' "Line B".
        LoadConfig(13, "Line A & CHR(13) & Line B & chr(10) & Line C")
        FormatTitles(13)
        Assert.That(ConfigProps(13), [Is].EqualTo("Line A" & vbLf & "Line B" & vbLf & "Line C"))
        ' TitlesFlag records whether a break was found. The second call below shows it is reset to
        ' False, not kept from the first.
        Assert.That(TitlesFlag, [Is].True)

        LoadConfig(13, "One line")
        FormatTitles(13)
        Assert.That(ConfigProps(13), [Is].EqualTo("One line"))
        Assert.That(TitlesFlag, [Is].False)
    End Sub

    <Test>
    Public Sub GetPropsThread_KeepsBlankLinesInside_DropsThemAtTheEnd_AndDeletesTheCopy()
        Dim Tmp As String = Path.Combine(RunDir, "props.tmp")
        ' One blank line sits between a and b and three follow b. Only the trailing ones are
        ' expected to go.
        File.WriteAllText(Tmp, "a" & vbLf & vbLf & "b" & vbLf & vbLf & vbLf)
        ' dFile = True has GetPropsThread delete the file after reading it, which the next
        ' assertion checks.
        Dim Props As Object() = GetPropsThread(New PROPSTHREAD With {.nPropsInfo = Tmp, .dFile = True})
        Assert.That(Props, [Is].EqualTo({"a", "", "b"}))
        Assert.That(File.Exists(Tmp), [Is].False)

        ' Once the file is gone, the reader answers a one-element array holding False instead of
        ' throwing.
        Assert.That(GetPropsThread(New PROPSTHREAD With {.nPropsInfo = Tmp}), [Is].EqualTo({False}))
    End Sub

    'Setting 2 and 3, the file that exists, and what FileExist answers.
    <TestCase("/AeTools/tool.exe -a 1", "tool.exe", True)>
    <TestCase("/AeTools/run.bat /q", "run.bat", True)>
    <TestCase("/AeTools/run.bat /q", "cmd.exe", False)>
    <TestCase("/AeTools/gone.exe", "gone.exe", False)>
    <TestCase("C:\Windows\notepad.exe", "notepad.exe", True)>
    Public Sub FileExist_CutsTheArgumentsOffTheProgramPath(Program As String, Process As String, Exists As Boolean)
        ' The files are empty because FileExist only needs them to exist.
        Directory.CreateDirectory(RunDir & "/AeTools")
        File.WriteAllText(RunDir & "/AeTools/tool.exe", "")
        File.WriteAllText(RunDir & "/AeTools/run.bat", "")
        ' Paths starting with / are placed under RunDir. The C:\ case is passed as given.
        If Program.StartsWith("/") Then Program = RunDir & Program
        ' The third case shows that a process name other than the file's own, cmd.exe for run.bat,
        ' makes FileExist answer False even though the file exists.
        LoadConfig(2, Program, 3, Process)
        Assert.That(FileExist(Program), [Is].EqualTo(Exists))
    End Sub

    <Test>
    Public Sub CheckConfigFileInfo_FillsEveryMissingSettingWithDefault()
        ' A one-element array is padded to 54 settings (UBound 53).
        ConfigProps = {False}
        GetSaveFilePath.pFileReturned = False
        CheckConfigFileInfo()
        Assert.That(UBound(ConfigProps), [Is].EqualTo(53))
        ' Without a returned save file, setting 2 falls back to 0, the rest to "default", and
        ' NoDataFileFlag is set.
        Assert.That(ConfigProps(2), [Is].EqualTo(0))
        Assert.That(ConfigProps(53), [Is].EqualTo("default"))
        Assert.That(NoDataFileFlag, [Is].True)

        ' With pFileReturned True, even "0" and "x" are replaced, leaving 54 "default" entries.
        ConfigProps = {"0", "default", "x"}
        GetSaveFilePath.pFileReturned = True
        CheckConfigFileInfo()
        Assert.That(ConfigProps, [Is].EqualTo(Enumerable.Repeat("default", 54)))
    End Sub

End Class
