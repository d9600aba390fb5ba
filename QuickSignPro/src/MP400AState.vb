' Keeps a record of each player's state, shared between threads, in one keyed table with one row
' per player ID. Each row holds a busy counter, the last reported status, a per-player file table,
' a downloading flag and a special-operation code. The per-player methods take objLock, look the
' row up by ID and ignore IDs that have no row; reads then return False, 0 or a default item. A
' player must be added through AddorUpdatePlayer or ReloadPlayers before the other calls affect
' it. A separate counter tracks downloads across all players.
Imports PlayerMP400Av2.MP400ACommander

Public Class MP400AState

    ''' <summary>
    ''' Guards mDT, every per-player file table and m_downloadingCount; each method except
    ''' StateTable holds it for its whole read or write.
    ''' </summary>
    Private objLock As New Object
    Private mCR As Dictionary(Of String, StateItem)
    ''' <summary>
    ''' Counts SetDownloading calls not yet matched by ClearDownloading, across all players, and is
    ''' kept at or above 0; RemoveAllPlayers and ReloadPlayers leave it as it is.
    ''' </summary>
    Private m_downloadingCount As Integer = 0

    Private Shared m_instance As MP400AState

    ''' <summary>
    ''' Holds one row per player, keyed on player ID; the nested DTPlayerState class defines its
    ''' columns.
    ''' </summary>
    Private mDT As New DTPlayerState

    ''' <summary>
    ''' One entry of the list that ReloadPlayers rebuilds the table from.
    ''' </summary>
    Public Class PlayerItem
        Public PlayerName As String
        Public PlayerID As String
    End Class
    
    ''' <summary>
    ''' Hands out the instance itself, so reads and writes made through it do not take objLock.
    ''' </summary>
    Public Function StateTable() As DTPlayerState
        Return mDT
    End Function
    ''' <summary>
    ''' True only while the busy counter is above 0; an unknown ID gives False.
    ''' </summary>
    Public Function IsBusy(ByVal PlayerID As String) As Boolean
        Dim result As Boolean = False
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                result = IIf(dr.Item(DTPlayerState.cIndex.busy) > 0, True, False)
            End If
        End SyncLock
        Return result
    End Function
    ''' <summary>
    ''' Copies one row into a new StateItem under the lock and turns the 0/1 integer columns into
    ''' Booleans; for an unknown ID the item keeps its field defaults.
    ''' </summary>
    Public Function GetPlayerStateItem(ByVal PlayerID As String) As StateItem
        Dim result As New StateItem
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then

                result.busy = dr.Item(DTPlayerState.cIndex.busy)
                result.player_state = dr.Item(DTPlayerState.cIndex.player_state)
                result.browser_playing = IIf(dr.Item(DTPlayerState.cIndex.browser_playing) > 0, True, False)
                result.browser_url = dr.Item(DTPlayerState.cIndex.browser_url)
                result.video_playing = IIf(dr.Item(DTPlayerState.cIndex.video_playing) > 0, True, False)
                result.video_file = dr.Item(DTPlayerState.cIndex.video_file)

                result.last_status_check = dr.Item(DTPlayerState.cIndex.last_status_check)
                ' Only the reference is copied, so the caller gets the same DTFileState object the
                ' row holds, and changes to it act on the stored file state outside the lock.
                result.fileStateTable = dr.Item(DTPlayerState.cIndex.fileStateTable)

                result.downloading = IIf(dr.Item(DTPlayerState.cIndex.downloading) > 0, True, False)
                result.specialop = dr.Item(DTPlayerState.cIndex.specialop)
            End If
        End SyncLock
        Return result
    End Function
    ' remove player from state
    Public Sub RemovePlayer(ByVal PlayerID As String)
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                ' Rows here have already been accepted, so Delete only marks the row;
                ' AcceptChanges then takes it out of the collection, so a later Find or Add with
                ' the same ID sees no row.
                dr.Delete()
                mDT.Table.AcceptChanges()
            End If
        End SyncLock
    End Sub
    Public Sub RemoveAllPlayers()
        SyncLock objLock
            ' Drops every player at once, together with its file table and status.
            mDT.Table.Rows.Clear()
        End SyncLock
    End Sub

    ' add player to state if not present and set initial items
    Public Sub AddorUpdatePlayer(ByVal PlayerName As String, ByVal PlayerID As String)
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If IsNothing(dr) Then
                ' A new row takes the DTPlayerState column defaults for everything except name, ID
                ' and file table; column 9 has no default, so each player gets its own empty
                ' DTFileState here.
                dr = mDT.Table.NewRow
                dr.Item(0) = PlayerName
                dr.Item(1) = PlayerID
                dr.Item(9) = New DTFileState

                mDT.Table.Rows.Add(dr)
                mDT.Table.AcceptChanges()
            Else
                ' For a known ID only the name changes; the busy count, status, files and flags
                ' are kept, and the primary key means no second row is made.
                mDT.SetData(dr, 0, PlayerName)
            End If
        End SyncLock
    End Sub
    ' busy state functions
    Public Function IncrementBusyState(ByVal PlayerID As String) As Integer
        ' Counts nested busy periods: each call adds 1 and returns the new count, so two calls
        ' starting from 0 return 1 and then 2; an unknown ID returns 0.
        Dim result As Integer = 0
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                dr.Item(DTPlayerState.cIndex.busy) += 1
                result = dr.Item(DTPlayerState.cIndex.busy)
                mDT.Table.AcceptChanges()
            End If
        End SyncLock
        Return result
    End Function
    Public Function DecrementBusyState(ByVal PlayerID As String) As Integer
        Dim result As Integer = 0
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                Dim busy As Integer = dr.Item(DTPlayerState.cIndex.busy)
                busy -= 1
                ' Stops the count from going below 0: from 1 a call gives 0, and a further call
                ' still gives 0 rather than -1.
                If busy < 0 Then busy = 0
                result = busy
                dr.Item(DTPlayerState.cIndex.busy) = busy
                mDT.Table.AcceptChanges()
            End If
        End SyncLock
        Return result
    End Function
    Public Sub ClearBusyState(ByVal PlayerID As String)
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                Dim busy As Integer = dr.Item(DTPlayerState.cIndex.busy)
                ' Resets the counter whatever its value, for example from 3 straight to 0, and
                ' skips the write when it is already 0.
                If busy <> 0 Then
                    dr.Item(DTPlayerState.cIndex.busy) = 0
                    mDT.Table.AcceptChanges()
                End If
            End If
        End SyncLock
    End Sub

    ' set status information from player
    Public Sub SetStatus(ByVal PlayerID As String, ByVal status As es_current_status, _
                         ByVal statusTime As DateTime)
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                ' Booleans from the status go into Integer columns as 1 or 0, which the readers
                ' turn back with > 0; statusTime is stored as given, not as the time of this call.
                mDT.SetData(dr, DTPlayerState.cIndex.player_state, status.player_state)
                mDT.SetData(dr, DTPlayerState.cIndex.browser_playing, IIf(status.BrowserPlaying, 1, 0))
                mDT.SetData(dr, DTPlayerState.cIndex.browser_url, status.BrowserURL)
                mDT.SetData(dr, DTPlayerState.cIndex.video_playing, IIf(status.VideoPlaying, 1, 0))
                mDT.SetData(dr, DTPlayerState.cIndex.video_file, status.VideoFile)
                mDT.SetData(dr, DTPlayerState.cIndex.last_status_check, statusTime)
                mDT.Table.AcceptChanges()
            End If
        End SyncLock
    End Sub
    ' file state table functions
    Public Sub AddFileStateTable(ByVal PlayerID As String, ByVal dt As DTFileState)
        Dim dr As DataRow
        Dim fs As DTFileState
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                fs = dr.Item(DTPlayerState.cIndex.fileStateTable)
                ' Merge brings the rows of dt into the player's existing table instead of
                ' replacing it; unlike the other file methods, this one does not call
                ' AcceptChanges.
                fs.Table.Merge(dt.Table)
            End If

        End SyncLock
    End Sub
    Public Sub UpdateFileState(ByVal PlayerID As String, ByVal filename As String, ByVal newfilestate As String)
        Dim dr As DataRow
        Dim fs As DTFileState
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                fs = dr.Item(DTPlayerState.cIndex.fileStateTable)

                ' A linear scan that changes only the first row whose filename matches; with no
                ' match nothing changes, but AcceptChanges still runs.
                For Each f As DataRow In fs.Table.Rows
                    If f.Item("filename") = filename Then
                        f.Item("filestate") = newfilestate
                        Exit For
                    End If
                Next

                fs.Table.AcceptChanges()
            End If
        End SyncLock
    End Sub
    Public Sub RemoveByFileState(ByVal PlayerID As String, ByVal filestate As String)
        Dim dr As DataRow
        Dim fs As DTFileState
        Dim filesToRemove() As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                fs = dr.Item(DTPlayerState.cIndex.fileStateTable)

                ' Doubling single quotes keeps the value inside the filter literal, so a state of
                ' can't becomes filestate = 'can''t'.
                filesToRemove = fs.Table.Select("filestate = '" & Replace(filestate, "'", "''") & "'")

                If filesToRemove.Length <> 0 Then

                    ' Select returned an array separate from the Rows collection, so deleting
                    ' while looping over it is allowed; AcceptChanges below then removes the
                    ' marked rows.
                    For Each remove As DataRow In filesToRemove
                        remove.Delete()
                    Next

                    fs.Table.AcceptChanges()
                End If
            End If
        End SyncLock
    End Sub
    Public Sub RemoveAllFiles(ByVal PlayerID As String)
        Dim dr As DataRow
        Dim fs As DTFileState
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                fs = dr.Item(DTPlayerState.cIndex.fileStateTable)
                ' Empties the rows but keeps the same DTFileState object in the player's row, so
                ' references handed out by GetPlayerStateItem stay tied to it.
                fs.Table.Rows.Clear()
                fs.Table.AcceptChanges()
            End If
        End SyncLock
    End Sub

    ' downloading state functions
    Public Sub SetDownloading(ByVal PlayerID As String)
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                mDT.SetData(dr, DTPlayerState.cIndex.downloading, 1)
                ' The counter goes up on every call, even when the flag is already 1, so two calls
                ' for one player add 2 and need two ClearDownloading calls to undo.
                m_downloadingCount += 1
                mDT.Table.AcceptChanges()
            End If
        End SyncLock

    End Sub
    Public Sub ClearDownloading(ByVal PlayerID As String)
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                mDT.SetData(dr, DTPlayerState.cIndex.downloading, 0)
                mDT.Table.AcceptChanges()

                ' Decrements even when the flag was already 0, and is kept from going below 0.
                m_downloadingCount -= 1
                If m_downloadingCount < 0 Then m_downloadingCount = 0
            End If
        End SyncLock

    End Sub
    Public Function IsDownloading(ByVal PlayerID As String) As Boolean
        Dim result As Boolean = False
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                result = IIf(dr.Item(DTPlayerState.cIndex.downloading) > 0, True, False)
            End If
        End SyncLock
        Return result
    End Function
    ''' <summary>
    ''' Returns the cross-player call counter, not the number of rows whose flag is set.
    ''' </summary>
    Public Function DownloadingCount() As Integer
        Dim result As Integer
        SyncLock objLock
            result = m_downloadingCount
        End SyncLock
        Return result
    End Function

    ' reload players
    Public Sub ReloadPlayers(ByVal playerIDList As List(Of PlayerItem))

        Dim dr As DataRow
        SyncLock objLock
            ' Every existing row and its state is dropped before the rebuild, so busy counts,
            ' status, files and special ops all return to their defaults.
            mDT.Table.Rows.Clear()
            For Each p As PlayerItem In playerIDList
                dr = mDT.Table.NewRow
                dr.Item(1) = p.PlayerID
                dr.Item(0) = p.PlayerName
                dr.Item(9) = New DTFileState
                ' The primary key rejects a second entry with the same PlayerID by throwing; the
                ' lock is released, but the table keeps the rows added up to that point.
                mDT.Table.Rows.Add(dr)
            Next
            mDT.Table.AcceptChanges()
        End SyncLock
    End Sub

    ' special ops
    Public Sub SetSpecialOp(ByVal PlayerID As String, ByVal op As DTPlayerState.specialops)
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                ' Stores the enum as its Integer value in the specialop column.
                mDT.SetData(dr, DTPlayerState.cIndex.specialop, op)
                mDT.Table.AcceptChanges()
            End If
        End SyncLock
    End Sub
    Public Sub ClearSpecialOp(ByVal PlayerID As String)
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                mDT.SetData(dr, DTPlayerState.cIndex.specialop, DTPlayerState.specialops.inactive)
                mDT.Table.AcceptChanges()
            End If
        End SyncLock
    End Sub
    Public Function IsSpecialOpActive(ByVal PlayerID As String) As Boolean
        Dim result As Boolean = False
        Dim dr As DataRow
        SyncLock objLock
            dr = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(dr) Then
                ' Any stored value other than inactive (0) counts as active, including values
                ' outside the enum.
                result = IIf(dr.Item(DTPlayerState.cIndex.specialop) <> DTPlayerState.specialops.inactive, True, False)
            End If
        End SyncLock
        Return result
    End Function


    ''' <summary>
    ''' Defines the column layout of the player table; mDT inside this class is the base class's own
    ''' table, not the outer field.
    ''' </summary>
    Public Class DTPlayerState
        Inherits CCMServerLib.CCMDataTable
        ''' <summary>
        ''' Members are numbered in the order the constructor adds columns, so each value is that
        ''' column's ordinal and matches the literal indexes 0, 1 and 9 used elsewhere.
        ''' </summary>
        Public Enum cIndex
            player_name = 0
            player_id = 1
            busy = 2
            player_state = 3
            browser_playing = 4
            browser_url = 5
            video_playing = 6
            video_file = 7
            last_status_check = 8
            fileStateTable = 9
            downloading = 10
            specialop = 11
        End Enum
        Public Enum specialops As Integer
            inactive = 0
            format_media_in_progress = 1
            firmware_upgrade_in_progress = 2
            load_xapp_in_progress = 3
        End Enum
        Public Sub New()
            mDT.TableName = "tbl_player_state"
            mDT.Columns.Add(cIndex.player_name.ToString, GetType(String))
            mDT.Columns.Add(cIndex.player_id.ToString, GetType(String))
            mDT.Columns.Add(cIndex.busy.ToString, GetType(Integer))
            mDT.Columns.Add(cIndex.player_state.ToString, GetType(Integer))
            mDT.Columns.Add(cIndex.browser_playing.ToString, GetType(Integer))
            mDT.Columns.Add(cIndex.browser_url.ToString, GetType(String))
            mDT.Columns.Add(cIndex.video_playing.ToString, GetType(Integer))
            mDT.Columns.Add(cIndex.video_file.ToString, GetType(String))
            mDT.Columns.Add(cIndex.last_status_check.ToString, GetType(DateTime))
            mDT.Columns.Add(cIndex.fileStateTable.ToString, GetType(Object))
            mDT.Columns.Add(cIndex.downloading.ToString, GetType(Integer))
            mDT.Columns.Add(cIndex.specialop.ToString, GetType(Integer))
            ' Passing the enum as an index converts it to its Integer ordinal, which picks the
            ' column by position.
            mDT.Columns(cIndex.player_name).DefaultValue = ""
            mDT.Columns(cIndex.busy).DefaultValue = 0
            mDT.Columns(cIndex.player_state).DefaultValue = PlayerState.item_missing
            mDT.Columns(cIndex.browser_playing).DefaultValue = 0
            mDT.Columns(cIndex.browser_url).DefaultValue = ""
            mDT.Columns(cIndex.video_playing).DefaultValue = 0
            mDT.Columns(cIndex.video_file).DefaultValue = ""
            ' A new row's last_status_check stays at DateTime.MinValue until SetStatus runs.
            mDT.Columns(cIndex.last_status_check.ToString).DefaultValue = New DateTime
            mDT.Columns(cIndex.downloading).DefaultValue = 0
            mDT.Columns(cIndex.specialop).DefaultValue = 0

            Dim pk(0) As DataColumn
            pk(0) = mDT.Columns(cIndex.player_id.ToString)
            ' Keying on player_id lets Rows.Find look players up by ID and makes adding a
            ' duplicate ID throw.
            mDT.PrimaryKey = pk
        End Sub
    End Class
    ''' <summary>
    ''' A detached snapshot of one player row; its field defaults match the column defaults, so the
    ''' item for an unknown ID reads like a freshly added player, with specialop 0 meaning inactive.
    ''' </summary>
    Public Class StateItem
        Public busy As Integer = 0
        Public player_state As PlayerState = PlayerState.item_missing
        Public browser_playing As Boolean = False
        Public browser_url As String = ""
        Public video_playing As Boolean = False
        Public video_file As String = ""
        Public last_status_check As DateTime
        Public fileStateTable As New DTFileState
        Public downloading As Boolean = False
        Public specialop As DTPlayerState.specialops
    End Class
End Class
