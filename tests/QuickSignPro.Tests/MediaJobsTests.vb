Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports QuickSignPro
Imports Xunit

' Media jobs over the main window. The add buttons open Mono's file dialog, so the tests call
' what the buttons call with the chosen files (a new panel is a new batch); the ask dialogs, confirmations
' and the preview dialog are answered as a user would. Previews come from Debian's ffmpeg and mplayer,
' set as Setup sets them; the media are made here.
Public Class MediaJobsTests
    Implements IDisposable
    ''' <summary>
    ''' A fresh GUID folder per test instance. Dispose deletes it together with every clip and
    ''' picture made in it.
    ''' </summary>
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "qsmedia_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mDir)
        ' Set before each test, which also restores the previewer paths that the last test changes
        ' and sets back.
        AppFixture.OnUI(Sub()
                            QuickSignPro.Main.SetFFmpegPath("/usr/bin/ffmpeg")
                            QuickSignPro.Main.SetMPlayerPath("/usr/bin/mplayer")
                            PM.FFmpegPath = QuickSignPro.Main.FFmpegPath()
                            PM.MPlayerPath = QuickSignPro.Main.MPlayerPath()
                        End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub

    Private Shared ReadOnly Property M As QuickSignPro.Main
        Get
            Return AppFixture.Main
        End Get
    End Property

    Private Shared ReadOnly Property PM As PreviewManager
        Get
            Return PreviewManager.Instance
        End Get
    End Property

    Private Function Clip(name As String) As String
        Dim p = Path.Combine(mDir, name)
        ' The clip is a one-second, 160x120, 10 fps test pattern, which is why the preview test
        ' expects secs = 1. -y overwrites, and WaitForExit makes sure the file exists before it is
        ' used.
        Process.Start(New ProcessStartInfo("/usr/bin/ffmpeg", "-loglevel error -y -f lavfi -i testsrc=duration=1:size=160x120:rate=10 -pix_fmt yuv420p """ & p & """") With {.UseShellExecute = False}).WaitForExit()
        Return p
    End Function

    Private Function Picture(name As String) As String
        Dim p = Path.Combine(mDir, name)
        ' A blank 40x30 PNG is enough to be added as an image.
        Using b As New Bitmap(40, 30)
            b.Save(p, Imaging.ImageFormat.Png)
        End Using
        Return p
    End Function

    ' Runs job on the UI thread as a click does; each answer acts on the next modal form shown.
    Private Shared Sub Run(job As Action, ParamArray answers As Action(Of Form)())
        ' The job is queued on the UI thread, and the loop polls every 100 ms for up to one
        ' minute.
        Dim done = M.BeginInvoke(job)
        Dim given = 0
        Dim until = Date.Now.AddMinutes(1)
        Do Until done.IsCompleted OrElse Date.Now > until
            Thread.Sleep(100)
            AppFixture.OnUI(Sub()
                                ' Takes the most recently opened visible modal form. Each such
                                ' form gets the next answer, and forms appearing after all answers
                                ' are used are left alone.
                                Dim f = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                                If f Is Nothing OrElse given = answers.Length Then Return
                                answers(given)(f)
                                given += 1
                            End Sub)
        Loop
        ' EndInvoke rethrows any exception the job raised on the UI thread. The count check then
        ' fails if a prompt that was expected never appeared.
        M.EndInvoke(done)
        Assert.Equal(answers.Length, given)
    End Sub

    Private Shared Function Press(text As String) As Action(Of Form)
        ' First throws if no button's text, without "&", equals text.
        Return Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Function

    ' What the add buttons call per chosen file (AddMediaItem, AddImageItem, ExternalAddImageItem).
    Private Shared Sub Add(panel As UCVideoPanel, method As String, ParamArray args As Object())
        ' The args go to the private method unchanged. For example, ExternalAddImageItem receives
        ' the main form and then a path.
        GetType(UCVideoPanel).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(panel, args)
    End Sub

    Private Shared Function NewBatch(kind As UCVideoPanel.PanelMediaTypes) As UCVideoPanel
        ' A new panel per batch, so an earlier "Yes to all" or "No to all" does not carry over.
        Return AppFixture.OnUI(Function() New UCVideoPanel With {.MediaType = kind})
    End Function

    Private Shared Function Row(t As CCMServerLib.CCMDataTable, name As String) As DataRow
        ' Returns Nothing when no row has that file name.
        Return AppFixture.OnUI(Function() t.Table.Select("file_name='" & name & "'").FirstOrDefault())
    End Function

    Private Shared Function Saved() As DataManagerQS
        ' Opens the first qsp600.vdb3 under UserData in a separate DataManagerQS, so asserts see
        ' what was written to disk rather than the in-memory tables.
        Dim db = Directory.GetFiles(AppFixture.UserData, "qsp600.vdb3", SearchOption.AllDirectories)(0)
        Dim dm As New DataManagerQS(New CCMServerLib.DBILocal("Data Source=" & db))
        Dim err As String = ""
        Assert.True(dm.FillDataTables(err), err)
        Return dm
    End Function

    Private Shared Sub Forget(t As CCMServerLib.CCMDataTable, ParamArray names As String())
        AppFixture.OnUI(Sub()
                            For Each n In names
                                ' A name with no row is skipped. ApplyChangesToDB then writes the
                                ' deletions, so later tests start without these rows.
                                Row(t, n)?.Delete()
                            Next
                            t.ApplyChangesToDB("")
                        End Sub)
    End Sub

    Private Shared Function PreviewFile(r As DataRow) As String
        ' Column 11 holds the preview file name, relative to PreviewDir.
        Return Path.Combine(PM.PreviewDir, CStr(r(11)))
    End Function

    <Fact>
    Public Sub AddVideosRenamesSpacesAndSavesARowWithItsPreview()
        Dim clipPath = Clip("add me.mp4")
        ' "Yes" answers the prompt about the space in "add me.mp4".
        Run(Sub() Add(NewBatch(UCVideoPanel.PanelMediaTypes.VideosOnly), "AddMediaItem", clipPath), Press("Yes"))

        ' After the rename, the spaced path is gone and column 1 holds the new full path.
        Assert.False(File.Exists(clipPath))
        Dim r = Saved().DataTableMedia.Table.Select("file_name='add_me.mp4'").Single()
        Assert.Equal(Path.Combine(mDir, "add_me.mp4"), r(1))
        Assert.Matches("^pv[0-9a-f]+\.jpg$", CStr(r(11)))
        Assert.True(File.Exists(PreviewFile(r)))
        Assert.Equal(1, r(12))
        Forget(M.DataManager.DataTableMedia, "add_me.mp4")
    End Sub

    <Fact>
    Public Sub SpacesAnsweredNoToAllSkipTheBatchAndYesToAllRenamesItWithoutAskingAgain()
        Dim one = Clip("r one.mp4"), two = Clip("r two.mp4")
        Dim batch = NewBatch(UCVideoPanel.PanelMediaTypes.VideosOnly)
        Run(Sub()
                Add(batch, "AddMediaItem", one)
                Add(batch, "AddMediaItem", two)
            End Sub, Press("No to all"))
        Assert.True(File.Exists(one) AndAlso File.Exists(two))
        Assert.Null(Row(M.DataManager.DataTableMedia, "r_one.mp4"))

        batch = NewBatch(UCVideoPanel.PanelMediaTypes.VideosOnly)
        Run(Sub()
                Add(batch, "AddMediaItem", one)
                ' A single "Yes to all" covers both renames, since Run fails if a second prompt is
                ' not answered.
                Add(batch, "AddMediaItem", two)
            End Sub, Press("Yes to all"))
        Assert.True(File.Exists(Path.Combine(mDir, "r_one.mp4")) AndAlso File.Exists(Path.Combine(mDir, "r_two.mp4")))
        Forget(M.DataManager.DataTableMedia, "r_one.mp4", "r_two.mp4")
    End Sub

    <Fact>
    Public Sub AnExistingNameIsKeptOnNoAndOverwrittenWithANewPreviewOnYesToAll()
        Dim clipPath = Clip("again.mp4")
        Dim media = M.DataManager.DataTableMedia
        ' There is no answer, because a new name without spaces raises no prompt.
        Run(Sub() Add(NewBatch(UCVideoPanel.PanelMediaTypes.VideosOnly), "AddMediaItem", clipPath))
        Dim first = CStr(Row(media, "again.mp4")(11))

        Run(Sub() Add(NewBatch(UCVideoPanel.PanelMediaTypes.VideosOnly), "AddMediaItem", clipPath), Press("No"))
        Assert.Equal(first, Row(media, "again.mp4")(11))

        Dim batch = NewBatch(UCVideoPanel.PanelMediaTypes.VideosOnly)
        Run(Sub()
                Add(batch, "AddMediaItem", clipPath)
                ' Adding the same path twice in one batch needs one "Yes to all". The second add
                ' overwrites again, leaving a preview id that differs from first.
                Add(batch, "AddMediaItem", clipPath)
            End Sub, Press("Yes to all"))
        Dim last = CStr(Row(media, "again.mp4")(11))
        Assert.NotEqual(first, last)
        ' The replaced id no longer resolves, so GetPreview returns NoPreviewImage.
        Assert.Same(PM.NoPreviewImage, AppFixture.OnUI(Function() PM.GetPreview(first)))
        Assert.Equal(last, Saved().DataTableMedia.Table.Select("file_name='again.mp4'").Single()(11))
        Forget(media, "again.mp4")
    End Sub

    ' Selected removes the grid's selected row, All the rest; the previews leave the cache, and the
    ' start-up Cleanup deletes their files.
    Private Shared Sub RemoveSelectedThenAll(view As ToolStripButton, grid As CCMServerLib.CCMDataGridView, table As Func(Of DataManagerQS, CCMServerLib.CCMDataTable), add As Action(Of UCVideoPanel), kind As UCVideoPanel.PanelMediaTypes, keep As String, drop As String)
        Run(Sub() add(NewBatch(kind)))
        ' Uses the panel the main window shows for this media type, not the NewBatch panel the
        ' files were added through.
        Dim panel = AppFixture.OnUI(Function() M.MainPanel.Controls.OfType(Of UCVideoPanel)().First(Function(p) p.MediaType = kind))
        ' The dropped row's preview path is read before removal, while the row still exists.
        Dim dropped = PreviewFile(Row(grid.CCMDT, drop))
        AppFixture.OnUI(Sub()
                            ' Switches the main view so this grid is shown, then selects only the
                            ' row named drop.
                            view.PerformClick()
                            grid.DGV.ClearSelection()
                            grid.DGV.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = drop).Selected = True
                        End Sub)
        Run(Sub() panel.btnClearSelected.PerformClick(), Press("Yes"))
        Assert.Null(Row(grid.CCMDT, drop))
        Assert.NotNull(Row(grid.CCMDT, keep))
        ' Cleanup is called here directly in place of a restart.
        AppFixture.OnUI(Sub() PM.Cleanup())
        Assert.False(File.Exists(dropped))

        Run(Sub() panel.btnClearAll.PerformClick(), Press("Yes"))
        ' Both the in-memory table and the saved database must be empty after "Yes" on Clear all.
        Assert.Equal(0, AppFixture.OnUI(Function() grid.CCMDT.Table.Rows.Count))
        Assert.Equal(0, table(Saved()).Table.Rows.Count)
    End Sub

    <Fact>
    Public Sub RemoveVideosSelectedThenAll()
        Dim a = Clip("keep.mp4"), b = Clip("drop.mp4")
        Dim both As Action(Of UCVideoPanel) = Sub(p)
                                                  Add(p, "AddMediaItem", a)
                                                  Add(p, "AddMediaItem", b)
                                              End Sub
        RemoveSelectedThenAll(M.ToolStripBtnVideo, M.DGVVideos, Function(d) d.DataTableMedia, both, UCVideoPanel.PanelMediaTypes.VideosOnly, "keep.mp4", "drop.mp4")
    End Sub

    <Fact>
    Public Sub RemoveImagesSelectedThenAll()
        Dim a = Picture("keep.png"), b = Picture("drop.png")
        Dim both As Action(Of UCVideoPanel) = Sub(p)
                                                  Add(p, "AddImageItem", a)
                                                  Add(p, "AddImageItem", b)
                                              End Sub
        RemoveSelectedThenAll(M.ToolStripBtnImages, M.DGVImages, Function(d) d.DataTableImages, both, UCVideoPanel.PanelMediaTypes.ImagesOnly, "keep.png", "drop.png")
    End Sub

    <Fact>
    Public Sub DoubleClickOnAPreviewOpensTheGeneratorAndSavesThePickedFrame()
        Dim clipPath = Clip("pick.mp4")
        Dim media = M.DataManager.DataTableMedia
        Run(Sub() Add(NewBatch(UCVideoPanel.PanelMediaTypes.VideosOnly), "AddMediaItem", clipPath))
        Dim before = CStr(Row(media, "pick.mp4")(11))
        Dim dgv = M.DGVVideos.DGV
        Run(Sub()
                M.ToolStripBtnVideo.PerformClick()
                dgv.ClearSelection()
                Dim r = dgv.Rows.Cast(Of DataGridViewRow)().First(Function(x) CStr(x.Cells(0).Value) = "pick.mp4")
                r.Selected = True
                ' DataGridView's protected OnCellMouseDoubleClick is invoked on the previews cell
                ' of the selected row. It runs inside the job so that the generator it opens is
                ' the modal form answered below.
                GetType(DataGridView).GetMethod("OnCellMouseDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dgv,
                    {New DataGridViewCellMouseEventArgs(dgv.Columns("previews").Index, r.Index, 1, 1, New MouseEventArgs(MouseButtons.Left, 2, 1, 1, 0))})
            End Sub, Sub(f)
                         Dim d = CType(f, DialogPreviewGenerate)
                         ' Generates previews, clicks the first one by invoking Control.OnClick,
                         ' then confirms with OK.
                         d.btnGeneratePreviews.PerformClick()
                         Dim pb = d.FlowLayoutPanel1.Controls(0)
                         GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(pb, {EventArgs.Empty})
                         d.OK_Button.PerformClick()
                     End Sub)

        Dim after = Saved().DataTableMedia.Table.Select("file_name='pick.mp4'").Single()
        Assert.NotEqual(before, after(11))
        Assert.True(File.Exists(PreviewFile(after)))
        Forget(media, "pick.mp4")
    End Sub

    <Fact>
    Public Sub AddImagesFromTheImagesViewRenamesSpacesAndFromTheImageListEditorKeepsThem()
        Dim own = Picture("my pic.png"), ext = Picture("list pic.png")
        Run(Sub() Add(NewBatch(UCVideoPanel.PanelMediaTypes.ImagesOnly), "AddImageItem", own), Press("Yes"))
        ' ExternalAddImageItem takes the main form and keeps the spaced name. Its row's column 1
        ' is the original path, with no prompt.
        Run(Sub() Add(NewBatch(UCVideoPanel.PanelMediaTypes.ImagesOnly), "ExternalAddImageItem", M, ext))

        Dim images = Saved().DataTableImages.Table
        Assert.Equal(Path.Combine(mDir, "my_pic.png"), images.Rows.Find("my_pic.png")(1))
        Assert.Equal(ext, images.Rows.Find("list pic.png")(1))
        Assert.True(File.Exists(PreviewFile(images.Rows.Find("list pic.png"))))
        Forget(M.DataManager.DataTableImages, "my_pic.png", "list pic.png")
    End Sub

    ' Previews are "pv" + hex of the time; a previewer that can't run gives the placeholder's id;
    ' without an FFmpeg path MPlayer makes the frame; Cleanup deletes pv files nothing registered.
    <Fact>
    Public Sub PreviewIdsComeFromFFmpegOrMPlayerAndUnregisteredFilesAreCleanedUp()
        Dim clipPath = Clip("ids.mp4")
        Dim secs As Integer
        Dim stray = Path.Combine(PM.PreviewDir, "pvdead.jpg")
        AppFixture.OnUI(Sub()
                            PM.FFmpegPath = "/nonexistent/ffmpeg"
                            ' An FFmpeg path that cannot run yields NoPreviewID.
                            Assert.Equal(PM.NoPreviewID, PM.AutoGenerateOnePreview(clipPath, 8, secs))
                            PM.FFmpegPath = ""
                            ' With the FFmpeg path set to "", the frame comes from MPlayer.
                            Dim id = PM.AutoGenerateOnePreview(clipPath, 8, secs)
                            PM.FFmpegPath = QuickSignPro.Main.FFmpegPath()
                            Assert.Matches("^pv[0-9a-f]+\.jpg$", id)
                            ' A copy of the new preview named pvdead.jpg is not registered.
                            ' Cleanup keeps the generated file and deletes the copy.
                            File.Copy(Path.Combine(PM.PreviewDir, id), stray)
                            PM.Cleanup()
                            Assert.True(File.Exists(Path.Combine(PM.PreviewDir, id)))
                            Assert.False(File.Exists(stray))
                        End Sub)
        Assert.Equal(1, secs)

        ' An FFmpeg whose whole report on the clip comes in the first read of its output.
        Dim brief = Path.Combine(mDir, "ffmpeg")
        ' The script prints a 5-second Duration line to stderr and exits 1 when called with "-i"
        ' first. Any other call runs the real ffmpeg quietly. secs = 5 therefore shows the
        ' duration was read from that single report.
        File.WriteAllText(brief, "#!/bin/sh" & vbLf &
                          "[ ""$1"" = -i ] && echo '  Duration: 00:00:05.00, start: 0.000000, bitrate: 96 kb/s' >&2 && exit 1" & vbLf &
                          "exec /usr/bin/ffmpeg -loglevel error ""$@""" & vbLf)
        ' The script needs execute permission before it can be used as FFmpegPath.
        Process.Start("chmod", "+x " & brief).WaitForExit()
        AppFixture.OnUI(Sub()
                            PM.FFmpegPath = brief
                            Assert.Matches("^pv[0-9a-f]+\.jpg$", PM.AutoGenerateOnePreview(clipPath, 8, secs))
                            PM.FFmpegPath = QuickSignPro.Main.FFmpegPath()
                        End Sub)
        Assert.Equal(5, secs)
    End Sub
End Class
