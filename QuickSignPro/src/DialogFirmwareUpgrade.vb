' Lets the user check players from the shared player list, choose a .bin firmware or .tar software
' file, and pass both to the application's shared loader to run an upgrade. Starting a run
' registers this dialog's loader event handler and its cancel handler, then locks the controls.
' Loader events are written as timestamped lines in the message box, and an operation-complete
' event unlocks the controls again. The Cancel button raises CancelRequest, which the registered
' handler turns into a cancel call on the loader. While a run is active the form will not close,
' because the same routine that locks the controls also clears the flag that FormClosing checks.
Imports CodeProject.Dialog

Public Class DialogFirmwareUpgrade
    '-------------------
    ' Events
    '------------------
    Public Event CancelRequest As CancelRequestHandler

    '---------------------
    ' Variables
    '--------------------
    Private Loader As TNETLoader
    ''' <summary>
    ''' Remembers the delegate last attached to CancelRequest so that SetCancelRequestHandler can
    ''' detach it before attaching a new one.
    ''' </summary>
    Private lastCancelRequestHandler As CancelRequestHandler
    ''' <summary>
    ''' Compared against each player's MACAddress in FillPlayerList, and a match is checked. It only
    ''' takes effect if it is set before the form's Load runs.
    ''' </summary>
    Private m_SelectedPlayerMAC As String = ""     ' initially selected player

    '------------------
    ' Delegates
    '-------------------
    Private Delegate Sub AddMessageDelegate(ByVal msg As String, ByVal NoCR As Boolean)
    Public Delegate Sub CancelRequestHandler()
    Private Delegate Sub EnableOkButtonDelagate(ByVal enabled As Boolean)

    ''' <summary>
    ''' Set player to preselect
    ''' </summary>
    ''' <param name="playerMAC">px MAC of player to preselect</param>
    Public Sub PresetSelectedPlayer(ByVal playerMAC As String)
        m_SelectedPlayerMAC = playerMAC
    End Sub

    ''' <summary>
    ''' Swaps handlers rather than adding them. Each run passes a new delegate, so without the
    ''' RemoveHandler every earlier run's handler would fire again on Cancel.
    ''' </summary>
    Public Sub SetCancelRequestHandler(ByVal cancelHandler As CancelRequestHandler)
        If lastCancelRequestHandler IsNot Nothing Then
            RemoveHandler CancelRequest, lastCancelRequestHandler
        End If
        lastCancelRequestHandler = cancelHandler
        AddHandler CancelRequest, cancelHandler
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        RaiseCancelRequest()
    End Sub

    Public Sub AddMessage(ByVal msg As String, Optional ByVal NoCR As Boolean = False)
        ' Loader events can arrive on another thread. Invoke blocks that thread until the UI
        ' thread has appended the text.
        If Me.InvokeRequired Then
            Dim d As New AddMessageDelegate(AddressOf AddMessage)
            Me.Invoke(d, New Object() {msg, NoCR})
        Else
            ' Each entry gets the prefix "yyyy-MM-dd HH:mm:ss: ". With NoCR the line is not ended,
            ' so the next message continues on the same line.
            Dim macsg = Now.ToString("yyyy-MM-dd HH:mm:ss") & ": " & msg
            If NoCR Then
                tbMessage.AppendText(macsg)
            Else
                tbMessage.AppendText(macsg & vbCrLf)
            End If
        End If
    End Sub

    Private Sub RunFirmwareUpgrade(ByVal IsFirmware As Boolean, ByVal plist As List(Of PlayerObj), ByVal filename As String)
        ' The loader comes from Main and is shared, so this dialog's event handler is set on it
        ' again at every run.
        Loader = Main.TNETLoader
        Loader.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf ExtStatusTlEvent))

        '--------------------------------------------------
        '
        ' allow external calling processes access to the loader and to the cancel method
        '
        ' -------------------------------------------------
        '
        Me.SetCancelRequestHandler(New CancelRequestHandler(AddressOf ExtCancelRequested))


        ' Locks the controls and clears mAllowClose before the action starts. This blocks a second
        ' start and closing the form until completion.
        EnableOKButton(False)
        Dim data As New TNETLoader.UpgradeData
        data.players = plist
        data.serverPort = CInt(My.Settings.httpServerPort)

        data.IsFirmware = IsFirmware
        data.fileName = filename

        ' In auto mode the server IP is left empty and the loader is told to detect it. Otherwise
        ' the user's configured IP is sent.
        If Main.IsAutoIP Then
            data.serverIP = ""
            data.bAutoDetectServerIP = True
        Else
            data.serverIP = Main.UserIP
            data.bAutoDetectServerIP = False
        End If

        If IsFirmware Then
            Loader.PerformAction("FIRMWARE_UPGRADE", data)
        Else
            Loader.PerformAction("SOFTWARE_UPGRADE", data)
        End If


    End Sub
    Private Sub ExtLoaderStatusUpdate(ByVal message As String)

    End Sub
    Private Sub ExtLoaderComplete(ByVal err As Boolean, ByVal message As String)
        AddMessage(message)
        EnableOKButton(True)
    End Sub
    ''' <summary>
    ''' Depends on Loader having been set by RunFirmwareUpgrade, which happens before this handler
    ''' is registered.
    ''' </summary>
    Private Sub ExtCancelRequested()
        AddMessage("Canceling operation ...")
        Loader.Cancel()
    End Sub

    Private Sub ExtStatusTlEvent(ByVal eo As TNETLoader.TLEventObj)
        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETOperationComplete
                AddMessage(eo.Message)
                EnableOKButton(True)

            Case TNETLoader.TLEventType.ETMessage
                ' Download progress is not tied to one player, so it is logged without the name
                ' and IP prefix.
                If eo.Message.Contains("Downloading file") Then
                    AddMessage(eo.Message)
                Else
                    AddMessage(eo.PlayerName & ", " & eo.PlayerIP & ": " & eo.Message)
                End If


            Case TNETLoader.TLEventType.ETError
                AddMessage(eo.PlayerName & ", " & eo.PlayerIP & ": " & eo.Message)

            Case TNETLoader.TLEventType.ETProgressCounter
                AddMessage(eo.Message)

            ' Logs the numeric event type so that unhandled types remain visible.
            Case Else
                AddMessage("UNKNOWN MESSAGE TYPE:" & CStr(CInt(eo.EventType)) & "," & eo.Message)
        End Select

    End Sub

    Private Sub RaiseCancelRequest()
        RaiseEvent CancelRequest()
    End Sub

    ''' <summary>
    ''' True means idle: OK and the selection controls are usable and Cancel is off. False means a
    ''' run is in progress, and the states are reversed.
    ''' </summary>
    Public Sub EnableOKButton(ByVal enabled As Boolean)
        If Me.InvokeRequired Then
            Dim d As New EnableOkButtonDelagate(AddressOf EnableOKButton)
            Me.Invoke(d, New Object() {enabled})
        Else
            OK_Button.Enabled = enabled
            btnCancel.Enabled = Not enabled

            GroupBox1.Enabled = enabled
            GroupBox2.Enabled = enabled
            clbPlayers.Enabled = enabled


            If enabled Then
            End If
            ' The close permission follows the idle state exactly, so FormClosing blocks closing
            ' for as long as the controls are locked.
            mAllowClose = enabled
        End If
    End Sub
    Private mAllowClose As Boolean = False

    Private Function GetPlayerObjList() As List(Of PlayerObj)
        Dim pdo As PlayerDataObj = PlayerDataObj.Instance()
        Dim outlist As New List(Of PlayerObj)

        ' create list of just checked players
        Dim pobj As PlayerObj
        ' Iterates over the checked list items in their list order, then looks up each player by
        ' MAC address.
        For Each pobj In clbPlayers.CheckedItems
            ' get player used in player data object because it is tied to live data
            outlist.Add(pdo.GetPlayerObj((pobj.MACAddress)))
        Next

        Return outlist

    End Function

    Private Sub DialogFirmwareUpgrade_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' mAllowClose starts out False, so Load must unlock the controls here or the form could
        ' never be closed before a run.
        EnableOKButton(True)
        FillPlayerList()
    End Sub

    Private Sub FillPlayerList()
        Dim pobj As PlayerObj
        Dim index As Integer

        clbPlayers.Items.Clear()

        Dim pdo As PlayerDataObj = PlayerDataObj.Instance()
        Dim plist As List(Of PlayerObj) = pdo.GetPlayerObjList()

        For Each pobj In plist
            ' The format is set before the item is added, so the checked list shows each player in
            ' the default text format.
            pobj.ToStringFormat = PlayerObj.FORMAT_DEFAULT

            index = clbPlayers.Items.Add(pobj)
            If pobj.MACAddress = m_SelectedPlayerMAC Then
                clbPlayers.SetItemChecked(index, True)
            End If

        Next

    End Sub


    Private Sub btnStartFirmware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartFirmware.Click
        Dim plist As List(Of PlayerObj) = GetPlayerObjList()
        ' Checks only that players are selected and that the file box is non-empty. Whether the
        ' file exists is left to the loader.
        If plist.Count = 0 Then
            MsgBox.Show(Me, "Please select a player.", "")
            Exit Sub
        End If

        If tbFirmware.Text.Length = 0 Then
            MsgBox.Show(Me, "Firmware file is empty.", "")
            Exit Sub
        End If

        RunFirmwareUpgrade(True, plist, tbFirmware.Text)

    End Sub

    Private Sub btnStartSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartSoftware.Click
        Dim plist As List(Of PlayerObj) = GetPlayerObjList()
        If plist.Count = 0 Then
            MsgBox.Show(Me, "Please select a player.", "")
            Exit Sub
        End If

        If tbSoftware.Text.Length = 0 Then
            MsgBox.Show(Me, "Software file is empty.", "")
            Exit Sub
        End If
        RunFirmwareUpgrade(False, plist, tbSoftware.Text)

    End Sub

    Private Sub btnBrowseFirmware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseFirmware.Click
        Dim ofd As New OpenFileDialog
        ' Restricts the picker to .bin files. The text box can still be edited by hand.
        ofd.Filter = "Firmware File (*.bin)|*.bin"
        If ofd.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        tbFirmware.Text = ofd.FileName
    End Sub

    Private Sub btnBrowseSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseSoftware.Click
        Dim ofd As New OpenFileDialog
        ofd.Filter = "Software File (*.tar)|*.tar"
        If ofd.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        tbSoftware.Text = ofd.FileName
    End Sub

    Private Sub DialogFirmwareUpgrade_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancels any close request, including the window's close box, while a run is active.
        If Not mAllowClose Then
            e.Cancel = True
        End If

    End Sub

End Class
