' Simulates a set of SNMP-controlled media players in memory so callers can be exercised without
' hardware. Each player is created on first use by AddPlayer and stored under a key made from host
' and port. Each interface method looks up its player, returns a communication error while that
' player's bNoComm flag is set (set_transferLog aside), and otherwise reads or changes the
' player's fields and wraps a string in an SNMPResult. Downloads are a countdown: a store call
' arms the counter, each get_transferControl poll lowers it, and reaching zero adds the file to
' the player's file list.
Imports CCMServerLib
Imports System.Reflection
''' <summary>
''' Simulated Embeddded SNMP Interface.
''' </summary>
Public Class HostSIMULATOR


#Region "Supporting Classes"
    ''' <summary>
    ''' Per-endpoint state whose public fields the host methods change directly. bVideoPlaying
    ''' starts True, so a new player reports a playing video until set_playMode stops it.
    ''' </summary>
    Private Class SimulatedPlayer
        ''' <summary>
        ''' While True, every method that looks up the player returns snmp_communication_error
        ''' before touching any other state.
        ''' </summary>
        Public bNoComm As Boolean = False
        Public bVideoPlaying As Boolean = True
        Public VideoFile As String = ""
        Public bBrowserPlaying As Boolean = False
        Public BrowserFile As String = ""

        ''' <summary>
        ''' These three fields describe the single transfer in progress; set_storeVideoFile refuses
        ''' to start a second one while bDownloading is True.
        ''' </summary>
        Public bDownloading As Boolean = False
        Public DownloadFile As String = ""
        Public DownloadFileSize As Long = 0

        Public FileList As SmartFileList
        ''' <summary>
        ''' Kilobytes, compared by GetFreeSpace against the list's total size, which GetFreeSpace
        ''' converts from bytes.
        ''' </summary>
        Public HardDriveSize As Integer = 16000000 'in KB 
        Public fileTypeIndex As Integer = 0


        ''' <summary>
        ''' Number of get_transferControl polls still needed before the current transfer completes.
        ''' </summary>
        Public downloadCounter As Integer = 0
        Public targetPlaylistFile As String = ""

        Public mpl As MP400AMediaPL
        Public bpl As MP400ABrowserPL
        ''' <summary>
        ''' Compared with the layer constants in set_playLayer, so it must be set before a play
        ''' request can change anything.
        ''' </summary>
        Public activeLayer As String = ""
        Public defaultStartupItem As String = ""

        ''' <summary>
        ''' Seeds three files totalling 30,000,000 bytes, so a new player reports 16000000 - 30000 =
        ''' 15970000 KB free.
        ''' </summary>
        Public Sub New()
            FileList = New SmartFileList
            FileList.Add("SimulatedFile1.mpg", 10000000) '10MB
            FileList.Add("SimulatedFile2.mpg", 15000000) '15MB
            FileList.Add("SimulatedFile3.mpg", 5000000) '5MB
            mpl = New MP400AMediaPL
        End Sub

        ''' <summary>
        ''' Converts with 1000 bytes per KB, and CLng rounds rather than truncates. For 30,000,000
        ''' bytes the result is 16000000 - 30000 = 15970000. The result goes negative once the files
        ''' exceed HardDriveSize, and CInt throws OverflowException if the used KB exceed the
        ''' Integer range.
        ''' </summary>
        Public Function GetFreeSpace() As Integer
            'returns freespace in KB
            Dim lusedKB As Long = CLng(Me.FileList.TotalFileSize() / 1000)
            Dim iusedKB As Integer = CInt(lusedKB)
            Return Me.HardDriveSize - iusedKB
        End Function

    End Class
#End Region

#Region "OPT Meta Data"
    ''' <summary>
    ''' Matched against targetPlaylistFile in set_storePlayListFile, against activeLayer in
    ''' set_playLayer, and against the command in set_playMode.
    ''' </summary>
    Private Const TNET300PL_MEDIA As String = "H2"
    Private Const TNET300PL_BROWSER As String = "H3"
    Private Const TNET300PL_MEDIA_LAYER As String = "1"
    Private Const TNET300PL_BROWSER_LAYER As String = "0"
    Private Const TNET300PL_BROWSER_STOP_COMMAND As Integer = 17
    ''' <summary>
    ''' Startup items join playlist URIs with '%'; set_defaultStartupItem stores whatever string it
    ''' is given without comparing it to these.
    ''' </summary>
    Private Const TNET300_defaultStartupItem_All As String = "%ide::Playlist://H3%ide::Playlist://H2"
    Private Const TNET300_defaultStartupItem_NoTemplate As String = "%%ide::Playlist://H2"
    Private Const TNET300_defaultStartupItem_NoVideo As String = "%ide::Playlist://H3"

#End Region

    ''' <summary>
    ''' Guards only the dictionary; player fields are read and written outside the lock.
    ''' </summary>
    Private objLock As New Object()
    Private mCR As Dictionary(Of String, SimulatedPlayer)
    ''' <summary>
    ''' Polls per video download: after set_storeVideoFile, get_transferControl returns 255, 255 and
    ''' 255, then 1, then 0.
    ''' </summary>
    Private m_downloadCounterDefault As Integer = 4


#Region "Simulated Players Interface"
    ''' <summary>
    ''' Returns two '%'-separated layer descriptions of comma fields. While video plays the result
    ''' is "Idle,,0%h2,,Video,HD Promo 1.wmv,20", otherwise "Idle,,0%Idle,,0"; browser state and the
    ''' file list never change the output.
    ''' </summary>
    Public Function get_currentItemBeingPlayed( _
        ByVal Host As String, ByVal port As String _
    ) As SNMPResult
        Dim returnstring As String = ""
        Dim oPlayer As SimulatedPlayer = Nothing

        returnstring = ""
        ' Any call, even a query, registers the endpoint as a new player.
        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        If (oPlayer.bVideoPlaying = True) Then
            returnstring = "" & _
                               "Idle" & _
                         ",," & _
                                "0" & _
                        "%" & _
                               "h2" & _
                         ",," & _
                               "Video" & _
                         "," & _
                               "HD Promo 1.wmv" & _
                         "," & _
                               "20"
        Else

            returnstring = "" & _
            "Idle" & _
            ",," & _
            "0" & _
            "%" & _
            "Idle" & _
            ",," & _
            "0"
        End If

        Return New SNMPResult(returnstring, SNMPErrorType.snmp_no_error)

    End Function
    ''' =---------------------------------------------------------
    Public Function set_storeVideoFile( _
        ByVal Host As String, ByVal port As String, _
        ByVal filename As String _
    ) As SNMPResult
        Dim returnstring As String = ""
        Dim oPlayer As SimulatedPlayer = Nothing

        returnstring = ""
        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        ' Only one transfer at a time; a store request during a transfer gets snmp_other_error and
        ' leaves the running transfer unchanged.
        If (oPlayer.bDownloading = False) Then
            oPlayer.bDownloading = True
            ' Only the file name is kept, so "C:\media\a.mpg" is stored as "a.mpg".
            oPlayer.DownloadFile = System.IO.Path.GetFileName(filename)
            ' Size is fixed at 10,000,000 bytes whatever the source file is.
            oPlayer.DownloadFileSize = 10000000
            oPlayer.downloadCounter = m_downloadCounterDefault
            Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)
        Else
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_other_error)
        End If

    End Function
    ''' =---------------------------------------------------------
    Public Function set_deleteMediaFile( _
        ByVal Host As String, ByVal port As String, _
        ByVal filename As String _
    ) As SNMPResult

        Dim returnstring As String = ""
        Dim oPlayer As SimulatedPlayer = Nothing

        returnstring = ""
        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        'remove the file from the list
        oPlayer.FileList.RemoveFilesByName(filename)

        ' Success is returned whatever RemoveFilesByName did, including when no file had that
        ' name.
        Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)

    End Function
    ''' =---------------------------------------------------------
    Public Function set_transferControl( _
        ByVal Host As String, ByVal port As String, _
        ByVal Value As String _
    ) As SNMPResult
        Dim returnstring As String = ""
        Dim oPlayer As SimulatedPlayer = Nothing

        returnstring = ""
        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        'if command says stop, end the transfer
        If (135 = Convert.ToInt16(Value)) Then
            ' Only 135 cancels. The file is not added and the counter is left as it is; other
            ' values are ignored, and Convert.ToInt16 above throws on text that is not a number or
            ' lies outside the Int16 range.
            oPlayer.bDownloading = False
        End If

        Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)
    End Function
    ''' =---------------------------------------------------------
    Public Function set_fileTypeIndex( _
        ByVal Host As String, ByVal port As String, _
        ByVal Value As String _
    ) As SNMPResult

        Dim oPlayer As SimulatedPlayer = Nothing

        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        ' Convert.ToInt16 throws FormatException or OverflowException on a bad value, before any
        ' state changes.
        oPlayer.fileTypeIndex = Convert.ToInt16(Value)

        Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)

    End Function
    ''' =---------------------------------------------------------
    Public Function set_defaultStartupItem( _
        ByVal Host As String, ByVal port As String, _
        ByVal Value As String _
    ) As SNMPResult

        Dim oPlayer As SimulatedPlayer = Nothing

        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        ' Stored verbatim; get_defaultStartupItem echoes it, and a new player returns "".
        oPlayer.defaultStartupItem = Value

        Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)
    End Function
    ''' =---------------------------------------------------------
    Public Function get_defaultStartupItem( _
        ByVal Host As String, ByVal port As String _
    ) As SNMPResult
        Dim oPlayer As SimulatedPlayer = Nothing
        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        Return New SNMPResult(oPlayer.defaultStartupItem, SNMPErrorType.snmp_no_error)

    End Function
    ''' =---------------------------------------------------------
    Public Function get_transferControl( _
        ByVal Host As String, ByVal Port As String _
    ) As SNMPResult

        Dim returnstring As String = ""
        Dim oPlayer As SimulatedPlayer = Nothing

        returnstring = ""
        oPlayer = AddPlayer(Host, Port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        ' Status codes: 0 when no transfer is running, 255 while polls remain, and 1 on the poll
        ' that completes the transfer.
        If (oPlayer.bDownloading = False) Then
            returnstring = Convert.ToString(0)
        Else
            oPlayer.downloadCounter -= 1
            If (oPlayer.downloadCounter = 0) Then
                returnstring = Convert.ToString(1)
                ' Cleared before the list update, so the next poll returns 0.
                oPlayer.bDownloading = False
                'Make sure no dups
                If (oPlayer.FileList.FileInList(oPlayer.DownloadFile) = True) Then
                    oPlayer.FileList.RemoveFilesByName(oPlayer.DownloadFile)
                End If
                ' Any existing file of the same name was removed first, so a repeated download
                ' replaces its entry instead of duplicating it; the entry moves to wherever Add
                ' places it.
                oPlayer.FileList.Add(oPlayer.DownloadFile, oPlayer.DownloadFileSize)
            Else
                returnstring = Convert.ToString(255)
            End If

        End If

        Return New SNMPResult(returnstring, SNMPErrorType.snmp_no_error)


    End Function

    ''' =---------------------------------------------------------
    Public Function get_dirListingEntryFileName( _
        ByVal Host As String, ByVal Port As String, _
        ByVal index As Integer _
    ) As SNMPResult

        Dim returnstring As String = ""
        Dim oPlayer As SimulatedPlayer = Nothing

        returnstring = ""
        oPlayer = AddPlayer(Host, Port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        ' A caller can read indices 0, 1 and so on until it gets snmp_unimplemented; a new player
        ' has entries 0 to 2.
        If (oPlayer.FileList.List.Count > index) Then
            Dim sfi As SmartFileItem = oPlayer.FileList.List.Item(index)
            returnstring = sfi.Name
        Else
            returnstring = " unimplemented"
            Return New SNMPResult(returnstring, SNMPErrorType.snmp_unimplemented)
        End If

        Return New SNMPResult(returnstring, SNMPErrorType.snmp_no_error)

    End Function
    ''' =---------------------------------------------------------
    Public Function get_dirListingEntryFileSize( _
        ByVal Host As String, ByVal Port As String, _
        ByVal index As Integer _
    ) As SNMPResult
        Dim returnstring As String = ""
        Dim oPlayer As SimulatedPlayer = Nothing

        returnstring = ""
        oPlayer = AddPlayer(Host, Port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        ' Same index rule as the name lookup, so a name and a size read at the same index describe
        ' the same file only while the list is unchanged between the calls.
        If (oPlayer.FileList.List.Count > index) Then
            Dim sfi As SmartFileItem = oPlayer.FileList.List.Item(index)
            returnstring = Convert.ToString(sfi.Size)
        Else
            returnstring = " unimplemented"
            Return New SNMPResult(returnstring, SNMPErrorType.snmp_unimplemented)
        End If

        Return New SNMPResult(returnstring, SNMPErrorType.snmp_no_error)

    End Function
    ''' =---------------------------------------------------------
    Public Function set_targetPlayListFile( _
        ByVal Host As String, ByVal port As String, _
        ByVal Value As String _
    ) As SNMPResult

        Dim oPlayer As SimulatedPlayer = Nothing

        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        ' Must be set before set_storePlayListFile, which uses it to decide whether the URL is
        ' fetched.
        oPlayer.targetPlaylistFile = Value

        Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)
    End Function
    ''' =---------------------------------------------------------
    Public Function set_storePlayListFile( _
        ByVal Host As String, ByVal port As String, _
        ByVal Value As String _
    ) As SNMPResult
        Dim oPlayer As SimulatedPlayer = Nothing

        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        Dim playlistContents As String = ""

        'Emulate Actually Downloading this file
        If (oPlayer.targetPlaylistFile = TNET300PL_MEDIA) Then
            ' Only the H2 and H3 targets trigger a fetch of Value through WebRetrieve; any other
            ' target skips it.
            playlistContents = WebRetrieve.getHTMLSource3(Value)
        ElseIf (oPlayer.targetPlaylistFile = TNET300PL_BROWSER) Then
            playlistContents = WebRetrieve.getHTMLSource3(Value)
        End If

        ' A counter of 1 makes the next get_transferControl poll complete, adding the playlist
        ' name with size 10. When a transfer is already running, Success is still returned and
        ' that transfer is left untouched, unlike set_storeVideoFile.
        If (oPlayer.bDownloading = False) Then
            oPlayer.bDownloading = True
            oPlayer.DownloadFile = System.IO.Path.GetFileName(Value)
            oPlayer.DownloadFileSize = 10
            oPlayer.downloadCounter = 1
            Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)
        Else
            Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)
        End If

    End Function
    ''' =---------------------------------------------------------
    Public Function set_activeLayer( _
        ByVal Host As String, ByVal port As String, _
        ByVal Value As String _
    ) As SNMPResult
        Dim oPlayer As SimulatedPlayer = Nothing

        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        oPlayer.activeLayer = Value

        Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)
    End Function
    ''' =---------------------------------------------------------
    Public Function set_playLayer( _
        ByVal Host As String, ByVal port As String, _
        ByVal Value As String _
    ) As SNMPResult

        Dim oPlayer As SimulatedPlayer = Nothing

        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        'Look at Commmand and ActiveLayer and emulate double buffer switch.
        If (Value = "ide::Playlist://H2") Then
            ' The H2 playlist starts video only when activeLayer is "1", and H3 starts the browser
            ' only when it is "0". Any other combination changes nothing but still returns
            ' Success.
            If (oPlayer.activeLayer = TNET300PL_MEDIA_LAYER) Then
                oPlayer.bVideoPlaying = True
            End If
        ElseIf (Value = "ide::Playlist://H3") Then
            If (oPlayer.activeLayer = TNET300PL_BROWSER_LAYER) Then
                oPlayer.bBrowserPlaying = True
            End If
        End If

        Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)
    End Function
    ''' =---------------------------------------------------------
    Public Function set_playMode( _
        ByVal Host As String, ByVal port As String, _
        ByVal Value As String _
    ) As SNMPResult
        Dim oPlayer As SimulatedPlayer = Nothing

        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        ' 1 stops both layers, 17 stops only the browser, and 33 stops only the video; other
        ' numbers are ignored, and text that is not a number throws.
        Dim lcommand As Short = Convert.ToInt16(Value)
        If (lcommand = 1) Then
            oPlayer.bVideoPlaying = False
            oPlayer.bBrowserPlaying = False
        ElseIf (lcommand = TNET300PL_BROWSER_STOP_COMMAND) Then
            oPlayer.bBrowserPlaying = False
        ElseIf (lcommand = 33) Then
            oPlayer.bVideoPlaying = False
        End If

        Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)
    End Function
    ''' =---------------------------------------------------------
    Public Function set_transferLog( _
        ByVal Host As String, ByVal port As String, _
        ByVal Value As String _
    ) As SNMPResult
        ' Ignores Host, port and the comm-error flag. It opens the embedded resource named
        ' "<assembly name>.log_file1.tar" and sends it through FTPService as "log_file.tar" to
        ' Value, and a failed upload becomes snmp_other_error.
        Dim filename As String
        'Emulating the file transfer copy the log_file.tar to the responsible host
        Dim _assembly As Assembly
        Dim _FileStream As System.IO.Stream
        _assembly = Assembly.GetExecutingAssembly()
        filename = Assembly.GetExecutingAssembly.GetName.Name
        _FileStream = _assembly.GetManifestResourceStream(filename + ".log_file1.tar")

        Dim bsucess As Boolean = FTPService.FTPUpload(_FileStream, "log_file.tar", Value)
        If (bsucess = False) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_other_error)
        End If

        Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)
    End Function
    ''' =---------------------------------------------------------
    Public Function set_configSave( _
        ByVal Host As String, ByVal port As String, _
        ByVal filename As String _
    ) As SNMPResult
        ' Checks only the comm-error flag; filename is not used.
        Dim returnstring As String = ""
        Dim oPlayer As SimulatedPlayer = Nothing

        returnstring = ""
        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        Return New SNMPResult("Success", SNMPErrorType.snmp_no_error)

    End Function
    ''' =---------------------------------------------------------
    Public Function get_freespace( _
        ByVal Host As String, ByVal port As String _
    ) As SNMPResult
        Dim oPlayer As SimulatedPlayer = Nothing
        oPlayer = AddPlayer(Host, port)

        If (oPlayer.bNoComm = True) Then
            Return New SNMPResult("SNMP Error!", SNMPErrorType.snmp_communication_error)
        End If

        ' Free space in KB as a decimal string, for example "15970000" for a new player.
        Return New SNMPResult(oPlayer.GetFreeSpace().ToString, SNMPErrorType.snmp_no_error)


    End Function
#End Region

#Region "Simulated Players Management"
    ''' <summary>
    ''' Lists the assembly's manifest resource names, which can be used to confirm the resource name
    ''' set_transferLog builds.
    ''' </summary>
    Public Shared Function GetEmbeddedResourceNames() As String()
        Dim _assembly As Assembly
        _assembly = Assembly.GetExecutingAssembly()
        Return _assembly.GetManifestResourceNames()
    End Function

    Public Sub New()
        mCR = New Dictionary(Of String, SimulatedPlayer)()
    End Sub

    ''' <summary>
    ''' Looks up or creates the player under objLock, so concurrent first calls for one key get the
    ''' same instance and the dictionary is never added to twice.
    ''' </summary>
    Private Function AddPlayer(ByVal Host As String, ByVal Port As String) As SimulatedPlayer
        Dim o As SimulatedPlayer = Nothing
        SyncLock objLock
            If (Not mCR.ContainsKey(Host & Port)) Then
                o = New SimulatedPlayer
                mCR.Add(Host & Port, o)
            Else
                o = mCR.Item(Host & Port)
            End If
        End SyncLock
        Return o
    End Function

    ''' <summary>
    ''' Copies through a 1024-byte buffer until Read returns 0. Each Read asks for at most as many
    ''' bytes as the previous one returned, so chunks never grow again after a short read.
    ''' </summary>
    Public Sub CopyStreamContents(ByVal objInput As System.IO.Stream, ByVal objOutput As System.IO.Stream)
        If objInput Is Nothing Then
            Throw New ArgumentNullException("input")
        End If
        If objOutput Is Nothing Then
            Throw New ArgumentNullException("output")
        End If
        If Not objInput.CanRead Then
            Throw New ArgumentException("Input stream must support CanRead")
        End If
        If Not objOutput.CanWrite Then
            Throw New ArgumentException("Output stream must support CanWrite")
        End If

        ' A seekable empty input returns with no Read or Write.
        If objInput.CanSeek AndAlso objInput.Length = 0 Then
            Return
        End If

        Dim arrayBuffer(1023) As Byte
        Dim nBytesRead As Integer = arrayBuffer.Length
        Do
            nBytesRead = objInput.Read(arrayBuffer, 0, nBytesRead)
            If nBytesRead = 0 Then
                Exit Do
            End If
            objOutput.Write(arrayBuffer, 0, nBytesRead)
        Loop

    End Sub
    ''' <summary>
    ''' Creates the player when absent, so a failure can be set before the endpoint is first used.
    ''' </summary>
    Public Sub SimulateCommError(ByVal Host As String, ByVal Port As String)
        Dim oPlayer As SimulatedPlayer = Nothing
        oPlayer = AddPlayer(Host, Port)
        oPlayer.bNoComm = True
    End Sub
    Public Sub ClearSimulatedCommError(ByVal Host As String, ByVal Port As String)
        Dim oPlayer As SimulatedPlayer = Nothing
        oPlayer = AddPlayer(Host, Port)
        oPlayer.bNoComm = False
    End Sub
    ''' <summary>
    ''' Affects only players already in the dictionary; an endpoint first used afterwards starts
    ''' with bNoComm False anyway.
    ''' </summary>
    Public Sub ClearAllSimulatedCommErrors()
        SyncLock objLock
            For Each oPlayer As SimulatedPlayer In mCR.Values
                oPlayer.bNoComm = False
            Next oPlayer
        End SyncLock
    End Sub
#End Region

End Class
