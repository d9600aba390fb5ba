' Pushes a six-button interface configuration to one media player over SNMP, or removes it.
' RunSet6ButtonConfigFile gathers the media named by the six button slots and the idle slot, and
' builds layout web pages in a temp folder. It compares everything against the files already on
' the player, then serves whatever is missing from a local HTTP server while SNMP set commands
' tell the player to fetch each URL. Next it serves and sends the playlist files and the
' configuration text as xappcfg.txt, and finally reboots the player. Progress, messages, errors
' and one completion event per run are reported through RaiseTLEvent, RaiseTLErrorEvent and
' RaiseET_command_progress.
Imports System.IO
Imports VistaDB.Provider
Imports CLWebServer
Imports System.Threading
Imports CCMServerLib
Imports ICSharpCode.SharpZipLib.Zip
Imports EvlaLia
Imports RenvoRo
Imports System.Net
Imports EncryptionClassLibrary
Imports System.Data.SqlClient
Partial Public Class TNETLoader

    ''' <summary>
    ''' Runs the whole operation on the calling thread and blocks it with Thread.Sleep between
    ''' steps. The player's Tag must hold the Set6ButtonCfgTag with the per-slot settings, while cfg
    ''' supplies the player, the server address options and the configuration text. Each Exit Sub or
    ''' Return is preceded by exactly one ETOperationComplete event, and the normal end raises one
    ''' too.
    ''' </summary>
    Private Sub RunSet6ButtonConfigFile(ByVal cfg As Set6ButtonCfg)
        ' Name under which cfg.configData is served and stored on the player; the removal branch
        ' deletes a file of the same name.
        Dim smartFilename As String = "xappcfg.txt"

        ' Union of the media to send, keyed by bare file name so each name is queued once; it is
        ' reassigned before use.
        Dim piUnion As New Dictionary(Of String, PlaylistItem)
        Dim tPlist As String
        Dim iNumErrors As Integer = 0
        Dim sError As String
        Dim i As Integer
        Dim theCfg As Set6ButtonCfgTag
        Dim uploadArgs As args_smart_get_files
        Dim existingFilesList As New SmartFileList
        Dim sl2Existing As SmartFileList
        Dim missingFiles101 As New SmartFileList
        Dim ed As ed_smart_get_files
        Dim lErr2 As Integer
        ' One redirector instance serves both uploaded files and generated text. It is started on
        ' cfg.serverPort after the upload list is known, and the same instance is reused for the
        ' playlists and the configuration file.
        Dim listRedirector As New HTTPRedirector("")
        ' Handed to RaiseTLErrorEvent calls; its count decides whether the run stops after the
        ' layout pass and again after the uploads.
        Dim errorList As New List(Of String)
        ' p drives the removal branch, the configuration store and both reboots, while the other
        ' steps call Commander.SNMP directly.
        Dim p As PlayerMP400Av2.ISNMPCommander = Commander.SNMP
        Dim pr As PlayerMP400Av2.SNMPResult
        Dim url As String
        Dim nListErrors As Integer
        Dim nDownloadLoops As Integer
        Dim nAdjustedPercent As Integer
        Dim nCurrentDownload As Integer
        ' With one pass out of one, the progress base (nCurrentPass - 1) * 100 is 0 and the total
        ' nNumPasses * 100 is 100, so every progress value below is a plain percentage.
        Dim nCurrentPass As Integer = 1
        Dim nNumPasses As Integer = 1
        Dim missingFiles As New SmartFileList
        Dim serverIP As String
        Dim uploadFilesList As List(Of SmartFileItem)
        Dim bFirstTime As Boolean
        Dim bFirstPass As Boolean
        Dim nScreenWidth As Integer
        Dim nScreenHeight As Integer
        Dim layerType As MP500ButtonConfiguration.MP500SourceTypes
        Dim targetPLname As String
        Dim pi As PlaylistItem
        Dim filename As String
        Dim piX As PlaylistItem
        Dim kvp As KeyValuePair(Of String, PlaylistItem)
        Dim dirPath As String
        Dim localFileInfo As FileInfo
        Dim sfi As SmartFileItem
        Dim bEnabled As Boolean
        Dim onePass As Integer
        Dim mp500LayerName As String
        Dim canvas As LayoutCanvas
        Dim bLayoutIsEnabled As Boolean
        Dim tempPath As String
        Dim t As String
        Dim fiAry() As FileInfo
        Dim di As DirectoryInfo
        Dim watsPath As String
        Dim website As MP500Website
        Dim ires As Integer
        Dim szscreen As Size
        Dim xScreen As Integer
        Dim yScreen As Integer
        Dim ex As Exception
        Dim fi As FileInfo
        Dim sfi2 As SmartFileItem
        Dim browserFilename As String
        Dim bFoundMatch As Boolean
        Dim sEter As SmartFileItem
        Dim tagInt1 As Integer
        Dim tagInt2 As Integer
        Dim cpst2 As CompleteStatus
        Dim get_existing_files_tries As Integer
        Dim fileUploadSuccessful As Boolean
        Dim uploadErrorMessage As String
        Dim pct_done As Integer
        Dim nTotalSmartFiles As Integer
        Dim smartFileType As ExistingListObj.MP500FileTypes
        Dim it3 As Integer
        Dim thePlaylist As String
        Dim filename1 As String
        Dim url2 As String
        Dim templatePLname As String
        Dim templateFilename1 As String
        Dim playlist As List(Of PlaylistItem)
        Dim templateFilename As String
        Dim url1 As String
        Dim it4 As Integer
        Dim idlePlaylistName As String
        Dim idlePlaylist As String
        Dim idleTemplateFilename As String
        Dim url3 As String

        ' Removal path: no files are collected or served; the player is told over SNMP to drop the
        ' configuration file and is then rebooted.
        If (cfg.removeConfiguration) Then
            RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Disabling 6-button interface for player " & cfg.player.PlayerName & "(" & cfg.player.IPAddress & ")")

            ' fileTypeIndex is set to 4 first, and the delete below runs only if this set
            ' succeeds. Every SNMP call in this method uses port 161, the standard SNMP port, and
            ' the community public.
            pr = p.SNMPSet("enterprises.technovare.tsiHD.media.fileTypeIndex.0", cfg.player.IPAddress, 161, "public", "4", PlayerMP400Av2.ISNMPCommander.Type.TypeInteger)

            If (pr.snmpError) Then
                RaiseTLEvent(TLEventType.ETError, cfg.player, "ERROR: Failed to set fileTypeIndex")
                iNumErrors = 1
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Disable 6 button interface failed!", New CompleteStatus(iNumErrors, False))
                Exit Sub
            End If


            ' Deletes the configuration file under the same name that the install path stores
            ' through smartFilename.
            pr = p.SNMPSet("enterprises.technovare.tsiHD.media.deleteMediaFile.0", cfg.player.IPAddress, 161, "public", "xappcfg.txt", PlayerMP400Av2.ISNMPCommander.Type.TypeString)

            If (pr.snmpError) Then
                RaiseTLEvent(TLEventType.ETError, cfg.player, "ERROR: Failed to set deleteBrowserFile" & vbCrLf)
                iNumErrors = 1
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Disable 6 button interface failed!", New CompleteStatus(iNumErrors, False))
                Exit Sub
            End If

            RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Rebooting player " & cfg.player.PlayerName & "(" & cfg.player.IPAddress & ")")

            ' Three-second pause between the delete and the reboot command.
            Thread.Sleep(3000)

            'Reboot the player (which will cause the 6-button interface to take effect)
            pr = p.SNMPSet("enterprises.technovare.tsiHD.system.rebootSystem.0", cfg.player.IPAddress, 161, "public", 1, PlayerMP400Av2.ISNMPCommander.Type.TypeInteger)

            ' A failed reboot is counted but does not stop the branch. iNumErrors is still 0 when
            ' the reboot is sent, so the completion event below then reports a count of 1.
            If (pr.snmpError) Then
                iNumErrors += 1
                RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Failed to reboot player " & cfg.player.PlayerName & "(" & cfg.player.IPAddress & ")")
            End If


            If (iNumErrors <> 0) Then
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Disable 6 button interface failed!", New CompleteStatus(iNumErrors, False))
            Else
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Disable 6 button interface completed successfully", New CompleteStatus(0, False))
            End If

            Return
        End If

        ' The install path starts by asking _run_smart_get_files what the player already holds; a
        ' forced update is requested whenever the player is not marked InSync.
        uploadArgs = New args_smart_get_files
        uploadArgs.forceUpdate = False
        If (cfg.player.InSync = False) Then uploadArgs.forceUpdate = True
        uploadArgs.mac = cfg.player.MACAddress
        uploadArgs.player = cfg.player

        ed = New ed_smart_get_files

        lErr2 = _run_smart_get_files(uploadArgs, ed)

        ' A return of 0 only reports the error, and the run goes on with whatever ed contains. A
        ' return of -1 means canceled and ends the run; any other value continues without a
        ' message.
        If (lErr2 = 0) Then
            RaiseTLErrorEvent(cfg.player, "ERROR: Failed to get existing files on player", errorList)
        End If

        If (lErr2 = -1) Then
            RaiseTLEvent(TLEventType.ETOperationComplete, cfg.player, "ERROR: Operation canceled", New CompleteStatus(1, True))
            Exit Sub
        End If

        ' When ed reports the player in sync, the player's cached existing list becomes the
        ' comparison set; otherwise the list just read from the player is used.
        If (ed.inSync) Then
            sl2Existing = cfg.player.ExistingList.GetSmartFileList
        Else
            sl2Existing = ed.filesOnPlayer
        End If

        ' The per-slot settings travel in the player's Tag; CType throws InvalidCastException if
        ' Tag holds a different type.
        theCfg = CType(cfg.player.Tag, Set6ButtonCfgTag)

        piUnion = New Dictionary(Of String, PlaylistItem)

        ' With six entries in isEnabled the upper bound is 5, so this loop runs from 0 to 6.
        ' Indexes 0 to 5 are the buttons and 6 is the idle slot, which matches the it2 < 6 test.
        For it2 As Integer = 0 To theCfg.isEnabled.GetUpperBound(0) + 1 Step 1
            bEnabled = False
            playlist = New List(Of PlaylistItem)
            filename = ""

            If (it2 < 6) Then

                bEnabled = theCfg.isEnabled(it2)
                layerType = theCfg.SourceType(it2)

                ' The playlist and file are read only when set, so a slot with no playlist
                ' contributes an empty list and an empty name.
                If (IsNothing(theCfg.playlist(it2)) = False) Then
                    playlist = theCfg.playlist(it2).PlayList
                End If

                If (IsNothing(theCfg.videoFile(it2)) = False) Then filename = theCfg.videoFile(it2)
            Else
                bEnabled = theCfg.idleIsEnabled
                layerType = theCfg.idleSourceType

                If (IsNothing(theCfg.idlePlaylist) = False) Then playlist = theCfg.idlePlaylist.PlayList
                If (IsNothing(theCfg.idleVideoFile) = False) Then filename = theCfg.idleVideoFile

            End If

            ' Disabled slots add nothing. Playlist and playlist_layout sources add every item, and
            ' a video source wraps its single file in a new pliVideo item.
            If (bEnabled) Then
                If (layerType = MP500ButtonConfiguration.MP500SourceTypes.playlist OrElse layerType = MP500ButtonConfiguration.MP500SourceTypes.playlist_layout) Then

                    For Each pi In playlist
                        filename = pi.FileName
                        filename1 = System.IO.Path.GetFileName(filename)
                        dirPath = System.IO.Path.GetDirectoryName(filename)

                        ' The key is the name without its folder, so the first item wins:
                        ' C:\a\logo.jpg and D:\b\logo.jpg queue only the first one.
                        If (piUnion.ContainsKey(filename1) = False) Then piUnion.Add(filename1, pi)
                    Next

                ElseIf (layerType = MP500ButtonConfiguration.MP500SourceTypes.video) Then
                    filename = filename
                    filename1 = System.IO.Path.GetFileName(filename)
                    dirPath = System.IO.Path.GetDirectoryName(filename)

                    If (piUnion.ContainsKey(filename1) = False) Then
                        piX = New PlaylistItem
                        piX.Type = PlaylistItem.PlaylistItemType.pliVideo
                        piX.FileName = filename
                        piUnion.Add(filename1, piX)
                    End If
                End If
            End If
        Next

        ' Turns the union into SmartFileItems carrying the local size and a type tag; cancellation
        ' is checked before each entry.
        For Each kvp In piUnion
            If (IsCanceled()) Then
                RaiseTLEvent(TLEventType.ETOperationComplete, cfg.player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                Exit Sub
            End If

            pi = kvp.Value

            ' Channel tuner and channel stream items are not local files, so they are skipped.
            If (pi.Type <> PlaylistItem.PlaylistItemType.pliChannelTuner AndAlso pi.Type <> PlaylistItem.PlaylistItemType.pliChannelStream) Then
                localFileInfo = New FileInfo(pi.FileName)


                ' A missing local file goes to missingFiles101 with size 0 rather than to
                ' existingFilesList, so it is never compared or uploaded.
                If (localFileInfo.Exists = False) Then
                    missingFiles101.Add(pi.FileName, 0L)
                Else
                    sfi = New SmartFileItem(localFileInfo.FullName, localFileInfo.Length)
                    ' Only pliImage becomes Picture and every other item type is tagged Video; the
                    ' tag later picks the SNMP store command.
                    If (pi.Type = PlaylistItem.PlaylistItemType.pliImage) Then
                        sfi.Tag = ExistingListObj.MP500FileTypes.Picture
                    Else
                        sfi.Tag = ExistingListObj.MP500FileTypes.Video
                    End If
                    existingFilesList.Add(sfi)
                End If
            End If
        Next

        ' Progress reaches 10 of 100 once the local files are listed.
        RaiseET_command_progress((nCurrentPass - 1) * 100 + 10, nNumPasses * 100)

        '
        '  Next, create the browser files (and include them in the file list)...
        '
        uploadFilesList = New List(Of SmartFileItem)
        ' bFirstTime limits the resolution query to the first layout pass; the 1920 by 1080
        ' default stays in place when no slot has a layout.
        bFirstTime = True
        nScreenWidth = 1920
        nScreenHeight = 1080

        sError = ""
        ' bFirstPass records whether an existing temp folder has already been emptied in this run.
        bFirstPass = False

        ' Same slot order as before, but one-based: passes 1 to 6 read array index onePass - 1,
        ' and pass 7 is the idle slot. The pass number becomes part of each generated page name.
        For onePass = 1 To 7 Step 1
            bEnabled = False
            bLayoutIsEnabled = False
            canvas = Nothing
            mp500LayerName = ""
            targetPLname = ""

            If (onePass < 7) Then
                bEnabled = theCfg.isEnabled(onePass - 1)
                bLayoutIsEnabled = theCfg.templateEnabled(onePass - 1)

                If (bLayoutIsEnabled) Then
                    canvas = theCfg.templateZCL(onePass - 1)
                    mp500LayerName = theCfg.templatePLname(onePass - 1)
                    targetPLname = theCfg.targetPLname(onePass - 1)
                End If
            Else
                bEnabled = theCfg.idleIsEnabled
                bLayoutIsEnabled = theCfg.idleTemplateEnabled

                If (bLayoutIsEnabled) Then
                    canvas = theCfg.idleTemplateZCL
                    mp500LayerName = theCfg.idleTemplatePLname
                    targetPLname = theCfg.idleTargetPLname
                End If
            End If

            ' Pages are built only when both the slot and its template are enabled; in every other
            ' case canvas stays Nothing.
            If (bEnabled) Then
                If (bLayoutIsEnabled) Then

                    If (bFirstTime) Then
                        bFirstTime = False

                        ' The resolution OID returns a number that CInt parses and ConvertResToXY
                        ' turns into the screen size; an answer that is not numeric makes CInt
                        ' throw.
                        pr = Commander.SNMP.SNMPGet("enterprises.technovare.tsiHD.monitor.videoDisplayResolution.0", cfg.player.IPAddress, 161, "public")

                        If (pr.snmpError) Then
                            RaiseTLEvent(TLEventType.ETError, cfg.player, "Failed to get player resolution, " & pr.resultMessage, errorList)
                            iNumErrors = 1
                            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                            Exit Sub
                        End If

                        ires = CInt(pr.resultMessage)
                        szscreen = ConvertResToXY(ires)

                        xScreen = szscreen.Width
                        yScreen = szscreen.Height

                        nScreenWidth = xScreen
                        nScreenHeight = yScreen

                    End If

                    watsPath = "qs400"
                    t = System.IO.Path.GetTempPath
                    ' GetTempPath ends with a separator, so tempPath is the watsPath folder
                    ' directly inside the user temp folder.
                    tempPath = t & watsPath
                    If (System.IO.Directory.Exists(tempPath) = False) Then
                        Try
                            System.IO.Directory.CreateDirectory(tempPath)
                        Catch ex
                            RaiseTLErrorEvent(cfg.player, "ERROR: Failed to create temp directory", errorList)
                            iNumErrors = 1
                            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                            Exit Sub
                        End Try
                    Else
                        ' An existing folder is emptied through DeleteAllSubDirsAndFiles only
                        ' while bFirstPass is False; setting it to True stops later passes from
                        ' clearing it again.
                        If (Not bFirstPass) Then
                            DeleteAllSubDirsAndFiles(tempPath)
                            bFirstPass = True
                        End If
                    End If

                    ' GenerateWebSite writes pages under tempPath, using WebSafeName of the canvas
                    ' name plus the pass number as the page base name. For example, a canvas Lobby
                    ' gives Lobby3 on pass 3 if WebSafeName leaves it unchanged. A failure is
                    ' recorded and the pass is skipped, and the error check after the loop then
                    ' stops the run.
                    website = New MP500Website(0, 0, 1024, 768, nScreenWidth, nScreenHeight, targetPLname)
                    If (Not (website.GenerateWebSite(canvas, String.Format("{0}{1}", WebsiteUtil.WebSafeName(canvas.CanvasName), onePass), _
                         tempPath, canvas.CanvasName, sError))) Then
                        RaiseTLErrorEvent(cfg.player, "ERROR: Failed to create layout: " & sError, errorList)
                        Continue For
                    End If

                    ' Every top-level file in the browser subfolder is collected. The pass's own
                    ' page goes to uploadFilesList and is always sent, while every other file
                    ' joins existingFilesList for comparison.
                    di = New DirectoryInfo(tempPath & "/browser")
                    fiAry = di.GetFiles("*.*", System.IO.SearchOption.TopDirectoryOnly)
                    For Each fi In fiAry
                        sfi2 = New SmartFileItem(fi.FullName, fi.Length)
                        sfi2.Tag = ExistingListObj.MP500FileTypes.Browser

                        ' This must match the base name given to GenerateWebSite plus .html; the
                        ' playlist code later rebuilds the same name from it4 + 1 or from the
                        ' literal 7.
                        browserFilename = String.Format("{0}{1}.html", WebsiteUtil.WebSafeName(canvas.CanvasName), onePass)

                        If (sfi2.Name = browserFilename) Then
                            uploadFilesList.Add(sfi2)
                        Else
                            existingFilesList.Add(sfi2)
                        End If
                    Next
                End If
            End If
        Next

        ' Any layout error ends the run before anything is uploaded or the HTTP server is started.
        If (errorList.Count <> 0) Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(errorList.Count, False))
            Exit Sub
        End If

        '
        '  Create the missing file list, i.e., the files we currently don't have on the player and need
        '  to upload...
        '
        For Each sfi In existingFilesList.List
            ' bFoundMatch starts as True and means the file still needs uploading; it turns False
            ' only when a player file has the same name, type tag and size. Example: a local
            ' clip.mp4 of 5000 bytes tagged Video, checked against a player entry clip.mp4, Video,
            ' 5000, is skipped. At 4800 bytes the inner loop exits with bFoundMatch still True,
            ' and the file is queued.
            bFoundMatch = True

            For Each sfi2 In sl2Existing.List
                If (sfi.Name = sfi2.Name) Then
                    'If the files have the same name and same size, we consider it a match
                    '
                    '  We also check if the tag fields are equal. If they are not equal, then we need to add this
                    '  file to the list of missing files and not consider it a match, regardless of the file size.
                    '
                    tagInt1 = CInt(sfi.Tag)
                    tagInt2 = CInt(sfi2.Tag)

                    ' When the tags differ, the search does not end; the scan moves on to later
                    ' entries in the player list.
                    If (tagInt1 = tagInt2) Then
                        If sfi.Size <> sfi2.Size Then
                            Exit For
                        End If
                        bFoundMatch = False
                        Exit For
                    End If
                End If
            Next

            If (bFoundMatch) Then missingFiles.Add(sfi)
        Next

        'We always want to (re)upload the browser files since they could have changed...

        For Each sfi In uploadFilesList
            ' Pages are queued without comparison and after the compared files, so they upload
            ' last.
            missingFiles.Add(sfi)
        Next


        'Figure out our server's IP address...
        serverIP = ""

        ' serverIP is either derived from the player's address through AutoDetectServerIP or taken
        ' from cfg.serverIP as given.
        If (cfg.bAutoDetectServerIP) Then
            If (Not AutoDetectServerIP(cfg.player.IPAddress, serverIP)) Then
                RaiseTLEvent(TLEventType.ETError, cfg.player, "ERROR: Failed to detect HTTP server IP" & vbCrLf)
                iNumErrors = 1
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                Exit Sub
            End If
        Else
            serverIP = cfg.serverIP
        End If

        url = "http://" & serverIP & ":" & cfg.serverPort

        If (IsCanceled()) Then
            cpst2 = New CompleteStatus(1, True)
            RaiseTLEvent(TLEventType.ETOperationComplete, cfg.player, "ERROR: Operation canceled" & vbCrLf, cpst2)
            Exit Sub
        End If


        ' The server starts after the cancel check and before any SNMP store command points the
        ' player at it.
        StartHttpServer(listRedirector, cfg.serverPort)

        '
        '  Now we're ready to send the images to the player...
        '
        nDownloadLoops = 1

        If (missingFiles.Count <> 0) Then
            ' Atomic write of the active-download flag, so that other threads reading
            ' m_bServerDownloadActive see the change.
            Interlocked.Exchange(m_bServerDownloadActive, True)

            RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Downloading in progress ...")

            nCurrentDownload = 0
            nTotalSmartFiles = missingFiles.Count

            For Each sEter In missingFiles.List
                ' The range 0 To nDownloadLoops is inclusive, so with nDownloadLoops at 1 each
                ' file waits two seconds before its store command.
                For i = 0 To nDownloadLoops Step 1
                    Thread.Sleep(1000)
                Next

                tPlist = url & "/" & sEter.Name

                nCurrentDownload += 1

                smartFileType = ExistingListObj.MP500FileTypes.Video

                ' An item without a tag is treated as Video; page files carry Browser and fall
                ' through to the last branch.
                If (IsNothing(sEter.Tag) = False) Then smartFileType = CType(sEter.Tag, ExistingListObj.MP500FileTypes)

                '
                'Try the upload several times if needed...
                '
                get_existing_files_tries = 1
                ' A value of 1 in get_existing_files_tries allows one retry per file. The loop
                ' ends after any pass that reaches fileUploadSuccessful = True, including passes
                ' where the transfer failed and was recorded.
                fileUploadSuccessful = False

                Do
                    If (IsCanceled()) Then
                        System.Threading.Thread.Sleep(2000)
                        RaiseTLEvent(TLEventType.ETOperationComplete, cfg.player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                        Exit Sub
                    End If

                    ' Each branch clears the redirector and maps only this file's name to its
                    ' local path. It then sends the matching store command with the full URL and
                    ' waits for the transfer.
                    If (smartFileType = ExistingListObj.MP500FileTypes.Video) Then
                        listRedirector.Clear()
                        listRedirector.Add(sEter.Name, sEter.FullName, False)

                        pr = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storeVideoFile.0", cfg.player.IPAddress, 161, "public", tPlist, PlayerMP400Av2.ISNMPCommander.Type.TypeString)

                        If (pr.snmpError) Then
                            RaiseTLErrorEvent(cfg.player, "ERROR: Failed to set storeVideoFile", errorList)
                            GoTo CONT1
                        End If

                        uploadErrorMessage = ""
                        ' On success the file is recorded in PlayerDataObj's existing list for
                        ' this MAC address, with the Video type.
                        If (WaitTransfer(cfg.player, uploadErrorMessage)) Then
                            RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Download complete for " & sEter.Name)

                            'Add this file list to the ones we already have on the player...
                            PlayerDataObj.Instance().AddFileToExistingList(cfg.player.MACAddress, sEter.Name, sEter.Size, ExistingListObj.MP500FileTypes.Video)
                        Else
                            ' Only these two status texts are retried, once, after two seconds.
                            ' Continue Do re-enters the loop, which checks for cancellation again
                            ' and reissues the same store command.
                            If (uploadErrorMessage.Contains("Download Status: File too small, bad server address") OrElse uploadErrorMessage.Contains("Download Status: Other transfer error, file likely not found")) Then
                                If (get_existing_files_tries > 0) Then
                                    get_existing_files_tries -= 1
                                    RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Retrying ...")
                                    System.Threading.Thread.Sleep(2000)
                                    Continue Do
                                End If
                            End If

                            ' Any other failure, or a second failure, is recorded. A communication
                            ' error skips to the next file without a progress update, and text
                            ' containing canceled ends the run. Anything else falls through and
                            ' ends this file's loop.
                            RaiseTLErrorEvent(cfg.player, "Download failed for " & sEter.Name, errorList)

                            'Did we have a player communications error?
                            If (uploadErrorMessage.Contains("SNMP Communication error")) Then
                                RaiseTLErrorEvent(cfg.player, "ERROR: Communication error", errorList)
                                GoTo CONT1
                            End If

                            'Was the operation canceled?
                            If (uploadErrorMessage.Contains("canceled")) Then

                                RaiseTLEvent(TLEventType.ETOperationComplete, cfg.player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                Exit Sub
                            End If
                        End If
                    ElseIf (smartFileType = ExistingListObj.MP500FileTypes.Picture) Then
                        listRedirector.Clear()
                        listRedirector.Add(sEter.Name, sEter.FullName, False)


                        pr = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storeImageFile.0", cfg.player.IPAddress, 161, "public", tPlist, PlayerMP400Av2.ISNMPCommander.Type.TypeString)

                        If (pr.snmpError) Then
                            RaiseTLErrorEvent(cfg.player, "ERROR: Failed to set storeImageFile", errorList)
                            GoTo CONT1
                        End If


                        uploadErrorMessage = ""
                        ' Pictures and browser files pass 3 to WaitTransfer, whereas video uses
                        ' its default.
                        If (WaitTransfer(cfg.player, uploadErrorMessage, 3)) Then
                            RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Download complete for " & sEter.Name)

                            'Add this file list to the ones we already have on the player...
                            PlayerDataObj.Instance().AddFileToExistingList(cfg.player.MACAddress, sEter.Name, sEter.Size, ExistingListObj.MP500FileTypes.Picture)
                        Else
                            If (uploadErrorMessage.Contains("Download Status: File too small, bad server address") OrElse uploadErrorMessage.Contains("Download Status: Other transfer error, file likely not found")) Then
                                If (get_existing_files_tries > 0) Then
                                    get_existing_files_tries -= 1
                                    RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Retrying ...")
                                    System.Threading.Thread.Sleep(2000)
                                    Continue Do
                                End If
                            End If

                            RaiseTLErrorEvent(cfg.player, "Download failed for " & sEter.Name, errorList)

                            'Did we have a player communications error?
                            If (uploadErrorMessage.Contains("SNMP Communication error")) Then
                                RaiseTLErrorEvent(cfg.player, "ERROR: Communication error", errorList)
                                GoTo CONT1
                            End If

                            'Was the operation canceled?
                            If (uploadErrorMessage.Contains("canceled")) Then
                                RaiseTLEvent(TLEventType.ETOperationComplete, cfg.player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                Exit Sub
                            End If
                        End If

                    Else
                        listRedirector.Clear()
                        listRedirector.Add(sEter.Name, sEter.FullName, False)

                        ' Items tagged Browser, meaning the generated pages and the other files
                        ' from the browser folder, are sent through storeBrowserFile.
                        pr = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storeBrowserFile.0", cfg.player.IPAddress, 161, "public", tPlist, PlayerMP400Av2.ISNMPCommander.Type.TypeString)
                        If (pr.snmpError) Then
                            RaiseTLErrorEvent(cfg.player, "ERROR: Failed to set storeBrowserFile", errorList)
                            GoTo CONT1
                        End If

                        uploadErrorMessage = ""
                        If (WaitTransfer(cfg.player, uploadErrorMessage, 3)) Then
                            RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Download complete for " & sEter.Name)

                            'Add this file list to the ones we already have on the player...
                            PlayerDataObj.Instance().AddFileToExistingList(cfg.player.MACAddress, sEter.Name, sEter.Size, ExistingListObj.MP500FileTypes.Browser)
                        Else
                            If (uploadErrorMessage.Contains("Download Status: File too small, bad server address") OrElse uploadErrorMessage.Contains("Download Status: Other transfer error, file likely not found")) Then
                                If (get_existing_files_tries > 0) Then
                                    get_existing_files_tries -= 1
                                    RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Retrying ...")
                                    System.Threading.Thread.Sleep(2000)
                                    Continue Do
                                End If
                            End If

                            RaiseTLErrorEvent(cfg.player, "Download failed for " & sEter.Name, errorList)

                            'Did we have a player communications error?
                            If (uploadErrorMessage.Contains("SNMP Communication error")) Then
                                RaiseTLErrorEvent(cfg.player, "ERROR: Communication error", errorList)
                                GoTo CONT1
                            End If

                            'Was the operation canceled?
                            If (uploadErrorMessage.Contains("canceled")) Then
                                RaiseTLEvent(TLEventType.ETOperationComplete, cfg.player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                                Exit Sub
                            End If


                        End If


                    End If
                    fileUploadSuccessful = True

                Loop While fileUploadSuccessful = False

                ' Uploads span progress 20 to 80, with pct_done being the share of 60 for the
                ' files handled so far, rounded by CInt. With 7 files, after the first 60/7 is
                ' about 8.57, which rounds to 9 for progress 29; after all 7 it is 60 for progress
                ' 80.
                pct_done = CInt((60 * nCurrentDownload) / nTotalSmartFiles)
                RaiseET_command_progress((nCurrentPass - 1) * 100 + 20 + pct_done, nNumPasses * 100)

                If (IsCanceled()) Then
                    System.Threading.Thread.Sleep(2000)
                    RaiseTLEvent(TLEventType.ETOperationComplete, cfg.player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Exit Sub
                End If


                '
                '  If there are multiple files in our list, we can give different
                '  downloads different priorities. If a file is big, we can wait doing
                '  a bunch of downloads at a regular frequency, while small files
                '  don't need to wait as long between downloads...
                '
                If (sEter.Size <= 20000000) Then
                    nDownloadLoops = 1
                ElseIf (sEter.Size <= 60000000) Then
                    nDownloadLoops = 2
                ElseIf (sEter.Size <= 100000000) Then
                    nDownloadLoops = 4
                ElseIf (sEter.Size <= 200000000) Then
                    nDownloadLoops = 8
                Else
                    nDownloadLoops = 10
                End If

                nDownloadLoops = 1

' Target of the GoTo from SNMP and communication failures: it moves on to the next file and skips
' the progress update and the cancel check.
CONT1:
            Next
        End If


        '
        '  Next, we need to create the playlists and upload them to the players...
        '
        nAdjustedPercent = (nCurrentPass - 1) * 100 + 80
        ' Progress reaches 80 once the uploads end, or straight away when nothing was missing.
        RaiseET_command_progress(nAdjustedPercent, nNumPasses * 100)

        If (IsCanceled()) Then
            System.Threading.Thread.Sleep(2000)
            RaiseTLEvent(TLEventType.ETOperationComplete, cfg.player, "ERROR: Operation canceled", New CompleteStatus(1, True))
            Exit Sub
        End If

        nListErrors = errorList.Count
        ' If any upload error occurred, every collected message is listed and the run fails before
        ' the playlists are sent or the player is rebooted.
        If (nListErrors <> 0) Then
            RaiseTLEvent(TLEventType.ETMessage, Nothing, vbCrLf & "Error List: ")

            For Each errorString As String In errorList
                RaiseTLEvent(TLEventType.ETMessage, Nothing, errorString)
            Next

            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, vbCrLf & "Set 6 button configuration failed!", New CompleteStatus(nListErrors, False))
            Exit Sub
        End If

        ' The same inclusive pause, two seconds with nDownloadLoops at 1, runs before the playlist
        ' commands.
        For it3 = 0 To nDownloadLoops Step 1
            Thread.Sleep(1000)
        Next


        '
        '  Create the (possible) main layer playlist files...
        '
        For it4 = 0 To theCfg.isEnabled.GetUpperBound(0) Step 1
            ' Button playlists are served for every slot whose SourceType is playlist or
            ' playlist_layout, without checking isEnabled. playlist(it4) is used here without a
            ' Nothing check, so such a slot must carry a playlist.
            If (theCfg.SourceType(it4) = MP500ButtonConfiguration.MP500SourceTypes.playlist OrElse theCfg.SourceType(it4) = MP500ButtonConfiguration.MP500SourceTypes.playlist_layout) Then

                targetPLname = theCfg.targetPLname(it4)

                ' The last argument to MakeTNETPlayList is False only for a looping
                ' playlist_layout slot, and True in every other case.
                If (theCfg.playModeLoop(it4) AndAlso theCfg.SourceType(it4) = MP500ButtonConfiguration.MP500SourceTypes.playlist_layout) Then
                    thePlaylist = MakeTNETPlayList(theCfg.playlist(it4), 0, 0, 100, 100, False)
                Else
                    thePlaylist = MakeTNETPlayList(theCfg.playlist(it4), 0, 0, 100, 100, True)
                End If

                ' Served as generated text under the target name plus .txt. The True flag goes
                ' with text content, whereas uploads pass a local path with False. No Clear runs
                ' here, so these entries accumulate on the server.
                listRedirector.Add(targetPLname & ".txt", thePlaylist, True)

                ' An empty playlist is registered with the server but not sent. Otherwise the
                ' player gets the target name first and then the URL to fetch, and any SNMP or
                ' transfer failure ends the run.
                If (theCfg.playlist(it4).PlayList.Count <> 0) Then
                    '
                    '  Set the player to point to the playlist file...
                    '
                    pr = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.targetPlaylistFile.0", cfg.player.IPAddress, 161, "public", targetPLname, PlayerMP400Av2.ISNMPCommander.Type.TypeString)

                    If (pr.snmpError) Then
                        RaiseTLEvent(TLEventType.ETError, cfg.player, "ERROR: Failed to set targetPlaylistFile")
                        iNumErrors = 1
                        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                        Exit Sub
                    End If

                    '
                    '   'Download the file to the player...
                    '
                    tPlist = url & "/" & targetPLname & ".txt"

                    pr = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storePlaylistFile.0", cfg.player.IPAddress, 161, "public", tPlist, PlayerMP400Av2.ISNMPCommander.Type.TypeString)

                    If (pr.snmpError) Then
                        RaiseTLEvent(TLEventType.ETError, cfg.player, "ERROR: Failed to set storePlaylistFile")
                        iNumErrors = 1
                        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                        Exit Sub
                    End If

                    If (WaitTransfer(cfg.player)) Then
                        RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Download complete for playlist")

                    Else
                        RaiseTLEvent(TLEventType.ETError, cfg.player, "Download failed for playlist")
                        iNumErrors = 1
                        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                        Exit Sub
                    End If

                    If (IsCanceled()) Then

                        RaiseTLEvent(TLEventType.ETOperationComplete, cfg.player, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                        Exit Sub
                    End If
                End If

            End If

            ' Template playlists depend on templateEnabled alone; the page they name was built and
            ' uploaded only if the slot was also enabled.
            If (theCfg.templateEnabled(it4)) Then
                '
                '  This number is the layout that we are "overlaying" in qs400
                '  terms. The player needs to display the site at full screen, and
                '  then "on top of that" (and this is a bitmap) we display the
                '  QuickSign generated buttons and/or layout that has images or
                '  video....
                '
                templatePLname = theCfg.templatePLname(it4)

                ' Rebuilds the page name from the layout pass: index it4 was pass it4 + 1, so
                ' button 0 points to its safe canvas name followed by 1.html.
                templateFilename = WebsiteUtil.WebSafeName(theCfg.templateZCL(it4).CanvasName) & (it4 + 1) & ".html"

                ' Single-entry browser playlist. For a canvas whose safe name is Lobby, on button
                ' 0 with a duration of 30, the list line reads ENTRY1 = BROWSER, Lobby1.html,
                ' duration=30; a duration of 0 or less drops the duration part.
                templateFilename1 = "[CONTROL]" & vbCrLf
                templateFilename1 = templateFilename1 & "PlaylistVersion=2.0" & vbCrLf
                templateFilename1 = templateFilename1 & "LayerNumber=0" & vbCrLf
                templateFilename1 = templateFilename1 & "LayerType=Browser" & vbCrLf
                templateFilename1 = templateFilename1 & "[LIST]" & vbCrLf

                If (theCfg.templateDuration(it4) > 0) Then
                    templateFilename1 = templateFilename1 & String.Format("ENTRY1 = BROWSER, {0}, duration={1}" & vbCrLf, templateFilename, theCfg.templateDuration(it4))
                Else
                    templateFilename1 = templateFilename1 & String.Format("ENTRY1 = BROWSER, {0}" & vbCrLf, templateFilename)
                End If

                listRedirector.Add(templatePLname & ".txt", templateFilename1, True)


                '
                '  Set the player to point to the playlist file...
                '
                pr = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.targetPlaylistFile.0", cfg.player.IPAddress, 161, "public", templatePLname, PlayerMP400Av2.ISNMPCommander.Type.TypeString)

                If (pr.snmpError) Then
                    RaiseTLEvent(TLEventType.ETError, cfg.player, "ERROR: Failed to set targetPlaylistFile")
                    iNumErrors = 1
                    RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                    Exit Sub
                End If

                ' The template playlist is fetched from the server under its own .txt name.
                url1 = url & "/" & templatePLname & ".txt"

                '
                '   'Download the file to the player...
                '
                pr = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storePlaylistFile.0", cfg.player.IPAddress, 161, "public", url1, PlayerMP400Av2.ISNMPCommander.Type.TypeString)

                If (pr.snmpError) Then
                    RaiseTLEvent(TLEventType.ETError, cfg.player, "ERROR: Failed to set storePlaylistFile")
                    iNumErrors = 1
                    RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                    Exit Sub
                Else
                    If (WaitTransfer(cfg.player)) Then
                        RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Download complete for layout playlist")

                    Else
                        RaiseTLEvent(TLEventType.ETError, cfg.player, "Download failed for layoutplaylist")
                        iNumErrors = 1
                        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                        Exit Sub
                    End If


                End If
            End If
        Next

        '
        '  Do the same for the idle loop if it is enabled...
        '
        If (theCfg.idleSourceType = MP500ButtonConfiguration.MP500SourceTypes.playlist OrElse theCfg.idleSourceType = MP500ButtonConfiguration.MP500SourceTypes.playlist_layout) Then
            ' The idle playlist follows the same steps as the buttons, but always passes False to
            ' MakeTNETPlayList and, like the button loop, does not test idleIsEnabled.
            idlePlaylistName = theCfg.idleTargetPLname

            idlePlaylist = MakeTNETPlayList(theCfg.idlePlaylist, 0, 0, 100, 100, False)

            listRedirector.Add(idlePlaylistName & ".txt", idlePlaylist, True)

            If (theCfg.idlePlaylist.PlayList.Count <> 0) Then
                '
                '  Set the player to point to the playlist file...
                '
                pr = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.targetPlaylistFile.0", cfg.player.IPAddress, 161, "public", idlePlaylistName, PlayerMP400Av2.ISNMPCommander.Type.TypeString)

                If (pr.snmpError) Then
                    RaiseTLEvent(TLEventType.ETError, cfg.player, "ERROR: Failed to set targetPlaylistFile")
                    iNumErrors = 1
                    RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                    Exit Sub
                End If

                '
                '   'Download the file to the player...
                '
                tPlist = url & "/" & idlePlaylistName & ".txt"

                pr = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storePlaylistFile.0", cfg.player.IPAddress, 161, "public", tPlist, PlayerMP400Av2.ISNMPCommander.Type.TypeString)

                If (pr.snmpError) Then
                    RaiseTLEvent(TLEventType.ETError, cfg.player, "ERROR: Failed to set storePlaylistFile")
                    iNumErrors = 1
                    RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                    Exit Sub
                End If

                ' A failed idle playlist transfer is reported but is neither counted in iNumErrors
                ' nor ends the run; only a cancellation stops it here.
                If (WaitTransfer(cfg.player)) Then
                    RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Download complete for playlist")

                Else
                    RaiseTLEvent(TLEventType.ETError, cfg.player, "Download failed for playlist")

                End If

                If (IsCanceled()) Then

                    RaiseTLEvent(TLEventType.ETOperationComplete, cfg.player, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                    Exit Sub
                End If

            End If
        End If

        ' The idle template mirrors the button template, using page suffix 7 from the seventh
        ' layout pass and no duration entry.
        If (theCfg.idleTemplateEnabled) Then
            '
            '  This number is the layout that we are "overlaying" in qs400
            '  terms. The player needs to display the site at full screen, and
            '  then "on top of that" (and this is a bitmap) we display the
            '  QuickSign generated buttons and/or layout that has images or
            '  video....
            '
            idlePlaylistName = theCfg.idleTemplatePLname

            idleTemplateFilename = WebsiteUtil.WebSafeName(theCfg.idleTemplateZCL.CanvasName) & "7.html"

            idlePlaylist = "[CONTROL]" & vbCrLf
            idlePlaylist = idlePlaylist & "PlaylistVersion=2.0" & vbCrLf
            idlePlaylist = idlePlaylist & "LayerNumber=0" & vbCrLf
            idlePlaylist = idlePlaylist & "LayerType=Browser" & vbCrLf
            idlePlaylist = idlePlaylist & "[LIST]" & vbCrLf

            idlePlaylist = idlePlaylist & String.Format("ENTRY1 = BROWSER, {0}" & vbCrLf, idleTemplateFilename)

            listRedirector.Add(idlePlaylistName & ".txt", idlePlaylist, True)

            '
            '  Set the player to point to the playlist file...
            '
            pr = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.targetPlaylistFile.0", cfg.player.IPAddress, 161, "public", idlePlaylistName, PlayerMP400Av2.ISNMPCommander.Type.TypeString)

            If (pr.snmpError) Then
                RaiseTLEvent(TLEventType.ETError, cfg.player, "ERROR: Failed to set targetPlaylistFile")
                iNumErrors = 1
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                Exit Sub
            End If

            url3 = url & "/" & idlePlaylistName & ".txt"

            '
            '   'Download the file to the player...
            '
            pr = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.storePlaylistFile.0", cfg.player.IPAddress, 161, "public", url3, PlayerMP400Av2.ISNMPCommander.Type.TypeString)

            If (pr.snmpError) Then
                RaiseTLEvent(TLEventType.ETError, cfg.player, "ERROR: Failed to set storePlaylistFile")
                iNumErrors = 1
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                Exit Sub
            End If

            If (WaitTransfer(cfg.player)) Then
                RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Download complete for layout playlist")

            Else
                RaiseTLEvent(TLEventType.ETError, cfg.player, "Download failed for layoutplaylist")
                iNumErrors = 1
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
                Exit Sub
            End If
        End If

        nAdjustedPercent = (nCurrentPass - 1) * 100 + 90
        RaiseET_command_progress(nAdjustedPercent, nNumPasses * 100)

        ' The configuration text from cfg.configData is served under xappcfg.txt and sent with the
        ' browser store command.
        url2 = url & "/" & smartFilename

        listRedirector.Add(smartFilename, cfg.configData, True)


        'Next, download the 6-button file and reset the XAPPCFG.TXT file...
        pr = p.SNMPSet("enterprises.technovare.tsiHD.media.storeBrowserFile.0", cfg.player.IPAddress, 161, "public", url2, PlayerMP400Av2.ISNMPCommander.Type.TypeString)

        If (pr.snmpError) Then
            RaiseTLEvent(TLEventType.ETError, cfg.player, "ERROR: Failed to set storeBrowserFile" & vbCrLf)
            iNumErrors = 1
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
            Exit Sub
        End If

        ' A failed configuration transfer ends the run; iNumErrors is 0 at this point, so the
        ' count reported is 1.
        If (WaitTransfer(cfg.player)) Then

            RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Download complete for 6 button configuration file")

        Else
            RaiseTLEvent(TLEventType.ETError, cfg.player, "Download failed for 6 button configuration file")
            iNumErrors += 1
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
            Exit Sub
        End If

        If (IsCanceled()) Then
            System.Threading.Thread.Sleep(2000)
            RaiseTLEvent(TLEventType.ETOperationComplete, cfg.player, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
            Exit Sub
        End If

        RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Rebooting player " & cfg.player.PlayerName & "(" & cfg.player.IPAddress & ")")

        ' Two seconds before rebooting, where the removal branch waits three.
        Thread.Sleep(2000)

        'Reboot the player (which will cause the 6-button interface to take effect)
        pr = p.SNMPSet("enterprises.technovare.tsiHD.system.rebootSystem.0", cfg.player.IPAddress, 161, "public", 1, PlayerMP400Av2.ISNMPCommander.Type.TypeInteger)

        ' Every earlier failure exits on the spot, so iNumErrors can be nonzero here only from a
        ' failed reboot, which still lets progress reach 100 before failure is reported.
        If (pr.snmpError) Then
            iNumErrors += 1
            RaiseTLEvent(TLEventType.ETMessage, cfg.player, "Failed to reboot player " & cfg.player.PlayerName & "(" & cfg.player.IPAddress & ")")
        End If

        nAdjustedPercent = (nCurrentPass - 1) * 100 + 100
        RaiseET_command_progress(nAdjustedPercent, nNumPasses * 100)

        If (iNumErrors <> 0) Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(iNumErrors, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration completed successfully", New CompleteStatus(0, False))
        End If


    End Sub


End Class
