' Lets the user export a six-button remote configuration, plus an optional idle loop, to a folder
' such as a USB flash drive. After the user picks and confirms a destination, DoCopy runs on the
' UI thread. It turns every enabled button and the idle loop into media file paths, playlist
' objects and per-button website files, and writes small startup control files into a cleared
' temporary folder. It then disables the form and passes these lists to CopyFilesThread on the
' thread pool, which copies media and writes playlists, browser files, xappcfg.txt and USB.CONF to
' the destination. The worker reports back through UpdateProgress and CopyFilesComplete, which
' move onto the UI thread; mbAllowClose blocks closing until CopyFilesComplete re-enables the
' form.
Imports System.IO
Imports System.Data
Imports System.Threading
Imports EvlaLia
Imports UMD.HCIL.Piccolo
Imports UMD.HCIL.Piccolo.Util
Imports UMD.HCIL.Piccolo.Event
Imports UMD.HCIL.PiccoloX.Components
Imports UMD.HCIL.Piccolo.Nodes


''' <summary>
''' USB dialog
''' </summary>
Public Class DialogButtonUSBLoader
    ''' <summary>
    ''' Single shared instance that RunDialog configures and shows, so every call reuses the same
    ''' form and the state of its controls.
    ''' </summary>
    Private Shared DLG As New DialogButtonUSBLoader()
    ''' <summary>
    ''' Configuration being exported; RunDialog sets it on DLG before showing it, and DoCopy reads
    ''' it.
    ''' </summary>
    Dim mButtonConfig As MP500ButtonConfiguration
    ''' <summary>
    ''' EnableItems(False) sets this to False while the worker copies, and FormClosing cancels any
    ''' close while it is False.
    ''' </summary>
    Dim mbAllowClose As Boolean = True

    ''' <summary>
    ''' launch dialog
    ''' </summary>
    ''' <param name="cfg"></param>
    Public Function RunDialog(ByVal cfg As MP500ButtonConfiguration) As System.Windows.Forms.DialogResult
        Dim dr As System.Windows.Forms.DialogResult
        ' The configuration is stored on the shared DLG rather than Me. DoCopy runs on the
        ' displayed DLG, so it sees this value even when RunDialog is called on another instance.
        DLG.mButtonConfig = cfg
        dr = DLG.ShowDialog()
        Return dr
    End Function

    ''' <summary>
    ''' Sets the result that the caller of ShowDialog receives, then closes; the close is still
    ''' cancelled by FormClosing while a copy runs.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' Asks for a destination folder and warns if it already holds any file; only then does it
    ''' start DoCopy. Cancelling either dialog leaves the destination untouched.
    ''' </summary>
    Private Sub btnCopyToFlashDrive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyToFlashDrive.Click
        Dim fileList As System.IO.FileInfo()
        Dim dr As System.Windows.Forms.DialogResult

        Dim fBrowseDlg As New System.Windows.Forms.FolderBrowserDialog()
        fBrowseDlg.ShowNewFolderButton = True
        fBrowseDlg.Description = "Select empty USB Flash Drive where button configuration and video files are to be copied."
        dr = fBrowseDlg.ShowDialog()
        If dr = Windows.Forms.DialogResult.OK Then
            Dim Dir As New DirectoryInfo(fBrowseDlg.SelectedPath)
            Try
                ' GetFiles with AllDirectories throws UnauthorizedAccessException if any subfolder
                ' cannot be read, so the fallback checks only the top folder.
                fileList = Dir.GetFiles("*.*", SearchOption.AllDirectories)
            Catch ex As UnauthorizedAccessException
                fileList = Dir.GetFiles("*.*", SearchOption.TopDirectoryOnly)
            End Try
            ' The search covers all subdirectories when they can be read, so a file anywhere under
            ' the chosen folder triggers the warning.
            If fileList.Length Then
                ' Length is used as a Boolean, so any nonzero count shows the warning; only Cancel
                ' aborts, and OK goes on to copy over existing files.
                Dim dr2 As System.Windows.Forms.DialogResult
                dr2 = CodeProject.Dialog.MsgBox.Show(Me, "Warning! Destination contains files. Some files may be overwritten.", "", MessageBoxButtons.OKCancel)
                If dr2 = DialogResult.Cancel Then Exit Sub
            End If
            ' DoCopy receives the path exactly as chosen; every later destination path is built by
            ' appending a separator and a name to it.
            DoCopy(fBrowseDlg.SelectedPath)
        End If

    End Sub

    ''' <summary>
    ''' Builds everything the worker needs, in a fixed order: layout size, a fresh temp folder, the
    ''' six buttons, the idle loop, then the browser file list. Media paths go into filelist without
    ''' duplicates, and each playlist is tagged with the name it will be written under. Layout sites
    ''' are generated straight into DestDir, while their startup control files go to the temp folder
    ''' and are queued with the media.
    ''' </summary>
    Private Sub DoCopy(ByVal DestDir As String)
        Dim qs400Dir As String
        Dim qs400Prefix As String
        Dim TEMPDir As String
        Dim tempVal As String
        ' Rows are looked up by key with Rows.Find, which returns Nothing for an unknown key.
        ' Media that cannot be found are therefore skipped here without being reported.
        Dim DTM As DTMedia = Main.DataManager.DataTableMedia
        Dim DTI As DTImages = Main.DataManager.DataTableImages
        Dim DR As DataRow
        Dim filelist As List(Of String)
        Dim cfg As MP500ButtonConfiguration
        ' Playlist objects collected for the worker to convert and write, one for each button or
        ' idle loop that resolves to a stored playlist.
        Dim playList As List(Of PlayListObj) = New List(Of PlayListObj)
        Dim browserList As List(Of String) = New List(Of String)
        Dim errMsg As String = ""

        cfg = mButtonConfig

        filelist = New List(Of String)

        Dim buttonIdx As Integer

        'Determine layout resolution
        Dim layoutW As Integer = 1920
        ' The chosen resolution is passed to each MP500Website below; it is 1920x1080 unless the
        ' 720 option is checked.
        Dim layoutH As Integer = 1080
        If rb720.Checked Then
            layoutW = 1280
            layoutH = 720
        End If

        qs400Prefix = "qs400_1"
        TEMPDir = Path.GetTempPath()

        ' GetTempPath ends with a directory separator, so plain concatenation yields the qs400_1
        ' folder inside the temp directory.
        qs400Dir = TEMPDir + qs400Prefix
        ' A failure to create the folder is ignored. Later writes into it then fail, and their
        ' files are not queued, because a path is added only when StringToFile returns True.
        If Not Directory.Exists(qs400Dir) Then
            Try
                Directory.CreateDirectory(qs400Dir)
            Catch ex As Exception
            End Try
        Else
            ' An existing folder is reused after its subfolders are removed; see
            ' DeleteAllSubDirsAndFiles for what remains.
            DeleteAllSubDirsAndFiles(qs400Dir)
        End If

        'Handle buttons on remote
        For buttonIdx = 0 To 5
            ' Buttons are indexed 0 to 5. Index n produces playlist tag H(n+3), which is H3 to H8,
            ' and startup control file H(n+10), which is H10 to H15. The idle loop uses H9 and
            ' H16, so none of these names collide.
            Dim buttonConfig As MP500SingleButtonConfig

            buttonConfig = cfg.ButtonConfigurationList(buttonIdx)
            ' A disabled button contributes no files, playlists or websites.
            If buttonConfig.Enabled = False Then Continue For

            ' Each button takes exactly one of three branches by source type; any other type adds
            ' nothing.
            If cfg.ButtonSourceType(buttonIdx) = MP500ButtonConfiguration.MP500SourceTypes.video Then
                tempVal = cfg.ButtonConfigurationList(buttonIdx).SourceValue
                ' For a video source, SourceValue is the media table key. The row's path is added
                ' once, even if several buttons use the same clip.
                DR = DTM.Table.Rows.Find(tempVal)
                If Not IsNothing(DR) Then
                    tempVal = CType(DTM.GetData(DR, 1, tempVal), String)
                    If Not filelist.Contains(tempVal) Then
                        filelist.Add(tempVal)
                    End If
                End If
            ElseIf cfg.ButtonSourceType(buttonIdx) = MP500ButtonConfiguration.MP500SourceTypes.playlist Then
                ' For a playlist source, SourceValue is the key into the playlist info table,
                ' whose column 2 holds the serialized PlayListObj.
                tempVal = cfg.ButtonConfigurationList(buttonIdx).SourceValue
                Dim pl As String
                Dim RowP As DataRow
                If tempVal.Length Then
                    pl = tempVal
                    Dim DTP As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo
                    RowP = DTP.Table.Rows.Find(pl)
                    Dim NewOb As New PlayListObj
                    Dim ConvObj As New PlayListObj
                    ' If the stored text is empty, the fresh PlayListObj created above is still
                    ' tagged and queued, so the worker still writes a playlist file for this
                    ' button.
                    If IsNothing(RowP) = False Then
                        Dim NewTag As String = CType(DTP.GetData(RowP, 2, ""), String)
                        If (NewTag.Length) Then
                            NewOb = PlayListObj.DeSerialize(NewTag)
                            ' Only image and video items add files. Image names are looked up in
                            ' the images table and video names in the media table; channel tuner
                            ' items need no file.
                            For x = 0 To NewOb.PlayList.Count - 1
                                Dim ListItem As PlaylistItem = NewOb.PlayList(x)
                                If ListItem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                                    tempVal = ListItem.FileName
                                    DR = DTI.Table.Rows.Find(tempVal)
                                    If Not IsNothing(DR) Then
                                        tempVal = CType(DTM.GetData(DR, 1, tempVal), String)
                                        If Not filelist.Contains(tempVal) Then
                                            filelist.Add(tempVal)
                                        End If
                                    End If
                                ElseIf ListItem.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                                    tempVal = ListItem.FileName
                                    DR = DTM.Table.Rows.Find(tempVal)
                                    If Not IsNothing(DR) Then
                                        tempVal = CType(DTM.GetData(DR, 1, tempVal), String)
                                        If Not filelist.Contains(tempVal) Then
                                            filelist.Add(tempVal)
                                        End If
                                    End If
                                ElseIf ListItem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                                End If
                            Next
                        End If
                        'Setting the Tag of the new playlist object to be H3, H4 ... H8
                        NewOb.Tag = "H" & (buttonIdx + 3)
                        ' The tag doubles as the destination file name. The worker lowercases it,
                        ' so buttonIdx 2 writes a file named h5.
                        playList.Add(NewOb)
                    End If
                End If
            ElseIf cfg.ButtonSourceType(buttonIdx) = MP500ButtonConfiguration.MP500SourceTypes.playlist_layout Then
                Dim pl As String
                Dim layout As String
                Dim duration As Integer
                pl = ""
                layout = ""
                duration = 0

                tempVal = cfg.ButtonConfigurationList(buttonIdx).SourceValue
                ' A playlist_layout source packs a playlist key, a layout key and a duration into
                ' one string. The three outputs are preset to empty and 0, so any part the parser
                ' leaves unset is skipped below.
                MP500ButtonConfiguration.ParsePlaylistLayoutString(tempVal, pl, layout, duration)

                'Handle playlist part
                If pl.Length Then
                    Dim RowP As DataRow
                    Dim DTP As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo
                    ' The playlist part is handled exactly like a plain playlist source, including
                    ' the H(n+3) tag.
                    RowP = DTP.Table.Rows.Find(pl)
                    Dim NewOb As New PlayListObj
                    Dim ConvObj As New PlayListObj
                    If IsNothing(RowP) = False Then
                        Dim NewTag As String = CType(DTP.GetData(RowP, 2, ""), String)
                        If (NewTag.Length) Then
                            NewOb = PlayListObj.DeSerialize(NewTag)
                            For x = 0 To NewOb.PlayList.Count - 1
                                Dim ListItem As PlaylistItem = NewOb.PlayList(x)
                                If ListItem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                                    tempVal = ListItem.FileName
                                    DR = DTI.Table.Rows.Find(tempVal)
                                    If Not IsNothing(DR) Then
                                        tempVal = CType(DTM.GetData(DR, 1, tempVal), String)
                                        If Not filelist.Contains(tempVal) Then
                                            filelist.Add(tempVal)
                                        End If
                                    End If
                                ElseIf ListItem.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                                    tempVal = ListItem.FileName
                                    DR = DTM.Table.Rows.Find(tempVal)
                                    If Not IsNothing(DR) Then
                                        tempVal = CType(DTM.GetData(DR, 1, tempVal), String)
                                        If Not filelist.Contains(tempVal) Then
                                            filelist.Add(tempVal)
                                        End If
                                    End If
                                ElseIf ListItem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                                End If
                            Next
                        End If
                        'Setting the Tag of the new playlist object to be H3, H4 ... H8
                        NewOb.Tag = "H" & (buttonIdx + 3)
                        playList.Add(NewOb)
                    End If
                End If

                'Handle layout part
                If layout.Length Then
                    Dim RowT As DataRow
                    Dim DTT As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
                    ' The layout key selects a template row whose column 2 holds the serialized
                    ' LayoutCanvas. The canvas is then renamed to the key, so every name derived
                    ' from CanvasName follows the key.
                    RowT = DTT.Table.Rows.Find(layout)

                    Dim layoutObj As LayoutCanvas = Nothing
                    ' For buttonIdx 0 these give H10 for the startup control file and H3 for the
                    ' website, the same tag as this button's playlist.
                    Dim websiteStartup As String = "H" & (buttonIdx + 10)
                    Dim websiteImportFN_Tag As String = "H" & (buttonIdx + 3)
                    Dim bOK As Boolean = False

                    If Not IsNothing(RowT) Then
                        Dim tval As String = CType(DTT.GetData(RowT, 2, ""), String)
                        If (tval.Length) Then
                            layoutObj = LayoutCanvas.DeSerialize(tval)
                            layoutObj.CanvasName = layout
                            bOK = True
                        End If
                    End If

                    'Create website files for MP500 platform
                    '
                    'Website-1.html or website-1.html (startup file)
                    'Website-1/index.html
                    'Website-1/css/main.css
                    'Website-1/js/main.js
                    'Website-1/Media/....
                    '
                    If bOK Then
                        Dim mped2Layout As MP500Website

                        ' The site is written directly into DestDir. Its name is the web-safe
                        ' canvas name followed by the 1-based button number, so buttonIdx 0
                        ' appends 1.
                        mped2Layout = New MP500Website(0, 0, 1024, 768, layoutW, layoutH, websiteImportFN_Tag)
                        If Not mped2Layout.GenerateWebSite(layoutObj, _
                                                           String.Format("{0}{1}", WebsiteUtil.WebSafeName(layoutObj.CanvasName), buttonIdx + 1), _
                                                           DestDir, _
                                                           layoutObj.CanvasName, _
                                                           errMsg) Then
                            ' A failed site is reported, but the startup file is still written and
                            ' the loop continues with the next button.
                            MessageBox.Show("Failed to create Website: " & errMsg)
                        End If

                        'Create website xxx.html for startup 
                        Dim htmlObjStartupFN As String = websiteStartup
                        ' This must match the name given to GenerateWebSite with .html appended,
                        ' because the control file below points the browser layer at it.
                        Dim htmlWebsiteStartupFN As String = String.Format("{0}{1}.html", WebsiteUtil.WebSafeName(layoutObj.CanvasName), buttonIdx + 1)
                        Dim abody As String
                        abody = "[CONTROL]" & vbCrLf
                        abody += "PlaylistVersion=2.0" + vbNewLine
                        abody += "LayerNumber=0" + vbNewLine
                        abody += "LayerType=Browser" + vbNewLine
                        abody += "[LIST]" + vbNewLine
                        ' With duration 30 the entry reads ENTRY1 = BROWSER, name.html,
                        ' duration=30; with 0 or less no duration is given.
                        If duration > 0 Then
                            'xxxx.html is playing for a fix number of seconds
                            abody += String.Format("ENTRY1 = BROWSER, {0}, duration={1}" & vbCrLf, htmlWebsiteStartupFN, duration)
                        Else
                            'xxxx.html is running forever. Any playlist specified will run along side the playlist
                            '(hence the need for preserving the playlist's alpha blending parameter).
                            abody += String.Format("ENTRY1 = BROWSER, {0}" & vbCrLf, htmlWebsiteStartupFN)
                        End If
                        ' The control file is written to the temp folder under the lowercased tag,
                        ' for example h10. It is then queued with the media, so the worker copies
                        ' it to the root of DestDir.
                        If (FileUtils.StringToFile(abody, qs400Dir + "\" + htmlObjStartupFN.ToLower(), "")) Then
                            filelist.Add(qs400Dir + "/" + htmlObjStartupFN.ToLower())
                        End If

                    End If
                End If
            End If
        Next

        'Process Idle Loop
        If cfg.IdleLoopConfiguration.Enabled Then
            ' The idle loop uses the same three source types as the buttons, but with fixed tags
            ' instead of ones based on the index.
            If cfg.IdleLoopSourceType() = MP500ButtonConfiguration.MP500SourceTypes.video Then
                tempVal = cfg.IdleLoopConfiguration.SourceValue
                DR = DTM.Table.Rows.Find(tempVal)
                If Not IsNothing(DR) Then
                    tempVal = CType(DTM.GetData(DR, 1, tempVal), String)
                    If Not filelist.Contains(tempVal) Then
                        filelist.Add(tempVal)
                    End If
                End If
            ElseIf cfg.IdleLoopSourceType() = MP500ButtonConfiguration.MP500SourceTypes.playlist Then
                tempVal = cfg.IdleLoopConfiguration.SourceValue
                Dim pl As String
                Dim RowP As DataRow
                If tempVal.Length Then
                    pl = tempVal
                    Dim DTP As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo
                    RowP = DTP.Table.Rows.Find(pl)
                    Dim NewOb As New PlayListObj
                    Dim ConvObj As New PlayListObj
                    If IsNothing(RowP) = False Then
                        Dim NewTag As String = CType(DTP.GetData(RowP, 2, ""), String)
                        If (NewTag.Length) Then
                            NewOb = PlayListObj.DeSerialize(NewTag)
                            For x = 0 To NewOb.PlayList.Count - 1
                                Dim ListItem As PlaylistItem = NewOb.PlayList(x)
                                If ListItem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                                    tempVal = ListItem.FileName
                                    DR = DTI.Table.Rows.Find(tempVal)
                                    If Not IsNothing(DR) Then
                                        tempVal = CType(DTM.GetData(DR, 1, tempVal), String)
                                        If Not filelist.Contains(tempVal) Then
                                            filelist.Add(tempVal)
                                        End If
                                    End If
                                ElseIf ListItem.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                                    tempVal = ListItem.FileName
                                    DR = DTM.Table.Rows.Find(tempVal)
                                    If Not IsNothing(DR) Then
                                        tempVal = CType(DTM.GetData(DR, 1, tempVal), String)
                                        If Not filelist.Contains(tempVal) Then
                                            filelist.Add(tempVal)
                                        End If
                                    End If
                                ElseIf ListItem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                                End If
                            Next
                        End If
                        ' The fixed tag H9 sits between the button tags H3 to H8 and the startup
                        ' files from H10, so the idle loop playlist never replaces a button's.
                        NewOb.Tag = "H9"
                        playList.Add(NewOb)
                    End If
                End If
            ElseIf cfg.IdleLoopSourceType() = MP500ButtonConfiguration.MP500SourceTypes.playlist_layout Then
                Dim pl As String
                Dim layout As String
                Dim duration As Integer
                pl = ""
                layout = ""
                duration = 0

                tempVal = cfg.IdleLoopConfiguration.SourceValue
                ' Same combined string as for a button. The parsed duration is not used in this
                ' branch, so the idle website entry never carries one.
                MP500ButtonConfiguration.ParsePlaylistLayoutString(tempVal, pl, layout, duration)

                'Handle playlist part
                If pl.Length Then
                    Dim RowP As DataRow
                    Dim DTP As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo
                    RowP = DTP.Table.Rows.Find(pl)
                    Dim NewOb As New PlayListObj
                    Dim ConvObj As New PlayListObj
                    If IsNothing(RowP) = False Then
                        Dim NewTag As String = CType(DTP.GetData(RowP, 2, ""), String)
                        If (NewTag.Length) Then
                            NewOb = PlayListObj.DeSerialize(NewTag)
                            For x = 0 To NewOb.PlayList.Count - 1
                                Dim ListItem As PlaylistItem = NewOb.PlayList(x)
                                If ListItem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                                    tempVal = ListItem.FileName
                                    DR = DTI.Table.Rows.Find(tempVal)
                                    If Not IsNothing(DR) Then
                                        tempVal = CType(DTM.GetData(DR, 1, tempVal), String)
                                        If Not filelist.Contains(tempVal) Then
                                            filelist.Add(tempVal)
                                        End If
                                    End If
                                ElseIf ListItem.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                                    tempVal = ListItem.FileName
                                    DR = DTM.Table.Rows.Find(tempVal)
                                    If Not IsNothing(DR) Then
                                        tempVal = CType(DTM.GetData(DR, 1, tempVal), String)
                                        If Not filelist.Contains(tempVal) Then
                                            filelist.Add(tempVal)
                                        End If
                                    End If
                                ElseIf ListItem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                                End If
                            Next
                        End If
                        NewOb.Tag = "H9"
                        playList.Add(NewOb)
                    End If
                End If

                'Handle layout part
                If layout.Length Then
                    Dim RowT As DataRow
                    Dim DTT As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
                    RowT = DTT.Table.Rows.Find(layout)

                    Dim layoutObj As LayoutCanvas = Nothing
                    ' The idle loop uses fixed tags: startup control file "H16", playlist and
                    ' website tag "H9", and website suffix 7 in place of a button number.
                    Dim websiteStartup As String = "H16"
                    Dim websiteImportFN_Tag As String = "H9"
                    Dim bOK As Boolean = False

                    If Not IsNothing(RowT) Then
                        Dim tval As String = CType(DTT.GetData(RowT, 2, ""), String)
                        If (tval.Length) Then
                            layoutObj = LayoutCanvas.DeSerialize(tval)
                            layoutObj.CanvasName = layout
                            bOK = True
                        End If
                    End If

                    'Create website files for MP500 platform
                    '
                    'Website-1.html or website-1.html (startup file)
                    'Website-1/index.html
                    'Website-1/css/main.css
                    'Website-1/js/main.js
                    'Website-1/Media/....
                    '
                    If bOK Then
                        Dim mped2Layout As MP500Website

                        mped2Layout = New MP500Website(0, 0, 1024, 768, layoutW, layoutH, websiteImportFN_Tag)
                        ' Suffix 7 follows the button numbers 1 to 6, so the idle site name cannot
                        ' clash with a button's site built from the same layout.
                        If Not mped2Layout.GenerateWebSite(layoutObj, _
                                                           String.Format("{0}7", WebsiteUtil.WebSafeName(layoutObj.CanvasName)), _
                                                           DestDir, _
                                                           layoutObj.CanvasName, _
                                                           errMsg) Then
                            MessageBox.Show("Failed to create Website: " & errMsg)
                        End If

                        'Create website xxx.html for startup 
                        Dim htmlObjStartupFN As String = websiteStartup
                        Dim htmlWebsiteStartupFN As String = String.Format("{0}7.html", WebsiteUtil.WebSafeName(layoutObj.CanvasName))
                        Dim abody As String
                        abody = "[CONTROL]" & vbCrLf
                        abody += "PlaylistVersion=2.0" + vbNewLine
                        abody += "LayerNumber=0" + vbNewLine
                        abody += "LayerType=Browser" + vbNewLine
                        abody += "[LIST]" + vbNewLine
                        abody += "ENTRY1 = BROWSER, " + htmlWebsiteStartupFN + vbNewLine
                        ' Written as h16 in the temp folder and queued for the root of DestDir,
                        ' like the button startup files.
                        If (FileUtils.StringToFile(abody, qs400Dir + "\" + htmlObjStartupFN.ToLower(), "")) Then
                            filelist.Add(qs400Dir + "/" + htmlObjStartupFN.ToLower())
                        End If
                    End If
                End If
            End If
        End If

        'Gather browser related web site files
        If System.IO.Directory.Exists(qs400Dir + "/browser") Then
            ' Only files directly inside the temp browser folder are listed, and the worker copies
            ' them into the browser folder of DestDir. If the temp browser folder does not exist,
            ' the list stays empty.
            Dim Dir As New DirectoryInfo(qs400Dir + "/browser")
            Dim browserFileList As System.IO.FileInfo() = Dir.GetFiles("*.*", SearchOption.TopDirectoryOnly)
            For Each fil As FileInfo In browserFileList
                browserList.Add(fil.FullName)
            Next
        End If

        ' Progress is reset and the controls are disabled before the worker starts;
        ' EnableItems(True) in CopyFilesComplete undoes this.
        ProgressBar1.Value = 0
        ProgressBar1.Maximum = 100
        EnableItems(False)

        'Submit task to ThreadPool.
        Dim args As New ThreadParms()

        args.DestDir = DestDir
        args.filelist = filelist
        args.playlist = playList
        ' The config text is built here on the UI thread and passed to the worker as a string.
        args.xappcfgstr = mButtonConfig.MakeConfigFile()
        args.browserList = browserList
        ' Cleared before queuing, so a cancel from a previous run does not stop this one.
        m_bCancel = 0
        ' DoCopy returns at once; the end of the run is signalled only through CopyFilesComplete.
        ThreadPool.QueueUserWorkItem(AddressOf Me.CopyFilesThread, args)
    End Sub

    Private Sub DialogButtonUSBLoader_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ProgressBar1.Value = 0
    End Sub

    ''' <summary>
    ''' Toggles the inputs that could start a second copy or change settings, and mbAllowClose with
    ''' them, so the form cannot be closed in the middle of a copy.
    ''' </summary>
    Private Sub EnableItems(ByVal enable As Boolean)
        tbHelp.Enabled = enable
        GroupBox1.Enabled = enable
        btnCopyToFlashDrive.Enabled = enable
        mbAllowClose = enable
        gboxLayoutResolution.Enabled = enable
    End Sub

    Private Sub DialogButtonUSBLoader_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If mbAllowClose = False Then
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Copies one byte at a time and reports i*100/l every 1000 bytes. For a 10001-byte file l is
    ''' 10000, so byte 5000 reports 50.
    ''' </summary>
    Private Sub CopyFileWithProgress(ByVal src As String, ByVal dest As String)
        Dim fs1, fs2 As FileStream
        Dim l As Long
        fs1 = New FileStream(src, FileMode.Open)
        fs2 = New FileStream(dest, FileMode.Create)
        l = fs1.Length - 1
        For i As Long = 0 To l
            fs2.WriteByte(CByte(fs1.ReadByte()))
            If (i Mod 1000 = 0) Then
                Me.UpdateProgress((i * 100) / l)
            End If
        Next i
    End Sub
    'This delegate enables calls to this form's UpdateProgress method.
    Private Delegate Sub UpdateProgressDelgate(ByVal percent As Integer)

    Public Sub UpdateProgress(ByVal percent As Integer)

        ' Callable from any thread: off the UI thread, it calls itself again through Invoke, which
        ' blocks the caller until the bar is set on the UI thread.
        If (Me.InvokeRequired) Then
            Me.Invoke(New UpdateProgressDelgate(AddressOf UpdateProgress), New Object() {percent})
        Else
            ' Percent must lie between 0 and Maximum (100), or the ProgressBar throws.
            ProgressBar1.Value = percent
        End If

    End Sub


    Private Delegate Sub CopyFilesCompleteDelegate(ByVal errList As List(Of String))
    ''' <summary>
    ''' Ends a run on the UI thread: it re-enables the form, then lists each collected error on its
    ''' own line, or reports success when the list is empty. Cancellation is added as an error, so a
    ''' canceled run shows Copy failed with that reason.
    ''' </summary>
    Public Sub CopyFilesComplete(ByVal errList As List(Of String))

        If (Me.InvokeRequired) Then
            Me.Invoke(New CopyFilesCompleteDelegate(AddressOf CopyFilesComplete), New Object() {errList})
        Else
            Dim namelist As String
            EnableItems(True)

            If (errList.Count <> 0) Then
                namelist = ""
                For Each name As String In errList
                    namelist = namelist + name + vbCrLf
                Next
                CodeProject.Dialog.MsgBox.Show("Copy failed :" + vbCrLf + namelist, "")
            Else
                CodeProject.Dialog.MsgBox.Show("Copy successful!", "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Carries all inputs to the worker as one object, because QueueUserWorkItem passes a single
    ''' state argument.
    ''' </summary>
    Private Class ThreadParms
        Public DestDir As String = ""
        Public filelist As List(Of String)
        Public playlist As List(Of PlayListObj)
        Public xappcfgstr As String = ""
        Public browserList As List(Of String)
    End Class

    ''' <summary>
    ''' Runs on a thread-pool thread in four stages, each writing to DestDir: media files at the
    ''' root, then playlist files at the root, then browser files and xappcfg.txt in the browser
    ''' subfolder, then USB.CONF at the root. Most failures are recorded and the run continues;
    ''' cancellation or failing to create the browser folder ends it early. Each Return or Exit Sub
    ''' here is preceded by CopyFilesComplete.
    ''' </summary>
    Private Sub CopyFilesThread(ByVal args As ThreadParms)
        Dim errLst As List(Of String)
        Dim tnetPlayList As String
        Dim destdir As String
        Dim dummy As String = ""
        Dim smartCfgFN As String
        Dim browseSubDir As String

        errLst = New List(Of String)

        destdir = args.DestDir

        'Media file will be copied to the top level directory
        'PlayList files will also be copied to root directory
        'xappcfg.txt file will be copied to the /browser directory if there is browser related web site content
        '
        'Copy media
        '
        Dim totalCnt As Integer = args.filelist.Count
        Dim copyCnt As Integer = 0
        ' Only the file name is kept, so every queued file lands at the root of DestDir. Two
        ' sources sharing a name end up as one file, and the later copy wins.
        For Each srcFN As String In args.filelist
            If IsCanceled() Then
                errLst.Add("Operation canceled")
                CopyFilesComplete(errLst)
                Return
            End If
            Dim finfo As System.IO.FileInfo = New FileInfo(srcFN)
            If Not finfo.Exists Then
                errLst.Add("File not found, " + srcFN)
                Continue For
            End If
            Dim destFN As String = destdir + "\" + Path.GetFileName(srcFN)
            Try
                System.IO.File.Copy(srcFN, destFN, True)
            Catch ex As Exception
                errLst.Add("Failed to copy, " + srcFN + " to " + destFN)
                Continue For
            End Try
            copyCnt += 1
            ' Media copying fills 0 to 90 percent and counts successes only; with 6 files, the
            ' third success reports 3*90/6 = 45. Missing or failed files leave progress short of
            ' 90 at the end of this stage.
            UpdateProgress(copyCnt * 90 / totalCnt)
        Next

        'Generate and copy playlists
        '
        Dim playlist As PlayListObj
        For Each playlist In args.playlist
            ' Each PlayListObj is converted to text with the fixed arguments shown and written to
            ' the root under its lowercased tag, so Tag H5 becomes the file h5.
            tnetPlayList = TNETLoader.MakeTNETPlayList(playlist, 0, 0, 100, 100, False)
            Dim playName As String = Convert.ToString(playlist.Tag)
            playName = playName.ToLower()
            If Not (FileUtils.StringToFile(tnetPlayList, destdir + "\" + playName, dummy)) Then
                errLst.Add("Failed to copy playlist")
            End If
            ' Cancellation is checked after each playlist is written, whereas the copy loops check
            ' before each file.
            If IsCanceled() Then
                errLst.Add("Operation canceled")
                CopyFilesComplete(errLst)
                Return
            End If
        Next

        'Copy handle browser related web site files
        browseSubDir = destdir + "/browser"
        ' The browser folder is always created, even with no browser files, because xappcfg.txt is
        ' written into it next.
        If Not System.IO.Directory.Exists(browseSubDir) Then
            Try
                'CreateDirectory also creates all subdirectories on that path
                System.IO.Directory.CreateDirectory(browseSubDir)
            Catch ex As Exception
                errLst.Add("Unable to create " + browseSubDir)
                CopyFilesComplete(errLst)
                Exit Sub
            End Try
        End If
        For Each srcFN As String In args.browserList
            If IsCanceled() Then
                errLst.Add("Operation canceled")
                CopyFilesComplete(errLst)
                Return
            End If
            Dim finfo As System.IO.FileInfo = New FileInfo(srcFN)
            If Not finfo.Exists Then
                errLst.Add("File not found, " + srcFN)
                Continue For
            End If
            Dim destFN As String = destdir + "\browser\" + Path.GetFileName(srcFN)
            Try
                System.IO.File.Copy(srcFN, destFN, True)
            Catch ex As Exception
                errLst.Add("Failed to copy, " + srcFN + " to " + destFN)
            End Try
        Next

        'Copy xappcfg.txt file 
        If Not (FileUtils.StringToFile(args.xappcfgstr, browseSubDir + "\xappcfg.txt", dummy)) Then
            errLst.Add("Failed to copy xappcfg.txt")
        End If

        'Generate and copy USB.CONF to select copy mode
        '
        smartCfgFN = ""
        ' The option decides the contents of USB.CONF. When checked, the file holds two lines,
        ' DeleteImageMedia and CopyMode,smartCopyAndDelete; otherwise it holds the single line
        ' CopyMode,smartCopy.
        If (chkbDeleteUnused.Checked) Then
            smartCfgFN += "DeleteImageMedia" + vbCrLf
            smartCfgFN += "CopyMode,smartCopyAndDelete" + vbCrLf
        Else
            smartCfgFN += "CopyMode,smartCopy" + vbCrLf
        End If
        If Not (FileUtils.StringToFile(smartCfgFN, destdir + "\USB.CONF", dummy)) Then
            errLst.Add("Failed to copy USB.CONF")
        End If

        ' Set to 100 even when errors were recorded; the message in CopyFilesComplete is what
        ' tells success from failure.
        UpdateProgress(100)

        CopyFilesComplete(errLst)
    End Sub

    ''' <summary>
    ''' An Integer so that Interlocked and VolatileRead can be used. 0 means not canceled; Cancel
    ''' stores True, which converts to -1, and any nonzero value reads as canceled.
    ''' </summary>
    Dim m_bCancel As Integer = 0
    Public Sub Cancel()
        Interlocked.Exchange(m_bCancel, True)
    End Sub
    Public Function IsCanceled() As Boolean
        ' VolatileRead makes the worker see a value written by another thread rather than a cached
        ' one.
        If Thread.VolatileRead(m_bCancel) Then
            Return (True)
        Else
            Return (False)
        End If
    End Function

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens this page inside the help file configured on HelpProvider1 of Main.
        Dim pgName As String = "tools_6_Button_USB_loader.htm"
        Call Help.ShowHelp(Me, Main.HelpProvider1.HelpNamespace, pgName)
    End Sub


    ''' <summary>
    ''' Deletes each subfolder of topDir along with its contents; files directly in topDir stay and
    ''' can be overwritten by the next run. Any exception ends the loop silently, and the result is
    ''' always True.
    ''' </summary>
    Private Function DeleteAllSubDirsAndFiles(ByVal topDir As String) As Boolean
        Dim res As Boolean = True
        Dim subDir As String
        Try
            For Each subDir In System.IO.Directory.GetDirectories(topDir)
                System.IO.Directory.Delete(subDir, True)
            Next
        Catch ex As Exception
        End Try
        Return res
    End Function

End Class
