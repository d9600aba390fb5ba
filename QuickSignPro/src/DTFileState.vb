' Defines a per-player file-state table held in mDT, with five columns named by literal strings
' rather than an enum. Only a parameterless constructor exists, and VB implicitly runs the base
' parameterless constructor before its body.
Imports CCMServerLib
Public Class DTFileState
    Inherits CCMDataTable

    ''' <summary>
    ''' Fixed text for file types and download states; nothing in this class writes them into the
    ''' table or checks column values against them.
    ''' </summary>
    Public Const ft_audio As String = "audio"
    Public Const ft_video As String = "video"
    Public Const ft_picture As String = "picture"
    Public Const ft_browser As String = "browser"
    Public Const ft_playlist As String = "playlist"

    Public Const fs_pending As String = "download pending"
    Public Const fs_queued As String = "in download queue"
    Public Const fs_downloading As String = "downloading ..."
    Public Const fs_complete As String = "complete"
    Public Const fs_download_error As String = "download error"


    Sub New()
        mDT.TableName = "tbl_filestate"
        mDT.Columns.Add("player_id", GetType(String))
        mDT.Columns.Add("filename", GetType(String))
        mDT.Columns.Add("filesize", GetType(Long))
        mDT.Columns.Add("filetype", GetType(String))
        mDT.Columns.Add("filestate", GetType(String))
        ' A new row that omits filesize gets 0 instead of DBNull.
        mDT.Columns("filesize").DefaultValue = 0
    End Sub

End Class
