''' <summary>
''' Button handlers that forward playlist actions to Main: one adds a row, and the other two collect
''' either the selected rows or all rows of Main.DGVPlaylists.DGV into a list and pass it to
''' Main.PlaylistDeleteRows.
''' </summary>
Public Class UCPlaylistPanel

    Private Sub btnNewPlaylist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewPlaylist.Click
        Main.PlaylistNewRow()
    End Sub

    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        ' If no row is selected, the list stays empty and is still passed on.
        Dim drlist As New List(Of DataGridViewRow)
        For Each dr As DataGridViewRow In Main.DGVPlaylists.DGV.Rows
            If dr.Selected Then drlist.Add(dr)
        Next
        Main.PlaylistDeleteRows(Main.DGVPlaylists, drlist)
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Dim drlist As New List(Of DataGridViewRow)
        For Each dr As DataGridViewRow In Main.DGVPlaylists.DGV.Rows
            drlist.Add(dr)
        Next
        Main.PlaylistDeleteRows(Main.DGVPlaylists, drlist)
    End Sub

End Class
