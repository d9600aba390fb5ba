<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogFirmwareUpgrade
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.clbPlayers = New System.Windows.Forms.CheckedListBox()
        Me.tbFirmware = New System.Windows.Forms.TextBox()
        Me.btnBrowseFirmware = New System.Windows.Forms.Button()
        Me.btnStartFirmware = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.tbSoftware = New System.Windows.Forms.TextBox()
        Me.btnStartSoftware = New System.Windows.Forms.Button()
        Me.btnBrowseSoftware = New System.Windows.Forms.Button()
        Me.tbMessage = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Check one or more players"
        '
        'clbPlayers
        '
        Me.clbPlayers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbPlayers.CheckOnClick = True
        Me.clbPlayers.ColumnWidth = 250
        Me.clbPlayers.FormattingEnabled = True
        Me.clbPlayers.Location = New System.Drawing.Point(12, 28)
        Me.clbPlayers.MultiColumn = True
        Me.clbPlayers.Name = "clbPlayers"
        Me.clbPlayers.Size = New System.Drawing.Size(540, 184)
        Me.clbPlayers.Sorted = True
        Me.clbPlayers.TabIndex = 8
        Me.clbPlayers.ThreeDCheckBoxes = True
        '
        'tbFirmware
        '
        Me.tbFirmware.Location = New System.Drawing.Point(6, 17)
        Me.tbFirmware.Name = "tbFirmware"
        Me.tbFirmware.Size = New System.Drawing.Size(345, 20)
        Me.tbFirmware.TabIndex = 10
        '
        'btnBrowseFirmware
        '
        Me.btnBrowseFirmware.Location = New System.Drawing.Point(357, 15)
        Me.btnBrowseFirmware.Name = "btnBrowseFirmware"
        Me.btnBrowseFirmware.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseFirmware.TabIndex = 12
        Me.btnBrowseFirmware.Text = "Browse"
        Me.btnBrowseFirmware.UseVisualStyleBackColor = True
        '
        'btnStartFirmware
        '
        Me.btnStartFirmware.Location = New System.Drawing.Point(6, 40)
        Me.btnStartFirmware.Name = "btnStartFirmware"
        Me.btnStartFirmware.Size = New System.Drawing.Size(97, 23)
        Me.btnStartFirmware.TabIndex = 13
        Me.btnStartFirmware.Text = "Start Upgrade"
        Me.btnStartFirmware.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.tbFirmware)
        Me.GroupBox1.Controls.Add(Me.btnStartFirmware)
        Me.GroupBox1.Controls.Add(Me.btnBrowseFirmware)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 216)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(540, 69)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Firmware Upgrade"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.tbSoftware)
        Me.GroupBox2.Controls.Add(Me.btnStartSoftware)
        Me.GroupBox2.Controls.Add(Me.btnBrowseSoftware)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 291)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(540, 69)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Software Upgrade"
        '
        'tbSoftware
        '
        Me.tbSoftware.Location = New System.Drawing.Point(6, 17)
        Me.tbSoftware.Name = "tbSoftware"
        Me.tbSoftware.Size = New System.Drawing.Size(345, 20)
        Me.tbSoftware.TabIndex = 10
        '
        'btnStartSoftware
        '
        Me.btnStartSoftware.Location = New System.Drawing.Point(6, 40)
        Me.btnStartSoftware.Name = "btnStartSoftware"
        Me.btnStartSoftware.Size = New System.Drawing.Size(97, 23)
        Me.btnStartSoftware.TabIndex = 13
        Me.btnStartSoftware.Text = "Start Upgrade"
        Me.btnStartSoftware.UseVisualStyleBackColor = True
        '
        'btnBrowseSoftware
        '
        Me.btnBrowseSoftware.Location = New System.Drawing.Point(357, 15)
        Me.btnBrowseSoftware.Name = "btnBrowseSoftware"
        Me.btnBrowseSoftware.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseSoftware.TabIndex = 12
        Me.btnBrowseSoftware.Text = "Browse"
        Me.btnBrowseSoftware.UseVisualStyleBackColor = True
        '
        'tbMessage
        '
        Me.tbMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbMessage.Location = New System.Drawing.Point(12, 368)
        Me.tbMessage.MaxLength = 1000000
        Me.tbMessage.Multiline = True
        Me.tbMessage.Name = "tbMessage"
        Me.tbMessage.ReadOnly = True
        Me.tbMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessage.Size = New System.Drawing.Size(540, 161)
        Me.tbMessage.TabIndex = 18
        Me.tbMessage.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(179, 535)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(173, 36)
        Me.TableLayoutPanel1.TabIndex = 19
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.Location = New System.Drawing.Point(96, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(9, 6)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Exit"
        '
        'DialogFirmwareUpgrade
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(568, 576)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.tbMessage)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.clbPlayers)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(487, 562)
        Me.Name = "DialogFirmwareUpgrade"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Firmware Upgrade"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents clbPlayers As System.Windows.Forms.CheckedListBox
    Friend WithEvents tbFirmware As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseFirmware As System.Windows.Forms.Button
    Friend WithEvents btnStartFirmware As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents tbSoftware As System.Windows.Forms.TextBox
    Friend WithEvents btnStartSoftware As System.Windows.Forms.Button
    Friend WithEvents btnBrowseSoftware As System.Windows.Forms.Button
    Friend WithEvents tbMessage As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
End Class
