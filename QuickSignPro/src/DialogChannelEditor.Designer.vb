<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogChannelEditor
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.tbDescription = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbChannelName = New System.Windows.Forms.TextBox()
        Me.rbIsTuner = New System.Windows.Forms.RadioButton()
        Me.rbIsStream = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblStreamURL = New System.Windows.Forms.Label()
        Me.lblChannel = New System.Windows.Forms.Label()
        Me.tbChannel = New System.Windows.Forms.TextBox()
        Me.tbStreamURL = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(326, 295)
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
        'tbDescription
        '
        Me.tbDescription.Location = New System.Drawing.Point(30, 77)
        Me.tbDescription.Multiline = True
        Me.tbDescription.Name = "tbDescription"
        Me.tbDescription.Size = New System.Drawing.Size(270, 41)
        Me.tbDescription.TabIndex = 30
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(27, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Description"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Channel Name (Alias)"
        '
        'tbChannelName
        '
        Me.tbChannelName.Location = New System.Drawing.Point(30, 25)
        Me.tbChannelName.Name = "tbChannelName"
        Me.tbChannelName.Size = New System.Drawing.Size(270, 20)
        Me.tbChannelName.TabIndex = 27
        '
        'rbIsTuner
        '
        Me.rbIsTuner.AutoSize = True
        Me.rbIsTuner.Location = New System.Drawing.Point(18, 28)
        Me.rbIsTuner.Name = "rbIsTuner"
        Me.rbIsTuner.Size = New System.Drawing.Size(141, 17)
        Me.rbIsTuner.TabIndex = 31
        Me.rbIsTuner.TabStop = True
        Me.rbIsTuner.Text = "ATSC Tuner (TV station)"
        Me.rbIsTuner.UseVisualStyleBackColor = True
        '
        'rbIsStream
        '
        Me.rbIsStream.AutoSize = True
        Me.rbIsStream.Location = New System.Drawing.Point(192, 28)
        Me.rbIsStream.Name = "rbIsStream"
        Me.rbIsStream.Size = New System.Drawing.Size(89, 17)
        Me.rbIsStream.TabIndex = 32
        Me.rbIsStream.TabStop = True
        Me.rbIsStream.Text = "Stream (URL)"
        Me.rbIsStream.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbIsStream)
        Me.GroupBox1.Controls.Add(Me.rbIsTuner)
        Me.GroupBox1.Location = New System.Drawing.Point(30, 127)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(424, 62)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Channel Type"
        '
        'lblStreamURL
        '
        Me.lblStreamURL.AutoSize = True
        Me.lblStreamURL.Location = New System.Drawing.Point(27, 244)
        Me.lblStreamURL.Name = "lblStreamURL"
        Me.lblStreamURL.Size = New System.Drawing.Size(77, 13)
        Me.lblStreamURL.TabIndex = 37
        Me.lblStreamURL.Text = "URL of Stream"
        '
        'lblChannel
        '
        Me.lblChannel.AutoSize = True
        Me.lblChannel.Location = New System.Drawing.Point(27, 198)
        Me.lblChannel.Name = "lblChannel"
        Me.lblChannel.Size = New System.Drawing.Size(90, 13)
        Me.lblChannel.TabIndex = 36
        Me.lblChannel.Text = "Channel (ex 14-1)"
        '
        'tbChannel
        '
        Me.tbChannel.Location = New System.Drawing.Point(30, 214)
        Me.tbChannel.Name = "tbChannel"
        Me.tbChannel.Size = New System.Drawing.Size(100, 20)
        Me.tbChannel.TabIndex = 35
        '
        'tbStreamURL
        '
        Me.tbStreamURL.Location = New System.Drawing.Point(30, 260)
        Me.tbStreamURL.Name = "tbStreamURL"
        Me.tbStreamURL.Size = New System.Drawing.Size(424, 20)
        Me.tbStreamURL.TabIndex = 34
        '
        'DialogChannelEditor
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(484, 336)
        Me.Controls.Add(Me.lblChannel)
        Me.Controls.Add(Me.lblStreamURL)
        Me.Controls.Add(Me.tbChannel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.tbDescription)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbStreamURL)
        Me.Controls.Add(Me.tbChannelName)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogChannelEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Channel Editor"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents tbDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbChannelName As System.Windows.Forms.TextBox
    Friend WithEvents rbIsTuner As System.Windows.Forms.RadioButton
    Friend WithEvents rbIsStream As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblChannel As System.Windows.Forms.Label
    Friend WithEvents tbChannel As System.Windows.Forms.TextBox
    Friend WithEvents tbStreamURL As System.Windows.Forms.TextBox
    Friend WithEvents lblStreamURL As System.Windows.Forms.Label

End Class
