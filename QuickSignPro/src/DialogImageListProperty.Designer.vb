<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogImageListProperty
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogImageListProperty))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.btnSortDesc = New System.Windows.Forms.Button()
        Me.btnSortAsc = New System.Windows.Forms.Button()
        Me.btnCMSelectNone = New System.Windows.Forms.Button()
        Me.btnCMSelectAll = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnClearSelected = New System.Windows.Forms.Button()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnMoveRight = New System.Windows.Forms.Button()
        Me.btnSelectNone = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.lstImagePlaylist = New QuickSignPro.ucExtendedMediaList()
        Me.lstImages = New QuickSignPro.ucExtendedMediaList()
        Me.btnAddImage = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(409, 415)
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
        'btnSortDesc
        '
        Me.btnSortDesc.AutoSize = True
        Me.btnSortDesc.Image = CType(resources.GetObject("btnSortDesc.Image"), System.Drawing.Image)
        Me.btnSortDesc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSortDesc.Location = New System.Drawing.Point(741, 11)
        Me.btnSortDesc.Name = "btnSortDesc"
        Me.btnSortDesc.Size = New System.Drawing.Size(56, 28)
        Me.btnSortDesc.TabIndex = 34
        Me.btnSortDesc.Text = "Sort"
        Me.btnSortDesc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSortDesc.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSortDesc.UseVisualStyleBackColor = True
        '
        'btnSortAsc
        '
        Me.btnSortAsc.AutoSize = True
        Me.btnSortAsc.Image = CType(resources.GetObject("btnSortAsc.Image"), System.Drawing.Image)
        Me.btnSortAsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSortAsc.Location = New System.Drawing.Point(660, 11)
        Me.btnSortAsc.Name = "btnSortAsc"
        Me.btnSortAsc.Size = New System.Drawing.Size(56, 28)
        Me.btnSortAsc.TabIndex = 33
        Me.btnSortAsc.Text = "Sort"
        Me.btnSortAsc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSortAsc.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSortAsc.UseVisualStyleBackColor = True
        '
        'btnCMSelectNone
        '
        Me.btnCMSelectNone.AutoSize = True
        Me.btnCMSelectNone.Image = CType(resources.GetObject("btnCMSelectNone.Image"), System.Drawing.Image)
        Me.btnCMSelectNone.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCMSelectNone.Location = New System.Drawing.Point(891, 11)
        Me.btnCMSelectNone.Name = "btnCMSelectNone"
        Me.btnCMSelectNone.Size = New System.Drawing.Size(59, 28)
        Me.btnCMSelectNone.TabIndex = 32
        Me.btnCMSelectNone.Text = "None"
        Me.btnCMSelectNone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCMSelectNone.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCMSelectNone.UseVisualStyleBackColor = True
        '
        'btnCMSelectAll
        '
        Me.btnCMSelectAll.AutoSize = True
        Me.btnCMSelectAll.Image = CType(resources.GetObject("btnCMSelectAll.Image"), System.Drawing.Image)
        Me.btnCMSelectAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCMSelectAll.Location = New System.Drawing.Point(822, 11)
        Me.btnCMSelectAll.Name = "btnCMSelectAll"
        Me.btnCMSelectAll.Size = New System.Drawing.Size(44, 28)
        Me.btnCMSelectAll.TabIndex = 31
        Me.btnCMSelectAll.Text = "All"
        Me.btnCMSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCMSelectAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCMSelectAll.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.AutoSize = True
        Me.btnDown.Image = CType(resources.GetObject("btnDown.Image"), System.Drawing.Image)
        Me.btnDown.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDown.Location = New System.Drawing.Point(669, 367)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(95, 28)
        Me.btnDown.TabIndex = 38
        Me.btnDown.Text = "Move Down"
        Me.btnDown.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDown.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.AutoSize = True
        Me.btnUp.Image = CType(resources.GetObject("btnUp.Image"), System.Drawing.Image)
        Me.btnUp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUp.Location = New System.Drawing.Point(535, 366)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(102, 28)
        Me.btnUp.TabIndex = 37
        Me.btnUp.Text = "Move Up"
        Me.btnUp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnClearSelected
        '
        Me.btnClearSelected.AutoSize = True
        Me.btnClearSelected.Image = CType(resources.GetObject("btnClearSelected.Image"), System.Drawing.Image)
        Me.btnClearSelected.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearSelected.Location = New System.Drawing.Point(875, 366)
        Me.btnClearSelected.Name = "btnClearSelected"
        Me.btnClearSelected.Size = New System.Drawing.Size(76, 29)
        Me.btnClearSelected.TabIndex = 36
        Me.btnClearSelected.Text = "Selected"
        Me.btnClearSelected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearSelected.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearSelected.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.AutoSize = True
        Me.btnClearAll.Image = CType(resources.GetObject("btnClearAll.Image"), System.Drawing.Image)
        Me.btnClearAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearAll.Location = New System.Drawing.Point(796, 367)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(47, 29)
        Me.btnClearAll.TabIndex = 35
        Me.btnClearAll.Text = "All"
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Images"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(532, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "Slide Show Playlist"
        '
        'btnMoveRight
        '
        Me.btnMoveRight.Image = CType(resources.GetObject("btnMoveRight.Image"), System.Drawing.Image)
        Me.btnMoveRight.Location = New System.Drawing.Point(460, 166)
        Me.btnMoveRight.Name = "btnMoveRight"
        Me.btnMoveRight.Size = New System.Drawing.Size(44, 32)
        Me.btnMoveRight.TabIndex = 41
        Me.btnMoveRight.UseVisualStyleBackColor = True
        '
        'btnSelectNone
        '
        Me.btnSelectNone.AutoSize = True
        Me.btnSelectNone.Image = CType(resources.GetObject("btnSelectNone.Image"), System.Drawing.Image)
        Me.btnSelectNone.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectNone.Location = New System.Drawing.Point(368, 11)
        Me.btnSelectNone.Name = "btnSelectNone"
        Me.btnSelectNone.Size = New System.Drawing.Size(59, 28)
        Me.btnSelectNone.TabIndex = 43
        Me.btnSelectNone.Text = "None"
        Me.btnSelectNone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSelectNone.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSelectNone.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.AutoSize = True
        Me.btnSelectAll.Image = CType(resources.GetObject("btnSelectAll.Image"), System.Drawing.Image)
        Me.btnSelectAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectAll.Location = New System.Drawing.Point(278, 11)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(44, 28)
        Me.btnSelectAll.TabIndex = 42
        Me.btnSelectAll.Text = "All"
        Me.btnSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSelectAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'lstImagePlaylist
        '
        Me.lstImagePlaylist.AllowDropFromOthers = True
        Me.lstImagePlaylist.AllowDropFromSelf = True
        Me.lstImagePlaylist.AllowDuplicates = True
        Me.lstImagePlaylist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstImagePlaylist.Location = New System.Drawing.Point(535, 45)
        Me.lstImagePlaylist.MultiSelect = True
        Me.lstImagePlaylist.Name = "lstImagePlaylist"
        Me.lstImagePlaylist.Size = New System.Drawing.Size(415, 316)
        Me.lstImagePlaylist.TabIndex = 7
        '
        'lstImages
        '
        Me.lstImages.AutoSort = True
        Me.lstImages.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstImages.CopyOnly = True
        Me.lstImages.Location = New System.Drawing.Point(15, 45)
        Me.lstImages.MultiSelect = True
        Me.lstImages.Name = "lstImages"
        Me.lstImages.Size = New System.Drawing.Size(412, 316)
        Me.lstImages.TabIndex = 6
        '
        'btnAddImage
        '
        Me.btnAddImage.Location = New System.Drawing.Point(81, 11)
        Me.btnAddImage.Name = "btnAddImage"
        Me.btnAddImage.Size = New System.Drawing.Size(75, 28)
        Me.btnAddImage.TabIndex = 44
        Me.btnAddImage.Text = "Add Image"
        Me.btnAddImage.UseVisualStyleBackColor = True
        '
        'DialogImageListProperty
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(965, 456)
        Me.Controls.Add(Me.btnAddImage)
        Me.Controls.Add(Me.btnSelectNone)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnMoveRight)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnClearSelected)
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.btnSortDesc)
        Me.Controls.Add(Me.btnSortAsc)
        Me.Controls.Add(Me.btnCMSelectNone)
        Me.Controls.Add(Me.btnCMSelectAll)
        Me.Controls.Add(Me.lstImagePlaylist)
        Me.Controls.Add(Me.lstImages)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogImageListProperty"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Image Editor"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lstImages As ucExtendedMediaList
    Friend WithEvents lstImagePlaylist As ucExtendedMediaList
    Friend WithEvents btnSortDesc As System.Windows.Forms.Button
    Friend WithEvents btnSortAsc As System.Windows.Forms.Button
    Friend WithEvents btnCMSelectNone As System.Windows.Forms.Button
    Friend WithEvents btnCMSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnClearSelected As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnMoveRight As System.Windows.Forms.Button
    Friend WithEvents btnSelectNone As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnAddImage As System.Windows.Forms.Button

End Class
