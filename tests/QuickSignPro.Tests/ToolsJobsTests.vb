Imports System.Reflection
Imports System.Threading
Imports QuickSignPro
Imports Xunit

' Tools jobs (issue 16) opened from the main window's Tools menu; the test works each dialog as a user
' would. Player jobs run against the stand-in, one player per job on 127.0.0.161 to .164; media, the
' playlist and the layout come from ScheduleData.
Public Class ToolsRig
    Implements IDisposable
    Public Shared ReadOnly IPs As String() = {"127.0.0.161", "127.0.0.162", "127.0.0.163", "127.0.0.164"}
    Private ReadOnly mLog As New List(Of String)
    Private ReadOnly mProc As Process

    Public Sub New()
        Dim exe = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "PlayerStandIn", "bin", "Debug", "net48", "PlayerStandIn.exe")
        mProc = New Process With {.StartInfo = New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", IPs.Select(Function(ip) ip & "=" & Mac(ip) & "=Scheduler"))) With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        AddHandler mProc.OutputDataReceived, Sub(s, e)
                                                 SyncLock mLog
                                                     If e.Data IsNot Nothing Then mLog.Add(e.Data)
                                                 End SyncLock
                                             End Sub
        mProc.Start()
        mProc.BeginOutputReadLine()
        Assert.True(SpinWait.SpinUntil(Function() Has("player " & IPs(3)), 20000), "the stand-in did not start")
        AppFixture.OnUI(Sub()
                            For Each ip In IPs
                                PlayerDataObj.Instance().AddPlayer(Mac(ip), ip, "Tools " & ip, PlayerDataObj.AddPlayerOpt.OVERWRITE_IF_EXISTING)
                            Next
                            AppFixture.Main.PopulateTreeView()
                        End Sub)
    End Sub

    Public Shared Function Mac(ip As String) As String
        Return "0016e8000" & ip.Split("."c)(3)
    End Function

    Public Function Has(ParamArray parts As String()) As Boolean
        SyncLock mLog
            Return mLog.Any(Function(l) parts.All(Function(p) l.Contains(p)))
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mProc.Kill()
        mProc.WaitForExit()
        AppFixture.OnUI(Sub()
                            For Each ip In IPs
                                PlayerDataObj.Instance().DeletePlayer(Mac(ip))
                            Next
                            AppFixture.Main.PopulateTreeView()
                            AppFixture.Main.ReloadIdleStatusMonitor()
                        End Sub)
    End Sub
End Class

Public Class ToolsJobsTests
    Implements IClassFixture(Of ScheduleData), IClassFixture(Of ToolsRig)
    Private Const PL As String = ScheduleData.PL
    Private Const LO As String = ScheduleData.LO
    Private Const TUNER As String = "7-1, 45 seconds"
    Private ReadOnly mData As ScheduleData
    Private ReadOnly mRig As ToolsRig

    Public Sub New(data As ScheduleData, rig As ToolsRig)
        mData = data
        mRig = rig
    End Sub

    ' Posts a click (or call) to the UI thread without waiting, as a modal dialog it opens runs there.
    Private Shared Sub Post(a As Action)
        AppFixture.Main.BeginInvoke(a)
    End Sub

    Private Shared Sub UI(a As Action)
        AppFixture.OnUI(a)
    End Sub

    Private Shared Sub Until(cond As Func(Of Boolean), Optional what As String = "")
        Assert.True(SpinWait.SpinUntil(Function()
                                           Thread.Sleep(200)
                                           Return AppFixture.OnUI(cond)
                                       End Function, 120000), what)
    End Sub

    ' The first shown form of type T (that isIt accepts).
    Private Shared Function Shown(Of T As Form)(Optional isIt As Func(Of T, Boolean) = Nothing) As T
        Dim f As T = Nothing
        Until(Function()
                  f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso (isIt Is Nothing OrElse isIt(x)))
                  Return f IsNot Nothing
              End Function, GetType(T).Name)
        Return f
    End Function

    Private Shared Function Open(Of T As Form)(menu As ToolStripMenuItem) As T
        Post(AddressOf menu.PerformClick)
        Return Shown(Of T)()
    End Function

    ' Clicks OK on the next message box.
    Private Shared Sub AnswerOK()
        Dim ok = Function(f As Form) f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "OK")
        Dim box = Shown(Of Form)(Function(f) f.GetType().Name.Contains("MessageBox") AndAlso ok(f) IsNot Nothing)
        UI(Sub() ok(box).PerformClick())
    End Sub

    Private Shared Sub Pick(cb As ComboBox, text As String)
        UI(Sub() cb.SelectedIndex = cb.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString() = text))
    End Sub

    Private Shared Sub PickPlayer(cb As ComboBox, ip As String)
        UI(Sub() cb.SelectedItem = cb.Items.Cast(Of Object)().First(Function(i) i.ToString().EndsWith(", " & ip)))
    End Sub

    Private Shared Sub CallPrivate(o As Object, name As String, ParamArray args As Object())
        Post(Sub() o.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, args))
    End Sub

    Private Shared Function NewDir() As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(AppFixture.UserData, "tools_" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    <Fact>
    Public Sub BasicControlsShowWhatThePlayerHoldsAndLeaveTheBusyState()
        Dim ip = ToolsRig.IPs(0)
        Dim d = Open(Of DialogBasicControls)(AppFixture.Main.BasicControlsToolStripMenuItem)
        PickPlayer(d.cbPlayer, ip)
        ' A row is its label, then its text box or list, then its button.
        Dim row = Function(label As String, nth As Integer) AppFixture.OnUI(Function()
                                                                                Dim all = d.Panel1.Controls.OfType(Of GroupBox)().SelectMany(Function(g) g.Controls.Cast(Of Control)()).ToList()
                                                                                Dim i = Enumerable.Range(0, all.Count).Where(Function(k) TypeOf all(k) Is Label AndAlso all(k).Text = label).ElementAt(nth)
                                                                                Return {all(i + 1), all(i + 2)}
                                                                            End Function)
        ' A click is done once done() holds and the dialog has left its busy state.
        Dim click = Sub(c As Control(), done As Func(Of Boolean))
                        Post(AddressOf CType(c(1), Button).PerformClick)
                        Until(Function() done() AndAlso d.OK_Button.Enabled)
                    End Sub
        Dim read = Function(label As String) As String
                       Dim c = row(label, 0)
                       UI(Sub() c(0).Text = "")
                       click(c, Function() c(0).Text <> "")
                       Return AppFixture.OnUI(Function() c(0).Text)
                   End Function

        Assert.Equal("HDMI (1080p60)", read("Resolution"))
        Assert.Equal("0", read("Time zone (UTC offset)"))
        Pick(CType(row("Time zone (UTC Offset)", 0)(0), ComboBox), "-5")
        click(row("Time zone (UTC Offset)", 0), Function() mRig.Has(ip & " SET", "configSave.0 = 1"))
        Assert.Equal("-5", read("Time zone (UTC offset)"))
        UI(Sub() row("Primary time server", 1)(0).Text = "ntp.example.test")
        click(row("Primary time server", 1), Function() mRig.Has(ip & " SET", "priTimeServer.0 = ntp.example.test"))
        Assert.Equal("ntp.example.test", read("Primary time server"))
        Assert.Equal("15.9 GB", read("Free space"))
        Assert.Equal("Scheduler", read("XAPP version"))
        Assert.Equal("0016E8000161", read("MAC address"))
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.system.timeZone.0 = -5"))
        UI(Sub() d.OK_Button.PerformClick())
        Assert.False(AppFixture.OnUI(Function() d.Visible))
    End Sub

    <Fact>
    Public Sub SetPlayerTimeWritesTheChosenTimeAsUtcSecondsAndReadsItBack()
        Dim ip = ToolsRig.IPs(1)
        Dim d = Open(Of DialogSetTime)(AppFixture.Main.SetPlayerTimeToolStripMenuItem)
        PickPlayer(d.cbPlayer, ip)
        UI(Sub()
               d.rbUseUserTime.Checked = True
               d.dtpDate.Value = #1/7/2030#
               d.dtpTime.Value = #1/7/2030 8:30:00 AM#
           End Sub)
        Post(AddressOf d.btnApply.PerformClick)
        Until(Function() d.btnApply.Enabled AndAlso d.tbMessages.Text.Contains("Set time successful"))
        Dim ticks = CLng((#1/7/2030 8:30:00 AM#.ToUniversalTime() - #1/1/1970#).TotalSeconds)
        Dim zone = (Now - Now.ToUniversalTime()).Hours
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.system.currentClockTicks.0 = " & ticks))
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.system.timeZone.0 = " & zone))
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.system.configSave.0 = 1"))
        Post(AddressOf d.btnGetCurrent.PerformClick)
        Until(Function() d.btnGetCurrent.Enabled AndAlso d.tbMessages.Text.Contains("Get time successful"))
        Assert.Equal(#1/1/1970#.AddSeconds(ticks).AddHours(zone).ToString(), AppFixture.OnUI(Function() d.tbPlayerTime.Text))
        UI(AddressOf d.btnCancel.PerformClick)
    End Sub

    <Fact>
    Public Sub PlayerTimeIsItsUtcSecondsShiftedByItsWholeHourZone()
        Dim ip = ToolsRig.IPs(1)
        Dim snmp = AppFixture.Main.MP400ACommander.SNMP
        snmp.SNMPSet("enterprises.technovare.tsiHD.system.currentClockTicks.0", ip, 161, "public", "946684800", PlayerMP400Av2.ISNMPCommander.Type.SetInt)
        snmp.SNMPSet("enterprises.technovare.tsiHD.system.timeZone.0", ip, 161, "public", "-5", PlayerMP400Av2.ISNMPCommander.Type.SetInt)
        Dim d = Open(Of DialogSetTime)(AppFixture.Main.SetPlayerTimeToolStripMenuItem)
        PickPlayer(d.cbPlayer, ip)
        UI(Sub() d.tbMessages.Clear())
        Post(AddressOf d.btnGetCurrent.PerformClick)
        Until(Function() d.btnGetCurrent.Enabled AndAlso d.tbMessages.Text.Contains("Get time successful"))
        Assert.Equal(#12/31/1999 7:00:00 PM#.ToString(), AppFixture.OnUI(Function() d.tbPlayerTime.Text))
        Assert.Contains("Time zone (UTC offset): -5", AppFixture.OnUI(Function() d.tbMessages.Text))
        UI(AddressOf d.btnCancel.PerformClick)
    End Sub

    <Fact>
    Public Sub VideoOutputReadsAndSetsTheResolutionAndTheModulator()
        Dim ip = ToolsRig.IPs(2)
        Dim d = Open(Of DialogSetVideoOutput)(AppFixture.Main.SetResolutionToolStripMenuItem)
        PickPlayer(d.cbPlayer, ip)
        Post(AddressOf d.btnGetCurrent.PerformClick)
        Until(Function() d.btnGetCurrent.Enabled AndAlso d.txtCurrentRes.Text = "HDMI (1080p60)")
        UI(Sub() d.rb720p.Checked = True)
        Post(AddressOf d.btnApply.PerformClick)
        Until(Function() d.btnApply.Enabled AndAlso d.txtCurrentRes.Text = "HDMI (720p60)")
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.monitor.videoDisplayResolution.0 = 10"))
        Post(AddressOf d.btnGetModulatorSettings.PerformClick)
        Until(Function() d.btnGetModulatorSettings.Enabled AndAlso d.tbCurrentModulator.Text = "Modulator: Disabled")
        UI(Sub()
               d.rbModulatorRF.Checked = True
               d.cbModulatorChannel.SelectedItem = 20
           End Sub)
        Post(AddressOf d.btnApplyModulator.PerformClick)
        Until(Function() d.btnApplyModulator.Enabled AndAlso d.tbCurrentModulator.Text = "Modulator: Enabled, Channel=20")
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.system.modulatorOutputControl.0 = 0"))
        UI(AddressOf d.btnCancel.PerformClick)
    End Sub
End Class
