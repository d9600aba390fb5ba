' Moves layouts between the template table and zip packages. Export reads a layout's main and base
' canvas XML from a template row and replaces every external file reference with an index into one
' shared image list. It then copies those images under unique short names into a temp folder,
' writes tdata.xml, tbase.xml and ex.xml beside them, and zips the folder. Import reverses this:
' it unzips into the same temp folder, checks each listed image, copies it into an import folder
' and registers it in the images table. It then turns the indexes back into paths and hands on a
' new template row. Both directions clear and reuse the one temp folder, so each run starts by
' removing what an earlier one left.
Imports System.IO
Imports EvlaLia.FileUtils
Imports EvlaLia


''' <summary>
''' All members are Shared; the only state carried between calls is what sits on disk in the temp
''' and import folders and in the data tables.
''' </summary>
Public Class LayoutImportExport

    ''' <summary>
    ''' Works like PerformImport, except the dialog opens in the Samples folder under the
    ''' application's startup folder; cancelling returns False with the cancel message.
    ''' </summary>
    Public Shared Function PerformImportSample(ByVal dm As DataManagerQS, ByRef errmsg As String) As Boolean

        Dim ofile As New OpenFileDialog
        ofile.Filter = "Zipped Layout | *.zip"
        ofile.Multiselect = False
        ofile.InitialDirectory = Application.StartupPath + "/Samples"
        If ofile.ShowDialog <> Windows.Forms.DialogResult.OK Then
            errmsg = "import canceled"
            Return False
        End If

        Dim ImportFile As String = ofile.FileName
        Return PerformImportFromFile(ImportFile, dm, errmsg)

    End Function

    ''' <summary>
    ''' The result and errmsg come straight from PerformImportFromFile, or False with the cancel
    ''' message if no file is chosen.
    ''' </summary>
    Public Shared Function PerformImport(ByVal dm As DataManagerQS, ByRef errmsg As String) As Boolean

        Dim ofile As New OpenFileDialog
        ofile.Filter = "Zipped Layout | *.zip"
        ofile.Multiselect = False
        If ofile.ShowDialog <> Windows.Forms.DialogResult.OK Then
            errmsg = "import canceled"
            Return False
        End If

        Dim ImportFile As String = ofile.FileName
        Return PerformImportFromFile(ImportFile, dm, errmsg)

    End Function


    ''' <summary>
    ''' Order matters: the temp folder is emptied before extraction so xml and image files from an
    ''' earlier run are not read as part of this package. Images are copied and registered before
    ''' the refs are rewritten, because the rewrite uses the final paths stored in FileList. Both
    ''' canvases are serialized only after all refs are updated. Any failure returns False with
    ''' errmsg set; files copied and rows added by earlier loop passes stay.
    ''' </summary>
    Private Shared Function PerformImportFromFile(ByVal filename As String, ByVal dm As DataManagerQS, ByRef errmsg As String) As Boolean

        Dim ImportFile As String = filename
        Dim fname As String = "qs400ex"
        Dim TempDir As String = System.IO.Path.GetTempPath
        ' GetTempPath ends with a separator, so plain concatenation gives a folder directly inside
        ' it; PerformExport builds the same path.
        Dim ImportTempDir As String = TempDir + fname

        'check if the temp dir is there, if not create it, if it's there erase all files from it
        If Not (System.IO.Directory.Exists(ImportTempDir)) Then
            Try
                System.IO.Directory.CreateDirectory(ImportTempDir)
            Catch ex As Exception
                errmsg = "Unable to create " + ImportTempDir
                Return False
            End Try
        Else
            ' An existing folder is only emptied, not recreated, and the result of the clearing is
            ' ignored.
            DeleteAllSubDirsAndFiles(ImportTempDir)
        End If

        'extract files to temp dir
        Dim fz As New ICSharpCode.SharpZipLib.Zip.FastZip
        Try
            fz.ExtractZip(ImportFile, ImportTempDir, "")
        Catch ex As Exception
            errmsg = "failed to extract files"
            Return False
        End Try

        'read xml files from temp dir
        Dim xmldatafile As String = ImportTempDir + "\tdata.xml"
        Dim xmlbasefile As String = ImportTempDir + "\tbase.xml"
        Dim xmlexfile As String = ImportTempDir + "\ex.xml"

        Dim xmldata As String = ""
        Dim xmlbase As String = ""
        Dim xmlex As String = ""
        Dim lc As LayoutCanvas = Nothing
        Dim baselc As LayoutCanvas = Nothing
        Dim elc As ExportedLayout = Nothing

        xmldata = EvlaLia.FileUtils.FileToString(xmldatafile, "")
        lc = EvlaLia.LayoutCanvas.DeSerialize(xmldata)
        ' An empty text or a Nothing canvas both stop the import with the same message.
        If xmldata.Length = 0 OrElse IsNothing(lc) Then
            errmsg = "Unable to read layout data"
            Return False
        End If

        xmlbase = EvlaLia.FileUtils.FileToString(xmlbasefile, "")
        baselc = EvlaLia.LayoutCanvas.DeSerialize(xmlbase)
        If xmlbase.Length = 0 OrElse IsNothing(baselc) Then
            errmsg = "Unable to read base layout data"
            Return False
        End If

        xmlex = EvlaLia.FileUtils.FileToString(xmlexfile, "")
        elc = ExportedLayout.DeSerialize(xmlex)
        ' Unlike the two canvases, only a Nothing result is checked here.
        If IsNothing(elc) Then
            errmsg = "Failed to read expored layout data"
            Return False
        End If

        'if files list is not empty import images
        Dim ImportImagesDir As String = Path.GetDirectoryName(Application.UserAppDataPath) + "/import"
        ' With an empty FileList no folder is created and no image is touched; the ref loops below
        ' still run, but no index is in range, so every ref keeps its text.
        If elc.FileList.Count <> 0 Then

            If Not (System.IO.Directory.Exists(ImportImagesDir)) Then
                Try
                    System.IO.Directory.CreateDirectory(ImportImagesDir)
                Catch ex As Exception
                    errmsg = "Unable to create " + ImportImagesDir
                    Return False
                End Try
            End If

            Dim FullFileNameMap As New Dictionary(Of String, String)
            'move image files to import dir
            Dim i As Integer
            For i = 0 To elc.FileList.Count - 1
                Dim fn As String = elc.FileList.Item(i)
                ' Entries come from the package, so each must be a bare file name; an entry such
                ' as ..\a.png or an empty one ends the import before anything is copied for it.
                If Not IsPlainFileName(fn) Then
                    errmsg = "Invalid image file name in package: " & fn
                    Return False
                End If
                Dim importedDest As String = ImportImagesDir + "/" + fn
                Dim importedSource As String = ImportTempDir + "/" + fn
                Dim finalDest As String = ""
                ' CopyImportedFile sets finalDest to the path it actually used, which carries a
                ' suffix when a different file already holds that name; its own errmsg is replaced
                ' by this one on failure.
                If Not (CopyImportedFile(importedSource, importedDest, finalDest, errmsg) = True) Then
                    errmsg = "Failed to copy imported image:" & importedDest
                    Return False
                End If

                'check if file is in db, if not add it
                If Not (AddFileToDB(finalDest, fn) = True) Then
                    errmsg = "Failed to add " & fn & " to DB"
                    Return False
                End If

                'update file full name
                elc.FileList.Item(i) = fn
            Next
        End If

        'update external items refs in base layout
        'replace ordinal pointers in base layout with actual file names
        Dim exds As List(Of ExternalFileRef) = baselc.GetExternalRefs()
        For Each exr As ExternalFileRef In exds
            Dim idx As Integer = -1
            If Integer.TryParse(exr.FileName, idx) Then
                If (idx >= 0 And idx < elc.FileList.Count) Then
                    exr.FileName = elc.FileList.Item(idx)
                    baselc.SetExternalRef(exr)
                End If
            End If
        Next

        For Each zn As EvlaLia.LayoutZone In baselc.LayoutZones

            'replace external refs in zones
            If Not IsNothing(zn.GetType.GetInterface("IExternalReferences")) Then
                Dim izn As IExternalReferences = zn

                exds = izn.GetExternalRefs
                For Each exr As ExternalFileRef In exds
                    Dim idx As Integer = -1
                    If Integer.TryParse(exr.FileName, idx) Then
                        If (idx >= 0 And idx < elc.FileList.Count) Then
                            exr.FileName = elc.FileList.Item(idx)
                            izn.SetExternalRef(exr)
                        End If
                    End If
                Next
            End If
        Next

        'update external items refs in main layout
        exds = lc.GetExternalRefs()
        For Each exr As ExternalFileRef In exds
            Dim idx As Integer = -1
            If Integer.TryParse(exr.FileName, idx) Then
                If (idx >= 0 And idx < elc.FileList.Count) Then
                    exr.FileName = elc.FileList.Item(idx)
                    lc.SetExternalRef(exr)
                End If
            End If
        Next

        For Each zn As EvlaLia.LayoutZone In lc.LayoutZones

            'replace external refs in zones
            If Not IsNothing(zn.GetType.GetInterface("IExternalReferences")) Then
                Dim izn As IExternalReferences = zn

                exds = izn.GetExternalRefs
                For Each exr As ExternalFileRef In exds
                    Dim idx As Integer = -1
                    If Integer.TryParse(exr.FileName, idx) Then
                        If (idx >= 0 And idx < elc.FileList.Count) Then
                            exr.FileName = elc.FileList.Item(idx)
                            izn.SetExternalRef(exr)
                        End If
                    End If
                Next
            End If
        Next

        ' Columns are filled by position: 0 name, 1 description, 2 main canvas XML, 3 base canvas
        ' XML, the same positions PerformExport reads.
        Dim mydr As DataRow
        ' NewRow only builds a row with the table's schema; the row is not added to the table
        ' here.
        mydr = dm.DataTableTemplateInfo.Table.NewRow
        mydr.Item(0) = elc.LayoutName
        mydr.Item(1) = elc.Description
        mydr.Item(2) = lc.Serialize
        mydr.Item(3) = baselc.Serialize

        ' The finished row goes to Main.TemplateCopyRow, which decides how and under which name it
        ' is stored.
        Main.TemplateCopyRow(mydr)

        Return True

    End Function

    ''' <summary>
    ''' Accepts only a single file name with no folder part. Null or empty input, any invalid
    ''' file-name character (both slash kinds included), a name of only spaces and dots such as
    ''' "..", or anything GetFileName would shorten all give False.
    ''' </summary>
    Private Shared Function IsPlainFileName(ByVal fn As String) As Boolean
        If String.IsNullOrEmpty(fn) Then Return False
        If fn.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) >= 0 Then Return False
        If fn.Trim(" "c, "."c).Length = 0 Then Return False
        Return String.Equals(System.IO.Path.GetFileName(fn), fn, StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' Files matching the xml, jpg, png and zip patterns are deleted, then every subfolder is
    ''' removed with its contents; other files in the folder itself stay. The length check skips the
    ''' file deletes for paths of three characters or fewer, such as C:\. Any error ends the
    ''' subfolder loop silently, and the result is always True.
    ''' </summary>
    Private Shared Function DeleteAllSubDirsAndFiles(ByVal topDir As String) As Boolean
        Dim retVal As Boolean = True

        If topDir.Length > 3 Then
            DirectoryDelete(topDir, "*.xml")
            DirectoryDelete(topDir, "*.jpg")
            DirectoryDelete(topDir, "*.png")
            DirectoryDelete(topDir, "*.zip")
        End If

        Try
            Dim d As String
            For Each d In System.IO.Directory.GetDirectories(topDir)
                System.IO.Directory.Delete(d, True)
            Next
        Catch ex As Exception
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Does not recurse into subfolders. If the folder can't be listed it returns at once; a file
    ''' that can't be deleted is skipped and the rest are still deleted.
    ''' </summary>
    Public Shared Sub DirectoryDelete(ByVal DestPath As String, ByVal wildcard As String)
        Dim sFile As String
        Dim myFiles() As String
        Dim e As Exception

        Try
            myFiles = System.IO.Directory.GetFiles(DestPath, wildcard)
        Catch e
            Return
        End Try

        For Each sFile In myFiles
            Try
                System.IO.File.Delete(sFile)
            Catch ex As Exception
            End Try
        Next sFile
    End Sub

    ''' <summary>
    ''' Returns True when the row was saved or the user declined to overwrite. It returns False only
    ''' when the database write failed, after the change was rejected and the new preview removed.
    ''' bAlwaysOverwrite skips the question when a row already has this path.
    ''' </summary>
    Private Shared Function AddImageItem(ByVal filepath As String, ByVal bAlwaysOverwrite As Boolean) As Boolean

        Dim dtimg As DTImages = Main.DataManager.DataTableImages
        Dim bOverwrite As Boolean = False
        Dim sFilter As String

        Dim MyPreviewManager As PreviewManager = PreviewManager.Instance
        ' Single quotes are doubled so the path survives inside the Select expression:
        ' C:\img\it's.png becomes 'C:\img\it''s.png'.
        sFilter = DTMedia.cIndex.file_path.ToString + "='" + Replace(filepath, "'", "''") + "'"

        Dim shortfilename As String = System.IO.Path.GetFileName(filepath)

        Dim mydr() As DataRow = dtimg.Table.Select(sFilter)
        If mydr.Length <> 0 Then
            If bAlwaysOverwrite Then
                bOverwrite = True
            Else
                Dim message As String = "File " + shortfilename + " is already in table. Overwrite?"
                DialogAskOverwrite.tbMessage.Text = message
                DialogAskOverwrite.ShowDialog(Main)

                ' Only Yes and YesToAll overwrite. No, NoToall and any other result return True
                ' without touching the table, so a declined overwrite counts as success for the
                ' caller. This method keeps no record of the To-all choices.
                Select Case DialogAskOverwrite.Result
                    Case DialogAskOverwrite.CustomResult.No
                        Return True
                    Case DialogAskOverwrite.CustomResult.Yes
                        bOverwrite = True
                    Case DialogAskOverwrite.CustomResult.NoToall
                        Return True
                    Case DialogAskOverwrite.CustomResult.YesToAll
                        bOverwrite = True
                    Case Else
                        Return True
                End Select
            End If
        End If

        Dim imgcount As Integer = 0

        ' The preview is made before the insert or update so it can go into column 11; if the save
        ' fails it is deleted at the end.
        Dim previewimg As String = MyPreviewManager.GenerateImagePreview(filepath)
        Dim skiprow As Boolean = False

        If Not bOverwrite Then

            ' Columns 0, 1, 5, 9 and 11 get the short name, full path, size in bytes, formatted
            ' size and preview name.
            Dim dr As DataRow = dtimg.Table.NewRow
            dr.Item(0) = shortfilename
            dr.Item(1) = filepath
            Dim fsize As Long = GetFileSize(filepath)
            dr.Item(5) = fsize
            dr.Item(9) = Utilities.FormatBigNumber(fsize)
            dr.Item(11) = previewimg

            dtimg.Table.Rows.Add(dr)
            Dim errmsg As String = ""
            If Not (dtimg.ApplyChangesToDB(errmsg)) Then
                CodeProject.Dialog.MsgBox.Show(Main, "database error! " & errmsg, "")
                ' RejectChanges undoes every pending change in the table, the added row included,
                ' so the table again matches the database.
                dtimg.Table.RejectChanges()
                skiprow = True
            End If
        Else
            'overwrite
            Dim dr As DataRow = mydr(0)
            dr.Item(0) = shortfilename
            dr.Item(1) = filepath
            Dim fsize As Long = GetFileSize(filepath)
            dr.Item(5) = fsize
            dr.Item(9) = Utilities.FormatBigNumber(fsize)
            ' The old preview name is kept so it is deleted only after the update succeeds; on
            ' failure the row still uses it.
            Dim oldPreview As String = dr.Item(11)
            dr.Item(11) = previewimg
            Dim errmsg As String = ""
            If Not (dtimg.ApplyChangesToDB(errmsg)) Then
                CodeProject.Dialog.MsgBox.Show(Main, "database error! " & errmsg, "")
                dtimg.Table.RejectChanges()
                skiprow = True
            Else
                MyPreviewManager.DeletePreview(oldPreview)
            End If
        End If

        If skiprow Then
            MyPreviewManager.DeletePreview(previewimg)
        End If
        Return Not skiprow

    End Function

    ''' <summary>
    ''' FileInfo.Length throws if the file does not exist, and nothing here catches it.
    ''' </summary>
    Private Shared Function GetFileSize(ByVal MyFilePath As String) As Long
        Dim MyFileInfo As FileInfo
        Dim MySize As Long

        ' Create new FileInfo object and assign it to our
        ' FileInfo variable.
        MyFileInfo = New System.IO.FileInfo(MyFilePath)
        ' Get the file size.
        MySize = MyFileInfo.Length

        ' Clean up.
        MyFileInfo = Nothing
        Return (MySize)
    End Function

#Region "export"


    ''' <summary>
    ''' Refs in both canvases are replaced by indexes into imageFiles, a list built in first-seen
    ''' order: base canvas refs, base zones, main canvas refs, main zones. The same path always gets
    ''' the same index, so an image used in both canvases is copied once. The zip is written only
    ''' after every file is in the temp folder.
    ''' </summary>
    Public Shared Function PerformExport(ByVal dm As DataManagerQS, ByVal layoutname As String, ByRef errmsg As String) As Boolean
        Dim exportName As String = layoutname + ".zip"

        ' Rows.Find searches the table's primary key, so layoutname must match a key value
        ' exactly.
        Dim dr As DataRow = dm.DataTableTemplateInfo.Table.Rows.Find(layoutname)
        If IsNothing(dr) Then
            errmsg = "layout not found"
            Return False
        End If

        Dim sf As New SaveFileDialog
        sf.FileName = exportName
        sf.Filter = "Zip file | *.zip"
        sf.OverwritePrompt = True

        If sf.ShowDialog <> Windows.Forms.DialogResult.OK Then
            errmsg = "operation canceled"
            Return False
        End If

        ' This is the same temp folder import uses; clearing it keeps xml, image and zip files of
        ' an earlier package out of this one.
        Dim fname As String = "qs400ex"
        Dim TempDir As String = System.IO.Path.GetTempPath
        Dim ImportTempDir As String = TempDir + fname

        'check if the temp dir is there, if not create it, if it's there erase all files from it
        If Not (System.IO.Directory.Exists(ImportTempDir)) Then
            Try
                System.IO.Directory.CreateDirectory(ImportTempDir)
            Catch ex As Exception
                errmsg = "Unable to create " + ImportTempDir
                Return False
            End Try
        Else
            DeleteAllSubDirsAndFiles(ImportTempDir)
        End If

        Dim imageFiles As New List(Of String)

        ' Column 3 holds the base canvas XML and column 2 the main one; import writes them back to
        ' the same columns.
        Dim xml As String = dr.Item(3)
        Dim baselc As LayoutCanvas = LayoutCanvas.DeSerialize(xml)

        If IsNothing(baselc) Then
            errmsg = "Unable to read base layout from database"
            Return False
        End If

        Dim exds As List(Of ExternalFileRef) = baselc.GetExternalRefs()
        ' For example, refs to C:\a.png, C:\b.png, C:\a.png become "0", "1", "0", and imageFiles
        ' ends as C:\a.png, C:\b.png.
        For Each exr As ExternalFileRef In exds
            Dim idx As Integer = -1
            If imageFiles.Contains(exr.FileName) Then
                idx = imageFiles.IndexOf(exr.FileName)
            Else
                imageFiles.Add(exr.FileName)
                idx = imageFiles.Count - 1
            End If

            ' A new ref with the same Name and the index text as its FileName is set on the
            ' canvas; import parses this text back with Integer.TryParse.
            baselc.SetExternalRef(New ExternalFileRef(exr.Name, idx.ToString))
        Next

        For Each zn As EvlaLia.LayoutZone In baselc.LayoutZones

            'replace external refs in zones
            If Not IsNothing(zn.GetType.GetInterface("IExternalReferences")) Then
                Dim izn As IExternalReferences = zn

                exds = izn.GetExternalRefs
                For Each exr As ExternalFileRef In exds
                    Dim idx As Integer = -1
                    If imageFiles.Contains(exr.FileName) Then
                        idx = imageFiles.IndexOf(exr.FileName)
                    Else
                        imageFiles.Add(exr.FileName)
                        idx = imageFiles.Count - 1
                    End If

                    izn.SetExternalRef(New ExternalFileRef(exr.Name, idx.ToString))
                Next
            End If

        Next

        ' Serialized only after all base refs are numbered, so tbase.xml holds indexes and no
        ' paths.
        xml = baselc.Serialize()

        Dim layoutfile As String = ImportTempDir + "\tbase.xml"

        If Not EvlaLia.FileUtils.StringToFile(xml, layoutfile, "") Then
            errmsg = "Unable to copy layout base to " & ImportTempDir
            Return False
        End If


        xml = dr.Item(2)
        Dim lc As LayoutCanvas = LayoutCanvas.DeSerialize(xml)

        If IsNothing(lc) Then
            errmsg = "Unable to read layout from database"
            Return False
        End If

        ' imageFiles is not reset, so main-canvas indexes continue from the base ones, matching
        ' the single FileList import uses for both.
        exds = lc.GetExternalRefs()
        For Each exr As ExternalFileRef In exds
            Dim idx As Integer = -1
            If imageFiles.Contains(exr.FileName) Then
                idx = imageFiles.IndexOf(exr.FileName)
            Else
                imageFiles.Add(exr.FileName)
                idx = imageFiles.Count - 1
            End If

            lc.SetExternalRef(New ExternalFileRef(exr.Name, idx.ToString))
        Next

        For Each zn As EvlaLia.LayoutZone In lc.LayoutZones

            'replace external refs in zones
            If Not IsNothing(zn.GetType.GetInterface("IExternalReferences")) Then
                Dim izn As IExternalReferences = zn

                exds = izn.GetExternalRefs()
                For Each exr As ExternalFileRef In exds
                    Dim idx As Integer = -1
                    If imageFiles.Contains(exr.FileName) Then
                        idx = imageFiles.IndexOf(exr.FileName)
                    Else
                        imageFiles.Add(exr.FileName)
                        idx = imageFiles.Count - 1
                    End If

                    izn.SetExternalRef(New ExternalFileRef(exr.Name, idx.ToString))
                Next
            End If
        Next

        xml = lc.Serialize()
        layoutfile = ImportTempDir + "\tdata.xml"

        If Not EvlaLia.FileUtils.StringToFile(xml, layoutfile, "") Then
            Return False
        End If

        Dim exportedfiles As New List(Of String)

        ' exportedfiles is built in imageFiles order, one entry per path, so every index written
        ' above points at its FileList entry. Only the short name is kept and the source folder is
        ' dropped; a name already taken by a file from another folder gets "_n" before its
        ' extension (a.png to a_0.png), so neither copy overwrites the other.
        For Each f As String In imageFiles
            Dim shortfn As String = System.IO.Path.GetFileName(f)
            Dim n As Integer = 0
            While exportedfiles.Contains(shortfn, StringComparer.OrdinalIgnoreCase)
                ' Each retry builds from the original name with the next n: if a.png and a_0.png
                ' are both taken, the third copy becomes a_1.png.
                shortfn = System.IO.Path.GetFileNameWithoutExtension(f) + "_" + n.ToString + System.IO.Path.GetExtension(f)
                n += 1
            End While
            Dim sourceFile As String = f
            Dim destfile As String = ImportTempDir + "\" + shortfn

            Try
                ' Copy overwrites, so a same-named file still in the temp folder does not stop the
                ' export.
                System.IO.File.Copy(sourceFile, destfile, True)
            Catch ex As Exception
                errmsg = "Unable to copy " & sourceFile
                Return False
            End Try

            exportedfiles.Add(shortfn)
        Next

        ' ex.xml carries the name, the description and the short names in FileList; import reads
        ' FileList to find the images and to map the indexes back.
        Dim el As New ExportedLayout
        el.LayoutName = layoutname
        el.Description = dr.Item(1)
        el.FileList = exportedfiles

        Dim serializeddex As String = el.Serialize

        Dim fdex As String = ImportTempDir + "\ex.xml"

        If Not EvlaLia.FileUtils.StringToFile(serializeddex, fdex, "") Then
            errmsg = "Unable to copy export data to " & ImportTempDir
            Return False
        End If

        Dim exportFile As String = sf.FileName

        Dim fz As New ICSharpCode.SharpZipLib.Zip.FastZip

        Dim recurse As Boolean

        recurse = True 'Add subdirectories. 
        ' The zip is made from the whole temp folder, subfolders included, with the files at its
        ' root where import looks for them; exceptions from CreateZip are not caught here.
        fz.CreateZip(exportFile, ImportTempDir, recurse, "")


        Return True
    End Function

    ''' <summary>
    ''' An existing file with the same content is reused. A different one makes it retry with "_n"
    ''' appended to the whole path, after the extension: a.png, then a.png_0, then a.png_0_1, each
    ''' step adding the next count. finalDest gets the path in use.
    ''' </summary>
    Private Shared Function CopyImportedFile(ByVal importedSource As String, ByVal importedDest As String, ByRef finalDest As String, ByRef errmsg As String, Optional ByVal newNameCount As Integer = 0) As Boolean
        Dim newNameNeeded As Boolean
        newNameNeeded = False

        If System.IO.File.Exists(importedDest) Then
            'check if file is the same as the existing one, it's the same it's ok
            If EvlaLia.FileUtils.AreFilesSame(importedSource, importedDest) Then
                newNameNeeded = False
            Else
                newNameNeeded = True
            End If

            If newNameNeeded Then
                importedDest = importedDest + "_" + newNameCount.ToString
                Return CopyImportedFile(importedSource, importedDest, finalDest, errmsg, newNameCount + 1)
            End If

            finalDest = importedDest
            Return True
        End If

        Try
            ' The overwrite flag is not set, so a file appearing at the path after the Exists
            ' check makes the copy fail instead of being replaced.
            System.IO.File.Copy(importedSource, importedDest)
            finalDest = importedDest
        Catch ex As Exception
            errmsg = "Unable to copy " & importedDest
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Images are keyed by short file name. If the full path is the same, the row is refreshed
    ''' without asking. If the path differs but the content is the same, nothing is added and the
    ''' imported path is returned. If the content differs, the file is copied to a name with "_n"
    ''' before the extension (a.png to a_0.png) and the lookup repeats with it.
    ''' </summary>
    Private Shared Function AddFileToDB(ByVal importedFullName As String, ByRef finalFullFileName As String, Optional ByVal newNameCount As Integer = 0) As Boolean

        Dim dtImg As DTImages = Main.DataManager.DataTableImages
        Dim dr As DataRow

        'get the short file names
        Dim shortfn As String = System.IO.Path.GetFileName(importedFullName)

        ' Rows.Find searches the primary key, which is matched here against the short name, so
        ' a.png from two different folders meets in one row.
        dr = dtImg.Table.Rows.Find(shortfn)
        If Not IsNothing(dr) Then
            Dim existingFullName As String = dr.Item(1)
            If existingFullName = importedFullName Then
                'the file is already there, use that one
                finalFullFileName = importedFullName
                Return AddImageItem(importedFullName, True)
            Else 'there is already a file with the same name in table and full path is different
                'check if its the same file
                If EvlaLia.FileUtils.AreFilesSame(existingFullName, importedFullName) Then
                    'it's the same file do not copy or add
                    finalFullFileName = importedFullName
                    ' finalFullFileName is the imported path, not the one in the table, so the
                    ' caller's refs point at the imported copy even though no row names it.
                    Return True
                Else
                    'add a new item
                    'create a new filename, "_n" before the extension so it stays an image
                    Dim newImportedFullName As String = Path.ChangeExtension(importedFullName, Nothing) + "_" + newNameCount.ToString + Path.GetExtension(importedFullName)
                    'copy the file there (CopyImportedFile gives the path used), then check if there is a file with that name
                    If Not CopyImportedFile(importedFullName, newImportedFullName, newImportedFullName, "") Then Return False
                    ' The retry runs on the path CopyImportedFile returned, which may carry a
                    ' trailing _0 if a different a_0.png was already in the folder; the count goes
                    ' up for any further rename.
                    Return AddFileToDB(newImportedFullName, finalFullFileName, newNameCount + 1)
                End If
            End If
        Else
            ' No row has this short name, so one is added; the overwrite question can still come
            ' up if the path itself is already in the path column.
            finalFullFileName = importedFullName
            Return AddImageItem(importedFullName, False)
        End If

    End Function


#End Region

End Class
