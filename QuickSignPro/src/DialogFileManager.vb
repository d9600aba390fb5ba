' Shows a modal dialog that lists the files stored on one player and lets the user delete, play,
' stop, copy or re-fetch them, while loader messages and progress stream into the form.
' ShowFileManager fills the one shared form instance and shows it. Its Load handler sends a
' smart_get_files request, and the answer comes back through SetAutoModeMessage, which fills mList
' for SetListView to draw. Each user action sets the loader's event handler and the cancel
' handler, disables the controls with EnableOKButton(False) and calls PerformAction once. The
' ETOperationComplete event turns the controls back on with EnableOKButton(True), and until then
' the form cannot be closed.
Imports CCMServerLib
Partial Public Class DialogFileManager

    ''' <summary>
    ''' One shared instance is reused for every showing, so fields not reset by ShowFileManager or
    ''' Load keep their values from the previous time the dialog was open.
    ''' </summary>
    Private Shared DLG As DialogFileManager = New DialogFileManager
    ''' <summary>
    ''' One cached row of the file list. The size and type text are formatted once in
    ''' PopulateFileList, and fobj ends up in the list view item's Tag so that delete and copy can
    ''' hand it back to the loader.
    ''' </summary>
    Private Class FMListItem
        Public hrsize As String = ""
        Public typestring As String = ""
        Public fobj As SmartFileItem
        Public filename As String = ""
    End Class
    Public Delegate Sub CancelRequestHandler()
    Public Event CancelRequest As CancelRequestHandler
    Private InitialMessage As String
    Private UserTitle As String
    Private Loader As TNETLoader
    Private mPlayer As PlayerObj
    Private lvwColumnSorter As ListViewColumnSorter
    Private mAllowClose As Boolean = False
    Private mProgressTimer As Windows.Forms.Timer
    Private mList As List(Of FMListItem)

    ''' <summary>
    ''' Fields must be set before ShowDialog because the Load handler reads mPlayer, UserTitle,
    ''' InitialMessage and Loader. The message box is emptied here, so text written through
    ''' SetInitialMessage before this call is lost.
    ''' </summary>
    Public Shared Function ShowFileManager(ByVal player As PlayerObj, ByVal Title As String, ByVal initialMessage As String)
        DLG.mPlayer = player
        DLG.UserTitle = Title
        DLG.InitialMessage = initialMessage
        DLG.Loader = Main.TNETLoader
        DLG.mList = New List(Of FMListItem)
        DLG.tbMessages.Text = ""
        Return DLG.ShowDialog()
    End Function

    Private lastCancelRequestHandler As CancelRequestHandler
    ''' <summary>
    ''' The handler that was added last is removed first, so switching between FMCancelRequested and
    ''' ExtCancelRequested, or passing the same one again, leaves only one handler subscribed.
    ''' </summary>
    Public Sub SetCancelRequestHandler(ByVal cancelHandler As CancelRequestHandler)
        If lastCancelRequestHandler IsNot Nothing Then
            RemoveHandler CancelRequest, lastCancelRequestHandler
        End If
        lastCancelRequestHandler = cancelHandler
        AddHandler CancelRequest, cancelHandler
    End Sub

    ''' <summary>
    ''' The OK button is enabled only after EnableOKButton(True) has set mAllowClose, so the
    ''' FormClosing guard lets this close go through.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Load copies UserTitle into the caption and then clears it, so this only takes effect if it
    ''' is called before the form loads.
    ''' </summary>
    Public Sub SetTitle(ByVal title As String)
        UserTitle = title

    End Sub
    Public Sub SetInitialMessage(ByVal msg As String)
        tbMessages.Text = msg
    End Sub

    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    Public Sub AddMessage(ByVal msg As String)
        If InvokeRequired Then
            Dim d As New AddMessageDelegate(AddressOf AddMessage)
            Me.Invoke(d, New Object() {msg})
        Else
            If tbMessages.Lines.Length > 100 Then
                Dim newlist As List(Of String) = New List(Of String)
                For i As Integer = 0 To tbMessages.Lines.Length - 1 - 10
                    newlist.Add(tbMessages.Lines(i + 10))
                Next
                tbMessages.ResetText()
                tbMessages.Lines = newlist.ToArray()
                tbMessages.AppendText(msg + vbCrLf)
            Else
                tbMessages.AppendText(msg + vbCrLf)
            End If
        End If
    End Sub
    Private Delegate Sub EnableOkButtonDelagate(ByVal enabled As Boolean)
    ''' <summary>
    ''' OK and Cancel are always in opposite states. Passing True marks the current operation as
    ''' finished: it allows the form to close, fills the bar and stops the animation timer. Passing
    ''' False does not restart the timer.
    ''' </summary>
    Public Sub EnableOKButton(ByVal enabled As Boolean)
        If InvokeRequired Then
            Dim d As New EnableOkButtonDelagate(AddressOf EnableOKButton)
            Me.Invoke(d, New Object() {enabled})
        Else
            OK_Button.Enabled = enabled
            btnCancel.Enabled = Not enabled
            If enabled Then
                mAllowClose = True
                ProgressBar1.Value = ProgressBar1.Maximum
                ' Only the True branch touches mProgressTimer, which is why Load can call this
                ' with False before the timer is created.
                mProgressTimer.Enabled = False
            End If
            ' btnCopySelected and btnForceUpdate are toggled only here, not in
            ' EnableFilesOnPlayer, so they stay off until an operation completes.
            btnClearSelected.Enabled = enabled
            btnClearAll.Enabled = enabled
            btnPlayAll.Enabled = enabled
            btnPlaySelected.Enabled = enabled
            btnStop.Enabled = enabled
            btnCopySelected.Enabled = enabled
            btnForceUpdate.Enabled = enabled
        End If
    End Sub

    ''' <summary>
    ''' The one-shot title and message are consumed and then cleared. The list stays hidden, and the
    ''' cancel handler and animated progress are set up before the file list request goes out, so
    ''' the user can cancel while waiting.
    ''' </summary>
    Private Sub DialogAutoMode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If InitialMessage <> "" Then
            tbMessages.AppendText(InitialMessage + vbCrLf)
        End If
        InitialMessage = ""
        ' A new sorter is made on each load, so any sort order from an earlier showing is dropped.
        lvwColumnSorter = New ListViewColumnSorter()
        Me.lvFilesOnPlayer.ListViewItemSorter = lvwColumnSorter

        ' The caption falls back to blank spaces when no title was supplied.
        Me.Text = "       "
        If UserTitle <> "" Then
            Me.Text = UserTitle
        End If
        UserTitle = ""
        lblPlayerIP.Text = mPlayer.IPAddress
        lblPlayerName.Text = mPlayer.PlayerName
        EnableFilesOnPlayer(False)
        SetCancelRequestHandler(AddressOf FMCancelRequested)
        EnableOKButton(False)
        mAllowClose = False
        ' With Step 4 and a 1000 ms interval, the bar moves 4 units each second, and tm_Tick wraps
        ' it back to 0 once it reaches Maximum.
        ProgressBar1.Step = 4
        ProgressBar1.Value = 0
        mProgressTimer = New Windows.Forms.Timer()
        mProgressTimer.Interval = 1000
        AddHandler mProgressTimer.Tick, AddressOf tm_Tick
        mProgressTimer.Start()
        ' The event handler must be installed before PerformAction so that no event from this
        ' request is missed.
        Loader.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf SetAutoModeMessage))
        Dim args As TNETLoader.args_smart_get_files = New TNETLoader.args_smart_get_files()
        args.player = mPlayer
        args.mac = mPlayer.MACAddress
        'if player is known to be in sync donot force an update.
        If PlayerDataObj.Instance().IsSync(args.mac) Then
            args.forceUpdate = False
        Else
            args.forceUpdate = True
        End If
        Loader.PerformAction(TNETLoader.Commands.smart_get_files, args)

    End Sub

    Private Delegate Sub SetAutoModeMessagDelegate(ByVal eo As TNETLoader.TLEventObj)
    ''' <summary>
    ''' Runs on the UI thread and handles events for the list, delete, stop and copy requests. A
    ''' file list reply updates the free space and total size labels and shows the list.
    ''' ETOperationComplete re-enables the controls. Progress events set the bar directly, and the
    ''' timer may still step it afterwards.
    ''' </summary>
    Public Sub SetAutoModeMessage(ByVal eo As TNETLoader.TLEventObj)
        If InvokeRequired Then
            Dim d As New SetAutoModeMessagDelegate(AddressOf SetAutoModeMessage)
            Me.Invoke(d, New Object() {eo})
        Else
            Dim msg As String = ""


            Select Case eo.EventType
                Case TNETLoader.TLEventType.ETMessage
                    AddMessage(eo.Message)
                Case TNETLoader.TLEventType.ETError
                    AddMessage(eo.Message)
                Case TNETLoader.TLEventType.ET_smart_get_files
                    Dim smart As TNETLoader.ed_smart_get_files = DirectCast(eo.EventTypeData, TNETLoader.ed_smart_get_files)
                    ' The reported free space is multiplied by 1000 before it is formatted for the
                    ' label.
                    lblFreeSpace.Text = Utilities.FormatBigNumber(smart.freeSpace * 1000)
                    'also put a marker in the file object list on players
                    'player may not be in sync with file server
                    If smart.inSync = False Then
                        Dim elo As ExistingListObj = New ExistingListObj(smart.filesOnPlayer)
                        Me.PopulateFileList(elo)
                        lblTotalSize.Text = Utilities.FormatBigNumber(elo.TotalFileSize())
                        PlayerDataObj.Instance().SetExistingListSync(mPlayer.MACAddress, elo)

                    Else
                        'player is in sync: use the stored file list
                        Dim elo As ExistingListObj = PlayerDataObj.Instance().GetExistingListObj(mPlayer.MACAddress)
                        PopulateFileList(elo)
                        lblTotalSize.Text = Utilities.FormatBigNumber(elo.TotalFileSize())
                    End If
                    EnableFilesOnPlayer(True)

                Case TNETLoader.TLEventType.ET_quick_delete_files
                    Dim qd As TNETLoader.ed_quick_delete_files = DirectCast(eo.EventTypeData, TNETLoader.ed_quick_delete_files)
                    ' The cached list is trimmed by the files the loader reports as deleted, not
                    ' by what was selected, so a file that failed to delete stays in the list.
                    Dim elo As ExistingListObj = PlayerDataObj.Instance().GetExistingListObj(mPlayer.MACAddress)
                    elo.RemoveFiles(qd.deletedFiles)
                    PlayerDataObj.Instance().SetExistingList(mPlayer.MACAddress, elo)
                    PopulateFileList(elo)
                    EnableFilesOnPlayer(True)
                Case TNETLoader.TLEventType.ETOperationComplete
                    AddMessage(eo.Message)
                    EnableOKButton(True)
                ' State events are received but ignored.
                Case TNETLoader.TLEventType.ETState
                Case TNETLoader.TLEventType.ET_command_progress
                    Dim cmd As TNETLoader.ed_command_progress = DirectCast(eo.EventTypeData, TNETLoader.ed_command_progress)
                    ' ProgressBar.Value throws if percent lies outside the bar's Minimum..Maximum,
                    ' so the loader has to report values within that range.
                    SetProgressBar(cmd.progressPercent)
            End Select
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        AddMessage("Canceling operation ...")
        ' Cancels whatever request the current Loader is running, whichever action started it.
        Loader.Cancel()
    End Sub

    ''' <summary>
    ''' Rebuilds mList from the cached player list and then redraws. The type codes map as 0 to
    ''' video, 2 to image, 4 to layout and anything else to "?". SetListView and RunPlay compare
    ''' these exact strings, so the text must stay the same in all three places. The raw code is
    ''' kept in the SmartFileItem's Tag.
    ''' </summary>
    Private Sub PopulateFileList(ByVal elo As ExistingListObj)
        Dim buff As String = ""

        mList.Clear()

        Dim list As List(Of ExistingListObj.FileItem) = elo.FileList

        For Each fi As ExistingListObj.FileItem In list
            Dim hrsize As String = Utilities.FormatBigNumber(fi.Size)
            Dim typestring = ""
            If fi.MP500Type = 0 Then
                typestring = "video"
            ElseIf fi.MP500Type = 2 Then
                typestring = "image"
            ElseIf fi.MP500Type = 4 Then
                typestring = "layout"
            Else
                typestring = "?"
            End If
            Dim fmi As New FMListItem
            fmi.filename = fi.Name
            fmi.hrsize = hrsize
            fmi.typestring = typestring
            Dim sm As New SmartFileItem(fi.Name, fi.Size)
            sm.Tag = fi.MP500Type
            fmi.fobj = sm
            mList.Add(fmi)
        Next

        SetListView()
    End Sub


    ''' <summary>
    ''' The sorter is detached while rows are added so that the list does not re-sort on every Add.
    ''' Rows are then sorted twice, by name ascending and then by the type column descending. The
    ''' last sort sets the main order, and the sorter is left on column 2.
    ''' </summary>
    Private Sub SetListView()
        lvFilesOnPlayer.ListViewItemSorter = Nothing

        lvFilesOnPlayer.Items.Clear()
        Dim bHideLayoutFiles As Boolean = False
        Dim bEnable As Boolean = True

        If chkbHideTemplateFiles.Checked = True Then
            bHideLayoutFiles = True
            bEnable = False
        End If


        For Each item As FMListItem In mList


            ' Hidden layout rows are not in Items at all, so delete all and play all act only on
            ' the rows that are visible.
            If bHideLayoutFiles AndAlso item.typestring = "layout" Then
                Continue For
            End If
            Dim lvi As ListViewItem = lvFilesOnPlayer.Items.Add(item.filename)
            lvi.SubItems.Add(item.hrsize)
            lvi.SubItems.Add(item.typestring)
            lvi.Tag = item.fobj
        Next
        lvFilesOnPlayer.ListViewItemSorter = lvwColumnSorter

        lvwColumnSorter.SortColumn = 0
        lvwColumnSorter.Order = SortOrder.Ascending
        lvwColumnSorter.CustomFileSizeSort = False
        lvFilesOnPlayer.Sort()
        lvwColumnSorter.SortColumn = 2
        lvwColumnSorter.Order = SortOrder.Descending
        lvwColumnSorter.CustomFileSizeSort = False
        lvFilesOnPlayer.Sort()


    End Sub

    ''' <summary>
    ''' Turning the list off also hides it by setting every column width to 0. Turning it on sizes
    ''' the columns to 60, 20 and 15 percent of the list width. For example, a width of 400 gives
    ''' 240, 80 and 60.
    ''' </summary>
    Private Sub EnableFilesOnPlayer(ByVal enable As Boolean)
        lvFilesOnPlayer.Enabled = enable
        btnClearSelected.Enabled = enable
        btnClearAll.Enabled = enable
        lblFilesOnPlayer.Enabled = enable
        btnPlayAll.Enabled = enable
        btnPlaySelected.Enabled = enable
        btnStop.Enabled = enable

        If enable = False Then
            lvFilesOnPlayer.Columns(0).Width = 0
            lvFilesOnPlayer.Columns(1).Width = 0
            lvFilesOnPlayer.Columns(2).Width = 0
        Else
            lvFilesOnPlayer.Columns(0).Width = lvFilesOnPlayer.Width * 60 / 100
            lvFilesOnPlayer.Columns(1).Width = lvFilesOnPlayer.Width * 20 / 100
            lvFilesOnPlayer.Columns(2).Width = lvFilesOnPlayer.Width * 15 / 100
        End If
    End Sub

    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        ' A selection and a yes/no confirmation are both required before any delete request is
        ' sent.
        If lvFilesOnPlayer.SelectedItems.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "No Files Selected", "")
            Return
        End If
        Dim result As DialogResult = CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete selected files?", "", MessageBoxButtons.YesNo)
        If result = Windows.Forms.DialogResult.Yes Then

            RunDeleteFiles(False)
        End If
    End Sub

    ''' <summary>
    ''' Sends a quick_delete_files request for either every visible row or only the selected rows.
    ''' The player object comes fresh from PlayerDataObj, and the file list is attached to it. The
    ''' reply arrives in SetAutoModeMessage as ET_quick_delete_files, which updates the cache and
    ''' the list.
    ''' </summary>
    Private Sub RunDeleteFiles(ByVal bDeleteAll As Boolean)
        Me.Loader = Main.TNETLoader()
        Loader.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf SetAutoModeMessage))
        Me.SetCancelRequestHandler(AddressOf ExtCancelRequested)
        EnableOKButton(False)
        Dim benable As Boolean = False

        ' Buttons are disabled at once so that no second action can start while the delete is
        ' running.
        btnClearSelected.Enabled = benable
        btnClearAll.Enabled = benable
        btnPlayAll.Enabled = benable
        btnPlaySelected.Enabled = benable
        btnStop.Enabled = benable

        Dim pll As List(Of PlayerObj) = New List(Of PlayerObj)()
        Dim args As TNETLoader.args_quick_delete_files = New TNETLoader.args_quick_delete_files

        Dim player As PlayerObj = PlayerDataObj.Instance().GetPlayerObj(mPlayer.MACAddress)

        Dim fileList As SmartFileList = New SmartFileList

        If bDeleteAll Then
            For Each lvi As ListViewItem In Me.lvFilesOnPlayer.Items
                fileList.Add(DirectCast(lvi.Tag, SmartFileItem))
            Next
        Else
            For Each lvi As ListViewItem In Me.lvFilesOnPlayer.SelectedItems
                fileList.Add(DirectCast(lvi.Tag, SmartFileItem))
            Next
        End If

        ' The files to delete travel to the loader through the player's Tag, not through a field
        ' on args.
        player.Tag = fileList
        args.player = player

        Me.Loader.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf SetAutoModeMessage))
        Me.Loader.PerformAction(TNETLoader.Commands.quick_delete_files, args)
    End Sub

    ''' <summary>
    ''' Used by the delete, stop, play and copy actions. It behaves like FMCancelRequested but is a
    ''' separate delegate, so SetCancelRequestHandler swaps one for the other.
    ''' </summary>
    Private Sub ExtCancelRequested()
        AddMessage("Canceling operation ...")
        Loader.Cancel()
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click

        ' Delete all asks for confirmation but, unlike delete selected, has no empty check: with
        ' no visible rows, an empty list is sent.
        Dim result As DialogResult = CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete ALL files?", "", MessageBoxButtons.YesNo)
        If result = Windows.Forms.DialogResult.Yes Then
            RunDeleteFiles(True)
        End If
    End Sub


    ''' <summary>
    ''' Sends stop_play for this player through the Loader that is already set, without fetching a
    ''' new one from Main.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Loader.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf SetAutoModeMessage))
        Me.SetCancelRequestHandler(AddressOf ExtCancelRequested)
        EnableOKButton(False)

        Dim pll As List(Of PlayerObj) = New List(Of PlayerObj)()
        pll.Add(PlayerDataObj.Instance().GetPlayerObj(mPlayer.MACAddress))
        Dim args As TNETLoader.StatusData = New TNETLoader.StatusData
        args.players = pll
        Loader.PerformAction(TNETLoader.Commands.stop_play, args)
    End Sub

    ''' <summary>
    ''' Builds a playlist from the type text of each row. Videos get duration 0 and images get 30,
    ''' both with the "player:\" prefix. Layout and "?" rows are counted and left out. The playlist
    ''' is set on mPlayer and sent with load_play, with events going to RunPlayEventHandler so the
    ''' file list is left alone.
    ''' </summary>
    Private Sub RunPlay(ByVal bAll As Boolean, ByVal bLoop As Boolean)
        Dim pll As List(Of PlaylistItem) = New List(Of PlaylistItem)()
        Dim layoutCount As Integer = 0
        EnableOKButton(False)
        If bAll = True Then

            For Each lvi As ListViewItem In Me.lvFilesOnPlayer.Items
                If lvi.SubItems(2).Text = "video" Then
                    Dim pli As PlaylistItem = New PlaylistItem()
                    pli.Type = PlaylistItem.PlaylistItemType.pliVideo

                    pli.FileName = "player:\" + lvi.Text

                    pli.Duration = 0
                    pll.Add(pli)
                ElseIf lvi.SubItems(2).Text = "image" Then

                    Dim pli As PlaylistItem = New PlaylistItem()
                    pli.Type = PlaylistItem.PlaylistItemType.pliImage

                    pli.FileName = "player:\" + lvi.Text

                    pli.Duration = 30
                    pll.Add(pli)
                Else
                    layoutCount += 1
                End If
            Next

        Else
            For Each lvi As ListViewItem In Me.lvFilesOnPlayer.SelectedItems
                If lvi.SubItems(2).Text = "video" Then
                    Dim pli As PlaylistItem = New PlaylistItem()
                    pli.Type = PlaylistItem.PlaylistItemType.pliVideo

                    pli.FileName = "player:\" + lvi.Text

                    pli.Duration = 0
                    pll.Add(pli)
                ElseIf lvi.SubItems(2).Text = "image" Then

                    Dim pli As PlaylistItem = New PlaylistItem()
                    pli.Type = PlaylistItem.PlaylistItemType.pliImage

                    pli.FileName = "player:\" + lvi.Text

                    pli.Duration = 30
                    pll.Add(pli)
                Else
                    layoutCount += 1
                End If
            Next
        End If
        ' One notice is shown however many rows were left out. If every row was left out, the
        ' empty playlist is still sent.
        If layoutCount <> 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Layout files cannot be played directly and have been removed from playlist", "")
        End If

        Dim pla As PlayListObj = New PlayListObj("<file manager playlist>", pll)

        Dim pl As List(Of PlayerObj) = New List(Of PlayerObj)()
        ' This replaces the PlayList on the shared mPlayer object itself, not on a copy made for
        ' this dialog.
        mPlayer.PlayList = pla
        pl.Add(mPlayer)

        SetProgressBar(0)

        Loader = Main.TNETLoader()
        Loader.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf RunPlayEventHandler))
        Me.SetCancelRequestHandler(AddressOf ExtCancelRequested)
        EnableOKButton(False)
        Dim args As TNETLoader.args_load_play = New TNETLoader.args_load_play()
        args.players = pl
        args.serverFilePath = ""
        args.ServerPort = My.Settings.httpServerPort
        args.serverCopyFiles = False
        ' In auto IP mode, the server IP is left empty and the loader is told to detect it.
        ' Otherwise the IP the user set is passed.
        If Main.IsAutoIP = True Then
            args.ServerIP = ""
            args.bAutoDetectServerIP = True
        Else
            args.ServerIP = Main.UserIP()
            args.bAutoDetectServerIP = False
        End If

        args.bDoNotLoop = False
        '*Explicit set of delete files to false since we are not updating the app layout of server.
        args.bDeleteFilesNotInPlayList = False
        'Do not copy files to player because we assume the player and server are in sysnc.
        args.forceUpdate = False

        Loader.PerformAction(TNETLoader.Commands.load_play, args)
    End Sub

    Private Sub btnPlayAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlayAll.Click
        RunPlay(True, True)
    End Sub

    Private Sub btnPlaySelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlaySelected.Click
        ' Play selected needs a selection, while play all does not.
        If Me.lvFilesOnPlayer.SelectedItems.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "No Files Selected", "")
            Return
        End If
        RunPlay(False, True)
    End Sub

    Private Sub FMCancelRequested()
        AddMessage("Canceling operation ...")
        Loader.Cancel()
    End Sub

    Private Delegate Sub RunPlayEventHandlerDelegate(ByVal eo As TNETLoader.TLEventObj)
    ''' <summary>
    ''' Handles events during load_play. File list and delete events are ignored here.
    ''' Loaded-playlist and loaded-layout events are passed to Main to record what the player last
    ''' loaded.
    ''' </summary>
    Public Sub RunPlayEventHandler(ByVal eo As TNETLoader.TLEventObj)
        If InvokeRequired Then
            Dim d As New RunPlayEventHandlerDelegate(AddressOf RunPlayEventHandler)
            Me.Invoke(d, New Object() {eo})
        Else
            Dim msg As String = ""


            Select Case eo.EventType

                Case TNETLoader.TLEventType.ETMessage
                    AddMessage(eo.Message)
                Case TNETLoader.TLEventType.ETError
                    AddMessage(eo.Message)
                Case TNETLoader.TLEventType.ET_smart_get_files
                Case TNETLoader.TLEventType.ET_quick_delete_files
                Case TNETLoader.TLEventType.ETOperationComplete
                    AddMessage(eo.Message)
                    EnableOKButton(True)
                Case TNETLoader.TLEventType.ETState



                Case TNETLoader.TLEventType.ET_command_progress
                    Dim cmd As TNETLoader.ed_command_progress = DirectCast(eo.EventTypeData, TNETLoader.ed_command_progress)
                    SetProgressBar(cmd.progressPercent)

                Case TNETLoader.TLEventType.ETPlayListLoaded

                    Main.UpdateLastLoadedPlayList(eo.Player)
                Case TNETLoader.TLEventType.ET_layout_loaded
                    Main.UpdateLastLoadedLayout(eo.Player)


            End Select
        End If
    End Sub

    Private Sub lvFilesOnPlayer_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvFilesOnPlayer.ColumnClick
        ' Determine if the clicked column is already the column that is 
        ' being sorted.
        If (e.Column = lvwColumnSorter.SortColumn) Then
            ' Reverse the current sort direction for this column.
            If lvwColumnSorter.Order = SortOrder.Ascending Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
            ' Column 1 shows formatted size text, so the sorter is told to use its file-size
            ' comparison for that column only.
            If e.Column = 1 Then
                lvwColumnSorter.CustomFileSizeSort = True
            Else
                lvwColumnSorter.CustomFileSizeSort = False
            End If

        End If

        ' Perform the sort with these new sort options.
        Me.lvFilesOnPlayer.Sort()

    End Sub

    Private Sub DialogFileManager_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Blocks every close, including the title-bar close button, until an operation has
        ' completed and EnableOKButton(True) has set mAllowClose.
        If mAllowClose = False Then
            e.Cancel = True
        End If
    End Sub

    Private Sub tm_Tick(ByVal sender As System.Object, ByVal args As System.EventArgs)
        ' Makes the bar loop while waiting. PerformStep stops at Maximum, and the next tick resets
        ' it. For example, with Maximum 100 the values run 0, 4, … , 100 and then back to 0.
        If ProgressBar1.Value = ProgressBar1.Maximum Then
            ProgressBar1.Value = 0
        Else
            ProgressBar1.PerformStep()
        End If
    End Sub

    Private Sub chkbHideTemplateFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbHideTemplateFiles.CheckedChanged
        ' Redraws from the cached mList without asking the player again, so hiding or showing
        ' layout rows is instant.
        SetListView()
    End Sub
    Private Delegate Sub SetProgressBarDelegate(ByVal percent As Integer)
    Public Sub SetProgressBar(ByVal percent As Integer)
        If InvokeRequired Then
            Dim d As New SetProgressBarDelegate(AddressOf SetProgressBar)
            Me.Invoke(d, New Object() {percent})
        Else
            ' Progress events also write here while the timer is running, so the bar can jump
            ' between the reported value and the animation.
            ProgressBar1.Value = percent
        End If
    End Sub

    ''' <summary>
    ''' Repeats the Load request with forceUpdate always True, so the player is asked again even
    ''' when PlayerDataObj reports it in sync. The bar is reset to 0, and the timer is not created
    ''' again.
    ''' </summary>
    Private Sub btnForceUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForceUpdate.Click
        EnableFilesOnPlayer(False)
        SetCancelRequestHandler(AddressOf FMCancelRequested)
        EnableOKButton(False)
        mAllowClose = False

        ProgressBar1.Step = 4
        ProgressBar1.Value = 0

        Loader.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf SetAutoModeMessage))
        Dim args As TNETLoader.args_smart_get_files = New TNETLoader.args_smart_get_files()
        args.player = mPlayer
        args.mac = mPlayer.MACAddress

        args.forceUpdate = True

        Loader.PerformAction(TNETLoader.Commands.smart_get_files, args)
    End Sub

    Private Sub btnCopySelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopySelected.Click
        ' Copying needs a selection and a folder picked in the browser dialog; cancelling the
        ' browser does nothing.
        If Me.lvFilesOnPlayer.SelectedItems.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "No Files Selected", "")
            Return
        End If
        Dim result As DialogResult
        Dim fbd As New FolderBrowserDialog()
        fbd.ShowNewFolderButton = True
        fbd.Description = "Files will be copied from player to the selected folder."
        result = CodeProject.Dialog.DlgBox.ShowDialog(fbd)
        If result = Windows.Forms.DialogResult.OK Then

            DoFTPUpload(fbd.SelectedPath)
        End If
    End Sub

    ''' <summary>
    ''' Sends an upload_files request for the selected rows' SmartFileItems, with the chosen folder
    ''' as uploadPath. The server IP follows the same auto-detect rule as RunPlay. Messages and
    ''' completion come back through SetAutoModeMessage.
    ''' </summary>
    Private Sub DoFTPUpload(ByVal uploadFolder As String)
        SetProgressBar(0)
        Loader = Main.TNETLoader()
        Loader.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf SetAutoModeMessage))
        Me.SetCancelRequestHandler(AddressOf ExtCancelRequested)
        EnableOKButton(False)
        Dim benable As Boolean = False

        btnClearSelected.Enabled = benable
        btnClearAll.Enabled = benable
        btnPlayAll.Enabled = benable
        btnPlaySelected.Enabled = benable
        btnStop.Enabled = benable

        Dim pll As List(Of PlayerObj) = New List(Of PlayerObj)()


        Dim player As PlayerObj = PlayerDataObj.Instance().GetPlayerObj(mPlayer.MACAddress)

        Dim fileList As SmartFileList = New SmartFileList


        For Each lvi As ListViewItem In Me.lvFilesOnPlayer.SelectedItems
            fileList.Add(DirectCast(lvi.Tag, SmartFileItem))
        Next


        Dim args As TNETLoader.args_upload_files = New TNETLoader.args_upload_files()

        args.player = player
        args.FilesToUpload = fileList

        If Main.IsAutoIP = True Then
            args.ServerIP = ""
            args.bAutoDetectServerIP = True
        Else
            args.ServerIP = Main.UserIP()
            args.bAutoDetectServerIP = False
        End If
        args.uploadPath = uploadFolder

        Me.Loader.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf SetAutoModeMessage))
        Loader.PerformAction(TNETLoader.Commands.upload_files, args)

    End Sub

End Class
