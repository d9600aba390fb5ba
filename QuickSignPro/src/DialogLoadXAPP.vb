' Lets the user pick a player and then load an application package onto it, erase its application,
' or read its version. A package is either a standard one, described by XML definitions under the
' XAPP folder of the startup directory, or a .tgz file the user browses to. Load and erase go
' through the TNETLoader taken from Main; before each action the dialog registers
' LoadXAPPEventMessage or EraseXAPPEventMessage as the loader's event handler, and the loader's
' events then fill the log and set the buttons. Version queries go through Main.MP400ACommander,
' whose callback passes its status through CommandStatus to the UI thread and on to
' DoCommandStatus. RunDialog reuses one shared form, so the standard list is loaded once behind a
' flag, while the player list is rebuilt each time Load runs.
Imports System.Xml
Imports System.IO
Imports EvlaLia
Imports CodeProject.Dialog
Imports Microsoft.VisualBasic

Public Class DialogLoadXAPP
    ''' <summary>
    ''' Phases passed to EnableItems. The error and success phases give the same control states, and
    ''' es_start_get_ver disables everything, Cancel included.
    ''' </summary>
    Public Enum EnableState As Integer
        es_start = 0
        es_start_load_app
        es_load_app_error
        es_load_app_success
        es_start_get_ver
    End Enum
    ''' <summary>
    ''' Assigned from Main.TNETLoader in the Load handler, so the button handlers that use it depend
    ''' on Load having run first.
    ''' </summary>
    Private Loader As TNETLoader
    ''' <summary>
    ''' The single form instance, created once for the class and reused by RunDialog. Fields such as
    ''' bXAPPInitialized and the filled standard list therefore persist between showings.
    ''' </summary>
    Private Shared DLG As New DialogLoadXAPP
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.Filter = "MP400A Application File (*.tgz)|*.tgz"

        If openFileDialog1.ShowDialog() <> DialogResult.OK Then
            Return
        End If

        tbApplicationFile.Text = openFileDialog1.FileName

    End Sub
    ''' <summary>
    ''' First sets Exit, Load and Cancel for the phase. A shared flag then enables or disables the
    ''' erase and version buttons, GroupBox1 and the player combo together. When enabled, the radio
    ''' choice decides which source controls are active, matching SetAppType; when disabled, all
    ''' source controls are off.
    ''' </summary>
    Private Sub EnableItems(ByVal es As EnableState)
        Dim enableIt As Boolean = False
        If es = EnableState.es_start Then
            btnExit.Enabled = True
            btnLoadApp.Enabled = True
            btnCancel.Enabled = False
            enableIt = True
        ElseIf es = EnableState.es_start_load_app Then
            btnExit.Enabled = False
            btnLoadApp.Enabled = False
            btnCancel.Enabled = True
            enableIt = False
        ElseIf es = EnableState.es_load_app_error Then
            btnExit.Enabled = True
            btnLoadApp.Enabled = True
            btnCancel.Enabled = False
            enableIt = True
        ElseIf es = EnableState.es_load_app_success Then
            btnExit.Enabled = True
            btnLoadApp.Enabled = True
            btnCancel.Enabled = False
            enableIt = True
        ElseIf es = EnableState.es_start_get_ver Then
            btnExit.Enabled = False
            btnLoadApp.Enabled = False
            btnCancel.Enabled = False
            enableIt = False
        End If
        ' enableIt stays False for any phase the If chain does not list.
        btnEraseApplication.Enabled = enableIt
        btnGetVersion.Enabled = enableIt
        GroupBox1.Enabled = enableIt
        If enableIt = True Then
            If rbStandard.Checked = True Then
                btnInfo.Enabled = True
                cboxStandard.Enabled = True
                btnBrowse.Enabled = False
                tbApplicationFile.Enabled = False
            Else
                btnBrowse.Enabled = True
                tbApplicationFile.Enabled = True
                btnInfo.Enabled = False
                cboxStandard.Enabled = False
            End If
        Else
            btnBrowse.Enabled = False
            tbApplicationFile.Enabled = False
            btnInfo.Enabled = False
            cboxStandard.Enabled = False
        End If
        cbPlayer.Enabled = enableIt
    End Sub

    ''' <summary>
    ''' Only asks the loader to cancel. The button is disabled at once so a second click cannot
    ''' repeat the request, and the other controls come back when the loader later reports an error
    ''' or completion.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        AddMessage("Canceling operation ...")
        btnCancel.Enabled = False
        Loader.Cancel()
    End Sub
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Close()
    End Sub

    ''' <summary>
    ''' Checks the player and the source, builds the load arguments, switches to the busy state and
    ''' starts the loader. The result arrives later through LoadXAPPEventMessage.
    ''' </summary>
    Private Sub btnLoadApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadApp.Click

        Dim xappFilePath As String = ""
        If cbPlayer.Text.Length = 0 Then
            MsgBox.Show(Me, "Please select a player", "")
            Return
        End If
        ' The handler is set again on every action because the same loader also serves erase,
        ' which installs its own handler.
        Loader.SetTLEventHandler(AddressOf LoadXAPPEventMessage)

        If rbStandard.Checked = True Then
            Dim x As XAPPItem = CType(cboxStandard.SelectedItem, XAPPItem)
            If x Is Nothing Then
                MsgBox.Show(Me, "Please select a valid application file!", "")
                Return
            End If
            ' Example: a startup path of C:\App and a FileName of a.tgz give C:\App/XAPP/a.tgz.
            xappFilePath = Application.StartupPath & "/XAPP/" & x.xd.FileName
        Else
            If tbApplicationFile.Text.Length = 0 Then
                MsgBox.Show(Me, "Please select a valid application file!", "")
                Return
            End If
            xappFilePath = tbApplicationFile.Text
        End If

        Dim la As New TNETLoader.loadXAPP
        Dim pi As PlayerItem = CType(cbPlayer.SelectedItem, PlayerItem)
        la.player = pi.PlayerObject
        la.serverPort = My.Settings.httpServerPort
        la.XappFile = xappFilePath
        la.xapp_passcode = "<xapp-passcode>"
        ' With Main.IsAutoIP the server IP is left empty and the loader is told to detect it;
        ' otherwise the user's configured IP is passed.
        If Main.IsAutoIP Then
            la.serverIP = ""
            la.bAutoDetectServerIP = True
        Else
            la.serverIP = Main.UserIP
            la.bAutoDetectServerIP = False
        End If

        ' Controls are disabled before the loader starts so no second action can be launched while
        ' it works; only Cancel stays usable.
        EnableItems(EnableState.es_start_load_app)
        AddMessage("Loading application ...")

        Loader.PerformAction(TNETLoader.Commands.load_xapp, la)

    End Sub
    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    ''' <summary>
    ''' Appends one line to the log and uses a synchronous Invoke when called from another thread.
    ''' Once the box holds more than 100 lines, the oldest 10 are dropped before appending. For
    ''' example, 101 lines keep indices 10 to 100, which is 91 lines, and then the new message is
    ''' added.
    ''' </summary>
    Public Sub AddMessage(ByVal msg As String)
        If Me.InvokeRequired Then
            Dim d As New AddMessageDelegate(AddressOf AddMessage)
            Me.Invoke(d, New Object() {msg})
        Else
            If tbMessage.Lines.Length > 100 Then
                Dim lines As New List(Of String)
                Dim m As Integer
                ' Copies line m+10 for each m from 0 to Length-11, which leaves the last Length-10
                ' lines.
                For m = 0 To tbMessage.Lines.Length - 1 - 10
                    lines.Add(tbMessage.Lines(m + 10))
                Next
                tbMessage.ResetText()
                tbMessage.Lines = lines.ToArray
                tbMessage.AppendText(msg & vbCrLf)
            Else
                tbMessage.AppendText(msg & vbCrLf)
            End If
        End If
    End Sub

    Private Delegate Sub LoadXAPPEventMessagDelegate(ByVal eo As TNETLoader.TLEventObj)

    ''' <summary>
    ''' Handles loader events for a load. An error re-enables the controls and a plain message is
    ''' only logged. On completion it reads the CompleteStatus from EventTypeData and picks the
    ''' success or error state from errorCount; both states re-enable the same controls.
    ''' </summary>
    Public Sub LoadXAPPEventMessage(ByVal eo As TNETLoader.TLEventObj)
        If Me.InvokeRequired Then
            Dim d As New LoadXAPPEventMessagDelegate(AddressOf LoadXAPPEventMessage)
            Me.Invoke(d, New Object() {eo})
        Else
            Dim dataStr As String = ""

            Select Case eo.EventType
                Case TNETLoader.TLEventType.ETError
                    AddMessage(eo.Message)
                    EnableItems(EnableState.es_load_app_error)
                Case TNETLoader.TLEventType.ETMessage
                    AddMessage(eo.Message)
                Case TNETLoader.TLEventType.ETOperationComplete
                    AddMessage(eo.Message)
                    btnExit.Enabled = True
                    Dim csd As TNETLoader.CompleteStatus = eo.EventTypeData
                    If csd.errorCount = 0 Then
                        EnableItems(EnableState.es_load_app_success)
                        AddMessage("New application will be in place after player has completed reboot")
                    Else
                        EnableItems(EnableState.es_load_app_error)
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Keeps LoadStandardXAPPS from running again on the shared instance, which would otherwise add
    ''' every standard item a second time.
    ''' </summary>
    Private bXAPPInitialized As Boolean = False
    ''' <summary>
    ''' Order matters: Loader must be set before any button can use it, and EnableItems runs before
    ''' SetAppType, which then re-applies the source controls for the current radio choice.
    ''' </summary>
    Private Sub DialogLoadXAPP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Loader = Main.TNETLoader
        EnableItems(EnableState.es_start)
        tbMessage.Text = ""
        SetAppType(rbStandard.Checked)
        tbXAPPVersion.Text = "?"
        If bXAPPInitialized = False Then
            cboxStandard.Sorted = True
            LoadStandardXAPPS()
            bXAPPInitialized = True
        End If
        Initialize()
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then switches the loader's handler to EraseXAPPEventMessage and
    ''' starts the erase in the busy state; no file source is involved.
    ''' </summary>
    Private Sub btnEraseApplication_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEraseApplication.Click
        If cbPlayer.Text.Length = 0 Then
            MsgBox.Show(Me, "Please select a player", "")
            Return
        End If
        Dim dr As DialogResult = MsgBox.Show(Me, "This will erase any current application in the player. Click OK to continue.", "", MessageBoxButtons.OKCancel)
        If (dr = DialogResult.OK) Then
            Loader.SetTLEventHandler(AddressOf EraseXAPPEventMessage)
            Dim eraseArgs As New TNETLoader.eraseXAPP
            Dim pi As PlayerItem = CType(cbPlayer.SelectedItem, PlayerItem)
            eraseArgs.player = pi.PlayerObject
            eraseArgs.xapp_passcode = "<xapp-passcode>"
            EnableItems(EnableState.es_start_load_app)
            AddMessage("Erasing application ...")
            Loader.PerformAction(TNETLoader.Commands.erase_xapp, eraseArgs)
        End If
    End Sub
    Private Delegate Sub EraseXAPPEventMessagDelegate(ByVal eo As TNETLoader.TLEventObj)

    ''' <summary>
    ''' Handles events the same way as the load handler and differs only in the message shown after
    ''' a successful completion.
    ''' </summary>
    Public Sub EraseXAPPEventMessage(ByVal eo As TNETLoader.TLEventObj)
        If Me.InvokeRequired Then
            Dim d As New EraseXAPPEventMessagDelegate(AddressOf EraseXAPPEventMessage)
            Me.Invoke(d, New Object() {eo})
        Else
            Dim dataStr As String = ""

            Select Case eo.EventType
                Case TNETLoader.TLEventType.ETError
                    AddMessage(eo.Message)
                    EnableItems(EnableState.es_load_app_error)
                Case TNETLoader.TLEventType.ETMessage
                    AddMessage(eo.Message)
                Case TNETLoader.TLEventType.ETOperationComplete
                    AddMessage(eo.Message)
                    btnExit.Enabled = True
                    Dim csd As TNETLoader.CompleteStatus = eo.EventTypeData
                    If csd.errorCount = 0 Then
                        EnableItems(EnableState.es_load_app_success)
                        AddMessage("Application will be removed once player has completed reboot")
                    Else
                        EnableItems(EnableState.es_load_app_error)
                    End If

            End Select


        End If
    End Sub

    Private m_SelectedPlayerIP As String = ""
    ''' <summary>
    ''' Stores the IP for Initialize to preselect and shows the shared form modally. The IP remains
    ''' set for later calls until a new one is passed.
    ''' </summary>
    Public Shared Function RunDialog(ByVal selectedPlayerIP As String) As DialogResult
        DLG.m_SelectedPlayerIP = selectedPlayerIP
        Return DLG.ShowDialog()
    End Function
    ''' <summary>
    ''' Rebuilds the player combo from PlayerDataObj's list and selects the first entry in sorted
    ''' order when nothing is selected. It then switches to the item whose IPAddress equals
    ''' m_SelectedPlayerIP; if none matches, the first entry stays selected.
    ''' </summary>
    Private Sub Initialize()
        cbPlayer.Items.Clear()
        cbPlayer.Sorted = True
        mAllowClose = True
        Dim pl As PlayerDataObj = PlayerDataObj.Instance()
        Dim players As List(Of PlayerObj)

        players = pl.GetPlayerObjList

        For Each p As PlayerObj In players
            cbPlayer.Items.Add(New PlayerItem(p))
        Next

        ' Items.Count is used as a Boolean here, so any nonzero count counts as True.
        If cbPlayer.Text = Nothing And cbPlayer.Items.Count Then
            cbPlayer.SelectedIndex = 0
        End If

        ' Length is used as a Boolean, so an empty IP skips the search.
        If m_SelectedPlayerIP.Length Then
            For Each pitem As PlayerItem In cbPlayer.Items
                If pitem.PlayerObject.IPAddress = m_SelectedPlayerIP Then
                    cbPlayer.SelectedItem = pitem
                    Return
                End If
            Next
        End If
    End Sub

    Dim m_players As List(Of PlayerObj)
    Dim mAllowClose As Boolean = False

    ''' <summary>
    ''' Wraps a PlayerObj for the combo. ToString supplies the displayed "name, IP" text, which is
    ''' also the cbPlayer.Text that each action checks.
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
            Set(ByVal Value As PlayerObj)
                m_po = Value
            End Set
        End Property
        Public Overrides Function ToString() As String
            Return m_po.PlayerName() & ", " & m_po.IPAddress
        End Function

    End Class

    ''' <summary>
    ''' Wraps a deserialized definition. The combo shows FriendlyName and sorts by it, because
    ''' Sorted is set before the list is filled.
    ''' </summary>
    Private Class XAPPItem
        Public xd As XAPPDef
        Public Overrides Function ToString() As String
            Return xd.FriendlyName
        End Function
    End Class

    Private Sub rbStandard_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbStandard.CheckedChanged
        SetAppType(rbStandard.Checked)
    End Sub
    ''' <summary>
    ''' Enables either the standard-list controls or the browse controls, never both at once.
    ''' </summary>
    Private Sub SetAppType(ByVal standard As Boolean)
        cboxStandard.Enabled = standard
        btnInfo.Enabled = standard
        tbApplicationFile.Enabled = Not standard
        btnBrowse.Enabled = Not standard
    End Sub

    ''' <summary>
    ''' Searches the XAPP folder and its subfolders for .xml definitions and turns each non-empty
    ''' file into an XAPPItem. It then preselects the first item whose FriendlyName contains "6
    ''' Button". If the folder cannot be opened or read, a message is shown and the list stays
    ''' empty.
    ''' </summary>
    Private Sub LoadStandardXAPPS()
        Dim xappDirInfo As DirectoryInfo
        Dim fil() As FileInfo
        Try
            xappDirInfo = New DirectoryInfo(Application.StartupPath & "/XAPP")
        Catch ex As Exception
            MsgBox.Show(Me, "Invalid path!", "")
            Return
        End Try
        Try
            fil = xappDirInfo.GetFiles("*.xml", SearchOption.AllDirectories)
        Catch ex As Exception
            MsgBox.Show(Me, "Error reading XAPP files!", "")
            Return
        End Try
        Dim lastErrorMsg As String
        Dim fi As FileInfo
        Dim s As String
        Dim xd As XAPPDef
        For Each fi In fil
            lastErrorMsg = ""
            s = EvlaLia.FileUtils.FileToString(fi.FullName, lastErrorMsg)
            ' An empty or unreadable file adds no item, and its lastErrorMsg is not shown.
            If s.Length Then
                xd = XAPPDef.DeSerialize(s)
                Dim xItem As New XAPPItem
                xItem.xd = xd
                cboxStandard.Items.Add(xItem)
            End If
        Next

        Dim i As Integer
        ' Runs after the sorted insert, so "first" means first in alphabetical order of friendly
        ' names.
        For i = 0 To cboxStandard.Items.Count - 1
            Dim x As XAPPItem = CType(cboxStandard.Items(i), XAPPItem)
            If x.xd.FriendlyName.Contains("6 Button") Then
                cboxStandard.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim x As XAPPItem = CType(cboxStandard.SelectedItem, XAPPItem)
        If x Is Nothing Then
            Return
        End If
        DialogXAPPInfo.ShowInfo(x.xd)
    End Sub

    ''' <summary>
    ''' Sends an SNMP get for the version to the selected player's IP through the commander, with
    ''' CB_run_download as the callback. The user data carries the IP and the args so the status
    ''' handler can read them back. Every control, Cancel included, stays disabled until
    ''' DoCommandStatus handles a status.
    ''' </summary>
    Private Sub btnGetVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetVersion.Click
        If cbPlayer.Text.Length = 0 Then
            MsgBox.Show(Me, "Please select a player", "")
            Return
        End If
        Dim pi As PlayerItem = CType(cbPlayer.SelectedItem, PlayerItem)
        EnableItems(EnableState.es_start_get_ver)
        AddMessage("Getting version for " & cbPlayer.Text & " ...")
        Dim args As New PlayerMP400Av2.MP400ACommander.args_run_snmp_get_command
        args.snmp_command = "enterprises.technovare.tsiHD.system.36.0" 'get version
        Main.MP400ACommander.Command("run_snmp_get_command", pi.PlayerObject.IPAddress, 0, args, _
            (New MP400AUserData("", pi.PlayerObject.IPAddress, 0, args)), _
        New PlayerMP400Av2.MP400ACommander.StatusCallBack(AddressOf CB_run_download), True)
    End Sub

    Private Delegate Sub CommandStatusDelegate(ByVal ms As PlayerMP400Av2.MP400AStatus, ByVal ud As MP400AUserData)
    ''' <summary>
    ''' Uses BeginInvoke, unlike AddMessage's Invoke, so the calling thread posts the update and
    ''' does not wait for the UI thread.
    ''' </summary>
    Private Sub CommandStatus(ByVal ms As PlayerMP400Av2.MP400AStatus, ByVal ud As MP400AUserData)
        If Me.InvokeRequired Then
            Dim d As New CommandStatusDelegate(AddressOf CommandStatus)
            Me.BeginInvoke(d, New Object() {ms, ud})
        Else
            DoCommandStatus(ms, ud)
        End If
    End Sub

    ''' <summary>
    ''' Carries a command's context through the commander; it comes back in the status as
    ''' userDataObj.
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
    ''' Commander callback that passes the status and its userDataObj on to CommandStatus.
    ''' </summary>
    Private Sub CB_run_download(ByVal ms As PlayerMP400Av2.MP400AStatus)
        Dim ipAddress As String = "?"
        Dim playerID As String = "?"

        If Not IsNothing(ms.userDataObj) Then
            Dim m As MP400AUserData = ms.userDataObj
            ipAddress = m.IPAddress
            playerID = m.PlayerID
        End If
        CommandStatus(ms, ms.userDataObj)
    End Sub
    ''' <summary>
    ''' Turns a command status into UI changes. An error logs the failure and resets the version to
    ''' "?", a cancel only restores the controls, and success_with_values logs the SNMP result and
    ''' shows it as the version. These three cases end in the same enabled state, and other status
    ''' codes change nothing here.
    ''' </summary>
    Private Sub DoCommandStatus(ByVal ms As PlayerMP400Av2.MP400AStatus, ByVal ud As MP400AUserData)
        Dim ipAddress As String = "?"
        Dim playerID As String = "?"
        Dim port As String = "?"

        If Not IsNothing(ud) Then
            ipAddress = ud.IPAddress
            playerID = ud.PlayerID
            port = ud.Port
        End If

        Dim sc As String = PlayerMP400Av2.MP400ACommander.StatusCodeToString(ms.status_code)
        Dim s As String = "?"
        Dim filePath As String
        Select Case ms.status_code
            Case PlayerMP400Av2.MP400ACommander.StatusCode.completed_error
                EnableItems(EnableState.es_load_app_success)
                Select Case ms.command_name
                    Case PlayerMP400Av2.MP400ACommander.Commands.run_snmp_get_command.ToString
                        Dim args_run_snmp_get_command As PlayerMP400Av2.MP400ACommander.args_run_snmp_get_command = ud.args
                        AddMessage("Failed to get version for " & cbPlayer.Text)
                        tbXAPPVersion.Text = "?"
                    Case Else

                End Select
            Case PlayerMP400Av2.MP400ACommander.StatusCode.cancelled
                EnableItems(EnableState.es_load_app_success)
                filePath = ""
            Case PlayerMP400Av2.MP400ACommander.StatusCode.success_with_values
                ' extStatusObj is cast to es_snmp_get_result, whose snmpResult holds the returned
                ' value as text.
                Dim o As PlayerMP400Av2.MP400ACommander.es_snmp_get_result = CType(ms.extStatusObj, PlayerMP400Av2.MP400ACommander.es_snmp_get_result)
                Dim args_run_snmp_get_command As PlayerMP400Av2.MP400ACommander.args_run_snmp_get_command
                args_run_snmp_get_command = ud.args
                AddMessage("Got version for " & cbPlayer.Text & ": " & o.snmpResult)
                tbXAPPVersion.Text = o.snmpResult
                EnableItems(EnableState.es_load_app_success)
        End Select

    End Sub

End Class
