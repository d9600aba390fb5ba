#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

Imports System.Data
Imports CodeProject.Dialog


' class to handle all "player" related functions including database read/write


Public Class PlayerDataObj
    Private Shared m_instance As PlayerDataObj
    Private dm As DataManagerQS

    '   get the singleton object.  Constructor is protected so use this method
    Public Shared Function Instance() As PlayerDataObj
        ' The instance is created on first call. SetData must run before any other method here,
        ' since dm starts as Nothing.
        If m_instance Is Nothing Then
            m_instance = New PlayerDataObj
        End If
        Return m_instance
    End Function
    '
    Protected Sub New()
    End Sub

#Region " Singleton Data "
    '
    Public Sub SetData(ByRef dm As DataManagerQS)
        Me.dm = dm
    End Sub
    '
    Public Sub Restore()
        'not used
    End Sub
    '
    Public Sub Save()
        'not used
    End Sub

#End Region

#Region " Player Data object public "

    Public Function GetPlayerObj(ByVal macAddr As String) As PlayerObj
        ' given the mac address return the player object 

        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)

        ' An unknown address gives a blank PlayerObj, never Nothing.
        If Not IsNothing(row) Then
            Return New PlayerObj(row)
        End If

        Return New PlayerObj
    End Function
    '
    Public Function GetPlayListObj(ByVal macAddr As String) As PlayListObj
        ' given the mac address return the playlist object from database

        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)

        If Not IsNothing(row) Then
            ' Column 11 holds the serialized playlist. A missing row or a null column gives an
            ' empty PlayListObj.
            If Not IsDBNull(row.Item(11)) Then
                Dim s As String = CStr(row.Item(11))
                Return PlayListObj.DeSerialize(s)
            End If
        End If

        Return New PlayListObj
    End Function

#Region " Add/Delete/Update Player "

#End Region

#End Region

#Region " Player Data object private "

    '   Add Player - return value true=success , value false = failure
    '
    Public Enum AddPlayerOpt
        OVERWRITE_IF_EXISTING
        PROMPT_IF_EXISTING
        SKIP_IF_EXISTING
    End Enum
    '
    Public Function AddPlayer(ByVal macAddr As String, ByVal ip As String, ByVal PlayerName As String, ByVal Opt As AddPlayerOpt) As Boolean

        ' Rows.Find needs the table's primary key and matches the address exactly as stored.
        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If Not IsNothing(row) Then
            ' The old row is deleted and written to the database before the new row is built.
            If Opt = AddPlayerOpt.OVERWRITE_IF_EXISTING Then
                DeletePlayer(macAddr)
            ElseIf Opt = AddPlayerOpt.PROMPT_IF_EXISTING Then
                Return False
            Else
                Return False
            End If
        End If

        row = dm.DataTablePlayerInfo.Table.NewRow
        row.Item(0) = macAddr
        row.Item(1) = ip
        row.Item(3) = PlayerName
        ' Column 9 gets "MP500", "MP400A" or "?" from the address prefix.
        row.Item(9) = PlayerTypeFromMAC(macAddr)

        dm.DataTablePlayerInfo.Table.Rows.Add(row)


        Dim ErrMsg As String
        ErrMsg = ""
        If Not dm.DataTablePlayerInfo.ApplyChangesToDB(ErrMsg) Then

            MsgBox.Show(My.Forms.Main, "database error!", "")
            ' RejectChanges undoes every pending change in the table, not only this row.
            dm.DataTablePlayerInfo.Table.RejectChanges()
            Return False
        End If
        Return True

    End Function
    '   SetPlayList for specific player referenced by mac address and will
    '   apply changes to database 
    '
    Public Sub SetPlayList(ByVal macAddr As String, ByVal plo As PlayListObj, ByVal bStripPaths As Boolean)
        ' bStripPaths is relevent because we might have a PL that has path and filename for example when loaded from disk
        '   we need to strip the paths for storage in the database since all paths are same for all players

        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        Dim pLst As PlayListObj = Nothing

        If Not IsNothing(row) Then

            ' strip the pathnames from filenames to store in database
            If bStripPaths Then

                ' Paths are stripped on the result of plo.Copy. Without stripping, plo itself is
                ' serialized.
                pLst = plo.Copy

                Dim i As Integer
                Dim s As String
                Dim item As PlaylistItem

                For i = 0 To pLst.PlayList.Count - 1
                    item = pLst.PlayList.Item(i)
                    ' For example, "C:\media\clip.mpg" is stored as "clip.mpg".
                    s = IO.Path.GetFileName(item.FileName)
                    item.FileName = s
                    ' Writing item back keeps the change even if PlaylistItem is a value type.
                    pLst.PlayList.Item(i) = item
                Next
            Else
                pLst = plo
            End If

            ' insert the serialized playlist into
            row.Item(11) = pLst.Serialize

            ' set playlist dirty flag
            dm.DataTablePlayerInfo.SetData(row, 16, "N"c)

            Dim res As Boolean
            Dim ErrMsg As String
            ErrMsg = ""
            res = dm.DataTablePlayerInfo.ApplyChangesToDB(ErrMsg)

            If Not res Then
                MsgBox.Show(My.Forms.Main, "database error!", "")
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If
    End Sub
    '
    '   DeletePlayer- key is macaddress.  if macaddress is found in database
    '       and confirmed then it is deleted
    '   NOTE- confirmation has to happen in the caller.  that way undelete will be possible
    '       
    Public Sub DeletePlayer(ByVal macAddr As String)

        ' The apply step below runs even when the address is not found.
        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If Not IsNothing(row) Then
            row.Delete()
        End If

        Dim ErrMsg As String
        ErrMsg = ""
        If Not dm.DataTablePlayerInfo.ApplyChangesToDB(ErrMsg) Then
            MsgBox.Show(My.Forms.Main, "database error!", "")
            dm.DataTablePlayerInfo.Table.RejectChanges()
        End If

    End Sub
    '
    '   UpdatePlayer- key is macaddress. update whatever values are passed
    '
    Public Sub UpdatePlayer(ByVal macAddr As String, ByVal PlayerName As String, ByVal IP As String, ByVal Description As String)
        ' All three fields are passed to SetData on every call, with no skip for unchanged values.
        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)

        If Not IsNothing(row) Then
            dm.DataTablePlayerInfo.SetData(row, 3, PlayerName)
            dm.DataTablePlayerInfo.SetData(row, 1, IP)
            dm.DataTablePlayerInfo.SetData(row, 4, Description)
        End If

        Dim ErrMsg As String
        ErrMsg = ""
        If Not dm.DataTablePlayerInfo.ApplyChangesToDB(ErrMsg) Then
            MsgBox.Show(My.Forms.Main, "database error!", "")
            dm.DataTablePlayerInfo.Table.RejectChanges()
        End If
    End Sub
    '
    '''''' utility functions ''''''
    '
    Public Function GetPlayerObjList() As List(Of PlayerObj)
        ' returns a list of player objects

        Dim poLst As New List(Of PlayerObj)
        Dim po As PlayerObj
        Dim dtpi As DTPlayerInfo = dm.DataTablePlayerInfo

        ' This builds one PlayerObj per row, in table order. Each copies the row's values when
        ' built.
        For Each row As DataRow In dtpi.Table.Rows
            po = New PlayerObj(row)
            poLst.Add(po)
        Next
        Return poLst
    End Function
    '
    Public Function GetPlayerCount() As Integer
        Return dm.DataTablePlayerInfo.Table.Rows.Count
    End Function
    '
    Public Sub DeleteAllPlayers()

        Dim row As DataRow

        For Each row In dm.DataTablePlayerInfo.Table.Rows
            row.Delete()
        Next

        Dim ErrMsg As String
        ErrMsg = ""
        If Not dm.DataTablePlayerInfo.ApplyChangesToDB(ErrMsg) Then
            MsgBox.Show(My.Forms.Main, "database error!", "")
            dm.DataTablePlayerInfo.Table.RejectChanges()
        End If
    End Sub
    '
    '   SetExistinglist writes a current existing list object to the player database for a player.
    '   ExistingList class keeps file names and sizes for all files in the MP500 folders.  This is used to determine insync status
    '   with playlist obj.
    '
    Public Sub SetExistingList(ByVal macAddr As String, ByVal elo As ExistingListObj)

        ' An unknown address returns without touching the database.
        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If IsNothing(row) Then
            Exit Sub
        End If

        Dim s As String
        s = elo.Serialize
        ' Column 10 is written directly, not through SetData, and a failed apply is silent here,
        ' unlike SetExistingListSync.
        row.Item(10) = s

        Dim ErrMsg As String
        ErrMsg = ""
        If Not dm.DataTablePlayerInfo.ApplyChangesToDB(ErrMsg) Then
            dm.DataTablePlayerInfo.Table.RejectChanges()
        End If

    End Sub

    '   SetExistinglist writes a current existing list object to the player database for a player.
    '   ExistingList class keeps file names and sizes for all files in the MP500 folders.  This is used to determine insync status
    '   with playlist obj.
    '   expects that insync has already been set and will set insync flag here to Y if this function is called
    '   if using this to synch files in player with database then you should immediately set the insync flag
    '
    Public Sub SetExistingListSync(ByVal macAddr As String, ByVal elo As ExistingListObj)

        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If IsNothing(row) Then
            Exit Sub
        End If

        ' update existing list in database
        Dim s As String
        s = elo.Serialize

        dm.DataTablePlayerInfo.SetData(row, 10, s)
        ' Column 14 is the in-sync flag, so writing the list this way always marks the player in
        ' sync.
        dm.DataTablePlayerInfo.SetData(row, 14, "Y"c)

        Dim ErrMsg As String
        ErrMsg = ""
        If Not dm.DataTablePlayerInfo.ApplyChangesToDB(ErrMsg) Then
            MsgBox.Show(My.Forms.Main, "database error!" & ErrMsg, "")
            dm.DataTablePlayerInfo.Table.RejectChanges()
        End If

    End Sub
    '
    Public Function GetExistingListObj(ByVal macaddr As String) As ExistingListObj
        ' returns the "existing list" object
        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)

        If Not IsNothing(row) Then
            If Not IsDBNull(row.Item(10)) Then
                Dim s As String = CStr(row.Item(10))
                Return ExistingListObj.DeSerialize(s)
            End If
        End If

        Return New ExistingListObj

    End Function
    '
    Public Sub AddFileToExistingList(ByVal macaddr As String, ByVal FileName As String, ByVal size As Long, ByVal type As ExistingListObj.MP500FileTypes)
        ' in memory and in database.  ExistingList keeps file names and sizes
        ' for all files in the MP500 folders.  This is used to determine insync status
        ' with playlist obj.  Here we are updating the memory and database for a
        ' files referenced by mac address adding or changing an entry into
        ' a list. An entry consists of filename and size. 

        Dim row As DataRow

        row = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)

        If Not IsNothing(row) Then
            ' When column 10 is null, no list is created and the file is not recorded.
            If Not IsDBNull(row.Item(10)) Then

                ' get existing list object
                Dim s As String = CStr(row.Item(10))
                Dim elo As ExistingListObj = ExistingListObj.DeSerialize(s)
                ' make changes to object
                elo.RemoveFile(FileName, type)
                elo.AddFile(FileName, size, type)
                ' write back to database
                dm.DataTablePlayerInfo.SetData(row, 10, elo.Serialize)

                Dim ErrMsg As String = ""
                If Not dm.DataTablePlayerInfo.ApplyChangesToDB(ErrMsg) Then
                    dm.DataTablePlayerInfo.Table.RejectChanges()
                End If
            End If
        End If
    End Sub
    '
    Public Function IsSync(ByVal macaddr As String) As Boolean
        ' inspect database to see if player playlist and player existing list are in sync

        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)

        If Not IsNothing(row) Then
            ' Only "Y" in column 14 counts as in sync. Null, any other value or an unknown address
            ' gives False.
            If Not IsDBNull(row.Item(14)) Then
                Dim c As Char = CType(dm.DataTablePlayerInfo.GetData(row, 14, "N"c), Char)
                If c = "Y"c Then
                    Return True
                End If
            End If
        End If

        Return False
    End Function
    '
    Public Sub SetSync(ByVal macaddr As String, ByVal setval As Boolean)
        ' set sync status in database for  this player to true or false (only two allowed values)

        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If Not IsNothing(row) Then
            ' The flag is stored as the character "Y" or "N", the only values IsSync tells apart.
            dm.DataTablePlayerInfo.SetData(row, 14, IIf(setval, "Y"c, "N"c))

            Dim ErrMsg As String
            ErrMsg = ""
            If Not dm.DataTablePlayerInfo.ApplyChangesToDB(ErrMsg) Then
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If
    End Sub
    '
    Public Sub SetLoadedLayout(ByVal macAddr As String, ByVal layoutName As String)
        ' in memory and in database.  
        ' used to track which layout is loaded into player.
        Dim row As DataRow

        row = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)

        If Not IsNothing(row) Then
            ' Column 15 holds the layout name. Column 17 is the layout flag read by
            ' GetPLandLayoutChangeStatus.
            dm.DataTablePlayerInfo.SetData(row, 15, layoutName)
            dm.DataTablePlayerInfo.SetData(row, 17, "N"c)

            Dim ErrMsg As String
            ErrMsg = ""
            If Not dm.DataTablePlayerInfo.ApplyChangesToDB(ErrMsg) Then
                MsgBox.Show(My.Forms.Main, "database error!", "")
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If
    End Sub
    '
    Public Function GetLoadedLayout(ByVal macaddr As String) As String
        ' in memory and in database.  

        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If Not IsNothing(row) Then
            ' An unknown address returns "".
            Return CType(dm.DataTablePlayerInfo.GetData(row, 15, ""), String)
        End If
        Return ""
    End Function
    '
    Public Shared Function PlayerTypeFromMAC(ByVal macaddr As String) As String

        Dim s1 As String = "0016e8"
        Dim s2 As String = "0050c2"

        'MP400: 0050C233D686
        'MP500: 0016E87C963C

        Dim pt As String = "?"

        ' The prefix test is case-sensitive and allows no separators, so the address must be
        ' stored as lowercase hex without colons for a type to be found.
        If macaddr.StartsWith(s1) Then
            pt = "MP500"
        ElseIf macaddr.StartsWith(s2) Then
            pt = "MP400A"
        Else
            Return "?"
        End If

        Return pt
    End Function

    ''' <summary>
    ''' Returns dirty status for playlist and layout. Does not clear dirty
    ''' </summary>
    Public Sub GetPLandLayoutChangeStatus(ByVal macaddr As String, ByRef PLChanged As Boolean, ByRef LayoutChanged As Boolean)

        Dim row As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        ' Both outputs start False, so an unknown address reports no changes.
        PLChanged = False
        LayoutChanged = False

        If Not IsNothing(row) Then

            ' Column 16 is the playlist flag and column 17 the layout flag. Only "Y" means
            ' changed.
            Dim c As Char = CType(dm.DataTablePlayerInfo.GetData(row, 16, "N"c), Char)
            If c = "Y"c Then
                PLChanged = True
            End If

            c = CType(dm.DataTablePlayerInfo.GetData(row, 17, "N"c), Char)
            If c = "Y"c Then
                LayoutChanged = True
            End If

        End If
    End Sub


#End Region

End Class
