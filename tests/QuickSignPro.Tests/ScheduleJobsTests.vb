Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports QuickSignPro
Imports Xunit

' Schedule jobs as the main window runs them: the test answers the editors and message boxes
' as a user would, then reads the database, the published folder or the player stand-in's log. The
' stand-in plays two players on 127.0.0.121 (with the Scheduler X-App) and 127.0.0.122 (without).

' A video, an image, a playlist of both and a layout with a video zone, as the program stores them.
Public Class ScheduleData
    Implements IDisposable
    ''' <summary>
    ''' The playlist and layout names are the row keys that Rows.Find and Remove use. The published
    ''' page name is expected with spaces turned into underscores, so "Test Sched Layout" comes out
    ''' as Test_Sched_Layout.html.
    ''' </summary>
    Public Const PL As String = "Test Sched PL"
    Public Const LO As String = "Test Sched Layout"
    ''' <summary>
    ''' Both files sit under AppFixture.UserData. The media rows store the bare file name in column
    ''' 0 and this full path in column 1, and the publish tests compare the copied bytes against
    ''' these paths.
    ''' </summary>
    Public ReadOnly Clip As String = IO.Path.Combine(AppFixture.UserData, "sched_clip.mpg")
    Public ReadOnly Pic As String = IO.Path.Combine(AppFixture.UserData, "sched_pic.png")

    Public Sub New()
        Dim dm = AppFixture.Main.DataManager
        ' The clip is 5000 zero bytes. Only its length matters: it matches the 5000L written into
        ' its media row, which the publish tests expect as the clip's size in the descriptor.
        IO.File.WriteAllBytes(Clip, New Byte(4999) {})
        ' The PNG's length depends on the encoder, so the image row reads the saved file's real
        ' length back instead of using a fixed number.
        Using b As New Bitmap(64, 48)
            b.Save(Pic, Imaging.ImageFormat.Png)
        End Using
        ' A 1024x768 canvas with one 512x384 video zone. Its serialized form goes into both
        ' serialized columns of the template row.
        Dim canvas As New EvlaLia.LayoutCanvas With {.CanvasWidth = 1024, .CanvasHeight = 768}
        canvas.LayoutZones.Add(New EvlaLia.LZVideoMP500 With {.Name = "Video Zone 1", .Width = 512, .Height = 384})
        ' The video item has no duration. The image item carries Duration 10, which the USB loader
        ' test expects to see as duration=10 in the written playlist.
        Dim items As New List(Of PlaylistItem) From {
            New PlaylistItem With {.FileName = "sched_clip.mpg", .Type = PlaylistItem.PlaylistItemType.pliVideo},
            New PlaylistItem With {.FileName = "sched_pic.png", .Type = PlaylistItem.PlaylistItemType.pliImage, .Duration = 10}}
        ' Rows are added through AppFixture.OnUI, as every test here does with the main window's
        ' DataManager.
        AppFixture.OnUI(Sub()
                            Dim m = dm.DataTableMedia.Table.NewRow()
                            m(0) = "sched_clip.mpg" : m(1) = Clip : m(5) = 5000L
                            dm.DataTableMedia.Table.Rows.Add(m)
                            Dim i = dm.DataTableImages.Table.NewRow()
                            i(0) = "sched_pic.png" : i(1) = Pic : i(5) = CInt(New IO.FileInfo(Pic).Length)
                            dm.DataTableImages.Table.Rows.Add(i)
                            ' Row order: name, empty description, serialized playlist, Nothing,
                            ' then the no-preview id from PreviewManager.
                            dm.DataTablePlaylistInfo.Table.Rows.Add(PL, "", New PlayListObj(PL, items).Serialize(), Nothing, PreviewManager.Instance.NoPreviewID)
                            dm.DataTableTemplateInfo.Table.Rows.Add(LO, "", canvas.Serialize(), canvas.Serialize(), PreviewManager.Instance.NoPreviewID)
                        End Sub)
        ' Each of the four tables is written to the database through Save, which fails the fixture
        ' if ApplyChangesToDB reports an error.
        For Each t As CCMServerLib.CCMDataTable In {dm.DataTableMedia, dm.DataTableImages, dm.DataTablePlaylistInfo, dm.DataTableTemplateInfo}
            ScheduleJobsTests.Save(t)
        Next
    End Sub

    ''' <summary>
    ''' Removes the four rows by key and saves each table, so the database no longer holds the
    ''' fixture's media, playlist or layout once the class's tests are done.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim dm = AppFixture.Main.DataManager
        ScheduleJobsTests.Remove(dm.DataTableMedia, "sched_clip.mpg")
        ScheduleJobsTests.Remove(dm.DataTableImages, "sched_pic.png")
        ScheduleJobsTests.Remove(dm.DataTablePlaylistInfo, PL)
        ScheduleJobsTests.Remove(dm.DataTableTemplateInfo, LO)
    End Sub
End Class

''' <summary>
''' xUnit builds one ScheduleData for the class, before its first test, and disposes it after the
''' last. Every test here shares the same media, playlist and layout rows.
''' </summary>
Public Class ScheduleJobsTests
    Implements IClassFixture(Of ScheduleData)
    Private Const PL As String = ScheduleData.PL
    Private Const LO As String = ScheduleData.LO
    Private ReadOnly mData As ScheduleData

    Public Sub New(data As ScheduleData)
        mData = data
    End Sub

    Private Shared ReadOnly Property DM As DataManagerQS
        Get
            Return AppFixture.Main.DataManager
        End Get
    End Property

    ' Waits for a shown form of type T (a modal dialog runs its own loop on the UI thread) and acts on it.
    Private Shared Function Answer(Of T As Form)(act As Action(Of T), Optional isIt As Func(Of T, Boolean) = Nothing) As Task
        ' Polls off the UI thread up to 1200 times, 100 ms apart (about two minutes). Each check
        ' runs on the UI thread, which a modal dialog's own loop keeps serving. The act runs
        ' inside the same UI call that found the form, so the form cannot close between finding it
        ' and acting on it.
        Return Task.Run(Sub()
                            For i = 1 To 1200
                                If AppFixture.OnUI(Function()
                                                       Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso (isIt Is Nothing OrElse isIt(x)))
                                                       If f IsNot Nothing Then act(f)
                                                       Return f IsNot Nothing
                                                   End Function) Then Return
                                Thread.Sleep(100)
                            Next
                            ' The exception carries the form type's name. It surfaces as a faulted
                            ' task, which makes Task.WaitAll in RunWith throw.
                            Throw New TimeoutException(GetType(T).Name)
                        End Sub)
    End Function

    ' Clicks the button of a message box (Yes, OK).
    Private Shared Function AnswerBox(button As String, Optional after As Action = Nothing) As Task
        ' Removing "&" lets a mnemonic caption such as "&Yes" match "Yes".
        Dim b = Function(f As Form) f.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = button)
        ' Only a visible form whose class name contains "MessageBox" and that has the button
        ' counts. Any other open Form is passed over, and after runs only once the click has been
        ' made.
        Return Answer(Of Form)(Sub(f)
                                   b(f).PerformClick()
                                   after?.Invoke()
                               End Sub, Function(f) f.GetType().Name.Contains("MessageBox") AndAlso b(f) IsNot Nothing)
    End Function

    ' Runs a click (or call) on the UI thread while the answers act on the dialogs it opens.
    Private Shared Sub RunWith(click As Action, ParamArray answers As Task())
        ' The answers are already polling before the click runs, because the click may block in a
        ' modal dialog until an answer closes it. WaitAll returns False after 120 s if any answer
        ' is unfinished, which fails the assert.
        AppFixture.OnUI(click)
        Assert.True(Task.WaitAll(answers, 120000))
    End Sub

    ''' <summary>
    ''' ApplyChangesToDB fills err through its ByRef parameter. That text becomes the assertion
    ''' message when the write fails.
    ''' </summary>
    Friend Shared Sub Save(t As CCMServerLib.CCMDataTable)
        Dim err As String = ""
        Assert.True(AppFixture.OnUI(Function() t.ApplyChangesToDB(err)), err)
    End Sub

    ''' <summary>
    ''' Find returns Nothing for a missing key and the ?. skips it, so removing a key twice, or one
    ''' that was never added, only saves an unchanged table.
    ''' </summary>
    Friend Shared Sub Remove(t As CCMServerLib.CCMDataTable, ParamArray keys As String())
        AppFixture.OnUI(Sub()
                            For Each k In keys
                                t.Table.Rows.Find(k)?.Delete()
                            Next
                        End Sub)
        Save(t)
    End Sub

    ' A fresh manager over the same database file, to read what was written.
    Private Shared Function Saved() As DataManagerQS
        ' Takes the first qsp600.vdb3 found anywhere under UserData (StartTests expects exactly
        ' one). The fresh manager reads what ApplyChangesToDB wrote, not the main window's
        ' in-memory tables.
        Dim path = IO.Directory.GetFiles(AppFixture.UserData, "qsp600.vdb3", IO.SearchOption.AllDirectories)(0)
        Dim m As New DataManagerQS(New CCMServerLib.DBILocal("Data Source=" & path))
        Dim err As String = ""
        Assert.True(m.FillDataTables(err), err)
        Return m
    End Function

    Private Shared Sub Pick(cb As ComboBox, text As String)
        ' FindIndex gives -1 when no item's text matches, and setting SelectedIndex to -1 clears
        ' the selection instead of failing here.
        cb.SelectedIndex = cb.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString() = text)
    End Sub

    ' A schedule row as the editor saves it: the layout all the time, the playlist on Mondays 8 to 5.
    Private Shared Sub AddSchedule(name As String, Optional playlist As String = PL)
        ' The schedule runs for one week with daily triggers on Monday only. Passing "" as
        ' playlist gives a layout-only schedule, as the load test does.
        Dim wlp As New WebLoaderProject With {.default_layout = LO}
        wlp.schedules.Add(New WLPSchedule With {.playlist_name = playlist, .layout_name = LO, .start_time = #1/7/2030#, .end_time = #1/13/2030 11:59:00 PM#,
                                                .daily_enabled = True, .monday = True, .MondayTriggers = "start,8:00a" & vbLf & "stop,5:00p"})
        ' Row order: name, empty description, serialized project.
        AppFixture.OnUI(Sub() DM.DataTableScheduleInfo.Table.Rows.Add(name, "", wlp.Serialize()))
        Save(DM.DataTableScheduleInfo)
    End Sub

    ' Clicks a cell of the main window's schedule grid, as the copy / edit / delete buttons are clicked.
    Private Shared Sub ClickCell(name As String, column As String)
        Dim g = AppFixture.Main.DGVSchedules.DGV
        ' Matches on column 0 of the bound DataRowView; First throws if no row has that name.
        ' DataGridView's protected OnCellClick is invoked through reflection so that the grid
        ' raises CellClick as a real click would.
        Dim r = g.Rows.Cast(Of DataGridViewRow)().First(Function(x) CStr(CType(x.DataBoundItem, DataRowView).Row(0)) = name)
        GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(g, {New DataGridViewCellEventArgs(g.Columns(column).Index, r.Index)})
    End Sub

    ''' <summary>
    ''' Log is filled by the reader thread started in StartStandIn, so Has locks the same list. A
    ''' line matches when it contains every part. Has checks once and does not wait.
    ''' </summary>
    Private Class StandIn
        Public Proc As Process
        Public Log As New List(Of String)
        Public Function Has(ParamArray parts As String()) As Boolean
            SyncLock Log
                Return Log.Any(Function(l) parts.All(Function(p) l.Contains(p)))
            End SyncLock
        End Function
    End Class

    ' The player stand-in (as root: UDP 161) with the two players, once it listens; the players stored.
    Private Shared Function StartStandIn() As StandIn
        ' Climbs five folders from the test output directory to the build output of the
        ' PlayerStandIn project.
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "PlayerStandIn", "bin", "Debug", "net48", "PlayerStandIn.exe")
        Dim s As New StandIn
        ' Each argument is ip=MAC; only the .121 player gets "=Scheduler". Output is redirected so
        ' the reader thread can log it.
        s.Proc = New Process With {.StartInfo = New ProcessStartInfo("mono", """" & exe & """ 127.0.0.121=0016E8000121=Scheduler 127.0.0.122=0016E8000122") With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        s.Proc.Start()
        ' A background thread so it cannot keep the test process alive. ReadLine returns Nothing
        ' once the process's output closes, which ends the loop.
        Dim reader As New Thread(Sub()
                                     Dim line As String = s.Proc.StandardOutput.ReadLine()
                                     Do While line IsNot Nothing
                                         SyncLock s.Log
                                             s.Log.Add(line)
                                         End SyncLock
                                         line = s.Proc.StandardOutput.ReadLine()
                                     Loop
                                 End Sub) With {.IsBackground = True}
        reader.Start()
        ' The line for the last-listed player (.122) is taken as the sign that the process is
        ' listening. After 20 s the process is killed and the test fails.
        If Not SpinWait.SpinUntil(Function() s.Has("player 127.0.0.122"), 20000) Then
            s.Proc.Kill()
            Assert.Fail("the stand-in did not start")
        End If
        AppFixture.OnUI(Sub()
                            ' The players are stored with lower-case MACs. OVERWRITE_IF_EXISTING
                            ' lets a rerun reuse entries left by an earlier run.
                            PlayerDataObj.Instance().AddPlayer("0016e8000121", "127.0.0.121", "Sched A", PlayerDataObj.AddPlayerOpt.OVERWRITE_IF_EXISTING)
                            PlayerDataObj.Instance().AddPlayer("0016e8000122", "127.0.0.122", "Sched B", PlayerDataObj.AddPlayerOpt.OVERWRITE_IF_EXISTING)
                        End Sub)
        Return s
    End Function

    ''' <summary>
    ''' Waits for the process to exit before deleting the two players, so nothing answers for them
    ''' afterwards.
    ''' </summary>
    Private Shared Sub StopStandIn(s As StandIn)
        s.Proc.Kill()
        s.Proc.WaitForExit()
        AppFixture.OnUI(Sub()
                            PlayerDataObj.Instance().DeletePlayer("0016e8000121")
                            PlayerDataObj.Instance().DeletePlayer("0016e8000122")
                        End Sub)
    End Sub

    ' Runs a PlayerTNET300 job on both players as the Player Schedule tab does and returns the status
    ' dialog's text once the job is complete.
    Private Shared Function RunOnPlayers(job As Action(Of PlayerTNET300, List(Of PlayerObj))) As String
        ' Binding to port 0 lets the OS choose a free port. The listener is stopped at once and
        ' only the number is passed to PlayerTNET300.Initialize.
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim text As String = ""
        RunWith(Sub()
                    Dim pc As New PlayerTNET300
                    pc.Initialize("", port)
                    ' The job gets both players, .121 first, looked up by MAC from PlayerDataObj.
                    job(pc, {"0016e8000121", "0016e8000122"}.Select(Function(m) PlayerDataObj.Instance().GetPlayerObj(m)).ToList())
                End Sub,
                Answer(Of DialogStatus)(Sub(d)
                                            text = d.tbMessages.Text
                                            d.OK_Button.PerformClick()
                                        End Sub, Function(d) d.OK_Button.Enabled))
        Return text
    End Function

    <Fact>
    Public Sub NewScheduleFromTheSchedulesTabIsSavedAsAWebLoaderProject()
        ' Both waiters start before the click. The editor opens first and its New schedule button
        ' opens DialogWLSchedule, so the item answer closes the inner dialog while the editor's
        ' act is still blocked in btnNewSchedule.
        Dim item = Answer(Of DialogWLSchedule)(Sub(d)
                                                   Pick(d.cbPlaylistName, PL)
                                                   Pick(d.cbLayoutName, LO)
                                                   d.dtpStartDate.Value = #1/7/2030#
                                                   d.dtpStartTime.Value = #1/7/2030 6:00:00 AM#
                                                   d.dtpStopDate.Value = #1/13/2030#
                                                   d.chkbEnableDaily.Checked = True
                                                   ' The weekday and 8-to-5 presets are what later give
                                                   ' "m,tu,w,th,f" and the Friday triggers.
                                                   d.btnWeekDays.PerformClick()
                                                   d.btn8To5.PerformClick()
                                                   d.OK_Button.PerformClick()
                                               End Sub)
        Dim editor = Answer(Of DialogScheduleEditor)(Sub(d)
                                                         d.tbScheduleName.Text = "Test Sched New"
                                                         Pick(d.cbDefaultPL, PL)
                                                         d.btnNewSchedule.PerformClick()
                                                         d.OK_Button.PerformClick()
                                                     End Sub)
        RunWith(Sub()
                    AppFixture.Main.ToolStripBtnSchedules.PerformClick()
                    ' The schedule grid's parent is the UCSchedulePanel that holds the New
                    ' schedule button.
                    CType(AppFixture.Main.DGVSchedules.DGV.Parent, UCSchedulePanel).btnNewSchedule.PerformClick()
                End Sub, editor, item)

        ' Column 2 of the schedule row holds the serialized WebLoaderProject, read back through a
        ' fresh manager.
        Dim wlp = WebLoaderProject.DeSerialize(Saved().DataTableScheduleInfo.Table.Rows.Find("Test Sched New")(2))
        ' The row is removed before the asserts, so a failing assert does not leave it in the
        ' database.
        Remove(DM.DataTableScheduleInfo, "Test Sched New")
        Assert.Equal({PL, "<none>"}, {wlp.default_pl, wlp.default_layout})
        Dim s = wlp.schedules.Single()
        Assert.Equal({PL, LO}, {s.playlist_name, s.layout_name})
        ' The start combines the picked date and time. The end falls at 11:59 PM on the stop date,
        ' though no stop time was set.
        Assert.Equal({#1/7/2030 6:00:00 AM#, #1/13/2030 11:59:00 PM#}, {s.start_time, s.end_time})
        Assert.Equal("m,tu,w,th,f", s.MakeEnabledDaysString())
        Assert.True(s.daily_enabled)
        ' Triggers saved by the editor end with a line feed, unlike the ones AddSchedule writes.
        Assert.Equal("start,8:00a" & vbLf & "stop,5:00p" & vbLf, s.FridayTriggers)
    End Sub

    <Fact>
    Public Sub ScheduleGridEditsCopiesAndDeletes()
        AddSchedule("Test Sched E")
        ' Shows the schedules tab so the grid that ClickCell searches is the one on display.
        AppFixture.OnUI(Sub() AppFixture.Main.ToolStripBtnSchedules.PerformClick())
        ' Renaming in the editor replaces the row, which is why "Test Sched E" must be gone
        ' afterwards.
        RunWith(Sub() ClickCell("Test Sched E", "editbtn"),
                Answer(Of DialogScheduleEditor)(Sub(d)
                                                    d.tbScheduleName.Text = "Test Sched F"
                                                    d.tbDescription.Text = "edited"
                                                    d.OK_Button.PerformClick()
                                                End Sub))
        ' The copy's name is whatever the editor proposes, captured before OK saves it.
        Dim copyName As String = ""
        RunWith(Sub() ClickCell("Test Sched F", "copybtn"),
                Answer(Of DialogScheduleEditor)(Sub(d)
                                                    copyName = d.tbScheduleName.Text
                                                    d.OK_Button.PerformClick()
                                                End Sub))
        Dim rows = Saved().DataTableScheduleInfo.Table.Rows
        Assert.Null(rows.Find("Test Sched E"))
        Dim f = rows.Find("Test Sched F")
        Assert.Equal("edited", f(1))
        ' The <t1> element of the serialized project holds the Monday triggers written by
        ' AddSchedule.
        Assert.Contains("<t1>start,8:00a", CStr(f(2)))
        Assert.Equal("Copy 1 of Test Sched F", copyName)
        ' The copy keeps the description and the serialized project of the row it was made from.
        Assert.Equal({f(1), f(2)}, {rows.Find(copyName)(1), rows.Find(copyName)(2)})

        RunWith(Sub() ClickCell(copyName, "deletebtn"), AnswerBox("Yes"))
        ' Only the "Test Sched F" row is selected, so Clear Selected should delete that row and
        ' leave the other schedules alone.
        RunWith(Sub()
                    For Each r As DataGridViewRow In AppFixture.Main.DGVSchedules.DGV.Rows
                        r.Selected = CStr(CType(r.DataBoundItem, DataRowView).Row(0)) = "Test Sched F"
                    Next
                    CType(AppFixture.Main.DGVSchedules.DGV.Parent, UCSchedulePanel).btnClearSelected.PerformClick()
                End Sub, AnswerBox("Yes"))
        rows = Saved().DataTableScheduleInfo.Table.Rows
        Assert.Null(rows.Find(copyName))
        Assert.Null(rows.Find("Test Sched F"))
    End Sub

    <Fact>
    Public Sub LoadScheduleSendsItToTheSchedulerPlayerAndRefusesThePlayerWithout()
        ' An empty playlist makes the schedule layout-only.
        AddSchedule("Test Sched Load", "")
        Dim s = StartStandIn()
        Try
            Dim text = RunOnPlayers(Sub(pc, players) pc.LoadSchedule(players, "Test Sched Load"))
            Assert.Contains("Schedule loaded", text)
            ' The player without the Scheduler X-App is refused by name, while the job still
            ' completes for the other.
            Assert.Contains("Sched B: ERROR: Player must have Scheduler X-App loaded", text)
            For Each f In {"Test_Sched_Layout.html", "SchedulerContent.xml"}
                ' The Scheduler player must fetch the layout page and the content descriptor from
                ' the HTTP server on 127.0.0.1. Any port matches.
                Assert.True(s.Has("127.0.0.121 fetched http://127.0.0.1:", "/" & f & ":"), f)
            Next
            Assert.True(s.Has("127.0.0.121 TCP RELOAD"))
            ' The refused player must get no SET at all.
            Assert.False(s.Has("127.0.0.122 SET"))
        Finally
            ' The Finally always kills the process and removes the row, even when an assert fails.
            StopStandIn(s)
            Remove(DM.DataTableScheduleInfo, "Test Sched Load")
        End Try
    End Sub

    <Fact>
    Public Sub StopScheduleDeletesTheContentOnTheSchedulerPlayerAndReloadsIt()
        Dim s = StartStandIn()
        Try
            Dim text = RunOnPlayers(Sub(pc, players) pc.StopScheduler(players))
            Assert.Contains("Stop scheduler successful", text)
            ' Stopping deletes SchedulerContent.xml on the Scheduler player through an SNMP SET
            ' and then reloads it over TCP.
            Assert.True(s.Has("127.0.0.121 SET enterprises.nordalia.tnet300.media.deleteMediaFile.0 = SchedulerContent.xml"))
            Assert.True(s.Has("127.0.0.121 TCP RELOAD"))
            Assert.False(s.Has("127.0.0.122 SET"))
        Finally
            StopStandIn(s)
        End Try
    End Sub

    <Fact>
    Public Sub PublishToAFolderCopiesPagesMediaAndTheContentDescriptor()
        AddSchedule("Test Sched Pub")
        ' A fresh folder for each run, so files from an earlier publish cannot satisfy the
        ' asserts.
        Dim dir = IO.Path.Combine(AppFixture.UserData, "usb_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        ' Runs after OK on the completion box. It presses Exit on the publish dialog so that
        ' RunDialog returns and RunWith can finish.
        Dim closeDialog = Sub() Application.OpenForms.OfType(Of DialogSchedulePublish)().First(Function(f) f.Visible).btnExit.PerformClick()
        ' RunDialog blocks in its modal loop, so DoPublish is called from inside the answer.
        RunWith(Sub() QuickSignPro.My.Forms.DialogSchedulePublish.RunDialog("Test Sched Pub"),
                Answer(Of DialogSchedulePublish)(Sub(d) d.DoPublish(dir)),
                AnswerBox("OK", closeDialog))
        Remove(DM.DataTableScheduleInfo, "Test Sched Pub")

        Dim html = IO.Path.Combine(dir, "browser", "Test_Sched_Layout.html")
        ' The clip lands at the folder root, the image under "image" and the page under "browser".
        Assert.Equal(IO.File.ReadAllBytes(mData.Clip), IO.File.ReadAllBytes(IO.Path.Combine(dir, "sched_clip.mpg")))
        Assert.Equal(IO.File.ReadAllBytes(mData.Pic), IO.File.ReadAllBytes(IO.Path.Combine(dir, "image", "sched_pic.png")))
        Assert.Contains("useScheduler", IO.File.ReadAllText(IO.Path.Combine(dir, "USB.CONF")))
        Dim content = XDocument.Load(IO.Path.Combine(dir, "browser", "SchedulerContent.xml")).Root
        Assert.Equal("Test Sched Pub", content.<name>.Value)
        ' The expected file items are in order video, image, page. Their sizes are the 5000 from
        ' the media row, the PNG's real length and the written page's length.
        Dim files = content.<files>.<f_items>.<file_item_element>
        Assert.Equal({"vid sched_clip.mpg 5000", "img sched_pic.png " & New IO.FileInfo(mData.Pic).Length, "html Test_Sched_Layout.html " & New IO.FileInfo(html).Length},
                     files.Select(Function(f) f.<type>.Value & " " & f.<file>.Value & " " & f.<size>.Value))
        Using md5 = System.Security.Cryptography.MD5.Create(), fs = IO.File.OpenRead(html)
            ' The page's hash item is the first four hex digits of its MD5, in lower case.
            Assert.Equal(BitConverter.ToString(md5.ComputeHash(fs)).Replace("-", "").Substring(0, 4).ToLower(), files.ElementAt(2).<hash>.Value)
        End Using
        Assert.Equal(PL, content.<playlists>.<content_playlist_element>.<name>.Value)
    End Sub

    <Fact>
    Public Sub PublishedScheduleItemsIndexThePlaylistsAndLayoutsAndSortTheirDailyTriggers()
        Dim wlp As New WebLoaderProject With {.default_layout = LO}
        wlp.schedules.Add(New WLPSchedule With {.layout_name = LO, .daily_enabled = True, .monday = True, .friday = True,
                                                .MondayTriggers = "off, 1730" & vbLf & "on, 8:30 am", .FridayTriggers = "start,0:00a", .SaturdayTriggers = "on,9:00"})
        wlp.schedules.Add(New WLPSchedule With {.playlist_name = PL, .layout_name = "<none>", .tuesday = True, .TuesdayTriggers = "on,8:00"})
        wlp.schedules.Add(New WLPSchedule With {.playlist_name = "Test Sched Ghost"})
        Dim dir = IO.Path.Combine(AppFixture.UserData, "pub_" & Guid.NewGuid().ToString("N"))
        Dim videos As New List(Of String), images As New List(Of String), errs As New List(Of String)
        ' DoPublish is called directly; the lists are filled through their references, and the
        ' return value is not checked.
        AppFixture.OnUI(Function() SchedulerUtil.DoPublish("Rules", wlp, dir, videos, images, errs))

        ' Only the missing playlist is reported; the other two schedules publish.
        Assert.Equal({"Playlist not found: Test Sched Ghost"}, errs)
        ' The clip and the image are listed once each, as full paths.
        Assert.Equal({mData.Clip}, videos)
        Assert.Equal({mData.Pic}, images)
        Dim sched = XDocument.Load(IO.Path.Combine(dir, "browser", "SchedulerContent.xml")).Root.<schedule>
        Assert.Equal("0", sched.<default_lindex>.Value)
        Dim items = sched.<sched_items>.<sched_item_element>.ToList()
        Assert.Equal({"-1 0", "0 -1"}, items.Take(2).Select(Function(i) i.<pindex>.Value & " " & i.<lindex>.Value))
        ' Monday's lines are sorted by time. "on, 8:30 am" comes before "off, 1730", and "1730"
        ' becomes 17:30. "start" is written as on, and the Saturday line is dropped because
        ' Saturday is off.
        Assert.Equal({"mon on 8:30", "mon off 17:30", "fri on 0:00"},
                     items(0).<day_items>.<day_item_element>.Select(Function(d) d.<day>.Value & " " & d.<mode>.Value & " " & d.<time>.Value))
        ' With daily_enabled off the second schedule gets no day items, though Tuesday has
        ' triggers.
        Assert.Empty(items(1).<day_items>.<day_item_element>)
    End Sub

    <Theory>
    <InlineData("8:30 pm", 73800)>
    <InlineData("0830", 30600)>
    <InlineData("830", 30600)>
    <InlineData("12:15 am", 900)>
    <InlineData("12:00p", 43200)>
    <InlineData("23:59", 86340)>
    <InlineData("24:00", -1)>
    <InlineData("13:00 pm", -1)>
    <InlineData("8:60", -1)>
    <InlineData(" 8:00", -1)>
    <InlineData("8:00 xm", -1)>
    Public Sub TriggerTimesParseAsSecondsAfterMidnight(time As String, seconds As Integer)
        ' Worked values: "8:30 pm" is 20*3600+30*60 = 73800; "0830" and "830" both give
        ' 8*3600+30*60 = 30600; "12:15 am" counts 12 am as hour 0, so 900. Hour 24, a 13 with pm,
        ' minute 60, a leading space and an unknown suffix all give -1.
        Assert.Equal(seconds, WLPSchedule.TimeParser(time))
    End Sub

    <Fact>
    Public Sub TriggerLinesSortByTimeAndReportTheFirstBadLine()
        Dim err As String = ""
        ' The blank line is dropped and the lines come back in time order, joined with CrLf, each
        ' with its text as written (the space in " 0830" included).
        Assert.Equal("start, 0830" & vbCrLf & "stop,5:00p", WLPSchedule.SortTriggerData("stop,5:00p" & vbCrLf & vbCrLf & "start, 0830", err))
        ' A bad line makes the result empty, and err names it, counting lines from 1.
        Assert.Equal("", WLPSchedule.SortTriggerData("on,8:00" & vbLf & "later,9:00", err))
        Assert.Equal("line 2, invalid mode", err)
        ' Without a comma the line has the wrong parameter count.
        Assert.False(WLPSchedule.ValidateTriggerData("on 8:00", err))
        Assert.Equal("line 1, invalid parameter count", err)
        ' "OFF" is accepted in upper case, so the failure comes from hour 25.
        Assert.False(WLPSchedule.ValidateTriggerData("OFF,25:00", err))
        Assert.Equal("line 1, invalid time", err)
        Dim mode As Integer = -1, secs As Integer
        ' Spaces around the comma are allowed. "off" parses as mode 0 and "5:15p" as 17*3600+15*60
        ' = 62100.
        Assert.True(WLPSchedule.ParseTriggerLine("OFF , 5:15p", mode, secs, err))
        Assert.Equal({0, 62100}, {mode, secs})
    End Sub
End Class
