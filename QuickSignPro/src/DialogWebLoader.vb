' Edits, saves and publishes a web loader project in a Windows Forms dialog: an output folder, a
' web folder URL, a default playlist and layout, and a grid of schedules. Each grid row keeps its
' serialized schedule in column 6, and GetWLP rebuilds the whole project from the form and those
' strings. The project is serialized and compared with the savedWLPStr snapshot, which is
' refreshed on open, save and new, to decide whether to ask about saving. Publishing builds a
' content description from the referenced playlists and layouts and generates layout web files in
' temporary folders. It then writes content.xml, command.txt and USB.CONF to the output folder and
' hands the media and layout files to a FileCopier. EnableItems locks the form during a publish,
' and every ending path unlocks it and deletes the temporary folders.
Imports CelabsAPI, DorsatiaAPI = CelabsAPI
Imports EvlaLia
Imports System.IO
Imports CodeProject.Dialog
Imports EncryptionClassLibrary.Encryption

Public Class DialogWebLoader
    ''' <summary>
    ''' Backing table for the schedule grid; columns 1 to 5 are for display and column 6 holds the
    ''' serialized schedule that every read goes back to.
    ''' </summary>
    Private mDT As DTWebLoaderSchedule
    Private mDGV As DGVWebLoaderSchedules
    ''' <summary>
    ''' Serialized project as last opened, saved or newly created; a difference from a fresh
    ''' serialization means there are unsaved changes.
    ''' </summary>
    Private savedWLPStr As String = ""
    ''' <summary>
    ''' Cleared by EnableItems(False) while publishing, so FormClosing cancels any close until
    ''' publishing ends.
    ''' </summary>
    Private mbAllowClose As Boolean = True
    ''' <summary>
    ''' Copier for the running or last publish; kept so the cancel button can reach it.
    ''' </summary>
    Private mFC As FileCopier = Nothing
    ''' <summary>
    ''' Temporary folders holding generated layout files; they stay on disk until the copy that
    ''' reads them ends or publishing aborts.
    ''' </summary>
    Private mLayoutTempPaths As List(Of String)

    '====================================================
    ' Handles the OK button being clicked
    '====================================================
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    '====================================================
    ' Handles the Cancel button being clicked
    '====================================================
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogWebLoader_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is refused outright while a publish is in progress, before any save prompt.
        If Not mbAllowClose Then
            e.Cancel = True
            Exit Sub
        End If
        Dim wlp As WebLoaderProject
        Dim wlpStr As String
        Dim res As Windows.Forms.DialogResult

        wlp = Me.GetWLP
        wlpStr = wlp.Serialize
        ' Only a difference from the snapshot triggers the prompt, so an unchanged project closes
        ' silently.
        If wlpStr <> savedWLPStr Then
            res = MsgBox.Show("Save current changes?", , MessageBoxButtons.YesNo)
            If res = Windows.Forms.DialogResult.Yes Then
                ' With a known project path the file is overwritten; without one Save As is
                ' offered. A failed save or a cancelled dialog keeps the form open.
                If Me.tbProjectFile.Text.Length Then
                    If Not SaveProjectFile(Me.tbProjectFile.Text) Then
                        e.Cancel = True
                        Exit Sub
                    End If
                ElseIf Not SaveAs() Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If
    End Sub

    Private Sub btnSelectFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFolder.Click
        Dim dlg As New FolderBrowserDialog
        Dim res As Windows.Forms.DialogResult

        dlg.ShowNewFolderButton = True
        dlg.Description = "Files will be copied from player to the selected folder."
        ' The chosen path only fills the text box; publishing later checks that the folder exists.
        res = DlgBox.ShowDialog(dlg)
        If res = Windows.Forms.DialogResult.OK Then
            Me.tbOutputFolder.Text = dlg.SelectedPath
        End If
    End Sub

    Private Sub DialogWebLoader_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form is shown again after closing: its grid is wrapped once.
        If mDGV Is Nothing Then
            mDT = New DTWebLoaderSchedule
            mDGV = New DGVWebLoaderSchedules(DataGridView1, mDT)
            mDGV.DGV.Dock = DockStyle.None
            AddHandler mDGV.EditEvent, AddressOf ScheduleEditEvent
            AddHandler mDGV.DeleteEvent, AddressOf ScheduleDeleteEvent
            AddHandler mDGV.CopyEvent, AddressOf ScheduleCopyEvent
        End If

        ' Resets the bar left over from an earlier publish when the dialog is shown again.
        Me.ProgressBar1.Value = 0

        ' Both lists must be filled before a project is opened or created, because OpenProjectFile
        ' and NewProject select items in them by value or by index 0.
        FillDefaultPLList()
        FillDefaultLayoutList()

        If Me.tbProjectFile.Text <> "" Then
            ' A project path set before showing is loaded; if loading fails, the path and folder
            ' fields are cleared so a bad file is not kept as the target.
            If Not Me.OpenProjectFile(Me.tbProjectFile.Text) Then
                Me.tbProjectFile.Text = ""
                Me.tbOutputFolder.Text = ""
                Me.tbWebFolderURL.Text = ""
            End If
        Else
            NewProject()
        End If

        ' Binding starts after the rows are loaded, so the grid first shows the opened or empty
        ' project.
        mDGV.StartDataBinding()
    End Sub

    Private Sub FillDefaultPLList()
        Dim dm As DataManagerQS
        Dim pli As DTPlaylistInfo
        Dim dr As DataRow
        Dim plName As String
        Dim plDesc As String
        Dim s As String
        Dim idx As Integer = -1

        dm = Main.DataManager
        pli = dm.DataTablePlaylistInfo

        cbDefaultPL.Items.Clear()
        Me.cbDefaultPL.Items.Add(New cbItem("<none>", "<none>"))

        For Each dr In pli.Table.Rows
            plName = pli.GetData(dr, 0, "?")
            plDesc = pli.GetData(dr, 1, "")
            ' The display text adds the description when there is one, e.g. name "Lobby" with
            ' description "Morning" shows "Lobby - Morning", while the stored value stays "Lobby".
            If plDesc.Length Then
                s = plName & " - " & plDesc
            Else
                s = plName
            End If
            Me.cbDefaultPL.Items.Add(New cbItem(s, plName))
        Next

        If Me.cbDefaultPL.Items.Count Then Me.cbDefaultPL.SelectedIndex = 0

    End Sub

    Private Sub FillDefaultLayoutList()
        Dim dm As DataManagerQS
        Dim ti As DTTemplateInfo
        Dim dr As DataRow
        Dim name As String
        Dim desc As String
        Dim s As String
        Dim idx As Integer = -1

        dm = Main.DataManager
        ti = dm.DataTableTemplateInfo

        cbDefaultLayout.Items.Clear()
        Me.cbDefaultLayout.Items.Add(New cbItem("<none>", "<none>"))

        For Each dr In ti.Table.Rows
            name = ti.GetData(dr, 0, "?")
            desc = ti.GetData(dr, 1, "")
            If desc.Length Then
                s = name & " - " & desc
            Else
                s = name
            End If
            Me.cbDefaultLayout.Items.Add(New cbItem(s, name))
        Next

        If Me.cbDefaultLayout.Items.Count Then Me.cbDefaultLayout.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Combo box entry that shows Text and carries Value; GetWLP and OpenProjectFile read and match
    ''' on Value only.
    ''' </summary>
    Private Class cbItem
        Public Text As String = ""
        Public Value As String = ""
        Public Overrides Function ToString() As String
            Return Text
        End Function
        Public Sub New(ByVal cbText As String, ByVal cbValue As String)
            Text = cbText
            Value = cbValue
        End Sub
    End Class

    Private Class ContentFile
        Public Name As String = ""
        Public Type As String = ""
        Public Sub New(ByVal name As String, ByVal type As String)
            Me.Name = name
            Me.Type = type
        End Sub
    End Class

    Private Sub btnNewSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewSchedule.Click
        Dim wlps As New WLPSchedule
        Dim res As Windows.Forms.DialogResult

        ' The row is added only if the schedule dialog returns OK; AcceptChanges leaves it
        ' Unchanged like every other row.
        res = DialogWLSchedule.NewSchedule(wlps)
        If res = Windows.Forms.DialogResult.OK Then
            Dim row As DataRow
            row = mDT.Table.NewRow
            SetScheduleRow(row, wlps)
            mDT.Table.Rows.Add(row)
            mDT.Table.AcceptChanges()
        End If
    End Sub

    Private Sub btnPublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPublish.Click

        ' Publishing needs an existing folder; an empty or missing path stops here before the form
        ' is locked.
        If Me.tbOutputFolder.Text.Length = 0 Then
            MsgBox.Show("Please select a valid output folder.")
            Exit Sub
        End If

        If Not Directory.Exists(Me.tbOutputFolder.Text) Then
            MsgBox.Show("Please select an existing output folder.")
            Exit Sub
        End If

        ' The form is locked before DoPublish; DoPublish or CopyComplete unlocks it on every path.
        EnableItems(False)

        DoPublish(Me.tbOutputFolder.Text)
    End Sub


    '====================================================
    ' This function reads a project file and sets the dialog settings based on
    ' that file.  It returns true if the file opened successfully.
    '====================================================
    Private Function OpenProjectFile(ByVal fname As String) As Boolean
        Dim wlpStr As String
        Dim tmpstr As String = ""
        Dim wlp As WebLoaderProject
        Dim wls As WLPSchedule
        Dim row As DataRow

        ' An unreadable or empty file gives empty text and is treated as a failure to open.
        wlpStr = FileUtils.FileToString(fname, tmpstr)
        If wlpStr.Length = 0 Then
            MsgBox.Show("Unable to open: " & fname)
            Return False
        End If


        ' Text that does not deserialize into a project is rejected without touching the form.
        wlp = WebLoaderProject.DeSerialize(wlpStr)
        If IsNothing(wlp) Then
            MsgBox.Show("Invalid project file: " & fname)
            Return False
        End If

        Me.tbOutputFolder.Text = wlp.ouput_folder
        Me.tbWebFolderURL.Text = wlp.url_to_web_folder

        If wlp.default_pl.Length = 0 Then
            Me.cbDefaultPL.SelectedIndex = 0
        Else
            Dim found As Boolean = True
            For Each itm As cbItem In Me.cbDefaultPL.Items
                If itm.Value = wlp.default_pl Then
                    Me.cbDefaultPL.SelectedItem = itm
                    found = False
                    Exit For
                End If
            Next
            If found Then
                MsgBox.Show("Default playlist not found: " & wlp.default_pl)
                Me.cbDefaultPL.SelectedIndex = 0
            End If
        End If

        If wlp.default_layout.Length = 0 Then
            Me.cbDefaultLayout.SelectedIndex = 0
        Else
            Dim found As Boolean = True
            For Each itm As cbItem In Me.cbDefaultLayout.Items
                If itm.Value = wlp.default_layout Then
                    Me.cbDefaultLayout.SelectedItem = itm
                    found = False
                    Exit For
                End If
            Next
            If found Then
                MsgBox.Show("Default layout not found: " & wlp.default_layout)
                Me.cbDefaultLayout.SelectedIndex = 0
            End If
        End If

        ' Existing rows are dropped before the project's schedules are loaded, so opening replaces
        ' the schedules instead of adding to them.
        mDT.Table.Rows.Clear()
        mDT.Table.AcceptChanges()

        For Each wls In wlp.schedules
            row = mDT.Table.NewRow
            SetScheduleRow(row, wls)
            mDT.Table.Rows.Add(row)
            mDT.Table.AcceptChanges()
        Next

        ' The snapshot is the file's text as read, so the project counts as unchanged only while a
        ' fresh serialization reproduces that text.
        savedWLPStr = wlpStr

        Return True
    End Function

    ''' <summary>
    ''' Writes a schedule into the display columns 1 to 5 and stores its full serialization in
    ''' column 6, which GetWLP, edit and copy read back.
    ''' </summary>
    Private Function SetScheduleRow(ByRef row As DataRow, ByVal wlps As WLPSchedule) As DataRow

        mDT.SetData(row, 1, wlps.playlist_name)

        mDT.SetData(row, 2, wlps.layout_name)

        mDT.SetData(row, 3, wlps.start_time)

        mDT.SetData(row, 4, wlps.end_time)

        mDT.SetData(row, 5, wlps.MakeEnabledDaysString)

        mDT.SetData(row, 6, wlps.Serialize)

        Return row
    End Function

    '====================================================
    ' Triggered when the Edit button is clicked on the datagrid for a schedule row item.
    '====================================================
    Private Sub ScheduleEditEvent(ByVal row As DataRow)
        Dim wlpsStr As String
        Dim wlpsOrg As WLPSchedule
        Dim wlpsNew As WLPSchedule
        Dim res As Windows.Forms.DialogResult

        ' The schedule is rebuilt from column 6, not from the display columns.
        wlpsStr = mDT.GetData(row, 6)

        wlpsOrg = WLPSchedule.DeSerialize(wlpsStr)
        If IsNothing(wlpsOrg) Then
            MsgBox.Show("Error reading schedule data")
            Exit Sub
        End If

        wlpsNew = New WLPSchedule

        ' The original is passed alongside an empty schedule, and the row is rewritten from the
        ' new one only on OK.
        res = DialogWLSchedule.EditSchedule(wlpsOrg, wlpsNew)

        If res = Windows.Forms.DialogResult.OK Then
            SetScheduleRow(row, wlpsNew)
            mDT.Table.AcceptChanges()
        End If

    End Sub


    '====================================================
    ' Triggered when the Delete button is clicked on the datagrid for a schedule row item.
    '====================================================
    Private Sub ScheduleDeleteEvent(ByVal row As DataRow)

        ' Delete followed by AcceptChanges removes the row for good, so GetWLP never meets a row
        ' in the Deleted state when it walks the table.
        row.Delete()
        mDT.Table.AcceptChanges()

    End Sub

    '====================================================
    ' Triggered when the Copy button is clicked on the datagrid for a schedule row item.
    '====================================================
    Private Sub ScheduleCopyEvent(ByVal row As DataRow)
        Dim wlpsStr As String
        Dim wlpsOrg As WLPSchedule
        Dim newRow As DataRow

        wlpsStr = mDT.GetData(row, 6)

        ' The copy comes from a new deserialization of the stored string and is appended at the
        ' end of the table.
        wlpsOrg = WLPSchedule.DeSerialize(wlpsStr)
        If IsNothing(wlpsOrg) Then
            MsgBox.Show("Error reading schedule data")
            Exit Sub
        End If

        newRow = mDT.Table.NewRow

        SetScheduleRow(newRow, wlpsOrg)

        mDT.Table.Rows.Add(newRow)
        mDT.Table.AcceptChanges()

    End Sub

    '====================================================
    ' Triggered when the Open is selected in the Project menu.
    '====================================================
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Dim dlg As New OpenFileDialog

        dlg.Filter = "Web Loader Project File (*.xml)|*.xml"

        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' The path field is updated only after a successful load, so a failed open keeps the
        ' current project and path.
        If OpenProjectFile(dlg.FileName) Then tbProjectFile.Text = dlg.FileName

    End Sub


    '====================================================
    ' Creates a new project file
    '====================================================
    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        Dim wlp As WebLoaderProject
        Dim wlpStr As String

        wlp = GetWLP()
        ' A project that cannot be rebuilt from the rows skips the save prompt and is discarded.
        If IsNothing(wlp) Then
            '  Do nothing
        Else
            wlpStr = wlp.Serialize

            If savedWLPStr <> wlpStr Then
                Dim res As Windows.Forms.DialogResult
                res = MsgBox.Show("Save current changes?", , MessageBoxButtons.YesNo)
                If res = Windows.Forms.DialogResult.Yes Then
                    ' If saving fails or Save As is cancelled, the current project is kept.
                    If Me.tbProjectFile.Text.Length Then
                        If Not SaveProjectFile(Me.tbProjectFile.Text) Then Exit Sub
                    ElseIf Not SaveAs() Then
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' Reached when there is nothing to save, the user declines, or the save succeeds.
        NewProject()
    End Sub
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        If Me.tbProjectFile.Text.Length Then
            ' The result is ignored here; SaveProjectFile has already reported a failure and left
            ' the snapshot unchanged.
            SaveProjectFile(Me.tbProjectFile.Text)
        Else
            SaveAs()
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveAs()
    End Sub

    ''' <summary>
    ''' Returns True only when the user picks a file and the save succeeds; the project path changes
    ''' only in that case.
    ''' </summary>
    Private Function SaveAs() As Boolean
        Dim dlg As New SaveFileDialog
        Dim res As Windows.Forms.DialogResult

        dlg.Filter = "Web Loader Project File (*.xml)|*.xml"
        res = dlg.ShowDialog()
        If res = Windows.Forms.DialogResult.OK Then
            If SaveProjectFile(dlg.FileName) Then
                Me.tbProjectFile.Text = dlg.FileName
            Else
                Return False
            End If
        Else
            Return False
        End If
        Return True
    End Function
    '====================================================
    ' Saves the current project file to disk
    '====================================================
    Private Function SaveProjectFile(ByVal fname As String) As Boolean
        Dim wlp As WebLoaderProject
        Dim wlpStr As String

        wlp = GetWLP()
        ' GetWLP returns Nothing when any row's stored schedule fails to deserialize, and nothing
        ' is written then.
        If IsNothing(wlp) Then
            MsgBox.Show("Error reading schedule data")
            Return False
        End If

        wlpStr = wlp.Serialize

        If wlpStr.Length = 0 Then
            MsgBox.Show("Error saving data")
            Return False
        End If

        Dim tmpstr As String = ""

        If Not FileUtils.StringToFile(wlpStr, fname, tmpstr) Then
            MsgBox.Show("Failed to save: " & fname)
            Return False
        End If

        ' The snapshot is updated only after the write succeeds, so a failed save still counts as
        ' unsaved changes.
        savedWLPStr = wlpStr

        Return True
    End Function

    '====================================================
    ' Create a new empty project file
    '====================================================
    Private Sub NewProject()

        Me.tbProjectFile.Text = ""
        Me.tbOutputFolder.Text = ""
        Me.tbWebFolderURL.Text = ""
        Me.cbDefaultLayout.SelectedIndex = 0
        Me.cbDefaultPL.SelectedIndex = 0

        mDT.Table.Rows.Clear()
        mDT.Table.AcceptChanges()

        ' The snapshot is taken from the emptied form, so a new project does not count as
        ' modified.
        Dim wlp As WebLoaderProject = GetWLP()
        savedWLPStr = wlp.Serialize()
    End Sub

    '====================================================
    ' Return the current project file settings
    '====================================================
    Private Function GetWLP() As WebLoaderProject
        Dim wlp As New WebLoaderProject
        Dim row As DataRow
        Dim wlps As WLPSchedule
        Dim wlpsStr As String
        Dim cbi As cbItem

        wlp.ouput_folder = Me.tbOutputFolder.Text
        wlp.url_to_web_folder = Me.tbWebFolderURL.Text

        cbi = Me.cbDefaultPL.SelectedItem
        wlp.default_pl = cbi.Value
        cbi = Me.cbDefaultLayout.SelectedItem
        wlp.default_layout = cbi.Value

        For Each row In mDT.Table.Rows
            wlpsStr = mDT.GetData(row, 6)

            wlps = WLPSchedule.DeSerialize(wlpsStr)
            ' One bad schedule string makes the whole result Nothing, not a project with that
            ' schedule left out.
            If IsNothing(wlps) Then Return Nothing
            wlp.schedules.Add(wlps)
        Next

        Return wlp
    End Function

    '====================================================
    ' Build the output by copying required files to the specified output folder
    '====================================================
    Public Sub DoPublish(ByVal DestDir As String)


        ' Collects every problem found while building; any entry stops the copy step later.
        Dim fileInfoList As New List(Of String)
        Dim errStr As String = ""
        Dim copyFiles As New List(Of String)

        Dim wlp As WebLoaderProject = GetWLP()

        Dim content As New DorsatiaAPI.content("", "QS600", False)
        ' Build any playlists necessary
        Dim playListNames As New List(Of String)
        Dim layoutNames As New List(Of String)

        ' Reset for each publish; every generated layout folder is recorded here so each ending
        ' path can delete it.
        mLayoutTempPaths = New List(Of String)

        If wlp.default_pl.Length AndAlso wlp.default_pl <> "<none>" Then
            playListNames.Add(wlp.default_pl)
        End If

        If wlp.default_layout.Length AndAlso wlp.default_layout <> "<none>" Then
            layoutNames.Add(wlp.default_layout)
        End If

        ' Names used by schedules are appended once each in first-use order, and these list
        ' positions later become the schedule indexes.
        For Each wls As WLPSchedule In wlp.schedules
            If wls.playlist_name.Length AndAlso wls.playlist_name <> "<none>" Then
                If Not playListNames.Contains(wls.playlist_name) Then
                    playListNames.Add(wls.playlist_name)
                End If
            End If

            If wls.layout_name.Length AndAlso wls.layout_name <> "<none>" Then
                If Not layoutNames.Contains(wls.layout_name) Then
                    layoutNames.Add(wls.layout_name)
                End If
            End If

        Next

        Dim mda As DTMedia = Main.DataManager.DataTableMedia
        Dim imd As DTImages = Main.DataManager.DataTableImages
        Dim chnli As DTChannelInfo = Main.DataManager.DataTableChannelInfo

        With content
            .servers = New content_server_element
            .servers.server_items.Add(New server_item_element(0, "$CCMSERVER$/$FILE$"))
        End With

        Dim fileIndex As Integer = 0

        Dim i As Integer = 0
        ' Each playlist that is found gets a content playlist element numbered by fileIndex; a
        ' missing one is only logged, which also blocks the copy.
        For Each plName As String In playListNames

            Dim pli As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo
            Dim dr As DataRow = pli.Table.Rows.Find(plName)
            Dim pl As New PlayListObj
            Dim plFile As String = ""
            Dim plFileIndex As Integer = 0

            If IsNothing(dr) Then
                fileInfoList.Add("Playlist not found: " & plName)
            Else
                Dim cpe As New content_playlist_element(fileIndex, plName)
                fileIndex += 1

                Dim strData As String = pli.GetData(dr, 2, "")
                If strData.Length Then
                    ' Image and video items are looked up in their tables, registered in the
                    ' content file list and queued for copying; the entry index comes back from
                    ' AddFileToContent.
                    pl = PlayListObj.DeSerialize(strData)

                    For i2 As Integer = 0 To pl.PlayList.Count - 1
                        Dim pli2 As PlaylistItem = pl.PlayList.Item(i2)
                        Dim fileRow As DataRow

                        If pli2.Type = PlaylistItem.PlaylistItemType.pliImage Then
                            plFile = pli2.FileName
                            fileRow = imd.Table.Rows.Find(plFile)
                            If Not IsNothing(fileRow) Then
                                plFile = mda.GetData(fileRow, 1, plFile)
                                If AddFileToContent(content, "img", plFile, plFileIndex, errStr) Then
                                    If Not copyFiles.Contains(plFile) Then copyFiles.Add(plFile)
                                    ' Image entries carry the playlist item's duration; video
                                    ' entries below pass -1 instead.
                                    cpe.pl_items.Add(New pl_item_element("img", plFileIndex, pli2.Duration))
                                Else
                                    fileInfoList.Add("File not found: " & plFile)
                                End If
                            Else
                                fileInfoList.Add("File no longer available: " & plFile)
                            End If

                        ElseIf pli2.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                            plFile = pli2.FileName
                            fileRow = mda.Table.Rows.Find(plFile)
                            If Not IsNothing(fileRow) Then
                                plFile = mda.GetData(fileRow, 1, plFile)
                                If AddFileToContent(content, "vid", plFile, plFileIndex, errStr) Then
                                    If Not copyFiles.Contains(plFile) Then copyFiles.Add(plFile)
                                    cpe.pl_items.Add(New pl_item_element("vid", plFileIndex, -1))
                                Else
                                    fileInfoList.Add("File not found: " & plFile)
                                End If
                            Else
                                fileInfoList.Add("File no longer available: " & plFile)
                            End If

                        ElseIf pli2.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then

                            ' Channel tuner items are logged as unsupported, which blocks the
                            ' copy.
                            fileInfoList.Add("Channel types not currently supported  in playlist: " & plName)

                        End If
                    Next
                End If
                content.playlists.Add(cpe)
            End If
        Next

        Dim layoutIndex As Integer = 0

        ' Process layouts next
        For Each lyName As String In layoutNames
            Dim ti As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
            Dim dr As DataRow = ti.Table.Rows.Find(lyName)
            Dim ly As LayoutCanvas
            Dim lyFile As String = ""
            Dim lyFileIndex As Integer = 0

            If IsNothing(dr) Then
                fileInfoList.Add("Layout not found: " & lyName)
            Else
                Dim cle As New content_layout_element(layoutIndex, lyName)
                layoutIndex += 1

                Dim strData As String = ti.GetData(dr, 2, "")
                If strData.Length Then
                    ly = LayoutCanvas.DeSerialize(strData)
                    If IsNothing(ly) Then
                        fileInfoList.Add("Invalid layout: " & lyName)
                        Continue For
                    End If

                    Dim lzvid As LZVideoMP500 = Nothing
                    Dim lztxt As LZText
                    ' Only the first video zone is replaced by its text zone before generation,
                    ' and that zone is kept for the video area calculations.
                    For i = 0 To ly.LayoutZones.Count - 1
                        Dim lz As LayoutZone = ly.LayoutZones.Item(i)
                        If TypeOf lz Is LZVideoMP500 Then
                            lzvid = lz
                            lztxt = lzvid.GetLZText
                            ly.LayoutZones.Item(i) = lztxt
                            Exit For
                        End If
                    Next


                    ' Each layout is generated into its own new empty temporary folder; an empty
                    ' path means the folder could not be made.
                    Dim tempPath As String = TempFolder.CreateEmptyRandomTempFolder(errStr)
                    If tempPath.Length Then
                        mLayoutTempPaths.Add(tempPath)

                        Dim gen As New MP500Website(0, 0, 1024, 768)

                        If Not gen.GenerateWebSite(ly, WebsiteUtil.WebSafeName(lyName), tempPath, lyName, errStr) Then
                            fileInfoList.Add("Failed to create layout: " & lyName)
                        Else
                            If Not IsNothing(lzvid) Then
                                ' Video areas are computed only when a video zone was found:
                                ' absolute for 1920x1080 and 1280x720, and relative against
                                ' 1920x1080.
                                Dim r As LayoutArea = gen.ComputeAbsoluteLayoutVideoAreas(ly.CanvasWidth, ly.CanvasHeight, 1920, 1080, lzvid)
                                cle.vid_area_1080 = New DorsatiaAPI.layout_vid_area_element(r.X, r.Y, r.Width, r.Height)
                                r = gen.ComputeAbsoluteLayoutVideoAreas(ly.CanvasWidth, ly.CanvasHeight, 1280, 720, lzvid)
                                cle.vid_area_720 = New DorsatiaAPI.layout_vid_area_element(r.X, r.Y, r.Width, r.Height)
                                r = gen.ComputeRelativeLayoutVideoAreas(ly.CanvasWidth, ly.CanvasHeight, 1920, 1080, lzvid)
                                cle.vid_area_pct = New DorsatiaAPI.layout_vid_area_element(r.X, r.Y, r.Width, r.Height)
                            End If

                            Dim fileList As New List(Of String)
                            ' Every top-level file from the generated "browser" folder becomes an
                            ' html content file and is queued for copying from the temporary
                            ' folder.
                            If GetLayoutFileList(tempPath, fileList) Then
                                Dim fileCount As Integer = 0
                                For Each f As String In fileList
                                    If AddFileToContent(content, "html", f, lyFileIndex, errStr) Then
                                        If Not copyFiles.Contains(f) Then copyFiles.Add(f)
                                        cle.layout_files.lo_files.Add(New lo_file_element("html", lyFileIndex))
                                    End If
                                Next
                            Else
                                fileInfoList.Add("Unable to copy layout files: " & lyName)
                            End If

                            ' The layout's playlist points at the page named after the web-safe
                            ' layout name plus ".html".
                            cle.layout_playlist.lo_pl_items.Add( _
                                New lo_pl_item_element(WebsiteUtil.WebSafeName(lyName) & ".html", -1))
                            content.layouts.Add(cle)

                        End If


                    Else
                        fileInfoList.Add("Cannot create temporary folder for layout generation")
                    End If
                Else
                    fileInfoList.Add("No layout data: " & lyName)
                End If

            End If
        Next


        ' Complete the schedule section
        If wlp.default_pl.Length AndAlso wlp.default_pl <> "<none>" Then
            ' The defaults are added first to the name lists, so these lookups give 0 whenever a
            ' default is set.
            content.schedule.default_pindex = playListNames.IndexOf(wlp.default_pl)
        End If
        If wlp.default_layout.Length AndAlso wlp.default_layout <> "<none>" Then
            content.schedule.default_lindex = layoutNames.IndexOf(wlp.default_layout)
        End If

        For Each wls As WLPSchedule In wlp.schedules
            Dim sie As New sched_item_element(-1, wls.start_time, wls.end_time)
            If wls.playlist_name.Length AndAlso wls.playlist_name <> "<none>" Then
                sie.pindex = playListNames.IndexOf(wls.playlist_name)
            Else
                sie.pindex = -1
            End If
            If wls.layout_name.Length AndAlso wls.layout_name <> "<none>" Then
                sie.lindex = layoutNames.IndexOf(wls.layout_name)
            Else
                sie.lindex = -1
            End If
            If wls.daily_enabled Then
                Dim dayObjList As New List(Of WLPSchedule.TriggerLineObj)
                If wls.GetAllTriggerLineObjectsForEnabledDays(True, dayObjList, errStr) Then
                    For Each dayObj As WLPSchedule.TriggerLineObj In dayObjList
                        Dim day_item As New day_item_element
                        day_item.day = day_item_element.DayNumberToString(dayObj.Day)
                        day_item.mode = IIf(dayObj.OnMode, "on", "off")
                        ' Seconds are split into hours and minutes, e.g. 45000 gives 12 hours,
                        ' (45000 - 43200) / 60 = 30 minutes, written as "12:30".
                        Dim iHour As Integer = dayObj.Seconds \ 3600
                        Dim iMin As Integer = CInt((dayObj.Seconds - (iHour * 3600)) / 60)
                        day_item.time = String.Format("{0}:{1:00}", iHour, iMin)
                        sie.day_items.Add(day_item)
                    Next
                End If
            End If
            content.schedule.sched_items.Add(sie)
        Next

        Dim resultStr As String
        Dim commandStr As String
        Dim usbStr As String

        ' The id is the hash of a serialization taken before the id is assigned; the second
        ' serialization writes that id into content.xml.
        resultStr = content.Serialize()

        content.id = MakeHexHash(resultStr)


        Dim resultStr2 As String
        resultStr2 = content.Serialize()


        If Not FileUtils.StringToFile(resultStr2, DestDir & "\content.xml", errStr) Then
            fileInfoList.Add("Unable to copy content.xml to output folder: " & DestDir)
        End If

        ' command.txt holds one "contentId,<id>" line that matches the id written into
        ' content.xml.
        commandStr = String.Format("contentId,{0}{1}", content.id, vbCrLf)

        If FileUtils.StringToFile(commandStr, DestDir & "\command.txt", errStr) Then

        Else
            fileInfoList.Add("Unable to copy command.txt to output folder: " & DestDir)
        End If

        ' USB.CONF holds two lines: the project's web folder URL and a fixed interval value.
        usbStr = String.Format("callHomeAddress,{0}{1}callHomeInterval,900{2}", wlp.url_to_web_folder, vbCrLf, vbCrLf)

        If FileUtils.StringToFile(usbStr, DestDir & "\USB.CONF", errStr) Then

        Else
            fileInfoList.Add("Unable to copy USB.CONF to output folder: " & DestDir)
        End If

        ' If any errors occured trying to build the file list, do not attempt to copy
        If fileInfoList.Count Then
            ' Display the error
            EnableItems(True)
            Dim errs As String = ""
            For Each funs As String In fileInfoList
                errs &= funs
                errs &= vbCrLf
            Next
            DialogLongMessage.SetTitleAndMessage("Publish error!", errs)
            DialogLongMessage.ShowDialog()

            For Each funs As String In mLayoutTempPaths
                Util.DeleteDirAndSubDirs(funs)
            Next

        Else
            ' See if the output directory is empty
            Dim ErrMsgBox As Boolean = False
            Try
                Dim bIsOK As Boolean = False
                Dim di As New DirectoryInfo(DestDir)

                If di.Exists Then
                    ' A folder with any file or subfolder needs confirmation; cancelling deletes
                    ' the temporary folders and unlocks the form.
                    If di.GetFiles.Length OrElse di.GetDirectories.Length Then
                        Dim s As String = String.Format("Output folder is not empty! Click OK to overwrite any mathing files.", DestDir)
                        Dim res As Windows.Forms.DialogResult
                        res = MsgBox.Show(s, , MessageBoxButtons.OKCancel)
                        If res = Windows.Forms.DialogResult.Cancel Then
                            For Each funs As String In mLayoutTempPaths
                                Util.DeleteDirAndSubDirs(funs)
                            Next

                            EnableItems(True)
                            Exit Sub
                        End If
                    End If
                Else
                    ' A folder that vanished or cannot be read ends the publish with an error, not
                    ' a copy.
                    ErrMsgBox = True
                End If

            Catch ex As Exception
                ErrMsgBox = True
            End Try

            If ErrMsgBox Then
                DialogLongMessage.SetTitleAndMessage("Publish error!", "Error reading ouput directory " & DestDir)
                DialogLongMessage.ShowDialog()

                For Each funs As String In mLayoutTempPaths
                    Util.DeleteDirAndSubDirs(funs)
                Next

                EnableItems(True)
                Exit Sub
            End If

            ' A new copier is made for each publish; its callbacks finish the publish, so the
            ' temporary folders must stay until CopyComplete runs.
            mFC = New FileCopier
            AddHandler mFC.CopyComplete, AddressOf CopyComplete
            AddHandler mFC.ProgressUpdate, AddressOf UpdateProgress

            mFC.DoCopy(copyFiles, DestDir)

        End If

    End Sub

    ''' <summary>
    ''' Appends the full path of every top-level file in the "browser" subfolder; any exception,
    ''' such as a missing folder, gives False.
    ''' </summary>
    Private Function GetLayoutFileList(ByVal topdir As String, _
                                            ByRef fileList As List(Of String)) As Boolean
        Dim success As Boolean = False
        Try
            Dim fi() As FileInfo
            Dim di As New IO.DirectoryInfo(topdir & "/browser")
            fi = di.GetFiles("*.*", SearchOption.TopDirectoryOnly)
            For Each f As FileInfo In fi
                fileList.Add(f.FullName)
            Next
            success = True
        Catch ex As Exception
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Registers a file in the content file list and returns its index through findex. Entries are
    ''' matched by file name and type only, so a second path ending in the same name and type reuses
    ''' the first entry. A new entry gets the current count as its index, e.g. two existing items
    ''' give index 2.
    ''' </summary>
    Private Function AddFileToContent(ByRef cnt As content, _
                                        ByVal type As String, _
                                        ByVal filefullname As String, _
                                        ByRef findex As Integer, _
                                        ByRef errmsg As String) As Boolean
        Dim target As String = System.IO.Path.GetFileName(filefullname)
        Dim i As Integer = 0
        For Each cfe As file_item_element In cnt.files.f_items
            If cfe.file = target AndAlso cfe.type = type Then
                findex = i
                Return True
            End If
            i += 1
        Next

        Dim fi As New IO.FileInfo(filefullname)
        ' The file must exist on disk before it is registered; errmsg explains a False result.
        If Not fi.Exists Then
            errmsg = "File not found, " & filefullname
            Return False
        End If
        findex = i
        If type = "html" Then
            Dim success As Boolean = True
            Dim sig As String = ""
            Dim fs As IO.FileStream = Nothing
            Try
                fs = New IO.FileStream(filefullname, IO.FileMode.Open)

                ' Html entries also carry a signature: the first four characters of the file's MD5
                ' sum. A read failure makes the call return False.
                sig = MD5Sum.FromFileStream(fs)
                sig = sig.Substring(0, 4)
            Catch ex As Exception
                success = False
            End Try
            If Not IsNothing(fs) Then fs.Close()
            If success Then
                cnt.files.f_items.Add(New file_item_element(findex, 0, type, target, CInt(fi.Length), "", sig))
            Else
                Return False
            End If
        Else
            cnt.files.f_items.Add(New file_item_element(findex, 0, type, target, CInt(fi.Length), ""))
        End If

        Return True
    End Function


    ''' <summary>
    ''' Returns the MD5 hash of the string as hex text; DoPublish uses it as the content id.
    ''' </summary>
    Public Function MakeHexHash(ByVal strData As String) As String
        Dim hs As New EncryptionClassLibrary.Encryption.Hash(Hash.Provider.MD5)
        Dim ds As New EncryptionClassLibrary.Encryption.Data(strData)
        Return hs.Calculate(ds).Hex
    End Function

    Private Delegate Sub UpdateProgressDelegate( _
                                                ByVal filename As String, _
                                                ByVal totalPercent As Int32, _
                                                ByVal filePercent As Int32)
    Public Sub UpdateProgress(ByVal filename As String, _
                ByVal totalPercent As Int32, _
                ByVal filePercent As Int32)
        ' The copier may report from another thread, so the call is re-sent to the UI thread
        ' before the bar is touched.
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), _
                New Object() {filename, totalPercent, filePercent})
            Exit Sub
        End If

        ' Only the overall percentage is shown; the bar's value must stay within its range.
        Me.ProgressBar1.Value = totalPercent

    End Sub

    Private Delegate Sub CopyCompleteDelegate( _
                                            ByVal success As Boolean, _
                                            ByVal errlist As List(Of String))
    Public Sub CopyComplete(ByVal success As Boolean, _
            ByVal errlist As List(Of String))

        ' Like UpdateProgress, this runs on the UI thread so the form can be unlocked and dialogs
        ' shown.
        If Me.InvokeRequired Then
            Me.Invoke(New CopyCompleteDelegate(AddressOf CopyComplete), _
                New Object() {success, errlist})
            Exit Sub
        End If

        EnableItems(True)

        ' On failure the copier's error list is shown one per line; on success a short
        ' confirmation appears.
        If Not success Then
            Dim errs As String = ""
            For Each funs As String In errlist
                errs &= funs
                errs &= vbCrLf
            Next
            DialogLongMessage.SetTitleAndMessage("Publish error!", errs)
            DialogLongMessage.ShowDialog()
        Else
            MsgBox.Show("Published succeeded!")
        End If

        ' The temporary layout folders are deleted only now, after the copier has finished reading
        ' from them.
        For Each funs As String In mLayoutTempPaths
            Util.DeleteDirAndSubDirs(funs)
        Next

    End Sub

    '====================================================
    ' Sets all buttons, textboxes etc to enabled or disabled while the publish
    ' process is running.  
    '====================================================
    Private Sub EnableItems(ByVal enable As Boolean)
        ' Ties closing to the same flag, so FormClosing refuses while the controls are locked.
        mbAllowClose = enable
        btnPublish.Enabled = enable
        ' The cancel-publish button works the other way round from everything else: enabled only
        ' while publishing.
        btnCancelPublish.Enabled = Not enable
        btnNewSchedule.Enabled = enable
        cbDefaultPL.Enabled = enable
        cbDefaultLayout.Enabled = enable
        tbOutputFolder.Enabled = enable
        tbWebFolderURL.Enabled = enable
        Cancel_Button.Enabled = enable
        btnSelectFolder.Enabled = enable
        DataGridView1.Enabled = enable
    End Sub
    Private Sub btnCancelPublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelPublish.Click
        ' Does nothing until a copier has been created by a publish.
        If Not IsNothing(mFC) Then mFC.Cancel()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens the application's help file at the web loader topic.
        Help.ShowHelp(Me, Main.HelpProvider1.HelpNamespace, "tools_Web_Loader.htm")
    End Sub

End Class
