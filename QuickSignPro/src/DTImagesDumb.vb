' Builds an images table schema like DTImages, under the same tbl_images name, but with an extra
' leading file_id column that is auto-numbered and becomes the primary key. file_name is therefore
' not unique here, and two rows may share a name.
Imports CCMServerLib
Imports System.Data
Public Class DTImagesDumb
    Inherits CCMDataTable

    ''' <summary>
    ''' Every cIndex value here is one higher than in DTImages for the same name, e.g. file_name is
    ''' 1, not 0.
    ''' </summary>
    Public Enum cIndex
        file_id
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

        ' With the default seed 0 and step 1, rows added without a file_id get 0, 1, 2 in order,
        ' which keeps the key unique without the caller supplying one.
        Dim _dc As DataColumn = mDT.Columns.Add(cIndex.file_id.ToString, GetType(Integer))
        _dc.AutoIncrement = True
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

        Dim _cols(0) As DataColumn
        _cols(0) = mDT.Columns(0)
        mDT.PrimaryKey = _cols

    End Sub

End Class
