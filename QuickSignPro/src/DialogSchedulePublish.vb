''' <summary>
''' Lets the user pick a stored schedule and a destination folder, such as a USB flash drive, and
''' publishes that schedule there. DoPublish deserializes the schedule XML and gets lists of files
''' to copy from SchedulerUtil.DoPublish. It then writes a USB.CONF file and copies the image files
''' itself. It passes the remaining files to a FileCopier, whose ProgressUpdate and CopyComplete
''' events drive the progress bar and the final message. EnableItems(False) locks the controls and
''' blocks closing while a publish runs. Closing during that time asks whether to cancel the copier,
''' and CopyComplete or any early error path unlocks the form again. RunDialog always works on the
''' one shared instance DLG, so fields such as m_LastRoot keep their values between uses.
''' </summary>
Public Class DialogSchedulePublish
    Private Class ThreadParms
        Public plo As PlayListObj
        Public DestDir As String
        Public lcanvas As EvlaLia.LayoutCanvas
        Public enableTemplate As Boolean
    End Class

    ''' <summary>
    ''' False while a publish is running; EnableItems sets it and FormClosing checks it.
    ''' </summary>
    Private mbAllowClose As Boolean = True
    ''' <summary>
    ''' Cancellation flag kept as an Integer so Interlocked and VolatileRead can be used on it; any
    ''' nonzero value means cancelled.
    ''' </summary>
    Private m_bCancel As Integer = 0
    Private mLayoutTempPaths As List(Of String)

    Private Delegate Sub CopyCompleteDelegate(ByVal success As Boolean, ByVal errlist As List(Of String))
    Private Delegate Sub CopyFilesCompleteDelegate(ByVal errList As List(Of String))
    Private Delegate Sub UpdateProgressDelegate(ByVal filename As String, ByVal totalPercent As Integer, ByVal filePercent As Integer)
    Private Delegate Sub UpdateProgressDelgate(ByVal percent As Integer)

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

    End Sub

    ''' <summary>
    ''' The single instance that RunDialog shows.
    ''' </summary>
    Private Shared DLG As New DialogSchedulePublish

    Private m_InitialSchedule As String = ""
    ''' <summary>
    ''' Acts on the shared DLG, not on Me, so calling it on any instance shows the same form.
    ''' </summary>
    Public Function RunDialog(ByVal initialSchedule As String) As DialogResult
        DLG.m_InitialSchedule = initialSchedule

        Return DLG.ShowDialog()
    End Function

    Private mFC As FileCopier
    ''' <summary>
    ''' Fills the schedule list and creates a new FileCopier whose two events are routed to the
    ''' handlers below.
    ''' </summary>
    Private Sub DialogSchedulePublish_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        FillSchedules(m_InitialSchedule)

        ProgressBar1.Value = 0

        mFC = New FileCopier()
        AddHandler mFC.CopyComplete, AddressOf CopyComplete

        AddHandler mFC.ProgressUpdate, AddressOf UpdateProgress
    End Sub
    Private Sub FillSchedules(ByVal initialSchedule As String)
        ' The item is built from the name only, so the IndexOf below finds a match only through
        ' the way CBoxItem compares items.
        Dim sel_schedname As CBoxItem = New CBoxItem(initialSchedule, "", Nothing)

        cboxSchedule.Items.Clear()
        ' Column 0 holds the schedule name and column 1 its friendly name; a missing value becomes
        ' "?".
        For Each drow As DataRow In Main.DataManager.DataTableScheduleInfo.Table.Rows
            Dim Name As String = Main.DataManager.DataTableScheduleInfo.GetData(drow, 0, "?")
            Dim FriendlyName As String = Main.DataManager.DataTableScheduleInfo.GetData(drow, 1, "?")
            Dim CBItem As CBoxItem = New CBoxItem(Name, CBoxItem.MakeFriendlyName(Name, FriendlyName), Nothing)
            cboxSchedule.Items.Add(CBItem)
        Next

        Dim sel_index As Integer = -1

        If (Not IsNothing(sel_schedname)) Then
            sel_index = cboxSchedule.Items.IndexOf(sel_schedname)
        End If

        ' If the initial schedule is not in the list, the first schedule is selected whenever any
        ' exist.
        If (sel_index < 0 AndAlso Main.DataManager.DataTableScheduleInfo.Table.Rows.Count <> 0) Then
            sel_index = 0
        End If

        If (sel_index >= 0) Then
            cboxSchedule.SelectedIndex = sel_index
        End If

        Return

    End Sub
    Private m_LastRoot As String = ""
    Private Sub btnCopyToFlashDrive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPublish.Click
        Dim fd As New FolderBrowserDialog()
        Dim res As DialogResult

        fd.ShowNewFolderButton = True
        fd.Description = "Select empty USB Flash Drive (or empty folder) where schedule and video and layout files are to be copied."
        fd.SelectedPath = m_LastRoot

        res = fd.ShowDialog

        If (res <> DialogResult.OK) Then
            Return
        End If

        Dim di As New System.IO.DirectoryInfo(fd.SelectedPath)
        Dim files As System.IO.FileInfo() = Nothing
        Try
            ' Searches all subfolders; if access is denied, files stays Nothing and the user gets
            ' the same warning as for a folder that is not empty.
            files = di.GetFiles("*.*", System.IO.SearchOption.AllDirectories)
        Catch ex As UnauthorizedAccessException
        End Try
        If (IsNothing(files) OrElse files.Length <> 0) Then
            Dim msgres As DialogResult = CodeProject.Dialog.MsgBox.Show(Me, "Warning! Destination contains files. Some files may be overwritten.", _
                       "", MessageBoxButtons.OKCancel)
            If (msgres = DialogResult.Cancel) Then
                Return
            End If
        End If

        ' Controls are locked before publishing; DoPublish unlocks them on each error return, and
        ' CopyComplete unlocks them when the copier finishes.
        EnableItems(False)

        DoPublish(fd.SelectedPath)

        ' Remembered as the starting folder for the next browse.
        m_LastRoot = fd.SelectedPath
    End Sub
    ''' <summary>
    ''' Keeps the text before the first " - ", e.g. "Lobby - Main Hall" gives "Lobby"; when " - " is
    ''' at position 0 or absent, the whole string is returned.
    ''' </summary>
    Private Function GetPLNameFromFriendlyName(ByVal FriendlyName As String) As String
        Dim idx As Integer = FriendlyName.IndexOf(" - ")
        Dim name As String = FriendlyName

        If (idx > 0) Then
            name = FriendlyName.Remove(idx)
        End If
        Return name
    End Function

    Public Sub UpdateProgress(ByVal percent As Integer)
        ' Event callbacks may arrive on another thread, so the call is re-posted to the UI thread
        ' with the same arguments before the ProgressBar is touched.
        If (Me.InvokeRequired) Then
            Me.Invoke(New UpdateProgressDelgate(AddressOf UpdateProgress), New Object() {percent})
            Return
        End If

        ProgressBar1.Value = percent
    End Sub


    Public Sub CopyFilesComplete(ByVal errList As List(Of String))
        If (Me.InvokeRequired) Then
            Me.Invoke(New CopyFilesCompleteDelegate(AddressOf CopyFilesComplete), New Object() {errList})
            Return
        End If

        EnableItems(True)

        ' Joins the errors one per line into a single message box.
        If (errList.Count <> 0) Then
            Dim msg As String = ""
            For Each s As String In errList
                msg &= s + vbCrLf
            Next
            CodeProject.Dialog.MsgBox.Show("Copy failed :" + vbCrLf + msg, "")
        Else
            CodeProject.Dialog.MsgBox.Show("Copy successful!", "")
        End If

    End Sub
    Private Sub EnableItems(ByVal enable As Boolean)
        cboxSchedule.Enabled = enable
        lblPlaylist.Enabled = enable
        tbHelp.Enabled = enable
        GroupBox1.Enabled = enable
        btnPublish.Enabled = enable
        mbAllowClose = enable

    End Sub

    Private Sub DialogSchedulePublish_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing is refused while a publish runs; answering Yes only asks the copier to cancel,
        ' and the form stays open until CopyComplete re-enables closing.
        If Not mbAllowClose Then
            e.Cancel = True

            Dim res As DialogResult = CodeProject.Dialog.MsgBox.Show(Me, "Cancel publish?", "", MessageBoxButtons.YesNo)
            If (res <> DialogResult.Yes) Then
                Return
            End If

            mFC.Cancel()
        End If

    End Sub

    ''' <summary>
    ''' Copies one byte at a time and reports progress every 1000 bytes as x * 100 / TotalSize; e.g.
    ''' for a 5001-byte file TotalSize is 5000, so at x = 2000 it reports 40.
    ''' </summary>
    Private Sub CopyFileWithProgress(ByVal src As String, ByVal dest As String)
        Dim Fi As New System.IO.FileStream(src, System.IO.FileMode.Open) 'Open Source File
        Dim Fo As New System.IO.FileStream(dest, System.IO.FileMode.Create) ' Create Destination File

        Dim TotalSize As Long = Fi.Length - 1 ' 0 Count
        Dim Bt As Byte
        Dim x As Long

        For x = 0 To TotalSize
            Bt = CByte(Fi.ReadByte) ' Read Byte From Source
            Fo.WriteByte(Bt) ' And Write to File

            If ((x Mod 1000) = 0) Then
                UpdateProgress(x * 100 / TotalSize) ' Show Progress
            End If
        Next

    End Sub

    Public Sub Cancel()
        ' Sets the flag that IsCanceled reads back through VolatileRead.
        System.Threading.Interlocked.Exchange(m_bCancel, True)
    End Sub

    Public Function IsCanceled() As Boolean
        If (System.Threading.Thread.VolatileRead(m_bCancel) <> 0) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, Main.HelpProvider1.HelpNamespace, "tools_USB_loader.htm")
    End Sub
    Public Sub DoPublish(ByVal DestDir As String)
        Dim errList As New List(Of String)
        Dim errMsg As String = ""

        ' The selected combo item holds the schedule's key name, not its friendly name.
        Dim SchedFriendlyName As CBoxItem = cboxSchedule.SelectedItem
        If (IsNothing(SchedFriendlyName)) Then
            EnableItems(True)
            CodeProject.Dialog.MsgBox.Show("Schedule not found, publish failed!", "")
            Return
        End If
        Dim SchedItemName As String = SchedFriendlyName.Name

        Dim DTSI As DTScheduleInfo = Main.DataManager.DataTableScheduleInfo
        ' Rows.Find looks the schedule up by the table's primary key, using the name.
        Dim schedDR As DataRow = DTSI.Table.Rows.Find(SchedItemName)

        If (IsNothing(schedDR)) Then
            EnableItems(True)
            CodeProject.Dialog.MsgBox.Show("Schedule not found, publish failed!", "")
            Return
        End If

        ' Column 2 holds the serialized schedule that WebLoaderProject deserializes.
        Dim schedXML As String = DTSI.GetData(schedDR, 2, "")

        Dim wlp As WebLoaderProject = WebLoaderProject.DeSerialize(schedXML)

        Dim copyFiles As New List(Of String)
        Dim imageFiles As New List(Of String)

        ' Fills copyFiles, imageFiles and errList for this schedule and destination.
        SchedulerUtil.DoPublish(SchedItemName, wlp, DestDir, copyFiles, imageFiles, errList)

        'USB.CONF file
        Dim config As String = String.Format("useScheduler{0}", vbLf)
        ' Builds USB.CONF line by line; the first line ends with a bare line feed and the rest
        ' with CR LF.
        config &= "DeleteButtonConfig" + vbCrLf

        ' With the box ticked, the file requests deletion of image media and the
        ' smartCopyAndDelete mode; otherwise it requests plain smartCopy.
        If chkbDeleteUnused.Checked Then
            config &= "DeleteImageMedia" + vbCrLf
            config &= "CopyMode,smartCopyAndDelete" + vbCrLf
        Else
            config &= "CopyMode,smartCopy" + vbCrLf
        End If


        If (Not EvlaLia.FileUtils.StringToFile(config, DestDir + "\USB.CONF", errMsg)) Then
            errList.Add("Unable to copy USB.CONF to output folder: " + DestDir)
        End If

        ' Any error from SchedulerUtil or from writing USB.CONF stops the publish before any media
        ' is copied.
        If (errList.Count <> 0) Then
            EnableItems(True)

            Dim msg As String = ""
            For Each s As String In errList
                msg &= s
                msg &= vbCrLf
            Next

            DialogLongMessage.SetTitleAndMessage("Publish error!", msg)
            DialogLongMessage.ShowDialog()
            Return
        End If

        Dim bError As Boolean = False
        Try
            Dim bCheckIfDirectoryReadOnly As Boolean = False
            Dim di As New System.IO.DirectoryInfo(DestDir)

            ' A destination that no longer exists, or that cannot be read, ends the publish with
            ' an error.
            If (Not di.Exists) Then
                bError = True
            End If
        Catch ex As Exception
            bError = True
        End Try
        If (bError) Then
            DialogLongMessage.SetTitleAndMessage("Publish error!", "Error reading ouput directory " + DestDir)
            DialogLongMessage.ShowDialog()
            EnableItems(True)
            Return
        End If


        If (imageFiles.Count <> 0) Then
            ' Images are copied here on the calling thread into DestDir/image, overwriting
            ' existing files; only the file name is kept, so two sources with the same name end up
            ' as one file.
            Dim imagedir As String = String.Format("{0}/image", DestDir)
            If Not System.IO.Directory.Exists(imagedir) Then
                Try
                    System.IO.Directory.CreateDirectory(imagedir)
                Catch ex As Exception
                    ' A failure to create the folder is recorded, and the copies below still run
                    ' and add their own errors.
                    errList.Add(String.Format("Failed to create {0} directory: ", imagedir))
                End Try
            End If

            For Each img As String In imageFiles
                Try
                    System.IO.File.Copy(img, String.Format("{0}\{1}", imagedir, System.IO.Path.GetFileName(img)), True)
                Catch ex As Exception
                    errList.Add(String.Format("Unable to copy {0} ", img))
                End Try
            Next
        End If

        If (errList.Count <> 0) Then
            EnableItems(True)

            Dim imgMsg As String = ""
            For Each s As String In errList
                imgMsg &= s
                imgMsg &= vbCrLf
            Next

            DialogLongMessage.SetTitleAndMessage("Publish error!", imgMsg)
            DialogLongMessage.ShowDialog()
            Return
        End If

        IsCanceled()
        ' Clears any cancel left over from an earlier run so the new copy is not stopped at once.
        mFC.ClearCancel()

        ' Starts copying the remaining files; the result comes back through CopyComplete.
        mFC.DoCopy(copyFiles, DestDir)
    End Sub

    ''' <summary>
    ''' Appends the full paths of the files directly under topdir/browser; any exception makes it
    ''' return False, with fileList possibly partly filled.
    ''' </summary>
    Private Function GetLayoutFileList(ByVal topdir As String, ByRef fileList As List(Of String)) As Boolean
        Dim bResult As Boolean = False
        Dim fileInfos As System.IO.FileInfo()
        Dim di As System.IO.DirectoryInfo

        Try
            di = New System.IO.DirectoryInfo(topdir + "/browser")
            fileInfos = di.GetFiles("*.*", System.IO.SearchOption.TopDirectoryOnly)

            For Each dfile As System.IO.FileInfo In fileInfos
                fileList.Add(dfile.FullName)
            Next

            bResult = True
        Catch ex As Exception

        End Try

        Return bResult
    End Function
    ''' <summary>
    ''' Returns in findex the position of the file in cnt.files.f_items, adding a new entry when
    ''' none has the same file name and type. E.g. with three entries and no match, the new entry
    ''' gets index 3.
    ''' </summary>
    Private Function AddFileToContent(ByRef cnt As CelabsAPI.content, ByVal type As String, ByVal filefullname As String, ByRef findex As Integer, ByRef errmsg As String) As Boolean
        'return false if fail
        Dim fname As String = System.IO.Path.GetFileName(filefullname)
        Dim flen As Integer
        Dim nFileElements As Integer = 0

        For Each el As CelabsAPI.file_item_element In cnt.files.f_items
            If (el.file = fname) AndAlso (el.type = type) Then
                ' An existing entry is reused, so calling again with the same file and type adds
                ' nothing.
                findex = nFileElements
                Return True
            End If
            nFileElements += 1
        Next

        Dim fi As New System.IO.FileInfo(filefullname)
        ' A missing file is reported through errmsg and adds no entry.
        If (Not fi.Exists) Then
            errmsg = "File not found, " + filefullname
            Return False
        End If

        ' The Long length is narrowed to Integer here.
        flen = fi.Length
        findex = nFileElements

        ' Only html entries carry a hash: the first four characters of the file's MD5 sum. If
        ' hashing fails, False is returned and no entry is added.
        If (type = "html") Then
            'add hash
            Dim bValid As Boolean = True
            Dim hash As String = ""
            Dim fs As System.IO.FileStream = Nothing

            Try
                fs = New System.IO.FileStream(filefullname, IO.FileMode.Open)
                hash = CelabsAPI.MD5Sum.FromFileStream(fs)
                hash = hash.Substring(0, 4)
            Catch ex As Exception
                bValid = False
            End Try
            ' The stream is closed whether or not hashing succeeded.
            If Not IsNothing(fs) Then
                fs.Close()
            End If

            If (bValid) Then
                cnt.files.f_items.Add(New CelabsAPI.file_item_element(findex, 0, type, fname, flen, "", hash))
            Else
                Return False
            End If

        Else
            cnt.files.f_items.Add(New CelabsAPI.file_item_element(findex, 0, type, fname, flen, ""))
        End If

        Return True
    End Function


    ''' <summary>
    ''' Returns the MD5 hash of the string as hex, computed by EncryptionClassLibrary.
    ''' </summary>
    Public Function MakeHexHash(ByVal strData As String) As String
        Dim HashCalculator As New EncryptionClassLibrary.Encryption.Hash(EncryptionClassLibrary.Encryption.Hash.Provider.MD5)
        Dim Data As New EncryptionClassLibrary.Encryption.Data(strData)
        Return HashCalculator.Calculate(Data).Hex
    End Function


    ''' <summary>
    ''' Overload matching the FileCopier ProgressUpdate event; only the total percent reaches the
    ''' bar.
    ''' </summary>
    Public Sub UpdateProgress(ByVal filename As String, ByVal totalPercent As Integer, ByVal filePercent As Integer)
        If (Me.InvokeRequired) Then
            Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {filename, totalPercent, filePercent})
            Return
        End If

        ProgressBar1.Value = totalPercent
    End Sub

    ''' <summary>
    ''' Handler for the FileCopier CopyComplete event. It unlocks the form and then shows either the
    ''' joined error list or a success message.
    ''' </summary>
    Public Sub CopyComplete(ByVal success As Boolean, ByVal errlist As List(Of String))
        If (Me.InvokeRequired) Then
            Me.Invoke(New CopyCompleteDelegate(AddressOf CopyComplete), New Object() {success, errlist})
            Return
        End If

        EnableItems(True)

        If (Not success) Then
            Dim msg As String = ""
            For Each s As String In errlist
                msg &= s
                msg &= vbCrLf
            Next

            DialogLongMessage.SetTitleAndMessage("Publish error!", msg)
            DialogLongMessage.ShowDialog()
        Else
            CodeProject.Dialog.MsgBox.Show("Published succeeded!", "")
        End If

    End Sub

End Class
