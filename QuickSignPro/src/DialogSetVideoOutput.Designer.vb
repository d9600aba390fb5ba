<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSetVideoOutput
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
        Me.cbPlayer = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.cbResolution = New System.Windows.Forms.ComboBox()
        Me.lblCurrentVideo = New System.Windows.Forms.Label()
        Me.txtCurrentRes = New System.Windows.Forms.TextBox()
        Me.btnGetCurrent = New System.Windows.Forms.Button()
        Me.tbMessages = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.rb1080p = New System.Windows.Forms.RadioButton()
        Me.rb1080i = New System.Windows.Forms.RadioButton()
        Me.rb720p = New System.Windows.Forms.RadioButton()
        Me.rbCustom = New System.Windows.Forms.RadioButton()
        Me.gbVideoOutput = New System.Windows.Forms.GroupBox()
        Me.rbModulatorRF = New System.Windows.Forms.RadioButton()
        Me.gbModulator = New System.Windows.Forms.GroupBox()
        Me.lblChannel = New System.Windows.Forms.Label()
        Me.cbModulatorChannel = New System.Windows.Forms.ComboBox()
        Me.rbModulatorDisabled = New System.Windows.Forms.RadioButton()
        Me.btnApplyModulator = New System.Windows.Forms.Button()
        Me.tbCurrentModulator = New System.Windows.Forms.TextBox()
        Me.btnGetModulatorSettings = New System.Windows.Forms.Button()
        Me.lblCurrentModulator = New System.Windows.Forms.Label()
        Me.gbVideoOutput.SuspendLayout()
        Me.gbModulator.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbPlayer
        '
        Me.cbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlayer.FormattingEnabled = True
        Me.cbPlayer.Location = New System.Drawing.Point(12, 26)
        Me.cbPlayer.Name = "cbPlayer"
        Me.cbPlayer.Size = New System.Drawing.Size(421, 21)
        Me.cbPlayer.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Player "
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(284, 490)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Exit"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(437, 80)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(172, 23)
        Me.btnApply.TabIndex = 4
        Me.btnApply.Text = "Apply Video Output"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'cbResolution
        '
        Me.cbResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbResolution.FormattingEnabled = True
        Me.cbResolution.Location = New System.Drawing.Point(76, 57)
        Me.cbResolution.Name = "cbResolution"
        Me.cbResolution.Size = New System.Drawing.Size(222, 21)
        Me.cbResolution.TabIndex = 3
        '
        'lblCurrentVideo
        '
        Me.lblCurrentVideo.AutoSize = True
        Me.lblCurrentVideo.Location = New System.Drawing.Point(9, 56)
        Me.lblCurrentVideo.Name = "lblCurrentVideo"
        Me.lblCurrentVideo.Size = New System.Drawing.Size(106, 13)
        Me.lblCurrentVideo.TabIndex = 29
        Me.lblCurrentVideo.Text = "Current Video Output"
        '
        'txtCurrentRes
        '
        Me.txtCurrentRes.Location = New System.Drawing.Point(12, 72)
        Me.txtCurrentRes.Name = "txtCurrentRes"
        Me.txtCurrentRes.ReadOnly = True
        Me.txtCurrentRes.Size = New System.Drawing.Size(421, 20)
        Me.txtCurrentRes.TabIndex = 30
        Me.txtCurrentRes.TabStop = False
        '
        'btnGetCurrent
        '
        Me.btnGetCurrent.Location = New System.Drawing.Point(449, 70)
        Me.btnGetCurrent.Name = "btnGetCurrent"
        Me.btnGetCurrent.Size = New System.Drawing.Size(172, 23)
        Me.btnGetCurrent.TabIndex = 2
        Me.btnGetCurrent.Text = "Get Video Output"
        Me.btnGetCurrent.UseVisualStyleBackColor = True
        '
        'tbMessages
        '
        Me.tbMessages.Location = New System.Drawing.Point(12, 388)
        Me.tbMessages.Multiline = True
        Me.tbMessages.Name = "tbMessages"
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessages.Size = New System.Drawing.Size(615, 96)
        Me.tbMessages.TabIndex = 5
        Me.tbMessages.WordWrap = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 372)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(25, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Log"
        '
        'rb1080p
        '
        Me.rb1080p.AutoSize = True
        Me.rb1080p.Checked = True
        Me.rb1080p.Location = New System.Drawing.Point(10, 25)
        Me.rb1080p.Name = "rb1080p"
        Me.rb1080p.Size = New System.Drawing.Size(104, 17)
        Me.rb1080p.TabIndex = 33
        Me.rb1080p.TabStop = True
        Me.rb1080p.Text = "HDMI (1080p60)"
        Me.rb1080p.UseVisualStyleBackColor = True
        '
        'rb1080i
        '
        Me.rb1080i.AutoSize = True
        Me.rb1080i.Location = New System.Drawing.Point(133, 25)
        Me.rb1080i.Name = "rb1080i"
        Me.rb1080i.Size = New System.Drawing.Size(100, 17)
        Me.rb1080i.TabIndex = 34
        Me.rb1080i.Text = "HDMI (1080i60)"
        Me.rb1080i.UseVisualStyleBackColor = True
        '
        'rb720p
        '
        Me.rb720p.AutoSize = True
        Me.rb720p.Location = New System.Drawing.Point(256, 25)
        Me.rb720p.Name = "rb720p"
        Me.rb720p.Size = New System.Drawing.Size(98, 17)
        Me.rb720p.TabIndex = 35
        Me.rb720p.Text = "HDMI (720p60)"
        Me.rb720p.UseVisualStyleBackColor = True
        '
        'rbCustom
        '
        Me.rbCustom.AutoSize = True
        Me.rbCustom.Location = New System.Drawing.Point(10, 58)
        Me.rbCustom.Name = "rbCustom"
        Me.rbCustom.Size = New System.Drawing.Size(60, 17)
        Me.rbCustom.TabIndex = 36
        Me.rbCustom.Text = "Custom"
        Me.rbCustom.UseVisualStyleBackColor = True
        '
        'gbVideoOutput
        '
        Me.gbVideoOutput.Controls.Add(Me.rb1080p)
        Me.gbVideoOutput.Controls.Add(Me.rbCustom)
        Me.gbVideoOutput.Controls.Add(Me.cbResolution)
        Me.gbVideoOutput.Controls.Add(Me.rb720p)
        Me.gbVideoOutput.Controls.Add(Me.rb1080i)
        Me.gbVideoOutput.Controls.Add(Me.btnApply)
        Me.gbVideoOutput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbVideoOutput.Location = New System.Drawing.Point(12, 111)
        Me.gbVideoOutput.Name = "gbVideoOutput"
        Me.gbVideoOutput.Size = New System.Drawing.Size(615, 109)
        Me.gbVideoOutput.TabIndex = 37
        Me.gbVideoOutput.TabStop = False
        Me.gbVideoOutput.Text = "Video Output"
        '
        'rbModulatorRF
        '
        Me.rbModulatorRF.AutoSize = True
        Me.rbModulatorRF.Location = New System.Drawing.Point(175, 33)
        Me.rbModulatorRF.Name = "rbModulatorRF"
        Me.rbModulatorRF.Size = New System.Drawing.Size(117, 17)
        Me.rbModulatorRF.TabIndex = 37
        Me.rbModulatorRF.Text = "Modulator Enabled "
        Me.rbModulatorRF.UseVisualStyleBackColor = True
        '
        'gbModulator
        '
        Me.gbModulator.Controls.Add(Me.lblChannel)
        Me.gbModulator.Controls.Add(Me.cbModulatorChannel)
        Me.gbModulator.Controls.Add(Me.rbModulatorDisabled)
        Me.gbModulator.Controls.Add(Me.btnApplyModulator)
        Me.gbModulator.Controls.Add(Me.rbModulatorRF)
        Me.gbModulator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbModulator.Location = New System.Drawing.Point(12, 294)
        Me.gbModulator.Name = "gbModulator"
        Me.gbModulator.Size = New System.Drawing.Size(615, 75)
        Me.gbModulator.TabIndex = 38
        Me.gbModulator.TabStop = False
        Me.gbModulator.Text = "ATSC Modulator (RF Out)"
        '
        'lblChannel
        '
        Me.lblChannel.AutoSize = True
        Me.lblChannel.Location = New System.Drawing.Point(295, 16)
        Me.lblChannel.Name = "lblChannel"
        Me.lblChannel.Size = New System.Drawing.Size(76, 13)
        Me.lblChannel.TabIndex = 41
        Me.lblChannel.Text = "ATSC channel"
        '
        'cbModulatorChannel
        '
        Me.cbModulatorChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbModulatorChannel.FormattingEnabled = True
        Me.cbModulatorChannel.Location = New System.Drawing.Point(298, 32)
        Me.cbModulatorChannel.Name = "cbModulatorChannel"
        Me.cbModulatorChannel.Size = New System.Drawing.Size(78, 21)
        Me.cbModulatorChannel.TabIndex = 40
        '
        'rbModulatorDisabled
        '
        Me.rbModulatorDisabled.AutoSize = True
        Me.rbModulatorDisabled.Checked = True
        Me.rbModulatorDisabled.Location = New System.Drawing.Point(16, 33)
        Me.rbModulatorDisabled.Name = "rbModulatorDisabled"
        Me.rbModulatorDisabled.Size = New System.Drawing.Size(116, 17)
        Me.rbModulatorDisabled.TabIndex = 39
        Me.rbModulatorDisabled.TabStop = True
        Me.rbModulatorDisabled.Text = "Modulator Disabled"
        Me.rbModulatorDisabled.UseVisualStyleBackColor = True
        '
        'btnApplyModulator
        '
        Me.btnApplyModulator.Location = New System.Drawing.Point(437, 46)
        Me.btnApplyModulator.Name = "btnApplyModulator"
        Me.btnApplyModulator.Size = New System.Drawing.Size(172, 23)
        Me.btnApplyModulator.TabIndex = 37
        Me.btnApplyModulator.Text = "Apply Modulator Settings"
        Me.btnApplyModulator.UseVisualStyleBackColor = True
        '
        'tbCurrentModulator
        '
        Me.tbCurrentModulator.Location = New System.Drawing.Point(12, 260)
        Me.tbCurrentModulator.Name = "tbCurrentModulator"
        Me.tbCurrentModulator.ReadOnly = True
        Me.tbCurrentModulator.Size = New System.Drawing.Size(421, 20)
        Me.tbCurrentModulator.TabIndex = 39
        Me.tbCurrentModulator.TabStop = False
        '
        'btnGetModulatorSettings
        '
        Me.btnGetModulatorSettings.Location = New System.Drawing.Point(449, 258)
        Me.btnGetModulatorSettings.Name = "btnGetModulatorSettings"
        Me.btnGetModulatorSettings.Size = New System.Drawing.Size(172, 23)
        Me.btnGetModulatorSettings.TabIndex = 40
        Me.btnGetModulatorSettings.Text = "Get Modulator Settings"
        Me.btnGetModulatorSettings.UseVisualStyleBackColor = True
        '
        'lblCurrentModulator
        '
        Me.lblCurrentModulator.AutoSize = True
        Me.lblCurrentModulator.Location = New System.Drawing.Point(9, 244)
        Me.lblCurrentModulator.Name = "lblCurrentModulator"
        Me.lblCurrentModulator.Size = New System.Drawing.Size(163, 13)
        Me.lblCurrentModulator.TabIndex = 41
        Me.lblCurrentModulator.Text = "Current ATSC Modulator Settings"
        '
        'DialogSetVideoOutput
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(643, 525)
        Me.Controls.Add(Me.lblCurrentModulator)
        Me.Controls.Add(Me.btnGetModulatorSettings)
        Me.Controls.Add(Me.tbCurrentModulator)
        Me.Controls.Add(Me.gbModulator)
        Me.Controls.Add(Me.gbVideoOutput)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbMessages)
        Me.Controls.Add(Me.btnGetCurrent)
        Me.Controls.Add(Me.txtCurrentRes)
        Me.Controls.Add(Me.lblCurrentVideo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cbPlayer)
        Me.Controls.Add(Me.Label7)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogSetVideoOutput"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Set Video Output"
        Me.gbVideoOutput.ResumeLayout(False)
        Me.gbVideoOutput.PerformLayout()
        Me.gbModulator.ResumeLayout(False)
        Me.gbModulator.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents cbResolution As System.Windows.Forms.ComboBox
    Friend WithEvents lblCurrentVideo As System.Windows.Forms.Label
    Friend WithEvents txtCurrentRes As System.Windows.Forms.TextBox
    Friend WithEvents btnGetCurrent As System.Windows.Forms.Button
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rb1080p As System.Windows.Forms.RadioButton
    Friend WithEvents rb1080i As System.Windows.Forms.RadioButton
    Friend WithEvents rb720p As System.Windows.Forms.RadioButton
    Friend WithEvents rbCustom As System.Windows.Forms.RadioButton
    Friend WithEvents gbVideoOutput As System.Windows.Forms.GroupBox
    Friend WithEvents rbModulatorRF As System.Windows.Forms.RadioButton
    Friend WithEvents gbModulator As System.Windows.Forms.GroupBox
    Friend WithEvents btnApplyModulator As System.Windows.Forms.Button
    Friend WithEvents rbModulatorDisabled As System.Windows.Forms.RadioButton
    Friend WithEvents tbCurrentModulator As System.Windows.Forms.TextBox
    Friend WithEvents btnGetModulatorSettings As System.Windows.Forms.Button
    Friend WithEvents lblCurrentModulator As System.Windows.Forms.Label
    Friend WithEvents lblChannel As System.Windows.Forms.Label
    Friend WithEvents cbModulatorChannel As System.Windows.Forms.ComboBox
End Class
