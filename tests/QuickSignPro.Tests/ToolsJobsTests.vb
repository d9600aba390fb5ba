Imports System.Reflection
Imports System.Threading
Imports QuickSignPro
Imports Xunit

' Tools jobs opened from the main window's Tools menu; the test works each dialog as a user
' would. Player jobs run against the stand-in, one player per job on 127.0.0.161 to .164; media, the
' playlist and the layout come from ScheduleData.
Public Class ToolsRig
    Implements IDisposable
    ''' <summary>
    ''' One player per test, so the log lines asserted by one job cannot come from another. Every
    ''' player gets the Scheduler X-App.
    ''' </summary>
    Public Shared ReadOnly IPs As String() = {"127.0.0.161", "127.0.0.162", "127.0.0.163", "127.0.0.164"}
    ''' <summary>
    ''' Filled from OutputDataReceived on another thread, so every access locks it.
    ''' </summary>
    Private ReadOnly mLog As New List(Of String)
    Private ReadOnly mProc As Process

    Public Sub New()
        Dim exe = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "PlayerStandIn", "bin", "Debug", "net48", "PlayerStandIn.exe")
        ' Each argument is ip=MAC=Scheduler, with the MAC built by Mac.
        mProc = New Process With {.StartInfo = New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", IPs.Select(Function(ip) ip & "=" & Mac(ip) & "=Scheduler"))) With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        AddHandler mProc.OutputDataReceived, Sub(s, e)
                                                 SyncLock mLog
                                                     ' The event delivers Nothing when the output ends;
                                                     ' that is skipped.
                                                     If e.Data IsNot Nothing Then mLog.Add(e.Data)
                                                 End SyncLock
                                             End Sub
        mProc.Start()
        ' BeginOutputReadLine must follow Start, or there is no output stream to read.
        mProc.BeginOutputReadLine()
        ' The line for the last player, .164, is taken as the sign that the process listens; the
        ' wait allows 20 s.
        Assert.True(SpinWait.SpinUntil(Function() Has("player " & IPs(3)), 20000), "the stand-in did not start")
        AppFixture.OnUI(Sub()
                            For Each ip In IPs
                                PlayerDataObj.Instance().AddPlayer(Mac(ip), ip, "Tools " & ip, PlayerDataObj.AddPlayerOpt.OVERWRITE_IF_EXISTING)
                            Next
                            ' PopulateTreeView puts the new players into the main window's tree,
                            ' from which the six-button test selects one.
                            AppFixture.Main.PopulateTreeView()
                        End Sub)
    End Sub

    Public Shared Function Mac(ip As String) As String
        Return "0016e8000" & ip.Split("."c)(3)
    End Function

    ' Whether the stand-in logged a line with all the parts; it logs after it answers, so this waits a while.
    Public Function Has(ParamArray parts As String()) As Boolean
        ' Polls for up to 10 s and returns False if no line ever holds all the parts.
        Return SpinWait.SpinUntil(Function()
                                      SyncLock mLog
                                          Return mLog.Any(Function(l) parts.All(Function(p) l.Contains(p)))
                                      End SyncLock
                                  End Function, 10000)
    End Function

    ''' <summary>
    ''' Kills the process, then removes the players and refreshes the tree and the idle status
    ''' monitor so the main window forgets them.
    ''' </summary>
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
    ''' <summary>
    ''' The grid text that the tuner picker produces for channel 7-1 with duration 45.
    ''' </summary>
    Private Const TUNER As String = "7-1, 45 seconds"
    Private ReadOnly mData As ScheduleData
    Private ReadOnly mRig As ToolsRig

    Public Sub New(data As ScheduleData, rig As ToolsRig)
        mData = data
        mRig = rig
    End Sub

    ' Posts a click (or call) to the UI thread without waiting, as a modal dialog it opens runs there.
    Private Shared Sub Post(a As Action)
        AppFixture.Settle()
        ' BeginInvoke returns at once, so the test can keep polling while the posted click blocks
        ' the UI thread in a modal dialog.
        AppFixture.Main.BeginInvoke(a)
    End Sub

    Private Shared Sub UI(a As Action)
        AppFixture.OnUI(a)
    End Sub

    ''' <summary>
    ''' Sleeps 200 ms before each check and evaluates cond on the UI thread, for up to 120 s; what
    ''' becomes the failure message.
    ''' </summary>
    Private Shared Sub Until(cond As Func(Of Boolean), Optional what As String = "")
        Assert.True(SpinWait.SpinUntil(Function()
                                           Thread.Sleep(200)
                                           Return AppFixture.OnUI(cond)
                                       End Function, 120000), what)
    End Sub

    ' The first shown form of type T (that isIt accepts).
    Private Shared Function Shown(Of T As Form)(Optional isIt As Func(Of T, Boolean) = Nothing) As T
        Dim f As T = Nothing
        ' f is set inside the condition, so the form returned is the one the last successful check
        ' found.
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
        ' The box is recognised by its class name containing "MessageBox" and by having an OK
        ' button; mnemonic "&" is stripped from the caption.
        Dim box = Shown(Of Form)(Function(f) f.GetType().Name.Contains("MessageBox") AndAlso ok(f) IsNot Nothing)
        UI(Sub() ok(box).PerformClick())
    End Sub

    ' Clicks the button of that text on the next message box or file dialog that has one.
    Private Shared Sub Press(text As String)
        Dim button = Function(f As Form) f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = text)
        ' Accepts any visible form from the Windows Forms assembly with a button of that text, not
        ' only message boxes.
        Dim box = Shown(Of Form)(Function(f) f.GetType().Assembly Is GetType(Form).Assembly AndAlso button(f) IsNot Nothing)
        UI(Sub() button(box).PerformClick())
    End Sub

    Private Shared Sub Pick(cb As ComboBox, text As String)
        ' FindIndex gives -1 when nothing matches, which clears the selection.
        UI(Sub() cb.SelectedIndex = cb.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString() = text))
    End Sub

    Private Shared Sub PickPlayer(cb As ComboBox, ip As String)
        ' Player items end in ", " plus the IP. First throws if the player is not listed.
        UI(Sub() cb.SelectedItem = cb.Items.Cast(Of Object)().First(Function(i) i.ToString().EndsWith(", " & ip)))
    End Sub

    Private Shared Sub CallPrivate(o As Object, name As String, ParamArray args As Object())
        ' Posted rather than awaited, so a private method that ends in a message box does not
        ' block the test.
        Post(Sub() o.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, args))
    End Sub

    Private Shared Function NewDir() As String
        ' A fresh folder under UserData for each call, so an earlier copy cannot satisfy the
        ' asserts.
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
        ' A getter's click is done once its box shows a value, a setter's once the stand-in logged the
        ' SET; both once the dialog has left its busy state.
        Dim click = Sub(c As Control(), logged As String)
                        Post(AddressOf CType(c(1), Button).PerformClick)
                        If logged IsNot Nothing Then Assert.True(mRig.Has(ip & " SET", logged))
                        Until(Function() d.OK_Button.Enabled AndAlso (logged IsNot Nothing OrElse c(0).Text <> ""))
                    End Sub
        ' The box is cleared first, so a value from an earlier read cannot end the wait.
        Dim read = Function(label As String) As String
                       Dim c = row(label, 0)
                       UI(Sub() c(0).Text = "")
                       click(c, Nothing)
                       Return AppFixture.OnUI(Function() c(0).Text)
                   End Function

        Assert.Equal("HDMI (1080p60)", read("Resolution"))
        Assert.Equal("0", read("Time zone (UTC offset)"))
        ' The Offset row is the setter. Its SET is followed by a configSave, and reading the
        ' offset row again gives the new value.
        Pick(CType(row("Time zone (UTC Offset)", 0)(0), ComboBox), "-5")
        click(row("Time zone (UTC Offset)", 0), "configSave.0 = 1")
        Assert.Equal("-5", read("Time zone (UTC offset)"))
        ' The second "Primary time server" row (nth 1) is the setter.
        UI(Sub() row("Primary time server", 1)(0).Text = "ntp.example.test")
        click(row("Primary time server", 1), "priTimeServer.0 = ntp.example.test")
        Assert.Equal("ntp.example.test", read("Primary time server"))
        Assert.Equal("15.9 GB", read("Free space"))
        Assert.Equal("Scheduler", read("XAPP version"))
        Assert.Equal("0016E8000161", read("MAC address"))
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.system.timeZone.0 = -5"))
        UI(Sub() d.OK_Button.PerformClick())
        ' OK hides the dialog.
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
        ' The picked local time converted to UTC, in whole seconds since 1970.
        Dim ticks = CLng((#1/7/2030 8:30:00 AM#.ToUniversalTime() - #1/1/1970#).TotalSeconds)
        ' Only whole hours of the local offset are expected, since Hours drops any minutes.
        Dim zone = (Now - Now.ToUniversalTime()).Hours
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.system.currentClockTicks.0 = " & ticks))
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.system.timeZone.0 = " & zone))
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.system.configSave.0 = 1"))
        Post(AddressOf d.btnGetCurrent.PerformClick)
        Until(Function() d.btnGetCurrent.Enabled AndAlso d.tbMessages.Text.Contains("Get time successful"))
        ' The dialog shows the player's UTC seconds shifted by its zone in hours, formatted with
        ' the default ToString.
        Assert.Equal(#1/1/1970#.AddSeconds(ticks).AddHours(zone).ToString(), AppFixture.OnUI(Function() d.tbPlayerTime.Text))
        UI(AddressOf d.btnCancel.PerformClick)
    End Sub

    <Fact>
    Public Sub PlayerTimeIsItsUtcSecondsShiftedByItsWholeHourZone()
        Dim ip = ToolsRig.IPs(1)
        ' Writes the clock and zone straight through the main window's SNMP commander (port 161,
        ' community "public") before the dialog reads them.
        Dim snmp = AppFixture.Main.MP400ACommander.SNMP
        snmp.SNMPSet("enterprises.technovare.tsiHD.system.currentClockTicks.0", ip, 161, "public", "946684800", PlayerMP400Av2.ISNMPCommander.Type.SetInt)
        snmp.SNMPSet("enterprises.technovare.tsiHD.system.timeZone.0", ip, 161, "public", "-5", PlayerMP400Av2.ISNMPCommander.Type.SetInt)
        Dim d = Open(Of DialogSetTime)(AppFixture.Main.SetPlayerTimeToolStripMenuItem)
        PickPlayer(d.cbPlayer, ip)
        ' Cleared so that an earlier "Get time successful" cannot end the wait.
        UI(Sub() d.tbMessages.Clear())
        Post(AddressOf d.btnGetCurrent.PerformClick)
        Until(Function() d.btnGetCurrent.Enabled AndAlso d.tbMessages.Text.Contains("Get time successful"))
        ' 946684800 UTC seconds moved back five hours by the -5 zone.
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
        ' The player first reports HDMI 1080p60.
        Until(Function() d.btnGetCurrent.Enabled AndAlso d.txtCurrentRes.Text = "HDMI (1080p60)")
        UI(Sub() d.rb720p.Checked = True)
        Post(AddressOf d.btnApply.PerformClick)
        Until(Function() d.btnApply.Enabled AndAlso d.txtCurrentRes.Text = "HDMI (720p60)")
        ' Choosing 720p is sent as the value 10 and read back as HDMI (720p60).
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.monitor.videoDisplayResolution.0 = 10"))
        Post(AddressOf d.btnGetModulatorSettings.PerformClick)
        Until(Function() d.btnGetModulatorSettings.Enabled AndAlso d.tbCurrentModulator.Text = "Modulator: Disabled")
        UI(Sub()
               d.rbModulatorRF.Checked = True
               ' The channel list holds integers, so 20 is selected as a number.
               d.cbModulatorChannel.SelectedItem = 20
           End Sub)
        Post(AddressOf d.btnApplyModulator.PerformClick)
        Until(Function() d.btnApplyModulator.Enabled AndAlso d.tbCurrentModulator.Text = "Modulator: Enabled, Channel=20")
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.system.modulatorOutputControl.0 = 0"))
        UI(AddressOf d.btnCancel.PerformClick)
    End Sub

    ' Clicks a button cell of the 6-button grid (the pickers open from it).
    Private Shared Sub CellClick(g As DataGridView, column As String, row As Integer)
        ' DataGridView's protected OnCellContentClick is invoked through reflection. It is posted
        ' because the picker it opens is modal.
        Post(Sub() GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(g, {New DataGridViewCellEventArgs(g.Columns(column).Index, row)}))
    End Sub

    <Fact>
    Public Sub SixButtonSetupPicksSavesMakesTheLoaderSendsRemovesAndOpens()
        Dim ip = ToolsRig.IPs(3)
        UI(Sub()
               ' The preview and first frame the program stores with a video it adds.
               Dim clip = AppFixture.Main.DataManager.DataTableMedia.Table.Rows.Find("sched_clip.mpg")
               clip(11) = PreviewManager.Instance.NoPreviewID
               clip(12) = 0
               ' TreeView1 is private. Of the second-level nodes, the one whose PlayerObj has this
               ' IP is selected, and the jobs below are asserted against that player.
               Dim tv = CType(GetType(QuickSignPro.Main).GetField("TreeView1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(AppFixture.Main), TreeView)
               tv.SelectedNode = tv.Nodes.Cast(Of TreeNode)().SelectMany(Function(r) r.Nodes.Cast(Of TreeNode)()).First(Function(n) TypeOf n.Tag Is PlayerObj AndAlso CType(n.Tag, PlayerObj).IPAddress = ip)
           End Sub)
        Dim d = Open(Of Dialog6ButtonCfg2)(AppFixture.Main.ButtonSetupToolStripMenuItem)
        Dim g = d.DataGridView1
        ' Reads a row as its type column, ": ", then its value column.
        Dim cells = Function(r As Integer) AppFixture.OnUI(Function() CStr(g.Rows(r).Cells(2).Value) & ": " & CStr(g.Rows(r).Cells(3).Value))
        CellClick(g, "colBtnTuner", 0)
        Dim t = Shown(Of DialogSelectTuner)()
        UI(Sub()
               ' A channel of "7-1" and a duration of "45" make the row value "7-1, 45 seconds".
               t.Channel = "7-1"
               t.Duration = "45"
               t.OK_Button.PerformClick()
           End Sub)
        Until(Function() CStr(g.Rows(0).Cells(2).Value) = "tuner")
        Dim setPlaylistAndLayout = Sub(row As Integer)
                                       CellClick(g, "colBtnPlaylistPlusLayout", row)
                                       Dim pk = Shown(Of DialogSelectPlaylistAndLayout)()
                                       Pick(pk.cboxPlaylist, PL)
                                       Pick(pk.cboxLayout, LO)
                                       UI(AddressOf pk.OK_Button.PerformClick)
                                       Until(Function() CStr(g.Rows(row).Cells(2).Value) = "playlist+layout")
                                   End Sub
        Dim setPlaylist = Sub(row As Integer)
                              CellClick(g, "colBtnPlaylist", row)
                              Dim p = Shown(Of DialogSelectPlaylist)()
                              UI(Sub()
                                     p.ListBox1.SelectedItem = PL
                                     p.OK_Button.PerformClick()
                                 End Sub)
                              Until(Function() CStr(g.Rows(row).Cells(2).Value) = "playlist")
                          End Sub
        ' Rows end up as: 0 tuner, 1 playlist+layout, 2 video, 3 playlist, 4 unset, 5 playlist, 6
        ' (the idle loop) playlist+layout.
        setPlaylistAndLayout(1)
        CellClick(g, "colBtnVideo", 2)
        Dim v = Shown(Of DialogSelectVideo)()
        UI(Sub()
               v.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "sched_clip.mpg").Selected = True
               v.OK_Button.PerformClick()
           End Sub)
        Until(Function() CStr(g.Rows(2).Cells(2).Value) = "video")
        setPlaylist(3)
        ' Button 6 a playlist and the idle loop a playlist with a layout: each keeps its own name.
        setPlaylist(5)
        setPlaylistAndLayout(6)
        ' Only the first five rows are compared.
        Assert.Equal({"tuner: " & TUNER, "playlist+layout: " & PL & "+" & LO, "video: sched_clip.mpg", "playlist: " & PL, "<not set>: <not set>"}, Enumerable.Range(0, 5).Select(cells))

        Post(AddressOf d.btnSave.PerformClick)
        Dim sv = Shown(Of DialogSaveButtonConfig)()
        UI(Sub()
               sv.ConfigurationName = "Test Tools Cfg"
               sv.OK_Button.PerformClick()
           End Sub)
        ' The dialog's title label takes the saved name once the save is done.
        Until(Function() d.Label1.Text = "Button Configuration: Test Tools Cfg")
        ' Column 2 of the button config row holds the serialized configuration; entry 1 keeps the
        ' playlist and layout joined by "+".
        Dim saved = MP500ButtonConfiguration.DeSerialize(AppFixture.OnUI(Function() CStr(AppFixture.Main.DataManager.DataTableButtonConfig.Table.Rows.Find("Test Tools Cfg")(2))))
        Assert.Equal(PL & "+" & LO, saved.ButtonConfigurationList(1).SourceValue)

        ' The loader folder: media and playlists (h + button number + 2) at the top, the layout page
        ' with its browser playlist (h + button number + 9), xappcfg.txt under browser.
        Dim dir = NewDir()
        Post(AddressOf d.btnUSBFlashDriveLoader.PerformClick)
        Dim u = Shown(Of DialogButtonUSBLoader)()
        ' DoCopy is private and posted. OK on its completion box, then Button1 closes the loader
        ' dialog.
        CallPrivate(u, "DoCopy", dir)
        AnswerOK()
        UI(AddressOf u.Button1.PerformClick)
        Dim f = Function(name As String) IO.Path.Combine(dir, name)
        Assert.Equal(IO.File.ReadAllBytes(mData.Clip), IO.File.ReadAllBytes(f("sched_clip.mpg")))
        Assert.Equal(IO.File.ReadAllBytes(mData.Pic), IO.File.ReadAllBytes(f("sched_pic.png")))
        ' Worked names: button 2 (row 1) gives h4 and h11, button 4 gives h6, button 6 gives h8,
        ' and the idle loop counted as 7 gives h9 and h16. They are sorted ordinally, so "h11" and
        ' "h16" come before "h4".
        Assert.Equal({"h11", "h16", "h4", "h6", "h8", "h9"}, IO.Directory.GetFiles(dir, "h*").Select(AddressOf IO.Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal))
        ' The page for button 2 is named with its number: Test_Sched_Layout2.html; the idle loop's
        ' page is Layout7.
        Assert.Contains("ENTRY1 = BROWSER, Test_Sched_Layout2.html", IO.File.ReadAllText(f("h11")))
        Assert.True(IO.File.Exists(f("browser/Test_Sched_Layout2.html")))
        Assert.Contains("VIDEO, sched_clip.mpg", IO.File.ReadAllText(f("h6")))
        Assert.Contains("VIDEO, sched_clip.mpg", IO.File.ReadAllText(f("h8")))
        Assert.Contains("ENTRY1 = BROWSER, Test_Sched_Layout7.html", IO.File.ReadAllText(f("h16")))
        ' One line per button plus loopVideo. The tuner keeps channel and seconds, buttons with a
        ' layout point at their page playlist, and the unset row 4 gives an empty video5.
        Assert.Equal("video1=tuner,7-1,45|video2=H11|video3=sched_clip.mpg|video4=H6|video5=|video6=H8|loopVideo=H16|", IO.File.ReadAllText(f("browser/xappcfg.txt")).Replace(vbCrLf, "|"))
        Assert.Equal("CopyMode,smartCopy" & vbCrLf, IO.File.ReadAllText(f("USB.CONF")))

        ' Sent with the tuner button only, the player fetches just xappcfg.txt and reboots.
        For Each r In {1, 2, 3, 5, 6}
            ' Clears every row but the tuner (row 0) and the unset row 4.
            CellClick(g, "colBtnClear", r)
        Next
        ' Row 6 is cleared last, so waiting on it waits for the whole loop.
        Until(Function() CStr(g.Rows(6).Cells(2).Value) = "<not set>")
        Post(AddressOf d.btnSetVideos.PerformClick)
        Dim st = Shown(Of DialogStatus)(Function(x) x.OK_Button.Enabled)
        Assert.Contains("Set 6 button configuration completed successfully", AppFixture.OnUI(Function() st.tbMessages.Text))
        UI(AddressOf st.OK_Button.PerformClick)
        ' With only the tuner set, the player fetches just xappcfg.txt over HTTP, on any port, and
        ' then reboots.
        Assert.True(mRig.Has(ip & " fetched http://", "/xappcfg.txt: "))
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.system.rebootSystem.0 = 1"))
        Post(AddressOf d.btnDisable6Button.PerformClick)
        st = Shown(Of DialogStatus)(Function(x) x.OK_Button.Enabled)
        Assert.Contains("Disable 6 button interface completed successfully", AppFixture.OnUI(Function() st.tbMessages.Text))
        UI(AddressOf st.OK_Button.PerformClick)
        ' Disabling the interface deletes xappcfg.txt on the player.
        Assert.True(mRig.Has(ip & " SET enterprises.nordalia.tnet300.media.deleteMediaFile.0 = xappcfg.txt"))

        Post(AddressOf d.btnOpen.PerformClick)
        Dim op = Shown(Of DialogOpenButtonConfig)()
        UI(Sub()
               op.ListBox1.SelectedItem = "Test Tools Cfg"
               op.OK_Button.PerformClick()
           End Sub)
        ' Opening the saved configuration puts the cleared rows back; row 3 is waited on, and row
        ' 1 is checked after.
        Until(Function() CStr(g.Rows(3).Cells(2).Value) = "playlist")
        Assert.Equal("playlist+layout: " & PL & "+" & LO, cells(1))
        ' Removes the configuration row and writes the table, so reruns start without it.
        ScheduleJobsTests.Remove(AppFixture.Main.DataManager.DataTableButtonConfig, "Test Tools Cfg")
        UI(AddressOf d.OK_Button.PerformClick)
    End Sub

    <Fact>
    Public Sub XappcfgLinesFollowEachButtonsSourceAndPlayMode()
        Dim cfg As New MP500ButtonConfiguration
        Dim b = Sub(enabled As Boolean, type As String, value As String, mode As String) cfg.ButtonConfigurationList.Add(New MP500SingleButtonConfig With {.Enabled = enabled, .SourceType = type, .SourceValue = value, .PlayMode = mode})
        b(False, "video", "a.mpg", "loop")
        b(True, "tuner", "5-1, play always", "play once")
        b(True, "playlist", PL, "loop")
        b(True, "playlist+layout", PL & "+" & LO, "loop")
        b(True, "video", "<not set>", "play once")
        b(True, "tuner", "9-2, 30 seconds", "loop")
        cfg.IdleLoopConfiguration = New MP500IdleLoopConfig With {.Enabled = True, .SourceType = "tuner", .SourceValue = "3-1, 20 seconds"}
        ' Buttons are numbered from 1. A disabled button and a "<not set>" value give an empty
        ' line. "play always" becomes duration 0. Button 3's playlist is H5 (3+2) and button 4's
        ' playlist with layout is H13 (4+9). The idle tuner line keeps only the channel. The
        ' trailing CrLf leaves the final empty element.
        Assert.Equal({"video1=", "video2=tuner,5-1,0", "mode2=1", "video3=H5", "mode3=1", "video4=H13", "video5=", "video6=tuner,9-2,30", "mode6=1", "loopVideo=tuner,3-1", ""},
                     cfg.MakeConfigFile().Split({vbCrLf}, StringSplitOptions.None))
        cfg.IdleLoopConfiguration = New MP500IdleLoopConfig With {.Enabled = True, .SourceType = "playlist+layout", .SourceValue = PL & "+" & LO}
        ' An idle loop with playlist and layout points at H16 (7+9).
        Assert.EndsWith("loopVideo=H16" & vbCrLf, cfg.MakeConfigFile())
    End Sub

    <Fact>
    Public Sub UsbLoaderWritesMediaThePlaylistAndTheLayoutPageIntoTheFolder()
        Dim d = Open(Of DialogUSBLoader)(AppFixture.Main.USBFlashDriveLoaderToolStripMenuItem)
        Pick(d.cboxPlaylist, PL)
        Pick(d.cboxTemplate, LO)
        Dim dir = NewDir()
        CallPrivate(d, "DoCopy", dir)
        AnswerOK()
        Dim f = Function(name As String) IO.Path.Combine(dir, name)
        ' The whole folder: the two media files, the playlist h2, the page playlist h5 and
        ' USB.CONF; the page itself is under "browser".
        Assert.Equal({"USB.CONF", "h2", "h5", "sched_clip.mpg", "sched_pic.png"}, IO.Directory.GetFiles(dir).Select(AddressOf IO.Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal))
        Assert.Equal(IO.File.ReadAllBytes(mData.Clip), IO.File.ReadAllBytes(f("sched_clip.mpg")))
        Dim h2 = IO.File.ReadAllText(f("h2"))
        Assert.Contains("ENTRY1 = VIDEO, sched_clip.mpg", h2)
        ' The image item keeps the playlist's duration of 10 and fills the screen.
        Assert.Contains("ENTRY2 = PICTURE, sched_pic.png, xleft=0, yupper=0, xsize=100, ysize=100, duration=10", h2)
        Assert.Equal("[Control]|PlaylistVersion = 2.0|LayerType = Browser|[List]|ENTRY1 = BROWSER,Test_Sched_Layout.html|", IO.File.ReadAllText(f("h5")).Replace(vbCrLf, "|"))
        Assert.True(IO.File.Exists(f("browser/Test_Sched_Layout.html")))
        ' USB.CONF removes any button configuration, sets smart copy and plays the page playlist.
        Assert.Equal("DeleteButtonConfig|CopyMode,smartCopy|PlayPlaylist,h5|", IO.File.ReadAllText(f("USB.CONF")).Replace(vbCrLf, "|"))

        ' Playlist only: no page, and the player starts h2.
        Dim dir2 = NewDir()
        ' The box is unticked again after the copy, so the dialog is left as it was.
        UI(Sub() d.chkbPlaylistOnly.Checked = True)
        CallPrivate(d, "DoCopy", dir2)
        AnswerOK()
        UI(Sub() d.chkbPlaylistOnly.Checked = False)
        Assert.False(IO.File.Exists(IO.Path.Combine(dir2, "h5")))
        Assert.EndsWith("PlayPlaylist,h2" & vbCrLf, IO.File.ReadAllText(IO.Path.Combine(dir2, "USB.CONF")))
        UI(AddressOf d.Cancel_Button.PerformClick)
    End Sub

    <Fact>
    Public Sub WebLoaderSavesOpensAndPublishesItsProject()
        Dim d = Open(Of DialogWebLoader)(AppFixture.Main.WebLoaderToolStripMenuItem)
        ' One folder for the published output and another for the project file.
        Dim dir = NewDir(), proj = IO.Path.Combine(NewDir(), "project.xml")
        Pick(d.cbDefaultPL, PL)
        Pick(d.cbDefaultLayout, LO)
        Post(AddressOf d.btnNewSchedule.PerformClick)
        Dim s = Shown(Of DialogWLSchedule)()
        Pick(s.cbPlaylistName, PL)
        Pick(s.cbLayoutName, LO)
        UI(Sub()
               s.dtpStartDate.Value = #1/7/2030#
               s.dtpStopDate.Value = #1/13/2030#
               s.chkbEnableDaily.Checked = True
               s.btnWeekDays.PerformClick()
               ' Lines typed with CrLf are stored with plain line feeds, as the <t1> assert shows.
               s.tbMonday.Text = "start,8:45a" & vbCrLf & "stop,5:15p"
               s.OK_Button.PerformClick()
           End Sub)
        Until(Function() d.DataGridView1.Rows.Count = 1)
        UI(Sub()
               d.tbWebFolderURL.Text = "http://127.0.0.1/web"
               d.tbOutputFolder.Text = dir
               d.tbProjectFile.Text = proj
               ' Save writes the project XML to tbProjectFile. Weekdays set m and f but not su.
               d.SaveToolStripMenuItem.PerformClick()
           End Sub)
        Dim x = XDocument.Load(proj).Root
        Assert.Equal({"http://127.0.0.1/web", dir, PL, LO}, {x.<url>.Value, x.<output_folder>.Value, x.<default_pl>.Value, x.<default_layout>.Value})
        Dim sx = x.<schedule>.Single()
        Assert.Equal({PL, LO, "true", "true", "true", "false"}, {sx.<plname>.Value, sx.<layout_name>.Value, sx.<daily_enabled>.Value, sx.@m, sx.@f, sx.@su})
        ' The start is midnight of the start date; the end is 23:59 of the stop date.
        Assert.StartsWith("2030-01-07T00:00:00", sx.@start)
        Assert.StartsWith("2030-01-13T23:59:00", sx.@end)
        Assert.Equal("start,8:45a" & vbLf & "stop,5:15p", sx.<t1>.Value)

        ' New over a change, Yes to saving, then Save As cancelled: the project stays.
        UI(Sub()
               ' With no project file, saving after the Yes becomes Save As, which is then
               ' cancelled; the changed URL gives New something to ask about.
               d.tbProjectFile.Text = ""
               d.tbWebFolderURL.Text = "http://127.0.0.1/changed"
           End Sub)
        Post(AddressOf d.NewToolStripMenuItem.PerformClick)
        Press("Yes")
        Press("Cancel")
        AppFixture.Settle()
        ' Output folder and schedule grid are untouched after the cancel.
        Assert.Equal({dir, "1"}, AppFixture.OnUI(Function() {d.tbOutputFolder.Text, CStr(d.DataGridView1.Rows.Count)}))
        UI(Sub()
               d.tbProjectFile.Text = proj
               d.tbWebFolderURL.Text = "http://127.0.0.1/web"
           End Sub)

        ' With the saved path and URL back, New is clicked through UI and waited on; it must clear
        ' the dialog without any prompt.
        UI(AddressOf d.NewToolStripMenuItem.PerformClick)
        Assert.Equal({"", "0"}, AppFixture.OnUI(Function() {d.tbOutputFolder.Text, CStr(d.DataGridView1.Rows.Count)}))
        ' OpenProjectFile is private and posted. The wait checks the folder, the grid and the
        ' default layout.
        CallPrivate(d, "OpenProjectFile", proj)
        Until(Function() d.tbOutputFolder.Text = dir AndAlso d.DataGridView1.Rows.Count = 1 AndAlso d.cbDefaultLayout.Text = LO)

        ' Publish writes the descriptor first, so it always asks before copying over.
        Post(AddressOf d.btnPublish.PerformClick)
        ' Two OK boxes are answered before the publish ends.
        AnswerOK()
        AnswerOK()
        Until(Function() d.btnPublish.Enabled)
        ' Unlike the scheduler publish, everything lands flat in the folder root, with the
        ' descriptor as content.xml.
        Assert.Equal({"Test_Sched_Layout.html", "USB.CONF", "command.txt", "content.xml", "sched_clip.mpg", "sched_pic.png"},
                     IO.Directory.GetFiles(dir).Select(AddressOf IO.Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal))
        Dim html = IO.Path.Combine(dir, "Test_Sched_Layout.html")
        Dim c = XDocument.Load(IO.Path.Combine(dir, "content.xml")).Root
        Dim files = c.<files>.<f_items>.<file_item_element>
        Assert.Equal({"vid sched_clip.mpg 5000", "img sched_pic.png " & New IO.FileInfo(mData.Pic).Length, "html Test_Sched_Layout.html " & New IO.FileInfo(html).Length},
                     files.Select(Function(e) e.<type>.Value & " " & e.<file>.Value & " " & e.<size>.Value))
        Using md5 = System.Security.Cryptography.MD5.Create(), fs = IO.File.OpenRead(html)
            Assert.Equal(BitConverter.ToString(md5.ComputeHash(fs)).Replace("-", "").Substring(0, 4).ToLower(), files(2).<hash>.Value)
        End Using
        ' The id is 32 hex digits, and command.txt carries the same id.
        Assert.Matches("^[0-9a-fA-F]{32}$", c.<id>.Value)
        Assert.Equal("contentId," & c.<id>.Value & vbCrLf, IO.File.ReadAllText(IO.Path.Combine(dir, "command.txt")))
        ' USB.CONF sets the call-home address from the URL box and an interval of 900.
        Assert.Equal("callHomeAddress,http://127.0.0.1/web|callHomeInterval,900|", IO.File.ReadAllText(IO.Path.Combine(dir, "USB.CONF")).Replace(vbCrLf, "|"))
        Dim item = c.<schedule>.<sched_items>.<sched_item_element>.Single()
        Assert.Equal({"0", "0", "0", "0"}, {c.<schedule>.<default_pindex>.Value, c.<schedule>.<default_lindex>.Value, item.<pindex>.Value, item.<lindex>.Value})
        ' Only Monday has triggers: "8:45a" is 8:45 and "5:15p" is 17:15, with start written as on
        ' and stop as off.
        Assert.Equal({"mon on 8:45", "mon off 17:15"}, item.<day_items>.<day_item_element>.Select(Function(e) e.<day>.Value & " " & e.<mode>.Value & " " & e.<time>.Value))

        ' The playlist's image gone from disk: publish names it and copies nothing.
        IO.File.Move(mData.Pic, mData.Pic & ".away")
        Try
            Post(AddressOf d.btnPublish.PerformClick)
            Dim report = Shown(Of DialogLongMessage)()
            Assert.Contains("File not found: " & mData.Pic, AppFixture.OnUI(Function() report.tbMessage.Text))
            UI(AddressOf report.OK_Button.PerformClick)
            Until(Function() d.btnPublish.Enabled)
        Finally
            IO.File.Move(mData.Pic & ".away", mData.Pic)
        End Try
        ' The column count is taken before closing. Reopening must give back the same dialog
        ' instance with the same count.
        Dim columns = AppFixture.OnUI(Function() d.DataGridView1.Columns.Count)
        Post(AddressOf d.Cancel_Button.PerformClick)
        Until(Function() Not d.Visible)
        ' Opened again, it shows each column once.
        Assert.Same(d, Open(Of DialogWebLoader)(AppFixture.Main.WebLoaderToolStripMenuItem))
        Assert.Equal(columns, AppFixture.OnUI(Function() d.DataGridView1.Columns.Count))
        Post(AddressOf d.Cancel_Button.PerformClick)
        Until(Function() Not d.Visible)
    End Sub
End Class
