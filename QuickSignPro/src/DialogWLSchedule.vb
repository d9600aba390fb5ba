''' <summary>
''' A modal editor for a weekly playlist schedule record: it fills playlist and layout combo boxes
''' from the data manager's tables, loads or defaults the date, weekday and trigger-text controls,
''' and on OK builds a new WLPSchedule from those controls. Callers use only the shared NewSchedule
''' and EditSchedule, which drive one reused form instance through fill, ShowDialog and read-back.
''' Trigger lines are stored with LF endings but edited with CRLF. When daily scheduling is enabled,
''' OK first checks the trigger text of each checked day with WLPSchedule.ValidateTriggerData and
''' keeps the dialog open on the first error.
''' </summary>
Public Class DialogWLSchedule
    ''' <summary>
    ''' One shared instance serves every call, so the controls keep their last values between
    ''' openings; NewSchedule and EditSchedule therefore reload all fields before each ShowDialog.
    ''' </summary>
    Private Shared DLG As New DialogWLSchedule
    ''' <summary>
    ''' Only closes with OK after the trigger text passes validation; on failure ValidateItems has
    ''' already shown the message, and the dialog stays open for correction.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If DLG.ValidateItems() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Shows the dialog with default values; newWLPS is assigned only when the user confirms with
    ''' OK, so on Cancel the caller's variable is left untouched and the returned result must be
    ''' checked.
    ''' </summary>
    Public Shared Function NewSchedule(ByRef newWLPS As WLPSchedule) As DialogResult
        DLG.SetNewScheduleItems()
        Dim dr As DialogResult = DLG.ShowDialog()
        If dr = Windows.Forms.DialogResult.OK Then
            newWLPS = DLG.GetWLPSchedule()
        End If
        Return dr
    End Function
    ''' <summary>
    ''' Loads wlps into the controls and shows the dialog; a fresh WLPSchedule is built into
    ''' updatedWLPS on OK, and wlps itself is not written to by this dialog.
    ''' </summary>
    Public Shared Function EditSchedule(ByVal wlps As WLPSchedule, ByRef updatedWLPS As WLPSchedule) As DialogResult
        DLG.SetScheduleItems(wlps)
        Dim dr As DialogResult = DLG.ShowDialog()
        If dr = Windows.Forms.DialogResult.OK Then
            updatedWLPS = DLG.GetWLPSchedule()
        End If
        Return dr
    End Function

    ''' <summary>
    ''' Defaults for a new schedule: today from midnight to 23:59, every weekday checked with empty
    ''' triggers, and daily scheduling off with its group disabled.
    ''' </summary>
    Private Sub SetNewScheduleItems()
        'Load combo box content
        FillLists()

        Dim dToday As DateTime = Now
        dtpStartDate.Value = dToday
        dtpStartTime.Value = New DateTime(dToday.Year, dToday.Month, dToday.Day, 0, 0, 0)
        dtpStopDate.Value = dToday
        dtpStopTime.Value = New DateTime(dToday.Year, dToday.Month, dToday.Day, 23, 59, 0)
        chkbSunday.Checked = True
        chkbMonday.Checked = True
        chkbTuesday.Checked = True
        chkbWednesday.Checked = True
        chkbThursday.Checked = True
        chkbFriday.Checked = True
        chkbSaturday.Checked = True
        ' Enabled is set directly because assigning Checked = True to a box that is already
        ' checked raises no CheckedChanged, so the day handlers would not sync the text boxes.
        tbSunday.Enabled = chkbSunday.Checked
        tbMonday.Enabled = chkbMonday.Checked
        tbTuesday.Enabled = chkbTuesday.Checked
        tbWednesday.Enabled = chkbWednesday.Checked
        tbThursday.Enabled = chkbThursday.Checked
        tbFriday.Enabled = chkbFriday.Checked
        tbSaturday.Enabled = chkbSaturday.Checked
        tbSunday.Text = ""
        tbMonday.Text = ""
        tbTuesday.Text = ""
        tbWednesday.Text = ""
        tbThursday.Text = ""
        tbFriday.Text = ""
        tbSaturday.Text = ""
        chkbEnableDaily.Checked = False
        gbDailySchedule.Enabled = False
    End Sub
    Private Function SetScheduleItems(ByVal wlps As WLPSchedule) As Boolean
        'Load combo box content
        FillLists()

        If wlps.playlist_name.Length = 0 Then
            cbPlaylistName.SelectedIndex = 0
        Else
            Dim bNotFound As Boolean = True
            ' Matches on cbItem.Value, the bare name, not on the displayed "name - description"
            ' text.
            For Each i As cbItem In cbPlaylistName.Items
                If i.Value = wlps.playlist_name Then
                    cbPlaylistName.SelectedItem = i
                    bNotFound = False
                    Exit For
                End If
            Next
            If bNotFound Then
                CodeProject.Dialog.MsgBox.Show("Playlist not found: " & wlps.playlist_name, "")
                cbPlaylistName.SelectedIndex = 0
            End If
        End If

        If wlps.layout_name.Length = 0 Then
            cbLayoutName.SelectedIndex = 0
        Else
            Dim bNotFound As Boolean = True
            For Each i As cbItem In cbLayoutName.Items
                If i.Value = wlps.layout_name Then
                    cbLayoutName.SelectedItem = i
                    bNotFound = False
                    Exit For
                End If
            Next
            If bNotFound Then
                CodeProject.Dialog.MsgBox.Show("Default layout not found: " & wlps.layout_name, "")
                cbLayoutName.SelectedIndex = 0
            End If
        End If

        ' Both pickers of each pair get the full DateTime; GetWLPSchedule later reads only the
        ' date from one and only the time from the other.
        dtpStartDate.Value = wlps.start_time
        dtpStartTime.Value = wlps.start_time
        dtpStopDate.Value = wlps.end_time
        dtpStopTime.Value = wlps.end_time
        chkbSunday.Checked = wlps.sunday
        chkbMonday.Checked = wlps.monday
        chkbTuesday.Checked = wlps.tuesday
        chkbWednesday.Checked = wlps.wednesday
        chkbThursday.Checked = wlps.thursday
        chkbFriday.Checked = wlps.friday
        chkbSaturday.Checked = wlps.saturday
        tbSunday.Enabled = chkbSunday.Checked
        tbMonday.Enabled = chkbMonday.Checked
        tbTuesday.Enabled = chkbTuesday.Checked
        tbWednesday.Enabled = chkbWednesday.Checked
        tbThursday.Enabled = chkbThursday.Checked
        tbFriday.Enabled = chkbFriday.Checked
        tbSaturday.Enabled = chkbSaturday.Checked
        ' Stored trigger text uses LF line ends; a multiline TextBox needs CRLF to show them as
        ' separate lines, e.g. "start,8:00a" LF "stop,5:00p" LF becomes two visible lines.
        tbSunday.Text = wlps.SundayTriggers.Replace(vbLf, vbCrLf)
        tbMonday.Text = wlps.MondayTriggers.Replace(vbLf, vbCrLf)
        tbTuesday.Text = wlps.TuesdayTriggers.Replace(vbLf, vbCrLf)
        tbWednesday.Text = wlps.WednesDayTriggers.Replace(vbLf, vbCrLf)
        tbThursday.Text = wlps.ThursdayTriggers.Replace(vbLf, vbCrLf)
        tbFriday.Text = wlps.FridayTriggers.Replace(vbLf, vbCrLf)
        tbSaturday.Text = wlps.SaturdayTriggers.Replace(vbLf, vbCrLf)
        ' The group's enabled state is set here as well because the CheckedChanged handler does
        ' not run when the stored value equals the current check state.
        chkbEnableDaily.Checked = wlps.daily_enabled
        If chkbEnableDaily.Checked Then
            gbDailySchedule.Enabled = True
        Else
            gbDailySchedule.Enabled = False
        End If
    End Function
    ''' <summary>
    ''' The inverse of SetScheduleItems: "&lt;none&gt;" gives an empty name, each date picker gives
    ''' the date and its time picker the time, and trigger lines are stored with LF alone.
    ''' </summary>
    Private Function GetWLPSchedule() As WLPSchedule
        Dim wlps As New WLPSchedule
        If cbPlaylistName.SelectedIndex > 0 Then wlps.playlist_name = CType(cbPlaylistName.SelectedItem, cbItem).Value
        If cbLayoutName.SelectedIndex > 0 Then wlps.layout_name = CType(cbLayoutName.SelectedItem, cbItem).Value
        ' Date part from the date picker plus time of day from the time picker: a date picker on
        ' day D at 14:22 and a time picker at 08:30 give D at 08:30.
        wlps.start_time = dtpStartDate.Value.Date + dtpStartTime.Value.TimeOfDay
        wlps.end_time = dtpStopDate.Value.Date + dtpStopTime.Value.TimeOfDay
        wlps.sunday = chkbSunday.Checked
        wlps.monday = chkbMonday.Checked
        wlps.tuesday = chkbTuesday.Checked
        wlps.wednesday = chkbWednesday.Checked
        wlps.thursday = chkbThursday.Checked
        wlps.friday = chkbFriday.Checked
        wlps.saturday = chkbSaturday.Checked
        ' Converts back to LF so that a record loaded by SetScheduleItems and saved unchanged
        ' keeps the same trigger text.
        wlps.SundayTriggers = tbSunday.Text.Replace(vbCrLf, vbLf)
        wlps.MondayTriggers = tbMonday.Text.Replace(vbCrLf, vbLf)
        wlps.TuesdayTriggers = tbTuesday.Text.Replace(vbCrLf, vbLf)
        wlps.WednesDayTriggers = tbWednesday.Text.Replace(vbCrLf, vbLf)
        wlps.ThursdayTriggers = tbThursday.Text.Replace(vbCrLf, vbLf)
        wlps.FridayTriggers = tbFriday.Text.Replace(vbCrLf, vbLf)
        wlps.SaturdayTriggers = tbSaturday.Text.Replace(vbCrLf, vbLf)
        wlps.daily_enabled = chkbEnableDaily.Checked
        Return wlps
    End Function
    Private Sub FillLists()
        With Main.DataManager
            'Fill playlist choices
            Dim pName As String
            Dim pDesc As String
            cbPlaylistName.Items.Clear()
            cbPlaylistName.Items.Add(New cbItem("<none>", "<none>"))
            For Each dr As DataRow In .DataTablePlaylistInfo.Table.Rows
                ' Column 0 is read as the name and column 1 as the description, with "?" and ""
                ' passed as the fallback values.
                pName = CStr(.DataTablePlaylistInfo.GetData(dr, 0, "?"))
                pDesc = CStr(.DataTablePlaylistInfo.GetData(dr, 1, ""))
                ' A row named "Lobby" with description "Main hall" is shown as "Lobby - Main hall"
                ' but keeps "Lobby" as its value; an empty description shows the name alone.
                If pDesc.Length <> 0 Then
                    pDesc = pName & " - " & pDesc
                Else
                    pDesc = pName
                End If
                cbPlaylistName.Items.Add(New cbItem(pDesc, pName))
            Next
            If cbPlaylistName.Items.Count <> 0 Then
                cbPlaylistName.SelectedIndex = 0
            End If
            'Fill layout choices
            Dim lName As String
            Dim lDesc As String
            cbLayoutName.Items.Clear()
            cbLayoutName.Items.Add(New cbItem("<none>", "<none>"))
            For Each dr As DataRow In .DataTableTemplateInfo.Table.Rows
                lName = CStr(.DataTableTemplateInfo.GetData(dr, 0, "?"))
                lDesc = CStr(.DataTableTemplateInfo.GetData(dr, 1, ""))
                If lDesc.Length <> 0 Then
                    lDesc = lName & " - " & lDesc
                Else
                    lDesc = lName
                End If
                cbLayoutName.Items.Add(New cbItem(lDesc, lName))
            Next
            If cbLayoutName.Items.Count <> 0 Then
                cbLayoutName.SelectedIndex = 0
            End If
        End With
    End Sub
    ''' <summary>
    ''' Checks run Sunday to Saturday and stop at the first invalid day, so only one error is
    ''' reported per OK press; unchecked days and empty boxes are skipped, and with daily scheduling
    ''' off nothing is checked.
    ''' </summary>
    Private Function ValidateItems() As Boolean
        If chkbEnableDaily.Checked Then
            'check the daily tables only if daily schedule is enabled
            Dim sError As String = ""
            If chkbSunday.Checked AndAlso tbSunday.Text.Length <> 0 Then
                If Not WLPSchedule.ValidateTriggerData(tbSunday.Text, sError) Then
                    CodeProject.Dialog.MsgBox.Show("Error in Sunday trigger data: " & sError, "")
                    Return False
                End If
            End If
            If chkbMonday.Checked AndAlso tbMonday.Text.Length <> 0 Then
                If Not WLPSchedule.ValidateTriggerData(tbMonday.Text, sError) Then
                    CodeProject.Dialog.MsgBox.Show("Error in Monday trigger data: " & sError, "")
                    Return False
                End If
            End If
            If chkbTuesday.Checked AndAlso tbTuesday.Text.Length <> 0 Then
                If Not WLPSchedule.ValidateTriggerData(tbTuesday.Text, sError) Then
                    CodeProject.Dialog.MsgBox.Show("Error in Tuesday trigger data: " & sError, "")
                    Return False
                End If
            End If
            If chkbWednesday.Checked AndAlso tbWednesday.Text.Length <> 0 Then
                If Not WLPSchedule.ValidateTriggerData(tbWednesday.Text, sError) Then
                    CodeProject.Dialog.MsgBox.Show("Error in Wednesday trigger data: " & sError, "")
                    Return False
                End If
            End If
            If chkbThursday.Checked AndAlso tbThursday.Text.Length <> 0 Then
                If Not WLPSchedule.ValidateTriggerData(tbThursday.Text, sError) Then
                    CodeProject.Dialog.MsgBox.Show("Error in Thursday trigger data: " & sError, "")
                    Return False
                End If
            End If
            If chkbFriday.Checked AndAlso tbFriday.Text.Length <> 0 Then
                If Not WLPSchedule.ValidateTriggerData(tbFriday.Text, sError) Then
                    CodeProject.Dialog.MsgBox.Show("Error in Friday trigger data: " & sError, "")
                    Return False
                End If
            End If
            If chkbSaturday.Checked AndAlso tbSaturday.Text.Length <> 0 Then
                If Not WLPSchedule.ValidateTriggerData(tbSaturday.Text, sError) Then
                    CodeProject.Dialog.MsgBox.Show("Error in Saturday trigger data: " & sError, "")
                    Return False
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Combo box entry pairing display text with the stored name; the combo box shows ToString, so
    ''' Text is what the user sees while Value is what is matched and saved.
    ''' </summary>
    Private Class cbItem
        Public Text As String = ""
        Public Value As String = ""
        Public Overrides Function ToString() As String
            Return Text
        End Function
        Public Sub New(ByVal cbText As String, ByVal cbValue As String)
            Me.Text = cbText
            Me.Value = cbValue
        End Sub
    End Class
    ''' <summary>
    ''' Disabling the group box disables every control inside it, which locks the day and trigger
    ''' editors while daily scheduling is off.
    ''' </summary>
    Private Sub chkbEnableDaily_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbEnableDaily.CheckedChanged
        If chkbEnableDaily.Checked Then
            gbDailySchedule.Enabled = True
        Else
            gbDailySchedule.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Each day's text box is editable only while its day is checked; the preset and add buttons
    ''' rely on this pairing.
    ''' </summary>
    Private Sub chkbSunday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbSunday.CheckedChanged
        tbSunday.Enabled = chkbSunday.Checked
    End Sub
    Private Sub chkbMonday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbMonday.CheckedChanged
        tbMonday.Enabled = chkbMonday.Checked
    End Sub
    Private Sub chkbTuesday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbTuesday.CheckedChanged
        tbTuesday.Enabled = chkbTuesday.Checked
    End Sub
    Private Sub chkbWednesday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbWednesday.CheckedChanged
        tbWednesday.Enabled = chkbWednesday.Checked
    End Sub
    Private Sub chkbThursday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbThursday.CheckedChanged
        tbThursday.Enabled = chkbThursday.Checked
    End Sub
    Private Sub chkbFriday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbFriday.CheckedChanged
        tbFriday.Enabled = chkbFriday.Checked
    End Sub
    Private Sub chkbSaturday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbSaturday.CheckedChanged
        tbSaturday.Enabled = chkbSaturday.Checked
    End Sub
    ''' <summary>
    ''' Setting Checked raises CheckedChanged for each box that changes, so the matching text boxes
    ''' are enabled or disabled as a side effect.
    ''' </summary>
    Private Sub btnWeekDays_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWeekDays.Click
        chkbSunday.Checked = False
        chkbMonday.Checked = True
        chkbTuesday.Checked = True
        chkbWednesday.Checked = True
        chkbThursday.Checked = True
        chkbFriday.Checked = True
        chkbSaturday.Checked = False
    End Sub

    Private Sub btnWeekEnds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWeekEnds.Click
        chkbSunday.Checked = True
        chkbMonday.Checked = False
        chkbTuesday.Checked = False
        chkbWednesday.Checked = False
        chkbThursday.Checked = False
        chkbFriday.Checked = False
        chkbSaturday.Checked = True
    End Sub

    Private Sub btnAllWeek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllWeek.Click
        chkbSunday.Checked = True
        chkbMonday.Checked = True
        chkbTuesday.Checked = True
        chkbWednesday.Checked = True
        chkbThursday.Checked = True
        chkbFriday.Checked = True
        chkbSaturday.Checked = True
    End Sub

    ''' <summary>
    ''' Writes the preset only into enabled boxes, that is, checked days, and replaces their
    ''' existing text instead of appending.
    ''' </summary>
    Private Sub btnAllDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllDay.Click
        Dim s As String = "start,0:00a" & vbCrLf
        If tbSunday.Enabled Then tbSunday.Text = s
        If tbMonday.Enabled Then tbMonday.Text = s
        If tbTuesday.Enabled Then tbTuesday.Text = s
        If tbWednesday.Enabled Then tbWednesday.Text = s
        If tbThursday.Enabled Then tbThursday.Text = s
        If tbFriday.Enabled Then tbFriday.Text = s
        If tbSaturday.Enabled Then tbSaturday.Text = s
    End Sub
    Private Sub btn8To5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn8To5.Click
        Dim s As String = "start,8:00a" & vbCrLf & "stop,5:00p" & vbCrLf
        If tbSunday.Enabled Then tbSunday.Text = s
        If tbMonday.Enabled Then tbMonday.Text = s
        If tbTuesday.Enabled Then tbTuesday.Text = s
        If tbWednesday.Enabled Then tbWednesday.Text = s
        If tbThursday.Enabled Then tbThursday.Text = s
        If tbFriday.Enabled Then tbFriday.Text = s
        If tbSaturday.Enabled Then tbSaturday.Text = s
    End Sub

    Private Sub bntStartofDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntStartofDay.Click
        ' Keeps the picker's date and sets its time to 00:00:00; only the time of day from this
        ' picker is used when the record is built.
        dtpStartTime.Value = New DateTime(dtpStartTime.Value.Year, dtpStartTime.Value.Month, dtpStartTime.Value.Day, 0, 0, 0)
    End Sub
    Private Sub btnEndOfDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndOfDay.Click
        ' Sets 23:59:59, one minute later than the 23:59:00 used for a new schedule's default stop
        ' time.
        dtpStopTime.Value = New DateTime(dtpStopTime.Value.Year, dtpStopTime.Value.Month, dtpStopTime.Value.Day, 23, 59, 59)
    End Sub
    Private Sub btn1Week_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1Week.Click
        ' Moves the stop date on from its current value, so repeated clicks add a further week
        ' each time.
        dtpStopDate.Value = dtpStopDate.Value.AddDays(7)
    End Sub
   
    Private Sub btn1Month_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1Month.Click
        ' Adds a fixed 30 days rather than a calendar month, so from the 1st of a 31-day month the
        ' result is the 31st, not the 1st of the next month.
        dtpStopDate.Value = dtpStopDate.Value.AddDays(30)
    End Sub
    Private Sub btnEndOfMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndOfMonth.Click
        'set the stop data to the last day of the month
        Dim dt As New Date(dtpStopDate.Value.Year, dtpStopDate.Value.Month, 1)
        ' First of the stop month plus one month, minus one day, gives that month's last day; for
        ' a 31-day month this is the 31st, for a 30-day month the 30th.
        dtpStopDate.Value = dt.AddMonths(1).AddDays(-1)
    End Sub

    ''' <summary>
    ''' Load runs only on the first showing of the shared instance, so the slider positions chosen
    ''' later persist across openings of the dialog.
    ''' </summary>
    Private Sub DialogWLSchedule_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each step is one minute of the day: 0 is 00:00 and 1439 is 23:59; ticks and page steps
        ' of 60 move by whole hours.
        TrackBar1.SetRange(0, 1439)
        ' 480 minutes is 8:00 AM and 1020 below is 5:00 PM.
        TrackBar1.Value = 480
        TrackBar1.TickFrequency = 60
        TrackBar1.LargeChange = 60
        lblStartTime.Text = ConvertTrackBarTime(TrackBar1.Value)

        TrackBar2.SetRange(0, 1439)
        TrackBar2.Value = 1020
        TrackBar2.TickFrequency = 60
        TrackBar2.LargeChange = 60
        lblStopTime.Text = ConvertTrackBarTime(TrackBar2.Value)
    End Sub

    Private Sub TrackBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.ValueChanged
        lblStartTime.Text = ConvertTrackBarTime(TrackBar1.Value)
    End Sub
    Private Sub TrackBar2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar2.ValueChanged
        lblStopTime.Text = ConvertTrackBarTime(TrackBar2.Value)
    End Sub
    ''' <summary>
    ''' Counts the minutes from midnight of DateTime's zero date: 1020 gives 17:00, shown as "5:00
    ''' PM" in a culture whose designators are AM and PM.
    ''' </summary>
    Private Function ConvertTrackBarTime(ByVal val As Integer) As String
        Dim t As New DateTime(0)
        Return t.AddMinutes(val).ToString("h:mm tt")
    End Function
    ''' <summary>
    ''' The single "t" format gives the first letter of the designator, lowered to match the preset
    ''' trigger lines: 480 gives "8:00a" and 1020 gives "5:00p" in an AM/PM culture.
    ''' </summary>
    Private Function ConvertTrackBarTimeToRangeTime(ByVal val As Integer) As String
        Dim t As New DateTime(0)
        Return t.AddMinutes(val).ToString("h:mmt").ToLower()
    End Function
    Private Sub btnAddStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStart.Click
        ' The two arrays are index-aligned Sunday to Saturday, so index i of one names the same
        ' day as index i of the other.
        Dim chkbArray() As CheckBox = {chkbSunday, chkbMonday, chkbTuesday, chkbWednesday, chkbThursday, chkbFriday, chkbSaturday}
        Dim tbArray() As TextBox = {tbSunday, tbMonday, tbTuesday, tbWednesday, tbThursday, tbFriday, tbSaturday}
        Dim i As Integer
        For i = 0 To chkbArray.Length - 1
            If chkbArray(i).Checked Then
                'add a start time on this day
                Dim line As String = String.Format("start,{0}{1}", ConvertTrackBarTimeToRangeTime(TrackBar1.Value), vbCrLf)
                ' Appends to the existing lines instead of replacing them; each added line ends in
                ' CRLF, so the next addition starts on a new line.
                tbArray(i).AppendText(line)
            End If
        Next i
    End Sub

    Private Sub btnAddStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStop.Click
        Dim chkbArray() As CheckBox = {chkbSunday, chkbMonday, chkbTuesday, chkbWednesday, chkbThursday, chkbFriday, chkbSaturday}
        Dim tbArray() As TextBox = {tbSunday, tbMonday, tbTuesday, tbWednesday, tbThursday, tbFriday, tbSaturday}
        Dim i As Integer
        For i = 0 To chkbArray.Length - 1
            If chkbArray(i).Checked Then
                'add a stop time on this day
                Dim line As String = String.Format("stop,{0}{1}", ConvertTrackBarTimeToRangeTime(TrackBar2.Value), vbCrLf)
                tbArray(i).AppendText(line)
            End If
        Next i
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        'Clear all the text boxes
        Dim tbArray() As TextBox = {tbSunday, tbMonday, tbTuesday, tbWednesday, tbThursday, tbFriday, tbSaturday}
        Dim t As TextBox
        For Each t In tbArray
            t.Text = ""
        Next t
    End Sub
    Private Sub btnClearSunday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSunday.Click
        tbSunday.Text = ""
    End Sub
    Private Sub btnClearMonday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearMonday.Click
        tbMonday.Text = ""
    End Sub
    Private Sub btnClearTuesday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearTuesday.Click
        tbTuesday.Text = ""
    End Sub
    Private Sub btnClearWednesday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearWednesday.Click
        tbWednesday.Text = ""
    End Sub
    Private Sub btnClearThursday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearThursday.Click
        tbThursday.Text = ""
    End Sub
    Private Sub btnClearFriday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearFriday.Click
        tbFriday.Text = ""
    End Sub
    Private Sub btnClearSaturday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSaturday.Click
        tbSaturday.Text = ""
    End Sub
End Class
