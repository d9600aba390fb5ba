Imports System.Reflection
Imports System.Threading
Imports Xunit

' Player jobs of the main window run as its menus run them, with the player stand-in on
' 127.0.0.5x; the test answers the dialogs they open.
Public Class PlayerJobsTests

    Private Shared ReadOnly Property M As QuickSignPro.Main
        Get
            Return AppFixture.Main
        End Get
    End Property

    Private Shared ReadOnly Property Players As PlayerDataObj
        Get
            Return PlayerDataObj.Instance()
        End Get
    End Property

    ''' <summary>
    ''' Runs job on the UI thread as a click does and answers the modal dialogs it opens: each step
    ''' gets the topmost one once shown and returns False to be asked again later.
    ''' </summary>
    Private Shared Sub RunJob(ByVal job As Action, ParamArray steps As Func(Of Form, Boolean)())
        ' BeginInvoke queues the job on the UI thread and returns at once, so this thread can
        ' watch for its dialogs, polling every 200 ms for up to one minute.
        Dim done As IAsyncResult = M.BeginInvoke(job)
        Dim answered As Integer = 0
        Dim last As Form = Nothing
        Dim until As Date = Date.Now.AddMinutes(1)
        Do Until done.IsCompleted OrElse Date.Now > until
            Thread.Sleep(200)
            AppFixture.OnUI(Sub()
                                ' The last visible modal form in OpenForms is taken as the topmost
                                ' one. A form already answered is skipped until a new one appears.
                                Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                                If f Is Nothing OrElse f Is last Then Return
                                ' Any dialog beyond the given steps is cancelled but still
                                ' counted, so the count assertion below fails the test. A step
                                ' that returns False leaves the count unchanged, and the same step
                                ' is tried again on the next poll.
                                If answered >= steps.Length Then
                                    f.DialogResult = DialogResult.Cancel
                                ElseIf Not steps(answered)(f) Then
                                    Return
                                End If
                                answered += 1
                                last = f
                            End Sub)
        Loop
        Assert.True(done.IsCompleted, "the job did not end")
        Assert.Equal(steps.Length, answered)
    End Sub

    Private Shared Function Press(ByVal r As DialogResult) As Func(Of Form, Boolean)
        Return Function(f)
                   ' Setting DialogResult on a modal form closes it.
                   f.DialogResult = r
                   Return True
               End Function
    End Function

    Private Shared Function AddDialog(ByVal mac As String, ByVal ip As String) As Func(Of Form, Boolean)
        Return Function(f)
                   Dim d As DialogAddPlayer = CType(f, DialogAddPlayer)
                   d.tbMACAddress.Text = mac
                   d.tbIPAddress.Text = ip
                   ' OK is queued rather than clicked, so its handler and any message it shows run
                   ' after this step returns, not inside RunJob's UI-thread call.
                   d.BeginInvoke(New Action(AddressOf d.OK_Button.PerformClick))
                   Return True
               End Function
    End Function

    Private Shared Function PlayerNodes() As List(Of TreeNode)
        ' The tree is a private field read by reflection. Player nodes are the children of the
        ' single "Media Players" root, and Single throws if there is no such root or more than
        ' one.
        Dim tv As TreeView = CType(GetType(QuickSignPro.Main).GetField("TreeView1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(M), TreeView)
        Return tv.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Media Players").Nodes.Cast(Of TreeNode)().ToList()
    End Function

    Private Shared Function Node(ByVal mac As String) As TreeNode
        ' The result is Nothing when no player node's tag has this MAC. Every child node is cast
        ' to PlayerObj.
        Return AppFixture.OnUI(Function() PlayerNodes().FirstOrDefault(Function(n) CType(n.Tag, PlayerObj).MACAddress = mac))
    End Function

    ''' <summary>
    ''' These tests treat a returned player with an empty MACAddress as one that is not stored.
    ''' </summary>
    Private Shared Function Stored(ByVal mac As String) As PlayerObj
        Return AppFixture.OnUI(Function() Players.GetPlayerObj(mac))
    End Function

    ''' <summary>
    ''' Each argument is "mac=address". The player is named "p" followed by its MAC, which is the
    ''' name the search test expects a kept player to retain.
    ''' </summary>
    Private Shared Sub Store(ParamArray macIps As String())
        AppFixture.OnUI(Sub()
                            For Each mi As String In macIps
                                Players.AddPlayer(mi.Split("="c)(0), mi.Split("="c)(1), "p" & mi.Split("="c)(0), PlayerDataObj.AddPlayerOpt.OVERWRITE_IF_EXISTING)
                            Next
                            M.PopulateTreeView()
                        End Sub)
    End Sub

    Private Shared Sub Forget(ParamArray macs As String())
        AppFixture.OnUI(Sub()
                            For Each mac As String In macs
                                Players.DeletePlayer(mac)
                            Next
                            M.PopulateTreeView()
                            ' After the players are deleted, the idle status monitor is reloaded
                            ' along with the tree.
                            M.ReloadIdleStatusMonitor()
                        End Sub)
    End Sub

    ''' <summary>The player stand-in (as root: UDP 161) with players "address=MAC", once it listens.</summary>
    Private Shared Function StartStandIn(ParamArray players As String()) As Process
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "PlayerStandIn", "bin", "Debug", "net48", "PlayerStandIn.exe")
        Dim p As New Process With {.StartInfo = New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", players)) With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        Dim listening As Integer = 0
        AddHandler p.OutputDataReceived, Sub(s, e)
                                             If e.Data IsNot Nothing AndAlso e.Data.StartsWith("player ") Then Interlocked.Increment(listening)
                                         End Sub
        p.Start()
        p.BeginOutputReadLine()
        Assert.True(SpinWait.SpinUntil(Function() listening = players.Length, 20000), "the stand-in did not start")
        Thread.Sleep(500)
        Return p
    End Function

    Private Shared Sub StopStandIn(ByVal p As Process)
        p.Kill()
        p.WaitForExit()
    End Sub

    Private Shared Function WaitUntil(ByVal cond As Func(Of Boolean)) As Boolean
        ' Each check sleeps 250 ms and then evaluates the condition on the UI thread. The result
        ' is False if the condition still fails after 60 seconds.
        Return SpinWait.SpinUntil(Function()
                                      Thread.Sleep(250)
                                      Return AppFixture.OnUI(cond)
                                  End Function, 60000)
    End Function

    <Fact>
    Public Sub AddPlayerRefusesAMalformedMACThenStoresAndShowsThePlayer()
        ' The first MAC has only five groups and is refused; the OK after it answers the message
        ' that follows. The second is stored under its lower-case form without separators, which
        ' is the key the assertions use.
        RunJob(Sub() M.AddPlayerToolStripMenuItem.PerformClick(),
               AddDialog("00-16-E8-00-00", "127.0.0.50"), Press(DialogResult.OK),
               AddDialog("00-16-E8-00-00-50", "127.0.0.50"), Press(DialogResult.OK))
        Try
            Assert.Equal("127.0.0.50", Stored("0016e8000050").IPAddress)
            Assert.NotNull(Node("0016e8000050"))
        Finally
            Forget("0016e8000050")
        End Try
    End Sub

    <Fact>
    Public Sub PlayerLimitRefusesTheAdd()
        ' SetDSLevel is private and is invoked by reflection. Level 1 is set while one player is
        ' stored, and the Finally block sets level 3 again.
        Dim setLevel As MethodInfo = GetType(QuickSignPro.Main).GetMethod("SetDSLevel", BindingFlags.Instance Or BindingFlags.NonPublic)
        Store("0016e8000050=127.0.0.50")
        AppFixture.OnUI(Sub() setLevel.Invoke(M, New Object() {1}))
        Try
            RunJob(Sub() M.AddPlayerToolStripMenuItem.PerformClick(), AddDialog("0016e8000051", "127.0.0.51"), Press(DialogResult.OK))
            ' The refused player reads back with an empty MAC, meaning it was not stored.
            Assert.Equal("", Stored("0016e8000051").MACAddress)
        Finally
            AppFixture.OnUI(Sub() setLevel.Invoke(M, New Object() {3}))
            Forget("0016e8000050")
        End Try
    End Sub

    <Fact>
    Public Sub EditPlayerSavesItsFieldsAndRenamesTheNode()
        Store("0016e8000050=127.0.0.50")
        Try
            AppFixture.OnUI(Sub() M.SelectTreeNode("0016e8000050"))
            RunJob(Sub() M.EditNameToolStripMenuItem.PerformClick(),
                   Function(f)
                       Dim d As DialogEditPlayer = CType(f, DialogEditPlayer)
                       d.tbName.Text = "Lobby"
                       d.tbIPAddress.Text = "127.0.0.59"
                       d.tbDescription.Text = "front desk"
                       d.tbCustomField1.Text = "first floor"
                       d.OK_Button.PerformClick()
                       Return True
                   End Function)
            Dim row As DataRow = AppFixture.OnUI(Function() M.DataManager.DataTablePlayerInfo.Table.Rows.Find("0016e8000050"))
            ' Row columns 1, 3, 4 and 5 must hold the edited address, name, description and custom
            ' field.
            Assert.Equal({"127.0.0.59", "Lobby", "front desk", "first floor"}, {CStr(row(1)), CStr(row(3)), CStr(row(4)), CStr(row(5))})
            Assert.Contains("Lobby", Node("0016e8000050").Text)
        Finally
            Forget("0016e8000050")
        End Try
    End Sub

    <Fact>
    Public Sub DeletePlayerAsksThenRemovesRowAndNode()
        Store("0016e8000050=127.0.0.50", "0016e8000051=127.0.0.51")
        Try
            AppFixture.OnUI(Sub() M.SelectTreeNode("0016e8000050"))
            ' Yes answers the delete confirmation. Only the selected player may disappear; the
            ' other one's node must remain.
            RunJob(Sub() M.DeleteToolStripMenuItem1.PerformClick(), Press(DialogResult.Yes))
            Assert.Equal("", Stored("0016e8000050").MACAddress)
            Assert.Null(Node("0016e8000050"))
            Assert.NotNull(Node("0016e8000051"))
        Finally
            Forget("0016e8000051")
        End Try
    End Sub

    <Fact>
    Public Sub DeleteAllPlayersEmptiesTableAndTree()
        Store("0016e8000050=127.0.0.50", "0016e8000051=127.0.0.51")
        ' Nothing needs cleaning up afterwards, since every player is deleted.
        RunJob(Sub() M.DeleteAllPlayersToolStripMenuItem.PerformClick(), Press(DialogResult.Yes))
        Assert.Equal(0, AppFixture.OnUI(Function() Players.GetPlayerCount()))
        Assert.Empty(AppFixture.OnUI(Function() PlayerNodes()))
    End Sub

    <Fact>
    Public Sub PerformScanFindsTheStandInPlayersByBroadcast()
        Dim standIn As Process = StartStandIn("127.0.0.52=0016E8000052", "127.0.0.53=0016E80000A3")
        Try
            Dim found As Scanner.ScannedPlayer() = Scanner.PerformScan()
            Assert.Contains(found, Function(p) p.Ip = "127.0.0.52" AndAlso p.MAC = "0016E8000052")
            Assert.Contains(found, Function(p) p.Ip = "127.0.0.53" AndAlso p.MAC = "0016E80000A3")
        Finally
            StopStandIn(standIn)
        End Try
    End Sub

    ' The scan reports MACs in upper case; the stored (lower case) players are matched to them: one
    ' found at a new address is updated, one not found is deleted when asked, an unknown one added.
    <Fact>
    Public Sub PlayerSearchMergesScanResultsIntoThePlayerList()
        Store("0016e80000a2=127.0.0.50", "0016e8000051=127.0.0.51")
        Dim standIn As Process = StartStandIn("127.0.0.52=0016E80000A2", "127.0.0.53=0016E8000053")
        Try
            RunJob(Sub() M.PlayerSearchToolStripMenuItem.PerformClick(),
                   Function(f)
                       Dim d As DialogPlayerScan = CType(f, DialogPlayerScan)
                       ' Returning False until OK is enabled lets RunJob try this step again on
                       ' later polls while the scan runs.
                       If Not d.btnOK.Enabled Then Return False
                       d.chkbAddNew.Checked = True
                       d.chkbDeleteMissing.Checked = True
                       d.chkbStartup.Checked = False
                       d.btnOK.PerformClick()
                       Return True
                   End Function,
                   Press(DialogResult.OK), Press(DialogResult.Yes))
            ' The moved player keeps the name Store gave it, while the added one is named by
            ' MakePlayerNameFromMAC.
            Assert.Equal({"127.0.0.52", "p0016e80000a2"}, {Stored("0016e80000a2").IPAddress, Stored("0016e80000a2").PlayerName})
            Assert.Equal("", Stored("0016e8000051").MACAddress)
            Assert.Equal({"127.0.0.53", QuickSignPro.Main.MakePlayerNameFromMAC("0016e8000053")}, {Stored("0016e8000053").IPAddress, Stored("0016e8000053").PlayerName})
            Assert.NotNull(Node("0016e8000053"))
            Assert.Null(Node("0016e8000051"))
            ' Its OK saved the settings: those it did not touch read back as they were.
            QuickSignPro.My.Settings.Reload()
            ' Reload reads the saved settings back, so the HTTP server port must still be the
            ' value used throughout these tests.
            Assert.Equal("7898", QuickSignPro.My.Settings.httpServerPort)
        Finally
            StopStandIn(standIn)
            Forget("0016e80000a2", "0016e8000053")
        End Try
    End Sub

    ' The idle loop's icons for a player just added: VideoOn while the stand-in plays, VideoOff once
    ' it is stopped (playMode 1, as Stop sets it), NoComm once its address is edited to one where
    ' nothing answers.
    <Fact>
    Public Sub LiveStatusFollowsTheStandIn()
        Dim standIn As Process = StartStandIn("127.0.0.54=0016E8000054")
        Try
            ' The player is added through the menu, so the idle loop polls it like any stored
            ' player.
            RunJob(Sub() M.AddPlayerToolStripMenuItem.PerformClick(), AddDialog("0016e8000054", "127.0.0.54"), Press(DialogResult.OK))
            Dim icon As Func(Of Integer) = Function() Node("0016e8000054").ImageIndex
            Assert.True(WaitUntil(Function() icon() = QuickSignPro.Main.TreeNodeImgIndex.VideoOn))
            Assert.False(M.MP400ACommander.SNMP.SNMPSet("enterprises.nordalia.tsiHD.player.playMode.0", "127.0.0.54", 161, "public", 1, PlayerMP400Av2.ISNMPCommander.Type.stInteger).snmpError)
            Assert.True(WaitUntil(Function() icon() = QuickSignPro.Main.TreeNodeImgIndex.VideoOff))
            ' Edited to an address where nothing answers, it is polled there at once.
            AppFixture.OnUI(Sub() M.SelectTreeNode("0016e8000054"))
            RunJob(Sub() M.EditNameToolStripMenuItem.PerformClick(),
                   Function(f)
                       CType(f, DialogEditPlayer).tbIPAddress.Text = "127.0.0.55"
                       CType(f, DialogEditPlayer).OK_Button.PerformClick()
                       Return True
                   End Function)
            Assert.True(WaitUntil(Function() icon() = QuickSignPro.Main.TreeNodeImgIndex.NoComm))
        Finally
            If Not standIn.HasExited Then StopStandIn(standIn)
            Forget("0016e8000054")
        End Try
    End Sub
End Class
