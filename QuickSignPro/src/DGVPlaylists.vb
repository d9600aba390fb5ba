' Builds the playlist grid on top of CCMDataGridView. _New shrinks the copy, edit and delete
' icons, registers the visible and hidden columns and calls InitDGV, and only after that attaches
' the click and formatting handlers to DGV. A click on an icon column passes the bound DataRow to
' Main, or a one-row list for delete. Formatting fills the "previews" column from the hidden
' preview_id column through PreviewManager and falls back to this grid's own placeholder bitmap.
' DGVSchedules also uses ScaleImage from this class.
Imports CCMServerLib

Public Class DGVPlaylists
    Inherits CCMDataGridView
    Private deleteImage, editImage, infoImage, copyImage As Bitmap
    Private noPreviewImage As Bitmap

    ''' <summary>
    ''' Both constructors let the base class set up the grid and then run the same _New, so columns
    ''' and handlers come out identical.
    ''' </summary>
    Public Sub New(ByVal baseTable As CCMDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub
    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub

    Public Sub _New()
        'load images
        Dim tbl_playlist_info As String = "tbl_playlist_info"

        ' get the relative path
        Dim apppath As String = Application.StartupPath
        Dim deleteImg As String = apppath & "/Img/delete_icon.png"
        Dim editImg As String = apppath & "/Img/edit_icon.png"
        Dim copyImg As String = apppath & "/Img/copy_icon.png"

        ' Each source file is opened, shrunk to 70 percent and disposed at End Using. The scaled
        ' copy stays valid because ScaleImage paints into a new bitmap. A missing file makes the
        ' Bitmap constructor throw.
        Using srcImage As New Bitmap(deleteImg)
            deleteImage = DGVPlaylists.ScaleImage(0.7, srcImage)
        End Using
        Using srcImage As New Bitmap(editImg)
            editImage = DGVPlaylists.ScaleImage(0.7, srcImage)
        End Using
        Using srcImage As New Bitmap(copyImg)
            copyImage = DGVPlaylists.ScaleImage(0.7, srcImage)
        End Using


        AddDBColumn(DTPlaylistInfo.cIndex.playlist_name.ToString(), tbl_playlist_info, "Playlist Name", 70)

        AddDBColumn(DTPlaylistInfo.cIndex.description.ToString(), tbl_playlist_info, "Description", 80)

        ' No database field backs this column: DGV_CellFormatting supplies each cell's image from
        ' the hidden preview_id column added next.
        AddImageColumn("previews", "Preview", True, 100)
        ' The column is named with DTMedia's enum, while the formatter looks it up with
        ' DTPlaylistInfo's. Both enum members become the string "preview_id", so the names match.
        AddHiddenDBColumn(DTMedia.cIndex.preview_id.ToString(), tbl_playlist_info, "preview_id", 162)

        AddFixedImageColumn("copybtn", "Copy", copyImage, True, 26)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 26)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 26)

        ' DGV.Columns is queried, and handlers attached, only after InitDGV has built the columns.
        InitDGV()
        Dim imagecolumn As DataGridViewColumn = DGV.Columns("previews")
        imagecolumn.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

        AddHandler DGV.CellClick, AddressOf dgv_CellClick
        Dim noPreviewImg As String = apppath & "/Img/noPLpreview.jpg"
        ' Not in a Using block: cells receive this bitmap as their display value, so it must stay
        ' alive.
        noPreviewImage = New Bitmap(noPreviewImg)

        AddHandler DGV.CellFormatting, AddressOf Me.DGV_CellFormatting
        DGV.RowTemplate.Height = 38
    End Sub

    ''' <summary>
    ''' Each action column is matched by looking up its Index by name at click time, and clicks
    ''' elsewhere do nothing.
    ''' </summary>
    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)

        If (e.RowIndex < 0) Then
            ' ignore row header clicked in column,row(-1,-1)
            Return
        End If
        ' Expects the grid to be bound so that each row's bound item is a DataRowView wrapping its
        ' DataRow.
        Dim drv As DataRowView = grid.Rows(e.RowIndex).DataBoundItem
        Dim row As DataRow = drv.Row

        If (e.ColumnIndex = DGV.Columns("editbtn").Index) Then
            Main.PlaylistEditRow(row)
        ElseIf (e.ColumnIndex = DGV.Columns("deletebtn").Index) Then
            ' PlaylistDeleteRows takes a list of grid rows, so the clicked row is wrapped alone.
            Dim rows As New List(Of DataGridViewRow)
            rows.Add(grid.Rows(e.RowIndex))
            Main.PlaylistDeleteRows(Me, rows)
        ElseIf (e.ColumnIndex = DGV.Columns("copybtn").Index) Then
            Main.PlaylistCopyRow(row)
        End If
    End Sub

    ''' <summary>
    ''' Each dimension is multiplied by scale_factor and rounded by CInt, so a 32 by 32 icon at 0.7
    ''' becomes 22 by 22. The source is drawn one pixel larger than the target, and the excess falls
    ''' outside the bitmap.
    ''' </summary>
    Public Shared Function ScaleImage(ByVal scale_factor As Single, _
        ByVal bm_source As Bitmap) As Bitmap
        Dim bm_dest As Bitmap = New Bitmap( _
            CInt(bm_source.Width * scale_factor), _
            CInt(bm_source.Height * scale_factor))

        Dim gr_dest As Graphics = Graphics.FromImage(bm_dest)
        gr_dest.DrawImage(bm_source, 0, 0, _
            bm_dest.Width + 1, _
            bm_dest.Height + 1)
        gr_dest.Dispose()

        Return bm_dest
    End Function

    Private Sub DGV_CellFormatting(ByVal sender As Object, _
 ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)
        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            ' this row is not shine, it is all from database

            Dim myRow As DataGridViewRow = grid.Rows(e.RowIndex)

            ' TryCast gives Nothing for DBNull or any non-string value, so an empty field shows
            ' the placeholder.
            Dim preview_id As String = TryCast(myRow.Cells(DTPlaylistInfo.cIndex.preview_id.ToString()).Value, String)

            If preview_id Is Nothing Then
                e.Value = noPreviewImage
                Return
            End If

            ' The placeholder appears in three cases: no id, the manager's NoPreviewID, or
            ' GetPreview returning the manager's own NoPreviewImage (compared by reference with
            ' Is).
            If preview_id = PreviewManager.Instance().NoPreviewID Then
                e.Value = noPreviewImage
            Else
                Dim image As Bitmap = PreviewManager.Instance().GetPreview(preview_id)
                If image Is PreviewManager.Instance().NoPreviewImage Then
                    e.Value = noPreviewImage
                Else
                    e.Value = image
                End If
            End If


        End If

    End Sub

End Class
