<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogUSBLoader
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogUSBLoader))
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.cboxTemplate = New System.Windows.Forms.ComboBox()
        Me.lblPlaylist = New System.Windows.Forms.Label()
        Me.cboxPlaylist = New System.Windows.Forms.ComboBox()
        Me.lblTemplate = New System.Windows.Forms.Label()
        Me.tbHelp = New System.Windows.Forms.TextBox()
        Me.btnCopyToFlashDrive = New System.Windows.Forms.Button()
        Me.chkbPlaylistOnly = New System.Windows.Forms.CheckBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.rb1080 = New System.Windows.Forms.RadioButton()
        Me.rb720 = New System.Windows.Forms.RadioButton()
        Me.gboxLayoutResolution = New System.Windows.Forms.GroupBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkbDeleteUnused = New System.Windows.Forms.CheckBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.gboxLayoutResolution.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(401, 372)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 35)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'cboxTemplate
        '
        Me.cboxTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxTemplate.FormattingEnabled = True
        Me.cboxTemplate.Location = New System.Drawing.Point(15, 299)
        Me.cboxTemplate.Name = "cboxTemplate"
        Me.cboxTemplate.Size = New System.Drawing.Size(453, 21)
        Me.cboxTemplate.TabIndex = 31
        '
        'lblPlaylist
        '
        Me.lblPlaylist.AutoSize = True
        Me.lblPlaylist.Location = New System.Drawing.Point(15, 205)
        Me.lblPlaylist.Name = "lblPlaylist"
        Me.lblPlaylist.Size = New System.Drawing.Size(78, 13)
        Me.lblPlaylist.TabIndex = 30
        Me.lblPlaylist.Text = "Playlist to Copy"
        '
        'cboxPlaylist
        '
        Me.cboxPlaylist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPlaylist.FormattingEnabled = True
        Me.cboxPlaylist.Location = New System.Drawing.Point(15, 221)
        Me.cboxPlaylist.Name = "cboxPlaylist"
        Me.cboxPlaylist.Size = New System.Drawing.Size(453, 21)
        Me.cboxPlaylist.TabIndex = 29
        '
        'lblTemplate
        '
        Me.lblTemplate.AutoSize = True
        Me.lblTemplate.Location = New System.Drawing.Point(15, 280)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(78, 13)
        Me.lblTemplate.TabIndex = 28
        Me.lblTemplate.Text = "Layout to Copy"
        '
        'tbHelp
        '
        Me.tbHelp.Location = New System.Drawing.Point(15, 13)
        Me.tbHelp.Multiline = True
        Me.tbHelp.Name = "tbHelp"
        Me.tbHelp.ReadOnly = True
        Me.tbHelp.Size = New System.Drawing.Size(453, 135)
        Me.tbHelp.TabIndex = 32
        Me.tbHelp.Text = resources.GetString("tbHelp.Text")
        '
        'btnCopyToFlashDrive
        '
        Me.btnCopyToFlashDrive.Location = New System.Drawing.Point(269, 372)
        Me.btnCopyToFlashDrive.Name = "btnCopyToFlashDrive"
        Me.btnCopyToFlashDrive.Size = New System.Drawing.Size(126, 35)
        Me.btnCopyToFlashDrive.TabIndex = 33
        Me.btnCopyToFlashDrive.Text = "Copy to Flash Drive"
        Me.btnCopyToFlashDrive.UseVisualStyleBackColor = True
        '
        'chkbPlaylistOnly
        '
        Me.chkbPlaylistOnly.AutoSize = True
        Me.chkbPlaylistOnly.Location = New System.Drawing.Point(141, 19)
        Me.chkbPlaylistOnly.Name = "chkbPlaylistOnly"
        Me.chkbPlaylistOnly.Size = New System.Drawing.Size(80, 17)
        Me.chkbPlaylistOnly.TabIndex = 34
        Me.chkbPlaylistOnly.Text = "Playlist only"
        Me.chkbPlaylistOnly.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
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
        'gboxLayoutResolution
        '
        Me.gboxLayoutResolution.Controls.Add(Me.rb1080)
        Me.gboxLayoutResolution.Controls.Add(Me.rb720)
        Me.gboxLayoutResolution.Location = New System.Drawing.Point(320, 248)
        Me.gboxLayoutResolution.Name = "gboxLayoutResolution"
        Me.gboxLayoutResolution.Size = New System.Drawing.Size(148, 45)
        Me.gboxLayoutResolution.TabIndex = 37
        Me.gboxLayoutResolution.TabStop = False
        Me.gboxLayoutResolution.Text = "Layout Resolution"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 351)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(453, 10)
        Me.ProgressBar1.TabIndex = 38
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 335)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Copy Progress"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkbDeleteUnused)
        Me.GroupBox1.Controls.Add(Me.chkbPlaylistOnly)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 154)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(453, 40)
        Me.GroupBox1.TabIndex = 40
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'chkbDeleteUnused
        '
        Me.chkbDeleteUnused.AutoSize = True
        Me.chkbDeleteUnused.Location = New System.Drawing.Point(6, 19)
        Me.chkbDeleteUnused.Name = "chkbDeleteUnused"
        Me.chkbDeleteUnused.Size = New System.Drawing.Size(129, 17)
        Me.chkbDeleteUnused.TabIndex = 35
        Me.chkbDeleteUnused.Text = "Delete unused videos"
        Me.chkbDeleteUnused.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(15, 372)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 35)
        Me.btnHelp.TabIndex = 41
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'DialogUSBLoader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(491, 419)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.gboxLayoutResolution)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.btnCopyToFlashDrive)
        Me.Controls.Add(Me.tbHelp)
        Me.Controls.Add(Me.cboxTemplate)
        Me.Controls.Add(Me.lblPlaylist)
        Me.Controls.Add(Me.cboxPlaylist)
        Me.Controls.Add(Me.lblTemplate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogUSBLoader"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "USB Flash Drive Loader"
        Me.gboxLayoutResolution.ResumeLayout(False)
        Me.gboxLayoutResolution.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents cboxTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents lblPlaylist As System.Windows.Forms.Label
    Friend WithEvents cboxPlaylist As System.Windows.Forms.ComboBox
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents tbHelp As System.Windows.Forms.TextBox
    Friend WithEvents btnCopyToFlashDrive As System.Windows.Forms.Button
    Friend WithEvents chkbPlaylistOnly As System.Windows.Forms.CheckBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents rb1080 As System.Windows.Forms.RadioButton
    Friend WithEvents rb720 As System.Windows.Forms.RadioButton
    Friend WithEvents gboxLayoutResolution As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkbDeleteUnused As System.Windows.Forms.CheckBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button

End Class
