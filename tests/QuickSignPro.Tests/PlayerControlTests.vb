Imports System.Reflection
Imports System.Threading
Imports QuickSignPro
Imports Xunit

' Player control jobs as the main window runs them, against the player stand-in on
' 127.0.0.111 and 127.0.0.112 (stored as players); the test answers the dialogs as a user would and
' reads the stand-in's log and the player table. The media, playlist and layout are ScheduleData's.
Public Class PlayerControlSetup
    Implements IDisposable
    Public ReadOnly Data As New ScheduleData
    Public ReadOnly Proc As Process
    Public ReadOnly Log As New List(Of String)
    Public ReadOnly Macs As String() = {"0016e8000111", "0016e8000112"}

    Public Sub New()
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "PlayerStandIn", "bin", "Debug", "net48", "PlayerStandIn.exe")
        Proc = Process.Start(New ProcessStartInfo("mono", """" & exe & """ 127.0.0.111=0016E8000111 127.0.0.112=0016E8000112") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The handler runs on a reader thread, not the test thread, so the add is done under the
        ' same lock that Lines and Count take. A Nothing line marks the end of the stream and is
        ' dropped.
        AddHandler Proc.OutputDataReceived, Sub(s, e)
                                                SyncLock Log
                                                    If e.Data IsNot Nothing Then Log.Add(e.Data)
                                                End SyncLock
                                            End Sub
        ' Reading starts only after the handler is attached, so no early line is missed.
        Proc.BeginOutputReadLine()
        ' Startup waits up to 20 seconds for the line about the second player, which is announced
        ' last. Lines(0) rejoins the whole log on every spin.
        Assert.True(SpinWait.SpinUntil(Function() Lines(0).Contains("player 127.0.0.112 MAC 0016E8000112"), 20000), "the stand-in did not start")
        ' The player table, the tree and the panel's lists are only changed on the UI thread. The
        ' playlist and template tables are refreshed so that SelectPlayer can later find
        ' ScheduleData's names in the panel's combo boxes.
        AppFixture.OnUI(Sub()
                            PlayerDataObj.Instance().AddPlayer(Macs(0), "127.0.0.111", "Ctl A", PlayerDataObj.AddPlayerOpt.OVERWRITE_IF_EXISTING)
                            PlayerDataObj.Instance().AddPlayer(Macs(1), "127.0.0.112", "Ctl B", PlayerDataObj.AddPlayerOpt.OVERWRITE_IF_EXISTING)
                            AppFixture.Main.PopulateTreeView()
                            PlayerControlTests.Panel.PlaylistInfoTableChanged()
                            PlayerControlTests.Panel.TemplateInfoTableChanged()
                        End Sub)
    End Sub

    ''' <summary>The log lines from line <paramref name="from"/> on, as one text.</summary>
    Public Function Lines(ByVal from As Integer) As String
        SyncLock Log
            Return String.Join(vbLf, Log.Skip(from))
        End SyncLock
    End Function

    Public Function Count() As Integer
        SyncLock Log
            Return Log.Count
        End SyncLock
    End Function

    ''' <summary>
    ''' The process is killed and waited for first, so no output arrives once the players it served
    ''' are deleted. ScheduleData is disposed last, after the tree is rebuilt without them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Proc.Kill()
        Proc.WaitForExit()
        AppFixture.OnUI(Sub()
                            For Each m As String In Macs
                                PlayerDataObj.Instance().DeletePlayer(m)
                            Next
                            AppFixture.Main.PopulateTreeView()
                        End Sub)
        Data.Dispose()
    End Sub
End Class

Public Class PlayerControlTests
    Implements IClassFixture(Of PlayerControlSetup)
    Private ReadOnly S As PlayerControlSetup
    ''' <summary>
    ''' Reflection into non-public instance members of the window and the dialogs.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    Public Sub New(setup As PlayerControlSetup)
        S = setup
    End Sub

    Friend Shared ReadOnly Property Panel As UCPlayerMain
        Get
            ' The panel is a private field of the main window and is read by reflection. If the
            ' field is renamed, GetField returns Nothing and this throws NullReferenceException.
            Return CType(GetType(QuickSignPro.Main).GetField("m_UCPlayerMain", Flags).GetValue(AppFixture.Main), UCPlayerMain)
        End Get
    End Property

    ' Waits (off the UI thread) for a shown form of type T that is ready, then acts on it on the UI thread.
    ' Up to five minutes: loading both players takes about two.
    Private Shared Sub Act(Of T As Form)(ready As Func(Of T, Boolean), act As Action(Of T))
        ' The limit is 3000 polls at 100 ms, about 300 seconds. Finding the form and acting on it
        ' happen in one UI-thread call, so the form cannot close in between. The sub returns after
        ' the first successful act and otherwise throws a TimeoutException carrying the form
        ' type's name.
        For i = 1 To 3000
            If AppFixture.OnUI(Function()
                                   ' Only visible forms count, and a form that is shown but not
                                   ' yet ready is passed over until a later poll.
                                   Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso ready(x))
                                   If f IsNot Nothing Then act(f)
                                   Return f IsNot Nothing
                               End Function) Then Return
            ' The sleep happens on the calling thread, so the UI thread stays free to run the job
            ' being watched.
            Thread.Sleep(100)
        Next
        Throw New TimeoutException(GetType(T).Name)
    End Sub

    ' Clicks on the UI thread while the steps answer the dialogs it opens, one after another.
    Private Shared Sub RunWith(click As Action, steps As Action)
        ' The steps start on a pool thread before the click, because OnUI does not return until
        ' the click's own dialogs have closed; the steps must already be polling to close them.
        Dim answers As Task = Task.Run(steps)
        AppFixture.OnUI(click)
        ' Up to 180 seconds is allowed for the steps. An exception thrown inside a step, such as
        ' Act's timeout, comes out of Wait.
        Assert.True(answers.Wait(180000))
    End Sub

    ' The status dialog's text once its job is complete, after which it is closed.
    Private Shared Function StatusText() As String
        Dim text As String = ""
        ' An enabled OK button is taken as the job's end. The text is copied before the click
        ' closes the dialog.
        Act(Of DialogStatus)(Function(d) d.OK_Button.Enabled, Sub(d)
                                                                 text = d.tbMessages.Text
                                                                 d.OK_Button.PerformClick()
                                                             End Sub)
        Return text
    End Function

    Private Shared Sub Pick(cb As ComboBox, text As String)
        ' When no item's text matches, FindIndex gives -1, and that index clears the selection
        ' instead of failing.
        cb.SelectedIndex = cb.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString() = text)
    End Sub

    ' Shows the player's Player Control tab, as a user clicks the player and the tab.
    Private Sub SelectPlayer(mac As String)
        AppFixture.OnUI(Sub()
                            ' The Players button is clicked first so that the panel is the one
                            ' shown, then the Player Control tab and the player's node are chosen.
                            ' After that, ScheduleData's playlist and layout are picked.
                            AppFixture.Main.ToolStripBtnPlayers.PerformClick()
                            Panel.TabControl1.SelectedTab = Panel.TabPage2
                            AppFixture.Main.SelectTreeNode(mac)
                            Pick(Panel.cboxPlaylist, ScheduleData.PL)
                            Pick(Panel.cboxTemplate, ScheduleData.LO)
                        End Sub)
    End Sub

    ' The player already holds the clip (same name, type and size) and a file named as the picture
    ' but of another type: only the picture, the layout page and the playlist are fetched.
    <Fact>
    Public Sub LoadPlaySendsWhatThePlayerLacksAndRecordsPlaylistAndLayout()
        ' The seeded list makes the clip look present: same name, type Video and size 5000. The
        ' picture has its real length but type Video, so only its type differs.
        Dim elo As New ExistingListObj
        elo.AddFile("sched_clip.mpg", 5000, ExistingListObj.MP500FileTypes.Video)
        elo.AddFile("sched_pic.png", New IO.FileInfo(S.Data.Pic).Length, ExistingListObj.MP500FileTypes.Video)
        ' Rows.Find looks the row up by the MAC key; the same DataRow object is changed and read
        ' again below.
        Dim row As DataRow = AppFixture.OnUI(Function() AppFixture.Main.DataManager.DataTablePlayerInfo.Table.Rows.Find(S.Macs(0)))
        AppFixture.OnUI(Sub()
                            PlayerDataObj.Instance().SetExistingListSync(S.Macs(0), elo)
                            ' Columns 16 and 17 are set to "Y" so that the "N" the final assertion
                            ' expects can only come from the load.
                            row(16) = "Y" : row(17) = "Y"
                        End Sub)
        SelectPlayer(S.Macs(0))
        Dim from As Integer = S.Count()
        Dim text As String = ""
        RunWith(Sub() Panel.btnLoadPlayer.PerformClick(), Sub() text = StatusText())

        Assert.Contains("Load/Play successful", text)
        Dim log As String = S.Lines(from)
        For Each f As String In {"sched_pic.png", "Test_Sched_Layout.html", "pl.txt"}
            Assert.Contains("127.0.0.111 fetched http://127.0.0.1:7898/" & f & ": ", log)
        Next
        ' The clip name must not appear anywhere in the log lines after the start, not even as a
        ' fetch.
        Assert.DoesNotContain("sched_clip.mpg", log)
        Assert.Contains("127.0.0.111 SET enterprises.nordalia.tnet300.player.playLayer.0 = ide::browser://Test_Sched_Layout.html", log)
        ' The stored playlist name and columns 15 to 17 are read in one UI-thread call. Column 15
        ' must hold the layout name and both flags must have been cleared.
        Assert.Equal({ScheduleData.PL, ScheduleData.LO, "N", "N"}, AppFixture.OnUI(Function() {PlayerDataObj.Instance().GetPlayListObj(S.Macs(0)).PlayListName, CStr(row(15)), CStr(row(16)), CStr(row(17))}))
    End Sub

    <Fact>
    Public Sub StopSetsThePlayersPlayMode()
        SelectPlayer(S.Macs(0))
        Dim from As Integer = S.Count()
        Dim text As String = ""
        RunWith(Sub() Panel.btnStop.PerformClick(), Sub() text = StatusText())
        Assert.Contains("Stop operation complete", text)
        ' Stop is seen in the log as playMode set to 1 on the first player.
        Assert.Contains("127.0.0.111 SET enterprises.nordalia.tnet300.player.playMode.0 = 1", S.Lines(from))
    End Sub

    <Fact>
    Public Sub PickLayoutMakesTheChosenLayoutThePlayers()
        SelectPlayer(S.Macs(0))
        ' Index 0 is chosen first, so the combo box shows the picked layout at the end only if the
        ' dialog's OK sets it.
        AppFixture.OnUI(Sub() Panel.cboxTemplate.SelectedIndex = 0)
        RunWith(Sub() Panel.btnPickLayout.PerformClick(),
                Sub() Act(Of DialogPickLayout)(Function(d) d.ListView1.Items.Count > 1,
                                               Sub(d)
                                                   d.ListView1.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = ScheduleData.LO).Selected = True
                                                   d.OK_Button.PerformClick()
                                               End Sub))
        Assert.Equal(ScheduleData.LO, AppFixture.OnUI(Function() Panel.cboxTemplate.SelectedItem.ToString()))
    End Sub

    ' Lists the stand-in's files, sorts by size, copies one to this computer (FTP on port 21: root),
    ' deletes one, plays one and stops.
    <Fact>
    Public Sub FileManagerListsSortsCopiesDeletesPlaysAndStops()
        Dim dir As String = IO.Path.Combine(AppFixture.UserData, "fm_copy")
        IO.Directory.CreateDirectory(dir)
        ' The second player is marked not in sync before the dialog opens.
        AppFixture.OnUI(Sub() PlayerDataObj.Instance().SetSync(S.Macs(1), False))
        SelectPlayer(S.Macs(1))
        Dim from As Integer = S.Count()
        ' An enabled OK button is taken as the dialog being idle. Because each Act waits for it
        ' again, the five actions below run one after another, each after the previous operation
        ' has finished.
        Dim ready As Func(Of DialogFileManager, Boolean) = Function(d) d.OK_Button.Enabled
        Dim rows As Func(Of DialogFileManager, List(Of ListViewItem)) = Function(d) d.lvFilesOnPlayer.Items.Cast(Of ListViewItem)().ToList()
        ' Only the row with this name and the type "video" in its third column stays selected;
        ' every other row is deselected, and if none matches, nothing is selected.
        Dim choose As Action(Of DialogFileManager, String) = Sub(d, name)
                                                                 For Each i In rows(d)
                                                                     i.Selected = i.Text = name AndAlso i.SubItems(2).Text = "video"
                                                                 Next
                                                             End Sub
        Dim sizes As New List(Of Long)
        Dim listed As New List(Of String)
        RunWith(Sub() Panel.btnPlayerStatus.PerformClick(),
                Sub()
                    Act(ready, Sub(d)
                                   ' The protected OnColumnClick is invoked for column 1, as a
                                   ' header click would do. The sizes are then read from the row
                                   ' tags in display order.
                                   GetType(ListView).GetMethod("OnColumnClick", Flags).Invoke(d.lvFilesOnPlayer, {New ColumnClickEventArgs(1)})
                                   sizes.AddRange(rows(d).Select(Function(i) CType(i.Tag, CCMServerLib.SmartFileItem).Size))
                                   choose(d, "SimulatedFile1.mpg")
                                   ' The private upload routine is invoked directly with the
                                   ' target folder, so no folder dialog is shown.
                                   GetType(DialogFileManager).GetMethod("DoFTPUpload", Flags).Invoke(d, {dir})
                               End Sub)
                    Act(ready, Sub(d)
                                   choose(d, "SimulatedFile2.mpg")
                                   GetType(DialogFileManager).GetMethod("RunDeleteFiles", Flags).Invoke(d, {False})
                               End Sub)
                    Act(ready, Sub(d)
                                   ' The listing is taken after the delete has finished, as
                                   ' "name,type" pairs, so the deleted clip must be gone from it.
                                   listed.AddRange(rows(d).Select(Function(i) i.Text & "," & i.SubItems(2).Text))
                                   choose(d, "SimulatedFile1.mpg")
                                   d.btnPlaySelected.PerformClick()
                               End Sub)
                    Act(ready, Sub(d) d.btnStop.PerformClick())
                    Act(ready, Sub(d) d.OK_Button.PerformClick())
                End Sub)

        ' More than three sizes are required, so the order check below has rows to compare.
        Assert.True(sizes.Count > 3)
        ' The listed sizes must equal their ascending sort, which shows the column click sorted
        ' the rows by size, smallest first.
        Assert.Equal(sizes.OrderBy(Function(x) x), sizes)
        Dim log As String = S.Lines(from)
        Assert.Contains("127.0.0.112 ftpPut SimulatedFile1.mpg to ftp://127.0.0.1: True", log)
        Assert.True(IO.File.Exists(IO.Path.Combine(dir, "SimulatedFile1.mpg")))
        Assert.Contains("127.0.0.112 SET enterprises.nordalia.tnet300.media.deleteMediaFile.0 = SimulatedFile2.mpg", log)
        Assert.DoesNotContain("SimulatedFile2.mpg,video", listed)
        Assert.Contains("SimulatedFile1.mpg,video", listed)
        Assert.Contains("127.0.0.112 SET enterprises.nordalia.tnet300.player.playLayer.0 = ide::Playlist://H2", log)
        ' The last playMode 1 line must come after the last play of the playlist, so the stop
        ' followed the play.
        Assert.True(log.LastIndexOf("127.0.0.112 SET enterprises.nordalia.tnet300.player.playMode.0 = 1") > log.LastIndexOf("playLayer.0 = ide::Playlist://H2"))
    End Sub

    ' Both players, not in sync, are read afresh and fetch every file; then both are stopped.
    <Fact>
    Public Sub MultiPlayerLoadsAndStopsEachTickedPlayer()
        AppFixture.OnUI(Sub() Array.ForEach(S.Macs, Sub(m) PlayerDataObj.Instance().SetSync(m, False)))
        Dim from As Integer = S.Count()
        Dim texts As New List(Of String)
        ' The selection dialog is ready once its player list is filled.
        Dim ready As Func(Of DialogSelectPlayer, Boolean) = Function(d) d.clbPlayers.Items.Count > 0
        RunWith(Sub() AppFixture.Main.LoadAllPlayersToolStripMenuItem.PerformClick(),
                Sub()
                    Act(ready, Sub(d)
                                   For i = 0 To d.clbPlayers.Items.Count - 1
                                       ' Only the fixture's two players are ticked; every other
                                       ' listed player is unticked.
                                       d.clbPlayers.SetItemChecked(i, S.Macs.Contains(CType(d.clbPlayers.Items(i), PlayerObj).MACAddress))
                                   Next
                                   Pick(d.cboxPlaylist, ScheduleData.PL)
                                   Pick(d.cboxTemplate, ScheduleData.LO)
                                   ' The click is queued with BeginInvoke so this UI-thread call
                                   ' returns and Act can finish. Clicked directly, the load's
                                   ' modal status dialog would keep OnUI from returning, and this
                                   ' thread could not answer it.
                                   d.BeginInvoke(New Action(AddressOf d.btnLoadPlayer.PerformClick))
                               End Sub)
                    texts.Add(StatusText())
                    Act(ready, Sub(d) d.BeginInvoke(New Action(AddressOf d.btnStop.PerformClick)))
                    texts.Add(StatusText())
                    ' Closing the selection dialog ends the menu click that RunWith is waiting on.
                    Act(ready, Sub(d) d.OK_Button.PerformClick())
                End Sub)

        Assert.Contains("Load/Play successful", texts(0))
        Assert.Contains("Stop operation complete", texts(1))
        Dim log As String = S.Lines(from)
        For Each ip As String In {"127.0.0.111", "127.0.0.112"}
            ' With neither player in sync, each must fetch all four files, the clip included.
            For Each f As String In {"sched_clip.mpg", "sched_pic.png", "Test_Sched_Layout.html", "pl.txt"}
                Assert.Contains(ip & " fetched http://127.0.0.1:7898/" & f & ": ", log)
            Next
            Assert.Contains(ip & " SET enterprises.nordalia.tnet300.player.playMode.0 = 1", log)
        Next
        ' Opened again, it lists each playlist once.
        Dim count As Integer = 0
        ' The second opening only counts the playlist choices, which must equal the rows in the
        ' playlist table, so the first run added no repeats.
        RunWith(Sub() AppFixture.Main.LoadAllPlayersToolStripMenuItem.PerformClick(),
                Sub() Act(ready, Sub(d)
                                     count = d.cboxPlaylist.Items.Count
                                     d.OK_Button.PerformClick()
                                 End Sub))
        Assert.Equal(AppFixture.OnUI(Function() AppFixture.Main.DataManager.DataTablePlaylistInfo.Table.Rows.Count), count)
    End Sub

    ' The smart file list is read only from the player it is meant for: a stored MAC the address
    ' does not answer with fails the load for that player.
    <Fact>
    Public Sub LoadPlayRefusesAPlayerWhoseAddressAnswersWithAnotherMAC()
        Dim p As New PlayerObj With {.MACAddress = "0016e8000119", .IPAddress = "127.0.0.111", .PlayerName = "Moved"}
        Dim from As Integer = S.Count()
        Dim text As String = ""
        RunWith(Sub()
                    Dim pc As New PlayerTNET300
                    ' The loader is built and run directly, outside the window. The port is the
                    ' one in the fetch URLs asserted above.
                    pc.Initialize("", 7898)
                    pc.LoadPlay(New List(Of PlayerObj) From {p}, ScheduleData.PL, ScheduleData.LO)
                End Sub, Sub() text = StatusText())
        Assert.Contains("Incorrect IP for Player ID(mac) 0016e8000119, run Player Search", text)
        Assert.Contains("Load/Play failed!", text)
        ' The refused player fetches nothing at all.
        Assert.DoesNotContain(" fetched ", S.Lines(from))
    End Sub

    ' The player's playlist file: entries numbered in order, an image's zero duration as -1, no
    ' duration on video, and the closing LOOP entry unless looping is off.
    <Fact>
    Public Sub PlaylistFileNumbersEntriesAndLoops()
        ' The video's name carries a folder, and the expected entry keeps only the file name.
        Dim pl As New PlayListObj("p", New List(Of PlaylistItem) From {
            New PlaylistItem With {.FileName = "/m/a.mpg", .Type = PlaylistItem.PlaylistItemType.pliVideo},
            New PlaylistItem With {.FileName = "b.png", .Type = PlaylistItem.PlaylistItemType.pliImage}})
        Dim head As String = "[CONTROL]" & vbNewLine & "PlaylistVersion=2.0" & vbNewLine & "LayerType=Video" & vbNewLine & "[LIST]" & vbNewLine &
            "ENTRY1 = VIDEO, a.mpg, xleft=0, yupper=0, xsize=100, ysize=100" & vbNewLine &
            "ENTRY2 = PICTURE, b.png, xleft=0, yupper=0, xsize=100, ysize=100, duration=-1" & vbNewLine
        ' The LOOP entry takes the next number after the items, here 3 after two entries. With the
        ' last argument True it is left out and only the head remains.
        Assert.Equal(head & "ENTRY3 = LOOP,0" & vbNewLine, TNETLoader.MakeTNETPlayList(pl, 0, 0, 100, 100, False))
        Assert.Equal(head, TNETLoader.MakeTNETPlayList(pl, 0, 0, 100, 100, True))
    End Sub
End Class
