' Removes a player's selected media files over SNMP and runs a background loop that polls players
' one at a time. run_quick_delete_files reads the file list from player.Tag and makes three passes
' over it, for video, browser and picture files. Before each pass it sets the player's
' fileTypeIndex, then deletes the matching files one by one and reports the deleted and failed
' lists through RaiseTLEvent. NewRunIdleLoop wakes once a second and does all its work on
' m_IdleStateData while holding IdleLoopLock. After a countdown it pings one player, reads what
' that player is playing, and raises a status for it. The loop ends when m_bExitIdleLoop is set,
' and IdleLoopCompleteEvent is then signalled.
Imports System.IO
Imports System.Threading
Imports System.Data.SqlClient
Imports CCMServerLib
Imports EvlaLia
Imports CLAppUpdate
Imports Oli.Controls
Imports CLWebServer
Imports PlayerMP400Av2
Imports VistaDB
Imports VistaDB.DDA
Imports VistaDB.Provider
Imports Nordalia.ParticipationEvent

Partial Public Class TNETLoader


    ''' <summary>
    ''' player.Tag must hold a SmartFileList, and each item's Tag must convert to an MP500FileTypes
    ''' value. A cancel exits with CompleteStatus(1, True). A failed fileTypeIndex set exits after
    ''' only an error event. In both cases the final ET_quick_delete_files report with the lists
    ''' gathered so far is never raised.
    ''' </summary>
    Private Sub run_quick_delete_files(ByVal obj As args_quick_delete_files)

        Dim a As args_quick_delete_files = obj
        ' Collects copies of each handled item, tagged with the type of its pass, into
        ' deletedFiles or failedFiles. It is sent only by the final report.
        Dim data As ed_quick_delete_files = New ed_quick_delete_files
        Dim player As PlayerObj = a.player

        RaiseTLEvent(TLEventType.ETMessage, player, "Deleting Files", Nothing)
        'set the file type
        Dim smartList As SmartFileList = player.Tag
        ' With an empty list no SNMP call is made, and the method goes straight to the final
        ' report with empty lists and a success status.
        If smartList.Count <> 0 Then
            ' The type index is set to 0 before the video deletions. A failure here aborts the
            ' whole operation instead of skipping this pass.
            Dim result As SNMPResult = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.media.fileTypeIndex.0", player.IPAddress, 161, "public", "0", ISNMPCommander.Type.INTEGER)
            If result.snmpError Then
                RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set fileTypeIndex", Nothing)
                Exit Sub
            Else
                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, player, "Delete files canceled", New CompleteStatus(1, True))
                    Exit Sub
                End If
            End If
            'Delete Video files first
            For Each sfi As SmartFileItem In smartList.List
                ' The same list is walked three times, and each pass acts only on items of its own
                ' type. An item whose type is none of Video, Browser or Picture is never deleted
                ' or reported.
                Dim type As ExistingListObj.MP500FileTypes = Convert.ToInt32(sfi.Tag)
                If type = ExistingListObj.MP500FileTypes.Video Then
                    Dim serverFileName As String = sfi.Name
                    'use single file delete command
                    result = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.media.deleteMediaFile.0", player.IPAddress, 161, "public", serverFileName, ISNMPCommander.Type.STRING)
                    ' A failed delete is recorded and the pass goes on to the next file without
                    ' aborting.
                    If result.snmpError Then
                        RaiseTLEvent(TLEventType.ETError, player, "deleteMediaFile failed for " & sfi.Name, Nothing)
                        Dim sfiFail As SmartFileItem = New SmartFileItem(sfi.Name, sfi.Size)
                        sfiFail.Tag = ExistingListObj.MP500FileTypes.Video
                        data.failedFiles.Add(sfiFail)
                    Else
                        RaiseTLEvent(TLEventType.ETMessage, player, "deleted " & sfi.Name, Nothing)
                        Dim sfi_deleted As SmartFileItem = New SmartFileItem(sfi.Name, sfi.Size)
                        sfi_deleted.Tag = ExistingListObj.MP500FileTypes.Video
                        data.deletedFiles.Add(sfi_deleted)
                        ' Cancellation is checked only after a successful delete or after a type
                        ' index change. A run of failed deletes is not stopped by a cancel
                        ' request.
                        If IsCanceled() Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, player, "Delete files canceled", New CompleteStatus(1, True))
                            Exit Sub
                        End If
                    End If
                End If

            Next
            'automatically updates file index to browser files
            result = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.media.fileTypeIndex.0", player.IPAddress, 161, "public", "4", ISNMPCommander.Type.INTEGER)
            If result.snmpError Then
                RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set fileTypeIndex", Nothing)
                Exit Sub
            Else
                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, player, "Delete files canceled", New CompleteStatus(1, True))
                    Exit Sub
                End If
            End If
            'Delete Browser files next
            For Each sfi As SmartFileItem In smartList.List
                Dim serverFileName As String = sfi.Name
                Dim type As ExistingListObj.MP500FileTypes = Convert.ToInt32(sfi.Tag)
                If type = ExistingListObj.MP500FileTypes.Browser Then
                    'use single file delete command
                    result = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.media.deleteMediaFile.0", player.IPAddress, 161, "public", serverFileName, ISNMPCommander.Type.STRING)
                    If result.snmpError Then
                        RaiseTLEvent(TLEventType.ETError, player, "deleteMediaFile failed for " & sfi.Name, Nothing)
                        Dim sfiFail As SmartFileItem = New SmartFileItem(sfi.Name, sfi.Size)
                        sfiFail.Tag = ExistingListObj.MP500FileTypes.Browser
                        data.failedFiles.Add(sfiFail)
                    Else
                        RaiseTLEvent(TLEventType.ETMessage, player, "deleted " & sfi.Name, Nothing)
                        Dim sfi_deleted As SmartFileItem = New SmartFileItem(sfi.Name, sfi.Size)
                        sfi_deleted.Tag = ExistingListObj.MP500FileTypes.Browser
                        data.deletedFiles.Add(sfi_deleted)
                        If IsCanceled() Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, player, "Delete files canceled", New CompleteStatus(1, True))
                            Exit Sub
                        End If
                    End If
                End If

            Next

            'automatically updates file index to picture files
            result = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.media.fileTypeIndex.0", player.IPAddress, 161, "public", "2", ISNMPCommander.Type.INTEGER)
            If result.snmpError Then
                RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set fileTypeIndex", Nothing)
                Exit Sub
            Else
                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, player, "Delete files canceled", New CompleteStatus(1, True))
                    Exit Sub
                End If
            End If
            'Delete Picture files last
            For Each sfi As SmartFileItem In smartList.List
                Dim serverFileName As String = sfi.Name
                Dim type As ExistingListObj.MP500FileTypes = Convert.ToInt32(sfi.Tag)
                If type = ExistingListObj.MP500FileTypes.Picture Then
                    'use single file delete command
                    result = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.media.deleteMediaFile.0", player.IPAddress, 161, "public", serverFileName, ISNMPCommander.Type.STRING)
                    If result.snmpError Then
                        RaiseTLEvent(TLEventType.ETError, player, "deleteMediaFile failed for " & sfi.Name, Nothing)
                        Dim sfiFail As SmartFileItem = New SmartFileItem(sfi.Name, sfi.Size)
                        sfiFail.Tag = ExistingListObj.MP500FileTypes.Picture
                        data.failedFiles.Add(sfiFail)
                    Else
                        RaiseTLEvent(TLEventType.ETMessage, player, "deleted " & sfi.Name, Nothing)
                        Dim sfi_deleted As SmartFileItem = New SmartFileItem(sfi.Name, sfi.Size)
                        sfi_deleted.Tag = ExistingListObj.MP500FileTypes.Picture
                        data.deletedFiles.Add(sfi_deleted)
                        If IsCanceled() Then
                            RaiseTLEvent(TLEventType.ETOperationComplete, player, "Delete files canceled", New CompleteStatus(1, True))
                            Exit Sub
                        End If
                    End If
                End If

            Next
        End If

        'Done
        RaiseTLEvent(TLEventType.ET_quick_delete_files, player, "delete files", data)
        ' The completion event passes Nothing as the player and CompleteStatus(0, False), while
        ' the cancel paths pass the player and (1, True).
        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed delete files" & vbCrLf, New CompleteStatus(0, False))

    End Sub

    ''' <summary>
    ''' Each tick either counts down or polls exactly one player. The round-robin position, the hot
    ''' player and the alternation flag all live in m_IdleStateData, and every access to them
    ''' happens under IdleLoopLock.
    ''' </summary>
    Private Sub NewRunIdleLoop()

        Dim result As SNMPResult
        Dim bExitLoop As Boolean = False
        Dim PlayerIndex As Integer
        Dim currPlayer As PlayerObj
        While Not bExitLoop
            ' The sleep is outside the lock, so the lock is free between ticks. With pingTime 5, a
            ' poll resets the counter to 5, the next five ticks count it down to 0, and the sixth
            ' tick polls. Polls are therefore about six seconds apart, plus the time the ping and
            ' SNMP calls take.
            Thread.Sleep(1000)
            SyncLock IdleLoopLock
                'check for exit signal
                If Interlocked.Read(m_bExitIdleLoop) Then
                    Exit While
                End If
                ' A nonzero counter counts as True. The tick only decrements it and jumps to
                ' ContinueIdle, just before End SyncLock, so nothing else happens on this tick.
                If m_IdleStateData.pingTimeCounter Then
                    m_IdleStateData.pingTimeCounter = m_IdleStateData.pingTimeCounter - 1
                    GoTo ContinueIdle
                Else
                    PlayerIndex = m_IdleStateData.currentPlayerIndex
                    ' With a hot player set, bCheckHotPlayer flips on each poll. Example: current
                    ' 2, hot 0, flag False. This poll checks player 2 and sets the flag, and the
                    ' index is not advanced. The next poll checks player 0, clears the flag and
                    ' advances to 3. The order is 2, 0, 3, 0 and so on.
                    If Not m_IdleStateData.HotPlayerIndex = -1 Then
                        'hot player set, so alternate between it and the current player
                        'check for hot player needing attention
                        If m_IdleStateData.bCheckHotPlayer Then
                            m_IdleStateData.bCheckHotPlayer = False
                            PlayerIndex = m_IdleStateData.HotPlayerIndex
                        Else
                            m_IdleStateData.bCheckHotPlayer = True
                        End If
                    Else
                        ' Without a hot player the flag stays False, so the index advances after
                        ' every poll.
                        m_IdleStateData.bCheckHotPlayer = False
                    End If
                    'ping the player
                    If PlayerIndex < m_IdleStateData.players.Count Then
                        currPlayer = m_IdleStateData.players(PlayerIndex)

                        Dim iStatus As IdleStatus = New IdleStatus
                        Dim bPinged As Boolean
                        Try
                            ' Uses a 1000 ms timeout. An exception is treated like a failed ping
                            ' and reported as PSNoComm.
                            bPinged = My.Computer.Network.Ping(currPlayer.IPAddress, 1000)
                        Catch ex As Exception
                            bPinged = False
                        End Try
                        If bPinged Then
                            ' Runs only for players that answered the ping. An SNMP error is
                            ' reported as PSNoComm, the same as an unreachable player.
                            result = Commander.SNMP.SNMPGet("enterprises.nordalia.tsiHD.player.currentItemBeingPlayed.0", currPlayer.IPAddress, 161, "public")

                            If result.snmpError Then
                                iStatus.PlayerState = TLPlayerState.PSNoComm
                                RaiseIdleLoopStatus(currPlayer, iStatus)
                            Else
                                'parse the items
                                Dim primaryItemData As CurrentItemData = New CurrentItemData()
                                Dim secondaryItemData As CurrentItemData = New CurrentItemData()
                                ' The reply fills two items that are examined the same way,
                                ' secondary after primary. If both report a video or picture file,
                                ' VideoFile and the schedule end up with the secondary item's
                                ' values.
                                ParseCurrentItemString(result.resultMessage, primaryItemData, secondaryItemData)
                                Dim sPrimaryState = CodeToString(primaryItemData.StateCode)
                                If sPrimaryState = "PlayingBrowserFile" Then
                                    iStatus.BrowserPlaying = True
                                    iStatus.BrowserURL = primaryItemData.ItemName
                                    ParseSchedulerName(primaryItemData.PlayListName, iStatus.Schedule, iStatus.ScheduleLayout)
                                ElseIf sPrimaryState = "PlayingVideoFile" OrElse sPrimaryState = "PlayingPictureFile" Then
                                    iStatus.VideoPlaying = True
                                    iStatus.VideoFile = primaryItemData.ItemName
                                    ParseSchedulerName(primaryItemData.PlayListName, iStatus.Schedule, iStatus.SchedulePL)
                                End If
                                Dim sSecondaryState = CodeToString(secondaryItemData.StateCode)
                                If sSecondaryState = "PlayingBrowserFile" Then
                                    iStatus.BrowserPlaying = True
                                    iStatus.BrowserURL = secondaryItemData.ItemName
                                    ParseSchedulerName(secondaryItemData.PlayListName, iStatus.Schedule, iStatus.ScheduleLayout)
                                ElseIf sSecondaryState = "PlayingVideoFile" OrElse sSecondaryState = "PlayingPictureFile" Then
                                    iStatus.VideoPlaying = True
                                    iStatus.VideoFile = secondaryItemData.ItemName
                                    ParseSchedulerName(secondaryItemData.PlayListName, iStatus.Schedule, iStatus.SchedulePL)
                                End If
                                ' Any browser, video or picture state in either item gives
                                ' PSVideoOn. Any other state code leaves both flags False, which
                                ' gives PSVideoOff.
                                If iStatus.BrowserPlaying Or iStatus.VideoPlaying Then
                                    iStatus.PlayerState = TLPlayerState.PSVideoOn
                                Else
                                    iStatus.PlayerState = TLPlayerState.PSVideoOff
                                End If
                                RaiseIdleLoopStatus(currPlayer, iStatus)
                            End If
                        Else
                            'not pinged
                            iStatus.PlayerState = TLPlayerState.PSNoComm
                            RaiseIdleLoopStatus(currPlayer, iStatus)
                        End If
                    End If
                    ' The counter is reset on every poll tick, including when the index was out of
                    ' range.
                    m_IdleStateData.pingTimeCounter = m_IdleStateData.pingTime
                    'Update the Idle State Data to reflect the new state
                    If Not m_IdleStateData.bCheckHotPlayer Then
                        m_IdleStateData.currentPlayerIndex = m_IdleStateData.currentPlayerIndex + 1
                        If (m_IdleStateData.currentPlayerIndex >= m_IdleStateData.players.Count) Then
                            m_IdleStateData.currentPlayerIndex = 0
                        End If
                        'Check if going to the designated Hot Player
                        If m_IdleStateData.currentPlayerIndex = m_IdleStateData.HotPlayerIndex Then
                            m_IdleStateData.currentPlayerIndex = m_IdleStateData.currentPlayerIndex + 1
                            If (m_IdleStateData.currentPlayerIndex >= m_IdleStateData.players.Count) Then
                                m_IdleStateData.currentPlayerIndex = 0
                            End If
                        End If
                    End If

                End If

ContinueIdle:
            End SyncLock
        End While
        ' Signal the ExitLoop Handler 
        IdleLoopCompleteEvent.Set()


    End Sub

End Class
