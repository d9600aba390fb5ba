Imports System.Reflection
Imports System.Threading
Imports EvlaLia
Imports ICSharpCode.SharpZipLib.Zip
Imports QuickSignPro
Imports Xunit

' Layout jobs as the Layouts tab runs them: its buttons and grid open the wizard, the editor,
' the designer and the file dialogs, and the test answers them as a user would.
Public Class LayoutJobsTests
    ''' <summary>
    ''' These tests drive the running application's Main form through AppFixture, so they share its
    ''' database and UI thread. RunJob is the core helper: it posts a job, such as a button click,
    ''' to the UI thread, then polls for each modal dialog that job shows. It hands each dialog to
    ''' the next step. Steps answer by posting clicks back to the dialog, so the polling call
    ''' returns before the dialog closes. Rows the tests add are named "T15 …" or Sample, and each
    ''' test removes them in Finally through Remove, which deletes and saves. Private fields and On…
    ''' handlers are reached by reflection, so renaming them breaks the tests.
    ''' </summary>
    Private Const Sample As String = "Video Image Ticker"

    ' The Layouts tab is opened first, as its buttons click only when shown.
    Public Sub New()
        AppFixture.OnUI(Sub() M.ToolStripBtnTemplates.PerformClick())
    End Sub

    Private Shared ReadOnly Property M As QuickSignPro.Main
        Get
            Return AppFixture.Main
        End Get
    End Property

    Private Shared ReadOnly Property Templates As DTTemplateInfo
        Get
            Return M.DataManager.DataTableTemplateInfo
        End Get
    End Property

    Private Shared ReadOnly Property Panel As UCTemplatePanel
        Get
            ' m_UCTemplatePanel is a private field of Main, read by reflection.
            Return CType(GetType(QuickSignPro.Main).GetField("m_UCTemplatePanel", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(M), UCTemplatePanel)
        End Get
    End Property

    ' Runs job on the UI thread as a click does; each step answers the next modal dialog shown.
    Private Shared Sub RunJob(job As Action, ParamArray steps As Func(Of Form, Boolean)())
        ' BeginInvoke returns at once so this thread can keep polling; OnUI calls still run
        ' because ShowDialog keeps pumping the UI thread's messages.
        Dim done = M.BeginInvoke(job)
        Dim answered = 0
        Dim last As Form = Nothing
        ' After one minute the loop stops and the assertions below fail.
        Dim until = Date.Now.AddMinutes(1)
        Do Until done.IsCompleted OrElse Date.Now > until
            Thread.Sleep(200)
            AppFixture.OnUI(Sub()
                                ' The last visible modal form in OpenForms is the dialog currently
                                ' on top.
                                Dim f = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                                ' Skipping the form answered last keeps a dialog that is still
                                ' closing from taking two steps; when a nested dialog closes, the
                                ' one beneath counts as a new step.
                                If f Is Nothing OrElse f Is last Then Return
                                If answered >= steps.Length Then
                                    ' A dialog beyond the given steps is cancelled but still
                                    ' counted, so the count check below fails and reports it.
                                    f.DialogResult = DialogResult.Cancel
                                ElseIf Not steps(answered)(f) Then
                                    ' A step returning False leaves the count alone, and the same
                                    ' form is offered again at the next poll.
                                    Return
                                End If
                                answered += 1
                                last = f
                            End Sub)
        Loop
        Assert.True(done.IsCompleted, "the job did not end")
        ' For example, NewLayout passes three steps, so exactly three dialogs must appear.
        Assert.Equal(steps.Length, answered)
    End Sub

    Private Shared Function Click(b As Control) As Boolean
        ' The click is posted, not run inline, so OnUI returns before the click closes this dialog
        ' or opens the next.
        b.FindForm().BeginInvoke(New Action(Sub() CType(b, Button).PerformClick()))
        Return True
    End Function

    Private Shared Function Press(text As String) As Func(Of Form, Boolean)
        ' Text is compared with & removed, so a button captioned "&Yes" matches "Yes".
        Return Function(f) Click(f.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text))
    End Function

    ' Types a path into Mono's file dialog and presses Open or Save.
    Friend Shared Function PickFile(path As String) As Func(Of Form, Boolean)
        Return Function(f)
                   ' The exact ComboBox type with DropDown style is taken as the path box;
                   ' subclasses are skipped.
                   f.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                   Return Click(f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save"))
               End Function
    End Function

    Private Shared Sub Invoke(c As Object, method As String, e As EventArgs)
        ' Only instance non-public methods are looked up, raising the event as the control itself
        ' would.
        c.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {e})
    End Sub

    ' A row of a property grid under any category, as the user sees it.
    Private Shared Function GridRow(pg As PropertyGrid, label As String) As GridItem
        ' Walks up from the selected item to the root, wherever the selection is.
        Dim root = pg.SelectedGridItem
        While root.Parent IsNot Nothing
            root = root.Parent
        End While
        ' Only rows one level below a category are searched, so nested sub-properties are never
        ' matched.
        Return root.GridItems.Cast(Of GridItem)().SelectMany(Function(c) c.GridItems.Cast(Of GridItem)()).First(Function(g) g.Label = label)
    End Function

    ' Enters a value in a grid row as the user does.
    Private Shared Sub Enter(pg As PropertyGrid, label As String, value As Object)
        Dim row = GridRow(pg, label)
        row.PropertyDescriptor.SetValue(pg.SelectedObject, value)
        ' The value is set through the descriptor, then the grid's change event is raised so the
        ' dialog's handler reacts as to typing.
        Invoke(pg, "OnPropertyValueChanged", New PropertyValueChangedEventArgs(row, Nothing))
    End Sub

    ' Clicks a cell of the layouts grid (copybtn, editbtn, deletebtn).
    Private Shared Sub ClickCell(name As String, column As String)
        Dim g = M.DGVTemplates.DGV
        ' Grid rows are matched by column 0 of their bound DataRow, and the cell column by its
        ' name.
        Dim r = g.Rows.Cast(Of DataGridViewRow)().First(Function(x) CStr(CType(x.DataBoundItem, DataRowView).Row(0)) = name)
        Invoke(g, "OnCellClick", New DataGridViewCellEventArgs(g.Columns(column).Index, r.Index))
    End Sub

    Private Shared Function Row(name As String) As DataRow
        ' Find returns Nothing when the name is absent, which the deletion checks rely on.
        Return AppFixture.OnUI(Function() Templates.Table.Rows.Find(name))
    End Function

    Private Shared Function Typed(name As String) As LayoutCanvas
        Return LayoutCanvas.DeSerialize(CStr(Row(name)(DTTemplateInfo.cIndex.template_data)))
    End Function

    Private Shared Sub Save(t As CCMServerLib.CCMDataTable)
        Dim err = ""
        Assert.True(AppFixture.OnUI(Function() t.ApplyChangesToDB(err)), err)
    End Sub

    Private Shared Sub Remove(t As CCMServerLib.CCMDataTable, ParamArray keys As String())
        AppFixture.OnUI(Sub()
                            For Each k In keys
                                ' The ?. skips keys the test already deleted, so cleanup in
                                ' Finally never throws on them.
                                t.Table.Rows.Find(k)?.Delete()
                            Next
                        End Sub)
        Save(t)
    End Sub

    ' New Layout: the built-in style, the types of its zones 2 and 3, then the editor saves it as name.
    Private Shared Sub NewLayout(name As String, zone2 As String, zone3 As String)
        ' Three dialogs appear in order: style list, zone types, then the editor that names and
        ' saves.
        RunJob(AddressOf Panel.btnNewTemplate.PerformClick,
               Function(f)
                   Dim d = CType(f, DialogSelectLayout)
                   d.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Video Right Bottom").Selected = True
                   Return Click(d.OK_Button)
               End Function,
               Function(f)
                   Dim d = CType(f, DialogTemplateAssignPanels)
                   d.cboxPanel2.SelectedItem = zone2
                   d.cboxPanel3.SelectedItem = zone3
                   Return Click(d.OK_Button)
               End Function,
               Function(f)
                   Dim d = CType(f, DialogLayoutEditor)
                   d.tbTemplateName.Text = name
                   Return Click(d.OK_Button)
               End Function)
    End Sub

    ' Get Sample: the layout shipped in Samples, picked in the file dialog and saved from the editor.
    Private Shared Sub GetSample()
        RunJob(AddressOf Panel.btnImportSample.PerformClick,
               PickFile(IO.Path.Combine(Application.StartupPath, "Samples", "VideoImageTicker.zip")),
               Function(f) Click(CType(f, DialogLayoutEditor).OK_Button))
    End Sub

    Private Shared Sub Export(name As String, zip As String)
        RunJob(AddressOf Panel.btnExport.PerformClick,
               Function(f)
                   Dim d = CType(f, DialogExportLayout)
                   d.cbLayout.SelectedItem = name
                   Return Click(d.OK_Button)
               End Function,
               PickFile(zip))
    End Sub

    <Fact>
    Public Sub NewLayoutWizardSavesTheBuiltInStyleWithTheChosenZoneTypesAndAPreview()
        NewLayout("T15 New", "Image", "Text Ticker")
        Try
            ' The style's first zone is the fixed video zone; zones 2 and 3 take the types chosen
            ' in the wizard.
            Assert.Equal({"LZVideoMP500", "LZImage", "LZTextTicker"}, Typed("T15 New").LayoutZones.Select(Function(z) z.GetType().Name).ToArray())
            Dim pv = PreviewManager.Instance.GetPreview(CStr(Row("T15 New")(DTTemplateInfo.cIndex.preview_id)))
            ' GetPreview("") serves as the fallback, so a different object shows a preview was
            ' made for this layout.
            Assert.NotSame(PreviewManager.Instance.GetPreview(""), pv)
            ' Chosen on the Player Control tab, it shows that preview.
            Dim pc = PlayerControlTests.Panel
            Assert.Same(pv, AppFixture.OnUI(Function()
                                                pc.cboxTemplate.SelectedIndex = pc.cboxTemplate.FindString("T15 New")
                                                Return pc.pnlLayoutPreview.BackgroundImage
                                            End Function))
        Finally
            Remove(Templates, "T15 New")
        End Try
    End Sub

    <Fact>
    Public Sub TextEnteredInTheEditorsGridIsSavedAndPlayersUsingTheLayoutAreFlagged()
        NewLayout("T15 Edit", "Text", "Clock")
        Dim players = M.DataManager.DataTablePlayerInfo
        AppFixture.OnUI(Sub()
                            Dim r = players.Table.NewRow()
                            ' The player points at the layout with layout_changed "N", so a later
                            ' "Y" can only come from the edit.
                            r(0) = "0016E8001515"
                            r(DTPlayerInfo.cIndex.loaded_layout) = "T15 Edit"
                            r(DTPlayerInfo.cIndex.layout_changed) = "N"c
                            players.Table.Rows.Add(r)
                        End Sub)
        Save(players)
        Try
            RunJob(Sub() ClickCell("T15 Edit", "editbtn"),
                   Function(f)
                       Dim d = CType(f, DialogLayoutEditor)
                       ' lblKey2 is clicked first so the grid holds the Text row that Enter looks
                       ' for.
                       Invoke(d.lblKey2, "OnClick", EventArgs.Empty)
                       Enter(d.PropertyGrid1, "Text", "Hello lobby")
                       Return Click(d.OK_Button)
                   End Function)
            Assert.Equal("Hello lobby", Typed("T15 Edit").LayoutZones.OfType(Of LZText)().Single().Text)
            ' The flag is read from the in-memory players table; CStr turns the stored Char into
            ' "Y".
            Assert.Equal("Y", CStr(AppFixture.OnUI(Function() players.Table.Rows.Find("0016E8001515")(DTPlayerInfo.cIndex.layout_changed))))
        Finally
            Remove(players, "0016E8001515")
            Remove(Templates, "T15 Edit")
        End Try
    End Sub

    <Fact>
    Public Sub EditZonesShowsEachZonesAssignedTypeAmongTheKnownTypes()
        NewLayout("T15 Zones", "Text", "Clock")
        ' Zone 2's allowed types start with one this program has no panel for.
        Dim base = LayoutCanvas.DeSerialize(CStr(Row("T15 Zones")(DTTemplateInfo.cIndex.template_base)))
        ' This is the first assignable zone not limited to Video, so the template's Text zone gets
        ' the unknown type.
        Dim zone2 = base.LayoutZones.OfType(Of LZAssignable)().First(Function(z) z.AllowedTypes(0) <> "Video")
        ' Inserting at index 0 shifts every type up by one, and SelectedTypeIndex is recomputed so
        ' it still names Text. Showing "Text" proves the dialog maps by type name, not by raw
        ' index.
        zone2.AllowedTypes.Insert(0, "Scrolling Banner")
        zone2.SelectedTypeIndex = zone2.AllowedTypes.IndexOf("Text")
        AppFixture.OnUI(Sub() Row("T15 Zones")(DTTemplateInfo.cIndex.template_base) = base.Serialize())
        Save(Templates)
        Dim shown As String = Nothing
        Try
            ' The editor opens, Edit Zones opens the assign dialog, which is read and cancelled,
            ' then the editor is cancelled.
            RunJob(Sub() ClickCell("T15 Zones", "editbtn"),
                   Function(f) Click(CType(f, DialogLayoutEditor).btnEditZones),
                   Function(f)
                       shown = CType(f, DialogTemplateAssignPanels).cboxPanel2.Text
                       Return Click(CType(f, DialogTemplateAssignPanels).Cancel_Button)
                   End Function,
                   Function(f) Click(CType(f, DialogLayoutEditor).Cancel_Button))
            Assert.Equal("Text", shown)
        Finally
            Remove(Templates, "T15 Zones")
        End Try
    End Sub

    <Fact>
    Public Sub CopyMakesANamedCopySelectedDeletesItAndAllDeletesTheRest()
        NewLayout("T15 Copy", "Text", "Text")
        Try
            ' Copy opens the editor already named "Copy 1 of T15 Copy"; OK saves it.
            RunJob(Sub() ClickCell("T15 Copy", "copybtn"), Function(f) Click(CType(f, DialogLayoutEditor).OK_Button))
            Assert.Equal(Typed("T15 Copy").LayoutZones.Count, Typed("Copy 1 of T15 Copy").LayoutZones.Count)
            RunJob(Sub()
                       ' Every row's Selected is set, so only the copy stays selected when Clear
                       ' Selected asks Yes/No.
                       For Each r As DataGridViewRow In M.DGVTemplates.DGV.Rows
                           r.Selected = CStr(CType(r.DataBoundItem, DataRowView).Row(0)) = "Copy 1 of T15 Copy"
                       Next
                       Panel.btnClearSelected.PerformClick()
                   End Sub, Press("Yes"))
            Assert.Null(Row("Copy 1 of T15 Copy"))
            Assert.NotNull(Row("T15 Copy"))
            ' Clear All empties the whole table, not only this test's rows, as the count of 0
            ' checks.
            RunJob(AddressOf Panel.btnClearAll.PerformClick, Press("Yes"))
            Assert.Equal(0, AppFixture.OnUI(Function() Templates.Table.Rows.Count))
        Finally
            Remove(Templates, "T15 Copy", "Copy 1 of T15 Copy")
        End Try
    End Sub

    <Fact>
    Public Sub ExportZipsTheLayoutsWithTheirImagesAsIndexedReferences()
        GetSample()
        Dim zip = IO.Path.Combine(AppFixture.UserData, "t15export.zip")
        Dim zip2 = IO.Path.Combine(AppFixture.UserData, "t15export2.zip")
        Try
            Export(Sample, zip)
            Using z As New ZipFile(zip)
                ' Sorted entry names: the ex.xml manifest, the one image, and the tbase and tdata
                ' canvases.
                Assert.Equal({"ex.xml", "logo.png", "tbase.xml", "tdata.xml"}, z.Cast(Of ZipEntry)().Select(Function(e) e.Name).OrderBy(Function(n) n).ToArray())
                Using r As New IO.StreamReader(z.GetInputStream(z.GetEntry("ex.xml")))
                    Dim ex = ExportedLayout.DeSerialize(r.ReadToEnd())
                    Assert.Equal(Sample, ex.LayoutName)
                    Assert.Equal("logo.png", ex.FileList.Single())
                End Using
                Using r As New IO.StreamReader(z.GetInputStream(z.GetEntry("tdata.xml")))
                    ' In tdata.xml the image path becomes "0", its index in FileList, where entry
                    ' 0 is logo.png.
                    Assert.Equal("0", LayoutCanvas.DeSerialize(r.ReadToEnd()).LayoutZones.OfType(Of LZImage)().Single().ImageFile.FileName)
                End Using
            End Using

            ' A second image of the same name from another folder travels beside the first.
            Dim other = IO.Path.Combine(AppFixture.UserData, "t15other", "logo.png")
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(other))
            Using b As New Bitmap(4, 4)
                b.Save(other, Imaging.ImageFormat.Png)
            End Using
            Dim two = Typed(Sample)
            ' A second image zone points at another file, also named logo.png.
            two.LayoutZones.Add(New LZImage With {.Name = "Other", .ImageFile = New LayoutImage With {.FileName = other}})
            ' Columns are name, an empty column, data, base and an empty last column; the base is
            ' copied from the sample.
            AppFixture.OnUI(Sub() Templates.Table.Rows.Add("T15 Two Logos", "", two.Serialize(), Row(Sample)(DTTemplateInfo.cIndex.template_base), ""))
            Save(Templates)
            Export("T15 Two Logos", zip2)
            Using z As New ZipFile(zip2)
                Using r As New IO.StreamReader(z.GetInputStream(z.GetEntry("ex.xml")))
                    ' The second logo.png gets the suffix _0 so both fit in the zip.
                    Assert.Equal({"logo.png", "logo_0.png"}, ExportedLayout.DeSerialize(r.ReadToEnd()).FileList)
                End Using
                ' Matching the byte size shows logo_0.png holds the second file, not a copy of the
                ' first.
                Assert.Equal(New IO.FileInfo(other).Length, z.GetEntry("logo_0.png").Size)
            End Using
        Finally
            Remove(Templates, Sample, "T15 Two Logos")
            IO.File.Delete(zip)
            IO.File.Delete(zip2)
        End Try
    End Sub

    <Fact>
    Public Sub ImportOfAnExportedLayoutWhoseNameExistsSavesTheSameLayoutAsACopy()
        GetSample()
        Dim zip = IO.Path.Combine(AppFixture.UserData, "t15import.zip")
        ' Images' logo.png is made a different image elsewhere: the imported one goes beside it as logo_0.png.
        Dim images = M.DataManager.DataTableImages
        ' The Images row logo.png is pointed at a different bitmap, so the imported logo must be
        ' stored as logo_0.png beside the original path.
        Dim logo = AppFixture.OnUI(Function() images.Table.Rows.Find("logo.png"))
        Dim imported = CStr(logo(1))
        Dim renamed = imported.Replace("logo.png", "logo_0.png")
        Dim other = IO.Path.Combine(AppFixture.UserData, "logo.png")
        Try
            Export(Sample, zip)
            Using b As New Drawing.Bitmap(2, 2)
                b.Save(other)
            End Using
            AppFixture.OnUI(Sub() logo(1) = other)
            Save(images)
            RunJob(AddressOf Panel.btnImport.PerformClick, PickFile(zip),
                   Function(f)
                       ' The name already exists, so the editor proposes "Copy 1 of" the sample.
                       Assert.Equal("Copy 1 of " & Sample, CType(f, DialogLayoutEditor).tbTemplateName.Text)
                       Return Click(CType(f, DialogLayoutEditor).OK_Button)
                   End Function)
            ' The copy must equal the original, except that the image path is now the renamed
            ' file.
            Assert.Equal(Typed(Sample).Serialize().Replace(imported, renamed), Typed("Copy 1 of " & Sample).Serialize())
            Assert.Equal(other, CStr(AppFixture.OnUI(Function() images.Table.Rows.Find("logo.png")(1))))
            Assert.Equal(renamed, CStr(AppFixture.OnUI(Function() images.Table.Rows.Find("logo_0.png")(1))))
            Assert.True(IO.File.Exists(renamed))
        Finally
            ' The logo row's path is restored before deleting, so later tests see the original
            ' image.
            AppFixture.OnUI(Sub() logo(1) = imported)
            Save(images)
            Remove(images, "logo_0.png")
            IO.File.Delete(renamed)
            Remove(Templates, Sample, "Copy 1 of " & Sample)
            IO.File.Delete(zip)
        End Try
    End Sub

    <Fact>
    Public Sub GetSampleImportsTheShippedLayoutAndRegistersItsImage()
        GetSample()
        Try
            Dim img = Typed(Sample).LayoutZones.OfType(Of LZImage)().Single().ImageFile.FileName
            Assert.Equal("logo.png", IO.Path.GetFileName(img))
            Assert.True(IO.File.Exists(img))
            Assert.Equal(img, CStr(AppFixture.OnUI(Function() M.DataManager.DataTableImages.Table.Rows.Find("logo.png")(1))))
        Finally
            Remove(Templates, Sample)
        End Try
    End Sub

    <Fact>
    Public Sub DesignerZonesDroppedAndPlacedAreSavedReopenedAndOfferedByNewLayout()
        ' The myLayouts folder sits beside UserAppDataPath's folder; that path is read on the UI
        ' thread.
        Dim file = AppFixture.OnUI(Function() IO.Path.Combine(IO.Path.GetDirectoryName(Application.UserAppDataPath), "myLayouts", "T15_Designed.xml"))
        Dim reopened = 0
        Dim offered = False
        Try
            RunJob(AddressOf Panel.btnLayoutDesigner.PerformClick,
                   Function(f)
                       Dim d = CType(f, DialogLayoutDesigner)
                       Dim c = d.PCacheCanvas1
                       ' Each tuple gives a palette control index and canvas coordinates;
                       ' PointToScreen converts them because DragEventArgs carries screen
                       ' coordinates.
                       For Each drop In {(0, 10, 10), (1, 600, 500)}
                           Dim p = c.PointToScreen(New Point(drop.Item2, drop.Item3))
                           Invoke(c, "OnDragDrop", New DragEventArgs(New DataObject(d.FlowLayoutPanel1.Controls(drop.Item1)), 0, p.X, p.Y, DragDropEffects.Copy, DragDropEffects.Copy))
                       Next
                       ' 700,600 in 1024×768 layout units is scaled to the canvas size; it falls
                       ' on the zone dropped at 600,500, which then gets XLoc 824.
                       Invoke(c, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, CInt(700 * c.Width / 1024), CInt(600 * c.Height / 768), 0))
                       Enter(d.PropertyGrid1, "XLoc", 824)
                       Return Click(d.btnSave)
                   End Function,
                   Function(f)
                       CType(f, DialogLayoutSaveAs).tbLayoutName.Text = "T15 Designed"
                       Return Click(CType(f, DialogLayoutSaveAs).OK_Button)
                   End Function,
                   Function(f)
                       Dim d = CType(f, DialogLayoutDesigner)
                       d.BeginInvoke(New Action(Sub()
                                                    d.NewToolStripMenuItem.PerformClick()
                                                    d.OpenToolStripMenuItem.PerformClick()
                                                End Sub))
                       Return True
                   End Function,
                   Function(f)
                       Dim d = CType(f, DialogLayoutList)
                       d.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "T15 Designed").Selected = True
                       Return Click(d.OK_Button)
                   End Function,
                   Function(f)
                       Dim d = CType(f, DialogLayoutDesigner)
                       ' Two children after reopening shows both dropped zones were saved.
                       reopened = d.PCacheCanvas1.Layer.ChildrenReference.Cast(Of Object)().Count()
                       Return Click(d.btnCancel)
                   End Function)
            Assert.Equal(2, reopened)
            Dim zones = LayoutCanvas.DeSerialize(IO.File.ReadAllText(file)).LayoutZones.Cast(Of LZAssignable)().ToList()
            ' The first palette item yields a zone allowing only Video.
            Assert.Equal("Video", zones(0).AllowedTypes.Single())
            Assert.Equal(824, zones(1).LeftX)
            RunJob(AddressOf Panel.btnNewTemplate.PerformClick,
                   Function(f)
                       ' The saved layout must appear among the styles offered by the New Layout
                       ' wizard.
                       offered = CType(f, DialogSelectLayout).ListView1.Items.Cast(Of ListViewItem)().Any(Function(i) i.Text = "T15 Designed")
                       Return Click(CType(f, DialogSelectLayout).Cancel_Button)
                   End Function)
            Assert.True(offered)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ' A template of the old version as RenvoRo wrote it: background, a video panel, and a ticker that
    ' may also be Text or Image.
    Private Shared Function Legacy() As String
        ' A background panel plus two blank panels; the ticker offers three types with Text Ticker
        ' chosen.
        Dim tc As New RenvoRo.TemplateCanvas With {.Name = "T15 Legacy", .Width = 1024, .Height = 768}
        tc.TCanvasOpts.Add(New RenvoRo.TCanvasOption With {.OptName = "Supported Orientations", .OptionList = New List(Of String) From {"normal", "flip_horz"}})
        tc.AddPanel(New RenvoRo.TPBackground With {.Name = "Background", .Width = 1024, .Height = 768})
        Dim v As New RenvoRo.TPBlankPanel With {.Name = "Video", .Width = 640, .Height = 480}
        v.SetOption("Panel Type", "Video")
        tc.AddPanel(v)
        Dim t As New RenvoRo.TPBlankPanel With {.Name = "Ticker", .YLoc = 480, .Width = 1024, .Height = 288}
        t.SetOption("Panel Type", "Text Ticker")
        t.SetOptionList("Panel Type List", New List(Of String) From {"Text", "Text Ticker", "Image"})
        t.SetOptionList("Text List", New List(Of String) From {"Hello"})
        t.SetOption("Duration", "15")
        tc.AddPanel(t)
        Return tc.Serialize()
    End Function

    <Fact>
    Public Sub LegacyTemplatesInTheDatabaseAndInMyLayoutsBecomeLayouts()
        Dim xml = Legacy()
        AppFixture.OnUI(Sub() Templates.Table.Rows.Add("T15 Legacy", "", xml, xml, ""))
        Save(Templates)
        Dim old = IO.Path.Combine(AppFixture.UserData, "t15legacy", "old.xml")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(old))
        IO.File.WriteAllText(old, xml)
        Try
            Dim errs As New List(Of String)
            ' UpdateDB converts legacy rows in place and collects error strings for each failure.
            AppFixture.OnUI(Sub() CanvasConverter.UpdateDB(errs))
            Assert.DoesNotContain(errs, Function(e) e.Contains("T15 Legacy"))
            Dim base = LayoutCanvas.DeSerialize(CStr(Row("T15 Legacy")(DTTemplateInfo.cIndex.template_base)))
            Assert.Equal(LayoutCanvas.LayoutOrientations.flip_horz, base.ValidOrientations)
            ' The background yields no zone, so video is zone 0 and the ticker zone 1.
            Dim video = CType(base.LayoutZones(0), LZAssignable)
            Dim ticker = CType(base.LayoutZones(1), LZAssignable)
            Assert.Equal("Video", video.AllowedTypes.Single())
            Assert.Equal({"2", "Text Ticker"}, {ticker.Text, ticker.AllowedTypes(ticker.SelectedTypeIndex)})
            Dim typedTicker = Typed("T15 Legacy").LayoutZones.OfType(Of LZTextTicker)().Single()
            Assert.Equal("Hello", typedTicker.TextList.Single())
            ' A Duration of "15" seconds becomes 15000 milliseconds.
            Assert.Equal(15000, typedTicker.TimerMS)
            ' UpdateMyLayouts rewrites the legacy file in place, so old.xml reads back as a
            ' two-zone layout.
            Assert.True(CanvasConverter.UpdateMyLayouts(IO.Path.GetDirectoryName(old), New List(Of String)))
            Assert.Equal(2, LayoutCanvas.DeSerialize(IO.File.ReadAllText(old)).LayoutZones.Count)
        Finally
            Remove(Templates, "T15 Legacy")
        End Try
    End Sub

    <Fact>
    Public Sub LayoutSamplesGetTheImagePathOfTheTemplatesFolder()
        Dim dir = Application.StartupPath & "/templates"
        Dim xm = dir & "/t15sample.xm_"
        ' The .xm_ file carries the #LayoutImagePath# placeholder that the call below fills in.
        IO.File.WriteAllText(xm, "<FileName>#LayoutImagePath#/bg.png</FileName>")
        Try
            Assert.True(LayoutUtils.SetImagesPathsForLayoutSamples())
            ' The .xm_ file is replaced by an .xml of the same base name with the templates folder
            ' put in the path.
            Assert.False(IO.File.Exists(xm))
            Assert.Equal("<FileName>" & dir & "/bg.png</FileName>", IO.File.ReadAllText(dir & "/t15sample.xml"))
        Finally
            IO.File.Delete(xm)
            IO.File.Delete(dir & "/t15sample.xml")
        End Try
    End Sub

    <Fact>
    Public Sub ZonePropertyObjectWritesTheGridsValuesBackToTheZone()
        Dim z As New LZTextTicker
        Dim po = CType(ZoneProperties.CreateZonePropertiesObject(CType(z, LayoutZone)), CustomClass)
        ' A ticker's property object has no Opacity row.
        Assert.Null(po.ItemByName("Opacity"))
        po.ItemByName("Text List").Value = New TextList(New List(Of String) From {"one", "two"})
        po.ItemByName("Text Padding").Value = New Padding(1, 2, 3, 4)
        po.ItemByName("Horizontal Alignment").Value = "right"
        po.ItemByName("Text Color").Value = Color.Red
        ZoneProperties.UpdateExtendedZonePropertyObject(po, z)
        Assert.Equal({"one", "two"}, z.TextList.ToArray())
        ' Padding(1,2,3,4) is left, top, right, bottom, so top, left, bottom and right read 2, 1,
        ' 4 and 3.
        Assert.Equal({2, 1, 4, 3}, {z.TextPadding.Top, z.TextPadding.Left, z.TextPadding.Bottom, z.TextPadding.Right})
        Assert.Equal(LayoutTextProperties.HorizontalAlignments.Right, z.TextProperties.AlignHoriz)
        ' ARGB values are compared because a Color built from values never equals the named
        ' Color.Red.
        Assert.Equal(Color.Red.ToArgb(), z.ForegroundColor.ToSystemColor().ToArgb())
    End Sub
End Class
