''' <summary>
''' Lets the user build an ordered playlist of image files, picking from every image in the
''' application's image table and returning their full paths. Callers use the shared Edit function,
''' which loads the single reused dialog through FillImages, shows it modally and, on OK, reads the
''' playlist back through GetImageList in on-screen order. FillImages builds the left-hand library
''' list from the table rows and rebuilds the right-hand playlist from the incoming paths. Paths
''' that have no table row are recorded in mErrorList and reported in one message box when the form
''' is shown. The button handlers only select, move, reorder, sort or dispose the media item
''' controls in the two lists.
''' </summary>
Public Class DialogImageListProperty

    ''' <summary>
    ''' One instance is created once and reused by every Edit call, so its lists and error list
    ''' carry over between calls until FillImages clears them.
    ''' </summary>
    Private Shared Form As DialogImageListProperty = New DialogImageListProperty()

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Setting DialogResult is what Edit tests after ShowDialog returns, so OK must be set
        ' before closing.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns a new ImageListFiles on OK; on Cancel or any other close it returns the very
    ''' instance passed in, so the caller's list is left as it was.
    ''' </summary>
    Public Shared Function Edit(ByVal InputValue As ImageListFiles, ByVal Title As String) As ImageListFiles

        Form.Text = Title
        ' Must run before ShowDialog, because the Shown handler reads mErrorList, which FillImages
        ' fills.
        Form.FillImages(InputValue.Value)


        Dim ret As DialogResult = Form.ShowDialog
        If ret = DialogResult.OK Then
            Return New ImageListFiles(Form.ImagePlaylistFiles)
        Else
            Return InputValue
        End If
    End Function

    ''' <summary>
    ''' Holds one message per playlist path that had no image table row; FillImages clears and fills
    ''' it, and the Shown handler reports it.
    ''' </summary>
    Private mErrorList As New List(Of String)

    ''' <summary>
    ''' Fills both lists in two passes: it first builds the library from the table while keying each
    ''' row's tag and preview by full path, then it resolves the playlist paths through that map.
    ''' </summary>
    Private Sub FillImages(ByVal iList As List(Of String))
        ' The key is the full file name from column 1, and the value is a two-element array
        ' holding the tag and the preview bitmap; Dictionary.Add throws if two rows share one full
        ' file name.
        Dim ImageTable As New Dictionary(Of String, Object)

        mErrorList.Clear()
        lstImages.Clear()

        Dim DBImages As QuickSignPro.DTImages = Main.DataManager.DataTableImages

        Dim item As ucExtendedMediaItem

        Dim pv As PreviewManager = PreviewManager.Instance
        Dim data() As Object

        For Each drRow As DataRow In DBImages.Table.Rows
            Dim vTag As New MediaFieldTAG
            vTag.MediaFileName = drRow(0)
            vTag.MediaFileSize = drRow(5)

            item = New ucExtendedMediaItem
            vTag.MediaGroup = "IMAGE"
            vTag.MediaFullFileName = drRow(1)
            vTag.IsImage = True
            vTag.Duration = 30

            ' Column 11 is passed to the preview manager to get the thumbnail bitmap; columns 0, 1
            ' and 5 supply the display name, full path and size.
            Dim Preview As System.Drawing.Bitmap = pv.GetPreview(drRow(11))
            item.SetMedia(vTag.MediaFileName, vTag.MediaFileSize, vTag.MediaGroup, Preview, vTag)
            lstImages.AddMediaItem(item)
            Dim param(1) As Object

            param(0) = vTag
            param(1) = Preview

            data = param

            ImageTable.Add(drRow(1), data)
        Next


        lstImagePlaylist.Clear()
        ' The playlist keeps the order of iList and may hold the same path more than once, since
        ' each entry is looked up on its own; for example a list of a, b, a gives three items.
        For Each f As String In iList
            Dim cache As ucExtendedMediaItem = New ucExtendedMediaItem
            If (Not ImageTable.ContainsKey(f)) Then
                mErrorList.Add(f + " is not available in the video table and has been removed from the play list")
            Else
                data = ImageTable.Item(f)
                Dim vtag As MediaFieldTAG = CType(data(0), MediaFieldTAG)
                ' Each playlist item gets its own tag copy, so its tag object is not shared with
                ' the library item; the preview bitmap object is the same one given to the library
                ' item.
                Dim copy As MediaFieldTAG = vtag.Copy
                Dim Preview As System.Drawing.Bitmap = data(1)
                cache.SetMedia(copy.MediaFileName, copy.MediaFileSize, copy.MediaGroup, Preview, copy)
                lstImagePlaylist.AddMediaItem(cache)
            End If
        Next

    End Sub

    Private ReadOnly Property ImagePlaylistFiles() As List(Of String)
        Get
            Return GetImageList()
        End Get
    End Property

    ''' <summary>
    ''' The order of the controls in the panel is the playlist order after any moves or sorts, so
    ''' the returned paths follow what the user sees; every control must carry a MediaFieldTAG in
    ''' its Tag or the cast fails.
    ''' </summary>
    Public Function GetImageList() As List(Of String)
        Dim ReturnValue As New List(Of String)
        Dim vTag As MediaFieldTAG
        For Each item As ucExtendedMediaItem In lstImagePlaylist.FlowLayoutPanel1.Controls
            vTag = CType(item.Tag, MediaFieldTAG)
            ReturnValue.Add(vTag.MediaFullFileName)
        Next
        Return ReturnValue
    End Function

    Private Sub DialogImageListProperty_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim msg As String = ""
        For Each s As String In mErrorList
            msg = msg & s & vbCrLf
        Next

        ' All missing paths go into a single box, one per line; when every path was found, msg
        ' stays empty and no box appears.
        If msg.Length <> 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, msg, "")
        End If
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim item As ucExtendedMediaItem
        For Each item In lstImages.FlowLayoutPanel1.Controls
            item.Selected = True
        Next
    End Sub

    Private Sub btnSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectNone.Click
        Dim item As ucExtendedMediaItem
        For Each item In lstImages.FlowLayoutPanel1.Controls
            item.Selected = False
        Next
    End Sub

    Private Sub btnCMSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCMSelectAll.Click
        Dim item As ucExtendedMediaItem
        For Each item In lstImagePlaylist.FlowLayoutPanel1.Controls
            item.Selected = True
        Next
    End Sub

    Private Sub btnCMSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCMSelectNone.Click
        Dim item As ucExtendedMediaItem
        For Each item In lstImagePlaylist.FlowLayoutPanel1.Controls
            item.Selected = False
        Next
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        ' Copying to an array first lets the items be disposed after the collection is cleared;
        ' with no items the array has length zero and the loop does nothing.
        Dim ItemList(lstImagePlaylist.FlowLayoutPanel1.Controls.Count - 1) As Control
        lstImagePlaylist.FlowLayoutPanel1.Controls.CopyTo(ItemList, 0)
        lstImagePlaylist.FlowLayoutPanel1.Controls.Clear()
        For Each item As Control In ItemList
            item.Dispose()
        Next
    End Sub

    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        ' The selected items are gathered before any removal because removing controls while
        ' enumerating the same Controls collection would change it under the loop.
        Dim ItemList As New List(Of ucExtendedMediaItem)
        For Each item As ucExtendedMediaItem In lstImagePlaylist.FlowLayoutPanel1.Controls
            If (item.Selected) Then
                ItemList.Add(item)
            End If
        Next
        For Each item As ucExtendedMediaItem In ItemList
            lstImagePlaylist.FlowLayoutPanel1.Controls.Remove(item)
            item.Dispose()
        Next
    End Sub

    Private Sub btnMoveRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveRight.Click
        ' CopyOnly decides whether the playlist receives clones of the selected library items or
        ' the selected items themselves.
        If (lstImages.CopyOnly) Then
            lstImagePlaylist.AddMultipleMediaItems(lstImages.ClonedSelectedItems())
        Else
            lstImagePlaylist.AddMultipleMediaItems(lstImages.SelectedItems())
        End If
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        lstImagePlaylist.MoveUp(1)
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        lstImagePlaylist.MoveDown(1)
    End Sub

    Private Sub btnSortAsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortAsc.Click
        lstImagePlaylist.SortASC()
    End Sub

    Private Sub btnSortDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortDesc.Click
        lstImagePlaylist.SortDESC()
    End Sub

    Private Sub btnAddImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddImage.Click
        ' After the image is added, the library list is rebuilt from the table in the same way as
        ' the first pass of FillImages, while the playlist is left untouched.
        Main.AddImage(Me)
        lstImages.Clear()
        Dim DBImages As QuickSignPro.DTImages = Main.DataManager.DataTableImages
        Dim item As ucExtendedMediaItem

        Dim pv As PreviewManager = PreviewManager.Instance
        For Each drRow As DataRow In DBImages.Table.Rows
            Dim vTag As New MediaFieldTAG
            vTag.MediaFileName = drRow(0)
            vTag.MediaFileSize = drRow(5)

            item = New ucExtendedMediaItem
            vTag.MediaGroup = "IMAGE"
            vTag.MediaFullFileName = drRow(1)
            vTag.IsImage = True
            vTag.Duration = 30

            Dim Preview As System.Drawing.Bitmap = pv.GetPreview(drRow(11))
            item.SetMedia(vTag.MediaFileName, vTag.MediaFileSize, vTag.MediaGroup, Preview, vTag)
            lstImages.AddMediaItem(item)
        Next
    End Sub

    ''' <summary>
    ''' Carried in each media item's Tag; GetImageList reads MediaFullFileName from it to build the
    ''' result.
    ''' </summary>
    Private Class MediaFieldTAG
        Public MediaGroup As String
        Public MediaFileName As String
        Public MediaFileSize As Long
        Public MediaId As Integer
        Public MediaFullFileName As String
        Public IsImage As Boolean = False
        Public Duration As Integer = 0

        ''' <summary>
        ''' Field-by-field copy; every field is a string or a value type, so changing a field of the
        ''' copy never changes the original.
        ''' </summary>
        Public Function Copy() As MediaFieldTAG
            Dim ReturnValue As New MediaFieldTAG
            ReturnValue.MediaGroup = MediaGroup
            ReturnValue.MediaFileName = MediaFileName
            ReturnValue.MediaFileSize = MediaFileSize
            ReturnValue.MediaId = MediaId
            ReturnValue.MediaFullFileName = MediaFullFileName
            ReturnValue.IsImage = IsImage
            ReturnValue.Duration = Duration
            Return ReturnValue
        End Function
    End Class

    ' not used

    Private Class ImagelistItem
        Public Const FORMAT_FULL As Integer = 0
        Public Const FORMAT_FILENAME_ONLY As Integer = 1
        Private sFormat As Integer
        Private mFullPath As String
        Private mFilename As String

        ''' <summary>
        ''' Keeps the full path and its file-name part, for example pics\logo.png gives logo.png,
        ''' and starts out formatting as the full path.
        ''' </summary>
        Public Sub New(ByVal FullPath As String)
            mFullPath = FullPath
            mFilename = System.IO.Path.GetFileName(FullPath)
            sFormat = FORMAT_FULL
        End Sub

        Public ReadOnly Property FullPath() As String
            Get
                Return mFullPath
            End Get
        End Property

        Public ReadOnly Property FileName() As String
            Get
                Return mFilename
            End Get
        End Property

        Public Property ToStringFormat() As Integer
            Get
                Return sFormat
            End Get
            Set(ByVal Value As Integer)
                sFormat = Value
            End Set
        End Property

        ''' <summary>
        ''' Format 1 returns only the file name; 0 and any other value, such as 7, return the full
        ''' path.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case sFormat
                Case Is = FORMAT_FULL
                    Return FullPath
                Case Is = FORMAT_FILENAME_ONLY
                    Return FileName
                Case Else
                    Return FullPath
            End Select
        End Function
    End Class
End Class
