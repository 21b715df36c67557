Public Class AppExtn0
    Private MousePounterFlag As Boolean

    Private Sub AppExtn0_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Index 3 leaves both labels alone and only resets the help combo: its colour goes to
        ' black and its text back to "Help".
        MouseLeaveAboutHelp(3)

        ' Focus goes to the launch button when it can be used, and to the exit button otherwise.
        If BtnLaunch.Enabled Then
            BtnLaunch.Focus()
        Else
            BtnExit.Focus()
        End If
    End Sub

    Private Sub AppExtn0_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        ' Moving over the bare form clears any hover styling left on the help combo.
        MouseLeaveAboutHelp(3)
    End Sub

    Private Sub BtnExit_Click(sender As Object, e As EventArgs) Handles BtnExit.Click
        AppExtnMod.FrmsUnload()
    End Sub

    Private Sub AppExtn0_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' Errors anywhere in the close path are ignored, and Err.Clear at the end discards
        ' whatever was raised.
        On Error Resume Next

        ' A value of at least 3 here closes every form. Otherwise, a true ConfigProps(51) leaves
        ' the app running, and a true ConfigProps(50) unloads it only if EAStartedFlag is set.
        If AppExtnMod.ConfigProps(7) >= 3 Then
            AppExtnMod.FrmsUnload()
        Else
            If Convert.ToBoolean(AppExtnMod.ConfigProps(51)) Then
                Exit Sub
            End If

            ' And evaluates both sides, so ConfigProps(50) is converted even when EAStartedFlag is
            ' false. A conversion error is absorbed by On Error Resume Next.
            If AppExtnMod.EAStartedFlag And Convert.ToBoolean(AppExtnMod.ConfigProps(50)) Then
                AppExtnMod.UnloadApp
            End If

            Err.Clear
        End If
    End Sub

    Private Sub AboutHelp_Lbl0_Click(sender As Object, e As EventArgs) Handles AboutHelp_Lbl0.Click
        AppExtnMod.About("FrmAbout")
    End Sub

    Private Sub AboutHelp_Lbl0_MouseMove(sender As Object, e As MouseEventArgs) Handles AboutHelp_Lbl0.MouseMove
        MouseMoveAboutHelp(0)
    End Sub

    Private Sub AboutHelp_Lbl0_MouseHover(sender As Object, e As EventArgs) Handles AboutHelp_Lbl0.MouseHover
        MousePounterFlag = True
        ' UseWaitCursor is cleared first because while it is set the wait cursor overrides the
        ' Hand cursor.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Hand
        MousePounterFlag = False

        ' Lets the cursor change show at once instead of after the handler returns.
        Application.DoEvents()
    End Sub

    Private Sub AboutHelp_Lbl0_MouseLeave(sender As Object, e As EventArgs) Handles AboutHelp_Lbl0.MouseLeave
        Me.Cursor = Cursors.Default
        MouseLeaveAboutHelp(0)
    End Sub

    Private Sub AboutHelp_Lbl1_Click(sender As Object, e As EventArgs) Handles AboutHelp_Lbl1.Click
        ' HelpFile runs with InfoIndex already set to 1.
        AppExtnMod.InfoIndex = 1
        AppExtnMod.HelpFile("App ExtensionHelp")
    End Sub

    Private Sub AboutHelp_Lbl1_MouseMove(sender As Object, e As MouseEventArgs) Handles AboutHelp_Lbl1.MouseMove
        MouseMoveAboutHelp(1)
    End Sub

    Private Sub AboutHelp_Lbl1_MouseHover(sender As Object, e As EventArgs) Handles AboutHelp_Lbl1.MouseHover
        MousePounterFlag = True
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Hand
        MousePounterFlag = False

        Application.DoEvents()
    End Sub

    Private Sub AboutHelp_Lbl1_MouseLeave(sender As Object, e As EventArgs) Handles AboutHelp_Lbl1.MouseLeave
        Me.Cursor = Cursors.Default
        MouseLeaveAboutHelp(1)
    End Sub

    Private Sub AboutHelp_Lbl2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AboutHelp_Lbl2.SelectedIndexChanged
        ' The chosen item's text maps to an InfoIndex from 0 to 3, and Combo_Info then acts on it.
        ' Text that matches no item leaves InfoIndex unchanged.
        If AboutHelp_Lbl2.Text = "About" Then
            AppExtnMod.InfoIndex = 0
        End If

        If AboutHelp_Lbl2.Text = "Website" Then
            AppExtnMod.InfoIndex = 1
        End If

        If AboutHelp_Lbl2.Text = "Local" Then
            AppExtnMod.InfoIndex = 2
        End If

        If AboutHelp_Lbl2.Text = "License" Then
            AppExtnMod.InfoIndex = 3
        End If

        AppExtnMod.Combo_Info()
        ' The colour test runs while the text is still the chosen item. For example, picking
        ' "License" sets InfoIndex to 3, turns the combo black because "License" is not "Help",
        ' and then restores the text "Help".
        MouseLeaveAboutHelp(2)
        If AboutHelp_Lbl2.SelectedIndex = 3 Then
            AboutHelp_Lbl2.Text = "Help"
        End If
    End Sub

    Private Sub AboutHelp_Lbl2_Click(sender As Object, e As EventArgs) Handles AboutHelp_Lbl2.Click
        AppExtnMod.AboutHelp_Lbl2Click()
    End Sub

    Private Sub AboutHelp_Lbl2_MouseDown(sender As Object, e As MouseEventArgs) Handles AboutHelp_Lbl2.MouseDown
        ' The combo shows "Help" while its list is being opened.
        AboutHelp_Lbl2.Text = "Help"
    End Sub

    Private Sub AboutHelp_Lbl2_MouseMove(sender As Object, e As MouseEventArgs) Handles AboutHelp_Lbl2.MouseMove
        MouseMoveAboutHelp(2)
    End Sub

    Private Sub AboutHelp_Lbl2_MouseLeave(sender As Object, e As EventArgs) Handles AboutHelp_Lbl2.MouseLeave
        MouseLeaveAboutHelp(2)
    End Sub

    Private Sub AboutHelp_Lbl2_LostFocus(sender As Object, e As EventArgs) Handles AboutHelp_Lbl2.LostFocus
        AboutHelp_Lbl2.Text = "Help"
        MouseLeaveAboutHelp(2)
    End Sub

    ''' <summary>
    ''' Indexes 0 and 1 blacken their label. Index 3 always blackens the combo, but index 2 does so
    ''' only when it shows an item other than "Help". Any index of 2 or more resets the combo text.
    ''' </summary>
    Private Sub MouseLeaveAboutHelp(Index As Integer)
        If Index = 0 Then
            AboutHelp_Lbl0.ForeColor = System.Drawing.Color.Black
        Else
            If Index = 1 Then
                AboutHelp_Lbl1.ForeColor = System.Drawing.Color.Black
            Else
                If Index = 3 Or (Index = 2 And AboutHelp_Lbl2.Text <> "Help") Then
                    AboutHelp_Lbl2.ForeColor = System.Drawing.Color.Black
                End If

                If Index >= 2 Then
                    AboutHelp_Lbl2.Text = "Help"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The combo gets the hot colour when it shows "Help". When index 2 finds another item shown,
    ''' it is set to black and its text is reset, so the next move applies the hot colour.
    ''' </summary>
    Private Sub MouseMoveAboutHelp(Index As Integer)
        If Index = 0 Then
            AboutHelp_Lbl0.ForeColor = AppExtnMod.HotForeColar
        Else
            If Index = 1 Then
                AboutHelp_Lbl1.ForeColor = AppExtnMod.HotForeColar
            Else
                If Index = 2 And AboutHelp_Lbl2.Text <> "Help" Then
                    AboutHelp_Lbl2.ForeColor = System.Drawing.Color.Black
                Else
                    AboutHelp_Lbl2.ForeColor = AppExtnMod.TBHotForeColar
                End If

                If Index = 2 Then
                    AboutHelp_Lbl2.Text = "Help"
                End If
            End If
        End If
    End Sub

    Private Sub BtnLaunch_Click(sender As Object, e As EventArgs) Handles BtnLaunch.Click
        AppExtnMod.LaunchAppExtn()
    End Sub

    Private Sub BtnAux_Click(sender As Object, e As EventArgs) Handles BtnAux.Click
        ' The button is disabled through AppExtnMod.AppExtnFrm before AuxBtnClick receives the
        ' script path, which is SetSGPath plus the script file name.
        AppExtnMod.AppExtnFrm.BtnAux.Enabled = False
        AppExtnMod.AuxBtnClick(AppExtnMod.SetSGPath & "\GetActiveProcess.ps1")
    End Sub

    Private Sub AppExtn0_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' The resize delay is skipped while the progress bar is visible.
        If Not PBar.Visible Then
            Regstrn_API_NetFramework.TimerDelay(0L)
        End If

    End Sub
End Class
