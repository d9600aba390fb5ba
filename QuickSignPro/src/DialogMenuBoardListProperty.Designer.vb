<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogMenuBoardListProperty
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbCol1R1TextAlign = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rb4Col = New System.Windows.Forms.RadioButton
        Me.rb3Col = New System.Windows.Forms.RadioButton
        Me.rb2Col = New System.Windows.Forms.RadioButton
        Me.rb1Col = New System.Windows.Forms.RadioButton
        Me.gboxCol1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbWidthCol1 = New System.Windows.Forms.TextBox
        Me.cbCol1FontWeight = New System.Windows.Forms.ComboBox
        Me.cbCol1FontStyle = New System.Windows.Forms.ComboBox
        Me.cbCol1FontFamily = New System.Windows.Forms.ComboBox
        Me.cbCol1TextAlign = New System.Windows.Forms.ComboBox
        Me.cbCol1R1FontWeight = New System.Windows.Forms.ComboBox
        Me.cbCol1R1FontStyle = New System.Windows.Forms.ComboBox
        Me.cbCol1R1FontFamily = New System.Windows.Forms.ComboBox
        Me.gboxCol2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbWidthCol2 = New System.Windows.Forms.TextBox
        Me.cbCol2FontWeight = New System.Windows.Forms.ComboBox
        Me.cbCol2FontStyle = New System.Windows.Forms.ComboBox
        Me.cbCol2FontFamily = New System.Windows.Forms.ComboBox
        Me.cbCol2TextAlign = New System.Windows.Forms.ComboBox
        Me.cbCol2R1FontWeight = New System.Windows.Forms.ComboBox
        Me.cbCol2R1FontStyle = New System.Windows.Forms.ComboBox
        Me.cbCol2R1FontFamily = New System.Windows.Forms.ComboBox
        Me.cbCol2R1TextAlign = New System.Windows.Forms.ComboBox
        Me.gboxCol3 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbWidthCol3 = New System.Windows.Forms.TextBox
        Me.cbCol3FontWeight = New System.Windows.Forms.ComboBox
        Me.cbCol3FontStyle = New System.Windows.Forms.ComboBox
        Me.cbCol3FontFamily = New System.Windows.Forms.ComboBox
        Me.cbCol3TextAlign = New System.Windows.Forms.ComboBox
        Me.cbCol3R1FontWeight = New System.Windows.Forms.ComboBox
        Me.cbCol3R1FontStyle = New System.Windows.Forms.ComboBox
        Me.cbCol3R1FontFamily = New System.Windows.Forms.ComboBox
        Me.cbCol3R1TextAlign = New System.Windows.Forms.ComboBox
        Me.gboxCol4 = New System.Windows.Forms.GroupBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.tbWidthCol4 = New System.Windows.Forms.TextBox
        Me.cbCol4FontWeight = New System.Windows.Forms.ComboBox
        Me.cbCol4FontStyle = New System.Windows.Forms.ComboBox
        Me.cbCol4FontFamily = New System.Windows.Forms.ComboBox
        Me.cbCol4TextAlign = New System.Windows.Forms.ComboBox
        Me.cbCol4R1FontWeight = New System.Windows.Forms.ComboBox
        Me.cbCol4R1FontStyle = New System.Windows.Forms.ComboBox
        Me.cbCol4R1FontFamily = New System.Windows.Forms.ComboBox
        Me.cbCol4R1TextAlign = New System.Windows.Forms.ComboBox
        Me.chkbRow1Same = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkbAutoWidth = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gboxCol1.SuspendLayout()
        Me.gboxCol2.SuspendLayout()
        Me.gboxCol3.SuspendLayout()
        Me.gboxCol4.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(615, 505)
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
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(48, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Row 1 Text Align"
        '
        'cbCol1R1TextAlign
        '
        Me.cbCol1R1TextAlign.FormattingEnabled = True
        Me.cbCol1R1TextAlign.Location = New System.Drawing.Point(6, 28)
        Me.cbCol1R1TextAlign.Name = "cbCol1R1TextAlign"
        Me.cbCol1R1TextAlign.Size = New System.Drawing.Size(128, 21)
        Me.cbCol1R1TextAlign.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(42, 139)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Row 1 Font Family"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(48, 178)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Row 1 Font Style"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(37, 217)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(99, 13)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Row 1 Font Weight"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 373)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(124, 13)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Other Rows Font Weight"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(23, 334)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(113, 13)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Other Rows Font Style"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(17, 295)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(119, 13)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Other Rows Font Family"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(23, 256)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(113, 13)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "Other Rows Text Align"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb4Col)
        Me.GroupBox1.Controls.Add(Me.rb3Col)
        Me.GroupBox1.Controls.Add(Me.rb2Col)
        Me.GroupBox1.Controls.Add(Me.rb1Col)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(146, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(195, 43)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Number of columns"
        '
        'rb4Col
        '
        Me.rb4Col.AutoSize = True
        Me.rb4Col.Location = New System.Drawing.Point(156, 20)
        Me.rb4Col.Name = "rb4Col"
        Me.rb4Col.Size = New System.Drawing.Size(31, 17)
        Me.rb4Col.TabIndex = 3
        Me.rb4Col.TabStop = True
        Me.rb4Col.Text = "4"
        Me.rb4Col.UseVisualStyleBackColor = True
        '
        'rb3Col
        '
        Me.rb3Col.AutoSize = True
        Me.rb3Col.Location = New System.Drawing.Point(109, 20)
        Me.rb3Col.Name = "rb3Col"
        Me.rb3Col.Size = New System.Drawing.Size(31, 17)
        Me.rb3Col.TabIndex = 2
        Me.rb3Col.TabStop = True
        Me.rb3Col.Text = "3"
        Me.rb3Col.UseVisualStyleBackColor = True
        '
        'rb2Col
        '
        Me.rb2Col.AutoSize = True
        Me.rb2Col.Location = New System.Drawing.Point(62, 20)
        Me.rb2Col.Name = "rb2Col"
        Me.rb2Col.Size = New System.Drawing.Size(31, 17)
        Me.rb2Col.TabIndex = 1
        Me.rb2Col.TabStop = True
        Me.rb2Col.Text = "2"
        Me.rb2Col.UseVisualStyleBackColor = True
        '
        'rb1Col
        '
        Me.rb1Col.AutoSize = True
        Me.rb1Col.Location = New System.Drawing.Point(15, 20)
        Me.rb1Col.Name = "rb1Col"
        Me.rb1Col.Size = New System.Drawing.Size(31, 17)
        Me.rb1Col.TabIndex = 0
        Me.rb1Col.TabStop = True
        Me.rb1Col.Text = "1"
        Me.rb1Col.UseVisualStyleBackColor = True
        '
        'gboxCol1
        '
        Me.gboxCol1.Controls.Add(Me.Label3)
        Me.gboxCol1.Controls.Add(Me.tbWidthCol1)
        Me.gboxCol1.Controls.Add(Me.cbCol1FontWeight)
        Me.gboxCol1.Controls.Add(Me.cbCol1FontStyle)
        Me.gboxCol1.Controls.Add(Me.cbCol1FontFamily)
        Me.gboxCol1.Controls.Add(Me.cbCol1TextAlign)
        Me.gboxCol1.Controls.Add(Me.cbCol1R1FontWeight)
        Me.gboxCol1.Controls.Add(Me.cbCol1R1FontStyle)
        Me.gboxCol1.Controls.Add(Me.cbCol1R1FontFamily)
        Me.gboxCol1.Controls.Add(Me.cbCol1R1TextAlign)
        Me.gboxCol1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gboxCol1.Location = New System.Drawing.Point(146, 69)
        Me.gboxCol1.Name = "gboxCol1"
        Me.gboxCol1.Size = New System.Drawing.Size(141, 377)
        Me.gboxCol1.TabIndex = 21
        Me.gboxCol1.TabStop = False
        Me.gboxCol1.Text = "Column 1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(61, 341)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(15, 13)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "%"
        '
        'tbWidthCol1
        '
        Me.tbWidthCol1.Location = New System.Drawing.Point(6, 338)
        Me.tbWidthCol1.Name = "tbWidthCol1"
        Me.tbWidthCol1.Size = New System.Drawing.Size(49, 20)
        Me.tbWidthCol1.TabIndex = 13
        '
        'cbCol1FontWeight
        '
        Me.cbCol1FontWeight.FormattingEnabled = True
        Me.cbCol1FontWeight.Location = New System.Drawing.Point(6, 301)
        Me.cbCol1FontWeight.Name = "cbCol1FontWeight"
        Me.cbCol1FontWeight.Size = New System.Drawing.Size(128, 21)
        Me.cbCol1FontWeight.TabIndex = 12
        '
        'cbCol1FontStyle
        '
        Me.cbCol1FontStyle.FormattingEnabled = True
        Me.cbCol1FontStyle.Location = New System.Drawing.Point(6, 262)
        Me.cbCol1FontStyle.Name = "cbCol1FontStyle"
        Me.cbCol1FontStyle.Size = New System.Drawing.Size(128, 21)
        Me.cbCol1FontStyle.TabIndex = 11
        '
        'cbCol1FontFamily
        '
        Me.cbCol1FontFamily.FormattingEnabled = True
        Me.cbCol1FontFamily.Location = New System.Drawing.Point(6, 223)
        Me.cbCol1FontFamily.Name = "cbCol1FontFamily"
        Me.cbCol1FontFamily.Size = New System.Drawing.Size(128, 21)
        Me.cbCol1FontFamily.TabIndex = 10
        '
        'cbCol1TextAlign
        '
        Me.cbCol1TextAlign.FormattingEnabled = True
        Me.cbCol1TextAlign.Location = New System.Drawing.Point(6, 184)
        Me.cbCol1TextAlign.Name = "cbCol1TextAlign"
        Me.cbCol1TextAlign.Size = New System.Drawing.Size(128, 21)
        Me.cbCol1TextAlign.TabIndex = 9
        '
        'cbCol1R1FontWeight
        '
        Me.cbCol1R1FontWeight.FormattingEnabled = True
        Me.cbCol1R1FontWeight.Location = New System.Drawing.Point(6, 145)
        Me.cbCol1R1FontWeight.Name = "cbCol1R1FontWeight"
        Me.cbCol1R1FontWeight.Size = New System.Drawing.Size(128, 21)
        Me.cbCol1R1FontWeight.TabIndex = 8
        '
        'cbCol1R1FontStyle
        '
        Me.cbCol1R1FontStyle.FormattingEnabled = True
        Me.cbCol1R1FontStyle.Location = New System.Drawing.Point(6, 106)
        Me.cbCol1R1FontStyle.Name = "cbCol1R1FontStyle"
        Me.cbCol1R1FontStyle.Size = New System.Drawing.Size(128, 21)
        Me.cbCol1R1FontStyle.TabIndex = 7
        '
        'cbCol1R1FontFamily
        '
        Me.cbCol1R1FontFamily.FormattingEnabled = True
        Me.cbCol1R1FontFamily.Location = New System.Drawing.Point(6, 67)
        Me.cbCol1R1FontFamily.Name = "cbCol1R1FontFamily"
        Me.cbCol1R1FontFamily.Size = New System.Drawing.Size(128, 21)
        Me.cbCol1R1FontFamily.TabIndex = 6
        '
        'gboxCol2
        '
        Me.gboxCol2.Controls.Add(Me.Label4)
        Me.gboxCol2.Controls.Add(Me.tbWidthCol2)
        Me.gboxCol2.Controls.Add(Me.cbCol2FontWeight)
        Me.gboxCol2.Controls.Add(Me.cbCol2FontStyle)
        Me.gboxCol2.Controls.Add(Me.cbCol2FontFamily)
        Me.gboxCol2.Controls.Add(Me.cbCol2TextAlign)
        Me.gboxCol2.Controls.Add(Me.cbCol2R1FontWeight)
        Me.gboxCol2.Controls.Add(Me.cbCol2R1FontStyle)
        Me.gboxCol2.Controls.Add(Me.cbCol2R1FontFamily)
        Me.gboxCol2.Controls.Add(Me.cbCol2R1TextAlign)
        Me.gboxCol2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gboxCol2.Location = New System.Drawing.Point(306, 69)
        Me.gboxCol2.Name = "gboxCol2"
        Me.gboxCol2.Size = New System.Drawing.Size(141, 377)
        Me.gboxCol2.TabIndex = 22
        Me.gboxCol2.TabStop = False
        Me.gboxCol2.Text = "Column 2"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(61, 341)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(15, 13)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "%"
        '
        'tbWidthCol2
        '
        Me.tbWidthCol2.Location = New System.Drawing.Point(6, 338)
        Me.tbWidthCol2.Name = "tbWidthCol2"
        Me.tbWidthCol2.Size = New System.Drawing.Size(49, 20)
        Me.tbWidthCol2.TabIndex = 14
        '
        'cbCol2FontWeight
        '
        Me.cbCol2FontWeight.FormattingEnabled = True
        Me.cbCol2FontWeight.Location = New System.Drawing.Point(6, 301)
        Me.cbCol2FontWeight.Name = "cbCol2FontWeight"
        Me.cbCol2FontWeight.Size = New System.Drawing.Size(128, 21)
        Me.cbCol2FontWeight.TabIndex = 12
        '
        'cbCol2FontStyle
        '
        Me.cbCol2FontStyle.FormattingEnabled = True
        Me.cbCol2FontStyle.Location = New System.Drawing.Point(6, 262)
        Me.cbCol2FontStyle.Name = "cbCol2FontStyle"
        Me.cbCol2FontStyle.Size = New System.Drawing.Size(128, 21)
        Me.cbCol2FontStyle.TabIndex = 11
        '
        'cbCol2FontFamily
        '
        Me.cbCol2FontFamily.FormattingEnabled = True
        Me.cbCol2FontFamily.Location = New System.Drawing.Point(6, 223)
        Me.cbCol2FontFamily.Name = "cbCol2FontFamily"
        Me.cbCol2FontFamily.Size = New System.Drawing.Size(128, 21)
        Me.cbCol2FontFamily.TabIndex = 10
        '
        'cbCol2TextAlign
        '
        Me.cbCol2TextAlign.FormattingEnabled = True
        Me.cbCol2TextAlign.Location = New System.Drawing.Point(6, 184)
        Me.cbCol2TextAlign.Name = "cbCol2TextAlign"
        Me.cbCol2TextAlign.Size = New System.Drawing.Size(128, 21)
        Me.cbCol2TextAlign.TabIndex = 9
        '
        'cbCol2R1FontWeight
        '
        Me.cbCol2R1FontWeight.FormattingEnabled = True
        Me.cbCol2R1FontWeight.Location = New System.Drawing.Point(6, 145)
        Me.cbCol2R1FontWeight.Name = "cbCol2R1FontWeight"
        Me.cbCol2R1FontWeight.Size = New System.Drawing.Size(128, 21)
        Me.cbCol2R1FontWeight.TabIndex = 8
        '
        'cbCol2R1FontStyle
        '
        Me.cbCol2R1FontStyle.FormattingEnabled = True
        Me.cbCol2R1FontStyle.Location = New System.Drawing.Point(6, 106)
        Me.cbCol2R1FontStyle.Name = "cbCol2R1FontStyle"
        Me.cbCol2R1FontStyle.Size = New System.Drawing.Size(128, 21)
        Me.cbCol2R1FontStyle.TabIndex = 7
        '
        'cbCol2R1FontFamily
        '
        Me.cbCol2R1FontFamily.FormattingEnabled = True
        Me.cbCol2R1FontFamily.Location = New System.Drawing.Point(6, 67)
        Me.cbCol2R1FontFamily.Name = "cbCol2R1FontFamily"
        Me.cbCol2R1FontFamily.Size = New System.Drawing.Size(128, 21)
        Me.cbCol2R1FontFamily.TabIndex = 6
        '
        'cbCol2R1TextAlign
        '
        Me.cbCol2R1TextAlign.FormattingEnabled = True
        Me.cbCol2R1TextAlign.Location = New System.Drawing.Point(6, 28)
        Me.cbCol2R1TextAlign.Name = "cbCol2R1TextAlign"
        Me.cbCol2R1TextAlign.Size = New System.Drawing.Size(128, 21)
        Me.cbCol2R1TextAlign.TabIndex = 5
        '
        'gboxCol3
        '
        Me.gboxCol3.Controls.Add(Me.Label5)
        Me.gboxCol3.Controls.Add(Me.tbWidthCol3)
        Me.gboxCol3.Controls.Add(Me.cbCol3FontWeight)
        Me.gboxCol3.Controls.Add(Me.cbCol3FontStyle)
        Me.gboxCol3.Controls.Add(Me.cbCol3FontFamily)
        Me.gboxCol3.Controls.Add(Me.cbCol3TextAlign)
        Me.gboxCol3.Controls.Add(Me.cbCol3R1FontWeight)
        Me.gboxCol3.Controls.Add(Me.cbCol3R1FontStyle)
        Me.gboxCol3.Controls.Add(Me.cbCol3R1FontFamily)
        Me.gboxCol3.Controls.Add(Me.cbCol3R1TextAlign)
        Me.gboxCol3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gboxCol3.Location = New System.Drawing.Point(462, 69)
        Me.gboxCol3.Name = "gboxCol3"
        Me.gboxCol3.Size = New System.Drawing.Size(141, 377)
        Me.gboxCol3.TabIndex = 22
        Me.gboxCol3.TabStop = False
        Me.gboxCol3.Text = "Column 3"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(61, 341)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(15, 13)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "%"
        '
        'tbWidthCol3
        '
        Me.tbWidthCol3.Location = New System.Drawing.Point(6, 338)
        Me.tbWidthCol3.Name = "tbWidthCol3"
        Me.tbWidthCol3.Size = New System.Drawing.Size(49, 20)
        Me.tbWidthCol3.TabIndex = 15
        '
        'cbCol3FontWeight
        '
        Me.cbCol3FontWeight.FormattingEnabled = True
        Me.cbCol3FontWeight.Location = New System.Drawing.Point(6, 301)
        Me.cbCol3FontWeight.Name = "cbCol3FontWeight"
        Me.cbCol3FontWeight.Size = New System.Drawing.Size(128, 21)
        Me.cbCol3FontWeight.TabIndex = 12
        '
        'cbCol3FontStyle
        '
        Me.cbCol3FontStyle.FormattingEnabled = True
        Me.cbCol3FontStyle.Location = New System.Drawing.Point(6, 262)
        Me.cbCol3FontStyle.Name = "cbCol3FontStyle"
        Me.cbCol3FontStyle.Size = New System.Drawing.Size(128, 21)
        Me.cbCol3FontStyle.TabIndex = 11
        '
        'cbCol3FontFamily
        '
        Me.cbCol3FontFamily.FormattingEnabled = True
        Me.cbCol3FontFamily.Location = New System.Drawing.Point(6, 223)
        Me.cbCol3FontFamily.Name = "cbCol3FontFamily"
        Me.cbCol3FontFamily.Size = New System.Drawing.Size(128, 21)
        Me.cbCol3FontFamily.TabIndex = 10
        '
        'cbCol3TextAlign
        '
        Me.cbCol3TextAlign.FormattingEnabled = True
        Me.cbCol3TextAlign.Location = New System.Drawing.Point(6, 184)
        Me.cbCol3TextAlign.Name = "cbCol3TextAlign"
        Me.cbCol3TextAlign.Size = New System.Drawing.Size(128, 21)
        Me.cbCol3TextAlign.TabIndex = 9
        '
        'cbCol3R1FontWeight
        '
        Me.cbCol3R1FontWeight.FormattingEnabled = True
        Me.cbCol3R1FontWeight.Location = New System.Drawing.Point(6, 145)
        Me.cbCol3R1FontWeight.Name = "cbCol3R1FontWeight"
        Me.cbCol3R1FontWeight.Size = New System.Drawing.Size(128, 21)
        Me.cbCol3R1FontWeight.TabIndex = 8
        '
        'cbCol3R1FontStyle
        '
        Me.cbCol3R1FontStyle.FormattingEnabled = True
        Me.cbCol3R1FontStyle.Location = New System.Drawing.Point(6, 106)
        Me.cbCol3R1FontStyle.Name = "cbCol3R1FontStyle"
        Me.cbCol3R1FontStyle.Size = New System.Drawing.Size(128, 21)
        Me.cbCol3R1FontStyle.TabIndex = 7
        '
        'cbCol3R1FontFamily
        '
        Me.cbCol3R1FontFamily.FormattingEnabled = True
        Me.cbCol3R1FontFamily.Location = New System.Drawing.Point(6, 67)
        Me.cbCol3R1FontFamily.Name = "cbCol3R1FontFamily"
        Me.cbCol3R1FontFamily.Size = New System.Drawing.Size(128, 21)
        Me.cbCol3R1FontFamily.TabIndex = 6
        '
        'cbCol3R1TextAlign
        '
        Me.cbCol3R1TextAlign.FormattingEnabled = True
        Me.cbCol3R1TextAlign.Location = New System.Drawing.Point(6, 28)
        Me.cbCol3R1TextAlign.Name = "cbCol3R1TextAlign"
        Me.cbCol3R1TextAlign.Size = New System.Drawing.Size(128, 21)
        Me.cbCol3R1TextAlign.TabIndex = 5
        '
        'gboxCol4
        '
        Me.gboxCol4.Controls.Add(Me.Label13)
        Me.gboxCol4.Controls.Add(Me.tbWidthCol4)
        Me.gboxCol4.Controls.Add(Me.cbCol4FontWeight)
        Me.gboxCol4.Controls.Add(Me.cbCol4FontStyle)
        Me.gboxCol4.Controls.Add(Me.cbCol4FontFamily)
        Me.gboxCol4.Controls.Add(Me.cbCol4TextAlign)
        Me.gboxCol4.Controls.Add(Me.cbCol4R1FontWeight)
        Me.gboxCol4.Controls.Add(Me.cbCol4R1FontStyle)
        Me.gboxCol4.Controls.Add(Me.cbCol4R1FontFamily)
        Me.gboxCol4.Controls.Add(Me.cbCol4R1TextAlign)
        Me.gboxCol4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gboxCol4.Location = New System.Drawing.Point(618, 69)
        Me.gboxCol4.Name = "gboxCol4"
        Me.gboxCol4.Size = New System.Drawing.Size(141, 377)
        Me.gboxCol4.TabIndex = 22
        Me.gboxCol4.TabStop = False
        Me.gboxCol4.Text = "Column 4"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(61, 341)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(15, 13)
        Me.Label13.TabIndex = 27
        Me.Label13.Text = "%"
        '
        'tbWidthCol4
        '
        Me.tbWidthCol4.Location = New System.Drawing.Point(6, 338)
        Me.tbWidthCol4.Name = "tbWidthCol4"
        Me.tbWidthCol4.Size = New System.Drawing.Size(49, 20)
        Me.tbWidthCol4.TabIndex = 16
        '
        'cbCol4FontWeight
        '
        Me.cbCol4FontWeight.FormattingEnabled = True
        Me.cbCol4FontWeight.Location = New System.Drawing.Point(6, 301)
        Me.cbCol4FontWeight.Name = "cbCol4FontWeight"
        Me.cbCol4FontWeight.Size = New System.Drawing.Size(128, 21)
        Me.cbCol4FontWeight.TabIndex = 12
        '
        'cbCol4FontStyle
        '
        Me.cbCol4FontStyle.FormattingEnabled = True
        Me.cbCol4FontStyle.Location = New System.Drawing.Point(6, 262)
        Me.cbCol4FontStyle.Name = "cbCol4FontStyle"
        Me.cbCol4FontStyle.Size = New System.Drawing.Size(128, 21)
        Me.cbCol4FontStyle.TabIndex = 11
        '
        'cbCol4FontFamily
        '
        Me.cbCol4FontFamily.FormattingEnabled = True
        Me.cbCol4FontFamily.Location = New System.Drawing.Point(6, 223)
        Me.cbCol4FontFamily.Name = "cbCol4FontFamily"
        Me.cbCol4FontFamily.Size = New System.Drawing.Size(128, 21)
        Me.cbCol4FontFamily.TabIndex = 10
        '
        'cbCol4TextAlign
        '
        Me.cbCol4TextAlign.FormattingEnabled = True
        Me.cbCol4TextAlign.Location = New System.Drawing.Point(6, 184)
        Me.cbCol4TextAlign.Name = "cbCol4TextAlign"
        Me.cbCol4TextAlign.Size = New System.Drawing.Size(128, 21)
        Me.cbCol4TextAlign.TabIndex = 9
        '
        'cbCol4R1FontWeight
        '
        Me.cbCol4R1FontWeight.FormattingEnabled = True
        Me.cbCol4R1FontWeight.Location = New System.Drawing.Point(6, 145)
        Me.cbCol4R1FontWeight.Name = "cbCol4R1FontWeight"
        Me.cbCol4R1FontWeight.Size = New System.Drawing.Size(128, 21)
        Me.cbCol4R1FontWeight.TabIndex = 8
        '
        'cbCol4R1FontStyle
        '
        Me.cbCol4R1FontStyle.FormattingEnabled = True
        Me.cbCol4R1FontStyle.Location = New System.Drawing.Point(6, 106)
        Me.cbCol4R1FontStyle.Name = "cbCol4R1FontStyle"
        Me.cbCol4R1FontStyle.Size = New System.Drawing.Size(128, 21)
        Me.cbCol4R1FontStyle.TabIndex = 7
        '
        'cbCol4R1FontFamily
        '
        Me.cbCol4R1FontFamily.FormattingEnabled = True
        Me.cbCol4R1FontFamily.Location = New System.Drawing.Point(6, 67)
        Me.cbCol4R1FontFamily.Name = "cbCol4R1FontFamily"
        Me.cbCol4R1FontFamily.Size = New System.Drawing.Size(128, 21)
        Me.cbCol4R1FontFamily.TabIndex = 6
        '
        'cbCol4R1TextAlign
        '
        Me.cbCol4R1TextAlign.FormattingEnabled = True
        Me.cbCol4R1TextAlign.Location = New System.Drawing.Point(6, 28)
        Me.cbCol4R1TextAlign.Name = "cbCol4R1TextAlign"
        Me.cbCol4R1TextAlign.Size = New System.Drawing.Size(128, 21)
        Me.cbCol4R1TextAlign.TabIndex = 5
        '
        'chkbRow1Same
        '
        Me.chkbRow1Same.AutoSize = True
        Me.chkbRow1Same.Location = New System.Drawing.Point(152, 467)
        Me.chkbRow1Same.Name = "chkbRow1Same"
        Me.chkbRow1Same.Size = New System.Drawing.Size(151, 17)
        Me.chkbRow1Same.TabIndex = 23
        Me.chkbRow1Same.Text = "Row 1 same as other rows"
        Me.chkbRow1Same.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(37, 410)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Width Percentage"
        '
        'chkbAutoWidth
        '
        Me.chkbAutoWidth.AutoSize = True
        Me.chkbAutoWidth.Location = New System.Drawing.Point(152, 490)
        Me.chkbAutoWidth.Name = "chkbAutoWidth"
        Me.chkbAutoWidth.Size = New System.Drawing.Size(79, 17)
        Me.chkbAutoWidth.TabIndex = 25
        Me.chkbAutoWidth.Text = "Auto Width"
        Me.chkbAutoWidth.UseVisualStyleBackColor = True
        '
        'DialogMenuBoardListProperty
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(773, 546)
        Me.Controls.Add(Me.chkbAutoWidth)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkbRow1Same)
        Me.Controls.Add(Me.gboxCol4)
        Me.Controls.Add(Me.gboxCol3)
        Me.Controls.Add(Me.gboxCol2)
        Me.Controls.Add(Me.gboxCol1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogMenuBoardListProperty"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Menu List Text/Column Properties"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gboxCol1.ResumeLayout(False)
        Me.gboxCol1.PerformLayout()
        Me.gboxCol2.ResumeLayout(False)
        Me.gboxCol2.PerformLayout()
        Me.gboxCol3.ResumeLayout(False)
        Me.gboxCol3.PerformLayout()
        Me.gboxCol4.ResumeLayout(False)
        Me.gboxCol4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbCol1R1TextAlign As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rb4Col As System.Windows.Forms.RadioButton
    Friend WithEvents rb3Col As System.Windows.Forms.RadioButton
    Friend WithEvents rb2Col As System.Windows.Forms.RadioButton
    Friend WithEvents rb1Col As System.Windows.Forms.RadioButton
    Friend WithEvents gboxCol1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbCol1FontWeight As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol1FontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol1FontFamily As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol1TextAlign As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol1R1FontWeight As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol1R1FontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol1R1FontFamily As System.Windows.Forms.ComboBox
    Friend WithEvents gboxCol2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbCol2FontWeight As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol2FontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol2FontFamily As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol2TextAlign As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol2R1FontWeight As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol2R1FontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol2R1FontFamily As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol2R1TextAlign As System.Windows.Forms.ComboBox
    Friend WithEvents gboxCol3 As System.Windows.Forms.GroupBox
    Friend WithEvents cbCol3FontWeight As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol3FontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol3FontFamily As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol3TextAlign As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol3R1FontWeight As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol3R1FontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol3R1FontFamily As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol3R1TextAlign As System.Windows.Forms.ComboBox
    Friend WithEvents gboxCol4 As System.Windows.Forms.GroupBox
    Friend WithEvents cbCol4FontWeight As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol4FontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol4FontFamily As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol4TextAlign As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol4R1FontWeight As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol4R1FontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol4R1FontFamily As System.Windows.Forms.ComboBox
    Friend WithEvents cbCol4R1TextAlign As System.Windows.Forms.ComboBox
    Friend WithEvents chkbRow1Same As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbWidthCol1 As System.Windows.Forms.TextBox
    Friend WithEvents tbWidthCol2 As System.Windows.Forms.TextBox
    Friend WithEvents tbWidthCol3 As System.Windows.Forms.TextBox
    Friend WithEvents tbWidthCol4 As System.Windows.Forms.TextBox
    Friend WithEvents chkbAutoWidth As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label

End Class
