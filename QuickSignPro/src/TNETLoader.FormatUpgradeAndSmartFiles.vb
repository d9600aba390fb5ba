' Runs maintenance operations on networked players over SNMP and reports progress through
' RaiseTLEvent, ending each operation routine with an ETOperationComplete event that carries a
' CompleteStatus built from an error count and a canceled flag. Formatting polls the media status
' until it finishes, and can then load system files and chain into an upgrade. The upgrade serves
' the image through the local HTTP server, gives each player its URL, polls transfer control until
' every player has burned the image or failed, and reboots the players that succeeded. Other
' routines render a text bitmap, delete an info-screen image from players, and collect a player's
' media file list one file type at a time, with IsCanceled checked between steps.
Imports System.Threading
Imports CLWebServer
Imports System.Net
Imports System.IO
Imports PlayerMP400Av2

Partial Public Class TNETLoader

#Region "   Upgrade Firmware"


    ''' <summary>
    ''' Starts a format by setting formatMedia to 0, then polls mediaStatus every two seconds.
    ''' hadError counts failures, and any nonzero count ends the operation with a failure event
    ''' before the optional upgrade chain can run. A cancel inside the loop returns at once with a
    ''' canceled status, so the rest of this method does not run.
    ''' </summary>
    Private Sub RunFormatMedia(ByVal FD As FormatMediaData)
        Dim hadError As Integer = 0

        RaiseTLEvent(TLEventType.ETMessage, Nothing, "Formatting compact flash card in player " & FD.PlayerIP)


        ' If this set fails, the polling loop is skipped entirely; hadError is then 1 and the
        ' failure completion below fires.
        Dim res As SNMPResult = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.system.formatMedia.0", FD.PlayerIP, 161, "public", 0, ISNMPCommander.Type.SNMPInteger)
        If res.snmpError = True Then
            RaiseTLEvent(TLEventType.ETError, Nothing, "Failed to start format operation, " & res.resultMessage)
            hadError += 1
        Else
            Dim mustQuit As Boolean = False
            Dim FailCount As Integer = 0
            Dim errorMsg As String = ""
            Dim msg As String = "Format Wait for Begin"
            Do
                ' The sleep comes before the first read, so the player gets two seconds after the
                ' format request before its status is checked. At this rate, the three-failure
                ' limit below lets the player be unreachable for about six seconds.
                Thread.Sleep(2000)

                If IsCanceled() Then
                    Dim Status As New CompleteStatus(1, True)
                    RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: Operation canceled" & vbCrLf, Status)
                    Return
                End If

                res = Commander.SNMP.SNMPGet("enterprises.technovare.tsiHD.system.mediaStatus.0", FD.PlayerIP, 161, "public")
                If (res.snmpError = True) Then
                    ' Read failures are only counted while they are consecutive, because any good
                    ' read resets FailCount to 0. The third failure in a row (FailCount reaching
                    ' 3) ends the loop.
                    FailCount += 1
                    If FailCount > 2 Then
                        RaiseTLEvent(TLEventType.ETError, Nothing, "Failed to read media status, " & res.resultMessage)
                        hadError += 1
                        mustQuit = True
                    End If
                Else
                    FailCount = 0
                    ' The dequoted status is read by position: character 10 is the state, and
                    ' characters 8 and 9 form a two-digit hex percentage. For example, if
                    ' characters 8 to 10 are "3", "2", "7", then percent is 0x32 = 50 and the
                    ' state is 7.
                    Dim code As String = SNMPDeQuote(res.resultMessage)

                    Dim state As Char = code(10)
                    Dim percent As Integer = 0
                    Dim percentStr As String = code(8) & code(9)
                    percent = Convert.ToInt32(percentStr, 16) 'read last 2

                    ' Only states 2 and 6 set an error message. The other listed states, and any
                    ' unlisted character, leave errorMsg empty and fall through to the step logic
                    ' below.
                    Select Case state
                        Case "0"c
                        Case "1"c
                        Case "2"c : errorMsg = "No hard drive detect"
                        Case "3"c
                        Case "4"c
                        Case "5"c
                        Case "6"c : errorMsg = "Format failed"
                        Case "7"c
                        Case "8"c
                        Case "9"c
                        Case "A"c
                        Case "B"c
                        Case "C"c
                    End Select
                    ' errorMsg is never cleared inside the loop, but this check exits on the same
                    ' poll that sets it, so a later poll can never see a stale message.
                    If errorMsg.Length > 0 Then
                        RaiseTLEvent(TLEventType.ETError, Nothing, errorMsg)
                        hadError += 1
                        mustQuit = True
                        Exit Do
                    End If

                    ' Steps advance at most one per poll. The first poll only logs, state 7 must
                    ' then be seen to mark the start, and once in "Formatting" only state B ends
                    ' the loop. A B seen while still waiting also ends the loop.
                    Select Case msg
                        Case "Format Wait for Begin"
                            RaiseTLEvent(TLEventType.ETMessage, Nothing, "Waiting for format to start: code(" & code & ")")
                            msg = "Still Waiting"
                        Case "Still Waiting"
                            RaiseTLEvent(TLEventType.ETMessage, Nothing, "Still waiting for format to start: code(" & code & ")")
                            If state = "7"c Then
                                msg = "Format Started"
                            ElseIf state = "B"c Then
                                Exit Do
                            End If
                        Case "Format Started"
                            RaiseTLEvent(TLEventType.ETMessage, Nothing, "Format started: code(" & code & ")")
                            msg = "Formatting"
                        Case "Formatting"
                            RaiseTLEvent(TLEventType.ETMessage, Nothing, "Formatting in progress: code(" & code & ") %" & percent)
                            If state = "B"c Then    'completed status, found when state does not change
                                Exit Do
                            End If
                        Case Else
                            RaiseTLEvent(TLEventType.ETMessage, Nothing, "Internal error, inavlid state: code(" & code & ")")
                    End Select

                End If
            Loop Until mustQuit = True
        End If


        ' hadError is an Integer, and Visual Basic treats any nonzero count as True here.
        If hadError Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Format operation failed to complete!", New CompleteStatus(hadError, False))
            Return
        End If

        ' The chain loads the system files first and runs the upgrade only if that succeeds. The
        ' HTTP server is stopped after the file load and again after RunUpgrade, which starts the
        ' server itself for each player.
        If FD.UpgradeAfterFormat = True Then
            RaiseTLEvent(TLEventType.ETMessage, Nothing, "Format complete, loading system files. Please wait ...")

            If InternalRunLoadSpash(FD.splash) = True Then
                StopHttpServer()
                RunUpgrade(FD.UD)
                StopHttpServer()
            Else
                StopHttpServer()
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Failed to load system files!", New CompleteStatus(1, False))
            End If
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Format operation completed successfully", New CompleteStatus(0, False))
        End If
    End Sub

    ''' <summary>
    ''' Works in two phases. First, for each player, it sets the upgrade URL and waits in
    ''' WaitFirmwareBurning for the transfer to reach a burning or finished state. Then it polls
    ''' every burning player in turn until each one lands in successPlayers or badPlayers. Only
    ''' successPlayers are rebooted, and hadError counts only badPlayers, so a failed reboot does
    ''' not change the final status.
    ''' </summary>
    Private Sub RunUpgrade(ByVal UD As UpgradeData)

        Dim players As List(Of PlayerObj) = UD.players

        Dim badPlayers As New List(Of PlayerObj)
        Dim burningPlayers As New List(Of PlayerObj)

        Dim successPlayers As New List(Of PlayerObj)

        Dim hadError As Integer = 0

        ' One redirector maps the upgrade file's bare name to its full local path, and players
        ' request the file by that name from the HTTP server.
        Dim fileOnClientList As New HTTPRedirector("")

        ' A missing file ends the operation before any player is contacted.
        Dim upgradeFile As New FileInfo(UD.fileName)
        If upgradeFile.Exists = False Then
            RaiseTLEvent(TLEventType.ETMessage, Nothing, "File not found: " & UD.fileName)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Upgrade operation failed to complete!", New CompleteStatus(1, False))
            Return
        End If

        fileOnClientList.Add(upgradeFile.Name, upgradeFile.FullName, False)

        For Each p As PlayerObj In players
            Dim ip As String = ""
            ' With auto-detect, AutoDetectServerIP fills ip for this player's address, so each
            ' player can get its own server URL. A detection failure drops only that player.
            If UD.bAutoDetectServerIP Then
                If (AutoDetectServerIP(p.IPAddress, ip) = False) Then
                    RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to detect HTTP server IP" & vbCrLf)
                    badPlayers.Add(p)
                    Continue For
                End If
            Else
                ip = UD.serverIP
            End If

            Dim localServer As String = "http://" & ip & ":" & UD.serverPort

            If IsCanceled() Then
                Dim Status As New CompleteStatus(1, True)
                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, Status)
                Return
            End If

            ' StartHttpServer is called once per player, inside the loop, before the set that
            ' tells the player to fetch the file.
            StartHttpServer(fileOnClientList, UD.serverPort)
            Dim fileName As String = localServer & "/" & upgradeFile.Name

            Dim res As SNMPResult
            ' IsFirmware only decides which upgrade-address object receives the URL; everything
            ' after this is the same for firmware and software.
            If UD.IsFirmware = True Then


                res = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.system.firmwareUpgradeAddress.0", p.IPAddress, 161, "public", fileName, ISNMPCommander.Type.SNMPString)
                If (res.snmpError = True) Then
                    RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set firmwareUpgradeAddress")
                    badPlayers.Add(p)
                    Continue For
                Else
                    RaiseTLEvent(TLEventType.ETMessage, p, "Started firmware download")
                End If
            Else
                res = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.system.softwareUpgradeAddress.0", p.IPAddress, 161, "public", fileName, ISNMPCommander.Type.SNMPString)
                If (res.snmpError = True) Then
                    RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set softwareUpgradeAddress")
                    badPlayers.Add(p)
                    Continue For
                Else
                    RaiseTLEvent(TLEventType.ETMessage, p, "Started software download")
                End If
            End If

            ' True means the player reported it was downloading or burning. After a False, a
            ' cancel ends the whole operation; otherwise the player is marked bad and the loop
            ' moves on to the next player.
            If WaitFirmwareBurning(p) = True Then
                burningPlayers.Add(p)
            Else
                If IsCanceled() Then
                    Thread.Sleep(2000)
                    RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                    Return
                Else
                    RaiseTLEvent(TLEventType.ETError, p, "Firmware/software download failed, " & upgradeFile.Name)
                    badPlayers.Add(p)
                End If
            End If

            If IsCanceled() Then
                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                Return
            End If
        Next

        'upgrade firmware for good players
        Do

            ' burningPlayers is changed inside this For Each. Each Remove is followed at once by
            ' Exit For, which leaves the enumeration before it advances, and the outer Do then
            ' starts over on the shorter list.
            For Each p As PlayerObj In burningPlayers

                ' The pause before each poll shrinks as more players are burning. With 1 player it
                ' is 10000 - 0 = 10000 ms, with 4 players 10000 - 3000 = 7000 ms, and from 10
                ' players on it is fixed at 1000 ms.
                If burningPlayers.Count >= 10 Then
                    Thread.Sleep(1000)
                Else
                    Thread.Sleep((10 * 1000) - (((burningPlayers.Count - 1) * 1000)))
                End If

                ' FailCount allows three SNMP attempts per poll, 5 seconds apart, and the third
                ' consecutive failure moves the player to badPlayers. A successful read with any
                ' status ends the inner loop without a retry.
                Dim FailCount As Integer = 3
                Dim res As SNMPResult
                Dim repeatRequest As Boolean = False
                Do
                    repeatRequest = False

                    res = Commander.SNMP.SNMPGet("enterprises.technovare.tsiHD.media.transferControl.0", p.IPAddress, 161, "public")
                    If res.snmpError = False Then
                        ' Because the reply String is converted to a Char, only its first
                        ' character is tested, so any reply that starts with a digit goes on to
                        ' Convert.ToInt32.
                        If Char.IsDigit(res.resultMessage) = False Then
                            'converts to 0 and will show invlaid transfer control code
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unreadable ...")
                        Else
                            Dim result As Integer = Convert.ToInt32(res.resultMessage)
                            Select Case result
                                ' Codes 240 and 245 to 251 are final: the player changes lists,
                                ' and Exit For restarts the pass. Codes 242 to 244 and any other
                                ' value keep the player in burningPlayers, to be polled again on a
                                ' later pass.
                                Case 240 : RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software upgrade complete") : burningPlayers.Remove(p) : successPlayers.Add(p) : Exit For
                                Case 242 : RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software burning (attempt 1)")
                                Case 243 : RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software burning (attempt 2)")
                                Case 244 : RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software burning (attempt 3)")
                                Case 245, 246, 247, 248, 249, 250, 251 : RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software error") : burningPlayers.Remove(p) : badPlayers.Add(p) : Exit For
                                Case Else : RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unknown error: " & result)
                            End Select
                        End If
                    Else
                        FailCount -= 1
                        If FailCount = 0 Then
                            RaiseTLEvent(TLEventType.ETMessage, p, "Communication Error")
                            burningPlayers.Remove(p)
                            badPlayers.Add(p)
                            Exit For
                        Else
                            Thread.Sleep(5000)
                            repeatRequest = True
                        End If
                    End If
                Loop While repeatRequest = True

                ' A cancel during the second phase returns without reporting badPlayers or
                ' successPlayers and without rebooting any player.
                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                    Return
                End If

            Next
        Loop Until burningPlayers.Count = 0

        'tell the user about this
        For Each p As PlayerObj In badPlayers
            ' Each bad player adds one to hadError, whether it failed at URL setup, download,
            ' burning or communication.
            RaiseTLEvent(TLEventType.ETMessage, p, "ERROR! firmware/software upgrade failed")
            hadError += 1
        Next

        For Each p As PlayerObj In successPlayers
            RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software upgrade successful")
        Next

        'reboot good players
        For Each p As PlayerObj In successPlayers
            ' A reboot is requested only for players that reported code 240. A failed reboot set
            ' is reported but is not counted in hadError.
            Dim res As SNMPResult = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.system.rebootSystem.0", p.IPAddress, 161, "public", "1", ISNMPCommander.Type.SNMPInteger)
            If (res.snmpError = True) Then
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set rebootSystem")
            Else
                RaiseTLEvent(TLEventType.ETMessage, p, "Rebooted unit")
            End If
        Next

        If hadError Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Firmware/software upgrade complete with errors!", New CompleteStatus(hadError, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Firmware/software upgrade operation completed successfully", New CompleteStatus(0, False))
        End If
        Return
    End Sub

    ''' <summary>
    ''' Polls transferControl every five seconds until the transfer reaches a result. FailCount is
    ''' an idle budget of six polls: codes 255 and 241 refill it, while code 0, unreadable replies
    ''' and failed reads use it up. Separately, three failed reads in a row stop the wait. For
    ''' example, if every poll returns 0, FailCount drops from 6 to 0 and the wait ends after six
    ''' polls, about 30 seconds, returning False.
    ''' </summary>
    Private Function WaitFirmwareBurning(ByVal p As PlayerObj) As Boolean
        Dim mustQuit As Boolean = False

        Dim FailCount As Integer = 6

        Dim res As SNMPResult
        Dim possibleDownload As Boolean = False

        Dim FailCountCommunication As Integer = 3
        Do
            ' An interrupted or failed sleep is ignored, and the poll goes ahead at once.
            Try
                Thread.Sleep(5000)
            Catch tie As ThreadInterruptedException
            Catch ex As Exception
            End Try

            res = Commander.SNMP.SNMPGet("enterprises.technovare.tsiHD.media.transferControl.0", p.IPAddress, 161, "public")
            If (res.snmpError = False) Then
                ' Any successful read resets this counter, so only three consecutive failed reads
                ' end the wait.
                FailCountCommunication = 3
                If Char.IsDigit(res.resultMessage) = False Then
                    'converts to 0 and will show invlaid transfer control code
                    RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unreadable ...")
                Else

                    Dim result As Integer = Convert.ToInt32(res.resultMessage)
                    Select Case result
                        Case 255
                            ' The decrement at the end of the loop brings this refill down to 5,
                            ' so five further polls without progress end the wait.
                            FailCount = 6 'try again ..

                        Case 0 'Not applicable value for download 
                            'do nothing just keep waiting

                        Case 1
                            ' Only codes 1, 240 and 242 to 244 make this function return True, which
                            ' places the player in burningPlayers; every other exit returns False.
                            possibleDownload = True
                            mustQuit = True
                        Case 2
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Download canceled")
                            mustQuit = True
                        Case 128 'No server responds to download request
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: No server")
                            mustQuit = True
                        Case 129 'Network error occured during download operation
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Network error")
                            mustQuit = True
                        Case 130 'File error occured downloading file from 
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: File error")
                            mustQuit = True
                        Case 131 'Bad file size, too big. 
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Image too large")
                            mustQuit = True

                        Case 240
                            RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software successful")
                            mustQuit = True
                            possibleDownload = True
                        Case 241 'try again ..
                            'download started, but not necessarily completed
                            FailCount = 6
                        Case 242
                            RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software burning (attempt 1)")
                            mustQuit = True
                            possibleDownload = True
                        Case 243
                            RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software burning (attempt 2)")
                            mustQuit = True
                            possibleDownload = True
                        Case 244
                            RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software burning (attempt 3)")
                            mustQuit = True
                            possibleDownload = True

                        Case 245, 246, 247, 248, 249, 250, 251
                            RaiseTLEvent(TLEventType.ETMessage, p, "Firmware/software Error")
                            mustQuit = True

                        Case Else
                            RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unknown error: " & result)
                            mustQuit = True
                    End Select
                End If
            Else
                FailCountCommunication -= 1
                If FailCountCommunication = 0 Then mustQuit = True

            End If

            ' A cancel returns whatever possibleDownload holds so far. RunUpgrade tells the two
            ' cases apart by calling IsCanceled again.
            If IsCanceled() = True Then
                Return possibleDownload
            End If
            FailCount -= 1
        Loop Until mustQuit = True Or FailCount = 0

        Return possibleDownload
    End Function
#End Region

#Region "   Clear Player"
    ''' <summary>
    ''' Draws the text in white, in a bold 24-pixel font, at the top-left corner of a black 800 by
    ''' 600 bitmap and returns that bitmap. The font, brush and graphics objects are disposed here,
    ''' and the returned bitmap belongs to the caller.
    ''' </summary>
    Private Function CreateBitmapImage(ByVal sImageText As String) As Bitmap
        Dim objBmpImage As New Bitmap(1, 1)

        Dim intWidth As Integer = 0
        Dim intHeight As Integer = 0


        ' Create the Font object for the image text drawing.
        Dim objFont As New Font("Arial", 24, FontStyle.Bold, GraphicsUnit.Pixel)
        ' Create a graphics object to measure the text's width and height.
        Dim objGraphics As Graphics = Graphics.FromImage(objBmpImage)

        ' This is where the bitmap size is determined.
        intWidth = CInt(objGraphics.MeasureString(sImageText, objFont).Width)
        intHeight = CInt(objGraphics.MeasureString(sImageText, objFont).Height)

        Dim objTmpImage As Bitmap = objBmpImage
        ' The 1 by 1 bitmap exists only to get a Graphics object for measuring. It is scaled into
        ' a new 800 by 600 bitmap, then disposed together with its Graphics.
        objBmpImage = New Bitmap(objTmpImage, 800, 600)
        objGraphics.Dispose()
        objTmpImage.Dispose()
        ' Create a graphics object to draw the text.
        objGraphics = Graphics.FromImage(objBmpImage)

        ' Clear fills the whole canvas with black before drawing, because the scaled copy starts
        ' from the 1 by 1 source image.
        objGraphics.Clear(Color.Black)

        objGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        objGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Dim objBrush As New SolidBrush(Color.White)
        objGraphics.DrawString(sImageText, objFont, objBrush, 0, 0)

        ' Flush all graphics changes to the bitmap.
        objGraphics.Flush()
        objBrush.Dispose()
        objGraphics.Dispose()
        objFont.Dispose()

        ' Return the bitmap.
        Return objBmpImage
    End Function

    ''' <summary>
    ''' For each player, selects file type index 2 and then deletes info.jpg by name. A failure of
    ''' either set puts the player in remPlayers. Only the file name reaches the players; the local
    ''' path under UserAppDataPath just supplies that name. Index 2 is the value
    ''' _run_smart_get_files tags as Picture.
    ''' </summary>
    Private Sub RunDeleteInformationScreen(ByVal players As List(Of PlayerObj))

        Dim remPlayers As New List(Of PlayerObj)
        Dim hadError As Integer = 0

        Dim goodPlayers As New List(Of PlayerObj)

        Dim fileOnClientList As New HTTPRedirector("")

        Dim infoScreen As String = Application.UserAppDataPath & "/" & "info.jpg"
        Dim fileInfo As New FileInfo(infoScreen)

        fileOnClientList.Add(fileInfo.Name, fileInfo.FullName, False)
        For Each p As PlayerObj In players
            Dim res As SNMPResult = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.fileTypeIndex.0", p.IPAddress, 161, "public", 2, ISNMPCommander.Type.SNMPInteger)
            If (res.snmpError = False) Then
                res = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.deleteMediaFile.0", p.IPAddress, 161, "public", fileInfo.Name, ISNMPCommander.Type.SNMPString)
                If res.snmpError = False Then
                    goodPlayers.Add(p)
                Else
                    RaiseTLEvent(TLEventType.ETError, p, "ERROR: deleteMediaFile command failed" & vbCrLf)
                    remPlayers.Add(p) 'removed info screen failed
                    Continue For
                End If
            Else
                RaiseTLEvent(TLEventType.ETError, p, "ERROR: fileTypeIndex command failed" & vbCrLf)
                remPlayers.Add(p) 'removed info screen failed
                Continue For
            End If
            ' Players whose SNMP sets failed skip this check through Continue For, so a cancel is
            ' noticed only after a successful delete.
            If IsCanceled() Then
                Dim Status As New CompleteStatus(1, True)
                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, Status)
                Return
            End If
        Next

        'tell the user about this
        For Each p As PlayerObj In remPlayers
            RaiseTLEvent(TLEventType.ETMessage, p, "ERROR! failed to delete info screen image")
            hadError += 1
        Next

        For Each p As PlayerObj In goodPlayers
            RaiseTLEvent(TLEventType.ETMessage, p, "Info screen deleted")
        Next

        ' hadError is overwritten with the bad-player count, which is the same count the loop
        ' above added up.
        hadError = remPlayers.Count

        If hadError Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Removal of info screens complete with errors!", New CompleteStatus(hadError, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Removal of info screens completed successfully", New CompleteStatus(0, False))
        End If
    End Sub

    ''' <summary>
    ''' Maps the result of _run_smart_get_files to the completion event: 1 is success, -1 is a
    ''' cancel, and any other value (0) is a failure with error count 1. The success and failure
    ''' messages use the same text, so only the CompleteStatus tells them apart.
    ''' </summary>
    Private Sub run_smart_get_files(ByVal obj As args_smart_get_files)
        Dim ed As New ed_smart_get_files
        Dim res As Integer = _run_smart_get_files(obj, ed)
        If res = 1 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get file operation complete", New CompleteStatus(0, False))
        ElseIf res = -1 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get file operation canceled", New CompleteStatus(1, True))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get file operation complete", New CompleteStatus(1, False))
        End If
    End Sub

    ''' <summary>
    ''' Returns 1, 0 or -1, and on success also passes the result out through ed and an
    ''' ET_smart_get_files event. It first checks the player's MAC address against the stored one
    ''' and reads the free space. Unless forceUpdate is set, it answers from the player's cached
    ''' ExistingList; with forceUpdate, it lists the files for file type indexes 0, 2 and 4 through
    ''' SNMP walks.
    ''' </summary>
    Private Function _run_smart_get_files(ByVal obj As args_smart_get_files, ByRef ed As ed_smart_get_files) As Integer
        Dim args As args_smart_get_files = obj
        Dim player As PlayerObj = args.player

        Dim existingList As New CCMServerLib.SmartFileList

        Dim inSync As Boolean = True
        Dim sizeList As New List(Of Long)
        Dim nameList As New List(Of String)


        Dim mustQuit As Boolean = False
        Dim loopCountPause As Integer = 0

        '-----------------------------------------
        'get existing file list

        If IsCanceled() = True Then Return -1

        RaiseTLEvent(TLEventType.ETMessage, player, "Getting existing files on player " & player.PlayerName & " (" & player.IPAddress & ") ...")

        ' The MAC address is read first, so a player whose IP now answers as a different unit is
        ' rejected with result 0.
        Dim res As SNMPResult = Commander.SNMP.SNMPGet("enterprises.technovare.tsiHD.network.macAddress.0", player.IPAddress, 161, "public")
        If IsCanceled() = True Then Return -1
        If res.snmpError = True Then
            RaiseTLEvent(TLEventType.ETError, player, "Failed to get MAC address, " & res.resultMessage)
            Return 0
        End If


        ' Each character of the reply becomes two uppercase hex digits; for example, a character
        ' with code 10 becomes "0A". The resulting string is compared case-insensitively with
        ' player.MACAddress.
        Dim hex As String = ""
        For Each c As Char In res.resultMessage
            Dim s As Short = Convert.ToInt16(c)
            hex = hex & s.ToString("X2")
        Next

        Dim playerMac As String = hex

        If (String.Equals(playerMac, player.MACAddress, StringComparison.CurrentCultureIgnoreCase) = False) Then
            RaiseTLEvent(TLEventType.ETError, player, "Incorrect IP for Player ID(mac) " & player.MACAddress & ", run Player Search")
            Return 0
        End If

        If IsCanceled() = True Then Return -1

        res = Commander.SNMP.SNMPGet("enterprises.technovare.tsiHD.media.freeSpace.0", player.IPAddress, 161, "public")
        If IsCanceled() = True Then Return -1
        If res.snmpError = True Then
            RaiseTLEvent(TLEventType.ETError, player, "Failed to get player free space, " & res.resultMessage)
            Return 0
        End If
        Dim freeSpace As Long
        freeSpace = CType(res.resultMessage, Long)

        ' Without forceUpdate, no walk is done: the cached list is returned with inSync True, and
        ' the result is 1.
        If args.forceUpdate = False Then
            Dim ed_gf As New ed_smart_get_files
            ed_gf.filesOnPlayer = player.ExistingList.GetSmartFileList
            ed_gf.freeSpace = freeSpace
            ed_gf.inSync = True
            ed_gf.mac = playerMac
            ed_gf.freeSpace = freeSpace
            ed = ed_gf
            RaiseTLEvent(TLEventType.ET_smart_get_files, player, "Got files on player", ed_gf)
            Return 1
        End If

        ' fileTypeIndex steps through 0, 2 and 4. It advances only after a pass that found files,
        ' or after the one allowed pause: the first time the list is still empty, the loop pauses
        ' with DoAutoModePause(4) and repeats the same index. existingList builds up across
        ' indexes, while nameList and sizeList are cleared for each index.
        Dim fileTypeIndex As Integer = 0
        Do

            nameList.Clear()
            sizeList.Clear()
            res = Commander.SNMP.SNMPSet("enterprises.technovare.tsiHD.media.fileTypeIndex.0", player.IPAddress, 161, "public", fileTypeIndex, ISNMPCommander.Type.SNMPInteger)
            If res.snmpError = False Then
                Dim walkRes As SNMPWalkResult = Commander.SNMP.SNMPWalk("enterprises.technovare.tsiHD.media.fileListingTable.dirListingEntry", player.IPAddress, 161, "public")
                If walkRes.snmpError = False Then 'must get full list to compare with destings

                    ' Walk lines are matched by substring. Lines containing "3.4.6.1.2" give names
                    ' and lines containing "3.4.6.1.3" give sizes, each taken from the second
                    ' colon-separated field with quotes and spaces trimmed. Names and sizes are
                    ' then paired by their position in the two lists.
                    For Each walk As String In walkRes.walkResults
                        If walk.Contains("3.4.6.1.2") = True Then
                            Dim tempStr() As String = walk.Split(":")
                            Dim dirs() As Char = New Char() {CType("""", Char), " "}
                            If tempStr.Length > 1 Then
                                walk = tempStr(1).Trim(dirs)
                                nameList.Add(walk)
                            End If
                        End If
                        If walk.Contains("3.4.6.1.3") = True Then
                            Dim tempStr() As String = walk.Split(":")
                            Dim dirs() As Char = New Char() {CType(" ", Char)}
                            If tempStr.Length > 1 Then
                                walk = tempStr(1).Trim(dirs)
                                Dim fileSize As Long = Convert.ToInt64(walk)
                                sizeList.Add(fileSize)
                            End If
                        End If

                    Next
                    Dim i As Integer = 0
                    For Each fileName As String In nameList

                        ' A name with no size at the same position marks the pass as out of sync,
                        ' which ends the whole listing as a failure. Extra sizes beyond the names
                        ' are ignored.
                        If sizeList.Count > i Then
                            Dim listFile As New CCMServerLib.SmartFileItem(fileName, sizeList(i))
                            ' Index 0 is tagged Video, 2 Picture and 4 Browser; these are the only
                            ' indexes the loop visits.
                            If fileTypeIndex = 0 Then 'video
                                listFile.Tag = ExistingListObj.MP500FileTypes.Video
                                existingList.Add(listFile)
                            ElseIf fileTypeIndex = 2 Then
                                listFile.Tag = ExistingListObj.MP500FileTypes.Picture
                                existingList.Add(listFile)
                            ElseIf fileTypeIndex = 4 Then
                                listFile.Tag = ExistingListObj.MP500FileTypes.Browser
                                existingList.Add(listFile)
                            End If
                        Else
                            inSync = False
                        End If
                        i += 1
                    Next
                Else
                    inSync = False
                End If
            Else
                RaiseTLEvent(TLEventType.ETError, player, "Failed to set fileTypeIndex")
                inSync = False
            End If

            If inSync = False Then
                RaiseTLEvent(TLEventType.ETError, player, "Failed to get existing file list from player")
                mustQuit = True
            Else
                If loopCountPause = 0 And existingList.Count = 0 Then
                    'is this an error? a new player would not have a downloads folder or config files maybe
                    RaiseTLEvent(TLEventType.ETMessage, player, "Detected no files on player, checking again")
                    ' A False from DoAutoModePause stops the listing as a failure, and no error
                    ' event is raised for the player.
                    If DoAutoModePause(4) = False Then
                        inSync = False
                        Exit Do
                    Else
                        loopCountPause += 1
                    End If
                ElseIf fileTypeIndex = 0 Then
                    fileTypeIndex = 2
                ElseIf fileTypeIndex = 2 Then
                    fileTypeIndex = 4
                Else
                    ' After index 4, the accumulated list is cloned into the event data with
                    ' inSync False, while the local inSync stays True, so the function returns 1.
                    Dim ed_gf As New ed_smart_get_files
                    ed_gf.filesOnPlayer = existingList.Clone
                    ed_gf.freeSpace = freeSpace
                    ed_gf.mac = playerMac
                    ed_gf.inSync = False
                    ed = ed_gf
                    RaiseTLEvent(TLEventType.ET_smart_get_files, player, "Got files on player", ed_gf)
                    mustQuit = True
                End If
            End If

        Loop Until mustQuit = True
        If inSync = True Then Return 1
        Return 0

    End Function

#End Region

End Class
