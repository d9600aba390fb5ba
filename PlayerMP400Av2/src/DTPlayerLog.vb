Imports CCMServerLib

''' <summary>
''' Play log rows of players, with the columns of tbl_player_log in order: log_id, player_id,
''' log_type, timestamp (event time), message (file name), rec_timestamp (import time).
''' </summary>
Public Class DTPlayerLog
    Inherits CCMDataTable

    Public Sub New()
        mDT.TableName = "tbl_player_log"
        mDT.Columns.Add("log_id", GetType(Integer))
        mDT.Columns.Add("player_id", GetType(String))
        mDT.Columns.Add("log_type", GetType(Integer))
        mDT.Columns.Add("timestamp", GetType(Date))
        mDT.Columns.Add("message", GetType(String))
        mDT.Columns.Add("rec_timestamp", GetType(Date))
    End Sub
End Class

''' <summary>
''' Records of one MP400A log file as LogFile.ParseToDT reads them.
''' </summary>
Public Class DTMP400ATransferLog
    Inherits CCMDataTable

    Public Sub New()
        mDT.TableName = "tbl_mp400a_transfer_log"
        mDT.Columns.Add("log_timestamp", GetType(Date))
        mDT.Columns.Add("log_type_integer", GetType(Integer))
        mDT.Columns.Add("log_type_string", GetType(String))
        mDT.Columns.Add("log_message", GetType(String))
    End Sub
End Class
