' Dialog for creating, copying or editing one playlist row, plus IDGVEditor delete routines used
' from a playlist grid. Construction records the mode and the source row. Load picks the name and
' starts a thread-pool load that builds media tiles from the video, image and channel tables, and,
' for an edit or a copy, from the playlist's existing items. That load then marshals back to the
' UI thread to fill the content list and the playlist list. The user moves tiles across, reorders
' them and sets durations, and each tile's MediaFieldTAG carries the state that is saved. OK runs
' ApplyUpdatesToDataTable, which serializes the playlist into the row, flags players that use the
' old name and writes both tables to the database.
Imports CCMServerLib
Imports System.IO
Imports UMD.HCIL.Piccolo
Imports UMD.HCIL.Piccolo.Nodes


Public Class DialogPlayListEditor
    Inherits System.Windows.Forms.Form
    Implements IDGVEditor

    ''' <summary>
    ''' Kind of a media tile: it decides which table the item was loaded from, which radio filter
    ''' shows it, how its duration label reads and which PlaylistItem type it becomes on save.
    ''' </summary>
    Public Enum MediaFieldType
        mftVideo = 0
        mftImage = 1
        mftChannelTuner = 2
        mftChannelStream = 3
    End Enum

    ''' <summary>
    ''' Per-tile state stored in each ucMediaItem's Tag. ApplyUpdatesToDataTable and the duration
    ''' button read and write it, so the tag, not the label text, is what gets saved. For channels,
    ''' MediaFileName holds the channel name and MediaFullFileName holds the channel data string.
    ''' </summary>
    Private Class MediaFieldTAG
        Public MediaGroup As String
        Public MediaFileName As String
        Public MediaFileSize As Long
        Public MediaFullFileName As String
        Public Type As MediaFieldType = MediaFieldType.mftVideo
        Public Duration As Integer = 0
        Public pvi As Bitmap

        ''' <summary>
        ''' Shallow copy: every field is copied, and the preview Bitmap reference is shared, not
        ''' cloned. LoadMediaThread copies before overriding Duration, so a playlist entry's
        ''' duration never changes the content-list tag or other entries made from the same media.
        ''' </summary>
        Public Function Copy() As MediaFieldTAG
            Dim r As New MediaFieldTAG
            r.MediaGroup = Me.MediaGroup
            r.MediaFileName = Me.MediaFileName
            r.MediaFileSize = Me.MediaFileSize
            r.MediaFullFileName = Me.MediaFullFileName
            r.Type = Me.Type
            r.Duration = Me.Duration
            r.pvi = Me.pvi
            Return r
        End Function
    End Class

    Private Class DDLuserData
        Public playListInfoDT As CCMDataTable
        Public playlistDT As CCMDataTable
    End Class

    Private Class ThreadParms
        Public uh As Boolean = False
    End Class


    ''' <summary>
    ''' Captions for the dialog title and for the notice and confirmation boxes; they are exposed
    ''' through properties so callers can replace them.
    ''' </summary>
    Private mEditRowCaption As String = "Edit Playlist"
    Private mEditMultipleRowsCaption As String = "Edit Multiple Items"
    Private mCreateRowCaption As String = "New Playlist"
    Private mOkayToDeleteCaption As String = "Are you sure you want to delete the selected item(s)?"
    Private mNothingToDeleteCaption As String = MSG_NOTHING_TO_DELETE
    Private mNothingToEditCaption As String = MSG_NOTHING_TO_EDIT


    Private mDataManager As DataManagerQS
    ''' <summary>
    ''' Row in the playlist info table being edited, or the source row when copying; Nothing for a
    ''' new playlist. Columns used are 0 for the name, 1 for the description and 2 for the
    ''' serialized PlayListObj.
    ''' </summary>
    Private plrow As DataRow
    ''' <summary>
    ''' Mode flags read in Load, LoadMediaThread and ApplyUpdatesToDataTable. Copy mode has bNewItem
    ''' False and bCopyItem True, so the source playlist's items are loaded but saving adds a new
    ''' row.
    ''' </summary>
    Private bNewItem As Boolean
    Private bCopyItem As Boolean
    Private Const MSG_NOTHING_TO_DELETE As String = "Please select item(s) to delete"
    Private Const MSG_NOTHING_TO_EDIT As String = "Please select item(s) to edit"

    Private dbnameToControl As Dictionary(Of String, Control)
    ''' <summary>
    ''' One bitmap shared as the preview of every channel tile.
    ''' </summary>
    Private mChannelPreview As Bitmap

    Private Shared Form As DialogPlayListEditor

    ''' <summary>
    ''' Construct new Playlist
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal dm As DataManagerQS)
        ' This call is required by the designer.
        InitializeComponent()
        _new(True, dm, Nothing)
    End Sub


    ''' <summary>
    ''' Edit selected Playlist
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal dm As DataManagerQS, ByVal dr As DataRow)
        ' This call is required by the designer.
        InitializeComponent()
        _new(False, dm, dr)
    End Sub

    ''' <summary>
    ''' Shared setup for both constructors. bCopyItem always starts False here; ShowMakeCopy turns
    ''' it on after construction. The channel preview is loaded from Img/television.png under the
    ''' application folder, so construction throws if that file cannot be loaded as a bitmap.
    ''' </summary>
    Public Sub _new(ByVal newItem As Boolean, ByVal dm As DataManagerQS, ByVal dr As DataRow)
        dbnameToControl = New Dictionary(Of String, Control)
        dbnameToControl.Clear()
        dbnameToControl.Add("playlist_name", tbPlaylistName)
        dbnameToControl.Add("playlist_description", tbDescription)

        plrow = dr
        mDataManager = dm
        bNewItem = newItem
        bCopyItem = False
        Dim p As String = Application.StartupPath & "/Img/television.png"
        mChannelPreview = New Bitmap(p)
    End Sub


    ''' <summary>
    ''' The dialog closes only when validation and saving succeed; otherwise it stays open with the
    ''' user's edits in place.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ApplyUpdatesToDataTable() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Picks the name to show, sets the title, then starts the background media load. The form
    ''' stays disabled until LoadMediaComplete runs.
    ''' </summary>
    Private Sub DialogPlayListEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bEdit As Boolean = False
        Dim plaName As String = ""
        Dim thisrow As System.Data.DataRow = Nothing

        plaName = ""
        ' For a new playlist the first unused "Play List n" name is chosen: with "Play List 1" and
        ' "Play List 2" present, cnt reaches 3. Rows.Find looks up by primary key, so this relies
        ' on the name being the playlist table's key.
        If bNewItem Then
            Dim found As Boolean = True
            Dim cnt As Integer = 0
            While found
                cnt = cnt + 1
                plaName = String.Format("Play List {0}", cnt)

                thisrow = mDataManager.DataTablePlaylistInfo.Table.Rows.Find(plaName)
                If IsNothing(thisrow) Then found = False
            End While
        ElseIf bCopyItem Then
            Dim cnt As Integer
            Dim plaNameToCopy As Object = plrow(0)

            Dim found As Boolean = True
            cnt = 0
            While found
                cnt = cnt + 1
                plaName = String.Format("Copy {0} of {1}", cnt, plaNameToCopy)
                thisrow = mDataManager.DataTablePlaylistInfo.Table.Rows.Find(plaName)
                If IsNothing(thisrow) Then found = False
            End While
        Else
            bEdit = True
            plaName = CStr(plrow(0))
        End If

        tbPlaylistName.Text = plaName


        If bNewItem OrElse bCopyItem Then
            Me.Text = CreateRowCaption
        ElseIf bEdit Then
            Me.Text = EditRowCaption
        Else
            Me.Text = EditMultipleRowsCaption
        End If


        ' load controls
        LoadMedia()
    End Sub


    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        For Each item As ucMediaItem In lstContentMedia.FlowLayoutPanel1.Controls
            item.Selected = True
        Next
    End Sub

    Private Sub btnSelectNone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectNone.Click
        For Each item As ucMediaItem In lstContentMedia.FlowLayoutPanel1.Controls
            item.Selected = False
        Next
    End Sub
    Private Sub btnCMSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCMSelectAll.Click
        For Each item As ucMediaItem In lstPlayList.FlowLayoutPanel1.Controls
            item.Selected = True
        Next
    End Sub

    Private Sub btnCMSelectNone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCMSelectNone.Click
        For Each item As ucMediaItem In lstPlayList.FlowLayoutPanel1.Controls
            item.Selected = False
        Next
    End Sub


    ''' <summary>
    ''' Validates the name, rebuilds the playlist from the right-hand list in its current order,
    ''' serializes it into column 2 and saves. It returns False, leaving the dialog open, on an
    ''' empty or duplicate name or on a database error.
    ''' </summary>
    Public Function ApplyUpdatesToDataTable() As Boolean
        Dim errMsg As String

        ' remove leading and trailing spaces and allow multiple spaces within name
        Dim sPlayListName As String = tbPlaylistName.Text.Trim
        ' The trimmed name is written back so that the saved row and the text box match; interior
        ' spaces are kept.
        If tbPlaylistName.Text <> sPlayListName Then
            tbPlaylistName.Text = sPlayListName
        End If

        Select Case sPlayListName
            Case ""
                CodeProject.Dialog.MsgBox.Show(Me, "Please enter a playlist name", "")
                Return False
        End Select

        Dim pl As PlayListObj
        Dim s As String
        Dim plrowDuplicate As DataRow

        ' New and copied playlists must not reuse any existing name. An edit is checked further
        ' down, and only when its name has changed.
        If bNewItem OrElse bCopyItem Then
            ' check to see if the name already exists
            plrowDuplicate = mDataManager.DataTablePlaylistInfo.Table.Rows.Find(sPlayListName)
            If Not IsNothing(plrowDuplicate) Then
                CodeProject.Dialog.MsgBox.Show(Me, "Playlist name " & sPlayListName & " already exists. Please choose a different name", "")
                Return False
            End If
        End If

        'grab the list of media items from the playlist flowpanel
        Dim contentItems As New List(Of PlaylistItem)()
        ' Each tile's tag maps one to one to a PlaylistItem, and channel items also carry
        ' MediaFullFileName as channelData. Tile order in the flow panel becomes play order.
        For Each item As ucMediaItem In lstPlayList.FlowLayoutPanel1.Controls
            Dim tag As MediaFieldTAG = CType(item.Tag, MediaFieldTAG)
            Dim newItem As New PlaylistItem()

            If (tag.Type = MediaFieldType.mftImage) Then
                newItem.FileName = tag.MediaFileName
                newItem.Type = PlaylistItem.PlaylistItemType.pliImage
                newItem.Duration = tag.Duration
            ElseIf (tag.Type = MediaFieldType.mftVideo) Then
                newItem.FileName = tag.MediaFileName
                newItem.Type = PlaylistItem.PlaylistItemType.pliVideo
                newItem.Duration = tag.Duration
            ElseIf (tag.Type = MediaFieldType.mftChannelTuner) Then
                newItem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner
                newItem.FileName = tag.MediaFileName
                newItem.Duration = tag.Duration
                newItem.channelData = tag.MediaFullFileName
            ElseIf tag.Type = MediaFieldType.mftChannelStream Then
                newItem.Type = PlaylistItem.PlaylistItemType.pliChannelStream
                newItem.FileName = tag.MediaFileName
                newItem.Duration = tag.Duration
                newItem.channelData = tag.MediaFullFileName
            End If

            contentItems.Add(newItem)
        Next

        ' The text box already holds the trimmed name at this point, so the object gets the
        ' validated name.
        pl = New PlayListObj(tbPlaylistName.Text, contentItems)

        s = pl.Serialize()

        Dim plrowNew As DataRow
        Dim ocPlaylistName As String
        Dim bClear As Boolean

        If bNewItem OrElse bCopyItem Then
            plrowNew = mDataManager.DataTablePlaylistInfo.Table.NewRow
            plrowNew(0) = tbPlaylistName.Text 'updatedname
            plrowNew(1) = tbDescription.Text
            plrowNew(2) = s

            mDataManager.DataTablePlaylistInfo.Table.Rows.Add(plrowNew)

        Else
            ' Modify existing Playlists

            ' test for new playlist name


            ocPlaylistName = CStr(mDataManager.DataTablePlaylistInfo.GetData(plrow, 0, ""))
            If ocPlaylistName <> sPlayListName Then
                ' playlist name has changed

                ' check to see if new name already exists
                Dim plrowExisting As DataRow = mDataManager.DataTablePlaylistInfo.Table.Rows.Find(sPlayListName)

                ' name already exists
                If Not IsNothing(plrowExisting) Then
                    CodeProject.Dialog.MsgBox.Show(Me, "Playlist name " & sPlayListName & " already exists. Please choose a different name", "")
                    Return False
                End If
                mDataManager.DataTablePlaylistInfo.SetData(plrow, 0, sPlayListName)
            End If

            mDataManager.DataTablePlaylistInfo.SetData(plrow, 1, tbDescription.Text)

            mDataManager.DataTablePlaylistInfo.SetData(plrow, 2, s)

            bClear = False
            ' Column 11 of the player table holds a serialized PlayListObj for the player's
            ' playlist. Every player whose playlist name equals the old name gets column 16 set to
            ' "Y". Players with an empty column 11 are skipped.
            For Each plrowPlayer As DataRow In mDataManager.DataTablePlayerInfo.Table.Rows
                Dim s2 As String = CStr(mDataManager.DataTablePlayerInfo.GetData(plrowPlayer, 11, ""))
                If Not s2.Length() = 0 Then
                    Dim plo As PlayListObj = PlayListObj.DeSerialize(s2)
                    If plo.PlayListName = ocPlaylistName Then
                        mDataManager.DataTablePlayerInfo.SetData(plrowPlayer, 16, "Y"c)
                    End If
                End If
            Next
        End If

        ' save playlist table changes to database
        errMsg = ""
        ' The playlist table is written first. If that fails, its pending changes are rejected and
        ' the player table is not written. If the player table fails afterwards, only the player
        ' changes are rejected, because the playlist save has already gone through.
        If Not mDataManager.DataTablePlaylistInfo.ApplyChangesToDB(errMsg) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & errMsg, "")

            mDataManager.DataTablePlaylistInfo.Table.RejectChanges()

            Return False
        End If

        ' save player table changes to database
        If Not mDataManager.DataTablePlayerInfo.ApplyChangesToDB(errMsg) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & errMsg, "")

            mDataManager.DataTablePlayerInfo.Table.RejectChanges()

            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Controls.Clear removes controls without disposing them, so a snapshot array is taken first
    ''' and each tile is disposed afterwards. Disposing while looping the live collection would also
    ''' remove items from it mid-loop.
    ''' </summary>
    Private Sub btnClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Dim ItemList(lstPlayList.FlowLayoutPanel1.Controls.Count - 1) As Control
        lstPlayList.FlowLayoutPanel1.Controls.CopyTo(ItemList, 0)
        lstPlayList.FlowLayoutPanel1.Controls.Clear()
        For Each item As Control In ItemList
            item.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Two passes are used because removing from Controls inside a For Each over it would break the
    ''' enumeration.
    ''' </summary>
    Private Sub btnClearSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        Dim toRemove As New List(Of ucMediaItem)

        For Each item As ucMediaItem In lstPlayList.FlowLayoutPanel1.Controls
            If item.Selected Then
                toRemove.Add(item)
            End If
        Next

        For Each item As ucMediaItem In toRemove
            lstPlayList.FlowLayoutPanel1.Controls.Remove(item)
            item.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' With CopyOnly set, clones are added so the content list keeps its tiles. Otherwise the
    ''' selected tile controls themselves are handed to the playlist list.
    ''' </summary>
    Private Sub btnMoveRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveRight.Click
        If (lstContentMedia.CopyOnly) Then
            lstPlayList.AddMultipleMediaItems(lstContentMedia.ClonedSelectedItems())
        Else
            lstPlayList.AddMultipleMediaItems(lstContentMedia.SelectedItems())
        End If
    End Sub

    Public Sub CreateRow(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.CreateRow

    End Sub

    Public Property CreateRowCaption() As String Implements IDGVEditor.CreateRowCaption
        Get
            Return mCreateRowCaption
        End Get
        Set(ByVal value As String)
            mCreateRowCaption = value
        End Set
    End Property

    Public Sub DeleteAllRows(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.DeleteAllRows

    End Sub

    ''' <summary>
    ''' Selects exactly the given grid rows and converts them to DataRows to count them. It then
    ''' asks for confirmation, deletes the selection and writes the table, rejecting pending changes
    ''' if the write fails.
    ''' </summary>
    Public Sub DeleteRows(ByVal CDGV As CCMServerLib.CCMDataGridView, ByVal RowsToDelete As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) Implements IDGVEditor.DeleteRows
        Dim RowsFound As List(Of DataRow)
        Dim errMsg As String
        Dim PlayListTable As DGVPlaylists = CDGV
        CDGV.SelectNone()
        For Each row As DataGridViewRow In RowsToDelete
            row.Selected = True
        Next
        RowsFound = CDGV.GetSelectedRows()

        If RowsFound.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, mNothingToDeleteCaption, "")
        ElseIf CodeProject.Dialog.MsgBox.Show(Me, mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) <> System.Windows.Forms.DialogResult.Yes Then
            Return
        End If

        DGVEditor._DeleteSelectedRows(PlayListTable)

        errMsg = ""
        If Not CDGV.CCMDT.ApplyChangesToDB(errMsg) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Database error!" & errMsg, "")
            CDGV.CCMDT.Table.RejectChanges()
        End If
    End Sub
    ''' <summary>
    ''' Like DeleteRows, but it returns whether the deletion was saved, and its prompts are owned by
    ''' the grid rather than this form. Before deleting, it sets column 16 to "Y" for every player
    ''' whose serialized playlist in column 11 names one of the rows being deleted.
    ''' </summary>
    Public Function DeletePLRows(ByVal CDGV As CCMServerLib.CCMDataGridView, ByVal RowsToDelete As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) As Boolean
        Dim RowsFound As List(Of DataRow)
        Dim errMsg As String
        Dim PlayListTable As DGVPlaylists = CDGV
        CDGV.SelectNone()
        For Each row As DataGridViewRow In RowsToDelete
            row.Selected = True
        Next
        RowsFound = CDGV.GetSelectedRows()

        If RowsFound.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(CDGV.DGV, mNothingToDeleteCaption, "")
        ElseIf CodeProject.Dialog.MsgBox.Show(CDGV.DGV, mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) <> System.Windows.Forms.DialogResult.Yes Then
            Return False
        End If

        For Each row As DataRow In RowsFound
            For Each plrowPlayer As DataRow In mDataManager.DataTablePlayerInfo.Table.Rows
                Dim s2 As String = CStr(mDataManager.DataTablePlayerInfo.GetData(plrowPlayer, 11, ""))
                If s2.Length <> 0 Then
                    Dim plo As PlayListObj = PlayListObj.DeSerialize(s2)
                    If plo.PlayListName = mDataManager.DataTablePlaylistInfo.GetData(row, 0, "") Then
                        mDataManager.DataTablePlayerInfo.SetData(plrowPlayer, 16, "Y"c)
                    End If
                End If
            Next
        Next

        DGVEditor._DeleteSelectedRows(PlayListTable)

        errMsg = ""
        If Not CDGV.CCMDT.ApplyChangesToDB(errMsg) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Database error!" & errMsg, "")
            CDGV.CCMDT.Table.RejectChanges()
            Return False
        End If

        Return True

    End Function

    Public Sub DeleteSelectedRows(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.DeleteSelectedRows

    End Sub

    Public Sub EditAllRows(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.EditAllRows

    End Sub

    Public Property EditMultipleRowsCaption() As String Implements IDGVEditor.EditMultipleRowsCaption
        Get
            Return mEditMultipleRowsCaption
        End Get
        Set(ByVal value As String)
            mEditMultipleRowsCaption = value
        End Set
    End Property

    Public Property EditRowCaption() As String Implements IDGVEditor.EditRowCaption
        Get
            Return mEditRowCaption
        End Get
        Set(ByVal value As String)
            mEditRowCaption = value
        End Set
    End Property

    Public Property NothingToDeleteCaption() As String
        Get
            Return mNothingToDeleteCaption
        End Get
        Set(ByVal value As String)
            mNothingToDeleteCaption = value
        End Set
    End Property

    Public Property NothingToEditCaption() As String
        Get
            Return mNothingToEditCaption
        End Get
        Set(ByVal value As String)
            mNothingToEditCaption = value
        End Set
    End Property

    Public Sub EditRows(ByVal CDGV As CCMServerLib.CCMDataGridView, ByVal RowsToEdit As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) Implements IDGVEditor.EditRows

    End Sub

    Public Sub EditSelectedRows(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.EditSelectedRows

    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        lstPlayList.MoveUp(1)
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        lstPlayList.MoveDown(1)
    End Sub

    Private Sub btnSortAsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortAsc.Click
        lstPlayList.SortASC()
    End Sub

    Private Sub btnSortDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortDesc.Click
        lstPlayList.SortDESC()
    End Sub

    ''' <summary>
    ''' Default seconds an image shows once added. Channels default to 0, which FormatDuration shows
    ''' as "play always".
    ''' </summary>
    Private Function DefaultImageDuration() As Integer
        Return 30
    End Function
    Private Function DefaultChannelDuration() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Shows or hides content tiles by kind from the radio buttons. Images shows only images,
    ''' Videos only videos, Both shows images and videos, and Channels shows only channels. Channel
    ''' tiles are hidden under every choice except Channels. Visible is set only when it differs,
    ''' which avoids needless layout work.
    ''' </summary>
    Private Sub SetContentMediaFilter()
        Dim bVideoOK As Boolean = True
        Dim bImageOK As Boolean = True
        Dim bChannelOK As Boolean = False

        If rbShowImages.Checked Then
            bVideoOK = False
        End If

        If rbShowVideos.Checked Then
            bImageOK = False
        End If

        If rbChannels.Checked Then
            bChannelOK = True
            bVideoOK = False
            bImageOK = False
        End If

        For Each item As ucMediaItem In lstContentMedia.FlowLayoutPanel1.Controls
            Dim oMediaTag As MediaFieldTAG = CType(item.Tag, MediaFieldTAG)

            If (oMediaTag.Type = MediaFieldType.mftImage) Then
                If item.Visible <> bImageOK Then
                    item.Visible = bImageOK
                End If
            ElseIf (oMediaTag.Type = MediaFieldType.mftVideo) Then
                If (item.Visible <> bVideoOK) Then
                    item.Visible = bVideoOK
                End If
            ElseIf (oMediaTag.Type = MediaFieldType.mftChannelTuner OrElse oMediaTag.Type = MediaFieldType.mftChannelStream) Then
                If item.Visible <> bChannelOK Then
                    item.Visible = bChannelOK
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each handler acts only when its button becomes checked. CheckedChanged also fires on the
    ''' button being unchecked, which would otherwise refilter twice per switch.
    ''' </summary>
    Private Sub rbShowImages_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbShowImages.CheckedChanged
        If rbShowImages.Checked Then SetContentMediaFilter()
    End Sub

    Private Sub rbShowBoth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbShowBoth.CheckedChanged
        If rbShowBoth.Checked Then SetContentMediaFilter()
    End Sub

    Private Sub rbShowVideos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbShowVideos.CheckedChanged
        If rbShowVideos.Checked Then SetContentMediaFilter()
    End Sub

    ''' <summary>
    ''' Applies a whole-second duration to the selected playlist tiles. The text must parse as an
    ''' integer of 0 or more: "45" makes an image label "IMAGE 45s", and "0" makes it "IMAGE play
    ''' always". Video tiles are left unchanged. The tag is updated in place, and the tag is what
    ''' ApplyUpdatesToDataTable saves.
    ''' </summary>
    Private Sub btnApplyImageDuration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyImageDuration.Click
        Dim bodsOK As Boolean

        Dim dur As Integer = 0
        bodsOK = Integer.TryParse(tbImageDuration.Text, dur)
        If Not (bodsOK) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid number of seconds", "")
            Return
        End If
        If dur < 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid number of seconds", "")
            Return
        End If
        For Each item As ucMediaItem In lstPlayList.SelectedItems()
            Dim mTag As MediaFieldTAG = CType(item.Tag, MediaFieldTAG)

            If (mTag.Type = MediaFieldType.mftImage) Then
                mTag.Duration = dur
                item.lblOptional.Text = mTag.MediaGroup & " " & FormatDuration(mTag.Type, dur)
            ElseIf (mTag.Type = MediaFieldType.mftChannelTuner) Then
                mTag.Duration = dur
                item.lblOptional.Text = mTag.MediaGroup & " " & FormatDuration(mTag.Type, dur)
            ElseIf (mTag.Type = MediaFieldType.mftChannelStream) Then
                mTag.Duration = dur
                item.lblOptional.Text = mTag.MediaGroup & " " & FormatDuration(mTag.Type, dur)
            End If
        Next

    End Sub

    Private Sub rbChannels_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbChannels.CheckedChanged
        If rbChannels.Checked Then SetContentMediaFilter()
    End Sub

    ''' <summary>
    ''' The tile's second text is the size formatted by Utilities.FormatBigNumber. The third is the
    ''' group plus the duration, for example "VIDEO ?" for a zero-length video.
    ''' </summary>
    Private Function CreateVideoMediaItem(ByVal fname As String, ByVal fsize As Long, ByVal mediaGroup As String, ByVal duration As Integer, ByVal pvi As Bitmap, ByVal Tag As Object) As ucMediaItem
        Dim mi As New ucMediaItem
        Dim strFsize As String = Utilities.FormatBigNumber(fsize)

        mi.SetMediaItemData(fname, strFsize, mediaGroup & " " & FormatDuration(MediaFieldType.mftVideo, duration), pvi, Tag)

        Return mi
    End Function

    Private Function CreateImageMediaItem(ByVal fname As String, ByVal fsize As Long, ByVal mediaGroup As String, ByVal duration As Integer, ByVal pvi As Bitmap, ByVal Tag As Object) As ucMediaItem
        Dim mi2 As New ucMediaItem
        Dim strFsize As String = Utilities.FormatBigNumber(fsize)

        mi2.SetMediaItemData(fname, strFsize, mediaGroup & " " & FormatDuration(MediaFieldType.mftImage, duration), pvi, Tag)

        Return mi2
    End Function

    ''' <summary>
    ''' Channel tiles show the channel data in place of a size. Duration is formatted as a stream
    ''' for both channel kinds, which gives the same text as a tuner because only video is formatted
    ''' differently.
    ''' </summary>
    Private Function CreateChannelMediaItem(ByVal channelName As String, ByVal channelData As String, ByVal mediaGroup As String, ByVal duration As Integer, ByVal pvi As Bitmap, ByVal Tag As Object) As ucMediaItem
        Dim miChannel As New ucMediaItem
        miChannel.SetMediaItemData(channelName, channelData, mediaGroup & " " & FormatDuration(MediaFieldType.mftChannelStream, duration), pvi, Tag)
        Return miChannel
    End Function

    ''' <summary>
    ''' Opens the dialog in copy mode. It is built as an edit of rowToCopy, so plrow is the source,
    ''' and bCopyItem is set before ShowDialog triggers Load. Load therefore proposes a "Copy n of"
    ''' name, and saving adds a new row.
    ''' </summary>
    Public Shared Function ShowMakeCopy(ByVal dm As DataManagerQS, ByVal rowToCopy As DataRow) As DialogResult
        Dim dlg As New DialogPlayListEditor(dm, rowToCopy)
        dlg.bCopyItem = True
        Dim rslt As DialogResult = dlg.ShowDialog()

        Return rslt
    End Function

    ''' <summary>
    ''' Disables the form and runs LoadMediaThread on a thread-pool thread; LoadMediaComplete
    ''' re-enables it.
    ''' </summary>
    Private Sub LoadMedia()
        EnableItems(False)

        Dim tp As New ThreadParms

        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf LoadMediaThread, tp)
    End Sub

    Private Sub EnableItems(ByVal enable As Boolean)
        Me.Enabled = enable
        btnClearAll.Enabled = enable
    End Sub

    Private Delegate Sub LoadMediaCompleteDelegate(ByVal errList As List(Of String), ByVal miVid As ucMediaItem(), ByVal miPlay As ucMediaItem())

    ''' <summary>
    ''' Called from the worker. When off the UI thread it re-enters itself through Invoke, which
    ''' blocks the worker until the UI thread has run it. Messages about missing items are joined
    ''' one per line into a single box before the tiles are added. The filter is then reapplied so
    ''' the new content tiles follow the current radio choice.
    ''' </summary>
    Public Sub LoadMediaComplete(ByVal errList As List(Of String), ByVal miVid As ucMediaItem(), ByVal miPlay As ucMediaItem())
        If Me.InvokeRequired Then
            Me.Invoke(New LoadMediaCompleteDelegate(AddressOf LoadMediaComplete), New Object() {errList, miVid, miPlay})
        Else
            EnableItems(True)
            If errList.Count Then
                Dim errText As String = ""
                For Each txt As String In errList
                    errText = errText & txt & vbCrLf
                Next
                If (errText.Length) Then CodeProject.Dialog.MsgBox.Show(Me, errText, "")
            End If
            lstContentMedia.AddMediaRange(miVid)

            lstPlayList.AddMediaRange(miPlay)
            SetContentMediaFilter()
        End If

    End Sub

    ''' <summary>
    ''' Builds a tile and a tag for every video, image and channel row, keyed by name (column 0) in
    ''' one dictionary per kind; a repeated name within one table makes Dictionary.Add throw. Then,
    ''' unless creating a new playlist, it deserializes the playlist from plrow column 2 and
    ''' rebuilds its entries from those tags.
    ''' </summary>
    Private Sub LoadMediaThread(ByVal args As ThreadParms)
        Dim dictVideos As New Dictionary(Of String, Object)
        Dim dictImages As New Dictionary(Of String, Object)
        Dim dictChannels As New Dictionary(Of String, Object)

        Dim errList As New List(Of String)

        Dim mi As ucMediaItem
        Dim pm As PreviewManager = PreviewManager.Instance()

        Dim contentItems As New List(Of ucMediaItem)
        Dim contentList As New List(Of ucMediaItem)

        lstContentMedia.Clear()

        For Each dr As DataRow In mDataManager.DataTableMedia.Table.Rows
            Dim mtagVid As New MediaFieldTAG
            mtagVid.MediaFileName = CType(dr(0), String)
            ' Video columns used are 0 for the name, 1 for the full path, 5 for the size, 11 for
            ' the preview key and 12 for the duration in seconds.
            mtagVid.MediaFileSize = CType(dr(5), Long)
            mtagVid.MediaGroup = "VIDEO"
            mtagVid.MediaFullFileName = CType(dr(1), String)

            'The preview here has been refactored from dr(9) to
            'use a hash of the full file name.  This is done to sidestep a problem
            'with the media table when syncing -- The files are all named the same, so
            'the file system forces them to be renamed in some cases.  The database does not
            'automtically reflect the rename in the file system.  So dr(9) should be used specifically
            'when the container has been opened on the local QSP client machine.  In all other cases,
            'the hash is used.
            Dim pvi As Bitmap = pm.GetPreview(CType(dr(11), String))
            mtagVid.pvi = pvi
            mtagVid.Duration = CType(dr(12), Integer)

            mi = CreateVideoMediaItem(mtagVid.MediaFileName, _
                                      mtagVid.MediaFileSize, _
                                      mtagVid.MediaGroup, _
                                      mtagVid.Duration, _
                                      pvi, _
                                      mtagVid)

            contentItems.Add(mi)

            dictVideos.Add(CStr(dr(0)), mtagVid)
        Next

        For Each dr As DataRow In mDataManager.DataTableImages.Table.Rows
            Dim mtagImg As New MediaFieldTAG
            mtagImg.MediaFileName = CType(dr(0), String)
            mtagImg.MediaFileSize = CType(dr(5), Long)
            mtagImg.MediaGroup = "IMAGE"
            mtagImg.MediaFullFileName = CType(dr(1), String)
            mtagImg.Type = MediaFieldType.mftImage
            mtagImg.Duration = DefaultImageDuration()

            'See note above at videos.  Changed dr(9) to dr(11)
            Dim pv2 As Bitmap = pm.GetPreview(CType(dr(11), String))
            mtagImg.pvi = pv2

            mi = CreateImageMediaItem(mtagImg.MediaFileName, _
                                      mtagImg.MediaFileSize, _
                                      mtagImg.MediaGroup, _
                                      mtagImg.Duration, _
                                      pv2, _
                                      mtagImg)

            contentItems.Add(mi)

            dictImages.Add(CStr(dr(0)), mtagImg)
        Next

        For Each dr As DataRow In mDataManager.DataTableChannelInfo.Table.Rows
            Dim mtagChannel As New MediaFieldTAG
            mtagChannel.MediaFileName = CType(dr(0), String)
            mtagChannel.MediaFileSize = 0
            Dim t As String = CType(dr(1), String)
            ' A column 1 value equal to the Stream enum name makes a stream channel; any other
            ' value is treated as a tuner. Column 3 becomes the channel data.
            If t = DTChannelInfo.Channel_Types.Stream.ToString() Then
                mtagChannel.MediaGroup = "CHANNEL(STREAM)"
                mtagChannel.Type = MediaFieldType.mftChannelStream
            Else
                mtagChannel.MediaGroup = "CHANNEL(TUNER)"
                mtagChannel.Type = MediaFieldType.mftChannelTuner
            End If
            mtagChannel.MediaFullFileName = CType(dr(3), String)
            mtagChannel.Duration = DefaultChannelDuration()
            Dim pvi As Bitmap = mChannelPreview
            mtagChannel.pvi = pvi

            mi = CreateChannelMediaItem(mtagChannel.MediaFileName, _
                                      mtagChannel.MediaFullFileName, _
                                      mtagChannel.MediaGroup, _
                                      mtagChannel.Duration, _
                                      pvi, _
                                      mtagChannel)

            contentItems.Add(mi)

            dictChannels.Add(CStr(dr(0)), mtagChannel)
        Next

        lstPlayList.Clear()
        If Not bNewItem Then
            Dim s As String
            Dim pla As PlayListObj
            s = CStr(plrow(2))
            pla = PlayListObj.DeSerialize(s)
            tbDescription.Text = CStr(plrow(1))
            ' Each entry is looked up in the dictionary for its type, and anything that is neither
            ' video nor image is looked up among channels. Entries not found are added to errList
            ' and dropped, so saving the playlist afterwards removes them from the row for good.
            For Each plItem As PlaylistItem In pla.PlayList
                Dim sKey As String
                Dim foundMtag As MediaFieldTAG

                sKey = plItem.FileName
                If plItem.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                    If Not dictVideos.ContainsKey(sKey) Then
                        errList.Add(sKey & " is not available in the video table and has been removed from the play list")
                        Continue For
                    Else
                        foundMtag = CType(dictVideos.Item(sKey), MediaFieldTAG)
                    End If
                ElseIf plItem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                    If Not dictImages.ContainsKey(sKey) Then
                        errList.Add(sKey & " is not available in the video table and has been removed from the play list")
                        Continue For
                    Else
                        foundMtag = CType(dictImages.Item(sKey), MediaFieldTAG)
                    End If
                Else
                    If Not dictChannels.ContainsKey(sKey) Then
                        errList.Add(sKey & " is not available in the video table and has been removed from the play list")
                        Continue For
                    Else
                        foundMtag = CType(dictChannels.Item(sKey), MediaFieldTAG)
                    End If
                End If

                ' The tag is copied and given the playlist entry's duration, so the same media
                ' used twice in a playlist can keep two different durations.
                Dim mtag As MediaFieldTAG = foundMtag.Copy()
                Dim pv3 As Bitmap = mtag.pvi


                mtag.Duration = plItem.Duration

                If mtag.Type = MediaFieldType.mftImage Then
                    mi = CreateImageMediaItem(mtag.MediaFileName, _
                                      mtag.MediaFileSize, _
                                      mtag.MediaGroup, _
                                      plItem.Duration, _
                                      pv3, _
                                      mtag)
                ElseIf mtag.Type = MediaFieldType.mftVideo Then
                    mi = CreateVideoMediaItem(mtag.MediaFileName, _
                                              mtag.MediaFileSize, _
                                              mtag.MediaGroup, _
                                              plItem.Duration, _
                                              pv3, _
                                              mtag)
                Else
                    mi = CreateChannelMediaItem(mtag.MediaFileName, _
                                              mtag.MediaFullFileName, _
                                              mtag.MediaGroup, _
                                              plItem.Duration, _
                                              pv3, mtag)
                End If

                contentList.Add(mi)
            Next
        End If

        LoadMediaComplete(errList, contentItems.ToArray(), contentList.ToArray())
    End Sub

    ''' <summary>
    ''' Zero means an unknown length for a video ("?") and "play always" for every other kind. Any
    ''' other value is shown as seconds with an "s" suffix, so 30 gives "30s".
    ''' </summary>
    Private Function FormatDuration(ByVal type As MediaFieldType, ByVal dur As Integer) As String
        Select Case type
            Case MediaFieldType.mftVideo
                If dur = 0 Then
                    Return "?"
                End If
            Case Else
                If dur = 0 Then
                    Return "play always"
                End If
        End Select
        Return Convert.ToString(dur) & "s"
    End Function

End Class
