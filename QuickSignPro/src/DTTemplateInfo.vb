' Defines the template table schema on mDT: five string columns in cIndex order, with
' template_name as primary key. Both constructors reach _new after the base constructor, so the
' columns exist by the time either returns.
Imports CCMServerLib
Imports System.Data
Public Class DTTemplateInfo
    Inherits CCMDataTable

    Public Enum cIndex
        template_name
        description
        template_data
        template_base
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

        mDT.TableName = "tbl_template"

        mDT.Columns.Add(cIndex.template_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.template_data.ToString, GetType(String))
        mDT.Columns.Add(cIndex.template_base.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_id.ToString, GetType(String))

        Dim _cols(0) As DataColumn
        _cols(0) = mDT.Columns.Item(0)
        mDT.PrimaryKey = _cols

    End Sub

End Class
