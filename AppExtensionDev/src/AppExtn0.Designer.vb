<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppExtn0
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppExtn0))
        Me.AboutHelp_Lbl0 = New System.Windows.Forms.Label()
        Me.AboutHelp_Lbl1 = New System.Windows.Forms.Label()
        Me.AboutHelp_Lbl2 = New System.Windows.Forms.ComboBox()
        Me.Title_Lbl = New System.Windows.Forms.Label()
        Me.Title_Lbl2 = New System.Windows.Forms.Label()
        Me.AppFrame = New System.Windows.Forms.GroupBox()
        Me.Line0 = New System.Windows.Forms.Label()
        Me.Line1 = New System.Windows.Forms.Label()
        Me.Line2 = New System.Windows.Forms.Label()
        Me.Line3 = New System.Windows.Forms.Label()
        Me.BtnLaunch = New System.Windows.Forms.Button()
        Me.BtnAux = New System.Windows.Forms.Button()
        Me.BtnExit = New System.Windows.Forms.Button()
        Me.PBar = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'AboutHelp_Lbl0
        '
        Me.AboutHelp_Lbl0.AutoSize = True
        Me.AboutHelp_Lbl0.BackColor = System.Drawing.Color.Transparent
        Me.AboutHelp_Lbl0.Enabled = False
        Me.AboutHelp_Lbl0.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutHelp_Lbl0.Location = New System.Drawing.Point(426, 18)
        Me.AboutHelp_Lbl0.Name = "AboutHelp_Lbl0"
        Me.AboutHelp_Lbl0.Size = New System.Drawing.Size(49, 18)
        Me.AboutHelp_Lbl0.TabIndex = 0
        Me.AboutHelp_Lbl0.Text = "&About"
        Me.AboutHelp_Lbl0.Visible = False
        '
        'AboutHelp_Lbl1
        '
        Me.AboutHelp_Lbl1.AutoSize = True
        Me.AboutHelp_Lbl1.BackColor = System.Drawing.Color.Transparent
        Me.AboutHelp_Lbl1.Enabled = False
        Me.AboutHelp_Lbl1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutHelp_Lbl1.Location = New System.Drawing.Point(484, 18)
        Me.AboutHelp_Lbl1.Name = "AboutHelp_Lbl1"
        Me.AboutHelp_Lbl1.Size = New System.Drawing.Size(41, 18)
        Me.AboutHelp_Lbl1.TabIndex = 2
        Me.AboutHelp_Lbl1.Text = "&Help"
        Me.AboutHelp_Lbl1.Visible = False
        '
        'AboutHelp_Lbl2
        '
        Me.AboutHelp_Lbl2.Enabled = False
        Me.AboutHelp_Lbl2.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutHelp_Lbl2.FormattingEnabled = True
        Me.AboutHelp_Lbl2.Location = New System.Drawing.Point(481, 15)
        Me.AboutHelp_Lbl2.Name = "AboutHelp_Lbl2"
        Me.AboutHelp_Lbl2.Size = New System.Drawing.Size(103, 26)
        Me.AboutHelp_Lbl2.TabIndex = 3
        Me.AboutHelp_Lbl2.Text = "Help"
        Me.AboutHelp_Lbl2.Visible = False
        '
        'Title_Lbl
        '
        Me.Title_Lbl.AutoSize = True
        Me.Title_Lbl.BackColor = System.Drawing.Color.Transparent
        Me.Title_Lbl.Enabled = False
        Me.Title_Lbl.Font = New System.Drawing.Font("Arial", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Title_Lbl.Location = New System.Drawing.Point(247, 76)
        Me.Title_Lbl.Name = "Title_Lbl"
        Me.Title_Lbl.Size = New System.Drawing.Size(122, 56)
        Me.Title_Lbl.TabIndex = 4
        Me.Title_Lbl.Text = "Title"
        Me.Title_Lbl.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Title_Lbl.Visible = False
        '
        'Title_Lbl2
        '
        Me.Title_Lbl2.AutoSize = True
        Me.Title_Lbl2.BackColor = System.Drawing.Color.Transparent
        Me.Title_Lbl2.Enabled = False
        Me.Title_Lbl2.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Title_Lbl2.Location = New System.Drawing.Point(269, 142)
        Me.Title_Lbl2.Name = "Title_Lbl2"
        Me.Title_Lbl2.Size = New System.Drawing.Size(72, 18)
        Me.Title_Lbl2.TabIndex = 5
        Me.Title_Lbl2.Text = "Sub Title"
        Me.Title_Lbl2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Title_Lbl2.Visible = False
        '
        'AppFrame
        '
        Me.AppFrame.BackColor = System.Drawing.Color.Transparent
        Me.AppFrame.Enabled = False
        Me.AppFrame.Location = New System.Drawing.Point(12, 0)
        Me.AppFrame.Name = "AppFrame"
        Me.AppFrame.Size = New System.Drawing.Size(38, 42)
        Me.AppFrame.TabIndex = 6
        Me.AppFrame.TabStop = False
        Me.AppFrame.Visible = False
        '
        'Line0
        '
        Me.Line0.BackColor = System.Drawing.Color.Black
        Me.Line0.Enabled = False
        Me.Line0.Font = New System.Drawing.Font("Arial", 2.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Line0.Location = New System.Drawing.Point(65, 13)
        Me.Line0.Name = "Line0"
        Me.Line0.Size = New System.Drawing.Size(10, 2)
        Me.Line0.TabIndex = 7
        Me.Line0.Visible = False
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.Color.Black
        Me.Line1.Enabled = False
        Me.Line1.Font = New System.Drawing.Font("Arial", 2.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Line1.Location = New System.Drawing.Point(65, 20)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(10, 2)
        Me.Line1.TabIndex = 8
        Me.Line1.Visible = False
        '
        'Line2
        '
        Me.Line2.BackColor = System.Drawing.Color.Black
        Me.Line2.Enabled = False
        Me.Line2.Font = New System.Drawing.Font("Arial", 2.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Line2.Location = New System.Drawing.Point(81, 13)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(2, 10)
        Me.Line2.TabIndex = 9
        Me.Line2.Visible = False
        '
        'Line3
        '
        Me.Line3.BackColor = System.Drawing.Color.Black
        Me.Line3.Enabled = False
        Me.Line3.Font = New System.Drawing.Font("Arial", 2.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Line3.Location = New System.Drawing.Point(89, 13)
        Me.Line3.Name = "Line3"
        Me.Line3.Size = New System.Drawing.Size(2, 10)
        Me.Line3.TabIndex = 10
        Me.Line3.Visible = False
        '
        'BtnLaunch
        '
        Me.BtnLaunch.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnLaunch.Location = New System.Drawing.Point(173, 313)
        Me.BtnLaunch.Name = "BtnLaunch"
        Me.BtnLaunch.Size = New System.Drawing.Size(75, 31)
        Me.BtnLaunch.TabIndex = 11
        Me.BtnLaunch.Text = "&Run"
        Me.BtnLaunch.UseVisualStyleBackColor = False
        '
        'BtnAux
        '
        Me.BtnAux.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnAux.Enabled = False
        Me.BtnAux.Location = New System.Drawing.Point(265, 313)
        Me.BtnAux.Name = "BtnAux"
        Me.BtnAux.Size = New System.Drawing.Size(75, 31)
        Me.BtnAux.TabIndex = 12
        Me.BtnAux.Text = "&Aux"
        Me.BtnAux.UseVisualStyleBackColor = False
        Me.BtnAux.Visible = False
        '
        'BtnExit
        '
        Me.BtnExit.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnExit.Enabled = False
        Me.BtnExit.Location = New System.Drawing.Point(356, 313)
        Me.BtnExit.Name = "BtnExit"
        Me.BtnExit.Size = New System.Drawing.Size(75, 31)
        Me.BtnExit.TabIndex = 13
        Me.BtnExit.Text = "&Exit"
        Me.BtnExit.UseVisualStyleBackColor = False
        Me.BtnExit.Visible = False
        '
        'PBar
        '
        Me.PBar.Enabled = False
        Me.PBar.Location = New System.Drawing.Point(0, 362)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(600, 20)
        Me.PBar.TabIndex = 14
        Me.PBar.Visible = False
        '
        'AppExtn0
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(598, 397)
        Me.ControlBox = False
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.BtnExit)
        Me.Controls.Add(Me.BtnAux)
        Me.Controls.Add(Me.BtnLaunch)
        Me.Controls.Add(Me.Line3)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.Line0)
        Me.Controls.Add(Me.AppFrame)
        Me.Controls.Add(Me.Title_Lbl2)
        Me.Controls.Add(Me.Title_Lbl)
        Me.Controls.Add(Me.AboutHelp_Lbl2)
        Me.Controls.Add(Me.AboutHelp_Lbl1)
        Me.Controls.Add(Me.AboutHelp_Lbl0)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppExtn0"
        Me.Text = "Application Extension"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AboutHelp_Lbl0 As System.Windows.Forms.Label
    Friend WithEvents AboutHelp_Lbl1 As System.Windows.Forms.Label
    Friend WithEvents AboutHelp_Lbl2 As System.Windows.Forms.ComboBox
    Friend WithEvents Title_Lbl As System.Windows.Forms.Label
    Friend WithEvents Title_Lbl2 As System.Windows.Forms.Label
    Friend WithEvents AppFrame As System.Windows.Forms.GroupBox
    Friend WithEvents Line0 As System.Windows.Forms.Label
    Friend WithEvents Line1 As System.Windows.Forms.Label
    Friend WithEvents Line2 As System.Windows.Forms.Label
    Friend WithEvents Line3 As System.Windows.Forms.Label
    Friend WithEvents BtnLaunch As System.Windows.Forms.Button
    Friend WithEvents BtnAux As System.Windows.Forms.Button
    Friend WithEvents BtnExit As System.Windows.Forms.Button
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
End Class
