' Builds the schedule grid. _New shrinks the copy, edit and delete icons with
' DGVPlaylists.ScaleImage, adds the name and description columns and three icon columns, runs
' InitDGV, and then attaches the click handler. A click on an icon column passes the bound DataRow
' to the matching Main schedule routine, or a one-row list for delete.
Imports CCMServerLib

Public Class DGVSchedules
    Inherits CCMDataGridView
    Private deleteImage, editImage, infoImage, copyImage As Bitmap

    ''' <summary>
    ''' Both constructors run _New after the base class has set up the grid.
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
        ' columns
        Dim tbl_schedules As String = "tbl_schedules"

        ' get the relative path
        Dim appPath As String = Application.StartupPath
        Dim deleteImg As String = appPath & "/Img/delete_icon.png"
        Dim editImg As String = appPath & "/Img/edit_icon.png"
        Dim copyImg As String = appPath & "/Img/copy_icon.png"

        ' Sources are disposed at End Using, while the scaled copies are separate bitmaps and stay
        ' valid.
        Using srcDelete As New Bitmap(deleteImg)
            deleteImage = DGVPlaylists.ScaleImage(0.7, srcDelete)
        End Using
        Using srcEdit As New Bitmap(editImg)
            editImage = DGVPlaylists.ScaleImage(0.7, srcEdit)
        End Using
        Using srcCopy As New Bitmap(copyImg)
            copyImage = DGVPlaylists.ScaleImage(0.7, srcCopy)
        End Using

        AddDBColumn(DTScheduleInfo.cIndex.schedule_name.ToString(), tbl_schedules, "Schedule Name", 70)
        AddDBColumn(DTScheduleInfo.cIndex.description.ToString(), tbl_schedules, "Description", 180)

        AddFixedImageColumn("copybtn", "Copy", copyImage, True, 26)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 26)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 26)

        ' The handler is attached after InitDGV and finds the icon columns by name on each click.
        InitDGV()
        AddHandler DGV.CellClick, AddressOf dgv_CellClick

        DGV.RowTemplate.Height = 38
    End Sub

    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)

        ' Header clicks arrive with a negative row index and have no bound row to read.
        If (e.RowIndex < 0) Then
            ' ignore row header clicked in column,row(-1,-1)
            Return
        End If

        ' Expects each row's bound item to be a DataRowView.
        Dim drv As DataRowView = grid.Rows(e.RowIndex).DataBoundItem
        Dim row As DataRow = drv.Row
        If (e.ColumnIndex = DGV.Columns("editbtn").Index) Then
            Main.ScheduleEditRow(row)
        ElseIf (e.ColumnIndex = DGV.Columns("deletebtn").Index) Then
            ' ScheduleDeleteRows takes a list, so the clicked row is wrapped alone.
            Dim rows As New List(Of DataGridViewRow)
            rows.Add(grid.Rows(e.RowIndex))
            Main.ScheduleDeleteRows(Me, rows)
        ElseIf (e.ColumnIndex = DGV.Columns("copybtn").Index) Then
            Main.ScheduleCopyRow(row)
        End If
    End Sub
End Class
