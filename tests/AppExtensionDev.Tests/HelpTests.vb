Imports System.Reflection
Imports App_Extension_Dev
Imports App_Extension_Dev.AppExtnMod

'The Help list, the About/Help labels and the About dialog (jobs 8, 9). The runner starts from the
'install folder, so HelpFile and the list find Docs, SGPSApps\btext.exe and lic.exe beside it.
<TestFixture>
Public Class HelpTests

    ''' <summary>
    ''' The document scripts and the other recorders append one line per action to this file under
    ''' HOME.
    ''' </summary>
    Private Shared ReadOnly StubsLog As String = Environment.GetEnvironmentVariable("HOME") & "/stubs.log"

    'Mono runs a document that is executable instead of opening it (it has no document opener);
    'these documents record their own opening.
    Private Shared Sub AddDocument(Name As String)
        ' The document is a shell script that appends "opened <name>" to stubs.log. Opening it
        ' therefore leaves a line that Recorded can read.
        File.WriteAllText(InstDir & "/Docs/" & Name, "#!/bin/sh" & vbLf & "printf '%s\n' ""opened " & Name & """ >> ""$HOME/stubs.log""" & vbLf)
        ' WaitForExit ensures the execute bit is set before any test tries to open the document.
        Process.Start("chmod", "+x """ & InstDir & "/Docs/" & Name & """").WaitForExit()
    End Sub

    'What the stand-ins recorded while the action ran.
    Private Shared Function Recorded(Action As Action) As String
        ' Deleting the log first means the result holds only the lines written during this action.
        File.Delete(StubsLog)
        Action()
        ' Documents and helper programs start without being awaited. The 1.5 second pause gives
        ' them time to write before the log is read.
        System.Threading.Thread.Sleep(1500)
        ' An action that recorded nothing yields an empty string, so Does.Contain fails instead of
        ' the read throwing.
        Return If(File.Exists(StubsLog), File.ReadAllText(StubsLog), "")
    End Function

    Private Shared Sub Pick(Item As String)
        ' Setting SelectedIndex runs the list's selection handling as a user's pick would. IndexOf
        ' gives -1 for a missing item, which selects nothing.
        AppExtnFrm.AboutHelp_Lbl2.SelectedIndex = AppExtnFrm.AboutHelp_Lbl2.Items.IndexOf(Item)
    End Sub

    Private Shared Sub ClickLabel(Form As Object, Handler As String)
        ' The click handlers are private instance methods, so reflection calls them with no sender
        ' and empty event args.
        Form.GetType().GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, {Nothing, EventArgs.Empty})
    End Sub

    <SetUp>
    Public Sub ShowHelpList()
        ' LicPaidBit 0 starts every test in the trial state. Clearing the list and calling
        ' ShowAboutHelp rebuilds it, so Pick finds the same items each time.
        Regstrn_API_NetFramework.LicPaidBit = 0
        AppExtnFrm.AboutHelp_Lbl2.Items.Clear()
        ShowAboutHelp()
    End Sub

    <Test>
    Public Sub HelpList_OpensAboutWebsiteLocalAndLicense()
        AddDocument("App ExtensionHelp.rtf")
        Try
            Pick("About")
            ' About opens the project's default FrmAbout instance. The test closes it so later
            ' tests start without it.
            Assert.That(App_Extension_Dev.My.MyProject.Forms.FrmAbout.Visible, [Is].True)
            App_Extension_Dev.My.MyProject.Forms.FrmAbout.Close()

            ' Website runs btext.exe from SGPSApps with a fixed argument string, and the recorder
            ' logs that command line.
            Assert.That(Recorded(Sub() Pick("Website")), Does.Contain("btext.exe false#&%!+_)(*&^%$#@!default!@#$%^&*()_+melribex.net"))
            Assert.That(Recorded(Sub() Pick("Local")), Does.Contain("opened App ExtensionHelp.rtf"))
            ' With LicPaidBit at 0, lic.exe is run with the argument 0.
            Assert.That(Recorded(Sub() Pick("License")), Does.Contain("lic.exe 0"))
            ' After each pick the list text is put back to Help.
            Assert.That(AppExtnFrm.AboutHelp_Lbl2.Text, [Is].EqualTo("Help"))
        Finally
            ' Finally removes the script so no executable document stays in Docs for other tests.
            File.Delete(InstDir & "/Docs/App ExtensionHelp.rtf")
        End Try
    End Sub

    <Test>
    Public Sub HelpLabels_OpenAboutAndTheWebsite()
        ClickLabel(AppExtnFrm, "AboutHelp_Lbl0_Click")
        Assert.That(App_Extension_Dev.My.MyProject.Forms.FrmAbout.Visible, [Is].True)
        App_Extension_Dev.My.MyProject.Forms.FrmAbout.Close()

        Assert.That(Recorded(Sub() ClickLabel(AppExtnFrm, "AboutHelp_Lbl1_Click")), Does.Contain("btext.exe false#&%!+_)(*&^%$#@!default!@#$%^&*()_+melribex.net"))
    End Sub

    <Test>
    Public Sub ComboInfo_StepsTheIndexOnAHelpOrBlankText()
        ' For both Help and blank text, Combo_Info steps InfoIndex from 1 to 2 and wraps 4 back to
        ' 1. Blank text stays blank.
        AppExtnFrm.AboutHelp_Lbl2.Text = "Help"
        InfoIndex = 1 : Combo_Info()
        Assert.That(InfoIndex, [Is].EqualTo(2))
        InfoIndex = 4 : Combo_Info()
        Assert.That(InfoIndex, [Is].EqualTo(1))
        AppExtnFrm.AboutHelp_Lbl2.Text = ""
        InfoIndex = 1 : Combo_Info()
        Assert.That(InfoIndex, [Is].EqualTo(2))
        Assert.That(AppExtnFrm.AboutHelp_Lbl2.Text, [Is].EqualTo(""))
    End Sub

    <Test>
    Public Sub HelpFile_OpensThePdfWithAPdfHandler_ElseTheRtf_ElseTheTxt_ElseSaysSo()
        Const PdfHandler As String = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\.pdf\OpenWithList"
        For Each Ext As String In {".pdf", ".rtf", ".txt"}
            AddDocument("OrderTest" & Ext)
        Next
        InfoIndex = 2
        ' With no PDF handler registered, the PDF is skipped although it exists, and the RTF
        ' opens.
        Assert.That(Recorded(Sub() HelpFile("OrderTest")), Does.Contain("opened OrderTest.rtf"))
        ' Writing a value under the .pdf OpenWithList key counts as a handler, after which the PDF
        ' is preferred.
        Microsoft.Win32.Registry.SetValue(PdfHandler, "b", "AcroRd32.exe")
        Assert.That(Recorded(Sub() HelpFile("OrderTest")), Does.Contain("opened OrderTest.pdf"))
        ' Each deletion moves the choice one step down the order pdf, rtf, txt.
        File.Delete(InstDir & "/Docs/OrderTest.pdf")
        Assert.That(Recorded(Sub() HelpFile("OrderTest")), Does.Contain("opened OrderTest.rtf"))
        File.Delete(InstDir & "/Docs/OrderTest.rtf")
        Assert.That(Recorded(Sub() HelpFile("OrderTest")), Does.Contain("opened OrderTest.txt"))
        File.Delete(InstDir & "/Docs/OrderTest.txt")

        ' The watcher for the titled box is started first, because a message box shown by HelpFile
        ' blocks the call until it is answered.
        Dim Dialog As Process = AnswerDialog("Help File Error")
        HelpFile("OrderTest")
        AssertAnswered(Dialog, "Help File Error")
    End Sub

    <Test>
    Public Sub License_SaysSoWhenLicExeIsMissing()
        ' Moving lic.exe aside makes the License pick fail. Finally puts it back so later tests
        ' can still run it.
        File.Move(InstDir & "/lic.exe", InstDir & "/lic.moved")
        Try
            Dim Dialog As Process = AnswerDialog("API Thread Demo License Error")
            Pick("License")
            AssertAnswered(Dialog, "API Thread Demo License Error")
        Finally
            File.Move(InstDir & "/lic.moved", InstDir & "/lic.exe")
        End Try
    End Sub

    <Test>
    Public Sub AboutDialog_InTrial_OffersActivateLicense_WhichTheDemoRefuses()
        ' The default FrmAbout instance shown here is the one read back on the next line.
        About("FrmAbout")
        Dim Form As FrmAbout = App_Extension_Dev.My.MyProject.Forms.FrmAbout
        Try
            Assert.That(Form.AboutLbl.Text, Does.StartWith("Copyright (c) 2019-2025 by Jordan P. Sample"))
            Assert.That(Form.KeyLbl0.Text, [Is].EqualTo("30 Day Trial Period - Application Extension"))
            ' In the trial state, KeyLbl1 offers activation and KeyLbl2 stays hidden.
            Assert.That(Form.KeyLbl1.Text = "Activate License" And Form.KeyLbl1.Visible, [Is].True)
            Assert.That(Form.KeyLbl2.Visible, [Is].False)

            Dim Dialog As Process = AnswerDialog("About: Constitution & Ethics")
            ' An activation attempt is answered with a message box of this title instead of
            ' opening key entry.
            ClickLabel(Form, "KeyLbl1_Click")
            AssertAnswered(Dialog, "About: Constitution & Ethics")
        Finally
            Form.Close()
        End Try
    End Sub

    <Test>
    Public Sub AboutDialog_Registered_ShowsTheLicenceDetails()
        ' LicPaidBit 2 with a name and info string gives the registered state. Finally resets it
        ' to 0 for later tests.
        Regstrn_API_NetFramework.LicPaidBit = 2
        Regstrn_API_NetFramework.LicenseName = "Pat Doe"
        Regstrn_API_NetFramework.LicenseInfo = "License: " & vbLf & vbTab & "Name: Pat Doe"
        ' A new instance, not the default one, so Show runs its load code with the registered
        ' values just set.
        Dim Form As New FrmAbout
        Try
            Form.Show()
            Assert.That(Form.KeyLbl2.Text = "Registered" And Form.KeyLbl2.Visible, [Is].True)
            Assert.That(Form.KeyLbl0.Text, [Is].EqualTo("Liciense Key:"))

            ClickLabel(Form, "KeyLbl2_Click")
            ' Clicking Registered shows LicenseInfo with its tab turned into spaces, and the label
            ' becomes a Close button.
            Assert.That(Form.KeyLbl0.Text, [Is].EqualTo("License: " & vbLf & "               Name: Pat Doe"))
            Assert.That(Form.KeyLbl2.Text, [Is].EqualTo("&Close"))
        Finally
            Form.Close()
            Regstrn_API_NetFramework.LicPaidBit = 0
        End Try
    End Sub

    <Test>
    Public Sub ClickOK_GoesFromEnterKeyToInvalidKeyToReset()
        Dim Form As New FrmAbout
        Try
            Form.Show()
            ' ClickOK steps through three states. The first call shows the key box, the second
            ' checks the entered key and the third resets the form.
            Form.ClickOK()
            Assert.That(Form.KeyLbl0.Text, [Is].EqualTo("Enter Key:"))
            Assert.That(Form.BtnKey.Text, [Is].EqualTo("&Accept"))
            Assert.That(Form.KeyText0.Visible, [Is].True)

            ' A 25-character key that the check rejects. LicPaidBit staying 0 shows nothing was
            ' registered.
            Form.KeyText0.Text = "ABCDE12345FGHIJ67890KLMNO"
            Form.ClickOK()
            Assert.That(Form.KeyLbl2.Text = "Invalid Key" And Form.KeyLbl2.Visible, [Is].True)
            Assert.That(Form.BtnKey.Text, [Is].EqualTo("&Reset"))
            Assert.That(Regstrn_API_NetFramework.LicPaidBit, [Is].EqualTo(0))

            ' The Reset step empties the key box, hides Invalid Key and returns the button to
            ' Accept.
            Form.ClickOK()
            Assert.That(Form.KeyText0.Text, [Is].Empty)
            Assert.That(Form.BtnKey.Text, [Is].EqualTo("&Accept"))
            Assert.That(Form.KeyLbl2.Visible, [Is].False)
        Finally
            Form.Close()
        End Try
    End Sub

End Class
