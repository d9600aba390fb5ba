' Runs a dialog where the user checks players and asks the shared TNETLoader to show or remove an
' identify screen on them, while loader events are written into a message box. Both action buttons
' follow the same order: collect the checked players, attach this dialog's event and cancel
' handlers to the loader, switch the form to busy, then start the action. In the busy state the
' player list is locked and closing is refused. An ETOperationComplete event returns the form to
' idle. PresetSelectedPlayer only has an effect if it is called before Load, because
' FillPlayerList reads it there.
Imports System.Drawing.Imaging
Imports CodeProject.Dialog

Public Class DialogInfoScreen
    ''' <summary>
    ''' Set only through EnableOKButton; FormClosing reads it and refuses to close while it is
    ''' False.
    ''' </summary>
    Private mAllowClose As Boolean = False
    Public Event CancelRequest As CancelRequestHandler
    Private Loader As TNETLoader
    Private Delegate Sub AddMessageDelegate(ByVal msg As String, ByVal NoCR As Boolean)
    Private Delegate Sub EnableOkButtonDelagate(ByVal enabled As Boolean)
    ''' <summary>
    ''' Remembers the current subscriber so SetCancelRequestHandler can unsubscribe it before adding
    ''' a new one.
    ''' </summary>
    Private lastCancelRequestHandler As CancelRequestHandler
    Private m_SelectedPlayerMAC As String = ""
    ''' <summary>
    ''' Holds the default Main instance so loader events can report loaded playlists and layouts
    ''' back to it.
    ''' </summary>
    Private MainForm As Main

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        MainForm = My.Forms.Main
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' While an operation runs, the close is cancelled by FormClosing, so during an operation
        ' this click only has a lasting effect through btnCancel_Click, which handles the same
        ' click.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Function CreateBitmapImage(ByVal sImageText As String) As System.Drawing.Bitmap
        ' Produces an 800x600 white bitmap with the text drawn in grey, 20-pixel bold Arial, at
        ' the top-left corner; the 1x1 bitmap here is stretched to that size and then cleared.
        Dim imgPhoto As System.Drawing.Bitmap = New System.Drawing.Bitmap(1, 1)

        Dim iHeight As Integer = 0
        Dim iWidth As Integer = 0

        Dim drFontStyle As System.Drawing.FontStyle = System.Drawing.FontStyle.Bold

        Dim myFont As System.Drawing.Font = New System.Drawing.Font("Arial", 20, drFontStyle, System.Drawing.GraphicsUnit.Pixel)

        Dim grTemp As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(imgPhoto)
        iWidth = CType(grTemp.MeasureString(sImageText, myFont).Width, Integer)
        iHeight = CType(grTemp.MeasureString(sImageText, myFont).Height, Integer)

        imgPhoto = New System.Drawing.Bitmap(imgPhoto, 800, 600)

        grTemp = System.Drawing.Graphics.FromImage(imgPhoto)
        grTemp.Clear(System.Drawing.Color.White)

        grTemp.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        grTemp.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

        Dim forecolorBrush As New SolidBrush(Color.FromArgb(102, 102, 102))
        grTemp.DrawString(sImageText, myFont, forecolorBrush, 0, 0)
        grTemp.Flush()
        Return imgPhoto
    End Function


    Public Sub PresetSelectedPlayer(ByVal macAddr As String)
        ' preset selected player name but note: this
        ' function must be called before showing this
        ' dialog.
        m_SelectedPlayerMAC = macAddr
    End Sub

    Public Delegate Sub CancelRequestHandler()

    ''' <summary>
    ''' Replacing the previous handler keeps exactly one subscription, so repeated button clicks
    ''' never make one cancel request call ExtCancelRequested several times.
    ''' </summary>
    Public Sub SetCancelRequestHandler(ByVal cancelHandler As CancelRequestHandler)
        If Not lastCancelRequestHandler Is Nothing Then
            RemoveHandler CancelRequest, lastCancelRequestHandler
        End If
        AddHandler CancelRequest, cancelHandler
        lastCancelRequestHandler = cancelHandler
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.RaiseCancelRequest()
    End Sub

    Public Sub AddMessage(ByVal msg As String, Optional ByVal NoCR As Boolean = False)
        ' Loader events may arrive on another thread; Invoke runs the call synchronously on the UI
        ' thread, which then takes the Else branch.
        If Me.InvokeRequired Then
            Me.Invoke(New AddMessageDelegate(AddressOf AddMessage), msg, NoCR)
        Else
            If NoCR Then
                Me.tbMessage.AppendText(msg)
            Else
                Me.tbMessage.AppendText(msg & vbNewLine)
            End If
        End If
    End Sub

    Private Sub ExtLoaderStatusUpdate(ByVal message As String)
    End Sub

    Private Sub ExtLoaderComplete(ByVal err As Boolean, ByVal message As String)
        ' Re-enables OK whether or not err is set.
        AddMessage(message)
        Me.EnableOKButton(True)
    End Sub

    Private Sub ExtCancelRequested()
        AddMessage("Canceling operation ...")
        ' Loader is always assigned before this handler is subscribed, and the Cancel button is
        ' enabled only after that, so it is set here.
        Me.Loader.Cancel()
    End Sub

    Private Sub ExtStatusTlEvent(ByVal eo As TNETLoader.TLEventObj)
        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETOperationComplete
                Me.AddMessage(eo.Message)
                Me.EnableOKButton(True)
            Case TNETLoader.TLEventType.ETMessage
                Me.AddMessage(eo.Message)
            ' Errors are only logged and do not return the form to idle; only ETOperationComplete
            ' does that.
            Case TNETLoader.TLEventType.ETError
                Me.AddMessage(eo.Message)
            Case TNETLoader.TLEventType.ETProgressCounter
                ' EventTypeData is converted to ProgressCounterData for this event type only.
                Dim pc As TNETLoader.ProgressCounterData = eo.EventTypeData
                Me.AddMessage("... " & pc.HumanReadableBytes & " (" & pc.Percent & ")")
            Case TNETLoader.TLEventType.ETPlayListLoaded
                Me.MainForm.UpdateLastLoadedPlayList(eo.Player)
            Case TNETLoader.TLEventType.ET_layout_loaded
                Me.MainForm.UpdateLastLoadedLayout(eo.Player)
        End Select
    End Sub

    Private Sub RaiseCancelRequest()
        RaiseEvent CancelRequest()
    End Sub

    Public Sub EnableOKButton(ByVal enabled As Boolean)
        ' True means idle: OK, the list and both action buttons are enabled, Cancel is disabled
        ' and closing is allowed. False is the exact opposite.
        If Me.InvokeRequired Then
            Me.Invoke(New EnableOkButtonDelagate(AddressOf EnableOKButton), enabled)
        Else
            OK_Button.Enabled = enabled
            btnCancel.Enabled = Not enabled
            clbPlayers.Enabled = enabled
            btnLoadInfo.Enabled = enabled
            btnRemoveInfo.Enabled = enabled
            mAllowClose = enabled
        End If
    End Sub

    Private Function GetPlayerObjList() As List(Of PlayerObj)
        Dim dataObj As PlayerDataObj = PlayerDataObj.Instance
        Dim retList As New List(Of PlayerObj)
        For Each checkedItem As PlayerObj In clbPlayers.CheckedItems
            ' Each checked item is fetched again from the PlayerDataObj store by MAC address, so
            ' the action uses the store's object. If nothing is checked, an empty list is
            ' returned.
            retList.Add(dataObj.GetPlayerObj(checkedItem.MACAddress))
        Next
        Return retList
    End Function

    Private Sub DialogInfoScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.EnableOKButton(True)
        Me.FillPlayerList()
    End Sub

    Private Sub FillPlayerList()
        clbPlayers.Items.Clear()
        Dim dataObj As PlayerDataObj = PlayerDataObj.Instance
        Dim players As List(Of PlayerObj) = dataObj.GetPlayerObjList


        For Each player As PlayerObj In players
            ' This changes the display format of the shared player object before the checked list
            ' box shows it.
            player.ToStringFormat = 0
            Dim newIndex As Integer = clbPlayers.Items.Add(player)
            ' Every player whose MAC matches the preset value starts out checked.
            If player.MACAddress = m_SelectedPlayerMAC Then
                clbPlayers.SetItemChecked(newIndex, True)
            End If
        Next
    End Sub

    Private Sub btnLoadInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadInfo.Click

        Dim players As List(Of PlayerObj) = Me.GetPlayerObjList
        If players.Count = 0 Then
            MsgBox.Show(Me, "Please select a player.", "")
            Exit Sub
        End If

        ' The loader handler and the cancel handler are attached before the form is made busy and
        ' the action starts, so events raised once the action runs reach this dialog.
        Me.Loader = My.Forms.Main.TNETLoader

        Me.Loader.SetTLEventHandler(AddressOf ExtStatusTlEvent)

        Me.SetCancelRequestHandler(AddressOf ExtCancelRequested)

        Me.EnableOKButton(False)

        ' get view params
        Dim data As New TNETLoader.args_show_identify_screen
        data.players = players
        data.serverPort = My.Settings.httpServerPort
        ' With auto IP, the server address is left empty and detection is requested; otherwise the
        ' user's manual address is sent with detection off.
        If My.Forms.Main.IsAutoIP Then
            '* default value for "maximum auto detect" (leave blank)
            data.ServerIP = ""
            data.bAutoDetectServerIP = True
        Else
            '* otherwise, use a manual IP address
            data.ServerIP = My.Forms.Main.UserIP
            data.bAutoDetectServerIP = False
        End If

        Me.Loader.PerformAction(TNETLoader.Commands.show_identify_screen, data)

    End Sub

    Private Sub btnRemoveInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveInfo.Click
        Dim players As List(Of PlayerObj) = Me.GetPlayerObjList
        If players.Count = 0 Then
            MsgBox.Show(Me, "Please select a player.", "")
            Exit Sub
        End If

        Me.Loader = My.Forms.Main.TNETLoader

        Me.Loader.SetTLEventHandler(AddressOf ExtStatusTlEvent)

        Me.SetCancelRequestHandler(AddressOf ExtCancelRequested)

        Me.EnableOKButton(False)


        ' Unlike the show action, the command is passed as a string and the player list is passed
        ' directly, with no argument object.
        Me.Loader.PerformAction("DELETE_INFO_SCREEN", players)
    End Sub


    Private Sub DialogInfoScreen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' prevent user from closing while the
        ' operation is running.
        If Not mAllowClose Then
            ' This blocks every way of closing while busy, including the OK and Cancel buttons and
            ' the window's close box.
            e.Cancel = True
        End If

    End Sub


End Class
