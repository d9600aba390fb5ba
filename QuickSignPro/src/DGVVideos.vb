' Builds the media grid: file name, path and readable size columns, and a preview column backed by
' hidden preview path, preview id and raw size columns. A checkbox column selects rows. After
' InitDGV it loads a placeholder and attaches two handlers: formatting fills preview cells from
' PreviewManager, and a double-click on a preview opens the preview generation dialog. There are
' no icon columns and no Main calls.
Imports CCMServerLib

Public Class DGVVideos
    Inherits CCMDataGridView

    Public Sub New(ByVal baseTable As CCMDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub
    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub

    Public Sub _New()
        Dim tbl_media As String = "tbl_media"
        AddDBColumn(DTMedia.cIndex.file_name.ToString(), tbl_media, "File", 100)
        AddDBColumn(DTMedia.cIndex.file_path.ToString(), tbl_media, "Path", 200)

        ' No database field backs this column: DGV_CellFormatting sets its cells from the hidden
        ' preview_id column below.
        AddImageColumn("previews", "Preview", True, 100)
        AddHiddenDBColumn(DTMedia.cIndex.preview_path.ToString(), tbl_media, "media_preview_src", (20 * 5))
        AddHiddenDBColumn(DTMedia.cIndex.preview_id.ToString(), tbl_media, "preview_id", (20 * 5))
        AddHiddenDBColumn(DTMedia.cIndex.media_size.ToString(), tbl_media, "Size hidden", (20 * 5))
        AddDBColumn(DTMedia.cIndex.media_hr_size.ToString(), tbl_media, "Size", (20 * 5))

        ' One selection checkbox per row.
        AddCheckBoxColumn("Select", True, 60)

        InitDGV()

        ' get the relative path
        Dim appPath As String = Application.StartupPath
        Dim noPreviewImg As String = appPath & "/Img/nopreview.gif"
        ' Loaded before the formatter is attached, so the handler never hands Nothing to a cell.
        noPreviewImage = New Bitmap(noPreviewImg)

        AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting
        DGV.RowTemplate.Height = 75

        ' Counts formatting passes over the preview column: reset here and incremented in
        ' DGV_CellFormatting.
        SuperTestCount = 0
        ' Wired to double-click, so the handler takes mouse event arguments.
        AddHandler DGV.CellMouseDoubleClick, AddressOf dgv_CellClick
    End Sub

    Dim SuperTestCount As Long
    Private noPreviewImage As Bitmap
    Private Sub DGV_CellFormatting(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)
        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            ' this row is not shine, it is all from database
            SuperTestCount = SuperTestCount + 1
            Dim myRow As DataGridViewRow = grid.Rows(e.RowIndex)

            ' DBNull or a non-string value gives Nothing, which shows the placeholder.
            Dim preview_id As String = TryCast(myRow.Cells(DTMedia.cIndex.preview_id.ToString()).Value, String)

            If preview_id Is Nothing Then
                e.Value = noPreviewImage
                Return
            End If

            ' Whatever PreviewManager returns for the id is displayed as it is.
            e.Value = PreviewManager.Instance().GetPreview(preview_id)
        End If
    End Sub

    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)

        If (e.RowIndex < 0) Then
            ' ignore row header clicked in column,row(-1,-1)
            Return
        End If

        ' Only a double-click on a preview cell opens DialogPreviewGenerate as a modal dialog,
        ' passing this grid object.
        If CBool(e.ColumnIndex = DGV.Columns("previews").Index) Then
            DialogPreviewGenerate.ShowDialog(Me)
        End If

    End Sub
End Class
