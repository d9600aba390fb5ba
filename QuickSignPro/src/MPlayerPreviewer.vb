Imports VB = Microsoft.VisualBasic
Imports Obj = System.Object
Imports Math = System.Math
Imports Xml = System.Xml
Imports Env = System.Environment
Imports Regex = System.Text.RegularExpressions.Regex
Imports RegexOptions = System.Text.RegularExpressions.RegexOptions
Imports IO = System.IO
Imports File = System.IO.File
Imports Path = System.IO.Path
Imports System.Collections.Specialized
Imports System.Text.RegularExpressions
Imports System.ComponentModel

Public Class MPlayerPreviewer
    ''' <summary>
    ''' One Process object is reused for every MPlayer run; each call sets Arguments again before
    ''' Start.
    ''' </summary>
    Private ReadOnly m_mPlayerProcess As Process ' the process we use to run MPlayer
    Private mPlayerPath As String

    Private m_outputPathIsRelative As Boolean = True
    Private m_allProperties As New SortedList

    'get the mPlayer file properties
    Private ReadOnly m_fileInfoArguments As String = "-vo null -ao null -frames 0 -identify -really-quiet"

    ''' <summary>
    ''' If the file does not exist, FileName is never set, so every later run skips starting MPlayer
    ''' and returns an empty string.
    ''' </summary>
    Sub New(ByVal pathToMPlayer As String)

        'Instantialize process and set default values for the process
        m_mPlayerProcess = New Process

        If Not File.Exists(pathToMPlayer) Then
            mPlayerPath = ""
        Else
            mPlayerPath = pathToMPlayer

            'we don't want to start any MPlayer subprocess in it's own window, capture output but redirect 
            m_mPlayerProcess.StartInfo.FileName = mPlayerPath
            ' MakePreviews builds the JPEG output folder relative to this same directory, so the
            ' two must stay in step.
            m_mPlayerProcess.StartInfo.WorkingDirectory = Path.GetDirectoryName(mPlayerPath)

            m_mPlayerProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            m_mPlayerProcess.StartInfo.CreateNoWindow = True

            m_mPlayerProcess.StartInfo.RedirectStandardInput = False
            m_mPlayerProcess.StartInfo.RedirectStandardOutput = True
            m_mPlayerProcess.StartInfo.RedirectStandardError = False

            ' Must stay False for standard output redirection to work.
            m_mPlayerProcess.StartInfo.UseShellExecute = False
        End If

    End Sub

    ''' <summary>
    ''' Writes frame_count JPEG frames into OutDir, starting seek_time seconds in and stepping
    ''' step_time between frames; returns MPlayer's standard output.
    ''' </summary>
    Public Function MakePreviews(ByVal frame_count As Integer, ByVal seek_time As Integer, ByVal step_time As String, ByVal videoFile As String, ByVal OutDir As String) As String

        Dim args = " -frames " & frame_count
        args += " -ss " & seek_time
        args += " -sstep " & step_time
        args += " -nosound -really-quiet -msglevel all=-1"

        Dim MplayerDirectory As String
        Dim relativeImageFolder As String

        If String.IsNullOrEmpty(mPlayerPath) Then Return ""
        MplayerDirectory = Path.GetDirectoryName(mPlayerPath)
        relativeImageFolder = relativePathTo(MplayerDirectory, OutDir)
        ' Identical directories give an empty relative path, and "." keeps the outdir option from
        ' being empty.
        If relativeImageFolder.Length = 0 Then relativeImageFolder = "."
        ' Quoted so folders with spaces stay one argument; the value is absolute when
        ' relativePathTo could not relate the paths.
        args += " -vo jpeg:outdir=" + Chr(34) + relativeImageFolder + Chr(34)
        args += " -zoom"
        args += " -vf dsize=100:65:2,scale=:::::::1 "
        args += Chr(34) & videoFile & Chr(34)

        Return runMplayerProcess(args)
    End Function

    Private Function runMplayerProcess(ByVal mPlayerArguments As String) As String
        Dim mPlayerOutput = ""

        If Not String.IsNullOrEmpty(m_mPlayerProcess.StartInfo.FileName) Then
            m_mPlayerProcess.StartInfo.Arguments = mPlayerArguments
            m_mPlayerProcess.Start()

            'Standard output is redirected, if the output is large we could have a deadlock when the output buffer gets filled
            'To prevent any issues I will start reading the output of the process before the WaitForExit.
            Dim outputReader = m_mPlayerProcess.StandardOutput.ReadToEndAsync()

            'Never wait longer than 10 seconds for the process to finish and exit safely
            If Not (m_mPlayerProcess.WaitForExit(10000)) Then
                ' Rechecked because MPlayer may exit between the timeout and Kill, and Kill throws
                ' on an exited process.
                If Not m_mPlayerProcess.HasExited Then
                    m_mPlayerProcess.Kill()
                End If
            End If
            mPlayerOutput = outputReader.Result
        End If

        Return mPlayerOutput

    End Function

    ''' <summary>
    ''' Returns toPath relative to fromDirectory, e.g. "C:\Tools\MPlayer" to "C:\Data\Frames" gives
    ''' "..\..\Data\Frames". Returns toPath unchanged when the roots differ or no first segment
    ''' matches.
    ''' </summary>
    Public Function relativePathTo(ByVal fromDirectory As String, ByVal toPath As String) As String

        If fromDirectory Is Nothing Then
            Throw New ArgumentNullException("fromDirectory")
        End If

        If toPath Is Nothing Then
            Throw New ArgumentNullException("toPath")
        End If

        Dim isRooted = (Path.IsPathRooted(fromDirectory) _
                        AndAlso Path.IsPathRooted(toPath))

        If isRooted Then
            ' Case-insensitive, so "c:\" and "C:\" count as the same root.
            Dim isDifferentRoot = (String.Compare(Path.GetPathRoot(fromDirectory), Path.GetPathRoot(toPath), True) <> 0)

            If isDifferentRoot Then
                m_outputPathIsRelative = False
                Return toPath
            End If
        End If

        Dim relativePath = New StringCollection()
        ' Only DirectorySeparatorChar splits; forward slashes stay inside segments. A trailing
        ' separator yields a final empty segment.
        Dim fromDirectories = fromDirectory.Split(Path.DirectorySeparatorChar)
        Dim toDirectories = toPath.Split(Path.DirectorySeparatorChar)

        Dim length As Integer = Math.Min(fromDirectories.Length, toDirectories.Length)
        Dim lastCommonRoot As Integer = -1

        ' find common root
        For x As Integer = 0 To length - 1
            If String.Compare(fromDirectories(x), toDirectories(x), True) <> 0 Then
                Exit For
            End If

            lastCommonRoot = x
        Next
        If lastCommonRoot = -1 Then
            m_outputPathIsRelative = False
            Return toPath
        End If

        ' add relative folders in from path
        For x As Integer = lastCommonRoot + 1 To fromDirectories.Length - 1
            ' Empty segments are skipped so a trailing separator on fromDirectory does not add an
            ' extra "..".
            If fromDirectories(x).Length > 0 Then
                relativePath.Add("..")
            End If
        Next

        ' add to folders to path
        For x As Integer = lastCommonRoot + 1 To toDirectories.Length - 1
            relativePath.Add(toDirectories(x))
        Next

        ' create relative path
        Dim relativeParts(relativePath.Count - 1) As String
        relativePath.CopyTo(relativeParts, 0)

        ' When both sides are the same directory no parts are added, so the result is an empty
        ' string.
        Return (String.Join(Path.DirectorySeparatorChar.ToString(), relativeParts))
    End Function

    ''' <summary>
    ''' Get a SortedList with all mPlayer properties for the Audio stream of the specified media file
    ''' </summary>
    ''' <param name="filePath">The path to the media file for which to get the mPlayer audio properties</param>
    ''' <returns>A SortedList with all mPlayer Audio properties</returns>
    ''' <remarks></remarks>
    Public Function getAudioProperties(ByVal filePath As String) As SortedList

        Dim audiProperties = New SortedList
        getProperties(filePath, "audio_", audiProperties)

        Return audiProperties
    End Function

    ''' <summary>
    ''' Get a SortedList with all mPlayer properties for the Video stream of the specified media file
    ''' </summary>
    ''' <param name="filePath">The path to the media file for which to get the mPlayer video properties</param>
    ''' <returns>A SortedList with all mPlayer Video properties</returns>
    ''' <remarks></remarks>
    Public Function getVideoProperties(ByVal filePath As String) As SortedList

        Dim videoProperties = New SortedList
        getProperties(filePath, "video_", videoProperties)

        Return videoProperties
    End Function

    ''' <summary>
    ''' Get a SortedList with all mPlayer properties for the file including the video and audio for the specified file
    ''' </summary>
    ''' <param name="filePath">The path to the media file for which to get the mPlayer file properties</param>
    ''' <returns>A SortedList with all mPlayer file properties</returns>
    ''' <remarks></remarks>
    Public Function getFileProperties(ByVal filePath As String) As SortedList
        Dim fileProperties = New SortedList
        getProperties(filePath, Nothing, fileProperties)

        Return fileProperties
    End Function

    ''' <summary>
    ''' Fill a SortedList with all mPlayer properties of the specified type for the specified file
    ''' </summary>
    ''' <param name="filePath">The path to the media file for which to get mPlayer file properties</param>
    ''' <remarks></remarks>
    Private Sub getProperties(ByVal filePath As String, ByVal propertiesFilter As String, ByRef properties As SortedList)

        ' Each call starts MPlayer again and rebuilds the whole property list.
        getAllProperties(filePath)

        Dim propertyName As String

        For Each propertyName In m_allProperties.Keys
            If (String.IsNullOrEmpty(propertiesFilter)) Then
                ' With no filter, only keys without a video_ or audio_ prefix are kept.
                If Not propertyName.StartsWith("video_") AndAlso Not propertyName.StartsWith("audio_") Then
                    If Not properties.ContainsKey(propertyName) Then
                        properties.Add(propertyName, m_allProperties.Item(propertyName))
                    End If
                End If
            Else
                If propertyName.StartsWith(propertiesFilter) Then
                    ' Replace strips every occurrence of the filter, e.g. "video_width" becomes
                    ' "width"; if stripped keys collide the first value wins.
                    If Not properties.ContainsKey(propertyName.Replace(propertiesFilter, "")) Then
                        properties.Add(propertyName.Replace(propertiesFilter, ""), m_allProperties.Item(propertyName))
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Read all mPlayer properties for the file including the video and audio for the specified file
    ''' </summary>
    ''' <param name="filePath">The path to the media file for which to get the mPlayer file properties</param>
    Private Sub getAllProperties(ByVal filePath As String)

        Dim idProperty As String()
        Dim fileProperties As String()
        Dim inputFile As String
        Dim currentProperty As String

        idProperty = Nothing
        fileProperties = Nothing
        currentProperty = ""

        ' Replaced on every run so keys from an earlier file never remain.
        m_allProperties = New SortedList

        inputFile = filePath

        'Get the output of MPlayer into a single string
        currentProperty = runMplayerProcess(String.Format("{0} ""{1}""", m_fileInfoArguments, inputFile))

        ' Empty output, as when MPlayer is missing, leaves the list empty.
        If Not currentProperty = "" Then

            fileProperties = currentProperty.Split({Env.NewLine}, StringSplitOptions.RemoveEmptyEntries)

            'Get individual rows from mPlayer output and loop through each line
            For Each fileProperty In fileProperties
                If (fileProperty.ToLower().StartsWith("id")) Then
                    ' The whole line is lowercased, so keys and values both are; e.g.
                    ' "ID_VIDEO_WIDTH=640" gives key "video_width" and value "640".
                    idProperty = fileProperty.ToLower().Replace("id_", "").Split("=".ToCharArray())
                    ' Duplicate keys keep the first value seen.
                    If Not m_allProperties.ContainsKey(idProperty(0)) Then
                        m_allProperties.Add(idProperty(0), idProperty(1))
                    End If
                End If
            Next
        End If
    End Sub

End Class
