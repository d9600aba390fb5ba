''' <summary>
''' Shows tbl_images rows in a grid with a thumbnail column and a selection checkbox. It uses the
''' DTMedia column indices because tbl_images, as CreateQSDB builds it, has tbl_media's columns.
''' Both constructors run _New after the base grid is built. _New declares the visible and hidden
''' columns, initialises the grid, loads a fallback image and hooks a formatting handler that fills
''' each thumbnail cell on demand.
''' </summary>
Public Class DGVImages
    Inherits CCMServerLib.CCMDataGridView
    Private noPreviewImage As Bitmap

    Public Sub New(ByVal baseTable As CCMServerLib.CCMDataTable)
        MyBase.New(baseTable)
        _New()

    End Sub

    Public Sub New(ByVal dgview As System.Windows.Forms.DataGridView, ByVal baseTable As CCMServerLib.CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub

    Public Sub _New()
        Dim defTable As String = "tbl_images"

        AddDBColumn(DTMedia.cIndex.file_name.ToString, defTable, "File", 100)
        AddDBColumn(DTMedia.cIndex.file_path.ToString, defTable, "Path", 200)
        ' The previews column holds no database field. Its images are supplied cell by cell by
        ' DGV_CellFormatting.
        AddImageColumn("previews", "Preview", True, 100)
        AddHiddenDBColumn(DTMedia.cIndex.preview_path.ToString, defTable, "media_preview_src", 100)
        ' DGV_CellFormatting reads this hidden preview_id value to fetch a row's thumbnail.
        AddHiddenDBColumn(DTMedia.cIndex.preview_id.ToString, defTable, "preview_id", 100)

        AddHiddenDBColumn(DTMedia.cIndex.media_size.ToString, defTable, "Size hidden", 100)
        AddDBColumn(DTMedia.cIndex.media_hr_size.ToString, defTable, "Size", 100)

        AddCheckBoxColumn("Select", True, 60)

        InitDGV()

        Dim strAppPath As String
        Dim strImageFileNoPrev As String
        strAppPath = Application.StartupPath
        strImageFileNoPrev = strAppPath + "/Img/nopreview.gif"
        ' One fallback bitmap is loaded and reused for every row that has no preview.
        noPreviewImage = New Bitmap(strImageFileNoPrev)

        AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting
        ' Rows are 75 pixels tall to leave room for the thumbnails.
        DGV.RowTemplate.Height = 75

        AddHandler DGV.CellClick, AddressOf dgv_CellClick
    End Sub


    Private Sub DGV_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim senderGrid As DataGridView = DirectCast(sender, System.Windows.Forms.DataGridView)

        If senderGrid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            Dim dgr As DataGridViewRow = senderGrid.Rows(e.RowIndex)
            Dim strPreviewId = TryCast(dgr.Cells(DTMedia.cIndex.preview_id.ToString).Value, String)

            ' TryCast gives Nothing for a DBNull or any non-string value, so those rows show the
            ' fallback image.
            If strPreviewId Is Nothing Then
                e.Value = noPreviewImage
                Return
            End If

            e.Value = PreviewManager.Instance().GetPreview(strPreviewId)
        End If
    End Sub

    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim senderGrid As DataGridView = DirectCast(sender, System.Windows.Forms.DataGridView)
        If (e.RowIndex < 0) Then Return

        If e.ColumnIndex = DGV.Columns("previews").Index Then
        End If
    End Sub
End Class
