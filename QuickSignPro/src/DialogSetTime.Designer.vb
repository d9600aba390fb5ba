<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSetTime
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
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbMessages = New System.Windows.Forms.TextBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.cbPlayer = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnGetCurrent = New System.Windows.Forms.Button
        Me.tbPlayerTime = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnApply = New System.Windows.Forms.Button
        Me.rbUseTimeNow = New System.Windows.Forms.RadioButton
        Me.rbUseUserTime = New System.Windows.Forms.RadioButton
        Me.dtpTime = New System.Windows.Forms.DateTimePicker
        Me.dtpDate = New System.Windows.Forms.DateTimePicker
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 201)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(25, 13)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "Log"
        '
        'tbMessages
        '
        Me.tbMessages.Location = New System.Drawing.Point(10, 217)
        Me.tbMessages.Multiline = True
        Me.tbMessages.Name = "tbMessages"
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessages.Size = New System.Drawing.Size(421, 111)
        Me.tbMessages.TabIndex = 33
        Me.tbMessages.WordWrap = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(183, 334)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 34
        Me.btnCancel.Text = "Exit"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cbPlayer
        '
        Me.cbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlayer.FormattingEnabled = True
        Me.cbPlayer.Location = New System.Drawing.Point(10, 32)
        Me.cbPlayer.Name = "cbPlayer"
        Me.cbPlayer.Size = New System.Drawing.Size(323, 21)
        Me.cbPlayer.TabIndex = 36
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 37
        Me.Label7.Text = "Player "
        '
        'btnGetCurrent
        '
        Me.btnGetCurrent.Location = New System.Drawing.Point(292, 79)
        Me.btnGetCurrent.Name = "btnGetCurrent"
        Me.btnGetCurrent.Size = New System.Drawing.Size(139, 23)
        Me.btnGetCurrent.TabIndex = 38
        Me.btnGetCurrent.Text = "Read Player Time"
        Me.btnGetCurrent.UseVisualStyleBackColor = True
        '
        'tbPlayerTime
        '
        Me.tbPlayerTime.Location = New System.Drawing.Point(10, 81)
        Me.tbPlayerTime.Name = "tbPlayerTime"
        Me.tbPlayerTime.ReadOnly = True
        Me.tbPlayerTime.Size = New System.Drawing.Size(265, 20)
        Me.tbPlayerTime.TabIndex = 40
        Me.tbPlayerTime.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Player Time"
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(292, 127)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(139, 23)
        Me.btnApply.TabIndex = 41
        Me.btnApply.Text = "Set Player Time"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'rbUseTimeNow
        '
        Me.rbUseTimeNow.AutoSize = True
        Me.rbUseTimeNow.Checked = True
        Me.rbUseTimeNow.Location = New System.Drawing.Point(10, 127)
        Me.rbUseTimeNow.Name = "rbUseTimeNow"
        Me.rbUseTimeNow.Size = New System.Drawing.Size(143, 17)
        Me.rbUseTimeNow.TabIndex = 42
        Me.rbUseTimeNow.TabStop = True
        Me.rbUseTimeNow.Text = "Use Computer Time Now"
        Me.rbUseTimeNow.UseVisualStyleBackColor = True
        '
        'rbUseUserTime
        '
        Me.rbUseUserTime.AutoSize = True
        Me.rbUseUserTime.Location = New System.Drawing.Point(10, 150)
        Me.rbUseUserTime.Name = "rbUseUserTime"
        Me.rbUseUserTime.Size = New System.Drawing.Size(118, 17)
        Me.rbUseUserTime.TabIndex = 43
        Me.rbUseUserTime.Text = "User Selected Time"
        Me.rbUseUserTime.UseVisualStyleBackColor = True
        '
        'dtpTime
        '
        Me.dtpTime.CustomFormat = """hh:mm tt"""
        Me.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpTime.Location = New System.Drawing.Point(234, 173)
        Me.dtpTime.Name = "dtpTime"
        Me.dtpTime.ShowUpDown = True
        Me.dtpTime.Size = New System.Drawing.Size(99, 20)
        Me.dtpTime.TabIndex = 45
        '
        'dtpDate
        '
        Me.dtpDate.Location = New System.Drawing.Point(10, 173)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpDate.TabIndex = 44
        '
        'DialogSetTime
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(440, 375)
        Me.Controls.Add(Me.dtpTime)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.rbUseUserTime)
        Me.Controls.Add(Me.rbUseTimeNow)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnGetCurrent)
        Me.Controls.Add(Me.tbPlayerTime)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbPlayer)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbMessages)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogSetTime"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Set Player Time"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cbPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnGetCurrent As System.Windows.Forms.Button
    Friend WithEvents tbPlayerTime As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents rbUseTimeNow As System.Windows.Forms.RadioButton
    Friend WithEvents rbUseUserTime As System.Windows.Forms.RadioButton
    Friend WithEvents dtpTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
End Class
