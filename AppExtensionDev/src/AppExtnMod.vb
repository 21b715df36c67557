' Boots a launcher window from a configuration file with one setting per line, then starts an
' external program (exe, ps1, bat, cmd or scr) and waits until its process appears. Main copies
' AppConfig.dat into a per-user AppData folder through TransferFiles, reads the copy into the
' shared ConfigProps array with GetPropsThread, validates it, and calls SetConfigProps, which
' walks each index and applies it to the single form AppExtnFrm. LoadApp then uses the
' registration state and settings 8 and 48 to decide whether to call LaunchAppExtn at once;
' otherwise the form's buttons and the About/Help combo drive LaunchAppExtn, AuxBtnClick, HelpFile
' and UnloadApp later. Module fields such as ConfigProps, AppPath, strGetArgs, strMsg and the
' saved process ids are shared by all of these, so ConfigProps must be loaded and normalised
' before any of them index into it. FrmsUnload deletes the per-user folder and closes the form,
' and the later load-error exits call it.
Imports System.IO
Imports System.Reflection
Imports App_Extension_Dev.Regstrn_API_NetFramework
Imports System.Management

''' <summary>
''' Module members are shared globally, so every procedure here reads and writes the same form,
''' settings array and process ids.
''' </summary>
Module AppExtnMod
    ''' <summary>
    ''' The one form instance that all layout code writes to; it is created with the module's
    ''' fields, before Main reads any settings.
    ''' </summary>
    Public AppExtnFrm As AppExtn0 = New AppExtn0
    ''' <summary>
    ''' Holds different paths at different times. Main sets it to the folder of the entry
    ''' executable. SetConfigProps, GetArgs and LaunchAppExtn overwrite it with the external
    ''' program's path, and HelpFile sets it back to the executable folder. TransferFiles has a
    ''' parameter of the same name that hides this field.
    ''' </summary>
    Public AppPath As String
    Public CanldAL As Boolean
    ''' <summary>
    ''' Arguments that follow the program path in setting 2; GetArgs or LaunchAppExtn fills it, and
    ''' it is passed to AppShellStartupRev1.
    ''' </summary>
    Public strGetArgs As String = Nothing
    ''' <summary>
    ''' Set True by GetArgs after it splits setting 2 at a known extension. While it is True,
    ''' LaunchAppExtn keeps those arguments instead of recomputing them from the process name. No
    ''' code here sets it back to False.
    ''' </summary>
    Public DiffNameFlag As Boolean
    Public GetAux As Boolean
    ''' <summary>
    ''' Process id of the launched program as found by the WMI query; LaunchAppExtn loops until it
    ''' is non-zero, and AuxBtnClick recomputes it.
    ''' </summary>
    Public GetActProcess As Long
    ''' <summary>
    ''' Last id recorded by LaunchAppExtn; AuxBtnClick and StopProcessId act only on the process
    ''' with this id, so another instance with the same name is left alone.
    ''' </summary>
    Public SaveActProcess As Long
    ''' <summary>
    ''' Set from GetProcess before a launch; a non-zero value means the program is already running,
    ''' and LaunchAppExtn stops there.
    ''' </summary>
    Public SaveCurrentProcess As Long
    ''' <summary>
    ''' Start of the 30-second wait in GetProcess, set again on each call.
    ''' </summary>
    Public StartTime As Object
    ''' <summary>
    ''' Shared message text. SetConfigProps leaves warnings here without showing them, and Main
    ''' shows whatever is left at the end when a setting carries an out-of-range marker. A later
    ''' writer therefore replaces an earlier warning.
    ''' </summary>
    Public strMsg As String
    ''' <summary>
    ''' Set by CheckConfigFileInfo when it fills ConfigProps with defaults; Main then disables the
    ''' Launch button.
    ''' </summary>
    Public NoDataFileFlag As Boolean
    ''' <summary>
    ''' Red, green and blue parts, as text, of the last R,G,B setting parsed; Main reuses them to
    ''' pick the hot colour.
    ''' </summary>
    Public GetR As String
    Public GetG As String
    Public GetB As String
    ''' <summary>
    ''' Foreground colour from setting 12, kept after SetConfigProps for other code to read.
    ''' </summary>
    Public GetForeColar As System.Drawing.Color
    ''' <summary>
    ''' Chosen in Main from the background brightness: light yellow on dark backgrounds, dark blue
    ''' on light ones.
    ''' </summary>
    Public HotForeColar As System.Drawing.Color
    ''' <summary>
    ''' Fixed, fully opaque colour (alpha 255).
    ''' </summary>
    Public TBHotForeColar As Drawing.Color = System.Drawing.Color.FromArgb(255, 0, 124, 255)
    Public strExpression2 As String
    ''' <summary>
    ''' Set True at the start of LaunchAppExtn, and set back to False when its path checks fail or
    ''' when GetArgs finds no supported extension.
    ''' </summary>
    Public EAStartedFlag As Boolean
    ''' <summary>
    ''' Set True just before FrmsUnload on the configuration and trial-date failures in Main,
    ''' SetConfigProps and LoadApp.
    ''' </summary>
    Public LoadErrFlag As Boolean
    ''' <summary>
    ''' Step counter for the About/Help combo, from 0 to 4. Combo_Info acts only when it matches the
    ''' chosen item's position and then moves it on. HelpFile uses the value 1 to run its helper
    ''' program instead of opening documents.
    ''' </summary>
    Public InfoIndex As Integer
    ''' <summary>
    ''' Result of FileExist for setting 2; it stays False when setting 2 is default, a case Main has
    ''' already rejected.
    ''' </summary>
    Public FileExistFlag As Boolean
    Public AppWinStyle As AppWinStyle
    ''' <summary>
    ''' AddListCombo adds its four items only while this is False.
    ''' </summary>
    Public AddListFlag As Boolean = False
    ''' <summary>
    ''' Process name captured by GetProcess when PSNameFlag is True; LaunchAppExtn treats Nothing as
    ''' no process with the configured name having started.
    ''' </summary>
    Public GetAEProcessName As String = Nothing
    ''' <summary>
    ''' The launcher's own process and its id, read once when the module's fields are initialised.
    ''' </summary>
    Public MeProcess As Process = Process.GetCurrentProcess()
    Public MeProcID As Long = MeProcess.Id

    ''' <summary>
    ''' One element per line of the configuration file, indexed by line number from 0. Values arrive
    ''' as text, but SetConfigProps replaces many with numbers or Booleans and uses the markers 2.1
    ''' and 5.1 for out-of-range settings. Members such as ToLower are called late-bound on these
    ''' Objects. When an element has become a number, such a call fails, and the surrounding On
    ''' Error Resume Next skips it.
    ''' </summary>
    Public ConfigProps() As Object

    ''' <summary>
    ''' Scratch text used by FormatTitles for the part of a title still to be split.
    ''' </summary>
    Public SplitString As String
    ''' <summary>
    ''' True after FormatTitles has split a title at a line-break marker, False when the title had
    ''' none.
    ''' </summary>
    Public TitlesFlag As Boolean

    'These constants are used for the config.dat information messages and tips.
    '0,0 = disabled.
    '-1,-1 =  enabled.
    Public Const AbtHlpFlag As Integer = -1
    Public Const AppletFlag As Integer = 0
    ''' <summary>
    ''' Highest index a loaded file must reach. Main and CheckConfigFileInfo compare
    ''' UBound(ConfigProps) against it, so a valid file holds at least 54 lines (indices 0 to 53).
    ''' </summary>
    Public Const FileStrCnt As Integer = 53
    Public Const FrmAboutFlag As Integer = -1
    Public Const LicMsgFlag As Integer = 0
    Public Const TllBrFlag As Integer = -1
    Public Const DemoTrialFlag As Integer = -1

    Public Const TestFlag As Integer = 0

    Public EasyKeyFlag As Boolean = False
    ''' <summary>
    ''' Per-user working folder under AppData\Local. TransferFiles builds the same path from its
    ''' folder-name argument, Main reads the configuration copy from it, and FrmsUnload deletes it.
    ''' </summary>
    Public SetSGPath As String = "C:\users\" & Environment.UserName & "\AppData\Local\MelriBex"

    ''' <summary>
    ''' Describes the configuration copy for GetPropsThread: its path, whether to delete it after
    ''' reading, and, after the command-line check in Main, whether the data was accepted.
    ''' </summary>
    Public GetSaveFilePath As PROPSTHREAD


    ''' <summary>
    ''' Option bundle for reading the configuration copy. nPropsInfo is the file path, dFile chooses
    ''' deleting the file after reading over clearing its attributes, and pFileReturned records
    ''' whether Main accepted the data.
    ''' </summary>
    Public Structure PROPSTHREAD
        Public nPropsInfo As String
        Public dFile As Boolean
        Public fAttribs As Integer
        Public pFileReturned As Boolean
    End Structure

    ''' <summary>
    ''' Cannot be instantiated because its constructor is private; its shared GetMain runs Main and
    ''' returns True once Main returns, whatever Main did.
    ''' </summary>
    Public Class MainClass
        Private Sub New()
        End Sub

        Public Shared Function GetMain() As Boolean
            Main()
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Startup sequence, where each step depends on the one before. It locates the executable
    ''' folder, calls CheckRegistn, copies and reads the configuration, and rejects a bad command
    ''' line or file. It then fills defaults, validates the program path, applies every setting,
    ''' picks the hot colour and runs the licence check that may launch the program. With On Error
    ''' Resume Next any failing statement is skipped, so later checks test Err or the array size
    ''' instead of relying on exceptions.
    ''' </summary>
    Public Sub Main()
        On Error Resume Next

        'Determine executing path for registration program.
        AppPath = Trim(Mid(Assembly.GetEntryAssembly.Location, 1, InStrRev(Assembly.GetEntryAssembly.Location, "\", -1, CompareMethod.Text) - 1))

        ' Takes the last folder name of the executable folder. For example, AppPath
        ' "C:\Tools\AppExt" has its last backslash at position 9, so Mid from 10 gives "AppExt".
        ' CheckRegistn and LoadApp use it.
        RegApp = Mid(AppPath, InStrRev(AppPath, "\", -1, CompareMethod.Text) + 1, AppPath.Length)

        'Check software registration.
        CheckRegistn(RegApp, 0)

        'If registration missing exit.
        If MissAppsFlag Then Exit Sub

        'Check if config.dat exists. If not exit from setup error message.
        If Not File.Exists(Application.StartupPath & "\AppConfig.dat") Then
            ' The file is looked for in Application.StartupPath, while TransferFiles copies it
            ' from AppPath, the folder of the entry assembly found above.
            strMsg = "Can't load Application Extension." & vbLf & vbLf &
                     "Can't Find Config.dat file in root" & vbLf &
                     "folder. If missing, copy one from" & vbLf &
                     "the root Templete folder and restart."
            MsgBox(strMsg, vbOKOnly + vbCritical, "Application Load Error")
            Exit Sub
        End If


        'Create config data file array to hold config data
        ReDim ConfigProps(0)

        'Copy the config file to the MelriBex dir in AppData\Local\MelriBex.
        GetSaveFilePath.nPropsInfo = TransferFiles(AppPath, SetSGPath, "MelriBex", True, False)

        ' dFile True makes GetPropsThread delete the temporary copy right after reading it.
        GetSaveFilePath.dFile = True
        GetSaveFilePath.fAttribs = vbMinimizedFocus

        ' If the file cannot be opened, GetPropsThread returns a one-element array holding False,
        ' which the size check below treats as no data. Err is cleared here because On Error
        ' Resume Next leaves it set.
        ConfigProps = GetPropsThread(GetSaveFilePath)
        If Err.Number > 0 Then Err.Clear()

        ' Removes a leftover AppConfig.tmp that GetPropsThread could not delete, so the next run
        ' copies a fresh one; TransferFiles skips the copy when that file already exists.
        Dim dl As New FileInfo(SetSGPath & "\AppConfig.tmp")
        If dl.Exists Then
            ' Clearing the attributes first lets Delete remove a read-only or hidden copy.
            dl.Attributes = 0
            dl.Delete()
        End If

        'Process and run under easy key.
        If Not Command().Contains("AESGHTUYWMYZOQUSTUVSTXVZX") = True Or UBound(ConfigProps) = 0 Then
            ' Setup continues only when the command line contains the fixed marker text and more
            ' than one line was read. Otherwise Main returns silently, with pFileReturned False
            ' and the form not configured. Not binds more loosely than =, so the test reads Not
            ' (Contains(...) = True).
            GetSaveFilePath.pFileReturned = False
            Exit Sub
        Else
            GetSaveFilePath.pFileReturned = True
        End If

        'Check file .dat record count.
        If UBound(ConfigProps) < FileStrCnt Then
            ' Fewer than 54 lines fails this check. For example, a file of 40 lines gives UBound
            ' 39, below 53, so Main reports it and closes.
            strMsg = "Config.date file must contain 53 records." &
                        vbLf & "Total records found were " & UBound(ConfigProps).ToString & "." & vbLf & vbLf &
                        "Check config.date file & try again." & vbLf &
                        "Application Extension will now quit."
            MsgBox(strMsg, vbOKOnly + vbCritical, "App Load Error")
            LoadErrFlag = True
            ' FrmsUnload deletes the per-user folder and closes the form before Main returns.
            FrmsUnload()
            Exit Sub
        End If

        'Check if no value config files were found.
        CheckConfigFileInfo()

        'Check app load error start method.
        If ConfigProps(2).ToLower = "default" Then
            ' The value default in setting 2 means no program path was configured.
            strMsg = "Can't load Application Extension." &
                vbLf & vbLf &
                "AppExtsn.exe must be started by creating" &
                vbLf & "a short cut to AppExtsnStartUp as described" &
                vbLf & "in the App Extension Help file."
            MsgBox(strMsg, MsgBoxStyle.Critical, "App Load Error")
            LoadErrFlag = True
            FrmsUnload()
            Exit Sub
        End If

        'Check application path names for support.
        If InStr(1, ConfigProps(2).ToLower(), "exe") = 0 Then
            ' Each test is a plain substring search of the whole lowercased path, so the extension
            ' may appear anywhere. For example, "C:\exetools\run.txt" passes because "exe" occurs
            ' in a folder name. Only a path that contains none of exe, ps1, bat, cmd or scr is
            ' rejected.
            If InStr(1, ConfigProps(2).ToLower(), "ps1") = 0 Then
                If InStr(1, ConfigProps(2).ToLower(), "bat") = 0 Then
                    If InStr(1, ConfigProps(2).ToLower(), "cmd") = 0 Then
                        If InStr(1, ConfigProps(2).ToLower(), "scr") = 0 Then
                            strMsg = "Can't load Application Extension." &
                            vbLf & vbLf &
                            "executables (exe)" & vbLf &
                            "Powershell (ps1)" & vbLf &
                            "Batch (bat)" & vbLf &
                            "Command (cmd)" & vbLf &
                            "Screen Saver (scr)" &
                            vbLf & vbLf &
                            "Files supported only." & vbLf & vbLf &
                            "Check external application file name."
                            MsgBox(strMsg, vbInformation, "Config.dat Load Error")
                            LoadErrFlag = True
                            FrmsUnload()
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If

        'Check start program path
        If Not ConfigProps(2).ToLower() = "default" Then FileExistFlag = FileExist(ConfigProps(2))

        ' Rejects a configured program path that FileExist did not find on disk.
        If Not FileExistFlag And ConfigProps(2).ToLower <> "default" Then
            strMsg = ConfigProps(2) & Chr(10) & Chr(10) &
                    "Extended Application path was not valid." &
                    Chr(10) & "Check file path and try again."
            MsgBox(strMsg, MsgBoxStyle.Critical, "Runtime Error")
            LoadErrFlag = True
            FrmsUnload()
            Exit Sub
        End If

        ' Applies every setting to the form and normalises the stored values; it may call
        ' FrmsUnload itself and return early when setting 3 is default.
        SetConfigProps()

        'Set hot forecolor to yellow if the background color sum is 582 or less.
        GetR = Trim(Mid(ConfigProps(11).ToString(), 1, InStr(1, ConfigProps(11).ToString(), ",") - 1))
        ' Splits the background setting "R,G,B" at its commas. For "30,60,90", GetR gets "30" and
        ' GetG first holds "60,90"; GetB copies that, then GetG keeps "60" and GetB "90". Without
        ' a comma InStr returns 0 and Mid gets a negative length, so the line fails and is
        ' skipped, leaving the values SetConfigProps parsed last.
        GetG = Trim(Mid(ConfigProps(11).ToString(), InStr(1, ConfigProps(11).ToString(), ",") + 1, ConfigProps(11).ToString.Length))
        GetB = GetG
        GetG = Mid(GetG, 1, InStr(1, GetG, ",") - 1)
        GetB = Mid(GetB, InStr(1, GetB, ",") + 1, GetB.Length)

        ' The sum of the three parts decides contrast. For 30+60+90 = 180, which is at most 582,
        ' the hot colour is light yellow; 200+200+200 = 600 gives dark blue.
        If Int(GetR) + Int(GetG) + Int(GetB) <= 582 Then HotForeColar = System.Drawing.Color.FromArgb(255, 254, 255, 138) Else HotForeColar = System.Drawing.Color.FromArgb(255, 0, 0, 192)

        ' With defaults substituted there is no program to start, so Launch stays disabled.
        If NoDataFileFlag Then AppExtnFrm.BtnLaunch.Enabled = False

        'Check license and load application.
        If ConfigProps(46) <= 5 Then Call LoadApp()

        ' LoadApp runs only when setting 46 is at most 5, and SetConfigProps stores 5.1 for an
        ' invalid delay so that LoadApp is skipped. LoadApp sets CorruptTimerFlag once the trial
        ' date has passed; while the flag is True the form is closed here.
        If CorruptTimerFlag Then
            FrmsUnload()
            Exit Sub
        End If

        'Show config file setting messages.
        If strMsg <> "" And (Int(ConfigProps(0) > 2) Or Int(ConfigProps(4)) > 2 Or Int(ConfigProps(7)) > 5 Or Int(ConfigProps(0)) > 10 Or Int(ConfigProps(15)) > 2 Or Int(ConfigProps(23)) > 2 Or Int(ConfigProps(46)) > 5 Or Int(ConfigProps(48)) > 5) Then
            ' Shows the last warning SetConfigProps left in strMsg, but only when one of the
            ' checked settings holds a value above its limit; this is how the markers 2.1 and 5.1
            ' surface. Setting 0 starts at 0 in SetConfigProps and becomes 2.1 when the icon or
            ' background picture file is missing, so a missing icon file produces this message.
            MsgBox(strMsg, MsgBoxStyle.Information, "Config.date Configueation Error")
        End If
    End Sub

    ''' <summary>
    ''' Decides whether the program in setting 2 exists on disk. It expands two placeholders and
    ''' cuts trailing arguments after a known extension. Unless an .exe was found among several
    ''' periods, it then rebuilds the path from settings 2 and 3 before checking the file. It reads
    ''' ConfigProps directly as well as its parameter, so the array must be loaded first.
    ''' </summary>
    Public Function FileExist(filespec As String) As Boolean
        If filespec = "" Then Return False
        ' Any setting-2 path that mentions notepad is accepted without checking the disk.
        If InStr(ConfigProps(2).ToLower(), "notepad") > 0 Then Return True
        Dim p As Boolean
        ' Replace runs on the lowercased text, so after either expansion the whole path is
        ' lowercase.
        If InStr(1, filespec.ToLower(), "%system32%") > 0 Then filespec = Replace(filespec.ToLower, "%system32%", "c:\windows\system32")
        If InStr(1, filespec.ToLower(), "%programfiles%") > 0 Then filespec = Replace(filespec.ToLower, "%programfiles%", "c:\program files")
        ' Position of the last period minus that of the first; 0 means at most one period. For
        ' example, "C:\a\run.exe -x" has its only period at 9 and length 15; 9 is not 15 - 3, so
        ' the path is cut to Mid(1, 12) = "C:\a\run.exe".
        Dim NumPeriods As Integer = InStrRev(filespec, ".", , CompareMethod.Text) - InStr(1, filespec, ".")
        If NumPeriods = 0 And Not InStr(1, filespec, ".") = filespec.Length - 3 Then
            filespec = Trim(Mid(filespec, 1, InStr(1, filespec, ".") + 3))
        End If
        ' With several periods the path is cut after the last occurrence of each known extension
        ' it contains; only .exe sets p.
        If Not InStr(1, filespec, ".") = InStrRev(filespec, ".", , CompareMethod.Text) Then
            If InStr(1, filespec.ToLower(), ".exe") > 0 Then
                filespec = Trim(Mid(filespec, 1, InStrRev(filespec.ToLower(), ".exe", , CompareMethod.Text) + 3))
                p = True
            End If
            If InStr(1, filespec.ToLower(), ".ps1") > 0 Then filespec = Trim(Mid(filespec, 1, InStrRev(filespec.ToLower(), ".ps1", , CompareMethod.Text) + 3))
            If InStr(1, filespec.ToLower(), ".bat") > 0 Then filespec = Trim(Mid(filespec, 1, InStrRev(filespec.ToLower(), ".bat", , CompareMethod.Text) + 3))
            If InStr(1, filespec.ToLower(), ".cmd") > 0 Then filespec = Trim(Mid(filespec, 1, InStrRev(filespec.ToLower(), ".cmd", , CompareMethod.Text) + 3))
            If InStr(1, filespec.ToLower(), ".scr") > 0 Then filespec = Trim(Mid(filespec, 1, InStrRev(filespec.ToLower(), ".scr", , CompareMethod.Text) + 3))
        End If
        ' In this single-line If, the Else belongs to the inner If. When p is False, which
        ' includes every path with one period, the result above is replaced. If setting 2 contains
        ' the process name from setting 3, the path becomes the text before that name plus the
        ' name; otherwise the whole of setting 2 is used, arguments included.
        If Not p Then If InStr(1, ConfigProps(2).Tolower(), ConfigProps(3).Tolower()) > 0 Then filespec = Trim(Mid(ConfigProps(2), 1, InStr(1, ConfigProps(2).Tolower(), ConfigProps(3).Tolower()) - 1)) & ConfigProps(3) Else filespec = ConfigProps(2)
        ' FileInfo.Exists returns False instead of throwing when the file is missing.
        Dim di As New FileInfo(filespec)
        If di.Exists Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Places the About/Help labels and the container frame for the window format in setting 4. A
    ''' value of 0 or 3 hides the frame; any other value of 1 or more sizes the frame to the form.
    ''' Label positions are offsets from the right edge: with a form width of 600 and an existing
    ''' background picture, AboutHelp_Lbl2 goes to 455 and AboutHelp_Lbl0 to 398. SetConfigProps
    ''' calls this for format 2 and whenever setting 47 is True.
    ''' </summary>
    Public Sub frmOptions()
        'Check if program container is used.
        If ConfigProps(4) = 0 Or ConfigProps(4) = 3 Then
            If ConfigProps(10) <> "" Then
                Dim di As New FileInfo(ConfigProps(10))
                If di.Exists Then
                    AppExtnFrm.AboutHelp_Lbl2.Left = AppExtnFrm.Width - 145
                    AppExtnFrm.AboutHelp_Lbl2.Top = 22
                    AppExtnFrm.AboutHelp_Lbl0.Left = AppExtnFrm.Width - 202
                End If
                AppExtnFrm.AboutHelp_Lbl0.Top = 25
                AppExtnFrm.AboutHelp_Lbl1.Left = AppExtnFrm.AboutHelp_Lbl0.Left + AppExtnFrm.AboutHelp_Lbl0.Width + 5
                AppExtnFrm.AboutHelp_Lbl1.Top = AppExtnFrm.AboutHelp_Lbl0.Top
                ' A background picture path that does not exist moves Lbl2 to a second position.
                If Not di.Exists And ConfigProps(10) <> "" Then
                    AppExtnFrm.AboutHelp_Lbl2.Left = AppExtnFrm.Width - 135
                    AppExtnFrm.AboutHelp_Lbl2.Top = 17
                End If
            Else
                ' No background picture is configured, so a third, fixed set of offsets is used.
                AppExtnFrm.AboutHelp_Lbl0.Left = AppExtnFrm.Width - 193
                AppExtnFrm.AboutHelp_Lbl0.Top = 20
                AppExtnFrm.AboutHelp_Lbl1.Left = AppExtnFrm.AboutHelp_Lbl0.Left + AppExtnFrm.AboutHelp_Lbl0.Width + 5
                AppExtnFrm.AboutHelp_Lbl1.Top = AppExtnFrm.AboutHelp_Lbl0.Top
                AppExtnFrm.AboutHelp_Lbl2.Left = AppExtnFrm.Width - 135
                AppExtnFrm.AboutHelp_Lbl2.Top = 17
            End If
            ' The frame is hidden and sent behind the other controls, so it does not cover the
            ' labels.
            AppExtnFrm.AppFrame.Enabled = False
            AppExtnFrm.AppFrame.Visible = False
            AppExtnFrm.AppFrame.SendToBack()

        ElseIf ConfigProps(4) >= 1 Then
            ' The container fills the form minus margins. For example, a 600 by 400 form gives a
            ' 560 by 343 frame at (12, 5).
            AppExtnFrm.AppFrame.Left = 12
            AppExtnFrm.AppFrame.Top = 5
            AppExtnFrm.AppFrame.Width = AppExtnFrm.Width - 40
            AppExtnFrm.AppFrame.Height = AppExtnFrm.Height - 57
            AppExtnFrm.AppFrame.SendToBack()
            AppExtnFrm.AboutHelp_Lbl0.Left = AppExtnFrm.Width - 130
            AppExtnFrm.AboutHelp_Lbl0.Top = 30
            AppExtnFrm.AboutHelp_Lbl1.Left = AppExtnFrm.AboutHelp_Lbl0.Left + AppExtnFrm.AboutHelp_Lbl0.Width + 5
            AppExtnFrm.AboutHelp_Lbl1.Top = AppExtnFrm.AboutHelp_Lbl0.Top
            ' Here Lbl2 is measured from the frame width rather than the form width, so it relies
            ' on the frame being sized above first.
            AppExtnFrm.AboutHelp_Lbl2.Left = AppExtnFrm.AppFrame.Width - 105
            AppExtnFrm.AboutHelp_Lbl2.Top = 27
        End If
    End Sub

    ''' <summary>
    ''' Animates the progress bar for PBarTimer seconds in a tight loop on the caller's thread. It
    ''' steps the bar by 1 and, when the bar is full, resets it to 0 at most once per second.
    ''' DateDiff counts whole-second boundaries, so PBarTimer 2 ends after one to two elapsed
    ''' seconds.
    ''' </summary>
    Public Sub PBarAPI(PBarMax As Integer, PBarTimer As Integer)
        Dim SaveCurrentTime As DateTime = Now
        Dim LastTime As DateTime = SaveCurrentTime
        ' A full bar is emptied first, so the loop has room to step.
        If AppExtnFrm.PBar.Value = PBarMax Then AppExtnFrm.PBar.Value = 0
        Do Until DateDiff(DateInterval.Second, LastTime, Now) >= PBarTimer
            ' SaveCurrentTime moves one second ahead on each reset; until that second passes, a
            ' full bar is neither reset nor stepped, so it holds full.
            If AppExtnFrm.PBar.Value = PBarMax Then
                If Not Now < SaveCurrentTime Then
                    SaveCurrentTime = DateAdd(DateInterval.Second, 1, Now)
                    AppExtnFrm.PBar.Value = 0
                End If
            End If
            If AppExtnFrm.PBar.Value < PBarMax Then AppExtnFrm.PBar.Value += 1
        Loop
    End Sub

    ''' <summary>
    ''' Starts the configured program and waits for its process. It refuses if a process with the
    ''' configured name is already running, splits setting 2 into path and arguments, and enlarges
    ''' the form to show the progress bar. It then starts the program through AppShellStartupRev1
    ''' and polls WMI for a process named as in setting 3, until one appears or 60 seconds plus the
    ''' setting-46 delay pass. Settings 48 and 51 decide whether the launcher closes once the
    ''' program is found.
    ''' </summary>
    Public Sub LaunchAppExtn()
        On Error Resume Next
        Dim SaveCurrentTime As DateTime = Now

        EAStartedFlag = True
        ' Setting 3 is assumed to end in a four-character extension, which Substring removes
        ' because process names carry none: "tool.exe" becomes "tool". A name shorter than four
        ' characters makes this statement fail, and it is skipped.
        SaveCurrentProcess = GetProcess(Trim(ConfigProps(3).Substring(0, ConfigProps(3).Length - 4)), False, False)
        ' A non-zero id means an instance is already running, so the launch stops here.
        If SaveCurrentProcess > 0 Then
            SaveCurrentProcess = 0
            strMsg = "Can't start " & ConfigProps(9) & "." & Chr(10) & "Application is running." & Chr(10) & "Close and restart."
            MsgBox(strMsg, MsgBoxStyle.Information, ConfigProps(9) & " Active Status")
            Exit Sub
        End If

        ' When the process name appears in setting 2, the path runs up to and including that name.
        ' Otherwise GetArgs splits setting 2 at the first known extension and also sets the
        ' arguments.
        If InStr(1, ConfigProps(2).ToLower(), ConfigProps(3).ToLower()) > 0 Then
            AppPath = Trim(Mid(ConfigProps(2), 1, InStr(1, ConfigProps(2).ToLower(), ConfigProps(3).ToLower()) - 1)) & ConfigProps(3)
        Else
            GetArgs()
        End If

        ' The arguments are the trimmed text after the last occurrence of the process name. For
        ' "C:\Apps\tool.exe /s" with the name "tool.exe", the name starts at 9; 9 + 8 = 17, and
        ' Mid from 17, trimmed, gives "/s".
        If Not DiffNameFlag Then
            If InStrRev(ConfigProps(2).ToLower(), ConfigProps(3).ToLower(), , CompareMethod.Text) > 0 Then
                strGetArgs = Trim(Mid(ConfigProps(2), InStrRev(ConfigProps(2).ToLower, ConfigProps(3).ToLower, , CompareMethod.Text) + ConfigProps(3).Length, ConfigProps(2).Length))
            Else
                strGetArgs = Nothing
            End If
        End If

        ' Any error skipped above ends the launch with a message. Err is cleared so it does not
        ' carry into later checks.
        If Err.Number > 0 Then
            strMsg = "Can't start " & ConfigProps(3) & "." &
                 Chr(10) & "Check condig.date file and try again."
            MsgBox(strMsg, MsgBoxStyle.Critical, "Extended Application Startup Error")
            EAStartedFlag = False
            Err.Clear()
            Exit Sub
        End If

        'Set for notepad start in manual mode
        If (InStr(1, AppPath.ToLower, "notepad.exe") > 0 Or InStr(1, AppPath.ToLower, "notepad")) Then AppPath = "notepad.exe"

        'Set startup app window style
        If ConfigProps(53) = 0 Then
            ' A setting 53 of 0 starts the program hidden; any other value shows it with focus.
            AppWinStyle = AppWinStyle.Hide
        Else
            AppWinStyle = AppWinStyle.NormalFocus
        End If

        'Extend window height to start and check.
        AppExtnFrm.Height += 35
        ' The form grows by 35 and the bar sits 75 above the new bottom. The bar starts full at
        ' 3500, so the wait loop first wraps it to 0.
        AppExtnFrm.PBar.Top = AppExtnFrm.Height - 75
        AppExtnFrm.PBar.Maximum = 3500
        AppExtnFrm.PBar.Value = AppExtnFrm.PBar.Maximum
        AppExtnFrm.PBar.Visible = True
        AppExtnFrm.Refresh()

        ' Passes the program path, its arguments, the interface from setting 52 (cmd or ps) and
        ' the window style chosen above.
        Call AppShellStartupRev1(True, AppPath, strGetArgs, ConfigProps(52), AppWinStyle)
        ' With PSNameFlag True, GetProcess records the first process found with the configured
        ' name in GetAEProcessName and returns; if none is found, the field is left unchanged.
        GetProcess(Trim(ConfigProps(3).Substring(0, ConfigProps(3).Length - 4)), True, False)

        ' A path with any supported extension skips straight to the WMI wait, so the name check
        ' below applies only to paths without one.
        If AppPath.ToLower.Contains(".exe") Or AppPath.ToLower.Contains(".ps1") _
            Or AppPath.ToLower.Contains(".bat") Or AppPath.ToLower.Contains(".cmd") _
            Or AppPath.ToLower.Contains(".scr") Then GoTo Line0

        ' Reached only when no process with the configured name was found. The name is rebuilt
        ' from the file part of AppPath minus four characters and that process is stopped. The
        ' form then returns to the height from setting 5, Launch is disabled and the mismatch is
        ' reported.
        If GetAEProcessName = Nothing Then
            GetAEProcessName = Trim(Mid(AppPath, InStrRev(AppPath, "\", -1, CompareMethod.Text) + 1, AppPath.Length))
            GetAEProcessName = GetAEProcessName.Substring(0, GetAEProcessName.Length - 4)
            StopProcess(GetAEProcessName)
            AppExtnFrm.Height = ConfigProps(5)
            AppExtnFrm.PBar.Top = AppExtnFrm.Height + 75
            AppExtnFrm.PBar.Value = 0
            AppExtnFrm.PBar.Visible = False
            AppExtnFrm.BtnLaunch.Enabled = False
            strMsg = "Config.dat file active process, " & ConfigProps(3) & Chr(10) &
                    "must equal the active started application process." & Chr(10) & " " & GetAEProcessName & "."
            MsgBox(strMsg, MsgBoxStyle.Critical, "Extended Application Startup Error")
            Exit Sub
        End If

Line0:
        Dim Scope As New ManagementScope("root\CIMV2")

        ' Selects processes whose Name equals setting 3 exactly, extension included. Backslashes
        ' and single quotes are escaped for WQL string syntax, so it's.exe becomes it\'s.exe.
        Dim Query As New SelectQuery("SELECT * FROM Win32_Process WHERE Name='" & Replace(Replace(CStr(ConfigProps(3)), "\", "\\"), "'", "\'") & "'")
        Dim Options As New EnumerationOptions(Nothing, TimeSpan.MaxValue, 1, True, False, True, True, False, True, True)
        ' The searcher is built once, and its Get is called again on each pass of the loop below,
        ' so a process that starts late is still picked up.
        Dim pdiSearcher As New ManagementObjectSearcher(Scope, Query, Options)

        'Wait until the started app process is found.
        AppExtnFrm.BtnExit.Enabled = False

        ' Each pass keeps the id of the last matching process, so with two running instances the
        ' one WMI lists last wins.
        GetActProcess = 0
        Do Until GetActProcess > 0
            For Each pdiObject As ManagementObject In pdiSearcher.Get
                GetActProcess = pdiObject("ProcessId")
                SaveActProcess = GetActProcess
            Next
            ' With no delay configured, the bar advances 140 per pass, which is 25 passes per fill
            ' of 3500. SaveCurrentProcess is 0 at this point, so the jump to Line1 is taken while
            ' SaveActProcess is still 0, and that pass skips the step.
            If ConfigProps(46) = 0 Then
                If AppExtnFrm.PBar.Value = AppExtnFrm.PBar.Maximum Then AppExtnFrm.PBar.Value = 0
                If SaveCurrentProcess = SaveActProcess Then GoTo Line1

                AppExtnFrm.PBar.Value += 140
            End If

            ' With a delay configured, each pass spends that many seconds animating the bar in
            ' PBarAPI before querying again.
            If ConfigProps(46) > 0 Then PBarAPI(AppExtnFrm.PBar.Maximum, ConfigProps(46))
Line1:
            ' Once the process is found, the form returns to its configured height and the buttons
            ' are set from the settings before the method returns.
            If GetActProcess > 0 Then
                AppExtnFrm.Height = ConfigProps(5)
                AppExtnFrm.PBar.Top = AppExtnFrm.Height + 75
                AppExtnFrm.PBar.Value = 0
                AppExtnFrm.PBar.Visible = False
                AppExtnFrm.Refresh()

                ' Buttons are re-enabled only when setting 48 is not True. Aux also needs setting
                ' 39 True, and stays off for a hidden PowerShell start (setting 52 "ps" with
                ' setting 53 at 0). Exit needs both 48 and 51 to be False.
                If Not Convert.ToBoolean(ConfigProps(48) = True) Then
                    If Convert.ToBoolean(ConfigProps(39)) Then
                        If Not (ConfigProps(52).ToLower = "ps" And Int(ConfigProps(53)) = 0) Then AppExtnFrm.BtnAux.Enabled = True
                    End If
                    If Not (Convert.ToBoolean(ConfigProps(48)) Or Convert.ToBoolean(ConfigProps(51))) Then AppExtnFrm.BtnExit.Enabled = True
                End If

                ' When either close-after-launch setting is True, the launcher unloads once the
                ' program's process is seen.
                If Convert.ToBoolean(ConfigProps(48)) Or Convert.ToBoolean(ConfigProps(51)) Then FrmsUnload()

                Exit Sub
            End If

            ' Gives up after 60 seconds plus the setting-46 delay, for example 63 seconds for a
            ' delay of 3.
            If DateDiff(DateInterval.Second, SaveCurrentTime, Now) >= 60 + Int(ConfigProps(46)) Then Exit Do

        Loop

        ' On a timeout, settings 2 and 3 are reported, and with either close-after-launch setting
        ' the launcher unloads anyway.
        If GetActProcess = 0 Then
            AppExtnFrm.PBar.Value = AppExtnFrm.PBar.Maximum
            strMsg = "Maximum allowed extended application loading wait time" & vbLf &
                         "of 60 seconds for processing was exceeded before automatic" & vbLf &
                         "return. If application has loaded anyway, egnore message." & vbLf &
                         vbLf &
                         "Can't start extended application. Check Config.dat" & vbLf &
                         "file setting two, Application Path:" &
                         vbLf & vbLf &
                         ConfigProps(2) & vbLf & vbLf &
                         "and setting three, Active Process Name for errors:" & vbLf & vbLf & ConfigProps(3) & "."
            MsgBox(strMsg, MsgBoxStyle.Critical, "Runtime Startup Error")
            AppExtnFrm.PBar.Value = 0
            If Convert.ToBoolean(ConfigProps(48)) Or Convert.ToBoolean(ConfigProps(51)) Then FrmsUnload()
        End If
    End Sub

    ''' <summary>
    ''' Removes the per-user working folder through the delete mode of TransferFiles, then closes
    ''' FrmAE.
    ''' </summary>
    Public Sub FrmsUnload()
        ' An empty AppPath is enough here because the delete mode returns before AppPath is used.
        TransferFiles("", SetSGPath, "MelriBex", True, True)
        FrmAE.Close()
    End Sub

    ''' <summary>
    ''' Ensures ConfigProps reaches index 53. Without accepted data it becomes 54 entries of
    ''' default, except index 2, which is 0, and NoDataFileFlag is set. A shorter array is rebuilt
    ''' as 54 default entries, grown one slot per pass: after g = 52 the bound is 53, and g = 53
    ''' adds no slot.
    ''' </summary>
    Public Sub CheckConfigFileInfo()
        On Error Resume Next
        Dim g As Integer
        If Not GetSaveFilePath.pFileReturned Then
            'Creates config file array to hold config data.

            ReDim ConfigProps(FileStrCnt)
            For g = 0 To UBound(ConfigProps)
                If g = 2 Then ConfigProps(g) = 0
                If Not g = 2 Then ConfigProps(g) = "default"
            Next
            NoDataFileFlag = True
        End If

        If UBound(ConfigProps) < FileStrCnt Then
            ReDim ConfigProps(0)
            For g = 0 To FileStrCnt
                ConfigProps(g) = "default"
                If g < FileStrCnt Then ReDim Preserve ConfigProps(UBound(ConfigProps, 1) + 1)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Walks every index in ascending order, applies each setting to AppExtnFrm and replaces
    ''' invalid values with defaults or markers. The order matters: case 6 uses the height set by
    ''' case 5, case 10 and later cases read the window format normalised in case 4, and cases 20
    ''' and 28 read the result of case 10. Under On Error Resume Next a failing line is skipped, and
    ''' many cases then test Err to restore an earlier value or apply a default.
    ''' </summary>
    Public Sub SetConfigProps()
        On Error Resume Next
        Dim g As Integer
        Dim r As Object
        For g = 0 To UBound(ConfigProps)

            Select Case g

                Case 0
                    ' Setting 0 is reset to 0 here; afterwards it serves as the warning marker
                    ' (2.1) for a missing icon or picture file.
                    ConfigProps(g) = 0

                Case 1
                    ' Icon path from setting 1. Only its existence is checked here; a missing file
                    ' leaves a warning and the marker but does not stop the load.
                    If Not ConfigProps(g).ToLower = "default" Then
                        Dim di As New FileInfo(ConfigProps(g).ToString())
                        If Not di.Exists Then
                            strMsg = "Config.dat icon file:" &
                                Chr(10) & Chr(10) & ConfigProps(g) & Chr(10) & Chr(10) &
                                "can't be found. Check config.date file."
                            ConfigProps(0) = 2.1
                        End If
                    End If

                Case 2
                    ' Rebuilds AppPath from settings 2 and 3 and enables Launch only when that
                    ' file exists; notepad, write.exe and wordpad.exe are skipped. The name must
                    ' appear after the first character (InStr > 1); otherwise GetArgs splits
                    ' setting 2 at its extension.
                    If ConfigProps(2).ToLower <> "default" And ConfigProps(3).ToLower <> "default" Then
                        If Not (ConfigProps(3).ToLower = "notepad" Or ConfigProps(3).ToLower = "notepad.exe" Or
                    ConfigProps(3).ToLower = "write.exe" Or ConfigProps(3).ToLower = "wordpad.exe") Then

                            'Extract Application path from ConfigProps(2) start up file string.
                            If InStr(1, ConfigProps(2).ToLower, ConfigProps(3).ToLower) > 1 Then
                                AppPath = Trim(Mid(ConfigProps(2), 1, InStr(1, ConfigProps(2).ToLower(), ConfigProps(3).ToLower()) - 1)) & ConfigProps(3)
                            Else

                                GetArgs()

                            End If

                            Dim fi As New IO.FileInfo(AppPath)
                            If fi.Exists Then
                                AppExtnFrm.BtnLaunch.Enabled = True
                            Else
                                ' Marks the program path as absent; later lowercase comparisons
                                ' treat "Default" the same as "default".
                                ConfigProps(2) = "Default"
                                AppExtnFrm.BtnLaunch.Enabled = False
                            End If
                        End If
                    End If

                Case 3
                    ' A missing process name ends setup: FrmsUnload closes the form and Exit Sub
                    ' leaves the loop, so settings 4 to 53 are never applied.
                    If ConfigProps(3).ToLower = "default" Then
                        strMsg = "No process name was defined." &
                               Chr(10) & Chr(10) & "Application will now exit."
                        MsgBox(strMsg, MsgBoxStyle.Critical, "App Load Error")
                        LoadErrFlag = True
                        FrmsUnload()
                        Exit Sub
                    End If

                Case 4
                    'Applet items
                    If ConfigProps(g) = 0 Then
                        AppExtnFrm.Line0.Enabled = False
                        AppExtnFrm.Line1.Enabled = False
                        AppExtnFrm.Line0.Visible = False
                        AppExtnFrm.Line1.Visible = False

                        AppExtnFrm.Line2.Enabled = False
                        AppExtnFrm.Line3.Enabled = False
                        AppExtnFrm.Line2.Visible = False
                        AppExtnFrm.Line3.Visible = False

                        AppExtnFrm.AppFrame.Enabled = False
                        AppExtnFrm.AppFrame.Visible = False
                    End If

                    ' Launch and Exit are shown for every format; setting 48 may hide them again
                    ' later in the loop.
                    AppExtnFrm.BtnLaunch.Enabled = True
                    AppExtnFrm.BtnLaunch.Visible = True
                    AppExtnFrm.BtnExit.Enabled = True
                    AppExtnFrm.BtnExit.Visible = True

                    If ConfigProps(g) = 1 Then
                        AppExtnFrm.Line0.Enabled = True
                        AppExtnFrm.Line1.Enabled = True
                        AppExtnFrm.Line0.Visible = True
                        AppExtnFrm.Line1.Visible = True

                        AppExtnFrm.Line2.Enabled = True
                        AppExtnFrm.Line3.Enabled = True
                        AppExtnFrm.Line2.Visible = True
                        AppExtnFrm.Line3.Visible = True

                        AppExtnFrm.AppFrame.Enabled = False
                        AppExtnFrm.AppFrame.Visible = False
                    End If

                    'ProgramContainer
                    If ConfigProps(g) = 2 Then
                        frmOptions()
                        AppExtnFrm.Line0.Enabled = False
                        AppExtnFrm.Line1.Enabled = False
                        AppExtnFrm.Line0.Visible = False
                        AppExtnFrm.Line1.Visible = False

                        AppExtnFrm.Line2.Enabled = False
                        AppExtnFrm.Line3.Enabled = False
                        AppExtnFrm.Line2.Visible = False
                        AppExtnFrm.Line3.Visible = False

                        AppExtnFrm.AppFrame.Enabled = True
                        AppExtnFrm.AppFrame.Visible = True
                    End If

                    If ConfigProps(g) > 2 Then
                        strMsg = "Config.dat Window Format of " &
                                ConfigProps(g) & " must" & Chr(10) &
                                "be 2 or less. 0 is default and was set." &
                                Chr(10) & Chr(10) & "Check config.date file."
                        ConfigProps(g) = 2.1
                    End If

                Case 5
                    If Not ConfigProps(g).ToLower = "default" Then
                        AppExtnFrm.Height = ConfigProps(g)
                        If ConfigProps(4) = 1 Then
                            AppExtnFrm.Line0.Top = 14
                            AppExtnFrm.Line0.Left = 14
                            AppExtnFrm.Line0.Width = 2
                            AppExtnFrm.Line0.Height = AppExtnFrm.Height - 67

                            AppExtnFrm.Line1.Top = 14
                            AppExtnFrm.Line1.Width = 2
                            AppExtnFrm.Line1.Height = AppExtnFrm.Height - 67
                        End If
                        If Err.Number > 0 Then Err.Clear()
                    End If

                Case 6
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Form width. With format 1 a width of 400 puts Line1 at 368 and makes
                        ' Line2 and Line3 355 wide. In every format the progress bar becomes 386
                        ' wide. Line3's Top uses the height that case 5 set.
                        AppExtnFrm.Width = ConfigProps(g)

                        If ConfigProps(4) = 1 Then
                            AppExtnFrm.Line1.Left = AppExtnFrm.Width - 32

                            AppExtnFrm.Line2.Top = 14
                            AppExtnFrm.Line2.Left = 14
                            AppExtnFrm.Line2.Width = AppExtnFrm.Width - 45
                            AppExtnFrm.Line2.Height = 2

                            AppExtnFrm.Line3.Top = AppExtnFrm.Height - 55
                            AppExtnFrm.Line3.Left = 14
                            AppExtnFrm.Line3.Width = AppExtnFrm.Width - 45
                            AppExtnFrm.Line3.Height = 2
                        End If

                        AppExtnFrm.PBar.Width = AppExtnFrm.Width - 14

                        If Err.Number > 0 Then Err.Clear()

                    End If

                Case 7
                    If Not ConfigProps(g).ToLower = "default" Then
                        If IsNumeric(ConfigProps(g)) Then
                            ' Start position: 0 or 3 gives the default location, 1 or 4 the
                            ' centre, 2 or 5 manual; values above 2 also show the control box. A
                            ' value of 6 passes this test without a mapping, is reported as above
                            ' 5 and stored as 5.1. A number above 6 is set to 0 without a message.
                            If ConfigProps(g) <= 6 Then
                                If ConfigProps(g) = 0 Or ConfigProps(g) = 3 Then AppExtnFrm.StartPosition = FormStartPosition.WindowsDefaultLocation
                                If ConfigProps(g) = 1 Or ConfigProps(g) = 4 Then AppExtnFrm.StartPosition = FormStartPosition.CenterScreen
                                If ConfigProps(g) = 2 Or ConfigProps(g) = 5 Then AppExtnFrm.StartPosition = FormStartPosition.Manual
                            Else
                                ConfigProps(g) = 0
                                AppExtnFrm.StartPosition = FormStartPosition.WindowsDefaultLocation
                            End If
                            If ConfigProps(g) > 2 Then AppExtnFrm.ControlBox = True
                        End If

                        If ConfigProps(g) > 5 Then
                            strMsg = "Config.dat Startup Positon & Form Controls of " &
                                ConfigProps(g) & Chr(10) &
                                "must be 5 or less. 0 is default and was set." &
                                Chr(10) & Chr(10) & "Check config.date file."
                            ConfigProps(g) = 5.1
                            AppExtnFrm.StartPosition = FormStartPosition.WindowsDefaultLocation
                        End If

                        ' Non-numeric text fails the comparisons above, and this error path falls
                        ' back to 0 and the default location.
                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(g) = 0
                            AppExtnFrm.StartPosition = FormStartPosition.WindowsDefaultLocation
                        End If
                    Else
                        ConfigProps(g) = 0
                        AppExtnFrm.StartPosition = FormStartPosition.WindowsDefaultLocation
                    End If

                Case 8
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Convert.ToBoolean accepts True or False in any case. Other text such as
                        ' "1" throws, and the error path keeps the form enabled.
                        If Convert.ToBoolean(ConfigProps(g)) Then
                            AppExtnFrm.Enabled = True
                        Else
                            AppExtnFrm.Enabled = False
                        End If
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.Enabled = True
                        End If
                    Else
                        ' A default setting 8 is stored as the Boolean True, which LoadApp and
                        ' LoadApplet read.
                        ConfigProps(g) = True
                    End If

                Case 9
                    If Not ConfigProps(g).ToLower = "default" Then
                        AppExtnFrm.Text = ConfigProps(g)
                        If Err.Number > 0 Then Err.Clear()
                    Else
                        AppExtnFrm.Text = "Application Extension - AddOn"
                    End If

                Case 10
                    ' The background picture applies only to formats below 2. Otherwise, or when
                    ' loading fails, the setting becomes default, which lets cases 20 and 28 apply
                    ' label visibility.
                    If Not ConfigProps(g).ToLower = "default" And ConfigProps(4) < 2 Then
                        Dim di As New FileInfo(ConfigProps(g).ToString())
                        If di.Exists Then
                            AppExtnFrm.BackgroundImage = System.Drawing.Image.FromFile(ConfigProps(g))
                        Else
                            AppExtnFrm.BackgroundImage = Nothing
                            strMsg = "Config.dat Background Graphic Picture file:" &
                                Chr(10) & Chr(10) & ConfigProps(g) & Chr(10) & Chr(10) &
                                "can't be found. Check config.date file."
                            ' This marker makes Main show the warning left in strMsg.
                            ConfigProps(0) = 2.1
                        End If

                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(g) = "default"
                            AppExtnFrm.BackgroundImage = Nothing
                        End If
                    Else
                        ConfigProps(g) = "default"
                    End If

                Case 11
                    If Not ConfigProps(g).ToLower = "default" Then
                        'Form background color numeric string
                        GetR = Trim(Mid(ConfigProps(g).ToString(), 1, InStr(1, ConfigProps(g).ToString(), ",") - 1))
                        GetG = Trim(Mid(ConfigProps(g).ToString(), InStr(1, ConfigProps(g).ToString(), ",") + 1, ConfigProps(g).ToString.Length))

                        GetB = GetG
                        GetG = Mid(GetG, 1, InStr(1, GetG, ",") - 1)
                        GetB = Mid(GetB, InStr(1, GetB, ",") + 1, GetB.Length)

                        AppExtnFrm.BackColor = System.Drawing.Color.FromArgb(255, GetR, GetG, GetB)
                        AppExtnFrm.Title_Lbl.BackColor = System.Drawing.Color.FromArgb(255, GetR, GetG, GetB)
                        AppExtnFrm.Title_Lbl2.BackColor = System.Drawing.Color.FromArgb(255, GetR, GetG, GetB)
                        If Err.Number > 0 Then Err.Clear()
                    End If

                Case 12
                    If Not ConfigProps(g).ToLower = "default" Then
                        'Include panel foreground color numeric string
                        GetR = Trim(Mid(ConfigProps(g).ToString(), 1, InStr(1, ConfigProps(g).ToString(), ",") - 1))
                        GetG = Trim(Mid(ConfigProps(g).ToString(), InStr(1, ConfigProps(g).ToString(), ",") + 1, ConfigProps(g).ToString.Length))

                        GetB = GetG
                        GetG = Mid(GetG, 1, InStr(1, GetG, ",") - 1)
                        GetB = Mid(GetB, InStr(1, GetB, ",") + 1, GetB.Length)

                        AppExtnFrm.AppFrame.ForeColor = System.Drawing.Color.FromArgb(255, GetR, GetG, GetB)
                        AppExtnFrm.Title_Lbl.ForeColor = System.Drawing.Color.FromArgb(255, GetR, GetG, GetB)
                        AppExtnFrm.Title_Lbl2.ForeColor = System.Drawing.Color.FromArgb(255, GetR, GetG, GetB)
                        GetForeColar = System.Drawing.Color.FromArgb(255, GetR, GetG, GetB)
                        If Err.Number > 0 Then Err.Clear()
                    End If

                'Title_Lbl caption
                Case 13
                    If Not ConfigProps(g).ToLower = "default" Then
                        FormatTitles(g)
                        ' FormatTitles first turns chr(10) markers inside ConfigProps(13) into
                        ' line feeds, so the label receives the converted text.
                        AppExtnFrm.Title_Lbl.Text = ConfigProps(g)
                    Else
                        ' Without a setting the title shows a demo notice; the same text is used
                        ' when setting the caption fails.
                        AppExtnFrm.Title_Lbl.Text = "Demo Mode:" & Chr(10) & "No AppConfig.Dat File"
                    End If
                    If Err.Number > 0 Then
                        AppExtnFrm.Title_Lbl.Text = "Demo Mode:" & Chr(10) & "No AppConfig.Dat File"
                        Err.Clear()
                    End If

                Case 14
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Only the font family changes; size and style come from the current font.
                        AppExtnFrm.Title_Lbl.Font = New System.Drawing.Font(ConfigProps(g).ToString, AppExtnFrm.Title_Lbl.Font.Size, AppExtnFrm.Title_Lbl.Font.Style)
                        If Err.Number > 0 Then Err.Clear()
                    End If

                Case 15
                    ' Style: 0 regular, 1 italic, 2 bold. Text such as default fails the numeric
                    ' comparison, and the error branch then sets bold. A number above 2 is
                    ' reported and stored as 2.1.
                    If ConfigProps(g) >= 0 And ConfigProps(g) <= 2 Then
                        If ConfigProps(g) = 0 Then AppExtnFrm.Title_Lbl.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl.Font.Name, AppExtnFrm.Title_Lbl.Font.Size, System.Drawing.FontStyle.Regular)
                        If ConfigProps(g) = 1 Then AppExtnFrm.Title_Lbl.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl.Font.Name, AppExtnFrm.Title_Lbl.Font.Size, System.Drawing.FontStyle.Italic)
                        If ConfigProps(g) = 2 Then AppExtnFrm.Title_Lbl.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl.Font.Name, AppExtnFrm.Title_Lbl.Font.Size, System.Drawing.FontStyle.Bold)
                    End If

                    If Err.Number = 0 Then
                        If ConfigProps(g) > 2 Then
                            strMsg = "Config.dat file Top Label Font Face of " &
                                    ConfigProps(g) & Chr(10) &
                                    "must be 2 or less. 2 is default and was set." &
                                    Chr(10) & Chr(10) & "Check config.date file."
                            ConfigProps(g) = 2.1
                        End If
                    Else
                        Err.Clear()
                        AppExtnFrm.Title_Lbl.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl.Font.Name, AppExtnFrm.Title_Lbl.Font.Size, System.Drawing.FontStyle.Bold)
                    End If

                Case 16
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Point size from the setting; a failure or default uses 20.
                        AppExtnFrm.Title_Lbl.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl.Font.Name, ConfigProps(g), AppExtnFrm.Title_Lbl.Font.Style)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.Title_Lbl.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl.Font.Name, 20, AppExtnFrm.Title_Lbl.Font.Style)
                        End If
                    Else
                        AppExtnFrm.Title_Lbl.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl.Font.Name, 20, AppExtnFrm.Title_Lbl.Font.Style)
                    End If

                Case 17
                    If Not ConfigProps(g).ToLower = "default" Then
                        AppExtnFrm.Title_Lbl.Left = ConfigProps(g)
                        If Err.Number > 0 Then Err.Clear()
                    End If

                Case 18
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' The current position is saved in r so that a failed assignment can
                        ' restore it.
                        r = AppExtnFrm.Title_Lbl.Top
                        AppExtnFrm.Title_Lbl.Top = ConfigProps(g)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.Title_Lbl.Top = r
                        End If
                    End If

                Case 19
                    If Not ConfigProps(g).ToLower = "default" Then
                        If IsNumeric(ConfigProps(g)) Then
                            ' Alignment: 0 top-left, 1 top-right, 2 top-centre. A number above 2,
                            ' an error, or default gives 0 and top-left.
                            If ConfigProps(g) <= 2 Then
                                If ConfigProps(g) = 0 Then AppExtnFrm.Title_Lbl.TextAlign = ContentAlignment.TopLeft
                                If ConfigProps(g) = 1 Then AppExtnFrm.Title_Lbl.TextAlign = ContentAlignment.TopRight
                                If ConfigProps(g) = 2 Then AppExtnFrm.Title_Lbl.TextAlign = ContentAlignment.TopCenter
                            Else
                                ConfigProps(g) = 0
                                AppExtnFrm.Title_Lbl.TextAlign = ContentAlignment.TopLeft
                            End If
                        End If

                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(g) = 0
                            AppExtnFrm.Title_Lbl.TextAlign = ContentAlignment.TopLeft
                        End If
                    Else
                        ConfigProps(g) = 0
                        AppExtnFrm.Title_Lbl.TextAlign = ContentAlignment.TopLeft
                    End If

                Case 20
                    If Not ConfigProps(g).ToLower = "default" Then
                        If ConfigProps(10).ToLower = "default" Then
                            ' Title visibility applies only when no background picture is set. The
                            ' Boolean value of the text decides both Enabled and Visible, and text
                            ' that cannot be converted resets the title to visible.
                            AppExtnFrm.Title_Lbl.Enabled = ConfigProps(g)
                            AppExtnFrm.Title_Lbl.Visible = ConfigProps(g)
                        End If
                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(20) = "default"
                            AppExtnFrm.Title_Lbl.Enabled = True
                            AppExtnFrm.Title_Lbl.Visible = True
                        End If
                    End If

                'Title_Lbl2 caption
                Case 21

                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Lower title, with the same marker conversion as case 13; an error clears
                        ' the text.
                        FormatTitles(g)
                        AppExtnFrm.Title_Lbl2.Text = ConfigProps(g)
                    End If
                    If Err.Number > 0 Then
                        Err.Clear()
                        AppExtnFrm.Title_Lbl2.Text = ""
                    End If

                Case 22
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' The old family name is saved in r, so a font that cannot be created is
                        ' replaced by one with the previous family.
                        r = AppExtnFrm.Title_Lbl2.Font.Name
                        AppExtnFrm.Title_Lbl2.Font = New System.Drawing.Font(ConfigProps(g).ToString, AppExtnFrm.Title_Lbl2.Font.Size, AppExtnFrm.Title_Lbl2.Font.Style)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.Title_Lbl2.Font = New System.Drawing.Font(r.ToString, AppExtnFrm.Title_Lbl2.Font.Size, AppExtnFrm.Title_Lbl2.Font.Style)
                        End If
                    End If

                Case 23
                    ' The same style rules as case 15, applied to the lower title.
                    If ConfigProps(g) >= 0 And ConfigProps(g) <= 2 Then
                        If ConfigProps(g) = 0 Then AppExtnFrm.Title_Lbl2.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl2.Font.Name, AppExtnFrm.Title_Lbl2.Font.Size, System.Drawing.FontStyle.Regular)
                        If ConfigProps(g) = 1 Then AppExtnFrm.Title_Lbl2.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl2.Font.Name, AppExtnFrm.Title_Lbl2.Font.Size, System.Drawing.FontStyle.Italic)
                        If ConfigProps(g) = 2 Then AppExtnFrm.Title_Lbl2.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl2.Font.Name, AppExtnFrm.Title_Lbl2.Font.Size, System.Drawing.FontStyle.Bold)
                    End If

                    If Err.Number = 0 Then
                        If ConfigProps(g) > 2 Then
                            strMsg = "Config.dat file Lower Label Font Face of " &
                                    ConfigProps(g) & Chr(10) &
                                    "must be 2 or less. 2 is default and was set." &
                                    Chr(10) & "Check config.date file."
                            ConfigProps(g) = 2.1
                        End If

                    Else
                        Err.Clear()
                        AppExtnFrm.Title_Lbl2.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl2.Font.Name, AppExtnFrm.Title_Lbl2.Font.Size, System.Drawing.FontStyle.Bold)
                    End If

                Case 24
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Lower title size; a failure or default gives 20.
                        AppExtnFrm.Title_Lbl2.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl2.Font.Name, ConfigProps(g), AppExtnFrm.Title_Lbl2.Font.Style)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.Title_Lbl2.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl2.Font.Name, 20, AppExtnFrm.Title_Lbl2.Font.Style)
                        End If
                    Else
                        AppExtnFrm.Title_Lbl2.Font = New System.Drawing.Font(AppExtnFrm.Title_Lbl2.Font.Name, 20, AppExtnFrm.Title_Lbl2.Font.Style)
                    End If

                Case 25
                    If Not ConfigProps(g).ToLower = "default" Then
                        AppExtnFrm.Title_Lbl2.Left = ConfigProps(g)
                        If Err.Number > 0 Then Err.Clear()
                    End If

                Case 26
                    If Not ConfigProps(g).ToLower = "default" Then
                        r = AppExtnFrm.Title_Lbl2.Top
                        AppExtnFrm.Title_Lbl2.Top = ConfigProps(g)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.Title_Lbl2.Top = r
                        End If
                    End If

                Case 27
                    If Not ConfigProps(g).ToLower = "default" Then
                        If IsNumeric(ConfigProps(g)) Then
                            If ConfigProps(g) <= 2 Then
                                If ConfigProps(g) = 0 Then AppExtnFrm.Title_Lbl2.TextAlign = ContentAlignment.TopLeft
                                If ConfigProps(g) = 1 Then AppExtnFrm.Title_Lbl2.TextAlign = ContentAlignment.TopRight
                                If ConfigProps(g) = 2 Then AppExtnFrm.Title_Lbl2.TextAlign = ContentAlignment.TopCenter
                            Else
                                ConfigProps(g) = 0
                                AppExtnFrm.Title_Lbl2.TextAlign = ContentAlignment.TopLeft
                            End If
                        End If

                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(g) = 0
                            AppExtnFrm.Title_Lbl2.TextAlign = ContentAlignment.TopLeft
                        End If
                    Else
                        ConfigProps(g) = 0
                        AppExtnFrm.Title_Lbl2.TextAlign = ContentAlignment.TopLeft
                    End If

                Case 28
                    If Not ConfigProps(g).ToLower = "default" Then
                        If ConfigProps(10).ToLower = "default" Then
                            ' The same visibility rule as case 20, applied to the lower title.
                            AppExtnFrm.Title_Lbl2.Enabled = ConfigProps(g)
                            AppExtnFrm.Title_Lbl2.Visible = ConfigProps(g)
                        End If

                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(28) = "default"
                            AppExtnFrm.Title_Lbl2.Enabled = True
                            AppExtnFrm.Title_Lbl2.Visible = True
                        End If
                    End If


                'Launch btn Caption
                Case 29
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Launch caption; it is restored from r if it cannot be set.
                        r = AppExtnFrm.BtnLaunch.Text
                        AppExtnFrm.BtnLaunch.Text = ConfigProps(g)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.BtnLaunch.Text = r
                        End If
                    End If

                Case 30
                    If Not ConfigProps(g).ToLower = "default" Then
                        AppExtnFrm.BtnLaunch.Height = ConfigProps(g)
                        If Err.Number > 0 Then Err.Clear()
                    End If

                Case 31
                    If Not ConfigProps(g).ToLower = "default" Then
                        AppExtnFrm.BtnLaunch.Width = ConfigProps(g)
                        If Err.Number > 0 Then Err.Clear()
                    Else
                        ' A default Launch width disables the button.
                        AppExtnFrm.BtnLaunch.Enabled = False
                    End If

                Case 32
                    If Not ConfigProps(g).ToLower = "default" Then
                        r = AppExtnFrm.BtnLaunch.Left
                        AppExtnFrm.BtnLaunch.Left = ConfigProps(g)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.BtnLaunch.Left = r
                        End If
                    End If
                Case 33
                    If Not ConfigProps(g).ToLower = "default" Then
                        r = AppExtnFrm.BtnLaunch.Top
                        AppExtnFrm.BtnLaunch.Top = ConfigProps(g)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.BtnLaunch.Top = r
                        End If
                    End If

                'Auxillary btn text and visible
                Case 34
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Cases 34 to 38 set the Aux button's caption, size and position; on
                        ' failure each one restores the earlier value from r.
                        r = AppExtnFrm.BtnAux.Text
                        AppExtnFrm.BtnAux.Text = ConfigProps(g)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.BtnAux.Text = r
                        End If
                    End If

                Case 35
                    If Not ConfigProps(g).ToLower = "default" Then
                        r = AppExtnFrm.BtnAux.Height
                        AppExtnFrm.BtnAux.Height = ConfigProps(g)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.BtnAux.Height = r
                        End If
                    End If

                Case 36
                    If Not ConfigProps(g).ToLower = "default" Then
                        r = AppExtnFrm.BtnAux.Width
                        AppExtnFrm.BtnAux.Width = ConfigProps(g)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.BtnAux.Width = r
                        End If
                    End If

                Case 37
                    If Not ConfigProps(g).ToLower = "default" Then
                        r = AppExtnFrm.BtnAux.Left
                        AppExtnFrm.BtnAux.Left = ConfigProps(g)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.BtnAux.Left = r
                        End If
                    End If

                Case 38
                    If Not ConfigProps(g).ToLower = "default" Then
                        r = AppExtnFrm.BtnAux.Top
                        AppExtnFrm.BtnAux.Top = ConfigProps(g)
                        If Err.Number > 0 Then
                            Err.Clear()
                            AppExtnFrm.BtnAux.Top = r
                        End If
                    End If

                Case 39
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Aux visibility. Anything other than a True Boolean text, including
                        ' default and text that fails conversion, becomes False. LaunchAppExtn
                        ' reads the stored Boolean again.
                        If (Not Convert.ToBoolean(ConfigProps(g)) = True) Then
                            ConfigProps(g) = False
                        End If
                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(g) = False
                        End If
                        AppExtnFrm.BtnAux.Visible = Convert.ToBoolean(ConfigProps(g))
                    Else
                        ConfigProps(g) = False
                    End If

                'Exit btn Caption
                Case 40
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Cases 40 to 44 set the Exit button's caption, size and position. A
                        ' failed assignment is skipped, so the old value stays, and Err is
                        ' cleared.
                        AppExtnFrm.BtnExit.Text = ConfigProps(g)
                        If Err.Number > 0 Then Err.Clear()
                    End If

                Case 41
                    If Not ConfigProps(g).ToLower = "default" Then
                        r = AppExtnFrm.BtnExit.Height
                        AppExtnFrm.BtnExit.Height = ConfigProps(g)
                        If Err.Number > 0 Then Err.Clear()
                    End If

                Case 42
                    If Not ConfigProps(g).ToLower = "default" Then
                        AppExtnFrm.BtnExit.Width = ConfigProps(g)
                        If Err.Number > 0 Then Err.Clear()
                    End If

                Case 43
                    If Not ConfigProps(g).ToLower = "default" Then
                        AppExtnFrm.BtnExit.Left = ConfigProps(g)
                        If Err.Number > 0 Then Err.Clear()
                    End If

                Case 44
                    If Not ConfigProps(g).ToLower = "default" Then
                        r = AppExtnFrm.BtnExit.Top
                        AppExtnFrm.BtnExit.Top = ConfigProps(g)
                        If Err.Number > 0 Then Err.Clear()
                    End If

                Case 45
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Exit visibility from a Boolean text; bad text becomes False and hides
                        ' the button, while default leaves it as case 4 set it.
                        If Not Convert.ToBoolean(ConfigProps(g)) Then
                            ConfigProps(g) = False
                        End If
                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(g) = False
                        End If
                        AppExtnFrm.BtnExit.Visible = Convert.ToBoolean(ConfigProps(g))
                    End If

                'Start wait timer
                Case 46
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Startup delay in seconds, used by the wait loop in LaunchAppExtn and its
                        ' timeout. A value that is not numeric or is above 5 is reported. When
                        ' setting 48 is True it receives the bad value for its own message, and
                        ' setting 46 is stored as 5.1, which stops Main from calling LoadApp. A
                        ' default becomes 0.
                        If Not IsNumeric(ConfigProps(g)) Or ConfigProps(g) > 5 Then
                            strMsg = "Config.dat file Process Delay Timer of " &
                                ConfigProps(g) & Chr(10) &
                                "must be between 0 and 5. 0 is default" & Chr(10) &
                                "and was set. Check config.date file."
                            If Convert.ToBoolean(ConfigProps(48)) Then ConfigProps(48) = ConfigProps(g)
                            ConfigProps(g) = 5.1
                        End If
                    Else
                        ConfigProps(g) = 0
                    End If
                    If Err.Number > 0 Then
                        Err.Clear()
                        ConfigProps(g) = 0
                    End If

                'Form minimize
                Case 47
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Minimise option: default or a failed conversion becomes True, and True
                        ' re-runs frmOptions to place the labels.
                        If Not Convert.ToBoolean(ConfigProps(g)) Then
                            ConfigProps(g) = False
                        Else
                            ConfigProps(g) = Convert.ToBoolean(ConfigProps(g))
                        End If
                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(g) = True
                        End If
                    Else
                        ConfigProps(g) = True
                    End If
                    If ConfigProps(g) = True Then frmOptions()

                'Close low level form
                Case 48
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Close-after-launch option. With an invalid delay only a message is
                        ' prepared. Otherwise the text becomes a Boolean; True hides Launch and
                        ' Exit and disables all three buttons.
                        If Convert.ToBoolean(ConfigProps(g)) And
                             (Not IsNumeric(ConfigProps(46)) Or ConfigProps(46) > 5) Then
                            strMsg = "Config.dat file Process Delay Timer of " & ConfigProps(48) & Chr(10) &
                                        "must be between 0 and 5. 0 is the default." & Chr(10) &
                                        "Extended Application will now exit." & Chr(10) &
                                        "Check config.date file & restart."
                        Else
                            If Not Convert.ToBoolean(ConfigProps(g)) Then
                                ConfigProps(g) = False
                            Else
                                ConfigProps(g) = Convert.ToBoolean(ConfigProps(g))
                            End If
                            If Err.Number > 0 Then
                                Err.Clear()
                                ConfigProps(g) = False
                            End If

                            If Convert.ToBoolean(ConfigProps(g)) Then
                                AppExtnFrm.BtnLaunch.Enabled = False
                                AppExtnFrm.BtnAux.Enabled = False
                                AppExtnFrm.BtnExit.Enabled = False
                                AppExtnFrm.BtnLaunch.Visible = False
                                AppExtnFrm.BtnExit.Visible = False
                            Else
                                ConfigProps(g) = False
                            End If
                        End If
                    End If

                Case 49
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Tray option. When it is True, AuxBtnClick uses ShowTrayProcess. If the
                        ' icon file from setting 1 also exists, the form is kept off the taskbar.
                        If Not Convert.ToBoolean(ConfigProps(g)) Then
                            ConfigProps(g) = False
                        Else
                            ConfigProps(g) = Convert.ToBoolean(ConfigProps(g))
                            Dim di As New FileInfo(ConfigProps(1).ToString())
                            If di.Exists Then
                                If Not ConfigProps(g) = True Then
                                    AppExtnFrm.ShowInTaskbar = True
                                Else
                                    AppExtnFrm.ShowInTaskbar = False
                                End If
                            End If
                        End If
                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(g) = False
                        End If
                    End If

                    'Disable closing Launch / Applet message windows
                Case 50
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Read by UnloadApp: when True, the launched process is stopped on unload.
                        If Not Convert.ToBoolean(ConfigProps(g)) Then
                            ConfigProps(g) = False
                        Else
                            ConfigProps(g) = Convert.ToBoolean(ConfigProps(g))
                        End If
                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(g) = False
                        End If
                    End If

                    'Enable closing Launch / Applet message windows and unloads application
                Case 51
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Read by LaunchAppExtn: when True, the launcher unloads once the
                        ' program's process is found or the wait times out.
                        If Not Convert.ToBoolean(ConfigProps(g)) Then
                            ConfigProps(g) = False
                        Else
                            ConfigProps(g) = Convert.ToBoolean(ConfigProps(g))
                        End If
                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(g) = False
                        End If
                    End If

                    'Select input argument driven runtime interface, command prompt = cmd or powershell = ps.
                Case 52
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' Only the exact lowercase "cmd" or "ps" is kept. For example, "PS" or
                        ' "bash" becomes "cmd", while default stays as it is.
                        If Not ConfigProps(g) = "cmd" Then
                            If Not ConfigProps(g) = "ps" Then ConfigProps(g) = "cmd"
                        End If
                    End If

                    If Err.Number > 0 Then
                        Err.Clear()
                        ConfigProps(g) = "cmd"
                    End If

                Case 53
                    If Not ConfigProps(g).ToLower = "default" Then
                        ' An empty value compares equal to Nothing and becomes 1, so the program
                        ' starts visible.
                        If ConfigProps(g) = Nothing Then ConfigProps(g) = 1
                        If Err.Number > 0 Then
                            Err.Clear()
                            ConfigProps(g) = 1
                        End If
                    End If

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Turns literal line-break markers typed into a title setting into real line feeds. Any casing
    ''' of "chr(10)" or "chr(13)" is first rewritten as lowercase "chr(10)", the spaces around the
    ''' joining ampersands are removed, and the text is split at each "&amp;chr(10)&amp;" and
    ''' rejoined with Chr(10). For example, "Line A &amp; chr(10) &amp; Line B" becomes "Line
    ''' A&amp;chr(10)&amp;Line B", then "Line A", a line feed, and "Line B". The result is written
    ''' back into ConfigProps(j) for the caller to show.
    ''' </summary>
    Public Sub FormatTitles(j As Integer)
        Dim k As Integer
        Dim el As String
        Dim newLblTitles As String = Nothing
        Dim UpdateTitles As Boolean
        ' The two InStr positions are combined with a bitwise Or, which is above 0 when either
        ' marker occurs.
        If (InStr(1, ConfigProps(j).ToLower, "chr(10)") Or InStr(1, ConfigProps(j).ToLower, "chr(13)")) > 0 Then

            If InStr(1, ConfigProps(j).ToLower, "chr(10)") Then

                ' SplitString starts at the first marker. Each pass takes the seven characters of
                ' the next marker as typed, for example "CHR(10)", and replaces every copy with
                ' the lowercase form.
                SplitString = Mid(ConfigProps(j), InStr(1, ConfigProps(j).ToLower, "chr(10)"), ConfigProps(j).Length)

                If InStr(1, ConfigProps(j).ToLower, "chr(10)") > 0 Then
                    Do While Not SplitString = ""
                        If InStr(1, SplitString.ToLower, "chr(10)") > 0 Then
                            el = Mid(SplitString, InStr(1, SplitString.ToLower, "chr(10)"), 7)

                        Else
                            Exit Do
                        End If
                        ConfigProps(j) = Replace(ConfigProps(j), el, "chr(10)")

                        ' Stops once eight or fewer characters remain, which leaves no room for
                        ' another marker after the current one.
                        If SplitString.Length > 8 Then
                            SplitString = Trim(Mid(SplitString, InStr(1, SplitString.ToLower, "chr(10)") + 7, SplitString.Length))
                        Else
                            Exit Do
                        End If
                    Loop
                End If
            End If

            If InStr(1, ConfigProps(j).ToLower, "chr(13)") Then

                SplitString = Mid(ConfigProps(j), InStr(1, ConfigProps(j).ToLower, "chr(13)"), ConfigProps(j).Length)

                If InStr(1, ConfigProps(j).ToLower, "chr(13)") > 0 Then
                    Do While Not SplitString = ""
                        If InStr(1, SplitString.ToLower, "chr(13)") > 0 Then
                            el = Mid(SplitString, InStr(1, SplitString.ToLower, "chr(13)"), 7)

                        Else
                            Exit Do
                        End If
                        ConfigProps(j) = Replace(ConfigProps(j), el, "chr(13)")

                        If SplitString.Length > 8 Then
                            SplitString = Trim(Mid(SplitString, InStr(1, SplitString.ToLower, "chr(13)") + 7, SplitString.Length))
                        Else
                            Exit Do
                        End If
                    Loop
                End If
                ' Carriage-return markers end up treated the same as line feeds.
                ConfigProps(j) = Replace(ConfigProps(j), "chr(13)", "chr(10)")
            End If

            ConfigProps(j) = Replace(ConfigProps(j), " & chr(10)", "&chr(10)")
            ConfigProps(j) = Replace(ConfigProps(j), "chr(10) & ", "chr(10)&")
            ' k is the first marker's position; SplitString begins one character earlier so it
            ' includes the ampersand, for example "&chr(10)&Line B".
            k = InStr(1, ConfigProps(j), "chr(10)")
            SplitString = Mid(ConfigProps(j), k - 1, ConfigProps(j).Length)

            ' The first pass replaces ConfigProps(j) with the text before the marker, that is the
            ' text minus SplitString. Each later pass appends a line feed and the next segment,
            ' taken up to the next "&chr(10)&" or as all of SplitString when no marker is left.
            ' Mid from the marker position plus 8 skips "chr(10)&".
            Do While Not k = 0
                If newLblTitles = "" Then
                    newLblTitles = Replace(ConfigProps(j), SplitString, "")
                Else
                    If InStr(1, SplitString.ToLower, "chr(10)") = 0 Then
                        newLblTitles = SplitString
                    Else
                        newLblTitles = Trim(Mid(SplitString, 1, InStr(1, SplitString, "&chr(10)&") - 1))
                    End If
                End If

                If UpdateTitles Then
                    ConfigProps(j) = ConfigProps(j) & Chr(10) & newLblTitles
                Else
                    ConfigProps(j) = newLblTitles
                    UpdateTitles = True
                End If
                If InStr(1, SplitString, "chr(10)") > 0 Then
                    k = InStr(1, SplitString, "chr(10)")
                    SplitString = Trim(Mid(SplitString, InStr(1, SplitString.ToLower, "chr(10)") + 8, SplitString.Length))
                Else
                    k = 0
                End If

                TitlesFlag = True
            Loop
        Else
            TitlesFlag = False
        End If
    End Sub

    ''' <summary>
    ''' Opens help for the About/Help combo. When InfoIndex is 1 it starts btext.exe from the
    ''' SGPSApps folder with a fixed argument string and returns. Otherwise it opens the named
    ''' document from the Docs folder, trying .pdf, then .rtf, then .txt, and reports an error only
    ''' when the .txt is missing as well.
    ''' </summary>
    Public Sub HelpFile(FileName As String)
        ' Resets AppPath to the launcher's own folder, replacing any program path it held.
        AppPath = Trim(Mid(Assembly.GetEntryAssembly.Location, 1, InStrRev(Assembly.GetEntryAssembly.Location, "\", -1, CompareMethod.Text) - 1))

        ' RegApp is overwritten here with the fixed argument string; LoadApp used its earlier
        ' value during startup.
        If InfoIndex = 1 Then
            RegApp = "false#&%!+_)(*&^%$#@!default!@#$%^&*()_+melribex.net"
            AppShellStartupRev1(True, AppPath & "\SGPSApps\btext.exe ", RegApp, "cmd", AppWinStyle.NormalFocus)
            Exit Sub
        End If

        Dim di As New FileInfo(AppPath & "\Docs\" & FileName & ".pdf")
        If di.Exists Then
            Dim retValue = Nothing
            ' The PDF opens only when that per-user registry value exists. Otherwise the .rtf and
            ' .txt are tried.
            retValue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\.pdf\OpenWithList", "b", retValue)
            If retValue IsNot Nothing Then
                Process.Start(AppPath & "\Docs\" & FileName & ".pdf")
                di = Nothing
                Exit Sub
            End If
        Else
            di = Nothing
            Err.Clear()
        End If

        ' Reached when the PDF is missing or the registry value is absent. Each missing file
        ' clears Err before the next attempt.
        Dim dr As New FileInfo(AppPath & "\Docs\" & FileName & ".rtf")
        If dr.Exists Then
            Process.Start(AppPath & "\Docs\" & FileName & ".rtf")
            dr = Nothing
            Exit Sub
        Else
            dr = Nothing
            Err.Clear()
        End If

        ' Err must still be 0 for the text file to open.
        Dim du As New FileInfo(AppPath & "\Docs\" & FileName & ".txt")
        If du.Exists Then
            If Err.Number = 0 Then
                Process.Start(AppPath & "\Docs\" & FileName & ".txt")
                du = Nothing
            End If
        Else
            strMsg = "Can't find help file." & Chr(10) & Chr(10) & "Check Application docs folder" & Chr(10) & "or help file to see if it exist."
            MsgBox(strMsg, MsgBoxStyle.Critical, "Help File Error")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Tray mode for the Aux button. Runs setting 2 through Shell in a hidden window, wrapped in
    ''' double quotes. A path with spaces therefore stays one token, but any arguments in setting 2
    ''' also end up inside the quotes. After TimerDelay(1), Aux is re-enabled for formats below 2.
    ''' </summary>
    Public Sub ShowTrayProcess()
        strExpression1 = Chr(34) & ConfigProps(2) & Chr(34)
        Call Shell(strExpression1, AppWinStyle.Hide, False)
        TimerDelay(1)
        If ConfigProps(4) < 2 Then
            AppExtnFrm.BtnAux.Enabled = True
        End If
    End Sub

    Public Function TransferFiles(AppPath As String, TransFldr As String, fldrspec As String, AppFolderFlag As Boolean, DelWFldrFlag As Boolean) As String

        On Error Resume Next

        'Delete files and folders
        If DelWFldrFlag Then
            If Directory.Exists(TransFldr) Then
                For Each s As String In
                    Directory.GetFiles(TransFldr, "*.*", SearchOption.AllDirectories)
                    IO.File.Delete(s)
                    ' When a delete fails, the attributes of AppConfig.tmp are cleared and it is
                    ' deleted directly; this covers a read-only or hidden copy left by
                    ' GetPropsThread.
                    If Err.Number > 0 Then
                        Err.Clear()
                        Dim dl As New FileInfo(SetSGPath & "\AppConfig.tmp")
                        If dl.Exists Then
                            dl.Attributes = 0
                            dl.Delete()
                        End If
                    End If
                Next
                ' Directory.Delete without the recursive flag succeeds only on an empty folder;
                ' any failure is skipped.
                Directory.Delete(TransFldr)
            End If
            Exit Function
        End If

        ' Keeps the leading backslash: "C:\Tools\AppExt" gives "\AppExt", ready to append to a
        ' folder path.
        Dim NoAppFldr As String = Mid(AppPath, InStrRev(AppPath, "\", -1, CompareMethod.Text), AppPath.Length)
        Dim CopySourceFile As String = AppPath & "\AppConfig.dat"

        If AppFolderFlag Then
            fldrspec = "C:\users\" & Environment.UserName & "\AppData\Local\" & fldrspec
            If Not Directory.Exists(fldrspec) Then Directory.CreateDirectory(fldrspec)
        Else
            fldrspec = "C:\users\" & Environment.UserName & "\AppData\Local\" & fldrspec & NoAppFldr
            If Directory.Exists(fldrspec) Then Directory.Delete(fldrspec)
            TransferFiles = Nothing
            Exit Function
        End If

        ' Assigning to the function name sets the return value here; the copy below does not
        ' change it.
        TransferFiles = fldrspec & "\AppConfig.tmp"

        Dim dd As New FileInfo(TransferFiles)

        ' The copy is made only when no AppConfig.tmp exists yet. Main deletes the copy after
        ' reading it, so each run normally gets a fresh one.
        If Not dd.Exists And Directory.Exists(fldrspec) Then
            ' Copy config file from app root folder to the Appdata\Local application folder.
            Dim di As New FileInfo(CopySourceFile)

            If AppFolderFlag Then di.CopyTo(fldrspec & "\AppConfig.tmp", True)

        End If

    End Function

    ''' <summary>
    ''' Replaces the two About/Help labels with the combo AboutHelp_Lbl2 and fills its list.
    ''' </summary>
    Public Sub ShowAboutHelp()
        AppExtnFrm.AboutHelp_Lbl0.Enabled = False
        AppExtnFrm.AboutHelp_Lbl0.Visible = False
        AppExtnFrm.AboutHelp_Lbl1.Enabled = False
        AppExtnFrm.AboutHelp_Lbl1.Visible = False

        AppExtnFrm.AboutHelp_Lbl2.Enabled = True        'Add About Help list
        AppExtnFrm.AboutHelp_Lbl2.Visible = True

        AddListCombo()

    End Sub

    ''' <summary>
    ''' Shows the About text in FrmAbout when the caller asks for that form and LicDisabled is 0;
    ''' otherwise it shows a message box with similar text wrapped to shorter lines.
    ''' </summary>
    Public Sub About(AppForm As String)
        If AppForm = "FrmAbout" And LicDisabled = 0 Then
            strMsg = "Copyright (c) 2019-2025 by Jordan P. Sample" & vbLf & vbLf &
                    "Application Extension can be used a GUI window or command line Interface to" & vbLf &
                    "the original startup application. Thereby, giving the original program's runtime," & vbLf &
                    "a modern windows look And feel to the user with an additional security socket" & vbLf &
                    "layer (SSL) runtime memory file system buffer." & vbLf &
                    vbLf &
                    "Application Extension supports executables (FileName.exe), powershell scripts" & vbLf &
                    "(FileNames.ps1), batch file scripts (FileName.bat And FileName.cmd), and" & vbLf &
                    "screen saver applications, (FileName.scr). It does not support general purpose" & vbLf &
                    "script and web applications such as java script (FileName.js), and Hyper Text" & vbLf &
                    "Markup Languages (HTML, HTM, Hypertext Preprocessor (FileName.php) etc)," & vbLf &
                    "or visual basic scripts, (FileName.vbs)."
            FrmAbout.AboutLbl.Text = strMsg
            FrmAbout.Show()
        Else
            strMsg = "Copyright (c) 2019-2025 by Jordan P. Sample" & vbLf & vbLf &
                    "Application Extension can be used a GUI window or" & vbLf &
                    "command line Interface to the original startup application." & vbLf &
                    "Thereby, giving the original program's runtime, a modern" & vbLf &
                    "windows look And feel to the user with an additional security" & vbLf &
                    "socket layer (SSL) runtime memory file system buffer." & vbLf & vbLf &
                    "Application Extension supports executables (FileName.exe)," & vbLf &
                    "powershell scripts (FileNames.ps1), batch file scripts" & vbLf &
                    "(FileName.bat And FileName.cmd), and screen saver" & vbLf &
                    "applications, (FileName.scr). It does not support general" & vbLf &
                    "purpose script and web applications such as java script" & vbLf &
                    "(FileName.js), and Hyper Text Markup Languages (HTML, HTM," & vbLf &
                    "Hypertext Preprocessor (FileName.php) etc), or visual basic" & vbLf &
                    "scripts,(FileName.vbs)."

            MsgBox(strMsg, MsgBoxStyle.Information, "About: Application Extension")
        End If
    End Sub

    ''' <summary>
    ''' Reads the configuration copy into a new Object array, one line per element. The array grows
    ''' by one slot per line, which leaves an empty slot at the end, and the loop below drops
    ''' trailing Nothing or empty entries, one per pass. For example, lines "a", "b" and "" give
    ''' {"a","b","",Nothing} with bound 3; passes 0 and 1 drop the last two entries, leaving
    ''' {"a","b"}. Afterwards the file is deleted or has its attributes cleared, as dFile selects.
    ''' </summary>
    Public Function GetPropsThread(pPropsThread As PROPSTHREAD) As Object
        On Error Resume Next
        Dim e As Integer
        Dim tempArray(0) As Object

        Dim sr As New StreamReader(New FileStream(pPropsThread.nPropsInfo, FileMode.Open, FileAccess.Read))

        ' A failure to open the file returns {False}; its bound of 0 is what Main tests to stop.
        If Err.Number > 0 Then
            tempArray(0) = False
            Return tempArray
        End If

        Do While sr.Peek > -1
            tempArray(UBound(tempArray, 1)) = sr.ReadLine()
            ReDim Preserve tempArray(UBound(tempArray, 1) + 1)
        Loop
        sr.Close()
        ' The For bound is fixed when the loop starts, so at most UBound + 1 trailing entries can
        ' be dropped; each pass looks only at the current last element.
        For e = 0 To UBound(tempArray, 1)
            If tempArray(UBound(tempArray, 1)) = Nothing Or tempArray(UBound(tempArray, 1)) = "" Then
                ReDim Preserve tempArray(UBound(tempArray, 1) - 1)
            End If
        Next

        If pPropsThread.dFile Then
            Dim ff As New FileInfo(pPropsThread.nPropsInfo)
            ff.Delete()
        End If
        If Not pPropsThread.dFile Then
            Dim ff As New FileInfo(pPropsThread.nPropsInfo)
            ff.Attributes = 0
        End If
        Return tempArray
    End Function

    ''' <summary>
    ''' Aux button action. In tray mode it runs ShowTrayProcess. Otherwise it checks through WMI
    ''' that the process LaunchAppExtn recorded is still running and writes the PowerShell window
    ''' script to GetSaveFile if absent. It runs the script hidden with the process id as argument,
    ''' waits while a PowerShell process is found for up to 30 seconds, then deletes the script.
    ''' GetAux marks that PowerShell was used, so UnloadApp stops those consoles.
    ''' </summary>
    Public Sub AuxBtnClick(GetSaveFile As String)

        Dim Scope As ManagementScope
        Dim Query As SelectQuery
        Dim Options As EnumerationOptions
        Dim Searcher As ManagementObjectSearcher
        If Convert.ToBoolean(ConfigProps(49)) Then
            ShowTrayProcess()
            Exit Sub
        End If

        GetAux = True
        AppExtnFrm.Focus()

        Scope = New ManagementScope("root\CIMV2")

        Query = New SelectQuery("SELECT * FROM Win32_Process WHERE Name='" & Replace(Replace(CStr(ConfigProps(3)), "\", "\\"), "'", "\'") & "'")
        Options = New EnumerationOptions(Nothing, TimeSpan.MaxValue, 1, True, False, True, True, False, True, True)
        Searcher = New ManagementObjectSearcher(Scope, Query, Options)

        ' The assignment stops once the id equals SaveActProcess, so the result matches only if
        ' the recorded process is among the matches. With SaveActProcess at 0 nothing is assigned,
        ' and the result stays 0.
        GetActProcess = 0
        For Each SpObject As ManagementObject In Searcher.Get
            If GetActProcess <> SaveActProcess Then GetActProcess = SpObject("ProcessId")
        Next

        ' A program that was closed, or restarted with a new id, is reported, and the script is
        ' not run.
        If (GetActProcess = 0) Or (GetActProcess <> SaveActProcess) Then
            strMsg = ConfigProps(3) & " application" & Chr(10) &
                     "has been closed. Show Tray" & Chr(10) &
                     "appliction will now exit."
            MsgBox(strMsg, MsgBoxStyle.Information, "Get Tray Application")
        Else

            If Not Convert.ToBoolean(ConfigProps(49)) Then
                Dim ff As New FileInfo(GetSaveFile)
                If Not ff.Exists Then GetActiveProcess(GetSaveFile)
            End If

            strExpression1 = GetSaveFile

            ' A path containing a space is rewritten by CheckObjShellspaces so that the folder
            ' with spaces is quoted for PowerShell.
            If InStr(1, strExpression1, " ", CompareMethod.Binary) > 0 Then
                strExpression1 = CheckObjShellspaces(strExpression1)
            End If
            strExpression2 = GetActProcess.ToString()

            ' The script runs hidden with -noexit and receives the program's process id.
            AppShellStartupRev1(True, strExpression1 & "-noexit ", strExpression2, "ps", AppWinStyle.Hide)
            TimerDelay(1)

            Dim hr As New FileInfo(GetSaveFile)
            If hr.Exists Then
                ' With PSFlag True, GetProcess loops while any process named powershell exists,
                ' for at most 30 seconds, and only then is the script deleted.
                GetProcess("powershell", False, True)
                hr.Attributes = 0
                hr.Delete()
            End If

            AppExtnFrm.BtnAux.Enabled = True
            GetAux = False
        End If

    End Sub

    ''' <summary>
    ''' Worked example: "C:\My Apps\x.ps1" becomes "C:\'My Apps\x.ps1'". The text before the first
    ''' space gets a quote after its last backslash, and a closing quote is added at the end. VB
    ''' Replace with a start position returns only the text from that position onward, which is why
    ''' strShort is cut back and joined again.
    ''' </summary>
    Public Function CheckObjShellspaces(strChk) As Object
        ' This procedure will evaluate object path strings with
        ' spaces branch names, add a backslash and single end quotes
        ' following spaced branch and return a new path string.

        'Add arguments to path string if any.
        Dim strRest As String = Mid(strChk, InStr(1, strChk, " "), strChk.Length) & "'"

        'Get application extension path.
        Dim strShort As String = Left(strChk, InStr(1, strChk, " "))

        'Replace last backslash in file name with backslash and single quotes
        Dim strFolder As String = Replace(strShort, "\", "\'", InStrRev(strShort, "\", , CompareMethod.Text))

        'Reset target path string.
        strShort = Left(strShort, InStrRev(strShort, "\", , CompareMethod.Text) - 1)

        'Add single quote string to return new string.
        Return strShort & Trim(strFolder) & strRest
    End Function

    ''' <summary>
    ''' Writes the PowerShell script that brings a process's main window to the front. The script
    ''' reads an id, strips a "-params:" prefix, calls ShowWindowAsync and SetForegroundWindow
    ''' through Add-Type, waits five seconds and stops its own PowerShell process. FileMode.Create
    ''' overwrites an existing file, and the finished file is marked hidden.
    ''' </summary>
    Public Sub GetActiveProcess(GetSaveFile As String)
        Dim fs As New FileStream(GetSaveFile, FileMode.Create, FileAccess.Write)
        Dim sw As New StreamWriter(fs)
        sw.WriteLine("#GetActiveProcess is used to show active running process started")
        sw.WriteLine("#with visual basic applications.")
        sw.WriteLine("")
        sw.WriteLine("[CmdLetBinding()]")
        sw.WriteLine("")
        sw.WriteLine("")
        sw.WriteLine("Param(")
        sw.WriteLine("[Parameter(Position = 0,")
        sw.WriteLine("Mandatory=$False,")
        sw.WriteLine("ValueFromPipeline=$True,")
        sw.WriteLine("ValueFromPipelineByPropertyName=$True,")
        sw.WriteLine("ParameterSetName = '')]")
        sw.WriteLine("")
        sw.WriteLine("[ValidateNotNullOrEmpty()]")
        sw.WriteLine("[AllowEmptyString()]")
        sw.WriteLine("[AllowEmptyCollection()]")
        sw.WriteLine("")
        sw.WriteLine("[string[]]$params,")                       'Input parameters with option string arguments.
        sw.WriteLine("[switch]$Set,")
        sw.WriteLine("[parameter(ValueFromRemainingArguments=$true)]")
        sw.WriteLine("[String[]]$RemainingArguments")
        sw.WriteLine(")")
        sw.WriteLine("")
        sw.WriteLine("cls")
        sw.WriteLine("")
        sw.WriteLine("Try")
        sw.WriteLine("{")
        sw.WriteLine("$error.Clear()")
        ' The script takes the id from Read-Host, which replaces whatever $params held from its
        ' command line.
        sw.WriteLine("$params = Read-Host -Prompt 'Enter Pricess Id'")
        sw.WriteLine("}")
        sw.WriteLine("catch")
        sw.WriteLine("{")
        sw.WriteLine("$error.Clear()")
        sw.WriteLine("}")
        sw.WriteLine("")
        sw.WriteLine("#Parse Input parameter string")
        sw.WriteLine("$Process = $params")
        sw.WriteLine("$Process = $Process.Replace(""-params:"","""")")
        sw.WriteLine("$Process = $Process.Trim()")
        sw.WriteLine("")
        sw.WriteLine("function Show-Process($ShowProcess)")
        sw.WriteLine("{")
        sw.WriteLine("")
        sw.WriteLine("$sig = '")
        sw.WriteLine("[DllImport(""user32.dll"")] public static extern bool ShowWindowAsync(IntPtr hWnd, int nCmdShow);")
        sw.WriteLine("[DllImport(""user32.dll"")] public static extern int SetForegroundWindow(IntPtr hwnd);")
        sw.WriteLine("'")
        sw.WriteLine("")
        sw.WriteLine("$type = Add-Type -MemberDefinition $sig -Name WindowAPI -PassThru")
        sw.WriteLine("$hwnd = $ShowProcess.MainWindowHandle")
        sw.WriteLine("$null = $type::ShowWindowAsync($hwnd, 4)")
        sw.WriteLine("$null = $type::SetForegroundWindow($hwnd)")
        sw.WriteLine("")
        sw.WriteLine("}")
        sw.WriteLine("")
        sw.WriteLine("Show-Process((Get-Process -Id $Process))")
        sw.WriteLine("")
        sw.WriteLine("#Delay ending powershell console by 5 second")
        sw.WriteLine("Start-Sleep -Seconds 5")
        sw.WriteLine("Stop-Process -Id $PID")
        sw.Close()

        Dim fi As New FileInfo(GetSaveFile)
        If fi.Exists Then fi.Attributes = FileAttributes.Hidden

    End Sub

    ''' <summary>
    ''' Cleanup when the launcher closes. If no configuration was loaded, it only unloads. When
    ''' setting 50 is True, the recorded program process is stopped by name and id. When PowerShell
    ''' was used, through setting 52 "ps" or the Aux script, the consoles are ended.
    ''' </summary>
    Public Sub UnloadApp()
        On Error Resume Next

        If UBound(ConfigProps) = 0 Then
            FrmsUnload()
            Exit Sub
        End If

        If ConfigProps(50) = True Then
            ' Strips the extension to get a process name, so "tool.exe" becomes "tool"; this
            ' changes setting 3 itself.
            If InStrRev(ConfigProps(3).ToLower, ".exe", , CompareMethod.Text) > 0 Then
                ConfigProps(3) = Trim(ConfigProps(3).substring(0, InStrRev(ConfigProps(3).Tolower, ".", , CompareMethod.Text) - 1))
            End If
            StopProcessId(ConfigProps(3))
        End If

        ' Only the PowerShell consoles that AppShellStartupRev1 started are stopped.
        If ConfigProps(52).ToLower = "ps" Or GetAux Then
            For Each PSProc As Process In Process.GetProcessesByName("powershell")
                If PSProcIds.Contains(PSProc.Id) Then PSProc.Kill()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Licence gate run from Main. It starts AppRegstn.exe hidden with RegApp plus "0" and reads
    ''' the registration values with GetAppRegProps. If CorruptTimerFlag is set, it runs TrialTimer
    ''' and unloads. In demo mode (LicPaidBit 0) it compares Now with TrialStart, adds the days left
    ''' to the caption and may launch. With a paid licence it launches at once when the settings
    ''' allow.
    ''' </summary>
    Public Sub LoadApp()
        On Error Resume Next
        Dim getDaysLeft As String = Nothing
        AppShellStartupRev1(True, Application.StartupPath & "\AppRegstn.exe ", RegApp & "0", "cmd", AppWinStyle.Hide)
        'Get application registration strings.
        GetAppRegProps(RegApp)
        If CorruptTimerFlag = True Then

            If Not NoRegFlag Then TrialTimer(AppExtnFrm.Text)
            FrmsUnload()
            Exit Sub
        End If

        If LicPaidBit = 0 Then      'Demo mode.

            ' TrialStart acts as the end of the trial: once Now reaches it, TrialTimer runs and
            ' CorruptTimerFlag makes Main unload.
            If Now >= TrialStart Then
                TrialTimer(AppExtnFrm.Text)
                CorruptTimerFlag = True
            Else

                If Convert.ToBoolean(ConfigProps(47)) Then
                    ShowAboutHelp()
                End If

                'Counts days left on trial.
                If Not CorruptTimerFlag Then

                    ' Days until TrialStart, minus one when there are more than 30. For example,
                    ' 45 days gives "44" and 10 days gives "10".
                    If DateDiff(DateInterval.Day, Now, TrialStart) > 30 Then
                        getDaysLeft = (DateDiff(DateInterval.Day, Now, TrialStart) - 1).ToString
                    Else
                        getDaysLeft = DateDiff(DateInterval.Day, Now, TrialStart).ToString
                    End If

                    If Err.Number > 0 Then
                        Err.Clear()
                        LoadErrFlag = True
                        FrmsUnload()
                        Exit Sub
                    End If

                    'Add days left on trial to window caption.
                    If TrialStart.ToString.Length > 0 Then
                        ' For example, "10 Days Left In Trial - My Tool - Add On" for a form
                        ' caption of "My Tool".
                        AppExtnFrm.Text = getDaysLeft & " Days Left In Trial - " & AppExtnFrm.Text & " - Add On"
                    Else
                        LoadErrFlag = True
                        FrmsUnload()
                        Exit Sub
                    End If


                    ' A second expiry check after the caption update, this time using strictly
                    ' later than.
                    If Now > TrialStart Then
                        TrialTimer(AppExtnFrm.Text)
                        FrmsUnload()
                        Exit Sub
                    End If
                Else
                    FrmsUnload()
                    Exit Sub
                End If

                ' LicPaidBit 2 with no stored key value ends with a message. Other values show the
                ' days-left notice unless setting 8 is True, and launch at once when setting 48 is
                ' True.
                If LicPaidBit = 2 Then
                    If GetEncrypted = "NoValue" Then
                        'No license value found.
                        strMsg = "Missing or unknown license key found." & Chr(10) & Chr(10) & AppExtnFrm.Text & " will now exit. " &
                        Chr(10) & "Contact MelriBex for help on the MelriBex.net Contact page."
                        MsgBox(strMsg, MsgBoxStyle.Critical, "Runtime Error")
                        FrmsUnload()
                    End If
                Else

                    If Convert.ToBoolean(ConfigProps(8) <> True) Then
                        MsgBox(ConfigProps(9) & " - Add On", MsgBoxStyle.Information, getDaysLeft & " Days Left in Trial")
                    End If

                    If Convert.ToBoolean(ConfigProps(48) = True) Then
                        AppExtnFrm.Refresh()
                        TimerDelay(1)
                        LaunchAppExtn()
                    End If
                End If
            End If

        Else    'Paid license is registered.
            ' A paid licence launches straight away when setting 8 is not True or setting 48 is
            ' True, provided LicPaidBit is 2. Otherwise the About/Help combo is shown when
            ' settings 8 and 47 are both True.
            If (Convert.ToBoolean(ConfigProps(8) <> True) Or Convert.ToBoolean(ConfigProps(48) = True)) And LicPaidBit = 2 Then
                AppExtnFrm.Refresh()
                TimerDelay(1)
                LaunchAppExtn()
            Else
                If Convert.ToBoolean(ConfigProps(8)) And Convert.ToBoolean(ConfigProps(47)) Then
                    ShowAboutHelp()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same launch rule as the paid branch of LoadApp, without the licence check.
    ''' </summary>
    Public Sub LoadApplet()

        If Convert.ToBoolean(ConfigProps(8) <> True) Or Convert.ToBoolean(ConfigProps(48) = True) Then
            AppExtnFrm.Refresh()
            TimerDelay(1)
            LaunchAppExtn()
        Else
            If Convert.ToBoolean(ConfigProps(8)) Then
                If Convert.ToBoolean(ConfigProps(8)) And Convert.ToBoolean(ConfigProps(47)) Then ShowAboutHelp()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The item order matches the InfoIndex positions Combo_Info expects: About 0, Website 1, Local
    ''' 2, License 3.
    ''' </summary>
    Public Sub AddListCombo()
        If Not AddListFlag Then
            AppExtnFrm.AboutHelp_Lbl2.Items.Add("About")        'Name of added lblComboList
            AppExtnFrm.AboutHelp_Lbl2.Items.Add("Website")      'Name of added lblComboList
            AppExtnFrm.AboutHelp_Lbl2.Items.Add("Local")        'Name of added lblComboList
            AppExtnFrm.AboutHelp_Lbl2.Items.Add("License")      'Name of added lblComboList

        End If
    End Sub

    ''' <summary>
    ''' A click advances InfoIndex before Combo_Info runs; opening the list does not.
    ''' </summary>
    Public Sub AboutHelp_Lbl2Click()
        InfoIndex = InfoIndex + 1
        Combo_Info()
    End Sub

    Public Sub AboutHelp_Lbl2DropDown()
        Combo_Info()
    End Sub

    ''' <summary>
    ''' Runs the action for the chosen item only when InfoIndex matches its position, then moves
    ''' InfoIndex on. About opens the About form and sets 1. Website calls HelpFile with InfoIndex
    ''' 1, the btext.exe path, and sets 2. Local calls HelpFile with InfoIndex 2, the Docs files,
    ''' and sets 3. License starts lic.exe with LicPaidBit and sets 4.
    ''' </summary>
    Public Sub Combo_Info()

        ' For blank or "Help" text, 1 moves to 2 and 4 wraps to 1; blank text then returns without
        ' acting.
        If AppExtnFrm.AboutHelp_Lbl2.Text = "" Or AppExtnFrm.AboutHelp_Lbl2.Text = "Help" Then
            If InfoIndex = 1 Then InfoIndex = InfoIndex + 1
            If InfoIndex = 4 Then InfoIndex = InfoIndex - 3
            If AppExtnFrm.AboutHelp_Lbl2.Text = "" Then
                Exit Sub
            Else
                AppExtnFrm.AboutHelp_Lbl2.Text = "Help"
            End If
        End If

        ' About is accepted from position 0 or 1 and resets the position to 0 before opening.
        If (InfoIndex = 0 Or InfoIndex = 1) And AppExtnFrm.AboutHelp_Lbl2.Text = "About" Then InfoIndex = 0

        If InfoIndex = 0 And AppExtnFrm.AboutHelp_Lbl2.Text = "About" Then
            About("FrmAbout")
            InfoIndex = 1
            Exit Sub
        End If

        If InfoIndex = 1 And AppExtnFrm.AboutHelp_Lbl2.Text = "Website" Then
            HelpFile("App ExtensionHelp")
            InfoIndex = 2
            Exit Sub
        End If

        If InfoIndex = 2 And AppExtnFrm.AboutHelp_Lbl2.Text = "Local" Then
            HelpFile("App ExtensionHelp")
            InfoIndex = 3               'Resets Info Index driver
            Exit Sub
        End If

        If InfoIndex = 3 And AppExtnFrm.AboutHelp_Lbl2.Text = "License" Then
            Dim fi As New FileInfo(Application.StartupPath & "\lic.exe")
            If fi.Exists Then
                AppShellStartupRev1(True, Application.StartupPath & "\lic.exe", LicPaidBit.ToString, "cmd", AppWinStyle.NormalFocus)
            Else
                strMsg = "License application: " & Chr(10) & Chr(10) & Application.StartupPath & "\lic.exe" & Chr(10) & Chr(10) & "not found. License file may be missing or is corrupted." & Chr(10) &
                "Uninstal and download replacement from https://melribex.net." &
                Chr(10) & Chr(10) & "Contact MelriBex on the Contact page for further assistance."
                MsgBox(strMsg, MsgBoxStyle.Critical, "API Thread Demo License Error")
            End If
            InfoIndex = 4               'Resets Info Index driver
            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Splits setting 2 into program path and arguments at the first known extension found, trying
    ''' .exe, .bat, .cmd, then .ps1. For example, "C:\A\run.bat -q" gives AppPath "C:\A\run.bat" and
    ''' strGetArgs "-q", and sets DiffNameFlag. A path with none of these, a .scr path included,
    ''' gets an error message and EAStartedFlag False, and AppPath is left unchanged.
    ''' </summary>
    Public Sub GetArgs()
        If InStr(1, ConfigProps(2).ToLower, ".exe") > 0 Then
            AppPath = Trim(Mid(ConfigProps(2), 1, InStr(1, ConfigProps(2).ToLower, ".exe") + 3))

            ' Substring starts at the path's length, so it takes everything after the extension.
            strGetArgs = Trim(ConfigProps(2).Substring(AppPath.Length, ConfigProps(2).length - AppPath.Length))
            DiffNameFlag = True
        Else
            If InStr(1, ConfigProps(2).ToLower, ".bat") > 0 Then
                AppPath = Trim(Mid(ConfigProps(2), 1, InStr(1, ConfigProps(2).ToLower, ".bat") + 3))
                strGetArgs = Trim(ConfigProps(2).Substring(AppPath.Length, ConfigProps(2).length - AppPath.Length))
                DiffNameFlag = True
            Else
                If InStr(1, ConfigProps(2).ToLower, ".cmd") > 0 Then
                    AppPath = Trim(Mid(ConfigProps(2), 1, InStr(1, ConfigProps(2).ToLower, ".cmd") + 3))
                    strGetArgs = Trim(ConfigProps(2).Substring(AppPath.Length, ConfigProps(2).length - AppPath.Length))
                    DiffNameFlag = True
                Else
                    If InStr(1, ConfigProps(2).ToLower, ".ps1") > 0 Then
                        AppPath = Trim(Mid(ConfigProps(2), 1, InStr(1, ConfigProps(2).ToLower, ".ps1") + 3))
                        strGetArgs = Trim(ConfigProps(2).Substring(AppPath.Length, ConfigProps(2).length - AppPath.Length))
                        DiffNameFlag = True
                    Else
                        If InStr(1, ConfigProps(2).ToLower, ".exe") = 0 And InStr(1, ConfigProps(2).ToLower, ".bat") = 0 And InStr(1, ConfigProps(2).ToLower, ".cmd") = 0 And InStr(1, ConfigProps(2).ToLower, ".ps1") = 0 Then
                            strMsg = "Can't start " & ConfigProps(3) & "." &
                                     Chr(10) & "Check condig.date file and try again."
                            MsgBox(strMsg, MsgBoxStyle.Critical, "Extended Application Startup Error")
                            EAStartedFlag = False
                            Err.Clear()
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks for a running process whose name equals GetProcessName, ignoring case; process names
    ''' carry no extension. With PSFlag False it returns on the first match: the id when PSNameFlag
    ''' is False, or 0 after storing the name in GetAEProcessName when it is True. With no match it
    ''' returns 0 after one pass. With PSFlag True it rescans until a pass finds no match or 30
    ''' seconds pass, then returns 0.
    ''' </summary>
    Public Function GetProcess(GetProcessName As String, PSNameFlag As Boolean, PSFlag As Boolean) As Long
        On Error Resume Next

        ' Starts non-zero so the loop runs at least once; each pass resets it, and a match sets it
        ' to that process's id.
        Dim AppIsOpenFlag As Integer = 1
        Dim nProcess As Process
        StartTime = Now

        Do Until AppIsOpenFlag = 0
            AppIsOpenFlag = 0

            For Each nProcess In Process.GetProcesses()
                If nProcess.ProcessName.ToLower() = GetProcessName.ToLower Then

                    AppIsOpenFlag = nProcess.Id
                    If Not PSFlag Then
                        If Not PSNameFlag Then
                            GetProcess = AppIsOpenFlag
                        Else
                            GetAEProcessName = nProcess.ProcessName
                        End If
                        Exit Function
                    End If
                End If
            Next
            ' Only the PSFlag mode can time out; the other modes leave the loop after a pass with
            ' no match, or return on the first match.
            If PSFlag And Int(DateDiff("s", StartTime, Now) >= 30) Then Exit Do
        Loop
    End Function

    ''' <summary>
    ''' Kills the first process with the given name whose id equals SaveActProcess, so other
    ''' instances with the same name keep running. Errors, such as the process having already
    ''' exited, are skipped.
    ''' </summary>
    Public Sub StopProcessId(GetProcessName As String)
        On Error Resume Next
        Dim nProcess As Process

        For Each nProcess In Process.GetProcesses()
            If nProcess.ProcessName.ToLower() = GetProcessName.ToLower Then
                If nProcess.Id = SaveActProcess Then
                    nProcess.Kill()
                    Exit For
                End If
            End If
        Next
    End Sub

End Module
