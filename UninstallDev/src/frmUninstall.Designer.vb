<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUninstall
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
        Me.AppList = New System.Windows.Forms.ComboBox()
        Me.BtnUninstall = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'AppList
        '
        Me.AppList.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AppList.FormattingEnabled = True
        Me.AppList.Location = New System.Drawing.Point(12, 12)
        Me.AppList.Name = "AppList"
        Me.AppList.Size = New System.Drawing.Size(280, 24)
        Me.AppList.TabIndex = 0
        '
        'BtnUninstall
        '
        Me.BtnUninstall.Location = New System.Drawing.Point(136, 50)
        Me.BtnUninstall.Name = "BtnUninstall"
        Me.BtnUninstall.Size = New System.Drawing.Size(75, 28)
        Me.BtnUninstall.TabIndex = 1
        Me.BtnUninstall.Text = "&Uninstall"
        Me.BtnUninstall.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Location = New System.Drawing.Point(217, 50)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 28)
        Me.BtnCancel.TabIndex = 2
        Me.BtnCancel.Text = "&Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'frmUninstall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(304, 90)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnUninstall)
        Me.Controls.Add(Me.AppList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUninstall"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MelriBex Uninstall"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AppList As System.Windows.Forms.ComboBox
    Friend WithEvents BtnUninstall As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
End Class
