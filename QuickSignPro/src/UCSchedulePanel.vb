''' <summary>
''' Button handlers that forward schedule actions to Main: one adds a row, and the other two collect
''' either the selected rows or all rows of Main.DGVSchedules.DGV into a list and pass it to
''' Main.ScheduleDeleteRows.
''' </summary>
Public Class UCSchedulePanel

    Private Sub btnNewSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewSchedule.Click
        Main.ScheduleNewRow()
    End Sub

    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        Dim drlist As New List(Of DataGridViewRow)
        For Each dr As DataGridViewRow In Main.DGVSchedules.DGV.Rows
            If dr.Selected Then drlist.Add(dr)
        Next
        Main.ScheduleDeleteRows(Main.DGVSchedules, drlist)
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        ' Every row is copied into a separate list, so the call receives a snapshot rather than
        ' the grid's own Rows collection.
        Dim drlist As New List(Of DataGridViewRow)
        For Each dr As DataGridViewRow In Main.DGVSchedules.DGV.Rows
            drlist.Add(dr)
        Next
        Main.ScheduleDeleteRows(Main.DGVSchedules, drlist)
    End Sub

End Class
