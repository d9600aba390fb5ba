<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogLayoutEditor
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
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbDescription = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbTemplateName = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblColor9 = New System.Windows.Forms.Label
        Me.lblColor8 = New System.Windows.Forms.Label
        Me.lblColor7 = New System.Windows.Forms.Label
        Me.lblColor6 = New System.Windows.Forms.Label
        Me.lblKey9 = New System.Windows.Forms.Label
        Me.lblKey8 = New System.Windows.Forms.Label
        Me.lblKey7 = New System.Windows.Forms.Label
        Me.lblKey6 = New System.Windows.Forms.Label
        Me.btnEditZones = New System.Windows.Forms.Button
        Me.btnBaseProperties = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblColor5 = New System.Windows.Forms.Label
        Me.lblColor4 = New System.Windows.Forms.Label
        Me.lblColor3 = New System.Windows.Forms.Label
        Me.lblColor2 = New System.Windows.Forms.Label
        Me.lblColor1 = New System.Windows.Forms.Label
        Me.lblKey5 = New System.Windows.Forms.Label
        Me.lblKey4 = New System.Windows.Forms.Label
        Me.lblKey3 = New System.Windows.Forms.Label
        Me.lblKey2 = New System.Windows.Forms.Label
        Me.lblKey1 = New System.Windows.Forms.Label
        Me.lblZoneProperties = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnHelp = New System.Windows.Forms.Button
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.pnlPreview = New System.Windows.Forms.Panel
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(724, 618)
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
        'PropertyGrid1
        '
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.Location = New System.Drawing.Point(0, 20)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(612, 216)
        Me.PropertyGrid1.TabIndex = 2
        Me.PropertyGrid1.ToolbarVisible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "Description"
        '
        'tbDescription
        '
        Me.tbDescription.Location = New System.Drawing.Point(10, 64)
        Me.tbDescription.Multiline = True
        Me.tbDescription.Name = "tbDescription"
        Me.tbDescription.Size = New System.Drawing.Size(220, 44)
        Me.tbDescription.TabIndex = 33
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Layout Name"
        '
        'tbTemplateName
        '
        Me.tbTemplateName.Location = New System.Drawing.Point(10, 27)
        Me.tbTemplateName.Name = "tbTemplateName"
        Me.tbTemplateName.Size = New System.Drawing.Size(220, 20)
        Me.tbTemplateName.TabIndex = 31
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(10, 136)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(220, 123)
        Me.Panel1.TabIndex = 35
        '
        'lblColor9
        '
        Me.lblColor9.AutoSize = True
        Me.lblColor9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor9.Location = New System.Drawing.Point(3, 273)
        Me.lblColor9.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor9.Name = "lblColor9"
        Me.lblColor9.Size = New System.Drawing.Size(39, 21)
        Me.lblColor9.TabIndex = 61
        Me.lblColor9.Text = "1"
        Me.lblColor9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor8
        '
        Me.lblColor8.AutoSize = True
        Me.lblColor8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor8.Location = New System.Drawing.Point(3, 240)
        Me.lblColor8.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor8.Name = "lblColor8"
        Me.lblColor8.Size = New System.Drawing.Size(39, 21)
        Me.lblColor8.TabIndex = 60
        Me.lblColor8.Text = "1"
        Me.lblColor8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor7
        '
        Me.lblColor7.AutoSize = True
        Me.lblColor7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor7.Location = New System.Drawing.Point(3, 207)
        Me.lblColor7.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor7.Name = "lblColor7"
        Me.lblColor7.Size = New System.Drawing.Size(39, 21)
        Me.lblColor7.TabIndex = 59
        Me.lblColor7.Text = "1"
        Me.lblColor7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor6
        '
        Me.lblColor6.AutoSize = True
        Me.lblColor6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor6.Location = New System.Drawing.Point(3, 174)
        Me.lblColor6.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor6.Name = "lblColor6"
        Me.lblColor6.Size = New System.Drawing.Size(39, 21)
        Me.lblColor6.TabIndex = 58
        Me.lblColor6.Text = "1"
        Me.lblColor6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblKey9
        '
        Me.lblKey9.AutoSize = True
        Me.lblKey9.Location = New System.Drawing.Point(48, 276)
        Me.lblKey9.Name = "lblKey9"
        Me.lblKey9.Size = New System.Drawing.Size(39, 13)
        Me.lblKey9.TabIndex = 57
        Me.lblKey9.Text = "Label7"
        '
        'lblKey8
        '
        Me.lblKey8.AutoSize = True
        Me.lblKey8.Location = New System.Drawing.Point(48, 243)
        Me.lblKey8.Name = "lblKey8"
        Me.lblKey8.Size = New System.Drawing.Size(39, 13)
        Me.lblKey8.TabIndex = 56
        Me.lblKey8.Text = "Label6"
        '
        'lblKey7
        '
        Me.lblKey7.AutoSize = True
        Me.lblKey7.Location = New System.Drawing.Point(48, 210)
        Me.lblKey7.Name = "lblKey7"
        Me.lblKey7.Size = New System.Drawing.Size(39, 13)
        Me.lblKey7.TabIndex = 55
        Me.lblKey7.Text = "Label3"
        '
        'lblKey6
        '
        Me.lblKey6.AutoSize = True
        Me.lblKey6.Location = New System.Drawing.Point(48, 177)
        Me.lblKey6.Name = "lblKey6"
        Me.lblKey6.Size = New System.Drawing.Size(39, 13)
        Me.lblKey6.TabIndex = 54
        Me.lblKey6.Text = "Label2"
        '
        'btnEditZones
        '
        Me.btnEditZones.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEditZones.Location = New System.Drawing.Point(88, 620)
        Me.btnEditZones.Name = "btnEditZones"
        Me.btnEditZones.Size = New System.Drawing.Size(106, 26)
        Me.btnEditZones.TabIndex = 53
        Me.btnEditZones.Text = "Edit Zone Types"
        Me.btnEditZones.UseVisualStyleBackColor = True
        '
        'btnBaseProperties
        '
        Me.btnBaseProperties.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBaseProperties.Location = New System.Drawing.Point(200, 620)
        Me.btnBaseProperties.Name = "btnBaseProperties"
        Me.btnBaseProperties.Size = New System.Drawing.Size(104, 27)
        Me.btnBaseProperties.TabIndex = 52
        Me.btnBaseProperties.Text = "Base Properties"
        Me.btnBaseProperties.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 266)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(173, 13)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "Click zone above to edit properties."
        '
        'lblColor5
        '
        Me.lblColor5.AutoSize = True
        Me.lblColor5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor5.Location = New System.Drawing.Point(3, 141)
        Me.lblColor5.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor5.Name = "lblColor5"
        Me.lblColor5.Size = New System.Drawing.Size(39, 21)
        Me.lblColor5.TabIndex = 50
        Me.lblColor5.Text = "1"
        Me.lblColor5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor4
        '
        Me.lblColor4.AutoSize = True
        Me.lblColor4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor4.Location = New System.Drawing.Point(3, 108)
        Me.lblColor4.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor4.Name = "lblColor4"
        Me.lblColor4.Size = New System.Drawing.Size(39, 21)
        Me.lblColor4.TabIndex = 49
        Me.lblColor4.Text = "1"
        Me.lblColor4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor3
        '
        Me.lblColor3.AutoSize = True
        Me.lblColor3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor3.Location = New System.Drawing.Point(3, 75)
        Me.lblColor3.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor3.Name = "lblColor3"
        Me.lblColor3.Size = New System.Drawing.Size(39, 21)
        Me.lblColor3.TabIndex = 48
        Me.lblColor3.Text = "1"
        Me.lblColor3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor2
        '
        Me.lblColor2.AutoSize = True
        Me.lblColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor2.Location = New System.Drawing.Point(3, 42)
        Me.lblColor2.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor2.Name = "lblColor2"
        Me.lblColor2.Size = New System.Drawing.Size(39, 21)
        Me.lblColor2.TabIndex = 47
        Me.lblColor2.Text = "1"
        Me.lblColor2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor1
        '
        Me.lblColor1.AutoSize = True
        Me.lblColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor1.Location = New System.Drawing.Point(3, 9)
        Me.lblColor1.MinimumSize = New System.Drawing.Size(39, 21)
        Me.lblColor1.Name = "lblColor1"
        Me.lblColor1.Size = New System.Drawing.Size(39, 21)
        Me.lblColor1.TabIndex = 46
        Me.lblColor1.Text = "1"
        Me.lblColor1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblKey5
        '
        Me.lblKey5.AutoSize = True
        Me.lblKey5.Location = New System.Drawing.Point(48, 144)
        Me.lblKey5.Name = "lblKey5"
        Me.lblKey5.Size = New System.Drawing.Size(39, 13)
        Me.lblKey5.TabIndex = 45
        Me.lblKey5.Text = "Label7"
        '
        'lblKey4
        '
        Me.lblKey4.AutoSize = True
        Me.lblKey4.Location = New System.Drawing.Point(49, 111)
        Me.lblKey4.Name = "lblKey4"
        Me.lblKey4.Size = New System.Drawing.Size(39, 13)
        Me.lblKey4.TabIndex = 44
        Me.lblKey4.Text = "Label6"
        '
        'lblKey3
        '
        Me.lblKey3.AutoSize = True
        Me.lblKey3.Location = New System.Drawing.Point(48, 78)
        Me.lblKey3.Name = "lblKey3"
        Me.lblKey3.Size = New System.Drawing.Size(39, 13)
        Me.lblKey3.TabIndex = 43
        Me.lblKey3.Text = "Label3"
        '
        'lblKey2
        '
        Me.lblKey2.AutoSize = True
        Me.lblKey2.Location = New System.Drawing.Point(49, 45)
        Me.lblKey2.Name = "lblKey2"
        Me.lblKey2.Size = New System.Drawing.Size(39, 13)
        Me.lblKey2.TabIndex = 42
        Me.lblKey2.Text = "Label2"
        '
        'lblKey1
        '
        Me.lblKey1.AutoSize = True
        Me.lblKey1.Location = New System.Drawing.Point(49, 12)
        Me.lblKey1.Name = "lblKey1"
        Me.lblKey1.Size = New System.Drawing.Size(39, 13)
        Me.lblKey1.TabIndex = 41
        Me.lblKey1.Text = "Label1"
        '
        'lblZoneProperties
        '
        Me.lblZoneProperties.AutoSize = True
        Me.lblZoneProperties.BackColor = System.Drawing.SystemColors.Control
        Me.lblZoneProperties.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblZoneProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZoneProperties.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblZoneProperties.Location = New System.Drawing.Point(0, 0)
        Me.lblZoneProperties.MinimumSize = New System.Drawing.Size(547, 20)
        Me.lblZoneProperties.Name = "lblZoneProperties"
        Me.lblZoneProperties.Size = New System.Drawing.Size(547, 20)
        Me.lblZoneProperties.TabIndex = 41
        Me.lblZoneProperties.Text = "Zone 1 Properties: "
        Me.lblZoneProperties.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.PropertyGrid1)
        Me.Panel2.Controls.Add(Me.lblZoneProperties)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(616, 240)
        Me.Panel2.TabIndex = 41
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(7, 619)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 27)
        Me.btnHelp.TabIndex = 42
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Location = New System.Drawing.Point(7, 12)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tbDescription)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tbTemplateName)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(863, 600)
        Me.SplitContainer1.SplitterDistance = 239
        Me.SplitContainer1.TabIndex = 43
        '
        'Panel3
        '
        Me.Panel3.AutoScroll = True
        Me.Panel3.Controls.Add(Me.lblColor1)
        Me.Panel3.Controls.Add(Me.lblColor5)
        Me.Panel3.Controls.Add(Me.lblColor4)
        Me.Panel3.Controls.Add(Me.lblColor3)
        Me.Panel3.Controls.Add(Me.lblColor2)
        Me.Panel3.Controls.Add(Me.lblKey6)
        Me.Panel3.Controls.Add(Me.lblKey5)
        Me.Panel3.Controls.Add(Me.lblColor9)
        Me.Panel3.Controls.Add(Me.lblKey4)
        Me.Panel3.Controls.Add(Me.lblColor8)
        Me.Panel3.Controls.Add(Me.lblKey3)
        Me.Panel3.Controls.Add(Me.lblKey9)
        Me.Panel3.Controls.Add(Me.lblKey2)
        Me.Panel3.Controls.Add(Me.lblKey8)
        Me.Panel3.Controls.Add(Me.lblColor6)
        Me.Panel3.Controls.Add(Me.lblColor7)
        Me.Panel3.Controls.Add(Me.lblKey1)
        Me.Panel3.Controls.Add(Me.lblKey7)
        Me.Panel3.Location = New System.Drawing.Point(10, 286)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(220, 307)
        Me.Panel3.TabIndex = 63
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 118)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 62
        Me.Label2.Text = "Base Layout"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.pnlPreview)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer2.Size = New System.Drawing.Size(620, 600)
        Me.SplitContainer2.SplitterDistance = 352
        Me.SplitContainer2.TabIndex = 42
        '
        'pnlPreview
        '
        Me.pnlPreview.Location = New System.Drawing.Point(5, 3)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(604, 340)
        Me.pnlPreview.TabIndex = 36
        '
        'DialogLayoutEditor
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(884, 656)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.btnBaseProperties)
        Me.Controls.Add(Me.btnEditZones)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogLayoutEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DialogLayoutEditor"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbTemplateName As System.Windows.Forms.TextBox
    Friend WithEvents lblKey3 As System.Windows.Forms.Label
    Friend WithEvents lblKey2 As System.Windows.Forms.Label
    Friend WithEvents lblKey1 As System.Windows.Forms.Label
    Friend WithEvents lblKey5 As System.Windows.Forms.Label
    Friend WithEvents lblKey4 As System.Windows.Forms.Label
    Friend WithEvents lblZoneProperties As System.Windows.Forms.Label
    Friend WithEvents lblColor5 As System.Windows.Forms.Label
    Friend WithEvents lblColor4 As System.Windows.Forms.Label
    Friend WithEvents lblColor3 As System.Windows.Forms.Label
    Friend WithEvents lblColor2 As System.Windows.Forms.Label
    Friend WithEvents lblColor1 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnBaseProperties As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnEditZones As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents lblColor9 As System.Windows.Forms.Label
    Friend WithEvents lblColor8 As System.Windows.Forms.Label
    Friend WithEvents lblColor7 As System.Windows.Forms.Label
    Friend WithEvents lblColor6 As System.Windows.Forms.Label
    Friend WithEvents lblKey9 As System.Windows.Forms.Label
    Friend WithEvents lblKey8 As System.Windows.Forms.Label
    Friend WithEvents lblKey7 As System.Windows.Forms.Label
    Friend WithEvents lblKey6 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlPreview As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
End Class
