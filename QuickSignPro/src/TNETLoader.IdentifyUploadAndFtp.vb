Imports System.IO
Imports System.Threading
Imports System.Timers
Imports CCMServerLib
Imports PlayerMP400Av2
Imports LumiSoft.Net
Imports LumiSoft.Net.FTP
Imports LumiSoft.Net.FTP.Server

Partial Public Class TNETLoader


    ''' <summary>
    ''' For each player in turn, this announces it, resolves the server address, reads two network
    ''' values over SNMP, stops playback, publishes a per-player identify page built from an
    ''' embedded template, waits for the player to download it and then switches the player to play
    ''' it. A failure at any step moves the player to cleanUp_players, and the loop goes on with the
    ''' next player. A cancel instead returns at once, without the closing summary events for the
    ''' rest.
    ''' </summary>
    Private Sub run_show_identify_screen(ByVal obj As args_show_identify_screen)
        Dim players As List(Of PlayerObj) = obj.players

        ' A player lands in at most one of these two lists, because every add to cleanUp_players
        ' is followed by Continue For or comes at the end of the loop body.
        Dim commit_players As List(Of PlayerObj) = New List(Of PlayerObj)()
        Dim cleanUp_players As List(Of PlayerObj) = New List(Of PlayerObj)()
        ' One redirector serves every player in this run, so pages added for earlier players stay
        ' registered while later ones are processed.
        Dim httpRedirector As HTTPRedirector = New HTTPRedirector("")
        Dim iReturnCount As Integer
        Dim res As SNMPResult
        Dim ehError As List(Of String) = New List(Of String)()

        iReturnCount = 0


        For Each player In players

            ' With an empty PlayerName the message shows only the IP address.
            If player.PlayerName.Length <> 0 Then
                RaiseTLEvent(TLEventType.ETMessage, player, "Loading player " + player.PlayerName + "(" + player.IPAddress + ") ...", Nothing)
            Else
                RaiseTLEvent(TLEventType.ETMessage, player, "Loading player " + player.IPAddress + " ...", Nothing)
            End If
            Dim ipAddress As String = ""
            ' With auto-detect on, AutoDetectServerIP looks up the address separately for each
            ' player, so players can get different server addresses. Otherwise the fixed
            ' obj.ServerIP is used for all of them.
            If obj.bAutoDetectServerIP Then
                If Not AutoDetectServerIP(player.IPAddress, ipAddress) Then
                    RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to detect HTTP server IP" + vbCrLf, Nothing)
                    cleanUp_players.Add(player)
                    Continue For
                End If
            Else
                ipAddress = obj.ServerIP
            End If
            Dim tmpServer As String = "http://" + ipAddress + ":" + CStr(obj.serverPort)
            ' Checked before any SNMP traffic for this player. On cancel the completion event
            ' carries this player, and later players are never contacted.
            If Me.IsCanceled Then
                Dim status = New CompleteStatus(1, True)
                RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" + vbCrLf, status)
                Return
            End If
            ' Get serial No

            Dim macAddr As String = "?"
            Dim serialNo As String = "?"

            ' The SNMP requests here and below go to the player's own address on port 161 with
            ' community "public".
            res = Commander.SNMP.SNMPGet("enterprises.nordalia.tsiHD.network.macAddress.0", player.IPAddress, 161, "public")
            If res.snmpError Then
                RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to get macAddress" + vbCrLf, Nothing)
                cleanUp_players.Add(player)
                Continue For
            End If

            ' Each returned character's code becomes at least two uppercase hex digits, so codes
            ' 0x0A and 0xFF give "0AFF". X2 is only a minimum width, so a code above 0xFF gives
            ' more digits. The resulting string is used both in the page file name and as the
            ' $MACADDRESS$ value.
            Dim str As String = ""
            Dim y As Int16
            For Each c As Char In res.resultMessage
                y = System.Convert.ToInt16(c)
                str = str + y.ToString("X2")
            Next
            serialNo = str


            Dim tnetIPAddr As String
            tnetIPAddr = "?"
            ' The address read here is what the page shows as $IPADDRESS$, and it can differ from
            ' player.IPAddress, which is the address used to reach the player.
            res = Commander.SNMP.SNMPGet("enterprises.nordalia.tsiHD.network.tnetIPAddress.0", player.IPAddress, 161, "public")
            If res.snmpError Then
                RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to get macAddress" + vbCrLf, Nothing)
                cleanUp_players.Add(player)
                Continue For
            Else
                tnetIPAddr = res.resultMessage
            End If

            ' =================================================================================
            ' stop player
            ' =================================================================================
            ' Need to stop currently play 
            RaiseTLEvent(TLEventType.ETMessage, player, "Stopping player " + player.PlayerName + " (" + player.IPAddress + ") ...", Nothing)

            ' A failure here skips the player before any page is registered for it.
            res = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.player.playMode.0", player.IPAddress, 161, "public", 1, ISNMPCommander.Type.Integer32)
            If res.snmpError Then
                RaiseTLEvent(TLEventType.ETError, player, "ERROR: Communication error, failed to stop " + player.PlayerName + "(" + player.IPAddress + ")", Nothing)
                cleanUp_players.Add(player)
                Continue For
            End If

            ' =================================================================================
            ' add identify page to be downloaded
            ' =================================================================================

            Dim identifyPage As String
            Dim Content, ErrInfo As String
            Dim embedded_filepath As String
            Dim strMACAddr As String
            Dim strIPAddr As String
            Dim strPlayerName As String


            ' one page per player, as the server keeps the first page added under a name
            embedded_filepath = "identify_" + serialNo + ".html"
            ' ErrInfo is reset on every pass, so an error message left by an earlier player cannot
            ' make later players fail.
            ErrInfo = ""
            ' GetEmbeddedFile sets ErrInfo only when reading a found resource throws. If no
            ' resource name matches, Content comes back empty with ErrInfo still empty, and the
            ' loop goes on with an empty template.
            Content = Me.GetEmbeddedFile("identify_html.txt", ErrInfo)
            If ErrInfo.Length <> 0 Then
                ' handle resource load failure
                RaiseTLEvent(TLEventType.ETError, player, "ERROR: internal error fail to read resource" + vbCrLf, Nothing)
                cleanUp_players.Add(player)
                Continue For
            End If

            ' replace string in here with correct MAC address of player

            strMACAddr = serialNo
            strIPAddr = tnetIPAddr
            strPlayerName = player.PlayerName
            ' Replace substitutes every occurrence of a placeholder; placeholders missing from the
            ' template are simply left unfilled.
            Content = Content.Replace("$IPADDRESS$", strIPAddr)
            Content = Content.Replace("$MACADDRESS$", strMACAddr)
            Content = Content.Replace("$PLAYERNAME$", strPlayerName)

            ' add to web server
            httpRedirector.Add(embedded_filepath, Content, True)

            ' Called on every pass, after the page is registered and before the player is told to
            ' fetch it.
            Me.StartHttpServer(httpRedirector, obj.serverPort)

            ' Load webpage 
            identifyPage = tmpServer + "/" + embedded_filepath

            ' =================================================================================
            '  load identify page
            ' =================================================================================
            res = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.media.storeBrowserFile.0", player.IPAddress, 161, "public", _
                   identifyPage, ISNMPCommander.Type.OctetString)
            If res.snmpError Then
                RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set storeBrowserFile" + vbCrLf, Nothing)
                cleanUp_players.Add(player)
                Continue For
            End If

            ' A False result counts the player as failed and skips the layer switch entirely.
            If WaitTransfer(player) Then
                RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for " + embedded_filepath, Nothing)
            Else
                RaiseTLEvent(TLEventType.ETError, player, "Download failed for " + embedded_filepath, Nothing)
                cleanUp_players.Add(player)
                Continue For
            End If

            ' Second cancellation point, reached only after this player's download has succeeded.
            ' The 2 s pause comes before the completion event is raised.
            If Me.IsCanceled Then
                ' Add a dely , just to let the system get stable 
                System.Threading.Thread.Sleep(2000)
                ' we are in Cross Thread Operation, need to raise the event, window try to catch it 
                Dim status = New CompleteStatus(1, True)
                RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" + vbCrLf, status)
                Return
            End If


            ' =================================================================================
            ' play layer 
            ' =================================================================================

            Dim identify_url As String = "ide::browser://" + embedded_filepath

            ' stop current from playing 
            Threading.Thread.Sleep(1000)
            res = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.player.activeLayer.0", player.IPAddress, 161, "public", "0", ISNMPCommander.Type.Integer32)

            If res.snmpError Then
                ' Errors from here on go through RaiseTLErrorEvent, which shares one ehError list
                ' across all players. There is no Continue For, but nothing follows in the loop
                ' body, so the player is still only counted as failed.
                RaiseTLErrorEvent(player, "ERROR: Failed to set activeLayer to 0", ehError)
                cleanUp_players.Add(player)

            Else
                Threading.Thread.Sleep(1000)
                res = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.player.playLayer.0", player.IPAddress, 161, "public", identify_url, ISNMPCommander.Type.OctetString)

                If res.snmpError Then
                    RaiseTLErrorEvent(player, "ERROR: Failed to set playLayer", ehError)
                    cleanUp_players.Add(player)
                Else
                    ' Only a player that got through every step, including playLayer, is recorded
                    ' as committed.
                    commit_players.Add(player)
                End If
            End If


        Next

        ' Messages for all failed players are raised first, then those for successful players, and
        ' only after every player has been processed.
        For Each fail_player In cleanUp_players
            Me.RaiseTLEvent(TLEventType.ETMessage, fail_player, "ERROR! Identify screen failed", Nothing)
            iReturnCount += 1
        Next

        For Each player In commit_players
            Me.RaiseTLEvent(TLEventType.ETMessage, player, "Identify screen now playing", Nothing)
        Next


        ' The reported count is the number of failed players. For example, three players with one
        ' failure give CompleteStatus(1, False) and "Identify screen failed!", and no failures
        ' give CompleteStatus(0, False).
        iReturnCount = cleanUp_players.Count
        If iReturnCount <> 0 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Identify screen failed!", New CompleteStatus(iReturnCount, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Identify screen completed successfully", New CompleteStatus(0, False))
        End If

    End Sub

    ''' <summary>
    ''' Scans the executing assembly's manifest resource names and reads the first one that contains
    ''' FileName anywhere, so a name with a namespace prefix still matches. On success it returns
    ''' the whole text. If reading throws, it returns "" and puts the exception message in ErrInfo.
    ''' If no name matches, it returns "" and leaves ErrInfo as passed in.
    ''' </summary>
    Private Function GetEmbeddedFile(ByVal FileName As String, Optional ByRef ErrInfo As String = "") As String
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = myAssembly.GetManifestResourceNames()
        Dim ResourceName As String

        For Each ResourceName In resourceNames
            ' Names are tried in the order GetManifestResourceNames returns them. The first hit
            ' ends the search whether or not reading it succeeds.
            If ResourceName.IndexOf(FileName) > -1 Then
                Try
                    Dim reader As New System.IO.StreamReader(myAssembly.GetManifestResourceStream(ResourceName))
                    Dim contentString As String = reader.ReadToEnd()
                    reader.Close()
                    Return contentString
                Catch ex As Exception
                    ErrInfo = ex.Message
                    Return ""
                End Try
            End If
        Next
        Return ""
    End Function


    ''' <summary>
    ''' Maps a numeric resolution code to a pixel size through a fixed table; for example 10 gives
    ''' 1280x720, 5 gives 800x600 and 99 gives 1920x1080. Any code outside 0 to 68 keeps the
    ''' 1920x1080 default. Several known codes, such as 6 to 9, also set 1920x1080 explicitly, so
    ''' that result alone does not tell a caller whether the code was known.
    ''' </summary>
    Private Function ConvertResToXY(ByVal res As Integer) As Size
        Dim xy As Size
        xy.Width = 1920 : xy.Height = 1080 ' default to high def like player...

        Select Case res
            Case 0 ' 1600x1200
                xy.Width = 1600 : xy.Height = 1200
                Exit Select
            Case 1 ' 1360x768
                xy.Width = 1360 : xy.Height = 768
                Exit Select
            Case 2 ' 1280x1024
                xy.Width = 1280 : xy.Height = 1024
                Exit Select
            Case 3 ' 1280x768
                xy.Width = 1280 : xy.Height = 768
                Exit Select
            Case 4 ' 1024x768
                xy.Width = 1024 : xy.Height = 768
                Exit Select
            Case 5 ' 800x600
                xy.Width = 800 : xy.Height = 600
                Exit Select
            Case 6 ' 480x720 NTSC
                xy.Width = 1920 : xy.Height = 1080
                Exit Select
            Case 7 ' 480x720
                xy.Width = 1920 : xy.Height = 1080
                Exit Select
            Case 8 ' 576x720 NTSC
                xy.Width = 1920 : xy.Height = 1080
                Exit Select
            Case 9 ' 576x720
                xy.Width = 1920 : xy.Height = 1080
                Exit Select
            Case 10 ' 720p
                xy.Width = 1280 : xy.Height = 720
                Exit Select
            Case 11 ' 480p
                xy.Width = 854 : xy.Height = 480
                Exit Select
            Case 12 ' 480i
                xy.Width = 854 : xy.Height = 480
                Exit Select
            Case 13 ' 720i
                xy.Width = 1280 : xy.Height = 720
                Exit Select
            Case 14 ' 576i
                xy.Width = 720 : xy.Height = 576
                Exit Select
            Case 15 ' 480i FLAT
                xy.Width = 640 : xy.Height = 480
                Exit Select
            Case 16 ' 480i SMPTE
                xy.Width = 640 : xy.Height = 480
                Exit Select
            Case 17 ' 480pFLAT
                xy.Width = 854 : xy.Height = 480
                Exit Select
            Case 18 ' 720pFLAT
                xy.Width = 1280 : xy.Height = 720
                Exit Select
            Case 19 ' 1080i
                xy.Width = 1920 : xy.Height = 1080
                Exit Select
            Case 20 ' 800x480
                xy.Width = 800 : xy.Height = 480
                Exit Select
            Case 21 ' 1024x768
                xy.Width = 1024 : xy.Height = 768
                Exit Select
            Case 22 ' 1280x768
                xy.Width = 1280 : xy.Height = 768
                Exit Select
            Case 23 ' 1280x1024
                xy.Width = 1280 : xy.Height = 1024
                Exit Select
            Case 24 ' 1360x768
                xy.Width = 1360 : xy.Height = 768
                Exit Select
            Case 25 ' MATROX RTXTX-100 1600x1200 (7800 card)
                xy.Width = 1600 : xy.Height = 1200
                Exit Select

            Case 26
                xy.Width = 2880 : xy.Height = 240 ' 480i x4
                Exit Select
            Case 27
                xy.Width = 1440 : xy.Height = 480 ' 480i x2 
                Exit Select
            Case 28
                xy.Width = 1440 : xy.Height = 480   ' 480i FLAT
                Exit Select
            Case 29
                xy.Width = 1920 : xy.Height = 1080   ' 1080p24
                Exit Select
            Case 30
                xy.Width = 720 : xy.Height = 288  ' 480p x4
                Exit Select
            Case 31
                xy.Width = 2880 : xy.Height = 576  ' 576i x4
                Exit Select
            Case 32
                xy.Width = 2880 : xy.Height = 288  ' 576p x4
                Exit Select
            Case 33
                xy.Width = 1440 : xy.Height = 576  ' 576i x2
                Exit Select
            Case 34
                xy.Width = 1920 : xy.Height = 1080  ' 1080p30
                Exit Select
            Case 35
                xy.Width = 1920 : xy.Height = 1080  ' 1080p30 The same as number 19
                Exit Select
            Case 36
                xy.Width = 1920 : xy.Height = 1080  ' 1080p30 Stretch
                Exit Select
            Case 37
                xy.Width = 1920 : xy.Height = 1080    ' 1080p50
                Exit Select
            Case 38
                xy.Width = 1920 : xy.Height = 1080    ' 1080p50 The same as number 19
                Exit Select
            Case 39
                xy.Width = 1920 : xy.Height = 1080    ' 1080p50 Stretch
                Exit Select
            Case 40
                xy.Width = 2880 : xy.Height = 480    ' 480i x4
                Exit Select
            Case 41
                xy.Width = 2880 : xy.Height = 480    ' 480i x4 Stretch
                Exit Select
            Case 42
                xy.Width = 2880 : xy.Height = 576    ' 576i x4
                Exit Select
            Case 43
                xy.Width = 1920 : xy.Height = 1080    ' 1080i x2
                Exit Select
            Case 44
                xy.Width = 1920 : xy.Height = 1080    ' 1080i x2 Stretch
                Exit Select
            Case 45
                xy.Width = 1280 : xy.Height = 720    ' 720p x2
                Exit Select
            Case 46
                xy.Width = 720 : xy.Height = 576    ' 576p Flat
                Exit Select
            Case 47
                xy.Width = 720 : xy.Height = 576    ' 576p Stretch
                Exit Select
            Case 48
                xy.Width = 1920 : xy.Height = 1080    ' 1080p24 Stretch
                Exit Select
            Case 49
                xy.Width = 1920 : xy.Height = 1080    ' 720p30
                Exit Select
            Case 50
                xy.Width = 1920 : xy.Height = 1080    ' 720p30 Stretch
                Exit Select
            Case 51
                xy.Width = 1920 : xy.Height = 1080    ' 720p25
                Exit Select
            Case 52
                xy.Width = 1280 : xy.Height = 720    ' 720p25 Stretch
                Exit Select
            Case 53
                xy.Width = 854 : xy.Height = 480    ' 480p x2
                Exit Select
            Case 54
                xy.Width = 854 : xy.Height = 480    ' 480p x2 Stretch
                Exit Select
            Case 55
                xy.Width = 1280 : xy.Height = 720    ' 720i x2
                Exit Select
            Case 56
                xy.Width = 1280 : xy.Height = 720    ' 720i x2 Stretch
                Exit Select
            Case 57
                xy.Width = 854 : xy.Height = 480    ' 480p Flat
                Exit Select
            ' Case 58 has no Exit Select, but a VB Select Case never runs into the next Case, so
            ' code 58 still returns only its own 854x480.
            Case 58
                xy.Width = 854 : xy.Height = 480    ' 480p Soft
            Case 59
                xy.Width = 854 : xy.Height = 480    ' 480p Stretch
                Exit Select
            Case 60
                xy.Width = 1920 : xy.Height = 1080    ' 1080p25
                Exit Select
            Case 61
                xy.Width = 1920 : xy.Height = 1080    ' 1080p25 Stretch
                Exit Select
            Case 62
                xy.Width = 1280 : xy.Height = 720    ' 720p24
                Exit Select
            Case 63
                xy.Width = 720 : xy.Height = 576    ' 576p x2
                Exit Select
            Case 64
                xy.Width = 720 : xy.Height = 288    ' 480p x4
                Exit Select
            Case 65
                xy.Width = 2880 : xy.Height = 576    ' 576i x4
                Exit Select
            Case 66
                xy.Width = 2880 : xy.Height = 288    ' 576p x4
                Exit Select
            Case 67
                xy.Width = 1440 : xy.Height = 576    ' 576i x2
                Exit Select
            Case 68
                xy.Width = 640 : xy.Height = 480    ' VGA Connection
                Exit Select

        End Select
        ' Size is a structure, so the caller receives a copy of xy.
        Return xy
    End Function


    ''' <summary>
    ''' Sends each picture, video or browser entry of obj.FilesToUpload through one player over FTP.
    ''' It first points the FTP server at obj.uploadPath and at this player, then for each file
    ''' sends an SNMP ftpPut command and polls m_FTPUploadState. OnStoreFile and OnUploadProgrss
    ''' advance that state from FTPWaiting to in-progress and then to complete or
    ''' complete-with-error. Files are handled strictly one at a time, and the first error or a
    ''' cancel ends the whole run.
    ''' </summary>
    Private Sub run_upload_files(ByVal obj As args_upload_files)
        Dim ehError As List(Of String) = New List(Of String)()
        Dim PlayerObject As PlayerObj
        PlayerObject = obj.player

        Dim ipAddress As String = ""
        If obj.bAutoDetectServerIP Then
            If Not AutoDetectServerIP(PlayerObject.IPAddress, ipAddress) Then
                ' On this early failure both an error event and a completion event with
                ' CompleteStatus(1, True) are raised, before any server setting or timer has been
                ' touched.
                RaiseTLErrorEvent(obj.player, "ERROR: Failed to detect FTP server IP", ehError)
                RaiseTLEvent(TLEventType.ETOperationComplete, PlayerObject, "ERROR: Failed to detect FTP server IP" + vbCrLf, New CompleteStatus(1, True))
                Return
            End If
        Else
            ipAddress = obj.ServerIP
        End If

        ' The FTP URL carries only the address, with no port or path. It becomes the third field
        ' of every ftpPut command below.
        Dim tmpServer As String = "ftp://" + ipAddress

        ' These fields must be set before the server is enabled. TryGetFtpPath resolves every
        ' client path against m_FtpRoot, and OnValidateIP admits connections only from ftpPlayer's
        ' address.
        m_FtpRoot = obj.uploadPath

        FtP_Server1.IpAddress = ipAddress

        ' ftpPlayer also tags the progress messages raised from OnUploadProgrss.
        ftpPlayer = PlayerObject

        ' The constructor's 5000 ms is overwritten, so Elapsed fires every 3 s. Each tick sets
        ' ProgressTimerElapsed, which limits progress messages to roughly one per tick plus one at
        ' completion. Every exit path below closes this timer.
        Dim Timer As New System.Timers.Timer(5000)
        Timer.Interval = 3000
        Timer.Enabled = True
        AddHandler Timer.Elapsed, AddressOf TimerHandler
        Timer.Start()

        ' Progress uses a 100-point slot per list entry, so four entries give a maximum of 400.
        ' Finishing the second counted file reports 200, that is m_FTPFileCount 1 times 100 plus
        ' 100.
        m_FTPMaxProgress = obj.FilesToUpload.List.Count * 100
        m_FTPFileCount = 0

        For Each uploadFile As SmartFileItem In obj.FilesToUpload.List
            Dim mp500FileType As ExistingListObj.MP500FileTypes
            ' Tag must hold an ExistingListObj.MP500FileTypes value; DirectCast throws
            ' InvalidCastException if it holds a different type.
            mp500FileType = DirectCast(uploadFile.Tag, ExistingListObj.MP500FileTypes)


            Dim fileMedia As String = ""

            Select Case mp500FileType

                Case ExistingListObj.MP500FileTypes.Picture
                    fileMedia = "PICTURE," + uploadFile.Name + "," + tmpServer
                    Exit Select

                Case ExistingListObj.MP500FileTypes.Video
                    fileMedia = "VIDEO," + uploadFile.Name + "," + tmpServer
                    Exit Select

                Case ExistingListObj.MP500FileTypes.Browser
                    fileMedia = "BROWSER," + uploadFile.Name + "," + tmpServer
                    Exit Select

                ' Audio, playlists and any other type are skipped silently. The server is not
                ' enabled for them and m_FTPFileCount does not advance.
                Case ExistingListObj.MP500FileTypes.Audio ' ignored
                    Continue For

                Case ExistingListObj.MP500FileTypes.Playlist ' ignored
                    Continue For

                Case Else ' ignored
                    Continue For
            End Select


            ' The server is enabled for each file and disabled again once that file completes, so
            ' it accepts connections only while a transfer is expected.
            FtP_Server1.Enabled = True

            RaiseTLEvent(TLEventType.ETMessage, obj.player, "Uploading " + uploadFile.Name + " ...", Nothing)

            Dim res As SNMPResult = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.media.ftpPut.0", obj.player.IPAddress, 161, "public", _
                fileMedia, ISNMPCommander.Type.OctetString)
            ' If the player rejects the command the run stops here. Files already transferred stay
            ' in place and later files are not attempted.
            If res.snmpError Then
                Timer.Close()
                FtP_Server1.Enabled = False
                ' Kill Server
                RaiseTLEvent(TLEventType.ETOperationComplete, PlayerObject, "ERROR: Communication error, upload command failed" + vbCrLf, New CompleteStatus(1, True))
                Return
            Else

                ' The state is reset to FTPWaiting only after the command has been accepted. The
                ' handlers then move it on from other threads, which is why it is written and read
                ' through Interlocked.
                m_FTPUploadState = FTPUploadStates.FTPWaiting
                Dim state As FTPUploadStates
                state = CType(m_FTPUploadState, FTPUploadStates)
                m_TotalBytesThisFile = uploadFile.Size
                ' Polls every 2 s with no time limit. The wait ends only on FTPUploadComplete,
                ' which pauses 4 s and goes to the next file, on FTPUploadCompleteWithError, or on
                ' a cancel; the latter two return from the whole method.
                While Not state = FTPUploadStates.FTPUploadComplete
                    ' Each pass copies the shared field before reading it, so a change made by a
                    ' handler is seen on the next pass, at most about 2 s late.
                    Dim holdState As Long = m_FTPUploadState
                    state = CType(Interlocked.Read(holdState), FTPUploadStates)
                    Select Case state
                        Case FTPUploadStates.FTPWaiting
                            Exit Select
                        Case FTPUploadStates.FTPUploadInProgress
                            Exit Select
                        Case FTPUploadStates.FTPUploadComplete
                            RaiseTLEvent(TLEventType.ETMessage, obj.player, "Upload complete for " + uploadFile.Name, Nothing)
                            Threading.Thread.Sleep(4000)
                            Exit While
                        Case FTPUploadStates.FTPUploadCompleteWithError
                            Timer.Close()
                            Threading.Thread.Sleep(4000)
                            ' Kill Server
                            FtP_Server1.Enabled = False
                            RaiseTLEvent(TLEventType.ETOperationComplete, PlayerObject, "ERROR: Error uploading file" + uploadFile.Name + vbCrLf, New CompleteStatus(1, True))
                            Return
                        Case Else
                            Exit Select
                    End Select

                    ' Checked once per pass, so a cancel takes effect within one 2 s sleep even in
                    ' the middle of a transfer.
                    If Me.IsCanceled Then
                        Timer.Close()
                        ' Kill Server
                        FtP_Server1.Enabled = False
                        RaiseTLEvent(TLEventType.ETOperationComplete, PlayerObject, "ERROR: Operation Canceled" + vbCrLf, New CompleteStatus(1, True))
                        Return
                    End If

                    Threading.Thread.Sleep(2000)
                End While
                ' Kill Server
                FtP_Server1.Enabled = False


            End If

        Next
        ' Reached only when every counted file reported FTPUploadComplete. The completion event
        ' carries no player.
        Timer.Close()

        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "All uploads completed successfully", New CompleteStatus(0, False))

    End Sub

#Region "FTPServer Code"

#Region "FTP Server Events"

    ''' <summary>
    ''' Represents the method that will handle the <b>GetDirInfo</b> event of an FTP_Server.
    ''' </summary>
    Public Sub OnGetDirInfo(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs) Handles FtP_Server1.GetDirInfo
        ' This event must be implemented by the FTP server in order to keep the flow going.
        ' It builds the directory listing and sends it to the client.
        ' Otherwise, the FTP server performs a 550 handshake and reports an error to PlayerMP400av2
        Try
            ' Fills the "DirInfo" table used as the listing: subdirectories first, then files,
            ' each with its name and creation time, and files also with their size. A path
            ' TryGetFtpPath rejects, or any exception, sets Validated to False. A path that
            ' resolves but is not an existing directory leaves the table empty and Validated
            ' unchanged.
            Dim dirinfo As System.Data.DataTable = e.DirInfo.Tables("DirInfo")
            Dim localPath As String = Nothing
            If Not TryGetFtpPath(e.Name, localPath) Then
                e.Validated = False
            ElseIf System.IO.Directory.Exists(localPath) Then
                Dim dirs As String() = System.IO.Directory.GetDirectories(localPath)
                For Each dir As String In dirs
                    Dim rowDir As System.Data.DataRow = dirinfo.NewRow()
                    rowDir("Name") = (New System.IO.DirectoryInfo(dir)).Name
                    ' Creation time, not last write time, is reported as each entry's date.
                    rowDir("Date") = System.IO.Directory.GetCreationTime(dir)
                    rowDir("IsDirectory") = True
                    dirinfo.Rows.Add(rowDir)
                Next

                Dim files As String() = System.IO.Directory.GetFiles(localPath)
                For Each file As String In files
                    Dim rowFile As System.Data.DataRow = dirinfo.NewRow()
                    rowFile("Name") = System.IO.Path.GetFileName(file)
                    rowFile("Date") = System.IO.File.GetCreationTime(file)
                    rowFile("Size") = (New System.IO.FileInfo(file)).Length
                    rowFile("IsDirectory") = False
                    dirinfo.Rows.Add(rowFile)
                Next
            End If
        Catch
            e.Validated = False
        End Try
    End Sub

    ''' <summary>
    ''' Represents the method that will handle the <b>ValidateIP</b> event of an FTP_Server.
    ''' </summary>
    Public Sub OnValidateIP(ByVal sender As Object, ByVal e As ValidateIP_EventArgs) Handles FtP_Server1.ValidateIPAddress
        ' Only the player that run_upload_files asked to upload may connect.

        e.Validated = ftpPlayer IsNot Nothing AndAlso e.RemoteEndPoint.Address.ToString() = ftpPlayer.IPAddress

    End Sub

    ''' <summary>
    ''' Represents the method that will handle the <b>GetFile</b> event of an FTP_Server.
    ''' </summary>
    Public Sub OnGetFile(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs) Handles FtP_Server1.GetFile
        ' must return the file stream

        Try
            ' Gives the server a read-only stream on the resolved file. A resolved path with no
            ' file behind it leaves FileStream unset and Validated unchanged.
            Dim localPath As String = Nothing
            If Not TryGetFtpPath(e.Name, localPath) Then
                e.Validated = False
            ElseIf System.IO.File.Exists(localPath) Then
                e.FileStream = System.IO.File.OpenRead(localPath)
            End If

        Catch
            e.Validated = False
        End Try
    End Sub

    ''' <summary>
    ''' Represents the method that will handle the <b>StoreFile</b> event of an FTP_Server.
    ''' </summary>
    Public Sub OnStoreFile(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs) Handles FtP_Server1.StoreFile
        Try
            ' e.Name: incoming file
            ' Overwrite any matching file in the FTP Root folder and assign a write stream
            ' e.FileStream: stream object
            ' This stream implementation must include a property e.FileStream.Length that is live.
            ' It must grow continuously in order to be usefull as an upload progress indicator.

            Dim localPath As String = Nothing
            ' Names that resolve outside the FTP root are rejected before anything is created.
            If Not TryGetFtpPath(e.Name, localPath) Then
                e.Validated = False
                Return
            End If

            ' An existing file is deleted and recreated rather than appended to, so storing the
            ' same name again replaces its content. The new stream is handed to the server to
            ' receive the incoming bytes.
            If Not System.IO.File.Exists(localPath) Then
                e.FileStream = System.IO.File.Create(localPath)
            Else
                System.IO.File.Delete(localPath)
                e.FileStream = System.IO.File.Create(localPath)
            End If
            ' Setting the state to in-progress here is how the polling loop in run_upload_files
            ' learns the transfer has started. If File.Create throws, the catch leaves the state
            ' at FTPWaiting.
            Interlocked.Exchange(m_FTPUploadState, FTPUploadStates.FTPUploadInProgress)

        Catch
            e.Validated = False
        End Try
    End Sub

    ''' <summary>
    ''' Represents the method that will handle the <b>DeleteFile</b> event of an FTP_Server.
    ''' </summary>
    Public Sub OnDeleteFile(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs) Handles FtP_Server1.DeleteFile

        ' delete requested file

        Dim localPath As String = Nothing
        ' Deletes only an existing file inside the root. A missing file and a rejected path both
        ' answer with Validated False.
        If TryGetFtpPath(e.Name, localPath) AndAlso System.IO.File.Exists(localPath) Then
            System.IO.File.Delete(localPath)
        Else
            e.Validated = False
        End If

    End Sub

    ''' <summary>
    ''' Represents the method that will handle the <b>DirExists</b> event of an FTP_Server.
    ''' </summary>
    Public Sub OnDirExists(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs) Handles FtP_Server1.DirExists
        ' use this to validate the path specified by player
        ' e.Validated is set to False if no matching directory exists for the path specified in e.Name

        Dim localPath As String = Nothing
        ' Validated is only ever set to False here, never to True, so a valid directory keeps
        ' whatever value the server passed in.
        If Not (TryGetFtpPath(e.Name, localPath) AndAlso System.IO.Directory.Exists(localPath)) Then
            e.Validated = False
        End If

    End Sub

    ''' <summary>
    ''' Resolves an FTP name to a full local path under m_FtpRoot and reports whether it stays
    ''' inside that root. The name is appended to m_FtpRoot with no separator, so names are expected
    ''' to start with one. With root C:\ftp, "/a.jpg" gives C:\ftp\a.jpg and passes, "/../x" gives
    ''' C:\x and fails, and "2/x" gives C:\ftp2\x and fails because the prefix includes the trailing
    ''' separator. Malformed names that make GetFullPath throw return False with fullPath Nothing.
    ''' </summary>
    Private Function TryGetFtpPath(ByVal name As String, ByRef fullPath As String) As Boolean
        Dim basePath As String
        Try
            basePath = System.IO.Path.GetFullPath(m_FtpRoot + System.IO.Path.DirectorySeparatorChar)
            fullPath = System.IO.Path.GetFullPath(m_FtpRoot + name)
        Catch
            fullPath = Nothing
            Return False
        End Try
        ' The second test admits the root itself: for an empty name fullPath is C:\ftp, which
        ' fails the prefix test but equals the base once a separator is added. Both comparisons
        ' ignore case, as Windows paths do.
        Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) OrElse _
            String.Equals(fullPath + System.IO.Path.DirectorySeparatorChar, basePath, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Represents the method that will handle the <b>AuthUser</b> event of an FTP_Server.
    ''' </summary>
    Public Sub OnAuthUser(ByVal sender As Object, ByVal e As AuthUser_EventArgs) Handles FtP_Server1.AuthUser
        ' the player logs on without a password
        ' Setting this value to false will not allow the user to issue stor commands

        e.Validated = True

    End Sub

    ''' <summary>
    ''' Represents the method that will handle the <b>UploadProgrss</b> event of an FTP_Server.
    ''' </summary>
    Public Sub OnUploadProgrss(ByVal sender As Object, ByVal e As UploadProgress_EventArgs) Handles FtP_Server1.UploadProgress
        ' this is the critical part that tells if upload was complete or failed

        ' this event is triggered by bytes received from the remote FTP client
        ' which are written to the file stream supplied in the OnStoreFile() event

        ' condition for success is that e.Complete is true and e.Error is false
        ' the watchdog timer decides when the progress screen is updated

        If Interlocked.Read(ProgressTimerElapsed) <> 0 OrElse e.Complete Then
            'Use the watchdog timer to detect when we need to update progress screen
            Interlocked.Exchange(ProgressTimerElapsed, False)

            ' The flag has just been cleared, so after this message the next one waits for another
            ' timer tick unless the transfer completes first.
            Dim upcount As String = Utilities.FormatBigNumber(e.BytesUploaded)

            RaiseTLEvent(TLEventType.ETMessage, ftpPlayer, "Uploading " + e.FileName + " ... " + upcount, Nothing)

            If e.Complete Then

                ' On completion the value jumps to the end of this file's 100-point slot, and
                ' m_FTPFileCount then moves on to the next slot. With two files already done, the
                ' third completion reports 300.
                RaiseET_command_progress(CInt(m_FTPFileCount * 100) + 100, m_FTPMaxProgress)
                m_FTPFileCount += 1
            Else
                ' calculate the percent as a fraction expressed as a 100 point total.
                Dim trans_frac As Double = CDbl((m_TotalBytesThisFile - e.BytesUploaded)) / CDbl(m_TotalBytesThisFile) ' a fraction    
                ' The percent comes from the remaining fraction. For a 1000-byte file with 250
                ' bytes received, 750/1000 = 0.75 gives 100 - 75 = 25, and with m_FTPFileCount 1
                ' the reported value is 125. If more bytes arrive than the size recorded by
                ' run_upload_files, the fraction goes negative and the clamp below caps the
                ' percent at 100.
                Dim trans_percent As Integer = 100 - System.Convert.ToInt16(trans_frac * 100)          ' expressed as a percent... 
                ' guard against rounding
                If trans_percent > CInt(100) Then trans_percent = 100
                If trans_percent < CInt(0) Then trans_percent = 0
                RaiseET_command_progress(CInt(m_FTPFileCount * 100) + trans_percent, m_FTPMaxProgress)
            End If
        End If

        ' The state change happens on every completion, independent of the throttled message
        ' above. e.Error selects the error state, which makes run_upload_files stop the whole run.
        If e.Complete Then
            If e.Error Then
                Interlocked.Exchange(m_FTPUploadState, FTPUploadStates.FTPUploadCompleteWithError)
            Else
                Interlocked.Exchange(m_FTPUploadState, FTPUploadStates.FTPUploadComplete)
            End If

        End If


    End Sub

    Private Sub TimerHandler(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        ' Only raises the flag; True is stored as a nonzero value, which is all OnUploadProgrss
        ' tests. The next message comes from the next UploadProgress event, so no progress text
        ' appears while no bytes arrive.
        Interlocked.Exchange(ProgressTimerElapsed, True)
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Serves cfg.splashFile over HTTP under its bare file name, sends the player a system command
    ''' to download it and waits for the transfer. On success it returns True without raising a
    ''' completion event, leaving that to the caller. Each failure raises a completion event with a
    ''' count of 1 and returns False.
    ''' </summary>
    Private Function InternalRunLoadSpash(ByVal cfg As loadSPLASH) As Boolean

        Dim player As PlayerObj = cfg.player

        Dim Server As HTTPRedirector = New HTTPRedirector("")

        Dim iReturnCount As Integer
        Dim strCmd As String
        iReturnCount = 0
        Dim transffer_message As String = ""
        Dim namepart As String = IO.Path.GetFileName(cfg.splashFile)

        ' Only the file name part is served; for example, a path ending in logo.png is published
        ' as logo.png.
        Server.Add(namepart, cfg.splashFile, False)

        Dim res As SNMPResult
        ' This local Commander shadows the Me.Commander field inside the method, so every SNMPSet
        ' below goes straight to the SNMP interface.
        Dim Commander As PlayerMP400Av2.ISNMPCommander = Me.Commander.SNMP

        Dim ipAddress As String = ""
        If cfg.bAutoDetectServerIP Then
            If Not AutoDetectServerIP(player.IPAddress, ipAddress) Then
                RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to detect HTTP server IP" + vbCrLf, Nothing)
                iReturnCount = 1
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load splash screen failed!", New CompleteStatus(iReturnCount, False))
                Return False
            End If
        Else
            ipAddress = cfg.serverIP
        End If

        Dim tmpServer As String = "http://" + ipAddress + ":" + CStr(cfg.serverPort)
        ' Cancellation is checked only once, before the server starts; a cancel during the
        ' download is not seen here.
        If Me.IsCanceled Then
            Dim status = New CompleteStatus(1, True)
            RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" + vbCrLf, status)
            Return False
        End If

        Me.StartHttpServer(Server, cfg.serverPort)

        Dim urlFile As String = tmpServer + "/" + namepart

        ' setup strCmd with Values user filled out
        strCmd = cfg.splash_passcode + ";downloadsplash;" + urlFile
        res = Commander.SNMPSet("enterprises.nordalia.tsiHD.system.80.0", player.IPAddress, 161, "public", strCmd, PlayerMP400Av2.ISNMPCommander.Type.OctetString)


        If res.snmpError Then
            RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set system command" + vbCrLf, Nothing)
            iReturnCount = 1
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load splash screen failed!", New CompleteStatus(iReturnCount, False))
            Return False

        End If

        ' The splash counts as delivered only when WaitTransfer returns True.
        If WaitTransfer(player, transffer_message) Then
            RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for splash screen", Nothing)
        Else
            RaiseTLEvent(TLEventType.ETError, player, "Download failed for load splash screen", Nothing)
            ' iReturnCount is still 0 on this path, so the reported count is 1, as on the other
            ' failures.
            iReturnCount += 1
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load splash screen failed!", New CompleteStatus(iReturnCount, False))
            Return False
        End If

        Return True

    End Function


    ''' <summary>
    ''' Reads the player's modulator status through internal_modulator_status and reports only the
    ''' outcome. When it returns False, f is raised as the error text and the completion event
    ''' carries CompleteStatus(1, False); otherwise it carries CompleteStatus(0, False). Neither
    ''' completion event names the player.
    ''' </summary>
    Private Sub run_get_modulator(ByVal obj As args_get_modulator)
        Dim cfg As args_get_modulator = obj
        Dim player As PlayerObj
        player = cfg.player
        Dim f = ""

        If internal_modulator_status(player, f) = False Then
            RaiseTLEvent(TLEventType.ETError, player, f, Nothing)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get modulator settings failed!", New CompleteStatus(1, False))
            Return
        End If

        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get modulator settings completed successfully", New CompleteStatus(0, False))
    End Sub


End Class
