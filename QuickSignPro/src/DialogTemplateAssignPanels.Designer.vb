<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogTemplateAssignPanels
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
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cboxPanel2 = New System.Windows.Forms.ComboBox
        Me.tbFixedVideo = New System.Windows.Forms.TextBox
        Me.cboxPanel3 = New System.Windows.Forms.ComboBox
        Me.cboxPanel4 = New System.Windows.Forms.ComboBox
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnFlipVert = New System.Windows.Forms.Button
        Me.btnFlipHorz = New System.Windows.Forms.Button
        Me.lblColor1 = New System.Windows.Forms.Label
        Me.lblColor2 = New System.Windows.Forms.Label
        Me.lblColor3 = New System.Windows.Forms.Label
        Me.lblColor4 = New System.Windows.Forms.Label
        Me.cboxPanel5 = New System.Windows.Forms.ComboBox
        Me.lblColor5 = New System.Windows.Forms.Label
        Me.lblColor9 = New System.Windows.Forms.Label
        Me.cboxPanel9 = New System.Windows.Forms.ComboBox
        Me.lblColor8 = New System.Windows.Forms.Label
        Me.lblColor7 = New System.Windows.Forms.Label
        Me.lblColor6 = New System.Windows.Forms.Label
        Me.cboxPanel8 = New System.Windows.Forms.ComboBox
        Me.cboxPanel7 = New System.Windows.Forms.ComboBox
        Me.cboxPanel6 = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(542, 565)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Next"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(12, 565)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Assign zone types"
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(200, 37)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(220, 123)
        Me.Panel1.TabIndex = 8
        '
        'cboxPanel2
        '
        Me.cboxPanel2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPanel2.FormattingEnabled = True
        Me.cboxPanel2.Location = New System.Drawing.Point(166, 228)
        Me.cboxPanel2.Name = "cboxPanel2"
        Me.cboxPanel2.Size = New System.Drawing.Size(317, 21)
        Me.cboxPanel2.TabIndex = 9
        '
        'tbFixedVideo
        '
        Me.tbFixedVideo.Enabled = False
        Me.tbFixedVideo.Location = New System.Drawing.Point(166, 190)
        Me.tbFixedVideo.Name = "tbFixedVideo"
        Me.tbFixedVideo.ReadOnly = True
        Me.tbFixedVideo.Size = New System.Drawing.Size(317, 20)
        Me.tbFixedVideo.TabIndex = 12
        Me.tbFixedVideo.Text = "Video or Tuner (fixed)"
        '
        'cboxPanel3
        '
        Me.cboxPanel3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPanel3.FormattingEnabled = True
        Me.cboxPanel3.Location = New System.Drawing.Point(166, 267)
        Me.cboxPanel3.Name = "cboxPanel3"
        Me.cboxPanel3.Size = New System.Drawing.Size(317, 21)
        Me.cboxPanel3.TabIndex = 14
        '
        'cboxPanel4
        '
        Me.cboxPanel4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPanel4.FormattingEnabled = True
        Me.cboxPanel4.Location = New System.Drawing.Point(166, 306)
        Me.cboxPanel4.Name = "cboxPanel4"
        Me.cboxPanel4.Size = New System.Drawing.Size(317, 21)
        Me.cboxPanel4.TabIndex = 16
        '
        'btnBack
        '
        Me.btnBack.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnBack.Location = New System.Drawing.Point(469, 565)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(67, 23)
        Me.btnBack.TabIndex = 18
        Me.btnBack.Text = "Back"
        '
        'btnFlipVert
        '
        Me.btnFlipVert.Location = New System.Drawing.Point(480, 75)
        Me.btnFlipVert.Name = "btnFlipVert"
        Me.btnFlipVert.Size = New System.Drawing.Size(129, 26)
        Me.btnFlipVert.TabIndex = 19
        Me.btnFlipVert.Text = "Flip Vertically"
        Me.btnFlipVert.UseVisualStyleBackColor = True
        '
        'btnFlipHorz
        '
        Me.btnFlipHorz.Location = New System.Drawing.Point(480, 43)
        Me.btnFlipHorz.Name = "btnFlipHorz"
        Me.btnFlipHorz.Size = New System.Drawing.Size(129, 26)
        Me.btnFlipHorz.TabIndex = 20
        Me.btnFlipHorz.Text = "Flip Horizontally"
        Me.btnFlipHorz.UseVisualStyleBackColor = True
        '
        'lblColor1
        '
        Me.lblColor1.AutoSize = True
        Me.lblColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor1.ForeColor = System.Drawing.Color.White
        Me.lblColor1.Location = New System.Drawing.Point(110, 189)
        Me.lblColor1.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor1.Name = "lblColor1"
        Me.lblColor1.Size = New System.Drawing.Size(39, 21)
        Me.lblColor1.TabIndex = 21
        Me.lblColor1.Text = "1"
        Me.lblColor1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor2
        '
        Me.lblColor2.AutoSize = True
        Me.lblColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor2.ForeColor = System.Drawing.Color.White
        Me.lblColor2.Location = New System.Drawing.Point(110, 228)
        Me.lblColor2.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor2.Name = "lblColor2"
        Me.lblColor2.Size = New System.Drawing.Size(39, 21)
        Me.lblColor2.TabIndex = 22
        Me.lblColor2.Text = "1"
        Me.lblColor2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor3
        '
        Me.lblColor3.AutoSize = True
        Me.lblColor3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor3.ForeColor = System.Drawing.Color.White
        Me.lblColor3.Location = New System.Drawing.Point(110, 267)
        Me.lblColor3.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor3.Name = "lblColor3"
        Me.lblColor3.Size = New System.Drawing.Size(39, 21)
        Me.lblColor3.TabIndex = 23
        Me.lblColor3.Text = "1"
        Me.lblColor3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor4
        '
        Me.lblColor4.AutoSize = True
        Me.lblColor4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor4.ForeColor = System.Drawing.Color.White
        Me.lblColor4.Location = New System.Drawing.Point(110, 306)
        Me.lblColor4.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor4.Name = "lblColor4"
        Me.lblColor4.Size = New System.Drawing.Size(39, 21)
        Me.lblColor4.TabIndex = 24
        Me.lblColor4.Text = "1"
        Me.lblColor4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboxPanel5
        '
        Me.cboxPanel5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPanel5.FormattingEnabled = True
        Me.cboxPanel5.Location = New System.Drawing.Point(166, 347)
        Me.cboxPanel5.Name = "cboxPanel5"
        Me.cboxPanel5.Size = New System.Drawing.Size(317, 21)
        Me.cboxPanel5.TabIndex = 25
        '
        'lblColor5
        '
        Me.lblColor5.AutoSize = True
        Me.lblColor5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor5.ForeColor = System.Drawing.Color.White
        Me.lblColor5.Location = New System.Drawing.Point(110, 347)
        Me.lblColor5.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor5.Name = "lblColor5"
        Me.lblColor5.Size = New System.Drawing.Size(39, 21)
        Me.lblColor5.TabIndex = 26
        Me.lblColor5.Text = "1"
        Me.lblColor5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor9
        '
        Me.lblColor9.AutoSize = True
        Me.lblColor9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor9.ForeColor = System.Drawing.Color.White
        Me.lblColor9.Location = New System.Drawing.Point(110, 500)
        Me.lblColor9.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor9.Name = "lblColor9"
        Me.lblColor9.Size = New System.Drawing.Size(39, 21)
        Me.lblColor9.TabIndex = 34
        Me.lblColor9.Text = "1"
        Me.lblColor9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboxPanel9
        '
        Me.cboxPanel9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPanel9.FormattingEnabled = True
        Me.cboxPanel9.Location = New System.Drawing.Point(166, 500)
        Me.cboxPanel9.Name = "cboxPanel9"
        Me.cboxPanel9.Size = New System.Drawing.Size(317, 21)
        Me.cboxPanel9.TabIndex = 33
        '
        'lblColor8
        '
        Me.lblColor8.AutoSize = True
        Me.lblColor8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor8.ForeColor = System.Drawing.Color.White
        Me.lblColor8.Location = New System.Drawing.Point(110, 459)
        Me.lblColor8.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor8.Name = "lblColor8"
        Me.lblColor8.Size = New System.Drawing.Size(39, 21)
        Me.lblColor8.TabIndex = 32
        Me.lblColor8.Text = "1"
        Me.lblColor8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor7
        '
        Me.lblColor7.AutoSize = True
        Me.lblColor7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor7.ForeColor = System.Drawing.Color.White
        Me.lblColor7.Location = New System.Drawing.Point(110, 420)
        Me.lblColor7.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor7.Name = "lblColor7"
        Me.lblColor7.Size = New System.Drawing.Size(39, 21)
        Me.lblColor7.TabIndex = 31
        Me.lblColor7.Text = "1"
        Me.lblColor7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor6
        '
        Me.lblColor6.AutoSize = True
        Me.lblColor6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor6.ForeColor = System.Drawing.Color.White
        Me.lblColor6.Location = New System.Drawing.Point(110, 381)
        Me.lblColor6.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor6.Name = "lblColor6"
        Me.lblColor6.Size = New System.Drawing.Size(39, 21)
        Me.lblColor6.TabIndex = 30
        Me.lblColor6.Text = "1"
        Me.lblColor6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboxPanel8
        '
        Me.cboxPanel8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPanel8.FormattingEnabled = True
        Me.cboxPanel8.Location = New System.Drawing.Point(166, 459)
        Me.cboxPanel8.Name = "cboxPanel8"
        Me.cboxPanel8.Size = New System.Drawing.Size(317, 21)
        Me.cboxPanel8.TabIndex = 29
        '
        'cboxPanel7
        '
        Me.cboxPanel7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPanel7.FormattingEnabled = True
        Me.cboxPanel7.Location = New System.Drawing.Point(166, 420)
        Me.cboxPanel7.Name = "cboxPanel7"
        Me.cboxPanel7.Size = New System.Drawing.Size(317, 21)
        Me.cboxPanel7.TabIndex = 28
        '
        'cboxPanel6
        '
        Me.cboxPanel6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPanel6.FormattingEnabled = True
        Me.cboxPanel6.Location = New System.Drawing.Point(166, 381)
        Me.cboxPanel6.Name = "cboxPanel6"
        Me.cboxPanel6.Size = New System.Drawing.Size(317, 21)
        Me.cboxPanel6.TabIndex = 27
        '
        'DialogTemplateAssignPanels
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(621, 600)
        Me.Controls.Add(Me.lblColor9)
        Me.Controls.Add(Me.cboxPanel9)
        Me.Controls.Add(Me.lblColor8)
        Me.Controls.Add(Me.lblColor7)
        Me.Controls.Add(Me.lblColor6)
        Me.Controls.Add(Me.cboxPanel8)
        Me.Controls.Add(Me.cboxPanel7)
        Me.Controls.Add(Me.cboxPanel6)
        Me.Controls.Add(Me.lblColor5)
        Me.Controls.Add(Me.cboxPanel5)
        Me.Controls.Add(Me.lblColor4)
        Me.Controls.Add(Me.lblColor3)
        Me.Controls.Add(Me.lblColor2)
        Me.Controls.Add(Me.lblColor1)
        Me.Controls.Add(Me.btnFlipHorz)
        Me.Controls.Add(Me.btnFlipVert)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.cboxPanel4)
        Me.Controls.Add(Me.cboxPanel3)
        Me.Controls.Add(Me.tbFixedVideo)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.cboxPanel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogTemplateAssignPanels"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Layout Zone Assignment"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cboxPanel2 As System.Windows.Forms.ComboBox
    Friend WithEvents tbFixedVideo As System.Windows.Forms.TextBox
    Friend WithEvents cboxPanel3 As System.Windows.Forms.ComboBox
    Friend WithEvents cboxPanel4 As System.Windows.Forms.ComboBox
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnFlipVert As System.Windows.Forms.Button
    Friend WithEvents btnFlipHorz As System.Windows.Forms.Button
    Friend WithEvents lblColor1 As System.Windows.Forms.Label
    Friend WithEvents lblColor2 As System.Windows.Forms.Label
    Friend WithEvents lblColor3 As System.Windows.Forms.Label
    Friend WithEvents lblColor4 As System.Windows.Forms.Label
    Friend WithEvents cboxPanel5 As System.Windows.Forms.ComboBox
    Friend WithEvents lblColor5 As System.Windows.Forms.Label
    Friend WithEvents lblColor9 As System.Windows.Forms.Label
    Friend WithEvents cboxPanel9 As System.Windows.Forms.ComboBox
    Friend WithEvents lblColor8 As System.Windows.Forms.Label
    Friend WithEvents lblColor7 As System.Windows.Forms.Label
    Friend WithEvents lblColor6 As System.Windows.Forms.Label
    Friend WithEvents cboxPanel8 As System.Windows.Forms.ComboBox
    Friend WithEvents cboxPanel7 As System.Windows.Forms.ComboBox
    Friend WithEvents cboxPanel6 As System.Windows.Forms.ComboBox

End Class
