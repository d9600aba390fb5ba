' Defines the media table schema on mDT: the images column set plus a trailing Integer duration,
' with media_size widened to Long. Columns are added in cIndex order, and file_name, the first, is
' the primary key.
Imports CCMServerLib
Imports System.Data
Public Class DTMedia
    Inherits CCMDataTable

    Public Enum cIndex
        file_name
        file_path
        use_system_server
        media_server
        media_type
        media_size
        description
        preview_path
        preview_enable
        media_hr_size
        media_account
        preview_id
        duration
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

        mDT.TableName = "tbl_media"

        mDT.Columns.Add(cIndex.file_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.file_path.ToString, GetType(String))
        mDT.Columns.Add(cIndex.use_system_server.ToString, GetType(Char))
        mDT.Columns.Add(cIndex.media_server.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_type.ToString, GetType(String))
        ' Long lets values above Integer's 2,147,483,647 limit fit, e.g. 3,000,000,000, which the
        ' Integer media_size column of DTImages would reject.
        mDT.Columns.Add(cIndex.media_size.ToString, GetType(Long))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_path.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_enable.ToString, GetType(Char))
        mDT.Columns.Add(cIndex.media_hr_size.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_account.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_id.ToString, GetType(String))
        ' duration is added last, so its ordinal, 12, matches cIndex.duration.
        mDT.Columns.Add(cIndex.duration.ToString, GetType(Integer))

        Dim _cols(0) As DataColumn
        _cols(0) = mDT.Columns.Item(0)
        mDT.PrimaryKey = _cols

    End Sub

End Class
