' Defines the web-loader schedule table: an auto-numbered Integer schedule_id, playlist and layout
' names, Date start_date and stop_date, and days and schedule_data strings. No primary key is set,
' so schedule_id stays distinct only through auto-numbering.
Imports CCMServerLib
Imports System.Data
Public Class DTWebLoaderSchedule
    Inherits CCMDataTable

    Sub New(ByVal DBI As IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()

        mDT.TableName = "tbl_web_loader_schedules"

        ' Rows added without an id get 0, 1, 2 in order under the default seed 0 and step 1.
        Dim _dc As DataColumn = mDT.Columns.Add(cIndex.schedule_id.ToString, GetType(Integer))
        _dc.AutoIncrement = True
        mDT.Columns.Add(cIndex.playlist_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.layout_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.start_date.ToString, GetType(Date))
        mDT.Columns.Add(cIndex.stop_date.ToString, GetType(Date))
        mDT.Columns.Add(cIndex.days.ToString, GetType(String))
        mDT.Columns.Add(cIndex.schedule_data.ToString, GetType(String))

    End Sub

    Public Enum cIndex
        schedule_id
        playlist_name
        layout_name
        start_date
        stop_date
        days
        schedule_data
    End Enum

End Class
