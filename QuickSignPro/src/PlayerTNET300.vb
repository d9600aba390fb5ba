' Runs player operations through the shared loader while showing progress in a status dialog. Each
' public operation repeats the same steps: register TLEventHandler with the loader, reset the
' dialog and hook its cancel button to CancelRequested, hand the loader a command and argument
' object through SetLoaderRequest, then show the dialog modally. TLEventHandler feeds loader
' events back into the dialog's messages and progress bar, and also updates the main form and the
' per-player sync data. LoadPlay and LoadSchedule read the server path and port that Initialize
' stores, so Initialize must run before them.
Imports System.Xml.Serialization
Imports System.IO

Public Class PlayerTNET300

    ''' <summary>
    ''' Taken from the main form in the constructor, so every operation in this class drives the
    ''' same loader instance.
    ''' </summary>
    Private Loader As TNETLoader  'TNETLoader.vb object
    Private DStatus As DialogStatus
    Private DFileManager As DialogFileManager
    Private m_ResultList As List(Of PlayerObj)
    Private m_FilePath As String
    ''' <summary>
    ''' Stored as text and turned back into an integer with CInt when argument objects are built.
    ''' </summary>
    Private m_ServerPort As String
    Private MainForm As Main

    Public ReadOnly Property ResultList() As List(Of PlayerObj)
        Get
            ' When nothing is stored, a new empty list is returned and not kept, so items added to
            ' it are lost.
            If m_ResultList Is Nothing Then Return New List(Of PlayerObj)
            Return m_ResultList
        End Get
    End Property

    Public Sub New()
        Loader = Main.TNETLoader
        MainForm = Main
    End Sub

    ''' <summary>
    ''' Registered as the dialog's cancel handler; it only logs and asks the loader to stop, and
    ''' completion is still reported through TLEventHandler.
    ''' </summary>
    Private Sub CancelRequested()
        DStatus.AddMessage("Canceling operation ...", False)
        Loader.Cancel()
    End Sub


    ''' <summary>
    ''' The integer port is converted implicitly to a string on assignment.
    ''' </summary>
    Public Sub Initialize(ByVal serverFilePath As String, ByVal serverPort As Integer)
        m_FilePath = serverFilePath
        m_ServerPort = serverPort
    End Sub

    Public Function StopPlayer(ByVal players As List(Of PlayerObj)) As Boolean
        ' The handler must be registered before the request is queued so that events from this
        ' command reach this instance's dialog.
        Loader.SetTLEventHandler(AddressOf TLEventHandler)
        DStatus = DialogStatus
        DStatus.SetTitle("Stop Player")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        Dim results As New List(Of PlayerObj)

        Dim t As TNETLoader.StatusData
        t = New TNETLoader.StatusData()
        t.players = players
        ' ShowDialog blocks until the user closes the dialog; OK stays disabled until the loader
        ' reports ETOperationComplete.
        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.stop_play, t)
        DStatus.ShowDialog()
    End Function

    Public Sub FileManager(ByVal player As PlayerObj)
        DialogFileManager.ShowFileManager(player, "Player File Manager", "")
    End Sub

    ''' <summary>
    ''' Runs for each loader event and routes it by EventType. Messages and errors are appended to
    ''' the dialog text, progress goes to the text or the progress bar, and load notifications
    ''' update the main form. Unknown event types are ignored.
    ''' </summary>
    Private Sub TLEventHandler(ByVal eo As TNETLoader.TLEventObj)
        Dim pd As TNETLoader.ProgressCounterData
        Dim fd As TNETLoader.FilesOnPlayerData
        Dim eld As ExistingListObj

        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETError
                DStatus.AddMessage(eo.Message, False)
                Exit Sub
            Case TNETLoader.TLEventType.ETMessage
                DStatus.AddMessage(eo.Message, False)
                Exit Sub
            Case TNETLoader.TLEventType.ETProgressCounter
                pd = eo.EventTypeData
                ' The text is built from the loader's own formatted byte count and percentage; no
                ' formatting is done here.
                DStatus.AddMessage("... " & pd.HumanReadableBytes & " (" & pd.Percent & ")", False)
                Exit Sub
            Case TNETLoader.TLEventType.ETOperationComplete
                ' A blank line separates the final message from the progress lines, and enabling
                ' OK is what lets the user close the dialog.
                DStatus.AddMessage(vbCrLf & eo.Message, False)
                DStatus.EnableOKButton(True)
                Exit Sub
            Case TNETLoader.TLEventType.ETPlayListLoaded
                MainForm.UpdateLastLoadedPlayList(eo.Player)
                Exit Sub
            Case TNETLoader.TLEventType.ETFilesOnPlayer
                fd = eo.EventTypeData
                Exit Sub
            Case TNETLoader.TLEventType.ET_smart_get_files
                Dim d As TNETLoader.ed_smart_get_files
                d = eo.EventTypeData
                ' Only when the player is out of sync is the list of files found on it stored,
                ' keyed by MAC address, in the same singleton that LoadPlay later queries with
                ' IsSync.
                If d.inSync = False Then
                    eld = New ExistingListObj(d.filesOnPlayer)
                    PlayerDataObj.Instance().SetExistingListSync(eo.PlayerMACAddress, eld)
                End If
            Case TNETLoader.TLEventType.ET_layout_loaded
                MainForm.UpdateLastLoadedLayout(eo.Player)
            Case TNETLoader.TLEventType.ET_command_progress
                Dim d As TNETLoader.ed_command_progress
                d = eo.EventTypeData
                DStatus.SetProgressBar(d.progressPercent)
                Exit Sub
            Case Else
                'do nothing
        End Select
    End Sub

    ''' <summary>
    ''' Looks up the named playlist and template, rewrites playlist file names through the media
    ''' tables, attaches both to every player, and sends load_play. If the playlist name is not
    ''' found, an empty playlist is sent.
    ''' </summary>
    Public Sub LoadPlay(ByVal players As List(Of PlayerObj), ByVal plname As String, ByVal templateName As String)
        Loader.SetTLEventHandler(AddressOf TLEventHandler)
        DStatus = DialogStatus
        DStatus.SetTitle("Load/Play")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        'now load the playlist
        Dim dt As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo
        ' Rows.Find searches by the table's primary key and returns Nothing when no row matches.
        Dim r As DataRow = dt.Table.Rows.Find(plname)
        Dim xml As String, pl As PlayListObj, plsave As PlayListObj, chn As DTChannelInfo, img As DTImages, met As DTMedia

        pl = New PlayListObj()
        plsave = New PlayListObj()

        If Not IsNothing(r) Then
            xml = dt.GetData(r, 2, "")
            ' The length is used as a Boolean, so any non-empty text counts as true.
            If (xml.Length()) Then
                met = Main.DataManager.DataTableMedia
                img = Main.DataManager.DataTableImages
                chn = Main.DataManager.DataTableChannelInfo

                pl = PlayListObj.DeSerialize(xml)

                'change the videos, images, etc to the server file paths
                Dim pli As PlaylistItem
                ' Each entry is replaced in place. For example, a video named "a.mp4" whose key
                ' matches a media row gets that row's column 1 as its file name, and an unmatched
                ' one keeps "a.mp4".
                For i = 0 To pl.PlayList.Count - 1
                    pli = pl.PlayList(i)
                    If pli.Type = PlaylistItem.PlaylistItemType.pliImage Then
                        Dim fn As String = pli.FileName
                        Dim ri As DataRow = img.Table.Rows.Find(fn)
                        Dim pli2 As New PlaylistItem
                        pli2.Type = PlaylistItem.PlaylistItemType.pliImage
                        pli2.Duration = pli.Duration
                        If Not IsNothing(ri) Then
                            pli2.FileName = met.GetData(ri, 1, fn)
                            pl.PlayList(i) = pli2
                        Else
                            pli2.FileName = fn
                            pl.PlayList(i) = pli2
                        End If
                    ElseIf pli.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                        Dim fn As String = pli.FileName
                        Dim rm As DataRow = met.Table.Rows.Find(fn)
                        ' Only the file name is carried over; Type stays at the field default,
                        ' pliVideo.
                        Dim pli2 As New PlaylistItem
                        If Not IsNothing(rm) Then
                            pli2.FileName = met.GetData(rm, 1, fn)
                            pl.PlayList(i) = pli2
                        Else
                            pli2.FileName = fn
                            pl.PlayList(i) = pli2
                        End If
                    ElseIf pli.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                        Dim pli2 As PlaylistItem = pli.Copy
                        pl.PlayList(i) = pli2
                    End If
                Next
            End If
        End If

        Dim dtt As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
        Dim rt As DataRow = dtt.Table.Rows.Find(templateName)
        Dim tx As String, template As EvlaLia.LayoutCanvas = Nothing, templateLoaded As Boolean = False
        If Not IsNothing(rt) Then
            tx = dtt.GetData(rt, 2, "")
            If (tx.Length()) Then
                template = EvlaLia.LayoutCanvas.DeSerialize(tx)
                ' The canvas is named after the key it was looked up by.
                template.CanvasName = templateName
                templateLoaded = True
            End If
        End If

        ' Every player receives references to the same playlist and template objects rather than
        ' separate copies.
        For Each p As PlayerObj In players
            p.InSync = PlayerDataObj.Instance().IsSync(p.MACAddress)
            p.PlayList = pl
            If (templateLoaded) Then
                p.TemplateEnabled = True
                p.Template = template
            Else
                p.TemplateEnabled = False
            End If
        Next

        Dim args As New TNETLoader.args_load_play
        args.players = players
        args.serverFilePath = m_FilePath
        args.ServerPort = CInt(m_ServerPort)

        ' In auto mode an empty IP is sent with the detect flag set; otherwise the user's
        ' configured IP is sent.
        If (Main.IsAutoIP()) Then
            args.ServerIP = ""
            args.bAutoDetectServerIP = True
        Else
            args.ServerIP = Main.UserIP() 'always pass IP for now
            args.bAutoDetectServerIP = False
        End If

        ' These three loader options are always sent as False from this method.
        args.bDeleteFilesNotInPlayList = False
        args.bDoNotLoop = False
        args.forceUpdate = False
        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.load_play, args)
        DStatus.ShowDialog()
    End Sub

    ''' <summary>
    ''' Sends set_6button_configuration with the given object; only the dialog title differs from
    ''' Disable6ButtonConfig, so the object's contents decide the effect.
    ''' </summary>
    Public Sub Send6ButtonConfig(ByVal obj As TNETLoader.Set6ButtonCfg)
        Loader.SetTLEventHandler(AddressOf TLEventHandler)
        DStatus = DialogStatus
        DStatus.SetTitle("Send 6 Button Configuration")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.set_6button_configuration, obj)
        DStatus.ShowDialog()
    End Sub

    ''' <summary>
    ''' Uses the same loader command as Send6ButtonConfig; the caller's object must carry the
    ''' disabling settings.
    ''' </summary>
    Public Sub Disable6ButtonConfig(ByVal obj As TNETLoader.Set6ButtonCfg)
        Loader.SetTLEventHandler(AddressOf TLEventHandler)
        DStatus = DialogStatus
        DStatus.SetTitle("Disable 6 Button Configuration")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.set_6button_configuration, obj)
        DStatus.ShowDialog()
    End Sub

    Public Function StopScheduler(ByVal players As List(Of PlayerObj)) As Boolean
        Loader.SetTLEventHandler(AddressOf TLEventHandler)
        DStatus = DialogStatus
        DStatus.SetTitle("Stop Scheulder")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        Dim results As New List(Of PlayerObj)

        Dim t As TNETLoader.args_stop_scheduler
        'StopScheduler
        t = New TNETLoader.args_stop_scheduler
        t.players = players
        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.stop_scheduler, t)
        DStatus.ShowDialog()
    End Function

    ''' <summary>
    ''' Builds a publish folder for the named schedule and asks the loader to send it to the
    ''' players. A missing schedule, a temp-folder failure or publish errors each show a message box
    ''' and return before the status dialog is shown.
    ''' </summary>
    Public Sub LoadSchedule(ByVal players As List(Of PlayerObj), ByVal scheduleName As String)
        Loader.SetTLEventHandler(AddressOf TLEventHandler)
        DStatus = DialogStatus
        DStatus.SetTitle("Load Schedule")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        Dim args As TNETLoader.args_load_scheduler

        'get schedule string
        Dim dtsi As DTScheduleInfo = Main.DataManager.DataTableScheduleInfo
        Dim dr As DataRow
        Dim s As String
        Dim pdir As String

        dr = dtsi.Table.Rows.Find(scheduleName)
        If IsNothing(dr) Then
            CodeProject.Dialog.MsgBox.Show("Schedule not found!", "")
            Exit Sub
        End If

        s = dtsi.GetData(dr, 2, "")
        ' Column 2 of the schedule row holds the serialized project text.
        Dim webProject As WebLoaderProject = WebLoaderProject.DeSerialize(s)

        'create a temporary directory to publish the schedule to
        Dim videosTocopy As New List(Of String)
        Dim imagesTocopy As New List(Of String)

        Dim pname As String = "qs400"
        Dim sTempDir As String = Path.GetTempPath()
        ' GetTempPath ends with a directory separator, so appending the name gives a subfolder of
        ' the user's temp directory.
        pdir = sTempDir & pname
        If (Directory.Exists(pdir) = False) Then
            Try
                Directory.CreateDirectory(pdir)
            Catch ex As Exception
                CodeProject.Dialog.MsgBox.Show("Failed to create temp directory!", "")
                Exit Sub
            End Try
        Else
            'clear the temp dir
            Util.DeleteDirAndSubDirs(pdir)
        End If
        Dim ldErrors As New List(Of String)
        ' DoPublish fills the folder, the two copy lists and ldErrors. Any error entry aborts
        ' before the loader is called.
        SchedulerUtil.DoPublish(scheduleName, webProject, pdir, videosTocopy, imagesTocopy, ldErrors)
        If ldErrors.Count() Then
            Dim msg As String = "ERROR: Failed to publish schedule for loading" & vbCrLf
            For Each s1 As String In ldErrors
                msg = msg & s1 & vbCrLf
            Next
            CodeProject.Dialog.MsgBox.Show(msg)
            Exit Sub
        End If

        args = New TNETLoader.args_load_scheduler
        args.players = players
        args.serverFilePath = m_FilePath
        args.ServerPort = CInt(m_ServerPort)

        If (Main.IsAutoIP()) Then
            args.ServerIP = ""
            args.bAutoDetectServerIP = True
        Else
            args.ServerIP = Main.UserIP() 'always pass IP for now
            args.bAutoDetectServerIP = False

        End If

        args.bDeleteFilesNotInPlayList = False
        args.bDoNotLoop = False
        args.forceUpdate = False
        ' The loader receives the publish folder together with the media lists that DoPublish
        ' collected.
        args.VideosToCopy = videosTocopy
        args.ImagesToCopy = imagesTocopy
        args.schedulePublishDir = pdir
        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.load_scheduler, args)
        DStatus.ShowDialog()
    End Sub

End Class
