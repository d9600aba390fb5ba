' Builds a modal dialog that reads and changes a few settings on a selected player over SNMP, with
' its rows laid out in code. The constructor creates three group boxes of label, text box and
' button rows. It records each row as a BControl in mBCList and ties each button to its row
' through Tag. A click in ControlButtonClick turns the row into get or set arguments and sends
' them through DoPlayerMP400ACommand, which marks the dialog busy; the commander's callback
' reaches CB_run_download, CommandStatus moves it to the UI thread, and DoCommandStatus passes
' completed gets to ActivePlayerSNMPGetResultHandler, which fills the matching getter row. Callers
' open the single shared instance through ShowBasicControlDialog.
Imports CodeProject.Dialog 
Imports MP400ACommander = PlayerMP400Av2.MP400ACommander
Imports MP400AStatus = PlayerMP400Av2.MP400AStatus
Imports StateItem = QuickSignPro.MP400AState.StateItem  
Imports CCMServerLib 

Public Class DialogBasicControls

    ''' <summary>
    ''' Row kinds. SetBusyStateItems, PlayerUpdate, ControlButtonClick and the result handler each
    ''' switch on this value to know which of a BControl's fields are filled.
    ''' </summary>
    Enum BControlType
        normal_getter = 0
        normal_setter = 1
        fixed_selection_setter = 2
        group_getter_main = 3
        group_getter_sub = 4
    End Enum

    ''' <summary>
    ''' Per-command context passed to the commander as user data and handed back in the status
    ''' object. DoCommandStatus uses it to recover the arguments, and from them the SNMP OID, of the
    ''' command that finished.
    ''' </summary>
    Private Class MP400AUserData
        Public IPAddress As String
        Public Port As Integer
        Public PlayerID As String
        Public args As Object
        Public Sub New(ByVal PlayerID As String, ByVal IPAddress As String, ByVal Port As Integer, ByVal cmdArgs As Object)
            Me.PlayerID = PlayerID
            Me.IPAddress = IPAddress
            Me.Port = Port
            Me.args = cmdArgs
        End Sub
    End Class

    ''' <summary>
    ''' One dialog instance is created with the class's shared fields and reused by every
    ''' ShowBasicControlDialog call. Its rows, combo contents and selected player therefore carry
    ''' over between showings.
    ''' </summary>
    Private Shared DLG As New DialogBasicControls()

    ''' <summary>
    ''' Sets OK as the result that ShowBasicControlDialog returns. OK_Button is disabled while a
    ''' command is busy.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Sets Cancel as the dialog result before closing. FormClosing can still veto the close while
    ''' a command is running.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Layout constants in pixels. Each row takes HEIGHT_PER_CONTROL_ROW inside a group box,
    ''' starting GROUPBOX_TOP_PADDING below its top edge; controls are centred vertically in their
    ''' row and placed left to right with TEXT_BUTTON_PADDING gaps.
    ''' </summary>
    Private Const GROUPBOX_X_OFFSET As Integer = 2
    Private Const GROUPBOX_WIDTH As Integer = 530
    Private Const HEIGHT_PER_CONTROL_ROW As Integer = 30

    Private Const PLAYER_CONTROL_X_OFFSET As Integer = 8

    Private Const TEXTBOX_WIDTH As Integer = 300
    Private Const LABEL_WIDTH As Integer = 130
    Private Const GET_SET_BUTTON_WIDTH As Integer = 50
    Private Const GET_ALL_BUTTON_WIDTH As Integer = 80


    Private Const TEXT_BUTTON_PADDING As Integer = 10

    Private Const GROUPBOX_TOP_PADDING As Integer = 14
    Private Const GROUPBOX_BOTTOM_PADDING As Integer = 6

    Private Const GROUPBOX_MARGIN As Integer = 10


    Private Const PLAYER_CONTROL_PADDING As Integer = 8
    Private Const LABEL_PADDING As Integer = 10


    ''' <summary>
    ''' Height is rows times 30, plus 14 top and 6 bottom padding; for example, 2 rows give 60 + 20
    ''' = 80 pixels. The caller must pass the same row count it then fills, or rows fall outside the
    ''' box.
    ''' </summary>
    Private Function CreateGroupBox(ByVal ypos As Integer, ByVal text As String, ByVal controlRowCount As Integer) As GroupBox
        Dim gb As New GroupBox()
        gb.Dock = DockStyle.None
        gb.Size = New Size(GROUPBOX_WIDTH, controlRowCount * HEIGHT_PER_CONTROL_ROW + GROUPBOX_TOP_PADDING + GROUPBOX_BOTTOM_PADDING)
        gb.Text = text
        gb.Location = New Point(GROUPBOX_X_OFFSET, ypos)
        Return gb
    End Function

    ''' <summary>
    ''' Adds one read-only row (label, read-only text box, Get button) at row index rowCount and
    ''' returns its descriptor; the caller must add it to mBCList so the result handler can find it
    ''' by snmpCommand. The label sits at x=10 and is 130 wide, so advance becomes 140. The text box
    ''' then starts at 150 and is 300 wide, and the button lands at 10 + 440 + 10 = 460.
    ''' </summary>
    Private Function CreateBasicGetter(ByVal label As String, ByVal gb As GroupBox, ByVal rowCount As Integer, ByVal snmpCommand As String) As BControl
        Dim lbl As New Label
        Dim tb As New TextBox
        Dim btn As New Button()
        Dim advance As Integer = 0
        Dim y As Integer = 0
        lbl.Text = label
        lbl.Size = New Size(LABEL_WIDTH, lbl.Height)
        y = GROUPBOX_TOP_PADDING
        y += rowCount * HEIGHT_PER_CONTROL_ROW
        ' The centring offset uses "/", which yields a Double. Assigning it to the Integer rounds
        ' to the nearest even number, so a control 23 high gives (30 - 23) / 2 = 3.5, rounded to
        ' 4. In row 1 that control's top is 14 + 30 + 4 = 48.
        y += (HEIGHT_PER_CONTROL_ROW - lbl.Height) / 2
        lbl.Location = New Point(TEXT_BUTTON_PADDING, y)
        lbl.TextAlign = ContentAlignment.MiddleRight
        advance += lbl.Width + TEXT_BUTTON_PADDING

        tb.ReadOnly = True
        tb.Size = New Size(TEXTBOX_WIDTH, tb.Height)
        y = GROUPBOX_TOP_PADDING
        y += rowCount * HEIGHT_PER_CONTROL_ROW
        y += (HEIGHT_PER_CONTROL_ROW - tb.Height) / 2
        tb.Location = New Point(TEXT_BUTTON_PADDING + advance, y)

        btn.Text = "Get"
        btn.Size = New Size(GET_SET_BUTTON_WIDTH, btn.Height)
        advance += tb.Width
        y = GROUPBOX_TOP_PADDING
        y += rowCount * HEIGHT_PER_CONTROL_ROW
        y += (HEIGHT_PER_CONTROL_ROW - btn.Height) / 2
        btn.Location = New Point(TEXT_BUTTON_PADDING + advance + TEXT_BUTTON_PADDING, y)

        gb.Controls.Add(lbl)
        gb.Controls.Add(tb)
        gb.Controls.Add(btn)

        ' The returned descriptor is the only link between the button and its OID.
        ' ControlButtonClick reads it back from btn.Tag, so Tag must not be reused for anything
        ' else.
        Dim bc As New BControl()
        bc.Name = label
        bc.type = BControlType.normal_getter
        bc.TB = tb
        bc.btn = btn
        bc.labeltext = label
        bc.snmpCommand = snmpCommand
        btn.Tag = bc

        AddHandler btn.Click, AddressOf ControlButtonClick

        Return bc
    End Function


    ''' <summary>
    ''' Uses the same row geometry as CreateBasicGetter, but the text box is editable, the button
    ''' says Set, and an initially empty status label LBL2 follows the button. Padding is added to
    ''' advance before the button is placed, so the button again lands at x=460 and the status label
    ''' at 10 + 510 = 520.
    ''' </summary>
    Private Function CreateBasicSetter(ByVal label As String, ByVal gb As GroupBox, ByVal rowCount As Integer, ByVal snmpCommand As String) As BControl
        Dim lbl As New Label
        Dim tb As New TextBox
        Dim btn As New Button()
        Dim lbl2 As New Label()
        Dim advance As Integer = 0
        Dim y As Integer = 0
        Dim CYoffset As Integer = 0
        lbl.Text = label
        lbl.Size = New Size(LABEL_WIDTH, lbl.Height)
        CYoffset = GROUPBOX_TOP_PADDING
        CYoffset += rowCount * HEIGHT_PER_CONTROL_ROW
        y = CYoffset
        y += (HEIGHT_PER_CONTROL_ROW - lbl.Height) / 2
        lbl.Location = New Point(TEXT_BUTTON_PADDING, y)
        lbl.TextAlign = ContentAlignment.MiddleRight
        advance += lbl.Width + TEXT_BUTTON_PADDING

        tb.Size = New Size(TEXTBOX_WIDTH, tb.Height)
        ' CYoffset holds the row's top (14 + row * 30) once, so each control adds only its own
        ' centring offset to it.
        y = CYoffset + (HEIGHT_PER_CONTROL_ROW - tb.Height) / 2
        tb.Location = New Point(TEXT_BUTTON_PADDING + advance, y)

        btn.Text = "Set"
        btn.Size = New Size(GET_SET_BUTTON_WIDTH, btn.Height)
        advance += tb.Width + TEXT_BUTTON_PADDING
        y = CYoffset + (HEIGHT_PER_CONTROL_ROW - btn.Height) / 2
        btn.Location = New Point(TEXT_BUTTON_PADDING + advance, y)

        advance += btn.Width + TEXT_BUTTON_PADDING
        lbl2.Text = ""
        lbl2.Size = New Size(LABEL_WIDTH, lbl2.Height)
        y = CYoffset + (HEIGHT_PER_CONTROL_ROW - lbl.Height) / 2
        lbl2.Location = New Point(TEXT_BUTTON_PADDING + advance, y)

        gb.Controls.Add(lbl)
        gb.Controls.Add(tb)
        gb.Controls.Add(btn)
        gb.Controls.Add(lbl2)

        Dim bc As New BControl()
        bc.Name = label
        bc.type = BControlType.normal_setter
        bc.TB = tb
        bc.btn = btn
        bc.labeltext = label
        bc.snmpCommand = snmpCommand
        bc.LBL2 = lbl2
        btn.Tag = bc

        AddHandler btn.Click, AddressOf ControlButtonClick

        Return bc
    End Function

    ''' <summary>
    ''' Like CreateBasicSetter, but a drop-down-only ComboBox replaces the text box. TB therefore
    ''' stays Nothing, and ControlButtonClick must read the value from CB. The caller fills the
    ''' combo items after this returns.
    ''' </summary>
    Private Function CreateFixSelectionSetter(ByVal label As String, ByVal gb As GroupBox, ByVal rowCount As Integer, ByVal snmpCommand As String) As BControl
        Dim lbl As New Label
        Dim cb As New ComboBox
        Dim btn As New Button()
        Dim lbl2 As New Label()
        Dim advance As Integer = 0
        Dim y As Integer = 0
        Dim CYoffset As Integer = 0

        CYoffset = GROUPBOX_TOP_PADDING
        CYoffset += rowCount * HEIGHT_PER_CONTROL_ROW

        lbl.Text = label
        lbl.Size = New Size(LABEL_WIDTH, lbl.Height)
        y = CYoffset + (HEIGHT_PER_CONTROL_ROW - lbl.Height) / 2
        lbl.Location = New Point(TEXT_BUTTON_PADDING, y)
        lbl.TextAlign = ContentAlignment.MiddleRight
        advance += lbl.Width + TEXT_BUTTON_PADDING

        cb.Size = New Size(TEXTBOX_WIDTH, cb.Height)
        y = CYoffset + (HEIGHT_PER_CONTROL_ROW - cb.Height) / 2
        cb.Location = New Point(TEXT_BUTTON_PADDING + advance, y)
        ' DropDownList blocks free text, so the value sent is always one of the items the
        ' constructor added.
        cb.DropDownStyle = ComboBoxStyle.DropDownList

        btn.Text = "Set"
        btn.Size = New Size(GET_SET_BUTTON_WIDTH, btn.Height)
        advance += cb.Width
        y = CYoffset + (HEIGHT_PER_CONTROL_ROW - btn.Height) / 2
        btn.Location = New Point(TEXT_BUTTON_PADDING + advance + TEXT_BUTTON_PADDING, y)

        advance += btn.Width + TEXT_BUTTON_PADDING
        lbl2.Text = ""
        lbl2.Size = New Size(LABEL_WIDTH, lbl2.Height)
        y = CYoffset + (HEIGHT_PER_CONTROL_ROW - lbl.Height) / 2
        lbl2.Location = New Point(TEXT_BUTTON_PADDING + advance, y)


        gb.Controls.Add(lbl)
        gb.Controls.Add(cb)
        gb.Controls.Add(btn)
        gb.Controls.Add(lbl2)

        Dim bc As New BControl()
        bc.Name = label
        bc.type = BControlType.fixed_selection_setter
        bc.TB = Nothing
        bc.btn = btn
        bc.labeltext = label
        bc.CB = cb
        bc.snmpCommand = snmpCommand
        bc.LBL2 = lbl2
        btn.Tag = bc

        AddHandler btn.Click, AddressOf ControlButtonClick
        Return bc
    End Function


    ''' <summary>
    ''' Builds consecutive rows starting at startRowCount, one per label string, with a single Get
    ''' All button on the first row only. The first descriptor is group_getter_main and owns the
    ''' button; every later one is group_getter_sub with btn set to Nothing. An empty array adds
    ''' nothing and returns an empty list. The label advance here has no padding, so text boxes
    ''' start at x=140 and the button at 10 + 430 + 10 = 450.
    ''' </summary>
    Private Function CreateMultiItemGetter(ByVal label() As String, ByVal gb As GroupBox, ByVal startRowCount As Integer) As List(Of BControl)
        Dim lbl As Label
        Dim tb As TextBox
        Dim btn As Button
        Dim advance As Integer = 0
        Dim y As Integer = 0
        Dim CYoffset As Integer = 0
        Dim firstItem As Boolean = True
        Dim z As Integer = 0

        Dim bcList As New List(Of BControl)

        For Each li As String In label
            advance = 0
            ' CYoffset is used here as a running row counter, so z walks startRowCount,
            ' startRowCount + 1, and so on.
            z = startRowCount + CYoffset
            CYoffset += 1
            lbl = New Label
            lbl.Text = li
            lbl.Size = New Size(LABEL_WIDTH, lbl.Height)
            y = GROUPBOX_TOP_PADDING
            y += z * HEIGHT_PER_CONTROL_ROW
            y += (HEIGHT_PER_CONTROL_ROW - lbl.Height) / 2
            lbl.Location = New Point(TEXT_BUTTON_PADDING, y)
            advance += lbl.Width
            tb = New TextBox
            tb.ReadOnly = True
            tb.Size = New Size(TEXTBOX_WIDTH, tb.Height)
            y = GROUPBOX_TOP_PADDING
            y += z * HEIGHT_PER_CONTROL_ROW
            y += (HEIGHT_PER_CONTROL_ROW - tb.Height) / 2
            tb.Location = New Point(TEXT_BUTTON_PADDING + advance, y)
            gb.Controls.Add(lbl)
            gb.Controls.Add(tb)

            If firstItem Then
                btn = New Button()
                btn.Text = "Get All"
                btn.Size = New Size(GET_ALL_BUTTON_WIDTH, btn.Height)
                advance += tb.Width
                y = GROUPBOX_TOP_PADDING
                y += z * HEIGHT_PER_CONTROL_ROW
                y += (HEIGHT_PER_CONTROL_ROW - btn.Height) / 2
                btn.Location = New Point(TEXT_BUTTON_PADDING + advance + TEXT_BUTTON_PADDING, y)
                gb.Controls.Add(btn)
                firstItem = False
                Dim bc As New BControl()
                bc.Name = li
                bc.type = BControlType.group_getter_main
                bc.TB = tb
                bc.btn = btn
                bc.labeltext = li
                btn.Tag = bc
                AddHandler btn.Click, AddressOf ControlButtonClick
                bcList.Add(bc)
            Else
                Dim bc As New BControl()
                bc.Name = li
                bc.type = BControlType.group_getter_sub
                bc.TB = tb
                bc.btn = Nothing
                bc.labeltext = li
                bcList.Add(bc)
            End If
        Next
        Return bcList
    End Function

    ''' <summary>
    ''' Descriptor for one dialog row; which fields are set depends on type. Getters use TB and btn,
    ''' setters add LBL2, fixed-selection setters use CB instead of TB, and group sub rows have only
    ''' TB.
    ''' </summary>
    Private Class BControl
        Public Name As String
        Public type As BControlType
        Public TB As TextBox
        Public btn As Button
        Public labeltext As String
        Public snmpCommand As String
        Public CB As ComboBox
        Public LBL2 As Label
        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Holds every row descriptor the constructor creates. The busy toggle, the reset in
    ''' PlayerUpdate and the result lookup all iterate it.
    ''' </summary>
    Private mBCList As New List(Of BControl)


    ''' <summary>
    ''' Lays out three group boxes down Panel1, each 10 pixels below the one before, then fills the
    ''' two combo boxes. With Yoffset starting at 2, Monitor (2 rows, 80 high) sits at 2, Time (6
    ''' rows, 200 high) at 2 + 10 + 80 = 92, and Misc (3 rows, 110 high) at 92 + 10 + 200 = 302.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim Xoffset As Integer = GROUPBOX_X_OFFSET
        Dim Yoffset As Integer = Xoffset
        Dim gb As GroupBox
        Dim bc As BControl = Nothing
        Dim bcFixedDur As BControl = Nothing

        gb = CreateGroupBox(Yoffset, "Monitor", 2)
        ' Get and set rows for one setting share a single OID. The result handler updates only
        ' normal_getter rows, so a set row's contents are never replaced by a read.
        mBCList.Add(CreateBasicGetter("Resolution", gb, 0, "enterprises.technovare.tsiHD.monitor.videoDisplayResolution.0"))
        ' bc keeps this Resolution setter until the combo fill below, which uses bc.CB. Giving bc
        ' another row in between would fill the wrong control, or fail on a Nothing CB.
        bc = CreateFixSelectionSetter("Resolution", gb, 1, "enterprises.technovare.tsiHD.monitor.videoDisplayResolution.0")
        mBCList.Add(bc)
        Panel1.Controls.Add(gb)
        Yoffset += GROUPBOX_MARGIN + gb.Height

        gb = CreateGroupBox(Yoffset, "Time", 6)
        mBCList.Add(CreateBasicGetter("Time zone (UTC offset)", gb, 0, "enterprises.technovare.tsiHD.system.timeZone.0"))
        ' This setter's label text is also its Name. ControlButtonClick matches it
        ' case-sensitively against "Time zone (UTC Offset)" to choose an integer value type.
        bcFixedDur = CreateFixSelectionSetter("Time zone (UTC Offset)", gb, 1, "enterprises.technovare.tsiHD.system.timeZone.0")
        mBCList.Add(bcFixedDur)
        mBCList.Add(CreateBasicGetter("Primary time server", gb, 2, "enterprises.technovare.tsiHD.system.priTimeServer.0"))
        mBCList.Add(CreateBasicSetter("Primary time server", gb, 3, "enterprises.technovare.tsiHD.system.priTimeServer.0"))
        mBCList.Add(CreateBasicGetter("Secondary time server", gb, 4, "enterprises.technovare.tsiHD.system.secTimeServer.0"))
        mBCList.Add(CreateBasicSetter("Secondary time server", gb, 5, "enterprises.technovare.tsiHD.system.secTimeServer.0"))
        Panel1.Controls.Add(gb)
        Yoffset += GROUPBOX_MARGIN + gb.Height

        gb = CreateGroupBox(Yoffset, "Misc", 3)
        mBCList.Add(CreateBasicGetter("Free space", gb, 0, "enterprises.technovare.tsiHD.media.freeSpace.0"))
        mBCList.Add(CreateBasicGetter("XAPP version", gb, 1, "enterprises.technovare.tsiHD.system.36.0"))
        mBCList.Add(CreateBasicGetter("MAC address", gb, 2, "enterprises.technovare.tsiHD.network.macAddress.0"))
        Panel1.Controls.Add(gb)
        Yoffset += GROUPBOX_MARGIN + gb.Height

        ' Maps each resolution code to display text. It feeds the setter's combo items, with the
        ' code kept in ResItem.Value, and it decodes numeric results read back for the Resolution
        ' getter. Keys must stay unique, since Dictionary.Add throws on a duplicate.
        mResolutionCR = New Dictionary(Of Integer, String)
        mResolutionCR.Add(0, "VESA (1600x1200x60)")
        mResolutionCR.Add(1, "RGB (1360x768x60)")
        mResolutionCR.Add(2, "RGB (1280x1024x60)")
        mResolutionCR.Add(3, "RGB (1280x768x60)")
        mResolutionCR.Add(4, "RGB (1024x768x60)")
        mResolutionCR.Add(5, "RGB (800x600x60)")
        mResolutionCR.Add(6, "RGB (1080i50)")
        mResolutionCR.Add(7, "HDMI (1080i50)")
        mResolutionCR.Add(8, "HDMI (1080p60)")
        mResolutionCR.Add(9, "HDMI (1080i60)")
        mResolutionCR.Add(10, "HDMI (720p60)")
        mResolutionCR.Add(11, "HDMI (480p60)")
        mResolutionCR.Add(12, "HDMI (480i60)")
        mResolutionCR.Add(13, "HDMI (720p50)")
        mResolutionCR.Add(14, "HDMI (576p50)")
        mResolutionCR.Add(15, "HDMI (640x480p59)")
        mResolutionCR.Add(16, "HDMI (640x480p60)")
        mResolutionCR.Add(17, "HDMI (480p59)")
        mResolutionCR.Add(18, "HDMI (720p59)")
        mResolutionCR.Add(19, "HDMI (1080i59)")
        mResolutionCR.Add(20, "HDMI_VESA (800x600x60)")
        mResolutionCR.Add(21, "HDMI_VESA (1024x768x60)")
        mResolutionCR.Add(22, "HDMI_VESA (1280x768x60)")
        mResolutionCR.Add(23, "HDMI_VESA (1280x1024x60)")
        mResolutionCR.Add(24, "HDMI_VESA (1360x768x60)")
        mResolutionCR.Add(25, "HDMI_VESA (1600x1200x60)")
        mResolutionCR.Add(26, "HDMI (2880x240p60)")
        mResolutionCR.Add(27, "HDMI (1440x480p59)")
        mResolutionCR.Add(28, "HDMI (1440x480p60)")
        mResolutionCR.Add(29, "HDMI (1080p59)")
        mResolutionCR.Add(30, "HDMI (720x288p50)")
        mResolutionCR.Add(31, "HDMI (2880x576i50)")
        mResolutionCR.Add(32, "HDMI (2880x288p50)")
        mResolutionCR.Add(33, "HDMI (1440x576i50)")
        mResolutionCR.Add(34, "HDMI (1080p50)")
        mResolutionCR.Add(35, "HDMI (1080p23)")
        mResolutionCR.Add(36, "HDMI (1080p24)")
        mResolutionCR.Add(37, "HDMI (1080p25)")
        mResolutionCR.Add(38, "HDMI (1080p29)")
        mResolutionCR.Add(39, "HDMI (1080p30)")
        mResolutionCR.Add(40, "HDMI (2880x480p59)")
        mResolutionCR.Add(41, "HDMI (2880x480p60)")
        mResolutionCR.Add(42, "HDMI (2880x576p50)")
        mResolutionCR.Add(43, "HDMI (1080i50_1250)")
        mResolutionCR.Add(44, "HDMI (1080i100)")
        mResolutionCR.Add(45, "HDMI (720p100)")
        mResolutionCR.Add(46, "HDMI (576p100)")
        mResolutionCR.Add(47, "HDMI (576i100)")
        mResolutionCR.Add(48, "HDMI (1080i119)")
        mResolutionCR.Add(49, "HDMI (1080i120)")
        mResolutionCR.Add(50, "Component (1080p60)")
        mResolutionCR.Add(51, "Component (1080i60)")
        mResolutionCR.Add(52, "Component (720p60)")
        mResolutionCR.Add(53, "Component (480p60)")
        mResolutionCR.Add(54, "Component (480i60)")
        mResolutionCR.Add(55, "Component (720p119)")
        mResolutionCR.Add(56, "Component (720p120)")
        mResolutionCR.Add(57, "Component (480i119)")
        mResolutionCR.Add(58, "Component (480i120)")
        mResolutionCR.Add(59, "Component (480p240)")
        mResolutionCR.Add(60, "Component (1080p50)")
        mResolutionCR.Add(61, "Component (1080i50)")
        mResolutionCR.Add(62, "Component (720p50)")
        mResolutionCR.Add(63, "Component (576p50)")
        mResolutionCR.Add(64, "Component (720x288p50)")
        mResolutionCR.Add(65, "Component (2880x576i50)")
        mResolutionCR.Add(66, "Component (2880x288p50)")
        mResolutionCR.Add(67, "Component (1440x576p50)")
        mResolutionCR.Add(68, "Composite")

        Dim i As Integer
        ' Items are added in the dictionary's enumeration order. Items(9), the tenth entry, is
        ' preselected, which needs at least ten entries.
        For Each i In mResolutionCR.Keys
            bc.CB.Items.Add(New ResItem(i, mResolutionCR(i)))
        Next
        bc.CB.SelectedItem = bc.CB.Items(9)


        ' A Do...Loop While tests after the body, so this adds the 25 strings "-12" through "12".
        ' Items(0), which is "-12", is then preselected.
        i = -12
        Do
            bcFixedDur.CB.Items.Add(i.ToString)
            i += 1
        Loop While i <= 12
        bcFixedDur.CB.SelectedItem = bcFixedDur.CB.Items(0)

    End Sub


    ''' <summary>
    ''' Combo item pairing a resolution code with its text. ToString returns the name, so the combo
    ''' shows text while ControlButtonClick reads Value as the code to send.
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
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property
        Public Property Value() As Integer
            Get
                Return mValue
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
    ''' Set by ShowBasicControlDialog before showing. An empty string keeps the default first-player
    ''' selection made in Initialize.
    ''' </summary>
    Private m_SelectedPlayerIP As String = ""
    Private m_players As List(Of PlayerObj)

    'this gets a player update - set controls to new state
    Private Sub PlayerUpdate(ByVal Enabled As Boolean, ByVal playerRow As System.Data.DataRow, ByVal state As StateItem)
        ' Clears every row's visible result: getter and group text boxes show "?", and setter
        ' status labels go blank.
        Dim bc As BControl
        For Each bc In mBCList
            Select Case bc.type
                Case BControlType.normal_getter, BControlType.group_getter_main, BControlType.group_getter_sub
                    bc.TB.Text = "?"
                Case BControlType.normal_setter, BControlType.fixed_selection_setter
                    bc.LBL2.Text = ""
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Enables or disables every row button, the OK button and closing as one unit. Passing True
    ''' blocks new commands, and FormClosing cancels until a later call passes False.
    ''' group_getter_sub has no case because its btn is Nothing.
    ''' </summary>
    Private Sub SetBusyStateItems(ByVal isBusy As Boolean)
        Dim bc As BControl
        For Each bc In mBCList
            Select Case bc.type
                Case BControlType.normal_getter, BControlType.normal_setter, BControlType.fixed_selection_setter
                    bc.btn.Enabled = Not isBusy
                Case BControlType.group_getter_main
                    bc.btn.Enabled = Not isBusy

            End Select
        Next
        OK_Button.Enabled = Not isBusy
        mAllowClose = Not isBusy
    End Sub



    ''' <summary>
    ''' Forwards an outside busy notification to the same toggle used around commands.
    ''' </summary>
    Private Sub ActivePlayerBusyStateChangeHandler(ByVal isBusy As Boolean)
        SetBusyStateItems(isBusy)
    End Sub

    Private Sub btnUpdateStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub btnReboot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim a As New PlayerMP400Av2.MP400ACommander.args_run_snmp_set_command

        a.snmp_command = "enterprises.technovare.tsiHD.system.rebootSystem.0"
        a.value = 1
        a.valueType = PlayerMP400Av2.ISNMPCommander.Type.INTEGER32

    End Sub


    Private Sub btnStopPlay_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub btnStartPlay_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Gets the row descriptor from the clicked button's Tag and turns it into SNMP get or set
    ''' arguments for the selected player. Get rows send only the OID, and plain setters send the
    ''' text box as a STRING. Fixed-selection setters choose value, type and follow-up flags by row
    ''' Name.
    ''' </summary>
    Private Sub ControlButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim btn As Button = sender
        Dim bc As BControl = btn.Tag
        If bc.type = BControlType.normal_getter Then
            Dim a As New PlayerMP400Av2.MP400ACommander.args_run_snmp_get_command
            a.snmp_command = bc.snmpCommand
            DoPlayerMP400ACommand(GetSelectedPlayerIP, "run_snmp_get_command", a)
        ElseIf bc.type = BControlType.normal_setter Then
            Dim a As New PlayerMP400Av2.MP400ACommander.args_run_snmp_set_command
            a.snmp_command = bc.snmpCommand
            a.value = bc.TB.Text
            a.valueType = PlayerMP400Av2.ISNMPCommander.Type.STRING
            DoPlayerMP400ACommand(GetSelectedPlayerIP, "run_snmp_set_command", a)
        ElseIf bc.type = BControlType.fixed_selection_setter Then
            Dim a As New PlayerMP400Av2.MP400ACommander.args_run_snmp_set_command
            a.snmp_command = bc.snmpCommand
            Dim res As ResItem
            Select Case bc.Name
                Case "Resolution"
                    ' The selected item is a ResItem, so its integer code is sent as INTEGER32.
                    ' The flags doConfigSave and doReboot are both set True for this row.
                    res = bc.CB.SelectedItem
                    a.value = res.Value
                    a.doConfigSave = True
                    a.doReboot = True
                    a.valueType = PlayerMP400Av2.ISNMPCommander.Type.INTEGER32

                Case "Time zone (UTC Offset)"
                    ' The combo text, for example "-5", is passed as the value with type
                    ' INTEGER32, and doConfigSave is set True.
                    a.value = bc.CB.Text
                    a.doConfigSave = True
                    a.valueType = PlayerMP400Av2.ISNMPCommander.Type.INTEGER32

                Case Else
                    a.value = bc.TB.Text
                    a.doConfigSave = True

                    a.valueType = PlayerMP400Av2.ISNMPCommander.Type.STRING
            End Select

            DoPlayerMP400ACommand(GetSelectedPlayerIP, "run_snmp_set_command", a)
        End If

    End Sub

    ''' <summary>
    ''' Filled once in the constructor. It is read both when building the Resolution combo and when
    ''' decoding Resolution results.
    ''' </summary>
    Private mResolutionCR As Dictionary(Of Integer, String)


    'the snmpget from update thread returns with this routine
    'update a status item here if pending
    Public Sub ActivePlayerSNMPGetResultHandler(ByVal err As Boolean, ByVal snmpcommand As String, ByVal result As String)
        ' Matches the reply to rows by OID, and only among normal_getter rows; every such row with
        ' that OID is updated. The value is then formatted by the row's Name, which is its label
        ' text. A reply whose OID matches no getter changes nothing.
        Dim bc As BControl = Nothing
        If err = False Then

            For Each bc In mBCList
                If bc.type = BControlType.normal_getter Then
                    If bc.snmpCommand = snmpcommand Then
                        If bc.Name = "Free space" Then
                            ' The result is parsed as a whole number and multiplied by 1000 before
                            ' formatting, so "2048" becomes 2048000. Text that is not an integer
                            ' makes Convert.ToInt64 throw.
                            Dim free As Int64 = Convert.ToInt64(result)
                            free *= 1000
                            bc.TB.Text = Utilities.FormatBigNumber(free)
                        ElseIf bc.Name = "Firmware version" Then
                            ' Shows the number in uppercase hexadecimal; for example, "255" shows
                            ' as "FF".
                            Dim fver As Int32 = Convert.ToInt32(result)
                            Dim sver As String = fver.ToString("X")
                            bc.TB.Text = fver.ToString("X")
                        ElseIf bc.Name = "MAC address" Then
                            'result is actually w/o colons, colons need inserting
                            'for now read chars to build string
                            Dim r As String = ""
                            ' Each character's code becomes at least two hex digits with no
                            ' separator, so codes 0 and 171 give "00AB", and a six-character reply
                            ' gives twelve digits. A character above 32767 makes Convert.ToInt16
                            ' throw.
                            For Each ch As Char In result
                                Dim i As Int16 = Convert.ToInt16(ch)
                                r += i.ToString("X2")
                            Next
                            bc.TB.Text = r
                        ElseIf bc.Name = "Resolution" Then
                            ' A code missing from mResolutionCR, such as 99, shows "unknown
                            ' resolution". Non-numeric text throws before the lookup.
                            Dim iCode As Integer = Convert.ToInt32(result)
                            If mResolutionCR.ContainsKey(iCode) Then
                                bc.TB.Text = mResolutionCR(iCode)
                            Else
                                bc.TB.Text = "unknown resolution"
                            End If
                        Else
                            bc.TB.Text = result
                        End If
                    End If
                End If
            Next


        Else
            ' On error, the raw result string is shown unformatted in each matching getter.
            For Each bc In mBCList
                If bc.type = BControlType.normal_getter Then
                    If bc.snmpCommand = snmpcommand Then
                        bc.TB.Text = result
                    End If
                End If
            Next

        End If

    End Sub


    ''' <summary>
    ''' Marks the dialog busy before queuing the command, so no second command or close can start
    ''' meanwhile. Port 0 and an empty PlayerID are stored in the user data, and CB_run_download
    ''' receives the status updates. An empty PlayerIP from GetSelectedPlayerIP is passed through as
    ''' is.
    ''' </summary>
    Public Sub DoPlayerMP400ACommand(ByVal PlayerIP As String, ByVal commandName As String, ByVal Args As Object)
        Dim port As Integer = 0
        SetBusyStateItems(True)
        Main.MP400ACommander.Command(commandName, PlayerIP, port, Args, _
            New MP400AUserData("", PlayerIP, port, Args), AddressOf CB_run_download, True)

    End Sub


    Private Sub DialogBasicControls_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Initialize()
    End Sub
    ''' <summary>
    ''' Rebuilds the player list from PlayerDataObj and allows closing again. The list is sorted by
    ''' "name, IP", so index 0 is the alphabetically first player. If m_SelectedPlayerIP matches a
    ''' listed player, that player replaces the default selection.
    ''' </summary>
    Private Sub Initialize()

        cbPlayer.Items.Clear()
        cbPlayer.Sorted = True
        mAllowClose = True

        Dim pldo As PlayerDataObj = PlayerDataObj.Instance()
        Dim pl As List(Of PlayerObj) = pldo.GetPlayerObjList

        For Each pobj As PlayerObj In pl
            cbPlayer.Items.Add(New PlayerItem(pobj))
        Next

        ' VB compares a string to Nothing as an empty string, and a nonzero Count converts to
        ' True. So this picks the first item only when no text is shown and the list has entries.
        If cbPlayer.Text = Nothing And cbPlayer.Items.Count Then
            cbPlayer.SelectedIndex = 0
        End If

        If Me.m_SelectedPlayerIP.Length Then
            For Each i As PlayerItem In cbPlayer.Items
                If i.PlayerObject.IPAddress = m_SelectedPlayerIP Then
                    cbPlayer.SelectedItem = i
                    Return
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Combo entry wrapping a PlayerObj. ToString gives "name, IP", which is both what the user
    ''' sees and what the sorted combo orders by.
    ''' </summary>
    Private Class PlayerItem
        Private m_po As PlayerObj
        Private mCurrentTime As String

        Public Sub New(ByVal po As PlayerObj)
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
            Return m_po.PlayerName & ", " & m_po.IPAddress
        End Function

    End Class

    ''' <summary>
    ''' Returns the IP of the selected player, or an empty string when none is selected.
    ''' </summary>
    Private Function GetSelectedPlayerIP() As String
        Dim p As PlayerItem = cbPlayer.SelectedItem
        If Not IsNothing(p) Then
            Return p.PlayerObject.IPAddress
        End If
        Return String.Empty
    End Function


    Enum browseFileTypes
        firmware
        software
        xapp
    End Enum

#Region "command status update"
    'thread-safe command status processing
    'All commands are routed here to prevent overlapping 
    '   operations
    Private Delegate Sub CommandStatusDelegate(ByVal ms As PlayerMP400Av2.MP400AStatus, ByVal ud As MP400AUserData)
    ''' <summary>
    ''' The commander's callback may arrive on another thread. BeginInvoke queues the same call on
    ''' the UI thread without waiting, so DoCommandStatus runs there, one status at a time in queue
    ''' order.
    ''' </summary>
    Private Sub CommandStatus(ByVal ms As PlayerMP400Av2.MP400AStatus, ByVal ud As MP400AUserData)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New CommandStatusDelegate(AddressOf CommandStatus), New Object() {ms, ud})
        Else
            DoCommandStatus(ms, ud)
        End If
    End Sub

    ''' <summary>
    ''' Entry point handed to the commander. The status carries back the MP400AUserData built in
    ''' DoPlayerMP400ACommand, and that user data is forwarded with it.
    ''' </summary>
    Private Sub CB_run_download(ByVal ms As PlayerMP400Av2.MP400AStatus)

        Dim IPAddress As String = "?"
        Dim PlayerID As String = "?"
        If Not IsNothing(ms.userDataObj) Then
            Dim ud As MP400AUserData = ms.userDataObj
            IPAddress = ud.IPAddress
            PlayerID = ud.PlayerID
        End If
        CommandStatus(ms, ms.userDataObj)
    End Sub

    ''' <summary>
    ''' Handles a command status on the UI thread. In this method, only the delete_failed and
    ''' http_get_failed branches call SetBusyStateItems(False). The only branch that delivers data
    ''' is run_snmp_get_command_command_complete.
    ''' </summary>
    Private Sub DoCommandStatus(ByVal ms As PlayerMP400Av2.MP400AStatus, ByVal ud As MP400AUserData)
        Dim IPAddress As String = "?"
        Dim PlayerID As String = "?"
        Dim Port As String = "?"
        If Not IsNothing(ud) Then
            IPAddress = ud.IPAddress
            PlayerID = ud.PlayerID
            Port = ud.Port
        End If

        'used to set activity indicator when no StateItem can be updated to new state
        Dim dtm As DateTime = Now
        Dim Status As String = MP400ACommander.StatusCodeToString(ms.status_code)
        Dim dsc As String = "?"

        Select Case ms.status_code
            Case MP400ACommander.StatusCode.poll_started

            Case MP400ACommander.StatusCode.download_to_cf_started

            Case MP400ACommander.StatusCode.http_get_extract_file_present

            Case MP400ACommander.StatusCode.http_get_downloading

            Case MP400ACommander.StatusCode.download_to_cf_downloading

            Case MP400ACommander.StatusCode.extract_to_mem_card_commanded

            Case MP400ACommander.StatusCode.display_started

            Case MP400ACommander.StatusCode.download_to_cf_failed

            Case MP400ACommander.StatusCode.delete_failed
                SetBusyStateItems(False)
                ' command_name is compared with enum names turned into strings. Of these cases,
                ' only get and set failures show a message box.
                Select Case ms.command_name
                    Case MP400ACommander.Commands.DeleteFile.ToString()

                    Case MP400ACommander.Commands.get_id.ToString()

                    Case MP400ACommander.Commands.run_snmp_get_command.ToString
                        Dim args As MP400ACommander.args_run_snmp_get_command = ud.args
                        MsgBox.Show(Me, "Get command failed!", "")

                    Case MP400ACommander.Commands.run_snmp_set_command.ToString
                        Dim args As MP400ACommander.args_run_snmp_set_command = ud.args
                        MsgBox.Show(Me, "Set command failed!", "")

                    Case MP400ACommander.Commands.poll_extract_file

                    Case MP400ACommander.Commands.poll_get_file

                    Case MP400ACommander.Commands.poll_player

                End Select
            Case MP400ACommander.StatusCode.http_get_failed
                SetBusyStateItems(False)
                Dim sd As String = ""
                Select Case ms.command_name
                    Case MP400ACommander.Commands.DeleteFile.ToString()

                    Case MP400ACommander.Commands.get_id.ToString()

                    Case MP400ACommander.Commands.poll_extract_file

                    Case MP400ACommander.Commands.poll_get_file

                    Case MP400ACommander.Commands.poll_player

                End Select

            Case MP400ACommander.StatusCode.extract_to_mem_card_failed

            Case MP400ACommander.StatusCode.get_id_command_failed

            Case MP400ACommander.StatusCode.get_id_command_process_command_failed

            Case MP400ACommander.StatusCode.run_snmp_get_command_command_complete
                ' The extended status holds the raw SNMP value, and the user data holds the
                ' original arguments. The OID comes from those arguments, so ud must be the
                ' MP400AUserData built for this get.
                Dim extst As MP400ACommander.es_snmp_get_result = ms.extStatusObj
                Dim args As MP400ACommander.args_run_snmp_get_command = ud.args
                ActivePlayerSNMPGetResultHandler(False, args.snmp_command, extst.snmpResult)
            Case MP400ACommander.StatusCode.run_snmp_get_command_command_failed

            Case MP400ACommander.StatusCode.checkDestinationFailed, _
                MP400ACommander.StatusCode.ping_start_failed

            Case MP400ACommander.StatusCode.run_snmp_get_command_process_command_failed

            Case MP400ACommander.StatusCode.run_snmp_set_command_command_complete

            Case MP400ACommander.StatusCode.run_snmp_set_command_command_failed

            Case MP400ACommander.StatusCode.run_snmp_set_command_process_command_failed

            Case MP400ACommander.StatusCode.imageGalleryCreated

            Case MP400ACommander.StatusCode.imageGalleryCreateInProgress

        End Select
    End Sub

#End Region


    ''' <summary>
    ''' Starts False and is set True by Initialize on load. From then on, SetBusyStateItems keeps it
    ''' equal to "not busy".
    ''' </summary>
    Private mAllowClose As Boolean = False

    ''' <summary>
    ''' Stores the IP to preselect, then shows the shared instance modally; Initialize reads that IP
    ''' during Load. The return value is the DialogResult set by the OK or Cancel handler.
    ''' </summary>
    Public Shared Function ShowBasicControlDialog(ByVal initialPlayerIP As String) As DialogResult
        DLG.m_SelectedPlayerIP = initialPlayerIP
        Return DLG.ShowDialog

    End Function

    ''' <summary>
    ''' Cancelling here blocks every close path while mAllowClose is False, including the title-bar
    ''' button.
    ''' </summary>
    Private Sub DialogBasicControls_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mAllowClose = False Then
            e.Cancel = True
        End If
    End Sub

    Private Sub btnBasicControlHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBasicControlHelp.Click

        ' Opens this dialog's topic from the help file configured on the main form's help
        ' provider.
        Help.ShowHelp(Me, Main.HelpProvider1.HelpNamespace, "tools_basic_control.htm")
    End Sub 
End Class
