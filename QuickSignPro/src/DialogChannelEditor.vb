' A dialog for creating or editing one channel record in the channel table held by a
' DataManagerQS, plus grid-driven deletion of channel rows. Each constructor calls _new to fix the
' mode (new or edit), the source row and the data manager, and Load then fills the controls from
' that state. OK runs ApplyUpdatesToDataTable, which validates the name, writes a new or existing
' row, flags players whose playlist matches the old channel name, and saves the channel table and
' then the player table to the database. DeleteRows and DeleteChannelRows select the given grid
' rows, confirm with the user, mark the rows deleted and save, rolling the table back on failure.
Imports System.Windows.Forms
Imports System.Data
Imports CodeProject
Imports CodeProject.Dialog
Imports CCMServerLib

Public Class DialogChannelEditor

    Implements IDGVEditor

    Private Const MSG_NOTHING_TO_DELETE As String = "Please select item(s) to delete"
    Private Const MSG_NOTHING_TO_EDIT As String = "Please select item(s) to edit"

    ''' <summary>
    ''' Default captions; the public properties below can replace them before the dialog is shown or
    ''' before a delete runs.
    ''' </summary>
    Private mEditRowCaption As String = "Edit Channel"
    Private mEditMultipleRowsCaption As String = "Edit Multiple Items"
    Private mCreateRowCaption As String = "New Channel"
    Private mOkayToDeleteCaption As String = "Are you sure you want to delete the selected item(s)?"
    Private mNothingToDeleteCaption As String = MSG_NOTHING_TO_DELETE
    Private mNothingToEditCaption As String = MSG_NOTHING_TO_EDIT

    Private mDataManager As DataManagerQS
    ''' <summary>
    ''' Row being edited; Nothing in create mode. The edit path writes straight into this row, so
    ''' the change is visible in the table before the database save.
    ''' </summary>
    Private m_channelRow As System.Data.DataRow

    ''' <summary>
    ''' Selects create or edit behaviour in both Load and ApplyUpdatesToDataTable.
    ''' </summary>
    Private bNewItem As Boolean

    Public Sub New(ByVal dm As DataManagerQS)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _new(True, dm, Nothing)

    End Sub

    Public Sub New(ByVal dm As DataManagerQS, ByVal dr As System.Data.DataRow)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        _new(False, dm, dr)

    End Sub

    ''' <summary>
    ''' Maps database column names to the text boxes that show them.
    ''' </summary>
    Private dbnameToControl As Dictionary(Of String, Windows.Forms.Control)
    ''' <summary>
    ''' Called by both constructors after InitializeComponent, because the map refers to controls
    ''' created there.
    ''' </summary>
    Public Sub _new(ByVal newItem As Boolean, ByVal dm As DataManagerQS, ByVal dr As System.Data.DataRow)
        dbnameToControl = New Dictionary(Of String, Windows.Forms.Control)
        dbnameToControl.Clear()
        dbnameToControl.Add("channel_name", tbChannelName)
        dbnameToControl.Add("channel_description", tbDescription)

        m_channelRow = dr

        mDataManager = dm

        bNewItem = newItem
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' The dialog closes with OK only after the table and database update succeed; on failure a
        ' message has been shown and the dialog stays open for correction.
        If ApplyUpdatesToDataTable() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Pairs a channel-info table with a playlist table.
    ''' </summary>
    Private Class DDLuserData
        Public ChannelInfoDT As CCMDataTable
        Public playlistDT As CCMDataTable
    End Class

    Private Sub DialogChannelEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'populate variables

        Dim channel_name As String
        'dialog as opened to say edit. If not create a new item to edit

        Dim bIsEditSingleItem As Boolean = False
        Dim dr_new As DataRow = Nothing

        channel_name = ""
        If bNewItem Then
            Dim i As Integer
            Dim bNewNameNeeded As Boolean = True

            i = 0
            ' Tries "Channel 1", "Channel 2", ... against the table's primary key until one is
            ' absent. With "Channel 1" and "Channel 2" present, the loop checks 1, then 2, then
            ' stops at 3 and proposes "Channel 3".
            While bNewNameNeeded
                i = i + 1
                channel_name = String.Format("Channel {0}", i)
                Dim dr As System.Data.DataRow = mDataManager.DataTableChannelInfo.Table.Rows.Find(channel_name)
                If IsNothing(dr) Then
                    bNewNameNeeded = False
                End If
            End While

            'initialize varaibles

            rbIsTuner.Checked = True

        Else
            'interogate the row to get the information

            bIsEditSingleItem = True

            channel_name = m_channelRow(0) 'field 0 is the key

            Dim sType As String = mDataManager.DataTableChannelInfo.GetData(m_channelRow, DTChannelInfo.cIndex.channel_type, "")
            ' Case-insensitive match, so "tuner" and "TUNER" both count; any other value,
            ' including the empty default for a missing field, is shown as a stream.
            Dim bIsTuner As Boolean = If(String.Compare(sType, "Tuner", True) = 0, True, False)
            If bIsTuner Then
                ' The Checked property is only set when it differs, so no CheckedChanged event may
                ' fire here; the explicit EnableItems call below covers that.
                If rbIsTuner.Checked = False Then rbIsTuner.Checked = True
                tbChannel.Text = mDataManager.DataTableChannelInfo.GetData(m_channelRow, DTChannelInfo.cIndex.channel_data, "")
            Else
                If rbIsStream.Checked = False Then rbIsStream.Checked = True
                tbStreamURL.Text = mDataManager.DataTableChannelInfo.GetData(m_channelRow, DTChannelInfo.cIndex.channel_data, "")

            End If

        End If
        ' Syncs the enabled tuner and stream fields with whichever radio button is now checked.
        EnableItems()

        'set the caption
        If bNewItem Then
            tbChannelName.Text = channel_name
            Text = CreateRowCaption
        ElseIf bIsEditSingleItem Then
            Text = EditRowCaption
        Else
            Text = EditMultipleRowsCaption
        End If
        If Not bNewItem Then
            ' Column 0 holds the key name and column 2 fills the description box.
            tbChannelName.Text = CStr(m_channelRow(0))
            tbDescription.Text = CStr(m_channelRow(2))
        End If

    End Sub

    Public Function ApplyUpdatesToDataTable() As Boolean
        ' Surrounding spaces are removed and the trimmed text is written back to the box, so the
        ' later writes from tbChannelName.Text store the trimmed name.
        Dim sInput As String = tbChannelName.Text.Trim
        Dim sNewName As String

        'channel need a name, if new, or existing, must have a unique one
        If tbChannelName.Text <> sInput Then
            tbChannelName.Text = sInput
        End If
        sNewName = sInput

        If sNewName.Length = 0 Then
            MsgBox.Show(Me, "Please enter a channel name", "")
            Return False
        End If

        'Before saving changes, check the file name for duplicates
        If bNewItem Then
            Dim dr As System.Data.DataRow = mDataManager.DataTableChannelInfo.Table.Rows.Find(sNewName)
            If IsNothing(dr) = False Then
                MsgBox.Show(Me, "Channel name " & sNewName & " already exists. Please choose a different name", "")
                Return False
            End If
        End If


        ' A new row gets its name, description, type and one data value; the data comes from the
        ' channel box for a tuner and from the stream URL box otherwise.
        If bNewItem Then
            'create a new item
            Dim dr As System.Data.DataRow = mDataManager.DataTableChannelInfo.Table.NewRow


            dr(DTChannelInfo.cIndex.channel_name) = tbChannelName.Text
            dr(DTChannelInfo.cIndex.description) = tbDescription.Text

            If rbIsTuner.Checked Then
                dr(DTChannelInfo.cIndex.channel_type) = DTChannelInfo.Channel_Types.Tuner.ToString
                dr(DTChannelInfo.cIndex.channel_data) = tbChannel.Text
            Else
                dr(DTChannelInfo.cIndex.channel_type) = DTChannelInfo.Channel_Types.Stream.ToString
                dr(DTChannelInfo.cIndex.channel_data) = tbStreamURL.Text
            End If
            mDataManager.DataTableChannelInfo.Table.Rows.Add(dr)
        Else
            'handle edit
            Dim sExisitngChannelName As String
            ' The old name must be read before it is overwritten below, since it serves both the
            ' rename check and the player matching.
            sExisitngChannelName = mDataManager.DataTableChannelInfo.GetData(m_channelRow, DTChannelInfo.cIndex.channel_name, "")
            If sExisitngChannelName <> sNewName Then
                'channge in the name
                Dim dr As System.Data.DataRow = mDataManager.DataTableChannelInfo.Table.Rows.Find(sNewName)
                If IsNothing(dr) = False Then
                    MsgBox.Show(Me, "Channel name " & sNewName & " already exists. Please choose a different name", "")
                    Return False
                End If

                mDataManager.DataTableChannelInfo.SetData(m_channelRow, DTChannelInfo.cIndex.channel_name, sNewName)

            End If
            mDataManager.DataTableChannelInfo.SetData(m_channelRow, DTChannelInfo.cIndex.description, tbDescription.Text)

            If rbIsTuner.Checked Then
                mDataManager.DataTableChannelInfo.SetData(m_channelRow, DTChannelInfo.cIndex.channel_type, DTChannelInfo.Channel_Types.Tuner.ToString)
                mDataManager.DataTableChannelInfo.SetData(m_channelRow, DTChannelInfo.cIndex.channel_data, tbChannel.Text)
            Else
                mDataManager.DataTableChannelInfo.SetData(m_channelRow, DTChannelInfo.cIndex.channel_type, DTChannelInfo.Channel_Types.Stream.ToString)
                mDataManager.DataTableChannelInfo.SetData(m_channelRow, DTChannelInfo.cIndex.channel_data, tbStreamURL.Text)
            End If


            'update any sequences using this channel id

            Dim bSeqChanged As Boolean = False

            ' Only the edit path reaches here. A player is flagged when its deserialized playlist
            ' name equals the channel's name before this edit. Players with empty PlaylistData are
            ' skipped.
            For Each r As System.Data.DataRow In mDataManager.DataTablePlayerInfo.Table.Rows

                ' A player with no playlist gets the empty default and is skipped by the length
                ' test.
                Dim sSeqXML As String = mDataManager.DataTablePlayerInfo.GetData(r, DTPlayerInfo.cIndex.media_playlist, "")

                If sSeqXML.Length <> 0 Then
                    Dim sq_obj As PlayListObj = PlayListObj.DeSerialize(sSeqXML)
                    If sq_obj.PlayListName = sExisitngChannelName Then
                        ' The "Y" flag marks the player row as modified so the player table save
                        ' below writes it.
                        mDataManager.DataTablePlayerInfo.SetData(r, DTPlayerInfo.cIndex.pl_changed, "Y"c)
                    End If
                End If
            Next


        End If

        'now update the database 
        Dim sErr As String = ""
        ' The channel table is saved first. On failure, RejectChanges discards every pending
        ' change in that table, not only this edit, and False keeps the dialog open.
        If mDataManager.DataTableChannelInfo.ApplyChangesToDB(sErr) = False Then
            MsgBox.Show(Me, "database error! " & sErr, "")
            mDataManager.DataTableChannelInfo.Table.RejectChanges()
            Return False
        End If

        'save all the players that have changed
        If mDataManager.DataTablePlayerInfo.ApplyChangesToDB(sErr) = False Then
            MsgBox.Show(Me, "database error! " & sErr, "")
            mDataManager.DataTablePlayerInfo.Table.RejectChanges()
            Return False
        End If
        Return True

    End Function

#Region "handle CDGV"

    Public Sub CreateRow(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.CreateRow

    End Sub

    ''' <summary>
    ''' Load uses this as the window title in create mode.
    ''' </summary>
    Public Property CreateRowCaption() As String Implements IDGVEditor.CreateRowCaption
        Get
            Return mCreateRowCaption
        End Get
        Set(ByVal Value As String)
            mCreateRowCaption = Value
        End Set
    End Property

    Public Sub DeleteAllRows(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.DeleteAllRows

    End Sub

    Public Sub DeleteRows(ByVal CDGV As CCMServerLib.CCMDataGridView, ByVal RowsToDelete As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) Implements IDGVEditor.DeleteRows

        ' The grid must be a DGVChannels; any other grid type makes CType throw
        ' InvalidCastException.
        Dim DGV As DGVChannels = CType(CDGV, DGVChannels)
        'Select the items in the grid to delete
        CDGV.SelectNone()
        For Each DGVR As DataGridViewRow In RowsToDelete
            DGVR.Selected = True
        Next

        'what are they?
        Dim selected_rows As List(Of DataRow) = CDGV.GetSelectedRows

        If selected_rows.Count = 0 Then
            'nothing highlighted
            MsgBox.Show(Me, mNothingToDeleteCaption, "")
        Else
            ' Answering No exits with the new selection left in place and nothing deleted.
            If MsgBox.Show(Me, mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub
        End If

        'if already chosen, then rows already marked as deleted

        DGVEditor._DeleteSelectedRows(DGV)

        Dim sErrMsg As String = ""
        ' Success needs no further action; on failure RejectChanges restores the rows that had
        ' been marked deleted.
        If CDGV.CCMDT.ApplyChangesToDB(sErrMsg) Then

        Else
            'failed for some reason
            MsgBox.Show(Me, "Database error!" & sErrMsg, "")
            CDGV.CCMDT.Table.RejectChanges()

        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as DeleteRows, but parents its prompts to the grid and returns True
    ''' only when the rows were deleted and saved. It returns False when the user declines or the
    ''' database save fails.
    ''' </summary>
    Public Function DeleteChannelRows(ByVal CDGV As CCMServerLib.CCMDataGridView, ByVal RowsToDelete As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) As Boolean

        Dim DGV As DGVChannels = CType(CDGV, DGVChannels)
        'Select the items in the grid to delete
        CDGV.SelectNone()
        For Each DGVR As DataGridViewRow In RowsToDelete
            DGVR.Selected = True
        Next

        'what are they?
        Dim selected_rows As List(Of DataRow) = CDGV.GetSelectedRows

        If selected_rows.Count = 0 Then
            'nothing highlighted
            MsgBox.Show(CDGV.DGV, mNothingToDeleteCaption, "")
        Else
            If MsgBox.Show(CDGV.DGV, mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Return False
        End If

        'if already chosen, then rows already marked as deleted

        DGVEditor._DeleteSelectedRows(DGV)

        Dim sErrMsg As String = ""
        If CDGV.CCMDT.ApplyChangesToDB(sErrMsg) Then

        Else
            'failed for some reason
            MsgBox.Show(Me, "Database error!" & sErrMsg, "")
            CDGV.CCMDT.Table.RejectChanges()

            Return False

        End If
        Return True
    End Function

    Public Sub DeleteSelectedRows(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.DeleteSelectedRows
    End Sub

    Public Sub EditAllRows(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.EditAllRows

    End Sub

    ''' <summary>
    ''' Load uses this as the title for the branch that is neither create nor single-row edit.
    ''' </summary>
    Public Property EditMultipleRowsCaption() As String Implements IDGVEditor.EditMultipleRowsCaption
        Get
            Return mEditMultipleRowsCaption
        End Get
        Set(ByVal Value As String)
            mEditMultipleRowsCaption = Value
        End Set
    End Property

    Public Property EditRowCaption() As String Implements IDGVEditor.EditRowCaption
        Get
            Return mEditRowCaption
        End Get
        Set(ByVal Value As String)
            mEditRowCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' Shown by the delete methods when the grid has no rows selected.
    ''' </summary>
    Public Property NothingToDeleteCaption() As String
        Get
            Return mNothingToDeleteCaption
        End Get
        Set(ByVal Value As String)
            mNothingToDeleteCaption = Value
        End Set
    End Property

    Public Property NothingToEditCaption() As String
        Get
            Return mNothingToEditCaption
        End Get
        Set(ByVal Value As String)
            mNothingToEditCaption = Value
        End Set
    End Property

    Public Sub EditRows(ByVal CDGV As CCMServerLib.CCMDataGridView, ByVal RowsToEdit As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) Implements IDGVEditor.EditRows

    End Sub

    Public Sub EditSelectedRows(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.EditSelectedRows

    End Sub


#End Region


    ''' <summary>
    ''' Enables the tuner channel field and its label when the tuner option is checked, and the
    ''' stream URL field and label otherwise, so only the field for the chosen type can be edited.
    ''' </summary>
    Private Sub EnableItems()
        'enable the channel
        If rbIsTuner.Checked = True Then
            'enable the tuner stuff
            tbChannel.Enabled = True
            lblChannel.Enabled = True
            tbStreamURL.Enabled = False
            lblStreamURL.Enabled = False
        Else
            'enable the stream stuff
            tbChannel.Enabled = False
            lblChannel.Enabled = False
            tbStreamURL.Enabled = True
            lblStreamURL.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' CheckedChanged fires both when the box is checked and when it is cleared, so this single
    ''' handler refreshes the fields whichever way rbIsTuner changes.
    ''' </summary>
    Private Sub rbIsTuner_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbIsTuner.CheckedChanged
        EnableItems()
    End Sub
End Class
