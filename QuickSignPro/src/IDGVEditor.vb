''' <summary>
''' Defines an editor contract for a CCMDataGridView. It can edit or delete a given list of rows,
''' the selected rows or all rows, and create one row. It also holds the captions for the create,
''' single-row edit and multiple-row edit cases.
''' </summary>
Public Interface IDGVEditor

    Sub EditRows(ByVal CDGV As CCMServerLib.CCMDataGridView, ByVal RowsToEdit As List(Of DataGridViewRow))
    Sub EditSelectedRows(ByVal CDGV As CCMServerLib.CCMDataGridView)
    Sub EditAllRows(ByVal CDGV As CCMServerLib.CCMDataGridView)

    Sub DeleteRows(ByVal CDGV As CCMServerLib.CCMDataGridView, ByVal RowsToDelete As List(Of DataGridViewRow))
    Sub DeleteSelectedRows(ByVal CDGV As CCMServerLib.CCMDataGridView)
    Sub DeleteAllRows(ByVal CDGV As CCMServerLib.CCMDataGridView)

    Sub CreateRow(ByVal CDGV As CCMServerLib.CCMDataGridView)


    Property CreateRowCaption() As String
    Property EditRowCaption() As String
    Property EditMultipleRowsCaption() As String


End Interface
