' Pushes a published schedule and its media to one or more players, then tells each player to
' reload its scheduler. The steps for each player run in a fixed order. First an SNMP query
' confirms the Scheduler app is present. Next the player's file list is fetched and compared with
' the local videos, images and browser files. The files that differ are served over the embedded
' HTTP redirector while SNMP set commands make the player fetch them one at a time. Last, a TCP
' RELOAD is sent. Progress gives each player a 100-unit band, and the errors gathered in one
' shared list decide the final completion event. Nested classes below are the argument, result and
' event payload types passed between the loader's commands.
Imports PlayerMP400Av2
Imports CLWebServer
Imports System.IO
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports CCMServerLib

Partial Public Class TNETLoader

    ''' <summary>
    ''' Runs the whole load-scheduler command for every player in obj.players. A failure on one
    ''' player usually skips to the next player, while a cancellation ends the method at once with
    ''' CompleteStatus(1, True). Cancellation skips both the idle-loop reset and the error summary
    ''' at the end.
    ''' </summary>
    Private Sub run_load_scheduler(ByVal obj As args_load_scheduler)

        Dim Data As args_load_scheduler = obj
        Dim sfl_player As SmartFileList
        Dim sfl_orig As SmartFileList
        Dim sfl_target As SmartFileList
        Dim sfl_missing As SmartFileList
        Dim sfl_os As SmartFileList
        Dim server As HTTPRedirector
        Dim ErrorLst As List(Of String)
        Dim MsgStr As String

        Dim sfi As SmartFileItem

        Dim tempError As SmartFileList

        Dim PBMax As Integer
        Dim playerCount As Integer

        Dim i As Integer
        Dim fi As FileInfo
        Dim newfn As String
        Dim newfi As FileInfo
        Dim ErrCount As Integer
        Dim downloadSizeBytes As Double

        Dim player As PlayerObj

        ' These lists are created once and reused for every player. sfl_os collects everything to
        ' send: the browser files always, and target files only when the player lacks a same-size
        ' copy.
        sfl_target = New SmartFileList()
        sfl_player = New SmartFileList()
        sfl_orig = New SmartFileList()
        sfl_os = New SmartFileList()
        sfl_missing = New SmartFileList()
        ' The redirector maps short file names to local paths, so a player can fetch each file by
        ' name from the base URL built later.
        server = New HTTPRedirector(Data.serverFilePath)
        ErrorLst = New List(Of String)
        MsgStr = ""
        ' Each player owns a 100-unit slice of the progress range. With 3 players the maximum is
        ' 300, and the second player reports between 100 and 200.
        PBMax = Data.players.Count() * 100
        playerCount = 0

        RaiseET_command_progress(1, PBMax)
        ' Keyed by bare file name, so the first path seen for a name wins. Videos are added before
        ' images, so a video shadows a same-named image.
        Dim fileToSendList As Dictionary(Of String, PlaylistItem) = New Dictionary(Of String, PlaylistItem)
        'copy all videos to the media folder
        For Each strFileName As String In Data.VideosToCopy
            Dim pli As PlaylistItem = New PlaylistItem
            pli.FileName = strFileName
            pli.Type = PlaylistItem.PlaylistItemType.pliVideo

            Dim fileNameOnly As String = IO.Path.GetFileName(strFileName)
            Dim filePath As String = IO.Path.GetDirectoryName(strFileName)

            ' Entries whose directory part is exactly "player:" are left out of the send list
            ' entirely.
            If filePath <> "player:" Then
                If fileToSendList.ContainsKey(fileNameOnly) = False Then
                    fileToSendList.Add(fileNameOnly, pli)
                End If
            End If
        Next
        'copy all images to the media folder
        For Each strFileName As String In Data.ImagesToCopy
            Dim pli As PlaylistItem = New PlaylistItem
            pli.FileName = strFileName
            pli.Type = PlaylistItem.PlaylistItemType.pliImage

            Dim fileNameOnly As String = IO.Path.GetFileName(strFileName)
            Dim filePath As String = IO.Path.GetDirectoryName(strFileName)

            If filePath <> "player:" Then
                If fileToSendList.ContainsKey(fileNameOnly) = False Then
                    fileToSendList.Add(fileNameOnly, pli)
                End If
            End If
        Next

        Dim dirInfo As IO.DirectoryInfo
        Dim fie As KeyValuePair(Of String, PlaylistItem)
        Dim wkPlaylistItem As PlaylistItem
        Dim fli As FileInfo
        Dim resultData As PlayerMP400Av2.SNMPResult
        Dim fileDownloadRedundancy As Integer
        Dim CommandStatus1 As String
        Dim st As SmartFileItem
        Dim playerFilesExist As Boolean
        Dim uri As String
        Dim strServerURL As String
        Dim bDownloadComplete As Boolean
        Dim iTotalCount As Integer
        Dim strSMURL As String
        Dim downloadRetry As Integer
        Dim MediaType As ExistingListObj.MP500FileTypes
        Dim currentCount As Integer
        Dim percentComplete As Integer
        Dim strErrMsg As String

        playerCount = 0
        For Each player In Data.players
            playerCount += 1
            ' The lists carry the previous player's entries, so they are emptied here to stop
            ' files from leaking into this player's comparison and download set.
            If playerCount > 1 Then
                Call sfl_target.Clear()
                Call sfl_player.Clear()
                Call sfl_orig.Clear()
                Call sfl_os.Clear()
                Call sfl_missing.Clear()
            End If
            ' Uses the name with the IP in brackets when a name is set, and the bare IP otherwise.
            If (player.PlayerName.Length <> 0) Then
                RaiseTLEvent(TLEventType.ETMessage, player, "Loading schedule to player " + player.PlayerName + "(" + player.IPAddress + ") ...", Nothing)
            Else
                RaiseTLEvent(TLEventType.ETMessage, player, "Loading schedule to player " + player.IPAddress + " ...", Nothing)
            End If

            'first, check if scheduler is loaded

            resultData = Me.Commander.SNMP.SNMPGet("enterprises.technovare.tsiHD.system.36.0", player.IPAddress, 161, "public")
            ' An SNMP failure skips only this player. The X-app version text must also contain
            ' "Scheduler", or the player is skipped with a hint to load the application.
            If (resultData.snmpError = True) Then
                Call RaiseTLErrorEvent(player, "ERROR: Failed to get X-app version", ErrorLst)
                Continue For
            End If
            If (resultData.resultMessage.Contains("Scheduler") = False) Then
                Call RaiseTLErrorEvent(player, "ERROR: Player must have Scheduler X-App loaded. Go to Maintenance -> Load Application", ErrorLst)
                Continue For
            End If
            'Second, get the player's file list
            Dim args As args_smart_get_files
            args = New args_smart_get_files
            args.forceUpdate = False
            ' A player not marked InSync forces a fresh file listing instead of relying on cached
            ' data.
            If player.InSync = False Then
                args.forceUpdate = True
            End If

            args.mac = player.MACAddress
            args.player = player

            Dim ed As ed_smart_get_files
            ed = New ed_smart_get_files
            Dim retValue As Integer
            ' Return codes: 0 means the listing failed and only this player is skipped. -1 means
            ' the user cancelled and the whole operation ends. Any other value continues with ed
            ' filled in.
            retValue = Me._run_smart_get_files(args, ed)
            If (retValue = 0) Then
                RaiseTLErrorEvent(player, "ERROR: Failed to get existing files on player", ErrorLst)
                Continue For
            ElseIf (retValue = -1) Then
                RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                Exit Sub
            End If

            ' When the listing reports the player in sync, the locally held existing-file list is
            ' used. Otherwise the list just read from the player is used.
            If (ed.inSync = True) Then
                sfl_player = player.ExistingList.GetSmartFileList
            Else
                sfl_player = ed.filesOnPlayer
            End If


            'generate the movie list
            'check each video in the playlist
            For Each fie In fileToSendList
                If (IsCanceled() = True) Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Exit Sub
                End If
                wkPlaylistItem = fie.Value
                ' Tuner and stream items have no local file to send. Entries built above are only
                ' video or image, so this guards other item types.
                If (wkPlaylistItem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner) OrElse (wkPlaylistItem.Type = PlaylistItem.PlaylistItemType.pliChannelStream) Then
                    Continue For
                End If

                fli = New FileInfo(wkPlaylistItem.FileName)
                ' A missing local file is recorded with size 0 rather than failing at once.
                ' Whether the player already holds it is decided after the browser files are
                ' gathered.
                If (fli.Exists = False) Then
                    sfl_missing.Add(wkPlaylistItem.FileName, CLng(0))
                    Continue For
                End If
                sfi = New SmartFileItem(fli.FullName, fli.Length)
                ' The tag carries the media type. Later it selects the matching player file type
                ' during comparison and the SNMP store command during download.
                If (wkPlaylistItem.Type = PlaylistItem.PlaylistItemType.pliImage) Then
                    sfi.Tag = ExistingListObj.MP500FileTypes.Picture
                Else
                    sfi.Tag = ExistingListObj.MP500FileTypes.Video
                End If
                sfl_target.Add(sfi)

                ' Without server copying, the redirector serves the file straight from its
                ' original path. With copying, the file is copied into serverFilePath only when no
                ' copy exists there or the sizes differ. A copy error is reported, but the file
                ' stays in the target list.
                If (obj.serverCopyFiles = False) Then
                    Call server.Add(fli.Name, fli.FullName, False)
                Else
                    newfn = obj.serverFilePath + "/" + fli.Name
                    newfi = New FileInfo(newfn)
                    If (newfi.Exists = False) OrElse (newfi.Length <> fli.Length) Then
                        Try
                            RaiseTLEvent(TLEventType.ETMessage, player, "Copying: " + wkPlaylistItem.FileName, Nothing)
                            Call File.Copy(wkPlaylistItem.FileName, newfn, True)
                        Catch ex As System.Exception
                            Call RaiseTLErrorEvent(player, "ERROR: File copy error, " + wkPlaylistItem.FileName, ErrorLst)
                        End Try
                    End If
                End If
            Next
            ' First checkpoint inside this player's band: +10 once the target list is built.
            RaiseET_command_progress(((playerCount - 1) * 100) + 10, PBMax)

            ' copy the browser folder items to the media folder
            dirInfo = New IO.DirectoryInfo(Data.schedulePublishDir + "/browser")
            ' Every top-level file in the publish folder's browser subfolder goes straight into
            ' the send list, without comparison against the player, so these files are sent on
            ' every load.
            For Each fi In dirInfo.GetFiles("*.*", SearchOption.TopDirectoryOnly)
                sfi = New SmartFileItem(fi.FullName, fi.Length)
                sfi.Tag = ExistingListObj.MP500FileTypes.Browser
                sfl_os.Add(sfi)
                If (obj.serverCopyFiles = False) Then
                    Call server.Add(fi.Name, fi.FullName, False)
                End If
            Next
            RaiseET_command_progress(((playerCount - 1) * 100) + 20, PBMax)

            ' Missing local files are checked with NotInThisList against the player's list. Any
            ' entry it returns is reported and the player is skipped. If none is returned, the
            ' missing files only produce warnings and loading goes on.
            If (sfl_missing.Count <> 0) Then
                tempError = sfl_missing.NotInThisList(sfl_player, True, True)
                If (tempError.Count() <> 0) Then
                    For Each sfi In tempError.List
                        Call RaiseTLErrorEvent(player, "ERROR: File not found and cannot be downloaded, " + sfi.FullName, ErrorLst)
                    Next
                    Continue For
                Else
                    For Each sfi In sfl_missing.List
                        Call RaiseTLEvent(TLEventType.ETMessage, player, "Warning! File not found on computer, but exists on player, " + sfi.FullName, Nothing)
                    Next
                End If
            End If

            'Third, build a list of files that need to be downloaded
            For Each st In sfl_target.List
                playerFilesExist = True
                For Each st2 As SmartFileItem In sfl_player.List
                    If (st.Name = st2.Name) Then
                        Dim fileType1 As ExistingListObj.MP500FileTypes = CType(st.Tag, ExistingListObj.MP500FileTypes)
                        Dim fileType2 As ExistingListObj.MP500FileTypes = CType(st2.Tag, ExistingListObj.MP500FileTypes)
                        If (fileType1 = fileType2) Then
                            If (st.Size <> st2.Size) Then
                                Exit For
                            End If
                            playerFilesExist = False
                            Exit For
                        End If
                    End If
                Next
                If (playerFilesExist) Then
                    'file does not exist, add it to download list
                    sfl_os.Add(st)
                End If
            Next

            ' Reports the full send list, browser files included, before any transfer begins.
            RaiseTLEvent(TLEventType.ETMessage, player, MakeDownloadList(sfl_os), Nothing)

            fileDownloadRedundancy = 1

            If (sfl_os.Count() <> 0) Then
                ' The summed size is divided by 1000 and must fit under the player's freeSpace
                ' less a margin of 200000. For example, 150,000,000 bytes gives 150,000, and a
                ' freeSpace of 300,000 leaves 100,000, so this player is skipped.
                downloadSizeBytes = sfl_os.TotalFileSize() / 1000
                If (downloadSizeBytes > (ed.freeSpace - 200000)) Then
                    RaiseTLErrorEvent(player, "ERROR: Not enough free space to download files, please use File Manager to delete old files", ErrorLst)
                    Continue For
                End If
                'open the web server
                strSMURL = ""
                If Data.bAutoDetectServerIP = True Then
                    If AutoDetectServerIP(player.IPAddress, strSMURL) = False Then
                        RaiseTLErrorEvent(player, "ERROR: Failed to detect HTTP server IP", ErrorLst)
                        Continue For
                    End If
                Else
                    strSMURL = Data.ServerIP
                End If
                uri = "http://" + strSMURL + ":" + CStr(Data.ServerPort)

                If (IsCanceled() = True) Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Exit Sub
                End If

                ' The HTTP server is started only when this player has something to send, and the
                ' download-active flag is set atomically because other threads read it.
                StartHttpServer(server, Data.ServerPort)
                Call Interlocked.Exchange(m_bServerDownloadActive, True)
                RaiseTLEvent(TLEventType.ETMessage, player, "Downloading in progress ...", Nothing)

                currentCount = 0                  ' initialize the progress counter
                iTotalCount = sfl_os.Count()
                For Each sfi In sfl_os.List

                    ' The loop runs from 0 to fileDownloadRedundancy inclusive, so a value of 1
                    ' means a two-second pause before each file.
                    For i = 0 To fileDownloadRedundancy
                        System.Threading.Thread.Sleep(1000)
                    Next

                    strServerURL = uri + "/" + sfi.Name
                    currentCount += 1

                    MediaType = ExistingListObj.MP500FileTypes.Video
                    ' An untagged item falls back to the video store command.
                    If (IsNothing(sfi.Tag) = False) Then
                        MediaType = Convert.ToInt32(sfi.Tag)
                    End If
                    ' One retry is allowed per file. It applies only to the two download-status
                    ' messages checked below, and waits two seconds before resending the store
                    ' command.
                    downloadRetry = 1
                    bDownloadComplete = False
                    Do
                        If (IsCanceled() = True) Then
                            System.Threading.Thread.Sleep(2000)
                            RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                            Exit Sub
                        End If

                        ' Every branch clears the redirector and serves only the current file, so
                        ' the player can fetch nothing but the file it was just told to store.
                        If (MediaType = ExistingListObj.MP500FileTypes.Video) Then
                            Call server.Clear()
                            Call server.Add(sfi.Name, sfi.FullName, False)

                            resultData = Me.Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storeVideoFile.0", player.IPAddress, 161, "public", strServerURL, ISNMPCommander.Type.STRING)
                            If (resultData.snmpError = True) Then
                                Call RaiseTLErrorEvent(player, "ERROR: Failed to set storeVideoFile", ErrorLst)
                                ' Continue For inside this Do applies to the enclosing per-file
                                ' loop, so a failed SNMP set skips this file and moves to the next
                                ' one.
                                Continue For
                            End If

                            strErrMsg = ""
                            ' Video transfers use WaitTransfer's default extra argument, while
                            ' pictures and browser files pass 3. On success the file is added to
                            ' the player's cached existing list, so a later in-sync load will not
                            ' send it again.
                            If (WaitTransfer(player, strErrMsg)) Then
                                Call RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for " + sfi.Name, Nothing)
                                Call PlayerDataObj.Instance().AddFileToExistingList(player.MACAddress, sfi.Name, sfi.Size, ExistingListObj.MP500FileTypes.Video)
                            Else
                                If (strErrMsg.Contains("Download Status: File too small, bad server address")) OrElse
                                   (strErrMsg.Contains("Download Status: Other transfer error, file likely not found")) Then
                                    If (downloadRetry > 0) Then
                                        downloadRetry -= 1
                                        RaiseTLEvent(TLEventType.ETMessage, player, "Retrying ...", Nothing)
                                        System.Threading.Thread.Sleep(2000)
                                        Continue Do
                                    End If
                                End If
                                ' Any other failure, or one that has used its retry, is recorded.
                                ' Processing then moves on to the next file, unless the message
                                ' reports an SNMP communication error (skip this file) or
                                ' cancellation (end everything).
                                Call RaiseTLErrorEvent(player, "Download failed for " + sfi.Name, ErrorLst)
                                If (strErrMsg.Contains("SNMP Communication error")) Then
                                    Call RaiseTLErrorEvent(player, "ERROR: Communication error", ErrorLst)
                                    Continue For
                                ElseIf (strErrMsg.Contains("canceled")) Then
                                    Call RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                    Exit Sub
                                End If
                            End If
                        ElseIf (MediaType = ExistingListObj.MP500FileTypes.Picture) Then
                            Call server.Clear()
                            Call server.Add(sfi.Name, sfi.FullName, False)

                            resultData = Me.Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storeImageFile.0", player.IPAddress, 161, "public", strServerURL, ISNMPCommander.Type.STRING)
                            If (resultData.snmpError = True) Then
                                Call RaiseTLErrorEvent(player, "ERROR: Failed to set storeImageFile", ErrorLst)
                                Continue For
                            End If
                            strErrMsg = ""
                            If (WaitTransfer(player, strErrMsg, 3)) Then
                                Call RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for " + sfi.Name, Nothing)
                                Call PlayerDataObj.Instance().AddFileToExistingList(player.MACAddress, sfi.Name, sfi.Size, ExistingListObj.MP500FileTypes.Picture)
                            Else
                                If (strErrMsg.Contains("Download Status: File too small, bad server address")) OrElse
                                   (strErrMsg.Contains("Download Status: Other transfer error, file likely not found")) Then
                                    If (downloadRetry > 0) Then
                                        downloadRetry -= 1
                                        RaiseTLEvent(TLEventType.ETMessage, player, "Retrying ...", Nothing)
                                        System.Threading.Thread.Sleep(2000)
                                        Continue Do
                                    End If
                                End If
                                Call RaiseTLErrorEvent(player, "Download failed for " + sfi.Name, ErrorLst)
                                If (strErrMsg.Contains("SNMP Communication error")) Then
                                    Call RaiseTLErrorEvent(player, "ERROR: Communication error", ErrorLst)
                                    Continue For
                                ElseIf (strErrMsg.Contains("canceled")) Then
                                    Call RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                    Exit Sub
                                End If
                            End If
                        Else
                            Call server.Clear()
                            Call server.Add(sfi.Name, sfi.FullName, False)

                            resultData = Me.Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storeBrowserFile.0", player.IPAddress, 161, "public", strServerURL, ISNMPCommander.Type.STRING)
                            If (resultData.snmpError = True) Then
                                Call RaiseTLErrorEvent(player, "ERROR: Failed to set storeBrowserFile", ErrorLst)
                                Continue For
                            End If

                            strErrMsg = ""
                            If (WaitTransfer(player, strErrMsg, 3)) Then
                                Call RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for " + sfi.Name, Nothing)
                                Call PlayerDataObj.Instance().AddFileToExistingList(player.MACAddress, sfi.Name, sfi.Size, ExistingListObj.MP500FileTypes.Browser)
                            Else
                                If (strErrMsg.Contains("Download Status: File too small, bad server address")) OrElse
                                   (strErrMsg.Contains("Download Status: Other transfer error, file likely not found")) Then
                                    If (downloadRetry > 0) Then
                                        downloadRetry -= 1
                                        RaiseTLEvent(TLEventType.ETMessage, player, "Retrying ...", Nothing)
                                        System.Threading.Thread.Sleep(2000)
                                        Continue Do
                                    End If
                                End If
                                Call RaiseTLErrorEvent(player, "Download failed for " + sfi.Name, ErrorLst)
                                If (strErrMsg.Contains("SNMP Communication error")) Then
                                    Call RaiseTLErrorEvent(player, "ERROR: Communication error", ErrorLst)
                                    Continue For
                                ElseIf (strErrMsg.Contains("canceled")) Then
                                    Call RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                    Exit Sub
                                End If
                            End If
                        End If
                        ' Reached after success or after a final, non-retried failure, so the Do
                        ' loop runs once, or twice when the retry fires.
                        bDownloadComplete = True
                    Loop Until (bDownloadComplete = True)

                    ' The download stage uses units 20 to 80 of the player's band. With 4 files,
                    ' after the 2nd file percentComplete is 60*2/4 = 30, so the second player
                    ' reports 100+20+30 = 150. A fractional quotient is rounded when it is stored
                    ' in the Integer.
                    percentComplete = (60 * currentCount) / iTotalCount
                    RaiseET_command_progress(((playerCount - 1) * 100) + 20 + percentComplete, PBMax)

                    If (IsCanceled() = True) Then
                        System.Threading.Thread.Sleep(2000)        'give time for the threads to exit normally
                        RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                        Exit Sub
                    End If

                    If (sfi.Size <= 20000000) Then
                        fileDownloadRedundancy = 1
                    ElseIf (sfi.Size <= 60000000) Then
                        fileDownloadRedundancy = 2
                    ElseIf (sfi.Size <= 100000000) Then
                        fileDownloadRedundancy = 4
                    ElseIf (sfi.Size <= 200000000) Then
                        fileDownloadRedundancy = 8
                    Else
                        fileDownloadRedundancy = 10
                    End If
                    fileDownloadRedundancy = 1

                Next
            End If
            ' This checkpoint is reported even when nothing needed sending.
            RaiseET_command_progress(((playerCount - 1) * 100) + 80, PBMax)

            If (IsCanceled() = True) Then
                System.Threading.Thread.Sleep(2000)        'give time for the threads to exit normally
                RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                Exit Sub
            End If

            'settle time for webserver
            For i = 0 To fileDownloadRedundancy
                System.Threading.Thread.Sleep(1000)
            Next

            RaiseET_command_progress(((playerCount - 1) * 100) + 90, PBMax)
            CommandStatus1 = ""

            ' A failed RELOAD is recorded, but it does not stop the remaining players. MsgStr
            ' carries the failure text into the error message.
            If (SchedulerXAPPCmd.SendTCPCommand(player.IPAddress, "RELOAD", CommandStatus1, MsgStr, 12800) = False) Then
                RaiseTLErrorEvent(player, "ERROR: Failed to start scheduler:" + MsgStr, ErrorLst)
            Else
                Call RaiseTLEvent(TLEventType.ETMessage, player, "Schedule loaded" + vbCrLf, Nothing)
            End If

        Next

        ' With exactly one player the idle-loop reset targets that player's IP with an extra
        ' argument of 2. Otherwise the no-argument overload is called.
        If (Data.players.Count = 1) Then
            Call ResetIdleLoop(Data.players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        ' playerCount has reached the number of players here, so this reports the maximum. For 3
        ' players that is 200+100 = 300.
        RaiseET_command_progress(((playerCount - 1) * 100) + 100, PBMax)


        ' ErrorLst is passed to every RaiseTLErrorEvent call above, and its count becomes the
        ' completion status. Each entry is echoed first, so the last messages shown are the
        ' gathered errors.
        ErrCount = ErrorLst.Count
        If (ErrCount <> 0) Then
            RaiseTLEvent(TLEventType.ETMessage, Nothing, vbCrLf + "Error List: ", Nothing)
            For Each strLastError As String In ErrorLst
                RaiseTLEvent(TLEventType.ETMessage, Nothing, strLastError, Nothing)
            Next

            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, vbCrLf + "Load/Play failed! May need to try again.", New CompleteStatus(ErrCount, False))
            Exit Sub
        End If

        ' Success is reported only when ErrorLst holds no entries.
        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load/Play successful", New CompleteStatus(0, False))
    End Sub

    ''' <summary>
    ''' Defines the set of 6 buttons for configuring any of the modes (Video, Menu, Times, etc)
    ''' </summary>
    Public Class Set6ButtonCfg
        ''' <summary>
        ''' Target player and HTTP port for the button configuration. The last two fields choose
        ''' between a detected server address and serverIP.
        ''' </summary>
        Public player As PlayerObj
        Public serverPort As Integer
        Public configData As String
        ''' <summary>
        ''' Defaults to False, so a new instance describes applying configData rather than removing
        ''' a configuration.
        ''' </summary>
        Public removeConfiguration As Boolean = False
        Public bAutoDetectServerIP As Boolean = True
        Public serverIP As String
    End Class
    Partial Public Class Set6ButtonCfgTag
        ''' <summary>
        ''' Idle-mode details for the button configuration: the source kind plus the playlist and
        ''' layout it may use.
        ''' </summary>
        Public idleSourceType As MP500ButtonConfiguration.MP500SourceTypes
        Public idlePlaylist As PlayListObj
        Public idleTemplateZCL As EvlaLia.LayoutCanvas
    End Class

#Region "Tasks"
    ''' <summary>
    ''' Task parameters for a general download. The two trailing option flags default to False when
    ''' not set.
    ''' </summary>
    Public Class DownloadData
        Public players As List(Of PlayerObj)
        Public serverFilePath As String
        Public serverPort As Integer
        Public serverIP As String
        Public serverCopyFiles As Boolean
        Public bAutoDetectServerIP As Boolean
        Public bDeleteFilesNotInPlayList As Boolean = False
        Public bDoNotLoop As Boolean = False
    End Class
    Public Class UpgradeData
        Public players As List(Of PlayerObj)
        Public serverPort As Integer
        ''' <summary>
        ''' Defaults to True, so an upgrade is taken as firmware unless the caller clears it.
        ''' </summary>
        Public IsFirmware As Boolean = True
        Public fileName As String
        ''' <summary>
        ''' Server address detection is on by default. serverIP applies when it is switched off.
        ''' </summary>
        Public bAutoDetectServerIP As Boolean = True
        Public serverIP As String
    End Class
    Public Class AutoModeData
        Public players As List(Of PlayerObj)
        Public serverFilePath As String
        Public serverPort As Integer
        Public serverIP As String
        Public serverCopyFiles As Boolean
    End Class
    Public Class StatusData
        Public players As List(Of PlayerObj)
    End Class
#End Region

#Region "Status"
    ''' <summary>
    ''' Player playback state: whether a browser page or video is running, and which URL or file.
    ''' </summary>
    Public Class PlayerStatus
        Public BrowserPlaying As Boolean
        Public BrowserURL As String
        Public VideoPlaying As Boolean
        Public VideoFile As String
    End Class
#End Region

#Region "EventData"
    ''' <summary>
    ''' Completion payload. The cancellation paths in run_load_scheduler send (1, True), a failed
    ''' load sends the error count with False, and success sends (0, False).
    ''' </summary>
    Public Class CompleteStatus
        Public errorCount As Integer = 0
        Public Canceled As Boolean = False
        Public Sub New(ByVal errCount As Integer, ByVal iscanceled As Boolean)
            errorCount = errCount
            Canceled = iscanceled
        End Sub
    End Class

    Public Class FormatMediaData
        Public PlayerIP As String
        ''' <summary>
        ''' The upgrade data in UD is read only when UpgradeAfterFormat is set, and both default to
        ''' off or Nothing.
        ''' </summary>
        Public UpgradeAfterFormat As Boolean = False
        Public UD As UpgradeData = Nothing
        Public splash As loadSPLASH = Nothing
    End Class

    Public Class ProgressCounterData
        Public HumanReadableBytes As String
        Public Percent As String
        ''' <summary>
        ''' Formats the byte count through Utilities.FormatBigNumber and appends a percent sign to
        ''' the percentage, so pct 45 becomes "45%".
        ''' </summary>
        Public Sub New(downloaded_size As Long, pct As Integer)
            Me.HumanReadableBytes = Utilities.FormatBigNumber(downloaded_size)
            Percent = pct.ToString + "%"
        End Sub
    End Class

    Public Class ResolutionSet
        Public NewResolution As Integer
    End Class

#End Region

#Region "IdleStatus"
    Public Class IdleStatus
        ''' <summary>
        ''' Starts as PSUnknown with empty strings, so a status that was never filled still has
        ''' non-null fields.
        ''' </summary>
        Public PlayerState As TLPlayerState = TLPlayerState.PSUnknown
        Public BrowserPlaying As Boolean = False
        Public BrowserURL As String = ""
        Public VideoPlaying As Boolean = False
        Public VideoFile As String = ""
        Public Schedule As String = ""
        Public SchedulePL As String = ""
        Public ScheduleLayout As String = ""
    End Class
#End Region


    ''' <summary>
    ''' Bundle of event type, player, message and payload, matching the arguments given to
    ''' RaiseTLEvent.
    ''' </summary>
    Private Class EventParms
        Public et As TLEventType
        Public po As PlayerObj
        Public msg As String
        Public EventData As Object
    End Class

#Region "CurrentItem"
    Private Class CurrentItemData
        ''' <summary>
        ''' The remaining fields hold meaningful data only when Valid is set.
        ''' </summary>
        Public Valid As Boolean
        Public PlayListFileName As String
        Public PlayListName As String
        Public StateText As String
        Public ItemName As String
        Public StateCode As Integer
    End Class
#End Region

#Region "EventObject"
    ''' <summary>
    ''' Event record handed to listeners. Player identity is stored both as the object and as its
    ''' IP, name and MAC strings, alongside a timestamp and a type-specific payload.
    ''' </summary>
    Public Class TLEventObj
        Public EventType As TNETLoader.TLEventType
        Public PlayerIP As String
        Public PlayerName As String
        Public Player As PlayerObj
        Public TimeStamp As DateTime
        Public EventTypeData As Object
        Public Message As String
        Public PlayerMACAddress As String

    End Class
#End Region

#Region "Commands"
    ''' <summary>
    ''' Arguments for load-and-play. ServerIP applies only when bAutoDetectServerIP is False.
    ''' </summary>
    Public Class args_load_play
        Public players As List(Of PlayerObj)
        Public serverFilePath As String
        Public serverCopyFiles As Boolean
        Public bAutoDetectServerIP As Boolean
        Public bDeleteFilesNotInPlayList As Boolean = False
        Public bDoNotLoop As Boolean = False
        Public forceUpdate As Boolean = False
        Public ServerIP As String
        Public ServerPort As Integer
    End Class

    Public Class args_show_identify_screen
        Public players As List(Of PlayerObj)
        Public serverPort As Integer
        Public bAutoDetectServerIP As Boolean = True
        Public ServerIP As String
    End Class

    Public Class args_set_time
        Public players As List(Of PlayerObj)
        Public time As DateTime = New DateTime()
        ''' <summary>
        ''' When useCurrent stays True the caller is asked for the present clock rather than the
        ''' time field. bReboot defaults to no reboot.
        ''' </summary>
        Public useCurrent As Boolean = True
        Public bReboot As Boolean = False
    End Class

    Public Class ed_get_time
        Public playerTime As DateTime
        Public timezone As Integer
    End Class

    Public Class args_get_time
        Public players As List(Of PlayerObj)
    End Class

    Public Class args_upload_files
        Public player As PlayerObj
        ''' <summary>
        ''' Files to send to one player into uploadPath. The server address is detected by default.
        ''' </summary>
        Public FilesToUpload As SmartFileList
        Public uploadPath As String
        Public bAutoDetectServerIP As Boolean = True
        Public ServerIP As String
    End Class

    Public Class args_stop_scheduler
        Public players As List(Of PlayerObj)
    End Class

    ''' <summary>
    ''' Input to run_load_scheduler. It reads players, serverFilePath, serverCopyFiles,
    ''' bAutoDetectServerIP, ServerIP, ServerPort, VideosToCopy, ImagesToCopy and
    ''' schedulePublishDir, whose browser subfolder supplies the browser files.
    ''' </summary>
    Public Class args_load_scheduler
        Public players As List(Of PlayerObj)
        Public serverFilePath As String
        Public serverCopyFiles As Boolean
        Public bAutoDetectServerIP As Boolean
        Public bDeleteFilesNotInPlayList As Boolean = False
        Public bDoNotLoop As Boolean = False
        Public forceUpdate As Boolean = False
        Public ServerIP As String
        Public ServerPort As Integer
        ''' <summary>
        ''' Full local paths. Only the file-name part is used as the key on the server, so names
        ''' must be unique across both lists.
        ''' </summary>
        Public VideosToCopy As List(Of String)
        Public ImagesToCopy As List(Of String)
        Public schedulePublishDir As String = ""
    End Class
#End Region

    Public Class args_smart_get_files
        Public player As PlayerObj
        Public mac As String
        ''' <summary>
        ''' run_load_scheduler sets this to True whenever the player is not marked InSync.
        ''' </summary>
        Public forceUpdate As Boolean = False
    End Class

    Public Class ed_smart_get_files
        ''' <summary>
        ''' When inSync is True the caller uses its cached existing-file list and ignores
        ''' filesOnPlayer. freeSpace is compared with the send size divided by 1000, after 200000 is
        ''' subtracted from it.
        ''' </summary>
        Public inSync As Boolean
        Public mac As String
        Public filesOnPlayer As SmartFileList
        Public freeSpace As Int64
    End Class

    Public Class args_quick_delete_files
        Public player As PlayerObj
    End Class

    Public Class ed_quick_delete_files
        Public deletedFiles As SmartFileList
        Public failedFiles As SmartFileList
        ''' <summary>
        ''' Both lists are created here, so callers can add results without first checking for
        ''' Nothing.
        ''' </summary>
        Public Sub New()
            Me.deletedFiles = New SmartFileList
            Me.failedFiles = New SmartFileList
        End Sub
    End Class

    Public Class ed_get_modulator
        ''' <summary>
        ''' Modulator readback. Every field defaults to off, zero or empty when the player reports
        ''' nothing.
        ''' </summary>
        Public modulatorPresent As Boolean = False
        Public modulatorEnabled As Boolean = False
        Public modulatorChannel As Integer = 0
        Public outputControl As Integer = 0
        Public modulatorSettings As String = ""
    End Class

    Public Class ed_command_progress
        ''' <summary>
        ''' Progress percentage, 0 by default.
        ''' </summary>
        Public progressPercent As Integer = 0

    End Class

    Public Class FilesOnPlayerData
        ''' <summary>
        ''' Player file listing with its free space, the same pair the smart file query returns.
        ''' </summary>
        Public FilesOnPlayer As SmartFileList
        Public FreeSpace As Int64
    End Class
    Public Class GetFileParms
        Public player As PlayerObj
    End Class

End Class
