Imports System.Collections.Generic

Public Class DialogSelectPlayer

    ' m_SelectedPlayer is a MAC address (string)
    Private m_SelectedPlayerMAC As String = ""

    ''' <summary>
    ''' Call this before ShowDialog, because Load reads the MAC when it builds the list and checks
    ''' the matching player.
    ''' </summary>
    Public Sub PresetSelectedPlayer(ByVal playerMAC As String)
        m_SelectedPlayerMAC = playerMAC
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub DialogSelectPlayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillPlayerList()
        FillComboBoxes()
    End Sub

    ''' <summary>
    ''' Rebuilds the list each time the form loads. Players are matched to the preset one by MAC
    ''' address.
    ''' </summary>
    Private Sub FillPlayerList()

        ' let's find the selected player, if any (from main form), in the list
        clbPlayers.Items.Clear()

        Dim pdo As PlayerDataObj = PlayerDataObj.Instance()
        Dim playerObjList As List(Of PlayerObj) = pdo.GetPlayerObjList()

        For Each playerItem As PlayerObj In playerObjList

            ' The list shows each item's ToString, so the long format must be set before the item
            ' is added.
            playerItem.ToStringFormat = PlayerObj.FORMAT_IP_MAC_NAME
            ' The list is Sorted, so the returned index is the item's sorted position, not the
            ' loop count. Checking by that index ticks the right row.
            Dim index As Integer = clbPlayers.Items.Add(playerItem)

            ' see if this player is the player currently selected (from the main form)
            If playerItem.MACAddress = m_SelectedPlayerMAC Then

                clbPlayers.SetItemChecked(index, True)

            End If

        Next

    End Sub

    Private Sub FillComboBoxes()
        ' fill the playlist combobox
        ' fill the template combobox with fullscreen and all applicable layouts

        Dim dm As DataManagerQS = Main.DataManager ' get access to the data

        ' fill the playlists on the interface
        Me.cboxPlaylist.Items.Clear()
        For Each dr As DataRow In dm.DataTablePlaylistInfo.Table.Rows
            Dim PlaylistNameFriendlyName As String = MakeFriendlyPLName(dm.DataTablePlaylistInfo, dr)
            Me.cboxPlaylist.Items.Add(PlaylistNameFriendlyName)
        Next

        ' select the first playlist in the list, to start with a combobox with content selected
        ' if there is a playlist (otherwise "set index" seems to inject whitespace into the textbox)
        If dm.DataTablePlaylistInfo.Table.Rows.Count <> 0 Then
            Me.cboxPlaylist.SelectedIndex = 0
        End If

        ' Save off the current selection of the template combo box
        Dim templateSelection As String = cboxTemplate.Text

        ' Clear the template combo box
        Me.cboxTemplate.Items.Clear()

        ' Put availablefullscreen / fills into template combo box
        Me.cboxTemplate.Items.Add("Fullscreen (no layout)")

        ' Put user-defined templates into template combox box
        For Each dr As DataRow In dm.DataTableTemplateInfo.Table.Rows
            Dim templateNameFriendlyName As String = MakeFriendlyLayoutName(dm.DataTableTemplateInfo, dr)
            Me.cboxTemplate.Items.Add(templateNameFriendlyName)
        Next

        ' Put the template back to what it was.  If it's not found again, set it to the first entry
        ' we want to always preserve the previous selection
        If Me.cboxTemplate.Items.Contains(templateSelection) Then
            Me.cboxTemplate.SelectedItem = templateSelection
        Else
            ' Index 0 is always the "Fullscreen (no layout)" entry, added ahead of the user
            ' layouts, so a lost selection falls back to fullscreen.
            Me.cboxTemplate.SelectedIndex = 0
        End If

    End Sub


    Private Sub btnLoadPlayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadPlayer.Click

        ' must have at least one player selected!
        If clbPlayers.CheckedItems.Count = 0 Then
            NoPlayerSelectedBox()
            Exit Sub
        End If

        ' see what players are selected (checked)
        ' for each selected player, 
        ' Load a playlist, set to template, set to on, then play

        Dim playerObjList As List(Of PlayerObj) = GetPlayerObjList()

        ' One player object is created per click and serves every checked player.
        Dim player As New PlayerTNET300
        player.Initialize("", CInt(My.Settings.httpServerPort)) ' only one Player object - used for multiple FullScreenPlayers

        ' Load playlist
        ' all players same playlist, ok even if no playlist selected (list length == 0)
        Dim playlistName As String
        playlistName = GetPLNameFromFriendlyName(cboxPlaylist.Text)
        Dim dm As DataManagerQS = Main.DataManager
        For Each dr As DataRow In dm.DataTablePlaylistInfo.Table.Rows
            If MakeFriendlyPLName(dm.DataTablePlaylistInfo, dr) = cboxPlaylist.Text Then
                playlistName = CStr(dm.DataTablePlaylistInfo.GetData(dr, 0, "?"))
                Exit For
            End If
        Next

        ' Load Template 
        Dim templateName As String
        ' The fullscreen entry has no " - ", so its whole text goes through as the layout name.
        templateName = GetPLNameFromFriendlyName(cboxTemplate.Text)
        For Each dr As DataRow In dm.DataTableTemplateInfo.Table.Rows
            If MakeFriendlyLayoutName(dm.DataTableTemplateInfo, dr) = cboxTemplate.Text Then
                templateName = CStr(dm.DataTableTemplateInfo.GetData(dr, 0, "?"))
                Exit For
            End If
        Next

        ' Play
        player.LoadPlay(playerObjList, playlistName, templateName)

    End Sub

    Private Sub btnAssignPlaylist_Click(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs)

    End Sub

    Private Sub btnConfigure_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs)

        ' allow configuration of selected players

        ' must have at least one player selected!
        If clbPlayers.CheckedItems.Count = 0 Then
            NoPlayerSelectedBox()
            Exit Sub
        End If

        ' set up player configuration page for editing
        Dim playerObjList As List(Of PlayerObj) = GetPlayerObjList()

        DialogSetVideoOutput.PresetMultiPlayer(playerObjList)
        DialogSetVideoOutput.ShowDialog()

    End Sub

    ''' <summary>
    ''' The order follows CheckedItems, which is the sorted display order. Each player is fetched
    ''' again from the data store by MAC.
    ''' </summary>
    Private Function GetPlayerObjList() As List(Of PlayerObj)
        Dim pdo As PlayerDataObj = PlayerDataObj.Instance()
        Dim playerObjList As New List(Of PlayerObj)

        ' first step is to get list of playerObj
        For Each Player As PlayerObj In clbPlayers.CheckedItems
            playerObjList.Add(pdo.GetPlayerObj(Player.MACAddress))
        Next

        Return playerObjList

    End Function

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click

        ' must have at least one player selected!
        If clbPlayers.CheckedItems.Count = 0 Then
            NoPlayerSelectedBox()
            Exit Sub
        End If

        Dim playerObjList As List(Of PlayerObj) = GetPlayerObjList()

        Dim player As New PlayerTNET300
        player.Initialize("", CInt(My.Settings.httpServerPort)) ' only one Player object - used for multiple FullScreenPlayers

        player.StopPlayer(playerObjList)

    End Sub

    Private Sub NoPlayerSelectedBox()
        CodeProject.Dialog.MsgBox.Show(Me, "No Players Selected", "")
    End Sub


    ''' <summary>
    ''' Reverses MakeFriendlyPLName and MakeFriendlyLayoutName. For example, "Lobby - Ground floor"
    ''' gives "Lobby".
    ''' </summary>
    Private Function GetPLNameFromFriendlyName(ByVal FriendlyName As String) As String
        ' returns simple name of layout given "layoutName - layoutDescription"
        Dim i As Integer
        Dim PLName As String

        ' Only the first " - " counts, so "A - B - C" gives "A". A name that itself contains " - "
        ' is cut short.
        i = FriendlyName.IndexOf(" - ")

        ' if not found, assume entire string is playlist name
        PLName = FriendlyName

        ' if found, strip it all out starting with the separator
        If (i > 0) Then
            PLName = FriendlyName.Remove(i)
        End If

        Return PLName

    End Function

    ''' <summary>
    ''' Builds "name - description" from columns 0 and 1. The separator is added only when the
    ''' description is non-empty.
    ''' </summary>
    Private Function MakeFriendlyPLName(ByVal dtp As DTPlaylistInfo, ByVal plinfoRow As DataRow) As String

        Dim FriendlyName As String = CStr(dtp.GetData(plinfoRow, 0, "?"))
        Dim PLDescription As String = CStr(dtp.GetData(plinfoRow, 1, "?"))
        ' With an empty description the result is the bare name, which GetPLNameFromFriendlyName
        ' returns unchanged.
        If PLDescription.Length > 0 Then
            FriendlyName += " - " & PLDescription
        End If

        Return FriendlyName

    End Function

    Private Function MakeFriendlyLayoutName(ByVal dtp As DTTemplateInfo, ByVal templateRow As DataRow) As String

        Dim FriendlyName As String = CStr(dtp.GetData(templateRow, 0, "?"))
        Dim LayoutDescription As String = CStr(dtp.GetData(templateRow, 1, "?"))
        If LayoutDescription.Length > 0 Then
            FriendlyName += " - " & LayoutDescription
        End If

        Return FriendlyName

    End Function
End Class
