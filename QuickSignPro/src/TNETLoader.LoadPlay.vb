' Loads a playlist onto each selected player and starts it playing. For every player it compares
' the files the playlist needs with what the player already holds, and it can build an HTML layout
' from the player's template. It serves the missing files from a local HTTP server and uses SNMP
' sets to tell the player to fetch each one, then uploads the playlist text and switches the
' player's play layer. Per-player failures go into one shared error list and move on to the next
' player, while a cancel ends the whole run at once. Progress is reported in a 100-unit slot per
' player, and one completion event sums up the run.
Imports CCMServerLib
Imports System.IO

Partial Public Class TNETLoader
    ''' <summary>
    ''' Slot name for the playlist on the player; it is both the targetPlaylistFile value and the
    ''' tail of the Playlist play-layer address, so the two uses must stay equal.
    ''' </summary>
    Private Const TNET300PL_MEDIA As String = "H2"

    ''' <summary>
    ''' Handles obj.players in order. The obj flags choose between serving media in place or copying
    ''' it into serverFilePath first, between an auto-detected or fixed server IP, and whether the
    ''' playlist loops. Every cancel check returns at once, so the final summary and ResetIdleLoop
    ''' are skipped.
    ''' </summary>
    Private Sub run_load_play(ByVal obj As args_load_play)
        ' Holds the file-query result first (0 failure, -1 cancel) and is reused at the end as the
        ' error count.
        Dim nError As Integer
        Dim tmpPlayers As List(Of PlayerObj) = obj.players

        ' Declared once and reused for every player; filelist_on_player_not_in_playlist ends up
        ' holding the files that must be downloaded.
        Dim filelist_on_player As New SmartFileList
        Dim filelist_in_playlist As New SmartFileList
        Dim filelist_on_computer As New SmartFileList
        Dim filelist_on_player_not_in_playlist As New SmartFileList
        Dim missing_files As New SmartFileList
        Dim filelist_media_not_on_player As New SmartFileList
        ' Maps the names the player will request to local paths or content for the HTTP server
        ' started later, with serverFilePath as its root.
        Dim filehandler As New HTTPRedirector(obj.serverFilePath)
        ' Every error event receives this list, and its count at the end decides whether the run
        ' reports failure.
        Dim error_list As New List(Of String)
        Dim idata As String = ""
        Dim destPath As String

        ' Each player owns a 100-unit progress slot. With 3 players the total is 300 and the
        ' second player's slot runs from 100 to 200, marked at +10, +20, +20..+80 during
        ' downloads, +80 and +90.
        Dim cmdCount As Integer = (tmpPlayers.Count * 100)
        Dim curIndex As Integer = 0
        RaiseET_command_progress(1, cmdCount)

        For Each player As PlayerObj In tmpPlayers
            curIndex += 1
            ' The lists live outside the loop, so from the second player on they must be emptied
            ' to keep one player's files out of the next.
            If curIndex > 1 Then
                filelist_on_player.Clear()
                filelist_in_playlist.Clear()
                filelist_on_computer.Clear()
                filelist_on_player_not_in_playlist.Clear()
                missing_files.Clear()
                filelist_media_not_on_player.Clear()
            End If

            If player.PlayerName.Length <> 0 Then
                RaiseTLEvent(TLEventType.ETMessage, player, "Loading player " & player.PlayerName & "(" & player.IPAddress & ") ...")
            Else
                RaiseTLEvent(TLEventType.ETMessage, player, "Loading player " & player.IPAddress & " ...")
            End If

            Dim arg_req As New args_smart_get_files
            arg_req.forceUpdate = False
            ' A player that is not in sync forces a fresh listing instead of a cached one.
            If Not player.InSync Then
                arg_req.forceUpdate = True
            End If
            arg_req.mac = player.MACAddress
            arg_req.player = player

            Dim ed_req As New ed_smart_get_files
            nError = _run_smart_get_files(arg_req, ed_req)

            ' _run_smart_get_files returns 0 on failure and -1 on a user cancel; failure skips
            ' only this player, while cancel ends the whole run.
            If nError = 0 Then
                RaiseTLErrorEvent(player, "ERROR: Failed to get existing files on player", error_list)
                Continue For
            ElseIf nError = -1 Then
                'user canceled
                RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                Return
            End If

            ' When the query says the player is in sync, the cached existing list is trusted
            ' instead of the returned listing.
            If ed_req.inSync Then
                filelist_on_player = player.ExistingList.GetSmartFileList
            Else
                filelist_on_player = ed_req.filesOnPlayer
            End If

            'build list of playlist
            Dim dictPlayList As New Dictionary(Of String, PlaylistItem)
            ' Items are keyed by bare file name, so a name that appears in several folders is sent
            ' once, and the first item wins. Items in the "player:" folder already live on the
            ' player and are not uploaded, yet every item, including these, is counted in
            ' filelist_in_playlist.
            For Each plaitem As PlaylistItem In player.PlayList.PlayList
                Dim filename As String = plaitem.FileName
                Dim fname As String = System.IO.Path.GetFileName(filename)
                Dim dirname As String = System.IO.Path.GetDirectoryName(filename)
                If dirname = "player:" Then
                Else
                    If Not dictPlayList.ContainsKey(fname) Then
                        dictPlayList.Add(fname, plaitem)
                    End If
                End If
                filelist_in_playlist.Add(fname, 0)
            Next

            'create list of files
            For Each pair As KeyValuePair(Of String, PlaylistItem) In dictPlayList
                ' Checked once per file, so a long scan can be stopped between files.
                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Return
                End If

                Dim plaitem As PlaylistItem = pair.Value

                ' Tuner and stream items refer to channels, not files, so there is nothing to
                ' send.
                If plaitem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner OrElse plaitem.Type = PlaylistItem.PlaylistItemType.pliChannelStream Then
                    Continue For
                End If

                Dim fi As New FileInfo(plaitem.FileName)

                ' A missing local file does not fail the player here; the list is checked against
                ' the player's files after the scan.
                If Not fi.Exists Then
                    missing_files.Add(plaitem.FileName, 0)
                    Continue For
                End If

                Dim sfi As New SmartFileItem(fi.FullName, fi.Length)
                ' The Tag records the media type; later it is matched against the player's entry
                ' of the same name and picks which SNMP store command is used.
                If plaitem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                    sfi.Tag = ExistingListObj.MP500FileTypes.Picture
                Else
                    sfi.Tag = ExistingListObj.MP500FileTypes.Video
                End If
                filelist_on_computer.Add(sfi)

                ' Without copying, the file is served from its own path. With copying, it goes
                ' into serverFilePath only when it is absent there or its length differs, so a
                ' 5,000,000-byte file already there at that length is not copied again. A copy
                ' failure is reported, but the file stays queued.
                If Not obj.serverCopyFiles Then
                    filehandler.Add(fi.Name, fi.FullName, False)
                Else
                    destPath = obj.serverFilePath & "/" & fi.Name
                    Dim fi_dest As New FileInfo(destPath)
                    If Not fi_dest.Exists OrElse fi_dest.Length <> fi.Length Then
                        Try
                            RaiseTLEvent(TLEventType.ETMessage, player, "Copying: " & plaitem.FileName)
                            File.Copy(plaitem.FileName, destPath, True)
                        Catch ex As Exception
                            RaiseTLErrorEvent(player, "ERROR: File copy error, " & plaitem.FileName, error_list)
                        End Try
                    End If
                End If

            Next

            ' Marks the end of the media scan at +10 of this player's slot.
            RaiseET_command_progress(((curIndex - 1) * 100) + 10, cmdCount)

            Dim sfileHTM_template As SmartFileItem = Nothing
            ' Starts at 1920x1080, but the value actually used is the resolution read over SNMP;
            ' if that read fails, the player is skipped.
            If player.TemplateEnabled Then
                Dim resx As Integer = 1920
                Dim resy As Integer = 1080

                Dim result As PlayerMP400Av2.SNMPResult
                result = Commander.SNMP.SNMPGet("enterprises.technovare.tsiHD.monitor.videoDisplayResolution.0", player.IPAddress, 161, "public")
                If result.snmpError Then
                    RaiseTLEvent(TLEventType.ETError, player, "Failed to get player resolution, " & result.resultMessage, error_list)
                    Continue For
                Else
                    Dim tmpres As Integer = CInt(result.resultMessage)
                    Dim resxy As Size
                    resxy = ConvertResToXY(tmpres)
                    resx = resxy.Width
                    resy = resxy.Height
                End If

                Dim subdirname As String = "qs400"
                ' The layout is built in a qs400 folder under the temp path, which is emptied
                ' first if it exists, so leftovers from an earlier player are not uploaded.
                Dim tmpDir As String = System.IO.Path.GetTempPath
                Dim destPath_template As String = tmpDir & subdirname
                If Not System.IO.Directory.Exists(destPath_template) Then
                    Try
                        System.IO.Directory.CreateDirectory(destPath_template)
                    Catch ex As Exception
                        RaiseTLErrorEvent(player, "ERROR: Failed to create temp directory", error_list)
                        Continue For
                    End Try
                Else
                    DeleteAllSubDirsAndFiles(destPath_template)
                End If

                Dim website As New EvlaLia.MP500Website(0, 0, 1024, 768, resx, resy, "h2")
                ' On failure, idata is shown in the error and the player is skipped.
                If Not website.GenerateWebSite(player.Template, EvlaLia.WebsiteUtil.WebSafeName(player.Template.CanvasName), destPath_template, player.Template.CanvasName, idata) Then
                    RaiseTLErrorEvent(player, "ERROR: Failed to create layout: " & idata, error_list)
                    Continue For
                End If

                Dim dirinfo_Browser As New System.IO.DirectoryInfo(destPath_template & "/browser")
                ' Only top-level files of the browser folder are taken, all tagged Browser. The
                ' page named after the canvas is held apart in sfileHTM_template rather than
                ' compared, so it is added to the download list later regardless of what the
                ' player holds.
                Dim arrFiles As System.IO.FileInfo() = dirinfo_Browser.GetFiles("*.*", System.IO.SearchOption.TopDirectoryOnly)
                For Each fi As System.IO.FileInfo In arrFiles
                    Dim smartFile As New SmartFileItem(fi.FullName, fi.Length)
                    smartFile.Tag = ExistingListObj.MP500FileTypes.Browser
                    Dim tmpName As String = EvlaLia.WebsiteUtil.WebSafeName(player.Template.CanvasName & ".html")
                    If smartFile.Name = tmpName Then
                        sfileHTM_template = smartFile
                    Else
                        filelist_on_computer.Add(smartFile)
                    End If
                Next


            End If

            ' Marks +20, after any layout files have been added.
            RaiseET_command_progress(((curIndex - 1) * 100) + 20, cmdCount)

            If missing_files.Count <> 0 Then
                ' NotInThisList yields the missing files that the player lacks as well. Any such
                ' file makes the load impossible and skips the player; otherwise the missing files
                ' only warn, because the player's copies will be played.
                filelist_media_not_on_player = missing_files.NotInThisList(filelist_on_player, True, True)
                If filelist_media_not_on_player.Count <> 0 Then
                    For Each sfile As SmartFileItem In filelist_media_not_on_player.List
                        RaiseTLErrorEvent(player, "ERROR: File not found and cannot be downloaded, " & sfile.FullName, error_list)
                    Next
                    Continue For
                Else
                    For Each sfile As SmartFileItem In missing_files.List
                        RaiseTLEvent(TLEventType.ETMessage, player, "Warning! File not found on computer, but exists on player, " & sfile.FullName)
                    Next
                End If
            End If

            ' Logs the names of all playlist items before anything is sent.
            RaiseTLEvent(TLEventType.ETMessage, player, vbCrLf & MakePlayList(filelist_in_playlist))

            'get playlist contents
            Dim pl_content As String = MakeTNETPlayList(player.PlayList, 0, 0, 100, 100, obj.bDoNotLoop)

            'remove files from downloadList if they exist on player
            For Each sfile_computer As SmartFileItem In filelist_on_computer.List
                ' A local file is left out only when the player has an entry with the same name,
                ' the same type Tag and the same size. A same-name entry of another type is passed
                ' over and the search goes on. A same-type entry of another size queues the file,
                ' so a 10,000-byte clip.mp4 against 9,000 bytes on the player is downloaded again.
                Dim bAdd As Boolean = True
                For Each sfile_player As SmartFileItem In filelist_on_player.List
                    If sfile_computer.Name = sfile_player.Name Then
                        Dim type_on_computer As Integer = CInt(sfile_computer.Tag)
                        Dim type_on_player As Integer = CInt(sfile_player.Tag)
                        If type_on_computer = type_on_player Then
                            If sfile_computer.Size <> sfile_player.Size Then
                                'different size, add to file list
                            Else
                                'same size, don't add to file list
                                bAdd = False
                            End If
                            Exit For
                        End If
                    End If
                Next
                If bAdd Then
                    filelist_on_player_not_in_playlist.Add(sfile_computer)
                End If
            Next

            ' The template page is added unconditionally, so it is sent on every load of a
            ' template-enabled player.
            If player.TemplateEnabled Then
                'add template html
                filelist_on_player_not_in_playlist.Add(sfileHTM_template)
            End If

            RaiseTLEvent(TLEventType.ETMessage, player, MakeDownloadList(filelist_on_player_not_in_playlist))

            'check download list to see if this will fit in the free space
            If filelist_on_player_not_in_playlist.Count <> 0 Then
                ' Total bytes over 1000 are compared with freeSpace less a 200000 margin. For
                ' example, 50,000,000 bytes gives 50,000, and a freeSpace of 240,000 leaves only
                ' 40,000, so the player is skipped before anything is sent.
                Dim size_needed_KB As Double = (filelist_on_player_not_in_playlist.TotalFileSize / 1000)
                If size_needed_KB > (ed_req.freeSpace - 200000) Then
                    'not enough space
                    RaiseTLErrorEvent(player, "ERROR: Not enough free space to download files, please use File Manager to delete old files", error_list)
                    Continue For
                End If
            End If

            ' Or on the two counts is bitwise, so the result is zero only when both lists are
            ' empty; then no download or playlist upload happens and playback starts directly.
            If (filelist_on_player_not_in_playlist.Count Or filelist_in_playlist.Count) = 0 Then
                'continue with playing playlist
            Else
                'download files.
                Dim website_addr As String = ""
                'assume using the windows server machine 
                'which is servering the files via HTTP
                'so get the server address
                'This is the address of the media server not the address
                'of the TNET300. The TNET300 will request the file from
                'the media server
                If obj.bAutoDetectServerIP Then
                    ' Fills website_addr using the player's IP; if nothing is found, the player is
                    ' skipped.
                    If Not AutoDetectServerIP(player.IPAddress, website_addr) Then
                        RaiseTLErrorEvent(player, "ERROR: Failed to detect HTTP server IP", error_list)
                        Continue For
                    End If
                Else
                    website_addr = obj.ServerIP
                End If

                Dim website As String = "http://" & website_addr & ":" & obj.ServerPort

                'make sure server is running
                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Return
                End If

                ' Started before any store command, so the URLs sent to the player can be
                ' answered.
                StartHttpServer(filehandler, obj.ServerPort)

                'File Transfer
                Dim server_warmup_count As Integer = 1
                If filelist_on_player_not_in_playlist.Count <> 0 Then
                    ' Sets the shared download-active flag atomically; it is not cleared anywhere
                    ' in this method.
                    System.Threading.Interlocked.Exchange(m_bServerDownloadActive, True)
                    RaiseTLEvent(TLEventType.ETMessage, player, "Downloading in progress ...")
                    Dim playerIP As String = player.IPAddress
                    Dim cur_file_index As Integer = 0
                    Dim file_count As Integer = filelist_on_player_not_in_playlist.Count
                    For Each sFile As SmartFileItem In filelist_on_player_not_in_playlist.List
                        ' The range is inclusive, so the wait is server_warmup_count + 1 seconds
                        ' before each file, two seconds with the value 1.
                        For iwait As Integer = 0 To server_warmup_count
                            Threading.Thread.Sleep(1000)
                        Next

                        Dim bSuccess As Boolean
                        Dim str_media_server_file_addr As String
                        str_media_server_file_addr = website & "/" & sFile.Name

                        cur_file_index += 1

                        ' A file with no Tag is treated as video. Video and picture have their own
                        ' store commands, and every other type uses storeBrowserFile.
                        Dim mediaType As ExistingListObj.MP500FileTypes = ExistingListObj.MP500FileTypes.Video
                        If Not IsNothing(sFile.Tag) Then
                            mediaType = Convert.ToInt32(sFile.Tag)
                        End If

                        ' Declared outside the Do, so each file gets one retry at most, however
                        ' many attempts fail.
                        Dim retryCount As Integer = 1
                        Do
                            bSuccess = False
                            If IsCanceled() Then
                                Threading.Thread.Sleep(2000)
                                RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                Return
                            End If

                            If mediaType = ExistingListObj.MP500FileTypes.Video Then

                                ' Only the current file is registered, so at any moment the server
                                ' offers just the file being fetched.
                                filehandler.Clear()
                                filehandler.Add(sFile.Name, sFile.FullName, False)

                                Dim result As PlayerMP400Av2.SNMPResult
                                ' Hands the player the file URL. On an SNMP error, Continue For
                                ' moves to the next file of this player, not to the next player.
                                result = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storeVideoFile.0", playerIP, 161, "public", str_media_server_file_addr, PlayerMP400Av2.ISNMPCommander.Type.StringValue)
                                If result.snmpError Then
                                    RaiseTLErrorEvent(player, "ERROR: Failed to set storeVideoFile", error_list)
                                    Continue For
                                End If

                                Dim lastError As String = ""
                                ' WaitTransfer blocks until the player reports a result and
                                ' returns its message in lastError. On success the file is
                                ' recorded in the player's existing list, so later runs treat it
                                ' as present.
                                If WaitTransfer(player, lastError) Then
                                    'success
                                    RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for " & sFile.Name)
                                    PlayerDataObj.Instance.AddFileToExistingList(player.MACAddress, sFile.Name, sFile.Size, ExistingListObj.MP500FileTypes.Video)
                                Else
                                    ' Only these two statuses are retried, after a two-second
                                    ' pause. Continue Do repeats the whole attempt, including the
                                    ' SNMP set.
                                    If lastError.Contains("Download Status: File too small, bad server address") _
                                    Or lastError.Contains("Download Status: Other transfer error, file likely not found") Then
                                        If retryCount > 0 Then
                                            retryCount -= 1
                                            RaiseTLEvent(TLEventType.ETMessage, player, "Retrying ...")
                                            Threading.Thread.Sleep(2000)
                                            Continue Do
                                        End If
                                    End If
                                    'failed
                                    RaiseTLErrorEvent(player, "Download failed for " & sFile.Name, error_list)
                                    ' A failure that is neither a communication error nor a cancel
                                    ' falls through to bSuccess = True, so the Do ends and the
                                    ' next file is tried, with the error already recorded.
                                    If lastError.Contains("SNMP Communication error") Then
                                        RaiseTLErrorEvent(player, "ERROR: Communication error", error_list)
                                        Continue For
                                    ElseIf lastError.Contains("canceled") Then
                                        RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                        Return
                                    End If

                                End If
                            ElseIf mediaType = ExistingListObj.MP500FileTypes.Picture Then

                                filehandler.Clear()
                                filehandler.Add(sFile.Name, sFile.FullName, False)

                                Dim result As PlayerMP400Av2.SNMPResult
                                result = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storeImageFile.0", playerIP, 161, "public", str_media_server_file_addr, PlayerMP400Av2.ISNMPCommander.Type.StringValue)
                                If result.snmpError Then
                                    RaiseTLErrorEvent(player, "ERROR: Failed to set storeImageFile", error_list)
                                    Continue For
                                End If

                                Dim lastError As String = ""
                                ' Pictures, browser files and the playlist pass 3 to WaitTransfer,
                                ' while video uses its default.
                                If WaitTransfer(player, lastError, 3) Then
                                    'success
                                    RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for " & sFile.Name)
                                    PlayerDataObj.Instance.AddFileToExistingList(player.MACAddress, sFile.Name, sFile.Size, ExistingListObj.MP500FileTypes.Picture)
                                Else
                                    If lastError.Contains("Download Status: File too small, bad server address") _
                                    Or lastError.Contains("Download Status: Other transfer error, file likely not found") Then
                                        If retryCount > 0 Then
                                            retryCount -= 1
                                            RaiseTLEvent(TLEventType.ETMessage, player, "Retrying ...")
                                            Threading.Thread.Sleep(2000)
                                            Continue Do
                                        End If
                                    End If
                                    'failed
                                    RaiseTLErrorEvent(player, "Download failed for " & sFile.Name, error_list)
                                    If lastError.Contains("SNMP Communication error") Then
                                        RaiseTLErrorEvent(player, "ERROR: Communication error", error_list)
                                        Continue For
                                    ElseIf lastError.Contains("canceled") Then
                                        RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                        Return
                                    End If

                                End If
                            Else
                                filehandler.Clear()
                                filehandler.Add(sFile.Name, sFile.FullName, False)

                                Dim result As PlayerMP400Av2.SNMPResult
                                ' Browser files, including the template page and its resources, go
                                ' through the browser store command.
                                result = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storeBrowserFile.0", playerIP, 161, "public", str_media_server_file_addr, PlayerMP400Av2.ISNMPCommander.Type.StringValue)
                                If result.snmpError Then
                                    RaiseTLErrorEvent(player, "ERROR: Failed to set storeBrowserFile", error_list)
                                    Continue For
                                End If

                                Dim lastError As String = ""
                                If WaitTransfer(player, lastError, 3) Then
                                    'success
                                    RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for " & sFile.Name)
                                    PlayerDataObj.Instance.AddFileToExistingList(player.MACAddress, sFile.Name, sFile.Size, ExistingListObj.MP500FileTypes.Browser)
                                Else
                                    If lastError.Contains("Download Status: File too small, bad server address") _
                                    Or lastError.Contains("Download Status: Other transfer error, file likely not found") Then
                                        If retryCount > 0 Then
                                            retryCount -= 1
                                            RaiseTLEvent(TLEventType.ETMessage, player, "Retrying ...")
                                            Threading.Thread.Sleep(2000)
                                            Continue Do
                                        End If
                                    End If
                                    'failed
                                    RaiseTLErrorEvent(player, "Download failed for " & sFile.Name, error_list)
                                    If lastError.Contains("SNMP Communication error") Then
                                        RaiseTLErrorEvent(player, "ERROR: Communication error", error_list)
                                        Continue For
                                    ElseIf lastError.Contains("canceled") Then
                                        RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                        Return
                                    End If

                                End If
                            End If

                            ' Reached both after a success and after a failure that is not
                            ' retried.
                            bSuccess = True
                        Loop While Not bSuccess
                        ' Maps download progress into +20..+80. For the 2nd of 3 files, CInt(120 /
                        ' 3) = 40, so player 2 reports 100 + 20 + 40 = 160.
                        Dim percentage As Integer = CInt((60 * cur_file_index) / file_count)
                        RaiseET_command_progress(((curIndex - 1) * 100) + 20 + percentage, cmdCount)

                        If IsCanceled() Then
                            Threading.Thread.Sleep(2000)
                            RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                            Return
                        End If

                        'warmup timer
                        If sFile.Size <= 20000000 Then
                            server_warmup_count = 1
                        ElseIf sFile.Size <= 60000000 Then
                            server_warmup_count = 2
                        ElseIf sFile.Size <= 100000000 Then
                            server_warmup_count = 4
                        ElseIf sFile.Size <= 200000000 Then
                            server_warmup_count = 8
                        Else
                            server_warmup_count = 10
                        End If
                        server_warmup_count = 1

                    Next
                End If

                'playlist
                RaiseET_command_progress(((curIndex - 1) * 100) + 80, cmdCount)
                If IsCanceled() Then
                    Threading.Thread.Sleep(2000)
                    RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Return
                End If

                ' Waits server_warmup_count + 1 seconds before the playlist request as well.
                For idx As Integer = 0 To server_warmup_count
                    Threading.Thread.Sleep(1000)
                Next
                ' The playlist is uploaded only when it has items, even if media files were
                ' downloaded.
                If filelist_in_playlist.Count <> 0 Then
                    Dim bSuccess As Boolean = False
                    Dim retryCount As Integer = 1
                    ' Registers pl_content under the name pl.txt, with the flag set to True unlike
                    ' the file entries, next to whichever media file was registered last.
                    filehandler.Add("pl.txt", pl_content, True)

                    Do
                        If IsCanceled() Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                            Return
                        End If

                        Dim result As PlayerMP400Av2.SNMPResult
                        ' Two steps: targetPlaylistFile names the slot, then storePlaylistFile
                        ' gives the URL. Here Continue For refers to the player loop, so an error
                        ' skips the rest of this player.
                        result = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.targetPlaylistFile.0", player.IPAddress, 161, "public", TNET300PL_MEDIA, PlayerMP400Av2.ISNMPCommander.Type.StringValue)
                        If result.snmpError Then
                            RaiseTLErrorEvent(player, "ERROR: Failed to set targetPlaylistFile", error_list)
                            Continue For
                        End If

                        Dim destAddr As String = website & "/" & "pl.txt"

                        result = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storePlaylistFile.0", player.IPAddress, 161, "public", destAddr, PlayerMP400Av2.ISNMPCommander.Type.StringValue)
                        If result.snmpError Then
                            RaiseTLErrorEvent(player, "ERROR: Failed to set storePlaylistFile", error_list)
                            Continue For
                        End If

                        Dim lastError As String = ""
                        If WaitTransfer(player, lastError, 3) Then
                            'success
                            RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for playlist")
                        Else
                            If lastError.Contains("Download Status: File too small, bad server address") _
                            Or lastError.Contains("Download Status: Other transfer error, file likely not found") Then
                                If retryCount > 0 Then
                                    retryCount -= 1
                                    RaiseTLEvent(TLEventType.ETMessage, player, "Retrying ...")
                                    Threading.Thread.Sleep(2000)
                                    Continue Do
                                End If
                            End If
                            'failed
                            RaiseTLErrorEvent(player, "ERROR: Download failed for playlist", error_list)
                            ' Unlike a media file, a failed playlist download skips the player, so
                            ' playback is never started on it.
                            Continue For
                        End If
                        bSuccess = True
                    Loop While Not bSuccess

                    If IsCanceled() Then
                        RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                        Return
                    End If

                End If
            End If 'end: filelist_in_playlist.Count = 0 AndAlso filelist_on_player_not_in_playlist.Count = 0

            ' Marks +90 before playback is switched.
            RaiseET_command_progress(((curIndex - 1) * 100) + 90, cmdCount)

            'scheduler is set to pirority, so always stop the scheduler before playing new playlists
            RaiseTLEvent(TLEventType.ETMessage, player, vbCrLf & "Starting playlist ...")
            ' On failure, idata carries the reason into the error and the player is skipped.
            If Not StopScheduler(player, idata) Then
                RaiseTLErrorEvent(player, "ERROR: Failed to stop scheduler:" & idata, error_list)
                Continue For
            End If

            Dim play_result As PlayerMP400Av2.SNMPResult
            ' Sets playMode to 1. An error here is recorded but the sequence goes on, unlike the
            ' layer sets below.
            play_result = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.player.playMode.0", player.IPAddress, 161, "public", "1", PlayerMP400Av2.ISNMPCommander.Type.IntegerValue)
            If play_result.snmpError Then
                RaiseTLErrorEvent(player, "ERROR: Communication error, failed to stop " & player.PlayerName & "(" & player.IPAddress & ")", error_list)
            End If

            Dim strPlayLayer As String = ""
            ' With a template, the play layer points at the canvas page, whose name goes through
            ' WebSafeName plus ".html"; otherwise it points at the playlist slot.
            If player.TemplateEnabled Then
                Dim weburi As String = EvlaLia.WebsiteUtil.WebSafeName(player.Template.CanvasName)
                weburi = weburi & ".html"
                strPlayLayer = "ide::browser://" & weburi
            Else
                strPlayLayer = "ide::Playlist://" & TNET300PL_MEDIA
            End If

            ' activeLayer is set to 0 before playLayer, and a failure of either skips the player.
            play_result = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.player.activeLayer.0", player.IPAddress, 161, "public", "0", PlayerMP400Av2.ISNMPCommander.Type.IntegerValue)
            If play_result.snmpError Then
                RaiseTLErrorEvent(player, "ERROR: Failed to set activeLayer to 0", error_list)
                Continue For
            End If

            play_result = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.player.playLayer.0", player.IPAddress, 161, "public", strPlayLayer, PlayerMP400Av2.ISNMPCommander.Type.StringValue)
            If play_result.snmpError Then
                RaiseTLErrorEvent(player, "ERROR: Failed to set playLayer", error_list)
                Continue For
            End If

            ' Receives the same layer string that was just set on the player.
            DoAutoModeSetDefaultItems(player, strPlayLayer)

            RaiseTLEvent(TLEventType.ETMessage, player, "Playlist started" & vbCrLf)

            ' Both events are raised only for a player that got through every step.
            RaiseTLEvent(TLEventType.ETPlayListLoaded, player, "loaded play list")
            RaiseTLEvent(TLEventType.ET_layout_loaded, player, "loaded layout")
        Next

        ' With exactly one player, the idle loop is reset for that player's IP with 2; otherwise
        ' the reset takes no arguments.
        If tmpPlayers.Count = 1 Then
            ResetIdleLoop(tmpPlayers.Item(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        ' curIndex now equals the player count, so with 3 players the bar reaches 300, the full
        ' cmdCount.
        RaiseET_command_progress(((curIndex - 1) * 100) + 100, cmdCount)

        ' Any recorded error, from any player, makes the run report failure with the error count;
        ' an empty list reports success.
        nError = error_list.Count

        'if one player failed
        If nError <> 0 Then
            RaiseTLEvent(TLEventType.ETMessage, Nothing, vbCrLf & "Error List: ")
            For Each strError As String In error_list
                RaiseTLEvent(TLEventType.ETMessage, Nothing, strError)
            Next
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, vbCrLf & "Load/Play failed! May need to try again.", New CompleteStatus(nError, False))
            Return
        End If
        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load/Play successful", New CompleteStatus(0, False))
    End Sub

End Class
