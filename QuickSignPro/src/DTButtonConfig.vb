' Builds the schema of a button-configuration table on the inherited mDT: three string columns
' named by cIndex, keyed on config_name. Both constructors let the base constructor run first,
' then call _new.
Imports CCMServerLib

Public Class DTButtonConfig
    Inherits CCMDataTable

    Public Enum cIndex
        config_name
        description
        config_data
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

        mDT.TableName = "tbl_button_configs"

        mDT.Columns.Add(cIndex.config_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.config_data.ToString, GetType(String))

        ' The key is whichever column is first, here config_name, so names must be unique and
        ' non-null; adding a second row with the same name throws.
        Dim _cols(0) As DataColumn
        _cols(0) = mDT.Columns.Item(0)
        mDT.PrimaryKey = _cols

    End Sub

End Class
