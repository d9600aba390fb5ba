' Runs long operations against networked media players over SNMP (port 161, community "public")
' and reports each step through RaiseTLEvent, with each normal path ending in one
' ETOperationComplete event that carries a CompleteStatus. Loading an external application serves
' the file from a local HTTP server, tells the player to download it, polls the player's transfer
' state in WaitTransferXAPP and then reboots the player. Erasing sends a different system command
' and then reboots. Setting time stops each player, writes epoch seconds and a whole-hour zone
' offset, saves the configuration, and then either reboots or resumes the startup item; getting
' time reads those two values back and converts them. The remaining helpers build playlist text,
' raise a progress-percent event, collect error messages and delete files or directories quietly.
Imports System
Imports System.Collections.Generic
Imports System.Net.Mail
Imports System.Threading
Imports System.Runtime.InteropServices
Imports CLAppUpdate
Imports PlayerMP400Av2
Imports CCMServerLib
Imports System.IO
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.Deployment.Application
Imports CLWebServer


Partial Public Class TNETLoader

#Region "LOAD XAPP"

   
    ''' <summary>
    ''' Steps run in this order: publish the file, resolve the server address, check for cancel,
    ''' start the HTTP server, send the download command, poll until the player reports an outcome,
    ''' check for cancel again, then reboot. Every early Exit Sub first raises ETOperationComplete,
    ''' so listeners always get exactly one completion event.
    ''' </summary>
    Private Sub RunLoadXAPP(ByVal cfg As loadXAPP)

        Dim p As PlayerObj = cfg.player
        Dim xappFile As String = cfg.XappFile
        Dim xapp_passcode As String = cfg.xapp_passcode
        Dim redirector As New HTTPRedirector("")
        Dim serverPort As Integer = cfg.serverPort
        Dim num_errors As Integer
        Dim errmsg As String
        Dim serverIp As String
        Dim serverURL As String
        Dim sysCmd As String
        Dim fullFileURL As String
        Dim filename As String
        Dim snmp As ISNMPCommander
        Dim snmpRes As SNMPResult
        Dim completeStatus As CompleteStatus

        num_errors = 0
        errmsg = ""

        ' The file is published under its bare name, and fullFileURL below must use that same
        ' name; for example, C:\apps\demo.xap is served as /demo.xap.
        filename = Path.GetFileName(xappFile)
        redirector.Add(filename, xappFile, False)

        snmp = Me.Commander.SNMP
        serverIp = ""

        ' With auto-detect, AutoDetectServerIP picks an address based on the player's IP. If that
        ' fails, nothing is sent to the player and the HTTP server is never started.
        If cfg.bAutoDetectServerIP Then

            If Not AutoDetectServerIP(p.IPAddress, serverIp) Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to detect HTTP server IP" + vbNewLine, Nothing)
                num_errors += 1
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP failed!", New CompleteStatus(num_errors, False))
                Exit Sub
            End If

        Else

            serverIp = cfg.serverIP

        End If

        serverURL = "http://" + serverIp + ":" + CStr(cfg.serverPort)

        ' This check comes before the server starts, so a cancel here leaves nothing running. The
        ' cancel status passes True as the second CompleteStatus argument, where the failure paths
        ' pass False.
        If IsCanceled() Then
            completeStatus = New CompleteStatus(1, True)
            RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" + vbNewLine, completeStatus)
            Exit Sub
        End If

        'start an HTTP server
        StartHttpServer(redirector, serverPort)

        fullFileURL = serverURL + "/" + filename

        'use XAPP passcode and write the xapp file to the device
        sysCmd = xapp_passcode + ";" + "downloadxapp" + ";" + fullFileURL

        snmpRes = snmp.SNMPSet("enterprises.technovare.tsiHD.system.80.0", p.IPAddress, 161, "public", sysCmd, ISNMPCommander.Type.SetString)
        If snmpRes.snmpError Then
            RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set system command" + vbNewLine, Nothing)
            num_errors += 1
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP failed!", New CompleteStatus(num_errors, False))
            Exit Sub
        End If

        ' This blocks while WaitTransferXAPP polls about every five seconds. It returns True only
        ' when the player reports state 144, so a cancel or timeout during the transfer leads into
        ' the failure branch.
        If WaitTransferXAPP(p, errmsg) Then
            RaiseTLEvent(TLEventType.ETMessage, p, "Download complete for XAPP", Nothing)
        Else
            RaiseTLEvent(TLEventType.ETError, p, "Download failed for Load XAPP", Nothing)
            num_errors += 1
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP failed!", New CompleteStatus(num_errors, False))
            Exit Sub
        End If

        ' This cancel check only runs after a successful transfer, so a cancel here skips the
        ' reboot even though the application is already on the player.
        If IsCanceled() Then
            Thread.Sleep(2000)
            RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" + vbNewLine, New CompleteStatus(1, True))
            Exit Sub
        End If

        'now try to reboot the player
        RaiseTLEvent(TLEventType.ETMessage, p, "Rebooting player " + p.PlayerName + "(" + p.IPAddress + ")", Nothing)
        Thread.Sleep(2000)
        ' The reboot is an integer set of 1 on rebootSystem. A failure here is counted but does
        ' not exit, so it falls through to the summary below.
        snmpRes = snmp.SNMPSet("enterprises.technovare.tsiHD.system.rebootSystem.0", p.IPAddress, 161, "public", Convert.ToString(1), ISNMPCommander.Type.SetInt)
        If snmpRes.snmpError Then
            num_errors += 1
            RaiseTLEvent(TLEventType.ETError, p, "Failed to reboot player " + p.PlayerName + "(" + p.IPAddress + ")", Nothing)
        End If

        ' num_errors is used as a Boolean here: any nonzero count reports failure, and zero
        ' reports success.
        If num_errors Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP failed!", New CompleteStatus(num_errors, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP completed successfully", New CompleteStatus(0, False))
        End If
    End Sub

    ''' <summary>
    ''' Uses the same system-command channel as loading, but sends passcode;erasexapp with no file
    ''' transfer or polling. There is no cancel check, so once the erase command is accepted the
    ''' reboot is always attempted after a three-second pause.
    ''' </summary>
    Private Sub RunEraseXAPP(ByVal cfg As eraseXAPP)

        Dim p As PlayerObj = cfg.player
        Dim xapp_passcode As String = cfg.xapp_passcode
        Dim num_errors As Integer
        Dim snmp As ISNMPCommander
        Dim sysCmd As String
        Dim snmpRes As SNMPResult

        num_errors = 0

        snmp = Me.Commander.SNMP

        sysCmd = xapp_passcode + ";" + "erasexapp"

        snmpRes = snmp.SNMPSet("enterprises.technovare.tsiHD.system.80.0", p.IPAddress, 161, "public", sysCmd, ISNMPCommander.Type.SetString)
        If snmpRes.snmpError Then
            RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set system command" + vbNewLine, Nothing)
            num_errors += 1
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Erase XAPP failed!", New CompleteStatus(num_errors, False))
            Exit Sub
        End If

        'now try to reboot the player
        RaiseTLEvent(TLEventType.ETMessage, p, "Rebooting player, please wait 30 to 45 seconds", Nothing)
        Thread.Sleep(3000)
        snmpRes = snmp.SNMPSet("enterprises.technovare.tsiHD.system.rebootSystem.0", p.IPAddress, 161, "public", Convert.ToString(1), ISNMPCommander.Type.SetInt)
        If snmpRes.snmpError Then
            num_errors += 1
            RaiseTLEvent(TLEventType.ETError, p, "Failed to reboot player " + p.PlayerName + "(" + p.IPAddress + ")", Nothing)
        End If

        If num_errors Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Erase XAPP failed!", New CompleteStatus(num_errors, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Erase XAPP completed successfully", New CompleteStatus(0, False))
        End If
    End Sub

#End Region

#Region "ERROR EVENT"
    ''' <summary>
    ''' Records the message as "PlayerName: errmsg" in the caller's list for a later summary, while
    ''' the event itself carries only errmsg. elist must already exist.
    ''' </summary>
    Private Sub RaiseTLErrorEvent(ByVal p As PlayerObj, ByVal errmsg As String, ByRef elist As List(Of String))
        elist.Add(p.PlayerName + ": " + errmsg)
        RaiseTLEvent(TLEventType.ETError, p, errmsg, Nothing)
    End Sub
#End Region

#Region "PROGRESS EVENT"

    ''' <summary>
    ''' Converts a step count into a whole percentage. The / operator yields a Double that is
    ''' rounded when assigned to Integer, so 1 of 3 gives 33 and 2 of 3 gives 67. The event is
    ''' raised with no player.
    ''' </summary>
    Private Sub RaiseET_command_progress(ByVal progress As Integer, ByVal max_progress As Integer)
        Dim progressPercent As Integer
        Dim ed As ed_command_progress

        progressPercent = (progress * 100) / max_progress

        ed = New ed_command_progress
        ed.progressPercent = progressPercent

        RaiseTLEvent(TLEventType.ET_command_progress, Nothing, "progress", ed)
    End Sub


#End Region

    ''' <summary>
    ''' Builds playlist text: a [CONTROL] header declaring version 2.0 and a video layer, then one
    ''' ENTRYn line per item under [LIST]. Every entry uses the same rectangle, and because the
    ''' coordinates are Bytes, positions and sizes are limited to 0..255.
    ''' </summary>
    Public Shared Function MakeTNETPlayList(ByVal plo As PlayListObj, ByVal leftX As Byte, ByVal topY As Byte, ByVal width As Byte, ByVal height As Byte, ByVal bDoNotLoop As Boolean) As String
        Dim tnetplaylist As String
        Dim i As Integer
        Dim plitem As PlaylistItem
        Dim filename As String

        tnetplaylist = ""
        tnetplaylist = "[CONTROL]" + vbNewLine
        tnetplaylist += "PlaylistVersion=2.0" + vbNewLine
        tnetplaylist += "LayerType=Video" + vbNewLine
        tnetplaylist += "[LIST]" + vbNewLine

        ' Entry numbers start at 1 and advance for every item, including item types that write
        ' nothing, so such items leave a gap in the numbering.
        i = 1

        For Each plitem In plo.PlayList

            ' Only the bare file name is written; the folder part of the source path is dropped.
            filename = Path.GetFileName(plitem.FileName)

            If plitem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                tnetplaylist += "ENTRY" + CStr(i) + " = PICTURE, " + filename
                tnetplaylist += ", xleft=" + CStr(leftX)
                tnetplaylist += ", yupper=" + CStr(topY)
                tnetplaylist += ", xsize=" + CStr(width)
                tnetplaylist += ", ysize=" + CStr(height)
                ' Duration is tested as a number: zero writes duration=-1, and any other value is
                ' written as given, so 10 gives ", duration=10".
                If plitem.Duration Then
                    tnetplaylist += ", duration=" + CStr(plitem.Duration) + vbNewLine
                Else
                    tnetplaylist += ", duration=-1" + vbNewLine
                End If

            ElseIf plitem.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                ' Video entries carry no duration field.
                tnetplaylist += "ENTRY" + CStr(i) + " = VIDEO, " + filename
                tnetplaylist += ", xleft=" + CStr(leftX)
                tnetplaylist += ", yupper=" + CStr(topY)
                tnetplaylist += ", xsize=" + CStr(width)
                tnetplaylist += ", ysize=" + CStr(height) + vbNewLine

            ElseIf plitem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                ' Tuner and stream entries write channelData in place of a file name, and they
                ' always write duration, even when it is zero.
                tnetplaylist += "ENTRY" + CStr(i) + " = TUNER, " + plitem.channelData
                tnetplaylist += ", xleft=" + CStr(leftX)
                tnetplaylist += ", yupper=" + CStr(topY)
                tnetplaylist += ", xsize=" + CStr(width)
                tnetplaylist += ", ysize=" + CStr(height)
                tnetplaylist += ", duration=" + CStr(plitem.Duration) + vbNewLine
            Else
                If plitem.Type = PlaylistItem.PlaylistItemType.pliChannelStream Then
                    tnetplaylist += "ENTRY" + CStr(i) + " = STREAM, " + plitem.channelData
                    tnetplaylist += ", xleft=" + CStr(leftX)
                    tnetplaylist += ", yupper=" + CStr(topY)
                    tnetplaylist += ", xsize=" + CStr(width)
                    tnetplaylist += ", ysize=" + CStr(height)
                    tnetplaylist += ", duration=" + CStr(plitem.Duration) + vbNewLine
                End If

            End If

            i += 1
        Next plitem

        ' Example: two items give ENTRY1 and ENTRY2, then ENTRY3 = LOOP,0. If bDoNotLoop is set,
        ' the list ends after the last item.
        If Not bDoNotLoop Then tnetplaylist += "ENTRY" + CStr(i) + " = LOOP,0" + vbNewLine

        Return tnetplaylist

    End Function

    ''' <summary>
    ''' Polls transferControl every five seconds. numIterations allows six polls without a terminal
    ''' state; states 145 and 255 reset it to six, so the wait continues while the player keeps
    ''' reporting them, whereas 0 and 1 only count down. The result is True only for 144. Any other
    ''' terminal state, running out of polls, or three SNMP failures in a row return False.
    ''' </summary>
    Private Function WaitTransferXAPP(ByVal p As PlayerObj, ByRef errmsg As String) As Boolean
        Dim bTransferComplete As Boolean
        Dim numIterations As Integer
        Dim snmpRes As SNMPResult
        Dim bSuccess As Boolean
        Dim ipAddress As String
        Dim commResend As Integer
        Dim intret As Integer

        ipAddress = p.IPAddress
        bTransferComplete = False
        numIterations = 6
        bSuccess = False

        commResend = 3

        Do
            ' An interrupt or other exception during the sleep is swallowed, so the poll simply
            ' goes ahead early instead of ending the wait.
            Try
                Thread.Sleep(5000)
            Catch ex As ThreadInterruptedException
            Catch ex As Exception
            End Try

            snmpRes = Me.Commander.SNMP.SNMPGet("enterprises.technovare.tsiHD.media.transferControl.0", ipAddress, 161, "public")

            If Not snmpRes.snmpError Then
                commResend = 3
                ' The string reply is converted to a Char, so only its first character is tested.
                ' A non-numeric reply is reported, and the loop keeps counting down without ending
                ' the wait.
                If Not Char.IsDigit(snmpRes.resultMessage) Then
                    RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unreadable ...", Nothing)
                Else

                    ' Worked path: a reply of 145 resets the budget to 6, the decrement below
                    ' makes it 5, and polling continues. A reply of 144 sets success and ends the
                    ' loop.
                    intret = Convert.ToInt32(snmpRes.resultMessage)

                    Select Case intret
                        Case 0, 1
                        Case 2
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Download canceled", Nothing)
                            bTransferComplete = True
                        Case 128
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: No server", Nothing)
                            bTransferComplete = True
                        Case 129 'Network error
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Network error", Nothing)
                            bTransferComplete = True
                        Case 130 'File error
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: File error", Nothing)
                            bTransferComplete = True
                        Case 131 'Image too large
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Image too large", Nothing)
                            bTransferComplete = True
                        Case 144
                            bSuccess = True
                            bTransferComplete = True
                        Case 145
                            numIterations = 6
                        Case 146 'Error loading external application
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Error loading external application", Nothing)
                            bTransferComplete = True
                        Case 255 'disconnected
                            numIterations = 6
                        Case Else
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unknown error: " + CStr(intret), Nothing)
                            bTransferComplete = True
                    End Select
                End If
            Else
                ' SNMP failures are counted consecutively, because any successful get restores
                ' commResend to 3. Only three failed polls in a row end the wait.
                commResend = commResend - 1
                If commResend = 0 Then
                    RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: SNMP Communication error", Nothing)
                    bTransferComplete = True
                End If

            End If

            ' On cancel, the current result is returned at once, and it is False unless this same
            ' poll saw 144.
            If IsCanceled() Then Return bSuccess
            ' The decrement also runs right after a reset from 145 or 255, so a reset leaves five
            ' more polls before the wait times out if no further reset arrives.
            numIterations = numIterations - 1
        Loop Until bTransferComplete Or (numIterations = 0)
        Return bSuccess

    End Function

    ''' <summary>
    ''' Deletes the files in DestPath that match wildcard, at the top level only. If the directory
    ''' is missing or cannot be listed, the call ends silently. A file that cannot be deleted is
    ''' skipped, and the rest are still tried.
    ''' </summary>
    Private Sub DirectoryDelete(ByVal DestPath As String, ByVal wildcard As String)
        Dim FilesinSource() As String
        Dim FileInSource As String

        Try
            FilesinSource = Directory.GetFiles(DestPath, wildcard)
        Catch ex As Exception
            Exit Sub
        End Try

        For Each FileInSource In FilesinSource
            Try
                File.Delete(FileInSource)
            Catch ex As Exception
            End Try
        Next
    End Sub


    ''' <summary>
    ''' Deletes the directory recursively. It returns False for an empty path, or when deletion
    ''' throws (after writing the error to the console). A path that does not exist counts as
    ''' success and returns True.
    ''' </summary>
    Private Function DeleteDirAndSubDirs(ByVal Path As String) As Boolean
        Dim fso As String
        Dim boolSucc As Boolean

        boolSucc = True

        If Path = "" Then
            Return False
        End If

        fso = Path

        Try
            If Directory.Exists(fso) Then
                Directory.Delete(fso, True)
            End If
        Catch e As Exception
            Console.WriteLine("Error deleting directory " + fso)
            Console.WriteLine("Error {0}", e.Message)
            boolSucc = False
        End Try
        Return boolSucc
    End Function

    ''' <summary>
    ''' Removes each subdirectory of topDir with its contents, but leaves files that sit directly in
    ''' topDir. The first exception stops the loop and is swallowed, and the result is True in every
    ''' case, including when some subdirectories remain.
    ''' </summary>
    Private Function DeleteAllSubDirsAndFiles(ByVal topDir As String) As Boolean
        Dim subDir As String
        Dim bSuccess As Boolean

        bSuccess = True

        Try
            For Each subDir In Directory.GetDirectories(topDir)
                Directory.Delete(subDir, True)
            Next
        Catch
        End Try

        Return bSuccess
    End Function

#Region "SET TIME"


    ''' <summary>
    ''' Handles each player in turn: stop playback, write the clock and zone, save the
    ''' configuration, then either reboot or restart the default startup item. A failed step records
    ''' an error and moves on to the next player, so the later steps for that player are skipped.
    ''' </summary>
    Private Sub run_set_time(ByVal args As args_set_time)
        ' get the args
        Dim plist As List(Of PlayerObj)
        Dim p As PlayerObj
        Dim num_errors As Integer
        Dim snmpRes As SNMPResult
        Dim setTime As DateTime
        Dim localTimespan As System.TimeSpan
        Dim deltaTime As System.TimeSpan
        Dim datum As System.DateTime
        Dim secsSinceEpoc As System.UInt32
        Dim playerPlaymodeItemPrev As String

        plist = args.players
        num_errors = 0

        For Each p In plist

            RaiseTLEvent(TLEventType.ETMessage, p, "Setting time for " + p.PlayerName + "(" + p.IPAddress + ") ...", Nothing)

            RaiseTLEvent(TLEventType.ETMessage, p, "Stopping player ...", Nothing)
            ' Stopping comes first, so if it fails the player is skipped entirely and its clock is
            ' left untouched.
            snmpRes = Me.Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.player.playMode.0", p.IPAddress, 161, "public", Convert.ToString(1), ISNMPCommander.Type.SetInt)
            If snmpRes.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Communication error, failed to stop " + p.PlayerName + "(" + p.IPAddress + ")", Nothing)
                num_errors += 1
                Continue For
            End If

            System.Threading.Thread.Sleep(3000)

            '--------------------------------------------------------------------------------------
            'now set player clock
            'just store it in the enterprises.technovare.tsiHD.system.currentClockTicks.0 as seconds from 1/1/1970
            'only whole seconds will be accepted
            'and also include the time zone offset from UTC in the enterprises.technovare.tsiHD.system.timeZone.0,
            'again, it should be rounded to the nearest whole hour. so if a time zone offset is -3 hours 20 mins, 
            'we will just set it for -3 hours. Time zone offset should be a positive number or negative number

            RaiseTLEvent(TLEventType.ETMessage, p, "Setting time ...", Nothing)

            ' The zone offset is taken from this PC's current local time before setTime may be
            ' replaced below, so a supplied args.time does not change the offset that is sent.
            ' TimeSpan.Hours drops minutes, so a PC at UTC+5:30 sends 5.
            setTime = DateTime.Now

            'get difference from UTC and local time
            localTimespan = setTime.Subtract(setTime.ToUniversalTime)

            If args.useCurrent Then

            Else
                ' ToUniversalTime below treats a supplied time of Unspecified kind as local time.
                setTime = args.time
            End If

            ' datum has Unspecified kind, and DateTime subtraction ignores kind, so the difference
            ' is UTC seconds since 1970; one day and ten seconds after the datum gives 86410.
            ' Math.Abs turns a time before 1970 positive, and the Double-to-UInt32 conversion
            ' rounds fractional seconds.
            datum = New System.DateTime(1970, 1, 1, 0, 0, 0, 0)
            deltaTime = setTime.ToUniversalTime - datum
            secsSinceEpoc = Convert.ToUInt32(Math.Abs(deltaTime.TotalSeconds))

            ' The clock is written as an integer set, and the configuration is saved only if both
            ' the clock and the zone writes succeed.
            snmpRes = Me.Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.system.currentClockTicks.0", p.IPAddress, 161, "public", Convert.ToString(secsSinceEpoc), ISNMPCommander.Type.SetInt)
            If snmpRes.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set time", Nothing)
                num_errors += 1
                Continue For
            End If

            Threading.Thread.Sleep(1000)

            snmpRes = Me.Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.system.timeZone.0", p.IPAddress, 161, "public", Convert.ToString(localTimespan.Hours), ISNMPCommander.Type.SetInt)
            If snmpRes.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set time", Nothing)
                num_errors += 1
                Continue For
            End If

            Threading.Thread.Sleep(1000)

            ' configSave is set to 1. Only when this succeeds does the code go on to reboot or
            ' resume playback; if it fails, the player is left stopped.
            snmpRes = Me.Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.system.configSave.0", p.IPAddress, 161, "public", "1", ISNMPCommander.Type.SetInt)

            If snmpRes.snmpError Then
                num_errors += 1
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to save new configuration, " + snmpRes.resultMessage, Nothing)
            Else

                ' With bReboot set, the player restarts and playback is not resumed here. Without
                ' it, the default startup item is read back and played again to undo the stop
                ' above.
                If args.bReboot Then
                    'reboot now
                    RaiseTLEvent(TLEventType.ETMessage, p, "Rebooting player, please wait 30 to 45 seconds", Nothing)
                    Thread.Sleep(3000)
                    snmpRes = Me.Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.system.rebootSystem.0", p.IPAddress, 161, "public", Convert.ToString(1), ISNMPCommander.Type.SetInt)
                    If snmpRes.snmpError Then
                        num_errors += 1
                        RaiseTLEvent(TLEventType.ETError, p, "Failed to reboot player " + p.PlayerName + "(" + p.IPAddress + ")", Nothing)
                    End If
                Else
                    System.Threading.Thread.Sleep(2000)

                    ' The startup item read here is passed through SNMPDeQuote and then sent back
                    ' unchanged as the playLayer value.
                    snmpRes = Me.Commander.SNMP.SNMPGet("enterprises.technovare.tsiHD.player.defaultStartupItem.0", p.IPAddress, 161, "public")
                    If snmpRes.snmpError Then
                        RaiseTLEvent(TLEventType.ETError, p, "Failed to get defaultStartupItem, " + snmpRes.resultMessage, Nothing)
                        num_errors += 1
                        Continue For
                    Else
                        playerPlaymodeItemPrev = SNMPDeQuote(snmpRes.resultMessage)
                    End If

                    'now play again
                    RaiseTLEvent(TLEventType.ETMessage, p, "Starting playback ...", Nothing)

                    ' activeLayer is set to 0 first, and after a 500 ms pause playLayer receives
                    ' the startup item.
                    snmpRes = Me.Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.player.activeLayer.0", p.IPAddress, 161, "public", "0", ISNMPCommander.Type.SetInt)
                    If snmpRes.snmpError Then
                        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set active layer on player, " + snmpRes.resultMessage, Nothing)
                        num_errors += 1
                        Continue For
                    End If

                    System.Threading.Thread.Sleep(500)
                    snmpRes = Me.Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.player.playLayer.0", p.IPAddress, 161, "public", CStr(playerPlaymodeItemPrev), ISNMPCommander.Type.SetString)
                    If snmpRes.snmpError Then
                        RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set playLayer, " + snmpRes.resultMessage, Nothing)
                        num_errors += 1
                        Continue For
                    End If

                End If

            End If
        Next p

        ' ResetIdleLoop receives the player's address and 2 when exactly one player was handled,
        ' and no arguments otherwise. It runs even if every player failed.
        If plist.Count = 1 Then
            ResetIdleLoop(plist(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        ' The count spans all players, so one failing player marks the whole run failed even
        ' though the others may have been set correctly.
        If num_errors Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set time failed!", New CompleteStatus(num_errors, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set time successful", New CompleteStatus(0, False))
        End If
    End Sub

#End Region

#Region "GET TIME"

    ''' <summary>
    ''' Reads clock ticks and the zone from each player, converts them to the player's local time,
    ''' and reports the result in an ET_get_time event. Any failed read or parse counts an error and
    ''' skips to the next player.
    ''' </summary>
    Private Sub run_get_time(ByVal args As args_get_time)
        ' get the args
        Dim plist As List(Of PlayerObj)
        Dim p As PlayerObj
        Dim num_errors As Integer
        Dim snmpRes As SNMPResult
        Dim curTicks As String
        Dim curTicksLongint As Double
        Dim curTimeZone As String
        Dim curTimeZoneInt As Integer
        Dim datum As System.DateTime
        Dim playerUtcTime As System.DateTime
        Dim localTimespan As System.TimeSpan
        Dim playerLocalTime As System.DateTime
        Dim ed As ed_get_time

        plist = args.players
        num_errors = 0

        For Each p In plist

            curTicks = ""
            curTimeZone = ""

            'the player clock is stored in enterprises.technovare.tsiHD.system.currentClockTicks.0 as seconds from 1/1/1970
            'and the time zone offset from UTC in whole hours in enterprises.technovare.tsiHD.system.timeZone.0

            snmpRes = Me.Commander.SNMP.SNMPGet("enterprises.technovare.tsiHD.system.currentClockTicks.0", p.IPAddress, 161, "public")

            If snmpRes.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to get time", Nothing)
                num_errors += 1
                Continue For
            Else
                curTicks = snmpRes.resultMessage
            End If

            snmpRes = Me.Commander.SNMP.SNMPGet("enterprises.technovare.tsiHD.system.timeZone.0", p.IPAddress, 161, "public")

            If snmpRes.snmpError Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to get time zone", Nothing)
                num_errors += 1
                Continue For
            Else
                curTimeZone = snmpRes.resultMessage
            End If

            'now try to parse
            curTicksLongint = 0

            curTimeZoneInt = 0

            ' Ticks are parsed as a Double, so fractional values are accepted. The zone must parse
            ' as a whole Integer number of hours.
            If Double.TryParse(curTicks, curTicksLongint) Then
                datum = New System.DateTime(1970, 1, 1)
                playerUtcTime = datum.AddSeconds(curTicksLongint)

                If Integer.TryParse(curTimeZone, curTimeZoneInt) Then
                    ' Worked example: ticks 86400 give midnight one day after the 1970 datum, and
                    ' zone -5 shifts that back five hours to 19:00 of the previous day, which is
                    ' reported as the player time.
                    localTimespan = New System.TimeSpan(curTimeZoneInt, 0, 0)

                    playerLocalTime = playerUtcTime.Add(localTimespan)

                    ed = New ed_get_time
                    ed.timezone = curTimeZoneInt
                    ed.playerTime = playerLocalTime

                    ' CStr on the DateTime formats it according to this PC's culture settings. ed
                    ' carries the zone and the DateTime value for listeners.
                    RaiseTLEvent(TLEventType.ET_get_time, p, "Player time: " + CStr(playerLocalTime) + ", Time zone (UTC offset): " + CStr(curTimeZoneInt), ed)

                Else
                    RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to parse time zone", Nothing)
                    num_errors += 1
                    Continue For
                End If

            Else
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to parse current ticks", Nothing)
                num_errors += 1
                Continue For
            End If
        Next p

        ' Any nonzero count across all players reports failure.
        If num_errors Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get time failed!", New CompleteStatus(num_errors, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get time successful", New CompleteStatus(0, False))
        End If
    End Sub

#End Region


End Class
