''' <summary>
''' A modal dialog for reading and setting the clock of one chosen player, either to the current
''' time or to a date and time the user enters. RunDialog stores an initial IP on one shared
''' instance and shows it, and the Load handler calls Initialize to fill and preselect the player
''' list. The Get Current and Apply buttons lock the controls through EnableActions(False) and pass
''' a one-player list to Main.TNETLoader. Results come back through ExtStatusTLEvent, which moves
''' them onto the UI thread, logs them, and unlocks the controls once the operation completes. While
''' an operation is running, mAllowClose stays False and FormClosing refuses to close the dialog.
''' </summary>
Public Class DialogSetTime

    ''' <summary>
    ''' Holds the IP address that Initialize tries to preselect; an empty string keeps the first
    ''' sorted item selected.
    ''' </summary>
    Dim m_SelectedPlayerIP As String = ""

    Private m_players As List(Of PlayerObj)

#Region " Windows Form Designer generated code "
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region


    Private Sub Initialize()
        Dim obj As PlayerDataObj
        Dim oplayerList As List(Of PlayerObj)

        Me.cbPlayer.Items.Clear()
        ' Sorting uses PlayerItem.ToString, so index 0 is the alphabetically first "name, IP"
        ' entry.
        Me.cbPlayer.Sorted = True
        ' The dialog can be closed until an action begins and EnableActions(False) clears this
        ' flag.
        mAllowClose = True
        obj = PlayerDataObj.Instance()

        'Load the Players to the playerlist combobox
        oplayerList = obj.GetPlayerObjList()
        Dim po As PlayerObj
        For Each po In oplayerList
            cbPlayer.Items.Add(New PlayerItem(po))
        Next

        ' The Boolean is combined bitwise with the Integer count, for example -1 And 3 gives 3,
        ' which is nonzero and therefore true; an empty list gives 0, so no selection is set.
        If (Me.cbPlayer.Text = vbNullString And Me.cbPlayer.Items.Count) Then
            Me.cbPlayer.SelectedIndex = 0 'Initialize the first item in the drop down list window.
        End If

        'This will set the selected player if it's  a player added to the application
        If (Not m_SelectedPlayerIP.Length = 0) Then
            Dim i As PlayerItem
            For Each i In Me.cbPlayer.Items
                If (i.PlayerObject.IPAddress = m_SelectedPlayerIP) Then
                    cbPlayer.SelectedItem = i
                    Exit For
                End If
            Next
        End If

        If (rbUseUserTime.Checked) Then
            Me.dtpDate.Enabled = True
            Me.dtpTime.Enabled = True
        Else
            Me.dtpDate.Enabled = False
            Me.dtpTime.Enabled = False
        End If

        Me.btnApply.Enabled = True
        Me.tbMessages.Clear()

    End Sub

    ''' <summary>
    ''' A single shared form instance serves every call to RunDialog, so its controls and fields
    ''' carry over between showings.
    ''' </summary>
    Private Shared DLG As New DialogSetTime

    ' Shows the dialog "modally".  Always use this function to instantiate
    ' and display this dialog.
    Public Shared Function RunDialog(ByVal initialPlayerIP As String) As DialogResult
        ' The IP must be set before ShowDialog so that Initialize, which runs from Load, can find
        ' the matching item.
        DLG.m_SelectedPlayerIP = initialPlayerIP
        Return DLG.ShowDialog()

    End Function

    Private Sub DialogSetTime_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Initialize()
    End Sub

    Private Sub btnGetCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetCurrent.Click
        If (Me.cbPlayer.SelectedIndex) >= 0 Then

            ' Controls stay locked until ExtStatusTLEvent receives ETOperationComplete.
            EnableActions(False)
            Dim tl As TNETLoader = Main.TNETLoader
            ' The handler is registered again on each click so the loader reports its events back
            ' to this dialog.
            tl.SetTLEventHandler(AddressOf ExtStatusTLEvent)

            Dim arg As New TNETLoader.args_get_time
            Dim pi As PlayerItem = DirectCast(Me.cbPlayer.SelectedItem, PlayerItem)
            Dim lst As List(Of PlayerObj) = New List(Of PlayerObj)
            lst.Add(pi.PlayerObject)
            arg.players = lst
            tl.PerformAction(TNETLoader.Commands.get_time, arg)
        End If
    End Sub

    ''' <summary>
    ''' The date pickers are unlocked only in user-time mode; mAllowClose follows the enable flag so
    ''' that FormClosing can block closing while the dialog is busy.
    ''' </summary>
    Private Sub EnableActions(ByVal enable As Boolean)
        If rbUseUserTime.Checked Then
            dtpDate.Enabled = enable
            dtpTime.Enabled = enable
        Else
            dtpDate.Enabled = False
            dtpTime.Enabled = False
        End If
        btnApply.Enabled = enable
        btnCancel.Enabled = enable
        cbPlayer.Enabled = enable
        btnGetCurrent.Enabled = enable
        mAllowClose = enable
        If (enable = False) Then
            Me.Cursor = Cursors.WaitCursor
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ' Adds a line of text to our log of what is going on.
    ' The log will auto-scroll down so you can see the most recently
    ' added line of text.
    Public Sub AddMessage(ByVal msg As String)
        If (tbMessages.Lines.Length > 100) Then
            Dim l As New List(Of String)
            Dim i As Integer
            For i = 0 To (tbMessages.Lines.Length - 1 - 10)
                l.Add(tbMessages.Lines(i + 10))
            Next
            tbMessages.ResetText()
            tbMessages.Lines = l.ToArray()
            tbMessages.AppendText((msg & ChrW(13) & ChrW(10)))
        Else
            tbMessages.AppendText((msg & ChrW(13) & ChrW(10)))
        End If

    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        If Me.cbPlayer.SelectedIndex < 0 Then
            Return
        End If

        EnableActions(False)

        Dim tl As TNETLoader = Main.TNETLoader

        'Tell TNETLoader what function we want to call when it fires an event.
        tl.SetTLEventHandler(AddressOf ExtStatusTLEvent)

        Dim appInfo As TNETLoader.args_set_time = New TNETLoader.args_set_time
        ' With useCurrent set, the time field is left unset and only the flag tells the loader
        ' which time to use.
        If (rbUseTimeNow.Checked) Then
            appInfo.useCurrent = True
        Else
            appInfo.useCurrent = False

            ' Takes the calendar date from dtpDate and the hour, minute and second from dtpTime,
            ' so fractions of a second are dropped; it reads through DLG, which is this same form
            ' when the dialog was opened by RunDialog.
            appInfo.time = New Date(DLG.dtpDate.Value.Year, DLG.dtpDate.Value.Month, DLG.dtpDate.Value.Day, DLG.dtpTime.Value.Hour, DLG.dtpTime.Value.Minute, DLG.dtpTime.Value.Second)

        End If

        Dim pi As PlayerItem = DirectCast(Me.cbPlayer.SelectedItem, PlayerItem)
        Dim lst As List(Of PlayerObj) = New List(Of PlayerObj)
        lst.Add(pi.PlayerObject)
        appInfo.players = lst
        appInfo.bReboot = False

        tl.PerformAction(TNETLoader.Commands.set_time, appInfo)
    End Sub

    Private Delegate Sub ExtStatusTLEventDelegate(ByVal eo As TNETLoader.TLEventObj)
    ''' <summary>
    ''' Loader events may arrive on another thread, so the call is re-run on the UI thread with
    ''' Invoke, which waits for it to finish. Only ETOperationComplete unlocks the controls.
    ''' ET_get_time shows the player's time, ETResolutionSet is ignored, and every other event is
    ''' only logged.
    ''' </summary>
    Private Sub ExtStatusTLEvent(ByVal eo As TNETLoader.TLEventObj)
        If (Me.InvokeRequired) Then
            Dim d As New ExtStatusTLEventDelegate(AddressOf ExtStatusTLEvent)
            Me.Invoke(d, New Object() {eo})
            Return
        End If

        If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then
            Me.AddMessage(eo.Message)
            Me.EnableActions(True)
        ElseIf eo.EventType = TNETLoader.TLEventType.ET_get_time Then
            Dim ed As TNETLoader.ed_get_time
            ed = DirectCast(eo.EventTypeData, TNETLoader.ed_get_time)
            Me.tbPlayerTime.Text = ed.playerTime.ToString()
            Me.AddMessage(eo.Message)
        ElseIf eo.EventType = TNETLoader.TLEventType.ETResolutionSet Then
        Else
            Me.AddMessage(eo.Message)
        End If
    End Sub

    Private Sub DialogSetTime_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This also blocks the Cancel button and the window's own close while an action is
        ' running.
        If Not mAllowClose Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Wraps a PlayerObj so the combo box can hold it while showing readable text.
    ''' </summary>
    Private Class PlayerItem
        Private m_po As PlayerObj
        Public Sub New(ByVal po As PlayerObj)
            m_po = po
            ' CurrentTime is set to the text of the construction moment.
            mCurrentTime = Now
        End Sub

        Public Property PlayerObject() As PlayerObj
            Get
                Return m_po
            End Get
            Set(ByVal value As PlayerObj)
                m_po = value
            End Set
        End Property

        Private mCurrentTime As String
        Public Property CurrentTime() As String
            Get
                Return mCurrentTime
            End Get
            Set(ByVal value As String)
                mCurrentTime = value
            End Set
        End Property

        ' ToString() is overridden so we can put player items directly
        ' into a ComboBox, but display their name and IP address rather than
        ' the class name.
        Public Overrides Function ToString() As String
            ' This text is what the combo box displays and what Sorted orders by.
            Return m_po.PlayerName & ", " & m_po.IPAddress
        End Function
    End Class

    ''' <summary>
    ''' Starts False, but Initialize sets it to True each time the dialog loads.
    ''' </summary>
    Private mAllowClose As Boolean = False

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the date and time pickers' enabled state in step with the selected radio button.
    ''' </summary>
    Private Sub rbUseUserTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUseUserTime.CheckedChanged
        If (rbUseUserTime.Checked) Then
            Me.dtpDate.Enabled = True
            Me.dtpTime.Enabled = True
        Else
            Me.dtpDate.Enabled = False
            Me.dtpTime.Enabled = False
        End If
    End Sub
End Class
