' A modal dialog that creates, copies or edits one record of the data manager's schedule table,
' which holds a name, a description and a serialized WebLoaderProject. On load it picks a name,
' fills the default playlist and layout combo boxes, and then either starts an empty project or
' deserializes the record's project into a grid with one row per WLPSchedule. Each grid row keeps
' its full serialized WLPSchedule, and GetWLP rebuilds the project from those rows and the two
' combo selections. OK writes the record and pushes it to the database. Closing compares a fresh
' serialization with savedWLPStr, the snapshot taken at load or save, to warn about unsaved
' changes.
Imports CCMServerLib

Public Class DialogScheduleEditor
    Inherits Form
    Implements IDGVEditor

    Const MSG_NOTHING_TO_DELETE As String = "Please select item(s) to delete"
    Const MSG_NOTHING_TO_EDIT As String = "Please select item(s) to edit"
    ''' <summary>
    ''' Combo box entry pairing display text with a key. ToString returns Text so the ComboBox shows
    ''' it, while Value is what gets stored in, and matched against, the project's default_pl and
    ''' default_layout.
    ''' </summary>
    Private Class cbItem
        Public Text As String = ""
        Public Value As String = ""
        Public Overrides Function toString() As String
            Return text
        End Function
        Public Sub New(cbText As String, cbValue As String)
            Text = cbText
            Value = cbValue
        End Sub
    End Class

    'constructor for new
    Public Sub New(ByVal dm As DataManagerQS)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _new(true, dm, Nothing)
    End Sub

    'constructor for edit
    Public Sub New(ByVal dm As DataManagerQS,dr As DataRow)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _new(False, dm, dr)
    End Sub

    ''' <summary>
    ''' Stores the state that the Load handler reads. bCopyItem is reset to False here, so
    ''' ShowMakeCopy must set it after construction and before ShowDialog. For a new item dr is
    ''' Nothing, and schedRow is only indexed in the copy and edit paths.
    ''' </summary>
    Public Sub _new(ByVal newItem As Boolean, ByVal dm As DataManagerQS, dr As DataRow)
        schedRow = dr
        mDataManager = dm
        bNewItem = newItem
        bCopyItem = False
    End Sub

    ''' <summary>
    ''' The dialog closes only when the update succeeds. On failure ApplyUpdatesToDataTable has
    ''' already shown its message, and the user stays in the dialog to correct the input.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'apply changes

        If ApplyUpdatesToDataTable() then
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Close still passes through FormClosing, so unsaved grid or combo changes trigger the
    ''' confirmation there.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Runs for both OK and Cancel. After a successful OK, savedWLPStr equals the saved
    ''' serialization, so no prompt appears; otherwise any difference between the current project
    ''' and the snapshot asks for confirmation.
    ''' </summary>
    Private Sub DialogScheduleEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not mbAllowClose Then
            e.Cancel = True
            Exit Sub
        End If

        Dim wlp As WebLoaderProject = GetWLP()
        If wlp.Serialize() <> savedWLPStr Then
            If CodeProject.Dialog.MsgBox.Show("You have unsaved changes. Cancel anyway?", "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' The grid table and its view are created here rather than in the constructor, so they exist
    ''' before the grid edit, delete and copy events can fire.
    ''' </summary>
    Private Sub DialogScheduleEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mDT = New DTWebLoaderSchedule()
        mDGV = New DGVWebLoaderSchedules(DataGridView1, mDT)
        mDGV.DGV.Dock = DockStyle.None

        AddHandler mDGV.EditEvent, AddressOf ScheduleEditEvent
        AddHandler mDGV.DeleteEvent, AddressOf ScheduleDeleteEvent
        AddHandler mDGV.CopyEvent, AddressOf ScheduleCopyEvent

        Dim bJustOneRow As Boolean = False

        ' Both combo boxes must be filled before NewProject or LoadFromDB runs, because those
        ' select items by index or by Value.
        FillDefaultPLList()
        FillDefaultLayoutList()

        'determine the new schedule's name
        Dim newSchedName As String = ""
        ' Finds the first free name by probing the schedule table's primary key. For example, if
        ' "Schedule 1" and "Schedule 2" exist, ctr 1 and 2 are found and ctr 3 yields "Schedule
        ' 3".
        If bNewItem Then
            Dim ctr As Integer = 0
            Dim bBadName As Boolean = True
            Do
                ctr += 1
                newSchedName = String.Format("Schedule {0}", ctr)
                Dim existingRow As DataRow = mDataManager.DataTableScheduleInfo.Table.Rows.Find(newSchedName)
                If IsNothing( existingRow ) Then
                    bBadName = False
                End If
            Loop While bBadName
        ElseIf bCopyItem
            ' Column 0 of the source row is its name. If "Copy 1 of Lobby" already exists, the
            ' loop moves on to "Copy 2 of Lobby", and so on, until Find returns Nothing.
            Dim existingSchedName = schedRow(0)
            Dim ctr As Integer = 0
            Dim bBadName As Boolean = True
            Do
                ctr += 1
                newSchedName = String.Format("Copy {0} of {1}", ctr, existingSchedName)
                Dim existingRow As DataRow = mDataManager.DataTableScheduleInfo.Table.Rows.Find(newSchedName)
                If IsNothing(existingRow) Then
                    bBadName = False
                End If
            Loop While bBadName
        Else
            ' Editing keeps the existing name, which ApplyUpdatesToDataTable later compares
            ' against to detect a rename.
            bJustOneRow = True
            newSchedName = schedRow(0)
        End If
        tbScheduleName.Text = newSchedName

        If bNewItem OrElse bCopyItem Then
            Text = CreateRowCaption
        ElseIf bJustOneRow Then
            Text = EditRowCaption
        Else
            Text = EditMultipleRowsCaption
        End If

        ' The copy and edit paths both take the description from column 1 of the source row.
        If Not bNewItem Then
            tbDescription.Text = schedRow(1)
        End If

        ' A copy also goes through LoadFromDB, so it starts with the source record's schedules and
        ' defaults, and its snapshot is the source's project string.
        If bNewItem Then
            NewProject()
        Else
            LoadFromDB()
        End If

        ' Binding starts only after the rows are in place.
        mDGV.StartDataBinding()
    End Sub

    Private Sub FillDefaultPLList()
        Dim dm As DataManagerQS = Main.DataManager

        Dim editorSelection As Integer = -1

        cbDefaultPL.Items.Clear()
        cbDefaultPL.Items.Add(New cbItem("<none>", "<none>"))
        For Each row As DataRow In dm.DataTablePlaylistInfo.Table.Rows
            Dim key As String = CStr(dm.DataTablePlaylistInfo.GetData(row, 0, "?"))
            Dim desc As String = CStr(dm.DataTablePlaylistInfo.GetData(row, 1, ""))

            If desc.Length <> 0 Then
                desc = key & " - " & desc
            Else
                desc = key
            End If

            cbDefaultPL.Items.Add(New cbItem(desc, key))
        Next

        If cbDefaultPL.Items.Count <> 0 Then
            cbDefaultPL.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Same construction as FillDefaultPLList, but sourced from the template table, which supplies
    ''' the layout choices.
    ''' </summary>
    Private Sub FillDefaultLayoutList()
        Dim dm As DataManagerQS = Main.DataManager

        Dim editorSelection As Integer = -1

        cbDefaultLayout.Items.Clear()
        cbDefaultLayout.Items.Add(New cbItem("<none>", "<none>"))
        For Each row As DataRow In dm.DataTableTemplateInfo.Table.Rows
            Dim key As String = CStr(dm.DataTableTemplateInfo.GetData(row, 0, "?"))
            Dim desc As String = CStr(dm.DataTableTemplateInfo.GetData(row, 1, ""))

            If desc.Length <> 0 Then
                desc = key & " - " & desc
            Else
                desc = key
            End If

            cbDefaultLayout.Items.Add(New cbItem(desc, key))
        Next

        If cbDefaultLayout.Items.Count <> 0 Then
            cbDefaultLayout.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Only an OK from DialogWLSchedule adds a row. AcceptChanges leaves the row unchanged in mDT,
    ''' because grid rows reach the database only inside the project string that GetWLP builds on
    ''' save.
    ''' </summary>
    Private Sub btnNewSchedule_Click(sender As Object, e As EventArgs) Handles btnNewSchedule.Click
        Dim wlps As New WLPSchedule()
        If DialogWLSchedule.NewSchedule(wlps) <> Windows.Forms.DialogResult.OK Then
            Return
        End If

        Dim nrow As DataRow = mDT.Table.NewRow()
        SetScheduleRow(nrow, wlps)
        mDT.Table.Rows.Add(nrow)
        mDT.Table.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Serialized project as last loaded or saved, used by FormClosing to detect unsaved changes.
    ''' </summary>
    Private savedWLPStr As String = ""
    ''' <summary>
    ''' Column 2 holds the serialized project. If it cannot be deserialized, the method returns
    ''' before the grid is filled and before savedWLPStr is set.
    ''' </summary>
    Private Sub LoadFromDB()
        tbDescription.Text = schedRow(1)

        Dim s As String = schedRow(2)
        Dim wlp As WebLoaderProject = WebLoaderProject.DeSerialize(s)
        If IsNothing(wlp) Then
            CodeProject.Dialog.MsgBox.Show("Invalid data")
            Return
        End If

        If wlp.default_pl.Length = 0 Then
            cbDefaultPL.SelectedIndex = 0
        Else
            Dim bNotFound As Boolean = True
            For Each cbSel As cbItem In cbDefaultPL.Items
                If cbSel.Value = wlp.default_pl Then
                    cbDefaultPL.SelectedItem = cbSel
                    bNotFound = False
                    Exit For
                End If
            Next
            If bNotFound Then
                CodeProject.Dialog.MsgBox.Show("Default playlist not found: " & wlp.default_pl, "")
                cbDefaultPL.SelectedIndex = 0
            End If
        End If

        If wlp.default_layout.Length = 0 Then
            cbDefaultLayout.SelectedIndex = 0
        Else
            Dim bNotFound As Boolean = True
            For Each cbSel As cbItem In cbDefaultLayout.Items
                If cbSel.Value = wlp.default_layout Then
                    cbDefaultLayout.SelectedItem = cbSel
                    bNotFound = False
                    Exit For
                End If
            Next
            If bNotFound Then
                CodeProject.Dialog.MsgBox.Show("Default layout not found: " & wlp.default_layout, "")
                cbDefaultLayout.SelectedIndex = 0
            End If
        End If

        ' Clears any earlier rows so the grid holds exactly the project's schedules, in their
        ' stored order.
        mDT.Table.Rows.Clear()
        mDT.Table.AcceptChanges()

        For Each wlps As WLPSchedule In wlp.schedules
            Dim nrow As DataRow = mDT.Table.NewRow()
            SetScheduleRow(nrow, wlps)
            mDT.Table.Rows.Add(nrow)
            mDT.Table.AcceptChanges()
        Next

        ' The snapshot is the raw stored string, not a re-serialization of the loaded project.
        savedWLPStr = s
    End Sub

    ''' <summary>
    ''' Columns 1 to 5 carry display values, while column 6 holds the whole serialized WLPSchedule.
    ''' Column 6 is what edit, copy and GetWLP read back, so it is the authoritative copy of the
    ''' entry. The same row is returned.
    ''' </summary>
    Private Function SetScheduleRow(ByRef row As DataRow, wlps As WLPSchedule) As DataRow
        mDT.SetData(row, 1, wlps.playlist_name)
        mDT.SetData(row, 2, wlps.layout_name)
        mDT.SetData(row, 3, wlps.start_time)
        mDT.SetData(row, 4, wlps.end_time)
        mDT.SetData(row, 5, wlps.MakeEnabledDaysString())
        mDT.SetData(row, 6, wlps.Serialize())

        Return row
    End Function


    ''' <summary>
    ''' The entry is rebuilt from column 6, DialogWLSchedule fills newWLPSched from it, and only an
    ''' OK overwrites the row in place. Cancel leaves the row untouched.
    ''' </summary>
    Private Sub ScheduleEditEvent(row As DataRow)
        Dim s As String = CStr(mDT.GetData(row, 6, Nothing))
        Dim wlpSched As WLPSchedule = WLPSchedule.DeSerialize(s)
        If IsNothing(wlpSched) Then
            CodeProject.Dialog.MsgBox.Show("Error reading schedule data", "")
            Return
        End If

        Dim newWLPSched = New WLPSchedule()

        If DialogWLSchedule.EditSchedule(wlpSched, newWLPSched) = Windows.Forms.DialogResult.OK Then
            SetScheduleRow(row, newWLPSched)
            mDT.Table.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' AcceptChanges right after Delete removes the row from the table, so GetWLP no longer sees
    ''' it.
    ''' </summary>
    Private Sub ScheduleDeleteEvent(row As DataRow)
        row.Delete()
        mDT.Table.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Duplicates the entry unchanged as a new row appended at the end of the grid table.
    ''' </summary>
    Private Sub ScheduleCopyEvent(row As DataRow)
        Dim s As String = CStr(mDT.GetData(row, 6, Nothing))
        Dim wlpSched As WLPSchedule = WLPSchedule.DeSerialize(s)
        If IsNothing(wlpSched) Then
            CodeProject.Dialog.MsgBox.Show("Error reading schedule data", "")
            Return
        End If

        Dim nrow As DataRow = mDT.Table.NewRow()
        SetScheduleRow(nrow, wlpSched)
        mDT.Table.Rows.Add(nrow)
        mDT.Table.AcceptChanges()
    End Sub

    Private Sub NewProject()
        cbDefaultLayout.SelectedIndex = 0
        cbDefaultPL.SelectedIndex = 0

        mDT.Table.Rows.Clear()
        mDT.Table.AcceptChanges()

        Dim wlp As WebLoaderProject = GetWLP()
        savedWLPStr = wlp.Serialize()
    End Sub

    ''' <summary>
    ''' The combos must have a selected item, which the fill methods guarantee. Schedules are added
    ''' in table row order, and the method returns Nothing as soon as any row's column 6 fails to
    ''' deserialize.
    ''' </summary>
    Private Function GetWLP() As WebLoaderProject
        Dim wlp As New WebLoaderProject()
        Dim cbI As cbItem = CType(cbDefaultPL.SelectedItem, cbItem)
        wlp.default_pl = cbI.Value
        cbI = CType(cbDefaultLayout.SelectedItem, cbItem)
        wlp.default_layout = cbI.Value

        For Each row As DataRow In mDT.Table.Rows
            Dim s As String = CStr(mDT.GetData(row, 6, Nothing))
            Dim wlpSched As WLPSchedule = WLPSchedule.DeSerialize(s)
            If IsNothing(wlpSched) Then
                Return Nothing
            End If

            wlp.schedules.Add(wlpSched)
        Next

        Return wlp
    End Function

    Private Sub btnHelp_Click(sender As Object, e As EventArgs)

    End Sub

    Public Sub CreateRow(ByVal CDGV As CCMDataGridView) Implements IDGVEditor.CreateRow

    End Sub

    ''' <summary>
    ''' Used as the window title when creating or copying a schedule.
    ''' </summary>
    Private mCreateRowCaption As String = "New Schedule"
    Public Property CreateRowCaption As String Implements IDGVEditor.CreateRowCaption
        Get
            Return mCreateRowCaption
        End Get
        Set(value As String)
            mCreateRowCaption = value
        End Set
    End Property

    Public Sub DeleteAllRows(ByVal CDGV As CCMDataGridView) Implements IDGVEditor.DeleteAllRows

    End Sub

    ''' <summary>
    ''' Confirmation text shared by DeleteRows and DeleteSchedRows.
    ''' </summary>
    Private mOkayToDeleteCaption As String = "Are you sure you want to delete the selected item(s)?"

    Private mNothingToDeleteCaption As String = MSG_NOTHING_TO_DELETE
    Public Property NothingToDeleteCaption As String
        Get
            Return mNothingToDeleteCaption
        End Get
        Set(value As String)
            mNothingToDeleteCaption = value
        End Set
    End Property

    ''' <summary>
    ''' The given grid rows are reselected so that GetSelectedRows returns exactly them. Only a No
    ''' to the confirmation leaves early. If ApplyChangesToDB fails, RejectChanges restores the
    ''' grid's table to its last accepted state.
    ''' </summary>
    Public Sub DeleteRows(ByVal CDGV As CCMDataGridView, RowsToDelete As List(Of DataGridViewRow)) Implements IDGVEditor.DeleteRows
        ' The implicit conversion requires the passed grid to be a DGVSchedules, or it throws
        ' InvalidCastException.
        Dim dgvs As DGVSchedules = CDGV

        'select the rows that will be deleted
        CDGV.SelectNone()
        For Each r As DataGridViewRow In RowsToDelete
            r.Selected = True
        Next

        Dim rowsToDeleteArr As List(Of DataRow) = CDGV.GetSelectedRows()
        If rowsToDeleteArr.Count = 0 Then
            'nothing to delete
            CodeProject.Dialog.MsgBox.Show(Me, mNothingToDeleteCaption, "")
        Else
            If CodeProject.Dialog.MsgBox.Show(Me, mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                'abort
                Exit Sub
            End If
        End If

        DGVEditor._DeleteSelectedRows(dgvs)
        Dim rejectString As String = ""
        If False = CDGV.CCMDT.ApplyChangesToDB(rejectString) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Database error!" & rejectString, "")
            CDGV.CCMDT.Table.RejectChanges()
        End If

    End Sub

    Public Sub DeleteSelectedRows(ByVal CDGV As CCMDataGridView) Implements IDGVEditor.DeleteSelectedRows

    End Sub

    Public Sub EditAllRows(ByVal CDGV As CCMDataGridView) Implements IDGVEditor.EditAllRows

    End Sub

    ''' <summary>
    ''' Window title used when the dialog is neither creating nor editing a single record.
    ''' </summary>
    Private mEditMultipleRowsCaption As String = "Edit Multiple Items"
    Public Property EditMultipleRowsCaption As String Implements IDGVEditor.EditMultipleRowsCaption
        Get
            Return mEditMultipleRowsCaption
        End Get
        Set(value As String)
            mEditMultipleRowsCaption = value
        End Set
    End Property

    ''' <summary>
    ''' Window title when editing one existing schedule record.
    ''' </summary>
    Private mEditRowCaption As String = "Edit Schedule"
    Public Property EditRowCaption As String Implements IDGVEditor.EditRowCaption
        Get
            Return mEditRowCaption
        End Get
        Set(value As String)
            mEditRowCaption = value
        End Set
    End Property

    Private mNothingToEditCaption As String = MSG_NOTHING_TO_EDIT
    Public Property NothingToEditCaption As String
        Get
            Return mNothingToEditCaption
        End Get
        Set(value As String)
            mNothingToEditCaption = value
        End Set
    End Property

    Public Sub EditRows(ByVal CDGV As CCMDataGridView, RowsToEdit As List(Of DataGridViewRow)) Implements IDGVEditor.EditRows
        
    End Sub

    Public Sub EditSelectedRows(ByVal CDGV As CCMDataGridView) Implements IDGVEditor.EditSelectedRows

    End Sub

    ''' <summary>
    ''' Same flow as DeleteRows, but it reports the outcome: False on a No answer or a database
    ''' failure, True otherwise. Prompts are parented to the grid control.
    ''' </summary>
    Public Function DeleteSchedRows(ByVal CDGV As CCMDataGridView, RowsToDelete As List(Of DataGridViewRow)) As Boolean
        Dim dgvs As DGVSchedules = CDGV

        'select the rows that will be deleted
        CDGV.SelectNone()
        For Each r As DataGridViewRow In RowsToDelete
            r.Selected = True
        Next

        Dim rowsToDeleteArr As List(Of DataRow) = CDGV.GetSelectedRows()
        If rowsToDeleteArr.Count = 0 Then
            'nothing to delete
            CodeProject.Dialog.MsgBox.Show(CDGV.DGV, mNothingToDeleteCaption, "")
        Else
            If CodeProject.Dialog.MsgBox.Show(CDGV.DGV, mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                'abort
                Return false
            End If
        End If

        DGVEditor._DeleteSelectedRows(dgvs)
        Dim rejectString As String = ""
        If False = CDGV.CCMDT.ApplyChangesToDB(rejectString) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Database error!" & rejectString, "")
            CDGV.CCMDT.Table.RejectChanges()
            Return false
        End If

        Return True
    End Function

    ''' <summary>
    ''' The name is trimmed and written back so the user sees what gets saved, and an empty name is
    ''' rejected. New and copied records must not collide with an existing primary key. An edit
    ''' checks for a collision only when the name changed.
    ''' </summary>
    Public Function ApplyUpdatesToDataTable() As Boolean

        Dim scheduleName As String = tbScheduleName.Text.Trim()
        If tbScheduleName.Text <> scheduleName Then
            tbScheduleName.Text = scheduleName
        End If
        Dim newName As String = scheduleName
        If newName.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a schedule name", "")
            Return False
        End If

        If bNewItem OrElse bCopyItem Then
            Dim existingRow As DataRow = mDataManager.DataTableScheduleInfo.Table.Rows.Find(newName)
            If Not IsNothing(existingRow) Then
                CodeProject.Dialog.MsgBox.Show(Me, "Scehdule name " & newName & " already exists. Please choose a different name", "")
                Return False
            End If
        End If

        ' The project string is built before any table change, so a rejected name leaves the
        ' tables untouched.
        Dim wlp As WebLoaderProject = GetWLP()
        Dim wlpStr As String = wlp.Serialize()

        If bNewItem OrElse bCopyItem Then
            ' A new or copied record gets columns 0 to 2: name, description and the serialized
            ' project.
            Dim newRow As DataRow = mDataManager.DataTableScheduleInfo.Table.NewRow()
            newRow(0) = tbScheduleName.Text
            newRow(1) = tbDescription.Text
            newRow(2) = wlpStr
            
            mDataManager.DataTableScheduleInfo.Table.Rows.Add(newRow)
        Else
            'if the name has changed...
            Dim oldName As String = mDataManager.DataTableScheduleInfo.GetData(schedRow, 0, "")
            ' Renaming is validated against the table's primary key before any column is written.
            If oldName <> newName Then
                'make sure newName doesn't already exist. it is possible that the user only uppercase vs lowercase
                Dim existingRow As DataRow = mDataManager.DataTableScheduleInfo.Table.Rows.Find(newName)
                If Not IsNothing(existingRow) Then
                    CodeProject.Dialog.MsgBox.Show(Me, "Playlist name " & newName & " already exists. Please choose a different name", "")
                    Return False
                End If

                'name change okay
                mDataManager.DataTablePlaylistInfo.SetData(schedRow, 0, newName)
            End If

            'change description and wlp_string
            mDataManager.DataTableScheduleInfo.SetData(schedRow, 1, tbDescription.Text)
            ' Column 2 is replaced on every save, even when only the description changed.
            mDataManager.DataTableScheduleInfo.SetData(schedRow, 2, wlpStr)
        End If

        Dim rejectString As String = ""
        ' On failure, RejectChanges undoes the pending add or edits so the cached table matches
        ' the database, and False keeps the dialog open.
        If False = mDataManager.DataTableScheduleInfo.ApplyChangesToDB(rejectString) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & rejectString, "")
            mDataManager.DataTableScheduleInfo.Table.RejectChanges()
            Return False
        End If
        ' Updating the snapshot lets the following Close pass FormClosing without a prompt.
        savedWLPStr = wlpStr
        Return True
    End Function

    Private mDataManager As DataManagerQS
    ''' <summary>
    ''' Source record for edit and copy; Nothing when creating.
    ''' </summary>
    Private schedRow As DataRow
    Private bNewItem As Boolean
    Private bCopyItem As Boolean

    ''' <summary>
    ''' Working table with one row per schedule entry, displayed through mDGV.
    ''' </summary>
    Private mDT As DTWebLoaderSchedule
    Private mDGV As DGVWebLoaderSchedules

    'specialty, because this dialog messes with the datamanager source files directly, and not via datatables
    Private mbAllowClose As Boolean = True
    Private mFC As FileCopier = Nothing
    Private mLayoutTempPaths As List(Of String)

    ''' <summary>
    ''' Uses the edit constructor so schedRow is the source, then sets bCopyItem before ShowDialog
    ''' so Load takes the copy naming branch. The dialog is disposed before the result is returned.
    ''' </summary>
    Public Shared Function ShowMakeCopy(dm As DataManagerQS, rowToCopy As DataRow) As DialogResult
        Dim dlg As New DialogScheduleEditor(dm, rowToCopy)
        dlg.bCopyItem = True
        ShowMakeCopy = dlg.ShowDialog()
        dlg.Dispose()
    End Function
End Class
