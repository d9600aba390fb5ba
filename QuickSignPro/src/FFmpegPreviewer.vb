' Runs an external executable, given by path, for two jobs: reading a video's properties from the
' text it writes to standard error, and saving a series of small JPEG stills. The properties are
' duration, bitrate, audio and video descriptions, and frame size. MakePreviews first calls
' getFileProperties, which runs the tool once with only an input file and parses that text, and
' each still is then one more run. Every run goes through runMplayerProcess, which reuses the
' single Process object and its StartInfo, so runs must not overlap. If the executable is missing,
' no process starts and all properties stay empty.
Imports System.Diagnostics
Imports System.IO
Imports System.Collections.Specialized
Imports System.Threading
Imports System.Text.RegularExpressions

Public Class FFmpegPreviewer
    ''' <summary>
    ''' Shared between runMplayerProcess and the OnRead callback: the buffer for the first stderr
    ''' chunk, the full text once read, and the event telling the waiting run that the text is
    ''' ready.
    ''' </summary>
    Private Class ProcessState
        Public Buffer() As Byte
        Public receivedData As String = ""

        Public mre As New ManualResetEvent(False)
    End Class

    Public Enum FileProps
        fp_duration_secs
        fp_width
        fp_height
        fp_bitrate
        fp_video_info
        fp_audio_info
    End Enum

    Private ReadOnly m_mPlayerProcess As Process

    Private mPlayerPath As String

    Private m_outputPathIsRelative As Boolean = True
    Private m_allProperties As New SortedList()

    Public Sub New(ByVal pathToFFmpeg As String)
        m_mPlayerProcess = New Process()

        ' check that the mplayer executable exists
        If (File.Exists(pathToFFmpeg) = False) Then
            ' An empty path leaves StartInfo.FileName unset, which runMplayerProcess checks before
            ' starting anything.
            mPlayerPath = ""
            Return
        Else
            mPlayerPath = pathToFFmpeg

            ' set process basic options
            m_mPlayerProcess.StartInfo.FileName = mPlayerPath
            ' Output paths in MakePreviews are made relative to this folder, the process working
            ' directory.
            m_mPlayerProcess.StartInfo.WorkingDirectory = Path.GetDirectoryName(mPlayerPath)

            m_mPlayerProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            m_mPlayerProcess.StartInfo.CreateNoWindow = True

            ' redirect standard input and output
            m_mPlayerProcess.StartInfo.RedirectStandardInput = False
            m_mPlayerProcess.StartInfo.RedirectStandardOutput = True
            ' stderr is the stream runMplayerProcess reads back as its result.
            m_mPlayerProcess.StartInfo.RedirectStandardError = True
            m_mPlayerProcess.StartInfo.UseShellExecute = False
        End If
    End Sub

    Public Function MakePreviews(ByVal frame_count As Integer, ByVal seek_percent As Integer, ByVal step_time As String, ByVal videoFile As String, ByVal OutDir As String) As Dictionary(Of FileProps, String)

        Dim allProps As Dictionary(Of FileProps, String) = getFileProperties(videoFile)
        Dim dur_sec As Integer

        ' A nonzero length counts as True. With no duration, nothing is rendered and the blank or
        ' partial properties are returned.
        If allProps(FileProps.fp_duration_secs).Length Then
            Dim dur_sec_double As Double = 0

            dur_sec_double = Convert.ToDouble(allProps(FileProps.fp_duration_secs))
            dur_sec = Convert.ToInt32(dur_sec_double)
        Else
            Return allProps
        End If

        Dim start_time As Integer
        ' The / operator yields a Double that is rounded back to Integer, e.g. 120 seconds at 25
        ' percent starts at 30.
        start_time = (dur_sec * seek_percent) / 100

        ' Height for a still 100 pixels wide; 66 is used when the frame size is unknown.
        Dim height_100 As Integer = 66

        If Not allProps(FileProps.fp_height).Length = 0 Then

            Dim h As Integer = 0
            Dim w As Integer = 0

            Integer.TryParse(allProps(FileProps.fp_height), h)
            Integer.TryParse(allProps(FileProps.fp_width), w)

            If (w > 0 AndAlso h > 0) Then
                ' Keeps the aspect ratio, then odd values are raised to even, e.g. 640x480 gives
                ' 75, then 76, and 1920x1080 gives 56.25, stored as 56.
                height_100 = (100 * h) / w

                If (height_100 Mod 2) Then
                    height_100 = height_100 + 1
                End If
            End If
        End If

        For ii As Integer = 0 To frame_count - 1
            ' Names run 00000001.jpg to 00000009.jpg, then 000000010.jpg, so from the tenth frame
            ' they grow longer.
            Dim tempFileName As String = String.Format("0000000{0}.jpg", ii + 1)
            Dim mPlayerExeDir As String = Path.GetDirectoryName(mPlayerPath)

            ' The output folder is expressed relative to the executable's folder, and identical
            ' folders give an empty path, replaced by "." below.
            Dim tempPath As String = relativePathTo(mPlayerExeDir, OutDir)

            If (tempPath.Length = 0) Then
                tempPath = "."
            End If

            Dim previewPath As String = Path.Combine(OutDir, tempFileName)

            If File.Exists(previewPath) Then
                Try
                    File.Delete(previewPath)
                Catch e As Exception
                    ' A preview file that cannot be deleted stops the loop, leaving the later
                    ' frames unrendered.
                    Return allProps
                End Try
            End If

            ' -ss before -i seeks within the input; -an drops audio, -vframes 1 writes a single
            ' frame, and -s sets the output size.
            Dim previewArgs As String = " -ss " & start_time
            previewArgs += " -i " + """" + videoFile + """"
            previewArgs += " -an"
            previewArgs += " -vframes 1"
            previewArgs += " -s 100x" & height_100

            previewArgs += " """ + tempPath + "/" & tempFileName & """"

            runMplayerProcess(previewArgs)

            ' step_time is text that VB converts to a number for this addition, so "5" moves each
            ' frame 5 seconds later, e.g. 30, 35, 40.
            start_time += step_time

        Next

        Return allProps
    End Function

    ''' <summary>
    ''' Signals the waiting run once stderr reaches end of stream, which happens when the
    ''' process closes it. The text starts with the chunk that BeginRead put in the buffer.
    ''' </summary>
    Private Sub OnRead(ByVal ar As IAsyncResult)
        Dim state As ProcessState = CType(ar.AsyncState, ProcessState)
        ' The byte count of the first chunk, 0 when stderr ended with nothing in it.
        Dim firstCount As Integer = m_mPlayerProcess.StandardError.BaseStream.EndRead(ar)

        state.receivedData = m_mPlayerProcess.StandardError.CurrentEncoding.GetString(state.Buffer, 0, firstCount) & m_mPlayerProcess.StandardError.ReadToEnd()

        state.mre.Set()

    End Sub

    Private Function runMplayerProcess(ByVal mPlayerArguments As String) As String
        Dim retval As String = ""
        ' The upper bound 2048 gives 2049 bytes, and BeginRead fills at most 2048 of them.
        Dim buffer(2048) As Byte
        Dim state As ProcessState

        ' only start a mplayer process if an mplayer process has been found
        If Not String.IsNullOrEmpty(m_mPlayerProcess.StartInfo.FileName) Then
            m_mPlayerProcess.StartInfo.Arguments = mPlayerArguments

            ' start the mPlayer process
            m_mPlayerProcess.Start()

            state = New ProcessState
            state.Buffer = buffer

            ' stderr is read asynchronously from the start so its text is gathered while the
            ' process runs; OnRead sets the event once ReadToEnd finishes.
            m_mPlayerProcess.StandardError.BaseStream.BeginRead(buffer, 0, 2048, AddressOf OnRead, state)

            ' wait for MPlayer to exit
            If Not m_mPlayerProcess.WaitForExit(5000) Then
                If Not m_mPlayerProcess.HasExited Then
                    m_mPlayerProcess.Kill()
                End If

            Else
                If state.mre.WaitOne(5000) Then
                    retval = state.receivedData
                End If
            End If

        End If

        Return retval
    End Function

    ''' <summary>
    ''' Matches leading components case-insensitively, e.g. C:\tools\ffmpeg to C:\tools\out\thumbs
    ''' gives ..\out\thumbs. Paths with different roots, or with no first component in common, come
    ''' back unchanged.
    ''' </summary>
    Public Function relativePathTo(ByVal fromDirectory As String, ByVal toPath As String) As String
        Dim isRooted As Boolean = False

        Dim isDifferentRoot As Boolean = False
        Dim commonDirs As Integer = -1

        If (fromDirectory Is Nothing) Then
            Throw New ArgumentNullException("fromDirectory")
        End If

        If toPath Is Nothing Then
            Throw New ArgumentNullException("toPath")
        End If

        isRooted = ((Path.IsPathRooted(fromDirectory) AndAlso Path.IsPathRooted(toPath)))

        If isRooted Then
            isDifferentRoot = (String.Compare(Path.GetPathRoot(fromDirectory), Path.GetPathRoot(toPath), True) <> 0)
            If isDifferentRoot Then
                m_outputPathIsRelative = False

                Return toPath
            End If
        End If


        Dim relativePath As New StringCollection()
        ' Only Path.DirectorySeparatorChar splits components, so a "/" inside either path stays
        ' part of a name.
        Dim fromDirs() As String = fromDirectory.Split(Path.DirectorySeparatorChar)
        Dim toDirs() As String = toPath.Split(Path.DirectorySeparatorChar)
        Dim length As Integer = Math.Min(fromDirs.Length, toDirs.Length)

        commonDirs = -1

        For i As Integer = 0 To length - 1
            If String.Compare(fromDirs(i), toDirs(i), True) <> 0 Then
                Exit For
            End If

            commonDirs = i
        Next

        If commonDirs = -1 Then
            m_outputPathIsRelative = False

            Return toPath
        End If

        ' add parent navigators
        For i As Integer = commonDirs + 1 To fromDirs.Length - 1
            ' Empty components, such as one left by a trailing separator, add no "..".
            If fromDirs(i).Length > 0 Then
                relativePath.Add("..")
            End If
        Next

        ' next, add directories in the "target" path
        For i As Integer = commonDirs + 1 To toDirs.Length - 1
            relativePath.Add(toDirs(i))
        Next

        ' create relative directory using the string collection 
        Dim sarray(relativePath.Count - 1) As String
        relativePath.CopyTo(sarray, 0)

        Return String.Join(Path.DirectorySeparatorChar.ToString(), sarray)
    End Function


    Public Function getFileProperties(ByVal filePath As String) As Dictionary(Of FileProps, String)

        Dim mplayerResult As String = ""

        ' Every key exists from the start, so MakePreviews can index any property without a
        ' missing-key error; values that are not parsed stay empty.
        Dim allProps As New Dictionary(Of FileProps, String)
        allProps.Add(FileProps.fp_audio_info, "")
        allProps.Add(FileProps.fp_bitrate, "")
        allProps.Add(FileProps.fp_duration_secs, "")
        allProps.Add(FileProps.fp_width, "")
        allProps.Add(FileProps.fp_height, "")
        allProps.Add(FileProps.fp_video_info, "")

        Dim srcFile As String = filePath
        mplayerResult = runMplayerProcess(String.Format("-i ""{0}""", srcFile))
        ' Empty when no process ran, the run timed out, or no stderr text arrived in time.
        If mplayerResult = "" Then
            Return allProps
        End If

        ' Video length
        Const DURATION_STRING As String = "Duration:"
        Dim durationIndex As Integer = mplayerResult.IndexOf(DURATION_STRING)
        Dim commaIndex As Integer

        If durationIndex <> -1 Then

            ' The duration is the text between "Duration:" and the next comma, e.g. "
            ' 00:01:35.52", which TimeSpan.Parse reads as 95.52 seconds and Math.Round makes 96. A
            ' parse failure leaves the value empty.
            commaIndex = mplayerResult.IndexOf(",", durationIndex)

            If commaIndex <> -1 Then

                durationIndex = durationIndex + DURATION_STRING.Length
                Dim lengthSubstring As String = mplayerResult.Substring(durationIndex, commaIndex - durationIndex)

                ' Convert the substring to a TimeSpan
                Try
                    Dim seconds As Integer = Math.Round(System.TimeSpan.Parse(lengthSubstring.Trim()).TotalSeconds)
                    allProps(FileProps.fp_duration_secs) = seconds.ToString()
                Catch ex As Exception
                End Try

            End If
        End If

        ' Bitrate
        Const BITRATE_STRING As String = "bitrate:"
        Dim bitrateIndex As Integer = mplayerResult.IndexOf(BITRATE_STRING)

        If bitrateIndex <> -1 Then

            ' Bitrate, audio and video values run from their label to the next carriage return, so
            ' output with bare line feeds leaves them empty. Only the first occurrence of each
            ' label is used.
            commaIndex = mplayerResult.IndexOf(vbCr, bitrateIndex)

            If commaIndex <> -1 Then
                bitrateIndex = bitrateIndex + BITRATE_STRING.Length
                Dim bitrateSubstring As String = mplayerResult.Substring(bitrateIndex, commaIndex - bitrateIndex)

                allProps(FileProps.fp_bitrate) = bitrateSubstring.Trim()
            End If
        End If

        ' Audio details
        Const AUDIO_STRING As String = "Audio:"
        Dim audioIndex As Integer = mplayerResult.IndexOf(AUDIO_STRING)

        If audioIndex <> -1 Then

            commaIndex = mplayerResult.IndexOf(vbCr, audioIndex)

            If commaIndex <> -1 Then
                audioIndex = audioIndex + AUDIO_STRING.Length
                Dim audioSubstring As String = mplayerResult.Substring(audioIndex, commaIndex - audioIndex)

                allProps(FileProps.fp_audio_info) = audioSubstring.Trim()

            End If
        End If

        ' Video details and size
        Const VIDEO_STRING As String = "Video:"

        Dim videoIndex As Integer = mplayerResult.IndexOf(VIDEO_STRING)

        If videoIndex <> -1 Then
            commaIndex = mplayerResult.IndexOf(vbCr, videoIndex)

            If commaIndex <> -1 Then
                videoIndex = videoIndex + VIDEO_STRING.Length
                Dim videoSubstring As String = mplayerResult.Substring(videoIndex, commaIndex - videoIndex)
                allProps(FileProps.fp_video_info) = videoSubstring.Trim()

                ' The size is searched only in the third comma-separated field, e.g. "h264,
                ' yuv420p, 640x480 [SAR 1:1]" gives width 640 and height 480. A size in any other
                ' field is not found.
                Dim data_array() As String = videoSubstring.Split(","c)
                Dim pattern As String
                Dim sizeMatch As Match
                If data_array.Length >= 3 Then

                    videoSubstring = data_array(2)
                    videoSubstring = videoSubstring.Trim()
                    pattern = "([0-9]*)x([0-9]*)"
                    sizeMatch = Regex.Match(videoSubstring, pattern)

                    If sizeMatch.Success AndAlso sizeMatch.Groups.Count > 2 Then
                        allProps(FileProps.fp_width) = sizeMatch.Groups(1).Value
                        allProps(FileProps.fp_height) = sizeMatch.Groups(2).Value

                    End If

                End If

            End If
        End If

        Return allProps
    End Function
End Class
