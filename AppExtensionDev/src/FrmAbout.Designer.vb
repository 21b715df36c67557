<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAbout))
        Me.AboutLbl = New System.Windows.Forms.Label()
        Me.AboutFrame = New System.Windows.Forms.GroupBox()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnKey = New System.Windows.Forms.Button()
        Me.KeyLbl2 = New System.Windows.Forms.Label()
        Me.KeyLbl1 = New System.Windows.Forms.Label()
        Me.KeyText4 = New System.Windows.Forms.TextBox()
        Me.KeySepLbl3 = New System.Windows.Forms.Label()
        Me.KeyText3 = New System.Windows.Forms.TextBox()
        Me.KeySepLbl2 = New System.Windows.Forms.Label()
        Me.KeyText2 = New System.Windows.Forms.TextBox()
        Me.KeySepLbl1 = New System.Windows.Forms.Label()
        Me.KeyText1 = New System.Windows.Forms.TextBox()
        Me.KeySepLbl0 = New System.Windows.Forms.Label()
        Me.KeyText0 = New System.Windows.Forms.TextBox()
        Me.KeyLbl0 = New System.Windows.Forms.Label()
        Me.AboutFrame.SuspendLayout()
        Me.SuspendLayout()
        '
        'AboutLbl
        '
        Me.AboutLbl.AutoSize = True
        Me.AboutLbl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutLbl.Location = New System.Drawing.Point(12, 12)
        Me.AboutLbl.Name = "AboutLbl"
        Me.AboutLbl.Size = New System.Drawing.Size(41, 16)
        Me.AboutLbl.TabIndex = 0
        Me.AboutLbl.Text = "About"
        Me.AboutLbl.UseWaitCursor = True
        '
        'AboutFrame
        '
        Me.AboutFrame.Controls.Add(Me.BtnOK)
        Me.AboutFrame.Controls.Add(Me.BtnKey)
        Me.AboutFrame.Controls.Add(Me.KeyLbl2)
        Me.AboutFrame.Controls.Add(Me.KeyLbl1)
        Me.AboutFrame.Controls.Add(Me.KeyText4)
        Me.AboutFrame.Controls.Add(Me.KeySepLbl3)
        Me.AboutFrame.Controls.Add(Me.KeyText3)
        Me.AboutFrame.Controls.Add(Me.KeySepLbl2)
        Me.AboutFrame.Controls.Add(Me.KeyText2)
        Me.AboutFrame.Controls.Add(Me.KeySepLbl1)
        Me.AboutFrame.Controls.Add(Me.KeyText1)
        Me.AboutFrame.Controls.Add(Me.KeySepLbl0)
        Me.AboutFrame.Controls.Add(Me.KeyText0)
        Me.AboutFrame.Controls.Add(Me.KeyLbl0)
        Me.AboutFrame.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold)
        Me.AboutFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AboutFrame.Location = New System.Drawing.Point(12, 265)
        Me.AboutFrame.Name = "AboutFrame"
        Me.AboutFrame.Size = New System.Drawing.Size(596, 157)
        Me.AboutFrame.TabIndex = 1
        Me.AboutFrame.TabStop = False
        Me.AboutFrame.UseWaitCursor = True
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(480, 107)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(94, 29)
        Me.BtnOK.TabIndex = 13
        Me.BtnOK.Text = "&OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        Me.BtnOK.UseWaitCursor = True
        '
        'BtnKey
        '
        Me.BtnKey.Enabled = False
        Me.BtnKey.Location = New System.Drawing.Point(253, 107)
        Me.BtnKey.Name = "BtnKey"
        Me.BtnKey.Size = New System.Drawing.Size(94, 29)
        Me.BtnKey.TabIndex = 12
        Me.BtnKey.Text = "&Key"
        Me.BtnKey.UseVisualStyleBackColor = True
        Me.BtnKey.UseWaitCursor = True
        Me.BtnKey.Visible = False
        '
        'KeyLbl2
        '
        Me.KeyLbl2.AutoSize = True
        Me.KeyLbl2.Font = New System.Drawing.Font("Arial", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.KeyLbl2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(18, Byte), Integer), CType(CType(23, Byte), Integer))
        Me.KeyLbl2.Location = New System.Drawing.Point(15, 107)
        Me.KeyLbl2.Name = "KeyLbl2"
        Me.KeyLbl2.Size = New System.Drawing.Size(85, 16)
        Me.KeyLbl2.TabIndex = 11
        Me.KeyLbl2.Text = "Registered"
        Me.KeyLbl2.UseWaitCursor = True
        Me.KeyLbl2.Visible = False
        '
        'KeyLbl1
        '
        Me.KeyLbl1.AutoSize = True
        Me.KeyLbl1.Font = New System.Drawing.Font("Arial", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.KeyLbl1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.KeyLbl1.Location = New System.Drawing.Point(15, 122)
        Me.KeyLbl1.Name = "KeyLbl1"
        Me.KeyLbl1.Size = New System.Drawing.Size(123, 16)
        Me.KeyLbl1.TabIndex = 10
        Me.KeyLbl1.Text = "Activate License"
        Me.KeyLbl1.UseWaitCursor = True
        '
        'KeyText4
        '
        Me.KeyText4.Font = New System.Drawing.Font("Arial", 10.2!)
        Me.KeyText4.Location = New System.Drawing.Point(460, 54)
        Me.KeyText4.Name = "KeyText4"
        Me.KeyText4.Size = New System.Drawing.Size(75, 23)
        Me.KeyText4.TabIndex = 9
        Me.KeyText4.UseWaitCursor = True
        Me.KeyText4.Visible = False
        '
        'KeySepLbl3
        '
        Me.KeySepLbl3.AutoSize = True
        Me.KeySepLbl3.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold)
        Me.KeySepLbl3.Location = New System.Drawing.Point(441, 57)
        Me.KeySepLbl3.Name = "KeySepLbl3"
        Me.KeySepLbl3.Size = New System.Drawing.Size(12, 16)
        Me.KeySepLbl3.TabIndex = 8
        Me.KeySepLbl3.Text = "-"
        Me.KeySepLbl3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.KeySepLbl3.UseWaitCursor = True
        Me.KeySepLbl3.Visible = False
        '
        'KeyText3
        '
        Me.KeyText3.Font = New System.Drawing.Font("Arial", 10.2!)
        Me.KeyText3.Location = New System.Drawing.Point(362, 54)
        Me.KeyText3.Name = "KeyText3"
        Me.KeyText3.Size = New System.Drawing.Size(75, 23)
        Me.KeyText3.TabIndex = 7
        Me.KeyText3.UseWaitCursor = True
        Me.KeyText3.Visible = False
        '
        'KeySepLbl2
        '
        Me.KeySepLbl2.AutoSize = True
        Me.KeySepLbl2.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold)
        Me.KeySepLbl2.Location = New System.Drawing.Point(343, 57)
        Me.KeySepLbl2.Name = "KeySepLbl2"
        Me.KeySepLbl2.Size = New System.Drawing.Size(12, 16)
        Me.KeySepLbl2.TabIndex = 6
        Me.KeySepLbl2.Text = "-"
        Me.KeySepLbl2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.KeySepLbl2.UseWaitCursor = True
        Me.KeySepLbl2.Visible = False
        '
        'KeyText2
        '
        Me.KeyText2.Font = New System.Drawing.Font("Arial", 10.2!)
        Me.KeyText2.Location = New System.Drawing.Point(265, 54)
        Me.KeyText2.Name = "KeyText2"
        Me.KeyText2.Size = New System.Drawing.Size(75, 23)
        Me.KeyText2.TabIndex = 5
        Me.KeyText2.UseWaitCursor = True
        Me.KeyText2.Visible = False
        '
        'KeySepLbl1
        '
        Me.KeySepLbl1.AutoSize = True
        Me.KeySepLbl1.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold)
        Me.KeySepLbl1.Location = New System.Drawing.Point(246, 57)
        Me.KeySepLbl1.Name = "KeySepLbl1"
        Me.KeySepLbl1.Size = New System.Drawing.Size(12, 16)
        Me.KeySepLbl1.TabIndex = 4
        Me.KeySepLbl1.Text = "-"
        Me.KeySepLbl1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.KeySepLbl1.UseWaitCursor = True
        Me.KeySepLbl1.Visible = False
        '
        'KeyText1
        '
        Me.KeyText1.Font = New System.Drawing.Font("Arial", 10.2!)
        Me.KeyText1.Location = New System.Drawing.Point(166, 54)
        Me.KeyText1.Name = "KeyText1"
        Me.KeyText1.Size = New System.Drawing.Size(75, 23)
        Me.KeyText1.TabIndex = 3
        Me.KeyText1.UseWaitCursor = True
        Me.KeyText1.Visible = False
        '
        'KeySepLbl0
        '
        Me.KeySepLbl0.AutoSize = True
        Me.KeySepLbl0.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold)
        Me.KeySepLbl0.Location = New System.Drawing.Point(147, 57)
        Me.KeySepLbl0.Name = "KeySepLbl0"
        Me.KeySepLbl0.Size = New System.Drawing.Size(12, 16)
        Me.KeySepLbl0.TabIndex = 2
        Me.KeySepLbl0.Text = "-"
        Me.KeySepLbl0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.KeySepLbl0.UseWaitCursor = True
        Me.KeySepLbl0.Visible = False
        '
        'KeyText0
        '
        Me.KeyText0.Font = New System.Drawing.Font("Arial", 10.2!)
        Me.KeyText0.Location = New System.Drawing.Point(69, 54)
        Me.KeyText0.Name = "KeyText0"
        Me.KeyText0.Size = New System.Drawing.Size(75, 23)
        Me.KeyText0.TabIndex = 1
        Me.KeyText0.UseWaitCursor = True
        Me.KeyText0.Visible = False
        '
        'KeyLbl0
        '
        Me.KeyLbl0.AutoSize = True
        Me.KeyLbl0.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold)
        Me.KeyLbl0.Location = New System.Drawing.Point(15, 23)
        Me.KeyLbl0.Name = "KeyLbl0"
        Me.KeyLbl0.Size = New System.Drawing.Size(79, 16)
        Me.KeyLbl0.TabIndex = 0
        Me.KeyLbl0.Text = "Enter Key:"
        Me.KeyLbl0.UseWaitCursor = True
        '
        'FrmAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(620, 433)
        Me.Controls.Add(Me.AboutFrame)
        Me.Controls.Add(Me.AboutLbl)
        Me.Font = New System.Drawing.Font("Arial", 10.2!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAbout"
        Me.Text = "About: Application Extension"
        Me.UseWaitCursor = True
        Me.AboutFrame.ResumeLayout(False)
        Me.AboutFrame.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AboutLbl As Label
    Friend WithEvents AboutFrame As GroupBox
    Friend WithEvents KeySepLbl0 As Label
    Friend WithEvents KeyText0 As TextBox
    Friend WithEvents KeyLbl0 As Label
    Friend WithEvents KeySepLbl1 As Label
    Friend WithEvents KeyText1 As TextBox
    Friend WithEvents KeyText4 As TextBox
    Friend WithEvents KeySepLbl3 As Label
    Friend WithEvents KeyText3 As TextBox
    Friend WithEvents KeySepLbl2 As Label
    Friend WithEvents KeyText2 As TextBox
    Friend WithEvents KeyLbl2 As Label
    Friend WithEvents KeyLbl1 As Label
    Friend WithEvents BtnOK As Button
    Friend WithEvents BtnKey As Button
End Class
