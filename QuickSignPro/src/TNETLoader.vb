Imports PlayerMP400Av2
Imports CLAppUpdate
Imports System.Threading
Imports Oli.Controls
Imports UMD.HCIL.PiccoloX
Imports System.Data.OleDb
Imports System.Deployment.Application
Imports LumiSoft.Net
Imports CLWebServer
Imports System.Collections.Generic
Imports System.Windows

Partial Public Class TNETLoader
    Friend WithEvents FtP_Server1 As LumiSoft.Net.FTP.Server.FTP_Server
    Const TNET300PL_BROWSER As String = "H3"
    Const TNET300_defaultStartupItem_All As String = "%ide::Playlist://" & TNET300PL_BROWSER & "%ide::Playlist://" & TNET300PL_MEDIA
    Const TNET300_defaultStartupItem_NoTemplate As String = "%%ide::Playlist://" & TNET300PL_MEDIA
    Const TNET300_defaultStartupItem_NoVideo As String = "%ide::Playlist://" & TNET300PL_BROWSER
    Const TNET300_idleDetect As String = "10"
    Const TNET300_defaultIdlePlaylist As String = "F0"
    Const MINIMUM_IDLE_PING_TIME As Integer = 1
    Private m_FtpRoot As String = ""
    Private IdleLoopLock As Object = New Object
    ''' <summary>
    ''' Manual reset: once set it stays signalled, so later waits return at once until it is reset.
    ''' </summary>
    Private IdleLoopCompleteEvent As ManualResetEvent = New ManualResetEvent(False)

    Private Function CodeToString(ByVal code As Integer) As String
        Select Case code
            Case 0
                Return "Idle"
            Case 1
                Return "IdleWithStreamAddress"
            Case 2
                Return "Image"
            Case 3
                Return "ImageWithStreamAddress"
            Case 4
                Return "ImageWhileStreaming"
            Case 5
                Return "Streaming"
            Case 6
                Return "PlayerError"
            Case 7
                Return "StreamServerError"
            Case 8
                Return "NetworkError"
            Case 9
                Return "UnknownError"
            Case 20
                Return "PlayingVideoFile"
            Case 21
                Return "PlayingPictureFile"
            Case 23
                Return "PlayingAudioFile"
            Case 24
                Return "PlayingBrowserFile"
            Case 30
                Return "FilePlayError"
            ' Codes that are not listed, including 10 to 19 and 22, fall through to this text.
            Case Else
                Return "UnkownState"
        End Select
    End Function

    Private Sub ParseCurrentItemString(ByVal status_string As String, ByRef cid1 As CurrentItemData, ByRef cid2 As CurrentItemData)
        ' Double quotes, spaces, CR and LF are stripped from both ends only, not from inside the
        ' fields.
        Dim trimmedlist() As Char = {Chr(34), Chr(32), Chr(13), Chr(10)}
        Dim trimmed_status_string As String = status_string.Trim(trimmedlist)

        cid1.Valid = False
        cid2.Valid = False

        ' Text without a percent sign leaves both items invalid. Example: "A,B,C,D,E%F,G,H" fills
        ' cid1 from five fields and cid2 as an idle item from three fields.
        If trimmed_status_string.Contains("%") Then
            Dim parts() As String = trimmed_status_string.Split("%")

            If parts.Length >= 1 Then
                Dim item() As String = parts(0).Split(",")

                ' Any other field count, for example a name that contains a comma, leaves the item
                ' invalid.
                If item.Length = 5 Then
                    cid1.Valid = True
                    cid1.PlayListFileName = item(0)
                    cid1.PlayListName = item(1)
                    cid1.StateText = item(2)
                    cid1.ItemName = item(3)
                    cid1.StateCode = item(4)
                ElseIf item.Length = 3 Then
                    'Idle State
                    cid1.Valid = True
                    cid1.PlayListFileName = ""
                    cid1.PlayListName = ""
                    cid1.StateText = item(0)
                    cid1.ItemName = item(1)
                    cid1.StateCode = item(2)
                End If
            End If

            ' Text after a second percent sign is ignored. A leading percent sign leaves cid1
            ' invalid and fills only cid2.
            If parts.Length >= 2 Then
                Dim item() As String = parts(1).Split(",")

                If item.Length = 5 Then
                    cid2.Valid = True
                    cid2.PlayListFileName = item(0)
                    cid2.PlayListName = item(1)
                    cid2.StateText = item(2)
                    cid2.ItemName = item(3)
                    cid2.StateCode = item(4)
                ElseIf item.Length = 3 Then
                    'Idle State
                    cid2.Valid = True
                    cid2.PlayListFileName = ""
                    cid2.PlayListName = ""
                    cid2.StateText = item(0)
                    cid2.ItemName = item(1)
                    cid2.StateCode = item(2)
                End If
            End If
        End If
    End Sub

#Region "Event Objects"
    Public Event IdleLoopStatus As IdleLoopStatusHandler
    Private lastIdleLoopStatusHandler As IdleLoopStatusHandler
    Public Sub SetIdleLoopStatusHandler(ByVal idleStatusHandler As IdleLoopStatusHandler)
        ' Only the handler registered through this method is replaced, so at most one such handler
        ' is attached at a time.
        If Not lastIdleLoopStatusHandler Is Nothing Then
            RemoveHandler IdleLoopStatus, lastIdleLoopStatusHandler
        End If

        lastIdleLoopStatusHandler = idleStatusHandler
        AddHandler IdleLoopStatus, idleStatusHandler
    End Sub

    Public Event TLEvent As TLEventHandler
    Private lastTLEventHandler As TLEventHandler
    Public Sub SetTLEventHandler(ByVal TLEventHandler As TLEventHandler)
        ' Only the handler registered through this method is replaced, so at most one such handler
        ' is attached at a time.
        If Not lastTLEventHandler Is Nothing Then
            RemoveHandler TLEvent, lastTLEventHandler
        End If

        lastTLEventHandler = TLEventHandler
        AddHandler TLEvent, TLEventHandler
    End Sub

    Public Event SNMPResultEvent As SNMPResultEventHandler

#End Region

#Region "States"
    Private m_threadBGLoader As Thread
    Private m_bCancel As Integer 'Set to true when the Cancel() function is called. Syncronized.
    Private WithEvents cHTTPServer As MyWebServer
    'Moved from ApplicationLoader to TNETLoader
    Private m_bBusy As Integer
    Private m_bExitIdleLoop As Integer = 0
    Private m_IdleLoopComplete As Integer = 0
    Private CommandQueue As BlockingQueue

    'From ApplicationLoader, needed for upstream from ftp server
    Private m_bServerDownloadActive As Integer
    Private m_FilePath As String
    Private m_ServerPort As Integer
    '***Remember to initialzie these variables if you are using these vars somewhere other than the constructor

    'Moved from ApplicationLoader to TNETLoader
    Private m_lastFilePath As String
    Private m_lastServerPort As Integer
    Private m_bAutoMode As Boolean
    Private m_bIdleLoopEnabled As Boolean = False
    Private m_IdleStateData As IdleStateData
    Private m_Commander As MP400ACommander
    Private ReadOnly Property Commander As MP400ACommander
        Get
            Return m_Commander
        End Get

    End Property

    Private m_threadIdleLoop As Thread
    Private ftpPlayer As PlayerObj
    Private m_FTPUploadState As Integer
    Private ProgressTimerElapsed As Boolean = True
    Private m_TotalBytesThisFile As Long = 0
    Private m_FTPFileCount As Integer = 0
    Private m_FTPMaxProgress As Integer = 0
#End Region

#Region "Constructor"
    Public Sub New(ByVal commander As MP400ACommander)
        'Moved from ApplicationLoader to TNETLoader
        Me.m_Commander = commander
        ' Both threads are created here but started only when needed. As background threads they
        ' do not keep the process alive.
        m_threadBGLoader = New Thread(AddressOf Me.BGLoaderThread)
        m_threadBGLoader.IsBackground = True
        CommandQueue = New BlockingQueue
        m_bBusy = False
        m_bCancel = False
        m_bAutoMode = False
        m_IdleStateData = New IdleStateData
        m_threadIdleLoop = New Thread(AddressOf Me.NewRunIdleLoop)
        m_threadIdleLoop.IsBackground = True

        FtP_Server1 = New LumiSoft.Net.FTP.Server.FTP_Server
        FtP_Server1.CommandIdleTimeOut = 60000 'FTP_COMMAND_IDLE_TIMEOUT
        FtP_Server1.LogCommands = False
        FtP_Server1.MaxBadCommands = 30      'FTP_MAX_BAD_CMDS
        FtP_Server1.SessionIdleTimeOut = 30000   ' FTP_SESSION_IDLE_TIMEOUT
    End Sub
#End Region

#Region "Public Functions"
    'These perform various preliminary checks before completing the request. 
    Private Function PreChecks(ByVal Action As String, ByVal ActionData As Object) As Object
        'Check for validity 
        If IsBusy() AndAlso Action <> "START_IDLE_LOOP" Then
            ' Busy is only a snapshot. Two callers may both pass, but the queue still runs their
            ' commands one at a time. START_IDLE_LOOP is queued even then (the loader may be busy
            ' with the SET_HOT_PLAYER a tree selection just queued), so the new list is not lost.
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: Loader is busy", New CompleteStatus(1, False))
            Return False
        End If

        Dim lValid As Boolean = True

        ' Only the names listed here can be queued through PerformAction. GET_SNMP_COMMAND,
        ' SET_SNMP_COMMAND and INT_EXIT_THREAD are handled by the loader loop but are rejected
        ' here.
        Select Case Action
            Case Commands.stop_play.ToString
                ' case legacy = FALSE
            Case "START_IDLE_LOOP"
                'Start new thread
                'Run Idle Loop
            Case "STOP_IDLE_LOOP"
                'Change the bool to indicate the Run Idle Loop to stop
            Case "SET_RESOLUTION"
                'set resolution
            Case "SET_HOT_PLAYER"
                'set hot player config
            Case "FORMAT_MEDIA"
                'format
            Case "FIRMWARE_UPGRADE", "SOFTWARE_UPGRADE"
                'upgrade if TNET500
            Case "DELETE_INFO_SCREEN"
                'deleteinfoscreen for tnet500.
            Case Commands.smart_get_files.ToString
                '
            Case Commands.quick_delete_files.ToString
                'works for all
            Case Commands.load_play.ToString
                ' tnet300
            Case Commands.set_6button_configuration.ToString
                ' tnet500
            Case Commands.load_xapp.ToString
                ' tnet500
            Case Commands.erase_xapp.ToString
                ' tnet500
            Case Commands.show_identify_screen.ToString
                'Shows which TNET maps to the specified IP address.
            Case Commands.set_time.ToString
                'set time
            Case Commands.get_time.ToString
                'get time
            Case Commands.upload_files.ToString
                'upload files
            Case Commands.get_modulator.ToString
                'get tnet500 modulator info
            Case Commands.set_modulator.ToString
                'set tnet500 modulator info
            Case Commands.stop_scheduler.ToString
                'stop scheduler
            Case Commands.load_scheduler.ToString
                'load scheduler - syncronize with ftp access of m_bbusy
            Case Else
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: Invalid request", New CompleteStatus(1, False))
                lValid = False
        End Select

        Return lValid
    End Function

    Public Function PerformAction(ByVal Action As String, ByVal ActionData As Object) As Boolean

        'Check for validity 
        If Not PreChecks(Action, ActionData) Then Return False

        ' The loader thread is started on the first accepted action, before its command is queued.
        StartBackGroundProcess()
        PushCommand(Action, ActionData)

        Return True
    End Function

    Public Function PerformAction(ByVal Action As Commands, ByVal ActionData As Object) As Boolean

        'Check for validity 
        If Not PreChecks(Action.ToString, ActionData) Then Return False

        StartBackGroundProcess()
        PushCommand(Action.ToString, ActionData)

        Return True
    End Function

    Public Sub Close(ByVal callback As LoaderClosed)
        StopBackGroundProcess(callback)

    End Sub

    Public Sub Cancel()
        ' Only sets the request. Run methods must poll IsCanceled, and the loader loop clears the
        ' flag when the command ends.
        Interlocked.Exchange(m_bCancel, True)

    End Sub

    Public Function IsBusy() As Boolean
        ' Any nonzero value counts as busy; True is stored as -1.
        If Thread.VolatileRead(m_bBusy) Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function IsCanceled() As Boolean
        If Thread.VolatileRead(m_bCancel) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub StartBackGroundProcess()
        'Start the thread before any commands can be processed
        SyncLock m_loaderStartLock
            If Not m_threadBGLoader.IsAlive Then m_threadBGLoader.Start()
        End SyncLock
    End Sub

    Private ReadOnly m_loaderStartLock As Object = New Object

    Private mClosedCallback As LoaderClosed = Nothing

    Public Sub StopBackGroundProcess(ByVal callback As LoaderClosed)
        Dim notStarted As Boolean
        SyncLock m_loaderStartLock
            mClosedCallback = callback
            Interlocked.Exchange(m_bExitIdleLoop, True)
            notStarted = (m_threadBGLoader.ThreadState And System.Threading.ThreadState.Unstarted) <> 0
            ' The exit marker goes to the back of the queue, so commands already queued still run
            ' before the loader thread ends.
            If Not notStarted Then PushCommand("INT_EXIT_THREAD", 0)
        End SyncLock
        If notStarted AndAlso Not IsNothing(callback) Then callback.Invoke()
    End Sub

    'Unused old function
    Private Sub OldStopBackGroundProcess()
        If Not lastTLEventHandler Is Nothing Then
            RemoveHandler TLEvent, lastTLEventHandler
        End If

        If Not lastIdleLoopStatusHandler Is Nothing Then
            RemoveHandler IdleLoopStatus, lastIdleLoopStatusHandler
        End If

        'Change for not wait to close when process is busy.
        Interlocked.Exchange(m_bExitIdleLoop, True)

        If m_threadBGLoader.IsAlive Then
            Dim loopCount As Integer
            PushCommand("INT_EXIT_THREAD", 0)

            'Wait for the thread to exit, this should not take more than 10 seconds 
            loopCount = 200
            Do While loopCount <> 0
                System.Threading.Thread.Sleep(100)
                If Not m_threadBGLoader.IsAlive Then
                    'Wait for the Idle Loop to complete, a time out of 10 seconds is more than enough time
                    'm_IdleLoopComplete changed from boolean to manual reset
                    IdleLoopCompleteEvent.WaitOne(10000)
                    Exit Sub
                Else
                    loopCount -= 1
                End If
            Loop
            'The thread didn't exit properly, abort it
            m_threadBGLoader.Abort()
        End If
    End Sub
#End Region

#Region "Thread Loops"

    ''' <summary>
    '''  BGThread Loop
    ''' </summary>
    Private Sub BGLoaderThread()
        Dim CommandResult As CommandObj
        Dim lExitThread As Boolean = False

        Do
            CommandResult = PopCommand()

            '########### BEGIN LOCK ################
            SyncLock IdleLoopLock
                'From this point on, we are busy
                Interlocked.Exchange(m_bBusy, True)

                'Following are the commands supported
                If CommandResult.cmd = Commands.stop_play.ToString Then
                    If IsCanceled() Then
                        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Stop operation canceled", New CompleteStatus(1, True))
                    Else
                        RunStop(CType(CommandResult.arg, StatusData))
                    End If
                ElseIf CommandResult.cmd = "START_IDLE_LOOP" Then
                    '만약이 스레드가 이 명령을 실행하면 유휴 루프 스레드가 시작되어다. 
                    'The idle loop thread may be aborted, so
                    'always set the flag
                    m_bIdleLoopEnabled = True

                    'Initialize the idle state data
                    InitializeIdleStateData(CommandResult.arg)

                    'Idle Loop thread may be running already, so
                    'start the thread only if it is not alive
                    If Not m_threadIdleLoop.IsAlive Then m_threadIdleLoop.Start()

                ElseIf CommandResult.cmd = "STOP_IDLE_LOOP" Then
                    ' Only clears the flag; the idle loop thread is not waited for here.
                    m_bIdleLoopEnabled = False
                ElseIf CommandResult.cmd = "INT_EXIT_THREAD" Then
                    lExitThread = True
                ElseIf CommandResult.cmd = "GET_SNMP_COMMAND" Then
                    RunSNMPGetCommand(CType(CommandResult.arg, SNMPCommandParms))
                ElseIf CommandResult.cmd = "SET_SNMP_COMMAND" Then
                    RunSNMPSetCommand(CType(CommandResult.arg, SNMPCommandParms))
                ElseIf CommandResult.cmd = "SET_RESOLUTION" Then
                    RunSetResolution(CType(CommandResult.arg, ResolutionData))  ' resolution of player setting 
                ElseIf CommandResult.cmd = "SET_HOT_PLAYER" Then
                    InternalSetIdleStateHotPlayer(CommandResult.arg)
                ElseIf CommandResult.cmd = "FORMAT_MEDIA" Then
                    RunFormatMedia(CType(CommandResult.arg, FormatMediaData))  'Format Media
                ElseIf CommandResult.cmd = "FIRMWARE_UPGRADE" Then
                    ' The HTTP server is stopped after the run method returns, here and for the
                    ' other load commands below that stop it.
                    RunUpgrade(CType(CommandResult.arg, UpgradeData))   'Player upgrade firmware
                    'Stop the Http server.
                    StopHttpServer()
                ElseIf CommandResult.cmd = "SOFTWARE_UPGRADE" Then
                    RunUpgrade(CType(CommandResult.arg, UpgradeData))   'Player upgrade Software
                    'Stop the Http server.
                    StopHttpServer()
                ElseIf CommandResult.cmd = "DELETE_INFO_SCREEN" Then
                    RunDeleteInformationScreen(CommandResult.arg) 'delete information screen display
                ElseIf CommandResult.cmd = Commands.smart_get_files.ToString Then
                    run_smart_get_files(CType(CommandResult.arg, args_smart_get_files))
                ElseIf CommandResult.cmd = Commands.quick_delete_files.ToString Then
                    run_quick_delete_files(CType(CommandResult.arg, args_quick_delete_files))
                ElseIf CommandResult.cmd = Commands.load_play.ToString Then
                    run_load_play(CType(CommandResult.arg, args_load_play))
                    'Stop the Http server.
                    StopHttpServer()
                ElseIf CommandResult.cmd = Commands.set_6button_configuration.ToString Then
                    RunSet6ButtonConfigFile(CType(CommandResult.arg, Set6ButtonCfg))
                    'Stop the Http server.
                    StopHttpServer()
                ElseIf CommandResult.cmd = Commands.load_xapp.ToString Then
                    RunLoadXAPP(CType(CommandResult.arg, loadXAPP))
                    'Stop the Http server.
                    StopHttpServer()
                ElseIf CommandResult.cmd = Commands.erase_xapp.ToString Then
                    RunEraseXAPP(CType(CommandResult.arg, eraseXAPP))
                ElseIf CommandResult.cmd = Commands.show_identify_screen.ToString Then
                    run_show_identify_screen(CType(CommandResult.arg, args_show_identify_screen))
                    'Stop the Http server. 
                    StopHttpServer()
                ElseIf CommandResult.cmd = Commands.set_time.ToString Then
                    run_set_time(CType(CommandResult.arg, args_set_time))
                ElseIf CommandResult.cmd = Commands.get_time.ToString Then
                    run_get_time(CType(CommandResult.arg, args_get_time))
                ElseIf CommandResult.cmd = Commands.upload_files.ToString Then
                    run_upload_files(CType(CommandResult.arg, args_upload_files))
                ElseIf CommandResult.cmd = Commands.get_modulator.ToString Then
                    run_get_modulator(CType(CommandResult.arg, args_get_modulator))
                ElseIf CommandResult.cmd = Commands.set_modulator.ToString Then
                    run_set_modulator(CType(CommandResult.arg, args_set_modulator))
                ElseIf CommandResult.cmd = Commands.stop_scheduler.ToString Then
                    run_stop_scheduler(CType(CommandResult.arg, args_stop_scheduler))
                ElseIf CommandResult.cmd = Commands.load_scheduler.ToString Then
                    run_load_scheduler(CType(CommandResult.arg, args_load_scheduler))
                    'Stop the Http server. 
                    StopHttpServer()
                End If

                'From this point on, we are not busy
                Interlocked.Exchange(m_bCancel, False)
                Interlocked.Exchange(m_bBusy, False)
            End SyncLock
            '########### END LOCK ################

            If lExitThread Then Exit Do

        Loop
        'Wait for some seconds for Idle Loop thread to end
        'Wait for the Idle Loop to complete, a time out of 10 seconds is more than enough time
        IdleLoopCompleteEvent.WaitOne(10000)

        ' The callback runs on the loader's background thread, so a Windows Forms handler has to
        ' marshal to the UI thread before touching controls.
        If Not IsNothing(mClosedCallback) Then mClosedCallback.Invoke()
    End Sub

    ''' <summary>
    '''  Stops playback on each of the given players
    ''' </summary>
    Private Sub RunStop(ByVal SD As StatusData)
        Dim players As List(Of PlayerObj) = SD.players
        Dim result As SNMPResult
        Dim player As PlayerObj

        For Each player In players
            RaiseTLEvent(TLEventType.ETMessage, player, "Stopping player " & player.PlayerName & " (" & player.IPAddress & ") ...", Nothing)
            ' Port 161 is the standard SNMP agent port; "public" is passed as the community
            ' string.
            result = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.player.playMode.0", player.IPAddress, 161, "public", "1", ISNMPCommander.Type.IntegerValue)
            ' A failed set is reported, but the loop goes on with the next player and the
            ' operation still completes with SUCCESS.
            If result.snmpError Then
                RaiseTLEvent(TLEventType.ETError, player, "ERROR: Communication error, failed to stop " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
            Else
                ' Cancel is checked only after a successful set. Returning here skips the idle
                ' loop reset and the final success event.
                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation Canceled" & vbCrLf, New CompleteStatus(1, True))
                    Return
                End If
                RaiseTLEvent(TLEventType.ETMessage, player, "Stopped player " & player.PlayerName & " (" & player.IPAddress & ")", Nothing)
            End If
        Next

        ' A single player resets only its own address. Several players, or an empty list, reset
        ' all, and an empty list still reports success.
        If players.Count = 1 Then
            ResetIdleLoop(players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If
        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Stop operation complete", New CompleteStatus(0, False))
    End Sub

#End Region

End Class
