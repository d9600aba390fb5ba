' Builds the web loader schedule grid: playlist, layout, start, stop and days columns plus copy,
' edit and delete icon columns, with InitDGV run before any handler is attached. Unlike the other
' grids, a click on an icon column raises EditEvent, DeleteEvent or CopyEvent with the bound
' DataRow, so the owning code decides the action. Delete passes a single DataRow rather than a
' list. The formatting handler uses the same preview logic as the playlist grid, and ScaleImage
' here disposes its Graphics through Using.
Imports CCMServerLib
Imports System.Data

Public Class DGVWebLoaderSchedules
    Inherits CCMDataGridView
    Private deleteImage, editImage, infoImage, copyImage As Bitmap
    Private noPreviewImage As Bitmap


    ''' <summary>
    ''' Subscribers attach with AddHandler or WithEvents. RaiseEvent with no subscriber does
    ''' nothing, so an icon click then has no effect.
    ''' </summary>
    Public Event EditEvent(ByVal row As DataRow)
    Public Event DeleteEvent(ByVal row As DataRow)
    Public Event CopyEvent(ByVal row As DataRow)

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


        ' get the relative path
        Dim tbl_schedules As String = "tbl_web_loader_schedules"
        Dim appPath As String = Application.StartupPath
        Dim deleteImg As String = appPath & "/Img/delete_icon.png"
        Dim editImg As String = appPath & "/Img/edit_icon.png"
        Dim copyImg As String = appPath & "/Img/copy_icon.png"

        ' Each source is disposed at End Using, and the scaled copy drawn into a new bitmap
        ' remains in use by the icon columns.
        Using srcDelete As New Bitmap(deleteImg)
            deleteImage = ScaleImage(0.7, srcDelete)
        End Using
        Using srcEdit As New Bitmap(editImg)
            editImage = ScaleImage(0.7, srcEdit)
        End Using
        Using srcCopy As New Bitmap(copyImg)
            copyImage = ScaleImage(0.7, srcCopy)
        End Using


        AddDBColumn(DTWebLoaderSchedule.cIndex.playlist_name.ToString(), tbl_schedules, "Playlist", 43)
        AddDBColumn(DTWebLoaderSchedule.cIndex.layout_name.ToString(), tbl_schedules, "Layout", 43)
        AddDBColumn(DTWebLoaderSchedule.cIndex.start_date.ToString(), tbl_schedules, "Start", 35)
        AddDBColumn(DTWebLoaderSchedule.cIndex.stop_date.ToString(), tbl_schedules, "Stop", 35)
        AddDBColumn(DTWebLoaderSchedule.cIndex.days.ToString(), tbl_schedules, "Days", 30)

        AddFixedImageColumn("copybtn", "Copy", copyImage, True, 15)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 15)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 15)


        InitDGV()
        ' Both handlers are attached after InitDGV has created the columns they look up by name.
        AddHandler DGV.CellClick, AddressOf dgv_CellClick
        AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting
        DGV.RowTemplate.Height = 38
    End Sub
    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)

        ' Clicks on the header row arrive with a negative row index and have no bound row.
        If (e.RowIndex < 0) Then
            ' ignore row header clicked in column,row(-1,-1)
            Return
        End If

        ' Expects each row's bound item to be a DataRowView wrapping its DataRow.
        Dim drv As DataRowView = grid.Rows(e.RowIndex).DataBoundItem
        Dim row As DataRow = drv.Row
        If (e.ColumnIndex = DGV.Columns("editbtn").Index) Then
            RaiseEvent EditEvent(row)
        ElseIf (e.ColumnIndex = DGV.Columns("deletebtn").Index) Then
            ' The event carries only the clicked DataRow; the subscriber performs any removal.
            RaiseEvent DeleteEvent(row)
        ElseIf (e.ColumnIndex = DGV.Columns("copybtn").Index) Then
            RaiseEvent CopyEvent(row)
        End If
    End Sub
    ''' <summary>
    ''' Each dimension is scaled and rounded by CInt, so a 24 by 24 icon at 0.7 gives 16.8, which
    ''' becomes 17 by 17. The caller owns the returned bitmap.
    ''' </summary>
    Public Shared Function ScaleImage(ByVal scale_factor As Single, _
        ByVal bm_source As Bitmap) As Bitmap
        Dim bm_dest As Bitmap = New Bitmap( _
            CInt(bm_source.Width * scale_factor), _
            CInt(bm_source.Height * scale_factor))

        ' The Using block disposes the Graphics even if DrawImage throws. The drawing extends one
        ' pixel past the right and bottom edges, and that pixel is clipped.
        Using gr_dest As Graphics = Graphics.FromImage(bm_dest)
            gr_dest.DrawImage(bm_source, 0, 0, _
                bm_dest.Width + 1, _
                bm_dest.Height + 1)
        End Using

        Return bm_dest
    End Function

    Private Sub DGV_CellFormatting(ByVal sender As Object, _
ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)
        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            ' this row is not shine, it is all from database

            Dim myRow As DataGridViewRow = grid.Rows(e.RowIndex)

            ' The hidden column is looked up by the name "preview_id", produced from the
            ' DTPlaylistInfo enum member. TryCast gives Nothing for DBNull or a non-string value.
            Dim preview_id As String = TryCast(myRow.Cells(DTPlaylistInfo.cIndex.preview_id.ToString()).Value, String)

            If preview_id Is Nothing Then
                e.Value = noPreviewImage
                Return
            End If

            ' The grid's own placeholder appears when the id equals the manager's NoPreviewID or
            ' when GetPreview returns the manager's NoPreviewImage (compared by reference). Any
            ' other bitmap is shown as it is.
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
