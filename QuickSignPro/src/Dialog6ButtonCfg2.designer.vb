<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dialog6ButtonCfg2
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
        Me.OK_Button = New System.Windows.Forms.Button
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnOpen = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.cboxPlayer = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.btnSetVideos = New System.Windows.Forms.Button
        Me.btnDisable6Button = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.btnUSBFlashDriveLoader = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.colEnable = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colItem = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colSource = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPlayMode = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colBtnVideo = New System.Windows.Forms.DataGridViewButtonColumn
        Me.colBtnPlaylist = New System.Windows.Forms.DataGridViewButtonColumn
        Me.colBtnPlaylistPlusLayout = New System.Windows.Forms.DataGridViewButtonColumn
        Me.colBtnTuner = New System.Windows.Forms.DataGridViewButtonColumn
        Me.colBtnClear = New System.Windows.Forms.DataGridViewButtonColumn
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(964, 431)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 28)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Exit"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colEnable, Me.colItem, Me.colType, Me.colSource, Me.colPlayMode, Me.colBtnVideo, Me.colBtnPlaylist, Me.colBtnPlaylistPlusLayout, Me.colBtnTuner, Me.colBtnClear})
        Me.DataGridView1.Location = New System.Drawing.Point(12, 41)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 30
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DataGridView1.Size = New System.Drawing.Size(1019, 298)
        Me.DataGridView1.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(106, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Button Configuration:"
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(875, 12)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(75, 23)
        Me.btnOpen.TabIndex = 20
        Me.btnOpen.Text = "Open"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(956, 12)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 21
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'cboxPlayer
        '
        Me.cboxPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPlayer.FormattingEnabled = True
        Me.cboxPlayer.Location = New System.Drawing.Point(14, 369)
        Me.cboxPlayer.Name = "cboxPlayer"
        Me.cboxPlayer.Size = New System.Drawing.Size(369, 21)
        Me.cboxPlayer.TabIndex = 59
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(11, 352)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 13)
        Me.Label10.TabIndex = 58
        Me.Label10.Text = "Player Name:"
        '
        'btnSetVideos
        '
        Me.btnSetVideos.Location = New System.Drawing.Point(406, 364)
        Me.btnSetVideos.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSetVideos.Name = "btnSetVideos"
        Me.btnSetVideos.Size = New System.Drawing.Size(205, 28)
        Me.btnSetVideos.TabIndex = 60
        Me.btnSetVideos.Text = "Send Configuration to Player"
        Me.btnSetVideos.UseVisualStyleBackColor = True
        '
        'btnDisable6Button
        '
        Me.btnDisable6Button.Location = New System.Drawing.Point(638, 364)
        Me.btnDisable6Button.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDisable6Button.Name = "btnDisable6Button"
        Me.btnDisable6Button.Size = New System.Drawing.Size(256, 28)
        Me.btnDisable6Button.TabIndex = 61
        Me.btnDisable6Button.Text = "Remove 6 Button Configuration from Player"
        Me.btnDisable6Button.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(111, 432)
        Me.btnExport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(205, 28)
        Me.btnExport.TabIndex = 62
        Me.btnExport.Text = "Export MP500 Configuration"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnUSBFlashDriveLoader
        '
        Me.btnUSBFlashDriveLoader.Location = New System.Drawing.Point(340, 432)
        Me.btnUSBFlashDriveLoader.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUSBFlashDriveLoader.Name = "btnUSBFlashDriveLoader"
        Me.btnUSBFlashDriveLoader.Size = New System.Drawing.Size(204, 28)
        Me.btnUSBFlashDriveLoader.TabIndex = 63
        Me.btnUSBFlashDriveLoader.Text = "Make USB Flash Drive Loader"
        Me.btnUSBFlashDriveLoader.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(12, 432)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 26)
        Me.btnHelp.TabIndex = 64
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'colEnable
        '
        Me.colEnable.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colEnable.HeaderText = "Enable"
        Me.colEnable.Name = "colEnable"
        Me.colEnable.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colEnable.Width = 46
        '
        'colItem
        '
        Me.colItem.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colItem.HeaderText = "Item"
        Me.colItem.Name = "colItem"
        Me.colItem.ReadOnly = True
        Me.colItem.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colItem.Width = 90
        '
        'colType
        '
        Me.colType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colType.HeaderText = "Type"
        Me.colType.Name = "colType"
        Me.colType.ReadOnly = True
        Me.colType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colType.Width = 80
        '
        'colSource
        '
        Me.colSource.HeaderText = "Source"
        Me.colSource.MinimumWidth = 150
        Me.colSource.Name = "colSource"
        Me.colSource.ReadOnly = True
        Me.colSource.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colPlayMode
        '
        Me.colPlayMode.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colPlayMode.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.colPlayMode.DropDownWidth = 120
        Me.colPlayMode.HeaderText = "Play Mode"
        Me.colPlayMode.Items.AddRange(New Object() {"play once", "loop"})
        Me.colPlayMode.Name = "colPlayMode"
        '
        'colBtnVideo
        '
        Me.colBtnVideo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colBtnVideo.HeaderText = ""
        Me.colBtnVideo.Name = "colBtnVideo"
        Me.colBtnVideo.Text = "Video"
        Me.colBtnVideo.Width = 80
        '
        'colBtnPlaylist
        '
        Me.colBtnPlaylist.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colBtnPlaylist.HeaderText = ""
        Me.colBtnPlaylist.Name = "colBtnPlaylist"
        Me.colBtnPlaylist.Text = "Playlist"
        Me.colBtnPlaylist.Width = 80
        '
        'colBtnPlaylistPlusLayout
        '
        Me.colBtnPlaylistPlusLayout.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colBtnPlaylistPlusLayout.HeaderText = ""
        Me.colBtnPlaylistPlusLayout.Name = "colBtnPlaylistPlusLayout"
        Me.colBtnPlaylistPlusLayout.Text = "Playlist+Layout"
        '
        'colBtnTuner
        '
        Me.colBtnTuner.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colBtnTuner.HeaderText = ""
        Me.colBtnTuner.Name = "colBtnTuner"
        Me.colBtnTuner.Text = "Tuner"
        Me.colBtnTuner.Width = 80
        '
        'colBtnClear
        '
        Me.colBtnClear.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colBtnClear.HeaderText = ""
        Me.colBtnClear.Name = "colBtnClear"
        Me.colBtnClear.Width = 80
        '
        'Dialog6ButtonCfg2
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(1043, 475)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnUSBFlashDriveLoader)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnDisable6Button)
        Me.Controls.Add(Me.btnSetVideos)
        Me.Controls.Add(Me.cboxPlayer)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataGridView1)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Dialog6ButtonCfg2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "6 Button Setup"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents cboxPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnSetVideos As System.Windows.Forms.Button
    Friend WithEvents btnDisable6Button As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnUSBFlashDriveLoader As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents colEnable As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colItem As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSource As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPlayMode As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colBtnVideo As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents colBtnPlaylist As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents colBtnPlaylistPlusLayout As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents colBtnTuner As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents colBtnClear As System.Windows.Forms.DataGridViewButtonColumn

End Class
