' Hosts the main window of a desktop tool that manages networked media players and their media,
' playlists, layouts, channels and schedules. At load it prepares or imports the local database,
' fills a DataManagerQS, registers previews, builds one hidden panel per toolbar button, creates
' the SNMP commander and then the TNETLoader that runs an idle polling loop. Idle status events
' from the loader come back through IdleStatusUpdate and SetPlayerState, which marshal to the UI
' thread and refresh tree icons, PlayerStatusObj entries and status labels. The player tree,
' PlayerDataObj and PlayerStatusObj are kept in step by the add, delete and search handlers, which
' finish with ReloadIdleStatusMonitor so the loop sees the new list. Closing is two-phase: the
' first close is cancelled until the loader reports that it has shut down.
Imports PlayerMP400Av2
Imports CelabsAPI
Imports EvlaLia
Imports System.Net
Imports CCMServerLib
Imports VistaDB
Imports CLAppUpdate
Imports CodeProject.Dialog


Public Class Main
    Public Shared EXPIRE_DAYS As Integer = 30
    ' This point of this class is to update/populate the list on the left
    ' (which updates the data in the player manager)

    '--------------- DECLARE EVENTS --------------------------------
    ' Data tables
    Public Event DataInitialized(ByVal dm As DataManagerQS)
    ''' <summary>
    ''' Raised by UpdateMainView: enabled True with the selected player's MAC, IP and name, or
    ''' enabled False with an empty MAC and "..." for IP and name when no player node is selected.
    ''' </summary>
    Public Event SelectedPlayerChanged(ByVal enabled As Boolean, ByVal macAddr As String, ByVal ip As String, ByVal player_name As String)

    ''' <summary>
    ''' The four table-changed events are raised only after an editor dialog returns OK or a delete
    ''' helper reports success, so listeners can reload their grids.
    ''' </summary>
    Public Event ChannelInfoTableChanged()
    Public Event PlaylistInfoTableChanged()
    Public Event TemplateInfoTableChanged()
    Public Event ScheduleInfoTableChanged()
    Public Shared dbase As DataSet

    ' Player Limits
    Private PlayerLimit As Integer

    ' Data objects
    Private PDataObj As PlayerDataObj

    ''' <summary>
    ''' Each panel is created in Form1_Load, docked to fill MainPanel and tagged with a PanelTag
    ''' naming its toolbar button; PanelSwitcher shows the chosen one and hides the rest.
    ''' </summary>
    Private m_UCPlayerMain As UCPlayerMain
    Private m_UCVideoPanel As UCVideoPanel
    Private m_UCPlaylistPanel As UCPlaylistPanel
    Private m_UCTemplatePanel As UCTemplatePanel
    ''' <summary>
    ''' The image panel reuses the UCVideoPanel class, switched to images through MediaType in
    ''' Form1_Load.
    ''' </summary>
    Private m_UCImagePanel As UCVideoPanel
    Private m_UCChannelPanel As UCChannel
    Private m_UCSchedulePanel As UCSchedulePanel

    ''' <summary>
    ''' Grid wrappers, each built around its panel's DataGridView1 and one DataManagerQS table, and
    ''' exposed read-only through the properties below.
    ''' </summary>
    Private m_DGVVideos As DGVVideos
    Private m_DGVPlaylists As DGVPlaylists
    Private m_DGVTemplates As DGVTemplates
    Private m_DGVImages As DGVImages
    Private m_DGVChannel As DGVChannels
    Private m_DGVSchedules As DGVSchedules

    ''' <summary>
    ''' Alias for m_UCPlayerMain.TreeView1, assigned in Form1_Load; every tree helper here expects
    ''' it to be set. Top-level nodes are groups, and player nodes live under the one whose Text is
    ''' "Media Players", each tagged with its PlayerObj.
    ''' </summary>
    Private TreeView1 As System.Windows.Forms.TreeView

    ''' <summary>
    ''' Built once in Form1_Load from the database at mDBFullName and handed to every grid wrapper
    ''' and editor dialog.
    ''' </summary>
    Private mDataManager As DataManagerQS
    Private mDBFullName As String

    ''' <summary>
    ''' Created by InitializeMP400ACommander before mTnetLoader, which takes it in its constructor.
    ''' </summary>
    Private mPC As MP400ACommander
    Private mTnetLoader As TNETLoader
    ''' <summary>
    ''' One instance reused for every START_IDLE_LOOP request; its players and hotPlayerIP fields
    ''' are overwritten each time the loop is started.
    ''' </summary>
    Private mIdleLoopData As New TNETLoader.IdleLoopData

    ' Update checker.
    Private mUC As UpdateChecker

    ''' <summary>
    ''' Tree image indexes for player state; IdleStatusUpdate and PopulateTreeView use the same
    ''' values as the literals 11, 13 and 18.
    ''' </summary>
    Public Enum TreeNodeImgIndex As Integer
        NoComm = 11
        VideoOn = 13
        VideoOff = 18
    End Enum

#Region "properties"


    Public ReadOnly Property DataManager() As DataManagerQS
        Get
            Return mDataManager
        End Get
    End Property

    Public ReadOnly Property DGVPlaylists() As DGVPlaylists
        Get
            Return m_DGVPlaylists
        End Get
    End Property

    Public ReadOnly Property DGVVideos() As DGVVideos
        Get
            Return m_DGVVideos
        End Get
    End Property

    Public ReadOnly Property DGVTemplates() As DGVTemplates
        Get
            Return m_DGVTemplates
        End Get
    End Property

    Public ReadOnly Property DGVImages() As DGVImages
        Get
            Return m_DGVImages
        End Get
    End Property

    Public ReadOnly Property DGVChannels() As DGVChannels
        Get
            Return m_DGVChannel
        End Get
    End Property

    Public ReadOnly Property DGVSchedules() As DGVSchedules
        Get
            Return m_DGVSchedules
        End Get
    End Property

    ''' <summary>
    ''' Read from the player panel, so it is only valid after Form1_Load has created m_UCPlayerMain.
    ''' </summary>
    Public ReadOnly Property ActiveMACAddress() As String
        Get
            Return m_UCPlayerMain.ActiveMACAddress
        End Get
    End Property


    ' This is the main component for the time being..
    Public ReadOnly Property MP400ACommander() As MP400ACommander
        Get
            Return mPC
        End Get
    End Property

    ''' <summary>
    ''' Nothing until Form1_Load creates the loader near its end.
    ''' </summary>
    Public ReadOnly Property TNETLoader() As TNETLoader
        Get
            Return mTnetLoader
        End Get
    End Property


#End Region

    ''' <summary>
    ''' Runs the whole startup in a fixed order: settings, database, data manager, previews, panels,
    ''' commander, loader, player status, idle loop, then the optional scan and update check. Later
    ''' steps lean on earlier ones; for example, the grid wrappers need the filled tables and
    ''' TNETLoader needs the commander.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' --------- BEGIN INITIALIZATION CODE --------------
        mDBFullName = IO.Path.GetDirectoryName(Application.UserAppDataPath) & "/qsp600.vdb3"
        ' Set only when an older database file was copied in; later it triggers the canvas and
        ' layout conversion.
        Dim upgraded As Boolean = False


        ' Upgrade pulls the values saved by the previous version; the flag is then cleared and
        ' saved so this block runs once per version, and the database schema is brought up to the
        ' current product version.
        If My.Settings.ShouldUpgrade Then
            My.Settings.Upgrade()
            My.Settings.ShouldUpgrade = False ' Because the first upgrade will be the application version being reverted back to default.
            My.Settings.Save()
            DatabaseManager.UpgradeDB(mDBFullName, Application.ProductVersion)
        End If

        ' Restored before the form is shown; a saved Minimized state is turned into Normal so the
        ' window never opens minimized.
        Me.Size = My.Settings.MySize
        Me.Location = My.Settings.MyLoc

        ' 2010-04-27 the WindowState property does not update when
        ' the form is closing - so sometimes the app starts up minimized
        If My.Settings.MyState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = My.Settings.MyState
        End If

        ' Nope, look for old db - import
        If Not IO.File.Exists(mDBFullName) Then
            ' Look for 1.1
            Dim qsp100path As String = IO.Path.GetDirectoryName(Application.UserAppDataPath)
            ' Import path: taken only when the current file is missing and the older-named file
            ' sits in the same folder; the True argument lets the copy overwrite.
            Dim qsp100name As String = qsp100path & "/qs400p.vdb3"
            ' Ok we found an older db, copy it over and mark it as upgraded
            If IO.File.Exists(qsp100name) Then
                upgraded = True
                ' A failed copy clears upgraded, so no preview copying or canvas conversion
                ' follows.
                Try
                    IO.File.Copy(qsp100name, mDBFullName, True)
                Catch ex As Exception
                    upgraded = False
                    MsgBox.Show("Unable to import data")
                End Try
                If upgraded Then
                    ' Copy over preview dirs
                    Try
                        ' Each folder is duplicated to a name with an OLD suffix before conversion
                        ' runs; any error here is swallowed because previews are not needed to
                        ' start.
                        Dim dir As String = qsp100path & "/previews"
                        Dim backdir As String = qsp100path & "/previewsOLD"
                        Util.CopyDirectory(dir, backdir, True)
                        dir = qsp100path & "/myLayouts"
                        backdir = qsp100path & "/myLayoutsOLD"
                        Util.CopyDirectory(dir, backdir, True)
                    Catch ex As Exception
                        ' Ok, previews aren't critical, so don't worry
                    End Try

                End If

            End If
        End If

        ' Two attempts in all. Trace: the first FillDataTables fails, the file is deleted and
        ' tries drops to 1; the next pass finds no file, recreates it with CreateQSDB and, if
        ' filling then succeeds, sets tries to 0 to leave the loop.
        Dim tries As Integer = 2
        Dim connInfo As String = "Data Source=" & mDBFullName
        ' The data manager is made once, before the loop; only the file creation and
        ' FillDataTables are repeated.
        Dim iconn As IDBI = New CCMServerLib.DBILocal(connInfo)
        mDataManager = New DataManagerQS(iconn)

        Do
            ' A missing file is created empty; an existing one is packed first, with any packing
            ' error ignored inside PackDatabase.
            If Not IO.File.Exists(mDBFullName) Then
                Dim result As DatabaseManager.DBResult = DatabaseManager.CreateQSDB(mDBFullName)
                If Not result.Success Then
                    MsgBox.Show(Me, "Failed to create database " & mDBFullName & " : " & result.ErrorMsg)
                    tries -= 1
                End If
            Else

                ' See if the database needs to be updated
                PackDatabase(mDBFullName, True)
            End If

            Dim serr As String = ""

            ' Start the data manager
            If Not mDataManager.FillDataTables(serr) Then
                ' On a fill error the file is removed so the next pass starts from a freshly
                ' created database; if it cannot be removed the loop stops and startup carries on
                ' with whatever was loaded.
                MsgBox.Show(Me, "Database error: " & serr)

                Try
                    IO.File.Delete(mDBFullName)
                Catch ex As Exception
                    MsgBox.Show(Me, "Unable to delete database: " & mDBFullName & ", " & ex.Message)
                    Exit Do
                End Try
                tries -= 1

            Else
                ' Success ends the loop however many attempts remain.
                tries = 0

            End If
        Loop While tries <> 0

        ' PlayerDataObj is a shared singleton; it receives the data manager here, before any tree
        ' or idle-loop code asks it for players.
        PDataObj = PlayerDataObj.Instance

        ' Set the basic data in the data object
        PDataObj.SetData(mDataManager)

        ' start up the preview manager
        Dim nopreviewItem As String = Application.StartupPath & "/Img/nopreview.gif"

        ' Each tool path is the user override from settings when set, otherwise the default under
        ' the program files folder.
        Dim mpath As String = MPlayerPath()
        PreviewManager.Instance.Initialize(GetPreviewDir(), nopreviewItem, mpath)
        Dim ffmpeg As String = FFmpegPath()
        PreviewManager.Instance.FFmpegPath = ffmpeg

        ' Convert old project to new one.
        If upgraded Then
            ' Conversion errors are gathered into one list and shown as a single message; the
            ' layout import runs only when the database conversion succeeded.
            Dim errList As New List(Of String)

            If Not CanvasConverter.UpdateDB(errList) Then
                Dim s As String = "Some errors occurred with import:" & vbCrLf
                For Each str As String In errList
                    s += str & vbCrLf
                Next
                MsgBox.Show(Me, s, "", MessageBoxButtons.OK)
            Else

                ' And load my layouts

                Dim templatePath As String = IO.Path.GetDirectoryName(Application.UserAppDataPath) & "/myLayouts"
                ' Reads the myLayouts folder beside the database, not the myLayoutsOLD copy made
                ' above.
                If Not CanvasConverter.UpdateMyLayouts(templatePath, errList) Then
                    Dim s As String = "Some errors occurred with import:" & vbCrLf
                    For Each str As String In errList
                        s += str & vbCrLf
                    Next
                    MsgBox.Show(Me, s, "", MessageBoxButtons.OK)
                End If
            End If

        End If

        ' Preview registration: each row passes the value at a fixed column index to AddPreview,
        ' index 11 for media and images and index 4 for layouts and playlists, with "" when the
        ' value is absent.
        Dim filename As String = ""

        ' load videos previews
        For Each dr As DataRow In mDataManager.DataTableMedia.Table.Rows
            filename = mDataManager.DataTableMedia.GetData(dr, 11, "")
            PreviewManager.Instance.AddPreview(filename)
        Next

        ' load images previews
        For Each dr As DataRow In mDataManager.DataTableImages.Table.Rows
            filename = mDataManager.DataTableImages.GetData(dr, 11, "")
            PreviewManager.Instance.AddPreview(filename)
        Next

        ' load layout previews
        For Each dr As DataRow In mDataManager.DataTableTemplateInfo.Table.Rows
            filename = mDataManager.DataTableTemplateInfo.GetData(dr, 4, "")
            PreviewManager.Instance.AddPreview(filename)
        Next

        ' Load Playlist previews
        For Each dr As DataRow In mDataManager.DataTablePlaylistInfo.Table.Rows
            ' A playlist whose preview column is empty gets one generated from its id at column 0,
            ' then the column is read again so the new file is the one registered.
            filename = mDataManager.DataTablePlaylistInfo.GetData(dr, 4, "")
            ' Create playlist preview if it isn't there.
            If filename.Length = 0 Then
                Dim id As String = mDataManager.DataTablePlaylistInfo.GetData(dr, 0, "")
                DialogPlayListEditor2.UpdatePlaylistPreview(mDataManager, id)
                filename = mDataManager.DataTablePlaylistInfo.GetData(dr, 4, "")
            End If
            PreviewManager.Instance.AddPreview(filename)

        Next

        ' Called once, after every media, image, layout and playlist row has passed its value to
        ' AddPreview.
        PreviewManager.Instance.Cleanup()

        ' Set images paths for layout samples with default layouts
        LayoutUtils.SetImagesPathsForLayoutSamples()

        ' --------------- CREATE VIEWS ----------------------
        ' Add the player main panel 
        ' Note that we will not show the panels until the end (to prevent flickering)
        MainPanel.Hide()

        ' Set up the player pane
        m_UCPlayerMain = New UCPlayerMain
        ' The player panel is the only one left visible; the others start hidden until a toolbar
        ' button picks them.
        m_UCPlayerMain.Dock = DockStyle.Fill
        ' Every control added to MainPanel carries a PanelTag; PanelSwitcher casts each Tag and
        ' reads btn, so a control without one would make it throw.
        m_UCPlayerMain.Tag = New PanelTag(ToolStripBtnPlayers)
        MainPanel.Controls.Add(m_UCPlayerMain)

        ' add the treeview that has both playlists and players
        TreeView1 = m_UCPlayerMain.TreeView1

        ' add list of players to the treeview
        PopulateTreeView()

        ' Set the player as default panel.
        ToolStripBtnPlayers.BackColor = SystemColors.ControlLightLight

        ' Set the spliiter width
        m_UCPlayerMain.SplitContainer1.SplitterDistance = My.Settings.MySplitterDistance

        ' Add the video pane
        m_UCVideoPanel = New UCVideoPanel
        ' MediaType decides what this panel class handles; the image panel below is the same class
        ' set to ImagesOnly.
        m_UCVideoPanel.MediaType = UCVideoPanel.PanelMediaTypes.VideosOnly
        m_UCVideoPanel.Visible = False
        m_UCVideoPanel.btnAddFiles.Text = "Add Videos"
        ' The wrapper binds the grid to DataTableMedia, which the fill loop above has already
        ' loaded.
        m_DGVVideos = New DGVVideos(m_UCVideoPanel.DataGridView1, mDataManager.DataTableMedia)
        ' Adjust the DGV
        ' It would be better to adjust this automatically based on the grid...
        m_UCVideoPanel.DataGridView1.Dock = DockStyle.None
        ' Undocked and anchored on all four sides, so the grid stretches with the panel while
        ' keeping its designer margins.
        m_UCVideoPanel.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        m_UCVideoPanel.Dock = DockStyle.Fill
        m_UCVideoPanel.Tag = New PanelTag(ToolStripBtnVideo)
        MainPanel.Controls.Add(m_UCVideoPanel)

        ' Setup the playlist pane
        m_UCPlaylistPanel = New UCPlaylistPanel
        m_UCPlaylistPanel.Visible = False
        m_DGVPlaylists = New DGVPlaylists(m_UCPlaylistPanel.DataGridView1, mDataManager.DataTablePlaylistInfo)
        ' Adjust the DGV
        ' It would be better to adjust this automatically based on the grid...
        m_UCPlaylistPanel.DataGridView1.Dock = DockStyle.None
        m_UCPlaylistPanel.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)

        m_UCPlaylistPanel.Dock = DockStyle.Fill
        m_UCPlaylistPanel.Tag = New PanelTag(ToolStripBtnPlaylists)
        MainPanel.Controls.Add(m_UCPlaylistPanel)


        ' Add the layout templates pane
        ' note that this class will be further customized
        m_UCTemplatePanel = New UCTemplatePanel
        With (m_UCTemplatePanel)
            .Visible = False
            ' Created inside the With block, so .DataGridView1 refers to the template panel's
            ' grid.
            m_DGVTemplates = New DGVTemplates(.DataGridView1, mDataManager.DataTableTemplateInfo)

            ' Fit the DGV
            ' It would be better to adjust this automatically based on the grid...
            .DataGridView1.Dock = DockStyle.None
            .DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            .Dock = DockStyle.Fill
            .Tag = New PanelTag(ToolStripBtnTemplates)
        End With
        MainPanel.Controls.Add(m_UCTemplatePanel)

        ' Add the image panel
        m_UCImagePanel = New UCVideoPanel
        m_UCImagePanel.MediaType = UCVideoPanel.PanelMediaTypes.ImagesOnly
        m_UCImagePanel.Visible = False
        m_UCImagePanel.btnAddFiles.Text = "Add Images"
        m_DGVImages = New DGVImages(m_UCImagePanel.DataGridView1, mDataManager.DataTableImages)
        ' Adjust the DGV
        ' It would be better to adjust this automatically based on the grid...
        m_UCImagePanel.DataGridView1.Dock = DockStyle.None
        m_UCImagePanel.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        m_UCImagePanel.Dock = DockStyle.Fill
        m_UCImagePanel.Tag = New PanelTag(ToolStripBtnImages)
        MainPanel.Controls.Add(m_UCImagePanel)

        ' Add the Channels panel
        m_UCChannelPanel = New UCChannel()
        With (m_UCChannelPanel)
            .Visible = False
            m_DGVChannel = New DGVChannels(.DataGridView1, mDataManager.DataTableChannelInfo)
            ' Fit the DGV
            ' It would be better to adjust this automatically based on the grid...
            .DataGridView1.Dock = DockStyle.None
            .DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            .Dock = DockStyle.Fill
            .Tag = New PanelTag(ToolStripBtnChannels)
        End With
        MainPanel.Controls.Add(m_UCChannelPanel)

        ' Add the schedules pane
        m_UCSchedulePanel = New UCSchedulePanel
        m_UCSchedulePanel.Visible = False
        m_DGVSchedules = New DGVSchedules(m_UCSchedulePanel.DataGridView1, mDataManager.DataTableScheduleInfo)
        ' Adjust the DGV
        ' It would be better to adjust this automatically based on the grid...
        m_UCSchedulePanel.DataGridView1.Dock = DockStyle.None
        m_UCSchedulePanel.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        m_UCSchedulePanel.Dock = DockStyle.Fill
        m_UCSchedulePanel.Tag = New PanelTag(ToolStripBtnSchedules)
        MainPanel.Controls.Add(m_UCSchedulePanel)


        ' Interal stuff
        RaiseEvent DataInitialized(mDataManager) ' raise this after the playlist editor is set up..

        ' The commander must exist before mTnetLoader is built in the next step.
        InitializeMP400ACommander()

        ' lastly create tnetloader
        mTnetLoader = New TNETLoader(Me.MP400ACommander)
        ' -------- END INITIALIZATION CODE-------------------
        Me.Text = "Quick Sign Pro 500EX"

        ' Set player status information
        Show()
        ' The form is shown and repainted here, before the remaining setup, instead of after Load
        ' returns.
        Me.Refresh()
        ' Registers every stored MAC with PlayerStatusObj before any idle status can arrive for
        ' it.
        InitializePlayerStatus()

        ' Every player starts with the no-communication icon until the idle loop reports a state.
        SetAllNodeImages(TreeNodeImgIndex.NoComm)

        TreeView1.ExpandAll()

        ' must call select first treenode after treeview.expandAll
        SelectFirstTreeNode()

        ' DefaultSetup sets PlayerLimit to 255 through SetDSLevel(3), which PlayerLimitReached
        ' then enforces.
        DefaultSetup()

        ' The handler is registered before START_IDLE_LOOP so the first status events have a
        ' receiver.
        mTnetLoader.SetIdleLoopStatusHandler(AddressOf IdleStatusUpdate)

        Dim pdo As PlayerDataObj = PlayerDataObj.Instance
        Dim plist As List(Of PlayerObj) = pdo.GetPlayerObjList
        mIdleLoopData.players = plist
        ' Taken from the player panel's IP box, which can hold "...", the same marker other
        ' handlers check for when no player is selected.
        mIdleLoopData.hotPlayerIP = m_UCPlayerMain.txtIPAddress.Text
        Me.TNETLoader.PerformAction("START_IDLE_LOOP", mIdleLoopData)
        ' Maintenance mode is persisted, so once enabled it keeps the firmware upgrade item
        ' visible on every start; any other code hides it.
        If My.Settings.MaintenanceMode = True Then
            SetCELabsOnlyItems("65CE1")
        Else
            SetCELabsOnlyItems("anything")
        End If
        ' Panels stayed hidden while they were built; showing MainPanel here reveals them all at
        ' once.
        MainPanel.Show()

        ' See if we need to scan for players on startup
        If My.Settings.ScanOnStartup Then
            ' do a player search on startup
            RunPlayerSearch()
        End If

        If My.Settings.bCheckForUpdates Then
            Dim cver As String = Application.ProductVersion
            cver = cver.Replace(".", "")
            Dim strupdateURL As String = My.Settings.UpdateAddress + "/update.php?v=" & cver & "&id=" & My.Settings.UpdateID
            mUC = New CLAppUpdate.UpdateChecker
            AddHandler mUC.UpdateCompleted, AddressOf CheckUpdateComplete
            mUC.StartCheckUpdate(strupdateURL)

        End If


    End Sub

    Private Sub AboutCCMLiteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutCCMLiteToolStripMenuItem.Click
        AboutBox1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Finds the node whose tagged PlayerObj has p's MAC, refreshes its text in the current name
    ''' format and replaces its Tag with p. It scans the children of every top-level node and casts
    ''' each Tag, so each child must carry a PlayerObj; Exit For leaves only the inner loop. Sorting
    ''' can move the node, and UpdateMainView re-raises the selection event with the new data.
    ''' </summary>
    Public Sub UpdateTreeViewNode(ByVal p As PlayerObj)
        Dim node As TreeNode
        Dim subnode As Object

        For Each node In TreeView1.Nodes
            For Each subnode In node.Nodes
                If p.MACAddress = CType(subnode.Tag, PlayerObj).MACAddress Then
                    subnode.Text = p.ToString(My.Settings.PlayerNameFormat)
                    subnode.Tag = p
                    Exit For
                End If
            Next
        Next
        ' 2010-08-16 adding treeview sort
        TreeView1.Sort()

        UpdateMainView()
    End Sub

    ''' <summary>
    ''' Matches the player by IP address, not MAC, and only under "Media Players". Exit For follows
    ''' the Remove at once, so the loop never moves on over the changed collection. The status entry
    ''' is then dropped by MAC.
    ''' </summary>
    Public Sub DeleteFromTreeView(ByVal p As PlayerObj)
        For Each node As TreeNode In TreeView1.Nodes
            If node.Text = "Media Players" Then
                Dim subnode As Object
                For Each subnode In node.Nodes
                    Dim tag As PlayerObj = subnode.Tag
                    If p.IPAddress = tag.IPAddress Then
                        node.Nodes.Remove(subnode)
                        Exit For
                    End If
                Next
            End If
        Next

        Dim sdc As PlayerStatusObj = PlayerStatusObj.Instance
        sdc.DeletePlayer(p.MACAddress)
        ' sort treeview
        TreeView1.Sort()

        UpdateMainView()
    End Sub

    ''' <summary>
    ''' Rebuilds the player nodes from PlayerDataObj: clears the children of every top-level node,
    ''' then adds one node per player under "Media Players" with the shared context menu and the
    ''' no-communication icon 11. Every icon therefore shows no communication until the next idle
    ''' update for that player, and callers such as RunPlayerSearch call SelectTreeNode afterwards
    ''' to restore a selection.
    ''' </summary>
    Public Sub PopulateTreeView()
        Dim node As TreeNode
        Dim p As PlayerObj
        Dim newnode As TreeNode

        ' Remove all
        For Each node In TreeView1.Nodes
            node.Nodes.Clear()
        Next

        Dim PDataObj As PlayerDataObj = PlayerDataObj.Instance
        Dim plist As List(Of PlayerObj) = PDataObj.GetPlayerObjList

        For Each node In TreeView1.Nodes
            If node.Text = "Media Players" Then

                ' Add back..
                For Each p In plist
                    newnode = node.Nodes.Add(p.ToString(My.Settings.PlayerNameFormat))
                    newnode.Tag = p
                    newnode.ContextMenuStrip = Me.ContextMenuStrip2
                    newnode.ImageIndex = 11
                    newnode.SelectedImageIndex = 11

                Next
            End If
        Next
        ' 2010-08-16 adding treeview sort
        TreeView1.Sort()

        UpdateMainView()
    End Sub

    ''' <summary>
    ''' Tells listeners which player is selected. Only the first selected node under "Media Players"
    ''' counts, and selecting a player also makes it the idle loop's hot player; with no selection
    ''' the event carries enabled False and "..." placeholders.
    ''' </summary>
    Public Sub UpdateMainView()
        ' Update the player data IF enabled.
        Dim anySel As Boolean = False
        For Each node As TreeNode In TreeView1.Nodes
            If node.Text = "Media Players" Then
                For Each subnode As TreeNode In node.Nodes
                    If subnode.IsSelected Then
                        Dim p As PlayerObj = subnode.Tag
                        anySel = True
                        RaiseEvent SelectedPlayerChanged(True, p.MACAddress, p.IPAddress, p.PlayerName)
                        TNETLoader.SetIdleHotPlayer(p.IPAddress)
                        Exit For
                    End If
                Next
            End If
        Next

        If Not anySel Then
            RaiseEvent SelectedPlayerChanged(False, "", "...", "...")
        End If

    End Sub

    ''' <summary>
    ''' The port box is seeded from settings and written back only on OK; both tool paths are then
    ''' re-read from settings so PreviewManager uses the current ones.
    ''' </summary>
    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        ' Ok, set port and set other stuff

        DialogSetup.txtPort.Text = My.Settings.httpServerPort

        DialogSetup.ShowDialog()

        If DialogSetup.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' Save new data
            My.Settings.httpServerPort = DialogSetup.txtPort.Text
            My.Settings.Save()

            PreviewManager.Instance.FFmpegPath = FFmpegPath()
            PreviewManager.Instance.MPlayerPath = MPlayerPath()
        End If
    End Sub

    ''' <summary>
    ''' Checks and selects the first player node whose tagged MAC equals MACAddress, then focuses
    ''' the tree; with no match the selection is left as it was.
    ''' </summary>
    Public Sub SelectTreeNode(ByVal MACAddress As String)
        For Each node As TreeNode In TreeView1.Nodes
            If node.Text = "Media Players" Then
                For Each subnode As TreeNode In node.Nodes
                    Dim p As PlayerObj = subnode.Tag
                    If p.MACAddress = MACAddress Then
                        subnode.Checked = True
                        TreeView1.SelectedNode = subnode
                        Exit For
                    End If
                Next
            End If
        Next
        TreeView1.Focus()
    End Sub

    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
    End Sub

    ''' <summary>
    ''' The IP box holds "..." when no player is selected; that marker is turned into an empty
    ''' string before presetting the dialog.
    ''' </summary>
    Public Sub DoTNET300Configure()
        ' Set the correct player based on the current player name
        If m_UCPlayerMain.txtIPAddress.Text <> "..." Then
            DialogSetVideoOutput.PresetSinglePlayer(m_UCPlayerMain.txtIPAddress.Text)
        Else
            DialogSetVideoOutput.PresetSinglePlayer("")
        End If
        DialogSetVideoOutput.ShowDialog()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' False after the first FormClosing, so the close issued by CloseMeForReal goes through.
    ''' </summary>
    Private firstCloseAttempt As Boolean = True
    ''' <summary>
    ''' Two-phase close: the first request is cancelled, the window hidden and TNETLoader.Close
    ''' asked to call CloseMeForReal when it is done; that second Close finds the flag cleared and
    ''' lets the form close. Window geometry is saved during the first phase.
    ''' </summary>
    Private Sub Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If firstCloseAttempt Then
            firstCloseAttempt = False

            e.Cancel = True


            ' Hide the window (just look closed)
            Me.Hide()


            ' try to tell the tnetloader we are closing..
            Me.TNETLoader.Close(AddressOf CloseMeForReal)

            ' store the size of the windows
            My.Settings.MyState = Me.WindowState
            ' When maximized or minimized, Size and Location describe that state, so RestoreBounds
            ' is saved instead and the window reopens at its normal size.
            If Me.WindowState = FormWindowState.Normal Then
                My.Settings.MySize = Me.Size
                My.Settings.MyLoc = Me.Location
            Else
                My.Settings.MySize = Me.RestoreBounds.Size
                My.Settings.MyLoc = Me.RestoreBounds.Location
            End If
            My.Settings.MySplitterDistance = m_UCPlayerMain.SplitContainer1.SplitterDistance

            My.Settings.Save()

        End If
    End Sub

    ''' <summary>
    ''' Opens the player selector preset to the active MAC, then refreshes the selection event
    ''' whatever the dialog returns.
    ''' </summary>
    Private Sub LoadAllPlayersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadAllPlayersToolStripMenuItem.Click
        ' select active MAC Address
        DialogSelectPlayer.PresetSelectedPlayer(ActiveMACAddress)
        DialogSelectPlayer.ShowDialog()
        UpdateMainView()
    End Sub

    ''' <summary>
    ''' Deletes the right-clicked player: with no selection, or with a group node that has no
    ''' PlayerObj Tag, it falls back to the node last clicked in the player panel. Data, tree and
    ''' status are removed in that order, and the idle loop restarts without the player.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Dim p As PlayerObj

        If IsNothing(TreeView1.SelectedNode) Then
            p = m_UCPlayerMain.LastClickedNode.Tag
        Else
            If IsNothing(TreeView1.SelectedNode.Tag) Then
                p = m_UCPlayerMain.LastClickedNode.Tag
            Else
                p = TreeView1.SelectedNode.Tag
            End If
        End If

        PDataObj.DeletePlayer(p.MACAddress)
        DeleteFromTreeView(p)
        ReloadIdleStatusMonitor()

    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        OpenPlayerEditor()

    End Sub

    ''' <summary>
    ''' Makes the right-clicked node the selection as the menu opens, so menu actions that read
    ''' SelectedNode act on it.
    ''' </summary>
    Private Sub ContextMenuStrip2_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuStrip2.Opened
        TreeView1.SelectedNode = m_UCPlayerMain.LastClickedNode
        UpdateMainView()
    End Sub

    Private Sub EditorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogTemplateOptions.ShowDialog()
    End Sub

    ''' <summary>
    ''' Checks and selects the first child under "Media Players", if there is one, and focuses the
    ''' tree.
    ''' </summary>
    Private Sub SelectFirstTreeNode()
        For Each node As TreeNode In TreeView1.Nodes
            If node.Text = "Media Players" Then
                For Each subnode As TreeNode In node.Nodes
                    subnode.Checked = True
                    TreeView1.SelectedNode = subnode
                    Exit For
                Next
            End If
        Next
        TreeView1.Focus()
    End Sub

    ''' <summary>
    ''' Sets the same icon, selected and unselected, on every player node.
    ''' </summary>
    Private Sub SetAllNodeImages(ByVal imgIndex As Integer)
        Dim node As Object
        Dim subnode As TreeNode

        For Each node In TreeView1.Nodes
            If node.Text = "Media Players" Then
                For Each subnode In node.Nodes
                    subnode.ImageIndex = imgIndex
                    subnode.SelectedImageIndex = imgIndex
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the icon on every player node with this MAC; there is no early exit, so duplicate nodes
    ''' all change.
    ''' </summary>
    Private Sub SetNodeImage(ByVal macAddr As String, ByVal imgIndex As Integer)
        Dim node As Object
        Dim subnode As TreeNode

        For Each node In TreeView1.Nodes
            If node.Text = "Media Players" Then
                For Each subnode In node.Nodes
                    If CType(subnode.Tag, PlayerObj).MACAddress = macAddr Then
                        subnode.ImageIndex = imgIndex
                        subnode.SelectedImageIndex = imgIndex

                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Restarts the idle loop with the current player list and the player panel's IP as hot player;
    ''' add, delete and search paths call it so the loop polls the updated list.
    ''' </summary>
    Public Sub ReloadIdleStatusMonitor()
        Dim l As TNETLoader = Me.TNETLoader
        l.SetIdleLoopStatusHandler(AddressOf IdleStatusUpdate)


        Dim PDataObj As PlayerDataObj = PlayerDataObj.Instance
        Dim plist As List(Of PlayerObj) = PDataObj.GetPlayerObjList
        mIdleLoopData.players = plist
        mIdleLoopData.hotPlayerIP = m_UCPlayerMain.txtIPAddress.Text


        l.PerformAction("START_IDLE_LOOP", mIdleLoopData)
    End Sub

    ''' <summary>
    ''' Sends only the hot-player IP to the loader, without restarting the loop.
    ''' </summary>
    Public Sub SetHotPlayer(ByVal hotip As String)
        Dim l As TNETLoader = Me.TNETLoader
        l.PerformAction("SET_HOT_PLAYER", hotip)
    End Sub


    ''' <summary>
    ''' Loader callback: only ETIdleStatus events are handled. Video on maps to icon 13, video off
    ''' to 18 and any other state to 11, matching TreeNodeImgIndex; SetPlayerState moves the work to
    ''' the UI thread.
    ''' </summary>
    Private Sub IdleStatusUpdate(ByVal eo As TNETLoader.TLEventObj)
        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETIdleStatus

                Dim ISTAT As TNETLoader.IdleStatus = eo.EventTypeData
                If ISTAT.PlayerState = TNETLoader.TLPlayerState.PSVideoOn Then
                    SetPlayerState(eo.PlayerMACAddress, 13, ISTAT) ' video on
                ElseIf ISTAT.PlayerState = TNETLoader.TLPlayerState.PSVideoOff Then
                    SetPlayerState(eo.PlayerMACAddress, 18, ISTAT) ' video off
                Else
                    SetPlayerState(eo.PlayerMACAddress, 11, ISTAT) ' nocomm

                End If
        End Select

    End Sub

    ''' <summary>
    ''' The first parameter is named IP but receives the MAC address passed on by SetPlayerState.
    ''' </summary>
    Private Delegate Sub SetPlayerStateDelagate(ByVal IP As String, ByVal imgIndex As Integer, ByVal ISTATUS As TNETLoader.IdleStatus)
    ''' <summary>
    ''' Re-invokes itself through Invoke when called from the loader's thread, then updates the tree
    ''' icon, the PlayerStatusObj entry and, for the active player only, the status labels.
    ''' </summary>
    Private Sub SetPlayerState(ByVal macAddr As String, ByVal imgIndex As Integer, ByVal ISTAT As TNETLoader.IdleStatus)
        If Me.InvokeRequired Then
            Me.Invoke(New SetPlayerStateDelagate(AddressOf SetPlayerState), macAddr, imgIndex, ISTAT)
        Else
            SetNodeImage(macAddr, imgIndex)

            Dim sdc As PlayerStatusObj = PlayerStatusObj.Instance
            Dim si As New PlayerStatusObj.StatusItem
            ' Both stay "?" when the state is neither video on nor video off, which is how the
            ' no-communication case shows.
            Dim video As String = "?"
            Dim template As String = "?"
            If ISTAT.PlayerState = TNETLoader.TLPlayerState.PSVideoOn OrElse ISTAT.PlayerState = TNETLoader.TLPlayerState.PSVideoOff Then
                If ISTAT.BrowserPlaying Then
                    ' The template shown is the raw browser URL unless it maps to a known layout.
                    ' Example: if FromWebSafeName gives "Lobby.html", IndexOf returns 5 and Remove
                    ' leaves "Lobby"; if Lobby is a primary key in the template table the label
                    ' shows "Lobby", otherwise it keeps the URL.
                    template = ISTAT.BrowserURL
                    Dim template_tmp As String = ""
                    template_tmp = WebsiteUtil.FromWebSafeName(template)
                    Dim indexval As Integer = template_tmp.IndexOf(".html")
                    ' indexval > 0 skips both a missing ".html" (-1) and one at position 0, which
                    ' would leave an empty name.
                    If indexval > 0 Then
                        template_tmp = template_tmp.Remove(indexval)
                        If Not IsNothing(DataManager.DataTableTemplateInfo.Table.Rows.Find(template_tmp)) Then
                            template = template_tmp
                        End If
                    End If
                Else
                    ' When nothing is playing the text becomes <idle>, distinct from "?" for no
                    ' data.
                    template = "<idle>"
                End If

                If ISTAT.VideoPlaying Then
                    video = ISTAT.VideoFile
                Else
                    video = "<idle>"
                End If
            End If
            si.template = template
            si.video = video
            ' Schedule fields are copied only when non-empty, so an empty report leaves the
            ' StatusItem's initial values in place.
            If (ISTAT.Schedule.Length <> 0) Then
                si.schedule = ISTAT.Schedule
            End If
            If (ISTAT.SchedulePL.Length <> 0) Then
                si.schedule_pl = ISTAT.SchedulePL
            End If
            If (ISTAT.ScheduleLayout.Length <> 0) Then
                si.schedule_layout = ISTAT.ScheduleLayout
            End If
            ' Stored for every player, whether or not it is the active one.
            sdc.SetCurrent(macAddr, si)
            ' 2010-11-29 update current template

            If m_UCPlayerMain.ActiveMACAddress = macAddr Then
                ' Each label is assigned only when its text differs.
                If m_UCPlayerMain.lblCurrentTemplate.Text <> template Then
                    m_UCPlayerMain.lblCurrentTemplate.Text = template
                End If
                If m_UCPlayerMain.lblCurrentVideo.Text <> video Then
                    m_UCPlayerMain.lblCurrentVideo.Text = video
                End If
                If m_UCPlayerMain.lblCurrentSchedule.Text <> si.schedule Then
                    m_UCPlayerMain.lblCurrentSchedule.Text = si.schedule
                End If
                If m_UCPlayerMain.lblCurrentSchedulePL.Text <> si.schedule_pl Then
                    m_UCPlayerMain.lblCurrentSchedulePL.Text = si.schedule_pl
                End If
                If m_UCPlayerMain.lblCurrentScheduleLayout.Text <> si.schedule_layout Then
                    m_UCPlayerMain.lblCurrentScheduleLayout.Text = si.schedule_layout
                End If
            End If
        End If
    End Sub

    Private Sub MonitorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogMonitor.Show()
    End Sub

    ''' <summary>
    ''' Edits the selected player; group nodes have no Tag and are rejected with a message. The
    ''' player is then reselected by MAC and the tree focused.
    ''' </summary>
    Private Sub EditNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditNameToolStripMenuItem.Click
        If IsNothing(TreeView1.SelectedNode) OrElse IsNothing(TreeView1.SelectedNode.Tag) Then
            MsgBox.Show(Me, "Please select a player", "Player Edit")
        Else
            Dim player As PlayerObj = TreeView1.SelectedNode.Tag
            DialogEditPlayer.EditPlayer(player)
            SelectTreeNode(player.MACAddress)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the context-menu delete, this one asks for confirmation and has no LastClickedNode
    ''' fallback.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem1.Click
        If IsNothing(TreeView1.SelectedNode) OrElse IsNothing(TreeView1.SelectedNode.Tag) Then
            MsgBox.Show(Me, "Please select a player", "Player Delete")
        Else
            Dim dr As DialogResult
            Dim player As PlayerObj = TreeView1.SelectedNode.Tag
            dr = MsgBox.Show(Me, "Delete player " & player.PlayerName & ", " & player.IPAddress & "?", "Player Delete", System.Windows.Forms.MessageBoxButtons.YesNo)
            If dr = System.Windows.Forms.DialogResult.Yes Then
                PDataObj.DeletePlayer(player.MACAddress)
                DeleteFromTreeView(player)
                ReloadIdleStatusMonitor()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds one status entry per stored player; Form1_Load calls it once, and later additions call
    ''' AddPlayer on PlayerStatusObj directly.
    ''' </summary>
    Private Sub InitializePlayerStatus()
        Dim PDataObj As PlayerDataObj = PlayerDataObj.Instance
        Dim plist As List(Of PlayerObj) = PDataObj.GetPlayerObjList
        Dim p As PlayerObj

        Dim sdc As PlayerStatusObj = PlayerStatusObj.Instance


        For Each p In plist
            sdc.AddPlayer(p.MACAddress)
        Next
    End Sub

    Private Delegate Sub UpdateLastLoadedPlayListDelegate(ByVal p As PlayerObj)
    ''' <summary>
    ''' Callable from any thread: off the UI thread it re-invokes itself. It stores p's playlist
    ''' under its MAC and then refreshes the selection event.
    ''' </summary>
    Public Sub UpdateLastLoadedPlayList(ByVal p As PlayerObj)
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateLastLoadedPlayListDelegate(AddressOf UpdateLastLoadedPlayList), p)
        Else

            ' Update the playlist in the database
            Dim PDataObj As PlayerDataObj = PlayerDataObj.Instance
            PDataObj.SetPlayList(p.MACAddress, p.PlayList, True)

            UpdateMainView()
        End If
    End Sub


    Private Delegate Sub UpdateLastLoadedLayoutDelegate(ByVal p As PlayerObj)
    ''' <summary>
    ''' Records Template.CanvasName when p has a template enabled, otherwise the fixed text
    ''' "Fullscreen (no layout)", then refreshes the selection event; it marshals to the UI thread
    ''' like UpdateLastLoadedPlayList.
    ''' </summary>
    Public Sub UpdateLastLoadedLayout(ByVal p As PlayerObj)
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateLastLoadedLayoutDelegate(AddressOf UpdateLastLoadedLayout), p)
        Else

            Dim PDataObj As PlayerDataObj = PlayerDataObj.Instance
            If p.TemplateEnabled Then
                PDataObj.SetLoadedLayout(p.MACAddress, p.Template.CanvasName)
            Else
                PDataObj.SetLoadedLayout(p.MACAddress, "Fullscreen (no layout)")
            End If
            UpdateMainView()
        End If
    End Sub

    Private Sub SetResolutionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetResolutionToolStripMenuItem.Click
        DoTNET300Configure()
    End Sub

    Private Sub DeleteAllPlayersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAllPlayersToolStripMenuItem.Click
        DeleteAllPlayersCommon()
    End Sub

    ''' <summary>
    ''' After confirmation, clears all players, rebuilds the tree and restarts the idle loop with
    ''' the now empty list.
    ''' </summary>
    Private Sub DeleteAllPlayersCommon()
        Dim dr As DialogResult
        dr = MsgBox.Show(Me, "Are you sure you want to delete all players?", "", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation)
        If dr = System.Windows.Forms.DialogResult.Yes Then

            Dim PDataObj As PlayerDataObj = PlayerDataObj.Instance

            PDataObj.DeleteAllPlayers()
            PopulateTreeView()
            ReloadIdleStatusMonitor()
        End If

    End Sub

    ''' <summary>
    ''' PlayerLimit is reset to 1 and both menu items re-enabled before the level is applied. Level
    ''' 0 keeps the limit at 1; level 1 also disables search and load-all; level 2 sets 25 and level
    ''' 3 sets 255, both hiding the default-setup item. Any other level keeps the limit at 1 and
    ''' leaves that item's visibility unchanged.
    ''' </summary>
    Private Sub SetDSLevel(ByVal lvl As Integer)
        PlayerSearchToolStripMenuItem.Enabled = True
        LoadAllPlayersToolStripMenuItem.Enabled = True
        PlayerLimit = 1

        Select Case lvl
            Case 0
                DefaultSetupToolStripMenuItem.Visible = True
            Case 1
                DefaultSetupToolStripMenuItem.Visible = True
                PlayerSearchToolStripMenuItem.Enabled = False
                LoadAllPlayersToolStripMenuItem.Enabled = False
            Case 2
                DefaultSetupToolStripMenuItem.Visible = False
                PlayerLimit = 25
            Case 3
                DefaultSetupToolStripMenuItem.Visible = False
                PlayerLimit = 255
        End Select
    End Sub

    Private Sub DefaultSetup()
        SetDSLevel(3)

    End Sub

    Private Sub DefaultSetupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultSetupToolStripMenuItem.Click
        DefaultSetup()
    End Sub


    ''' <summary>
    ''' True, with a message, when the stored player count is at or above PlayerLimit; for example,
    ''' with a limit of 25 and 25 players, adding is refused. The register hint appears only when
    ''' the limit is 1.
    ''' </summary>
    Public Function PlayerLimitReached() As Boolean
        Dim PDataObj As PlayerDataObj = PlayerDataObj.Instance
        Dim plCount As Integer = PDataObj.GetPlayerCount()

        If plCount >= PlayerLimit Then
            If PlayerLimit = 1 Then
                MsgBox.Show(Me, "You have reached the player limit of " & PlayerLimit & ". Please register to increase limit.")
            Else
                MsgBox.Show(Me, "You have reached the player limit of " & PlayerLimit)
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub FormatFlashCardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Set the correct player based on the current player name
        If m_UCPlayerMain.txtIPAddress.Text <> "..." Then
            DialogFormatFlashCard.SelectedPlayerIP = m_UCPlayerMain.txtIPAddress.Text
        Else
            DialogFormatFlashCard.SelectedPlayerIP = ""
        End If

        DialogFormatFlashCard.ShowDialog()
    End Sub


    ''' <summary>
    ''' Only the firmware upgrade item depends on optionCode, which must match exactly; the other
    ''' four items are made visible for any code.
    ''' </summary>
    Private Sub SetCELabsOnlyItems(ByVal optionCode As String)
        ' WATCHING: Firmware upgrade is a manual task that should be done as little as possible.  The drop down
        ' option has been removed to avoid confusion.
        If (optionCode = "65CE1") Then
            FirmwareUpgradeToolStripMenuItem.Visible = True
        Else
            FirmwareUpgradeToolStripMenuItem.Visible = False
        End If

        LoadApplicationToolStripMenuItem1.Visible = True
        IdentifyScreenToolStripMenuItem.Visible = True

        ButtonSetupToolStripMenuItem.Visible = True

        FormatFlashCardToolStripMenuItem.Visible = True

    End Sub

    Private Sub InformationScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' This will set the information on the information screen
        DialogInfoScreen.PresetSelectedPlayer(ActiveMACAddress)

        DialogInfoScreen.ShowDialog()
    End Sub
#Region "Toolbar management"
    Private Sub ToolStripBtnPlayers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnPlayers.Click
        PanelSwitcher(m_UCPlayerMain)

    End Sub
    Private Sub ToolStripBtnVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnVideo.Click
        PanelSwitcher(m_UCVideoPanel)
    End Sub

    Private Sub ToolStripBtnPlaylists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnPlaylists.Click
        PanelSwitcher(m_UCPlaylistPanel)
    End Sub

    Private Sub ToolStripBtnTemplates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnTemplates.Click
        PanelSwitcher(m_UCTemplatePanel)
    End Sub

    Private Sub ToolStripBtnImages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnImages.Click
        PanelSwitcher(m_UCImagePanel)

    End Sub

    Private Sub ToolStripBtnChannels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnChannels.Click
        PanelSwitcher(m_UCChannelPanel)
    End Sub

    ''' <summary>
    ''' Links a panel to its toolbar button so PanelSwitcher can highlight the button of the visible
    ''' panel.
    ''' </summary>
    Public Class PanelTag
        Public btn As ToolStripButton
        Public Sub New(ByVal tsbtn As ToolStripButton)
            btn = tsbtn

        End Sub
    End Class

    ''' <summary>
    ''' Shows ctrl and hides every other control in MainPanel, giving the matching button the
    ''' lighter back colour and the rest the normal one. Each control must carry a PanelTag in its
    ''' Tag.
    ''' </summary>
    Private Sub PanelSwitcher(ByVal ctrl As Control)
        For Each c As Control In MainPanel.Controls
            If (c Is ctrl) Then
                c.Visible = True
                Dim tag As PanelTag = CType(c.Tag, PanelTag)
                tag.btn.BackColor = SystemColors.ControlLightLight
            Else
                c.Visible = False
                Dim tag As PanelTag = CType(c.Tag, PanelTag)
                tag.btn.BackColor = SystemColors.Control
            End If
        Next
    End Sub
#End Region
    ''' <summary>
    ''' Same parent folder as the database, so previews are found again after the version folder of
    ''' UserAppDataPath changes.
    ''' </summary>
    Private Function GetPreviewDir() As String
        Return IO.Path.GetDirectoryName(Application.UserAppDataPath) & "/previews"
    End Function

    ''' <summary>
    ''' Deletion is done by a playlist editor instance created only to call DeletePLRows; the
    ''' refresh and the event happen only when it reports success.
    ''' </summary>
    Public Sub PlaylistDeleteRows(ByVal dgv As DGVPlaylists, ByVal lst As List(Of DataGridViewRow))
        Dim pe As New DialogPlayListEditor2(Me.DataManager)
        If pe.DeletePLRows(dgv, lst) Then
            UpdateMainView()
            RaiseEvent PlaylistInfoTableChanged()
        End If

    End Sub

    ''' <summary>
    ''' The dialog is disposed as soon as ShowDialog returns, and only OK refreshes the selection
    ''' and raises PlaylistInfoTableChanged.
    ''' </summary>
    Public Sub PlaylistEditRow(ByVal dr As DataRow)
        Dim pe As New DialogPlayListEditor2(Me.DataManager, dr)
        Dim dlgRes As DialogResult = pe.ShowDialog()
        pe.Dispose()
        If (dlgRes = Windows.Forms.DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent PlaylistInfoTableChanged()
        End If

    End Sub

    Public Sub PlaylistNewRow()
        ' always leads to new row
        Dim pe As New DialogPlayListEditor2(Me.DataManager)
        Dim dlgRes As DialogResult = pe.ShowDialog()
        pe.Dispose()
        If (dlgRes = Windows.Forms.DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent PlaylistInfoTableChanged()
        End If
    End Sub

    ''' <summary>
    ''' The shared ShowMakeCopy creates the copy, and its result is handled like an edit.
    ''' </summary>
    Public Sub PlaylistCopyRow(ByVal dr As DataRow)
        Dim dlgRes As DialogResult = DialogPlayListEditor2.ShowMakeCopy(Me.DataManager, dr)
        If (dlgRes = Windows.Forms.DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent PlaylistInfoTableChanged()
        End If
    End Sub
    Public Sub TemplateDeleteRows(ByVal dgv As DGVTemplates, ByVal lst As List(Of DataGridViewRow))
        Dim pe As DialogLayoutEditor = New DialogLayoutEditor(Me.DataManager)
        If pe.DeleteTemplateRows(dgv, lst) Then
            UpdateMainView()
            RaiseEvent TemplateInfoTableChanged()
        End If
    End Sub

    Public Sub TemplateEditRow(ByVal dr As DataRow)
        Dim pe As DialogLayoutEditor = New DialogLayoutEditor(Me.DataManager, dr)
        Dim dlgRes As DialogResult = pe.ShowDialog()
        pe.Dispose()
        If (dlgRes = Windows.Forms.DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent TemplateInfoTableChanged()
        End If
    End Sub

    ''' <summary>
    ''' Two-step wizard loop: Cancel at either step ends the method with nothing created; Retry from
    ''' the panel assignment step means back and restarts at layout selection; any other result
    ''' leaves the loop. The editor then opens on lcanvas as it stands after RunDialog.
    ''' </summary>
    Public Sub TemplateNewRow()
        Dim done As Boolean = False

        ' always leads to new row
        Dim pe As DialogLayoutEditor
        Dim dlgRes As DialogResult
        Dim templatePos As Integer = -1
        Dim lcanvas As LayoutCanvas = Nothing
        Do
            dlgRes = DialogSelectLayout.ShowDialog()
            ' Cancels cause a complete stop.
            If (dlgRes = Windows.Forms.DialogResult.Cancel) Then
                Return
            End If

            ' OK gets out of the loop
            Dim back As Boolean = False
            dlgRes = DialogTemplateAssignPanels.RunDialog(DialogSelectLayout.SelectedLayoutCanvas(), lcanvas, False)
            If (dlgRes = Windows.Forms.DialogResult.Cancel) Then
                Return
            ElseIf (dlgRes = Windows.Forms.DialogResult.Retry) Then
                ' must have hit back, so start over
            Else
                done = True
            End If
        Loop Until done

        pe = New DialogLayoutEditor(Me.DataManager, lcanvas)
        dlgRes = pe.ShowDialog()
        pe.Dispose()
        If (dlgRes = Windows.Forms.DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent TemplateInfoTableChanged()
        End If

    End Sub


    Public Sub TemplateCopyRow(ByVal dr As DataRow)
        ' copy of a template begins the same way - create a new row
        Dim dlgRes As DialogResult = DialogLayoutEditor.ShowMakeCopy(Me.DataManager, dr)
        If (dlgRes = Windows.Forms.DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent TemplateInfoTableChanged()
        End If
    End Sub

    ''' <summary>
    ''' Builds the commander with a Nothing SNMP library and fixed settings. snmp_version is forced
    ''' to 2 just before use, so only the v2c branch runs, with community "public"; the timeouts and
    ''' zero retries are set before Initialize loads from the MIBDL folder under the start-up path.
    ''' </summary>
    Private Sub InitializeMP400ACommander()
        Dim [lib] As PlayerMP400Av2.MP400ACommander.SNMPLib

        Dim snmp_version As Integer = 2

        Dim communityname As String = "public"
        Dim username As String = "tnet300"
        Dim password As String = "<snmp-v3-password>"
        Dim timeout As Integer = 8000
        Dim retries As Integer = 0

        ' Set snmp lib 0/default for lextm
        [lib] = Nothing

        ' Let the vmware servers to always use the compatible SNMP v2
        snmp_version = 2

        mPC = New PlayerMP400Av2.MP400ACommander([lib])

        If snmp_version = 2 Then

            mPC.SNMP.SetSNMPV2C(communityname)
            mPC.SNMP.ReceiveTimeOut = timeout
            mPC.SNMP.SendTimeOut = timeout
            mPC.SNMP.MaxRetries = retries
        ElseIf snmp_version = 3 Then

            mPC.SNMP.SetSNMPV3(username, password)
            mPC.SNMP.ReceiveTimeOut = timeout
            mPC.SNMP.SendTimeOut = timeout
            mPC.SNMP.MaxRetries = retries

        End If

        mPC.Initialize(Application.StartupPath & "/MIBDL")
    End Sub

    Private Sub PlayerSearchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayerSearchToolStripMenuItem.Click
        RunPlayerSearch()
    End Sub

    ' This function is called when the TNET loader is closed.
    Private Delegate Sub CloseMeForRealDelagate()
    ''' <summary>
    ''' Callback from TNETLoader.Close. It may come from another thread, so it re-invokes itself;
    ''' Close then re-enters Main_FormClosing with firstCloseAttempt already False, and the form
    ''' closes.
    ''' </summary>
    Private Sub CloseMeForReal()
        If Me.InvokeRequired Then
            Me.Invoke(New CloseMeForRealDelagate(AddressOf CloseMeForReal))
        Else
            ' Do the actual close now.
            Me.Close()
        End If


    End Sub

    ''' <summary>
    ''' Returns "&lt;unnamed&gt; - " plus the MAC without its first two characters; for example,
    ''' "aabbccddeeff" gives "&lt;unnamed&gt; - bbccddeeff". A MAC shorter than two characters makes
    ''' Substring throw.
    ''' </summary>
    Public Shared Function MakePlayerNameFromMAC(ByVal MacAddr As String) As String
        Dim plyr_ver As String = "0016e8"
        Dim plyr_hw As String = "0050c2"
        Dim plyr_txt As String = "?"
        If (MacAddr.StartsWith(plyr_ver)) Then
            plyr_txt = "MP500"
        ElseIf (MacAddr.StartsWith(plyr_hw)) Then
            plyr_txt = "MP400A"
        End If
        Return "<unnamed> - " & MacAddr.Substring(2)
    End Function
    ''' <summary>
    ''' Inserts a dash before every character at an even index other than 0, then upper-cases the
    ''' result: "aabbccddeeff" becomes "AA-BB-CC-DD-EE-FF". An empty string returns empty, and an
    ''' odd length leaves one character after the last dash, as "abc" gives "AB-C".
    ''' </summary>
    Public Shared Function MakeFriendlyMAC(ByVal MacAddr As String) As String
        Dim res As String = ""
        Dim i As Integer = 0

        For Each c As Char In MacAddr
            If (i <> 0) Then
                If (i Mod 2 = 0) Then
                    res &= "-"
                End If
            End If
            res &= c
            i += 1
        Next
        Return res.ToUpper()
    End Function
    ''' <summary>
    ''' The Tag is Nothing for a group node, and p stays Nothing with no selection, so the dialog
    ''' can receive a Nothing player.
    ''' </summary>
    Private Sub ButtonSetupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetupToolStripMenuItem.Click
        ' Determine which player.
        Dim p As PlayerObj = Nothing
        If Not IsNothing(TreeView1.SelectedNode) Then
            p = TreeView1.SelectedNode.Tag
        End If
        Dialog6ButtonCfg2.Player = p

        Dialog6ButtonCfg2.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs the scan dialog and applies its lists. IP-change warnings are handled first, even when
    ''' the dialog was cancelled; new and missing players are then handled only when enabled in
    ''' settings. New players are named by MakePlayerNameFromMAC and skipped when the MAC already
    ''' exists; the tree is rebuilt and the last added player selected.
    ''' </summary>
    Private Sub RunPlayerSearch()
        Dim res As DialogResult = DialogPlayerScan.ShowDialog()

        ' The Count is used as a condition, so any non-zero count counts as True.
        If DialogPlayerScan.UpdateWarningList.Count Then
            Dim pdo As PlayerDataObj = PlayerDataObj.Instance

            Dim errMsg As String = ""
            For Each p As DialogPlayerScan.UpdatedPlayer In DialogPlayerScan.UpdateWarningList
                errMsg &= p.PlayerName & " : IP changed from " & p.oldIPAddress & " to " & p.newIPAddress & vbCrLf
                UpdateTreeViewNode(pdo.GetPlayerObj(p.MACAddress))
            Next

            MsgBox.Show(Me, errMsg)
        End If

        If res = System.Windows.Forms.DialogResult.Cancel Then
            Return
        End If

        If DialogPlayerScan.NewPlayerList.Count <> 0 AndAlso My.Settings.ScanAddNew Then
            Dim selectMAC As String = ""
            For Each p As DialogPlayerScan.ScannedPlayer In DialogPlayerScan.NewPlayerList
                ' Checked before each addition, so a scan of ten new players with room for three
                ' adds three, then shows the limit message and stops.
                If PlayerLimitReached() Then
                    Exit For
                End If
                Dim PDataObj As PlayerDataObj = PlayerDataObj.Instance
                Dim pname As String = MakePlayerNameFromMAC(p.MACAddress)

                If PDataObj.AddPlayer(p.MACAddress, p.IPAddress, pname, PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING) Then
                    selectMAC = p.MACAddress
                End If
            Next
            If selectMAC.Length <> 0 Then
                PopulateTreeView()
                SelectTreeNode(selectMAC)
            End If
        End If

        ' Missing players are listed in one confirmation; on Yes each is removed from data by MAC
        ' and from tree and status through a PlayerObj built only to carry the IP that
        ' DeleteFromTreeView matches on.
        If DialogPlayerScan.PlayerNotFoundList.Count <> 0 AndAlso My.Settings.ScanDeleteMissing Then
            Dim missingText As String = "Delete missing players?" & vbCrLf
            For Each p As DialogPlayerScan.ScannedPlayer In DialogPlayerScan.PlayerNotFoundList
                missingText &= p.PlayerName & vbCrLf
            Next
            Dim dr As DialogResult
            dr = MsgBox.Show(Me, missingText, "Delete Players?", System.Windows.Forms.MessageBoxButtons.YesNo)
            If dr = System.Windows.Forms.DialogResult.Yes Then
                For Each p As DialogPlayerScan.ScannedPlayer In DialogPlayerScan.PlayerNotFoundList
                    PDataObj.DeletePlayer(p.MACAddress)

                    Dim pobj As New PlayerObj
                    pobj.IPAddress = p.IPAddress
                    pobj.PlayerName = p.PlayerName
                    pobj.MACAddress = p.MACAddress

                    DeleteFromTreeView(pobj)
                Next
            End If
        End If

        ' Reached on every path except the early return on Cancel, so the idle loop picks up the
        ' changes.
        ReloadIdleStatusMonitor()
    End Sub

    ''' <summary>
    ''' A non-empty user setting overrides the default under the program files folder.
    ''' </summary>
    Public Shared Function MPlayerPath() As String
        If My.Settings.UserMPlayerPath = "" Then
            Return MPlayerPathDefault()
        Else
            Return My.Settings.UserMPlayerPath
        End If
    End Function

    ''' <summary>
    ''' Joins the folder from GetProgramDir with the relative MPlayerPath setting.
    ''' </summary>
    Public Shared Function MPlayerPathDefault() As String
        Dim instDir As String = GetProgramDir()
        Dim dirb As String = My.Settings.MPlayerPath
        Return instDir + "\" + dirb
    End Function

    ''' <summary>
    ''' An 8-byte IntPtr means a 64-bit process, and PROCESSOR_ARCHITEW6432 is set for a 32-bit
    ''' process on a 64-bit system; either case picks the x86 program files folder, otherwise
    ''' ProgramFiles is used. Returns Nothing when the variable is absent.
    ''' </summary>
    Public Shared Function GetProgramDir() As String
        Dim p As String = ""
        If (8 = IntPtr.Size OrElse Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("PROCESSOR_ARCHITEW6432"))) Then '64 bit
            p = Environment.GetEnvironmentVariable("ProgramFiles(x86)")
        Else ' 32 bit
            p = Environment.GetEnvironmentVariable("ProgramFiles")
        End If
        Return p
    End Function

    ''' <summary>
    ''' Stores an empty override when path equals the default, so MPlayerPath keeps following the
    ''' default; settings are saved only when the stored value changes.
    ''' </summary>
    Public Shared Sub SetMPlayerPath(ByVal path As String)
        If path = MPlayerPathDefault() Then
            If My.Settings.UserMPlayerPath <> "" Then
                My.Settings.UserMPlayerPath = ""
                My.Settings.Save()
            End If
        ElseIf My.Settings.UserMPlayerPath <> path Then
            My.Settings.UserMPlayerPath = path
            My.Settings.Save()
        End If
    End Sub

    Public Shared Function FFmpegPath() As String
        If My.Settings.UserFFmpegPath = "" Then
            Return FFmpegPathDefault()
        Else
            Return My.Settings.UserFFmpegPath

        End If
    End Function


    Public Shared Function FFmpegPathDefault() As String
        Dim d As String = GetProgramDir()
        Dim f As String = My.Settings.FFmpegpath
        Return d & "\" + f
    End Function


    ''' <summary>
    ''' Same rule as SetMPlayerPath, applied to the FFmpeg path.
    ''' </summary>
    Public Shared Sub SetFFmpegPath(ByVal path As String)
        If path = FFmpegPathDefault() Then
            If My.Settings.UserFFmpegPath <> "" Then
                My.Settings.UserFFmpegPath = ""
                My.Settings.Save()
            End If
        ElseIf My.Settings.UserFFmpegPath <> path Then
            My.Settings.UserFFmpegPath = path
            My.Settings.Save()
        End If
    End Sub

    Private Sub PerformDBUpgrade()
    End Sub

    ''' <summary>
    ''' Same target choice as the context-menu delete: the selected player node, or the last clicked
    ''' node when the selection is missing or has no Tag.
    ''' </summary>
    Public Sub OpenPlayerEditor()
        Dim p As PlayerObj
        If IsNothing(TreeView1.SelectedNode) Then
            p = m_UCPlayerMain.LastClickedNode.Tag
        Else
            If IsNothing(TreeView1.SelectedNode.Tag) Then
                p = m_UCPlayerMain.LastClickedNode.Tag
            Else
                p = TreeView1.SelectedNode.Tag
            End If
        End If

        DialogEditPlayer.EditPlayer(p)
        SelectTreeNode(p.MACAddress)
    End Sub

    ''' <summary>
    ''' Channel changes only raise ChannelInfoTableChanged; unlike the playlist, layout and schedule
    ''' handlers, they do not call UpdateMainView.
    ''' </summary>
    Public Sub ChannelDeleteRows(ByVal dgv As DGVChannels, ByVal lst As List(Of DataGridViewRow))
        Dim ce As New DialogChannelEditor(Me.DataManager)
        If ce.DeleteChannelRows(dgv, lst) Then
            RaiseEvent ChannelInfoTableChanged()
        End If

    End Sub

    Public Sub ChannelEditRow(ByVal dr As DataRow)

        Dim ce As New DialogChannelEditor(Me.DataManager, dr)
        Dim dlgRes As DialogResult = ce.ShowDialog()
        ce.Dispose()
        If (dlgRes = Windows.Forms.DialogResult.OK) Then
            RaiseEvent ChannelInfoTableChanged()
        End If

    End Sub

    Public Sub ChannelNewRow()
        ' always leads to new row
        Dim ce As New DialogChannelEditor(Me.DataManager)
        Dim dlgRes As DialogResult = ce.ShowDialog()
        ce.Dispose()
        If (dlgRes = Windows.Forms.DialogResult.OK) Then
            RaiseEvent ChannelInfoTableChanged()
        End If
    End Sub

    ''' <summary>
    ''' PlayerNameFormat codes are set by the View menu handlers here and below: 0 name and IP, 1
    ''' name only, 2 IP only, 3 MAC only, 4 MAC and name. Each change is saved, then applied to the
    ''' tree.
    ''' </summary>
    Private Sub ViewPlayerNameOnlyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewPlayerNameOnlyToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = 1
        My.Settings.Save()
        UpdateTreeViewMode()
    End Sub

    Private Sub ViewPlayerNameAndIPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewPlayerNameAndIPToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = 0
        My.Settings.Save()
        UpdateTreeViewMode()
    End Sub

    Private Sub ViewIPAddressOnlyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewIPAddressOnlyToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = 2
        My.Settings.Save()
        UpdateTreeViewMode()
    End Sub

    ''' <summary>
    ''' An IP box showing "..." becomes an empty IP for the dialog.
    ''' </summary>
    Private Sub SetPlayerTimeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetPlayerTimeToolStripMenuItem.Click
        Dim ip As String = ""
        If m_UCPlayerMain.txtIPAddress.Text <> "..." Then
            ip = m_UCPlayerMain.txtIPAddress.Text
        End If
        DialogSetTime.RunDialog(ip)
    End Sub

    Private Sub BasicControlsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasicControlsToolStripMenuItem.Click
        Dim ip As String = ""
        If m_UCPlayerMain.txtIPAddress.Text <> "..." Then
            ip = m_UCPlayerMain.txtIPAddress.Text
        End If

        DialogBasicControls.ShowBasicControlDialog(ip)
    End Sub

    ' Ctrl+Alt+M opens the maintenance password dialog
    Private Sub Main_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Writes each key press's code and Control flag to the console.
        Console.WriteLine(CInt(e.KeyCode) & ", " & CStr(e.Control))
        ' Only Ctrl+Alt+M is marked handled; every other key passes on.
        If e.KeyCode = Keys.M AndAlso e.Control AndAlso e.Alt Then

            Dim result As DialogResult = DialogMaintenancePassword.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                ' A matching password turns on and saves maintenance mode and shows the firmware
                ' upgrade item at once; the saved setting keeps it on for later starts.
                If DialogMaintenancePassword.tbPassword.Text = "<maintenance-password>" Then
                    My.Settings.MaintenanceMode = True
                    My.Settings.Save()
                    SetCELabsOnlyItems("65CE1")
                    MsgBox.Show(Me, "Maintenance Functions Enabled!")
                Else
                    MsgBox.Show(Me, "Incorrect password")
                End If
            End If
            e.Handled = True
        Else
            e.Handled = False
        End If

    End Sub

    Public Function IsAutoIP() As Boolean
        Return My.Settings.AutoDetect
    End Function

    Public Function UserIP() As String
        Return My.Settings.HTTPServerIP
    End Function

    ' We are changing the name of players, etc, so update the node...
    Private Sub UpdateTreeViewMode()
        ' Re-labels every player node in the current format, then reselects by text. The selected
        ' text is captured after renaming, so it matches the new label; after sorting, the first
        ' node with that text is selected, which can be a different node when two players share a
        ' label.
        Dim PDataObj As PlayerDataObj = PlayerDataObj.Instance
        Dim plist As List(Of PlayerObj) = PDataObj.GetPlayerObjList
        Dim node As TreeNode
        Dim subnode As TreeNode
        Dim p As PlayerObj
        Dim selname As String = ""

        For Each node In TreeView1.Nodes
            If node.IsSelected Then
                selname = node.Text
            End If
            If node.Text = "Media Players" Then
                For Each subnode In node.Nodes
                    p = subnode.Tag
                    If Not IsNothing(p) Then

                        ' update player list names
                        subnode.Text = p.ToString(My.Settings.PlayerNameFormat)
                    End If
                    If subnode.IsSelected Then
                        selname = subnode.Text

                    End If
                Next
            End If
        Next

        ' 2010-08-16 adding treeview sort
        TreeView1.Sort()

        ' highlight item if necessary

        For Each node In TreeView1.Nodes
            If selname = node.Text Then
                TreeView1.SelectedNode = node
                Exit For
            End If
            If node.Text = "Media Players" Then

                For Each subnode In node.Nodes
                    If selname = subnode.Text Then
                        TreeView1.SelectedNode = subnode
                        Exit For
                    End If
                Next
            End If
        Next

        Me.UpdateMainView()

    End Sub

    ''' <summary>
    ''' Clears all five check marks and sets the one matching PlayerNameFormat; a value outside 0 to
    ''' 4 leaves none checked.
    ''' </summary>
    Private Sub ViewToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewToolStripMenuItem.DropDownOpening
        ViewPlayerNameAndIPToolStripMenuItem.Checked = False
        ViewPlayerNameOnlyToolStripMenuItem.Checked = False
        ViewIPAddressOnlyToolStripMenuItem.Checked = False
        PlayerMACOnlyToolStripMenuItem.Checked = False
        PlayerMACAndNameToolStripMenuItem.Checked = False
        Select Case My.Settings.PlayerNameFormat
            Case 0
                ViewPlayerNameAndIPToolStripMenuItem.Checked = True
            Case 1
                ViewPlayerNameOnlyToolStripMenuItem.Checked = True
            Case 2
                ViewIPAddressOnlyToolStripMenuItem.Checked = True
            Case 3
                PlayerMACOnlyToolStripMenuItem.Checked = True
            Case 4
                PlayerMACAndNameToolStripMenuItem.Checked = True
        End Select
    End Sub

    Private Sub PlayerMACOnlyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayerMACOnlyToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = 3
        My.Settings.Save()
        UpdateTreeViewMode()

    End Sub

    Private Sub PlayerMACAndNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayerMACAndNameToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = 4
        My.Settings.Save()
        UpdateTreeViewMode()
    End Sub

    Private Sub TESTRSSToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogRSSFeedMaker.ShowDialog()
    End Sub

    ''' <summary>
    ''' Diagnostic output: network interface text, each IPv4 address with its mask, and the
    ''' CompareSubnet result for one fixed address pair, all shown in a long-message dialog.
    ''' </summary>
    Private Sub VelvovanPCTestToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim res As String = NetworkUtils.ShowNetworkInterfaces()
        Dim iplist As String = vbCrLf & "**************************" & vbCrLf & "IP and MASKS" & vbCrLf

        Dim ips As List(Of Scanner.IPandMask) = Scanner.GetIPV4_IPsAndMasks()

        For Each ipinfo As Scanner.IPandMask In ips
            iplist &= ipinfo.IP.ToString() & ", " & ipinfo.Mask.ToString() & vbCrLf
        Next

        Dim bres As String = ""
        Dim ext As IPAddress = IPAddress.Parse("172.18.0.121")
        Dim int As IPAddress = IPAddress.Parse("172.18.0.150")
        Dim mask As IPAddress = IPAddress.Parse("255.255.255.0")
        bres = NetworkUtils.CompareSubnet(ext, int, mask).ToString()

        DialogLongMessage.SetTitleAndMessage("TEST", res & iplist & " " & bres)

        DialogLongMessage.ShowDialog()

    End Sub

    ''' <summary>
    ''' Lets other windows start the image panel's add-files flow, with themselves as dialog owner.
    ''' </summary>
    Public Sub AddImage(ByVal owner As IWin32Window)
        m_UCImagePanel.ExternalImageAddFiles(owner)
    End Sub

    Private Sub CheckForUpdatesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        DialogCheckForUpdates.ShowDialog()
    End Sub

    Private Sub FirmwareUpgradeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirmwareUpgradeToolStripMenuItem.Click
        DialogFirmwareUpgrade.PresetSelectedPlayer(ActiveMACAddress)

        DialogFirmwareUpgrade.ShowDialog()
    End Sub

    Private Sub FormatFlashCardToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatFlashCardToolStripMenuItem.Click
        ' Set the correct player based on the current player name
        If m_UCPlayerMain.txtIPAddress.Text <> "..." Then
            DialogFormatFlashCard.SelectedPlayerIP = m_UCPlayerMain.txtIPAddress.Text
        Else
            DialogFormatFlashCard.SelectedPlayerIP = ""
        End If

        DialogFormatFlashCard.ShowDialog()
    End Sub

    Private Sub LoadApplicationToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadApplicationToolStripMenuItem1.Click
        Dim selip As String = ""
        ' Set the correct player based on the current player name
        If m_UCPlayerMain.txtIPAddress.Text <> "..." Then
            selip = m_UCPlayerMain.txtIPAddress.Text
        End If

        DialogLoadXAPP.RunDialog(selip)
    End Sub

    Private Sub IdentifyScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IdentifyScreenToolStripMenuItem.Click
        ' This will set the information on the information screen
        DialogInfoScreen.PresetSelectedPlayer(ActiveMACAddress)

        DialogInfoScreen.ShowDialog()
    End Sub

    Private Sub USBFlashDriveLoaderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles USBFlashDriveLoaderToolStripMenuItem.Click
        DialogUSBLoader.ShowDialog()
    End Sub

    Private Delegate Sub CheckUpdateCompleteDelegate(ByVal r As UpdateChecker.UpdateResult)
    ''' <summary>
    ''' Update check callback, re-invoked on the UI thread when needed. A result with an error is
    ''' ignored without a message; only an available update prompts, and OK opens the update dialog.
    ''' </summary>
    Public Sub CheckUpdateComplete(ByVal r As UpdateChecker.UpdateResult)
        If Me.InvokeRequired Then
            Me.Invoke(New CheckUpdateCompleteDelegate(AddressOf CheckUpdateComplete), r)
        Else
            ' handle the result.
            If Not r.gotError Then
                Dim cver As String = Application.ProductVersion
                cver = cver.Replace(".", "")
                Dim ud As update = r.updateObj
                If ud.update_available Then
                    Dim dlgres As System.Windows.Forms.DialogResult

                    dlgres = MsgBox.Show(Me, "Update available! Click OK to get update info.", "", MessageBoxButtons.OKCancel)

                    If dlgres = Windows.Forms.DialogResult.OK Then
                        DialogCheckForUpdates.ShowDialog()
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Adds one player from the dialog. On OK the limit is checked first, then an existing MAC is
    ''' rejected by name; GetPlayerObj's result counts as not found when its MACAddress is empty. On
    ''' success the status entry is added before the tree is rebuilt, then the new node is selected
    ''' and the idle loop restarted.
    ''' </summary>
    Private Sub AddPlayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPlayerToolStripMenuItem.Click
        Dim res As System.Windows.Forms.DialogResult = DialogAddPlayer.ShowDialog()
        Dim selectMAC As String = ""
        Dim pname As String = ""

        If res = Windows.Forms.DialogResult.OK Then

            If PlayerLimitReached() Then
                Return
            Else
                Dim PDataObj As PlayerDataObj = PlayerDataObj.Instance
                pname = MakePlayerNameFromMAC(DialogAddPlayer.MACAddress)
                ' check if player already exists
                Dim pobj As PlayerObj = PDataObj.GetPlayerObj(DialogAddPlayer.MACAddress)
                If pobj.MACAddress.Length Then
                    MsgBox.Show(Me, "Player already exists " & pobj.PlayerName)
                    Return
                End If

                If PDataObj.AddPlayer(DialogAddPlayer.MACAddress, DialogAddPlayer.IPAddress, pname, PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING) Then
                    selectMAC = DialogAddPlayer.MACAddress
                End If
            End If
        End If

        ' reload tree view plus show if a new player has been created.
        If selectMAC.Length Then
            MsgBox.Show(Me, "Successfully added player " & pname)
            PlayerStatusObj.Instance.AddPlayer(selectMAC)
            PopulateTreeView()
            SelectTreeNode(selectMAC)
            ReloadIdleStatusMonitor()
        End If

    End Sub

    ''' <summary>
    ''' Only shows the layout designer dialog; nothing follows for any result.
    ''' </summary>
    Public Sub LayoutDesigner()
        Dim done As Boolean = False

        Dim dlgRes As DialogResult
        Dim templatePos As Integer = -1

        dlgRes = DialogLayoutDesigner.ShowDialog()
        ' Cancels cause a complete stop.
        If (dlgRes = Windows.Forms.DialogResult.Cancel) Then
            Return
        End If

    End Sub

    Private Sub WebLoaderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebLoaderToolStripMenuItem.Click
        DialogWebLoader.ShowDialog()
    End Sub

    ''' <summary>
    ''' Packs the database file in place through the VistaDB DDA engine, passing the backup flag on.
    ''' Any exception is caught and dropped, so startup continues with the unpacked file.
    ''' </summary>
    Private Sub PackDatabase(ByVal DBPath As String, ByVal backup As Boolean)
        Try

            Dim dda As VistaDB.DDA.IVistaDBDDA = VistaDB.DDA.VistaDBEngine.Connections.OpenDDA

            dda.PackDatabase(DBPath, Nothing, backup, Nothing)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripBtnSchedules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnSchedules.Click
        PanelSwitcher(m_UCSchedulePanel)
    End Sub

    ''' <summary>
    ''' Same pattern as the playlist handlers: delete, edit, new and copy each refresh the selection
    ''' and raise ScheduleInfoTableChanged only on success or OK.
    ''' </summary>
    Public Sub ScheduleDeleteRows(ByVal dgv As DGVSchedules, ByVal lst As List(Of DataGridViewRow))
        Dim pe As New DialogScheduleEditor(Me.DataManager)
        If pe.DeleteSchedRows(dgv, lst) Then
            UpdateMainView()
            RaiseEvent ScheduleInfoTableChanged()
        End If

    End Sub

    Public Sub ScheduleEditRow(ByVal dr As DataRow)
        Dim pe As New DialogScheduleEditor(Me.DataManager, dr)
        Dim dlgRes As DialogResult = pe.ShowDialog()
        pe.Dispose()
        If (dlgRes = Windows.Forms.DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent ScheduleInfoTableChanged()
        End If

    End Sub

    Public Sub ScheduleNewRow()
        Dim pe As New DialogScheduleEditor(Me.DataManager)
        Dim dlgRes As DialogResult = pe.ShowDialog()
        pe.Dispose()
        If (dlgRes = Windows.Forms.DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent ScheduleInfoTableChanged()
        End If
    End Sub

    Public Sub ScheduleCopyRow(ByVal dr As DataRow)
        Dim dlgRes As DialogResult = DialogScheduleEditor.ShowMakeCopy(Me.DataManager, dr)
        If (dlgRes = Windows.Forms.DialogResult.OK) Then
            UpdateMainView()
            RaiseEvent ScheduleInfoTableChanged()
        End If
    End Sub
End Class
