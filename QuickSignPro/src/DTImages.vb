' Describes the schema of the images table on mDT: twelve columns added in cIndex order, mostly
' strings, with Char flag columns and an Integer media_size. file_name, the first column, is the
' primary key. DTImagesOLD builds the same columns under the same table name.
Imports CCMServerLib
Imports System.Data
Public Class DTImages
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

        mDT.TableName = "tbl_images"

        mDT.Columns.Add(cIndex.file_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.file_path.ToString, GetType(String))
        mDT.Columns.Add(cIndex.use_system_server.ToString, GetType(Char))
        mDT.Columns.Add(cIndex.media_server.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_type.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_size.ToString, GetType(Integer))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_path.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_enable.ToString, GetType(Char))
        mDT.Columns.Add(cIndex.media_hr_size.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_account.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_id.ToString, GetType(String))

        ' Columns(0) is the key only because file_name is added first; inserting a column before
        ' it would change the key. Key columns reject nulls and duplicates.
        Dim _cols(0) As DataColumn
        _cols(0) = mDT.Columns(0)
        mDT.PrimaryKey = _cols

    End Sub

End Class
