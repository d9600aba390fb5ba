' Defines the playlist table schema on mDT: five string columns in cIndex order, with
' playlist_name as primary key. media_playlist and browser_playlist are plain strings, so the
' table checks no structure inside them.
Imports CCMServerLib
Imports System.Data
Public Class DTPlaylistInfo
    Inherits CCMDataTable

    Public Enum cIndex
        playlist_name
        description
        media_playlist
        browser_playlist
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

        mDT.TableName = "tbl_playlist_info"

        mDT.Columns.Add(cIndex.playlist_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.browser_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_id.ToString, GetType(String))


        Dim _cols(0) As DataColumn
        _cols(0) = mDT.Columns.Item(0)
        mDT.PrimaryKey = _cols

    End Sub

End Class
