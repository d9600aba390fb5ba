' Defines the schedules table: schedule_name, description and schedule_data, all strings, in
' cIndex order. schedule_name is the first column and so the primary key, which must be unique and
' non-null.
Imports CCMServerLib
Imports System.Data
Public Class DTScheduleInfo
    Inherits CCMDataTable

    Public Enum cIndex
        schedule_name
        description
        schedule_data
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

        mDT.TableName = "tbl_schedules"

        mDT.Columns.Add(cIndex.schedule_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.schedule_data.ToString, GetType(String))

        Dim _cols(0) As DataColumn
        _cols(0) = mDT.Columns.Item(0)
        mDT.PrimaryKey = _cols


    End Sub

End Class
