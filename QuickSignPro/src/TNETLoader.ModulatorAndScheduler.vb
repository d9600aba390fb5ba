Imports System.IO
Imports CCMServerLib
Imports PlayerMP400Av2

Partial Public Class TNETLoader


    Private Function internal_modulator_status(ByVal p As PlayerObj, ByRef errmsg As String) As Boolean

        Dim sn As SNMPResult
        Dim err_count As Integer = 0
        Dim ed As New ed_get_modulator
        ed.modulatorChannel = 0
        ed.modulatorEnabled = False
        ed.modulatorPresent = False
        ed.outputControl = 0
        Dim modulatorStatus As String = ""

        Dim modulatorPresence As Integer = 0
        Dim outputControlResult As Integer = -1
        Dim modulatorChannelResult As Integer = -1

        '1 of 3 OIDs, skip this option if not present, our user intent is default: disabled
        RaiseTLEvent(TLEventType.ETMessage, p, "Getting modulator information for " & p.PlayerName & "(" & p.IPAddress & ") ...", Nothing)

        ' A "Result not found" reply means the player has no modulator. It is not an error: the
        ' reads are skipped and it is reported as not present.
        sn = Commander.SNMP.SNMPGet("enterprises.nordalia.tsiHD.system.modulatorPresence.0", p.IPAddress, 161, "public")
        If sn.snmpError Then
            If (sn.resultMessage.Contains("Result not found")) Then
                'This is okay, skip this option for this player
                GoTo skip_get_modulator
            Else
                ' more serious error
                errmsg = "Failed to detect modulator presence, " & sn.resultMessage
                ' Every False return sets errmsg and raises no ET_get_modulator event.
                Return False
            End If
        Else
            ' A non-numeric reply parses as 0 and leaves modulatorPresent False.
            Integer.TryParse(sn.resultMessage, modulatorPresence)
            If modulatorPresence <> 0 Then ed.modulatorPresent = True
        End If

skip_get_modulator:

        ' Channel and output control are read only when a modulator is present. Otherwise ed keeps
        ' channel 0, output control 0 and disabled.
        If (ed.modulatorPresent) Then

            sn = Commander.SNMP.SNMPGet("enterprises.nordalia.tsiHD.system.modulatorChannel.0", p.IPAddress, 161, "public")
            If sn.snmpError Then
                errmsg = "Failed to get modulator channel, " & sn.resultMessage
                Return False
            Else
                ' get modulator channel
                If Integer.TryParse(sn.resultMessage, modulatorChannelResult) Then
                    'SNMP returns success, handle non-zero case
                    If modulatorChannelResult = 0 Then
                        ed.modulatorChannel = modulatorChannelResult
                        ed.modulatorEnabled = False
                    Else

                        ed.modulatorChannel = modulatorChannelResult
                        'Further query output control
                        sn = Commander.SNMP.SNMPGet("enterprises.nordalia.tsiHD.system.modulatorOutputControl.0", p.IPAddress, 161, "public")
                        If sn.snmpError Then
                            errmsg = "Failed to get modulator output control, " & sn.resultMessage
                            Return False
                        End If

                        'Get output control setting
                        Integer.TryParse(sn.resultMessage, outputControlResult)
                        ed.outputControl = outputControlResult
                        ' Only output control 0 with a non-zero channel counts as enabled.
                        If outputControlResult = 0 Then
                            ed.modulatorEnabled = True
                        End If


                    End If
                Else
                    'Parse error, return real error
                    errmsg = "Invalid modulator channel, " & sn.resultMessage
                    Return False
                End If
            End If
        End If

        '3 OIDs gets the player current modulator settings, 
        ' 1) if modulator is not supported by this player, no need to read output control and modulator channel, return read modulator presence and 0 channel and disabled state
        ' 2) if modulator is supported, then read the modulator channel, if 0 channel, this means that we should disable the modulator.  if channel is not 0, then read output control
        ' 3) if output control reads 0, then modulator is enabled, else disabled

        If ed.modulatorPresent = False Then
            modulatorStatus = "Modulator: Not present in player"
        ElseIf ed.modulatorEnabled = False Then
            ' Modulator present, but not enabled
            modulatorStatus = "Modulator: Disabled"
        Else
            modulatorStatus = String.Format("Modulator: Enabled, Channel={0}", ed.modulatorChannel)
        End If

        ed.modulatorSettings = modulatorStatus

        ' The event carries ed, so listeners get the raw channel and output control along with the
        ' text.
        RaiseTLEvent(TLEventType.ET_get_modulator, p, modulatorStatus, ed)

        Return True

    End Function


    'Run synchronously
    Private Sub run_set_modulator(ByVal obj As args_set_modulator)
        Dim args As args_set_modulator = obj
        Dim p As PlayerObj
        Dim sn As SNMPResult
        Dim err_count As Integer = 0

        For Each p In args.players
            Dim modulatorPresence As Integer = -1
            'If modulator is not present, then this is an error
            sn = Commander.SNMP.SNMPGet("enterprises.nordalia.tsiHD.system.modulatorPresence.0", p.IPAddress, 161, "public")
            ' A presence failure on any player ends the whole run at once and reports a count of
            ' 1. Players after this one are never touched. Later set failures only skip the
            ' current player.
            If sn.snmpError Then
                If (sn.resultMessage.Contains("Result not found")) Then
                    RaiseTLEvent(TLEventType.ETError, p, "Modulator not present on player", Nothing)
                    RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set modulator settings failed!", New CompleteStatus(1, False))
                    Return
                Else
                    ' more serious error
                    RaiseTLEvent(TLEventType.ETError, p, "Failed to detect modulator presence, " & sn.resultMessage, Nothing)
                    RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set modulator settings failed!", New CompleteStatus(1, False))
                    Return
                End If
            End If

            'We have modulator presence for this player
            Integer.TryParse(sn.resultMessage, modulatorPresence)
            ' TryParse writes 0 when the reply is not numeric, so such a reply is treated as no
            ' modulator.
            If modulatorPresence = 0 Then
                'Modulator not present, any setting for modulator is an error
                RaiseTLEvent(TLEventType.ETError, p, "Modulator not present on player", Nothing)
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set modulator settings failed!", New CompleteStatus(1, False))
                Return
            End If


            If (args.bModulatorEnable) Then
                'User intend to enable modulator for this player
                RaiseTLEvent(TLEventType.ETMessage, p, "Setting modulator for " & p.PlayerName & "(" & p.IPAddress & ") ...", Nothing)
                'Set modulator channel
                sn = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.system.modulatorChannel.0", p.IPAddress, 161, "public", args.modulatorChannel, ISNMPCommander.Type.SNMPInteger)
                If sn.snmpError Then
                    RaiseTLEvent(TLEventType.ETError, p, "Failed to set modulator channel, " & sn.resultMessage, Nothing)
                    err_count += 1
                    Continue For
                End If

                sn = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.system.modulatorOutputControl.0", p.IPAddress, 161, "public", CInt(0), ISNMPCommander.Type.SNMPInteger)
                If sn.snmpError Then
                    RaiseTLEvent(TLEventType.ETError, p, "Failed to enable modulator, " & sn.resultMessage, Nothing)
                    err_count += 1
                    Continue For
                End If
            Else
                'User intent to unset modulator 
                RaiseTLEvent(TLEventType.ETMessage, p, "Disabling modulator for " & p.PlayerName & "(" & p.IPAddress & ") ...", Nothing)
                ' Disabling writes only output control and leaves the stored channel as it is.
                sn = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.system.modulatorOutputControl.0", p.IPAddress, 161, "public", CInt(1), ISNMPCommander.Type.SNMPInteger)
                If sn.snmpError Then
                    RaiseTLEvent(TLEventType.ETError, p, "Failed to disable modulator, " & sn.resultMessage, Nothing)
                    err_count += 1
                    Continue For
                End If

            End If

            ' The save is only reached when the settings above succeeded. It is what keeps them on
            ' the player.
            sn = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.system.configSave.0", p.IPAddress, 161, "public", "1", ISNMPCommander.Type.SNMPInteger)
            If sn.snmpError Then
                err_count += 1
                RaiseTLEvent(TLEventType.ETError, p, "Failed to save modulator settings, " & sn.resultMessage, Nothing)

            Else
                'Let's get status of this player and check to see whether player has been set properly
                Dim errmsg As String = ""
                ' The settings are read back after the save, so the caller gets an
                ' ET_get_modulator event with the player's actual state.
                If internal_modulator_status(p, errmsg) = False Then
                    RaiseTLEvent(TLEventType.ETError, p, errmsg, Nothing)
                    err_count += 1
                End If
            End If

        Next

        If err_count <> 0 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set modulator complete with errors", New CompleteStatus(err_count, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set modulator completed successfully", New CompleteStatus(0, False))
        End If

    End Sub


    Private Sub ParseSchedulerName(ByVal plNameField As String, ByRef sched As String, ByRef plOrLayout As String)
        'Format of a scheduler PL file name is:
        'sched*schedName*plOrLayoutName.pl.xml
        'or
        '*schedName*plOrLayoutName.pl.xml
        'Use the below algorithm to get names:
        '-split using '*' delimiter
        '-Must have 3 components from .split() method
        Dim sa() As String = plNameField.Split(New Char() {CChar("*")}, StringSplitOptions.None)
        ' Empty pieces are kept, so a leading "*" still gives an empty first component. For example,
        ' "sched*Morning*Lobby.pl.xml" gives sched = "Morning" and plOrLayout = "Lobby.pl.xml",
        ' with the extension kept. Any other count clears both outputs.
        If sa.Count <> 3 Then
            sched = ""
            plOrLayout = ""
        Else
            sched = sa(1)
            plOrLayout = sa(2)
        End If
    End Sub


    ''' <summary>
    ''' index is an in/out cursor. On success it moves just past the close delimiter. If either
    ''' delimiter is missing it becomes -1 and "" is returned. For example, "a[b]c[d]" with "[" and
    ''' "]" from 0 returns "b" with index 4, then "d" with index 8.
    ''' </summary>
    Private Function GetDelimitedText(ByVal Text As String, ByVal OpenDelimiter As String, ByVal CloseDelimiter As String, ByRef index As Integer) As String
        ' A -1 passed back in restarts the search from the start, so loops must stop on -1 rather
        ' than call again.
        If (index < 0) Then index = 0
        Dim start_index, end_index As Integer
        start_index = Text.IndexOf(OpenDelimiter, index)
        If (start_index < 0) Then
            index = -1
            Return ""
        End If
        start_index += OpenDelimiter.Length
        end_index = Text.IndexOf(CloseDelimiter, start_index)
        If (end_index < 0) Then
            index = -1
            Return ""
        End If
        Dim retVal As String = Text.Substring(start_index, (end_index - start_index))
        index = end_index + CloseDelimiter.Length
        Return retVal
    End Function


    'Run synchronously
    Private Function StopScheduler(ByVal p As PlayerObj, ByRef ErrMsg As String) As Boolean
        'Find Scheduler XAPP version
        Dim sn As SNMPResult = Commander.SNMP.SNMPGet("enterprises.nordalia.tsiHD.system.36.0", p.IPAddress, 161, "public")
        If sn.snmpError Then
            ErrMsg = "ERROR: Failed to get X-app version"
            Return False
        ElseIf sn.resultMessage.Contains("Scheduler") = False Then
            'Xapp other than Scheduler, ok to go on to load media content
            Return True
        Else
            'Stop scheduler, newer scheduler reacts to file delete of SchedulerContent.xml file
            'set fileTypeIndex here
            sn = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.media.fileTypeIndex.0", p.IPAddress, _
                                        161, "public", "4", ISNMPCommander.Type.SNMPInteger)
            ' The fileTypeIndex set must come before deleteMediaFile. A failure in either returns
            ' before the player is told to reload.
            If sn.snmpError Then
                ErrMsg = "ERROR: Failed to set fileTypeIndex"
                Return False
            End If

            'Delete the remote media file from file list on player
            sn = Commander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.media.deleteMediaFile.0", p.IPAddress, _
                                        161, "public", "SchedulerContent.xml", ISNMPCommander.Type.SNMPString)
            If sn.snmpError Then
                ErrMsg = "ERROR: deleteMediaFile failed for SchedulerContent.xml"
                Return False
            Else
                'Update ExistingList on server
                Dim elo As ExistingListObj = _
                    PlayerDataObj.Instance().GetExistingListObj(p.MACAddress) 'Get a reference
                elo.RemoveFile("SchedulerContent.xml", ExistingListObj.MP500FileTypes.Browser)
                PlayerDataObj.Instance().SetExistingList(p.MACAddress, elo) 'Save changes
            End If


            'Tell player to reload, this will stop Scheduler XAPP
            Dim Response As String = ""
            If (SchedulerXAPPCmd.SendTCPCommand(p.IPAddress, "RELOAD", Response, ErrMsg, 12800)) = False Then
                'Failed!
                ErrMsg = "ERROR: failed to stop Scheduler"
                Return False
            Else
                Return True
            End If

        End If
    End Function


    Private Sub run_stop_scheduler(ByVal args As args_stop_scheduler)
        Dim p As PlayerObj
        Dim err_count As Integer = 0
        Dim ErrMsg As String = ""

        For Each p In args.players
            'Stop current Scheduler XAPP 
            RaiseTLEvent(TLEventType.ETMessage, p, "Stopping scheduler ...", Nothing)
            ' StopScheduler sets ErrMsg on every False path, so the shared variable always holds
            ' this player's message when read.
            If StopScheduler(p, ErrMsg) = False Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to stop scheduler:" & ErrMsg, Nothing)
                err_count += 1
            Else
                RaiseTLEvent(TLEventType.ETMessage, p, "Stopped scheduler for " & p.PlayerName & "(" & p.IPAddress & ") ...", Nothing)
            End If
        Next

        'Reset player's idle loop to normal list
        If args.players.Count = 1 Then
            ResetIdleLoop(args.players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        If err_count <> 0 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Stop scheduler failed, one or more errors occurred!", New CompleteStatus(err_count, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Stop scheduler successful", New CompleteStatus(0, False))
        End If

    End Sub


End Class
