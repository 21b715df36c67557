Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Environment
Imports System.Reflection
Imports System.Management

Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Security.AccessControl

''' <summary>
''' Holds the shared registration, license and launch state that the routines below fill in and
''' read. The fields keep their values between calls, so one routine's result changes how a later
''' one behaves.
''' </summary>
Module Regstrn_API_NetFramework

    ''' <summary>
    ''' Holds the last re-read of the five temporary values in DelTempReg. The array starts as
    ''' Nothing entries, so the first call always enters its loop. Later calls can skip the loop
    ''' when a previous call left every entry at "NoValue".
    ''' </summary>
    Public strDelReg() As String = New String(4) {}    'Delete Temp Registry writes during init.

    ''' <summary>
    ''' Set by GetAppRegProps. It is True when the "ctf" value is missing or empty, and otherwise
    ''' takes the parsed stored setting. TrialTimer uses it to choose between its two messages.
    ''' </summary>
    Public CorruptTimerFlag As Boolean

    ''' <summary>
    ''' Raw "lk" and "lek" registry text read by GetAppRegProps. Both are blanked to "" whenever the
    ''' licensing flags contain no "2".
    ''' </summary>
    Public GetEncrypted, GetEncryptedKey As String
    ''' <summary>
    ''' When True, GetAppRegProps returns as soon as LicenseInfo is built. The corrupt-flag,
    ''' paid-bit and trial-start handling is then skipped.
    ''' </summary>
    Public InitIdFlag As Boolean
    ''' <summary>
    ''' Filled only by the field parsing of GetEncryptedKey in GetAppRegProps. LicenseInfo joins the
    ''' parsed fields into one display string.
    ''' </summary>
    Public LicenseDate, LicenseEmail, LicenseKey, LicenseInfo, LicenseName As String
    ''' <summary>
    ''' LicPaidBit is the number after the semicolon in the "rlc" value. Any nonzero value makes
    ''' GetAppRegProps set TrialStart to Now instead of the stored trial start.
    ''' </summary>
    Public LicDisabled, LicPaidBit As Integer
    ''' <summary>
    ''' Set True on every failing path of CheckRegistn. Nothing in this module sets it back to
    ''' False.
    ''' </summary>
    Public MissAppsFlag As Boolean
    Public TrialStart As Date
    Public strExpression1 As String     'Accessed in many other modules
    Public StrRAPIMsg As String         'Accessed in many other modules
    Public RegApp As String             'Accessed in many other modules

    Public NoRegFlag As Boolean
    ''' <summary>
    ''' Receives the process ID that Shell returns for each "ps" launch. Entries are only ever added
    ''' here.
    ''' </summary>
    Public PSProcIds As New List(Of Integer)   'PowerShell consoles started by AppShellStartupRev1.
    ''' <summary>
    ''' Holds the registry lookup result in CheckRegistn, then its decoded form when that branch
    ''' runs.
    ''' </summary>
    Public MissApps As String

    ''' <summary>
    ''' The cCmd value picks the launch path and is compared case-insensitively: "cmd" runs a
    ''' program or a shell-executed file, "ps" builds a PowerShell command line. Any other value
    ''' only shows a message. Because of On Error Resume Next, a failed launch is silently skipped.
    ''' </summary>
    Public Sub AppShellStartupRev1(ByVal AppFlag As Boolean, ByVal AppPath As String, ByVal myArgs As String, ByVal cCmd As String, ByVal cHide As AppWinStyle)
        ' Created in .Net version 1.82
        '         "myArgs" must be the last argument entered in AppShellStartup subroutine.
        '
        ' AppFlag = True    To shell cmd console
        ' AppFlag = False   Run .net app in context of shell, shell -> cmd,batch,ps1,jscript,vb, ext
        '                   cd "full path to folder"<new line>.\program.ext

        On Error Resume Next

        Dim cnsLine As String = Nothing
        ' Each flag is set by a substring test anywhere in the arguments. For example, a folder
        ' named "txtfiles" also sets the flag.
        Dim aTyp(2) As Boolean 'Check for special arguments
        Dim strCmd As String = ""

        If InStr(1, myArgs.ToLower, "pdf") > 0 Then  'allow pdf's to load as args.
            aTyp(0) = True
        End If
        If InStr(1, myArgs.ToLower, "rtf") > 0 Then  'allow rtf's to load as args.
            aTyp(1) = True
        End If
        If InStr(1, myArgs.ToLower, "txt") > 0 Then  'allow txt's to load as args.
            aTyp(2) = True
        End If
        ' Check for special chars
        If myArgs <> "" And (aTyp(0) Or aTyp(1) Or aTyp(2)) Then myArgs = ChrW(34) & myArgs & ChrW(34)

        If cCmd.ToLower = "cmd" Then                           ' Cmd Console if cCmd = "cmd"

            ' The leading space separates the quoted program path from its parameters on the Shell
            ' command line.
            If myArgs <> "" Then cnsLine = " " & myArgs        '  cmd - Console Parameters defined.
            '                                                  '  cmd - AppFlag: True = Cmd Shell, False = App Shell
            If AppFlag Then
                If myArgs <> "" Then
                    ' When the path names notepad, the program path is bypassed. The argument file
                    ' is opened through Process.Start, which uses the file's shell association in
                    ' the .NET Framework.
                    If InStr(AppPath.ToLower(), "notepad") > 0 Then
                        System.Diagnostics.Process.Start(myArgs)
                    Else
                        ' Wait is False, so Shell returns right away. The program path is quoted
                        ' so that spaces in it survive.
                        Shell(ChrW(34) & AppPath & ChrW(34) & cnsLine, cHide, False, -1)
                    End If
                Else
                    If InStr(AppPath.ToLower(), "notepad") > 0 Then
                        System.Diagnostics.Process.Start(AppPath)
                    Else
                        Shell(ChrW(34) & AppPath & ChrW(34), cHide, False, -1)
                    End If
                End If
            Else
                ' With AppFlag False, myArgs itself is the file to open through the shell and
                ' AppPath is ignored. Only Hide and NormalFocus are mapped to window styles; any
                ' other style keeps the default.
                Dim psi As ProcessStartInfo = New ProcessStartInfo(myArgs)
                Dim p As Process = New Process()

                psi.UseShellExecute = True
                If cHide = AppWinStyle.Hide Then psi.WindowStyle = ProcessWindowStyle.Hidden
                If cHide = AppWinStyle.NormalFocus Then
                    psi.WindowStyle = ProcessWindowStyle.Normal
                End If
                p.StartInfo = psi
                p.Start()

            End If

        ElseIf cCmd.ToLower = "ps" Then                         ' Power Shell Console if cCmd = "ps"
            '
            If InStr(1, AppPath.ToLower, "-noexit") > 0 Or InStr(1, myArgs.ToLower, "-noexit") > 0 Then
                ' The switch is removed from whichever string holds it. Because Replace works on
                ' the lowercased text, the whole string also becomes lowercase. For example,
                ' "C:\S\Run.ps1 -NoExit" becomes "c:\s\run.ps1".
                strCmd = "-noexit"
                If InStr(1, AppPath.ToLower, "-noexit") > 0 Then AppPath = Trim(Replace(AppPath.ToLower, "-noexit", ""))
                If InStr(1, myArgs.ToLower, "-noexit") > 0 Then myArgs = Trim(Replace(myArgs.ToLower, "-noexit", ""))
            End If
            '
            If AppPath = "" Then
                StrRAPIMsg = "No powershell file can be found." &
                    vbLf & "Check input arguments."
                MsgBox(StrRAPIMsg, MsgBoxStyle.Critical, "Command Counsole Missing Error")
            Else
                ' These steps split the script path at its last backslash and expect at least one
                ' backslash. Trace with "c:\scripts\run.ps1": AppPath becomes "c:\scripts",
                ' Replace leaves "\run.ps1", and Mid from position 2 gives "run.ps1".
                strExpression1 = AppPath
                AppPath = Trim(Mid(AppPath, 1, InStrRev(AppPath, "\", -1, vbTextCompare) - 1))
                strExpression1 = Replace(strExpression1, AppPath, "")
                strExpression1 = Trim(Mid(strExpression1, 2, strExpression1.Length))

                ' Check if a space exists in the Appath.  If a space exists: add quotes "" around the path
                ' Add escape char single quote ' and double quotes ""
                If InStr(1, AppPath.ToLower, " ") > 0 Then AppPath = CheckObjShellspaces(AppPath)
                If InStr(1, strExpression1, " ") > 0 Then strExpression1 = CheckObjShellspaces(strExpression1)

                ' The script name and its arguments are each wrapped in double quotes. For
                ' example, run.ps1 with the argument x becomes "run.ps1" "x".
                If myArgs <> "" Then strExpression1 = """" & strExpression1 & """ " & """" & myArgs & """" Else strExpression1 = """" & strExpression1 & """"

                ' Builds a change-directory command, a carriage return, then the relative script
                ' call. For example: cd "c:\scripts", then ./"run.ps1".
                AppPath = "cd " & """" & AppPath.ToLower & """" & vbCr & "./" & strExpression1

                ' The -noexit variant keeps the console open and uses the Bypass policy. The other
                ' variant closes when the script ends and uses Unrestricted.
                If InStr(1, strCmd.ToLower, "-noexit") > 0 Then
                    cnsLine = "C:\Windows\system32\WindowsPowerShell\v1.0\powershell.exe -sta -noProfile -NonInteractive  -nologo -ExecutionPolicy Bypass -NoExit -Command " & AppPath
                Else
                    cnsLine = "C:\Windows\System32\WindowsPowerShell\v1.0\powershell.exe -sta -noProfile -NonInteractive  -nologo -ExecutionPolicy Unrestricted -command " & AppPath
                End If
                ' Shell returns the new PowerShell process ID, which is stored so the console can
                ' be found again.
                PSProcIds.Add(Shell(cnsLine, cHide, False, -1))
            End If
            '
        Else
            StrRAPIMsg = "Command console argument must be" & vbLf &
            "defined as command console" & ChrW(34) & "cmd" & ChrW(34) & " or" & vbLf &
            ChrW(34) & "powershell console " & ChrW(34) & "ps" & ChrW(34) & "." & vbLf & vbLf &
            "Application will now exit."
            MsgBox(StrRAPIMsg, MsgBoxStyle.Critical, "Application Startup Error")
        End If

    End Sub

    ''' <summary>
    ''' Reads a value under HKEY_CURRENT_USER. In read mode it returns "NoValue" for a missing or
    ''' empty value, and the value text otherwise. In delete mode it returns "" after deleting, or
    ''' leaves Nothing and sets NoRegFlag when there was nothing to delete.
    ''' </summary>
    Public Function GetRegThread(ByVal strKeyPath As String, ByVal strValueName As String, ByVal DeleteKeyFlag As Boolean) As String
        ' Created in VB version .77
        On Error Resume Next
        Dim oKey As Object = Nothing
        Dim strKey As String = Nothing
        Dim regKeys As Object = Nothing

        GetRegThread = Nothing
        ' regKeys is Nothing at this point, so GetValue gives Nothing both when the value is
        ' absent and when the key is absent.
        regKeys = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & strKeyPath, strValueName, regKeys)

        If DeleteKeyFlag = False Then
            If String.IsNullOrEmpty(regKeys) Then : GetRegThread = "NoValue" : End If
            If Not String.IsNullOrEmpty(regKeys) Then : GetRegThread = regKeys : End If
            Err.Clear()
        Else
            If DeleteKeyFlag = True Then
                ' The subkey is opened writable because DeleteValue needs write access. It is only
                ' used after a non-empty read, which shows that the key exists.
                Dim regSubKey As RegistryKey = Registry.CurrentUser.OpenSubKey(strKeyPath, True)
                If Not String.IsNullOrEmpty(regKeys) Then
                    regSubKey.DeleteValue(strValueName)
                    Err.Clear()
                    GetRegThread = ""
                Else : NoRegFlag = True
                End If
            End If
        End If
    End Function

    Public Sub CheckRegistn(ByVal GetRegPath As String, ByVal RAPITestFlag As Integer)

        ' Takes the text after the last backslash of the entry assembly path. For example,
        ' "C:\Apps\Tool.exe" gives "Tool.exe".
        Dim CurrentApp As String = Mid(Assembly.GetEntryAssembly.Location, InStrRev(Assembly.GetEntryAssembly.Location, "\", -1, vbTextCompare) + 1, Assembly.GetEntryAssembly.Location.Length)
        ' The subkey and the value have the same name, given by GetRegPath.
        MissApps = GetRegThread("SOFTWARE\MelriBex\" & GetRegPath & "\", GetRegPath, False) 'Look in the registry if the app is registered.

        ' A RAPITestFlag of 0 enforces the install location through a case-insensitive containment
        ' test. Any other value skips this test and goes straight to the registry and executable
        ' checks.
        If RAPITestFlag = 0 And InStr(Assembly.GetEntryAssembly.Location.ToLower, "C:\Program Files\MelriBex".ToLower) = 0 Then
            StrRAPIMsg = GetRegPath & " folder must be first" &
                vbLf & "installed in C:\Program Files\MelriBex." &
                vbLf & vbLf & "Install is now exiting."
            MsgBox(StrRAPIMsg, MsgBoxStyle.Critical, RegApp & " Installation Error")
            Err.Clear()
            MissAppsFlag = True
        Else
            ' In this branch the braces are stripped and the rest is decoded by HexToASCII. The
            ' decoded text must equal "InstalledIsTrue", otherwise the routine fails early.
            If MissApps = "NoValue" Then
                MissApps = Replace(MissApps, "{", "")
                MissApps = Replace(MissApps, "}", "")
                MissApps = HexToASCII(MissApps)
                If MissApps <> "InstalledIsTrue" Then
                    StrRAPIMsg = "Can't find installation key." &
                        vbLf & vbLf & RegApp & " will now exit." &
                        vbLf & "Contact MelriBex for help on the" &
                        vbLf & "MelriBex.net Contact page."
                    MsgBox(StrRAPIMsg, MsgBoxStyle.Critical, RegApp & " Runtime Error")
                    MissAppsFlag = True
                    ' Leaving here skips the registration executable check below.
                    Exit Sub
                End If
            End If

            ' The registration executable must sit in the startup folder. When it is present,
            ' nothing is done.
            Dim FileName As New System.IO.FileInfo(Application.StartupPath & "\AppRegstn.exe") 'Does AppRegstn.exe exist.
            If Not FileName.Exists Then
                StrRAPIMsg = "30 Day Trial Has Ended." & vbLf & vbLf & "Can't find App Registration application:" & vbLf & vbLf & Application.StartupPath & "\AppRegstn.exe" & vbLf & vbLf & GetRegPath & " has been disabled." & vbLf & "Contact MelriBex For help On the MelriBex.net Contact page."
                MsgBox(StrRAPIMsg, MsgBoxStyle.Critical, RegApp & " Application Missing Error")
                MissAppsFlag = True
            Else
            End If
        End If

    End Sub

    ''' <summary>
    ''' Polls five registry values for up to 30 seconds, then erases them through DelTempReg, then
    ''' parses the copies kept in memory. The reads must come before DelTempReg, or the values would
    ''' already be gone.
    ''' </summary>
    Public Sub GetAppRegProps(ByVal AppName As String) ' App Properties: Key, Subkey,
        ' Created in VB.Net version .77
        On Error Resume Next

        ' Sets the 30-second limit for polling. The loop ends early only once all four watched
        ' strings differ from "NoValue".
        Dim Endtime As Date = DateAdd("s", 30, Now)
        GetEncrypted = "NoValue"
        Dim GetCorruptFlag As String = "NoValue", GetTrialStart As String = "NoValue", GetRegLicensingFlags As String = "NoValue"

        Do Until GetEncrypted <> "NoValue" And
                      GetCorruptFlag <> "NoValue" And
                      GetTrialStart <> "NoValue" And
                      GetRegLicensingFlags <> "NoValue"
            GetCorruptFlag = GetRegThread("SOFTWARE\MelriBex\" & AppName, "ctf", False)
            GetTrialStart = GetRegThread("SOFTWARE\MelriBex\" & AppName, "ts", False) ' This is a encrypted App name (AppName restricted = TrialStart)
            GetRegLicensingFlags = GetRegThread("SOFTWARE\MelriBex\" & AppName, "rlc", False) ' Get the licensing flags

            GetEncrypted = GetRegThread("SOFTWARE\MelriBex\" & AppName, "lk", False) ' This is a encrypted Key verification

            GetEncryptedKey = GetRegThread("SOFTWARE\MelriBex\" & AppName, "lek", False) ' This is a encrypted verification. (aka LicenseKey)
            ' A "2" anywhere in the raw flag text, including before the semicolon, counts as
            ' licensed. Setting the unused strings to "" counts as "not NoValue", so the loop can
            ' end without them.
            If InStr(1, GetRegLicensingFlags, "2") = 0 Then : GetEncrypted = "" : GetEncryptedKey = "" : End If ' Not licensed
            If InStr(1, GetRegLicensingFlags, "2") > 0 Then : GetTrialStart = "" : End If ' is licensed so don't erase start time

            If Now >= Endtime Then Exit Do
        Loop
        ' DelTempReg gets its own 30-second budget, counted from the end of polling.
        DelTempReg(AppName, DateAdd("s", 30, Now))

        If (GetEncrypted <> "NoValue") And (GetRegLicensingFlags <> "0") Then
            ' Keeps the text after the first semicolon. For example, "k;ABC" becomes "ABC".
            ' Without a semicolon, InStr gives 0 and the whole string is kept.
            GetEncrypted = Mid(GetEncrypted, InStr(1, GetEncrypted, ";") + 1, GetEncrypted.Length) ' Strip off the keyvalue.
        End If

        If (GetEncryptedKey <> "NoValue") And (GetRegLicensingFlags <> "0") Then
            ' The markers are the literal six-character text "Chr(9)", not a tab, so +6 steps past
            ' one marker. If the fields are f0 to f8 between markers, the date is f1, the name is
            ' f5 and the email is f7.
            LicenseDate = Mid(GetEncryptedKey, InStr(1, GetEncryptedKey, "Chr(9)") + 6, GetEncryptedKey.Length)
            LicenseDate = Mid(LicenseDate, 1, InStr(1, LicenseDate, "Chr(9)") - 1)
            LicenseName = Mid(GetEncryptedKey, InStr(1, GetEncryptedKey, "Chr(9)") + 6, GetEncryptedKey.Length)
            LicenseName = Mid(LicenseName, InStr(1, LicenseName, "Chr(9)") + 6, LicenseName.Length)
            LicenseName = Mid(LicenseName, InStr(1, LicenseName, "Chr(9)") + 6, LicenseName.Length)
            LicenseName = Mid(LicenseName, InStr(1, LicenseName, "Chr(9)") + 6, LicenseName.Length)
            LicenseName = Mid(LicenseName, InStr(1, LicenseName, "Chr(9)") + 6, LicenseName.Length)
            LicenseName = Trim(Mid(LicenseName, 1, InStr(1, LicenseName, "Chr(9)") - 1))
            LicenseEmail = Mid(GetEncryptedKey, InStr(1, GetEncryptedKey, "Chr(9)") + 6, GetEncryptedKey.Length)
            LicenseEmail = Mid(LicenseEmail, InStr(1, LicenseEmail, "Chr(9)") + 6, LicenseEmail.Length)
            LicenseEmail = Mid(LicenseEmail, InStr(1, LicenseEmail, "Chr(9)") + 6, LicenseEmail.Length)
            LicenseEmail = Mid(LicenseEmail, InStr(1, LicenseEmail, "Chr(9)") + 6, LicenseEmail.Length)
            LicenseEmail = Mid(LicenseEmail, InStr(1, LicenseEmail, "Chr(9)") + 6, LicenseEmail.Length)
            LicenseEmail = Mid(LicenseEmail, InStr(1, LicenseEmail, "Chr(9)") + 6, LicenseEmail.Length)
            LicenseEmail = Mid(LicenseEmail, InStr(1, LicenseEmail, "Chr(9)") + 6, LicenseEmail.Length)
            LicenseEmail = Trim(Mid(LicenseEmail, 1, InStr(1, LicenseEmail, "Chr(9)") - 1))
            LicenseInfo = "License: " & vbLf &
                 vbTab & "Date: " & LicenseDate & vbLf &
                 vbTab & "Name: " & LicenseName & vbLf &
                 vbTab & "Email: " & LicenseEmail & vbLf & vbLf &
                 vbTab & "Key: " & GetEncrypted
            If InitIdFlag Then Exit Sub                               ' Exit if only need to init app info in registry
        End If

        ' Each value loses its prefix up to the first semicolon, the same way as the key above.
        If GetCorruptFlag <> "NoValue" Then GetCorruptFlag = Mid(GetCorruptFlag, InStr(1, GetCorruptFlag, ";") + 1, GetCorruptFlag.Length)                     ' Strip off the keyvalue
        If GetTrialStart <> "NoValue" Then GetTrialStart = Mid(GetTrialStart, InStr(1, GetTrialStart, ";") + 1, GetTrialStart.Length)                           ' Strip off the keyvalue
        If GetRegLicensingFlags <> "NoValue" Then GetRegLicensingFlags = Mid(GetRegLicensingFlags, InStr(1, GetRegLicensingFlags, ";") + 1, GetRegLicensingFlags.Length)                  ' Strip off the keyvalue

        ' Int converts the flag text to a number. If the conversion fails, the error is skipped
        ' and LicPaidBit keeps its earlier value.
        If GetRegLicensingFlags <> "NoValue" And GetCorruptFlag <> "NoValue" Then LicPaidBit = Int(GetRegLicensingFlags)

        ' Convert.ToBoolean accepts "True" or "False" in any case. Other text raises an error,
        ' which is skipped, leaving the previous flag value.
        If (GetCorruptFlag <> "") And (GetCorruptFlag <> "NoValue") Then CorruptTimerFlag = Convert.ToBoolean(GetCorruptFlag) ' if not empty, get true setting from registry
        If GetCorruptFlag = "" Or GetCorruptFlag = "NoValue" Then CorruptTimerFlag = True ' if empty, assume Corrupted installation.

        ' The stored start text is converted to a Date only when the paid bit is 0. Every other
        ' case starts the trial clock at Now.
        If (GetTrialStart <> "NoValue") And (LicPaidBit = 0) Then
            TrialStart = GetTrialStart
        Else
            TrialStart = Now
        End If

        Err.Clear()
        ' A corrupt or missing flag costs a one-second busy wait.
        If CorruptTimerFlag Then TimerDelay(1)
    End Sub

    Public Sub TrialTimer(ByVal AppName As String)
        If TrialStart <> Now Then TrialStart = TrialStart
        ' TrialStart is compared as stored, with no added trial length. Any past time, including a
        ' Now captured earlier by GetAppRegProps, triggers a message.
        If Now > TrialStart Then
            If CorruptTimerFlag = False Then
                StrRAPIMsg = "30 day trial has ended." & vbLf & vbLf & "Run uninstall to delete " & AppName & " Demo." & " Please leave feed back on MelriBex.net comments." & vbLf & vbLf & "Thank You for evaluating " & AppName & "."
                MsgBox(StrRAPIMsg, MsgBoxStyle.Information, "License Information")
            Else
                ' Registry values are corrupted.
                StrRAPIMsg = "Unknown registration." & vbLf & vbLf & "Can't find registered settings. " & AppName & " will has been disabled. Contact MelriBex for help on the MelriBex.net Contact page."
                MsgBox(StrRAPIMsg, MsgBoxStyle.Critical, "Runtime Error")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks a path that contains a space for PowerShell. It puts a single quote after the last
    ''' backslash before the first space and another at the end. It expects a backslash before that
    ''' space. Trace with "c:\my scripts": strShort is "c:\my ", Replace from position 3 gives "\'my
    ''' ", and the result is "c:\'my scripts'".
    ''' </summary>
    Public Function CheckObjShellspaces(ByVal strChk As String) As String
        Dim strRest As String

        ' Check if a space exists in the path.  If a space exists: add quotes ' and double quotes "".
        ' Add escape char single quote ' and double quotes ""
        strRest = Mid(strChk, InStr(1, strChk, " "), strChk.Length) & "'"
        Dim strShort As String = Left(strChk, InStr(1, strChk, " "))
        Dim strFolder As String = Replace(strShort, "\", "\'", InStrRev(strShort, "\", -1, vbTextCompare) - 0)
        strChk = Left(strShort, InStrRev(strShort, "\", -1, vbTextCompare) - 1) & Trim(strFolder) & strRest
        CheckObjShellspaces = strChk

    End Function

    ''' <summary>
    ''' Turns each pair of hexadecimal digits into one character. For example, "41" gives 4*16+1 =
    ''' 65, which is "A". A pair that evaluates to zero, such as "00" or two non-hex characters,
    ''' ends the decoding. Empty input returns Nothing.
    ''' </summary>
    Public Function HexToASCII(ByVal Encrypted As String) As String
        ' Created in version 0.77
        Dim CleanCode As Double
        Dim BuildCode As String
        Dim Multiplier As Double
        Dim Length, Incr As Integer

        HexToASCII = Nothing

        Length = Encrypted.Length

        ' The index moves itself: after the first pair, Next always delivers an even Incr. The
        ' even branch then advances it to the start of the next pair, so the reads happen at
        ' positions 1, 3, 5 and so on.
        For Incr = 1 To Length ' Step by two because each letter is coded by two characters.
            If Incr > 1 Then
                If Incr Mod 2 = 1 Then
                    Incr = Incr + 2
                    BuildCode = Mid(Encrypted, Incr, 2)
                Else
                    Incr = Incr + 1
                    BuildCode = Mid(Encrypted, Incr, 2)
                End If
            Else
                BuildCode = Mid(Encrypted, Incr, 2)
            End If

            ' The first digit gives the high nibble as a multiple of 16. A digit that is not hex
            ' leaves 0, because both parts are reset after every character.
            If Mid(BuildCode, 1, 1).ToUpper = "0" Then Multiplier = 0
            If Mid(BuildCode, 1, 1).ToUpper = "1" Then Multiplier = 16
            If Mid(BuildCode, 1, 1).ToUpper = "2" Then Multiplier = 32
            If Mid(BuildCode, 1, 1).ToUpper = "3" Then Multiplier = 48
            If Mid(BuildCode, 1, 1).ToUpper = "4" Then Multiplier = 64
            If UCase(Mid(BuildCode, 1, 1)) = "5" Then Multiplier = 80
            If UCase(Mid(BuildCode, 1, 1)) = "6" Then Multiplier = 96
            If Mid(BuildCode, 1, 1).ToUpper = "7" Then Multiplier = 112
            If Mid(BuildCode, 1, 1).ToUpper = "8" Then Multiplier = 128
            If Mid(BuildCode, 1, 1).ToUpper = "9" Then Multiplier = 144
            If Mid(BuildCode, 1, 1).ToUpper = "A" Then Multiplier = 160
            If UCase(Mid(BuildCode, 1, 1)) = "B" Then Multiplier = 176
            If Mid(BuildCode, 1, 1).ToUpper = "C" Then Multiplier = 192
            If Mid(BuildCode, 1, 1).ToUpper = "D" Then Multiplier = 208
            If Mid(BuildCode, 1, 1).ToUpper = "E" Then Multiplier = 224
            If Mid(BuildCode, 1, 1).ToUpper = "F" Then Multiplier = 240

            If Mid(BuildCode, 2, 1).ToUpper = "0" Then CleanCode = 0
            If Mid(BuildCode, 2, 1).ToUpper = "1" Then CleanCode = 1
            If Mid(BuildCode, 2, 1).ToUpper = "2" Then CleanCode = 2
            If Mid(BuildCode, 2, 1).ToUpper = "3" Then CleanCode = 3
            If Mid(BuildCode, 2, 1).ToUpper = "4" Then CleanCode = 4
            If UCase(Mid(BuildCode, 2, 1)) = "5" Then CleanCode = 5
            If UCase(Mid(BuildCode, 2, 1)) = "6" Then CleanCode = 6
            If Mid(BuildCode, 2, 1).ToUpper = "7" Then CleanCode = 7
            If Mid(BuildCode, 2, 1).ToUpper = "8" Then CleanCode = 8
            If Mid(BuildCode, 2, 1).ToUpper = "9" Then CleanCode = 9
            If Mid(BuildCode, 2, 1).ToUpper = "A" Then CleanCode = 10
            If Mid(BuildCode, 2, 1).ToUpper = "B" Then CleanCode = 11
            If Mid(BuildCode, 2, 1).ToUpper = "C" Then CleanCode = 12
            If Mid(BuildCode, 2, 1).ToUpper = "D" Then CleanCode = 13
            If Mid(BuildCode, 2, 1).ToUpper = "E" Then CleanCode = 14
            If Mid(BuildCode, 2, 1).ToUpper = "F" Then CleanCode = 15

            If CleanCode = 0 And Multiplier = 0 Then Exit For

            If Incr > 1 Then
                HexToASCII = HexToASCII & Chr(Int(CleanCode + Multiplier))
            Else
                HexToASCII = Chr(Int(CleanCode + Multiplier))
            End If

            Multiplier = 0
            CleanCode = 0
        Next
    End Function

    ''' <summary>
    ''' Kills every running process whose name, without ".exe", matches exactly. Failures such as
    ''' access denied are skipped.
    ''' </summary>
    Public Sub StopProcess(ByVal GetProcessName As String)
        On Error Resume Next
        Dim strP As Process
        Dim strProc() As Process = System.Diagnostics.Process.GetProcesses
        For Each strP In strProc
            Debug.Print(strP.ProcessName)
            If strP.ProcessName = GetProcessName Then strP.Kill()
        Next
    End Sub

    ''' <summary>
    ''' Deletes the five temporary values, then re-reads them. It repeats until every re-read
    ''' reports "NoValue" or StopDelay has passed.
    ''' </summary>
    Public Sub DelTempReg(ByVal AppName As String, ByVal StopDelay As Date)
        ' Created in .Net version 1.82
        ' Delete temp registry settings in install process.
        Do Until strDelReg(0) = "NoValue" And
                       strDelReg(1) = "NoValue" And
                       strDelReg(2) = "NoValue" And
                       strDelReg(3) = "NoValue" And
                       strDelReg(4) = "NoValue"
            Dim strDeletingNow As String = GetRegThread("SOFTWARE\MelriBex\" & AppName & "\", "lk", True)    'Erasing Licensing key
            strDeletingNow = GetRegThread("SOFTWARE\MelriBex\" & AppName & "\", "lek", True)    'Erasing App key.
            strDeletingNow = GetRegThread("SOFTWARE\MelriBex\" & AppName & "\", "ctf", True)    'Erasing App key.
            strDeletingNow = GetRegThread("SOFTWARE\MelriBex\" & AppName & "\", "ts", True)    'Erasing App key.
            strDeletingNow = GetRegThread("SOFTWARE\MelriBex\" & AppName & "\", "rlc", True)    'Erasing App key.

            strDelReg(0) = GetRegThread("SOFTWARE\MelriBex\" & AppName & "\", "lk", False) ' This is a encrypted Key verification
            strDelReg(1) = GetRegThread("SOFTWARE\MelriBex\" & AppName & "\", "lk", False)
            strDelReg(2) = GetRegThread("SOFTWARE\MelriBex\" & AppName & "\", "ctf", False)
            strDelReg(3) = GetRegThread("SOFTWARE\MelriBex\" & AppName & "\", "ts", False)
            strDelReg(4) = GetRegThread("SOFTWARE\MelriBex\" & AppName & "\", "rlc", False)

            ' StopDelay limits the loop, so a value that cannot be deleted does not block startup
            ' forever.
            If Now >= StopDelay Then Exit Do
        Loop

    End Sub

    ''' <summary>
    ''' Busy-waits for StopTimer seconds and keeps a CPU core busy meanwhile. A zero or negative
    ''' StopTimer returns immediately.
    ''' </summary>
    Public Sub TimerDelay(ByVal StopTimer As Long)
        ' Created in .Net version 1.82
        Dim TopTime = DateAdd("s", StopTimer, Now)

        Do Until Now >= TopTime
            ' GO thru the termination loop.
        Loop
    End Sub

End Module
