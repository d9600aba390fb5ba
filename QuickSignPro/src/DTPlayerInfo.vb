' Defines the player table schema on mDT: eighteen columns added in cIndex order, keyed on
' player_mac. Most are strings; player_port is Integer with default 0, and sync, pl_changed and
' layout_changed are single Char flags. Several names also appear in DTPlayerState, which keys on
' player_id instead.
Imports CCMServerLib
Imports System.Data
Public Class DTPlayerInfo
    Inherits CCMDataTable

    Public Enum cIndex

        player_mac
        player_ip
        player_port
        player_name
        description
        custom_field_1
        custom_field_2
        download_schedule
        content_name
        player_type
        existing_files
        media_playlist
        browser_playlist
        resolution
        sync
        loaded_layout
        pl_changed
        layout_changed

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

        mDT.TableName = "tbl_player_info"

        mDT.Columns.Add(cIndex.player_mac.ToString, GetType(String))
        mDT.Columns.Add(cIndex.player_ip.ToString, GetType(String))
        mDT.Columns.Add(cIndex.player_port.ToString, GetType(Integer))
        mDT.Columns.Add(cIndex.player_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.custom_field_1.ToString, GetType(String))
        mDT.Columns.Add(cIndex.custom_field_2.ToString, GetType(String))
        mDT.Columns.Add(cIndex.download_schedule.ToString, GetType(String))
        mDT.Columns.Add(cIndex.content_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.player_type.ToString, GetType(String))
        mDT.Columns.Add(cIndex.existing_files.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.browser_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.resolution.ToString, GetType(String))
        mDT.Columns.Add(cIndex.sync.ToString, GetType(Char))
        mDT.Columns.Add(cIndex.loaded_layout.ToString, GetType(String))
        mDT.Columns.Add(cIndex.pl_changed.ToString, GetType(Char))
        mDT.Columns.Add(cIndex.layout_changed.ToString, GetType(Char))

        ' Index 2 is player_port only because of cIndex order (player_mac, player_ip,
        ' player_port); a row added without a port gets 0 instead of DBNull. Reordering the enum
        ' would move this default to another column.
        mDT.Columns.Item(2).DefaultValue = 0
        ' player_mac is column 0 and so the key: each row needs a non-null, unique value.
        Dim _cols(0) As DataColumn
        _cols(0) = mDT.Columns.Item(0)
        mDT.PrimaryKey = _cols


    End Sub

End Class
