<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSetup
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnFFmpegDefault = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnFFmpegBrowse = New System.Windows.Forms.Button
        Me.tbFFmpegPath = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblEnterIP = New System.Windows.Forms.Label
        Me.cbIPaddress = New System.Windows.Forms.ComboBox
        Me.rbUseSpecific = New System.Windows.Forms.RadioButton
        Me.rbAutoDetect = New System.Windows.Forms.RadioButton
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(492, 376)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(214, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "The port used to download video to players."
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(15, 51)
        Me.txtPort.MaxLength = 5
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(67, 20)
        Me.txtPort.TabIndex = 5
        Me.txtPort.Text = "7898"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(215, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "FFmpeg is used to generate video previews."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(88, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(275, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Generally this will not need to be changed. (default 7898)"
        '
        'btnFFmpegDefault
        '
        Me.btnFFmpegDefault.Location = New System.Drawing.Point(483, 65)
        Me.btnFFmpegDefault.Name = "btnFFmpegDefault"
        Me.btnFFmpegDefault.Size = New System.Drawing.Size(136, 23)
        Me.btnFFmpegDefault.TabIndex = 16
        Me.btnFFmpegDefault.Text = "Get Default Path"
        Me.btnFFmpegDefault.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 52)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(194, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "ffmpeg.exe path (command-line version)"
        '
        'btnFFmpegBrowse
        '
        Me.btnFFmpegBrowse.Location = New System.Drawing.Point(402, 66)
        Me.btnFFmpegBrowse.Name = "btnFFmpegBrowse"
        Me.btnFFmpegBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnFFmpegBrowse.TabIndex = 14
        Me.btnFFmpegBrowse.Text = "Browse"
        Me.btnFFmpegBrowse.UseVisualStyleBackColor = True
        '
        'tbFFmpegPath
        '
        Me.tbFFmpegPath.Location = New System.Drawing.Point(19, 68)
        Me.tbFFmpegPath.Name = "tbFFmpegPath"
        Me.tbFFmpegPath.ReadOnly = True
        Me.tbFFmpegPath.Size = New System.Drawing.Size(377, 20)
        Me.tbFFmpegPath.TabIndex = 13
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtPort)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(626, 87)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "HTTP Server Port"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.btnFFmpegDefault)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.btnFFmpegBrowse)
        Me.GroupBox2.Controls.Add(Me.tbFFmpegPath)
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(12, 105)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(626, 115)
        Me.GroupBox2.TabIndex = 18
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Previewer"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblEnterIP)
        Me.GroupBox3.Controls.Add(Me.cbIPaddress)
        Me.GroupBox3.Controls.Add(Me.rbUseSpecific)
        Me.GroupBox3.Controls.Add(Me.rbAutoDetect)
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(12, 235)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(626, 116)
        Me.GroupBox3.TabIndex = 19
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "HTTP Server IP Used by Players"
        '
        'lblEnterIP
        '
        Me.lblEnterIP.AutoSize = True
        Me.lblEnterIP.Location = New System.Drawing.Point(423, 64)
        Me.lblEnterIP.Name = "lblEnterIP"
        Me.lblEnterIP.Size = New System.Drawing.Size(103, 13)
        Me.lblEnterIP.TabIndex = 3
        Me.lblEnterIP.Text = "Enter or select an IP"
        '
        'cbIPaddress
        '
        Me.cbIPaddress.FormattingEnabled = True
        Me.cbIPaddress.Location = New System.Drawing.Point(139, 61)
        Me.cbIPaddress.Name = "cbIPaddress"
        Me.cbIPaddress.Size = New System.Drawing.Size(257, 21)
        Me.cbIPaddress.TabIndex = 2
        '
        'rbUseSpecific
        '
        Me.rbUseSpecific.AutoSize = True
        Me.rbUseSpecific.Location = New System.Drawing.Point(15, 62)
        Me.rbUseSpecific.Name = "rbUseSpecific"
        Me.rbUseSpecific.Size = New System.Drawing.Size(85, 17)
        Me.rbUseSpecific.TabIndex = 1
        Me.rbUseSpecific.TabStop = True
        Me.rbUseSpecific.Text = "Use Specific"
        Me.rbUseSpecific.UseVisualStyleBackColor = True
        '
        'rbAutoDetect
        '
        Me.rbAutoDetect.AutoSize = True
        Me.rbAutoDetect.Location = New System.Drawing.Point(15, 32)
        Me.rbAutoDetect.Name = "rbAutoDetect"
        Me.rbAutoDetect.Size = New System.Drawing.Size(82, 17)
        Me.rbAutoDetect.TabIndex = 0
        Me.rbAutoDetect.TabStop = True
        Me.rbAutoDetect.Text = "Auto Detect"
        Me.rbAutoDetect.UseVisualStyleBackColor = True
        '
        'DialogSetup
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(650, 417)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Setup"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnFFmpegDefault As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnFFmpegBrowse As System.Windows.Forms.Button
    Friend WithEvents tbFFmpegPath As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbUseSpecific As System.Windows.Forms.RadioButton
    Friend WithEvents rbAutoDetect As System.Windows.Forms.RadioButton
    Friend WithEvents lblEnterIP As System.Windows.Forms.Label
    Friend WithEvents cbIPaddress As System.Windows.Forms.ComboBox

End Class
