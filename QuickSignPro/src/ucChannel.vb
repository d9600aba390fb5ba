''' <summary>
''' Button handlers for the channel grid, each asking Main to add a row or passing a chosen set of
''' rows to Main.ChannelDeleteRows.
''' </summary>
Public Class UCChannel

    Private Sub btnNewChannel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewChannel.Click
        Main.ChannelNewRow()

    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Dim dgvr As DataGridViewRow
        Dim lDgvr As New List(Of DataGridViewRow)

        ' Rows are copied into a separate list first, so the deletion receives its own list rather
        ' than the grid's live Rows collection.
        For Each dgvr In Main.DGVChannels.DGV.Rows
            lDgvr.Add(dgvr)
        Next

        Main.ChannelDeleteRows(Main.DGVChannels, lDgvr)
    End Sub

    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        Dim dgvr As DataGridViewRow
        Dim lDgvr As New List(Of DataGridViewRow)

        For Each dgvr In Main.DGVChannels.DGV.Rows
            If dgvr.Selected Then
                lDgvr.Add(dgvr)
            End If
        Next

        Main.ChannelDeleteRows(Main.DGVChannels, lDgvr)
    End Sub

End Class
