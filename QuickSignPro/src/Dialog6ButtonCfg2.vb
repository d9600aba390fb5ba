''' <summary>
''' Lets the user configure six player buttons plus an inactivity loop in a seven-row grid, and then
''' export, save, load, send or remove that configuration. Each row holds an enabled flag, a name, a
''' source type, a source value and a play mode. Button cells in the row open selection dialogs that
''' fill in the type and source cells. MakeMP500Configuration reads the grid back into an
''' MP500ButtonConfiguration, which export, save, send and the USB loader all use, while Fill writes
''' a stored configuration into the grid. Sending resolves each source against the media, image,
''' playlist and template tables into a Set6ButtonCfgTag on the selected player's Tag, which
''' PlayerTNET300 then transmits.
''' </summary>
Public Class Dialog6ButtonCfg2

    ''' <summary>
    ''' Target player for send and disable. If it is set before the dialog opens, Load reselects it
    ''' in the combo box by IP address and enables both buttons. Otherwise the user must commit a
    ''' combo selection first.
    ''' </summary>
    Public Property Player() As PlayerObj
        Get
            Return mPlayer
        End Get
        Set(ByVal value As PlayerObj)
            mPlayer = value
        End Set
    End Property


    ''' <summary>
    ''' Only closes with an OK result; the grid is not saved or sent here.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the default grid once per form instance, then refreshes the player list and the send
    ''' and disable buttons on every load.
    ''' </summary>
    Private Sub Dialog6ButtonCfg2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim btnName As String
        Dim srcType As String
        Dim srcValue As String
        ' These captions become the button cells' values, and CellContentClick dispatches on the
        ' same literal strings, so a caption changed here must also be changed there.
        Dim btnVideoText As String = "Video"
        Dim btnPlaylistText As String = "Playlist"
        Dim btnPlaylistPlusLayoutText As String = "Playlist+Layout"
        Dim btnTunerText As String = "Tuner"
        Dim btnClearText As String = "Reset"

        ' Rows are added only on the first load, so if the same form instance is shown again its
        ' seven rows and their edits remain and are not duplicated.
        If Not mbInitialized Then

            'build default table
            Dim b As Boolean = False

            btnName = "Button 1"
            srcType = "<not set>"
            srcValue = "<not set>"

            Dim playModes As New List(Of String)
            playModes.Add("play once")
            playModes.Add("loop")

            ' Builds rows 0 to 5 for "Button 1" through "Button 6". Each is enabled, has type and
            ' source "<not set>", and plays once.
            For i As Integer = 1 To 6
                b = True
                btnName = "Button " & CStr(i)
                srcType = "<not set>"
                srcValue = "<not set>"

                ' Rows.Add with an object array fills cells by position. This order (enabled,
                ' name, type, source, play mode, then five button captions) must match the grid's
                ' column order, because MakeMP500Configuration and Fill address cells 0, 2, 3 and
                ' 4 by index.
                Dim alNew As New List(Of Object)
                alNew.Add(b)
                alNew.Add(btnName)
                alNew.Add(srcType)
                alNew.Add(srcValue)
                alNew.Add("play once")
                alNew.Add(btnVideoText)
                alNew.Add(btnPlaylistText)
                alNew.Add(btnPlaylistPlusLayoutText)
                alNew.Add(btnTunerText)
                alNew.Add(btnClearText)
                DataGridView1.Rows.Add(alNew.ToArray)
            Next

            'add the idle loop button
            b = True
            ' This row must be added last. MakeMP500Configuration and Fill treat Rows(6) as the
            ' inactivity loop and rows 0 to 5 as the buttons. It defaults to "loop" rather than
            ' "play once".
            btnName = "Inactivity Loop"
            srcType = "<not set>"
            srcValue = "<not set>"

            Dim anotherList As New List(Of Object)
            anotherList.Add(b)
            anotherList.Add(btnName)
            anotherList.Add(srcType)
            anotherList.Add(srcValue)
            anotherList.Add("loop")
            anotherList.Add(btnVideoText)
            anotherList.Add(btnPlaylistText)
            anotherList.Add(btnPlaylistPlusLayoutText)
            anotherList.Add(btnTunerText)
            anotherList.Add(btnClearText)
            DataGridView1.Rows.Add(anotherList.ToArray)
            ' Set once the rows hold their values: under Mono, rows added in this mode leave cell
            ' (0,0) editing False, which the first click into the grid commits.
            DataGridView1.EditMode = DataGridViewEditMode.EditOnEnter

            ' Clears ReadOnly on every row's play-mode combo cell so the user can switch between
            ' play modes in each row.
            Dim comboCell As DataGridViewComboBoxCell
            For Each row As DataGridViewRow In DataGridView1.Rows
                comboCell = row.Cells("colPlayMode")
                comboCell.ReadOnly = False
            Next

            'resize the table
            Dim nHeight As Integer = 0
            ' Sets the grid height to the sum of the row heights plus the header height plus 4.
            ' For example, seven 22-pixel rows and a 23-pixel header give 154 + 23 + 4 = 181.
            For Each row As DataGridViewRow In DataGridView1.Rows
                nHeight += row.Height
            Next
            nHeight += DataGridView1.ColumnHeadersHeight
            nHeight += 4

            DataGridView1.Height = nHeight

            'hide the highlighted text
            DataGridView1.DefaultCellStyle.SelectionBackColor = DataGridView1.DefaultCellStyle.BackColor
            DataGridView1.DefaultCellStyle.SelectionForeColor = DataGridView1.DefaultCellStyle.ForeColor

            ' Marks the grid as built so later loads skip the block above.
            mbInitialized = True

        End If 'mbInitialized

        ' Rebuilds the player list on every load so it reflects the current players and reselects
        ' mPlayer.
        FillPlayerList()

        ' Sending or removing a configuration needs a target player. With none, both actions stay
        ' disabled until a combo selection is committed.
        If Not IsNothing(mPlayer) Then
            btnSetVideos.Enabled = True
            btnDisable6Button.Enabled = True
        Else
            btnSetVideos.Enabled = False
            btnDisable6Button.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Handles clicks on cell content only. Checkbox cells are toggled here, and button cells run
    ''' the source selection that matches their caption. Every result is written into the same row's
    ''' type and source cells.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        'toggle checkboxes and launch button dialogs
        If e.RowIndex < 0 Then
            Return 'header row clicked
        End If
        Dim cell As Object = Me.DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)

        ' The check is an exact type match. CBool of an empty value gives False, so a checkbox
        ' with no value becomes True on its first click.
        If cell.GetType Is GetType(DataGridViewCheckBoxCell) Then
            Dim cb As DataGridViewCheckBoxCell = cell
            If CBool(cb.Value) = True Then
                cb.Value = False
            Else
                cb.Value = True
            End If
        ElseIf cell.GetType Is GetType(DataGridViewButtonCell) Then
            Dim dbc As DataGridViewButtonCell
            dbc = cell

            ' The button's value is its caption, so every row's Video button takes this branch.
            ' The row is identified only by e.RowIndex.
            If dbc.Value = "Video" Then
                Dim result As DialogResult = DialogSelectVideo.ShowDialog

                If result = Windows.Forms.DialogResult.OK Then

                    Dim ccolSrc As DataGridViewColumn = Me.DataGridView1.Columns.Item("colSource")
                    Dim srcCell As DataGridViewCell = Me.DataGridView1.Rows.Item(e.RowIndex).Cells(ccolSrc.Index)
                    Dim videoName As String = DialogSelectVideo.SelectedVideo
                    ' When OK comes back without a selected name, the old source text is kept, but
                    ' the type below is still set to "video".
                    If Not IsNothing(videoName) Then
                        srcCell.Value = videoName
                    End If

                    Dim ccolType As DataGridViewColumn = Me.DataGridView1.Columns.Item("colType")
                    Dim typeCell As DataGridViewCell = Me.DataGridView1.Rows.Item(e.RowIndex).Cells(ccolType.Index)
                    typeCell.Value = "video"

                End If
            ElseIf dbc.Value = "Playlist" Then
                Dim result As DialogResult = DialogSelectPlaylist.ShowDialog

                If result = Windows.Forms.DialogResult.OK Then

                    Dim ccolSrc As DataGridViewColumn = Me.DataGridView1.Columns.Item("colSource")
                    Dim srcCell As DataGridViewCell = Me.DataGridView1.Rows.Item(e.RowIndex).Cells(ccolSrc.Index)
                    Dim playlistName As String = DialogSelectPlaylist.SelectedPlaylist
                    If Not IsNothing(playlistName) Then
                        srcCell.Value = playlistName
                    End If

                    Dim ccolType As DataGridViewColumn = Me.DataGridView1.Columns.Item("colType")
                    Dim typeCell As DataGridViewCell = Me.DataGridView1.Rows.Item(e.RowIndex).Cells(ccolType.Index)
                    typeCell.Value = "playlist"

                End If
            ElseIf dbc.Value = "Playlist+Layout" Then

                Dim plname As String = ""
                Dim tempname As String = ""
                Dim duration As Integer = 0
                ' The three locals start as empty strings and zero, and the dialog's choices are
                ' read back from them after the call.
                Dim result As DialogResult = DialogSelectPlaylistAndLayout.RunDialog(plname, tempname, duration)
                If result = Windows.Forms.DialogResult.OK Then
                    Dim ccolSrc As DataGridViewColumn = Me.DataGridView1.Columns.Item("colSource")
                    Dim srcCell As DataGridViewCell = Me.DataGridView1.Rows.Item(e.RowIndex).Cells(ccolSrc.Index)

                    ' A playlist with a layout is stored as one combined friendly string that
                    ' SendXAPPConfigToPlayer later splits with ParsePlaylistLayoutString. A
                    ' playlist alone is stored as its plain name.
                    If plname.Length <> 0 AndAlso tempname.Length <> 0 Then
                        srcCell.Value = MP500ButtonConfiguration.MakeFriendlyPlaylistLayoutString(plname, tempname, duration)
                    Else
                        srcCell.Value = plname 'we only set the playlist
                    End If

                    Dim ccolType As DataGridViewColumn = Me.DataGridView1.Columns.Item("colType")
                    Dim typeCell As DataGridViewCell = Me.DataGridView1.Rows.Item(e.RowIndex).Cells(ccolType.Index)

                    ' The type depends only on whether a layout was chosen. For example, an empty
                    ' playlist name with layout "L" gives source "" and type "playlist+layout".
                    If tempname.Length <> 0 Then
                        typeCell.Value = "playlist+layout"
                    Else
                        typeCell.Value = "playlist"
                    End If
                End If

            ElseIf dbc.Value = "Tuner" Then

                Dim ccolSrc As DataGridViewColumn = Me.DataGridView1.Columns.Item("colSource")
                Dim ccolType As DataGridViewColumn = Me.DataGridView1.Columns.Item("colType")
                Dim srcCell As DataGridViewCell = Me.DataGridView1.Rows.Item(e.RowIndex).Cells(ccolSrc.Index)
                Dim typeCell As DataGridViewCell = Me.DataGridView1.Rows.Item(e.RowIndex).Cells(ccolType.Index)

                ' When the row already holds a tuner, its source string is parsed back so the
                ' dialog opens on the current channel, duration and play-always flag. If parsing
                ' fails, this code leaves the dialog's properties as they were.
                If typeCell.Value = "tuner" Then
                    'load existing values
                    Dim channel As String = ""
                    Dim duration As String = ""
                    Dim playAlways As Boolean

                    If MP500ButtonConfiguration.ParseTunerString(srcCell.Value, channel, duration, playAlways) Then
                        DialogSelectTuner.Channel = channel
                        DialogSelectTuner.Duration = duration
                        DialogSelectTuner.PlayAlways = playAlways
                    End If

                Else
                    'load default values
                    DialogSelectTuner.Channel = "14-1"
                    DialogSelectTuner.Duration = "30"
                    DialogSelectTuner.PlayAlways = False
                End If

                Dim result As DialogResult = DialogSelectTuner.ShowDialog
                If result = Windows.Forms.DialogResult.OK Then
                    Dim channel As String = DialogSelectTuner.Channel
                    Dim duration As String = DialogSelectTuner.Duration
                    Dim playAlways As Boolean = DialogSelectTuner.PlayAlways
                    ' The next Tuner click on this row parses this string with ParseTunerString,
                    ' so the two formats must stay consistent.
                    srcCell.Value = MP500ButtonConfiguration.MakeFriendlyTunerString(channel, duration, playAlways)
                    typeCell.Value = "tuner"
                End If

            ElseIf dbc.Value = "Reset" Then
                'clear this button
                Dim ccolSrc As DataGridViewColumn = Me.DataGridView1.Columns.Item("colSource")
                Dim ccolType As DataGridViewColumn = Me.DataGridView1.Columns.Item("colType")
                Dim ccolEnable As DataGridViewColumn = Me.DataGridView1.Columns.Item("colEnable")

                Dim srcCell As DataGridViewCell = Me.DataGridView1.Rows.Item(e.RowIndex).Cells(ccolSrc.Index)
                Dim typeCell As DataGridViewCell = Me.DataGridView1.Rows.Item(e.RowIndex).Cells(ccolType.Index)
                Dim enableCell As DataGridViewCell = Me.DataGridView1.Rows.Item(e.RowIndex).Cells(ccolEnable.Index)

                ' Reset returns the source and type to the load-time defaults and re-enables the
                ' row. The play mode is left unchanged.
                srcCell.Value = "<not set>"
                typeCell.Value = "<not set>"
                enableCell.Value = True
            End If
        Else
            'don't care 
            Return
        End If
    End Sub

    ''' <summary>
    ''' Writes the text form of the current grid configuration to a user-chosen file. The file name
    ''' defaults to xappcfg.txt.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        'get config
        'export as text
        Dim diag As New SaveFileDialog
        diag.FileName = "xappcfg.txt"
        Dim result As DialogResult = diag.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            Dim mp500cfg As MP500ButtonConfiguration
            Dim export As String

            mp500cfg = MakeMP500Configuration()
            export = mp500cfg.MakeConfigFile()

            ' Write failures are reported in a message box instead of being raised, and the dialog
            ' stays open.
            Try
                Using sw As New System.IO.StreamWriter(diag.FileName)
                    sw.Write(export)
                    sw.Close()
                End Using

            Catch ex As Exception
                CodeProject.Dialog.MsgBox.Show(Me, "File write error: " & ex.Message, "", MessageBoxButtons.OK)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Converts the grid configuration into a Set6ButtonCfgTag by resolving each enabled source
    ''' against the library tables, then sends it to mPlayer. It is called only from btnSetVideos,
    ''' which is enabled only once a player is set.
    ''' </summary>
    Private Sub SendXAPPConfigToPlayer()
        Dim sch As New TNETLoader.Set6ButtonCfg

        sch.player = Me.mPlayer
        sch.serverPort = My.Settings.httpServerPort

        Dim cfg As MP500ButtonConfiguration = MakeMP500Configuration()
        sch.configData = cfg.MakeConfigFile

        ' With auto IP the server address is left empty for detection; otherwise the user's
        ' configured IP is sent.
        If (QuickSignPro.Main.IsAutoIP()) Then
            sch.serverIP = ""
            sch.bAutoDetectServerIP = True
        Else
            sch.serverIP = QuickSignPro.Main.UserIP
            sch.bAutoDetectServerIP = False
        End If

        Dim schTag As New TNETLoader.Set6ButtonCfgTag
        Dim dtm As DTMedia
        Dim dti As DTImages

        dtm = Main.DataManager.DataTableMedia
        dti = Main.DataManager.DataTableImages

        Dim srcValue As String = ""

        'buttons
        For k As Integer = 0 To 5
            ' Index k follows the grid order from MakeMP500Configuration, so k = 0 is the first
            ' grid row.
            Dim bc As MP500SingleButtonConfig = cfg.ButtonConfigurationList(k)

            ' Only the exact text "loop" selects looping; any other play mode value gives play
            ' once.
            If (bc.PlayMode = "loop") Then schTag.playModeLoop(k) = True Else schTag.playModeLoop(k) = False
            schTag.templateEnabled(k) = False

            ' A disabled button leaves the tag's source fields for that index unset. An enabled
            ' one can still be switched off below if its source type is unknown or its video is
            ' not in the library.
            If Not bc.Enabled Then
                schTag.isEnabled(k) = False
            Else 'is enabled
                schTag.isEnabled(k) = True
                schTag.SourceType(k) = cfg.ButtonSourceType(k)
                If cfg.ButtonSourceType(k) = MP500ButtonConfiguration.MP500SourceTypes.unknown Then
                    schTag.isEnabled(k) = False
                ElseIf cfg.ButtonSourceType(k) = MP500ButtonConfiguration.MP500SourceTypes.video Then

                    srcValue = cfg.ButtonConfigurationList(k).SourceValue

                    ' Rows.Find searches the media table by its primary key. Column 1 supplies the
                    ' library's own spelling of the name, with the stored value as fallback, and a
                    ' video missing from the library disables the button.
                    Dim row As DataRow = dtm.Table.Rows.Find(srcValue)
                    Dim plItemNew As New PlaylistItem 'assume the video is available in the Video Library
                    If Not IsNothing(row) Then
                        schTag.videoFile(k) = dtm.GetData(row, 1, srcValue)  'use the name from the library in case different case
                    Else
                        schTag.isEnabled(k) = False
                    End If

                ElseIf cfg.ButtonSourceType(k) = MP500ButtonConfiguration.MP500SourceTypes.playlist Then
                    'get the playlist from the db and create PLO object from the data
                    Dim plname As String

                    plname = cfg.ButtonConfigurationList(k).SourceValue
                    ' A non-empty playlist name is resolved through GetPLO and targeted at "H" &
                    ' (k + 3). Button 0 gets H3 and button 5 gets H8, which keeps these names
                    ' clear of the idle loop's H9.
                    If plname.Length = 0 Then
                        'skip this button
                    Else
                        schTag.isEnabled(k) = True
                        schTag.playlist(k) = GetPLO(dtm, dti, plname)
                        schTag.targetPLname(k) = "H" & CStr(k + 3)
                    End If
                ElseIf cfg.ButtonSourceType(k) = MP500ButtonConfiguration.MP500SourceTypes.playlist_layout Then
                    'get the playlist from the db and create PLO object from the data
                    Dim plname As String = ""
                    Dim templatename As String = ""

                    srcValue = cfg.ButtonConfigurationList(k).SourceValue

                    Dim dur As Integer = 0

                    ' Splits the combined friendly string written by CellContentClick into
                    ' playlist name, layout name and duration.
                    MP500ButtonConfiguration.ParsePlaylistLayoutString(srcValue, plname, templatename, dur)
                    If plname.Length = 0 Then
                        'skip this button
                    Else
                        schTag.isEnabled(k) = True
                        schTag.playlist(k) = GetPLO(dtm, dti, plname)
                        schTag.targetPLname(k) = "H" & CStr(k + 3)
                    End If

                    ' The layout lookup runs whether or not a playlist name was found. Column 2 of
                    ' the template table holds the serialized layout, and an empty value means no
                    ' layout is sent.
                    If templatename.Length <> 0 Then
                        'look for the layout in the Templates Library
                        Dim dtti As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
                        Dim row As DataRow = dtti.Table.Rows.Find(templatename)

                        Dim gotOne As Boolean = False
                        Dim zcl As EvlaLia.LayoutCanvas = Nothing
                        gotOne = False
                        If Not IsNothing(row) Then
                            Dim zcls As String = dtti.GetData(row, 2, "") 'get the serialized layout
                            If zcls.Length <> 0 Then
                                zcl = EvlaLia.LayoutCanvas.DeSerialize(zcls)
                                ' The deserialized canvas takes the template's table name as its
                                ' canvas name.
                                zcl.CanvasName = templatename
                                gotOne = True
                            End If
                        End If

                        If gotOne Then
                            schTag.templateEnabled(k) = True
                            schTag.templateZCL(k) = zcl
                            ' Layout target names are "H" & (k + 10), so H10 to H15, and they
                            ' carry the duration parsed from the source string. For example,
                            ' button 2 plays its playlist as H5 and its layout as H12.
                            schTag.templatePLname(k) = "H" & CStr(k + 10)
                            schTag.templateDuration(k) = dur
                        End If

                    End If

                End If

            End If
        Next k

        'idle loop
        If Not cfg.IdleLoopConfiguration.Enabled Then
            ' The inactivity loop follows the same rules as a button, but it uses the single idle
            ' fields of the tag and the fixed names H9 and H16.
            schTag.idleIsEnabled = False
        Else
            If cfg.IdleLoopConfiguration.PlayMode = "loop" Then schTag.idlePlayModeLoop = True Else schTag.idlePlayModeLoop = False
            schTag.idleIsEnabled = True
            schTag.idleSourceType = cfg.IdleLoopSourceType
            If cfg.IdleLoopSourceType = MP500ButtonConfiguration.MP500SourceTypes.unknown Then
                schTag.idleIsEnabled = False
            ElseIf (cfg.IdleLoopSourceType = MP500ButtonConfiguration.MP500SourceTypes.video) Then

                srcValue = cfg.IdleLoopConfiguration.SourceValue

                Dim row As DataRow = dtm.Table.Rows.Find(srcValue)
                Dim plItemNew As New PlaylistItem 'assume the video is available in the Video Library
                If Not IsNothing(row) Then
                    ' As with the buttons, a video not found in the media library disables the
                    ' idle loop.
                    schTag.idleVideoFile = dtm.GetData(row, 1, srcValue)   'use the name from the library in case different case
                Else
                    schTag.idleIsEnabled = False
                End If

            ElseIf cfg.IdleLoopSourceType = MP500ButtonConfiguration.MP500SourceTypes.playlist Then

                'get the playlist from the db and create PLO object from the data
                Dim plname As String

                plname = cfg.IdleLoopConfiguration.SourceValue

                If plname.Length = 0 Then
                    'skip this button
                Else
                    schTag.idleIsEnabled = True
                    schTag.idlePlaylist = GetPLO(dtm, dti, plname)
                    schTag.idleTargetPLname = "H9"
                End If
            ElseIf cfg.IdleLoopSourceType = MP500ButtonConfiguration.MP500SourceTypes.playlist_layout Then
                'get the playlist from the db and create PLO object from the data
                Dim plname As String = ""
                Dim templatename As String = ""

                srcValue = cfg.IdleLoopConfiguration.SourceValue
                Dim dur As Integer = 0

                MP500ButtonConfiguration.ParsePlaylistLayoutString(srcValue, plname, templatename, dur)
                If plname.Length = 0 Then
                    'skip this button
                Else
                    schTag.idleIsEnabled = True
                    schTag.idlePlaylist = GetPLO(dtm, dti, plname)
                    schTag.idleTargetPLname = "H9"

                End If

                If templatename.Length <> 0 Then
                    'look for the layout in the Templates Library
                    Dim dtti As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
                    Dim row As DataRow = dtti.Table.Rows.Find(templatename)

                    Dim gotOne As Boolean = False
                    Dim zcl As EvlaLia.LayoutCanvas = Nothing
                    gotOne = False
                    If Not IsNothing(row) Then
                        Dim zcls As String = dtti.GetData(row, 2, "") 'get the serialized layout
                        If zcls.Length <> 0 Then
                            zcl = EvlaLia.LayoutCanvas.DeSerialize(zcls)
                            zcl.CanvasName = templatename
                            gotOne = True
                        End If
                    End If

                    If gotOne Then
                        schTag.idleTemplateEnabled = True
                        schTag.idleTemplateZCL = zcl
                        ' The inactivity loop layout goes to "H16", after the buttons' H10 to H15.
                        schTag.idleTemplatePLname = "H16"
                    End If

                End If

            End If


        End If

        ' sch.player is mPlayer, so the tag is attached to that player object and reaches
        ' Send6ButtonConfig through sch together with the config text.
        sch.player.Tag = schTag

        Dim ptnet As New PlayerTNET300

        ' A new PlayerTNET300 is created per send and initialized with the HTTP server port from
        ' the settings.
        ptnet.Initialize("", My.Settings.httpServerPort)
        ptnet.Send6ButtonConfig(sch)

    End Sub

    ''' <summary>
    ''' Refills the sorted player combo box from PlayerDataObj's list. mPlayer is matched by IP
    ''' address, not by reference, and Add returns each item's position after sorting.
    ''' </summary>
    Private Sub FillPlayerList()
        Me.cboxPlayer.Items.Clear()

        Me.cboxPlayer.Sorted = True
        Dim pdo As PlayerDataObj = PlayerDataObj.Instance()
        Dim pll As List(Of PlayerObj) = pdo.GetPlayerObjList

        For Each playerItem As PlayerObj In pll
            playerItem.ToStringFormat = 0
            Dim idx As Integer = cboxPlayer.Items.Add(playerItem)

            ' A player with an empty IP address is never matched, so nothing is preselected for
            ' it.
            If Not IsNothing(mPlayer) AndAlso mPlayer.IPAddress.Length <> 0 Then
                If playerItem.IPAddress = mPlayer.IPAddress Then
                    cboxPlayer.SelectedIndex = idx
                End If
            End If
            ' Items(idx) is playerItem, so this points the player's Tag at itself;
            ' SelectionChangeCommitted reads the player from SelectedItem itself.
            cboxPlayer.Items(idx).Tag = playerItem
        Next

        ' With no target player the first entry is shown selected, but mPlayer stays Nothing. A
        ' programmatic selection does not raise SelectionChangeCommitted, so send and disable stay
        ' off until the user chooses.
        If IsNothing(mPlayer) Then
            If pll.Count <> 0 Then cboxPlayer.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Reads cells 0, 2, 3 and 4 of rows 0 to 5 into six MP500SingleButtonConfig entries in row
    ''' order, then reads row 6 into the idle loop configuration. It depends on the seven rows built
    ''' in Load.
    ''' </summary>
    Private Function MakeMP500Configuration() As MP500ButtonConfiguration
        'get the current config as MP500ButtonConfig
        Dim cfg As New MP500ButtonConfiguration

        'First, create a configuration from the user selections
        'the new configuration consists of 7 objects
        Dim btnName As String = ""
        For i As Integer = 0 To 5
            Dim v As New MP500SingleButtonConfig
            Dim row As DataGridViewRow = DataGridView1.Rows(i)

            ' Cell values are converted implicitly, so an unset checkbox reads as False.
            Dim enabled As Boolean = row.Cells(0).Value         'this is button enabled flag
            Dim srcType As String = row.Cells(2).Value         'this is source type
            Dim srcValue As String = row.Cells(3).Value        'this is source value
            Dim playMode As String = row.Cells(4).Value        'this is current playmode (loop or play once)

            v.Enabled = enabled
            v.SourceType = srcType
            v.SourceValue = srcValue
            v.PlayMode = playMode
            cfg.ButtonConfigurationList.Add(v)
        Next
        'idleloop last
        Dim row2 As DataGridViewRow = DataGridView1.Rows(6)
        Dim enabled_idle As Boolean = row2.Cells(0).Value  'this is button enabled flag
        Dim srcType_idle As String = row2.Cells(2).Value
        Dim srcValue_idle As String = row2.Cells(3).Value
        Dim playMode_idle As String = row2.Cells(4).Value

        Dim vidle As New MP500IdleLoopConfig
        vidle.Enabled = enabled_idle
        vidle.SourceType = srcType_idle
        vidle.SourceValue = srcValue_idle
        vidle.PlayMode = playMode_idle
        cfg.IdleLoopConfiguration = vidle

        Return cfg

    End Function

    ''' <summary>
    ''' Sends the configuration currently shown in the grid, whether or not it has been saved.
    ''' </summary>
    Private Sub btnSetVideos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetVideos.Click
        SendXAPPConfigToPlayer()
    End Sub

    Private Sub cboxPlayer_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxPlayer.SelectionChangeCommitted
        ' Reads the player from the selected item, not its Tag, which SendXAPPConfigToPlayer
        ' replaces with a Set6ButtonCfgTag.
        Dim p As PlayerObj = CType(cboxPlayer.SelectedItem, PlayerObj)
        ' A committed selection always yields a player, so both actions are enabled without
        ' checking its IP.
        mPlayer = p

        btnSetVideos.Enabled = True
        btnDisable6Button.Enabled = True
    End Sub

    ''' <summary>
    ''' Loads a named configuration from the button configuration table, where column 2 holds its
    ''' serialized form. It fills the grid and remembers the name as the default for the next save.
    ''' A missing row or empty data produces one error message.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Dim result As DialogResult
        Dim errorOccurred As Boolean = False

        result = DialogOpenButtonConfig.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then

            Dim dtbc As DTButtonConfig = QuickSignPro.Main.DataManager.DataTableButtonConfig
            Dim lname As String = DialogOpenButtonConfig.SelectedConfiguration
            Dim row As DataRow = dtbc.Table.Rows.Find(lname)
            If Not IsNothing(row) Then
                Dim key As String = dtbc.GetData(row, 2, "")
                If key.Length <> 0 Then
                    Dim bc As MP500ButtonConfiguration = MP500ButtonConfiguration.DeSerialize(key)
                    Fill(bc)
                    ' The grid changes only on success, so a failed open leaves the current rows
                    ' and label as they were.
                    m_LastLoadedConfiguration = lname
                    Label1.Text = "Button Configuration: " & lname
                Else
                    errorOccurred = True
                End If
            Else
                errorOccurred = True
            End If
            If errorOccurred Then
                CodeProject.Dialog.MsgBox.Show(Me, "Error opening configuration", "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the grid under a name from the save dialog. It overwrites an existing row after a Yes
    ''' confirmation or adds a new row, and then writes the table to the database.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim result As DialogResult
        Dim errorOccurred As Boolean = False

        'if we have a configuration loaded, offer that as the default name
        DialogSaveButtonConfig.ConfigurationName = m_LastLoadedConfiguration

        result = DialogSaveButtonConfig.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            'get the MP500ButtonCfg from the current state of the table
            Dim bc As MP500ButtonConfiguration = MakeMP500Configuration()

            'we are ready to save, check for any table row 
            'with the same name
            Dim configName As String
            'make the key for the button configuration table
            Dim dtbc As DTButtonConfig = QuickSignPro.Main.DataManager.DataTableButtonConfig
            configName = DialogSaveButtonConfig.ConfigurationName
            ' The lookup uses the table's primary key with the name the user entered. Answering No
            ' returns without saving or showing any message.
            Dim row As DataRow = dtbc.Table.Rows.Find(DialogSaveButtonConfig.ConfigurationName)
            If Not IsNothing(row) Then
                'ask the user if we should overwrite existing button configuration
                result = CodeProject.Dialog.MsgBox.Show(Me, configName + " exists. Overwrite?", "", MessageBoxButtons.YesNo)
                If result = Windows.Forms.DialogResult.No Then
                    Return
                Else
                    Dim plit As String = bc.Serialize
                    dtbc.SetData(row, 2, plit)
                End If
            Else 'name does not exist in the table, add it
                'Create a new row
                Dim newRow As DataRow = dtbc.Table.NewRow

                'Fill in the data
                dtbc.SetData(newRow, 0, DialogSaveButtonConfig.ConfigurationName)
                Dim plit As String = bc.Serialize
                dtbc.SetData(newRow, 2, plit)

                'add to the table
                dtbc.Table.Rows.Add(newRow)

            End If

            'and now save the changes to the database

            Dim errMsg As String = ""
            ' Only a successful database write updates the remembered name and the label; a
            ' failure shows one message.
            Dim success As Boolean = dtbc.ApplyChangesToDB(errMsg)
            If success = False Then
                errorOccurred = True

            Else

                'update the UI with the saved configuration name
                If m_LastLoadedConfiguration <> configName Then
                    m_LastLoadedConfiguration = configName
                    Label1.Text = "Button Configuration: " & configName
                End If

            End If

            If errorOccurred Then
                CodeProject.Dialog.MsgBox.Show(Me, "Failed to save configuration.", "")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes a configuration back into cells 0, 2, 3 and 4, the reverse of MakeMP500Configuration.
    ''' Row names and button captions are left alone. It reads entries 0 to 5 of
    ''' ButtonConfigurationList, so the configuration must contain at least six.
    ''' </summary>
    Private Sub Fill(ByVal bc As MP500ButtonConfiguration)

        For i As Integer = 0 To 5
            Dim bcsingle As MP500SingleButtonConfig = bc.ButtonConfigurationList(i)
            Dim row As DataGridViewRow = DataGridView1.Rows(i)
            row.Cells(0).Value = bcsingle.Enabled
            row.Cells(2).Value = bcsingle.SourceType
            row.Cells(3).Value = bcsingle.SourceValue
            row.Cells(4).Value = bcsingle.PlayMode
        Next

        'idleloop last
        Dim row2 As DataGridViewRow = DataGridView1.Rows(6)
        row2.Cells(0).Value = bc.IdleLoopConfiguration.Enabled
        row2.Cells(2).Value = bc.IdleLoopConfiguration.SourceType
        row2.Cells(3).Value = bc.IdleLoopConfiguration.SourceValue
        row2.Cells(4).Value = bc.IdleLoopConfiguration.PlayMode

    End Sub

    ''' <summary>
    ''' Uses the same player, port and server address rules as a send, but with empty config data,
    ''' the remove flag and no tag, so the grid is not read.
    ''' </summary>
    Private Sub btnDisable6Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisable6Button.Click
        Dim sch As New TNETLoader.Set6ButtonCfg

        sch.player = Me.mPlayer
        sch.serverPort = My.Settings.httpServerPort

        sch.configData = ""
        sch.removeConfiguration = True

        If (QuickSignPro.Main.IsAutoIP()) Then
            sch.serverIP = ""
            sch.bAutoDetectServerIP = True
        Else
            sch.serverIP = QuickSignPro.Main.UserIP
            sch.bAutoDetectServerIP = False
        End If

        Dim ptnet As New PlayerTNET300

        ptnet.Initialize("", My.Settings.httpServerPort)
        ptnet.Disable6ButtonConfig(sch)

    End Sub

    ''' <summary>
    ''' The USB loader receives the configuration currently in the grid, not the last saved one.
    ''' </summary>
    Private Sub btnUSBFlashDriveLoader_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUSBFlashDriveLoader.Click
        Dim bc As MP500ButtonConfiguration = MakeMP500Configuration()
        DialogButtonUSBLoader.RunDialog(bc)
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens the help topic for this dialog in the main form's help file.
        Help.ShowHelp(Me, Main.HelpProvider1.HelpNamespace, "tool_6_button_setup.htm")
    End Sub

    ''' <summary>
    ''' Builds a PlayListObj from the stored playlist with the given name. If the name is not found
    ''' or its serialized data is empty, it returns a new empty object. Otherwise image and video
    ''' entries are rebuilt with library file names, tuner entries are copied, and other entry types
    ''' stay as deserialized.
    ''' </summary>
    Public Function GetPLO(ByVal dtm As DTMedia, ByVal dti As DTImages, ByVal plname As String) As PlayListObj
        Dim plo As New PlayListObj
        Dim dtpli As DTPlaylistInfo
        Dim filename As String
        dtpli = Main.DataManager.DataTablePlaylistInfo
        Dim rowpli As DataRow = dtpli.Table.Rows.Find(plname)
        If Not IsNothing(rowpli) Then
            Dim rowkey As String = dtpli.GetData(rowpli, 2, "")

            If rowkey.Length <> 0 Then
                'de-serialize
                plo = PlayListObj.DeSerialize(rowkey)

                For i As Integer = 0 To plo.PlayList.Count - 1
                    Dim temp As PlaylistItem = plo.PlayList.Item(i)
                    ' Image entries keep their duration and take the library's file name when a
                    ' matching image row exists; otherwise they keep the stored name.
                    If temp.Type = PlaylistItem.PlaylistItemType.pliImage Then
                        filename = temp.FileName
                        Dim row As DataRow = dti.Table.Rows.Find(filename)
                        Dim pli As New PlaylistItem
                        pli.Type = PlaylistItem.PlaylistItemType.pliImage
                        pli.Duration = temp.Duration
                        If Not IsNothing(row) Then
                            pli.FileName = dtm.GetData(row, 1, filename) 'use the name from the library in case different case
                            plo.PlayList.Item(i) = pli
                        Else
                            pli.FileName = filename
                            plo.PlayList.Item(i) = pli
                        End If
                    ElseIf temp.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                        ' Video entries are replaced by a new item that holds only the file name,
                        ' taken from the media library when found.
                        filename = temp.FileName
                        Dim row As DataRow = dtm.Table.Rows.Find(filename)
                        Dim pli As New PlaylistItem 'assume the video is available in the Video Library
                        If Not IsNothing(row) Then
                            pli.FileName = dtm.GetData(row, 1, filename) 'use the name from the library in case different case
                            plo.PlayList.Item(i) = pli
                        Else
                            pli.FileName = filename
                            plo.PlayList.Item(i) = pli
                        End If
                    ElseIf temp.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                        'This is a Tuner Channel Item
                        Dim pli As PlaylistItem = temp.Copy
                        plo.PlayList.Item(i) = pli
                    End If
                Next

            End If
        End If

        Return plo

    End Function

#Region "member variables"

    ''' <summary>
    ''' Set after the first Load builds the grid and never cleared, so the default rows are added
    ''' once per form instance.
    ''' </summary>
    Dim mbInitialized As Boolean = False
    Private mPlayer As PlayerObj
    ''' <summary>
    ''' Name of the configuration last opened or saved. It is offered as the default name in the
    ''' save dialog and starts empty.
    ''' </summary>
    Private m_LastLoadedConfiguration As String = ""

#End Region
End Class
