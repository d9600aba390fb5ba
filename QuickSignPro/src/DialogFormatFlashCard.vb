' Formats a player's Compact Flash card through the shared TNETLoader, optionally reloading system
' files and a splash screen afterwards. The player combo box is filled from PlayerDataObj. Start
' asks for confirmation, locks the controls, clears mAllowClose and calls DoFormat, which sends a
' FORMAT_MEDIA action to the loader. Loader events come back through ExtStatusTlEvent to
' HandleTLEvent, which moves them onto the UI thread and updates the log and progress bar. The
' operation-complete event unlocks the controls, and FormClosing refuses to close the form until
' then.
Imports CodeProject.Dialog
Public Class DialogFormatFlashCard

    ''' <summary>
    ''' Wraps a PlayerObj so that, wherever the item is displayed, it shows as the player's IP
    ''' address through ToString.
    ''' </summary>
    Private Class PlayerItem
        Private m_po As PlayerObj
        Private mCurrentRes As String 'current resolution

        Public Sub New(po As PlayerObj)
            m_po = po
        End Sub

        Public Property PlayerObject() As PlayerObj
            Get
                Return m_po
            End Get
            Set(ByVal value As PlayerObj)
                m_po = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return m_po.IPAddress
        End Function
    End Class

    ''' <summary>
    ''' Read by FillPlayerList during Load, so it must be set before the dialog is shown to
    ''' preselect the player whose IPAddress matches it exactly.
    ''' </summary>
    Public Property SelectedPlayerIP() As String
        Get
            Return m_SelectedPlayerIP
        End Get
        Set(ByVal value As String)
            m_SelectedPlayerIP = value
        End Set
    End Property

    ''' <summary>
    ''' Stop starts disabled because nothing is running yet, and Load System Files defaults to
    ''' checked.
    ''' </summary>
    Private Sub Initialize()
        FillPlayerList()
        ProgressBar1.Value = 0
        btnStopFormat.Enabled = False
        chkbLoadSystemFiles.Checked = True
    End Sub

    Private Sub DialogFormatFlashCard_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' mAllowClose starts False, so it is set here to let the dialog close before any format
        ' has begun.
        mAllowClose = True
        Initialize()
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, Main.HelpProvider1.HelpNamespace, "tools_format_cf_card.htm")
    End Sub

    Dim Loader As TNETLoader
    Dim m_SelectedPlayerIP As String

    Private Sub btnStartFormat_Click(sender As Object, e As EventArgs) Handles btnStartFormat.Click
        ' The second warning appears only when system files are not going to be loaded, and the
        ' player check runs only after the user has accepted the warnings.
        Dim dr As DialogResult = MsgBox.Show(Me, "You are about to format the Compact Flash Card. This will erase any data that is on the card! Click yes to proceed.", "", MessageBoxButtons.YesNo)
        If dr = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If
        If chkbLoadSystemFiles.Checked = False Then
            dr = MsgBox.Show(Me, "Load System Files is NOT checked. Some components of the player's user menu will not be available. Click yes to proceed anyway.", "", MessageBoxButtons.YesNo)
            If dr = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        End If
        If cbPlayer.Text.Length = 0 Then
            MsgBox.Show(Me, "Please select a player", "")
            Exit Sub
        End If

        ' Only Stop stays usable while the format runs; the ETOperationComplete branch of
        ' HandleTLEvent reverses every one of these settings.
        btnStartFormat.Enabled = False
        btnStopFormat.Enabled = True
        btnExit.Enabled = False
        cbPlayer.Enabled = False
        mAllowClose = False
        DoFormat()
    End Sub
    Private Sub DoFormat()

        ' The loader is kept in a field so btnStopFormat_Click can cancel it, and the callback is
        ' registered before PerformAction starts the work.
        Loader = Main.TNETLoader
        Loader.SetTLEventHandler(AddressOf ExtStatusTlEvent)

        Dim fmd As New TNETLoader.FormatMediaData
        ' FillPlayerList set each PlayerObj's Tag to the object itself, so the Tag read here is
        ' the selected player.
        Dim p As PlayerObj = CType(cbPlayer.SelectedItem.Tag, PlayerObj)
        fmd.PlayerIP = p.IPAddress
        ' When checked, the request also carries an UpgradeData naming only this player and a
        ' loadSPLASH, and UpgradeAfterFormat asks the loader to send both once formatting ends.
        ' Each uses the HTTP server port from settings and either auto-detects the server IP with
        ' an empty serverIP or uses Main.UserIP().
        If (chkbLoadSystemFiles.Checked) Then
            'Prepare the data structures required for sending the firmware and splash screen after the format is completed
            Dim UD As New TNETLoader.UpgradeData
            Dim list As New List(Of PlayerObj)
            list.Add(p)
            UD.players = list 'this is the list of players to upgrade
            UD.serverPort = My.Settings.httpServerPort
            UD.IsFirmware = False
            UD.fileName = Application.StartupPath & "/browser/bp415M_ce.tar"
            If (Main.IsAutoIP()) Then
                UD.serverIP = ""
                UD.bAutoDetectServerIP = True
            Else
                'use session_ip
                UD.serverIP = Main.UserIP()
                UD.bAutoDetectServerIP = False
            End If
            'prepare the splash screen data
            Dim splash As New TNETLoader.loadSPLASH
            splash.player = p
            splash.serverPort = My.Settings.httpServerPort
            splash.splashFile = Application.StartupPath & "/browser/splashscreen.jpg"
            splash.splash_passcode = "YOUR_SPLASH_PASSCODE"
            If Main.IsAutoIP = True Then
                splash.serverIP = ""
                splash.bAutoDetectServerIP = True
            Else
                'use session_ip
                splash.serverIP = Main.UserIP()
                splash.bAutoDetectServerIP = False
            End If
            fmd.UpgradeAfterFormat = True
            fmd.UD = UD
            fmd.splash = splash
        End If

        ' No result is returned here; progress and completion arrive later as events through
        ' ExtStatusTlEvent.
        Loader.PerformAction("FORMAT_MEDIA", fmd)

    End Sub


    Public Sub AddMessage(msg As String)
        If InvokeRequired Then
            Invoke(New AddMessageDelegate(AddressOf AddMessage), New Object() {msg})
            Exit Sub
        End If
        If tbMessages.Lines.Length > 1000 Then
            Dim s As New List(Of String)
            For i = 0 To tbMessages.Lines.Length - 1 - 10
                s.Add(tbMessages.Lines(i + 10))
            Next
            tbMessages.ResetText()
            tbMessages.Lines = s.ToArray
            tbMessages.AppendText(msg)
        Else
            tbMessages.AppendText(msg)
        End If
    End Sub

    Private Delegate Sub AddMessageDelegate(msg As String)
    Private Sub HandleTLEvent(eo As TNETLoader.TLEventObj)
        If (Me.InvokeRequired = True) Then
            Invoke(New HandleTLEvent_Delegate(AddressOf HandleTLEvent), New Object() {eo})
            Exit Sub
        End If

        ' ETPlayerStatus, ETFilesOnPlayer and ETState events are received but ignored.
        Select Case eo.EventType

            Case TNETLoader.TLEventType.ETPlayerStatus

            Case TNETLoader.TLEventType.ETMessage
                ' Messages are matched by substring. Repeated waiting or progress messages print
                ' ".." on one line, and chirpcount inserts a line break after 26 such pairs.
                If eo.Message.Contains("Waiting for format to start") Then
                    AddMessage("Waiting for format to start" & vbCrLf)
                    chirpcount = 0
                ElseIf eo.Message.Contains("Still waiting") Then
                    AddMessage("..")
                    chirpcount += 1
                    If chirpcount > 25 Then
                        AddMessage(vbCrLf)
                        chirpcount = 0
                    End If
                ElseIf eo.Message.Contains("Format started") Then
                    AddMessage(vbCrLf & "Format started" & vbCrLf)
                    chirpcount = 0
                    ' The bar jumps to 2 at start so it visibly moves before the first percentage
                    ' arrives.
                    ProgressBar1.Value = 2
                ElseIf eo.Message.Contains("Formatting in progress") Then
                    AddMessage("..")
                    chirpcount += 1
                    If chirpcount > 25 Then
                        AddMessage(vbCrLf)
                        chirpcount = 0
                    End If
                    ' The percentage is the text after the first '%'; for example, a message
                    ' ending "%37" sets the bar to 37. A reported 0 is shown as 2, so the bar
                    ' keeps the value set when the format started.
                    Dim i As Integer = eo.Message.IndexOf("%")
                    Dim p As Integer = Convert.ToInt32(eo.Message.Substring(i + 1))
                    If p = 0 Then
                        ProgressBar1.Value = 2
                    Else
                        ProgressBar1.Value = p
                    End If

                ElseIf eo.Message.Contains("Format complete") Then
                    AddMessage(vbCrLf & eo.Message & vbCrLf)
                Else
                    AddMessage(eo.Message & vbCrLf)
                End If

            Case TNETLoader.TLEventType.ETError
                AddMessage(eo.Message & vbCrLf)

            Case TNETLoader.TLEventType.ETFilesOnPlayer

            Case TNETLoader.TLEventType.ETState

            ' Restores the controls locked in btnStartFormat_Click and allows the form to close
            ' again.
            Case TNETLoader.TLEventType.ETOperationComplete
                AddMessage(vbCrLf & eo.Message & vbCrLf)
                btnStartFormat.Enabled = True
                btnStopFormat.Enabled = False
                btnExit.Enabled = True
                cbPlayer.Enabled = True

                mAllowClose = True
        End Select

    End Sub

    ''' <summary>
    ''' Shared by both dot-printing branches and reset whenever a wait or a format starts.
    ''' </summary>
    Private chirpcount As Integer = 0

    Private Delegate Sub HandleTLEvent_Delegate(eo As TNETLoader.TLEventObj)
    ''' <summary>
    ''' The callback handed to the loader; HandleTLEvent does the marshalling onto the UI thread.
    ''' </summary>
    Private Sub ExtStatusTlEvent(eo As TNETLoader.TLEventObj)
        HandleTLEvent(eo)
    End Sub

    Private mAllowClose As Boolean = False
    Private Sub btnStopFormat_Click(sender As Object, e As EventArgs) Handles btnStopFormat.Click
        AddMessage(vbCrLf & "Canceling operation ..." & vbCrLf)
        ' Only asks the loader to cancel; the controls stay locked until an ETOperationComplete
        ' event arrives.
        Loader.Cancel()

    End Sub

    Private Sub FillPlayerList()
        cbPlayer.Items.Clear()
        cbPlayer.Sorted = True

        Dim pdo As PlayerDataObj = PlayerDataObj.Instance()
        Dim plist As List(Of PlayerObj) = pdo.GetPlayerObjList()
        For Each po As PlayerObj In plist
            ' Makes each player display as its IP address only in the combo box.
            po.ToStringFormat = PlayerObj.FORMAT_IP_ONLY
            Dim idx As Integer = cbPlayer.Items.Add(po)
            If (m_SelectedPlayerIP.Length <> 0) Then
                If (po.IPAddress = m_SelectedPlayerIP) Then
                    cbPlayer.SelectedIndex = idx
                End If
            End If
            cbPlayer.Items.Item(idx).Tag = po
        Next

    End Sub
    ''' <summary>
    ''' Blocks every close request, including the window's close box, while mAllowClose is False.
    ''' </summary>
    Private Sub DialogFormatFlashCard_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If mAllowClose = False Then
            e.Cancel = True
        End If
    End Sub
End Class
