''' <summary>
''' Dialog that runs a network player scan and sorts its results against the stored player records.
''' Loading the form clears the result lists, restores the scan options from settings and queues
''' run_scanner on a thread pool thread. That worker fills the new, found, missing and
''' update-warning lists, reports through AddMessage and finishes with ScanComplete; both marshal
''' onto the UI thread. Until ScanComplete runs, FormClosing refuses every close. OK saves the
''' options and, if chosen, writes the changed IPs back to the player data; callers read the lists
''' through the read-only properties.
''' </summary>
Public Class DialogPlayerScan

    ''' <summary>
    ''' Scan result row; MACAddress is lower-case for new and found players but keeps the stored
    ''' case for missing ones.
    ''' </summary>
    Public Class ScannedPlayer
        Public PlayerName As String
        Public IPAddress As String
        Public MACAddress As String
    End Class

    ''' <summary>
    ''' Stored player whose scanned IP differs from the stored one, holding both addresses so the
    ''' change can be shown and applied.
    ''' </summary>
    Public Class UpdatedPlayer
        Public PlayerName As String
        Public newIPAddress As String
        Public oldIPAddress As String
        Public MACAddress As String
    End Class

    Private delegate Sub AddMessageDelegate (ByVal msg As String)
    Private delegate Sub ScanCompleteDelegate (ByVal player_count As Integer)

    ''' <summary>
    ''' These lists are filled only on the scanner thread and are read by the UI after ScanComplete
    ''' has run.
    ''' </summary>
    Private mNewPlayerList As New List(Of ScannedPlayer)
    Private mPlayerFoundList As New List(Of ScannedPlayer)
    Private mUpdateWarningList As New List(Of UpdatedPlayer)
    Private mPlayerNotFoundList As New List(Of ScannedPlayer)
    ''' <summary>
    ''' Set only by ScanComplete; while False the FormClosing handler cancels any close, so the
    ''' dialog stays open until the scan ends or fails.
    ''' </summary>
    Private mAllowClose As Boolean = False


    ''' <summary>
    ''' The fields are created with the form and never reassigned in this class, so the getter
    ''' returns the live list; a caller's changes affect the dialog's copy.
    ''' </summary>
    Public ReadOnly Property NewPlayerList As List(Of ScannedPlayer)
        Get
            If IsNothing(mNewPlayerList) = True Then
                Return New List(Of ScannedPlayer)
            End If
            Return mNewPlayerList
        End Get
    End Property

    Public ReadOnly Property PlayerFoundList As List(Of ScannedPlayer)
        Get
            If IsNothing(mPlayerFoundList) = True Then
                Return New List(Of ScannedPlayer)
            End If
            Return mPlayerFoundList
        End Get
    End Property

    Public ReadOnly Property PlayerNotFoundList As List(Of ScannedPlayer)
        Get
            If IsNothing(mPlayerNotFoundList) = True Then
                Return New List(Of ScannedPlayer)
            End If
            Return mPlayerNotFoundList
        End Get
    End Property

    Public ReadOnly Property UpdateWarningList As List(Of UpdatedPlayer)
        Get
            If IsNothing(mUpdateWarningList) = True Then
                Return New List(Of UpdatedPlayer)
            End If
            Return mUpdateWarningList
        End Get
    End Property

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Everything is reset before the worker starts, so a reused form instance does not keep the
    ''' previous scan's results or allow an early close.
    ''' </summary>
    Private Sub DialogPlayerScan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mNewPlayerList.Clear()
        mPlayerFoundList.Clear()
        mPlayerNotFoundList.Clear()
        mUpdateWarningList.Clear()
        Me.tbMessages.Clear()
        Me.gboxAdvanced.Enabled = False
        Me.btnOK.Enabled = False
        mAllowClose = False

        'Set Search Options
        Me.chkbAddNew.Checked = My.Settings.ScanAddNew
        Me.chkbDeleteMissing.Checked = My.Settings.ScanDeleteMissing
        Me.chkbStartup.Checked = My.Settings.ScanOnStartup
        Me.chkbUpdateIPs.Checked = My.Settings.ScanUpdateIps

        AddMessage("Searching for players, please wait ...")
        ' The scan runs off the UI thread so the form can paint messages while it works.
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf run_scanner)

    End Sub

    ''' <summary>
    ''' Callable from any thread; a background call is re-sent through Invoke, which blocks the
    ''' worker until the UI thread has added the line.
    ''' </summary>
    Public Sub AddMessage(ByVal msg As String)
        If Me.InvokeRequired Then
            Dim mydel As New AddMessageDelegate(AddressOf AddMessage)
            Invoke(mydel, New Object() {msg})
            Exit Sub
        End If
        If Me.tbMessages.Lines.Length > 1000 Then
            'Keep # of messages manageable (may take a long time to add them)
            Dim newlines As New List(Of String)

            For i = 0 To Me.tbMessages.Lines.Length - 1 - 10
                newlines.Add(tbMessages.Lines(i + 10))
            Next
            tbMessages.ResetText()
            tbMessages.Lines = newlines.ToArray()
            tbMessages.AppendText(msg & vbCrLf)
        Else
            tbMessages.AppendText(msg & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Unlocks OK, the options group and closing; the count argument is not used in the body.
    ''' </summary>
    Public Sub ScanComplete(ByVal new_player_count As Integer)
        If Me.InvokeRequired Then
            Dim mydel As New ScanCompleteDelegate(AddressOf ScanComplete)
            Invoke(mydel, New Object() {new_player_count})
            Exit Sub
        End If
        Me.gboxAdvanced.Enabled = True
        Me.btnOK.Enabled = True
        mAllowClose = True

        AddMessage("")
        AddMessage("Search Complete - Click OK to Continue.")

    End Sub

    ''' <summary>
    ''' Runs on a thread pool thread; touches controls only through AddMessage and ScanComplete.
    ''' </summary>
    Private Sub run_scanner(ByVal obj As Object)

        Dim found_player_nodes As Scanner.ScannedPlayer()

        Try
            found_player_nodes = Scanner.PerformScan()
        Catch ex As Exception
            AddMessage("ERROR: Scanner failed, " & ex.Message)
            ' ScanComplete is still called on failure, otherwise mAllowClose would stay False and
            ' the dialog could never be closed.
            ScanComplete(mNewPlayerList.Count)
            Exit Sub
        End Try

        Dim player_data As PlayerDataObj = PlayerDataObj.Instance()
        For Each newplayer As Scanner.ScannedPlayer In found_player_nodes 'found players in database, compare IPs and warn of incorrect IPs
            Dim macaddress As String = newplayer.MAC.ToLower
            ' Lookup uses the lower-cased MAC; a record with an empty MACAddress is treated as no
            ' stored player.
            Dim old_player As PlayerObj = PlayerDataObj.Instance().GetPlayerObj(newplayer.MAC.ToLower)

            If old_player.MACAddress = String.Empty Then
                Dim news_player As New ScannedPlayer
                ' Unknown MACs get a name generated from the MAC and are listed as new; nothing is
                ' written to the player data here.
                Dim generated_name As String = Main.MakePlayerNameFromMAC(macaddress)
                news_player.IPAddress = newplayer.Ip
                news_player.PlayerName = generated_name
                news_player.MACAddress = macaddress
                mNewPlayerList.Add(news_player)
            Else
                ' A changed IP records a warning, but the player is still added to the found list
                ' below.
                If (newplayer.Ip <> old_player.IPAddress) Then
                    Dim news_player As New UpdatedPlayer

                    news_player.newIPAddress = newplayer.Ip
                    news_player.PlayerName = old_player.PlayerName
                    news_player.MACAddress = macaddress
                    news_player.oldIPAddress = old_player.IPAddress

                    ' The stored record is rewritten with the scanned IP on OK, when the
                    ' update option is checked.
                    mUpdateWarningList.Add(news_player)
                End If

                Dim scanned_player As New ScannedPlayer
                scanned_player.IPAddress = newplayer.Ip
                scanned_player.PlayerName = old_player.PlayerName
                scanned_player.MACAddress = macaddress

                mPlayerFoundList.Add(scanned_player)
            End If
        Next

        'Deal with missing players
        Dim all_players As List(Of PlayerObj) = player_data.GetPlayerObjList
        ' Each stored player is checked against every scanned MAC, so the cost grows with stored
        ' count times scanned count.
        For Each player_obj As PlayerObj In all_players
            ' A stored player counts as found when a scanner MAC equals its MAC, ignoring
            ' case, as the lookup above does.
            Dim macaddress As String = player_obj.MACAddress.ToUpper
            'make sure each player was found
            Dim found As Boolean = False
            For Each found_player As Scanner.ScannedPlayer In found_player_nodes
                If String.Equals(found_player.MAC, macaddress, StringComparison.OrdinalIgnoreCase) Then
                    found = True
                    Exit For
                End If
            Next

            If found = False Then
                'add to missing list
                Dim missing_player_obj As New ScannedPlayer()
                missing_player_obj.IPAddress = player_obj.IPAddress
                missing_player_obj.PlayerName = player_obj.PlayerName
                missing_player_obj.MACAddress = player_obj.MACAddress
                mPlayerNotFoundList.Add(missing_player_obj)
            End If
        Next

        AddMessage(vbCrLf + "Found Players: " & mPlayerFoundList.Count)
        ' Name column width starts at 15 and widens to the longest name. For example, a found name
        ' of 18 characters makes the format " {0,-18}", which pads shorter names to 18.
        Dim maxlen As Integer = 15
        If (mPlayerFoundList.Count <> 0) Then
            For Each player As ScannedPlayer In mPlayerFoundList
                If (player.PlayerName.Length > maxlen) Then
                    maxlen = player.PlayerName.Length
                End If
            Next

            For Each player As ScannedPlayer In mPlayerFoundList
                Dim sbuf As String = String.Format(" {0,-" & maxlen & "}", player.PlayerName)
                AddMessage(sbuf)
            Next
        End If
        AddMessage(vbCrLf + "Missing Players: " & mPlayerNotFoundList.Count)
        If (mPlayerNotFoundList.Count <> 0) Then
            ' The width can widen further for missing names and carries over to the new-player
            ' lines, whose names are not measured.
            For Each player As ScannedPlayer In mPlayerNotFoundList
                If (player.PlayerName.Length > maxlen) Then
                    maxlen = player.PlayerName.Length
                End If
            Next

            For Each player As ScannedPlayer In mPlayerNotFoundList
                Dim msg As String = String.Format(" {0,-" & maxlen & "} MAC={1},IP={2}", player.PlayerName, player.MACAddress, player.IPAddress)
                AddMessage(msg)
            Next
        End If
        AddMessage(vbCrLf + "New Players: " & mNewPlayerList.Count)
        If (mNewPlayerList.Count <> 0) Then
            For Each player As ScannedPlayer In mNewPlayerList
                Dim msg As String = String.Format(" {0,-" & maxlen & "} MAC={1},IP={2}", player.PlayerName, player.MACAddress, player.IPAddress)
                AddMessage(msg)
            Next
        End If
        ScanComplete(mNewPlayerList.Count)

    End Sub

    Private Sub btnAddPlayers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub DialogPlayerScan_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mAllowClose = False Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The add-new and delete-missing choices are only saved here; of the scan results this handler
    ''' applies just the IP updates.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Save Options
        My.Settings.ScanAddNew = Me.chkbAddNew.Checked
        My.Settings.ScanDeleteMissing = Me.chkbDeleteMissing.Checked
        My.Settings.ScanOnStartup = Me.chkbStartup.Checked
        My.Settings.ScanUpdateIps = Me.chkbUpdateIPs.Checked
        My.Settings.Save()

        If Me.chkbUpdateIPs.Checked Then
            Dim player_data As PlayerDataObj = PlayerDataObj.Instance()
            For Each upd_player As UpdatedPlayer In mUpdateWarningList
                ' Name comes from the scan list and the description from the current stored
                ' record, so only the IP changes in the rewrite.
                Dim old_player As PlayerObj = player_data.GetPlayerObj(upd_player.MACAddress)
                player_data.UpdatePlayer(upd_player.MACAddress, upd_player.PlayerName, upd_player.newIPAddress, old_player.Description)
            Next
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    ''' <summary>
    ''' Checkboxes take the defaults declared for each setting, and those values are saved at once,
    ''' even if the dialog is later cancelled.
    ''' </summary>
    Private Sub btnSetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetDefaults.Click
        'Set Search Options
        Me.chkbAddNew.Checked = CBool(My.MySettings.Default.Properties("ScanAddNew").DefaultValue)
        Me.chkbDeleteMissing.Checked = CBool(My.MySettings.Default.Properties("ScanDeleteMissing").DefaultValue)
        Me.chkbUpdateIPs.Checked = CBool(My.MySettings.Default.Properties("ScanUpdateIps").DefaultValue)
        Me.chkbStartup.Checked = CBool(My.MySettings.Default.Properties("ScanOnStartup").DefaultValue)

        My.Settings.ScanAddNew = Me.chkbAddNew.Checked
        My.Settings.ScanDeleteMissing = Me.chkbDeleteMissing.Checked
        My.Settings.ScanOnStartup = Me.chkbStartup.Checked
        My.Settings.ScanUpdateIps = Me.chkbUpdateIPs.Checked
        My.Settings.Save()
    End Sub
End Class
