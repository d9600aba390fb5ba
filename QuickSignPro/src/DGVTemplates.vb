' Builds the template grid. _New shrinks the action icons with this class's own ScaleImage, loads
' a placeholder bitmap, and adds a preview column backed by a hidden preview_id column. It then
' sets a 75-pixel row template and calls InitDGV before attaching the handlers. Formatting swaps
' each preview cell's value for the image PreviewManager returns for that row's id, or for the
' placeholder when the id is missing. Clicks on the icon columns pass the bound DataRow to Main,
' or a one-row list for delete.
Imports CCMServerLib
Imports System.Drawing.Drawing2D

Public Class DGVTemplates
    Inherits CCMDataGridView
    Private deleteImage, editImage, infoImage, copyImage As Bitmap
    Private noPreviewImage As Bitmap

    Public Sub New(ByVal baseTable As CCMDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub
    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub

    Public Sub _New()
        ' Table name passed to every data column below.
        Dim tbl_templates As String = "tbl_template"

        ' get the relative path
        Dim appPath As String = Application.StartupPath
        Dim deleteImg As String = appPath & "/Img/delete_icon.png"
        Dim editImg As String = appPath & "/Img/edit_icon.png"
        Dim copyImg As String = appPath & "/Img/copy_icon.png"

        ' The source bitmaps are disposed at End Using, and the scaled copies are new bitmaps that
        ' remain usable.
        Using srcDelete As New Bitmap(deleteImg)
            deleteImage = ScaleImage(0.7, srcDelete)
        End Using
        Using srcEdit As New Bitmap(editImg)
            editImage = ScaleImage(0.7, srcEdit)
        End Using
        Using srcCopy As New Bitmap(copyImg)
            copyImage = ScaleImage(0.7, srcCopy)
        End Using

        Dim noPreviewImg As String = appPath & "/Img/nopreview.gif"
        ' Kept alive outside a Using block because cells are given this bitmap as their display
        ' value.
        noPreviewImage = New Bitmap(noPreviewImg)

        AddDBColumn(DTTemplateInfo.cIndex.template_name.ToString(), tbl_templates, "Template Name", 100)
        AddImageColumn("previews", "Preview", True, 100)
        ' This hidden column only supplies the id read by DGV_CellFormatting; 20 * 5 gives a width
        ' of 100.
        AddHiddenDBColumn(DTTemplateInfo.cIndex.preview_id.ToString(), tbl_templates, "preview_id", (20 * 5))
        AddDBColumn(DTTemplateInfo.cIndex.description.ToString(), tbl_templates, "Description", 180)


        AddFixedImageColumn("copybtn", "Copy", copyImage, True, 40)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 40)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 40)
        DGV.RowTemplate.Height = 75

        InitDGV()
        AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting

        AddHandler DGV.CellClick, AddressOf dgv_CellClick
    End Sub

    ' format image column "preview", this change the image to fixed without altering database

    Private Sub DGV_CellFormatting(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        ' Runs for each cell being formatted, but only the previews column is changed. The value
        ' affects display only and leaves the bound row untouched.
        Dim grid As DataGridView = CType(sender, DataGridView)
        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            ' this row is not shine, it is all from database

            Dim myRow As DataGridViewRow = grid.Rows(e.RowIndex)

            ' DBNull or a non-string value turns into Nothing and shows the placeholder.
            Dim preview_id As String = TryCast(myRow.Cells(DTTemplateInfo.cIndex.preview_id.ToString()).Value, String)

            If preview_id Is Nothing Then
                e.Value = noPreviewImage
                Return
            End If

            ' Unlike the playlist grid, whatever GetPreview returns is shown unchanged, including
            ' any placeholder of PreviewManager's own.
            e.Value = PreviewManager.Instance().GetPreview(preview_id)
        End If
    End Sub

    ''' <summary>
    ''' Each action column is matched by its Index, looked up by name when the click happens.
    ''' </summary>
    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)

        If (e.RowIndex < 0) Then
            ' ignore row header clicked in column,row(-1,-1)
            Return
        End If
        Dim drv As DataRowView = grid.Rows(e.RowIndex).DataBoundItem
        Dim row As DataRow = drv.Row

        If (e.ColumnIndex = DGV.Columns("editbtn").Index) Then
            Main.TemplateEditRow(row)
        ElseIf (e.ColumnIndex = DGV.Columns("deletebtn").Index) Then
            ' TemplateDeleteRows takes a list, so the single clicked row is wrapped in one.
            Dim rows As New List(Of DataGridViewRow)
            rows.Add(grid.Rows(e.RowIndex))
            Main.TemplateDeleteRows(Me, rows)
        ElseIf (e.ColumnIndex = DGV.Columns("copybtn").Index) Then
            Main.TemplateCopyRow(row)
        End If
    End Sub

    ''' <summary>
    ''' Works the same as DGVPlaylists.ScaleImage: a 20 by 20 source at 0.7 gives CInt(14.0), so 14
    ''' by 14. The Graphics object is disposed before the new bitmap is returned.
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
End Class
