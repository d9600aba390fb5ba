Public Class LogFile
    ''' <summary>
    ''' Record type codes, read from the first byte of each record.
    ''' </summary>
    Public Const LOG_TYPE_CONTENT_STARTED As Integer = &H0
    Public Const LOG_TYPE_POWER_STATE_CHANGE As Integer = &H1
    Public Const LOG_TYPE_INPUT_CHANGE As Integer = &H2
    Public Const LOG_TYPE_VOLUME_CHANGE As Integer = &H3
    Public Const LOG_TYPE_RESOLUTION_CHANGE As Integer = &H4
    Public Const LOG_TYPE_POWER_STATE_CHANGE_WITH_TIME As Integer = &H5
    Public Const LOG_TYPE_INPUT_CHANGE_WITH_TIME As Integer = &H6
    Public Const LOG_TYPE_VOLUME_CHANGE_WITH_TIME As Integer = &H7
    Public Const LOG_TYPE_COMBINED_STATUS_PLAY_START As Integer = &H8
    Public Const LOG_TYPE_COMBINED_STATUS_BOOT As Integer = &H9
    Public Const LOG_TYPE_STREAM_DETECT As Integer = &HA
    Public Const LOG_TYPE_STREAM_LOSS As Integer = &HB
    Public Const LOG_TYPE_FILENAME_MAPPING As Integer = &H80
    Public Const LOG_TYPE_PLAYLIST_MAPPING As Integer = &H81
    Public Const LOG_TYPE_ERROR_EVENT As Integer = &HFF
    Public Const LOG_TYPE_CARRAGE_RETURN As Integer = &HA
    Public Const LOG_TYPE_CONTENT_ENDED As Integer = &HD

    ''' <summary>
    ''' These lists are instance fields that no method here clears. Mappings read from one file
    ''' still resolve numbers in later files parsed by the same instance. A number is only resolved
    ''' if its mapping record was read before the record that uses it.
    ''' </summary>
    Public playlistList As New ListObject
    Public filenameList As New ListObject


    ''' <summary>
    ''' Writes one text line per event from SourceFile to DestFile, replacing any existing DestFile.
    ''' Returns without writing anything when either file cannot be opened. Mapping records (128 and
    ''' 129) produce no line; they only fill the lookup lists.
    ''' </summary>
    Public Sub Start(ByVal SourceFile As String, ByVal DestFile As String)
        'variables used for reading the file
        Dim unknown(0) As Byte
        ' Filename is reused for every record and never cleared, so bytes past the current payload
        ' still hold values from earlier records.
        Dim Filename(255) As Byte
        Dim logType(0) As Byte
        Dim text As String

        'variables used for writing the file
        Dim sw As System.IO.StreamWriter
        Dim outstr As String

        'variables to parse out the time code
        Dim tmp(2) As Byte
        Dim timestring As String = ""
        Dim Clipper As Integer
        Dim PLI As Integer

        Dim j As Integer
        Dim i As Integer
        Dim tempstr As String
        Dim ret As Integer
        Dim total As Integer

        'file streams
        Dim logfile As System.IO.Stream = Nothing
        Dim outputfile As System.IO.Stream = Nothing

        'open files
        Try
            ' FileShare.Read lets other readers open the log while it is parsed, but blocks
            ' writers.
            logfile = New System.IO.FileStream(SourceFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            outputfile = New System.IO.FileStream(DestFile, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
            sw = New System.IO.StreamWriter(outputfile)
        Catch
            If logfile IsNot Nothing Then logfile.Close()
            Exit Sub
        End Try

        'loop through the file and read in the records
        Try
        Do
            'read the type of record in
            ret = logfile.Read(logType, 0, 1)
            ' The outer loop goes on only while the last Read returned data. A payload read of
            ' zero bytes, from a length byte of 1, also returns 0, so parsing stops after that
            ' record.
            If ret > 0 Then

                'if the record is not a filename mapping or
                'a filename record then read the whole record
                'else read the filename record 1 byte at a time
                If logType(0) <> LOG_TYPE_FILENAME_MAPPING And _
                   logType(0) <> LOG_TYPE_PLAYLIST_MAPPING Then
                    ret = logfile.Read(unknown, 0, 1)
                    If ret <= 0 Then Exit Do
                    ' The length byte counts itself, so the payload is one byte shorter. A
                    ' content-started record has 4 timestamp, 3 file number and 2 playlist bytes,
                    ' 9 in all, so its length byte is 10 and Filename(0) to Filename(8) are
                    ' filled.
                    ret = logfile.Read(Filename, 0, unknown(0) - 1)
                Else
                    If logType(0) = LOG_TYPE_STREAM_DETECT OrElse logType(0) = LOG_TYPE_STREAM_LOSS Then
                        ret = logfile.Read(Filename, 0, 4)
                        If ret < 4 Then Exit Do
                    Else
                        If logType(0) = LOG_TYPE_FILENAME_MAPPING Then
                            ' A filename mapping has a 3-byte file number before its name, and a
                            ' playlist mapping has a 2-byte number.
                            ret = logfile.Read(tmp, 0, 3)
                        Else
                            ret = logfile.Read(tmp, 0, 2)
                            If ret < 2 Then
                                ret = 0
                                Exit Do
                            End If
                        End If
                    End If
                    ' Starting at -1 makes the first increment write index 0.
                    i = -1
                    Do
                        ' Once i reaches 255 it stops advancing. A longer name keeps overwriting
                        ' the last byte until the zero arrives, and the terminating zero is stored
                        ' too.
                        If i < Filename.Length - 1 Then i = i + 1
                        ret = logfile.Read(unknown, 0, 1)
                        ' This leaves only the inner byte loop. ret is then 0, so the mapping
                        ' below is still stored and the outer loop ends after this record.
                        If ret <= 0 Then Exit Do
                        Filename(i) = unknown(0)
                    Loop While Filename(i) <> 0
                End If

                Select Case logType(0)
                    'this record format is as follows
                    '   four bytes = timestamp
                    '   three bytes = player filename number
                    '   two bytes = player playlist number
                    Case LOG_TYPE_CONTENT_STARTED
                        timestring = TimeToString(Filename)

                        'filename number
                        Clipper = (CInt(Filename(4)) << 16) + (CInt(Filename(5)) << 8) + Filename(6)

                        'playlist
                        PLI = (CInt(Filename(7)) << 8) + Filename(8)

                        'put this all together into a good record string
                        text = String.Format("{0} Playlist:{1} FileName:{2}" & vbCrLf, timestring, playlistList.LookUp(PLI), filenameList.LookUp(Clipper))

                        'add the record to the log file
                        sw.Write(text)
                    ' This type and the next two carry no timestamp. They print the timestring of
                    ' the most recent timestamped record, or an empty one if none came before.
                    Case LOG_TYPE_POWER_STATE_CHANGE
                        'this record format is as follows
                        'one byte = power state
                        text = String.Format("{0} PowerState {1:x2}" & vbCrLf, timestring, Filename(0))
                        sw.Write(text)
                    Case LOG_TYPE_INPUT_CHANGE
                        'this record format is as follows
                        'one byte = input selected 
                        text = String.Format("{0} InputSelected {1:x2}" & vbCrLf, timestring, Filename(0))
                        sw.Write(text)
                    Case LOG_TYPE_VOLUME_CHANGE
                        'this record format is as follows
                        'one byte = player volume
                        'one byte = monitor volume
                        text = String.Format("{0} Current Volume Player {1:d} Monitor {2:d}" & vbCrLf, timestring, Filename(0), Filename(1))
                        sw.Write(text)
                    Case LOG_TYPE_RESOLUTION_CHANGE
                        'this record format is as follows
                        ' 0 to 3   timestamp
                        ' 5        Current Resolution
                        timestring = TimeToString(Filename)
                        ' Byte 4 is not printed; the resolution is byte 5.
                        text = String.Format("{0} Resolution {1:d}" & vbCrLf, timestring, Filename(5))
                        sw.Write(text)
                    Case LOG_TYPE_POWER_STATE_CHANGE_WITH_TIME
                        'this record format is as follows
                        ' 0 to 3   timestamp
                        ' 4        powerstate
                        timestring = TimeToString(Filename)
                        text = String.Format("{0} PowerState {1:x2}" & vbCrLf, timestring, Filename(4))
                        sw.Write(text)
                    Case LOG_TYPE_INPUT_CHANGE_WITH_TIME
                        'this record format is as follows
                        ' 0 to 3   timestamp
                        ' 4        input selected 
                        timestring = TimeToString(Filename)
                        text = String.Format("{0} OutputSelected {1:x2}" & vbCrLf, timestring, Filename(4))
                        sw.Write(text)
                    Case LOG_TYPE_VOLUME_CHANGE_WITH_TIME
                        'this record format is as follows
                        ' 0 to 3   timestamp
                        ' 4        monitor volume
                        ' 5        player volume
                        timestring = TimeToString(Filename)
                        ' Here byte 4 is the monitor volume and byte 5 the player volume, the
                        ' reverse of type 3, so the arguments are swapped to keep Player first in
                        ' the text.
                        text = String.Format("{0} Current Volume Player {1:d} Monitor {2:d}" & vbCrLf, timestring, Filename(5), Filename(4))
                        sw.Write(text)
                    Case LOG_TYPE_COMBINED_STATUS_PLAY_START
                        'this record format is as follows
                        '   four bytes = timestamp 
                        '   two bytes = playlist number
                        '   one byte = powerstate
                        '   one byte = input selected
                        '   one byte = monitor volume
                        '   one byte = player volume
                        PLI = (CInt(Filename(4)) << 8) + Filename(5)
                        ' The playlist number comes from bytes 4 and 5, right after the timestamp.
                        timestring = TimeToString(Filename)
                        text = String.Format("{0} Playlist:{1} PowerState:{2:x2} Input:{3:x3} MonitorVolume:{4:d} PlayerVolume:{5:d}" & vbCrLf, _
                                             timestring, playlistList.LookUp(PLI), Filename(6), Filename(7), Filename(8), Filename(9))
                        sw.Write(text)
                    Case LOG_TYPE_COMBINED_STATUS_BOOT
                        'this record format is as follows
                        '   four bytes = timestamp 
                        '   one byte = powerstate
                        '   one byte = input selected
                        '   one byte = monitor volume
                        '   one byte = player volume
                        '   one byte = current resolution
                        timestring = TimeToString(Filename)
                        text = String.Format("{0} PowerState:{1:x2} Input:{2:x3} MonitorVolume:{3:d} PlayerVolume:{4:d} Resolution:{5:x2}" & vbCrLf, _
                                             timestring, Filename(4), Filename(5), Filename(6), Filename(7), Filename(8))
                        sw.Write(text)
                    Case LOG_TYPE_FILENAME_MAPPING
                        'maps from player filename number to the actual filename
                        'this record format is as follows
                        ' 0 to 2 the player's internal filename number
                        Clipper = (CInt(tmp(0)) << 16) + (CInt(tmp(1)) << 8) + tmp(2)
                        tempstr = ConvertUtil.ByteArrayToStr(Filename)
                        filenameList.Add(tempstr, Clipper)

                    Case LOG_TYPE_PLAYLIST_MAPPING
                        'maps from player playlist number to playlist name
                        'this record format is as follows
                        ' 0 to 1  the player's internal playlist number
                        PLI = (CInt(tmp(0)) << 8) + tmp(1)
                        tempstr = ConvertUtil.ByteArrayToStr(Filename)
                        playlistList.Add(tempstr, PLI)

                    Case LOG_TYPE_ERROR_EVENT
                        timestring = TimeToString(Filename)
                        text = String.Format _
                            ("{0} ErrorNumber {1:x2}{2:x2} ErrorStatus {3:x2}{4:x2}{5:x2}{6:x2}{7:x2}" & vbCrLf, timestring, Filename(4), Filename(5), Filename(6), _
                             Filename(7), Filename(8), Filename(9), Filename(10))
                        sw.Write(text)
                    Case LOG_TYPE_STREAM_DETECT
                        timestring = TimeToString(Filename)
                        text = String.Format("{0} Stream Detected" & vbCrLf, timestring)
                        sw.Write(text)
                    Case LOG_TYPE_STREAM_LOSS
                        timestring = TimeToString(Filename)
                        text = String.Format("{0} Stream Loss" & vbCrLf, timestring)
                        sw.Write(text)
                End Select
            End If
        Loop While ret <> 0

        Finally
        ' Closing the writer flushes its buffered text and closes outputfile. Without it the end
        ' of the output can be lost.
        sw.Close()
        logfile.Close()
        End Try
    End Sub

    Public Function TimeToString(ByVal arr() As Byte) As String
        Dim a As Int64
        Dim b As Int64
        Dim c As Int64
        Dim d As Int64
        Dim j As Int64
        Dim t As Date
        Dim tl As Date

        a = arr(0)
        b = arr(1)
        c = arr(2)
        d = arr(3)

        ' Bytes 0 to 3 are a big-endian count of seconds since 1970-01-01 UTC. Example: 00 00 0E
        ' 10 is 3600, which is 01:00:00 UTC on 1 January 1970, then shown in local time. Int64
        ' keeps a top byte of &H80 or more from turning the value negative. The largest value,
        ' 4294967295 seconds, lands in the year 2106.
        j = (a << 24) + (b << 16) + (c << 8) + d
        t = New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        t = t.AddSeconds(Convert.ToDouble(j))
        tl = t.ToLocalTime()

        ' Day and month names follow the current culture.
        Return (tl.ToString("ddd, HH:mm:ss MMM dd, yyyy"))
    End Function

    ''' <summary>
    ''' Reads SourceFile into rows of dtable.Table, which must have the four columns named in
    ''' AddRecord. Returns False if the file cannot be opened or any record throws. Rows added
    ''' before the failure stay in the table.
    ''' </summary>
    Public Function ParseToDT(ByVal SourceFile As String, ByRef dtable As DTMP400ATransferLog) As Boolean
        'variables used for reading the file
        Dim unknown(0) As Byte
        Dim logType(0) As Byte
        Dim Filename(255) As Byte
        Dim text As String

        Dim timestamp As Date
        Dim records As Integer
        Dim j As Integer
        Dim i As Integer
        Dim tempstr As String
        Dim ret As Integer
        Dim total As Integer
        Dim success As Boolean

        'file streams
        Dim logfile As System.IO.Stream = Nothing
        Dim tmp(2) As Byte
        Dim Clipper As Integer
        Dim PlaylistNumber As Integer

        Dim table As DataTable
        table = dtable.Table
        'open file
        Try
            logfile = New System.IO.FileStream(SourceFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        Catch
            Return False
        End Try

        success = True
        'loop through the file and read in the records
        Do
            Try
                'read the type of record in
                ret = logfile.Read(logType, 0, 1)
                If ret > 0 Then

                    'if the record is not a filename mapping or
                    'a filename record then read the whole record
                    'else read the filename record 1 byte at a time
                    If logType(0) <> LOG_TYPE_FILENAME_MAPPING And _
                       logType(0) <> LOG_TYPE_PLAYLIST_MAPPING Then
                        ret = logfile.Read(unknown, 0, 1)
                        If ret <= 0 Then Exit Do
                        ret = logfile.Read(Filename, 0, unknown(0) - 1)
                    Else
                        If logType(0) = LOG_TYPE_STREAM_DETECT OrElse logType(0) = LOG_TYPE_STREAM_LOSS Then
                            ret = logfile.Read(Filename, 0, 4)
                            If ret < 4 Then Exit Do
                        Else
                            If logType(0) = LOG_TYPE_FILENAME_MAPPING Then
                                ret = logfile.Read(tmp, 0, 3)
                            Else
                                ret = logfile.Read(tmp, 0, 2)
                                If ret < 2 Then
                                    ret = 0
                                    Exit Do
                                End If
                            End If
                        End If
                        i = -1
                        Do
                            If i < Filename.Length - 1 Then i = i + 1
                            ret = logfile.Read(unknown, 0, 1)
                            If ret <= 0 Then Exit Do
                            Filename(i) = unknown(0)
                        Loop While Filename(i) <> 0
                    End If

                    Select Case logType(0)
                        '0 content started
                        '   four bytes = timestamp
                        '   three bytes = player filename number
                        '   two bytes = player playlist number
                        Case 0
                            timestamp = LogTimeToDateTime(Filename)

                            'filename number
                            Clipper = (CInt(Filename(4)) << 16) + (CInt(Filename(5)) << 8) + Filename(6)

                            'playlist
                            PlaylistNumber = (CInt(Filename(7)) << 8) + Filename(8)

                            'put this all together into a good record string
                            tempstr = String.Format("Playlist:{0} FileName:{1}", playlistList.LookUp(PlaylistNumber), filenameList.LookUp(Clipper))
                            AddRecord(table, 0, timestamp, tempstr)

                            '13 files that have ended
                            '   same layout as content started
                        Case 13
                            ' Same payload layout as type 0. Start has no case for this type, so
                            ' ended records appear only in ParseToDT output.
                            timestamp = LogTimeToDateTime(Filename)

                            'filename number
                            Clipper = (CInt(Filename(4)) << 16) + (CInt(Filename(5)) << 8) + Filename(6)

                            'playlist
                            PlaylistNumber = (CInt(Filename(7)) << 8) + Filename(8)

                            'put this all together into a good record string
                            tempstr = String.Format("Playlist:{0} FileName:{1}", playlistList.LookUp(PlaylistNumber), filenameList.LookUp(Clipper))
                            AddRecord(table, 13, timestamp, tempstr)
                            '1 powerstate change 
                            '   one byte = power state
                        Case 1
                            tempstr = String.Format("PowerState {0:x2}", Filename(0))
                            AddRecord(table, 1, timestamp, tempstr)
                            '2 input changing 
                            '   one byte = input selected 
                        Case 2
                            tempstr = String.Format("InputSelected {0:x2}", Filename(0))
                            AddRecord(table, 2, timestamp, tempstr)
                            '3 volume changes 
                            '   one byte = player volume
                            '   one byte = monitor volume
                        Case 3
                            tempstr = String.Format("Current Volume Player {0:d} Monitor {1:d}", Filename(0), Filename(1))
                            AddRecord(table, 3, timestamp, tempstr)
                            '4 resolution changes 
                        Case 4
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("Resolution {0:d}", Filename(5))
                            AddRecord(table, 4, timestamp, tempstr)
                            '5 powerstate change with timestamp
                            'this record format is as follows
                            '   one byte = powerstate
                        Case 5
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("PowerState {0:x2}", Filename(4))
                            AddRecord(table, 5, timestamp, tempstr)
                            '6 input changing with timestamp
                            '   one byte = input selected
                        Case 6
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("OutputSelected {0:x2}", Filename(4))
                            AddRecord(table, 6, timestamp, tempstr)
                            '7 volume changes with timestamp
                            '   one byte = monitor volume
                            '   one byte = player volume
                        Case 7
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("Current Volume Player {0:d} Monitor {1:d}", Filename(5), Filename(4))
                            AddRecord(table, 7, timestamp, tempstr)
                            '8 contains the PPF's current status
                            '   two bytes = playlist number
                            '   one byte = powerstate
                            '   one byte = input selected
                            '   one byte = monitor volume
                            '   one byte = player volume
                        Case 8
                            PlaylistNumber = (CInt(Filename(4)) << 8) + Filename(5)
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("Playlist:{0} PowerState:{1:x2} Input:{2:x3} MonitorVolume:{3:d} PlayerVolume:{4:d}", _
                                        playlistList.LookUp(PlaylistNumber), Filename(6), Filename(7), Filename(8), Filename(9))
                            AddRecord(table, 8, timestamp, tempstr)
                            '9 contains the PPF's current status at boot
                            '     one byte = powerstate
                            '     one byte = input selected
                            '     one byte = monitor volume
                            '     one byte = player volume
                            '     one byte = current resolution
                        Case 9
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("PowerState:{0:x2} Input:{1:x3} MonitorVolume:{2:d} PlayerVolume:{3:d} Resolution:{4:x2}", _
                                                     Filename(4), Filename(5), Filename(6), Filename(7), Filename(8))
                            AddRecord(table, 9, timestamp, tempstr)
                            '128 filename mapping - maps the 3 byte filename index to an ASCII filename
                        Case 128
                            Clipper = (CInt(tmp(0)) << 16) + (CInt(tmp(1)) << 8) + tmp(2)
                            tempstr = ConvertUtil.ByteArrayToStr(Filename)
                            filenameList.Add(tempstr, Clipper)
                            '129 playlist mapping  
                        Case 129
                            PlaylistNumber = (CInt(tmp(0)) << 8) + tmp(1)
                            tempstr = ConvertUtil.ByteArrayToStr(Filename)
                            playlistList.Add(tempstr, PlaylistNumber)
                            '255 Error Events 
                        Case 255
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("ErrorNumber {0:x2}{1:x2} ErrorStatus {2:x2}{3:x2}{4:x2}{5:x2}{6:x2}", Filename(4), Filename(5), Filename(6), Filename(7), Filename(8), Filename(9), Filename(10))
                            AddRecord(table, 255, timestamp, tempstr)
                            '10 Stream Detected 
                            '11 Stream Loss 
                        Case 10
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("Stream Detected")
                            AddRecord(table, 10, timestamp, tempstr)
                        Case 11
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("Stream Loss")
                            AddRecord(table, 11, timestamp, tempstr)
                        ' Unknown types still add a row with type -1, carrying the last timestamp
                        ' seen.
                        Case Else
                            AddRecord(table, -1, timestamp, "unkown record type")
                    End Select
                End If
            Catch ex As Exception
                ' Any exception ends parsing. Rows already added are kept, and the file is still
                ' closed below.
                success = False
                Exit Do
            End Try
        Loop While ret <> 0

        logfile.Close()
        Return success
    End Function

    ''' <summary>
    ''' Reads records the same way as ParseToDT, but rows go into dtable.Table through
    ''' AddRecordToTable. That routine keeps only messages with a FileName part, so only
    ''' content-started records (type 0) become rows. Mapping records still fill the lookup lists.
    ''' Returns False if the file cannot be opened or any record throws.
    ''' </summary>
    Public Function PLParseToDT(ByVal SourceFile As String, ByRef dtable As DTPlayerLog, ByVal PlayerID As String, ByVal PlayerName As String) As Boolean
        'variables used for reading the file
        Dim unknown(0) As Byte
        Dim logType(0) As Byte
        Dim Filename(255) As Byte
        Dim text As String

        Dim timestamp As Date
        Dim records As Integer
        Dim j As Integer
        Dim i As Integer
        Dim tempstr As String
        Dim ret As Integer
        Dim total As Integer
        Dim success As Boolean

        'file streams
        Dim logfile As System.IO.Stream = Nothing

        Dim tmp(2) As Byte
        Dim Clipper As Integer
        Dim PlaylistNumber As Integer

        'open file
        Try
            logfile = New System.IO.FileStream(SourceFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        Catch
            Return False
        End Try

        success = True
        'loop through the file and read in the records
        Do
            Try
                'read the type of record in
                ret = logfile.Read(logType, 0, 1)
                If ret > 0 Then

                    'if the record is not a filename mapping or
                    'a filename record then read the whole record
                    'else read the filename record 1 byte at a time
                    If logType(0) <> LOG_TYPE_FILENAME_MAPPING And _
                       logType(0) <> LOG_TYPE_PLAYLIST_MAPPING Then
                        ret = logfile.Read(unknown, 0, 1)
                        If ret <= 0 Then Exit Do
                        ret = logfile.Read(Filename, 0, unknown(0) - 1)
                    Else
                        If logType(0) = LOG_TYPE_STREAM_DETECT OrElse logType(0) = LOG_TYPE_STREAM_LOSS Then
                            ret = logfile.Read(Filename, 0, 4)
                            If ret < 4 Then Exit Do
                        Else
                            If logType(0) = LOG_TYPE_FILENAME_MAPPING Then
                                ret = logfile.Read(tmp, 0, 3)
                            Else
                                ret = logfile.Read(tmp, 0, 2)
                                If ret < 2 Then
                                    ret = 0
                                    Exit Do
                                End If
                            End If
                        End If
                        i = -1
                        Do
                            If i < Filename.Length - 1 Then i = i + 1
                            ret = logfile.Read(unknown, 0, 1)
                            If ret <= 0 Then Exit Do
                            Filename(i) = unknown(0)
                        Loop While Filename(i) <> 0
                    End If

                    Select Case logType(0)
                        '0 content started
                        '   four bytes = timestamp
                        '   three bytes = player filename number
                        '   two bytes = player playlist number
                        Case 0
                            timestamp = LogTimeToDateTime(Filename)

                            'filename number
                            Clipper = (CInt(Filename(4)) << 16) + (CInt(Filename(5)) << 8) + Filename(6)

                            'playlist
                            PlaylistNumber = (CInt(Filename(7)) << 8) + Filename(8)

                            'put this all together into a good record string
                            tempstr = String.Format("Playlist:{0} FileName:{1}", playlistList.LookUp(PlaylistNumber), filenameList.LookUp(Clipper))
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, tempstr)
                            '1 powerstate change 
                            '   one byte = power state
                        Case 1
                            tempstr = String.Format("PowerState {0:x2}", Filename(0))
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, tempstr)
                            '2 input changing 
                            '   one byte = input selected 
                        Case 2
                            tempstr = String.Format("InputSelected {0:x2}", Filename(0))

                            '3 volume changes 
                            '   one byte = player volume
                            '   one byte = monitor volume
                        Case 3
                            tempstr = String.Format("Current Volume Player {0:d} Monitor {1:d}", Filename(0), Filename(1))
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, tempstr)
                            '4 resolution changes 
                        Case 4
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("Resolution {0:d}", Filename(5))
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, tempstr)
                            '5 powerstate change with timestamp
                            'this record format is as follows
                            '   one byte = powerstate
                        Case 5
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("PowerState {0:x2}", Filename(4))
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, tempstr)
                            '6 input changing with timestamp
                            '   one byte = input selected
                        Case 6
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("OutputSelected {0:x2}", Filename(4))
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, tempstr)
                            '7 volume changes with timestamp
                            '   one byte = monitor volume
                            '   one byte = player volume
                        Case 7
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("Current Volume Player {0:d} Monitor {1:d}", Filename(5), Filename(4))
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, tempstr)
                            '8 contains the PPF's current status
                            '   two bytes = playlist number
                            '   one byte = powerstate
                            '   one byte = input selected
                            '   one byte = monitor volume
                            '   one byte = player volume
                        Case 8
                            PlaylistNumber = (CInt(Filename(4)) << 8) + Filename(5)
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("Playlist:{0} PowerState:{1:x2} Input:{2:x3} MonitorVolume:{3:d} PlayerVolume:{4:d}", _
                                        playlistList.LookUp(PlaylistNumber), Filename(6), Filename(7), Filename(8), Filename(9))
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, tempstr)
                            '9 contains the PPF's current status at boot
                            '     one byte = powerstate
                            '     one byte = input selected
                            '     one byte = monitor volume
                            '     one byte = player volume
                            '     one byte = current resolution
                        Case 9
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("PowerState:{0:x2} Input:{1:x3} MonitorVolume:{2:d} PlayerVolume:{3:d} Resolution:{4:x2}", _
                                                     Filename(4), Filename(5), Filename(6), Filename(7), Filename(8))
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, tempstr)
                            '128 filename mapping - maps the 3 byte filename index to an ASCII filename
                        Case 128
                            Clipper = (CInt(tmp(0)) << 16) + (CInt(tmp(1)) << 8) + tmp(2)
                            tempstr = ConvertUtil.ByteArrayToStr(Filename)
                            filenameList.Add(tempstr, Clipper)
                            '129 playlist mapping  
                        Case 129
                            PlaylistNumber = (CInt(tmp(0)) << 8) + tmp(1)
                            tempstr = ConvertUtil.ByteArrayToStr(Filename)
                            playlistList.Add(tempstr, PlaylistNumber)
                            '255 Error Events 
                        Case 255
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("ErrorNumber {0:x2}{1:x2} ErrorStatus {2:x2}{3:x2}{4:x2}{5:x2}{6:x2}", Filename(4), Filename(5), Filename(6), Filename(7), Filename(8), Filename(9), Filename(10))
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, tempstr)
                            '10 Stream Detected 
                            '11 Stream Loss 
                        Case 10
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("Stream Detected")
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, tempstr)
                        Case 11
                            timestamp = LogTimeToDateTime(Filename)
                            tempstr = String.Format("Stream Loss")
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, tempstr)
                        Case Else
                            AddRecordToTable(dtable, PlayerID, logType(0), timestamp, "unkown record type")
                    End Select
                End If
            Catch ex As Exception
                success = False
                Exit Do
            End Try
        Loop While ret <> 0

        logfile.Close()
        Return success
    End Function

    ''' <summary>
    ''' Returns the text after the first ':'-separated part that contains "FileName", or Nothing if
    ''' no part does. Example: "Playlist:Main FileName:clip.mpg" splits into "Playlist", "Main
    ''' FileName" and "clip.mpg", and "clip.mpg" is returned. A name holding ':' is cut at its first
    ''' colon.
    ''' </summary>
    Private Function StringParser(ByVal str As String) As String
        Dim sStrArray As String() = Nothing
        Dim temp As String = Nothing
        Dim sChar As Char = ":" 'delimter
        Dim iterator As Integer

        sStrArray = str.Split(sChar)
        For Each part As String In sStrArray
            If part.Contains("FileName") Then
                temp = sStrArray(iterator + 1)
                Exit For
            End If
            iterator = iterator + 1
        Next part

        Return temp
    End Function

    ''' <summary>
    ''' Fills columns 1 to 5 by position and leaves column 0 unset. A message without a FileName
    ''' part adds no row at all.
    ''' </summary>
    Private Sub AddRecordToTable(ByRef PlaylogTable As DTPlayerLog, ByVal PlayerID As String, ByVal LogType As Integer, ByVal tstamp As Date, ByVal msg As String)
        Dim dr As DataRow
        dr = PlaylogTable.Table.NewRow

        dr(1) = PlayerID
        dr(2) = LogType
        dr(3) = tstamp

        If StringParser(msg) Is Nothing Then
            Exit Sub
        Else
            dr(4) = StringParser(msg)
        End If
        Dim Timer As Date
        Timer = Now
        ' Column 5 holds the local time of the import, not the time of the event.
        dr(5) = Timer

        PlaylogTable.Table.Rows.Add(dr)
    End Sub

    ''' <summary>
    ''' Same decoding as TimeToString, but returns the local Date instead of text.
    ''' </summary>
    Private Function LogTimeToDateTime(ByVal arr() As Byte) As Date
        Dim a As Int64
        Dim b As Int64
        Dim c As Int64
        Dim d As Int64
        Dim j As Int64
        Dim t As Date
        Dim tl As Date

        a = arr(0)
        b = arr(1)
        c = arr(2)
        d = arr(3)

        j = (a << 24) + (b << 16) + (c << 8) + d
        t = New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        t = t.AddSeconds(Convert.ToDouble(j))
        tl = t.ToLocalTime()

        Return tl
    End Function

    Private Sub AddRecord(ByRef Dt As DataTable, ByVal type As Integer, ByVal tstamp As Date, ByVal msg As String)
        Dim dr As DataRow

        dr = Dt.NewRow
        ' Columns are addressed by name, so the table must define all four of them.
        dr("log_timestamp") = tstamp
        dr("log_type_integer") = type
        ' LogTypeToString returns "?" for every type.
        dr("log_type_string") = LogTypeToString(type)
        dr("log_message") = msg
        Dt.Rows.Add(dr)
    End Sub

    Private Function LogTypeToString(ByVal type As Integer)
        Return "?"
    End Function
End Class
