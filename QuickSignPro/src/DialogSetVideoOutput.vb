' A Windows Forms dialog that reads and changes the video output resolution and RF modulator
' settings of one player, or pushes the same settings to a preset group of players. The caller
' picks a mode with PresetSinglePlayer or PresetMultiPlayer, and the Load handler then runs
' Initialize to fill the player and resolution lists. The Apply buttons build argument objects and
' pass them to the shared TNETLoader through PerformAction, with ExtStatusTLEvent registered as
' the event handler. Get Current sends an SNMP get instead, and its reply comes back through
' GetSNMPResult. Results can arrive on another thread, so each callback re-invokes itself on the
' UI thread. EnableActions(False) locks the controls and blocks closing until an
' operation-complete event or an SNMP reply calls EnableActions(True).
Imports VistaDB.Provider
Imports CodeProject.Dialog

Public Class DialogSetVideoOutput

    ''' <summary>
    ''' Pairs the numeric resolution code sent to or read from a player with its display name;
    ''' ToString returns the name, so the combobox shows the name while the code travels with the
    ''' item.
    ''' </summary>
    Private Class ResItem
        Private mName As String
        Private mValue As Integer
        Public Sub New(ByVal Value As Integer, ByVal Name As String)
            mName = Name
            mValue = Value
        End Sub
        Public Property Name() As String
            Get
                Return Me.mName
            End Get
            Set(ByVal value As String)
                Me.mName = value
            End Set
        End Property
        Public Property Value() As Integer
            Get
                Return Me.mValue
            End Get
            Set(ByVal value As Integer)
                Me.mValue = value
            End Set
        End Property
        Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    'display name for players in Player selection combobox 
    Private Class PlayerItem
        ''' <summary>
        ''' Each combobox entry keeps its own cached resolution and modulator text, so switching
        ''' players shows the last values read for that player without querying it again.
        ''' </summary>
        Private m_po As PlayerObj
        Private mCurrentRes As String
        Private mModulator As String

        Public Sub New(ByVal po As PlayerObj)
            Me.m_po = po
            ' "?" marks a value not read yet; it does not contain "Not present", so the modulator
            ' group stays enabled for a player that has never been queried.
            Me.mCurrentRes = "?"
            Me.mModulator = "?"
        End Sub

        Public Property PlayerObject() As PlayerObj
            Get
                Return Me.m_po
            End Get
            Set(ByVal value As PlayerObj)
                Me.m_po = value
            End Set
        End Property

        Public Property CurrentRes() As String
            Get
                Return Me.mCurrentRes
            End Get
            Set(ByVal value As String)
                Me.mCurrentRes = value
            End Set
        End Property

        Public Property CurrentModulator() As String
            Get
                Return Me.mModulator
            End Get
            Set(ByVal value As String)
                Me.mModulator = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' The player name and IP are shown together, so two players with the same name can
            ' still be told apart; the list is sorted by this text.
            Return Me.m_po.PlayerName + ", " + Me.m_po.IPAddress
        End Function

    End Class

    ''' <summary>
    ''' Cleared by EnableActions(False) while a command is outstanding; the FormClosing handler
    ''' refuses to close while it is False.
    ''' </summary>
    Dim mAllowClose As Boolean = False
    ''' <summary>
    ''' Used only in single mode; Initialize reads its Length, so PresetSinglePlayer must run before
    ''' the form loads.
    ''' </summary>
    Dim m_SelectedPlayerIP As String
    ''' <summary>
    ''' Used only in multi mode, where the Apply buttons send this whole list instead of the
    ''' combobox selection.
    ''' </summary>
    Dim m_players As List(Of PlayerObj)
    ''' <summary>
    ''' Keeps the resolution list from being filled a second time if Initialize runs again on the
    ''' same form instance.
    ''' </summary>
    Dim bResolutionsInitialized As Boolean = False
    Private m_bMultiMode As Boolean

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add atsc channels
        Dim x As Integer
        ' The items are plain Integers from 14 to 69, so the Apply handler can turn the selected
        ' item straight into the channel number; index 0 is channel 14.
        For x = 14 To 69
            cbModulatorChannel.Items.Add(x)
        Next
        cbModulatorChannel.SelectedIndex = 0

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Call one of the two Preset methods before the form is shown; they only store values, and
    ''' Initialize acts on them when the form loads.
    ''' </summary>
    Public Sub PresetSinglePlayer(ByVal selectedPlayerIP As String)
        m_SelectedPlayerIP = selectedPlayerIP
        m_bMultiMode = False
    End Sub

    Public Sub PresetMultiPlayer(ByVal players As List(Of PlayerObj))
        m_players = players
        m_bMultiMode = True
    End Sub

    'Initualize the form to default value
    Private Sub Initialize()
        ' The player list is rebuilt from scratch every time, unlike the resolution list, which is
        ' filled only once.
        cbPlayer.Items.Clear()
        cbPlayer.Sorted = True
        mAllowClose = True

        If Not m_bMultiMode Then
            ' Multi-player mode turns the read-modulator button off on this reused form.
            btnGetModulatorSettings.Enabled = True
            Dim pdo As PlayerDataObj = PlayerDataObj.Instance
            Dim players As List(Of PlayerObj) = pdo.GetPlayerObjList

            'Display all player in the dbase
            For Each po As PlayerObj In players
                Me.cbPlayer.Items.Add(New PlayerItem(po))
            Next

            'automatically select first player if text in combobox is null
            If cbPlayer.Text = Nothing And cbPlayer.Items.Count Then cbPlayer.SelectedIndex = 0

            'select what player to configure

            'from constructor preset value
            If m_SelectedPlayerIP.Length Then
                Dim pi As PlayerItem
                For Each pi In cbPlayer.Items
                    If pi.PlayerObject.IPAddress = m_SelectedPlayerIP Then
                        cbPlayer.SelectedItem = pi
                        Exit For
                    End If
                Next
            End If
        Else
            'multi player mode
            cbPlayer.Text = "<selected players>"
            ' In multi-player mode there is no single player to read from, so the player list and
            ' the read buttons stay off.
            cbPlayer.Enabled = False
            btnGetCurrent.Enabled = False
            btnGetModulatorSettings.Enabled = False
            lblCurrentVideo.Enabled = False
        End If
        ' The control states below mirror the radio-button handlers, because the CheckedChanged
        ' events do not fire for radio buttons already checked when the form loads.
        If rbCustom.Checked Then
            cbResolution.Enabled = True
        Else
            cbResolution.Enabled = False
        End If
        If rbModulatorRF.Checked Then
            cbModulatorChannel.Enabled = True
            lblChannel.Enabled = True
        Else
            cbModulatorChannel.Enabled = False
            lblChannel.Enabled = False
        End If

        'initialize once only
        If Not bResolutionsInitialized Then
            ' The first argument of each item is the code exchanged with the player, and
            ' GetResolutionText maps a code read from the player back to a name by searching these
            ' items.
            cbResolution.Items.Add(New ResItem(0, "VESA (1600x1200x60)"))
            cbResolution.Items.Add(New ResItem(1, "RGB (1360x768x60)"))
            cbResolution.Items.Add(New ResItem(2, "RGB (1280x1024x60)"))
            cbResolution.Items.Add(New ResItem(3, "RGB (1280x768x60)"))
            cbResolution.Items.Add(New ResItem(4, "RGB (1024x768x60)"))
            cbResolution.Items.Add(New ResItem(5, "RGB (800x600x60)"))
            cbResolution.Items.Add(New ResItem(6, "RGB (1080i50)"))
            cbResolution.Items.Add(New ResItem(7, "HDMI (1080i50)"))
            cbResolution.Items.Add(New ResItem(8, "HDMI (1080p60)"))
            cbResolution.Items.Add(New ResItem(9, "HDMI (1080i60)"))
            cbResolution.Items.Add(New ResItem(10, "HDMI (720p60)"))
            cbResolution.Items.Add(New ResItem(11, "HDMI (480p60)"))
            cbResolution.Items.Add(New ResItem(12, "HDMI (480i60)"))
            cbResolution.Items.Add(New ResItem(13, "HDMI (720p50)"))
            cbResolution.Items.Add(New ResItem(14, "HDMI (576p50)"))
            cbResolution.Items.Add(New ResItem(15, "HDMI (640x480p59)"))
            cbResolution.Items.Add(New ResItem(16, "HDMI (640x480p60)"))
            cbResolution.Items.Add(New ResItem(17, "HDMI (480p59)"))
            cbResolution.Items.Add(New ResItem(18, "HDMI (720p59)"))
            cbResolution.Items.Add(New ResItem(19, "HDMI (1080i59)"))
            cbResolution.Items.Add(New ResItem(20, "HDMI_VESA (800x600x60)"))
            cbResolution.Items.Add(New ResItem(21, "HDMI_VESA (1024x768x60)"))
            cbResolution.Items.Add(New ResItem(22, "HDMI_VESA (1280x768x60)"))
            cbResolution.Items.Add(New ResItem(23, "HDMI_VESA (1280x1024x60)"))
            cbResolution.Items.Add(New ResItem(24, "HDMI_VESA (1360x768x60)"))
            cbResolution.Items.Add(New ResItem(25, "HDMI_VESA (1600x1200x60)"))
            cbResolution.Items.Add(New ResItem(26, "HDMI (2880x240p60)"))
            cbResolution.Items.Add(New ResItem(27, "HDMI (1440x480p59)"))
            cbResolution.Items.Add(New ResItem(28, "HDMI (1440x480p60)"))
            cbResolution.Items.Add(New ResItem(29, "HDMI (1080p59)"))
            cbResolution.Items.Add(New ResItem(30, "HDMI (720x288p50)"))
            cbResolution.Items.Add(New ResItem(31, "HDMI (2880x576i50)"))
            cbResolution.Items.Add(New ResItem(32, "HDMI (2880x288p50)"))
            cbResolution.Items.Add(New ResItem(33, "HDMI (1440x576i50)"))
            cbResolution.Items.Add(New ResItem(34, "HDMI (1080p50)"))
            cbResolution.Items.Add(New ResItem(35, "HDMI (1080p23)"))
            cbResolution.Items.Add(New ResItem(36, "HDMI (1080p24)"))
            cbResolution.Items.Add(New ResItem(37, "HDMI (1080p25)"))
            cbResolution.Items.Add(New ResItem(38, "HDMI (1080p29)"))
            cbResolution.Items.Add(New ResItem(39, "HDMI (1080p30)"))
            cbResolution.Items.Add(New ResItem(40, "HDMI (2880x480p59)"))
            cbResolution.Items.Add(New ResItem(41, "HDMI (2880x480p60)"))
            cbResolution.Items.Add(New ResItem(42, "HDMI (2880x576p50)"))
            cbResolution.Items.Add(New ResItem(43, "HDMI (1080i50_1250)"))
            cbResolution.Items.Add(New ResItem(44, "HDMI (1080i100)"))
            cbResolution.Items.Add(New ResItem(45, "HDMI (720p100)"))
            cbResolution.Items.Add(New ResItem(46, "HDMI (576p100)"))
            cbResolution.Items.Add(New ResItem(47, "HDMI (576i100)"))
            cbResolution.Items.Add(New ResItem(48, "HDMI (1080i119)"))
            cbResolution.Items.Add(New ResItem(49, "HDMI (1080i120)"))
            cbResolution.Items.Add(New ResItem(50, "Component (1080p60)"))
            cbResolution.Items.Add(New ResItem(51, "Component (1080i60)"))
            cbResolution.Items.Add(New ResItem(52, "Component (720p60)"))
            cbResolution.Items.Add(New ResItem(53, "Component (480p60)"))
            cbResolution.Items.Add(New ResItem(54, "Component (480i60)"))
            cbResolution.Items.Add(New ResItem(55, "Component (720p119)"))
            cbResolution.Items.Add(New ResItem(56, "Component (720p120)"))
            cbResolution.Items.Add(New ResItem(57, "Component (480i119)"))
            cbResolution.Items.Add(New ResItem(58, "Component (480i120)"))
            cbResolution.Items.Add(New ResItem(59, "Component (480p240)"))
            cbResolution.Items.Add(New ResItem(60, "Component (1080p50)"))
            cbResolution.Items.Add(New ResItem(61, "Component (1080i50)"))
            cbResolution.Items.Add(New ResItem(62, "Component (720p50)"))
            cbResolution.Items.Add(New ResItem(63, "Component (576p50)"))
            cbResolution.Items.Add(New ResItem(64, "Component (720x288p50)"))
            cbResolution.Items.Add(New ResItem(65, "Component (2880x576i50)"))
            cbResolution.Items.Add(New ResItem(66, "Component (2880x288p50)"))
            cbResolution.Items.Add(New ResItem(67, "Component (1440x576p50)"))
            cbResolution.Items.Add(New ResItem(68, "Composite"))

            bResolutionsInitialized = True
        End If

        ' Index 8 is the "HDMI (1080p60)" entry, the same code that the 1080p radio button sends.
        cbResolution.SelectedIndex = 8
        cbResolution.Text = ""
        btnApply.Enabled = True
        tbMessages.Clear()
    End Sub

    Private Delegate Sub SetSNMPResultDelegate(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
    ''' <summary>
    ''' Reports the result of a set-resolution request. On success it assumes the applied value is
    ''' the item currently selected in cbResolution and records that item's name for the player.
    ''' </summary>
    Private Sub SetSNMPResult(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
        If Me.InvokeRequired Then
            ' Invoke blocks the calling thread until this method has run again on the UI thread.
            Me.Invoke(New SetSNMPResultDelegate(AddressOf SetSNMPResult), SNMPError, SNMPResult)
        Else
            Dim pi As PlayerItem
            Dim ri As ResItem
            ' Controls are unlocked first, so the dialog can be used again whatever the outcome.
            EnableActions(True)
            pi = CType(cbPlayer.SelectedItem, PlayerItem)
            If SNMPError Then
                txtCurrentRes.Text = "?"
                pi.CurrentRes = "?"
                MsgBox.Show(Me, "Failed to set resolution!", "Player Configure", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                ri = CType(cbResolution.SelectedItem, ResItem)
                txtCurrentRes.Text = ri.Name
                pi.CurrentRes = ri.Name
            End If
        End If

    End Sub

    Private Delegate Sub GetSNMPResultDelegate(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
    ''' <summary>
    ''' SNMP get callback from btnGetCurrent_Click. It unlocks the controls and shows the read
    ''' value, or "?" and an error line if the read failed.
    ''' </summary>
    Private Sub GetSNMPResult(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
        If Me.InvokeRequired Then
            Me.Invoke(New GetSNMPResultDelegate(AddressOf GetSNMPResult), SNMPError, SNMPResult)
        Else
            Dim pi As PlayerItem
            EnableActions(True)
            pi = CType(cbPlayer.SelectedItem, PlayerItem)
            If SNMPError Then
                txtCurrentRes.Text = "?"
                pi.CurrentRes = "?"
                AddMessage("ERROR: Unable to read resolution!")
            Else
                ' The reply is a numeric code. For example, a reply of "10" becomes 10 and is
                ' shown as "HDMI (720p60)"; a code with no list entry shows "?".
                txtCurrentRes.Text = GetResolutionText(CInt(SNMPResult))
                AddMessage("Get resolution successful")
                pi.CurrentRes = txtCurrentRes.Text
            End If
        End If

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Controls are locked before the request is queued, because the reply arrives later
        ' through ExtStatusTLEvent.
        EnableActions(False)
        Dim tl As TNETLoader = Main.TNETLoader
        ' The handler is registered again on each action, so events from the shared loader reach
        ' this dialog.
        tl.SetTLEventHandler(AddressOf Me.ExtStatusTLEvent)

        Dim ri As ResItem = Nothing
        ' The fixed radio choices map to the same codes as list entries 8, 9 and 10, so any option
        ' sends a code that GetResolutionText can name again.
        If Me.rbCustom.Checked Then
            ri = CType(cbResolution.SelectedItem, ResItem)
        ElseIf Me.rb1080p.Checked Then
            ri = New ResItem(8, "HDMI (1080p60)")
        ElseIf Me.rb1080i.Checked Then
            ri = New ResItem(9, "HDMI (1080i60)")
        ElseIf Me.rb720p.Checked Then
            ri = New ResItem(10, "HDMI (720p60)")
        End If
        Dim pi As PlayerItem = CType(cbPlayer.SelectedItem, PlayerItem)
        Dim rd As New TNETLoader.ResolutionData()
        rd.NewResolution = ri.Value
        ' In single mode only the currently selected player is sent, as a one-item list.
        Dim pl As New List(Of PlayerObj)
        If m_bMultiMode Then
            pl.AddRange(m_players)
        Else
            pl.Add(pi.PlayerObject)
        End If
        rd.players = pl
        ' Asks for the resolution to be set without a reboot flag.
        rd.bReboot = False
        ' The result comes back as an ETResolutionSet event, which updates the display, and then
        ' as ETOperationComplete, which unlocks the controls.
        tl.PerformAction("SET_RESOLUTION", rd)
    End Sub

    Private Sub DialogSetVideoOuput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialize()
    End Sub

    Private Sub btnGetCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetCurrent.Click
        ' Without a selected player there is nothing to query, so the click does nothing.
        If cbPlayer.SelectedIndex >= 0 Then
            EnableActions(False)
            Dim tl As TNETLoader = Main.TNETLoader
            Dim pi As PlayerItem = CType(cbPlayer.SelectedItem, PlayerItem)
            ' Port 161 is the standard SNMP agent port; the reply goes to GetSNMPResult, which may
            ' run on another thread.
            tl.SNMPGetCommand(pi.PlayerObject.IPAddress, 161, "enterprises.nordalia.tsiHD.monitor.videoDisplayResolution.0", AddressOf Me.GetSNMPResult)
            AddMessage("Getting resolution for " + pi.PlayerObject.PlayerName + "(" + pi.PlayerObject.IPAddress + ") ...")
        End If
    End Sub

    ''' <summary>
    ''' The code parameter is a String compared with the Integer item values. SetCurrentRes passes
    ''' an Integer and GetSNMPResult passes the result of CInt, so both arrive as numbers in text
    ''' form. Returns "?" when no entry matches.
    ''' </summary>
    Private Function GetResolutionText(ByVal code As String) As String
        Dim ri As ResItem
        For Each ri In cbResolution.Items
            If ri.Value = code Then Return ri.Name
        Next
        Return "?"
    End Function

    Private Sub cbPlayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPlayer.SelectedIndexChanged
        Dim pi As PlayerItem = CType(cbPlayer.SelectedItem, PlayerItem)
        ' Shows the values cached for the newly selected player rather than reading them from the
        ' device.
        txtCurrentRes.Text = pi.CurrentRes
        tbCurrentModulator.Text = pi.CurrentModulator

        'modulator should not interfere with vga, and can activate composite s-video
        If pi.CurrentModulator.Contains("Not present") Then
            gbModulator.Enabled = False
        Else
            gbModulator.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Central lock and unlock for the dialog. With False it disables the action controls, blocks
    ''' closing and shows the wait cursor. With True it restores them, but the player controls stay
    ''' off in multi mode.
    ''' </summary>
    Private Sub EnableActions(ByVal enable As Boolean)
        lblCurrentVideo.Enabled = enable
        gbVideoOutput.Enabled = enable
        txtCurrentRes.Enabled = enable
        'allow apply only if resolution is selected
        If enable Then
            ' Apply is enabled only when the custom choice has an item selected; in the other
            ' radio cases btnApply keeps its current state.
            If rbCustom.Checked Then
                cbResolution.Enabled = enable
                If IsNothing(cbResolution.SelectedItem) Then
                    btnApply.Enabled = False
                Else
                    btnApply.Enabled = enable
                End If
            Else
                cbResolution.Enabled = False
            End If

        End If

        'modulator should not interfere with vga, and can activate composite s-video 
        lblCurrentModulator.Enabled = enable
        ' A player whose modulator text contains "Not present" keeps the modulator group disabled
        ' even when the rest is enabled.
        If tbCurrentModulator.Text.Contains("Not present") Then
            gbModulator.Enabled = False
        Else
            gbModulator.Enabled = enable
        End If
        tbCurrentModulator.Enabled = enable
        ' The channel picker follows the RF radio button only when unlocking; when locking, the
        ' parent group has already been disabled.
        If enable Then
            If rbModulatorRF.Checked Then
                cbModulatorChannel.Enabled = True
                lblChannel.Enabled = True
            Else
                cbModulatorChannel.Enabled = False
                lblChannel.Enabled = False
            End If
        End If

        'always disable cbPlayer in multimode
        If m_bMultiMode Then
            cbPlayer.Enabled = False
            btnGetCurrent.Enabled = False
            btnGetModulatorSettings.Enabled = False
        Else
            cbPlayer.Enabled = enable
            btnGetCurrent.Enabled = enable
            btnGetModulatorSettings.Enabled = enable
        End If

        lblCurrentVideo.Enabled = enable

        ' Ties closing to the lock, so the form can only be closed when no command is waiting for
        ' a reply.
        mAllowClose = enable   'only allow closing form if all commands executed
        If Not enable Then
            Me.Cursor = Cursors.WaitCursor
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub cbResolution_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbResolution.SelectedIndexChanged
        ' Choosing any entry re-enables Apply, which EnableActions disables while the custom
        ' choice has no selection.
        btnApply.Enabled = True
    End Sub

    'log message
    Public Sub AddMessage(ByVal msg As String)
        If tbMessages.Lines.Length > 100 Then
            Dim x As Integer
            Dim l As New List(Of String)
            For x = 0 To tbMessages.Lines.Length - 1 - 10
                l.Add(tbMessages.Lines(x + 10))
            Next
            tbMessages.ResetText()
            tbMessages.Lines = l.ToArray
            tbMessages.AppendText(msg + ControlChars.NewLine)
        Else
            tbMessages.AppendText(msg + ControlChars.NewLine)
        End If
    End Sub

    ''' <summary>
    ''' Called from ETResolutionSet events with the code that was sent. The Nothing check matters in
    ''' multi mode, where the combobox shows placeholder text but has no selected player item.
    ''' </summary>
    Public Sub SetCurrentRes(ByVal res As Integer)
        txtCurrentRes.Text = GetResolutionText(res)
        Dim pi As PlayerItem = CType(cbPlayer.SelectedItem, PlayerItem)
        If pi IsNot Nothing Then pi.CurrentRes = txtCurrentRes.Text
    End Sub

    ''' <summary>
    ''' Focus goes to Cancel on show and on a click on the form background, so Enter does not
    ''' trigger an Apply button by accident.
    ''' </summary>
    Private Sub DialogTNET300Configure_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        btnCancel.Focus()
    End Sub

    Private Sub DialogTNET300Configure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        btnCancel.Focus()
    End Sub

    Private Delegate Sub ExtStatusTLEventDelegate(ByVal eo As TNETLoader.TLEventObj)
    ''' <summary>
    ''' Dispatches events from the shared loader on the UI thread. Only ETOperationComplete unlocks
    ''' the controls; any other event type is just logged, and the dialog stays locked.
    ''' </summary>
    Private Sub ExtStatusTLEvent(ByVal eo As TNETLoader.TLEventObj)
        If Me.InvokeRequired Then
            Me.Invoke(New ExtStatusTLEventDelegate(AddressOf Me.ExtStatusTLEvent), eo)
        Else
            If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then
                AddMessage(eo.Message)
                EnableActions(True)
            ElseIf eo.EventType = TNETLoader.TLEventType.ETResolutionSet Then
                ' EventTypeData holds a different object for each event type, so each cast must
                ' match its branch.
                Dim rd As TNETLoader.ResolutionData = CType(eo.EventTypeData, TNETLoader.ResolutionData)
                SetCurrentRes(rd.NewResolution)
            ElseIf eo.EventType = TNETLoader.TLEventType.ET_get_modulator Then
                Dim ed As TNETLoader.ed_get_modulator = CType(eo.EventTypeData, TNETLoader.ed_get_modulator)
                SetCurrentModulator(ed)
            Else
                AddMessage(eo.Message)
            End If
        End If
    End Sub

    Private Sub DialogTNET300Configure_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Setting Cancel keeps the dialog open while a command is outstanding, including closes
        ' started by the window's own close button.
        If Not mAllowClose Then
            e.Cancel = True
        End If
    End Sub

    Private Sub rbCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCustom.CheckedChanged
        If rbCustom.Checked Then
            cbResolution.Enabled = True
        Else
            cbResolution.Enabled = False
        End If
    End Sub

    Private Sub btnGetModulatorSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetModulatorSettings.Click
        ' Reading the modulator needs one player, so this button is disabled in multi mode and
        ' always uses the combobox selection.
        EnableActions(False)
        Dim tl As TNETLoader = Main.TNETLoader
        tl.SetTLEventHandler(AddressOf Me.ExtStatusTLEvent)
        Dim pi As PlayerItem = CType(cbPlayer.SelectedItem, PlayerItem)
        Dim ag As New TNETLoader.args_get_modulator
        ag.player = pi.PlayerObject
        ' The reply arrives as an ET_get_modulator event, which ExtStatusTLEvent passes to
        ' SetCurrentModulator.
        tl.PerformAction(TNETLoader.Commands.get_modulator, ag)
    End Sub

    Public Sub SetCurrentModulator(ByVal ed As TNETLoader.ed_get_modulator)
        ' Both the textbox and the player's cache are updated, so switching players and back still
        ' shows this value, including any "Not present" text that disables the modulator group.
        tbCurrentModulator.Text = ed.modulatorSettings
        Dim pi As PlayerItem = CType(cbPlayer.SelectedItem, PlayerItem)
        pi.CurrentModulator = ed.modulatorSettings
    End Sub

    Private Sub btnApplyModulator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyModulator.Click
        EnableActions(False)
        Dim tl As TNETLoader = Main.TNETLoader
        tl.SetTLEventHandler(AddressOf Me.ExtStatusTLEvent)
        Dim pi As PlayerItem = CType(cbPlayer.SelectedItem, PlayerItem)
        Dim am As New TNETLoader.args_set_modulator
        Dim players As New List(Of PlayerObj)
        If m_bMultiMode Then
            players.AddRange(m_players)
        Else
            players.Add(pi.PlayerObject)
        End If
        am.players = players
        ' For the disabled choice no channel is set; only the RF choice sends the channel picked
        ' in cbModulatorChannel.
        If rbModulatorDisabled.Checked Then
            am.bModulatorEnable = False
        ElseIf rbModulatorRF.Checked Then
            am.bModulatorEnable = True 'composite and svideo compatible
            Dim atscChannel As Integer = CInt(cbModulatorChannel.SelectedItem)
            am.modulatorChannel = atscChannel
        End If
        ' As with the resolution, the controls stay locked until the loader reports
        ' ETOperationComplete.
        tl.PerformAction(TNETLoader.Commands.set_modulator, am)
    End Sub

    Private Sub rbModulatorRF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbModulatorRF.CheckedChanged
        ' Keeps the channel picker in step with the RF choice when the user changes radio buttons.
        If rbModulatorRF.Checked Then
            cbModulatorChannel.Enabled = True
            lblChannel.Enabled = True
        Else
            cbModulatorChannel.Enabled = False
            lblChannel.Enabled = False
        End If
    End Sub
End Class
