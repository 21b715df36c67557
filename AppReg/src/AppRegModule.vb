Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Reflection

Module AppRegModule

    Public Const TestFlag As Integer = 1

    '*** Declarations
    Public TrialStart, ScrambleKey As Object, strComputer As String
    Public GetCName, ParseFile, InstApp, LicenseKey As String
    Public GetEncrypted, GetEncryptedKey, AppPath, RegApp As String
    Public ScrambleEncryptedKey, RegVal, InstallSwitch, strMsg As String
    Public strInstaller, strInstallPath As Object, strAppExtsnKey As String
    Public strAppExtsnEncryptedKey As String, NoLicenseFlag As Boolean
    Public GetEncrypedFlag As Boolean, CorruptTimerFlag As Boolean
    Public LicPaidBit As Integer, EasyKeyFlag As Boolean = False

    Sub Main()
        On Error Resume Next
        If Command() <> "QwFyNjUdYkIRRmzU" Then
            StopProcess("cmd.exe")
            StopProcess("conhost.exe")
        End If

        If Command() <> "" Then
            If InStr(1, Command(), "QwFyNjUdYkIRRmzU") > 0 Then
                'Setup installer runs AppRegstn to place it in Software
                'and updates MelriBex License table in HKCU.

                InstApp = "install"

                If InStr(1, Command(), "MSIInstall") > 0 Then
                    AppPath = Trim(Command.Substring(0, InStr(1, Command(), "QwFyNjUdYkIRRmzU") - 1))
                    RegApp = Trim(Mid(AppPath, InStrRev(AppPath, "\", -1, CompareMethod.Text) + 1))
                End If

                If InStr(1, Command(), "MSIInstall") = 0 Then
                    AppPath = Trim(Mid(Reflection.Assembly.GetEntryAssembly.Location, 1, InStrRev(Reflection.Assembly.GetEntryAssembly.Location, "\", -1, CompareMethod.Text) - 1))
                    RegApp = Trim(Mid(AppPath, InStrRev(AppPath, "\", -1, CompareMethod.Text) + 1))
                End If

                '*********************************************************
                'Check if RegApp.exe is in an installable directory
                strInstaller = ASCIIToHex("Installer")
                strInstaller = "{" & strInstaller & "}"
                ParseFile = GetRegThread("SOFTWARE\MelriBex\" & RegApp & "\", strInstaller, False)
                ParseFile = Replace(ParseFile, "{", "")
                ParseFile = Replace(ParseFile, "}", "")
                ParseFile = HexToASCII(ParseFile)
                If ParseFile = AppPath Then
                    strMsg = "Can't install " & RegApp & "." & vbLf & vbLf & "Application already exist." & vbLf & "Will now exit."
                    MsgBox(strMsg, vbCritical, "App Registration: Installation Error")
                    Exit Sub
                Else
                    AppPath = Left(AppPath, InStrRev(AppPath, "\") - 1)
                End If
                '*********************************************************

                KeyLookUp()
                StopProcess("AppRegstn.exe")
                Exit Sub
            End If

            'Get License Paid bit.
            LicPaidBit = CInt(Command.Substring(Command.Length - 1, 1))

            'Get Computer/User Name. To get User Name: System.Environment.UserName
            GetCName = System.Environment.MachineName & "EkZgriKyDaWyYnHz" & System.Environment.UserName
            'Get Encrypted Key
            If LicPaidBit > 0 Then
                GetEncryptedKey = Command()

                'Scramble tabs in license key to recognize as a space
                GetEncryptedKey = "Chr(9)" & Replace(GetEncryptedKey, vbTab, "Chr(9)")
            End If

            Err.Clear()
            'Check if trial licence had been purchased using command line
            'bit from argument from AppRegstn. If bit = 0 then
            'argument was not passed by AppRegstn before process started it's
            'instance.
            If LicPaidBit = 0 Or Err.Number > 0 Then
                LicPaidBit = 3
                AppPath = Trim(Mid(Reflection.Assembly.GetEntryAssembly.Location, 1, InStrRev(Reflection.Assembly.GetEntryAssembly.Location, "\", -1, CompareMethod.Text) - 1))
                AppPath = Trim(Mid(AppPath, 1, InStrRev(AppPath, "\", -1, CompareMethod.Text) - 1))
                RegApp = Trim(Command.Substring(0, Command.Length - 1))
            End If

            'If there is argument but it's not from AppRegstn, then get
            'license key from argument and register into HKCU
            If LicPaidBit = 1 Then
                LicenseKey = GetEncryptedKey
                'Identify key encrypted in AppRegstn to get license
                LicenseKey = Mid(GetEncryptedKey, InStr(1, GetEncryptedKey, "Chr(9)") + 6, GetEncryptedKey.Length)
                LicenseKey = Mid(LicenseKey, InStr(1, LicenseKey, "Chr(9)") + 6, LicenseKey.Length)
                LicenseKey = Mid(LicenseKey, InStr(1, LicenseKey, "Chr(9)") + 6, LicenseKey.Length)
                LicenseKey = Trim(Mid(LicenseKey, 1, 25))

                'Get AppPath, RegApp for Registration Application and
                'Runtime Application
                AppPath = Trim(Mid(Reflection.Assembly.GetEntryAssembly.Location, 1, InStrRev(Reflection.Assembly.GetEntryAssembly.Location, "\", -1, CompareMethod.Text) - 1))
                AppPath = Trim(Mid(AppPath, 1, InStrRev(AppPath, "\", -1, CompareMethod.Text) - 1))
                RegApp = Trim(Mid(Command(), InStr(1, Command(), "uJnYfWqDyKirgMZkE") + Len("uJnYfWqDyKirgMZkE"), Len(Command())))
                RegApp = Trim(RegApp.Substring(0, RegApp.Length - 1))
            End If

            'Call subroutine for checking trial/license key registration.
            KeyLookUp()

        End If

    End Sub

    'Convert ASCII to Hexadecimal value
    Function ASCIIToHex(ByVal strValue As String, Optional ByVal HexValue As String = "", Optional ByVal strHexValue As String = "") As String
        Dim i As Integer
        For i = 1 To Len(strValue)
            HexValue = Hex(Asc(Mid(strValue, i, 1)))

            If i > 1 Then
                strHexValue = strHexValue & HexValue
            Else
                strHexValue = HexValue
            End If
        Next i
        Return strHexValue
    End Function

    Function GetTimerRegInfoNew(GetTimer As String) As String
        'Remove Underscores and any spaces from reg info
        On Error Resume Next

        If LicPaidBit < 2 Then
            GetTimer = Replace(GetTimer, RegApp & " TrAtSlAiRt ", " ")
            GetTimer = Replace(GetTimer, "TrAtSlAiRt ", " ")
            GetTimer = Trim(Replace(GetTimer, "Status:0", ""))
        Else
            GetTimer = Replace(GetTimer, RegApp & " DiApEsNeCiL ", " ")
            GetTimer = Replace(GetTimer, "DiApEsNeCiL ", " ")
            GetTimer = Trim(Replace(GetTimer, "Status:2", ""))
        End If
    End Function

    Function GetTimerRegInfo(GetTimer As String) As String
        'Remove Underscores and any spaces from reg info
        On Error Resume Next

        GetTimer = Replace(GetTimer, RegApp & " TrAtSlAiRt ", " ")
        GetTimer = Replace(GetTimer, "TrAtSlAiRt ", " ")
        GetTimer = Trim(Replace(GetTimer, "Status:0", ""))
        Return GetTimer

    End Function

    'Convert Hexadecimal value to ASCII
    Function HexToASCII(ByVal Encrypted As String) As String
        Dim strHexAscii As String = Nothing
        Dim i As Integer
        Dim Hex1 As Double
        Dim Hex2 As Double
        Dim strHex As String
        'hex couples
        For i = 1 To Encrypted.Length
            'hex couples
            If i > 1 Then
                If (i Mod 2) = 1 Then
                    i = i + 2
                    strHex = Mid(Encrypted, i, 2)
                Else
                    i = i + 1
                    strHex = Mid(Encrypted, i, 2)
                End If
            Else
                strHex = Mid(Encrypted, i, 2)
            End If

            If Mid(strHex, 1, 1).ToUpper = "0" Then Hex2 = 0                                        '   (0000)
            If Mid(strHex, 1, 1).ToUpper = "1" Then Hex2 = 16                                       '   (1000)
            If Mid(strHex, 1, 1).ToUpper = "2" Then Hex2 = 32                                       '   (2000)
            If Mid(strHex, 1, 1).ToUpper = "3" Then Hex2 = 48                                       '   (3000)
            If Mid(strHex, 1, 1).ToUpper = "4" Then Hex2 = 64                                       '   (4000)
            If UCase(Mid(strHex, 1, 1)) = "5" Then Hex2 = 80                                       '   (5000)
            If UCase(Mid(strHex, 1, 1)) = "6" Then Hex2 = 96                                       '   (6000)
            If Mid(strHex, 1, 1).ToUpper = "7" Then Hex2 = 112                                      '   (7000)
            If Mid(strHex, 1, 1).ToUpper = "8" Then Hex2 = 128                                      '   (8000)
            If Mid(strHex, 1, 1).ToUpper = "9" Then Hex2 = 144                                      '   (9000)
            If Mid(strHex, 1, 1).ToUpper = "A" Then Hex2 = 160                                      '   (a000)
            If UCase(Mid(strHex, 1, 1)) = "B" Then Hex2 = 176                                       '   (b000)
            If Mid(strHex, 1, 1).ToUpper = "C" Then Hex2 = 192                                      '   (c000)
            If Mid(strHex, 1, 1).ToUpper = "D" Then Hex2 = 208                                      '   (d000)
            If Mid(strHex, 1, 1).ToUpper = "E" Then Hex2 = 224                                      '   (e000)
            If Mid(strHex, 1, 1).ToUpper = "F" Then Hex2 = 240                                      '   (f000)

            '****
            If Mid(strHex, 2, 1).ToUpper = "0" Then Hex1 = 0                                        '    (0000)
            If Mid(strHex, 2, 1).ToUpper = "1" Then Hex1 = 1                                        '    (0001)
            If Mid(strHex, 2, 1).ToUpper = "2" Then Hex1 = 2                                        '    (0010)
            If Mid(strHex, 2, 1).ToUpper = "3" Then Hex1 = 3                                        '    (0011)
            If Mid(strHex, 2, 1).ToUpper = "4" Then Hex1 = 4                                        '    (0100)
            If UCase(Mid(strHex, 2, 1)) = "5" Then Hex1 = 5                                        '    (0101)
            If UCase(Mid(strHex, 2, 1)) = "6" Then Hex1 = 6                                        '    (0110)
            If Mid(strHex, 2, 1).ToUpper = "7" Then Hex1 = 7                                        '    (0111)
            If Mid(strHex, 2, 1).ToUpper = "8" Then Hex1 = 8                                        '    (1000)
            If Mid(strHex, 2, 1).ToUpper = "9" Then Hex1 = 9                                        '    (1001)
            If Mid(strHex, 2, 1).ToUpper = "A" Then Hex1 = 10                                       '    (1010)
            If Mid(strHex, 2, 1).ToUpper = "B" Then Hex1 = 11                                       '    (1011)
            If Mid(strHex, 2, 1).ToUpper = "C" Then Hex1 = 12                                       '    (1100)
            If Mid(strHex, 2, 1).ToUpper = "D" Then Hex1 = 13                                       '    (1101)
            If Mid(strHex, 2, 1).ToUpper = "E" Then Hex1 = 14                                       '    (1110)
            If Mid(strHex, 2, 1).ToUpper = "F" Then Hex1 = 15                                       '    (1111)

            If Hex1 = 0 And Hex2 = 0 Then Exit For

            If i > 1 Then
                strHexAscii = strHexAscii & (Chr(Int(Hex1 + Hex2)))
            Else
                strHexAscii = (Chr(Int(Hex1 + Hex2)))
            End If

            Hex2 = 0
            Hex1 = 0

        Next i

        Return (strHexAscii)

    End Function

    'Check for Trial Timer/License Key registration files
    Sub KeyLookUp()
        On Error Resume Next

        Err.Clear()
        If InstApp = "install" Then
            LicPaidBit = 0

            'Delete Software\MelriBex registry once Installed key
            'has been added. Installed key will remain for all MelriBex Apps
            Dim rKey As RegistryKey = Registry.CurrentUser
            rKey.DeleteSubKey("SOFTWARE\MelriBex\" & RegApp)

            'AppRegstn has installed app in installer directory.
            InstallSwitch = ASCIIToHex("InstalledIsTrue")
            InstallSwitch = "{" & InstallSwitch & "}"

            'Once files installed, write a 30 day trial into Trial Start timer.
            'Delete Trial Start timer in VB Runtime once installation has been
            'completed.
            TrialStart = TrialStartTime(False)
            TrialStart = Replace(TrialStart, "#", "")

            'Set up Installed bit and Trial Start timer in VB Runtime
            'Set License bit = 0 for 30 day trial and Status Bit: 0 = Trial; 1 = Not registered; 2 = Registered
            LicenseKey = TrialStart & System.Environment.MachineName & "EkZgriKyDaWyYnHz" & System.Environment.UserName & "Status:0"
            ScrambleKey = Replace(LicenseKey, " ", RegApp & " TrAtSlAiRt ")
            ScrambleKey = "TrAtSlAiRt " & ScrambleKey
            'Scramble license string into in HexValue to write into Windows run time reg key
            ScrambleKey = ASCIIToHex(ScrambleKey)

            'Only purpose of GetEncrypedFlag flag is so that saving of information is not required.
            'This is for older version of PCap.exe before license key encryption
            If GetEncrypedFlag Then
                Exit Sub
            End If

            ScrambleKey = "{" & ScrambleKey & "}"
            WriteKeyToReg()

        ElseIf InstApp <> "install" Then

            'Check if RegApp.exe is in an installable directory
            strInstaller = ASCIIToHex("Installer")
            strInstaller = "{" & strInstaller & "}"
            strInstallPath = ASCIIToHex(AppPath & "\" & RegApp)

            ParseFile = GetRegThread("SOFTWARE\MelriBex\" & RegApp & "\", strInstaller, False)
            ParseFile = Replace(ParseFile, "{", "")
            ParseFile = Replace(ParseFile, "}", "")
            ParseFile = HexToASCII(ParseFile)
            If ParseFile <> AppPath & "\" & RegApp And 0 Then
                strMsg = "Can't find installation path." & vbLf & vbLf & RegApp & " will now exit."
                MsgBox(strMsg, vbCritical, "App Registration: Runtime Error")
                CorruptTimerFlag = True
                Exit Sub
            End If

            If LicPaidBit <> 1 And Err.Number = 0 And InstApp <> "install" Then

                'Get Inteneded scrambled app extension key, Eg. Pcap_TrAtSlAiRt, from HKCU
                GetAppExtnKey()

                ParseFile = HexToASCII(ScrambleKey)
                strComputer = ParseFile
                'Check if machine and username field is in HKCU
                'If not in registry, go into trial mode
                'If sticking field not present, go into trial mode
                If Not strComputer.Contains(GetCName) Then
                    'see "GetCName" for computer & Username string format
                    TrialTimer()
                    Exit Sub
                End If

                'Extract Trial start time from HKCU
                ParseFile = Trim(Replace(ParseFile, GetCName, ""))

                'Subroutine to remove underscores and spaces in reg info
                TrialStart = GetTimerRegInfo(ParseFile)
                If InStr(1, ParseFile, "DiApEsNeCiL") > 0 Then

                    'Get Status
                    ParseFile = Mid(ParseFile, InStr(1, ParseFile, "Status:"), 8)

                    LicPaidBit = CInt(ParseFile.Substring(ParseFile.Length - 1, 1))

                Else

                    If DateDiff("d", Now(), CType(TrialStart, Date)) < 0 Then
                        TrialTimer()
                        Exit Sub
                    End If

                    'Get Status
                    'ParseFile contains the status of the trial/license registration
                    'it could be disabled. That's derived from the possible scenario
                    'where user inputs a license key, and data fields have been updated
                    'with DiApEsNeCiL and Status:2
                    'Possible storage: ..........TrAtSlAiRt <date> <time><computer name><user name> Status:0
                    ParseFile = Mid(ParseFile, InStr(1, ParseFile, "Status:"), Len(ParseFile))
                    'Use last bit from status to determine pending = 0; = 1; registered = 2;
                    LicPaidBit = CInt(ParseFile.Substring(ParseFile.Length - 1, 1))

                End If

            End If

        End If

        'Registered 
        If LicPaidBit = 1 Then

            'Get Inteneded scrambled app extension key, Eg. Pcap_TrAtSlAiRt, from HKCU
            GetAppExtnKey()
            ParseFile = HexToASCII(ParseFile)

            If InStr(ParseFile, GetCName) = 0 Then
                TrialTimer()
            Else
                'Write data to register. Scramble into hex values to write to
                'install directory registry key, and AppRegstn key, HKCU.

                'Make registered customer valid for 30 days from point
                'registered by installing an updated trial start that is good
                'for another 30 days.

                TrialStart = Now()
                TrialStart = Replace(TrialStart, "#", "")
                TrialStart = Trim(Mid(TrialStart, InStr(1, TrialStart, " ")))
                TrialStart = TrialStart & CStr(Int(VB.Second(Now())) + 5)
                TrialStart = Replace(TrialStart, " ", "")
                TrialStart = Replace(TrialStart, ":", VB.Second(Now()))
                TrialStart = ScrambleTime(TrialStart)

                'Write future Trial Start time to registry
                'Delete Software/MelriBex/RegApp registry
                Dim rKey As RegistryKey = Registry.CurrentUser
                rKey.DeleteSubKey("SOFTWARE\MelriBex\" & RegApp)

                Dim strIncomingLicKey As String = LicenseKey
                LicenseKey = TrialStart & LicenseKey & TrialStart
                LicenseKey = StrReverse(LicenseKey)
                LicenseKey = ASCIIToHex(LicenseKey)
                LicenseKey = HexToASCII(LicenseKey).ToUpper

                strIncomingLicKey = Mid(LicenseKey, 7, 12)
                LicenseKey = Mid(LicenseKey, 39, 13)
                LicenseKey = LicenseKey & strIncomingLicKey

                'Substitute the new scramble LicenseKey into what was passed from AppRegstn
                'so that the string in HKCU does not have to be modified
                GetEncryptedKey = Replace(GetEncryptedKey, strIncomingLicKey, LicenseKey)

                LicenseKey = LicenseKey & System.Environment.MachineName & "EkZgriKyDaWyYnHz" & System.Environment.UserName & "Status:2"

                InstallSwitch = ASCIIToHex("InstalledIsTrue")
                InstallSwitch = "{" & InstallSwitch & "}"

                'Write key to registry after cleansing keys of it's electronic signature which is TrAtSlAiRt
                ScrambleKey = "DiApEsNeCiL " & LicenseKey & RegApp & " DiApEsNeCiL "

                'Scramble license string into in HexValue to write into Windows run time reg key
                ScrambleKey = ASCIIToHex(ScrambleKey)
                ScrambleKey = "{" & ScrambleKey & "}"

                'Replace License Key with electronic signature in scramble license key eg, smiley face
                'to hexadecimal value for security.
                ScrambleEncryptedKey = "ZhNyYwAAdYkIRGzKe" & GetEncryptedKey & "ZhNyYwAAdYkIRGzKe"
                ScrambleEncryptedKey = ASCIIToHex(ScrambleEncryptedKey)
                ScrambleEncryptedKey = "{" & ScrambleEncryptedKey & "}"
                WriteKeyToReg()
            End If
        ElseIf LicPaidBit = 2 Then

            'Get Inteneded scrambled app extension key, Eg. Pcap_TrAtSlAiRt, from HKCU
            strAppExtsnKey = ASCIIToHex("AppExtsnKey")
            strAppExtsnKey = "{" & strAppExtsnKey & "}"
            strAppExtsnKey = Replace(strAppExtsnKey, ",", "")
            ParseFile = GetRegThread("SOFTWARE\MelriBex\" & RegApp & "\", strAppExtsnKey, False)
            'Remove {} brackets in ASCIIToHex
            ParseFile = Replace(ParseFile, "{", "")
            ParseFile = Replace(ParseFile, "}", "")
            ParseFile = HexToASCII(ParseFile)

            ScrambleKey = ParseFile

            'Replace "Status:2" from scrambled license key to derive stored
            'license key in HKCU. This is an old way of registering.
            'For easy registration, the RegApp app is easily detected before
            'a new license encrypted key is used.
            ParseFile = Replace(ParseFile, "Status:2", "")
            ParseFile = Replace(ParseFile, RegApp & " DiApEsNeCiL ", "")
            ParseFile = Replace(ParseFile, "DiApEsNeCiL ", "")

            'Scramble license string into in HexValue to write into Windows run time reg key
            ScrambleKey = ASCIIToHex(ScrambleKey)
            ScrambleKey = Replace(ScrambleKey, ",", "")
            ScrambleKey = "{" & ScrambleKey & "}"

            'Let's get rid of old style license keys that is still in an
            'unencrypted format
            'Remove everything but "trialstartencryptedpublickey"

            'EasyKeyFlag is for testing new way of registering key. Just a marker.
            ParseFile = Trim(Replace(ParseFile, GetCName, ""))
            'If you find "trialstartencryptedpublickey" string
            ' grab the next string ahead of it to derive in HKCU the
            ' "trialstartverifiedpublic Key" string. Now not in
            ' plain ASCII format, Hexadecimal scrambled format saved in HKCU
            ' as GetEncrypted.
            Dim IntTest As Integer = Len(ParseFile) + 4
            If EasyKeyFlag = True Then
                Dim i As Integer
                For i = 0 To Len(ParseFile)
                    'Replace is just a fancy way of deleting the scrambled string. The
                    ' "-" minus sign char is a non-char marker for re-registering the
                    ' the string minus the encrypted public key.
                    If i = 0 Then
                        GetEncrypted = Mid(ParseFile, i + 6, Len(ParseFile))
                        ParseFile = Replace(ParseFile, Mid(ParseFile, i + 6, Len(ParseFile)), "-" & Mid(ParseFile, i + 6, Len(ParseFile)))
                    Else
                        GetEncrypted = Mid(ParseFile, InStr(1, GetEncrypted, "-") + i, Len(ParseFile))
                        ParseFile = Replace(ParseFile, Mid(GetEncrypted, InStr(1, GetEncrypted, "-") + 6, Len(GetEncrypted)), "-" & Mid(GetEncrypted, InStr(1, GetEncrypted, "-") + 6, Len(GetEncrypted)))
                    End If

                    i = i + 5
                    If i >= IntTest Then
                        Exit For
                    End If
                Next i
            End If

            GetEncrypted = ParseFile

            strAppExtsnEncryptedKey = ASCIIToHex("AppExtsnEncryptedKey")
            strAppExtsnEncryptedKey = "{" & strAppExtsnEncryptedKey & "}"
            strAppExtsnEncryptedKey = Replace(strAppExtsnEncryptedKey, ",", "")
            ParseFile = GetRegThread("SOFTWARE\MelriBex\" & RegApp & "\", strAppExtsnEncryptedKey, False)
            ParseFile = Replace(ParseFile, "{", "")
            ParseFile = Replace(ParseFile, "}", "")
            ParseFile = HexToASCII(ParseFile)
            'Point to encrypted 30 char trialstartencryptedpublickey
            GetEncryptedKey = ParseFile

        End If
        SaveRegThread()

    End Sub

    'A scrambling of encrypted string to savour and scramble
    'the location of the encrypted string from other distinct data
    'in the string.
    Function ScrambleTime(strTime As String) As String
        Dim OutString As String = strTime
        OutString = Replace(OutString, ":", "z")
        OutString = Replace(OutString, "/", "x")
        OutString = Replace(OutString, "0", "H")
        OutString = Replace(OutString, "1", "G")
        OutString = Replace(OutString, "2", "n")
        OutString = Replace(OutString, "3", "K")
        OutString = Replace(OutString, "4", "W")
        OutString = Replace(OutString, "5", "b")
        OutString = Replace(OutString, "6", "j")
        OutString = Replace(OutString, "7", "Y")
        OutString = Replace(OutString, "8", "d")
        OutString = Replace(OutString, "9", "E")
        Return OutString
    End Function

    'Determine the end of the trial period.
    'Trial duration is set to 31 days.
    Function TrialStartTime(ByVal CorruptTimerFlag As Boolean) As Date
        Dim Hours As Long = 744
        Dim StartDate As Date

        Hours = 60 * Hours 'Minutes
        Hours = 60 * Hours 'Seconds
        If CorruptTimerFlag Then Hours = 0
        StartDate = DateAdd("s", Hours, Now())
        TrialStartTime = StartDate
    End Function

    'Check if oldest start time has past and let's calculate if it has expired
    Sub TrialTimer()
        'GetCName is derived from the running machine and user, and
        ' strComputer is derived from the HKCU registry information.
        If InStr(strComputer, GetCName) = 0 Then
            'Remove "EkZgriKyDaWyYnHz" leaving a comma between computer name and user name.
            GetCName = Trim(Replace(GetCName, "EkZgriKyDaWyYnHz", ", "))
            strMsg = "Hardware computer name & user name : " & vbLf & vbLf & GetCName & vbLf & vbLf & "does not match registry license key." & vbLf & RegApp & " is disabled." & vbLf & vbLf & "Uninstall and reinstall " & RegApp & "."
            MsgBox(strMsg, vbCritical, "App Registration: Runtime Error")
            'Disable program by sending a mismatch between Timer Start Time and End Time
            CorruptTimerFlag = True
        Else
            TrialStart = Convert.ToDateTime(TrialStart)
            'Validate date float between Start Point and End Point of 31 days
            If NoLicenseFlag = True Then

                'Final check to see if Registry Key has been entered for license already. If
                'not must start from Step 1 Enter registration Key

                strMsg = "License key registration was not found." & vbLf & "Must first run " & RegApp & " installation." & vbLf & "Contact MelriBex.net on the Contact page." & vbLf & "for any assistance."
                MsgBox(strMsg, vbInformation, "License Information")
                CorruptTimerFlag = True

            Else

                If DateDiff("d", Now(), TrialStart) < 0 Then
                    'The trial period generated program registry, but the first time
                    ' user has entered and activated the tiral period, a flag is
                    ' set for corrupt is equal to false.
                    If CorruptTimerFlag = False Then
                        strMsg = "Please uninstall " & RegApp & "." & vbLf & vbLf & "Please leave feed back on MelriBex.net comments." & vbLf & "Thank You for evaluating " & RegApp & "."
                        MsgBox(strMsg, vbInformation, "License Information - 30 Day Trial Has Ended")
                    Else
                        strMsg = "Unknown or corrupt license. 30 Day Trial Has Ended." & vbLf & vbLf & "Can't find registered settings. " & RegApp & " demo will now be disabled. Contact MelriBex for help on the MelriBex.net Contact page."
                        MsgBox(strMsg, vbCritical, "Runtime Error")
                    End If
                End If

                If InstApp = "install" Then
                    strMsg = "30 Day Trial Has Ended." & vbLf & vbLf & "Found old registry key. " & RegApp & " demo will now be disabled. Contact MelriBex for help on the MelriBex.net Contact page."
                    MsgBox(strMsg, vbCritical, "Runtime Error")

                End If
            End If
        End If 'end computer & username validation if statement

    End Sub 'End trial timer verification

    'Persist information where when program is re-installed but it's registration is license paid and
    'original trial start time is set far beyond 2016/01/01  ... to the day that the registry is deleted
    'not using the uninstaller so that an original license paid user, ie. who paid for the pc version does not
    'need to repurchage it just because he/she changed to a new mobile device. Simply unistall, not using their
    'manufacturer's Win 10 uninstall in Settings, and register with their licence. AppRegstn will prompt them to
    'do so at installation when, and if the uninstall is done in Win Settings, Apps & Features.
    Sub WriteKeyToReg()
        'Refresh Software\MelriBex\ProgramName in HKCU

        strAppExtsnKey = ASCIIToHex("AppExtsnKey")
        strAppExtsnKey = "{" & strAppExtsnKey & "}"
        strAppExtsnKey = Replace(strAppExtsnKey, ",", "")

        strInstaller = ASCIIToHex("Installer")
        strInstaller = "{" & strInstaller & "}"
        strInstallPath = ASCIIToHex(AppPath & "\" & RegApp)
        strInstallPath = "{" & strInstallPath & "}"

        If Registry.CurrentUser.OpenSubKey("Software\MelriBex") Is Nothing Then
            Registry.CurrentUser.CreateSubKey("Software\MelriBex").Close()
            TimerDelay(1)
        End If
        RegAddValue(RegApp, InstallSwitch)

        'Register installation directory in HKCU
        RegAddValue(strInstaller, strInstallPath)

        'Register IP encoding into HKCU
        RegAddValue(strAppExtsnKey, ScrambleKey)

        If LicPaidBit = 1 Then

            strAppExtsnEncryptedKey = ASCIIToHex("AppExtsnEncryptedKey")
            strAppExtsnEncryptedKey = "{" & strAppExtsnEncryptedKey & "}"
            strAppExtsnEncryptedKey = Replace(strAppExtsnEncryptedKey, ",", "")
            'Register IP encoding into HKCU
            RegAddValue(strAppExtsnEncryptedKey, ScrambleEncryptedKey)
        End If

    End Sub

    Sub SaveRegThread()
        If LicPaidBit = 2 Then
            RegAddValue("lk", GetEncrypted)
            RegAddValue("lek", GetEncryptedKey)
        End If

        If LicPaidBit = 0 Then
            RegAddValue("ts", TrialStart.ToString)
        End If

        RegAddValue("ctf", CStr(CorruptTimerFlag))

        RegAddValue("rlc", CStr(LicPaidBit))

    End Sub

    'Write a string value into HKCU\Software\MelriBex\RegApp
    Sub RegAddValue(ByVal strValueName As String, ByVal strValue As String)
        If strValueName Is Nothing Then strValueName = ""
        If strValue Is Nothing Then strValue = ""
        Using rKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\MelriBex\" & RegApp)
            rKey.SetValue(strValueName, strValue, RegistryValueKind.String)
        End Using
    End Sub

    Sub StopProcess(ByVal StopProcess As String)
        Dim pArray() As Process = Process.GetProcesses
        Dim p As Process

        For Each p In pArray
            If p.ProcessName = StopProcess Then
                p.Kill()  ' kill it
            End If
        Next
    End Sub

    '*******************************************************************************
    '* Windows Registry Integration
    '*******************************************************************************
    Function GetRegThread(strKeyPath As String, strValueName As String, DeleteKeyFlag As Boolean) As String

        On Error Resume Next
        Dim WhatReg As String = Nothing
        WhatReg = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & strKeyPath, strValueName, WhatReg)

        If DeleteKeyFlag = False Then
            If Not WhatReg Is Nothing Then WhatReg = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & strKeyPath, strValueName, WhatReg).ToString
            If String.IsNullOrEmpty(WhatReg) Then
                GetRegThread = "NoValue"
            End If
            If Not String.IsNullOrEmpty(WhatReg) Then
                GetRegThread = WhatReg
            End If
            Err.Clear()
            Exit Function
        ElseIf DeleteKeyFlag = True Then
            Dim rKey As RegistryKey = Registry.CurrentUser.OpenSubKey(strKeyPath, True)
            rKey.DeleteValue(strValueName)
            Err.Clear()
            GetRegThread = ""
        End If
    End Function

    'Get Inteneded scrambled encoding pattern, Eg. Pcap_TrAtSlAiRt, from HKCU
    Sub GetAppExtnKey()
        strAppExtsnKey = ASCIIToHex("AppExtsnKey")
        strAppExtsnKey = "{" & strAppExtsnKey & "}"
        strAppExtsnKey = Replace(strAppExtsnKey, ",", "")
        ParseFile = GetRegThread("SOFTWARE\MelriBex\" & RegApp & "\", strAppExtsnKey, False)
        ParseFile = Replace(ParseFile, "{", "")
        ParseFile = Replace(ParseFile, "}", "")
        ScrambleKey = ParseFile

        If LicPaidBit = 2 Then
            'Get Inteneded scrambled app extension key, Eg. Pcap_TrAtSlAiRt, from HKCU
            strAppExtsnEncryptedKey = ASCIIToHex("AppExtsnEncryptedKey")
            strAppExtsnEncryptedKey = "{" & strAppExtsnEncryptedKey & "}"
            strAppExtsnEncryptedKey = Replace(strAppExtsnEncryptedKey, ",", "")
            ParseFile = GetRegThread("SOFTWARE\MelriBex\" & RegApp & "\", strAppExtsnEncryptedKey, False)
            ParseFile = Replace(ParseFile, "{", "")
            ParseFile = Replace(ParseFile, "}", "")
            ScrambleEncryptedKey = ParseFile
        End If
    End Sub

    Sub TimerDelay(EndTime As Double)
        Dim sw As DateTime
        Dim x As Double = EndTime
        sw = DateAdd("s", x, Now())
        While Now < sw
        End While
    End Sub

End Module
