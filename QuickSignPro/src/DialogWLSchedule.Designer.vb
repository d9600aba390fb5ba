<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogWLSchedule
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
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpStartTime = New System.Windows.Forms.DateTimePicker()
        Me.dtpStopDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpStopTime = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.bntStartofDay = New System.Windows.Forms.Button()
        Me.btnEndOfDay = New System.Windows.Forms.Button()
        Me.cbPlaylistName = New System.Windows.Forms.ComboBox()
        Me.cbLayoutName = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btn1Week = New System.Windows.Forms.Button()
        Me.btnEndOfMonth = New System.Windows.Forms.Button()
        Me.btn1Month = New System.Windows.Forms.Button()
        Me.gbDailySchedule = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnClearSaturday = New System.Windows.Forms.Button()
        Me.btnClearFriday = New System.Windows.Forms.Button()
        Me.btnClearThursday = New System.Windows.Forms.Button()
        Me.btnClearWednesday = New System.Windows.Forms.Button()
        Me.btnClearTuesday = New System.Windows.Forms.Button()
        Me.btnClearMonday = New System.Windows.Forms.Button()
        Me.btnClearSunday = New System.Windows.Forms.Button()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.lblStopTime = New System.Windows.Forms.Label()
        Me.lblStartTime = New System.Windows.Forms.Label()
        Me.btnAddStop = New System.Windows.Forms.Button()
        Me.TrackBar2 = New System.Windows.Forms.TrackBar()
        Me.btnAddStart = New System.Windows.Forms.Button()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.chkbSaturday = New System.Windows.Forms.CheckBox()
        Me.chkbFriday = New System.Windows.Forms.CheckBox()
        Me.chkbThursday = New System.Windows.Forms.CheckBox()
        Me.chkbWednesday = New System.Windows.Forms.CheckBox()
        Me.chkbTuesday = New System.Windows.Forms.CheckBox()
        Me.chkbMonday = New System.Windows.Forms.CheckBox()
        Me.chkbSunday = New System.Windows.Forms.CheckBox()
        Me.tbSaturday = New System.Windows.Forms.TextBox()
        Me.tbFriday = New System.Windows.Forms.TextBox()
        Me.tbThursday = New System.Windows.Forms.TextBox()
        Me.tbWednesday = New System.Windows.Forms.TextBox()
        Me.tbTuesday = New System.Windows.Forms.TextBox()
        Me.tbMonday = New System.Windows.Forms.TextBox()
        Me.tbSunday = New System.Windows.Forms.TextBox()
        Me.btnAllWeek = New System.Windows.Forms.Button()
        Me.btn8To5 = New System.Windows.Forms.Button()
        Me.btnAllDay = New System.Windows.Forms.Button()
        Me.btnWeekEnds = New System.Windows.Forms.Button()
        Me.btnWeekDays = New System.Windows.Forms.Button()
        Me.chkbEnableDaily = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gbDailySchedule.SuspendLayout()
        CType(Me.TrackBar2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(767, 635)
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
        'dtpStartDate
        '
        Me.dtpStartDate.Location = New System.Drawing.Point(26, 92)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpStartDate.TabIndex = 1
        '
        'dtpStartTime
        '
        Me.dtpStartTime.CustomFormat = "hh:mm tt"
        Me.dtpStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartTime.Location = New System.Drawing.Point(250, 92)
        Me.dtpStartTime.Name = "dtpStartTime"
        Me.dtpStartTime.ShowUpDown = True
        Me.dtpStartTime.Size = New System.Drawing.Size(107, 20)
        Me.dtpStartTime.TabIndex = 2
        '
        'dtpStopDate
        '
        Me.dtpStopDate.Location = New System.Drawing.Point(26, 143)
        Me.dtpStopDate.Name = "dtpStopDate"
        Me.dtpStopDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpStopDate.TabIndex = 3
        '
        'dtpStopTime
        '
        Me.dtpStopTime.CustomFormat = "hh:mm tt"
        Me.dtpStopTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStopTime.Location = New System.Drawing.Point(250, 143)
        Me.dtpStopTime.Name = "dtpStopTime"
        Me.dtpStopTime.ShowUpDown = True
        Me.dtpStopTime.Size = New System.Drawing.Size(107, 20)
        Me.dtpStopTime.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(455, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Set start/stop points on each day in form: <start or stop>,time (examples: start," & _
            "8:00a stop,5:15p)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Start Date and Time"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(26, 127)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(102, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "Stop Date and Time"
        '
        'bntStartofDay
        '
        Me.bntStartofDay.Location = New System.Drawing.Point(379, 91)
        Me.bntStartofDay.Name = "bntStartofDay"
        Me.bntStartofDay.Size = New System.Drawing.Size(83, 23)
        Me.bntStartofDay.TabIndex = 28
        Me.bntStartofDay.Text = "Start of Day"
        Me.bntStartofDay.UseVisualStyleBackColor = True
        '
        'btnEndOfDay
        '
        Me.btnEndOfDay.Location = New System.Drawing.Point(379, 142)
        Me.btnEndOfDay.Name = "btnEndOfDay"
        Me.btnEndOfDay.Size = New System.Drawing.Size(83, 23)
        Me.btnEndOfDay.TabIndex = 29
        Me.btnEndOfDay.Text = "End of Day"
        Me.btnEndOfDay.UseVisualStyleBackColor = True
        '
        'cbPlaylistName
        '
        Me.cbPlaylistName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlaylistName.FormattingEnabled = True
        Me.cbPlaylistName.Location = New System.Drawing.Point(24, 44)
        Me.cbPlaylistName.Name = "cbPlaylistName"
        Me.cbPlaylistName.Size = New System.Drawing.Size(332, 21)
        Me.cbPlaylistName.TabIndex = 30
        '
        'cbLayoutName
        '
        Me.cbLayoutName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLayoutName.FormattingEnabled = True
        Me.cbLayoutName.Location = New System.Drawing.Point(425, 44)
        Me.cbLayoutName.Name = "cbLayoutName"
        Me.cbLayoutName.Size = New System.Drawing.Size(332, 21)
        Me.cbLayoutName.TabIndex = 31
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Playlist Name"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(422, 28)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 13)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "Layout Name"
        '
        'btn1Week
        '
        Me.btn1Week.Location = New System.Drawing.Point(513, 142)
        Me.btn1Week.Name = "btn1Week"
        Me.btn1Week.Size = New System.Drawing.Size(75, 23)
        Me.btn1Week.TabIndex = 34
        Me.btn1Week.Text = "+ 1 Week"
        Me.btn1Week.UseVisualStyleBackColor = True
        '
        'btnEndOfMonth
        '
        Me.btnEndOfMonth.Location = New System.Drawing.Point(703, 142)
        Me.btnEndOfMonth.Name = "btnEndOfMonth"
        Me.btnEndOfMonth.Size = New System.Drawing.Size(117, 23)
        Me.btnEndOfMonth.TabIndex = 35
        Me.btnEndOfMonth.Text = "End of Month"
        Me.btnEndOfMonth.UseVisualStyleBackColor = True
        '
        'btn1Month
        '
        Me.btn1Month.Location = New System.Drawing.Point(608, 142)
        Me.btn1Month.Name = "btn1Month"
        Me.btn1Month.Size = New System.Drawing.Size(75, 23)
        Me.btn1Month.TabIndex = 36
        Me.btn1Month.Text = "+ 30 Days"
        Me.btn1Month.UseVisualStyleBackColor = True
        '
        'gbDailySchedule
        '
        Me.gbDailySchedule.Controls.Add(Me.Label7)
        Me.gbDailySchedule.Controls.Add(Me.btnClearSaturday)
        Me.gbDailySchedule.Controls.Add(Me.btnClearFriday)
        Me.gbDailySchedule.Controls.Add(Me.btnClearThursday)
        Me.gbDailySchedule.Controls.Add(Me.btnClearWednesday)
        Me.gbDailySchedule.Controls.Add(Me.btnClearTuesday)
        Me.gbDailySchedule.Controls.Add(Me.btnClearMonday)
        Me.gbDailySchedule.Controls.Add(Me.btnClearSunday)
        Me.gbDailySchedule.Controls.Add(Me.btnClearAll)
        Me.gbDailySchedule.Controls.Add(Me.lblStopTime)
        Me.gbDailySchedule.Controls.Add(Me.lblStartTime)
        Me.gbDailySchedule.Controls.Add(Me.btnAddStop)
        Me.gbDailySchedule.Controls.Add(Me.TrackBar2)
        Me.gbDailySchedule.Controls.Add(Me.btnAddStart)
        Me.gbDailySchedule.Controls.Add(Me.TrackBar1)
        Me.gbDailySchedule.Controls.Add(Me.chkbSaturday)
        Me.gbDailySchedule.Controls.Add(Me.chkbFriday)
        Me.gbDailySchedule.Controls.Add(Me.chkbThursday)
        Me.gbDailySchedule.Controls.Add(Me.chkbWednesday)
        Me.gbDailySchedule.Controls.Add(Me.chkbTuesday)
        Me.gbDailySchedule.Controls.Add(Me.chkbMonday)
        Me.gbDailySchedule.Controls.Add(Me.chkbSunday)
        Me.gbDailySchedule.Controls.Add(Me.tbSaturday)
        Me.gbDailySchedule.Controls.Add(Me.tbFriday)
        Me.gbDailySchedule.Controls.Add(Me.tbThursday)
        Me.gbDailySchedule.Controls.Add(Me.tbWednesday)
        Me.gbDailySchedule.Controls.Add(Me.tbTuesday)
        Me.gbDailySchedule.Controls.Add(Me.tbMonday)
        Me.gbDailySchedule.Controls.Add(Me.tbSunday)
        Me.gbDailySchedule.Controls.Add(Me.btnAllWeek)
        Me.gbDailySchedule.Controls.Add(Me.btn8To5)
        Me.gbDailySchedule.Controls.Add(Me.btnAllDay)
        Me.gbDailySchedule.Controls.Add(Me.btnWeekEnds)
        Me.gbDailySchedule.Controls.Add(Me.btnWeekDays)
        Me.gbDailySchedule.Controls.Add(Me.Label1)
        Me.gbDailySchedule.Location = New System.Drawing.Point(25, 228)
        Me.gbDailySchedule.Name = "gbDailySchedule"
        Me.gbDailySchedule.Size = New System.Drawing.Size(888, 401)
        Me.gbDailySchedule.TabIndex = 37
        Me.gbDailySchedule.TabStop = False
        Me.gbDailySchedule.Text = "Daily Schedule"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(531, 70)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(217, 13)
        Me.Label7.TabIndex = 60
        Me.Label7.Text = "28 total time changes is maximum (4 per day)"
        '
        'btnClearSaturday
        '
        Me.btnClearSaturday.Location = New System.Drawing.Point(775, 239)
        Me.btnClearSaturday.Name = "btnClearSaturday"
        Me.btnClearSaturday.Size = New System.Drawing.Size(59, 23)
        Me.btnClearSaturday.TabIndex = 59
        Me.btnClearSaturday.Text = "Clear"
        Me.btnClearSaturday.UseVisualStyleBackColor = True
        '
        'btnClearFriday
        '
        Me.btnClearFriday.Location = New System.Drawing.Point(653, 239)
        Me.btnClearFriday.Name = "btnClearFriday"
        Me.btnClearFriday.Size = New System.Drawing.Size(59, 23)
        Me.btnClearFriday.TabIndex = 58
        Me.btnClearFriday.Text = "Clear"
        Me.btnClearFriday.UseVisualStyleBackColor = True
        '
        'btnClearThursday
        '
        Me.btnClearThursday.Location = New System.Drawing.Point(531, 239)
        Me.btnClearThursday.Name = "btnClearThursday"
        Me.btnClearThursday.Size = New System.Drawing.Size(59, 23)
        Me.btnClearThursday.TabIndex = 57
        Me.btnClearThursday.Text = "Clear"
        Me.btnClearThursday.UseVisualStyleBackColor = True
        '
        'btnClearWednesday
        '
        Me.btnClearWednesday.Location = New System.Drawing.Point(409, 239)
        Me.btnClearWednesday.Name = "btnClearWednesday"
        Me.btnClearWednesday.Size = New System.Drawing.Size(59, 23)
        Me.btnClearWednesday.TabIndex = 56
        Me.btnClearWednesday.Text = "Clear"
        Me.btnClearWednesday.UseVisualStyleBackColor = True
        '
        'btnClearTuesday
        '
        Me.btnClearTuesday.Location = New System.Drawing.Point(287, 239)
        Me.btnClearTuesday.Name = "btnClearTuesday"
        Me.btnClearTuesday.Size = New System.Drawing.Size(59, 23)
        Me.btnClearTuesday.TabIndex = 55
        Me.btnClearTuesday.Text = "Clear"
        Me.btnClearTuesday.UseVisualStyleBackColor = True
        '
        'btnClearMonday
        '
        Me.btnClearMonday.Location = New System.Drawing.Point(165, 239)
        Me.btnClearMonday.Name = "btnClearMonday"
        Me.btnClearMonday.Size = New System.Drawing.Size(59, 23)
        Me.btnClearMonday.TabIndex = 54
        Me.btnClearMonday.Text = "Clear"
        Me.btnClearMonday.UseVisualStyleBackColor = True
        '
        'btnClearSunday
        '
        Me.btnClearSunday.Location = New System.Drawing.Point(44, 239)
        Me.btnClearSunday.Name = "btnClearSunday"
        Me.btnClearSunday.Size = New System.Drawing.Size(59, 23)
        Me.btnClearSunday.TabIndex = 53
        Me.btnClearSunday.Text = "Clear"
        Me.btnClearSunday.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Location = New System.Drawing.Point(508, 31)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(95, 23)
        Me.btnClearAll.TabIndex = 52
        Me.btnClearAll.Text = "Clear All Times "
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'lblStopTime
        '
        Me.lblStopTime.AutoSize = True
        Me.lblStopTime.Location = New System.Drawing.Point(556, 344)
        Me.lblStopTime.Name = "lblStopTime"
        Me.lblStopTime.Size = New System.Drawing.Size(53, 13)
        Me.lblStopTime.TabIndex = 51
        Me.lblStopTime.Text = "11:59 AM"
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.Location = New System.Drawing.Point(556, 298)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(47, 13)
        Me.lblStartTime.TabIndex = 50
        Me.lblStartTime.Text = "1:45 PM"
        '
        'btnAddStop
        '
        Me.btnAddStop.Location = New System.Drawing.Point(632, 339)
        Me.btnAddStop.Name = "btnAddStop"
        Me.btnAddStop.Size = New System.Drawing.Size(228, 23)
        Me.btnAddStop.TabIndex = 49
        Me.btnAddStop.Text = "Add Stop Time to Enabled Days"
        Me.btnAddStop.UseVisualStyleBackColor = True
        '
        'TrackBar2
        '
        Me.TrackBar2.Location = New System.Drawing.Point(13, 339)
        Me.TrackBar2.Name = "TrackBar2"
        Me.TrackBar2.Size = New System.Drawing.Size(527, 45)
        Me.TrackBar2.TabIndex = 48
        '
        'btnAddStart
        '
        Me.btnAddStart.Location = New System.Drawing.Point(632, 293)
        Me.btnAddStart.Name = "btnAddStart"
        Me.btnAddStart.Size = New System.Drawing.Size(228, 23)
        Me.btnAddStart.TabIndex = 47
        Me.btnAddStart.Text = "Add Start Time to Enabled Days"
        Me.btnAddStart.UseVisualStyleBackColor = True
        '
        'TrackBar1
        '
        Me.TrackBar1.Location = New System.Drawing.Point(13, 293)
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(527, 45)
        Me.TrackBar1.TabIndex = 46
        '
        'chkbSaturday
        '
        Me.chkbSaturday.AutoSize = True
        Me.chkbSaturday.Location = New System.Drawing.Point(755, 98)
        Me.chkbSaturday.Name = "chkbSaturday"
        Me.chkbSaturday.Size = New System.Drawing.Size(68, 17)
        Me.chkbSaturday.TabIndex = 45
        Me.chkbSaturday.Text = "Saturday"
        Me.chkbSaturday.UseVisualStyleBackColor = True
        '
        'chkbFriday
        '
        Me.chkbFriday.AutoSize = True
        Me.chkbFriday.Location = New System.Drawing.Point(632, 98)
        Me.chkbFriday.Name = "chkbFriday"
        Me.chkbFriday.Size = New System.Drawing.Size(54, 17)
        Me.chkbFriday.TabIndex = 44
        Me.chkbFriday.Text = "Friday"
        Me.chkbFriday.UseVisualStyleBackColor = True
        '
        'chkbThursday
        '
        Me.chkbThursday.AutoSize = True
        Me.chkbThursday.Location = New System.Drawing.Point(510, 98)
        Me.chkbThursday.Name = "chkbThursday"
        Me.chkbThursday.Size = New System.Drawing.Size(70, 17)
        Me.chkbThursday.TabIndex = 43
        Me.chkbThursday.Text = "Thursday"
        Me.chkbThursday.UseVisualStyleBackColor = True
        '
        'chkbWednesday
        '
        Me.chkbWednesday.AutoSize = True
        Me.chkbWednesday.Location = New System.Drawing.Point(388, 98)
        Me.chkbWednesday.Name = "chkbWednesday"
        Me.chkbWednesday.Size = New System.Drawing.Size(83, 17)
        Me.chkbWednesday.TabIndex = 42
        Me.chkbWednesday.Text = "Wednesday"
        Me.chkbWednesday.UseVisualStyleBackColor = True
        '
        'chkbTuesday
        '
        Me.chkbTuesday.AutoSize = True
        Me.chkbTuesday.Location = New System.Drawing.Point(266, 98)
        Me.chkbTuesday.Name = "chkbTuesday"
        Me.chkbTuesday.Size = New System.Drawing.Size(67, 17)
        Me.chkbTuesday.TabIndex = 41
        Me.chkbTuesday.Text = "Tuesday"
        Me.chkbTuesday.UseVisualStyleBackColor = True
        '
        'chkbMonday
        '
        Me.chkbMonday.AutoSize = True
        Me.chkbMonday.Location = New System.Drawing.Point(144, 98)
        Me.chkbMonday.Name = "chkbMonday"
        Me.chkbMonday.Size = New System.Drawing.Size(64, 17)
        Me.chkbMonday.TabIndex = 40
        Me.chkbMonday.Text = "Monday"
        Me.chkbMonday.UseVisualStyleBackColor = True
        '
        'chkbSunday
        '
        Me.chkbSunday.AutoSize = True
        Me.chkbSunday.Location = New System.Drawing.Point(25, 98)
        Me.chkbSunday.Name = "chkbSunday"
        Me.chkbSunday.Size = New System.Drawing.Size(62, 17)
        Me.chkbSunday.TabIndex = 39
        Me.chkbSunday.Text = "Sunday"
        Me.chkbSunday.UseVisualStyleBackColor = True
        '
        'tbSaturday
        '
        Me.tbSaturday.AcceptsReturn = True
        Me.tbSaturday.Location = New System.Drawing.Point(754, 121)
        Me.tbSaturday.Multiline = True
        Me.tbSaturday.Name = "tbSaturday"
        Me.tbSaturday.Size = New System.Drawing.Size(100, 112)
        Me.tbSaturday.TabIndex = 38
        '
        'tbFriday
        '
        Me.tbFriday.AcceptsReturn = True
        Me.tbFriday.Location = New System.Drawing.Point(632, 121)
        Me.tbFriday.Multiline = True
        Me.tbFriday.Name = "tbFriday"
        Me.tbFriday.Size = New System.Drawing.Size(100, 112)
        Me.tbFriday.TabIndex = 37
        '
        'tbThursday
        '
        Me.tbThursday.AcceptsReturn = True
        Me.tbThursday.Location = New System.Drawing.Point(510, 121)
        Me.tbThursday.Multiline = True
        Me.tbThursday.Name = "tbThursday"
        Me.tbThursday.Size = New System.Drawing.Size(100, 112)
        Me.tbThursday.TabIndex = 36
        '
        'tbWednesday
        '
        Me.tbWednesday.AcceptsReturn = True
        Me.tbWednesday.Location = New System.Drawing.Point(388, 121)
        Me.tbWednesday.Multiline = True
        Me.tbWednesday.Name = "tbWednesday"
        Me.tbWednesday.Size = New System.Drawing.Size(100, 112)
        Me.tbWednesday.TabIndex = 35
        '
        'tbTuesday
        '
        Me.tbTuesday.AcceptsReturn = True
        Me.tbTuesday.Location = New System.Drawing.Point(266, 121)
        Me.tbTuesday.Multiline = True
        Me.tbTuesday.Name = "tbTuesday"
        Me.tbTuesday.Size = New System.Drawing.Size(100, 112)
        Me.tbTuesday.TabIndex = 34
        '
        'tbMonday
        '
        Me.tbMonday.AcceptsReturn = True
        Me.tbMonday.Location = New System.Drawing.Point(144, 121)
        Me.tbMonday.Multiline = True
        Me.tbMonday.Name = "tbMonday"
        Me.tbMonday.Size = New System.Drawing.Size(100, 112)
        Me.tbMonday.TabIndex = 33
        '
        'tbSunday
        '
        Me.tbSunday.AcceptsReturn = True
        Me.tbSunday.Location = New System.Drawing.Point(23, 121)
        Me.tbSunday.Multiline = True
        Me.tbSunday.Name = "tbSunday"
        Me.tbSunday.Size = New System.Drawing.Size(100, 112)
        Me.tbSunday.TabIndex = 32
        '
        'btnAllWeek
        '
        Me.btnAllWeek.Location = New System.Drawing.Point(266, 31)
        Me.btnAllWeek.Name = "btnAllWeek"
        Me.btnAllWeek.Size = New System.Drawing.Size(95, 23)
        Me.btnAllWeek.TabIndex = 31
        Me.btnAllWeek.Text = "All Week"
        Me.btnAllWeek.UseVisualStyleBackColor = True
        '
        'btn8To5
        '
        Me.btn8To5.Location = New System.Drawing.Point(755, 31)
        Me.btn8To5.Name = "btn8To5"
        Me.btn8To5.Size = New System.Drawing.Size(95, 23)
        Me.btn8To5.TabIndex = 30
        Me.btn8To5.Text = "8AM to 5PM"
        Me.btn8To5.UseVisualStyleBackColor = True
        '
        'btnAllDay
        '
        Me.btnAllDay.Location = New System.Drawing.Point(632, 31)
        Me.btnAllDay.Name = "btnAllDay"
        Me.btnAllDay.Size = New System.Drawing.Size(95, 23)
        Me.btnAllDay.TabIndex = 29
        Me.btnAllDay.Text = "All Day"
        Me.btnAllDay.UseVisualStyleBackColor = True
        '
        'btnWeekEnds
        '
        Me.btnWeekEnds.Location = New System.Drawing.Point(144, 31)
        Me.btnWeekEnds.Name = "btnWeekEnds"
        Me.btnWeekEnds.Size = New System.Drawing.Size(95, 23)
        Me.btnWeekEnds.TabIndex = 28
        Me.btnWeekEnds.Text = "Weekends"
        Me.btnWeekEnds.UseVisualStyleBackColor = True
        '
        'btnWeekDays
        '
        Me.btnWeekDays.Location = New System.Drawing.Point(27, 31)
        Me.btnWeekDays.Name = "btnWeekDays"
        Me.btnWeekDays.Size = New System.Drawing.Size(95, 23)
        Me.btnWeekDays.TabIndex = 27
        Me.btnWeekDays.Text = "Weekdays"
        Me.btnWeekDays.UseVisualStyleBackColor = True
        '
        'chkbEnableDaily
        '
        Me.chkbEnableDaily.AutoSize = True
        Me.chkbEnableDaily.Location = New System.Drawing.Point(25, 196)
        Me.chkbEnableDaily.Name = "chkbEnableDaily"
        Me.chkbEnableDaily.Size = New System.Drawing.Size(129, 17)
        Me.chkbEnableDaily.TabIndex = 26
        Me.chkbEnableDaily.Text = "Enable daily schedule"
        Me.chkbEnableDaily.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(23, 5)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(322, 13)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Note: Playlists with Channels currently will not work with schedules."
        '
        'DialogWLSchedule
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(925, 676)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.gbDailySchedule)
        Me.Controls.Add(Me.btn1Month)
        Me.Controls.Add(Me.btnEndOfMonth)
        Me.Controls.Add(Me.btn1Week)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbLayoutName)
        Me.Controls.Add(Me.cbPlaylistName)
        Me.Controls.Add(Me.btnEndOfDay)
        Me.Controls.Add(Me.bntStartofDay)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dtpStopTime)
        Me.Controls.Add(Me.dtpStopDate)
        Me.Controls.Add(Me.dtpStartTime)
        Me.Controls.Add(Me.dtpStartDate)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.chkbEnableDaily)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogWLSchedule"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Schedule"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gbDailySchedule.ResumeLayout(False)
        Me.gbDailySchedule.PerformLayout()
        CType(Me.TrackBar2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStopDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStopTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents bntStartofDay As System.Windows.Forms.Button
    Friend WithEvents btnEndOfDay As System.Windows.Forms.Button
    Friend WithEvents cbPlaylistName As System.Windows.Forms.ComboBox
    Friend WithEvents cbLayoutName As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btn1Week As System.Windows.Forms.Button
    Friend WithEvents btnEndOfMonth As System.Windows.Forms.Button
    Friend WithEvents btn1Month As System.Windows.Forms.Button
    Friend WithEvents gbDailySchedule As System.Windows.Forms.GroupBox
    Friend WithEvents chkbSaturday As System.Windows.Forms.CheckBox
    Friend WithEvents chkbFriday As System.Windows.Forms.CheckBox
    Friend WithEvents chkbThursday As System.Windows.Forms.CheckBox
    Friend WithEvents chkbWednesday As System.Windows.Forms.CheckBox
    Friend WithEvents chkbTuesday As System.Windows.Forms.CheckBox
    Friend WithEvents chkbMonday As System.Windows.Forms.CheckBox
    Friend WithEvents chkbSunday As System.Windows.Forms.CheckBox
    Friend WithEvents tbSaturday As System.Windows.Forms.TextBox
    Friend WithEvents tbFriday As System.Windows.Forms.TextBox
    Friend WithEvents tbThursday As System.Windows.Forms.TextBox
    Friend WithEvents tbWednesday As System.Windows.Forms.TextBox
    Friend WithEvents tbTuesday As System.Windows.Forms.TextBox
    Friend WithEvents tbMonday As System.Windows.Forms.TextBox
    Friend WithEvents tbSunday As System.Windows.Forms.TextBox
    Friend WithEvents btnAllWeek As System.Windows.Forms.Button
    Friend WithEvents btn8To5 As System.Windows.Forms.Button
    Friend WithEvents btnAllDay As System.Windows.Forms.Button
    Friend WithEvents btnWeekEnds As System.Windows.Forms.Button
    Friend WithEvents btnWeekDays As System.Windows.Forms.Button
    Friend WithEvents chkbEnableDaily As System.Windows.Forms.CheckBox
    Friend WithEvents btnAddStop As System.Windows.Forms.Button
    Friend WithEvents TrackBar2 As System.Windows.Forms.TrackBar
    Friend WithEvents btnAddStart As System.Windows.Forms.Button
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents lblStopTime As System.Windows.Forms.Label
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnClearSaturday As System.Windows.Forms.Button
    Friend WithEvents btnClearFriday As System.Windows.Forms.Button
    Friend WithEvents btnClearThursday As System.Windows.Forms.Button
    Friend WithEvents btnClearWednesday As System.Windows.Forms.Button
    Friend WithEvents btnClearTuesday As System.Windows.Forms.Button
    Friend WithEvents btnClearMonday As System.Windows.Forms.Button
    Friend WithEvents btnClearSunday As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label

End Class
