' A modal picker that shows saved layout files as 160x90 thumbnail icons and hands back the chosen
' LayoutCanvas. FillList clears the list and rebuilds it from every .xml file under the layout
' directory (user layouts) and, when the samples box is checked, under the startup templates
' folder (built-in layouts). Each item's Tag holds a TagObject with the deserialized canvas, its
' file path and a user flag. The Delete key, the samples toggle and both selection readers all
' rely on that flag and canvas. ShowLayoutList reuses one shared instance, setting its directory
' before showing it.
Imports EvlaLia

Public Class DialogLayoutList
    ''' <summary>
    ''' One shared form instance serves every ShowLayoutList call, so the directory and list
    ''' contents carry over between calls.
    ''' </summary>
    Private Shared DLG As New DialogLayoutList
    ''' <summary>
    ''' Item image indexes point into this list, so FillList replaces it at the same time as it
    ''' clears the items.
    ''' </summary>
    Private layoutImageList As ImageList
    Private templateDir As String

    Public Property LayoutDirectory() As String
        Get
            Return templateDir
        End Get
        Set(ByVal value As String)
            templateDir = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        If ListView1.SelectedItems.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "No layout selected. Please highlight the desired layout.", "")
            Exit Sub
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogLayoutList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillList()
    End Sub


    ''' <summary>
    ''' Each file is read as text and deserialized into a canvas, then a thumbnail and a matching
    ''' item are appended. Empty files are skipped. A failure on one file shows a message and the
    ''' loop moves on to the next file.
    ''' </summary>
    Private Sub AddLayoutsToListView(ByVal Files() As IO.FileInfo, ByVal hilightFirstOne As Boolean, ByVal userTemplate As Boolean)
        Dim firstItem As Boolean = hilightFirstOne

        For Each fi As IO.FileInfo In Files

            Dim fn As String
            Try
                fn = fi.FullName

                Dim sOut As String = ""
                sOut = FileUtils.FileToString(fn, "")

                ' A nonzero length converts to True, so a file with no text adds nothing.
                If sOut.Length Then
                    Dim tc As LayoutCanvas

                    tc = EvlaLia.LayoutCanvas.DeSerialize(sOut)
                    ' An unnamed canvas is labelled with its file name including the extension,
                    ' e.g. "a.xml".
                    If tc.CanvasName = String.Empty Then
                        tc.CanvasName = System.IO.Path.GetFileName(fn)
                    End If


                    layoutImageList.Images.Add(tc.GenerateGraphicsPanel(160, 90))

                    Dim [to] As New TagObject(tc, LayoutUtils.LayoutOrientations.normal)
                    [to].userTemplate = userTemplate
                    [to].filename = fi.FullName

                    ' Count - 1 is the thumbnail added just above, so the third file that loads
                    ' successfully gets image index 2.
                    Dim lvi As New ListViewItem(tc.CanvasName, layoutImageList.Images.Count - 1)
                    lvi.Tag = [to]

                    ListView1.Items.Add(lvi)

                End If

            Catch ex As Exception
                CodeProject.Dialog.MsgBox.Show(Me, "Error reading file: " & fi.FullName, "")
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Returns the canvas of the first selected item, or Nothing when nothing is selected.
    ''' </summary>
    Public Function SelectedTemplateCanvas() As LayoutCanvas
        If ListView1.SelectedItems.Count = 0 Then
            Return Nothing
        End If

        Dim lvi As ListViewItem = ListView1.SelectedItems.Item(0)
        Dim [to] As TagObject = lvi.Tag

        Return [to].tc
    End Function


    Private Sub ListView1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyUp
        ' A nonzero Count converts to True, and only the first selected item is acted on.
        If e.KeyCode = Keys.Delete AndAlso ListView1.SelectedItems.Count Then
            Dim lvi As ListViewItem = ListView1.SelectedItems.Item(0)
            Dim deleteIt As Boolean = True
            Dim [to] As TagObject = lvi.Tag
            ' Only layouts flagged as user layouts can be deleted. The item is removed only after
            ' the file delete succeeds, so the list keeps the entry when the file could not be
            ' removed.
            If [to].userTemplate Then
                If CodeProject.Dialog.MsgBox.Show(Me, "Delete layout?", "", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                    Try
                        IO.File.Delete([to].filename)
                    Catch ex As Exception
                        CodeProject.Dialog.MsgBox.Show(Me, "Failed to delete " & [to].filename, "")
                        deleteIt = False
                    End Try
                    If deleteIt Then
                        ListView1.Items.Remove(lvi)
                    End If
                End If
            Else
                CodeProject.Dialog.MsgBox.Show(Me, "Cannot delete built-in layout.", "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' SelectedLC is assigned only when the result is OK; on Cancel the caller's variable keeps its
    ''' previous value.
    ''' </summary>
    Public Shared Function ShowLayoutList(ByVal templateDir As String, ByRef SelectedLC As LayoutCanvas) As System.Windows.Forms.DialogResult
        DLG.LayoutDirectory = templateDir
        Dim dr As DialogResult
        dr = DLG.ShowDialog()

        If dr = DialogResult.OK Then
            If DLG.ListView1.SelectedItems.Count Then
                Dim lvi As ListViewItem = DLG.ListView1.SelectedItems.Item(0)
                Dim [to] As TagObject = lvi.Tag
                SelectedLC = [to].tc
            Else
                SelectedLC = Nothing
            End If
        End If
        Return dr
    End Function

    ''' <summary>
    ''' Per-item data stored in ListViewItem.Tag.
    ''' </summary>
    Private Class TagObject
        Public tc As EvlaLia.LayoutCanvas
        Public lo As LayoutUtils.LayoutOrientations
        Public userTemplate As Boolean = False
        Public filename As String

        Public Sub New(ByVal tc As LayoutCanvas, ByVal lo As LayoutUtils.LayoutOrientations)
            Me.tc = tc
            Me.lo = lo
        End Sub
    End Class

    Private Sub CheckBoxShowSamples_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxShowSamples.CheckedChanged
        ' Checking rebuilds the whole list, user layouts included, rather than appending samples.
        ' Unchecking collects the built-in items first and removes them afterwards, so Items is
        ' not modified while it is being enumerated.
        If CheckBoxShowSamples.Checked Then
            FillList()
        Else
            Dim al As New List(Of ListViewItem)
            For Each lvi As ListViewItem In ListView1.Items
                Dim [to] As TagObject = lvi.Tag
                If [to].userTemplate = False Then
                    al.Add(lvi)
                End If
            Next
            For Each lvi As ListViewItem In al
                ListView1.Items.Remove(lvi)
            Next

        End If
    End Sub

    Private Sub FillList()

        ListView1.View = View.LargeIcon
        ' The old ImageList is disposed before being replaced with a new one at the fixed
        ' thumbnail size.
        If layoutImageList IsNot Nothing Then
            layoutImageList.Dispose()
        End If
        layoutImageList = New ImageList
        layoutImageList.ColorDepth = ColorDepth.Depth32Bit

        layoutImageList.ImageSize = New System.Drawing.Size(160, 90)
        ListView1.LargeImageList = layoutImageList
        ListView1.Items.Clear()

        ' A missing layout directory closes the dialog before any built-in samples are loaded.
        If System.IO.Directory.Exists(templateDir) = False Then
            CodeProject.Dialog.MsgBox.Show(Me, "No layouts found.", "")
            Close()
            Exit Sub
        End If

        Dim di As IO.DirectoryInfo
        Try
            di = New System.IO.DirectoryInfo(templateDir)
        Catch ex As Exception
            CodeProject.Dialog.MsgBox.Show(Me, "Invalid directory!", "")
            Close()
            Exit Sub
        End Try

        Try
            ' The search covers subfolders too, and everything found here is marked as a user
            ' layout.
            Dim Files() As System.IO.FileInfo = di.GetFiles("*.xml", System.IO.SearchOption.AllDirectories)
            AddLayoutsToListView(Files, True, True)
        Catch ex As Exception
            CodeProject.Dialog.MsgBox.Show(Me, "Error reading layout files!", "")
            Close()
        End Try

        If CheckBoxShowSamples.Checked Then
            Try
                ' Built-in layouts live in a templates folder beside the executable and are marked
                ' as not user layouts, so they cannot be deleted.
                di = New System.IO.DirectoryInfo(System.Windows.Forms.Application.StartupPath & "/templates")
            Catch ex As Exception
                CodeProject.Dialog.MsgBox.Show(Me, "Invalid application path!", "")
                Close()
                Exit Sub
            End Try

            Try
                Dim Files() As System.IO.FileInfo = di.GetFiles("*.xml", System.IO.SearchOption.AllDirectories)
                AddLayoutsToListView(Files, False, False)
            Catch ex As Exception
                CodeProject.Dialog.MsgBox.Show(Me, "Error reading layout files!", "")
                Close()
            End Try
        End If
    End Sub
End Class
