' Stands in for CCMServerLib's DGVEditor: what the grid editors share.
Public Class DGVEditor
    ' Marks the table rows behind the grid's selected rows as deleted (ApplyChangesToDB writes it).
    Public Shared Sub _DeleteSelectedRows(ByVal grid As CCMDataGridView)
        For Each row As DataRow In grid.GetSelectedRows()
            row.Delete()
        Next
    End Sub
End Class
