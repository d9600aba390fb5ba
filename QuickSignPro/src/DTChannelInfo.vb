' Sets up the channel table schema on mDT: four string columns named from cIndex, with
' channel_name as the primary key. Columns are added in cIndex order, so each cIndex value also
' equals its column's ordinal.
Imports CCMServerLib
Imports System.Data
Public Class DTChannelInfo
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

        mDT.TableName = "tbl_channel_info"

        mDT.Columns.Add(cIndex.channel_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.channel_type.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.channel_data.ToString, GetType(String))

        Dim _cols(0) As DataColumn
        _cols(0) = mDT.Columns.Item(0)
        mDT.PrimaryKey = _cols


    End Sub

    Public Enum cIndex
        channel_name
        channel_type
        description
        channel_data
    End Enum

    ''' <summary>
    ''' channel_type is typed String, not Channel_Types, so the table itself does not limit that
    ''' column to these two names.
    ''' </summary>
    Public Enum Channel_Types
        Tuner
        Stream
    End Enum

End Class
