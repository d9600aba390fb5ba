<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogFileManager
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogFileManager))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.tbMessages = New System.Windows.Forms.TextBox()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnClearSelected = New System.Windows.Forms.Button()
        Me.lvFilesOnPlayer = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.lblFilesOnPlayer = New System.Windows.Forms.Label()
        Me.imgListStates = New System.Windows.Forms.ImageList(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblPlayerName = New System.Windows.Forms.Label()
        Me.lblPlayerIP = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblTotalSize = New System.Windows.Forms.Label()
        Me.lblFreeSpace = New System.Windows.Forms.Label()
        Me.btnPlayAll = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.btnPlaySelected = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.chkbHideTemplateFiles = New System.Windows.Forms.CheckBox()
        Me.btnForceUpdate = New System.Windows.Forms.Button()
        Me.btnCopySelected = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(276, 496)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(76, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 3
        Me.OK_Button.Text = "OK"
        '
        'tbMessages
        '
        Me.tbMessages.Location = New System.Drawing.Point(15, 384)
        Me.tbMessages.Multiline = True
        Me.tbMessages.Name = "tbMessages"
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessages.Size = New System.Drawing.Size(662, 90)
        Me.tbMessages.TabIndex = 5
        Me.tbMessages.WordWrap = False
        '
        'btnClearAll
        '
        Me.btnClearAll.AutoSize = True
        Me.btnClearAll.Image = CType(resources.GetObject("btnClearAll.Image"), System.Drawing.Image)
        Me.btnClearAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearAll.Location = New System.Drawing.Point(456, 345)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(111, 33)
        Me.btnClearAll.TabIndex = 2
        Me.btnClearAll.Text = "Delete All"
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnClearSelected
        '
        Me.btnClearSelected.AutoSize = True
        Me.btnClearSelected.Image = CType(resources.GetObject("btnClearSelected.Image"), System.Drawing.Image)
        Me.btnClearSelected.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearSelected.Location = New System.Drawing.Point(309, 345)
        Me.btnClearSelected.Name = "btnClearSelected"
        Me.btnClearSelected.Size = New System.Drawing.Size(111, 33)
        Me.btnClearSelected.TabIndex = 1
        Me.btnClearSelected.Text = "Delete Selected"
        Me.btnClearSelected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearSelected.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearSelected.UseVisualStyleBackColor = True
        '
        'lvFilesOnPlayer
        '
        Me.lvFilesOnPlayer.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvFilesOnPlayer.FullRowSelect = True
        Me.lvFilesOnPlayer.HideSelection = False
        Me.lvFilesOnPlayer.Location = New System.Drawing.Point(15, 65)
        Me.lvFilesOnPlayer.Name = "lvFilesOnPlayer"
        Me.lvFilesOnPlayer.Size = New System.Drawing.Size(554, 251)
        Me.lvFilesOnPlayer.TabIndex = 0
        Me.lvFilesOnPlayer.UseCompatibleStateImageBehavior = False
        Me.lvFilesOnPlayer.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "File Name"
        Me.ColumnHeader1.Width = 306
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "File Size"
        Me.ColumnHeader2.Width = 155
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Type"
        Me.ColumnHeader3.Width = 89
        '
        'lblFilesOnPlayer
        '
        Me.lblFilesOnPlayer.AutoSize = True
        Me.lblFilesOnPlayer.Location = New System.Drawing.Point(12, 46)
        Me.lblFilesOnPlayer.Name = "lblFilesOnPlayer"
        Me.lblFilesOnPlayer.Size = New System.Drawing.Size(75, 13)
        Me.lblFilesOnPlayer.TabIndex = 15
        Me.lblFilesOnPlayer.Text = "Files on Player"
        '
        'imgListStates
        '
        Me.imgListStates.ImageStream = CType(resources.GetObject("imgListStates.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListStates.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListStates.Images.SetKeyName(0, "l_smiley_1.bmp")
        Me.imgListStates.Images.SetKeyName(1, "warning.gif")
        Me.imgListStates.Images.SetKeyName(2, "error.gif")
        Me.imgListStates.Images.SetKeyName(3, "green_bullet1.gif")
        Me.imgListStates.Images.SetKeyName(4, "Green.bmp")
        Me.imgListStates.Images.SetKeyName(5, "BlankSmall.png")
        Me.imgListStates.Images.SetKeyName(6, "smile15.gif")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Player Name:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(368, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 13)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "Player IP:"
        '
        'lblPlayerName
        '
        Me.lblPlayerName.AutoSize = True
        Me.lblPlayerName.BackColor = System.Drawing.SystemColors.Window
        Me.lblPlayerName.Location = New System.Drawing.Point(86, 12)
        Me.lblPlayerName.MaximumSize = New System.Drawing.Size(250, 24)
        Me.lblPlayerName.MinimumSize = New System.Drawing.Size(250, 24)
        Me.lblPlayerName.Name = "lblPlayerName"
        Me.lblPlayerName.Size = New System.Drawing.Size(250, 24)
        Me.lblPlayerName.TabIndex = 35
        Me.lblPlayerName.Text = "                 "
        Me.lblPlayerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPlayerIP
        '
        Me.lblPlayerIP.AutoSize = True
        Me.lblPlayerIP.BackColor = System.Drawing.SystemColors.Window
        Me.lblPlayerIP.Location = New System.Drawing.Point(424, 12)
        Me.lblPlayerIP.MaximumSize = New System.Drawing.Size(140, 24)
        Me.lblPlayerIP.MinimumSize = New System.Drawing.Size(140, 24)
        Me.lblPlayerIP.Name = "lblPlayerIP"
        Me.lblPlayerIP.Size = New System.Drawing.Size(140, 24)
        Me.lblPlayerIP.TabIndex = 36
        Me.lblPlayerIP.Text = "                "
        Me.lblPlayerIP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(192, 46)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 13)
        Me.Label6.TabIndex = 39
        Me.Label6.Text = "Total Size of Files:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(383, 46)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(111, 13)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "Free Space Available:"
        '
        'lblTotalSize
        '
        Me.lblTotalSize.AutoSize = True
        Me.lblTotalSize.BackColor = System.Drawing.SystemColors.Window
        Me.lblTotalSize.Location = New System.Drawing.Point(299, 47)
        Me.lblTotalSize.Name = "lblTotalSize"
        Me.lblTotalSize.Size = New System.Drawing.Size(58, 13)
        Me.lblTotalSize.TabIndex = 41
        Me.lblTotalSize.Text = "                 "
        '
        'lblFreeSpace
        '
        Me.lblFreeSpace.AutoSize = True
        Me.lblFreeSpace.BackColor = System.Drawing.SystemColors.Window
        Me.lblFreeSpace.Location = New System.Drawing.Point(510, 47)
        Me.lblFreeSpace.Name = "lblFreeSpace"
        Me.lblFreeSpace.Size = New System.Drawing.Size(55, 13)
        Me.lblFreeSpace.TabIndex = 42
        Me.lblFreeSpace.Text = "                "
        '
        'btnPlayAll
        '
        Me.btnPlayAll.AutoSize = True
        Me.btnPlayAll.Image = CType(resources.GetObject("btnPlayAll.Image"), System.Drawing.Image)
        Me.btnPlayAll.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPlayAll.Location = New System.Drawing.Point(575, 109)
        Me.btnPlayAll.Name = "btnPlayAll"
        Me.btnPlayAll.Size = New System.Drawing.Size(102, 33)
        Me.btnPlayAll.TabIndex = 44
        Me.btnPlayAll.Text = "Play All"
        Me.btnPlayAll.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPlayAll.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnPlayAll.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.AutoSize = True
        Me.btnStop.Image = CType(resources.GetObject("btnStop.Image"), System.Drawing.Image)
        Me.btnStop.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnStop.Location = New System.Drawing.Point(575, 153)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(102, 33)
        Me.btnStop.TabIndex = 45
        Me.btnStop.Text = "Stop Play"
        Me.btnStop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStop.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'btnPlaySelected
        '
        Me.btnPlaySelected.AutoSize = True
        Me.btnPlaySelected.Image = CType(resources.GetObject("btnPlaySelected.Image"), System.Drawing.Image)
        Me.btnPlaySelected.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPlaySelected.Location = New System.Drawing.Point(575, 65)
        Me.btnPlaySelected.Name = "btnPlaySelected"
        Me.btnPlaySelected.Size = New System.Drawing.Size(102, 33)
        Me.btnPlaySelected.TabIndex = 46
        Me.btnPlaySelected.Text = "Play Selected"
        Me.btnPlaySelected.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPlaySelected.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnPlaySelected.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 478)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(662, 12)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 48
        '
        'chkbHideTemplateFiles
        '
        Me.chkbHideTemplateFiles.AutoSize = True
        Me.chkbHideTemplateFiles.Location = New System.Drawing.Point(469, 322)
        Me.chkbHideTemplateFiles.Name = "chkbHideTemplateFiles"
        Me.chkbHideTemplateFiles.Size = New System.Drawing.Size(100, 17)
        Me.chkbHideTemplateFiles.TabIndex = 49
        Me.chkbHideTemplateFiles.Text = "Hide layout files"
        Me.chkbHideTemplateFiles.UseVisualStyleBackColor = True
        '
        'btnForceUpdate
        '
        Me.btnForceUpdate.Location = New System.Drawing.Point(162, 347)
        Me.btnForceUpdate.Name = "btnForceUpdate"
        Me.btnForceUpdate.Size = New System.Drawing.Size(111, 29)
        Me.btnForceUpdate.TabIndex = 50
        Me.btnForceUpdate.Text = "Refresh File List"
        Me.btnForceUpdate.UseVisualStyleBackColor = True
        '
        'btnCopySelected
        '
        Me.btnCopySelected.Location = New System.Drawing.Point(15, 345)
        Me.btnCopySelected.Name = "btnCopySelected"
        Me.btnCopySelected.Size = New System.Drawing.Size(111, 29)
        Me.btnCopySelected.TabIndex = 51
        Me.btnCopySelected.Text = "Copy Selected"
        Me.btnCopySelected.UseVisualStyleBackColor = True
        '
        'DialogFileManager
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(699, 529)
        Me.Controls.Add(Me.btnCopySelected)
        Me.Controls.Add(Me.btnForceUpdate)
        Me.Controls.Add(Me.chkbHideTemplateFiles)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnPlaySelected)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnPlayAll)
        Me.Controls.Add(Me.lblFreeSpace)
        Me.Controls.Add(Me.lblTotalSize)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblPlayerIP)
        Me.Controls.Add(Me.lblPlayerName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lvFilesOnPlayer)
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.btnClearSelected)
        Me.Controls.Add(Me.tbMessages)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.lblFilesOnPlayer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogFileManager"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Player File Manager"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblFilesOnPlayer As System.Windows.Forms.Label
    Friend WithEvents imgListStates As System.Windows.Forms.ImageList
    Friend WithEvents lvFilesOnPlayer As System.Windows.Forms.ListView
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnClearSelected As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblPlayerName As System.Windows.Forms.Label
    Friend WithEvents lblPlayerIP As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblTotalSize As System.Windows.Forms.Label
    Friend WithEvents lblFreeSpace As System.Windows.Forms.Label
    Friend WithEvents btnPlayAll As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnPlaySelected As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents chkbHideTemplateFiles As System.Windows.Forms.CheckBox
    Friend WithEvents btnForceUpdate As System.Windows.Forms.Button
    Friend WithEvents btnCopySelected As System.Windows.Forms.Button


End Class
