' Holds the idle-loop polling state, the command queue and the event plumbing for the TNETLoader
' background loader, along with the worker routines it runs against players. Player work goes over
' SNMP to port 161 with the "public" community. Each outcome is reported through RaiseTLEvent as a
' TLEventObj rather than returned, so callers learn of failures from ETError and ETMessage events.
' Public entry points such as SetIdleHotPlayer and the SNMP command methods only queue a
' CommandObj with PushCommand, carrying the argument that the matching Internal and Run routines
' here take. The embedded HTTP server reports from its own thread, and a finished download calls
' WakeUp to interrupt the background loader thread. RunSetResolution ends by resetting the
' idle-loop ping counter so polling resumes after the players were changed.
Imports Microsoft.VisualBasic
Imports System
Imports System.Threading
Imports System.Net
Imports System.IO
Imports tsiConfigMgr.CCMConst
Imports tsiML
Imports PlayerMP400Av2
Imports CLStreamWriter
Imports CLWebServer
Imports DialogBox
Imports tsiReports

Partial Public Class TNETLoader

#Region "IdleLoop state machine"
    ''' <summary>
    ''' Copies the player list into m_IdleStateData and starts the round at index 0 with a
    ''' one-second ping time, a zero counter and hot-player checking on. The first player whose
    ''' IPAddress equals id.hotPlayerIP becomes the hot player; if no player matches, HotPlayerIndex
    ''' stays -1.
    ''' </summary>
    Private Sub InitializeIdleStateData(ByVal id As IdleLoopData)
        m_IdleStateData.HotPlayerIndex = -1

        'Locate the hot player
        Dim pindex As Integer = 0
        Dim p As PlayerObj
        For Each p In id.players
            If p.IPAddress = id.hotPlayerIP Then
                m_IdleStateData.HotPlayerIndex = pindex
                Exit For
            End If
            pindex += 1
        Next p

        m_IdleStateData.players = id.players
        m_IdleStateData.currentPlayerIndex = 0
        m_IdleStateData.pingTime = 1           'initial ping time = 1 second
        m_IdleStateData.pingTimeCounter = 0
        m_IdleStateData.bCheckHotPlayer = True

        Return
    End Sub

    ''' <summary>
    ''' Zeroing pingTimeCounter without touching currentPlayerIndex restarts the wait for the
    ''' current player; RunSetResolution uses this form when it changed other than exactly one
    ''' player.
    ''' </summary>
    Private Sub ResetIdleLoop()
        m_IdleStateData.pingTimeCounter = 0
    End Sub

    ''' <summary>
    ''' Points currentPlayerIndex at the player with this address and loads pingTimeCounter with
    ''' WaitSeconds. The loop does not stop at a match, so with duplicate addresses the last one
    ''' wins. With no match the index keeps its old value, but the counter is still set.
    ''' </summary>
    Private Sub ResetIdleLoop(ByVal ip As String, ByVal WaitSeconds As Integer)
        '---Find the index and save it---
        Dim pindex As Integer = 0
        Dim p As PlayerObj
        For Each p In m_IdleStateData.players
            If p.IPAddress = ip Then
                m_IdleStateData.currentPlayerIndex = pindex
            End If
            pindex += 1
        Next p

        m_IdleStateData.pingTimeCounter = WaitSeconds
    End Sub

    ''' <summary>
    ''' Queues SET_HOT_PLAYER with the address instead of writing m_IdleStateData here, so the
    ''' caller's thread never touches the idle state; InternalSetIdleStateHotPlayer takes the same
    ''' string and does the update.
    ''' </summary>
    Public Sub SetIdleHotPlayer(ByVal IPAddress As String)
        PushCommand("SET_HOT_PLAYER", IPAddress)
    End Sub

    ''' <summary>
    ''' Clears the hot player before searching, so an address not in the list leaves HotPlayerIndex
    ''' at -1 rather than at the previous hot player; the first matching player wins and the method
    ''' returns at once.
    ''' </summary>
    Private Sub InternalSetIdleStateHotPlayer(ByVal Ip As String)
        m_IdleStateData.HotPlayerIndex = -1

        Dim pindex As Integer = 0
        Dim p As PlayerObj
        For Each p In m_IdleStateData.players
            If p.IPAddress = Ip Then
                m_IdleStateData.HotPlayerIndex = pindex
                Return
            End If
            pindex += 1
        Next p
    End Sub

#End Region

#Region "Worker Functions"

    ''' <summary>
    ''' Makes a player's defaultStartupItem equal to defaultItemString, writing only when the value
    ''' differs, and then saves the configuration. The 1-second pause before configSave and the
    ''' 2-second pause after it run only when the set succeeded, so an unchanged item costs one SNMP
    ''' get and no delay. Errors are raised as ETError events and not returned.
    ''' </summary>
    Private Sub DoAutoModeSetDefaultItems(ByRef p As PlayerObj, ByVal defaultItemString As String)
        Dim doConfigSave As Boolean = False
        Dim cr As SNMPResult

        cr = Commander.SNMP.SNMPGet("enterprises.nordalia.tsiHD.player.defaultStartupItem.0", p.IPAddress, 161, "public")
        If cr.snmpError Then
            RaiseTLEvent(TLEventType.ETError, p, "Failed to get defaultStartupItem, " & cr.resultMessage)
        Else
            'will return a value of """", not "", so look for """
            If cr.resultMessage <> """" & defaultItemString & """" Then
                cr = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.player.defaultStartupItem.0", _
                                    p.IPAddress, 161, "public", _
                                    defaultItemString, ISNMPCommander.Type.stOctetStr)
                If cr.snmpError Then
                    RaiseTLEvent(TLEventType.ETError, p, "Failed to get defaultStartupItem, " & cr.resultMessage)
                Else
                    doConfigSave = True
                End If
            End If
        End If
        If doConfigSave Then
            Thread.Sleep(1000)
            cr = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.system.configSave.0", _
                        p.IPAddress, 161, "public", _
                        "1", ISNMPCommander.Type.AutoDetect)
            If cr.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "Failed to set configSave, " & cr.resultMessage)
            End If
            Thread.Sleep(2000)
        End If
    End Sub

    Private Function MakeDownloadList(ByVal fl As CCMServerLib.SmartFileList) As String
        Dim sr As String = ""
        If fl.Count = 0 Then
            sr = "Files to be downloaded: <none>" & vbCrLf
        Else
            sr = "Files to be downloaded:" & vbCrLf
            Dim sfi As CCMServerLib.SmartFileItem
            For Each sfi In fl.List
                sr = sr & _
                    String.Format("{0}, {1:d}", sfi.Name, sfi.Size) & _
                    " (" & Utilities.FormatBigNumber(sfi.Size) & ")" & _
                    vbCrLf
            Next sfi
        End If

        sr = sr & _
            vbCrLf & _
            "Total size of files to be downloaded: " & _
            fl.TotalFileSize & _
            " (" & Utilities.FormatBigNumber(fl.TotalFileSize) & ")" & _
            vbCrLf

        Return (sr)
    End Function

    Private Function MakePlayList(ByVal fl As CCMServerLib.SmartFileList) As String
        Dim sr As String = ""
        If fl.Count = 0 Then
            sr = "Playlist: <none>" & vbCrLf
        Else
            sr = "Playlist:" & vbCrLf
            Dim sfi As CCMServerLib.SmartFileItem
            For Each sfi In fl.List
                sr = sr & _
                    sfi.Name & _
                    vbCrLf
            Next sfi
        End If

        sr = sr & vbCrLf & _
            "Total number of files in Playlist: " & _
            fl.Count & _
            vbCrLf

        Return (sr)
    End Function

    ''' <summary>
    ''' These overloads fill in defaults: a 5-second first delay and, for the shortest form, a
    ''' discarded error string.
    ''' </summary>
    Private Function WaitTransfer(ByVal p As PlayerObj, ByRef errmsg As String) As Boolean
        Return (WaitTransfer(p, errmsg, 5))
    End Function

    Private Function WaitTransfer(ByVal p As PlayerObj) As Boolean
        Return (WaitTransfer(p, ""))
    End Function

    ''' <summary>
    ''' Polls the player's transferControl value until it reports a final status, the attempts run
    ''' out or the operation is canceled, and returns True only for status 1. waitCount allows 6
    ''' polls: the first after delaySecs, the rest after 5 seconds each. With the default delay, a
    ''' player that never gives a final value is given about 5 + 5×5 = 30 seconds. A status of 255
    ''' refills waitCount to 6 before the loop decrements it, so polling continues as long as the
    ''' player keeps reporting 255. A timeout returns False with errmsg unchanged.
    ''' </summary>
    Private Function WaitTransfer(ByVal p As PlayerObj, ByRef errmsg As String, ByVal delaySecs As Integer) As Boolean
        Dim bDone As Boolean = False
        Dim waitCount As Integer = 6                 'number of attempts made to contact the player to see if it is done
        Dim response As SNMPResult
        Dim bSuccess As Boolean = False
        Dim shortWaitTime As Integer = 3
        Dim bFirstDelay As Boolean = True            'initial delay after starting the transfer
        Dim retryCount As Integer

        ' retryCount counts consecutive SNMP failures: each good reply resets it to 3, and the
        ' third failure in a row ends the wait with a communication error.
        retryCount = shortWaitTime
        While bDone = False And waitCount > 0
            If bFirstDelay Then
                bFirstDelay = False
                ' When this runs on the thread that WakeUp interrupts, the interrupt raises
                ' ThreadInterruptedException inside Sleep; catching it cuts the wait short so the
                ' next poll happens at once.
                Try
                    System.Threading.Thread.Sleep(delaySecs * 1000)
                Catch ex1 As ThreadInterruptedException
                Catch ex As Exception
                End Try
            Else
                Try
                    System.Threading.Thread.Sleep(5000)
                Catch ex2 As ThreadInterruptedException
                Catch ex As Exception
                End Try
            End If


            '---Check on the player to see if the transfer is done---
            response = Commander.SNMP.SNMPGet("enterprises.nordalia.tsiHD.media.transferControl.0", p.IPAddress, 161, "public")
            If response.snmpError = False Then
                retryCount = shortWaitTime

                'Added Parse Check:
                If Char.IsDigit(response.resultMessage) = False Then
                    RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unreadable ...")
                Else
                    Dim statusCode As Integer = Convert.ToInt32(response.resultMessage)
                    ' Status 0 and 255 keep the loop going and 1 is success. Every other value
                    ' ends the wait with a message, and unlisted codes fall to Case Else with the
                    ' number included.
                    Select Case statusCode
                        Case 255
                            waitCount = 6
                        Case 0
                            ' Already handled before WaitTransfer has been called
                        Case 1
                            bSuccess = True
                            bDone = True
                        Case 2
                            errmsg = "Download Status: Download canceled"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg)
                            bDone = True
                        Case 128
                            errmsg = "Download Status: No server"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg)
                            bDone = True
                        Case 129
                            errmsg = "Download Status: Network error"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg)
                            bDone = True
                        Case 130
                            errmsg = "Download Status: File error"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg)
                            bDone = True
                        Case 131
                            errmsg = "Download Status: Image too large"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg)
                            bDone = True
                        Case 132
                            errmsg = "Download Status: File too small, bad server address. The Windows firewall, a virus scan program, " & _
                                    "or other firewall may be blocking this operation. See Firewall Issues in Help."
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg)
                            bDone = True
                        Case 134
                            errmsg = "Download Status: Other transfer error, file likely not found"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg)
                            bDone = True
                        Case 135
                            errmsg = "Download Status: Transfer aborted"
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg)
                            bDone = True
                        Case Else
                            errmsg = "Download Status: Unknown error: " & statusCode & " The Windows firewall, a virus scan program, " & _
                                    "or other firewall may be blocking this operation. See Firewall Issues in Help."
                            RaiseTLEvent(TLEventType.ETMessage, p, errmsg)
                            bDone = True
                    End Select
                End If
            Else        'snmpError
                retryCount -= 1
                If retryCount = 0 Then
                    RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: SNMP Communication error")
                    bDone = True
                End If
            End If  'response.snmpError = false

            'allow aborts
            If IsCanceled() Then
                response = Commander.SNMP.SNMPSet( _
                                "enterprises.nordalia.tsiHD.media.transferControl.0", p.IPAddress, 161, "public", _
                                135, ISNMPCommander.Type.stInteger)
                If response.snmpError Then
                End If
                errmsg = "Transfer canceled"
                bDone = True
                bSuccess = False
            End If
            waitCount -= 1
        End While   'bDone = False and waitCount > 0

        Return (bSuccess)
    End Function


    ''' <summary>
    ''' Asks NetworkUtils.DetermineLocalIP for the local address to use toward PlayerIP and hands it
    ''' back in IPString. Both branches return True, so a caller detects a failed lookup only by
    ''' IPString being empty.
    ''' </summary>
    Private Function AutoDetectServerIP(ByVal PlayerIP As String, ByRef IPString As String) As Boolean
        Dim ipList As String = NetworkUtils.DetermineLocalIP(PlayerIP)
        If ipList.Length > 0 Then
            '---To preserve previous coding, we're going to just return the first IP Address provided
            '---GetTransferServerIP has been changed to return one IP, but this layer is used in places where multiple
            '---IP's are expected back
            IPString = ipList
            Return (True)
        Else
            IPString = ""
            Return (True)
        End If
    End Function

    ''' <summary>
    ''' Sleeps in one-second steps so a cancel is noticed within about a second, returning False on
    ''' cancel and True when the time ran out. The loop runs from 0 to seconds inclusive, so
    ''' DoAutoModePause(3) sleeps four times, about 4 seconds, and a value of 0 still sleeps once.
    ''' </summary>
    Private Function DoAutoModePause(ByVal seconds As Integer) As Boolean
        Dim i As Integer

        For i = 0 To seconds
            System.Threading.Thread.Sleep(1000)
            If IsCanceled() Then
                Return (False)
            End If
        Next
        Return (True)
    End Function

#End Region

#Region "Backend Thread Handlers"

    ''' <summary>
    ''' Creates the web server only if none exists, so a second call while one is running keeps the
    ''' old server and ignores the new rdir and serverPort.
    ''' </summary>
    Private Sub StartHttpServer(ByVal rdir As HTTPRedirector, ByVal serverPort As Integer)
        If cHTTPServer Is Nothing Then
            cHTTPServer = New MyWebServer(rdir, serverPort)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when no server exists; otherwise it closes the server and clears the field so
    ''' StartHttpServer will create a new one.
    ''' </summary>
    Private Sub StopHttpServer()
        If cHTTPServer Is Nothing Then
            Return
        End If

        cHTTPServer.CloseServer()
        cHTTPServer = Nothing
    End Sub

    'Web Server is in a separate thread, need to handle these events to update the user interface.
    Private Sub cHTTPServer_StatusUpdate(ByVal etype As CLWebServer.MyWebServer.WebServerEventType, ByVal edata As Object) Handles cHTTPServer.StatusUpdate
        ' Turns web-server events into TLEvents with no player attached. Download progress becomes
        ' an ETProgressCounter event carrying the downloaded size and percent complete. Requests
        ' for browserpl.txt and pl.txt both read as a playlist download, and any other file is
        ' named in the message. ServerIdle and other event types are ignored.
        Select Case etype
            Case MyWebServer.WebServerEventType.ServerDownloadStatus
                Dim info As MyWebServer.ed_download_progress = CType(edata, MyWebServer.ed_download_progress)
                Dim pcd As New ProgressCounterData(info.downloaded_size, info.percent_complete)
                RaiseTLEvent(TLEventType.ETProgressCounter, Nothing, "download in progress", pcd)
            Case MyWebServer.WebServerEventType.HTTPGet
                Dim info As MyWebServer.ed_http_get = CType(edata, MyWebServer.ed_http_get)
                If info.request_file_name = "browserpl.txt" Then
                    RaiseTLEvent(TLEventType.ETMessage, Nothing, "Downloading playlist ...")
                ElseIf info.request_file_name = "pl.txt" Then
                    RaiseTLEvent(TLEventType.ETMessage, Nothing, "Downloading playlist ...")
                Else
                    RaiseTLEvent(TLEventType.ETMessage, Nothing, "Downloading file " & info.request_file_name & " ...")
                End If
            Case MyWebServer.WebServerEventType.ServerIdle
            Case MyWebServer.WebServerEventType.DownloadComplete
                Dim info As MyWebServer.ed_request_complete = CType(edata, MyWebServer.ed_request_complete)

                ' A download that reports an error still reaches WakeUp below, so the waiting side
                ' rechecks the player's own status in both cases.
                If info.ErrorOccurred Then
                    RaiseTLEvent(TLEventType.ETError, Nothing, "SERVER ERROR: " & info.Message)
                End If

                '---more efficient to wake up the backend thread to check on the transfer, rather than the polling thread above---
                WakeUp()
            Case Else
        End Select
    End Sub

    Private Function GetServerAddress() As String
        Dim myhostname As String = System.Net.Dns.GetHostName
        Dim serverhostentry As IPHostEntry = System.Net.Dns.GetHostEntry(myhostname)
        Dim retstr As String = "http://" & serverhostentry.HostName
        Return retstr
    End Function

    ''' <summary>
    ''' The string in Command is what tells commands such as SET_HOT_PLAYER, GET_SNMP_COMMAND and
    ''' SET_SNMP_COMMAND apart, so it must match exactly what the reader of the queue tests for.
    ''' </summary>
    Private Sub PushCommand(ByVal Command As String, ByVal Arg As Object)
        Dim c As New CommandObj
        c.cmd = Command
        c.arg = Arg

        CommandQueue.Enqueue(c)
    End Sub

    ''' <summary>
    ''' Takes the oldest command, so commands come out in the order they were pushed.
    ''' </summary>
    Private Function PopCommand() As CommandObj
        Dim co As CommandObj
        co = CommandQueue.Dequeue
        Return (co)
    End Function

    Private Sub ClearCommandQueue()
        CommandQueue.Clear()
    End Sub

    Private Function CommandQueueCount() As Integer
        Dim c As Integer
        c = CommandQueue.Count
        Return (c)
    End Function

    ''' <summary>
    ''' Interrupts the background loader thread: a Sleep in progress there ends with
    ''' ThreadInterruptedException, and if the thread is not blocked, the interrupt takes effect at
    ''' its next blocking call.
    ''' </summary>
    Private Sub WakeUp()
        m_threadBGLoader.Interrupt()
    End Sub

    ''' <summary>
    ''' Builds an ETIdleStatus event with an empty message and the player's address, name and MAC;
    ''' po must not be Nothing, since it is read before any check. Once m_bExitIdleLoop holds a
    ''' nonzero value the event is dropped, so no idle status reaches listeners after exit is
    ''' requested.
    ''' </summary>
    Private Sub RaiseIdleLoopStatus(ByVal po As PlayerObj, ByVal IStatus As IdleStatus)
        Dim e As New TLEventObj
        e.EventType = TLEventType.ETIdleStatus
        e.Message = ""
        e.PlayerIP = po.IPAddress
        e.PlayerName = po.PlayerName
        e.EventTypeData = IStatus
        e.PlayerMACAddress = po.MACAddress

        If Interlocked.Read(m_bExitIdleLoop) Then
            Exit Sub
        End If

        RaiseEvent IdleLoopStatus(e)
    End Sub

    Private Sub RaiseTLEvent(ByVal eparms As EventParms)
        RaiseTLEvent(eparms.et, eparms.po, eparms.msg, eparms.EventData)
    End Sub

    ''' <summary>
    ''' Stamps the event with local time from Now. With no player, the address, name and MAC become
    ''' empty strings and Player is Nothing. Listeners run on whichever thread raises the event,
    ''' such as the web server thread for cHTTPServer_StatusUpdate.
    ''' </summary>
    Private Sub RaiseTLEvent(ByVal et As TLEventType, ByVal po As PlayerObj, ByVal msg As String, Optional ByVal EventData As Object = Nothing)
        Dim e As New TLEventObj
        Dim t As DateTime

        t = Now
        e.TimeStamp = t
        e.EventType = et
        e.EventTypeData = EventData

        If Not IsNothing(po) Then
            e.PlayerIP = po.IPAddress
            e.PlayerName = po.PlayerName
            e.PlayerMACAddress = po.MACAddress
        Else
            e.PlayerIP = ""
            e.PlayerName = ""
            e.PlayerMACAddress = ""
        End If

        e.Player = po
        e.Message = msg

        RaiseEvent TLEvent(e)
    End Sub
#End Region

#Region "Backend Thread Worker Routines"
    ''' <summary>
    ''' Strips one pair of surrounding quotes only when both ends have one, e.g. "intro.mpg" becomes
    ''' intro.mpg, while a value quoted on one side only comes back unchanged.
    ''' </summary>
    Private Function SNMPDeQuote(ByVal snmpResult As String) As String
        If snmpResult.StartsWith("""") = True And snmpResult.EndsWith("""") Then
            Dim s As String = snmpResult.Substring(1, snmpResult.Length - 2)
            Return (s)
        Else
            Return (snmpResult)
        End If
    End Function

    ''' <summary>
    ''' Builds version 2.0 playlist text for a video layer in which every file gets the same
    ''' position and size. For a.mpg and b.mpg at 0, 0 with size 100 by 50, it writes ENTRY1 =
    ''' VIDEO, a.mpg, xleft=0, yupper=0, xsize=100, ysize=50, the same for ENTRY2, then ENTRY3 =
    ''' LOOP,0 unless bDoNotLoop is True. Byte values are written as decimal numbers.
    ''' </summary>
    Private Function MakeDualLayerMediaPlayList(ByVal FL As CCMServerLib.SmartFileList, _
                ByVal leftX As Byte, ByVal topY As Byte, ByVal width As Byte, ByVal height As Byte, ByVal bDoNotLoop As Boolean) As String
        Dim filecount As Integer
        Dim item As CCMServerLib.SmartFileItem
        Dim sp As String = ""
        sp = "[CONTROL]" & vbCrLf
        sp = sp & "PlaylistVersion=2.0" & vbCrLf
        sp = sp & "LayerType=Video" & vbCrLf
        sp = sp & "[LIST]" & vbCrLf

        filecount = 1
        For Each item In FL.List
            sp = sp & "ENTRY" & filecount & " = VIDEO, " & item.Name
            sp = sp & ", xleft=" & leftX
            sp = sp & ", yupper=" & topY
            sp = sp & ", xsize=" & width
            sp = sp & ", ysize=" & height & vbCrLf
            filecount += 1
        Next item

        If bDoNotLoop = False Then
            sp = sp & "ENTRY" & filecount & " = LOOP,0" & vbCrLf
        End If

        Return (sp)
    End Function

    ''' <summary>
    ''' Each queued SNMP command adds its handler to the one shared SNMPResultEvent and removes it
    ''' only after that command runs. Each result is delivered only to the handler of the command
    ''' that produced it.
    ''' </summary>
    Public Sub SNMPGetCommand(ByVal IPAddress As String, ByVal Port As Integer, ByVal snmpOID As String, ByVal Handler As SNMPResultEventHandler)
        ' The handler is stored in parms, where RunSNMPGetCommand calls it directly, and is also
        ' added to SNMPResultEvent; the run routine removes it again after calling it.
        Dim parms As New SNMPCommandParms
        parms.IPAddress = IPAddress
        parms.Port = Port
        parms.OIDstr = snmpOID
        parms.callerHandler = Handler
        AddHandler SNMPResultEvent, Handler
        PushCommand("GET_SNMP_COMMAND", parms)
    End Sub

    Public Sub SNMPSetCommand(ByVal IPAddress As String, ByVal Port As Integer, ByVal snmpOID As String, ByVal value As String, ByVal Handler As SNMPResultEventHandler)
        Dim parms As New SNMPCommandParms
        parms.IPAddress = IPAddress
        parms.Port = Port
        parms.OIDstr = snmpOID
        parms.callerHandler = Handler
        parms.SetValue = value
        parms.snmptype = ISNMPCommander.Type.stOctetStr
        AddHandler SNMPResultEvent, Handler
        PushCommand("SET_SNMP_COMMAND", parms)
    End Sub

    ''' <summary>
    ''' In this Integer overload the value travels as its decimal string with type stInteger, while
    ''' the String overload sends stOctetStr.
    ''' </summary>
    Public Sub SNMPSetCommand(ByVal IPAddress As String, ByVal Port As Integer, ByVal snmpOID As String, ByVal value As Integer, ByVal Handler As SNMPResultEventHandler)
        Dim parms As New SNMPCommandParms
        parms.IPAddress = IPAddress
        parms.Port = Port
        parms.OIDstr = snmpOID
        parms.callerHandler = Handler
        parms.SetValue = CStr(value)
        parms.snmptype = ISNMPCommander.Type.stInteger
        AddHandler SNMPResultEvent, Handler
        PushCommand("SET_SNMP_COMMAND", parms)
    End Sub

    ''' <summary>
    ''' Calls the caller's handler with True and the error text on failure, or with False and the
    ''' returned value on success, then detaches it from SNMPResultEvent. The handler runs on
    ''' whatever thread executes the queued command.
    ''' </summary>
    Private Sub RunSNMPGetCommand(ByVal parms As SNMPCommandParms)
        Dim result As SNMPResult = Commander.SNMP.SNMPGet(parms.OIDstr, parms.IPAddress, parms.Port, "public")
        If result.snmpError Then
            parms.callerHandler.Invoke(True, result.resultMessage)
        Else
            parms.callerHandler.Invoke(False, result.resultMessage)
        End If
        RemoveHandler SNMPResultEvent, parms.callerHandler
    End Sub

    ''' <summary>
    ''' Follows the same pattern as RunSNMPGetCommand, writing parms.SetValue with the type chosen
    ''' by the SNMPSetCommand overload.
    ''' </summary>
    Private Sub RunSNMPSetCommand(ByVal parms As SNMPCommandParms)
        Dim result As SNMPResult = Commander.SNMP.SNMPSet(parms.OIDstr, parms.IPAddress, parms.Port, "public", parms.SetValue, parms.snmptype)
        If result.snmpError Then
            parms.callerHandler.Invoke(True, result.resultMessage)
        Else
            parms.callerHandler.Invoke(False, result.resultMessage)
        End If
        RemoveHandler SNMPResultEvent, parms.callerHandler
    End Sub

    ''' <summary>
    ''' Applies RD.NewResolution to each player in turn and counts failures rather than stopping; a
    ''' failure at any step is reported and skips only that player's remaining steps. After the
    ''' change is saved, the player is either rebooted, when RD.bReboot is set, or has playback
    ''' restarted from its default startup item. The ETResolutionSet event carries a fresh
    ''' ResolutionData holding only the new resolution.
    ''' </summary>
    Private Sub RunSetResolution(ByVal RD As ResolutionData)
        Dim errorCount As Integer
        Dim players As List(Of PlayerObj) = RD.players
        errorCount = 0
        Dim cr As SNMPResult
        Dim p As PlayerObj
        Dim rdata As ResolutionData
        Dim startupItem As String

        For Each p In players
            ' Without a reboot, the player is first sent playMode 1; if that fails, the player is
            ' skipped entirely through Continue For.
            If Not RD.bReboot Then
                RaiseTLEvent(TLEventType.ETMessage, p, "Stopping player ...")
                cr = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.player.playMode.0", p.IPAddress, 161, "public", _
                                1, ISNMPCommander.Type.stInteger)
                If cr.snmpError Then
                    RaiseTLEvent(TLEventType.ETError, p, "ERROR: Communication error, failed to stop " & p.PlayerName & "(" & p.IPAddress & ")")
                    errorCount += 1
                    Continue For
                End If
            End If

            RaiseTLEvent(TLEventType.ETMessage, p, "Setting resolution for " & p.PlayerName & "(" & p.IPAddress & ") ...")
            ' A failed read here counts an error and leaves this player's resolution unchanged.
            cr = Commander.SNMP.SNMPGet("enterprises.nordalia.tsiHD.monitor.videoDisplayResolution.0", p.IPAddress, 161, "public")
            If cr.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "Failed to get video resolution, " & cr.resultMessage)
                errorCount += 1
            Else
                cr = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.monitor.videoDisplayResolution.0", p.IPAddress, 161, "public", _
                                RD.NewResolution, ISNMPCommander.Type.stInteger)
                If cr.snmpError Then
                    RaiseTLEvent(TLEventType.ETError, p, "Failed to set video resolution, " & cr.resultMessage)
                    errorCount += 1
                Else
                    cr = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.system.configSave.0", p.IPAddress, 161, "public", _
                                "1", ISNMPCommander.Type.stInteger)
                    If cr.snmpError Then
                        errorCount += 1
                        RaiseTLEvent(TLEventType.ETError, p, "Failed to save new configuration, " & cr.resultMessage)
                    Else
                        ' The player gets 2 seconds after the save before the event is raised; the
                        ' non-reboot path waits 2 more seconds before reading the startup item.
                        Thread.Sleep(2000)
                        rdata = New ResolutionData
                        rdata.NewResolution = RD.NewResolution
                        RaiseTLEvent(TLEventType.ETResolutionSet, p, "Resolution set for " & p.PlayerName & "(" & p.IPAddress & ")", rdata)
                        If RD.bReboot Then
                            RaiseTLEvent(TLEventType.ETMessage, p, "Rebooting player " & p.PlayerName & "(" & p.IPAddress & ")")
                            cr = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.system.rebootSystem.0", p.IPAddress, 161, "public", _
                                        1, ISNMPCommander.Type.stInteger)
                            If cr.snmpError Then
                                errorCount += 1
                                RaiseTLEvent(TLEventType.ETError, p, "Failed to reboot player " & p.PlayerName & "(" & p.IPAddress & ")")
                            End If
                        Else
                            Thread.Sleep(2000)
                            cr = Commander.SNMP.SNMPGet("enterprises.nordalia.tsiHD.player.defaultStartupItem.0", p.IPAddress, 161, "public")
                            If cr.snmpError Then
                                RaiseTLEvent(TLEventType.ETError, p, "Failed to get defaultStartupItem, " & cr.resultMessage)
                                errorCount += 1
                            Else
                                ' The startup item reply is dequoted before being written back to
                                ' playLayer. activeLayer is set to 0 first, with a 500 ms pause
                                ' before the play command.
                                startupItem = SNMPDeQuote(cr.resultMessage)
                                RaiseTLEvent(TLEventType.ETMessage, p, "Starting playback ...")
                                cr = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.player.activeLayer.0", p.IPAddress, 161, "public", _
                                            "0", ISNMPCommander.Type.stInteger)
                                If cr.snmpError Then
                                    RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set active layer on player, " & cr.resultMessage)
                                    errorCount += 1
                                Else
                                    Thread.Sleep(500)
                                    cr = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.player.playLayer.0", p.IPAddress, 161, "public", _
                                                startupItem, ISNMPCommander.Type.stOctetStr)
                                    If cr.snmpError Then
                                        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set playLayer, " & cr.resultMessage)
                                        errorCount += 1
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next p

        ' With exactly one player, the idle loop is pointed at that player with a 2-second wait;
        ' with several, only the counter is zeroed. An empty list also takes the second branch and
        ' reports success.
        If players.Count = 1 Then
            ResetIdleLoop(players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        ' CompleteStatus carries the error count, and its second argument is False in both
        ' outcomes.
        If errorCount <> 0 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set resolution operation complete with errors", New CompleteStatus(errorCount, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set resolution operation completed successfully", New CompleteStatus(0, False))
        End If
    End Sub

#End Region

End Class
