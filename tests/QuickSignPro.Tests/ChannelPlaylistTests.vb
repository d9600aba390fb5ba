Imports System.Threading
Imports QuickSignPro
Imports Xunit

' Channel and playlist jobs as the main window runs them: its buttons and grid handlers open the
' editors, the test answers them (and the confirmations) as a user would, then reads the database.
Public Class ChannelPlaylistTests

    ' Waits for a shown form of type T on the UI thread (a modal dialog runs its own loop) and acts on it.
    Private Shared Function Answer(Of T As Form)(act As Action(Of T), Optional isIt As Func(Of T, Boolean) = Nothing) As Task
        ' Checks up to 300 times, 100 ms apart, each time on the UI thread, where the modal
        ' dialog's loop runs the Invoke.
        Return Task.Run(Sub()
                            For i = 1 To 300
                                If AppFixture.OnUI(Function()
                                                       ' Only visible forms count, so a dialog not yet
                                                       ' shown or already closed is not acted on; isIt
                                                       ' narrows the choice further.
                                                       Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso (isIt Is Nothing OrElse isIt(x)))
                                                       If f IsNot Nothing Then act(f)
                                                       Return f IsNot Nothing
                                                   End Function) Then Return
                                Thread.Sleep(100)
                            Next
                            ' Thrown inside the task, so RunWith reports it as a fault naming the
                            ' dialog type.
                            Throw New TimeoutException(GetType(T).Name)
                        End Sub)
    End Function

    ' Clicks Yes on the message box asking to confirm.
    Private Shared Function AnswerYes() As Task
        ' The '&' mnemonic marker is removed first, so a button labelled "&Yes" matches.
        Dim yes = Function(f As Form) f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
        ' Any form whose type name contains MessageBox and that has a Yes button counts.
        Return Answer(Of Form)(Sub(f) yes(f).PerformClick(), Function(f) f.GetType().Name.Contains("MessageBox") AndAlso yes(f) IsNot Nothing)
    End Function

    ' Runs a click (or call) that opens a modal dialog while the answers act on it.
    Private Shared Sub RunWith(click As Action, ParamArray answers As Task())
        ' BeginInvoke returns at once, so the click opens its modal dialog on the UI thread while
        ' this thread waits on the answering tasks.
        Dim clicked = AppFixture.Main.BeginInvoke(click)
        ' WaitAll gives up after 40 seconds even if tasks are unfinished. The loop then fails on
        ' any task that did not complete or that threw, showing its exception.
        Task.WaitAll(answers, 40000)
        For Each a In answers
            Assert.True(a.IsCompleted AndAlso Not a.IsFaulted, a.Exception?.ToString)
        Next
        ' EndInvoke waits for the click's handler to return once its dialogs have closed, and
        ' rethrows any exception the handler raised.
        AppFixture.Main.EndInvoke(clicked)
    End Sub

    ' A fresh manager over the same database file, to read what was written.
    Private Shared Function Saved() As DataManagerQS
        ' The database file is found by name anywhere under the user data folder, and the first
        ' match is used.
        Dim path = IO.Directory.GetFiles(AppFixture.UserData, "qsp600.vdb3", IO.SearchOption.AllDirectories)(0)
        ' Loaded from disk, so assertions see only what was written to the database, not changes
        ' still pending in the live tables.
        Dim dm As New DataManagerQS(New CCMServerLib.DBILocal("Data Source=" & path))
        Dim err As String = ""
        Assert.True(dm.FillDataTables(err), err)
        Return dm
    End Function

    Private Shared ReadOnly Property DM As DataManagerQS
        Get
            Return AppFixture.Main.DataManager
        End Get
    End Property

    Private Shared Sub Save(t As CCMServerLib.CCMDataTable)
        Dim err As String = ""
        ' Applied on the UI thread; on failure, err carries the message into the assertion.
        Assert.True(AppFixture.OnUI(Function() t.ApplyChangesToDB(err)), err)
    End Sub

    Private Shared Sub Remove(t As CCMServerLib.CCMDataTable, ParamArray keys As String())
        AppFixture.OnUI(Sub()
                            For Each k In keys
                                ' Found by the table's primary key. A missing key is skipped, so
                                ' cleanup can name rows a failed step never made.
                                Dim r = t.Table.Rows.Find(k)
                                If r IsNot Nothing Then r.Delete()
                            Next
                        End Sub)
        Save(t)
    End Sub

    ''' <summary>
    ''' Every row is set, so only rows whose first column equals key stay selected.
    ''' </summary>
    Private Shared Sub SelectOnly(grid As CCMServerLib.CCMDataGridView, key As String)
        grid.SelectNone()
        For Each r As DataGridViewRow In grid.DGV.Rows
            r.Selected = CStr(CType(r.DataBoundItem, DataRowView).Row(0)) = key
        Next
    End Sub

    ' A playlist row as the editor writes it, over items named in the library.
    Private Shared Sub AddPlaylist(name As String, ParamArray items As PlaylistItem())
        ' Values in column order: the name, an empty string, the serialized playlist, nothing, and
        ' the no-preview ID.
        AppFixture.OnUI(Sub() DM.DataTablePlaylistInfo.Table.Rows.Add(name, "", New PlayListObj(name, items.ToList()).Serialize(), Nothing, PreviewManager.Instance.NoPreviewID))
        Save(DM.DataTablePlaylistInfo)
    End Sub

    ' The Playlists tab's New button.
    Private Shared Sub ClickNewPlaylist()
        AppFixture.Main.ToolStripBtnPlaylists.PerformClick()
        ' The New button sits on the panel holding the playlist grid, reached through the grid's
        ' parent.
        CType(AppFixture.Main.DGVPlaylists.DGV.Parent, UCPlaylistPanel).btnNewPlaylist.PerformClick()
    End Sub

    ' Selects only the library item of that name in the playlist editor.
    Private Shared Sub Choose(d As DialogPlayListEditor2, name As String)
        For Each i As ListViewItem In d.ListView1.Items
            ' Every item is set, so earlier selections are cleared.
            i.Selected = i.Text = name
        Next
    End Sub

    ' A player whose last loaded playlist is the one named.
    Private Shared Sub AddPlayer(mac As String, playlist As String)
        AppFixture.OnUI(Sub()
                            ' Column 0 is the key (the MAC), 1 the IP, and 11 the serialized
                            ' playlist named by the caller. Column 16 starts at 'N'; the tests
                            ' expect editing what the player uses to turn it to 'Y'.
                            Dim r = DM.DataTablePlayerInfo.Table.NewRow()
                            r(0) = mac
                            r(1) = "127.0.0.250"
                            r(11) = New PlayListObj(playlist, New List(Of PlaylistItem)).Serialize()
                            r(16) = "N"c
                            DM.DataTablePlayerInfo.Table.Rows.Add(r)
                        End Sub)
        Save(DM.DataTablePlayerInfo)
    End Sub

    Private Shared Function Flag(mac As String) As Char
        ' Read through a fresh manager, so this is the flag as saved.
        Return CChar(Saved().DataTablePlayerInfo.Table.Rows.Find(mac)(16))
    End Function

    ' An image added as the Images tab adds one: its preview made by PreviewManager, a row in tbl_images.
    Private Shared Function AddImage(name As String, color As Color) As String
        ' A 320x240 PNG filled with one colour, written to the user data folder.
        Dim file = IO.Path.Combine(AppFixture.UserData, name)
        Using b As New Bitmap(320, 240)
            Using g = Graphics.FromImage(b)
                g.Clear(color)
            End Using
            b.Save(file, Imaging.ImageFormat.Png)
        End Using
        AppFixture.OnUI(Sub()
                            Dim r = DM.DataTableImages.Table.NewRow()
                            r(0) = name
                            r(1) = file
                            r(5) = New IO.FileInfo(file).Length
                            ' Column 5 holds the file size and column 11 the preview ID that
                            ' PreviewManager returns for the file.
                            r(11) = PreviewManager.Instance.GenerateImagePreview(file)
                            DM.DataTableImages.Table.Rows.Add(r)
                        End Sub)
        Save(DM.DataTableImages)
        Return name
    End Function

    <Fact>
    Public Sub NewChannelFromTheChannelsTabIsSaved()
        ' The answer task starts before the click, so it is already polling when the dialog opens.
        Dim dlg = Answer(Of DialogChannelEditor)(Sub(d)
                                                        d.tbChannelName.Text = "Test Tuner"
                                                        d.tbChannel.Text = "14-1"
                                                        d.OK_Button.PerformClick()
                                                    End Sub)
        RunWith(Sub()
                    AppFixture.Main.ToolStripBtnChannels.PerformClick()
                    CType(AppFixture.Main.DGVChannels.DGV.Parent, UCChannel).btnNewChannel.PerformClick()
                End Sub, dlg)

        Dim row = Saved().DataTableChannelInfo.Table.Rows.Find("Test Tuner")
        ' A channel saved with a channel number has type "Tuner" in column 1 and the number in
        ' column 3.
        Assert.Equal({"Tuner", "14-1"}, {row(1), row(3)})
        Remove(DM.DataTableChannelInfo, "Test Tuner")
    End Sub

    <Fact>
    Public Sub EditedChannelBecomesAStreamAndSelectedDeletesOnlyTheChannelGridsSelection()
        AppFixture.OnUI(Sub()
                            DM.DataTableChannelInfo.Table.Rows.Add("Test Ch A", "Tuner", "", "21-1")
                            DM.DataTableChannelInfo.Table.Rows.Add("Test Ch B", "Tuner", "", "22-1")
                        End Sub)
        Save(DM.DataTableChannelInfo)
        ' This player's last playlist names the channel "Test Ch A", so renaming that channel
        ' should flag the player.
        AddPlayer("0016E80000E3", "Test Ch A")

        ' Renamed too: the player that uses the channel by its old name is flagged.
        RunWith(Sub() AppFixture.Main.ChannelEditRow(DM.DataTableChannelInfo.Table.Rows.Find("Test Ch A")),
                Answer(Of DialogChannelEditor)(Sub(d)
                                                   d.tbChannelName.Text = "Test Ch A2"
                                                   d.rbIsStream.Checked = True
                                                   d.tbStreamURL.Text = "http://127.0.0.5/live.ts"
                                                   d.OK_Button.PerformClick()
                                               End Sub))
        Dim a = Saved().DataTableChannelInfo.Table.Rows.Find("Test Ch A2")
        ' Choosing a stream makes the type "Stream", and column 3 then holds the URL instead of
        ' the channel number.
        Assert.Equal({"Stream", "http://127.0.0.5/live.ts"}, {a(1), a(3)})
        Assert.Equal("Y"c, Flag("0016E80000E3"))
        Remove(DM.DataTablePlayerInfo, "0016E80000E3")

        ' Select B in the channel grid, then the panel's "Selected" button.
        RunWith(Sub()
                    AppFixture.Main.ToolStripBtnChannels.PerformClick()
                    ' Called inside the clicked action, so the selection happens on the UI thread.
                    SelectOnly(AppFixture.Main.DGVChannels, "Test Ch B")
                    CType(AppFixture.Main.DGVChannels.DGV.Parent, UCChannel).btnClearSelected.PerformClick()
                End Sub, AnswerYes())
        Dim rows = Saved().DataTableChannelInfo.Table.Rows
        ' B is gone and A2 remains: the button deleted only the grid's selection.
        Assert.Null(rows.Find("Test Ch B"))
        Assert.NotNull(rows.Find("Test Ch A2"))
        Remove(DM.DataTableChannelInfo, "Test Ch A2")
    End Sub

    <Fact>
    Public Sub NewPlaylistPicksAnImageAndAChannelWithTheirDurationsAndDrawsItsPreview()
        Dim img = AddImage("test_red.png", Color.Red)
        AppFixture.OnUI(Sub() DM.DataTableChannelInfo.Table.Rows.Add("Test PL Ch", "Tuner", "", "7-1"))
        Save(DM.DataTableChannelInfo)

        Dim pick = Sub(d As DialogPlayListEditor2, name As String)
                       Choose(d, name)
                       ' Moves the chosen library item from ListView1 into the playlist list,
                       ' ListView2.
                       d.btnMoveRight.PerformClick()
                   End Sub
        Dim dlg = Answer(Of DialogPlayListEditor2)(Sub(d)
                                                          d.tbPlaylistName.Text = "Test New PL"
                                                          d.rbShowImages.Checked = True
                                                          pick(d, img)
                                                          ' Selecting the image just added makes the duration
                                                          ' apply to it: 15 seconds. The channel added
                                                          ' afterwards keeps 0.
                                                          d.ListView2.Items(0).Selected = True
                                                          d.tbImageDuration.Text = "15"
                                                          d.btnApplyImageDuration.PerformClick()
                                                          d.rbChannels.Checked = True
                                                          pick(d, "Test PL Ch")
                                                          d.OK_Button.PerformClick()
                                                      End Sub)
        RunWith(AddressOf ClickNewPlaylist, dlg)

        Dim row = Saved().DataTablePlaylistInfo.Table.Rows.Find("Test New PL")
        Dim pl = PlayListObj.DeSerialize(row(2))
        Assert.Equal("Test New PL", pl.PlayListName)
        ' Each item is formatted as name, type, duration and channel data. The image has no
        ' channel data, hence its trailing space; the channel carries "7-1".
        Assert.Equal({img & " pliImage 15 ", "Test PL Ch pliChannelTuner 0 7-1"},
                     pl.PlayList.Select(Function(p) $"{p.FileName} {p.Type} {p.Duration} {p.channelData}"))
        ' Two 48x27 tiles 4 pixels apart; the first shows the red image.
        Dim pv = PreviewManager.Instance.GetPreview(row(4))
        ' 48 + 4 + 48 = 100 pixels wide and 27 high. Pixel (24, 13) is the middle of the first
        ' tile, so it must be mostly red.
        Assert.Equal(New Size(100, 27), pv.Size)
        Assert.True(pv.GetPixel(24, 13).R > 200 AndAlso pv.GetPixel(24, 13).G < 60)

        Remove(DM.DataTablePlaylistInfo, "Test New PL")
        Remove(DM.DataTableChannelInfo, "Test PL Ch")
        Remove(DM.DataTableImages, img)
    End Sub

    <Fact>
    Public Sub ALibraryImageDroppedOnTheLowerPartOfAPlaylistTileGoesAboveIt()
        AppFixture.OnUI(Sub() AppFixture.Main.ToolStripBtnPlaylists.PerformClick())
        Dim red = AddImage("test_drop_red.png", Color.Red)
        Dim blue = AddImage("test_drop_blue.png", Color.Blue)
        Dim order As String() = Nothing
        Dim dlg = Answer(Of DialogPlayListEditor2)(Sub(d)
                                                          d.rbShowImages.Checked = True
                                                          Choose(d, red)
                                                          d.btnMoveRight.PerformClick()
                                                          Choose(d, blue)
                                                          Dim tile = d.ListView2.Items(0)
                                                          ' The drop point is 10 pixels in and 80 down the
                                                          ' first tile, its lower part. It is converted to
                                                          ' screen coordinates, since DragEventArgs carries
                                                          ' screen positions.
                                                          Dim p = d.ListView2.PointToScreen(New Point(tile.Position.X + 10, tile.Position.Y + 80))
                                                          ' The drag data names the library view as its
                                                          ' source, along with its selected items, which is
                                                          ' just the blue image.
                                                          Dim dragged As New DialogPlayListEditor2.LV_DragDropData With {.sourceLV = d.ListView1, .lviList = d.ListView1.SelectedItems}
                                                          ' OnDragDrop is protected, so it is invoked by
                                                          ' reflection to deliver the drop without a real
                                                          ' mouse drag.
                                                          GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(d.ListView2,
                                                              {New DragEventArgs(New DataObject(dragged), 0, p.X, p.Y, DragDropEffects.Copy, DragDropEffects.Copy)})
                                                          ' The order is read before Cancel, which discards
                                                          ' the unsaved playlist.
                                                          order = d.ListView2.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                                                          d.Cancel_Button.PerformClick()
                                                      End Sub)
        RunWith(AddressOf ClickNewPlaylist, dlg)
        ' Blue, dropped on the lower part of red's tile, must land before red.
        Assert.Equal({blue, red}, order)
        Remove(DM.DataTableImages, red, blue)
    End Sub

    <Fact>
    Public Sub EditingAPlaylistFlagsOnlyThePlayersUsingIt()
        ' A playlist with no items.
        AddPlaylist("Test Edit PL")
        AddPlayer("0016E80000E1", "Test Edit PL")
        ' This player's playlist is not the one edited, so its flag must stay 'N'.
        AddPlayer("0016E80000E2", "Test Other PL")

        RunWith(Sub() AppFixture.Main.PlaylistEditRow(DM.DataTablePlaylistInfo.Table.Rows.Find("Test Edit PL")),
                Answer(Of DialogPlayListEditor2)(Sub(d)
                                                     d.tbPlaylistName.Text = "Test Edited PL"
                                                     d.OK_Button.PerformClick()
                                                 End Sub))
        Assert.NotNull(Saved().DataTablePlaylistInfo.Table.Rows.Find("Test Edited PL"))
        Assert.Equal("Y"c, Flag("0016E80000E1"))
        Assert.Equal("N"c, Flag("0016E80000E2"))

        Remove(DM.DataTablePlaylistInfo, "Test Edited PL")
        Remove(DM.DataTablePlayerInfo, "0016E80000E1", "0016E80000E2")
    End Sub

    <Fact>
    Public Sub CopiedPlaylistKeepsItsItemsAndSelectedDeletesIt()
        ' The playlist's one item is a stream channel, whose URL must be carried into the copy.
        AddPlaylist("Test Copy PL", New PlaylistItem With {.FileName = "Test Ch", .Type = PlaylistItem.PlaylistItemType.pliChannelStream, .channelData = "http://127.0.0.5/a"})
        AppFixture.OnUI(Sub() DM.DataTableChannelInfo.Table.Rows.Add("Test Ch", "Stream", "", "http://127.0.0.5/a"))
        Save(DM.DataTableChannelInfo)

        RunWith(Sub() AppFixture.Main.PlaylistCopyRow(DM.DataTablePlaylistInfo.Table.Rows.Find("Test Copy PL")),
                Answer(Of DialogPlayListEditor2)(Sub(d) d.OK_Button.PerformClick()))
        ' The copy takes "Copy 1 of " before the original name, both as the row key and inside the
        ' serialized playlist.
        Dim copy = PlayListObj.DeSerialize(Saved().DataTablePlaylistInfo.Table.Rows.Find("Copy 1 of Test Copy PL")(2))
        Assert.Equal("Copy 1 of Test Copy PL", copy.PlayListName)
        Assert.Equal("http://127.0.0.5/a", copy.PlayList.Single().channelData)

        RunWith(Sub()
                    AppFixture.Main.ToolStripBtnPlaylists.PerformClick()
                    SelectOnly(AppFixture.Main.DGVPlaylists, "Copy 1 of Test Copy PL")
                    CType(AppFixture.Main.DGVPlaylists.DGV.Parent, UCPlaylistPanel).btnClearSelected.PerformClick()
                End Sub, AnswerYes())
        Dim rows = Saved().DataTablePlaylistInfo.Table.Rows
        Assert.Null(rows.Find("Copy 1 of Test Copy PL"))
        ' Deleting the selected copy must leave the original in place.
        Assert.NotNull(rows.Find("Test Copy PL"))

        Remove(DM.DataTablePlaylistInfo, "Test Copy PL")
        Remove(DM.DataTableChannelInfo, "Test Ch")
    End Sub

    <Fact>
    Public Sub PreviewOfALongPlaylistShowsFourTilesAndTheContinuationTile()
        ' Six image items whose files do not exist, more than the preview shows.
        AddPlaylist("Test Long PL", Enumerable.Range(1, 6).Select(Function(i) New PlaylistItem With {.FileName = "missing" & i, .Type = PlaylistItem.PlaylistItemType.pliImage}).ToArray())

        ' Called directly on the UI thread; it must return True and store the new preview.
        Assert.True(AppFixture.OnUI(Function() DialogPlayListEditor2.UpdatePlaylistPreview(DM, "Test Long PL")))
        Dim pv = PreviewManager.Instance.GetPreview(Saved().DataTablePlaylistInfo.Table.Rows.Find("Test Long PL")(4))
        ' Tiles are 48 wide and 4 apart, so tile n starts at 52n. Four tiles fill 0 to 203, and
        ' the continuation tile starts at 208 and ends at 256.
        Assert.Equal(New Size(256, 27), pv.Size)
        Dim cont As New Bitmap(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Img", "plcontinue.jpg"))
        Dim a = pv.GetPixel(208 + 24, 13)
        Dim b = cont.GetPixel(24, 13)
        ' The middle of the continuation tile is compared with the same spot in plcontinue.jpg. A
        ' summed channel difference under 40 allows for small pixel differences.
        Assert.True(Math.Abs(CInt(a.R) - b.R) + Math.Abs(CInt(a.G) - b.G) + Math.Abs(CInt(a.B) - b.B) < 40)
        Remove(DM.DataTablePlaylistInfo, "Test Long PL")
    End Sub
End Class
