' Loads, creates and tracks the JPEG preview images shown for media items, keeping each decoded
' image in memory under its file name inside the preview directory. One shared instance must be
' set up with Initialize before any other call, because the dictionaries and the placeholder image
' are only created there. Video frames are written as numbered files by FFmpegPreviewer or
' MPlayerPreviewer. GeneratePreviews loads those frames into a temporary dictionary, and
' AssignTempPreview copies a chosen one to a unique pv-prefixed name in the main dictionary. Still
' images and supplied bitmaps are saved straight to unique names and registered through
' AddPreview, and Cleanup deletes pv-prefixed files that are no longer registered.
Imports System.Drawing
Imports System.IO

Public Class PreviewManager
    ''' <summary>
    ''' Registered previews, keyed by file name relative to PreviewDir. Cleanup keeps only the
    ''' pv*.jpg files whose names appear here, so a file that is never added is deleted on the next
    ''' Cleanup.
    ''' </summary>
    Private mPreviewList As Dictionary(Of String, PreviewImage)
    Private mNoPreviewImage As Bitmap = Nothing
    '‹ temp Dictionary
    Private mTempPreviewList As Dictionary(Of String, PreviewImage)
    Private mPreviewPath As String = ""
    Private mNoPreviewImagePath As String = ""
    'Singleton Instantiation
    Private Shared m_instance As PreviewManager
    ''' <summary>
    ''' Creates the shared instance on first use; the instance cannot be used until Initialize has
    ''' been called on it.
    ''' </summary>
    Public Shared Function Instance() As PreviewManager
        If m_instance Is Nothing Then
            m_instance = New PreviewManager()
        End If
        Return m_instance
    End Function
    '***************************************************************
    'MPlayerPath - path to MPlayer_SL engine used to generate video clip previews
    '***************************************************************
    Public Property MPlayerPath() As String
        Get
            Return mMPlayerPath
        End Get
        Set(ByVal Value As String)
            mMPlayerPath = Value
        End Set
    End Property
    '***************************************************************
    'FFmpegPath - path to FFmpegPreviewer used to generate MP4 previews
    '***************************************************************
    Public Property FFmpegPath() As String
        Get
            Return mFFmpegPath
        End Get
        Set(ByVal Value As String)
            mFFmpegPath = Value
        End Set
    End Property
    ''' <summary>
    ''' Calling this again replaces both dictionaries, dropping every registered and temporary
    ''' preview. It also resets MPlayerPath to the value passed, so set MPlayerPath only after this
    ''' call; FFmpegPath is not touched here.
    ''' </summary>
    Public Sub Initialize(ByVal previewDir As String, ByVal noPreviewImagePath As String, ByVal mplayer_path As String)

        mPreviewPath = previewDir
        mNoPreviewImagePath = noPreviewImagePath

        mPreviewList = New Dictionary(Of String, PreviewImage)
        mTempPreviewList = New Dictionary(Of String, PreviewImage)

        ' Set MPlayer_SL engine path
        mMPlayerPath = mplayer_path

        'create non-playlist image and add it to preview list
        Try
            ' If the placeholder file is missing or is not an image, mNoPreviewImage stays
            ' Nothing, and every lookup miss in GetPreview and GetTempPreview then returns
            ' Nothing.
            Dim bs As MemoryStream = FileToMemStream(noPreviewImagePath)
            mNoPreviewImage = New Bitmap(bs)
        Catch exception As Exception
        End Try
        If Not (IsNothing(mNoPreviewImage)) Then
            ' Registered under its bare file name, which is exactly what NoPreviewID returns, so
            ' GetPreview(NoPreviewID) finds it directly.
            AddDictionaryItem(System.IO.Path.GetFileName(mNoPreviewImagePath), mNoPreviewImage)
        End If
        mInitialized = True
    End Sub
    ''' <summary>
    ''' Protected, so other code obtains the object through Instance.
    ''' </summary>
    Protected Sub New()
    End Sub
    Public ReadOnly Property PreviewDir() As String
        Get
            Return mPreviewPath
        End Get
    End Property
    ''' <summary>
    ''' Key of the placeholder entry. The generating methods return it to signal failure, so an item
    ''' that stores it keeps resolving to the placeholder.
    ''' </summary>
    Public ReadOnly Property NoPreviewID() As String
        Get
            Return Path.GetFileName(mNoPreviewImagePath)
        End Get
    End Property
    Private Sub ClearDictionary()
        mPreviewList.Clear()
    End Sub
    ''' <summary>
    ''' Dictionary.Add throws ArgumentException when ID is already present. AddPreview's Try turns
    ''' that into a False result, while the other callers rely on the ID being new.
    ''' </summary>
    Private Sub AddDictionaryItem(ByVal ID As String, ByVal Img As Image)
        Dim PrevImg As New PreviewImage
        PrevImg.ID = ID
        PrevImg.Img = Img
        mPreviewList.Add(ID, PrevImg)
    End Sub
    Private Sub RemoveDictionaryItem(ByVal ID As String)
        If mPreviewList.ContainsKey(ID) Then
            mPreviewList.Remove(ID)
        End If
    End Sub
    Private Sub ClearTempDictionary()
        mTempPreviewList.Clear()
    End Sub
    Private Sub AddTempDictionaryItem(ByVal ID As String, ByVal Img As Image)
        Dim PrevImg As New PreviewImage
        PrevImg.ID = ID
        PrevImg.Img = Img
        mTempPreviewList.Add(ID, PrevImg)
    End Sub
    Private Sub RemoveTempDictionaryItem(ByVal ID As String)
        If mTempPreviewList.ContainsKey(ID) Then
            mTempPreviewList.Remove(ID)
        End If
    End Sub
    ''' <summary>
    ''' Expects a name relative to PreviewDir, not a full path. Returns False for an empty name, an
    ''' unreadable or non-image file, or an ID already registered; a Nothing name throws at the
    ''' Length check, before the Try.
    ''' </summary>
    Public Function AddPreview(ByVal previewID As String) As Boolean
        If previewID.Length = 0 Then Return False
        Try
            Dim PreviewPath As String = Path.Combine(mPreviewPath, previewID)

            ' On a read failure FileToMemStream returns an empty stream, and New Bitmap throws on
            ' it, which lands in the Catch below.
            Dim bs As MemoryStream = FileToMemStream(PreviewPath)
            Dim PrevImg As Image = New Bitmap(bs)
            AddDictionaryItem(previewID, PrevImg)
        Catch exception As Exception

            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Works like AddPreview but takes a full path and fills the temporary dictionary; a failure
    ''' returns False and adds nothing.
    ''' </summary>
    Private Function AddTempPreview(ByVal previewID As String, ByVal previewPath As String) As Boolean
        Try
            Dim bs As MemoryStream = FileToMemStream(previewPath)
            Dim PrevImg As Image = New Bitmap(bs)
            AddTempDictionaryItem(previewID, PrevImg)
        Catch exception As Exception
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Only unregisters the image. The file stays on disk until the next Cleanup, which then
    ''' deletes it because its name is no longer a key.
    ''' </summary>
    Public Sub DeletePreview(ByVal previewID As String)
        RemoveDictionaryItem(previewID)
    End Sub
    ''' <summary>
    ''' Unknown IDs fall back to the placeholder rather than raising, so the return value alone does
    ''' not show whether the preview was missing.
    ''' </summary>
    Public Function GetPreview(ByVal previewID As String) As Bitmap
        If mPreviewList.ContainsKey(previewID) Then
            Return mPreviewList(previewID).Img
        Else
            Return mNoPreviewImage
        End If
    End Function
    ''' <summary>
    ''' Returns bare file names, not paths, and matches only pv*.jpg, so the numbered 0000000?.jpg
    ''' working files are never included. A missing directory or a listing error gives an empty
    ''' list.
    ''' </summary>
    Private Function GetLocalPreviewList(ByVal previewDir) As List(Of String)
        Dim FileLst As New List(Of String)
        If Not (Directory.Exists(previewDir)) Then Return FileLst
        Try
            Dim di As New DirectoryInfo(previewDir)
            Dim files As FileInfo() = di.GetFiles("pv*.jpg")
            Dim fi As FileInfo
            For Each fi In files
                FileLst.Add(fi.Name)
            Next fi
        Catch exception As Exception
        End Try
        Return FileLst
    End Function

    Public Function GetTempPreview(ByVal filename As String) As Bitmap
        If mTempPreviewList.ContainsKey(filename) Then
            Return mTempPreviewList(filename).Img
        Else
            Return mNoPreviewImage
        End If
    End Function
    ''' <summary>
    ''' The key is one of the numbered names returned by GeneratePreviews. The file is copied, not
    ''' moved, so the copy survives when the next GeneratePreviews deletes the numbered files.
    ''' Returns the new pv name, or an empty string if the name is not in the temporary dictionary
    ''' or the copy fails; in the failure case the temporary entry is kept.
    ''' </summary>
    Public Function AssignTempPreview(ByVal filename As String) As String
        'move temp preview to previewlist

        If mTempPreviewList.ContainsKey(filename) Then
            ' move preview to previews folder
            Dim newUniqueFilename As String = GenerateUniquePreviewFileName()
            Dim newFilePath As String = Path.Combine(mPreviewPath, newUniqueFilename)
            Dim filepath As String = Path.Combine(mPreviewPath, filename)
            Try
                ' File.Copy without the overwrite flag throws if the target exists. The name from
                ' GenerateUniquePreviewFileName differs from every earlier name in this run, so
                ' the target is new.
                File.Copy(filepath, newFilePath)
            Catch exception As Exception
                Return ""
            End Try
            ' The image already decoded is moved between the dictionaries instead of being
            ' reloaded from the copied file.
            Dim PrevImg As Image = mTempPreviewList(filename).Img
            AddDictionaryItem(newUniqueFilename, PrevImg)
            mTempPreviewList.Remove(filename)
            Return newUniqueFilename
        End If
        Return ""

    End Function
    ''' <summary>
    ''' Reads the whole file into a MemoryStream and closes the file before returning, so a Bitmap
    ''' built from the result does not hold the file on disk open. Any failure gives an empty stream
    ''' instead of an exception.
    ''' </summary>
    Private Function FileToMemStream(ByVal SourceFile As String) As System.IO.MemoryStream
        Dim buffer(256) As Byte
        Try
            Dim fileStream As New System.IO.FileStream(SourceFile, _
                        IO.FileMode.Open, System.IO.FileAccess.Read)
            ' A VB array bound is the upper index, so this allocates Length + 1 bytes; only the
            ' first Length bytes are read and written.
            Dim byteData(fileStream.Length) As Byte
            fileStream.Read(byteData, 0, fileStream.Length)
            Dim memoryStream As New System.IO.MemoryStream(fileStream.Length)
            memoryStream.Write(byteData, 0, fileStream.Length)
            fileStream.Close()
            Return memoryStream
        Catch exception As Exception
            Return New MemoryStream(0)
        End Try
    End Function
    ''' <summary>
    ''' Runs the previewer on SourceFile with the start and step taken from table row PreviewSet,
    ''' loads the numbered frames into the temporary dictionary and returns their file names in
    ''' order. An empty list means the directory could not be created or no numbered file was found.
    ''' </summary>
    Public Function GeneratePreviews(ByVal SourceFile As String, ByVal PreviewSet As Integer) As List(Of String)
        Dim PrevList As New List(Of String)
        Dim pathPreviews As String = mPreviewPath
        'remove old temp images
        ClearTempDictionary()
        'check directory
        If Not (Directory.Exists(pathPreviews)) Then
            Try
                Directory.CreateDirectory(pathPreviews)
            Catch exception As Exception

                Return PrevList
            End Try
        End If
        Dim sourceFileName As String = SourceFile
        ' Numbered files from an earlier run are deleted first; otherwise the probe loop below
        ' would pick them up as if this run had produced them. Files that cannot be deleted are
        ' skipped silently.
        Dim oldFiles As String() = Directory.GetFiles(pathPreviews, "0000000?.jpg")
        For Each filepath As String In oldFiles
            Try
                File.Delete(filepath)
            Catch exception As Exception
            End Try
        Next filepath
        'generate previews
        Dim LenSecs As Double
        ' The returned count is not used; the frames are found instead by probing the numbered
        ' files on disk below.
        Dim cPreviews As Integer = GeneratePreviewImagesWithMP(sourceFileName, pathPreviews, "temp", PreviewSet, LenSecs)
        Dim Index As Integer = 1
        Dim filename As String
        ' Probes 00000001.jpg upward and stops at the first gap or after 00000009.jpg. For
        ' example, if files 1 to 5 exist, five names are returned and the check for 00000006.jpg
        ' ends the loop.
        Do
            filename = String.Format("0000000{0}.jpg", Index)
            Dim filepath As String = Path.Combine(pathPreviews, filename)
            If File.Exists(filepath) Then
                PrevList.Add(filename)
                ' The name is listed even if loading fails, and GetTempPreview then returns the
                ' placeholder for it.
                AddTempPreview(filename, filepath)
                Index += 1
            Else
                Exit Do
            End If
        Loop While Index <= 9
        Return PrevList
    End Function
    ''' <summary>
    ''' Ticks count 100 ns, so dividing by 100000 gives 10 ms steps, and a call that lands on or
    ''' before the step of the previous call moves past that step, so names do not repeat within a
    ''' run. Example: 2,600,000 ticks becomes 26, giving "pv1a.jpg". CLng
    ''' rounds rather than truncates. The "pv" prefix must stay in step with the "pv*.jpg" filter
    ''' that Cleanup uses.
    ''' </summary>
    Private Function GenerateUniquePreviewFileName() As String
        Dim NewName As String = ""
        Dim cDat As Date = Now
        Dim nDat As Long = cDat.Ticks
        Static lastStep As Long = 0
        nDat = CLng(nDat / 100000)
        If nDat <= lastStep Then nDat = lastStep + 1
        lastStep = nDat
        Dim NewHex As String = String.Format("{0:x}", nDat)
        NewName = "pv" & NewHex & ".jpg"
        Return NewName
    End Function
    ''' <summary>
    ''' Makes one frame at percent of the clip's length, copies it to a unique pv name, registers it
    ''' and returns that name. On success duration_in_seconds receives the length rounded to whole
    ''' seconds; otherwise it is left unchanged. Failures before the copy return NoPreviewID, while
    ''' a failed copy returns an empty string, so callers must handle both.
    ''' </summary>
    Public Function AutoGenerateOnePreview(ByVal sourceFileName As String, ByVal percent As Integer, ByRef duration_in_seconds As Integer) As String
        'get sourcefilename
        Dim pathPreviews As String = mPreviewPath
        Dim PrevList As New List(Of String)
        Dim LenSecs As Double
        LenSecs = 0.0
        If Not (Directory.Exists(pathPreviews)) Then
            Try
                Directory.CreateDirectory(pathPreviews)
            Catch exception As Exception
                Return NoPreviewID
            End Try

        End If
        Dim index As Integer = 0
        Dim NewName As String = GenerateUniquePreviewFileName()
        Try
            If IsMP4File(sourceFileName) AndAlso mFFmpegPath.Length <> 0 Then
                Dim moviefilePath As String = mFFmpegPath
                Dim f As New FFmpegPreviewer(moviefilePath)
                ' Here percent is passed to the previewer unchanged, whereas the MPlayer branch
                ' converts it to seconds first. A non-numeric duration makes Convert.ToInt32
                ' throw, which returns NoPreviewID.
                Dim props As Dictionary(Of FFmpegPreviewer.FileProps, String) = f.MakePreviews(1, percent, index, sourceFileName, pathPreviews)
                If props(FFmpegPreviewer.FileProps.fp_duration_secs).Length <> 0 Then
                    LenSecs = Convert.ToInt32(props(FFmpegPreviewer.FileProps.fp_duration_secs))
                Else
                    Return NoPreviewID
                End If
            Else
                Dim moviefilePath As String = mMPlayerPath
                Dim mp As New MPlayerPreviewer(moviefilePath)
                Dim properties As SortedList = mp.getFileProperties(sourceFileName)
                If properties.ContainsKey("length") Then
                    LenSecs = Convert.ToDouble(properties("length"))
                    Dim duration As Integer = Convert.ToInt32(LenSecs)

                    ' The product is divided as a Double and rounded to even when stored. For a
                    ' 125-second clip at 30 percent, 125 * 30 / 100 = 37.5, which becomes 38.
                    Dim previewSecs As Integer = duration * percent / 100
                    mp.MakePreviews(1, previewSecs, index, sourceFileName, pathPreviews)
                Else
                    Return NoPreviewID
                End If
            End If
        Catch exception As Exception
            Return NoPreviewID
        End Try
        ' The frame is taken from the fixed name 00000001.jpg. Copying it to the pv name keeps it
        ' clear of the numbered-file deletion in GeneratePreviews and lets Cleanup track it.
        Dim newFile As String = pathPreviews + "\" + NewName
        Dim previewFile As String = pathPreviews + "\" + "00000001.jpg"
        Try
            File.Copy(previewFile, newFile)
        Catch exception As Exception
            Return ""
        End Try
        duration_in_seconds = Convert.ToInt32(LenSecs)
        ' AddPreview's result is not checked, so the name is returned even if the copied file
        ' cannot be loaded.
        AddPreview(NewName)
        Return NewName
    End Function
    'private method
    'generates previews with mplayer based on the sourcefile and selected previewset
    Private Function GeneratePreviewImagesWithMP(ByVal sourceFile As String, ByVal outPath As String, ByVal filePrefix As String, ByVal previewSet As Integer, ByRef LenSeconds As Double) As Integer
        ' Row n holds the start second in column 0 and the step in column 1; rows 5 to 9 repeat
        ' rows 0 to 4.
        Dim intervals(,) As Integer = New Integer(10, 1) {}
        intervals(0, 0) = 0 'start at 0 seconds
        intervals(0, 1) = 2 'skip every 2 seconds
        intervals(1, 0) = 0 'start at 0 seconds
        intervals(1, 1) = 1 'skip every 1 second
        intervals(2, 0) = 4 'start at 4 seconds
        intervals(2, 1) = 3 'skip every 3 seconds
        intervals(3, 0) = 8
        intervals(3, 1) = 2
        intervals(4, 0) = 10
        intervals(4, 1) = 4
        intervals(5, 0) = 0 'start at 0 seconds
        intervals(5, 1) = 2 'skip every 2 seconds
        intervals(6, 0) = 0 'start at 0 seconds
        intervals(6, 1) = 1 'skip every 1 second
        intervals(7, 0) = 4 'start at 4 seconds
        intervals(7, 1) = 3 'skip every 3 seconds
        intervals(8, 0) = 8
        intervals(8, 1) = 2
        intervals(9, 0) = 10
        intervals(9, 1) = 4
        intervals(10, 0) = 0 'start at 0 seconds
        intervals(10, 1) = 2 'skip every 2 seconds
        ' Out-of-range sets fall back to row 9, which starts at 10 seconds with a step of 4. For
        ' example, previewSet 12 and previewSet -1 both use row 9.
        If (previewSet > 9 OrElse previewSet < 0) Then previewSet = 9
        Dim NumPreviews As Integer = 0


        Dim sourceFileName As String = sourceFile
        Dim pathPreviews As String = outPath

        'make previews
        If IsMP4File(sourceFileName) AndAlso mFFmpegPath.Length <> 0 Then
            Dim moviefilePath As String = mFFmpegPath
            Dim f As New FFmpegPreviewer(moviefilePath)
            Dim props As Dictionary(Of FFmpegPreviewer.FileProps, String) = f.MakePreviews(5, intervals(previewSet, 0), intervals(previewSet, 1), sourceFileName, pathPreviews)
            If props(FFmpegPreviewer.FileProps.fp_duration_secs).Length = 0 Then
                Return 0
            End If
        Else
            Dim moviefilePath As String = mMPlayerPath
            Dim mp As New MPlayerPreviewer(moviefilePath)
            mp.MakePreviews(5, intervals(previewSet, 0), intervals(previewSet, 1), sourceFileName, pathPreviews)
        End If

        Return NumPreviews
    End Function
    ''' <summary>
    ''' Deletes every pv*.jpg file in the preview directory whose name is not a key of the
    ''' registered dictionary. Files that cannot be deleted are left in place silently. Does nothing
    ''' while the preview path is empty, as it is before Initialize.
    ''' </summary>
    Public Sub Cleanup()
        If mPreviewPath.Length = 0 Then
            Return
        End If
        Dim oFileList As List(Of String) = GetLocalPreviewList(PreviewDir)
        For Each filename As String In oFileList
            If Not (mPreviewList.ContainsKey(filename)) Then
                Try
                    File.Delete(PreviewDir + "/" + filename)
                Catch exception As Exception
                End Try
            End If
        Next filename
    End Sub
    ' For still images, generate a thumbnail from an the external image and create a miniature it so that it can be used to uniquely
    ' identify the object in the playlist (in place of a video preview)
    Public Function GenerateImagePreview(ByVal sourceFileName As String) As String

        Dim outpath As String
        Dim NewName As String
        Dim pathPreviews As String = mPreviewPath
        'make previews
        Dim imageFilePath As String
        imageFilePath = sourceFileName


        Dim bmp As Bitmap = CreateThumbnail(sourceFileName, 80, 80)            ' Create a 80 x 80 thumbnail to represent the image in the preview directory 
        If bmp Is Nothing Then
            Return NoPreviewID
        End If

        If Not Directory.Exists(pathPreviews) Then
            Try
                Directory.CreateDirectory(pathPreviews)
            Catch exception As Exception
                Return NoPreviewID
            End Try
        End If

        Dim seamlessImageCount As Integer = 0
        NewName = GenerateUniquePreviewFileName()
        outpath = pathPreviews + "/" + NewName

        Try
            ' The thumbnail is disposed whether or not the save succeeds; AddPreview then decodes
            ' the registered copy again from the saved file.
            bmp.Save(outpath, System.Drawing.Imaging.ImageFormat.Jpeg)
        Catch exception As Exception
            bmp.Dispose()
            Return NoPreviewID
        End Try
        bmp.Dispose()

        AddPreview(NewName)
        Return NewName
    End Function
    ' Create a miniature of an image to represent an image in the playlist
    Private Function CreateThumbnail(ByVal lcFilename As String, ByVal lnWidth As Integer, ByVal lnHeight As Integer) As Bitmap
        Dim bmpOut As Bitmap = Nothing

        Try
            Dim loBMP As New Bitmap(lcFilename)
            Dim loFormat As System.Drawing.Imaging.ImageFormat = loBMP.RawFormat


            Dim lnRatio As Decimal
            Dim lnNewWidth As Integer = 0
            Dim lnNewHeight As Integer = 0

            'Don't allow enlarging for this routine.
            If loBMP.Width < lnWidth AndAlso loBMP.Height < lnHeight Then
                ' An image is returned unscaled only when it is smaller in both dimensions; a 60
                ' by 120 image still scales, to 40 by 80.
                Return loBMP
            End If

            'If the image is bigger the thumbnail ration is needed.
            If loBMP.Width > loBMP.Height Then
                lnRatio = CDec(lnWidth) / CDec(loBMP.Width)
                lnNewWidth = lnWidth
                Dim lnTemp As Decimal = loBMP.Height * lnRatio
                lnNewHeight = CInt(lnTemp)
            Else
                ' Square images take this branch too, so a 100 by 100 image becomes 80 by 80.
                lnRatio = CDec(lnHeight) / CDec(loBMP.Height)
                lnNewHeight = lnHeight
                Dim lnTemp As Decimal = loBMP.Width * lnRatio
                lnNewWidth = CInt(lnTemp)
            End If

            'Create the new bitmap
            bmpOut = New Bitmap(lnNewWidth, lnNewHeight)

            'Generate Graphics object (virtual canvas)
            Dim g As Graphics
            g = Graphics.FromImage(bmpOut)
            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            ' Filling with white first makes transparent areas of the source come out white, since
            ' the result is saved as JPEG.
            g.FillRectangle(Brushes.White, 0, 0, lnNewWidth, lnNewHeight)
            'Copy the old image to the new (resized)
            g.DrawImage(loBMP, 0, 0, lnNewWidth, lnNewHeight)
            g.Dispose()

            'Cleanup
            loBMP.Dispose()

        Catch exception As Exception
            Return Nothing
        End Try

        Return bmpOut
    End Function
    ''' <summary>
    ''' Returns True for every file name, so the FFmpeg branches run whenever FFmpegPath is
    ''' non-empty, and the MPlayer branches run only when it is empty.
    ''' </summary>
    Private Function IsMP4File(ByVal [file] As String) As Boolean
        'Check if file is mp4, we know it is
        Return True
    End Function
    ' Create a single preview in the Previews sub-directory, given a bitmap of the image. Used by Image zone to take image and create a scaled preview from it to
    ' use in the playlist to represent the Image zone.
    Public Function GeneratePreviewFromBitMap(ByVal bmp As Bitmap) As String

        ' Saves the given bitmap as JPEG under a unique pv name without scaling, registers it and
        ' returns the name. Returns NoPreviewID for a Nothing bitmap or on failure.
        Dim outpath As String
        Dim NewName As String
        Dim pathPreviews As String = mPreviewPath           ' path to Previews sub-directory
        If bmp Is Nothing Then
            Return NoPreviewID
        End If

        If Not Directory.Exists(pathPreviews) Then
            Try
                Directory.CreateDirectory(pathPreviews)
            Catch exception As Exception
                Return NoPreviewID
            End Try
        End If
        Dim seamlessImageCount As Integer = 0
        NewName = GenerateUniquePreviewFileName()
        outpath = pathPreviews + "/" + NewName

        ' thumb is the caller's bitmap itself, so the caller's object is disposed after the save
        ' attempt, whether or not it succeeds, and must not be used afterwards.
        Dim thumb As Bitmap = bmp
        ' save the image as JPEG
        Try
            thumb.Save(outpath, System.Drawing.Imaging.ImageFormat.Jpeg)
        Catch exception As Exception
            thumb.Dispose()
            Return NoPreviewID
        End Try
        thumb.Dispose()

        AddPreview(NewName)
        Return NewName
    End Function
    ''' <summary>
    ''' Scales the bitmap so its height becomes max_height, keeping the aspect ratio: a 300 by 200
    ''' source with max_height 100 uses scale 0.5 and gives 150 by 100. Returns a new bitmap and
    ''' leaves the source undisposed. A source height of zero makes the size conversion throw.
    ''' </summary>
    Public Shared Function SmartScaleImage(ByVal max_height As Integer, ByVal bm_source As Bitmap) As Bitmap
        Dim scale As Single
        scale = max_height / bm_source.Height
        Dim bm_dest As New Bitmap( _
            CInt(bm_source.Width * scale), _
            CInt(bm_source.Height * scale))
        Dim gr_dest As Graphics = Graphics.FromImage(bm_dest)
        gr_dest.DrawImage(bm_source, 0, 0, _
            bm_dest.Width + 1, _
            bm_dest.Height + 1)
        gr_dest.Dispose()
        Return bm_dest
    End Function
    ' Generate the preview from a pre-created bitmap, assigning a unique file name stored in the Previews sub-directory
    Public Function AddPreCreatedPreview(ByVal bmap As Bitmap) As String
        Dim outpath As String
        Dim NewName As String
        Dim pathPreviews As String = mPreviewPath
        If bmap Is Nothing Then
            Return NoPreviewID
        End If
        If Not Directory.Exists(pathPreviews) Then
            Try
                Directory.CreateDirectory(pathPreviews)
            Catch exception As Exception
                Return NoPreviewID
            End Try
        End If
        NewName = GenerateUniquePreviewFileName()
        outpath = pathPreviews + "/" + NewName
        Try
            bmap.Save(outpath, System.Drawing.Imaging.ImageFormat.Jpeg)
        Catch exception As Exception
            bmap.Dispose()
            Return NoPreviewID
        End Try
        bmap.Dispose()
        AddPreview(NewName)
        Return NewName
    End Function

    ''' <summary>
    ''' Nothing when the placeholder file failed to load in Initialize.
    ''' </summary>
    Public ReadOnly Property NoPreviewImage() As Bitmap
        Get
            Return mNoPreviewImage
        End Get
    End Property

    Private mInitialized As Boolean = False
    ''' <summary>
    ''' Both paths start as empty strings, so the Length checks on them never meet Nothing.
    ''' </summary>
    Private mMPlayerPath As String = ""
    Private mFFmpegPath As String = ""

    ''' <summary>
    ''' Pairs an image with its ID; the ID repeats the dictionary key the entry is stored under.
    ''' </summary>
    Private Class PreviewImage
        Public ID As String
        Public Img As Image
    End Class
End Class
