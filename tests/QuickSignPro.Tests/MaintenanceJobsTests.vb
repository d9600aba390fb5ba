Imports System.Reflection
Imports System.Threading
Imports Xunit

' Maintenance jobs as the Maintenance menu runs them, against the player stand-in on
' 127.0.0.71. Firmware Upgrade shows only in maintenance mode, behind the maintenance password: its
' tests begin behind that check, making the dialog as Main does once the mode is on.
Public Class MaintenanceJobsTests
    Private Const Mac As String = "0016e8000071"
    Private Const Ip As String = "127.0.0.71"
    Private Const Mac2 As String = "0016e8000072"
    Private Const Ip2 As String = "127.0.0.72"
    ''' <summary>
    ''' Holds every stdout line the PlayerStandIn process prints. Lines are added from the process's
    ''' output event thread, so each read and write takes a SyncLock on the list, and the asserts
    ''' search it through Logged.
    ''' </summary>
    Private ReadOnly mLog As New List(Of String)

    ''' <summary>
    ''' BeginInvoke on this form queues work onto the UI thread without waiting for it. That lets a
    ''' test drive a modal dialog while the job that opened it is still running.
    ''' </summary>
    Private Shared ReadOnly Property M As QuickSignPro.Main
        Get
            Return AppFixture.Main
        End Get
    End Property

    ''' <summary>
    ''' Runs job on the stand-in's player (its X-App version xapp) stored in the program: open shows the
    ''' dialog as a click does, work acts on it once shown; the dialog is closed after. two adds a
    ''' second player, Maint2 on Ip2.
    ''' </summary>
    Private Sub Run(Of T As Form)(ByVal xapp As String, ByVal open As Action, ByVal work As Action(Of T), Optional ByVal two As Boolean = False)
        ' The path climbs five directories from the test output folder to the PlayerStandIn net48
        ' build, which is started under mono; if either is missing, p.Start throws.
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "PlayerStandIn", "bin", "Debug", "net48", "PlayerStandIn.exe")
        Dim p As New Process With {.StartInfo = New ProcessStartInfo("mono", """" & exe & """ " & Ip & "=" & Mac & "=" & xapp & If(two, " " & Ip2 & "=" & Mac2, "")) With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        AddHandler p.OutputDataReceived, Sub(s, e)
                                             SyncLock mLog
                                                 ' Data is Nothing on the event raised when the
                                                 ' stream closes, so that event adds nothing.
                                                 If e.Data IsNot Nothing Then mLog.Add(e.Data)
                                             End SyncLock
                                         End Sub
        p.Start()
        ' Must follow Start; from here each output line reaches the handler above.
        p.BeginOutputReadLine()
        ' Players are registered on the UI thread before any dialog opens, so the dialogs list
        ' them. Each is deleted again in Finally.
        AppFixture.OnUI(Sub() PlayerDataObj.Instance().AddPlayer(Mac, Ip, "Maint", PlayerDataObj.AddPlayerOpt.OVERWRITE_IF_EXISTING))
        If two Then AppFixture.OnUI(Sub() PlayerDataObj.Instance().AddPlayer(Mac2, Ip2, "Maint2", PlayerDataObj.AddPlayerOpt.OVERWRITE_IF_EXISTING))
        Dim d As T = Nothing
        Try
            ' Waits up to 20 s for a "player <ip>" line. With two players it waits for Ip2's line
            ' instead.
            Assert.True(SpinWait.SpinUntil(Function() Logged("player " & If(two, Ip2, Ip)), 20000), "the stand-in did not start")
            ' open runs through BeginInvoke because ShowDialog blocks until the dialog closes.
            ' opened completes only once open returns, which the close loop below uses as its
            ' signal.
            Dim opened As IAsyncResult = M.BeginInvoke(open)
            Assert.True(SpinWait.SpinUntil(Function()
                                               ' Only a visible form of type T counts, so a hidden
                                               ' instance left over from an earlier test is
                                               ' skipped.
                                               d = AppFixture.OnUI(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible))
                                               Return d IsNot Nothing
                                           End Function, 30000), GetType(T).Name & " did not open")
            ' work runs on the test thread, so every control access inside it has to go through
            ' AppFixture.OnUI.
            work(d)
            ' The dialog allows closing just after its last message.
            Assert.True(SpinWait.SpinUntil(Function()
                                               ' Close is retried every 200 ms for up to 10 s.
                                               ' Success is judged by open having returned, not by
                                               ' Visible.
                                               AppFixture.OnUI(Sub() If d.Visible Then d.Close())
                                               Thread.Sleep(200)
                                               Return opened.IsCompleted
                                           End Function, 10000), "the dialog did not close")
        Finally
            ' Runs even after a failed assert. It stops the player process and removes both
            ' players, so the next test starts without them.
            p.Kill()
            p.WaitForExit()
            AppFixture.OnUI(Sub() PlayerDataObj.Instance().DeletePlayer(Mac))
            If two Then AppFixture.OnUI(Sub() PlayerDataObj.Instance().DeletePlayer(Mac2))
        End Try
    End Sub

    ''' <summary>
    ''' Plain substring match on any captured line, so a check only proves presence, never order or
    ''' count.
    ''' </summary>
    Private Function Logged(ByVal part As String) As Boolean
        SyncLock mLog
            Return mLog.Any(Function(l) l.Contains(part))
        End SyncLock
    End Function

    ''' <summary>
    ''' Clicks b as the user does, without waiting for what it opens; returns where the job's
    ''' messages in box begin (the dialogs keep those of earlier runs).
    ''' </summary>
    Private Shared Function Click(ByVal b As Button, Optional ByVal box As TextBox = Nothing) As Integer
        ' The mark is taken before the click, so WaitFor searches only text this click appends. It
        ' is 0 when there is no box.
        Dim mark As Integer = If(box Is Nothing, 0, AppFixture.OnUI(Function() box.TextLength))
        ' The click is queued, not awaited. A handler that shows a confirmation box therefore
        ' leaves the test thread free to answer it with Answer.
        M.BeginInvoke(New Action(AddressOf b.PerformClick))
        Return mark
    End Function

    ''' <summary>Answers the confirmation box showing with the button named.</summary>
    Private Shared Sub Answer(ByVal name As String)
        ' Button text is compared with "&" removed, so a mnemonic label "&Yes" matches "Yes".
        Dim find = Function(f As Form) f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = name)
        Assert.True(SpinWait.SpinUntil(Function() AppFixture.OnUI(Function()
                                                                      ' Finding the box and clicking its button happen in
                                                                      ' one UI-thread call, so the box cannot close
                                                                      ' between the two. Only visible forms whose type
                                                                      ' name contains "MessageBox" and that carry the
                                                                      ' named button qualify.
                                                                      Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name.Contains("MessageBox") AndAlso find(f) IsNot Nothing)
                                                                      If box IsNot Nothing Then find(box).PerformClick()
                                                                      Return box IsNot Nothing
                                                                  End Function), 20000), "no box with " & name)
    End Sub

    Private Shared Sub WaitFor(ByVal box As TextBox, ByVal mark As Integer, ByVal text As String)
        ' Waits up to two minutes, the longest wait in these tests. On timeout the whole box text
        ' becomes the failure message.
        Assert.True(SpinWait.SpinUntil(Function() AppFixture.OnUI(Function() box.Text.Substring(mark).Contains(text)), 120000), box.Text)
    End Sub

    ''' <summary>As Main opens it once maintenance mode is on, for the player selected.</summary>
    Private Shared Sub OpenFirmwareUpgrade()
        ' Called on the default My.Forms instance before ShowDialog, so the same instance opens
        ' with Mac already selected.
        QuickSignPro.My.Forms.DialogFirmwareUpgrade.PresetSelectedPlayer(Mac)
        QuickSignPro.My.Forms.DialogFirmwareUpgrade.ShowDialog()
    End Sub

    <Fact>
    Public Sub FirmwareUpgradeServesTheFileThenRebootsTheBurnedPlayer()
        ' The firmware file is 4096 zero bytes under the user-data directory. The player process
        ' logs each download with its size, hence the "4096 bytes" check below.
        Dim bin As String = IO.Path.Combine(IO.Directory.CreateDirectory(AppFixture.UserData).FullName, "mp500fw.bin")
        IO.File.WriteAllBytes(bin, New Byte(4095) {})
        Run(Of DialogFirmwareUpgrade)("", AddressOf OpenFirmwareUpgrade, Sub(d)
                                                                       ' The path is typed straight into the textbox,
                                                                       ' skipping any file picker.
                                                                       AppFixture.OnUI(Sub() d.tbFirmware.Text = bin)
                                                                       WaitFor(d.tbMessage, Click(d.btnStartFirmware, d.tbMessage), "Firmware/software upgrade operation completed successfully")
                                                                   End Sub)
        ' Logged checks only that these lines are present, not their order.
        Assert.True(Logged("firmwareUpgradeAddress.0 = http://"))
        Assert.True(Logged("/mp500fw.bin: 4096 bytes"))
        Assert.True(Logged(Ip & " SET enterprises.nordalia.tnet300.system.rebootSystem.0 = 1"))
    End Sub

    <Fact>
    Public Sub SoftwareUpgradeSetsTheSoftwareAddress()
        ' The tar comes from the browser folder beside the application. The player process reports
        ' its download as 10240 bytes, checked below.
        Dim tar As String = IO.Path.Combine(Application.StartupPath, "browser", "bp415M_ce.tar")
        Run(Of DialogFirmwareUpgrade)("", AddressOf OpenFirmwareUpgrade, Sub(d)
                                                                       AppFixture.OnUI(Sub() d.tbSoftware.Text = tar)
                                                                       WaitFor(d.tbMessage, Click(d.btnStartSoftware, d.tbMessage), "Firmware/software upgrade operation completed successfully")
                                                                   End Sub)
        Assert.True(Logged("softwareUpgradeAddress.0 = http://"))
        Assert.True(Logged("/bp415M_ce.tar: 10240 bytes"))
    End Sub

    <Fact>
    Public Sub FormatFlashCardThenLoadsSplashScreenAndSystemFiles()
        Run(Of DialogFormatFlashCard)("", Sub() M.FormatFlashCardToolStripMenuItem.PerformClick(),
                                      Sub(d)
                                          ' cbPlayer holds PlayerObj items, picked by IPAddress.
                                          ' Single throws unless exactly one item has Ip.
                                          AppFixture.OnUI(Sub() d.cbPlayer.SelectedItem = d.cbPlayer.Items.Cast(Of PlayerObj)().Single(Function(p) p.IPAddress = Ip))
                                          ' The mark is taken before the confirmation is answered,
                                          ' so messages written after "Yes" still fall after it.
                                          Dim mark As Integer = Click(d.btnStartFormat, d.tbMessages)
                                          Answer("Yes")
                                          WaitFor(d.tbMessages, mark, "Firmware/software upgrade operation completed successfully")
                                      End Sub)
        Assert.True(Logged("formatMedia.0 = 0"))
        Assert.True(Logged("mediaStatus.0 = 0000000064B"))
        ' Each of these checks only a substring of one logged SET or download line.
        Assert.True(Logged("80.0 = YOUR_SPLASH_PASSCODE;downloadsplash;http://"))
        Assert.True(Logged("/splashscreen.jpg: "))
        Assert.True(Logged("/bp415M_ce.tar: 10240 bytes"))
    End Sub

    Private Shared Sub PickPlayer(ByVal d As DialogLoadXAPP)
        ' Items are matched by their display text ending in Ip, since the test treats them as
        ' Object here. Single requires exactly one match.
        AppFixture.OnUI(Sub() d.cbPlayer.SelectedItem = d.cbPlayer.Items.Cast(Of Object)().Single(Function(i) i.ToString().EndsWith(Ip)))
    End Sub

    <Fact>
    Public Sub LoadXAppSendsTheDownloadCommandAndReboots()
        Run(Of DialogLoadXAPP)("", Sub() M.LoadApplicationToolStripMenuItem1.PerformClick(),
                               Sub(d)
                                   PickPlayer(d)
                                   ' FindStringExact finds the exact "Scheduler" entry, and the
                                   ' download line below must name Scheduler.tgz.
                                   AppFixture.OnUI(Sub() d.cboxStandard.SelectedIndex = d.cboxStandard.FindStringExact("Scheduler"))
                                   WaitFor(d.tbMessage, Click(d.btnLoadApp, d.tbMessage), "New application will be in place after player has completed reboot")
                               End Sub)
        Assert.True(Logged("80.0 = <xapp-passcode>;downloadxapp;http://"))
        Assert.True(Logged("/Scheduler.tgz: "))
        Assert.True(Logged(Ip & " SET enterprises.nordalia.tnet300.system.rebootSystem.0 = 1"))
    End Sub

    <Fact>
    Public Sub EraseXAppSendsTheEraseCommandAndReboots()
        ' Here the player process receives "Scheduler" as the player's X-App version, unlike the
        ' load test, which passes "".
        Run(Of DialogLoadXAPP)("Scheduler", Sub() M.LoadApplicationToolStripMenuItem1.PerformClick(),
                               Sub(d)
                                   PickPlayer(d)
                                   Dim mark As Integer = Click(d.btnEraseApplication, d.tbMessage)
                                   ' The erase button's confirmation offers OK rather than Yes.
                                   Answer("OK")
                                   WaitFor(d.tbMessage, mark, "Application will be removed once player has completed reboot")
                               End Sub)
        Assert.True(Logged("80.0 = <xapp-passcode>;erasexapp"))
        Assert.True(Logged(Ip & " SET enterprises.nordalia.tnet300.system.rebootSystem.0 = 1"))
    End Sub

    <Fact>
    Public Sub XAppVersionIsReadFromThePlayerAndInfoShowsTheDefinition()
        Run(Of DialogLoadXAPP)("Scheduler", Sub() M.LoadApplicationToolStripMenuItem1.PerformClick(),
                               Sub(d)
                                   PickPlayer(d)
                                   ' No mark is needed; the test instead polls until the version
                                   ' box shows the "Scheduler" it passed to the player process and
                                   ' Load is enabled.
                                   Click(d.btnGetVersion)
                                   Assert.True(SpinWait.SpinUntil(Function() AppFixture.OnUI(Function() d.tbXAPPVersion.Text = "Scheduler" AndAlso d.btnLoadApp.Enabled), 20000))
                                   AppFixture.OnUI(Sub() d.cboxStandard.SelectedIndex = d.cboxStandard.FindStringExact("Scheduler"))
                                   ' The info dialog opens for the standard entry just selected.
                                   ' Its name label and description are then compared as one
                                   ' two-element array.
                                   Click(d.btnInfo)
                                   Dim info As DialogXAPPInfo = Nothing
                                   Assert.True(SpinWait.SpinUntil(Function()
                                                                      info = AppFixture.OnUI(Function() Application.OpenForms.OfType(Of DialogXAPPInfo)().FirstOrDefault(Function(f) f.Visible))
                                                                      Return info IsNot Nothing
                                                                  End Function, 20000))
                                   Assert.Equal({"Name: Scheduler", "Plays the schedules loaded from Quick Sign Pro."}, AppFixture.OnUI(Function() {info.lblName.Text, info.tbDescription.Text}))
                                   ' Closing the info dialog here leaves only DialogLoadXAPP for
                                   ' Run's close loop.
                                   AppFixture.OnUI(Sub() info.OK_Button.PerformClick())
                               End Sub)
    End Sub

    Private Shared Sub CheckOnly(ByVal d As DialogInfoScreen)
        AppFixture.OnUI(Sub()
                            For i As Integer = 0 To d.clbPlayers.Items.Count - 1
                                ' Checks exactly the players whose MAC is Mac or Mac2 and unchecks
                                ' every other stored player, so the job targets only the player
                                ' process's addresses.
                                d.clbPlayers.SetItemChecked(i, {Mac, Mac2}.Contains(CType(d.clbPlayers.Items(i), PlayerObj).MACAddress))
                            Next
                        End Sub)
    End Sub

    <Fact>
    Public Sub IdentifyScreenServesEachPlayerItsOwnPageAndPlaysIt()
        Dim pages As New List(Of String)
        ' The final True passes two to Run, registering Maint2 on Ip2 so both players exist for
        ' CheckOnly.
        Run(Of DialogInfoScreen)("", Sub() M.IdentifyScreenToolStripMenuItem.PerformClick(),
                                 Sub(d)
                                     CheckOnly(d)
                                     Dim mark As Integer = Click(d.btnLoadInfo, d.tbMessage)
                                     ' Each player's page is served while the job runs.
                                     For Each p As String In {Ip, Ip2}
                                         Dim sent As String = Nothing
                                         Assert.True(SpinWait.SpinUntil(Function()
                                                                            SyncLock mLog
                                                                                ' Looks for a storeBrowserFile SET sent to this
                                                                                ' player's address. The URL is the last
                                                                                ' space-separated word of that line.
                                                                                sent = mLog.FirstOrDefault(Function(l) l.StartsWith(p & " SET ") AndAlso l.Contains("storeBrowserFile.0 = "))
                                                                            End SyncLock
                                                                            Return sent IsNot Nothing
                                                                        End Function, 30000))
                                         ' The page is downloaded while the job is still running,
                                         ' with no proxy. pages ends up in Ip, Ip2 order, which
                                         ' the asserts below rely on.
                                         pages.Add(New Net.WebClient With {.Proxy = Nothing}.DownloadString(sent.Split(" "c).Last()))
                                     Next
                                     WaitFor(d.tbMessage, mark, "Identify screen completed successfully")
                                 End Sub, True)
        ' Both the page and the played file name show the MAC in upper case, unlike the lower-case
        ' Mac constant.
        Assert.Contains("MAC Address: 0016E8000071", pages(0))
        Assert.Contains("IP Address: " & Ip, pages(0))
        Assert.Contains("Player Name: Maint", pages(0))
        Assert.Contains("MAC Address: 0016E8000072", pages(1))
        Assert.Contains("IP Address: " & Ip2, pages(1))
        Assert.Contains("Player Name: Maint2", pages(1))
        Assert.True(Logged("playLayer.0 = ide::browser://identify_0016E8000071.html"))
        Assert.True(Logged("playLayer.0 = ide::browser://identify_0016E8000072.html"))
    End Sub

    <Fact>
    Public Sub RemoveIdentifyScreensDeletesTheInfoScreen()
        Run(Of DialogInfoScreen)("", Sub() M.IdentifyScreenToolStripMenuItem.PerformClick(),
                                 Sub(d)
                                     CheckOnly(d)
                                     ' There is no Click call here, so the mark is read directly
                                     ' before the handler is queued.
                                     Dim mark As Integer = AppFixture.OnUI(Function() d.tbMessage.TextLength)
                                     ' The designer hides this button; its handler is the job.
                                     M.BeginInvoke(New Action(Sub() GetType(DialogInfoScreen).GetMethod("btnRemoveInfo_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(d, {d.btnRemoveInfo, EventArgs.Empty})))
                                     WaitFor(d.tbMessage, mark, "Removal of info screens completed successfully")
                                 End Sub)
        Assert.True(Logged("deleteMediaFile.0 = info.jpg"))
    End Sub
End Class
