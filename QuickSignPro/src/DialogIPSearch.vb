' Scans the subnets of this machine's local IP addresses for devices whose MAC matches fixed
' patterns, using an IPSearch worker whose StatusUpdate and Complete events drive the log box,
' progress bar and buttons. Load resets the dialog. Scan creates a fresh IPSearch and starts it.
' Events from the worker are marshalled onto the UI thread before they touch any control. When the
' search succeeds, Add Players walks the found IP/MAC pairs, refreshes the main tree view and
' closes.
Imports UMD.HCIL.Piccolo.Event
Imports System.IO
Imports System.Collections.Generic
Imports UMD.HCIL.PiccoloX

Public Class DialogIPSearch

    Friend WithEvents ips As QuickSignPro.IPSearch

    Private mNewPlayerList As List(Of PlayerObj)

    ''' <summary>
    ''' When the list was never created, a new empty list is returned on every call, so additions
    ''' made to that result are not kept.
    ''' </summary>
    Public ReadOnly Property NewPlayerList() As List(Of PlayerObj)
        Get
            If IsNothing(mNewPlayerList) Then
                Return New List(Of PlayerObj)
            Else
                Return mNewPlayerList
            End If
        End Get
    End Property

    ''' <summary>
    ''' Cancel is enabled only while a scan runs, so ips has already been assigned by then.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ips.CancelIPSearch()
    End Sub


    Private Sub DialogIPSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ProgressBar1.Value = 0
        If IsNothing(mNewPlayerList) Then
            mNewPlayerList = New List(Of PlayerObj)
        End If
        mNewPlayerList.Clear()
        tbMessages.Clear()
        EnableScanButtons(True)
        btnAddPlayers.Enabled = False
    End Sub

    Sub IPSComplete(ByVal success As Boolean) Handles ips.Complete
        ShowIPSearchResults(success)
    End Sub


    Private Sub btnScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScan.Click
        tbMessages.Clear()
        EnableScanButtons(False)
        ProgressBar1.Value = 0
        Dim localIPs() As Net.IPAddress = Util.GetLocalIPs()
        Dim localhost As String = ""

        If localIPs.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "No network found", "")
            EnableScanButtons(True)
            Return
        End If

        Dim subs(localIPs.Length - 1) As String

        For i = 0 To localIPs.Length - 1
            subs(i) = localIPs(i).ToString
        Next

        ' Sized at 255 steps per local address; two addresses give a maximum of 510, and each
        ' progress message adds one step.
        ProgressBar1.Maximum = 255 * localIPs.Length

        ' Assigning a new instance to the WithEvents field moves the Complete and StatusUpdate
        ' handlers onto it.
        ips = New IPSearch
        Dim mac As New List(Of String)
        ' Each pattern is twelve characters: six fixed hex characters followed by six '?'.
        mac.Add("0016E8??????")
        mac.Add("0050C2??????")
        ips.PerformIPSearch(subs, mac)

    End Sub

    Private Delegate Sub ShowIPSearchResultsDelegate(ByVal success As Boolean)
    Private Sub ShowIPSearchResults(ByVal success As Boolean)
        ' Events can arrive on a worker thread, so the call repeats itself synchronously on the UI
        ' thread.
        If Me.InvokeRequired Then
            Dim d As New ShowIPSearchResultsDelegate(AddressOf ShowIPSearchResults)
            Me.Invoke(d, New Object() {success})
            Return
        End If

        Dim totalMsg As String

        ' False is taken to mean the user canceled the search.
        If success = False Then
            AddMessage("Operation canceled")
            EnableScanButtons(True)
            Return
        End If


        If ips.IPMacPairList.Count <> 0 Then
            totalMsg = vbCrLf & " Total players found = " & ips.IPMacPairList.Count & vbCrLf
            totalMsg &= " Select ""Add Players"" to add found players to list"
            btnAddPlayers.Enabled = True
        Else
            totalMsg = "No players found" & vbCrLf
            btnAddPlayers.Enabled = False
        End If

        AddMessage(totalMsg)

        EnableScanButtons(True)

    End Sub

    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    Public Sub AddMessage(ByVal msg As String) Handles ips.StatusUpdate

        ' Same UI-thread marshalling as ShowIPSearchResults.
        If Me.InvokeRequired Then
            Dim d As New AddMessageDelegate(AddressOf AddMessage)
            Me.Invoke(d, New Object() {msg})
            Return
        End If

        'increment progress bar
        If msg.Contains("progress count") Then
            ' Progress messages only advance the bar and are never written to the log.
            ProgressBar1.Increment(1)
            Return
        End If

        'limit message box lines
        Dim newLines As List(Of String)

        ' Above 1000 lines the oldest 10 are dropped before appending; 1001 lines become 991 plus
        ' the new message.
        If tbMessages.Lines.Length > 1000 Then
            newLines = New List(Of String)
            For i = 0 To tbMessages.Lines.Length - 1 - 10
                newLines.Add(tbMessages.Lines(i + 10))
            Next
            tbMessages.ResetText()
            tbMessages.Lines = newLines.ToArray
            tbMessages.AppendText(msg & vbCrLf)
        Else
            tbMessages.AppendText(msg & vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' During a scan only Cancel is usable, so the dialog cannot be closed or rescanned mid-search.
    ''' </summary>
    Private Sub EnableScanButtons(ByVal enable As Boolean)
        If enable = True Then
            btnScan.Enabled = True
            Cancel_Button.Enabled = False
            btnExit.Enabled = True
        Else
            btnScan.Enabled = False
            Cancel_Button.Enabled = True
            btnExit.Enabled = False
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub


    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Dim str As String = "player_search_utility.htm" 'help file name
        Help.ShowHelp(Me, Main.HelpProvider1.HelpNamespace, str)
    End Sub

    Private Sub btnAddPlayers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddPlayers.Click
        Dim player As PlayerDataObj

        For Each mac As IPSearch.IPMacObj In ips.IPMacPairList
            ' Stops early once the main form reports its player limit.
            If Main.PlayerLimitReached() Then
                Exit For
            End If
            player = PlayerDataObj.Instance
            Dim scanMsg As String = "scanned: " & mac.IP
        Next

        ' The tree view is rebuilt once after the loop, and then the dialog closes.
        Main.PopulateTreeView()
        Me.Close()
    End Sub
End Class
