Public Class UCPlayerMain
    ' ===========================
    Private mActiveMacAddr As String = "" ' mac address -- also used to tell if ANY player is selected
    Public ReadOnly Property ActiveMACAddress() As String
        Get
            Return mActiveMacAddr
        End Get
    End Property
    Private fscreenPreview As Bitmap = Nothing ' 160x90 bitmap image for use by this application

    Public LastClickedNode As TreeNode

    ''' <summary>
    ''' ToString returns Text, so the combo box shows the friendly name while Value carries the
    ''' layout name sent to the player or matched by the picker.
    ''' </summary>
    Private Class cbLayoutItem
        Public Text As String = "" ' this is the friendly name
        Public Value As String = "" ' this is the real layout name
        Public previewImg As Bitmap ' 160x90 image
        Public Overrides Function ToString() As String
            Return Text
        End Function
        Public Sub New(ByVal cbText As String, ByVal cbValue As String, ByVal pimg As Bitmap)
            Text = cbText
            Value = cbValue
            previewImg = pimg
        End Sub
    End Class

    ' ===========================
    Public Sub New()

        ' This call is required by the Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler Main.DataInitialized, AddressOf Me.InitializePanel

        AddHandler Main.SelectedPlayerChanged, AddressOf Me.UpdatePlayer
        AddHandler Main.PlaylistInfoTableChanged, AddressOf Me.PlaylistInfoTableChanged
        AddHandler Main.TemplateInfoTableChanged, AddressOf Me.TemplateInfoTableChanged
        AddHandler Main.ScheduleInfoTableChanged, AddressOf Me.ScheduleInfoTableChanged
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Main.UpdateMainView()
    End Sub

    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        ' Image index 2 is "Folderopen.gif" in ImageList1. Both indexes are set so the icon stays
        ' the same when the node is selected.
        e.Node.ImageIndex = 2
        e.Node.SelectedImageIndex = 2
    End Sub

    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        ' Image index 1 is "Folderclosed.gif", the root node's image as set in the designer.
        e.Node.ImageIndex = 1
        e.Node.SelectedImageIndex = 1
    End Sub

    Private Sub TreeView1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseClick
        Dim t As TreeNode = TreeView1.GetNodeAt(New Point(e.X, e.Y))

        ' Only interested in MediaPlayer nodes (level=1)
        If t IsNot Nothing AndAlso t.Level = 1 Then
            ' Level 0 is the "Media Players" root, so only player nodes become LastClickedNode.
            LastClickedNode = t
            t.Checked = True
        End If

    End Sub

    Private Sub btnLoadPlayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadPlayer.Click
        Dim plist As New List(Of PlayerObj)
        plist.Add(PlayerDataObj.Instance().GetPlayerObj(mActiveMacAddr)) ' now using mActiveMacAddr instead of GetSelectedPlayer. Faster and straighforward

        Dim pcontrol As New PlayerTNET300
        pcontrol.Initialize("", My.Settings.httpServerPort)

        ' The playlist name is recovered from the displayed friendly text, not from a stored id.
        Dim plname As String = Me.GetPLNameFromFriendlyName(cboxPlaylist.Text)
        ' Relies on cboxTemplate always having a selection, which TemplateInfoTableChanged ensures
        ' by selecting index 0.
        Dim cbitem As cbLayoutItem = cboxTemplate.SelectedItem
        Dim layout As String = cbitem.Value

        pcontrol.LoadPlay(plist, plname, layout)

    End Sub

    Private Sub btnPlayerStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPlayerStatus.Click
        Dim p As PlayerObj = PlayerDataObj.Instance().GetPlayerObj(mActiveMacAddr)
        Dim player As New PlayerTNET300
        player.FileManager(p)

    End Sub

    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Dim plist As New List(Of PlayerObj)
        plist.Add(PlayerDataObj.Instance().GetPlayerObj(mActiveMacAddr))

        Dim player As New PlayerTNET300
        player.Initialize("", My.Settings.httpServerPort)
        player.StopPlayer(plist)

    End Sub

    ''' <summary>
    ''' Runs once the data tables are loaded. The fullscreen bitmap must be made before
    ''' TemplateInfoTableChanged, which puts it into the first combo box item.
    ''' </summary>
    Public Sub InitializePanel(ByVal dm As DataManagerQS)
        ' Here the template info and playlist info tables are fully loaded.  We can use them
        ' to fill in the combo boxes and then continue working...


        Dim fsp As New EvlaLia.LayoutGraphicsPanel(Me.Width, Me.Height)

        ' 160x90 black image, the same size as the layout previews shown in pnlLayoutPreview.
        fscreenPreview = fsp.GenerateBitmapImage(160, 90, Color.Black)

        PlaylistInfoTableChanged()
        TemplateInfoTableChanged()
        ScheduleInfoTableChanged()

    End Sub

    ''' <summary>
    ''' Only enabled is used to decide between showing player status and resetting to placeholders.
    ''' </summary>
    Private Sub UpdatePlayer(ByVal enabled As Boolean, ByVal macAddr As String, ByVal ip As String, ByVal player_name As String)
        ' This is the workhorse.  Here we pull in information from the playerobj to draw the status

        btnLoadPlayer.Enabled = enabled
        btnPlayerStatus.Enabled = enabled
        btnStop.Enabled = enabled
        cboxPlaylist.Enabled = enabled
        txtIPAddress.Text = ip
        txtPlayerName.Text = player_name
        ' Stored in both branches. The load, stop, schedule and file manager buttons all look up
        ' the player through this value.
        mActiveMacAddr = macAddr
        cboxTemplate.Enabled = enabled
        lbPlayList.Enabled = enabled

        If enabled Then
            Dim sto As PlayerStatusObj = PlayerStatusObj.Instance
            Dim sie As PlayerStatusObj.StatusItem = sto.GetStatusItem(macAddr)

            Me.lblCurrentTemplate.Text = sie.template
            Me.lblCurrentVideo.Text = sie.video
            Me.lblCurrentSchedule.Text = sie.schedule
            Me.lblCurrentSchedulePL.Text = sie.schedule_pl
            Me.lblCurrentScheduleLayout.Text = sie.schedule_layout

            FillLoadedPlayList(macAddr)
            FillLoadedLayout(macAddr)
            SetChangeStatus(macAddr)

        Else
            ' This is in case no player is selected -- need to reset all the screens


            txtIPAddress.Text = "..."
            ' The "..." placeholders replace the ip and name passed in. The loaded-playlist list
            ' gets a single "..." entry rather than being left empty.
            txtPlayerName.Text = "..."
            lblCurrentTemplate.Text = "..."
            lblCurrentVideo.Text = "..."
            lblCurrentSchedule.Text = "..."
            lblCurrentSchedulePL.Text = "..."
            lblCurrentScheduleLayout.Text = "..."
            lblLoadedPlaylist.Text = "..."
            lblLoadedLayout.Text = "..."
            lboxLastLoadedPlayList.Items.Clear()
            lboxLastLoadedPlayList.Items.Add("...")
            Me.SetPlaylistOutOfDate(False)
            Me.SetLayoutOutOfDate(False)

        End If

    End Sub

    Private Sub FillLoadedPlayList(ByVal macAddr As String)
        lboxLastLoadedPlayList.Items.Clear()
        Dim dt As PlayerDataObj = PlayerDataObj.Instance

        Dim pobj As PlayListObj = dt.GetPlayListObj(macAddr)
        lblLoadedPlaylist.Text = pobj.PlayListName

        ' Shows the same "<empty play list>" placeholder as FillPlaylist, so both lists look alike
        ' when there are no files.
        If pobj.PlayList.Count = 0 Then
            lboxLastLoadedPlayList.Items.Add("<empty play list>")
        Else
            Dim pi As PlaylistItem
            For Each pi In pobj.PlayList
                Dim plit As String = pi.FileName
                lboxLastLoadedPlayList.Items.Add(plit)
            Next
        End If

    End Sub

    Private Sub cboxPlaylist_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxPlaylist.SelectedIndexChanged
        Dim plname As String = Me.GetPLNameFromFriendlyName(cboxPlaylist.Text)
        FillPlaylist(plname)
    End Sub

    ' DEPRECATED use functionality in PlayerDataOBj
    Private Function GetPlayListObjFromPlaylistTable(ByVal playlist_name As String, ByVal insertFullNames As Boolean) As PlayListObj
        ' Lookup by primary key. An unknown name returns an empty PlayListObj instead of failing.
        Dim row As DataRow = Main.DataManager.DataTablePlaylistInfo.Table.Rows.Find(playlist_name)
        If Not IsNothing(row) Then
            ' The requested playlist has been located, so now we need to get that list
            ' and translate it into an array of playlist
            Dim xmlstring As String = CStr(Main.DataManager.DataTablePlaylistInfo.GetData(row, DTPlaylistInfo.cIndex.media_playlist, ""))
            Dim pl As PlayListObj = PlayListObj.DeSerialize(xmlstring)

            If (insertFullNames) Then
                Dim dtable As DTMedia = Main.DataManager.DataTableMedia
                Dim idx As Integer
                For idx = 0 To pl.PlayList.Count - 1
                    Dim mrow As DataRow = dtable.Table.Rows.Find(pl.PlayList(idx))
                    If Not (IsNothing(mrow)) Then
                        ' insert the full name here -- this is used for quicksign16 compatibility (remove .wmv)
                        pl.PlayList(idx) = DirectCast(mrow.Item(DTMedia.cIndex.file_name), PlaylistItem)
                    End If
                Next idx
                Return pl
            End If
            Return pl
        Else
            Return New PlayListObj
        End If


    End Function

    Public Sub PlaylistInfoTableChanged()
        ' Read before Items.Clear, which drops the current selection, so the same playlist can be
        ' selected again in the rebuilt list.
        Dim pname As String = cboxPlaylist.Text

        cboxPlaylist.Items.Clear()
        For Each row As DataRow In Main.DataManager.DataTablePlaylistInfo.Table.Rows
            Dim pname2 As String = Me.MakeFriendlyPLName(Main.DataManager.DataTablePlaylistInfo, row)
            cboxPlaylist.Items.Add(pname2)
        Next
        If (pname.Length <> 0) Then
            If (cboxPlaylist.Items.Contains(pname)) Then
                cboxPlaylist.SelectedItem = pname
            Else
                ' The previous playlist is gone, so fall back to the first row. With an empty
                ' table nothing is selected and Text stays "".
                If (Main.DataManager.DataTablePlaylistInfo.Table.Rows.Count <> 0) Then cboxPlaylist.SelectedIndex = 0
            End If
        Else
            If (Main.DataManager.DataTablePlaylistInfo.Table.Rows.Count <> 0) Then cboxPlaylist.SelectedIndex = 0
        End If
        ' Called directly because no SelectedIndexChanged fires when nothing gets selected. In
        ' that case "" finds no row and the list shows "<empty play list>".
        Dim fname As String = Me.GetPLNameFromFriendlyName(cboxPlaylist.Text)
        Me.FillPlaylist(fname)
    End Sub

    Private Sub FillPlaylist(ByVal plname As String)
        lbPlayList.Items.Clear()
        ' Rows.Find searches the table's primary key, so plname must be the stripped id, never the
        ' friendly text.
        Dim row As DataRow = Main.DataManager.DataTablePlaylistInfo.Table.Rows.Find(plname)
        Dim playList As PlayListObj
        If Not IsNothing(row) Then
            Dim xmlstring As String = CStr(Main.DataManager.DataTablePlaylistInfo.GetData(row, DTPlaylistInfo.cIndex.media_playlist, ""))
            playList = PlayListObj.DeSerialize(xmlstring)
        Else
            playList = New PlayListObj
        End If
        If playList.PlayList.Count <> 0 Then
            For Each playlistItem As PlaylistItem In playList.PlayList
                Dim f As String = playlistItem.FileName
                lbPlayList.Items.Add(f)
            Next
        Else
            lbPlayList.Items.Add("<empty play list>")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the layout list. Index 0 is always the fullscreen entry, so the combo box always
    ''' has a selection that btnLoadPlayer and btnPickLayout can read.
    ''' </summary>
    Public Sub TemplateInfoTableChanged()
        ' gets the template list from Main.DataManager and stuffs it in the combobox
        Dim txt As String = cboxTemplate.Text

        cboxTemplate.Items.Clear()

        ' first we add the "no template" selection -- full screen video
        Dim cbitem As New cbLayoutItem("Fullscreen (no layout)", "Fullscreen (no layout)", Me.fscreenPreview)
        ' The fullscreen entry uses the same string for Text and Value, so it is the value sent to
        ' the player when no layout is chosen. Its preview is fscreenPreview, which stays Nothing
        ' until InitializePanel has run.
        cboxTemplate.Items.Add(cbitem)

        For Each row As DataRow In Main.DataManager.DataTableTemplateInfo.Table.Rows
            Dim layoutName As String = CStr(Main.DataManager.DataTableTemplateInfo.GetData(row, DTTemplateInfo.cIndex.template_name, "?"))
            Dim templateName As String = CStr(Main.DataManager.DataTableTemplateInfo.GetData(row, DTTemplateInfo.cIndex.preview_id, ""))
            Dim friendlyName As String = MakeFriendlyLayoutName(Main.DataManager.DataTableTemplateInfo, row)

            Dim previewImage As Bitmap = PreviewManager.Instance.GetPreview(templateName)
            cbitem = New cbLayoutItem(friendlyName, layoutName, previewImage)
            cboxTemplate.Items.Add(cbitem)
        Next row

        ' Selecting index 0 first guarantees a selection even when the previous layout no longer
        ' exists. It also fires SelectedIndexChanged, which updates the preview panel.
        cboxTemplate.SelectedIndex = 0

        ' Set selected index to an actual item
        For Each c As cbLayoutItem In cboxTemplate.Items
            ' Matched on the friendly Text captured before Clear, not on Value. If a layout's
            ' description is edited, it is no longer reselected.
            If c.Text = txt Then
                cboxTemplate.SelectedItem = c
                Return
            End If
        Next

    End Sub
    Private Sub LoadedLayoutChanged(ByVal isEnabled As Boolean, ByVal layoutName As String)
        If isEnabled Then
            lblLoadedLayout.Text = layoutName
        Else
            lblLoadedLayout.Text = "Fullscreen (no layout)"
        End If
    End Sub

    Private Sub FillLoadedLayout(ByVal macAddr As String)

        Dim dt As PlayerDataObj = PlayerDataObj.Instance
        Dim loadLayout As String = dt.GetLoadedLayout(macAddr)

        lblLoadedLayout.Text = loadLayout

    End Sub

    Private Sub TreeView1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDoubleClick
        ' When the user manually selects the player with a double click, the double
        ' click event will change both the selection and the checked status of the
        ' media player tree node.
        Dim t As TreeNode = TreeView1.GetNodeAt(New Point(e.X, e.Y))

        ' Only interested in MediaPlayer nodes (level=1)
        If t IsNot Nothing AndAlso t.Level = 1 Then
            LastClickedNode = t
            t.Checked = True
        End If

        ' this event is fired when a media player node is double-clicked.  This will bring up
        ' the edit media player dialouge

        Main.OpenPlayerEditor()

    End Sub

    ''' <summary>
    ''' Undoes MakeFriendlyPLName by cutting at the first " - ", so "Lobby - Morning loop" becomes
    ''' "Lobby". A name with no separator, or one that starts with " - " (index 0), is returned
    ''' unchanged.
    ''' </summary>
    Private Function GetPLNameFromFriendlyName(ByVal FriendlyName As String) As String
        ' the format of the friendly name is 
        ' filename - description.  If the filename has more than one hypen, we have bigger problems
        ' GetPlaynameFromFriendlyname will strip the description text to leave the filename
        For Each row As DataRow In Main.DataManager.DataTablePlaylistInfo.Table.Rows
            If Me.MakeFriendlyPLName(Main.DataManager.DataTablePlaylistInfo, row) = FriendlyName Then
                Return CStr(Main.DataManager.DataTablePlaylistInfo.GetData(row, DTPlaylistInfo.cIndex.playlist_name, "?"))
            End If
        Next

        Dim phyphen As Integer = FriendlyName.IndexOf(" - ")
        Dim filename As String = FriendlyName
        If (phyphen > 0) Then
            filename = FriendlyName.Remove(phyphen)
        End If
        Return filename
    End Function

    ''' <summary>
    ''' Builds the "id - description" text shown in cboxPlaylist. GetPLNameFromFriendlyName depends
    ''' on this exact " - " separator, so both must change together.
    ''' </summary>
    Private Function MakeFriendlyPLName(ByVal dtp As DTPlaylistInfo, ByVal plinfoRow As DataRow) As String
        'make the friendly name from the playlist name and the decription
        Dim plname As String = dtp.GetData(plinfoRow, DTPlaylistInfo.cIndex.playlist_name, "?")
        Dim pldesc As String = dtp.GetData(plinfoRow, DTPlaylistInfo.cIndex.description, "?")
        ' An empty description adds no separator, so the friendly name is just the id. A missing
        ' value defaults to "?", which gives "id - ?".
        If (pldesc.Length > 0) Then
            plname = plname + " - " + pldesc
        End If
        Return plname
    End Function

    Private Function MakeFriendlyLayoutName(ByVal dtp As DTTemplateInfo, ByVal templateRow As DataRow) As String
        'make the friendly name from the layout name and the decription
        Dim plname As String = dtp.GetData(templateRow, DTTemplateInfo.cIndex.template_name, "?")
        Dim pldesc As String = dtp.GetData(templateRow, DTTemplateInfo.cIndex.description, "?")
        If (pldesc.Length > 0) Then
            plname = plname + " - " + pldesc
        End If
        Return plname

    End Function

    Private Sub SetPlaylistOutOfDate(ByVal setval As Boolean)
        lblPlaylistOutofDate.Visible = setval
        lblPlaylistOutofDateImage.Visible = setval
    End Sub
    Private Sub SetLayoutOutOfDate(ByVal setval As Boolean)
        lblLayoutOutofDate.Visible = setval
        lblLayoutOutofDateImage.Visible = setval
    End Sub
    Private Sub SetChangeStatus(ByVal macAddr As String)

        Dim dt As PlayerDataObj = PlayerDataObj.Instance
        Dim PlaylistChanged As Boolean
        Dim LayoutChanged As Boolean
        dt.GetPLandLayoutChangeStatus(macAddr, PlaylistChanged, LayoutChanged)
        SetPlaylistOutOfDate(PlaylistChanged)
        SetLayoutOutOfDate(LayoutChanged)

    End Sub

    Private Sub cboxTemplate_SelectedIndexChanged(ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles cboxTemplate.SelectedIndexChanged

        Dim layoutItem As cbLayoutItem = DirectCast(Me.cboxTemplate.SelectedItem, Global.QuickSignPro.UCPlayerMain.cbLayoutItem)

        ' Change Layout Preview
        Me.pnlLayoutPreview.BackgroundImage = layoutItem.previewImg
    End Sub


    Private Sub btnPublish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPublish.Click
        Dim SchedName As String = ""

        If IsNothing(Me.cbSchedules.SelectedItem) = False Then

            Dim sitem As CBoxItem = Me.cbSchedules.SelectedItem

            DialogSchedulePublish.RunDialog(sitem.Name)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the schedule list with new CBoxItem objects and tries to keep the previous
    ''' selection.
    ''' </summary>
    Public Sub ScheduleInfoTableChanged()
        ' look and see if the schedule that we are currently viewing still exists
        Dim existingItem As CBoxItem = Me.cbSchedules.SelectedItem


        Me.cbSchedules.Items.Clear()
        For Each row As DataRow In Main.DataManager.DataTableScheduleInfo.Table.Rows
            Dim sname As String = CStr(Main.DataManager.DataTableScheduleInfo.GetData(row, 0, "?"))
            Dim sdesc As String = CStr(Main.DataManager.DataTableScheduleInfo.GetData(row, 1, "?"))
            Dim sitem As New CBoxItem(sname, CBoxItem.MakeFriendlyName(sname, sdesc), Nothing)
            Me.cbSchedules.Items.Add(sitem)
        Next

        ' now see if we can set the selected item to what it was before
        Dim fx As Integer = -1
        If Not (IsNothing(existingItem)) Then
            ' The list now holds new objects, so the old item is found only if CBoxItem equality
            ' matches it against them. Otherwise fx stays -1.
            fx = Me.cbSchedules.Items.IndexOf(existingItem)
        End If

        ' if not, select the first item
        If (fx < 0 AndAlso Main.DataManager.DataTableScheduleInfo.Table.Rows.Count <> 0) Then
            fx = 0
        End If

        ' With no schedule rows fx stays -1 and nothing is selected. Publish then does nothing,
        ' and Load Schedule reports "Invalid schedule".
        If (fx >= 0) Then
            Me.cbSchedules.SelectedIndex = fx
        End If

    End Sub

    Private Sub btnLoadedSchedule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadedSchedule.Click
        ' load schedule into the player
        Dim plist As New List(Of PlayerObj)
        plist.Add(PlayerDataObj.Instance().GetPlayerObj(mActiveMacAddr)) ' now using mActiveMacAddr instead of GetSelectedPlayer. Faster and straighforward
        ' SelectedItem is Nothing only when the schedule table is empty, and that case is caught
        ' below.
        Dim schedInfoItem As CBoxItem = DirectCast(Me.cbSchedules.SelectedItem, CBoxItem)
        If (IsNothing(schedInfoItem)) Then
            CodeProject.Dialog.MsgBox.Show("Invalid schedule", "")
            Return

        End If
        Dim schedName As String = schedInfoItem.Name

        Dim pcontrol As New PlayerTNET300
        pcontrol.Initialize("", My.Settings.httpServerPort)
        pcontrol.LoadSchedule(plist, schedName)

    End Sub

    Private Sub btnStopScheduler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStopScheduler.Click
        ' stop the schedule on the player
        Dim plist As New List(Of PlayerObj)
        plist.Add(PlayerDataObj.Instance().GetPlayerObj(mActiveMacAddr)) ' now using mActiveMacAddr instead of GetSelectedPlayer. Faster and straighforward

        Dim pcontrol As New PlayerTNET300
        pcontrol.Initialize("", My.Settings.httpServerPort)
        pcontrol.StopScheduler(plist)

    End Sub

    Private Sub btnPickLayout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPickLayout.Click

        Dim selectedTemplate As String = ""
        Dim selitem As cbLayoutItem = Me.cboxTemplate.SelectedItem
        Dim layoutName As String = selitem.Value


        Dim plresult As DialogResult = DialogPickLayout.ShowLayoutPicker(layoutName, selectedTemplate)

        ' Select the item
        If plresult = Windows.Forms.DialogResult.OK Then

            For x As Integer = 0 To cboxTemplate.Items.Count - 1
                selitem = Me.cboxTemplate.Items.Item(x)
                ' Matched on Value, the layout name the picker returns. If nothing matches, the
                ' current selection is kept.
                If (selitem.Value = selectedTemplate) Then
                    Me.cboxTemplate.SelectedIndex = x
                    Exit For

                End If
            Next


        End If


    End Sub

End Class
