' Reads and sets the video output resolution of one player, or of a preset group of players,
' through the shared TNETLoader, and logs progress in a text box. The caller picks the mode before
' showing the form, with PresetSinglePlayer or PresetMultiPlayer; Load then runs Initialize, which
' fills the player combo (single mode only) and the resolution list. Apply builds a ResolutionData
' and hands it to PerformAction, whose events come back through ExtStatusTLEvent. Get Current
' issues an SNMP get whose reply arrives in GetSNMPResult. While either request is in flight,
' EnableActions locks the controls and clears mAllowClose, so FormClosing refuses to close until
' the controls are re-enabled.
Imports CodeProject.Dialog

Public Class DialogTNET300Configure

    ''' <summary>
    ''' Gate read by FormClosing: False cancels any close. Initialize sets it True, and afterwards
    ''' it mirrors the flag last passed to EnableActions.
    ''' </summary>
    Private mAllowClose As Boolean = False

    ''' <summary>
    ''' Only used in single mode. Initialize reads its Length, so it must be set through
    ''' PresetSinglePlayer before the form loads in that mode.
    ''' </summary>
    Private m_SelectedPlayerIP As String

    ''' <summary>
    ''' Only used in multi mode. The caller's list reference is kept, and Apply copies its contents
    ''' into the request at click time.
    ''' </summary>
    Private m_players As List(Of PlayerObj)
    ''' <summary>
    ''' Keeps cbResolution from being filled a second time if Initialize runs again on this
    ''' instance, since that list is never cleared.
    ''' </summary>
    Private bResolutionsInitialized As Boolean = False
    ''' <summary>
    ''' Set by whichever Preset method was called last. It decides whether Initialize fills cbPlayer
    ''' and whether Apply targets m_players or the selected player.
    ''' </summary>
    Private m_bMultiMode As Boolean

    ''' <summary>
    ''' Pairs the numeric resolution code sent to and read from the player with its display label.
    ''' ToString returns the label, so the combo box shows Name while code lookups use Value.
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
                Return (mName)
            End Get

            Set(ByVal value As String)
                mName = value
            End Set
        End Property

        Public Property Value() As Integer
            Get
                Return (mValue)
            End Get

            Set(ByVal value As Integer)
                mValue = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' Combo box entry for one player, holding the last known resolution text so it can be restored
    ''' when the user switches back to this player. "?" means unknown.
    ''' </summary>
    Private Class PlayerItem
        Private m_po As PlayerObj
        Private mCurrentRes As String

        Public Sub New(ByVal po As PlayerObj)
            m_po = po
            mCurrentRes = "?"
        End Sub

        Public Property PlayerObject() As PlayerObj
            Get
                Return (m_po)
            End Get
            Set(ByVal value As PlayerObj)
                m_po = value
            End Set
        End Property

        Public Property CurrentRes() As String
            Get
                Return (mCurrentRes)
            End Get
            Set(ByVal value As String)
                mCurrentRes = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return m_po.PlayerName & ", " & m_po.IPAddress
        End Function

    End Class

    'delegates for cross-threaded uses due to snmp processing.
    Private Delegate Sub SetCurrentResDelegate(ByVal res As Integer)
    Private Delegate Sub EnableActionsDelegate(ByVal enable As Boolean)
    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    Private Delegate Sub SetSNMPResultDelegate(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
    ''' <summary>
    ''' Same signature as SetSNMPResultDelegate. Each delegate is only used by its own method to
    ''' re-invoke itself on the UI thread.
    ''' </summary>
    Private Delegate Sub GetSNMPResultDelegate(ByVal SNMPError As Boolean, ByVal SNMPResult As String)

    ''' <summary>
    ''' Selects single mode; the IP chooses which player is preselected when the form loads.
    ''' </summary>
    Public Sub PresetSinglePlayer(ByVal selectedPlayerIP As String)
        m_SelectedPlayerIP = selectedPlayerIP
        m_bMultiMode = False
    End Sub

    ''' <summary>
    ''' Selects multi mode: Apply sends the resolution to every player in this list and the player
    ''' combo is disabled.
    ''' </summary>
    Public Sub PresetMultiPlayer(ByVal players As List(Of PlayerObj))
        m_players = players
        m_bMultiMode = True
    End Sub

    Private Sub Initialize()
        ' Cleared first so a repeated Initialize does not duplicate players.
        cbPlayer.Items.Clear()
        mAllowClose = True

        If Not m_bMultiMode Then
            Dim v As PlayerDataObj
            v = PlayerDataObj.Instance
            ' Single mode offers every player known to the PlayerDataObj singleton, not just the
            ' preset one.
            Dim players As List(Of PlayerObj) = v.GetPlayerObjList()
            For Each po As PlayerObj In players
                cbPlayer.Items.Add(New PlayerItem(po))
            Next

            'if nothing's selected in the cb, select the first one
            If cbPlayer.Text = Nothing And cbPlayer.Items.Count Then
                cbPlayer.SelectedIndex = 0
            End If

            'see if anything's preset in m_selectedIP
            If m_SelectedPlayerIP.Length Then

                ' First item whose IP matches wins. If none matches, the earlier selection of the
                ' first item stays.
                For Each pi As PlayerItem In cbPlayer.Items
                    If pi.PlayerObject.IPAddress = m_SelectedPlayerIP Then
                        cbPlayer.SelectedItem = pi
                        Exit For
                    End If
                Next
            End If
        Else
            'no single player to choose, so the combo box is disabled
            cbPlayer.Text = "<selected players>"
            ' In multi mode cbPlayer has no items, so SelectedItem is Nothing. Get Current is
            ' disabled because it needs one player.
            cbPlayer.Enabled = False
            btnGetCurrent.Enabled = False
            Label2.Enabled = False
        End If


        ' Same rule as rbCustom_CheckedChanged: the list is only usable when the custom option is
        ' checked.
        If rbCustom.Checked Then
            cbResolution.Enabled = True
        Else
            cbResolution.Enabled = False
        End If

        'have to do resolutions here because we can change them in this dialog,
        'so the global static list isn't updated automatically
        If Not bResolutionsInitialized Then


            ' Values run 0 to 68 in the order added, so an item's index equals its code. The
            ' preset buttons in Apply rely on codes 8, 9 and 10 meaning the same labels as here.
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

            'md300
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

        'set the Resolution list to a valid default
        cbResolution.SelectedIndex = 8
        ' The default selected just above is index 8, which holds code 8, "HDMI (1080p60)",
        ' because positions equal codes.
        cbResolution.Text = ""
        btnApply.Enabled = True

        ' The message log starts empty each time the form initializes.
        tbMessages.Clear()
    End Sub

    ''' <summary>
    ''' Re-invokes itself on the UI thread when called from a worker. On error it marks the selected
    ''' player's resolution as unknown and shows a message box. On success it takes the resolution
    ''' currently selected in cbResolution as the one now applied.
    ''' </summary>
    Private Sub SetSNMPResult(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
        'thread-safe usage per MSDN Cross-threading (help)

        If Me.InvokeRequired Then
            Me.Invoke(New SetSNMPResultDelegate(AddressOf SetSNMPResult), SNMPError, SNMPResult)
        Else
            EnableActions(True)
            ' Needs a selected player, because CurrentRes is written on both branches.
            Dim pi As PlayerItem = cbPlayer.SelectedItem
            If SNMPError Then
                txtCurrentRes.Text = "?"
                pi.CurrentRes = "?"
                MsgBox.Show(Me, "Failed to set resolution!", "Player Configure", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Dim ri As ResItem = cbResolution.SelectedItem
                txtCurrentRes.Text = ri.Name
                pi.CurrentRes = ri.Name
            End If
        End If
    End Sub

    ''' <summary>
    ''' Callback passed to SNMPGetCommand in btnGetCurrent_Click. It re-enables the controls and
    ''' shows the code read back, marshalled to the UI thread like the other handlers.
    ''' </summary>
    Private Sub GetSNMPResult(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
        'thread-safe usage per MSDN Cross-threading (help)
        If Me.InvokeRequired Then
            Me.Invoke(New GetSNMPResultDelegate(AddressOf GetSNMPResult), SNMPError, SNMPResult)
        Else
            EnableActions(True)
            Dim pi As PlayerItem = cbPlayer.SelectedItem
            If SNMPError Then
                txtCurrentRes.Text = "?"
                pi.CurrentRes = "?"
                AddMessage("ERROR: Unable to read resolution!")
            Else
                ' Implicit String to Integer conversion: "8" becomes 8, and GetResolutionText then
                ' gives "HDMI (1080p60)". Non-numeric text throws InvalidCastException here.
                Dim res As Integer = SNMPResult
                txtCurrentRes.Text = GetResolutionText(res)
                AddMessage("Get resolution successful")
                ' Cached on the item so cbPlayer_SelectedIndexChanged can show it again later.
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
        ' Locks the UI and blocks closing until ExtStatusTLEvent reports ETOperationComplete.
        EnableActions(False)

        Dim tl As TNETLoader = Main.TNETLoader
        ' Routes the loader's status events for this operation to this dialog.
        tl.SetTLEventHandler(AddressOf ExtStatusTLEvent)

        'get new resolution code
        Dim ri As ResItem = Nothing

        ' One of the four radio buttons must be checked, otherwise ri stays Nothing when ri.Value
        ' is read below. The three presets use the same codes and labels as list entries 8, 9 and
        ' 10.
        If rbCustom.Checked Then
            ri = cbResolution.SelectedItem
        ElseIf rb1080p.Checked Then
            ri = New ResItem(8, "HDMI (1080p60)")
        ElseIf rb1080i.Checked Then
            ri = New ResItem(9, "HDMI (1080i60)")
        ElseIf rb720p.Checked Then
            ri = New ResItem(10, "HDMI (720p60)")
        End If

        'get new player obj
        Dim pi As PlayerItem = cbPlayer.SelectedItem


        Dim resData As New TNETLoader.ResolutionData
        resData.NewResolution = ri.Value

        ' Multi mode sends to every preset player; single mode sends only to the player selected
        ' in the combo.
        Dim players As New List(Of PlayerObj)
        If m_bMultiMode Then
            players.AddRange(m_players)
        Else
            players.Add(pi.PlayerObject)
        End If
        resData.players = players
        resData.bReboot = False
        ' Starts the operation and returns. Per-player results arrive as ETResolutionSet events,
        ' and completion arrives as ETOperationComplete.
        tl.PerformAction("SET_RESOLUTION", resData)
    End Sub

    Private Sub DialogTNET300Configure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialize()
    End Sub

    Private Sub btnGetCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetCurrent.Click
        ' With nothing selected the click does nothing, so no request is left pending with the
        ' controls locked.
        If cbPlayer.SelectedIndex >= 0 Then
            'do SNMP to get Resolution code
            EnableActions(False)
            Dim tl As TNETLoader = Main.TNETLoader
            Dim pi As PlayerItem = cbPlayer.SelectedItem
            ' Port 161 is the standard SNMP agent port. The reply, or an error flag, is delivered
            ' to GetSNMPResult.
            tl.SNMPGetCommand(pi.PlayerObject.IPAddress, 161, "enterprises.technovare.tsiHD.monitor.videoDisplayResolution.0", AddressOf GetSNMPResult)
            AddMessage("Getting resolution for " & pi.PlayerObject.PlayerName & "(" & pi.PlayerObject.IPAddress & ") ...")
        End If

    End Sub

    ''' <summary>
    ''' Linear scan of cbResolution. The code arrives as a String and is compared numerically
    ''' against each Value. An unknown code gives "?".
    ''' </summary>
    Private Function GetResolutionText(ByVal code As String) As String

        For Each ri As ResItem In cbResolution.Items
            If ri.Value = code Then
                Return ri.Name
            End If
        Next
        Return "?"
    End Function

    Private Sub cbPlayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPlayer.SelectedIndexChanged
        ' Restores the text cached for this player instead of querying it again.
        Dim pi As PlayerItem = cbPlayer.SelectedItem
        txtCurrentRes.Text = pi.CurrentRes

    End Sub

    ''' <summary>
    ''' Central busy/idle switch, safe to call from any thread. It always keeps cbResolution tied to
    ''' rbCustom, and always keeps the player controls disabled in multi mode.
    ''' </summary>
    Private Sub EnableActions(ByVal enable As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(New EnableActionsDelegate(AddressOf EnableActions), enable)
        Else
            If rbCustom.Checked Then
                cbResolution.Enabled = enable
            Else
                cbResolution.Enabled = False

            End If

            ' Apply stays disabled with no resolution selected, even when enabling.
            If IsNothing(cbResolution.SelectedItem) Then
                btnApply.Enabled = False
            Else
                btnApply.Enabled = enable
            End If

            btnCancel.Enabled = enable
            If m_bMultiMode Then
                cbPlayer.Enabled = False
                btnGetCurrent.Enabled = False
            Else
                btnGetCurrent.Enabled = enable
                cbPlayer.Enabled = enable
            End If

            ' While disabled, FormClosing cancels every close attempt, including the window's own
            ' close box.
            mAllowClose = enable


            If Not enable Then
                ' The wait cursor is the only busy indicator apart from the log.
                Cursor = Cursors.WaitCursor
            Else
                Cursor = Cursors.Default
            End If
        End If
    End Sub

    Private Sub cbResolution_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbResolution.SelectedIndexChanged
        ' Any new list selection makes Apply available again.
        btnApply.Enabled = True

    End Sub

    ''' <summary>
    ''' Appends one line to the log, marshalled to the UI thread when needed.
    ''' </summary>
    Public Sub AddMessage(ByVal msg As String)
        If Me.InvokeRequired Then
            Me.Invoke(New AddMessageDelegate(AddressOf AddMessage), msg)
        Else
            'don't let listbox grow unbounded
            If tbMessages.Lines.Length > 100 Then
                'make new array without the first 10 lines
                Dim newlines As New List(Of String)
                For i As Integer = 0 To tbMessages.Lines.Length - 1 - 10
                    newlines.Add(tbMessages.Lines(i + 10))
                Next
                tbMessages.ResetText()
                tbMessages.Lines = newlines.ToArray
                tbMessages.AppendText(msg + vbCrLf)
            Else
                tbMessages.AppendText(msg + vbCrLf)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Called from ExtStatusTLEvent for each ETResolutionSet. In multi mode it shows the last code
    ''' reported.
    ''' </summary>
    Public Sub SetCurrentRes(ByVal res As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New SetCurrentResDelegate(AddressOf SetCurrentRes), res)
        Else
            txtCurrentRes.Text = GetResolutionText(res)

            'set the res member variable of PlayerItem so that it is maintained when switching between multiple players
            Dim pi As PlayerItem = cbPlayer.SelectedItem
            ' In multi mode the combo has no items, so there is no PlayerItem to update.
            If pi IsNot Nothing Then
                pi.CurrentRes = txtCurrentRes.Text
            End If
        End If
    End Sub


    Private Sub DialogTNET300Configure_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'need to set the focus so that the question in the next dialog doesn't
        'grab it
        btnCancel.Focus()
    End Sub

    Private Sub DialogTNET300Configure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click
        'need to set the focus so that the question in the next dialog doesn't
        'grab it
        btnCancel.Focus()
    End Sub

    ''' <summary>
    ''' Dispatches loader events. Completion logs the message and unlocks the dialog, a
    ''' resolution-set event updates the displayed resolution, and every other event is only logged.
    ''' </summary>
    Private Sub ExtStatusTLEvent(ByVal eo As TNETLoader.TLEventObj)
        If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then
            AddMessage(eo.Message)
            EnableActions(True)

        ElseIf eo.EventType = TNETLoader.TLEventType.ETResolutionSet Then
            ' For this event type, EventTypeData carries the ResolutionData with the code that was
            ' applied.
            Dim rd As TNETLoader.ResolutionData = eo.EventTypeData
            SetCurrentRes(rd.NewResolution)
        Else
            AddMessage(eo.Message)
        End If
    End Sub

    Private Sub DialogTNET300Configure_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Blocks closing while an operation is running, so the callbacks never update a closed
        ' form.
        If Not mAllowClose Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps the list enabled only when the custom option is checked.
    ''' </summary>
    Private Sub rbCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCustom.CheckedChanged
        If rbCustom.Checked Then
            cbResolution.Enabled = True
        Else
            cbResolution.Enabled = False

        End If
    End Sub
End Class
