Imports System.IO

Public Class FrmAbout

    ''' <summary>
    ''' Counts keystrokes; it is reset to zero when the form loads and nothing else in this class
    ''' reads or changes it.
    ''' </summary>
    Dim GetKeyStroke As Integer
    ''' <summary>
    ''' Set to True after a key fails validation in ClickOK.
    ''' </summary>
    Dim InvalidKeyFlag As Boolean
    ''' <summary>
    ''' Set to 0 by a key press in KeyText0 while EasyKeyFlag is True.
    ''' </summary>
    Dim KeyIndex As Integer
    ''' <summary>
    ''' Chooses how KeyLbl2_Click shows license details: False puts them in KeyLbl0 on the form,
    ''' True shows them in a message box.
    ''' </summary>
    Dim KeyBoxFlag As Boolean = False
    ''' <summary>
    ''' Holds the five 5-character segments of a pasted key, indices 0 to 4, filled by ParseKey and
    ''' cleared by KeyText_Click.
    ''' </summary>
    Dim KeyTextValue(4) As String
    ''' <summary>
    ''' Kept True while a hover handler sets the hand cursor, so FrmAbout_CursorChanged does not
    ''' reset it straight back to the default.
    ''' </summary>
    Dim MousePounterFlag As Boolean
    Dim PasteIndex As Integer
    Dim ResizeFlag As Boolean
    ''' <summary>
    ''' KeyLbl0's designer position is saved in these two fields before TrialPeriod or AppResize
    ''' moves the label. ValidLicenseGUI and ClickOK restore it from them.
    ''' </summary>
    Dim SaveKeyLblLeft As Integer
    Dim SaveKeyLblTop As Integer
    ''' <summary>
    ''' Last single-box entry that had exactly 25 characters; a longer entry is rolled back to this
    ''' value.
    ''' </summary>
    Dim strSaveKey As String

    'licesenceControl
    Private Sub FrmAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The steps below run in a fixed order. The entry boxes are hidden first, and KeyLbl0's
        ' position is saved before anything moves it. TrialPeriod sets up the trial labels before
        ' AppResize, because AppResize places KeyLbl1 by LicPaidBit. ValidLicenseGUI runs last, so
        ' its layout wins when LicPaidBit is 2.
        Me.Cursor = Cursors.Default
        Dim GetFloppyOnce As Boolean = True

        BtnOK.Text = "&OK"
        DisableKey()
        GetKeyStroke = 0
        ResizeFlag = True
        SaveKeyLblLeft = KeyLbl0.Left
        SaveKeyLblTop = KeyLbl0.Top
        ' Same dark blue that MouseLeaves(1) restores, so the label's resting color matches before
        ' and after a hover.
        KeyLbl1.ForeColor = Color.FromArgb(255, 0, 42, 105)
        If Regstrn_API_NetFramework.LicPaidBit = 0 Then
            Call TrialPeriod()
        End If
        If ResizeFlag Then
            Call AppResize()
        End If
        If Regstrn_API_NetFramework.LicPaidBit = 2 Then
            Call ValidLicenseGUI()
        End If
    End Sub
    Private Sub AboutFrame_MouseMove(sender As Object, e As MouseEventArgs) Handles AboutFrame.MouseMove
        ' The "Activate License" label is shown only in trial mode (LicPaidBit 0). Moving over the
        ' frame around it puts the label back to its resting color.
        If Regstrn_API_NetFramework.LicPaidBit = 0 Then
            Call MouseLeaves(1)
        End If
    End Sub
    Private Sub KeyLbl1_Click(sender As Object, e As EventArgs) Handles KeyLbl1.Click
        Dim TestDemo As Boolean
        ' After a failed key this label may read "Invalid Key"; clicks on it are then ignored.
        If KeyLbl1.Text = "Invalid Key" Then
            Exit Sub
        End If
        TestDemo = False
        strMsg = "License can't be activated for demo" + vbLf +
            "verson. First release comming soon."
        MsgBox(strMsg, vbInformation, "About: Constitution & Ethics")
    End Sub
    Private Sub KeyLbl1_MouseMove(sender As Object, e As MouseEventArgs) Handles KeyLbl1.MouseMove
        If Regstrn_API_NetFramework.LicPaidBit = 0 Then
            Call MouseMoves(1)
        End If
    End Sub

    ''' <summary>
    ''' MousePounterFlag is raised around the cursor change so that FrmAbout_CursorChanged returns
    ''' early instead of resetting the cursor to the default.
    ''' </summary>
    Private Sub KeyLbl1_MouseHover(sender As Object, e As EventArgs) Handles KeyLbl1.MouseHover
        MousePounterFlag = True
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Hand
        MousePounterFlag = False
        Application.DoEvents()
    End Sub

    Private Sub KeyLbl1_MouseLeave(sender As Object, e As EventArgs) Handles KeyLbl1.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub KeyLbl2_Click(sender As Object, e As EventArgs) Handles KeyLbl2.Click
        ' The label acts as a toggle. While details are shown it reads "&Close", and clicking it
        ' hides KeyLbl0 and restores the "&Registered" caption.
        If KeyLbl2.Text = "&Close" Then
            KeyLbl0.Visible = False
            KeyLbl0.Text = ""
            KeyLbl2.Text = "&Registered"
            Exit Sub
        End If
        If Regstrn_API_NetFramework.LicPaidBit = 2 Then
            ' With no cached license name, registration data is fetched again. AppRegstn.exe is
            ' started hidden with RegApp followed by "0", then GetAppRegProps reads the results.
            ' An optional one-unit TimerDelay runs first when CanldAL is set.
            If Regstrn_API_NetFramework.LicenseName = "" Then
                ReDim Regstrn_API_NetFramework.strDelReg(4)
                Regstrn_API_NetFramework.InitIdFlag = True
                If AppExtnMod.CanldAL Then
                    Call Regstrn_API_NetFramework.TimerDelay(1)
                    AppExtnMod.CanldAL = False
                End If
                Regstrn_API_NetFramework.AppShellStartupRev1(True, Application.StartupPath + "\AppRegstn.exe ",
                    Regstrn_API_NetFramework.RegApp + "0", "cmd", AppWinStyle.Hide)
                Regstrn_API_NetFramework.GetAppRegProps(Regstrn_API_NetFramework.RegApp)
                ' If a name is still missing, only the key is shown. Otherwise date, name, email
                ' and key go on tab-indented lines.
                If Regstrn_API_NetFramework.LicenseName = "" Then
                    Regstrn_API_NetFramework.LicenseInfo = "License Key: " + Regstrn_API_NetFramework.GetEncrypted
                Else
                    Regstrn_API_NetFramework.LicenseInfo = "License: " + vbLf +
                        vbTab + "Date: " + Regstrn_API_NetFramework.LicenseDate +
                        vbLf + vbTab + "Name: " + Regstrn_API_NetFramework.LicenseName +
                        vbLf + vbTab + "Email: " + Regstrn_API_NetFramework.LicenseEmail +
                        vbLf + vbLf + vbTab + "Key: " + Regstrn_API_NetFramework.GetEncrypted
                End If
            End If
            If (KeyBoxFlag = False) Then
                ' Tabs are swapped for 15 spaces before the text goes into KeyLbl0, which shows
                ' the details directly on the form.
                Regstrn_API_NetFramework.LicenseInfo = Regstrn_API_NetFramework.LicenseInfo.
                    Replace(vbTab, "               ")
                KeyLbl2.Text = "&Close"
                KeyLbl0.Font = New Font("Arial", 10, FontStyle.Bold)
                KeyLbl0.Text = Regstrn_API_NetFramework.LicenseInfo
                KeyLbl0.Visible = True
            Else
                MsgBox(Regstrn_API_NetFramework.LicenseInfo, vbInformation, "License Information")
            End If
        End If
    End Sub
    Private Sub KeyLbl2_MouseMove(sender As Object, e As MouseEventArgs) Handles KeyLbl2.MouseMove
        ' The red hover color also applies when the label shows "Invalid Key", not only when the
        ' license is valid.
        If Regstrn_API_NetFramework.LicPaidBit = 2 Or KeyLbl2.Text = "Invalid Key" Then
            Call MouseMoves(2)
        End If
    End Sub

    Private Sub KeyLbl2_MouseHover(sender As Object, e As EventArgs) Handles KeyLbl2.MouseHover
        MousePounterFlag = True
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Hand
        MousePounterFlag = False
        Application.DoEvents()
    End Sub
    Private Sub KeyLbl2_MouseLeave(sender As Object, e As EventArgs) Handles KeyLbl2.MouseLeave
        Me.Cursor = Cursors.Default
        ' Leaving restores KeyLbl2's resting dark red, the same color ClickOK uses for "Invalid
        ' Key".
        Call MouseLeaves(2)
    End Sub

    ''' <summary>
    ''' Only Index 1 (KeyLbl1, blue) and Index 2 (KeyLbl2, red) have an effect; any other value does
    ''' nothing.
    ''' </summary>
    Private Sub MouseMoves(Index As Integer)
        If Index = 1 Then
            KeyLbl1.ForeColor = Color.Blue
        End If
        If Index = 2 Then
            KeyLbl2.ForeColor = Color.Red
        End If
    End Sub
    Private Sub MouseLeaves(Index As Integer)
        If Index = 1 Then
            KeyLbl1.ForeColor = Color.FromArgb(255, 0, 42, 105)
        End If
        If Index = 2 Then
            KeyLbl2.ForeColor = Color.FromArgb(255, 153, 18, 23)
        End If
    End Sub

    Private Sub KeyText0_TextChanged(sender As Object, e As EventArgs) Handles KeyText0.TextChanged
        ' When EasyKeyFlag is False the key goes into KeyText0 alone as 25 characters. Reaching
        ' exactly 25 stores the value and enables "&Accept". Going past 25 rolls back to
        ' strSaveKey, which is Nothing until a 25-character value has been seen, so the box is
        ' then cleared.
        If EasyKeyFlag = False Then
            If KeyText0.Text.Length > 25 Then
                KeyText0.Text = strSaveKey
            Else
                If KeyText0.Text.Length = 25 Then
                    strSaveKey = KeyText0.Text
                    BtnKey.Text = "&Accept"
                    BtnKey.Enabled = True
                End If
            End If
        Else
            If KeyText0.Text.Length > 0 And Regstrn_API_NetFramework.LicPaidBit < 2 Then
                BtnOK.Text = "&Cancel"
            End If
            ' In five-box mode, an entry over 5 characters keeps characters 2 to 6, so "ABCDEF"
            ' becomes "BCDEF". Exactly 25 characters is exempt, so a pasted full key survives
            ' until ParseKey splits it. Setting Text raises this handler again with a length of 5.
            If KeyText0.Text.Length > 5 And KeyText0.Text.Length <> 25 Then
                KeyText0.Text = KeyText0.Text.Substring(1, 5)
            End If
            Call KeyText_Changed(0)
        End If
    End Sub

    Private Sub KeyText0_Click(sender As Object, e As EventArgs) Handles KeyText0.Click
        Call KeyText_Click(0)
    End Sub

    Private Sub KeyText0_KeyDown(sender As Object, e As KeyEventArgs) Handles KeyText0.KeyDown
        If KeyText0.Text.Length > 25 Then
            Exit Sub
        End If
        ' Once a paste has been split, each key press puts the first stored segment back into
        ' KeyText0. Clicking a box clears KeyTextValue and stops this.
        If PasteIndex = 0 And KeyTextValue(0) <> "" Then
            KeyText0.Text = KeyTextValue(0)
        End If
    End Sub

    Private Sub KeyText0_KeyUp(sender As Object, e As KeyEventArgs) Handles KeyText0.KeyUp
        If KeyText0.Text.Length > 25 Then
            Exit Sub
        End If
        If PasteIndex = 0 And KeyTextValue(1) <> "" Then
            KeyText0.Text = KeyTextValue(0)
        End If
    End Sub

    Private Sub KeyText0_KeyPress(sender As Object, e As KeyPressEventArgs) Handles KeyText0.KeyPress
        If KeyText0.Text.Length > 25 Then
            Exit Sub
        End If
        ' Character code 22 is the Ctrl+V control character. It is handled here: the clipboard
        ' text is put into the active box, then split across the five boxes by ParseKey.
        If EasyKeyFlag Then
            KeyIndex = 0
            If Asc(e.KeyChar) = 22 Then
                e.Handled = True
                PasteIndex = 0
                Call EditPasteProc()
                Call ParseKey(KeyText0.Text, True)
            Else
                e.Handled = False
            End If
        End If
        ' Focus is forced back to KeyText0 after every key press, even when the text is already
        ' over 25 characters.
        KeyText0.Focus()
    End Sub

    Private Sub KeyText1_TextChanged(sender As Object, e As EventArgs) Handles KeyText1.TextChanged
        If KeyText1.Text.Length > 0 And Regstrn_API_NetFramework.LicPaidBit < 2 Then
            BtnOK.Text = "&Cancel"
        End If
        ' Same 5-character trimming as KeyText0, keeping characters 2 to 6 of a longer entry.
        If KeyText1.Text.Length > 5 And KeyText1.Text.Length <> 25 Then
            KeyText1.Text = KeyText1.Text.Substring(1, 5)
        End If
        Call KeyText_Changed(1)
    End Sub
    Private Sub KeyText1_Click(sender As Object, e As EventArgs) Handles KeyText1.Click
        Call KeyText_Click(1)
    End Sub
    Private Sub KeyText2_TextChanged(sender As Object, e As EventArgs) Handles KeyText2.TextChanged
        If KeyText2.Text.Length > 0 And Regstrn_API_NetFramework.LicPaidBit < 2 Then
            BtnOK.Text = "&Cancel"
        End If
        If KeyText2.Text.Length > 5 And KeyText2.Text.Length <> 25 Then
            KeyText2.Text = KeyText2.Text.Substring(1, 5)
        End If
        Call KeyText_Changed(2)
    End Sub
    Private Sub KeyText2_Click(sender As Object, e As EventArgs) Handles KeyText2.Click
        Call KeyText_Click(2)
    End Sub
    Private Sub KeyText3_TextChanged(sender As Object, e As EventArgs) Handles KeyText3.TextChanged
        If KeyText3.Text.Length > 0 And Regstrn_API_NetFramework.LicPaidBit < 2 Then
            BtnOK.Text = "&Cancel"
        End If
        If KeyText3.Text.Length > 5 And KeyText3.Text.Length <> 25 Then
            KeyText3.Text = KeyText3.Text.Substring(1, 5)
        End If
        Call KeyText_Changed(3)
    End Sub
    Private Sub KeyText3_Click(sender As Object, e As EventArgs) Handles KeyText3.Click
        Call KeyText_Click(3)
    End Sub

    Private Sub KeyText4_TextChanged(sender As Object, e As EventArgs) Handles KeyText4.TextChanged
        If KeyText4.Text.Length > 0 And Regstrn_API_NetFramework.LicPaidBit < 2 Then
            BtnOK.Text = "&Cancel"
        End If
        If KeyText4.Text.Length > 5 And KeyText4.Text.Length <> 25 Then
            KeyText4.Text = KeyText4.Text.Substring(1, 5)
        End If
        Call KeyText_Changed(4)
    End Sub

    Private Sub KeyText4_Click(sender As Object, e As EventArgs) Handles KeyText4.Click
        Call KeyText_Click(4)
    End Sub

    Private Sub KeyText_Changed(Index As Integer)
        ' "&Accept" is enabled only when all five boxes hold exactly 5 characters; the Index
        ' argument plays no part.
        If Len(KeyText0.Text) = 5 And Len(KeyText1.Text) = 5 And
           Len(KeyText2.Text) = 5 And KeyText3.Text.Length = 5 And
           KeyText4.Text.Length = 5 Then
            BtnKey.Text = "&Accept"
            BtnKey.Enabled = True
        End If
    End Sub

    Private Sub KeyText_Click(Index As Integer)
        ' UBound is 4, so all five stored segments are cleared. This also stops KeyText0's key
        ' handlers from restoring a pasted segment.
        For ii As Integer = 0 To UBound(KeyTextValue, 1)
            KeyTextValue(ii) = ""
        Next
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        ' The flag is raised before closing. KeyLbl2_Click checks a flag of the same name to add a
        ' short delay before starting AppRegstn.exe.
        CanldAL = True
        Me.Close()
    End Sub

    Private Sub BtnKey_Click(sender As Object, e As EventArgs) Handles BtnKey.Click
        Call ClickOK()
    End Sub
    Private Sub EditPasteProc()
        Dim MyActiveControl As TextBox
        Dim strPasteValue As String

        ' The type must equal TextBox exactly, so a subclass of TextBox is skipped. The box's
        ' whole text is replaced by the clipboard text.
        If Me.ActiveControl.GetType = GetType(TextBox) Then
            MyActiveControl = CType(Me.ActiveControl, TextBox)
            strPasteValue = Clipboard.GetText
            MyActiveControl.Text = strPasteValue
        End If
    End Sub
    Private Sub FrmAbout_CursorChanged(sender As Object, e As EventArgs) Handles Me.CursorChanged
        ' Skipped while a hover handler is setting the hand cursor. Any other cursor change,
        ' including the wait cursor, is forced back to the default arrow.
        If MousePounterFlag Then
            Exit Sub
        End If
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Application.DoEvents()
    End Sub

    Private Sub AppResize()
        ' The form is scaled down from its designer size and the controls are then placed relative
        ' to the new size. With a 500-wide form, Width becomes 410 and AboutFrame.Width becomes
        ' 370.
        Me.Width = 0.82 * Me.Width
        Me.Height = 0.86 * Me.Height
        AboutFrame.Height = 0.93 * AboutFrame.Height
        AboutFrame.Top = 0.75 * AboutFrame.Top + 10
        AboutFrame.Width = Me.Width - 40
        BtnKey.Top = 0.9 * BtnKey.Top
        ' BtnKey is centred in the frame. With a frame width of 370 and a button width of 80, Left
        ' = 185 - 40 = 145.
        BtnKey.Left = 0.5 * AboutFrame.Width - 0.5 * BtnKey.Width
        BtnOK.Left = AboutFrame.Width - (2 * AboutFrame.Left) - BtnOK.Width + 3
        BtnOK.Top = BtnKey.Top
        KeyLbl1.Left = KeyLbl0.Left
        KeyLbl2.Left = KeyLbl0.Left
        KeyLbl2.Top = BtnKey.Top + 5
        KeySepLbl0.Top = KeyText0.Top
        KeySepLbl1.Top = KeySepLbl0.Top
        KeySepLbl2.Top = KeySepLbl0.Top
        KeySepLbl3.Top = KeySepLbl0.Top
        ' The five key boxes are narrowed to three quarters of KeyText0's width. They are then
        ' chained left to right with each separator label, 4.5 units after a separator and 5.5
        ' after a box.
        KeyText0.Width = 0.75 * KeyText0.Width
        KeyText1.Width = KeyText0.Width
        KeyText2.Width = KeyText0.Width
        KeyText3.Width = KeyText0.Width
        KeyText4.Width = KeyText0.Width
        KeyText0.Left = 1.2 * KeyText0.Left - 28
        KeySepLbl0.Left = 1.1 * KeySepLbl0.Left - 47
        KeyText1.Left = KeySepLbl0.Left + KeySepLbl0.Width + 4.5
        KeySepLbl1.Left = KeyText1.Left + KeyText1.Width + 5.5
        KeyText2.Left = KeySepLbl1.Left + KeySepLbl1.Width + 4.5
        KeySepLbl2.Left = KeyText2.Left + KeyText2.Width + 5.5
        KeyText3.Left = KeySepLbl2.Left + KeySepLbl2.Width + 4.5
        KeySepLbl3.Left = KeyText3.Left + KeyText3.Width + 5.5
        KeyText4.Left = KeySepLbl3.Left + KeySepLbl3.Width + 4.5
        ' Trial layout: KeyLbl0 drops 18 units and is centred in the frame, and KeyLbl1 ("Activate
        ' License") sits on KeyLbl2's row.
        If Regstrn_API_NetFramework.LicPaidBit = 0 Then
            KeyLbl0.Top = KeyLbl0.Top + 18
            KeyLbl0.Left = 0.5 * AboutFrame.Width - 0.5 * KeyLbl0.Width
            KeyLbl1.Left = 0.5 * Me.Width - BtnKey.Left -
                0.25 * KeyLbl1.Width - 12
            KeyLbl1.Top = KeyLbl2.Top
        End If
        ' Licensed layout: KeyLbl1 goes 18 units below KeyLbl0, and KeyLbl2 shares its left edge.
        If Regstrn_API_NetFramework.LicPaidBit = 2 Then
            KeyLbl1.Top = KeyLbl0.Top + 18
            KeyLbl1.Left = 0.5 * Me.Width - BtnKey.Left - 0.25 * KeyLbl1.Width - 5
            KeyLbl2.Left = KeyLbl1.Left
        End If
    End Sub

    Private Sub AppResizeOld()
        ' Same layout steps as AppResize, except the form width factor here is 0.805 rather than
        ' 0.82.
        Me.Width = 0.805 * Me.Width
        Me.Height = 0.86 * Me.Height
        AboutFrame.Height = 0.93 * AboutFrame.Height
        AboutFrame.Top = 0.75 * AboutFrame.Top + 10
        AboutFrame.Width = Me.Width - 40
        BtnKey.Top = 0.9 * BtnKey.Top
        BtnKey.Left = 0.5 * AboutFrame.Width - 0.5 * BtnKey.Width
        BtnOK.Left = AboutFrame.Width - (2 * AboutFrame.Left) - BtnOK.Width + 3
        BtnOK.Top = BtnKey.Top
        KeyLbl1.Left = KeyLbl0.Left
        KeyLbl2.Left = KeyLbl0.Left
        KeyLbl2.Top = BtnKey.Top + 5
        KeySepLbl0.Top = KeyText0.Top
        KeySepLbl1.Top = KeySepLbl0.Top
        KeySepLbl2.Top = KeySepLbl0.Top
        KeySepLbl3.Top = KeySepLbl0.Top
        KeyText0.Width = 0.75 * KeyText0.Width
        KeyText1.Width = KeyText0.Width
        KeyText2.Width = KeyText0.Width
        KeyText3.Width = KeyText0.Width
        KeyText4.Width = KeyText0.Width
        KeyText0.Left = 1.2 * KeyText0.Left - 28
        KeySepLbl0.Left = 1.1 * KeySepLbl0.Left - 47
        KeyText1.Left = KeySepLbl0.Left + KeySepLbl0.Width + 4.5
        KeySepLbl1.Left = KeyText1.Left + KeyText1.Width + 5.5
        KeyText2.Left = KeySepLbl1.Left + KeySepLbl1.Width + 4.5
        KeySepLbl2.Left = KeyText2.Left + KeyText2.Width + 5.5
        KeyText3.Left = KeySepLbl2.Left + KeySepLbl2.Width + 4.5
        KeySepLbl3.Left = KeyText3.Left + KeyText3.Width + 5.5
        KeyText4.Left = KeySepLbl3.Left + KeySepLbl3.Width + 4.5
        If Regstrn_API_NetFramework.LicPaidBit = 0 Then
            KeyLbl0.Top = KeyLbl0.Top + 18
            KeyLbl0.Left = 0.5 * AboutFrame.Width - 0.5 * KeyLbl0.Width
            KeyLbl1.Left = 0.5 * Me.Width - BtnKey.Left -
                0.25 * KeyLbl1.Width - 12
            KeyLbl1.Top = KeyLbl2.Top
        End If
        If Regstrn_API_NetFramework.LicPaidBit = 2 Then
            KeyLbl1.Top = KeyLbl0.Top + 18
            KeyLbl1.Left = 0.5 * Me.Width - BtnKey.Left - 0.25 * KeyLbl1.Width - 5
            KeyLbl2.Left = KeyLbl1.Left
        End If
    End Sub

    ''' <summary>
    ''' Hides and disables the separator labels and all five boxes, and disables BtnKey. EnableKey
    ''' reverses this for everything except BtnKey, which stays disabled until KeyText_Changed or
    ''' KeyText0_TextChanged sees a complete key.
    ''' </summary>
    Private Sub DisableKey()
        KeySepLbl0.Visible = False
        KeySepLbl1.Visible = False
        KeySepLbl2.Visible = False
        KeySepLbl3.Visible = False
        KeyText0.Visible = False
        KeyText1.Visible = False
        KeyText2.Visible = False
        KeyText3.Visible = False
        KeyText4.Visible = False
        KeyText0.Enabled = False
        KeyText1.Enabled = False
        KeyText2.Enabled = False
        KeyText3.Enabled = False
        KeyText4.Enabled = False
        BtnKey.Enabled = False
    End Sub

    Private Sub EnableKey()
        KeySepLbl0.Visible = True
        KeySepLbl1.Visible = True
        KeySepLbl2.Visible = True
        KeySepLbl3.Visible = True
        KeyText0.Visible = True
        KeyText1.Visible = True
        KeyText2.Visible = True
        KeyText3.Visible = True
        KeyText4.Visible = True
        KeyText0.Enabled = True
        KeyText1.Enabled = True
        KeyText2.Enabled = True
        KeyText3.Enabled = True
        KeyText4.Enabled = True
    End Sub

    Private Sub TrialPeriod()
        ' In trial mode KeyLbl1 takes KeyLbl2's position and becomes the underlined "Activate
        ' License" link handled by KeyLbl1_Click.
        KeyLbl0.Font = New Font("Arial", 10.2, FontStyle.Bold)
        KeyLbl0.Text = "30 Day Trial Period - Application Extension"
        KeyLbl1.Top = KeyLbl2.Top
        KeyLbl1.Left = KeyLbl2.Left
        KeyLbl1.Text = "Activate License"
        KeyLbl1.Font = New Font("Arial", 10.2, FontStyle.Bold Or FontStyle.Underline)
        KeyLbl1.ForeColor = Color.DarkBlue
        KeyLbl1.Visible = True
    End Sub

    Private Sub ValidLicenseGUI()
        ' Sets the main form's caption and rebuilds this form for a licensed state. Key entry is
        ' hidden, and the labels return to the position saved at load.
        AppExtnFrm.Text = "Application Extension"
        Call DisableKey()
        BtnOK.Text = "&OK"
        ' DisableKey has just disabled BtnKey, so both labels are hidden here. KeyLbl2 is then
        ' made visible as the "&Registered" link.
        If BtnKey.Enabled = False Then
            KeyLbl0.Visible = False
            KeyLbl1.Visible = False
        End If
        KeyLbl0.Text = "Liciense Key:"
        KeyLbl1.ForeColor = Color.Black
        KeyLbl0.Top = SaveKeyLblTop
        KeyLbl0.Left = SaveKeyLblLeft
        KeyLbl2.Left = KeyLbl0.Left
        KeyLbl1.Top = Int(0.5 * AboutFrame.Height)
        KeyLbl1.Left = KeyLbl0.Left
        ' KeyLbl1 ends 20 units below KeyLbl0 and roughly centred. With a frame width of 370 and a
        ' label width of 100, Left = Int(185 - 46) = 139.
        KeyLbl1.Top = KeyLbl0.Top + 20
        KeyLbl1.Left = Int(0.5 * AboutFrame.Width - 0.46 * KeyLbl1.Width)
        KeyLbl1.Font = New Font("Arial", 10.2, FontStyle.Regular)
        KeyLbl2.Visible = True
    End Sub

    Public Sub ClickOK()
        ' BtnKey's caption drives a three-step cycle. "&Reset" clears the boxes after a failure.
        ' Any caption other than "&Accept" opens key entry. "&Accept" validates the key.
        If BtnKey.Text = "&Reset" Then
            BtnKey.Text = "&Accept"
            KeyText0.Text = ""
            KeyText1.Text = ""
            KeyText2.Text = ""
            KeyText3.Text = ""
            KeyText4.Text = ""
            KeyLbl2.Visible = False
            KeyLbl2.Text = "&Registered"
        ElseIf BtnKey.Text <> "&Accept" Then
            BtnKey.Enabled = False
            KeyLbl0.Text = "Enter Key:"
            KeyLbl0.Top = SaveKeyLblTop
            KeyLbl0.Left = SaveKeyLblLeft
            BtnOK.Text = "&Cancel"
            ' Without EasyKeyFlag, only KeyText0 is shown, widened to 53% of the frame and
            ' centred. Otherwise all five boxes appear.
            If EasyKeyFlag = False Then
                KeyText0.Width = 0.53 * AboutFrame.Width
                KeyText0.Left = 0.5 * AboutFrame.Width - 0.5 * KeyText0.Width
                KeyText0.Enabled = True
                KeyText0.Visible = True
            Else
                Call EnableKey()
            End If
            KeyLbl1.Visible = False
            BtnKey.Text = "&Accept"
        Else
            If InvalidKeyFlag = True Or BtnKey.Text = "&Accept" Then
                Regstrn_API_NetFramework.LicenseKey = Nothing
                ' The five boxes are joined. In single-box mode the other four are empty, so a
                ' 25-character KeyText0 alone gives the required length of 25.
                Regstrn_API_NetFramework.LicenseKey = Regstrn_API_NetFramework.LicenseKey + KeyText0.Text + KeyText1.Text + KeyText2.Text +
                    KeyText3.Text + KeyText4.Text
                ' The key is accepted only when a line of PaidLicense.lic contains it. That line,
                ' plus a fixed string, RegApp and "1", is passed to AppRegstn.exe, and LicPaidBit
                ' is set to 2. Only the first matching line is used.
                If Len(Regstrn_API_NetFramework.LicenseKey) = 25 AndAlso File.Exists(Application.StartupPath +
                    "\Docs\App license\PaidLicense.lic") Then
                    Dim sReader As StreamReader = New StreamReader(
                        New FileStream(Application.StartupPath +
                        "\Docs\App license\PaidLicense.lic", FileMode.Open, FileAccess.Read))
                    Do While sReader.Peek() > -1
                        Dim strFileName As String = sReader.ReadLine()
                        If strFileName.Contains(Regstrn_API_NetFramework.LicenseKey) Then
                            strFileName = strFileName + "uJnYfWqDyKirgMZkE" +
                                Regstrn_API_NetFramework.RegApp + "1"
                            Call Regstrn_API_NetFramework.AppShellStartupRev1(True,
                                Application.StartupPath + "\AppRegstn.exe ",
                                strFileName, "cmd", AppWinStyle.NormalFocus)
                            Regstrn_API_NetFramework.LicPaidBit = 2
                            BtnKey.Text = "&Accepted"
                            Exit Do
                        End If
                    Loop
                End If
                ' Success hides BtnKey and switches to the licensed view. Any other outcome resets
                ' LicPaidBit to 0 and shows "Invalid Key", with BtnKey changed to "&Reset".
                If Regstrn_API_NetFramework.LicPaidBit = 2 Then
                    BtnKey.Enabled = False
                    BtnKey.Visible = False
                    Call ValidLicenseGUI()
                    Exit Sub
                Else
                    Regstrn_API_NetFramework.LicPaidBit = 0
                End If
                InvalidKeyFlag = True
                BtnKey.Text = "&Reset"
                BtnOK.Text = "&Cancel"
                KeyLbl2.ForeColor = Color.FromArgb(255, 153, 18, 23)
                KeyLbl2.Text = "Invalid Key"
                KeyLbl2.Visible = True
            End If
        End If
    End Sub

    Private Function ParseKey(strParseKey As String, KeyValuesFlag As Boolean) As String
        Dim PrseValue As String
        Dim sum As Integer
        Dim strDash As String

        strDash = Nothing
        PrseValue = Nothing
        ' The loop inserts a dash after every 5 characters. Inst moves 6 per pass, 5 here plus 1
        ' from Next, until it reaches sum. For "AAAAABBBBBCCCCCDDDDDEEEEE" (sum 29) the result is
        ' "AAAAA-BBBBB-CCCCC-DDDDD-EEEEE".
        sum = strParseKey.Length + 4
        For Inst As Integer = 0 To strParseKey.Length
            If Inst = 0 Then
                strDash = Mid(strParseKey, Inst + 6, strParseKey.Length)
                strParseKey = Replace(strParseKey, Mid(strParseKey, Inst + 6,
                    strParseKey.Length), "-" + Mid(strParseKey, Inst + 6,
                    strParseKey.Length))
            Else
                strDash = Mid(strParseKey, InStr(1, strDash, "-") + Inst, strParseKey.Length)
                strParseKey = Replace(strParseKey, Mid(strDash, InStr(1, strDash,
                    "-") + 6, strDash.Length), "-" + Mid(strDash,
                    InStr(1, strDash, "-") + 6, strDash.Length))
            End If
            Inst = Inst + 5
            If sum <= Inst Then Exit For
        Next
        If KeyValuesFlag Then
            ' Each segment is the 5 characters after the previous segment plus its dash. In the
            ' example, Mid at position 7 gives "BBBBB". The segments fill the five boxes, and the
            ' dashed key is stored in GetEncrypted.
            KeyTextValue(0) = strParseKey.Substring(0, 5)
            KeyTextValue(1) = Mid(strParseKey, InStr(1, strParseKey, KeyTextValue(0)) +
                KeyTextValue(0).Length + 1, KeyTextValue(0).Length)
            KeyTextValue(2) = Mid(strParseKey, InStr(1, strParseKey, KeyTextValue(1)) +
                KeyTextValue(1).Length + 1, KeyTextValue(1).Length)
            KeyTextValue(3) = Mid(strParseKey, InStr(1, strParseKey, KeyTextValue(2)) +
                KeyTextValue(2).Length + 1, KeyTextValue(2).Length)
            KeyTextValue(4) = Mid(strParseKey, InStr(1, strParseKey, KeyTextValue(3)) +
                KeyTextValue(3).Length + 1, KeyTextValue(3).Length)
            KeyText0.Text = KeyTextValue(0)
            KeyText1.Text = KeyTextValue(1)
            KeyText2.Text = KeyTextValue(2)
            KeyText3.Text = KeyTextValue(3)
            KeyText4.Text = KeyTextValue(4)
            Regstrn_API_NetFramework.GetEncrypted = strParseKey
        End If
        Return PrseValue
    End Function

    Private Sub FrmAbout_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Focus returns to the main form's launch button, or to its exit button when launch is
        ' disabled.
        If AppExtnFrm.BtnLaunch.Enabled Then
            AppExtnFrm.BtnLaunch.Focus()
        Else
            AppExtnFrm.BtnExit.Focus()
        End If
    End Sub
End Class
