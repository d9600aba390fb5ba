Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports Xunit
Imports QuickSignPro

''' <summary>
''' The application jobs of the main window: views, setup, player name format, help, about, update
''' check, register, maintenance mode and exit.
''' </summary>
Public Class AppJobsTests
    ''' <summary>
    ''' Shorthand for the shared main window; the first read starts it.
    ''' </summary>
    Private Shared ReadOnly Property M As Main
        Get
            Return AppFixture.Main
        End Get
    End Property

    Private Shared ReadOnly Property Settings As QuickSignPro.My.MySettings
        Get
            Return QuickSignPro.My.Settings
        End Get
    End Property

    ''' <summary>
    ''' Runs open on the UI thread; answer gets each form it opens (while the modal loop runs) and
    ''' returns True once it has closed it. Returns the forms answered.
    ''' </summary>
    Private Shared Function Answering(open As Action, answer As Func(Of Form, Boolean)) As List(Of Form)
        ' The forms already answered. Checking this list stops a form that is closing but still
        ' listed as open from being answered twice, and the caller counts the list.
        Dim done As New List(Of Form)
        AppFixture.OnUI(Sub()
                            ' A Windows Forms timer ticks from the UI thread's message loop,
                            ' including the modal loop that open enters when it shows a dialog. So
                            ' answer runs while open is still blocked.
                            Dim t As New Windows.Forms.Timer With {.Interval = 200}
                            AddHandler t.Tick, Sub()
                                                   ' Copied to a list first, because answer may close
                                                   ' forms and so change OpenForms during the loop.
                                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                       ' The main window and hidden forms are skipped. When
                                                       ' answer returns False, the form is tried again on
                                                       ' the next tick.
                                                       If f IsNot M AndAlso f.Visible AndAlso Not done.Contains(f) AndAlso answer(f) Then done.Add(f)
                                                   Next
                                               End Sub
                            t.Start()
                            Try
                                open()
                            Finally
                                ' Disposed in Finally, so a failing open does not leave the timer
                                ' answering forms shown by later tests.
                                t.Dispose()
                            End Try
                        End Sub)
        Return done
    End Function

    <Fact>
    Public Sub ToolbarButtonsShowTheirPanel()
        AppFixture.OnUI(Sub()
                            ' Each click must leave exactly one visible control in the main panel,
                            ' and that control's PanelTag must name the button clicked.
                            For Each b As ToolStripButton In {M.ToolStripBtnVideo, M.ToolStripBtnImages, M.ToolStripBtnChannels, M.ToolStripBtnPlaylists,
                                                              M.ToolStripBtnTemplates, M.ToolStripBtnSchedules, M.ToolStripBtnPlayers}
                                b.PerformClick()
                                Dim shown = M.MainPanel.Controls.Cast(Of Control)().Where(Function(c) c.Visible).ToList()
                                Assert.Same(b, CType(Assert.Single(shown).Tag, Main.PanelTag).btn)
                            Next
                        End Sub)
    End Sub

    <Fact>
    Public Sub SetupSavesPortServerIPAndFFmpegPath()
        ' Two forms are expected: the setup dialog and the file dialog its Browse button opens.
        Dim forms = Answering(Sub() M.ToolStripMenuItem5.PerformClick(),
                              Function(f)
                                  Dim d = TryCast(f, DialogSetup)
                                  If d Is Nothing Then
                                      ' Browse: Mono's file dialog, given Debian's ffmpeg.
                                      Return LayoutJobsTests.PickFile("/usr/bin/ffmpeg")(f)
                                  End If
                                  d.txtPort.Text = "7901"
                                  d.rbUseSpecific.Checked = True
                                  d.cbIPaddress.Text = "127.0.0.5"
                                  ' Queued with BeginInvoke so the clicks run after this tick
                                  ' returns. The Browse dialog then runs its own modal loop where
                                  ' the timer can answer it, and OK is clicked only after Browse
                                  ' has returned.
                                  d.BeginInvoke(Sub()
                                                    d.btnFFmpegBrowse.PerformClick()
                                                    d.OK_Button.PerformClick()
                                                End Sub)
                                  Return True
                              End Function)
        Assert.Equal(2, forms.Count)
        Try
            ' Read back from the saved file, as the next start does; an untouched default must survive too.
            Settings.Reload()
            Assert.Equal("7901", Settings.httpServerPort)
            Assert.False(Settings.AutoDetect)
            Assert.Equal("127.0.0.5", Settings.HTTPServerIP)
            Assert.Equal("/usr/bin/ffmpeg", Settings.UserFFmpegPath)
            Assert.Equal("qspro", Settings.UpdateID)
        Finally
            ' Puts back port 7898, automatic address detection and an empty ffmpeg path, then
            ' saves them so the settings file does not keep the test's values.
            Settings.httpServerPort = "7898"
            Settings.AutoDetect = True
            Settings.UserFFmpegPath = ""
            Settings.Save()
        End Try
    End Sub

    <Fact>
    Public Sub SetupRefusesAPortOrAnAddressWithTextAfterIt()
        Assert.False(Utilities.ValidatePort("80a"))
        Assert.False(Utilities.ValidateIPAddress("127.0.0.5.9"))
    End Sub

    <Fact>
    Public Sub ViewItemsSetNameFormatAndRelabelPlayers()
        ' PlayerDataObj.Instance is shared. The player is added and removed on the UI thread, and
        ' the tree is rebuilt each time so the window ends as it began.
        Dim pdo As PlayerDataObj = PlayerDataObj.Instance
        Dim mac As String = "0016e8000099"
        AppFixture.OnUI(Sub()
                            pdo.AddPlayer(mac, "127.0.0.99", "Lobby", PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING)
                            M.PopulateTreeView()
                        End Sub)
        Try
            ' Each call clicks a View item, finds the player's node one level below the tree's
            ' roots by its MAC, and returns that node's text.
            Dim label = Function(item As ToolStripMenuItem) AppFixture.OnUI(Function()
                                                                                 item.PerformClick()
                                                                                 Dim tree As TreeView = M.MainPanel.Controls.OfType(Of UCPlayerMain)().First().TreeView1
                                                                                 Return tree.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).
                                                                                     Single(Function(n) CType(n.Tag, PlayerObj).MACAddress = mac).Text
                                                                             End Function)
            ' The expected labels pad the first field to 18 characters before the name: 10
            ' characters plus 8 spaces for this IP, 12 plus 6 for the MAC.
            Assert.Equal("127.0.0.99        Lobby", label(M.ViewPlayerNameAndIPToolStripMenuItem))
            ' Each item also stores its choice in PlayerNameFormat; three of the codes are checked
            ' here: 0, 4 and 1.
            Assert.Equal(0, Settings.PlayerNameFormat)
            Assert.Equal("127.0.0.99", label(M.ViewIPAddressOnlyToolStripMenuItem))
            Assert.Equal("0016e8000099", label(M.PlayerMACOnlyToolStripMenuItem))
            Assert.Equal("0016e8000099      Lobby", label(M.PlayerMACAndNameToolStripMenuItem))
            Assert.Equal(4, Settings.PlayerNameFormat)
            Assert.Equal("Lobby", label(M.ViewPlayerNameOnlyToolStripMenuItem))
            Assert.Equal(1, Settings.PlayerNameFormat)
        Finally
            AppFixture.OnUI(Sub()
                                pdo.DeletePlayer(mac)
                                M.PopulateTreeView()
                            End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub HelpMenuAndDialogHelpButtonRunTheHelpViewerOnTheFileBesideTheProgram()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(dir)
        Dim viewer As String = IO.Path.Combine(dir, "viewer.sh")
        IO.File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$@"" >> " & dir & "/calls" & vbLf)
        ' Made executable so it can be started as a program.
        Process.Start("chmod", "+x " & viewer).WaitForExit()
        ' Mono's Help.ShowHelp runs the viewer named by MONO_HELP_VIEWER on the help file.
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
        Try
            ' The Help menu asks for the whole help file, and the dialog's Help button asks for
            ' the file plus a topic. So two lines are expected in calls.
            AppFixture.OnUI(Sub() M.HelpToolStripMenuItem.PerformClick())
            Answering(Sub() M.FormatFlashCardToolStripMenuItem.PerformClick(),
                      Function(f)
                          Dim d = TryCast(f, DialogFormatFlashCard)
                          If d Is Nothing Then Return False
                          d.btnHelp.PerformClick()
                          d.Close()
                          Return True
                      End Function)
            Dim chm As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HelpFiles", "QSPRO.chm")
            Assert.True(IO.File.Exists(chm))
            ' A compiled help file (ITSF) holding the dialog's topic page.
            Dim b As String = Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(chm))
            Assert.True(b.StartsWith("ITSF") AndAlso b.Contains("/tools_format_cf_card.htm"))
            ' Polled for up to 10 seconds, because the viewer runs as its own process after the
            ' click has returned.
            Assert.True(SpinWait.SpinUntil(Function() IO.File.Exists(dir & "/calls") AndAlso IO.File.ReadAllLines(dir & "/calls").Length = 2, 10000))
            ' Sorted by length so the bare file path comes before the path with its "::" topic.
            Assert.Equal({chm, chm & "::/tools_format_cf_card.htm"}, IO.File.ReadAllLines(dir & "/calls").OrderBy(Function(s) s.Length))
        Finally
            ' Cleared in Finally, so later help requests in this process do not run the script.
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsProgramNameAndVersion()
        Dim shown As String = Nothing
        Answering(Sub() M.AboutCCMLiteToolStripMenuItem.PerformClick(),
                  Function(f)
                      Dim d = TryCast(f, AboutBox1)
                      If d Is Nothing Then Return False
                      ' The three texts are joined with "|" so one assertion compares them all.
                      shown = d.Text & "|" & d.LabelProductName.Text & "|" & d.LabelVersion.Text
                      d.Close()
                      Return True
                  End Function)
        ' The version shown must be the main assembly's version, after the word "Version".
        Assert.Equal("About QuickSignPro|QuickSignPro|Version " & GetType(Main).Assembly.GetName().Version.ToString(), shown)
    End Sub

    ''' <summary>Opens Help > Check For Updates and returns the status it settles on.</summary>
    Private Shared Function CheckForUpdates() As String
        Dim status As String = Nothing
        Answering(Sub() M.CheckForUpdatesToolStripMenuItem.PerformClick(),
                  Function(f)
                      Dim d = TryCast(f, DialogCheckForUpdates)
                      ' While the label still begins with "Checking" the request is pending.
                      ' Returning False lets the timer look again on its next tick.
                      If d Is Nothing OrElse d.lblStatus.Text.StartsWith("Checking") Then Return False
                      status = d.lblStatus.Text
                      d.Close()
                      Return True
                  End Function)
        Return status
    End Function

    <Fact>
    Public Sub CheckForUpdatesAsksTheUpdateServerAndReportsItsErrors()
        ' Listening on port 0 and stopping again finds a free port, which the HttpListener prefix
        ' then names.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim server As New HttpListener()
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        Dim asked As String = Nothing
        ' The server answers exactly one request, recording its path and query, and replies that
        ' an update is available.
        Dim serve = Task.Run(Sub()
                                 Dim c = server.GetContext()
                                 asked = c.Request.RawUrl
                                 Dim b = Text.Encoding.UTF8.GetBytes("<update><update_available>true</update_available></update>")
                                 c.Response.OutputStream.Write(b, 0, b.Length)
                                 c.Response.Close()
                             End Sub)
        Dim saved As String = Settings.UpdateAddress
        Settings.UpdateAddress = "http://127.0.0.1:" & port
        Try
            Assert.Equal("An update is available.", CheckForUpdates())
            ' The program requests update.php with v=100 and the UpdateID value, qspro, as query
            ' parameters.
            Assert.Equal("/update.php?v=100&id=qspro", asked)
            ' With the listener closed, the second check cannot connect, and the dialog must show
            ' its error status.
            server.Close()
            Assert.Equal("Unable to check for updates.", CheckForUpdates())
        Finally
            ' The original update address is restored even if an assertion fails.
            Settings.UpdateAddress = saved
        End Try
    End Sub

    <Fact>
    Public Sub RegisterRaisesThePlayerLimitTo255AndHidesItself()
        AppFixture.OnUI(Sub()
                            ' Shown first, since the handler is expected to hide it again.
                            M.DefaultSetupToolStripMenuItem.Available = True
                            M.DefaultSetupToolStripMenuItem.PerformClick()
                            Assert.False(M.DefaultSetupToolStripMenuItem.Available)
                            Assert.True(M.PlayerSearchToolStripMenuItem.Enabled)
                            ' PlayerLimit is a private field, so it is read by reflection.
                            Assert.Equal(255, GetType(Main).GetField("PlayerLimit", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(M))
                        End Sub)
    End Sub

    <Fact>
    Public Sub CtrlAltMWithAWrongPasswordIsRefused()
        ' OnKeyDown is protected, so it is invoked by reflection to give the main window
        ' Ctrl+Alt+M as if typed.
        Dim onKeyDown = GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim forms = Answering(Sub() onKeyDown.Invoke(M, {New KeyEventArgs(Keys.M Or Keys.Control Or Keys.Alt)}),
                              Function(f)
                                  Dim d = TryCast(f, DialogMaintenancePassword)
                                  If d IsNot Nothing Then
                                      d.tbPassword.Text = "not-the-password"
                                      ' Setting DialogResult ends the password dialog's modal loop
                                      ' as an OK, with a wrong password entered.
                                      d.DialogResult = DialogResult.OK
                                  ElseIf f.GetType().Name = "MessageBoxForm" Then
                                      f.Close()
                                  Else
                                      Return False
                                  End If
                                  Return True
                              End Function)
        ' The password dialog must come first and the message box second, two forms in all.
        Assert.IsType(Of DialogMaintenancePassword)(forms.First())
        Assert.Equal(2, forms.Count)
        Assert.False(Settings.MaintenanceMode)
        ' Maintenance mode stays off, and its firmware menu item stays hidden.
        Assert.False(AppFixture.OnUI(Function() M.FirmwareUpgradeToolStripMenuItem.Available))
    End Sub

    <Fact>
    Public Sub ExitHidesClosesTheLoaderThenClosesAndSavesThePlaceRestoredOnTheNextStart()
        ' Kept so the shared PlayerDataObj can be set back to the fixture's data in Finally, after
        ' the second window has run.
        Dim fixtureData As DataManagerQS = AppFixture.OnUI(Function() M.DataManager)
        ' The saved location the second window must open at.
        Settings.MyLoc = New Drawing.Point(31, 41)
        ' A second window as the program makes it, over the same data folder.
        Dim second As Main = Nothing
        Dim shown As New ManualResetEvent(False)
        ' A thread of its own that is not a background thread; joining it later shows that the
        ' window's message loop ended.
        Dim ui As New Thread(Sub()
                                 second = New Main()
                                 AddHandler second.Shown, Sub() shown.Set()
                                 Application.Run(second)
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Try
            Assert.True(shown.WaitOne(60000))
            ' Both windows read the same data folder, so their player counts must match.
            Assert.Equal(fixtureData.DataTablePlayerInfo.Table.Rows.Count, second.DataManager.DataTablePlayerInfo.Table.Rows.Count)
            second.Invoke(Sub()
                              Assert.Equal(New Drawing.Point(31, 41), second.Location)
                              second.Location = New Drawing.Point(52, 63)
                              ' Exit must hide the window at once, before it has closed.
                              second.ExitToolStripMenuItem.PerformClick()
                              Assert.False(second.Visible)
                          End Sub)
            ' The loader calls back when its worker and idle loop have ended; then the window closes for real.
            Assert.True(ui.Join(30000))
            Assert.True(second.IsDisposed)
            ' Reload reads the saved file, so the location checked is the one Exit saved, not only
            ' the value in memory.
            Settings.Reload()
            Assert.Equal(New Drawing.Point(52, 63), Settings.MyLoc)
        Finally
            PlayerDataObj.Instance.SetData(fixtureData)
        End Try
    End Sub
End Class
