' Defines a player-state table with six columns in cIndex order, keyed on player_id.
' existing_files, the playlists, resolution and sync share names with DTPlayerInfo columns, with
' sync likewise a Char. Only one row per player_id fits, since a duplicate key is rejected.
Imports CCMServerLib
Imports System.Data
Public Class DTPlayerState
    Inherits CCMDataTable

    Public Enum cIndex
        player_id
        existing_files
        media_playlist
        browser_playlist
        resolution
        sync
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

        mDT.TableName = "tbl_player_state"

        mDT.Columns.Add(cIndex.player_id.ToString, GetType(String))
        mDT.Columns.Add(cIndex.existing_files.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.browser_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.resolution.ToString, GetType(String))
        mDT.Columns.Add(cIndex.sync.ToString, GetType(Char))

        Dim _cols(0) As DataColumn
        _cols(0) = mDT.Columns.Item(0)
        mDT.PrimaryKey = _cols

    End Sub

End Class
