' Prepares a USB flash drive with a chosen playlist and, optionally, a layout. The combo boxes are
' filled from the main data manager's playlist and template tables. The copy button checks the
' chosen folder, then DoCopy turns the selections into a PlayListObj with file paths and an
' optional LayoutCanvas and passes them in a ThreadParms to a thread-pool worker. CopyFilesThread
' copies the media and writes the playlist, layout website and USB.CONF files, reporting through
' UpdateProgress and CopyFilesComplete, which marshal back to the UI thread. While the worker
' runs, EnableItems locks the controls and blocks closing, and Cancel sets a shared flag that the
' worker polls.
Imports EvlaLia
Imports System.Threading
Imports System.IO
Public Class DialogUSBLoader

    ''' <summary>
    ''' Delegate types let the worker's calls be re-invoked on the UI thread through Control.Invoke.
    ''' </summary>
    Private Delegate Sub UpdateProgressDelgate(ByVal percent As Integer)
    Private Delegate Sub CopyFilesCompleteDelegate(ByVal errList As List(Of String))

    ''' <summary>
    ''' Carries everything the worker needs in one object, because QueueUserWorkItem passes a single
    ''' state argument.
    ''' </summary>
    Private Class ThreadParms
        Public plo As PlayListObj
        Public DestDir As String
        Public lcanvas As LayoutCanvas
        Public enableTemplate As Boolean
    End Class
    ''' <summary>
    ''' EnableItems sets this False while a copy runs, so FormClosing cancels any close and the
    ''' Cancel button only raises the cancel flag.
    ''' </summary>
    Private mbAllowClose As Boolean = True
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' During a copy, Cancel only signals the worker; the dialog stays open until CopyFilesComplete
    ''' re-enables items.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Cancel()
        If mbAllowClose Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds both lists; the template selection survives a refill only if the same text is still
    ''' present.
    ''' </summary>
    Private Sub FillComboBoxes()
        Dim dm As DataManagerQS
        dm = Main.DataManager

        Dim currentTemplate As String
        Dim prow As DataRow
        Dim playlistname As String
        Dim trow As DataRow
        Dim templateName As String
        cboxPlaylist.Items.Clear()
        For Each prow In dm.DataTablePlaylistInfo.Table.Rows
            playlistname = MakeFriendlyPLName(dm.DataTablePlaylistInfo, prow)
            cboxPlaylist.Items.Add(playlistname)
        Next
        ' A nonzero row count converts to True, so the first playlist is selected only when at
        ' least one exists.
        If dm.DataTablePlaylistInfo.Table.Rows.Count Then
            cboxPlaylist.SelectedIndex = 0
        End If

        currentTemplate = cboxTemplate.Text
        cboxTemplate.Items.Clear()
        ' This entry matches no template row, so choosing it leaves DoCopy without a layout.
        cboxTemplate.Items.Add("Fullscreen (no layout)")
        For Each trow In dm.DataTableTemplateInfo.Table.Rows
            templateName = MakeFriendlyLayoutName(dm.DataTableTemplateInfo, trow)
            cboxTemplate.Items.Add(templateName)
        Next
        If cboxTemplate.Items.Contains(currentTemplate) Then
            cboxTemplate.SelectedItem = currentTemplate
        Else
            cboxTemplate.SelectedIndex = 0
        End If

    End Sub

    Private Sub DialogUSBLoader_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillComboBoxes()
        ProgressBar1.Value = 0
    End Sub

    ''' <summary>
    ''' Joins column 0 (name) and column 1 (description); for example "Lobby" and "Main" give "Lobby
    ''' - Main", and an empty description gives just "Lobby".
    ''' </summary>
    Private Function MakeFriendlyPLName(ByVal dtp As DTPlaylistInfo, ByVal plinfoRow As DataRow) As String
        Dim plname As String = dtp.GetData(plinfoRow, 0, "?")
        Dim desc As String
        desc = dtp.GetData(plinfoRow, 1, "?")
        If desc.Length > 0 Then
            plname = plname & " - " & desc
        End If
        Return plname
    End Function

    ''' <summary>
    ''' Same format as MakeFriendlyPLName, applied to a template row.
    ''' </summary>
    Private Function MakeFriendlyLayoutName(ByVal dtp As DTTemplateInfo, ByVal templateRow As DataRow) As String
        Dim tname As String = dtp.GetData(templateRow, 0, "?")
        Dim desc As String
        desc = dtp.GetData(templateRow, 1, "?")
        If desc.Length > 0 Then
            tname = tname & " - " & desc
        End If
        Return tname
    End Function

    Private Sub btnCopyToFlashDrive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyToFlashDrive.Click
        Dim fbd As New FolderBrowserDialog
        Dim result As DialogResult
        fbd.ShowNewFolderButton = True
        fbd.Description = "Select empty USB Flash Drive where video and layout files are to be copied."
        result = fbd.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            ' see if empty
            Dim di As New DirectoryInfo(fbd.SelectedPath)
            ' Searches all subfolders, so a file anywhere under the folder triggers the warning;
            ' when a subfolder cannot be read, only the top folder is searched.
            ' Files with matching names are overwritten.
            Dim rgFiles As FileInfo()
            Try
                ' AllDirectories also needs access to every subfolder, hence the narrower retry
                ' below.
                rgFiles = di.GetFiles("*.*", SearchOption.AllDirectories)
            Catch ex As UnauthorizedAccessException
                rgFiles = di.GetFiles("*.*", SearchOption.TopDirectoryOnly)
            End Try
            ' Any file at all, counted as nonzero, raises the OK/Cancel warning; Cancel abandons
            ' the copy.
            If rgFiles.Length Then
                Dim dr As DialogResult
                dr = CodeProject.Dialog.MsgBox.Show(Me, "Warning! Destination contains files. Some files may be overwritten.", "", MessageBoxButtons.OKCancel)
                If dr = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
            End If
            DoCopy(fbd.SelectedPath)
        End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread, reading every control value the copy needs, then queues the worker.
    ''' </summary>
    Private Sub DoCopy(ByVal DestDir As String)
        Dim plinfo As DTPlaylistInfo
        Dim templateinfo As DTTemplateInfo
        Dim plrow As DataRow
        Dim plname As String
        plname = GetPLNameFromFriendlyName(cboxPlaylist.Text)
        Dim templatename As String
        templatename = GetPLNameFromFriendlyName(cboxTemplate.Text)
        plinfo = Main.DataManager.DataTablePlaylistInfo
        ' Find looks up the table's primary key using the text before " - "; the loop below
        ' replaces that result with the row whose full friendly name matches, which still works
        ' when a name itself contains " - ".
        plrow = plinfo.Table.Rows.Find(plname)
        For Each r As DataRow In plinfo.Table.Rows
            If MakeFriendlyPLName(plinfo, r) = cboxPlaylist.Text Then
                plrow = r
                Exit For
            End If
        Next
        'check then add selected items
        Dim playlistText As String
        ' If no row matches or the stored text is empty, this empty playlist is passed on, so no
        ' media is copied but the configuration files are still written.
        Dim plo As New PlayListObj
        If Not IsNothing(plrow) Then
            playlistText = plinfo.GetData(plrow, 2, "")
            If playlistText.Length Then
                Dim dtM As DTMedia = Main.DataManager.DataTableMedia
                Dim dtImg As DTImages = Main.DataManager.DataTableImages
                Dim dtChannel As DTChannelInfo = Main.DataManager.DataTableChannelInfo

                ' Each item is rewritten so FileName holds a path taken from column 1 of the
                ' matching row. When no row is found, the stored name is kept unchanged.
                plo = PlayListObj.DeSerialize(playlistText)
                For Idx = 0 To plo.PlayList.Count - 1
                    Dim pli As PlaylistItem
                    pli = plo.PlayList(Idx)
                    If pli.Type = PlaylistItem.PlaylistItemType.pliImage Then
                        Dim imgname As String
                        Dim imgRow As DataRow
                        imgname = pli.FileName
                        imgRow = dtImg.Table.Rows.Find(imgname)

                        ' Image items keep their type and duration; the video branch below sets
                        ' only FileName.
                        Dim newpli As New PlaylistItem
                        newpli.Type = PlaylistItem.PlaylistItemType.pliImage
                        newpli.Duration = pli.Duration
                        If Not IsNothing(imgRow) Then
                            newpli.FileName = dtM.GetData(imgRow, 1, imgname)
                            plo.PlayList(Idx) = newpli
                        Else
                            newpli.FileName = imgname
                            plo.PlayList(Idx) = newpli
                        End If
                    ElseIf pli.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                        Dim vidname As String
                        Dim vidRow As DataRow
                        vidname = pli.FileName
                        vidRow = dtM.Table.Rows.Find(vidname)
                        Dim newpli As New PlaylistItem
                        If Not IsNothing(vidRow) Then
                            newpli.FileName = dtM.GetData(vidRow, 1, vidname)
                            plo.PlayList(Idx) = newpli
                        Else
                            newpli.FileName = vidname
                            plo.PlayList(Idx) = newpli
                        End If
                    ElseIf pli.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                        Dim newpli As PlaylistItem
                        ' Channel tuner items are copied whole; items of any other type stay as
                        ' deserialized.
                        newpli = pli.Copy
                        plo.PlayList(Idx) = newpli
                    End If
                Next
            End If
        End If

        Dim lcanvas As LayoutCanvas = Nothing
        Dim blayout As Boolean
        blayout = False
        ' The layout is looked up only when "playlist only" is unchecked; templatename is then
        ' reset to the exact name from the matching row.
        If Not chkbPlaylistOnly.Checked Then
            templateinfo = Main.DataManager.DataTableTemplateInfo
            Dim templaterow As DataRow
            templaterow = templateinfo.Table.Rows.Find(templatename)
            For Each r As DataRow In templateinfo.Table.Rows
                If MakeFriendlyLayoutName(templateinfo, r) = cboxTemplate.Text Then
                    templaterow = r
                    templatename = templateinfo.GetData(r, 0, "?")
                    Exit For
                End If
            Next
            If Not IsNothing(templaterow) Then
                Dim templateText As String
                templateText = templateinfo.GetData(templaterow, 2, "")
                ' blayout becomes True only when a row was found and it holds layout text, so the
                ' worker never receives enableTemplate True with a Nothing canvas.
                If templateText.Length Then
                    lcanvas = LayoutCanvas.DeSerialize(templateText)
                    lcanvas.CanvasName = templatename
                    blayout = True
                End If
            End If
        End If
        'spawn thread and run progress bar
        ProgressBar1.Value = 0
        ProgressBar1.Maximum = 100
        EnableItems(False)
        Dim parm As ThreadParms
        parm = New ThreadParms
        parm.DestDir = DestDir
        parm.enableTemplate = blayout
        parm.lcanvas = lcanvas
        parm.plo = plo
        ' The flag is cleared before queuing so a cancel from an earlier run does not stop this
        ' one at its first check.
        m_bCancel = False
        ThreadPool.QueueUserWorkItem(AddressOf CopyFilesThread, parm)
    End Sub
    ''' <summary>
    ''' Cuts at the first " - " found after position 0; for example "Lobby - Main" gives "Lobby".
    ''' Text without the separator, or starting with it, is returned whole.
    ''' </summary>
    Private Function GetPLNameFromFriendlyName(ByVal FriendlyName As String) As String
        Dim loc As Integer
        Dim Result As String
        loc = FriendlyName.IndexOf(" - ")
        Result = FriendlyName
        If loc > 0 Then
            Result = FriendlyName.Remove(loc)
        End If
        Return Result
    End Function

    Private Sub chkbPlaylistOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbPlaylistOnly.CheckedChanged
        If chkbPlaylistOnly.Checked Then
            EnableLayouts(False)
        Else
            EnableLayouts(True)
        End If
    End Sub
    Private Sub EnableLayouts(ByVal enable As Boolean)
        cboxTemplate.Enabled = enable
        lblTemplate.Enabled = enable
        gboxLayoutResolution.Enabled = enable
    End Sub

    ''' <summary>
    ''' Invoke is synchronous, so the worker waits until the bar is set; values must lie within 0 to
    ''' 100.
    ''' </summary>
    Public Sub UpdateProgress(ByVal percent As Integer)
        If Me.InvokeRequired Then
            Dim d As New UpdateProgressDelgate(AddressOf UpdateProgress)
            Me.Invoke(d, New Object() {percent})
        Else
            ProgressBar1.Value = percent
        End If

    End Sub
    ''' <summary>
    ''' Re-enabling items also allows closing again; the errors are joined one per line into a
    ''' single message.
    ''' </summary>
    Public Sub CopyFilesComplete(ByVal errList As List(Of String))
        If Me.InvokeRequired Then
            Dim d As New CopyFilesCompleteDelegate(AddressOf CopyFilesComplete)
            Me.Invoke(d, New Object() {errList})
        Else
            EnableItems(True)
            If errList.Count Then
                Dim errs As String = ""
                For Each nextErr As String In errList
                    errs = errs & nextErr & vbCrLf
                Next
                CodeProject.Dialog.MsgBox.Show("Copy failed :" & vbCrLf & errs, "")
            Else
                CodeProject.Dialog.MsgBox.Show("Copy successful!", "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on a pool thread. On cancel it reports the errors collected so far plus "Operation
    ''' canceled" and stops without writing USB.CONF.
    ''' </summary>
    Private Sub CopyFilesThread(ByVal args As ThreadParms)
        Dim errList As New List(Of String)
        Dim errConfig As String = ""
        Dim plo As PlayListObj
        Dim dest As String
        Dim bEnableTemplate As Boolean
        plo = args.plo
        dest = args.DestDir
        Dim lcanvas As LayoutCanvas
        lcanvas = args.lcanvas
        bEnableTemplate = args.enableTemplate
        'copy all media files
        Dim NumItems As Integer
        NumItems = plo.PlayList.Count
        Dim currentValue As Integer
        currentValue = 0
        'check for dups
        Dim CopiedFiles As New List(Of String)
        For Each pli As PlaylistItem In plo.PlayList
            If IsCanceled() Then
                errList.Add("Operation canceled")
                CopyFilesComplete(errList)
                Exit Sub
            End If
            Dim srcFile As String
            srcFile = pli.FileName
            'check for dup
            If CopiedFiles.Contains(srcFile) Then
            Else
                CopiedFiles.Add(srcFile)
                Dim fi As New FileInfo(srcFile)
                If Not fi.Exists Then
                    ' Missing files and skipped duplicates don't advance currentValue, so the bar
                    ' can stop short of 90 before the final jump to 100.
                    errList.Add("File not found, " & srcFile)
                Else

                    Dim destfile As String

                    ' All media is copied flat into the destination root by file name only.
                    destfile = dest & "\" & Path.GetFileName(srcFile)
                    Try
                        File.Copy(srcFile, destfile, True)
                    Catch ex As Exception
                        errList.Add("Failed to copy, " & srcFile & " to " & destfile)
                        Continue For
                    End Try
                    currentValue = currentValue + 1
                    ' Copies fill the first 90 percent and the closing files the rest. With 4
                    ' items the raw values are 22.5, 45, 67.5 and 90, rounded to integers when
                    ' passed.
                    Me.UpdateProgress((currentValue * 90) / NumItems)
                End If
            End If
        Next
        'copy playlist
        Dim tnetPlayList As String
        ' Always written as h2, even when a layout is used, since h5's website setup and the
        ' no-layout case both rely on it.
        tnetPlayList = TNETLoader.MakeTNETPlayList(plo, 0, 0, 100, 100, False)
        If FileUtils.StringToFile(tnetPlayList, dest & "\h2", errConfig) = False Then
            errList.Add("Failed to copy playlist")
        End If

        'copy layout
        If bEnableTemplate = False Then
        Else
            Dim wx As Integer
            Dim hx As Integer
            ' The output resolution comes from the dialog's radio buttons: 1280x720 when rb720 is
            ' checked, otherwise 1920x1080.
            If rb720.Checked Then
                wx = 1280
                hx = 720
            Else
                wx = 1920
                hx = 1080
            End If
            Dim website As New MP500Website(0, 0, 1024, 768, wx, hx, "h2")
            ' The site is named by the canvas's web-safe name; the h5 entry below refers to the
            ' same name plus ".html", so the two must stay in step.
            If website.GenerateWebSite(lcanvas, WebsiteUtil.WebSafeName(lcanvas.CanvasName), dest, lcanvas.CanvasName, errConfig) = False Then
                errList.Add("Failed to create Website: " & errConfig)
            End If

            'OK, now create a Browser playlist
            Dim playlistText As String
            playlistText = ""
            playlistText = playlistText & "[Control]" & vbCrLf
            playlistText = playlistText & "PlaylistVersion = 2.0" & vbCrLf
            playlistText = playlistText & "LayerType = Browser" & vbCrLf
            playlistText = playlistText & "[List]" & vbCrLf
            playlistText = playlistText & "ENTRY1 = BROWSER,"
            playlistText = playlistText & WebsiteUtil.WebSafeName(lcanvas.CanvasName) & ".html" & vbCrLf

            Dim di2 As New DirectoryInfo(dest & "\playlist")

            ' errConfig is shared by every write, so it holds the message from the most recent
            ' failure.
            If FileUtils.StringToFile(playlistText, dest & "\h5", errConfig) = False Then
                errList.Add("Failed to copy browser playlist")
            End If

        End If
        ' This is the only cancel check after the media loop, so a cancel during the layout step
        ' is seen only here.
        If IsCanceled() Then
            errList.Add("Operation canceled")
            CopyFilesComplete(errList)
            Exit Sub
        End If
        'generate playlists:	
        Dim usbtext As String
        usbtext = ""
        usbtext = usbtext & "DeleteButtonConfig" & vbCrLf

        ' With "delete unused" checked, the config also asks for image media deletion and uses the
        ' smartCopyAndDelete copy mode.
        If chkbDeleteUnused.Checked Then
            usbtext = usbtext & "DeleteImageMedia" & vbCrLf
            usbtext = usbtext & "CopyMode,smartCopyAndDelete" & vbCrLf
        Else
            usbtext = usbtext & "CopyMode,smartCopy" & vbCrLf
        End If

        ' USB.CONF starts the browser playlist h5 only when a layout was generated, otherwise the
        ' plain playlist h2.
        If Not bEnableTemplate Then
            usbtext = usbtext & "PlayPlaylist,h2" & vbCrLf
        Else
            usbtext = usbtext & "PlayPlaylist,h5" & vbCrLf
        End If

        If FileUtils.StringToFile(usbtext, dest & "\USB.CONF", errConfig) = False Then
            errList.Add("Failed to copy USB.CONF")
        End If
        'Wrap up

        UpdateProgress(100)
        CopyFilesComplete(errList)
    End Sub
    ''' <summary>
    ''' Disabling always greys out the layout controls; enabling restores them only while "playlist
    ''' only" is unchecked, so they stay consistent with the checkbox.
    ''' </summary>
    Private Sub EnableItems(ByVal enable As Boolean)
        cboxPlaylist.Enabled = enable
        lblPlaylist.Enabled = enable
        tbHelp.Enabled = enable
        GroupBox1.Enabled = enable
        If enable = False Then
            EnableLayouts(enable)
        Else
            If chkbPlaylistOnly.Checked = False Then
                EnableLayouts(enable)
            End If
        End If

        btnCopyToFlashDrive.Enabled = enable
        mbAllowClose = enable
    End Sub

    Private Sub DialogUSBLoader_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mbAllowClose = False Then
            e.Cancel = True
        Else

        End If
    End Sub

    ''' <summary>
    ''' Copies one byte at a time and reports every 1000 bytes as a percentage of length minus one;
    ''' for a 10001-byte file, byte index 5000 reports 50.
    ''' </summary>
    Private Sub CopyFileWithProgress(ByVal src As String, ByVal dest As String)
        Dim srcStream As New FileStream(src, FileMode.Open)
        Dim destStream As New FileStream(dest, FileMode.Create)
        Dim numbytes As Long
        numbytes = srcStream.Length - 1
        For Idx As Long = 0 To numbytes
            Dim bb As Byte
            bb = srcStream.ReadByte
            destStream.WriteByte(bb)
            If (Idx Mod 1000) = 0 Then
                UpdateProgress((Idx * 100) / numbytes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Held as an Integer so Interlocked and VolatileRead can work on it; True stores -1, and any
    ''' nonzero value counts as canceled.
    ''' </summary>
    Private m_bCancel As Integer = 0
    Public Sub Cancel()
        Interlocked.Exchange(m_bCancel, True)
    End Sub

    Public Function IsCanceled() As Boolean
        ' The volatile read makes the pool thread see a flag set on the UI thread.
        If Thread.VolatileRead(m_bCancel) <> 0 Then
            Return True
        End If
        Return False
    End Function

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens the USB loader topic in the help file named by the main form's HelpProvider.
        Help.ShowHelp(Me, Main.HelpProvider1.HelpNamespace, "tools_USB_loader.htm")
    End Sub
End Class
