' Defines the control-log table schema on mDT: eight columns in cIndex order, with log_id as
' Integer, timestamp as Date and the rest strings. No primary key is set, so rows with equal
' log_id values are accepted and no lookup by key is available.
Imports CCMServerLib
Public Class DTControlLog
    Inherits CCMDataTable

    Public Enum cIndex
        log_id
        site_name
        player_id
        timestamp
        logtype
        command_code
        command_name
        message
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

        mDT.TableName = "tbl_control_log"

        mDT.Columns.Add(cIndex.log_id.ToString, GetType(Integer))
        mDT.Columns.Add(cIndex.site_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.player_id.ToString, GetType(String))
        mDT.Columns.Add(cIndex.timestamp.ToString, GetType(Date))
        mDT.Columns.Add(cIndex.logtype.ToString, GetType(String))
        mDT.Columns.Add(cIndex.command_code.ToString, GetType(String))
        mDT.Columns.Add(cIndex.command_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.message.ToString, GetType(String))


    End Sub

End Class
