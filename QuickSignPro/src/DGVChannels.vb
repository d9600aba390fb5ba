' Displays tbl_channel_info rows in a grid with edit and delete icon columns and passes clicks on
' those icons to Main. Both constructors build the base grid and then run _New, which loads and
' shrinks the icons, declares the columns, initialises the grid and hooks the click handler.
' ScaleImage returns a resized copy of a bitmap.
Imports CCMServerLib

Public Class DGVChannels
    Inherits CCMServerLib.CCMDataGridView
    Private deleteImage As Bitmap
    Private editImage As Bitmap
    Private infoImage As Bitmap

    Public Sub New(ByVal baseTable As CCMServerLib.CCMDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub

    Public Sub New(ByVal dgview As System.Windows.Forms.DataGridView, ByVal baseTable As CCMServerLib.CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub

    Public Sub _New()
        Dim defTable As String = "tbl_channel_info"

        Dim strAppPath As String
        Dim strDeleteImage, strEditImage As String
        strAppPath = Application.StartupPath

        strDeleteImage = strAppPath + "/Img/delete_icon.png"
        strEditImage = strAppPath + "/Img/edit_icon.png"

        ' Disposing the bitmap loaded from the file does no harm because ScaleImage draws it into
        ' a separate new bitmap.
        Using bmDeleteSource As New Bitmap(strDeleteImage)
            deleteImage = ScaleImage(0.7, bmDeleteSource)
        End Using
        Using bmEditSource As New Bitmap(strEditImage)
            editImage = ScaleImage(0.7, bmEditSource)
        End Using

        AddDBColumn(DTChannelInfo.cIndex.channel_name.ToString, defTable, "Channel Name", 90)
        AddDBColumn(DTChannelInfo.cIndex.channel_type.ToString, defTable, "Type", 40)
        AddDBColumn(DTChannelInfo.cIndex.description.ToString, defTable, "Description", 130)
        AddDBColumn(DTChannelInfo.cIndex.channel_data.ToString, defTable, "Channel or Stream", 120)

        ' dgv_CellClick finds these columns by the names editbtn and deletebtn.
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 40)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 40)

        InitDGV()

        AddHandler DGV.CellClick, AddressOf dgv_CellClick
    End Sub


    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim senderGrid As DataGridView = DirectCast(sender, System.Windows.Forms.DataGridView)
        Dim drv As DataRowView, channelRow As DataRow
        ' A negative row index means a header cell was clicked, and a header has no bound row.
        If (e.RowIndex < 0) Then Return

        drv = senderGrid.Rows(e.RowIndex).DataBoundItem
        channelRow = drv.Row

        If e.ColumnIndex = DGV.Columns("editbtn").Index Then
            Main.ChannelEditRow(channelRow)
        ElseIf e.ColumnIndex = DGV.Columns("deletebtn").Index Then
            ' The delete call takes grid rows, so the clicked row is wrapped in a one-item list.
            Dim delRows As New List(Of DataGridViewRow)
            delRows.Add(senderGrid.Rows(e.RowIndex))

            Main.ChannelDeleteRows(Me, delRows)

        End If
    End Sub

    ''' <summary>
    ''' Integer conversion rounds the scaled size. A 32 pixel side at 0.7 gives 22.4, so the result
    ''' is 22 pixels.
    ''' </summary>
    Public Shared Function ScaleImage(ByVal scale_factor As Single, ByVal bm_source As Bitmap) As Bitmap
        ' Make a Bitmap to hold the result.
        Dim wid As Integer = bm_source.Width * scale_factor
        Dim hgt As Integer = bm_source.Height * scale_factor
        Dim bm_dest As New Bitmap(wid, hgt)
        ' Draw the image onto the new bitmap.
        Dim gr_dest As Graphics = Graphics.FromImage(bm_dest)
        ' Drawing one pixel past the destination size keeps the right and bottom edges fully
        ' covered.
        gr_dest.DrawImage(bm_source, 0, 0, _
            bm_dest.Width + 1, _
            bm_dest.Height + 1)
        gr_dest.Dispose()
        ' Return the result.
        Return bm_dest
    End Function

End Class
