<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogLoadXAPP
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
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbMessage = New System.Windows.Forms.TextBox
        Me.tbApplicationFile = New System.Windows.Forms.TextBox
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnLoadApp = New System.Windows.Forms.Button
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnEraseApplication = New System.Windows.Forms.Button
        Me.cbPlayer = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.rbUserSupplied = New System.Windows.Forms.RadioButton
        Me.rbStandard = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cboxStandard = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnInfo = New System.Windows.Forms.Button
        Me.tbXAPPVersion = New System.Windows.Forms.TextBox
        Me.btnGetVersion = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 293)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(55, 13)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Messages"
        '
        'tbMessage
        '
        Me.tbMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbMessage.Location = New System.Drawing.Point(12, 308)
        Me.tbMessage.Margin = New System.Windows.Forms.Padding(4)
        Me.tbMessage.MaxLength = 1000000
        Me.tbMessage.Multiline = True
        Me.tbMessage.Name = "tbMessage"
        Me.tbMessage.ReadOnly = True
        Me.tbMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessage.Size = New System.Drawing.Size(603, 102)
        Me.tbMessage.TabIndex = 22
        Me.tbMessage.TabStop = False
        '
        'tbApplicationFile
        '
        Me.tbApplicationFile.Location = New System.Drawing.Point(12, 151)
        Me.tbApplicationFile.Margin = New System.Windows.Forms.Padding(4)
        Me.tbApplicationFile.Name = "tbApplicationFile"
        Me.tbApplicationFile.Size = New System.Drawing.Size(488, 20)
        Me.tbApplicationFile.TabIndex = 24
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(517, 420)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(4)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(100, 28)
        Me.btnExit.TabIndex = 46
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(222, 420)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 28)
        Me.btnCancel.TabIndex = 45
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnLoadApp
        '
        Me.btnLoadApp.Location = New System.Drawing.Point(13, 420)
        Me.btnLoadApp.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLoadApp.Name = "btnLoadApp"
        Me.btnLoadApp.Size = New System.Drawing.Size(183, 28)
        Me.btnLoadApp.TabIndex = 44
        Me.btnLoadApp.Text = "Load Application To Player"
        Me.btnLoadApp.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(515, 149)
        Me.btnBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(100, 23)
        Me.btnBrowse.TabIndex = 47
        Me.btnBrowse.Text = "Browse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 134)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 13)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "MP500 X-APP File"
        '
        'btnEraseApplication
        '
        Me.btnEraseApplication.Location = New System.Drawing.Point(348, 420)
        Me.btnEraseApplication.Name = "btnEraseApplication"
        Me.btnEraseApplication.Size = New System.Drawing.Size(143, 28)
        Me.btnEraseApplication.TabIndex = 54
        Me.btnEraseApplication.Text = "Erase Application"
        Me.btnEraseApplication.UseVisualStyleBackColor = True
        '
        'cbPlayer
        '
        Me.cbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlayer.FormattingEnabled = True
        Me.cbPlayer.Location = New System.Drawing.Point(12, 203)
        Me.cbPlayer.Name = "cbPlayer"
        Me.cbPlayer.Size = New System.Drawing.Size(348, 21)
        Me.cbPlayer.TabIndex = 55
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 188)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 56
        Me.Label2.Text = "Player"
        '
        'rbUserSupplied
        '
        Me.rbUserSupplied.AutoSize = True
        Me.rbUserSupplied.Location = New System.Drawing.Point(117, 31)
        Me.rbUserSupplied.Name = "rbUserSupplied"
        Me.rbUserSupplied.Size = New System.Drawing.Size(125, 17)
        Me.rbUserSupplied.TabIndex = 57
        Me.rbUserSupplied.Text = "User Supplied X-APP"
        Me.rbUserSupplied.UseVisualStyleBackColor = True
        '
        'rbStandard
        '
        Me.rbStandard.AutoSize = True
        Me.rbStandard.Checked = True
        Me.rbStandard.Location = New System.Drawing.Point(22, 31)
        Me.rbStandard.Name = "rbStandard"
        Me.rbStandard.Size = New System.Drawing.Size(68, 17)
        Me.rbStandard.TabIndex = 58
        Me.rbStandard.TabStop = True
        Me.rbStandard.Text = "Standard"
        Me.rbStandard.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbStandard)
        Me.GroupBox1.Controls.Add(Me.rbUserSupplied)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(260, 54)
        Me.GroupBox1.TabIndex = 59
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Application (X-APP) Source"
        '
        'cboxStandard
        '
        Me.cboxStandard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxStandard.FormattingEnabled = True
        Me.cboxStandard.Location = New System.Drawing.Point(12, 98)
        Me.cboxStandard.Name = "cboxStandard"
        Me.cboxStandard.Size = New System.Drawing.Size(488, 21)
        Me.cboxStandard.TabIndex = 60
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 82)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(126, 13)
        Me.Label3.TabIndex = 61
        Me.Label3.Text = "MP500 Standard X-APPs"
        '
        'btnInfo
        '
        Me.btnInfo.Location = New System.Drawing.Point(515, 98)
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.Size = New System.Drawing.Size(100, 23)
        Me.btnInfo.TabIndex = 62
        Me.btnInfo.Text = "Info"
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'tbXAPPVersion
        '
        Me.tbXAPPVersion.Location = New System.Drawing.Point(12, 256)
        Me.tbXAPPVersion.Name = "tbXAPPVersion"
        Me.tbXAPPVersion.ReadOnly = True
        Me.tbXAPPVersion.Size = New System.Drawing.Size(348, 20)
        Me.tbXAPPVersion.TabIndex = 63
        '
        'btnGetVersion
        '
        Me.btnGetVersion.Location = New System.Drawing.Point(396, 254)
        Me.btnGetVersion.Name = "btnGetVersion"
        Me.btnGetVersion.Size = New System.Drawing.Size(219, 23)
        Me.btnGetVersion.TabIndex = 64
        Me.btnGetVersion.Text = "Get Player Current XAPP Version"
        Me.btnGetVersion.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 240)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 13)
        Me.Label4.TabIndex = 65
        Me.Label4.Text = "Current Version"
        '
        'DialogLoadXAPP
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(640, 462)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnGetVersion)
        Me.Controls.Add(Me.tbXAPPVersion)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboxStandard)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbPlayer)
        Me.Controls.Add(Me.btnEraseApplication)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnLoadApp)
        Me.Controls.Add(Me.tbApplicationFile)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.tbMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogLoadXAPP"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Load Application (X-APP)"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbMessage As System.Windows.Forms.TextBox
    Friend WithEvents tbApplicationFile As System.Windows.Forms.TextBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnLoadApp As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnEraseApplication As System.Windows.Forms.Button
    Friend WithEvents cbPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbUserSupplied As System.Windows.Forms.RadioButton
    Friend WithEvents rbStandard As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cboxStandard As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents tbXAPPVersion As System.Windows.Forms.TextBox
    Friend WithEvents btnGetVersion As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
