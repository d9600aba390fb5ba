' Manages the file lists behind the Main window's video or image grid. The three buttons add files
' through a file picker, remove the selected rows, or remove all rows, and each button picks a
' video or an image routine from MediaType. Adding loops over the chosen files with a progress
' dialog and passes each file to a routine that may rename names containing spaces. That routine
' then asks before overwriting an existing row, builds a preview and writes the row to the
' database. The class-level answer flags carry "to all" choices from one file to the next and are
' cleared at the start of each batch, while removal commits the row deletes before it deletes any
' preview files.
Imports CodeProject.Dialog
Imports System.IO

Public Class UCVideoPanel

    ''' <summary>
    ''' Only VideosOnly is tested in this class, so ImagesOnly and ImagesAndVideos both send every
    ''' button to the image routines.
    ''' </summary>
    Public Enum PanelMediaTypes
        ImagesOnly
        VideosOnly
        ImagesAndVideos
    End Enum

    ''' <summary>
    ''' These flags hold "Yes to all" and "No to all" answers across the files of one batch. An
    ''' Always flag acts without asking, and a Never flag skips the file without asking. The
    ''' overwrite pair and the rename pair are independent, so a file can be auto-renamed and still
    ''' be asked about overwriting.
    ''' </summary>
    Private bAlwaysOverwrite As Boolean = False
    Private bNeverOverwrite As Boolean = False
    Private bAlwaysAutoRename As Boolean = False
    Private bNeverAutoRename As Boolean = False
    ''' <summary>
    ''' Defaults to VideosOnly, so a panel whose MediaType is never set works on the video table.
    ''' </summary>
    Private mMediaType As PanelMediaTypes = PanelMediaTypes.VideosOnly

    ''' <summary>
    ''' Each button handler reads this at click time, so a change takes effect on the next click.
    ''' </summary>
    Property MediaType() As PanelMediaTypes
        Get
            Return mMediaType
        End Get
        Set(ByVal value As PanelMediaTypes)
            mMediaType = value
        End Set
    End Property

    Private Sub btnAddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFiles.Click
        ' Any mode other than VideosOnly goes to the image routine.
        If mMediaType = PanelMediaTypes.VideosOnly Then
            VideoAddFiles()
        Else
            ImageAddFiles()
        End If
    End Sub

    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        ' Selected rows come from the grid that matches the mode, DGVVideos or DGVImages.
        If mMediaType = PanelMediaTypes.VideosOnly Then
            VideoClearSelected()
        Else
            ImageClearSelected()
        End If
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        ' Clears every row of the table bound to the matching grid, after a confirmation.
        If mMediaType = PanelMediaTypes.VideosOnly Then
            VideoClearAll()
        Else
            ImageClearAll()
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick several video files and adds them one at a time while Main is disabled.
    ''' The result of each AddMediaItem call is not checked, so a file that fails does not stop the
    ''' rest of the batch.
    ''' </summary>
    Private Sub VideoAddFiles()
        Dim ofd As New OpenFileDialog
        Dim FilesAdded As New List(Of String)

        ' The first filter entry lists the video extensions shown by default, and the second lets
        ' the user pick any file.
        ofd.Filter = "Video files |*.mpg;*.wmv;*.ts;*.mpeg;*.avi;*.mp1;*.mp2;*.mp3;*.mp4;*.m1v;*.m2v;*.mov;*.mpa;*.mpv|All files|*.*"
        ofd.Multiselect = True
        ofd.RestoreDirectory = False
        ' Any result other than OK leaves the table and the answer flags untouched.
        If ofd.ShowDialog <> Windows.Forms.DialogResult.OK Then
            'cancel
            Return
        End If

        ' Repaints the panel before the busy loop, so the area under the closed file dialog is
        ' drawn again.
        Me.Refresh()

        'Show progress dialog and disable us
        Main.Enabled = False
        DialogSimpleProgress.Show(Main)
        DialogSimpleProgress.ProgressBar1.Value = 0
        ' Maximum is the file count and the bar is bumped before each file. With 3 files it reads
        ' 1, 2 and 3 as the first, second and third file begin.
        DialogSimpleProgress.ProgressBar1.Maximum = ofd.FileNames.Length

        ' Because the flags are cleared here, a "to all" choice from an earlier batch is not
        ' applied to this one.
        bAlwaysOverwrite = False 'set this flag whenever we add files
        bNeverOverwrite = False
        bAlwaysAutoRename = False
        bNeverAutoRename = False

        For Each file As String In ofd.FileNames
            DialogSimpleProgress.ProgressBar1.Increment(1)

            AddMediaItem(file)
        Next

        DialogSimpleProgress.Close()

        ' Main is activated and then re-enabled after the progress dialog closes, which returns
        ' focus to it.
        Main.Activate()
        Main.Enabled = True
    End Sub

    ''' <summary>
    ''' Same flow as VideoAddFiles, but it uses an image filter and AddImageItem for each file.
    ''' </summary>
    Private Sub ImageAddFiles()
        Dim ofd As New OpenFileDialog
        Dim FilesAdded As New List(Of String)

        ' Only .jpg, .png and .gif are listed by default, and the second entry allows any file.
        ofd.Filter = "Image files |*.jpg;*.png;*.gif|All files|*.*"
        ofd.Multiselect = True
        ofd.RestoreDirectory = False
        If ofd.ShowDialog <> Windows.Forms.DialogResult.OK Then
            'cancel
            Return
        End If

        Me.Refresh()

        'Show progress dialog and disable us
        Main.Enabled = False
        ' The progress dialog is owned by Main, so it stays above the disabled window.
        DialogSimpleProgress.Show(Main)
        DialogSimpleProgress.ProgressBar1.Value = 0
        DialogSimpleProgress.ProgressBar1.Maximum = ofd.FileNames.Length

        ' The overwrite and rename choices are all cleared here, so each batch asks again.
        bAlwaysOverwrite = False 'set this flag whenever we add files
        bNeverOverwrite = False
        bAlwaysAutoRename = False
        bNeverAutoRename = False

        For Each file As String In ofd.FileNames
            DialogSimpleProgress.ProgressBar1.Increment(1)

            AddImageItem(file)
        Next

        DialogSimpleProgress.Close()

        Main.Activate()
        Main.Enabled = True
    End Sub

    ''' <summary>
    ''' Adds one video file to the media table or overwrites its existing row. It returns False only
    ''' when the rename or the database commit fails, and every skip, whether asked or remembered,
    ''' returns True.
    ''' </summary>
    Private Function AddMediaItem(ByVal filepath As String) As Boolean
        'returns false on failure, return true otherwise (including cancel)
        Dim DT As DTMedia = Main.DataManager.DataTableMedia
        Dim Overwrite As Boolean = False
        Dim PM As PreviewManager = PreviewManager.Instance
        Dim FileName As String = Path.GetFileName(filepath)
        Dim FirstFrame As Integer
        Dim PreviewFileName As String
        Dim bError As Boolean

        ' Only the file name is checked, so spaces in folder names are left as they are.
        If FileName.Contains(" ") Then
            'video file has spaces, ask to rename with underscore

            Dim doAutoRename As Boolean = False
            ' A remembered "Yes to all" renames without asking, and a remembered "No to all" skips
            ' every later file whose name has a space.
            If bAlwaysAutoRename Then
                doAutoRename = True
            Else
                If bNeverAutoRename Then
                    'skip this file
                    Return True
                Else

                    Dim msg As String = String.Format("Video files cannot have spaces. Auto rename ""{0}"" with underscores?", FileName)
                    ' DialogAskOverwrite is reused for the rename question with this message
                    ' swapped in.
                    DialogAskOverwrite.tbMessage.Text = msg
                    DialogAskOverwrite.ShowDialog(Main)
                    Me.Refresh()
                    ' Any result outside the four handled answers is treated as No and skips the
                    ' file.
                    Select Case DialogAskOverwrite.Result
                        Case DialogAskOverwrite.CustomResult.No
                            Return True

                        Case DialogAskOverwrite.CustomResult.Yes
                            doAutoRename = True

                        Case DialogAskOverwrite.CustomResult.NoToall
                            bNeverAutoRename = True
                            Return True

                        Case DialogAskOverwrite.CustomResult.YesToAll
                            bAlwaysAutoRename = True
                            doAutoRename = True

                        Case Else
                            Return True

                    End Select
                End If
            End If

            If doAutoRename Then
                'rename the file with underscore
                Dim oldfilename As String = filepath
                ' For C:\clips\my show.mp4, FileName becomes my_show.mp4 and filepath becomes
                ' C:\clips/my_show.mp4. Both new values are used from here on, so the table stores
                ' the renamed name and path.
                FileName = FileName.Replace(" "c, "_"c)
                filepath = String.Format("{0}/{1}", Path.GetDirectoryName(filepath), FileName)
                Dim bError1 As Boolean = False
                Try
                    ' File.Move throws if the target name already exists or the source cannot be
                    ' moved. The catch turns that into a failed item before the table is touched.
                    System.IO.File.Move(oldfilename, filepath)
                Catch ex As Exception
                    'failed
                    bError1 = True
                End Try
                If bError1 Then
                    'failed to rename file, return fail
                    Return False
                End If
            End If

        End If

        'See if file is already in the Media
        Dim Criteria As String = DTMedia.cIndex.file_name.ToString & "='" & FileName.Replace("'", "''") & "'"
        ' The filter compares the file_name column with the name and doubles single quotes, so
        ' it's.mp4 becomes file_name='it''s.mp4' and does not break the expression.
        Dim DRArray() As DataRow = DT.Table.Select(Criteria)
        ' Matching uses the file name alone, so the same name from another folder counts as a
        ' duplicate. Only the first matching row is used for an overwrite.
        If DRArray.Length <> 0 Then
            'file is already there, ask to overwrite
            If bNeverOverwrite Then
                'skip this file
                Return True
            ElseIf bAlwaysOverwrite Then
                'overwrite
                Overwrite = True
            Else
                'ask if they want to overwrite
                Dim msg As String = "File " & FileName & " is already in table. Overwrite?"
                DialogAskOverwrite.tbMessage.Text = msg
                DialogAskOverwrite.ShowDialog(Main)
                Me.Refresh()
                ' The "to all" answers here set the overwrite flags, which are kept apart from the
                ' rename flags above.
                Select Case DialogAskOverwrite.Result
                    Case DialogAskOverwrite.CustomResult.No
                        Return True

                    Case DialogAskOverwrite.CustomResult.Yes
                        'do overwrite
                        Overwrite = True

                    Case DialogAskOverwrite.CustomResult.NoToall
                        bNeverOverwrite = True
                        Return True

                    Case DialogAskOverwrite.CustomResult.YesToAll
                        bAlwaysOverwrite = True
                        Overwrite = True

                    Case Else
                        Return True

                End Select
            End If
        End If

        'get file preview frame
        FirstFrame = 0 'default value in case of any errors
        ' The preview is made before the database write so that its file name can be stored in
        ' column 11. FirstFrame is passed into the call, and whatever it holds afterwards is
        ' stored in column 12.
        PreviewFileName = PM.AutoGenerateOnePreview(filepath, 8, FirstFrame)
        bError = False

        ' Overwrite is True only when a matching row exists and the user or a flag agreed, so
        ' False here means a new row.
        If Not Overwrite Then
            'row not found, so add it to the database table
            Dim NewRow As DataRow = DT.Table.NewRow
            ' Columns are set by position: 0 is the file name, 1 the full path, 5 the size in
            ' bytes, 9 that size as text from FormatBigNumber, 11 the preview name and 12 the
            ' first frame. Other columns keep their defaults.
            NewRow(0) = FileName
            NewRow(1) = filepath
            Dim FileSize As Long = GetFileSize(filepath)
            NewRow(5) = FileSize
            NewRow(9) = Utilities.FormatBigNumber(FileSize)
            NewRow(11) = PreviewFileName
            NewRow(12) = FirstFrame

            DT.Table.Rows.Add(NewRow)
            Dim errMsg As String = ""
            ' RejectChanges rolls back every pending change in the table, which removes the row
            ' just added so the table matches the database again.
            If DT.ApplyChangesToDB(errMsg) = False Then
                MsgBox.Show(Me, "database error! " & errMsg, "")
                DT.Table.RejectChanges()
                bError = True
            End If

        Else

            'existing row was found, so it must be an overwrite
            'overwrite existing row
            Dim DestRow As DataRow = DRArray(0)
            ' The name equals the matched value, but the path may differ when the same name came
            ' from another folder.
            DestRow(0) = FileName
            DestRow(1) = filepath
            Dim FileSize As Long = GetFileSize(filepath)
            DestRow(5) = FileSize
            DestRow(9) = Utilities.FormatBigNumber(FileSize)
            ' The old preview name is saved here and deleted only after the commit succeeds.
            ' Deleting it earlier would leave the row pointing at a missing file if the commit
            ' fails.
            Dim OldPreviewFileName As String = DestRow(11)
            DestRow(11) = PreviewFileName
            DestRow(12) = FirstFrame
            Dim errMsg As String = ""
            If DT.ApplyChangesToDB(errMsg) = False Then
                MsgBox.Show(Me, "database error! " & errMsg, "")
                ' On failure RejectChanges restores the row's previous values, including the old
                ' preview name, and the old preview file is kept.
                DT.Table.RejectChanges()
                bError = True
            Else
                'delete old preview file
                PM.DeletePreview(OldPreviewFileName)
            End If

        End If

        ' Whether the row was added or overwritten, a failed commit leaves the newly made preview
        ' unreferenced, so it is removed here.
        If bError Then
            'there was an error adding to database, so remove our new preview file
            PM.DeletePreview(PreviewFileName)
        End If

        Return Not bError
    End Function

    Private Function GetFileSize(ByVal MyFilePath As String) As Long
        '--------------------------------------------------------------------
        ' PURPOSE:  Get the File Size according to the file path 
        '
        ' RETURNS:  Return the file size as long
        '
        '--------------------------------------------------------------------
        Dim myFile As New System.IO.FileInfo(MyFilePath)
        ' FileInfo.Length throws if the file is missing. This is called after any rename, so it
        ' reads the renamed path.
        Return myFile.Length
    End Function

    ''' <summary>
    ''' Removes the selected video rows from the table and the database after a Yes/No prompt. The
    ''' media files are not touched, and only their preview files are deleted.
    ''' </summary>
    Private Sub VideoClearSelected()
        ' The selection is read before the prompt, so it reflects what was selected when the
        ' button was clicked.
        Dim SelRows As List(Of DataRow) = Main.DGVVideos.GetSelectedRows()
        Dim DTTop As DTMedia = Main.DGVVideos.CCMDT
        'ask user
        Dim result = MsgBox.Show(Me, "Are you sure you want to delete the selected item(s) from the table?  The actual file on computer will not be deleted.", "", MessageBoxButtons.YesNo)
        If result <> Windows.Forms.DialogResult.Yes Then
            Return
        End If

        Dim PreviewsToDelete As New List(Of String)

        For Each DR As DataRow In SelRows
            ' The preview name is read before Delete because a deleted row's current values can no
            ' longer be read. A DBNull in column 11 means the row has no preview, so nothing is
            ' added to the list.
            If IsDBNull(DR(11)) = False Then
                PreviewsToDelete.Add(DR(11))
            End If
            ' The deletion is committed only by ApplyChangesToDB below, and if that fails
            ' RejectChanges brings the rows back.
            DR.Delete()
        Next

        Dim errMsg As String = ""
        ' Previews are deleted only after the commit succeeds, so a failed commit leaves the
        ' restored rows with their preview files.
        If DTTop.ApplyChangesToDB(errMsg) = False Then
            'fail
            MsgBox.Show(Me, "database error! " & errMsg, "")
            DTTop.Table.RejectChanges()
        Else
            'success
            For Each Preview As String In PreviewsToDelete
                PreviewManager.Instance.DeletePreview(Preview)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same steps as VideoClearSelected, but it walks every row of the table behind the video grid
    ''' instead of the selection.
    ''' </summary>
    Private Sub VideoClearAll()
        Dim DTTop As DTMedia = Main.DGVVideos.CCMDT
        'ask user
        Dim result = MsgBox.Show(Me, "Are you sure you want to delete all the files from the table?  The actual files on computer will not be deleted.", "", MessageBoxButtons.YesNo)
        If result <> Windows.Forms.DialogResult.Yes Then
            Return
        End If

        Dim PreviewsToDelete As New List(Of String)

        ' Names are collected in the same pass as the deletes, for the reason given in
        ' VideoClearSelected.
        For Each DR As DataRow In DTTop.Table.Rows
            If IsDBNull(DR(11)) = False Then
                PreviewsToDelete.Add(DR(11))
            End If
            DR.Delete()
        Next

        Dim errMsg As String = ""
        ' On failure all the rows are restored and no preview is deleted.
        If DTTop.ApplyChangesToDB(errMsg) = False Then
            'fail
            MsgBox.Show(Me, "database error! " & errMsg, "")
            DTTop.Table.RejectChanges()
        Else
            'success
            For Each Preview As String In PreviewsToDelete
                PreviewManager.Instance.DeletePreview(Preview)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same steps as VideoClearSelected, applied to the image grid and its DTImages table, where
    ''' column 11 again holds the preview name.
    ''' </summary>
    Private Sub ImageClearSelected()
        Dim SelRows As List(Of DataRow) = Main.DGVImages.GetSelectedRows()
        Dim DTTop As DTImages = Main.DGVImages.CCMDT
        'ask user
        Dim result = MsgBox.Show(Me, "Are you sure you want to delete the selected item(s) from the table?  The actual file on computer will not be deleted.", "", MessageBoxButtons.YesNo)
        If result <> Windows.Forms.DialogResult.Yes Then
            Return
        End If

        Dim PreviewsToDelete As New List(Of String)

        For Each DR As DataRow In SelRows
            If IsDBNull(DR(11)) = False Then
                PreviewsToDelete.Add(DR(11))
            End If
            DR.Delete()
        Next

        Dim errMsg As String = ""
        ' As with videos, preview files are deleted only after the row deletes reach the database.
        If DTTop.ApplyChangesToDB(errMsg) = False Then
            'fail
            MsgBox.Show(Me, "database error! " & errMsg, "")
            DTTop.Table.RejectChanges()
        Else
            'success
            For Each Preview As String In PreviewsToDelete
                PreviewManager.Instance.DeletePreview(Preview)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same steps as VideoClearAll, applied to the image table behind DGVImages.
    ''' </summary>
    Private Sub ImageClearAll()
        Dim DTTop As DTImages = Main.DGVImages.CCMDT
        'ask user
        Dim result = MsgBox.Show(Me, "Are you sure you want to delete all the files from the table?  The actual files on computer will not be deleted.", "", MessageBoxButtons.YesNo)
        If result <> Windows.Forms.DialogResult.Yes Then
            Return
        End If

        Dim PreviewsToDelete As New List(Of String)

        For Each DR As DataRow In DTTop.Table.Rows
            If IsDBNull(DR(11)) = False Then
                PreviewsToDelete.Add(DR(11))
            End If
            DR.Delete()
        Next

        Dim errMsg As String = ""
        ' A failed commit restores every image row and keeps all preview files.
        If DTTop.ApplyChangesToDB(errMsg) = False Then
            'fail
            MsgBox.Show(Me, "database error! " & errMsg, "")
            DTTop.Table.RejectChanges()
        Else
            'success
            For Each Preview As String In PreviewsToDelete
                PreviewManager.Instance.DeletePreview(Preview)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same steps as AddMediaItem for the image table: rename names with spaces if chosen, check
    ''' for a duplicate, make a preview, then insert or overwrite and commit. It reads and sets the
    ''' same answer flags as the video path.
    ''' </summary>
    Private Function AddImageItem(ByVal filepath As String) As Boolean
        'returns false on failure, return true otherwise (including cancel)
        Dim DT As DTImages = Main.DataManager.DataTableImages
        Dim Overwrite As Boolean = False
        Dim PM As PreviewManager = PreviewManager.Instance
        Dim FileName As String = Path.GetFileName(filepath)
        Dim FirstFrame As Integer
        Dim PreviewFileName As String
        Dim bError As Boolean

        If FileName.Contains(" ") Then
            'image file has spaces, ask to rename with underscore

            Dim doAutoRename As Boolean = False
            If bAlwaysAutoRename Then
                doAutoRename = True
            Else
                If bNeverAutoRename Then
                    'skip this file
                    Return True
                Else

                    ' The prompt and the "to all" handling below match the video version, and they
                    ' set the shared rename flags.
                    Dim msg As String = String.Format("Image files cannot have spaces. Auto rename ""{0}"" with underscores?", FileName)
                    DialogAskOverwrite.tbMessage.Text = msg
                    DialogAskOverwrite.ShowDialog(Main)
                    Me.Refresh()
                    Select Case DialogAskOverwrite.Result
                        Case DialogAskOverwrite.CustomResult.No
                            Return True

                        Case DialogAskOverwrite.CustomResult.Yes
                            doAutoRename = True

                        Case DialogAskOverwrite.CustomResult.NoToall
                            bNeverAutoRename = True
                            Return True

                        Case DialogAskOverwrite.CustomResult.YesToAll
                            bAlwaysAutoRename = True
                            doAutoRename = True

                        Case Else
                            Return True

                    End Select
                End If
            End If

            If doAutoRename Then
                'rename the file with underscore
                Dim oldfilename As String = filepath
                FileName = FileName.Replace(" "c, "_"c)
                ' For a name such as my pic.jpg, the stored name becomes my_pic.jpg and the path
                ' joins the folder and the new name with a forward slash.
                filepath = String.Format("{0}/{1}", Path.GetDirectoryName(filepath), FileName)
                Dim bError1 As Boolean = False
                Try
                    System.IO.File.Move(oldfilename, filepath)
                Catch ex As Exception
                    'failed
                    bError1 = True
                End Try
                If bError1 Then
                    'failed to rename file, return fail
                    Return False
                End If
            End If

        End If

        'See if file is already in the Media
        Dim DR As DataRow = DT.Table.Rows.Find(FileName)
        ' Rows.Find searches the table's primary key, so this lookup depends on the image table
        ' being keyed by file name. Nothing means no row has that name.
        If Not IsNothing(DR) Then
            'file is already there, ask to overwrite
            If bNeverOverwrite Then
                'skip this file
                Return True
            ElseIf bAlwaysOverwrite Then
                'overwrite
                Overwrite = True
            Else
                'ask if they want to overwrite
                Dim msg As String = "File " & FileName & " is already in table. Overwrite?"
                DialogAskOverwrite.tbMessage.Text = msg
                DialogAskOverwrite.ShowDialog(Main)
                Me.Refresh()
                Select Case DialogAskOverwrite.Result
                    Case DialogAskOverwrite.CustomResult.No
                        Return True

                    Case DialogAskOverwrite.CustomResult.Yes
                        'do overwrite
                        Overwrite = True

                    Case DialogAskOverwrite.CustomResult.NoToall
                        bNeverOverwrite = True
                        Return True

                    Case DialogAskOverwrite.CustomResult.YesToAll
                        bAlwaysOverwrite = True
                        Overwrite = True

                    Case Else
                        Return True

                End Select
            End If
        End If

        'get file preview frame
        FirstFrame = 0 'default value in case of any errors
        ' GenerateImagePreview takes only the path, and FirstFrame is not written to any column
        ' for images.
        PreviewFileName = PM.GenerateImagePreview(filepath)
        bError = False

        If Not Overwrite Then
            'row not found, so add it to the database table
            Dim NewRow As DataRow = DT.Table.NewRow
            NewRow(0) = FileName
            NewRow(1) = filepath
            Dim FileSize As Long = GetFileSize(filepath)
            NewRow(5) = FileSize
            NewRow(9) = Utilities.FormatBigNumber(FileSize)
            ' Same column positions as the video row, except that column 12 is not set.
            NewRow(11) = PreviewFileName

            DT.Table.Rows.Add(NewRow)
            Dim errMsg As String = ""
            If DT.ApplyChangesToDB(errMsg) = False Then
                MsgBox.Show(Me, "database error! " & errMsg, "")
                DT.Table.RejectChanges()
                bError = True
            End If

        Else

            'existing row was found, so it must be an overwrite
            'overwrite existing row
            Dim DestRow As DataRow = DR
            DestRow(0) = FileName
            DestRow(1) = filepath
            Dim FileSize As Long = GetFileSize(filepath)
            DestRow(5) = FileSize
            DestRow(9) = Utilities.FormatBigNumber(FileSize)
            ' The old preview is deleted only after a successful commit, as in the video path.
            Dim OldPreviewFileName As String = DestRow(11)
            DestRow(11) = PreviewFileName

            Dim errMsg As String = ""
            If DT.ApplyChangesToDB(errMsg) = False Then
                MsgBox.Show(Me, "database error! " & errMsg, "")
                DT.Table.RejectChanges()
                bError = True
            Else
                '   delete old preview file
                PM.DeletePreview(OldPreviewFileName)
            End If

        End If

        ' A failed commit leaves the new preview unreferenced, so it is removed.
        If bError Then
            'there was an error adding to database, so remove our new preview file
            PM.DeletePreview(PreviewFileName)
        End If

        Return Not bError
    End Function


    ''' <summary>
    ''' Public entry point for adding images from another window. The given owner parents the
    ''' dialogs, and Main is neither disabled nor reactivated here.
    ''' </summary>
    Public Sub ExternalImageAddFiles(ByVal owner As IWin32Window)
        Dim ofd As New OpenFileDialog
        Dim FilesAdded As New List(Of String)

        ofd.Filter = "Image files |*.jpg;*.png;*.gif|All files|*.*"
        ofd.Multiselect = True
        If ofd.ShowDialog <> Windows.Forms.DialogResult.OK Then
            'cancel
            Return
        End If

        'Show progress dialog
        DialogSimpleProgress.Show(owner)
        ' Maximum equals the number of chosen files, and the bar is bumped before each one.
        DialogSimpleProgress.ProgressBar1.Value = 0
        DialogSimpleProgress.ProgressBar1.Maximum = ofd.FileNames.Length

        ' ExternalAddImageItem reads only the overwrite flags, so only those two are reset for
        ' each batch.
        bAlwaysOverwrite = False 'set this flag whenever we add files
        bNeverOverwrite = False

        For Each file As String In ofd.FileNames
            DialogSimpleProgress.ProgressBar1.Increment(1)

            ' The per-file result is not checked, so one failure does not stop the remaining
            ' files.
            ExternalAddImageItem(owner, file)
        Next

        DialogSimpleProgress.Close()
    End Sub

    ''' <summary>
    ''' Works like AddImageItem but has no space check or rename, so the file name is stored as
    ''' chosen. Every prompt and error box is owned by the caller's window.
    ''' </summary>
    Private Function ExternalAddImageItem(ByVal owner As IWin32Window, ByVal filepath As String) As Boolean
        'returns false on failure, return true otherwise (including cancel)
        Dim DT As DTImages = Main.DataManager.DataTableImages
        Dim Overwrite As Boolean = False
        Dim PM As PreviewManager = PreviewManager.Instance
        Dim FileName As String = Path.GetFileName(filepath)
        Dim FirstFrame As Integer
        Dim PreviewFileName As String
        Dim bError As Boolean

        'See if file is already in the Media
        Dim DR As DataRow = DT.Table.Rows.Find(FileName)
        ' Uses the same primary-key Find as AddImageItem, so a file added through either path is
        ' seen as a duplicate by the other.
        If Not IsNothing(DR) Then
            'file is already there, ask to overwrite
            If bNeverOverwrite Then
                'skip this file
                Return True
            ElseIf bAlwaysOverwrite Then
                'overwrite
                Overwrite = True
            Else
                'ask if they want to overwrite
                Dim msg As String = "File " & FileName & " is already in table. Overwrite?"
                DialogAskOverwrite.tbMessage.Text = msg
                ' The owner passed in parents the question dialog instead of Main.
                DialogAskOverwrite.ShowDialog(owner)
                Me.Refresh()
                Select Case DialogAskOverwrite.Result
                    Case DialogAskOverwrite.CustomResult.No
                        Return True

                    Case DialogAskOverwrite.CustomResult.Yes
                        'do overwrite
                        Overwrite = True

                    Case DialogAskOverwrite.CustomResult.NoToall
                        bNeverOverwrite = True
                        Return True

                    Case DialogAskOverwrite.CustomResult.YesToAll
                        bAlwaysOverwrite = True
                        Overwrite = True

                    Case Else
                        Return True

                End Select
            End If
        End If

        'get file preview frame
        FirstFrame = 0 'default value in case of any errors
        ' The preview is made before the write so that its name can go into column 11.
        PreviewFileName = PM.GenerateImagePreview(filepath)
        bError = False

        If Not Overwrite Then
            'row not found, so add it to the database table
            Dim NewRow As DataRow = DT.Table.NewRow
            NewRow(0) = FileName
            NewRow(1) = filepath
            Dim FileSize As Long = GetFileSize(filepath)
            NewRow(5) = FileSize
            NewRow(9) = Utilities.FormatBigNumber(FileSize)
            NewRow(11) = PreviewFileName

            DT.Table.Rows.Add(NewRow)
            Dim errMsg As String = ""
            If DT.ApplyChangesToDB(errMsg) = False Then
                ' Errors are shown over the caller's window, and the added row is rolled back.
                MsgBox.Show(owner, "database error! " & errMsg, "")
                DT.Table.RejectChanges()
                bError = True
            End If

        Else

            'existing row was found, so it must be an overwrite
            'overwrite existing row
            Dim DestRow As DataRow = DR
            DestRow(0) = FileName
            DestRow(1) = filepath
            Dim FileSize As Long = GetFileSize(filepath)
            DestRow(5) = FileSize
            DestRow(9) = Utilities.FormatBigNumber(FileSize)
            ' The old preview name is saved so it can be deleted once the overwrite is committed.
            Dim OldPreviewFileName As String = DestRow(11)
            DestRow(11) = PreviewFileName
            Dim errMsg As String = ""
            If DT.ApplyChangesToDB(errMsg) = False Then
                MsgBox.Show(owner, "database error! " & errMsg, "")
                DT.Table.RejectChanges()
                bError = True
            Else
                'delete old preview file
                PM.DeletePreview(OldPreviewFileName)
            End If

        End If

        ' A failed commit leaves the new preview unreferenced, so it is deleted.
        If bError Then
            'there was an error adding to database, so remove our new preview file
            PM.DeletePreview(PreviewFileName)
        End If

        ' True covers both a successful add and any skip, and False means the commit failed.
        Return Not bError
    End Function

End Class
