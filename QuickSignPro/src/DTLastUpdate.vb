Imports CCMServerLib
Imports System.Data
Public Class DTLastUpdate
    Inherits CCMDataTable

    Public Enum cIndex
        table_name
        timestamp
    End Enum

    Sub New(ByVal DBI As IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()

        ' There is one timestamp per table_name, because table_name is the primary key.
        mDT.TableName = "tbl_last_update"

        mDT.Columns.Add(cIndex.table_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.timestamp.ToString, GetType(Date))

        ' A second row for the same table_name is rejected rather than added.
        Dim _cols(0) As DataColumn
        _cols(0) = mDT.Columns.Item(0)
        mDT.PrimaryKey = _cols


    End Sub


End Class
