<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogButtonUSBLoader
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogButtonUSBLoader))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkbDeleteUnused = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnCopyToFlashDrive = New System.Windows.Forms.Button
        Me.tbHelp = New System.Windows.Forms.TextBox
        Me.btnHelp = New System.Windows.Forms.Button
        Me.gboxLayoutResolution = New System.Windows.Forms.GroupBox
        Me.rb1080 = New System.Windows.Forms.RadioButton
        Me.rb720 = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.gboxLayoutResolution.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkbDeleteUnused)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 153)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(299, 45)
        Me.GroupBox1.TabIndex = 51
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'chkbDeleteUnused
        '
        Me.chkbDeleteUnused.AutoSize = True
        Me.chkbDeleteUnused.Location = New System.Drawing.Point(6, 19)
        Me.chkbDeleteUnused.Name = "chkbDeleteUnused"
        Me.chkbDeleteUnused.Size = New System.Drawing.Size(175, 17)
        Me.chkbDeleteUnused.TabIndex = 35
        Me.chkbDeleteUnused.Text = "Delete unused videos on player"
        Me.chkbDeleteUnused.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 210)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Copy Progress"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(7, 226)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(453, 10)
        Me.ProgressBar1.TabIndex = 49
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Location = New System.Drawing.Point(393, 247)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(67, 35)
        Me.Button1.TabIndex = 41
        Me.Button1.Text = "Cancel"
        '
        'btnCopyToFlashDrive
        '
        Me.btnCopyToFlashDrive.Location = New System.Drawing.Point(261, 247)
        Me.btnCopyToFlashDrive.Name = "btnCopyToFlashDrive"
        Me.btnCopyToFlashDrive.Size = New System.Drawing.Size(126, 35)
        Me.btnCopyToFlashDrive.TabIndex = 47
        Me.btnCopyToFlashDrive.Text = "Copy to Flash Drive"
        Me.btnCopyToFlashDrive.UseVisualStyleBackColor = True
        '
        'tbHelp
        '
        Me.tbHelp.Location = New System.Drawing.Point(7, 12)
        Me.tbHelp.Multiline = True
        Me.tbHelp.Name = "tbHelp"
        Me.tbHelp.ReadOnly = True
        Me.tbHelp.Size = New System.Drawing.Size(453, 135)
        Me.tbHelp.TabIndex = 46
        Me.tbHelp.Text = resources.GetString("tbHelp.Text")
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(8, 247)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 34)
        Me.btnHelp.TabIndex = 52
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'gboxLayoutResolution
        '
        Me.gboxLayoutResolution.Controls.Add(Me.rb1080)
        Me.gboxLayoutResolution.Controls.Add(Me.rb720)
        Me.gboxLayoutResolution.Location = New System.Drawing.Point(312, 153)
        Me.gboxLayoutResolution.Name = "gboxLayoutResolution"
        Me.gboxLayoutResolution.Size = New System.Drawing.Size(148, 45)
        Me.gboxLayoutResolution.TabIndex = 53
        Me.gboxLayoutResolution.TabStop = False
        Me.gboxLayoutResolution.Text = "Layout Resolution"
        '
        'rb1080
        '
        Me.rb1080.AutoSize = True
        Me.rb1080.Checked = True
        Me.rb1080.Location = New System.Drawing.Point(6, 22)
        Me.rb1080.Name = "rb1080"
        Me.rb1080.Size = New System.Drawing.Size(60, 17)
        Me.rb1080.TabIndex = 35
        Me.rb1080.TabStop = True
        Me.rb1080.Text = "1080i,p"
        Me.rb1080.UseVisualStyleBackColor = True
        '
        'rb720
        '
        Me.rb720.AutoSize = True
        Me.rb720.Location = New System.Drawing.Point(72, 22)
        Me.rb720.Name = "rb720"
        Me.rb720.Size = New System.Drawing.Size(49, 17)
        Me.rb720.TabIndex = 36
        Me.rb720.TabStop = True
        Me.rb720.Text = "720p"
        Me.rb720.UseVisualStyleBackColor = True
        '
        'DialogButtonUSBLoader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(472, 295)
        Me.Controls.Add(Me.gboxLayoutResolution)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnCopyToFlashDrive)
        Me.Controls.Add(Me.tbHelp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogButtonUSBLoader"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "6 Button Configuration USB Loader"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gboxLayoutResolution.ResumeLayout(False)
        Me.gboxLayoutResolution.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkbDeleteUnused As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnCopyToFlashDrive As System.Windows.Forms.Button
    Friend WithEvents tbHelp As System.Windows.Forms.TextBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents gboxLayoutResolution As System.Windows.Forms.GroupBox
    Friend WithEvents rb1080 As System.Windows.Forms.RadioButton
    Friend WithEvents rb720 As System.Windows.Forms.RadioButton
End Class
