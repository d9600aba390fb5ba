''' <summary>
''' Modal editor that creates, edits or copies a playlist. The left list (ListView1) shows library
''' videos, images and channels loaded from the data manager's tables, and the right list
''' (ListView2) holds the playlist in play order. On Load, each library row becomes a ListViewItem
''' that carries a MediaFieldTAG and an index into one ImageList shared by both lists; for an
''' existing or copied playlist, the stored XML is deserialized and its entries are matched by name
''' against those items. Items reach the playlist through a button or drag and drop as new
''' ListViewItems with copied tags, and are reordered with MoveUp, MoveDown, SortListView or drops
''' within ListView2. OK runs ApplyUpdatesToDataTable, which serializes ListView2 back to XML,
''' stores a composed preview, flags affected players, then saves the playlist table and the player
''' table in that order.
''' </summary>
Public Class DialogPlayListEditor2
    Implements IDGVEditor

    Private Const MSG_NOTHING_TO_DELETE As String = "Please select item(s) to delete"
    Private Const MSG_NOTHING_TO_EDIT As String = "Please select item(s) to edit"
    ''' <summary>
    ''' Window captions, chosen in Load from the mode: a new or copied playlist gets the create
    ''' caption and an edited one gets the edit caption.
    ''' </summary>
    Private mEditRowCaption As String = "Edit Playlist"
    Private mEditMultipleRowsCaption As String = "Edit Multiple Items"
    Private mCreateRowCaption As String = "New Playlist"
    Private mOkayToDeleteCaption As String = "Are you sure you want to delete the selected item(s)?"
    Private mNothingToDeleteCaption As String = MSG_NOTHING_TO_DELETE
    Private mNothingToEditCaption As String = MSG_NOTHING_TO_EDIT

    ''' <summary>
    ''' Source of the media, image, channel, playlist and player tables read on Load and written on
    ''' OK.
    ''' </summary>
    Private mDataManager As DataManagerQS
    ''' <summary>
    ''' The playlist row being edited or copied; Nothing when the dialog creates a new playlist.
    ''' Column 0 holds the name, 1 the description, 2 the playlist XML and 4 the preview id.
    ''' </summary>
    Private plrow As DataRow
    Private bNewItem As Boolean
    ''' <summary>
    ''' Set only by ShowMakeCopy, after construction but before ShowDialog, because Load reads it to
    ''' pick the "Copy n of" name.
    ''' </summary>
    Private bCopyItem As Boolean 'true = copy any existing data

    ''' <summary>
    ''' Maps playlist column names to the text boxes that edit them; filled in _new.
    ''' </summary>
    Private dbnameToControl As Dictionary(Of String, Control)
    ''' <summary>
    ''' Generic picture used for every channel tile, loaded once per dialog from the Img folder
    ''' under the startup path.
    ''' </summary>
    Private mChannelPreview As Bitmap

    ''' <summary>
    ''' Master lists of library items built on Load. SetContentMediaFilter re-adds these same
    ''' instances to ListView1 whenever the filter changes, so each item is rebuilt only once.
    ''' </summary>
    Private VideoItems As New List(Of ListViewItem)
    Private ImageItems As New List(Of ListViewItem)
    Private ChannelItems As New List(Of ListViewItem)

    Private Shared Form As DialogPlayListEditor2

#Region "Constructor"
    ''' <summary>
    ''' Opens the dialog for a new playlist; there is no source row.
    ''' </summary>
    Public Sub New(ByVal dm As DataManagerQS)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _new(True, dm, Nothing)

    End Sub

    ''' <summary>
    ''' Opens the dialog to edit the given playlist row. ShowMakeCopy also uses this constructor and
    ''' then switches the dialog to copy mode.
    ''' </summary>
    Public Sub New(ByVal dm As DataManagerQS, ByVal dr As DataRow)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _new(False, dm, dr)

    End Sub

    ''' <summary>
    ''' Shared constructor body; it runs after InitializeComponent because it stores references to
    ''' designer-created text boxes.
    ''' </summary>
    Sub _new(ByVal newItem As Boolean, ByVal dm As DataManagerQS, ByVal dr As DataRow)
        dbnameToControl = New Dictionary(Of String, Control)
        dbnameToControl.Clear()
        dbnameToControl.Add("playlist_name", Me.tbPlaylistName)
        dbnameToControl.Add("playlist_description", Me.tbDescription)

        plrow = dr
        mDataManager = dm
        bNewItem = newItem
        bCopyItem = False

        Dim strChannelImgPath As String = Application.StartupPath & "/Img/television.png"
        ' The Bitmap constructor throws when the file cannot be opened, so the dialog cannot be
        ' created without Img/television.png.
        mChannelPreview = New Bitmap(strChannelImgPath)
    End Sub
#End Region

#Region "Ok/cancel/dialogload"
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The dialog stays open when validation or saving fails, so the user can correct the name
        ' and retry.
        If ApplyUpdatesToDataTable Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogPlayListEditor2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim bEditValue As Boolean

        Dim vidRowHash As New Dictionary(Of String, Object)
        Dim imgRowHash As New Dictionary(Of String, Object)
        Dim chnRowHash As New Dictionary(Of String, Object)

        Dim msgList As New List(Of String)

        Dim strDisplayValue As String = ""

        ' For a new playlist, the loop tries "Play List 1", "Play List 2", and so on, looking each
        ' up by the table's primary key, until a name is free. For example, if 1 and 2 exist the
        ' proposal is "Play List 3".
        If Me.bNewItem Then
            Dim bFound As Boolean = True
            Dim itemNumber As Integer = 0

            Do
                itemNumber += 1
                strDisplayValue = String.Format("Play List {0}", itemNumber)
                Dim rowfound As DataRow = Me.mDataManager.DataTablePlaylistInfo.Table.Rows.Find(strDisplayValue)
                If IsNothing(rowfound) Then
                    bFound = False
                End If
            Loop While bFound

        ElseIf Me.bCopyItem Then
            Dim bFound As Boolean = True
            Dim itemName As Object = Me.plrow.Item(0)
            Dim itemNumber As Integer = 0

            Do
                itemNumber += 1
                strDisplayValue = String.Format("Copy {0} of {1}", itemNumber, itemName)
                Dim rowfound As DataRow = Me.mDataManager.DataTablePlaylistInfo.Table.Rows.Find(strDisplayValue)
                If IsNothing(rowfound) Then
                    bFound = False
                End If
            Loop While bFound

        Else
            bEditValue = True
            strDisplayValue = Me.plrow.Item(0)
        End If

        Me.tbPlaylistName.Text = strDisplayValue

        ' A copy counts as a creation for the caption because OK will add a new row rather than
        ' update plrow.
        If bNewItem OrElse bCopyItem Then
            Me.Text = CreateRowCaption
        Else
            If bEditValue Then
                Me.Text = EditRowCaption
            Else
                Me.Text = EditMultipleRowsCaption
            End If
        End If

        Dim pvman As PreviewManager = PreviewManager.Instance

        ' Tile view with 300×100 tiles; FindListViewItemBelowPoint and the drop code rely on this
        ' tile height to locate items.
        Me.ListView1.View = View.Tile
        Me.ListView1.TileSize = New Size(300, 100)

        Dim imgListView1 As New ImageList
        imgListView1.ColorDepth = ColorDepth.Depth32Bit
        imgListView1.ImageSize = New Size(100, 66)
        ' ListView2 uses the same ImageList, so an item's ImageIndex means the same picture in
        ' both lists and playlist items can reuse the library item's index.
        Me.ListView1.LargeImageList = imgListView1

        Me.ListView1.Items.Clear()

        Me.ListView2.View = View.Tile
        Me.ListView2.TileSize = New Size(300, 100)
        Me.ListView2.LargeImageList = imgListView1

        Me.ListView2.Items.Clear()

        VideoItems.Clear()
        ImageItems.Clear()
        ChannelItems.Clear()

        'Videos
        Dim vdr As DataRow
        ' Videos come from the media table: column 0 is the name and lookup key, 1 the full path,
        ' 5 the size, 11 the preview id and 12 the duration in seconds.
        For Each vdr In Me.mDataManager.DataTableMedia.Table.Rows

            Dim tag As New MediaFieldTAG
            tag.MediaFileName = vdr.Item(0)
            tag.MediaFileSize = vdr.Item(5)
            tag.Type = MediaFieldType.mftVideo
            tag.MediaGroup = "VIDEO"
            tag.MediaFullFileName = vdr.Item(1)
            tag.Duration = vdr.Item(12)

            Dim pvibmp As Bitmap = pvman.GetPreview(vdr.Item(11))
            tag.pvi = pvibmp

            ' Each picture is appended to the shared ImageList and the new item takes Count - 1 as
            ' its index. Because videos, images and channels all append in turn, indexes stay
            ' aligned with the items that own them.
            Me.ListView1.LargeImageList.Images.Add(MakeListViewCompatibleImage(100, 66, pvibmp, Color.Black))

            Dim lvi As New ListViewItem(tag.MediaFileName, (Me.ListView1.LargeImageList.Images.Count - 1))
            lvi.Tag = tag

            Dim subitem As ListViewItem.ListViewSubItem
            subitem = lvi.SubItems.Add(Utilities.FormatBigNumber(tag.MediaFileSize))
            subitem.ForeColor = Color.DarkSlateGray
            subitem = lvi.SubItems.Add(FormatDuration(MediaFieldType.mftVideo, tag.Duration))
            subitem.ForeColor = Color.DarkSlateGray

            Me.VideoItems.Add(lvi)

            ' The name-keyed lookup used below to resolve playlist entries; Dictionary.Add throws
            ' if two rows share the same column-0 value.
            vidRowHash.Add(vdr.Item(0), lvi)
        Next

        Dim idr As DataRow
        ' Images follow the same layout as videos but get DefaultImageDuration (30 seconds)
        ' instead of a stored duration, and are given an OldLace background so they stand out from
        ' the black-backed videos.
        For Each idr In Me.mDataManager.DataTableImages.Table.Rows

            Dim tag As New MediaFieldTAG
            tag.MediaFileName = idr.Item(0)
            tag.MediaFileSize = idr.Item(5)
            tag.Type = MediaFieldType.mftImage
            tag.MediaGroup = "IMAGE"
            tag.MediaFullFileName = idr.Item(1)

            Dim pvibmp As Bitmap = pvman.GetPreview(idr.Item(11))
            tag.pvi = pvibmp
            tag.Duration = DefaultImageDuration

            Me.ListView1.LargeImageList.Images.Add(MakeListViewCompatibleImage(100, 66, pvibmp, Color.OldLace))

            Dim lvi As New ListViewItem(tag.MediaFileName, (Me.ListView1.LargeImageList.Images.Count - 1))
            lvi.Tag = tag

            Dim subitem As ListViewItem.ListViewSubItem
            subitem = lvi.SubItems.Add(Utilities.FormatBigNumber(tag.MediaFileSize))
            subitem.ForeColor = Color.DarkSlateGray
            subitem = lvi.SubItems.Add(FormatDuration(MediaFieldType.mftImage, tag.Duration))
            subitem.ForeColor = Color.DarkSlateGray

            Me.ImageItems.Add(lvi)

            imgRowHash.Add(idr.Item(0), lvi)
        Next

        Dim chdr As DataRow
        For Each chdr In Me.mDataManager.DataTableChannelInfo.Table.Rows

            Dim tag As New MediaFieldTAG
            tag.MediaFileName = chdr.Item(0)
            tag.MediaFileSize = 0
            ' Column 1 holds the channel type as text; only the exact name of the Stream enum
            ' value counts as a stream, and any other value is treated as a tuner.
            Dim channeltype As String = chdr.Item(1)
            If channeltype = DTChannelInfo.Channel_Types.Stream.ToString Then
                tag.MediaGroup = "CHANNEL(STREAM)"
                tag.Type = MediaFieldType.mftChannelStream
            Else
                tag.MediaGroup = "CHANNEL(TUNER)"
                tag.Type = MediaFieldType.mftChannelTuner
            End If
            ' Column 3 of the channel row travels in MediaFullFileName and is written back as the
            ' playlist item's channelData on OK.
            tag.MediaFullFileName = chdr.Item(3)

            ' Channels have no own preview, so all share mChannelPreview, drawn on an Azure
            ' background. Their size shows as 0 and their duration starts at
            ' DefaultChannelDuration (0, shown as "play always").
            Dim pvibmp As Bitmap = Me.mChannelPreview
            tag.pvi = pvibmp
            tag.Duration = DefaultChannelDuration

            Me.ListView1.LargeImageList.Images.Add(MakeListViewCompatibleImage(100, 66, pvibmp, Color.Azure))

            Dim lvi As New ListViewItem(tag.MediaFileName, (Me.ListView1.LargeImageList.Images.Count - 1))
            lvi.Tag = tag

            Dim subitem As ListViewItem.ListViewSubItem
            subitem = lvi.SubItems.Add(Utilities.FormatBigNumber(tag.MediaFileSize))
            subitem.ForeColor = Color.DarkSlateGray
            subitem = lvi.SubItems.Add(FormatDuration(tag.Type, tag.Duration))
            subitem.ForeColor = Color.DarkSlateGray

            Me.ChannelItems.Add(lvi)

            chnRowHash.Add(chdr.Item(0), lvi)
        Next

        ' Fills ListView1 from the master lists according to the designer's initial radio-button
        ' state.
        SetContentMediaFilter()

        ' Both edit and copy load the existing playlist, since bNewItem is false in both modes. A
        ' copy therefore starts with the original's items and description.
        If Not bNewItem Then

            Dim strPlayList As String = Me.plrow.Item(2)
            Dim theplaylist As PlayListObj = PlayListObj.DeSerialize(strPlayList)

            Me.tbDescription.Text = Me.plrow.Item(1)

            Dim pli As PlaylistItem
            ' Each stored entry is matched by FileName against the table of its type. Entries no
            ' longer in their table are skipped and reported, so they drop out of the playlist
            ' when it is next saved.
            For Each pli In theplaylist.PlayList

                Dim browplaylistname As String = pli.FileName
                Dim sourcelvi As ListViewItem
                Dim destinationlvi As ListViewItem

                If pli.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                    If Not vidRowHash.ContainsKey(browplaylistname) Then
                        msgList.Add(browplaylistname & " is not available in the video table and has been removed from the play list")
                        Continue For
                    Else
                        sourcelvi = vidRowHash.Item(browplaylistname)
                    End If

                ElseIf pli.Type = PlaylistItem.PlaylistItemType.pliImage Then
                    If Not imgRowHash.ContainsKey(browplaylistname) Then
                        msgList.Add(browplaylistname & " is not available in the image table and has been removed from the play list")
                        Continue For
                    Else
                        sourcelvi = imgRowHash.Item(browplaylistname)
                    End If
                Else
                    If Not chnRowHash.ContainsKey(browplaylistname) Then
                        msgList.Add(browplaylistname & " is not available in the channel table and has been removed from the play list")
                        Continue For
                    Else
                        sourcelvi = chnRowHash.Item(browplaylistname)
                    End If
                End If

                ' The playlist tile shares the library item's image index, but its tag is copied
                ' and takes the duration stored in the playlist. Editing a duration in the
                ' playlist therefore leaves the library item unchanged.
                Dim sourcetag As MediaFieldTAG = sourcelvi.Tag

                destinationlvi = New ListViewItem(sourcetag.MediaFileName, sourcelvi.ImageIndex)

                Dim destinationtag As MediaFieldTAG = sourcetag.Copy
                destinationtag.Duration = pli.Duration
                destinationlvi.Tag = destinationtag

                Dim subitem As ListViewItem.ListViewSubItem
                subitem = destinationlvi.SubItems.Add(Utilities.FormatBigNumber(destinationtag.MediaFileSize))
                subitem.ForeColor = Color.DarkSlateGray
                subitem = destinationlvi.SubItems.Add(FormatDuration(destinationtag.Type, destinationtag.Duration))
                subitem.ForeColor = Color.DarkSlateGray

                Me.ListView2.Items.Add(destinationlvi)
            Next

        End If

        ' All skipped entries are reported in one message box, one per line, after the lists are
        ' filled.
        If msgList.Count <> 0 Then

            Dim msgstr As String = ""
            Dim msg As String
            For Each msg In msgList
                msgstr = msgstr & msg & vbNewLine
            Next

            If msgstr.Length <> 0 Then
                CodeProject.Dialog.MsgBox.Show(Me, msgstr, "")
            End If

        End If

    End Sub
#End Region

#Region "Selection"
    ''' <summary>
    ''' Selection buttons for the library list; the CM buttons below do the same for the playlist
    ''' list.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim lvi As ListViewItem
        For Each lvi In Me.ListView1.Items
            lvi.Selected = True
        Next
    End Sub

    Private Sub btnSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectNone.Click
        Dim lvi As ListViewItem
        For Each lvi In Me.ListView1.Items
            lvi.Selected = False
        Next
    End Sub
    Private Sub btnCMSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCMSelectAll.Click
        Dim lvi As ListViewItem
        For Each lvi In Me.ListView2.Items
            lvi.Selected = True
        Next
    End Sub

    Private Sub btnCMSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCMSelectNone.Click
        Dim lvi As ListViewItem
        For Each lvi In Me.ListView2.Items
            lvi.Selected = False
        Next
    End Sub
#End Region

#Region "ApplyUpdateToDataTable"

    ' This function transfers the values from the controls to the row of data that is
    ' currently being edited.
    Function ApplyUpdatesToDataTable() As Boolean

        ' handle the playlist name separately from all the other fields
        Dim newplayListName As String = Me.tbPlaylistName.Text.Trim
        ' The trimmed name is written back to the text box, and all later steps use it, including
        ' the name serialized into the XML.
        If Not Me.tbPlaylistName.Text = newplayListName Then
            Me.tbPlaylistName.Text = newplayListName
        End If

        Dim strPLName As String = newplayListName
        If (strPLName.Length = 0) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a playlist name", "")
            Return False
        End If
        ' A new or copied playlist must not reuse an existing name, because rows are found by name
        ' as primary key. An edited playlist is checked further down, and only when its name
        ' changed.
        If Me.bNewItem OrElse Me.bCopyItem Then
            Dim plrow As DataRow = mDataManager.DataTablePlaylistInfo.Table.Rows.Find(strPLName)
            If Not IsNothing(plrow) Then
                CodeProject.Dialog.MsgBox.Show(Me, "Playlist name " & strPLName & " already exists. Please choose a different name", "")
                Return False
            End If
        End If
        ' gather playitems together
        Dim playItemList As New List(Of PlaylistItem)
        Dim lvi As ListViewItem
        ' Playlist order is exactly the current top-to-bottom order of ListView2.
        For Each lvi In Me.ListView2.Items
            Dim lvitag As MediaFieldTAG = lvi.Tag

            Dim playitem As New PlaylistItem

            If lvitag.Type = MediaFieldType.mftImage Then
                playitem.FileName = lvitag.MediaFileName
                playitem.Type = PlaylistItem.PlaylistItemType.pliImage
                playitem.Duration = lvitag.Duration
            ElseIf lvitag.Type = MediaFieldType.mftVideo Then
                playitem.FileName = lvitag.MediaFileName
                playitem.Type = PlaylistItem.PlaylistItemType.pliVideo
                playitem.Duration = lvitag.Duration
            ElseIf lvitag.Type = MediaFieldType.mftChannelTuner Then
                playitem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner
                playitem.FileName = lvitag.MediaFileName
                playitem.Duration = lvitag.Duration
                playitem.channelData = lvitag.MediaFullFileName
            ElseIf lvitag.Type = MediaFieldType.mftChannelStream Then
                playitem.Type = PlaylistItem.PlaylistItemType.pliChannelStream
                playitem.FileName = lvitag.MediaFileName
                playitem.Duration = lvitag.Duration
                playitem.channelData = lvitag.MediaFullFileName
            End If

            playItemList.Add(playitem)

        Next

        '  creates cool preview
        Dim coolprbmp As Bitmap = MakeCoolPlaylistPreview(Me.ListView2, Color.Black)

        Dim pvman As PreviewManager = PreviewManager.Instance
        Dim pviID As String = pvman.NoPreviewID
        If Not IsNothing(coolprbmp) Then
            pviID = pvman.AddPreCreatedPreview(coolprbmp)
        End If

        Dim theplaylist As New PlayListObj(Me.tbPlaylistName.Text, playItemList)
        Dim strxml As String = theplaylist.Serialize

        If Me.bNewItem OrElse Me.bCopyItem Then

            ' A new row gets name, description, XML and preview id in columns 0, 1, 2 and 4, and
            ' is added to the in-memory table; nothing reaches the database until ApplyChangesToDB
            ' below.
            Dim playlistrow As DataRow = mDataManager.DataTablePlaylistInfo.Table.NewRow

            playlistrow.Item(0) = Me.tbPlaylistName.Text
            playlistrow.Item(1) = Me.tbDescription.Text
            playlistrow.Item(2) = strxml
            playlistrow.Item(4) = pviID

            mDataManager.DataTablePlaylistInfo.Table.Rows.Add(playlistrow)

        Else

            ' The name is read before any SetData call, because it is needed both to detect a
            ' rename and to find players whose stored XML still carries the old name.
            Dim origplname As String = mDataManager.DataTablePlaylistInfo.GetData(Me.plrow, 0, "")

            If Not origplname = strPLName Then
                ' playlist name has been changed
                ' check to make sure that there isn't a playlist with that same name already
                Dim foundrow As DataRow = mDataManager.DataTablePlaylistInfo.Table.Rows.Find(strPLName)
                ' A rename onto another playlist's name is refused before any column of plrow is
                ' changed.
                If Not IsNothing(foundrow) Then
                    CodeProject.Dialog.MsgBox.Show(Me, "Playlist name " & strPLName & " already exists. Please choose a different name", "")
                    Return False
                End If

                mDataManager.DataTablePlaylistInfo.SetData(Me.plrow, 0, strPLName)
            End If

            mDataManager.DataTablePlaylistInfo.SetData(Me.plrow, 1, Me.tbDescription.Text)
            mDataManager.DataTablePlaylistInfo.SetData(Me.plrow, 2, strxml)
            mDataManager.DataTablePlaylistInfo.SetData(Me.plrow, 4, pviID)

            ' handle notifications of affected playlists
            Dim needsRefresh As Boolean = False

            Dim playerdr As DataRow
            ' Column 11 of a player row holds that player's playlist XML. Players with none are
            ' skipped, and every player whose playlist has the old name gets "Y" in column 16.
            For Each playerdr In Me.mDataManager.DataTablePlayerInfo.Table.Rows
                Dim playerPlayListStr As String = mDataManager.DataTablePlayerInfo.GetData(playerdr, 11, "") ' xml of playlist
                If playerPlayListStr.Length = 0 Then Continue For
                Dim playerPlayList As PlayListObj = PlayListObj.DeSerialize(playerPlayListStr)

                If playerPlayList.PlayListName = origplname Then
                    mDataManager.DataTablePlayerInfo.SetData(playerdr, 16, "Y"c)

                End If
            Next

        End If

        ' save the playlist changes first
        ' save the player info changes second
        Dim strError As String = ""
        ' The playlist table is saved before the player table. On a failure only the table that
        ' failed is rolled back, so if the second save fails, the playlist changes are already
        ' stored.
        If Not Me.mDataManager.DataTablePlaylistInfo.ApplyChangesToDB(strError) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & strError, "")
            Me.mDataManager.DataTablePlaylistInfo.Table.RejectChanges()
            Return False
        End If
        If Not Me.mDataManager.DataTablePlayerInfo.ApplyChangesToDB(strError) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & strError, "")
            Me.mDataManager.DataTablePlayerInfo.Table.RejectChanges()
            Return False
        End If

        Return True
    End Function

#End Region

#Region "ClearButtons"

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Me.ListView2.Items.Clear()
    End Sub

    ''' <summary>
    ''' Selected items are copied to a separate list first, because SelectedItems changes as items
    ''' are removed and must not be enumerated while removing.
    ''' </summary>
    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click

        Dim listlist As New List(Of ListViewItem)
        Dim lvi As ListViewItem
        For Each lvi In Me.ListView2.SelectedItems
            listlist.Add(lvi)
        Next

        For Each lvi In listlist
            Me.ListView2.Items.Remove(lvi)
        Next

    End Sub
#End Region

#Region "Button move to playlist"
    ''' <summary>
    ''' Appends a copy of every selected library item to the end of the playlist, in selection
    ''' order; the same item can be added several times.
    ''' </summary>
    Private Sub btnMoveRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveRight.Click
        Dim lastlvi As ListViewItem = Nothing

        Dim lvi As ListViewItem
        For Each lvi In Me.ListView1.SelectedItems

            Dim tag As MediaFieldTAG = lvi.Tag

            Dim newlvi As New ListViewItem(tag.MediaFileName, lvi.ImageIndex)
            newlvi.Tag = tag.Copy

            Dim subitem As ListViewItem.ListViewSubItem
            subitem = newlvi.SubItems.Add(Utilities.FormatBigNumber(tag.MediaFileSize))
            subitem.ForeColor = Color.DarkSlateGray
            subitem = newlvi.SubItems.Add(FormatDuration(tag.Type, tag.Duration))
            subitem.ForeColor = Color.DarkSlateGray

            Me.ListView2.Items.Add(newlvi)

            lastlvi = newlvi

        Next

        ' Setting Alignment to Top and back makes the tile view lay itself out again after the
        ' additions, before the last added tile is scrolled into view.
        Me.ListView2.BeginUpdate()
        Me.ListView2.Alignment = ListViewAlignment.Top
        Me.ListView2.Alignment = ListViewAlignment.Default
        If Not IsNothing(lastlvi) Then
            lastlvi.EnsureVisible()
        End If
        Me.ListView2.EndUpdate()

    End Sub
#End Region

#Region "IDGVEditor Functions"

    Sub CreateRow(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.CreateRow
    End Sub

    Property CreateRowCaption() As String Implements IDGVEditor.CreateRowCaption
        Get
            Return mCreateRowCaption
        End Get
        Set(ByVal value As String)
            mCreateRowCaption = value
        End Set
    End Property

    Sub DeleteAllRows(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.DeleteAllRows
    End Sub

    ''' <summary>
    ''' Selects exactly the given grid rows, asks for confirmation when any are found, deletes them
    ''' and saves that grid's table. On a save error the table's pending changes are rejected.
    ''' </summary>
    Sub DeleteRows(ByVal CDGV As CCMServerLib.CCMDataGridView, ByVal RowsToDelete As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) Implements IDGVEditor.DeleteRows
        Dim strError As String
        Dim dgv As DGVPlaylists = CType(CDGV, DGVPlaylists)

        CDGV.SelectNone()
        For Each row As DataGridViewRow In RowsToDelete
            row.Selected = True
        Next

        Dim selectedRows As List(Of DataRow) = CDGV.GetSelectedRows
        If selectedRows.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, Me.mNothingToDeleteCaption, "")
        Else
            ' An answer other than Yes leaves before anything is deleted.
            If CodeProject.Dialog.MsgBox.Show(Me, Me.mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
                Exit Sub
            End If
        End If

        CCMServerLib.DGVEditor._DeleteSelectedRows(dgv)

        strError = ""
        If Not CDGV.CCMDT.ApplyChangesToDB(strError) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Database error!" & strError, "")
            CDGV.CCMDT.Table.RejectChanges()
        End If

    End Sub

    ''' <summary>
    ''' Like DeleteRows, but also flags players that use a deleted playlist, and returns False when
    ''' cancelled or when saving fails. Message boxes are owned by the grid, not this dialog.
    ''' </summary>
    Function DeletePLRows(ByVal CDGV As CCMServerLib.CCMDataGridView, ByVal RowsToDelete As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) As Boolean
        Dim strError As String
        Dim dgv As DGVPlaylists = CType(CDGV, DGVPlaylists)

        CDGV.SelectNone()
        For Each row As DataGridViewRow In RowsToDelete
            row.Selected = True
        Next

        Dim selectedRows As List(Of DataRow) = CDGV.GetSelectedRows
        If selectedRows.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(CDGV.DGV, Me.mNothingToDeleteCaption, "")
        Else
            If CodeProject.Dialog.MsgBox.Show(CDGV.DGV, Me.mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
                Return False
            End If
        End If

        ' flag every player that uses one of the deleted playlists

        For Each dr As DataRow In selectedRows
            Dim playerdr As DataRow
            For Each playerdr In Me.mDataManager.DataTablePlayerInfo.Table.Rows
                Dim playerPlayListStr As String = mDataManager.DataTablePlayerInfo.GetData(playerdr, 11, "")
                If playerPlayListStr.Length = 0 Then Continue For
                Dim playerPlayList As PlayListObj = PlayListObj.DeSerialize(playerPlayListStr)

                ' Matches by playlist name: a player whose column-11 XML names this playlist gets
                ' "Y" in column 16, the same flag ApplyUpdatesToDataTable sets on edits.
                If playerPlayList.PlayListName = Me.mDataManager.DataTablePlaylistInfo.GetData(dr, 0, "") Then
                    mDataManager.DataTablePlayerInfo.SetData(playerdr, 16, "Y"c)
                End If
            Next
        Next
        CCMServerLib.DGVEditor._DeleteSelectedRows(dgv)

        strError = ""
        If Not CDGV.CCMDT.ApplyChangesToDB(strError) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Database error!" & strError, "")
            CDGV.CCMDT.Table.RejectChanges()
            Return False
        End If

        Return True
    End Function

    Sub DeleteSelectedRows(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.DeleteSelectedRows
    End Sub

    Sub EditAllRows(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.EditAllRows
    End Sub

    Property EditMultipleRowsCaption() As String Implements IDGVEditor.EditMultipleRowsCaption
        Get
            Return mEditMultipleRowsCaption
        End Get
        Set(ByVal value As String)
            mEditMultipleRowsCaption = value
        End Set
    End Property

    Property EditRowCaption() As String Implements IDGVEditor.EditRowCaption
        Get
            Return mEditRowCaption
        End Get
        Set(ByVal value As String)
            mEditRowCaption = value
        End Set
    End Property

    Property NothingToDeleteCaption() As String
        Get
            Return mNothingToDeleteCaption
        End Get
        Set(ByVal value As String)
            mNothingToDeleteCaption = value
        End Set
    End Property

    Property NothingToEditCaption() As String
        Get
            Return mNothingToEditCaption
        End Get
        Set(ByVal value As String)
            mNothingToEditCaption = value
        End Set
    End Property

    Sub EditRows(ByVal CDGV As CCMServerLib.CCMDataGridView, ByVal RowsToEdit As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) Implements IDGVEditor.EditRows
    End Sub

    Sub EditSelectedRows(ByVal CDGV As CCMServerLib.CCMDataGridView) Implements IDGVEditor.EditSelectedRows
    End Sub

#End Region

#Region "Move Listview items"
    ''' <summary>
    ''' Moves each selected playlist item up or down one place.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        MoveUp(Me.ListView2, 1)
    End Sub
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        MoveDown(Me.ListView2, 1)
    End Sub
#End Region

#Region "Sort listview items"

    ''' <summary>
    ''' Sorts the playlist by item text, case-insensitively, ascending or descending.
    ''' </summary>
    Private Sub btnSortAsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortAsc.Click
        SortListView(Me.ListView2, True)
    End Sub

    Private Sub btnSortDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortDesc.Click
        SortListView(Me.ListView2, False)
    End Sub
#End Region

#Region "Miscellaneous helper functions"
    ''' <summary>
    ''' Starting duration in seconds for images added to the library list; the playlist can change
    ''' it per item.
    ''' </summary>
    Private Function DefaultImageDuration() As Integer
        Return 30
    End Function

    ''' <summary>
    ''' Starting duration for channels; FormatDuration shows 0 for non-video items as "play always".
    ''' </summary>
    Private Function DefaultChannelDuration() As Integer
        Return 0
    End Function

    Private Sub SetContentMediaFilter()
        ' Clearing first matters: these items are reused from the master lists, and a ListViewItem
        ' cannot be added to a ListView while it is still in one. Show-both lists videos and then
        ' images; channels appear only under their own button.
        Me.ListView1.Items.Clear()

        If rbShowVideos.Checked Or rbShowBoth.Checked Then
            Dim vidlvi As ListViewItem
            For Each vidlvi In Me.VideoItems
                Me.ListView1.Items.Add(vidlvi)
            Next
        End If
        If rbShowImages.Checked Or rbShowBoth.Checked Then
            Dim imglvi As ListViewItem
            For Each imglvi In Me.ImageItems
                Me.ListView1.Items.Add(imglvi)
            Next
        End If
        If rbChannels.Checked Then
            Dim chalvi As ListViewItem
            For Each chalvi In Me.ChannelItems
                Me.ListView1.Items.Add(chalvi)
            Next
        End If
    End Sub

    Private Sub rbShowImages_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbShowImages.CheckedChanged
        ' Each radio handler refreshes only for the button becoming checked, so one switch between
        ' buttons refreshes the list once rather than twice.
        If Me.rbShowImages.Checked Then
            SetContentMediaFilter()
        End If
    End Sub

    Private Sub rbShowBoth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbShowBoth.CheckedChanged
        If Me.rbShowBoth.Checked Then
            SetContentMediaFilter()
        End If
    End Sub

    Private Sub rbShowVideos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbShowVideos.CheckedChanged
        If Me.rbShowVideos.Checked Then
            SetContentMediaFilter()
        End If
    End Sub

    Private Sub btnApplyImageDuration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyImageDuration.Click
        ' sets the duration for all selected images and channels in the playlist
        Dim bValid As Boolean
        Dim duration As Integer = 0

        ' The text must parse as a whole number of seconds and must not be negative; 0 is accepted
        ' and shows as "play always".
        bValid = Integer.TryParse(Me.tbImageDuration.Text, duration)
        If Not bValid Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid number of seconds", "")
            Exit Sub
        End If

        If duration < 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid number of seconds", "")
            Exit Sub
        End If

        Dim lvi As ListViewItem
        ' Only selected images and channels in the playlist change; selected videos keep their own
        ' duration. Because the tag is a reference, updating it changes what OK will serialize,
        ' and sub-item 2 is the duration column shown on the tile.
        For Each lvi In Me.ListView2.SelectedItems

            Dim tag As MediaFieldTAG = lvi.Tag
            If tag.Type = MediaFieldType.mftImage Then
                tag.Duration = duration
                lvi.SubItems.Item(2).Text = FormatDuration(tag.Type, duration)
            ElseIf tag.Type = MediaFieldType.mftChannelTuner Then
                tag.Duration = duration
                lvi.SubItems.Item(2).Text = FormatDuration(tag.Type, duration)
            ElseIf tag.Type = MediaFieldType.mftChannelStream Then
                tag.Duration = duration
                lvi.SubItems.Item(2).Text = FormatDuration(tag.Type, duration)

            End If

        Next
    End Sub

    Private Sub rbChannels_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbChannels.CheckedChanged
        If Me.rbChannels.Checked Then
            SetContentMediaFilter()
        End If
    End Sub

    ''' <summary>
    ''' Opens the editor in copy mode for the given row and returns the dialog result. The flag is
    ''' set before ShowDialog because Load reads it; the form is disposed afterwards, since
    ''' ShowDialog does not dispose it on close.
    ''' </summary>
    Public Shared Function ShowMakeCopy(ByVal dm As DataManagerQS, ByVal rowToCopy As System.Data.DataRow) As System.Windows.Forms.DialogResult
        ' creates an editor dialog for the playlist row to copy
        Dim theDialog As New DialogPlayListEditor2(dm, rowToCopy)

        ' indicate that the theDialog created will be used to copy a playlist
        theDialog.bCopyItem = True

        ' show the dialog, respond to the result code returned
        ShowMakeCopy = theDialog.ShowDialog()
        theDialog.Dispose()

    End Function

    ''' <summary>
    ''' Zero means different things per type: for a video it is unknown ("Duration: ?"), and for
    ''' images and channels it is "play always". Any other value gives, for example, "Duration: 30
    ''' seconds".
    ''' </summary>
    Private Function FormatDuration(ByVal type As MediaFieldType, ByVal dur As Integer) As String
        Select Case type
            Case MediaFieldType.mftVideo
                If dur = 0 Then
                    Return "Duration: ?"
                End If
            Case Else
                If dur = 0 Then
                    Return "play always"
                End If
        End Select
        Return "Duration: " & Convert.ToString(dur) & " seconds"
    End Function

#End Region

#Region "Listview 2 drag drop"
    Public Enum MediaFieldType
        mftVideo = 0
        mftImage = 1
        mftChannelTuner = 2
        mftChannelStream = 3
    End Enum
    ''' <summary>
    ''' Per-item data held in each ListViewItem's Tag; library and playlist items each own a
    ''' separate instance, produced by Copy.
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
        ''' Copies every field; the preview bitmap is shared by reference, not duplicated.
        ''' </summary>
        Public Function Copy() As MediaFieldTAG
            Dim newTag As New MediaFieldTAG
            newTag.MediaGroup = Me.MediaGroup
            newTag.MediaFileName = Me.MediaFileName
            newTag.MediaFileSize = Me.MediaFileSize
            newTag.MediaFullFileName = Me.MediaFullFileName
            newTag.Type = Me.Type
            newTag.Duration = Me.Duration
            newTag.pvi = Me.pvi

            Return newTag
        End Function

    End Class
    Private Class DDLuserData
        Public playListInfoDT As CCMServerLib.CCMDataTable
        Public playlistDT As CCMServerLib.CCMDataTable
    End Class

    ''' <summary>
    ''' Payload passed by both MouseDown handlers; the drop handlers check for this type before
    ''' acting. lviList is the source list's live SelectedItems collection, so it reflects that
    ''' list's selection at the time it is read.
    ''' </summary>
    Public Class LV_DragDropData
        Public sourceLV As ListView
        Public lviList As ListView.SelectedListViewItemCollection
    End Class

    Private Sub ListView2_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView2.ItemDrag
        ' Starts a drag whose data is the ListViewItem itself rather than an LV_DragDropData.
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub ListView2_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView2.DragEnter
        Dim lv As ListView = CType(sender, ListView)
        If e.Data.GetDataPresent(GetType(LV_DragDropData)) Then
            ' Any drag that carries LV_DragDropData is accepted as a copy; whether it becomes a
            ' move is decided by the source check on drop.
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub ListView2_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView2.DragDrop
        ' Drop coordinates arrive in screen space and are converted to ListView2's client space
        ' before comparing them with item positions.
        Dim listview2X As Integer = CType(sender, ListView).PointToClient(New Point(e.X, e.Y)).X
        Dim listview2Y As Integer = CType(sender, ListView).PointToClient(New Point(e.X, e.Y)).Y

        Dim destlv As ListView = CType(sender, ListView)

        If e.Data.GetDataPresent(GetType(LV_DragDropData)) Then
            ' If the user is dragging from one location to another within the same listview control
            ' then the selected items are moved to the item found at the drop position.
            Dim draggedNodes As LV_DragDropData = CType(e.Data.GetData(GetType(LV_DragDropData)), LV_DragDropData)

            ' A drop from ListView2 onto itself reorders the selected items; a drop from any other
            ' list inserts copies.
            If ReferenceEquals(draggedNodes.sourceLV, destlv) Then
                ' Same listview is both the source and the drop location
                '  use the drop position to find the item.
                '  if the item is above the first selected item then move the selection up
                '      else move the selection down

                Dim insertBelowItem As ListViewItem = FindListViewItemBelowPoint(destlv, listview2Y)

                Dim firstSelectedIndex As Integer = -1
                Dim insertBelowIndex As Integer = -1

                Dim bInsertStyleMove As Boolean = False

                ' find first selected item and first insertbelow Index
                Dim _indexCount As Integer

                ' One pass finds the index of the first selected item and the first item whose
                ' bottom edge lies below the drop point. The pass stops once both are known.
                For _indexCount = 0 To destlv.Items.Count - 1
                    Dim onelvi As ListViewItem = destlv.Items.Item(_indexCount)
                    If firstSelectedIndex = -1 Then
                        If onelvi.Selected Then
                            firstSelectedIndex = _indexCount
                            ' first item selected
                        End If
                    End If

                    If insertBelowIndex = -1 Then
                        If listview2Y < (onelvi.Bounds.Top + onelvi.Bounds.Height) Then
                            insertBelowIndex = _indexCount  ' bottom item 
                            ' When the point lies above that item's top, the drop fell in a gap
                            ' rather than on the item, so the downward move is one step shorter.
                            If (listview2Y < onelvi.Bounds.Top) Then
                                ' listview2Y is less than the top then the item chosen was the next biggest ... so
                                ' it wasn't a direct hit for the item chosen
                                bInsertStyleMove = True
                            End If
                        End If
                    End If

                    If firstSelectedIndex <> -1 AndAlso insertBelowIndex <> -1 Then
                        Exit For
                    End If
                Next

                If firstSelectedIndex = -1 Then Exit Sub
                ' A drop below every item targets the end of the list.
                If insertBelowIndex = -1 Then insertBelowIndex = destlv.Items.Count
                If firstSelectedIndex = insertBelowIndex Then Exit Sub

                ' The equal case already returned, so Max equalling the selected index means the
                ' target is higher. For example, with the first selected item at 4 and a drop on
                ' item 1, MoveUp runs 3 passes and that item ends at index 1.
                If firstSelectedIndex = Math.Max(firstSelectedIndex, insertBelowIndex) Then
                    ' moving upward
                    MoveUp(destlv, firstSelectedIndex - insertBelowIndex)
                Else
                    ' moving downward
                    If bInsertStyleMove Then    ' that is if the item drop on position is in the middle of the item below which the
                        ' dropped items are to be inserted.
                        MoveDown(destlv, insertBelowIndex - firstSelectedIndex - 1)
                    Else
                        ' With the first selected item at 1, a direct drop on item 4 moves it down
                        ' 3 places to index 4; a drop in the gap above item 4 moves it 2 places,
                        ' to just before that item.
                        MoveDown(destlv, insertBelowIndex - firstSelectedIndex)
                    End If
                End If

                destlv.BeginUpdate()
                Me.ListView2.Alignment = ListViewAlignment.Top
                Me.ListView2.Alignment = ListViewAlignment.Default
                destlv.EndUpdate()

            Else

                ' Copies from another list are inserted before the item under the drop point, or
                ' appended when there is none.
                Dim insertBelowItem As ListViewItem = FindListViewItemBelowPoint(destlv, listview2Y)
                Dim lastadded As ListViewItem = Nothing
                Dim lvi As ListViewItem
                For Each lvi In draggedNodes.lviList

                    Dim tag As MediaFieldTAG = lvi.Tag

                    Dim newlvi As New ListViewItem(tag.MediaFileName, lvi.ImageIndex)
                    newlvi.Tag = tag.Copy

                    Dim subitem As ListViewItem.ListViewSubItem
                    subitem = newlvi.SubItems.Add(Utilities.FormatBigNumber(tag.MediaFileSize))
                    subitem.ForeColor = Color.DarkSlateGray
                    subitem = newlvi.SubItems.Add(FormatDuration(tag.Type, tag.Duration))
                    subitem.ForeColor = Color.DarkSlateGray

                    If Not IsNothing(insertBelowItem) Then
                        Console.WriteLine("inserted at " & insertBelowItem.Index)
                        ' Each insert goes at the target's current index, which then shifts down
                        ' by one. For example, with the target at 2, the copies land at 2, 3 and
                        ' so on, keeping their dragged order ahead of the target.
                        destlv.Items.Insert(insertBelowItem.Index, newlvi)
                    Else
                        destlv.Items.Add(newlvi)
                    End If

                    ' Keeps the first copy inserted, which is scrolled into view after the layout
                    ' refresh.
                    If IsNothing(lastadded) Then lastadded = newlvi
                Next

                ' ensure that the the first added lvi is visible
                destlv.BeginUpdate()
                Me.ListView2.Alignment = ListViewAlignment.Top
                Me.ListView2.Alignment = ListViewAlignment.Default
                If Not IsNothing(lastadded) Then lastadded.EnsureVisible()
                destlv.EndUpdate()

            End If
        End If
    End Sub

    Private Sub ListView1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDown
        Dim lv As ListView = sender
        ' Right-button presses never start a drag. Any other press on an item starts a drag of the
        ' current selection, and DoDragDrop returns only once the drag ends.
        If e.Button = Windows.Forms.MouseButtons.Right Then Exit Sub

        Dim lvi As ListViewItem = lv.GetItemAt(e.X, e.Y)

        If Not IsNothing(lvi) Then
            Dim draggeddata As New LV_DragDropData
            draggeddata.sourceLV = CType(sender, ListView)
            draggeddata.lviList = Me.ListView1.SelectedItems
            Me.DoDragDrop(draggeddata, DragDropEffects.All)
        End If

    End Sub

    ''' <summary>
    ''' Returns the first item, in collection order, whose Position.Y plus the tile height exceeds
    ''' Y. Returns Nothing for an empty list or for a point below every item, and callers treat
    ''' that as append.
    ''' Tiles in the same row share Position.Y, so the first tile of that row is returned.
    ''' </summary>
    Private Function FindListViewItemBelowPoint(ByVal lv As ListView, ByVal Y As Integer) As ListViewItem
        Dim singlelvi As ListViewItem
        Dim findLVI As ListViewItem = Nothing
        If lv.Items.Count = 0 Then
            Return findLVI
        End If
        For Each singlelvi In lv.Items
            ' Uses the item's Position plus the fixed tile height rather than its Bounds.
            If Y < (singlelvi.Position.Y + lv.TileSize.Height) Then
                findLVI = singlelvi
                Exit For
            End If
        Next

        Return findLVI
    End Function
    ''' <summary>
    ''' Each pass scans from the top and swaps every selected item with the one above it, so a
    ''' selected block moves as a unit. For example, with A,B,C,D and C,D selected, one pass gives
    ''' A,C,D,B. When the top item is selected, the pass stops at once and nothing moves in it.
    ''' </summary>
    Public Sub MoveUp(ByVal LV As ListView, ByVal moveCount As Integer)
        Dim lastitem As ListViewItem = Nothing

        Dim _count As Integer
        For _count = 1 To moveCount
            Dim Indexcount As Integer
            For Indexcount = 0 To LV.Items.Count - 1
                Dim lvi As ListViewItem = LV.Items.Item(Indexcount)
                If lvi.Selected Then
                    If Indexcount = 0 Then
                        ' can't move up if the item is at the top
                        Exit For
                    End If
                    lastitem = LV.Items.Item(Indexcount)
                    LV.Items.Item(Indexcount).Remove()
                    LV.Items.Insert(Indexcount - 1, lastitem)
                End If
            Next
        Next

        ' The list is laid out again and focused only when at least one item moved.
        If Not IsNothing(lastitem) Then
            LV.BeginUpdate()
            LV.Alignment = ListViewAlignment.Top
            LV.Alignment = ListViewAlignment.Default
            LV.Focus()
            LV.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' The mirror of MoveUp: each pass scans from the bottom so that a selected block shifts down
    ''' without items overtaking each other. When the bottom item is selected, the pass stops before
    ''' anything moves.
    ''' </summary>
    Public Sub MoveDown(ByVal LV As ListView, ByVal moveCount As Integer)
        Dim firstitem As ListViewItem = Nothing
        Dim lastitem As ListViewItem = Nothing

        Dim _count As Integer
        For _count = 1 To moveCount
            Dim Indexcount As Integer
            For Indexcount = LV.Items.Count - 1 To 0 Step -1
                Dim lvi As ListViewItem = LV.Items.Item(Indexcount)
                If lvi.Selected Then
                    If Indexcount = LV.Items.Count - 1 Then
                        ' can't move down if the item is at the bottom
                        Exit For
                    End If
                    lastitem = LV.Items.Item(Indexcount)
                    LV.Items.Item(Indexcount).Remove()
                    LV.Items.Insert(Indexcount + 1, lastitem)
                    ' The first item moved in the first pass is the lowest one moved, and it is
                    ' scrolled into view.
                    If IsNothing(firstitem) Then firstitem = lastitem
                End If
            Next
        Next

        If Not IsNothing(firstitem) Then
            LV.BeginUpdate()
            LV.Alignment = ListViewAlignment.Top
            LV.Alignment = ListViewAlignment.Default
            firstitem.EnsureVisible()
            LV.Focus()
            LV.EndUpdate()
        End If
    End Sub
    Private Sub ListView2_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView2.MouseDown
        Dim lv As ListView = sender
        If e.Button = Windows.Forms.MouseButtons.Right Then Exit Sub
        Dim lvi As ListViewItem = lv.GetItemAt(e.X, e.Y)
        If Not IsNothing(lvi) Then

            ' Pressing an unselected item without Shift or Ctrl makes it the only selection before
            ' dragging. With either key held, no drag starts.
            If Not lvi.Selected Then
                ' if the object clicked isn't selected then we should also clear all the other selects
                '   and select this one.
                If My.Computer.Keyboard.ShiftKeyDown Then
                    Exit Sub
                ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                    Exit Sub
                Else
                    lv.SelectedItems.Clear()
                    ' clear selected values
                    lvi.Selected = True
                    ' select the lvi
                End If
            End If

            Dim draggeddata As New LV_DragDropData
            draggeddata.sourceLV = CType(sender, ListView)
            draggeddata.lviList = lv.SelectedItems
            Me.DoDragDrop(draggeddata, DragDropEffects.All)

        End If
    End Sub
    Private Sub ListView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter
        If e.Data.GetDataPresent(GetType(LV_DragDropData)) Then
            Dim draggedNodes As LV_DragDropData = CType(e.Data.GetData(GetType(LV_DragDropData)), LV_DragDropData)
            ' ListView1 accepts drags only from itself, as a move; drags from the playlist get no
            ' effect, so items cannot be dropped back into the library.
            If Not ReferenceEquals(draggedNodes.sourceLV, sender) Then
                e.Effect = DragDropEffects.None
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renders the preview into a fixed width×height tile on the given background colour. All
    ''' callers here ask for 100×66, the ImageList's ImageSize, so images enter the list already at
    ''' its size.
    ''' </summary>
    Private Shared Function MakeListViewCompatibleImage(ByVal width As Integer, ByVal height As Integer, ByVal img As Bitmap, ByVal bkcolor As Color) As Bitmap
        Dim panel As New EvlaLia.LayoutGraphicsPanel(width, height)
        panel.AddImagePanel(0, 0, width, height, img, EvlaLia.LayoutGraphicsPanel.imageResizeMode.width_and_height, EvlaLia.LayoutGraphicsPanel.imageAlign.center, bkcolor)
        Return panel.GenerateBitmapImage(width, height, Color.Black)
    End Function

    ''' <summary>
    ''' Bubble sort on item text with case-insensitive String.Compare. Pass i carries the smallest
    ''' text (or the largest, when descending) up to index i. For example, b, A, c ascending becomes
    ''' A, b, c; equal texts are never swapped.
    ''' </summary>
    Public Sub SortListView(ByVal LV As ListView, ByVal Asc As Boolean)
        Dim icount, jcount As Integer
        For icount = 0 To LV.Items.Count - 1
            For jcount = LV.Items.Count - 1 To icount + 1 Step -1
                Dim lvi1 As ListViewItem = LV.Items.Item(jcount - 1)
                Dim lvi2 As ListViewItem = LV.Items.Item(jcount)
                If Asc Then
                    If String.Compare(lvi1.Text, lvi2.Text, True) > 0 Then
                        LV.Items.Item(jcount).Remove()
                        LV.Items.Insert(jcount - 1, lvi2)
                    End If
                Else
                    If String.Compare(lvi1.Text, lvi2.Text, True) < 0 Then
                        LV.Items.Item(jcount).Remove()
                        LV.Items.Insert(jcount - 1, lvi2)
                    End If
                End If

            Next jcount
        Next icount

        LV.BeginUpdate()
        LV.Alignment = ListViewAlignment.Top
        LV.Alignment = ListViewAlignment.Default
        LV.Focus()
        LV.EndUpdate()

    End Sub

    ''' <summary>
    ''' Takes the ImageList pictures of at most the first five playlist items; five are enough for
    ''' CreatePlaylistPreview to know it must add its continuation tile.
    ''' </summary>
    Private Function MakeCoolPlaylistPreview(ByVal LV As ListView, ByVal bkcolor As Color) As Bitmap

        ' create a list of bitmaps to pass to the layout
        Dim bmplist As New List(Of Bitmap)
        Dim count As Integer = 0
        For Each plist As ListViewItem In LV.Items
            Dim previewbmp As Bitmap = LV.LargeImageList.Images(plist.ImageIndex)
            bmplist.Add(previewbmp)
            count += 1
            If count = 5 Then Exit For
        Next

        Return CreatePlaylistPreview(bmplist, bkcolor)
    End Function

    ''' <summary>
    ''' Rebuilds and saves the preview of the playlist with the given name, without opening the
    ''' dialog. Returns False when no such row exists or the save fails, and in the latter case
    ''' rolls back the playlist table.
    ''' </summary>
    Public Shared Function UpdatePlaylistPreview(ByVal dm As DataManagerQS, ByVal plname As String) As Boolean
        Dim plrow As DataRow = dm.DataTablePlaylistInfo.Table.Rows.Find(plname)
        If IsNothing(plrow) Then Return False

        Dim channelimage As Bitmap = New Bitmap(Application.StartupPath & "/Img/television.png")
        Dim nopreview As Bitmap = New Bitmap(Application.StartupPath & "/Img/nopreview.gif")

        ' create a list of bitmaps to pass to the layout
        Dim bmplist As New List(Of Bitmap)
        Dim strPlayList As String = plrow.Item(2)
        Dim theplaylist As PlayListObj = PlayListObj.DeSerialize(strPlayList)
        Dim pli As PlaylistItem
        Dim count As Integer = 0
        For Each pli In theplaylist.PlayList
            Dim itemname As String = pli.FileName
            Dim pvibmp As Bitmap
            ' depending on the item type lookup the database for the item to find the image file for that item
            Dim nopreviewID As String = PreviewManager.Instance.NoPreviewID
            pvibmp = Nothing
            ' Videos and images take the preview id from column 11 of their library row, or the
            ' no-preview picture when that row is gone. Both channel types use the television
            ' picture.
            Select Case pli.Type
                Case PlaylistItem.PlaylistItemType.pliVideo
                    Dim browrow As DataRow = dm.DataTableMedia.Table.Rows.Find(pli.FileName)
                    If Not IsNothing(browrow) Then
                        nopreviewID = browrow.Item(11)
                        pvibmp = PreviewManager.Instance.GetPreview(nopreviewID)
                    Else
                        pvibmp = nopreview
                    End If

                Case PlaylistItem.PlaylistItemType.pliImage
                    Dim browrow As DataRow = dm.DataTableImages.Table.Rows.Find(pli.FileName)
                    If Not IsNothing(browrow) Then
                        nopreviewID = browrow.Item(11)
                        pvibmp = PreviewManager.Instance.GetPreview(nopreviewID)
                    Else
                        pvibmp = nopreview
                    End If

                Case PlaylistItem.PlaylistItemType.pliChannelTuner, PlaylistItem.PlaylistItemType.pliChannelStream
                    pvibmp = channelimage
            End Select
            If Not IsNothing(pvibmp) Then
                bmplist.Add(MakeListViewCompatibleImage(100, 66, pvibmp, Color.Black))
            End If
            ' The counter rises for every entry, so at most the first five entries are looked at
            ' even when some yield no picture.
            count += 1
            If count = 5 Then Exit For
        Next

        ' Rebuilt previews use a green background, where the dialog's own previews use black.
        Dim prboxbmp As Bitmap = CreatePlaylistPreview(bmplist, Color.Green)

        ' to save the new playlist preview, simply stuff the new preview into the playlist datatable
        Dim pvindexid As String = PreviewManager.Instance.AddPreCreatedPreview(prboxbmp)
        ' The preview id is written into column 4 of the playlist row and then saved to the
        ' database.
        dm.DataTablePlaylistInfo.SetData(plrow, 4, pvindexid)

        Dim strError As String = ""
        If Not dm.DataTablePlaylistInfo.ApplyChangesToDB(strError) Then
            dm.DataTablePlaylistInfo.Table.RejectChanges()
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Composes a strip of 48×27 panels spaced 4 pixels apart on the given background. An empty
    ''' list returns the stored no-playlist picture instead.
    ''' </summary>
    Private Shared Function CreatePlaylistPreview(ByVal bList As List(Of Bitmap), ByVal bkcolor As Color) As Bitmap
        Dim applicationFolder As String = Application.StartupPath
        Dim plcontinue As Bitmap = New Bitmap(applicationFolder & "/Img/plcontinue.jpg")
        Dim count As Integer
        If bList.Count = 0 Then
            ' set the preview image to the default "no playlist" preview image
            Dim NoPlaylistPreviewPath As String = Application.StartupPath & "/Img/noPLpreview.jpg"
            Dim nopl As Bitmap = New Bitmap(NoPlaylistPreviewPath)
            Return nopl
        End If

        ' Up to four previews get a panel each; with more, a fifth slot holds the continuation
        ' picture. For example, 3 previews give a width of 3×48 + 2×4 = 152, and 5 or more give
        ' 5×48 + 4×4 = 256.
        Dim maxPanels As Integer = If(bList.Count > 4, 5, bList.Count)

        Dim prheight As Integer = 27
        Dim prwidth As Integer = 48
        Dim xskip As Integer = 4 ' pixels between each small panel
        count = 0
        Dim nWidth As Integer = prwidth * maxPanels + (maxPanels - 1) * xskip
        Dim nHeight As Integer = prheight

        Dim prPanel As New EvlaLia.LayoutGraphicsPanel(nWidth, nHeight)
        prPanel.AddBlankPanel(0, 0, nWidth, nHeight, bkcolor)

        For Each previewbmp As Bitmap In bList
            prPanel.AddImagePanel(count * (prwidth + xskip), 0, prwidth, prheight, previewbmp, EvlaLia.LayoutGraphicsPanel.imageResizeMode.none, EvlaLia.LayoutGraphicsPanel.imageAlign.center, bkcolor)
            count += 1
            ' At most four previews are drawn; the fifth slot is kept for the continuation
            ' picture.
            If count = 4 Then
                Exit For
            End If
        Next
        If bList.Count > 4 Then
            ' With count at 4 after the loop, the continuation picture lands at x = 4 × 52 = 208,
            ' the last slot of the 256-pixel strip.
            prPanel.AddImagePanel(count * (prwidth + xskip), 0, prwidth, prheight, plcontinue, EvlaLia.LayoutGraphicsPanel.imageResizeMode.none, EvlaLia.LayoutGraphicsPanel.imageAlign.center, bkcolor)
        End If
        Dim prboxbmp As Bitmap = prPanel.GenerateBitmapImage(nWidth, nHeight, Color.Black)
        Return prboxbmp
    End Function
#End Region

End Class
