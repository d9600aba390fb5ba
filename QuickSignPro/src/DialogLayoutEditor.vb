' Provides a dialog that creates, copies or edits a layout template stored as one row of the
' template data table. It keeps two zone lists in step by position: a base canvas whose
' LZAssignable zones are placeholders, and a typed canvas whose zones are concrete types built
' from each placeholder's selected type. AddPropertyClassTags links each base zone, through its
' Tag, to the typed zone and a property-grid object. Panel clicks and key-label clicks read that
' Tag to fill the grid, and grid edits flow back into the typed zone and the preview. The mode
' flags must be set before the Load event runs OnLoadInitialize. OK calls ApplyUpdatesToDataTable,
' which serializes both canvases, stores a preview, flags players using the layout, and commits
' the template table and then the player table.
Imports EvlaLia
Imports CCMServerLib
Imports CodeProject.Dialog

''' <summary>
''' Acts as the grid editor for layout templates; the three caption properties below supply the
''' window title chosen in OnLoadInitialize.
''' </summary>
Public Class DialogLayoutEditor
    Implements IDGVEditor


    'used to tag a LZAssignable zone with its properties class (see ZoneProperties.vb)
    Private Class AssignableZoneTag
        Public ZoneName As String = ""
        ''' <summary>
        ''' Position of the zone in both the base and the typed canvas zone lists, which are paired
        ''' index by index.
        ''' </summary>
        Public ZoneIndex As Integer = 0
        ''' <summary>
        ''' The concrete zone at the same index in the typed canvas; UpdatePropertyGrid stores it in
        ''' the property grid's Tag so edits can be written back into it.
        ''' </summary>
        Public typedZone As Object = Nothing
        ''' <summary>
        ''' Object built by ZoneProperties.CreateZonePropertiesObject from the typed zone; this is
        ''' what the property grid displays and edits.
        ''' </summary>
        Public PropertiesClass As Object = Nothing
    End Class

    'Add extra item to help file:
    '   --go to QuickSignPRo Help Index heading on the main sheet
    '   --add "player_create_edit_layout.htm" to the Keyword Browse Sequence at the bottom of the page
    '   --create an htm file with the name  (player_create_edit_layout.htm) in the file system
    '   --go to QuickSignPro Help Index heading on the main sheet
    '       and add the keyword indicated below to the Add TOC Entry line

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        ' Opens the topic by its file name inside the help namespace configured on
        ' Main.HelpProvider1.
        Windows.Forms.Help.ShowHelp(Me, Main.HelpProvider1.HelpNamespace, "player_create_edit_layout.htm")


    End Sub


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' When validation or a database commit fails, the dialog stays open so the user can
        ' correct the name and press OK again.
        If ApplyUpdatesToDataTable() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel never calls ApplyUpdatesToDataTable, so no template or player row is added or
        ' changed.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' New-layout mode: the given canvas becomes the base canvas, and the typed canvas is built
    ''' from it when the form loads.
    ''' </summary>
    Public Sub New(ByVal dm As DataManagerQS, ByVal baseLayout As EvlaLia.LayoutCanvas)
        InitializeComponent()
        _new(True, dm, Nothing, baseLayout)
    End Sub

    ''' <summary>
    ''' Edit mode for one template row; ShowMakeCopy also uses this constructor and then switches
    ''' the dialog into copy mode.
    ''' </summary>
    Public Sub New(ByVal dm As DataManagerQS, ByVal dr As DataRow)
        InitializeComponent()
        _new(False, dm, dr, Nothing)
    End Sub

    Public Sub New(ByVal dm As DataManagerQS)
        InitializeComponent()
        _new(False, dm, Nothing, Nothing)
    End Sub

    Private templateRow As System.Data.DataRow
    Private mDataManager As DataManagerQS
    Private bNewItem As Boolean
    Private bCopyItem As Boolean
    Private mBaseTemplateCanvas As LayoutCanvas
    Private mTypedLayoutCanvas As LayoutCanvas

    ''' <summary>
    ''' Sets the mode shared by all constructors. The base layout is kept only in new mode, because
    ''' the other modes deserialize both canvases from the row on load. bCopyItem is cleared here,
    ''' and ShowMakeCopy sets it afterwards, before ShowDialog raises Load.
    ''' </summary>
    Sub _new(ByVal newItem As Boolean, ByVal dm As DataManagerQS, ByVal dr As DataRow, ByVal baseLayout As LayoutCanvas)
        templateRow = dr
        mDataManager = dm
        bNewItem = newItem
        If (bNewItem) Then
            mBaseTemplateCanvas = baseLayout
        End If
        bCopyItem = False
    End Sub

    Sub CreateRow(ByVal CDGV As CCMDataGridView) Implements IDGVEditor.CreateRow

    End Sub

    Private mCreateRowCaption As String = "New Layout"
    ''' <summary>
    ''' Title used for both new and copy mode.
    ''' </summary>
    Property CreateRowCaption() As String Implements IDGVEditor.CreateRowCaption

        Get
            Return mCreateRowCaption
        End Get
        Set(ByVal value As String)
            mCreateRowCaption = value
        End Set
    End Property

    Sub DeleteAllRows(ByVal CDGV As CCMDataGridView) Implements IDGVEditor.DeleteAllRows

    End Sub

    Sub DeleteRows(ByVal CDGV As CCMDataGridView, ByVal RowsToDelete As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) Implements IDGVEditor.DeleteRows

    End Sub

    Sub DeleteSelectedRows(ByVal CDGV As CCMDataGridView) Implements IDGVEditor.DeleteSelectedRows

    End Sub

    Sub EditAllRows(ByVal CDGV As CCMDataGridView) Implements IDGVEditor.EditAllRows

    End Sub

    Private mEditMultipleRowsCaption As String = "Edit Multiple Items"
    ''' <summary>
    ''' Title used when none of the new, copy or single-edit modes applies.
    ''' </summary>
    Property EditMultipleRowsCaption() As String Implements IDGVEditor.EditMultipleRowsCaption
        Get
            Return mEditMultipleRowsCaption
        End Get
        Set(ByVal value As String)
            mEditMultipleRowsCaption = value
        End Set
    End Property

    Private mEditRowCaption As String = "Edit Layout"
    ''' <summary>
    ''' Title used when a single existing row is edited.
    ''' </summary>
    Property EditRowCaption() As String Implements IDGVEditor.EditRowCaption
        Get
            Return mEditRowCaption
        End Get
        Set(ByVal value As String)
            mEditRowCaption = value
        End Set
    End Property

    Sub EditRows(ByVal CDGV As CCMDataGridView, ByVal RowsToEdit As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) Implements IDGVEditor.EditRows

    End Sub

    Sub EditSelectedRows(ByVal CDGV As CCMDataGridView) Implements IDGVEditor.EditSelectedRows

    End Sub
    Private Const MSG_NOTHING_TO_DELETE As String = "Please select item(s) to delete"
    Private Const MSG_NOTHING_TO_EDIT As String = "Please select item(s) to edit"
    ''' <summary>
    ''' Confirmation question shown by DeleteTemplateRows before anything is removed.
    ''' </summary>
    Private mOkayToDeleteCaption As String = "Are you sure you want to delete the selected item(s)?"
    Private mNothingToDeleteCaption As String = MSG_NOTHING_TO_DELETE
    Private mNothingToEditCaption As String = MSG_NOTHING_TO_DELETE

    ''' <summary>
    ''' Deletes the given grid rows as templates. It returns False if nothing is selected, if the
    ''' user declines, or if the database commit fails, and True once the deletion is committed.
    ''' Before deleting, it flags every player whose loaded layout is one of the doomed templates,
    ''' so the player side knows its layout changed.
    ''' </summary>
    Public Function DeleteTemplateRows(ByVal CDGV As CCMServerLib.CCMDataGridView, ByVal RowsToDelete As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) As Boolean

        ' Clears the old selection first, so that only RowsToDelete end up selected for
        ' GetSelectedRows and _DeleteSelectedRows.
        CDGV.SelectNone()

        For Each row As DataGridViewRow In RowsToDelete
            row.Selected = True
        Next

        Dim templatesToDelete As List(Of DataRow) = CDGV.GetSelectedRows

        Dim msg As String

        If (templatesToDelete.Count = 0) Then
            MsgBox.Show(CDGV.DGV, mNothingToDeleteCaption, "")
            Return (False)
        End If

        Dim result As DialogResult = MsgBox.Show(CDGV.DGV, mOkayToDeleteCaption, "", MessageBoxButtons.YesNo)
        If (result <> Windows.Forms.DialogResult.Yes) Then
            Return (False)
        End If

        'if the template has been assigned and if any of the players that are using this template, 
        '   mark the player to be updated

        For Each templateRow As DataRow In templatesToDelete

            ' Compares each template being deleted with every player row. A player is flagged with
            ' layout_changed = "Y" when its loaded_layout equals that template's name.
            For Each row As DataRow In mDataManager.DataTablePlayerInfo.Table.Rows
                Dim playerTemplate As String = CStr(mDataManager.DataTablePlayerInfo.GetData(row, DTPlayerInfo.cIndex.loaded_layout, ""))
                ' A nonzero length converts to True, so players with no loaded layout are skipped.
                If (playerTemplate.Length) Then
                    If (playerTemplate = mDataManager.DataTableTemplateInfo.GetData(templateRow, DTTemplateInfo.cIndex.template_name, "")) Then
                        mDataManager.DataTablePlayerInfo.SetData(row, DTPlayerInfo.cIndex.layout_changed, "Y"c)
                    End If
                End If
            Next
        Next

        ' Runs after the flagging loop because the template names are read from the rows; once a
        ' DataRow is marked deleted, its current values can no longer be read.
        DGVEditor._DeleteSelectedRows(CDGV)

        msg = ""
        ' On failure, RejectChanges restores the deleted rows in the grid's table, and msg carries
        ' the error text into the message box.
        If (CDGV.CCMDT.ApplyChangesToDB(msg) = False) Then
            MsgBox.Show(CDGV.DGV, "Database error!" & msg, "")
            CDGV.CCMDT.Table.RejectChanges()
            Return (False)
        End If

        Return (True)

    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cd As New System.Windows.Forms.ColorDialog
        cd.ShowDialog()

    End Sub


    Private Sub DialogLayoutEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Load fires on ShowDialog, after the constructors and after ShowMakeCopy has set
        ' bCopyItem.
        OnLoadInitialize()

    End Sub
    Private Sub OnLoadInitialize()

        Dim bEditRow As Boolean = False
        Dim templateDR As System.Data.DataRow = Nothing
        Dim layoutName As String = ""


        ' New mode tries "Layout 1", "Layout 2", and so on until Rows.Find on the table's primary
        ' key finds no row with that name. If "Layout 1" and "Layout 3" exist, the loop stops at
        ' "Layout 2", the first gap.
        If (bNewItem) Then
            'come up with a new, unique name
            Dim bUniqueName As Boolean = True
            Dim ctr As Integer = 0

            Do
                ctr = ctr + 1
                layoutName = String.Format("Layout {0}", ctr)

                Dim r As DataRow = mDataManager.DataTableTemplateInfo.Table.Rows.Find(layoutName)
                If (IsNothing(r)) Then
                    bUniqueName = False
                End If

            Loop Until bUniqueName = False

        ElseIf (bCopyItem) Then

            'come up with a new, unique copy name
            Dim bUniqueCopyName As Boolean
            Dim ctr As Integer

            ' Copy mode names the copy "Copy n of <original>" with the smallest free n. If "Copy 1
            ' of Lobby" already exists, the result is "Copy 2 of Lobby". When the original name is
            ' not in the table, the name is reused unchanged; ApplyUpdatesToDataTable still checks
            ' uniqueness when saving.
            Dim layoutNameOrig As Object = templateRow(DTTemplateInfo.cIndex.template_name)
            bUniqueCopyName = True
            ctr = 0
            Dim row As DataRow = mDataManager.DataTableTemplateInfo.Table.Rows.Find(layoutNameOrig)
            If (Not IsNothing(row)) Then
                Do
                    ctr = ctr + 1
                    layoutName = String.Format("Copy {0} of {1}", ctr, layoutNameOrig)

                    row = mDataManager.DataTableTemplateInfo.Table.Rows.Find(layoutName)
                    If (IsNothing(row)) Then
                        bUniqueCopyName = False
                    End If

                Loop Until bUniqueCopyName = False
            Else
                layoutName = layoutNameOrig
            End If
        Else
            'editing a row
            bEditRow = True
            ' Edit mode shows the row's current name; a rename is detected later by comparing
            ' against this stored value.
            layoutName = templateRow(DTTemplateInfo.cIndex.template_name)
        End If

        tbTemplateName.Text = layoutName

        ' New and copy both use the create caption; the final Else covers a dialog with no row and
        ' no new flag.
        If (bNewItem) Then
            Me.Text = CreateRowCaption
        ElseIf (bCopyItem) Then
            Me.Text = CreateRowCaption
        ElseIf (bEditRow) Then
            Me.Text = EditRowCaption
        Else
            Me.Text = EditMultipleRowsCaption

        End If


        ' New mode derives the typed canvas from the base canvas. Otherwise both canvases, and the
        ' description, come from the row: template_base holds the base canvas and template_data
        ' holds the typed canvas, the same columns ApplyUpdatesToDataTable writes.
        If (bNewItem) Then
            mTypedLayoutCanvas = CreateTypedLayoutCanvas(mBaseTemplateCanvas)
        Else
            tbDescription.Text = templateRow(DTTemplateInfo.cIndex.description)
            Dim lcString As String = templateRow(DTTemplateInfo.cIndex.template_base)
            mBaseTemplateCanvas = LayoutCanvas.DeSerialize(lcString)
            lcString = templateRow(DTTemplateInfo.cIndex.template_data)
            mTypedLayoutCanvas = LayoutCanvas.DeSerialize(lcString)
        End If

        'tag LZAssignable th the corresponding TypedZone so is it easily accessable
        AddPropertyClassTags(mBaseTemplateCanvas, mTypedLayoutCanvas)


        ' Preselects the zone whose Text is "1". If there is none, the property grid stays empty
        ' until the user clicks a zone.
        Dim lza As LZAssignable = GetAssignableZoneByZoneNumber(mBaseTemplateCanvas, 1)

        If (Not IsNothing(lza)) Then
            UpdatePropertyGrid(lza)
        End If

        ' Panel1 shows the base canvas with its placeholder zones, while pnlPreview shows the
        ' rendered typed canvas.
        Panel1.BackgroundImage = mBaseTemplateCanvas.GenerateGraphicsPanel(Panel1.Width, Panel1.Height)

        SetKeyTable()
        UpdatePreview()

    End Sub

    ''' <summary>
    ''' Validates the name, writes the dialog's state into the template table, flags affected
    ''' players, and commits. It returns False, leaving the dialog open, on an empty or duplicate
    ''' name or on a database error.
    ''' </summary>
    Public Function ApplyUpdatesToDataTable() As Boolean


        'see if template name is unique (when adding a new item)

        Dim layoutName As String = tbTemplateName.Text.Trim()

        ' Writes the trimmed name back, so the text later stored from tbTemplateName.Text equals
        ' the name that was validated.
        If (tbTemplateName.Text <> layoutName) Then
            tbTemplateName.Text = layoutName
        End If

        Dim msg As String

        Dim newLayoutName As String
        newLayoutName = layoutName
        ' A name made only of spaces trims to empty and is rejected here.
        If (newLayoutName.Length = 0) Then
            MsgBox.Show(Me, "Please enter a layout name", "")
            Return (False)
        End If

        ' New and copied templates need a name no existing row holds, checked by primary-key Find.
        ' The copy name chosen on load was free, but the user may have edited it.
        If (bNewItem = True OrElse bCopyItem = True) Then
            Dim r As DataRow = mDataManager.DataTableTemplateInfo.Table.Rows.Find(newLayoutName)
            If (Not IsNothing(r)) Then
                MsgBox.Show(Me, "Layout name " & newLayoutName & " already exists. Please choose a different name", "")
                Return (False)
            End If
        End If

        If (bNewItem = True OrElse bCopyItem = True) Then
            ' Fills all five columns for the new row; both canvases are serialized so
            ' OnLoadInitialize can rebuild them later.
            Dim row As DataRow = mDataManager.DataTableTemplateInfo.Table.NewRow
            row(DTTemplateInfo.cIndex.template_name) = tbTemplateName.Text
            row(DTTemplateInfo.cIndex.description) = tbDescription.Text
            row(DTTemplateInfo.cIndex.template_data) = mTypedLayoutCanvas.Serialize
            row(DTTemplateInfo.cIndex.template_base) = mBaseTemplateCanvas.Serialize
            Dim previewString As String = MakePreview()
            row(DTTemplateInfo.cIndex.preview_id) = previewString

            ' Adds the row to the in-memory table only; it is persisted by the commit further
            ' down.
            mDataManager.DataTableTemplateInfo.Table.Rows.Add(row)

        Else    'editing a row

            ' Keeps the stored name to detect a rename and to find players that use this layout.
            Dim templateNameOld As String = mDataManager.DataTableTemplateInfo.GetData(templateRow, DTTemplateInfo.cIndex.template_name, "")

            ' The duplicate check runs only on a rename, so saving under the row's own name cannot
            ' collide with itself.
            If (templateNameOld <> newLayoutName) Then

                Dim r As DataRow = mDataManager.DataTableTemplateInfo.Table.Rows.Find(newLayoutName)
                If (Not IsNothing(r)) Then
                    MsgBox.Show(Me, "Layout name " & newLayoutName & " already exists. Please choose a different name", "")
                    Return (False)
                End If

                mDataManager.DataTableTemplateInfo.SetData(templateRow, DTTemplateInfo.cIndex.template_name, newLayoutName)

            End If

            mDataManager.DataTableTemplateInfo.SetData(templateRow, DTTemplateInfo.cIndex.description, tbDescription.Text)
            ' Both canvases and the preview are re-serialized on every save, whether or not they
            ' changed.
            mDataManager.DataTableTemplateInfo.SetData(templateRow, DTTemplateInfo.cIndex.template_data, mTypedLayoutCanvas.Serialize)

            Dim baseLayoutXML As String = mBaseTemplateCanvas.Serialize
            mDataManager.DataTableTemplateInfo.SetData(templateRow, DTTemplateInfo.cIndex.template_base, baseLayoutXML)

            Dim previewString As String = MakePreview()
            mDataManager.DataTableTemplateInfo.SetData(templateRow, DTTemplateInfo.cIndex.preview_id, previewString)

            ' Players are matched on the name before any rename, and each match is flagged "Y".
            ' The player's loaded_layout value itself is not rewritten here.
            For Each row As DataRow In mDataManager.DataTablePlayerInfo.Table.Rows
                Dim playerTemplate As String = CStr(mDataManager.DataTablePlayerInfo.GetData(row, DTPlayerInfo.cIndex.loaded_layout, ""))
                If (playerTemplate.Length) Then
                    If (playerTemplate = templateNameOld) Then
                        mDataManager.DataTablePlayerInfo.SetData(row, DTPlayerInfo.cIndex.layout_changed, "Y"c)
                    End If
                End If
            Next
        End If

        msg = ""
        ' The template table is committed first. If it fails, its pending changes, including the
        ' edits to templateRow, are rejected and the player table is not committed.
        If (mDataManager.DataTableTemplateInfo.ApplyChangesToDB(msg) = False) Then
            MsgBox.Show(Me, "database error! " & msg, "")
            mDataManager.DataTableTemplateInfo.Table.RejectChanges()
            Return (False)
        End If

        ' The player table is committed second. If only this step fails, just the player changes
        ' are rejected, and the template changes already committed stay.
        If (mDataManager.DataTablePlayerInfo.ApplyChangesToDB(msg) = False) Then
            MsgBox.Show(Me, "database error! " & msg, "")
            mDataManager.DataTablePlayerInfo.Table.RejectChanges()
            Return (False)
        End If

        Return (True)
    End Function

    ''' <summary>
    ''' Builds the colour key beside the base panel. Slot ind of lblKey and lblColor holds the zone
    ''' numbered ind + 2, because number 1 is kept for the video zone on lblKey1 and lblColor1.
    ''' Non-video assignable zones fill the slots in zone-list order. For example, the third such
    ''' zone goes to lblKey4 and lblColor4 and shows "4".
    ''' </summary>
    Private Sub SetKeyTable()

        Dim lblKey(7) As System.Windows.Forms.Label
        lblKey(0) = lblKey2
        lblKey(1) = lblKey3
        lblKey(2) = lblKey4
        lblKey(3) = lblKey5
        lblKey(4) = lblKey6
        lblKey(5) = lblKey7
        lblKey(6) = lblKey8
        lblKey(7) = lblKey9

        Dim lblColor(7) As System.Windows.Forms.Label
        lblColor(0) = lblColor2
        lblColor(1) = lblColor3
        lblColor(2) = lblColor4
        lblColor(3) = lblColor5
        lblColor(4) = lblColor6
        lblColor(5) = lblColor7
        lblColor(6) = lblColor8
        lblColor(7) = lblColor9

        Dim ind As Integer


        Dim ctr As Integer = 0
        ' Hides all eight pairs first, so slots left over from an earlier layout with more zones
        ' do not stay visible after an edit.
        For ind = 0 To lblKey.Length - 1
            lblKey(ind).Visible = False
        Next

        For ind = 0 To lblKey.Length - 1
            lblColor(ind).Visible = False
        Next


        For Each lz As LayoutZone In mBaseTemplateCanvas.LayoutZones
            If (TypeOf (lz) Is LZAssignable) Then
                Dim lza As LZAssignable = DirectCast(lz, LZAssignable)

                'do not display the key for video. lblColor1 and lblKey1 are already set up to show this info
                Const maxLabels As Integer = 7
                ' Once ctr passes 7, all eight slots are used and the method returns; zones later
                ' in the list, including a video zone, are not shown in the key.
                If (ctr > maxLabels) Then
                    Exit Sub
                End If

                ' A zone with no allowed types cannot be classified as video or non-video, so it
                ' gets no key entry.
                If (lza.AllowedTypes.Count = 0) Then
                    Continue For
                End If

                ' Classification uses the first allowed type, not SelectedTypeIndex.
                If (lza.AllowedTypes(0) <> "Video") Then
                    lblKey(ctr).Visible = True
                    lblColor(ctr).Visible = True
                    lblKey(ctr).Text = lz.Name
                    lblColor(ctr).BackColor = (lz.BackgroundColor.ToSystemColor)
                    lblColor(ctr).ForeColor = (lz.ForegroundColor.ToSystemColor)
                    ' The integer ctr + 2 is converted to the label's text, so the numbers run
                    ' from 2 to 9.
                    lblColor(ctr).Text = ctr + 2
                    ' Both labels carry the base zone in Tag, so the click handlers can pass it to
                    ' UpdatePropertyGrid.
                    lblKey(ctr).Tag = lza
                    lblColor(ctr).Tag = lza

                    ctr = ctr + 1
                Else
                    'special code to display video with zone #1
                    lblColor1.BackColor = lz.BackgroundColor.ToSystemColor
                    lblColor1.ForeColor = lz.ForegroundColor.ToSystemColor
                    lblKey1.Text = "Video"
                    lblColor1.Tag = lza
                    lblKey1.Tag = lza
                End If
            End If
        Next
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        ' Renders the typed canvas at the size of the large preview form's panel and shows that
        ' form modally.
        Dim bm As Drawing.Bitmap = mTypedLayoutCanvas.GenerateGraphicsPanel(DialogLargeLayoutPreview.Panel1.Width, DialogLargeLayoutPreview.Panel1.Height)
        DialogLargeLayoutPreview.Panel1.BackgroundImage = bm
        DialogLargeLayoutPreview.Panel1.BackgroundImageLayout = ImageLayout.Center
        DialogLargeLayoutPreview.ShowDialog()

    End Sub

    Private Sub UpdatePreview()

        ' Removes any child controls so the panel shows only the freshly rendered typed canvas as
        ' its background.
        pnlPreview.Controls.Clear()

        Dim bm As Drawing.Bitmap = mTypedLayoutCanvas.GenerateGraphicsPanel(pnlPreview.Width, pnlPreview.Height)

        pnlPreview.BackgroundImage = bm
        pnlPreview.BackgroundImageLayout = ImageLayout.Center

    End Sub

    ''' <summary>
    ''' Refreshes pnlPreview, captures the control as drawn on screen with DrawToBitmap, and
    ''' converts that bitmap through PreviewManager.
    ''' </summary>
    Private Function OLDMakePreview() As String

        UpdatePreview()

        Dim w As Integer = pnlPreview.Width
        Dim h As Integer = pnlPreview.Height
        Dim bm As New Bitmap(w, h)
        pnlPreview.DrawToBitmap(bm, New Rectangle(0, 0, w, h))
        Dim previewString As String = PreviewManager.Instance.GeneratePreviewFromBitMap(bm)
        Return (previewString)

    End Function
    ''' <summary>
    ''' Renders the typed canvas directly at a fixed 115 by 65 pixels, independent of the panel's
    ''' size. The resulting string is stored in the preview_id column.
    ''' </summary>
    Private Function MakePreview() As String

        'make the preview - to match what player latest image is, we're going to do render it through the latest code
        Dim bm As Drawing.Bitmap = mTypedLayoutCanvas.GenerateGraphicsPanel(115, 65)
        Dim previewString As String = PreviewManager.Instance.GeneratePreviewFromBitMap(bm)
        Return previewString

    End Function
    Shared Form As DialogLayoutEditor

    ''' <summary>
    ''' Opens the dialog in copy mode. The edit constructor keeps the source row as templateRow,
    ''' which supplies the canvases and description, and bCopyItem is set before ShowDialog raises
    ''' Load. Saving adds a new row and leaves the source row unchanged. The form is disposed after
    ''' it closes, and the dialog result is returned.
    ''' </summary>
    Public Shared Function ShowMakeCopy(ByVal dm As DataManagerQS, ByVal rowToCopy As DataRow) As DialogResult

        Dim d As New DialogLayoutEditor(dm, rowToCopy)
        d.bCopyItem = True

        Dim result As DialogResult = d.ShowDialog()
        d.Dispose()

        Return result

    End Function

    Private Sub PropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged
        ' The grid's Tag holds the typed zone set by UpdatePropertyGrid, and SelectedObject holds
        ' its properties object.
        Dim lza As LayoutZone = DirectCast(PropertyGrid1.Tag, LayoutZone)

        If (lza.SupportsExtendedProperties) Then
            ' For zones with extended properties, the edited values are copied from the grid
            ' object back into the typed zone before the preview is redrawn.
            ZoneProperties.UpdateExtendedZonePropertyObject(PropertyGrid1.SelectedObject, lza)
        End If

        UpdatePreview()

    End Sub


    Private Sub btnBaseProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBaseProperties.Click
        ' The base-properties dialog writes its result into tempLC rather than the live canvas.
        ' Changes are merged only when the user presses OK.
        Dim tempLC As New LayoutCanvas
        Dim result As DialogResult = DialogBaseProperties.RunDialog(mBaseTemplateCanvas, tempLC)
        If (result <> Windows.Forms.DialogResult.OK) Then
            Exit Sub
        End If

        UpdateLayoutCanvasesFromNewBase(tempLC)

    End Sub

    Private Sub btnEditZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditZones.Click
        Dim bRefreshForm As Boolean = False

        Dim tempLC As New LayoutCanvas
        ' Zone assignment is edited on a separate canvas as well, and is merged through the same
        ' path as the base properties.
        Dim result As DialogResult = DialogTemplateAssignPanels.RunDialog(mBaseTemplateCanvas, tempLC, True)
        If (result <> Windows.Forms.DialogResult.OK) Then
            Exit Sub

        End If

        UpdateLayoutCanvasesFromNewBase(tempLC)


    End Sub


    Private Sub Panel1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseClick
        Dim x As Integer = e.Location.X
        Dim y As Integer = e.Location.Y

        Dim lza As LZAssignable
        ' Hit-tests against the base canvas using Panel1's size as the reference. Clicks outside
        ' any assignable zone are ignored.
        lza = FindAssignableZoneAtPoint(x, y, Panel1.Width, Panel1.Height)

        If (IsNothing(lza)) Then
            Exit Sub
        End If

        UpdatePropertyGrid(lza)

    End Sub

    ''' <summary>
    ''' Maps a point given in a panel of refWidth by refHeight pixels into base-canvas coordinates,
    ''' using CoordConvert from the panel size to the canvas size. It returns the first LZAssignable
    ''' among the zones at that point, or Nothing if there is none.
    ''' </summary>
    Public Function FindAssignableZoneAtPoint(ByVal x As Integer, ByVal y As Integer, ByVal refWidth As Integer, ByVal refHeight As Integer) As LZAssignable
        Dim ls As New LayoutSize(mBaseTemplateCanvas.CanvasWidth, mBaseTemplateCanvas.CanvasHeight)

        Dim thisLS As New LayoutSize(refWidth, refHeight)

        Dim cc As New CoordConvert(thisLS, ls)
        Dim lzX As Integer = cc.ConvertX(x)
        Dim lzY As Integer = cc.ConvertY(y)


        Dim lzList As List(Of LayoutZone) = mBaseTemplateCanvas.FindZonesAtPoint(lzX, lzY)

        Dim lza As LZAssignable
        lza = Nothing

        For Each lz As LayoutZone In lzList
            If (TypeOf lz Is LZAssignable) Then
                lza = CType(lz, LZAssignable)
                Exit For
            End If
        Next


        Return lza

    End Function

    ''' <summary>
    ''' Builds the typed canvas. A serialize and deserialize round trip yields a separate canvas
    ''' with the same canvas-level settings. Its zones are then rebuilt in base order: each
    ''' assignable zone becomes a concrete zone from CreateTypedZone, and every other zone is added
    ''' as the same object held by the base canvas.
    ''' </summary>
    Private Function CreateTypedLayoutCanvas(ByVal baseLC As LayoutCanvas) As LayoutCanvas

        Dim serialString As String = baseLC.Serialize

        Dim newLCtoTest As LayoutCanvas = LayoutCanvas.DeSerialize(serialString)

        newLCtoTest.LayoutZones.Clear()

        For Each lz As LayoutZone In baseLC.LayoutZones
            If (TypeOf lz Is LZAssignable) Then

                Dim lzNew As LayoutZone = CreateTypedZone(CType(lz, LZAssignable))
                If (Not IsNothing(lzNew)) Then
                    newLCtoTest.LayoutZones.Add(lzNew)
                End If

            Else
                newLCtoTest.LayoutZones.Add(lz)
            End If
        Next


        Return (newLCtoTest)


    End Function


    ''' <summary>
    ''' Pairs base and typed zones by index, so the typed canvas needs at least as many zones in
    ''' matching order. Each assignable base zone gets an AssignableZoneTag in its Tag. This must
    ''' run again whenever the base canvas object is replaced, because UpdatePropertyGrid casts that
    ''' Tag.
    ''' </summary>
    Private Sub AddPropertyClassTags(ByVal baseLC As LayoutCanvas, ByVal typedLC As LayoutCanvas)

        'tag LZAssignable zones with a List of Items:  the Name (string), the PropertyClass (Object Type), reference to LayoutZone.  

        For ctr As Integer = 0 To baseLC.LayoutZones.Count - 1
            Dim lzBase As LayoutZone = baseLC.LayoutZones(ctr)
            Dim lzTyped As LayoutZone = typedLC.LayoutZones(ctr)
            If TypeOf lzBase Is LZAssignable Then
                Dim lz As New AssignableZoneTag
                lz.ZoneName = lzBase.Name
                lz.ZoneIndex = ctr
                lz.typedZone = lzTyped
                ' The properties object is built from the typed zone, since that zone is the one
                ' rendered and saved.
                lz.PropertiesClass = ZoneProperties.CreateZonePropertiesObject(lzTyped)    'Object created in ZoneProperties.vb
                lzBase.Tag = lz
            End If
        Next

    End Sub

    ''' <summary>
    ''' Treats a zone's number as its Text parsed as an integer. Non-numeric texts are skipped, the
    ''' first match wins, and the result is Nothing when no zone has that number.
    ''' </summary>
    Private Function GetAssignableZoneByZoneNumber(ByVal baseLC As LayoutCanvas, ByVal zoneNumber As Integer) As LZAssignable

        Dim lz As LZAssignable = Nothing
        For Each z As LayoutZone In baseLC.LayoutZones
            If TypeOf z Is LZAssignable Then
                Dim lza As LZAssignable = CType(z, LZAssignable)
                Dim num As Integer = 0
                If Integer.TryParse(lza.Text, num) Then
                    If num = zoneNumber Then
                        lz = lza
                        Exit For
                    End If
                End If
            End If
        Next
        Return lz
    End Function

    ''' <summary>
    ''' Chooses the concrete zone class from the allowed type at SelectedTypeIndex. For example,
    ''' AllowedTypes {"Text", "Clock"} with index 1 gives an LZClock. An index of -1 or an unlisted
    ''' name hits Case Else, which asserts in debug builds and returns Nothing.
    ''' </summary>
    Private Function CreateTypedZone(ByVal z As LZAssignable) As LayoutZone


        Dim typeName As String = "unknown"
        Dim lz As LayoutZone = Nothing

        If z.SelectedTypeIndex <> -1 Then

            typeName = z.AllowedTypes(z.SelectedTypeIndex)

        End If


        Select Case typeName
            Case "Current Weather"
                lz = New LZCurrentWeather
            Case "Weather Forecast (Horizontal)"
                lz = New LZForecastHorizontal
            Case "Weather Forecast (Vertical)"
                lz = New LZForecastVertical
            Case "Text"
                lz = New LZText
            Case "Text Ticker"
                lz = New LZTextTicker
            Case "Image"
                lz = New LZImage
            Case "Image Slide Show"
                lz = New LZSlideShow
            Case "Clock"
                lz = New LZClock
            Case "RSS Ticker"
                lz = New LZRssFeed500
            Case "Menu Board"
                lz = New LZMenuBoard
            Case "Video"
                lz = New LZVideoMP500
            Case "New Plugin"
                lz = New LZPluginTest
            Case Else
                Debug.Assert(1 = 0)

        End Select

        If (Not IsNothing(lz)) Then

            ' New LayoutColor objects are built from the system colours, so the typed zone gets
            ' its own colour instances instead of the base zone's.
            lz.BackgroundColor = New LayoutColor(z.BackgroundColor.ToSystemColor)
            lz.ForegroundColor = New LayoutColor(z.ForegroundColor.ToSystemColor)

            ' Geometry, name and display index are copied so the typed zone occupies the same
            ' spot; the hit-testing on pnlPreview depends on this.
            lz.LeftX = z.LeftX
            lz.TopY = z.TopY
            lz.Height = z.Height
            lz.Width = z.Width
            lz.Name = z.Name
            lz.DisplayIndex = z.DisplayIndex

            ' Only zones that report extended properties receive the font defaults.
            If (lz.SupportsExtendedProperties = True) Then
                SetExtendedZonePropertyDefaultsForMP500(lz)
            End If
        End If

        Return (lz)

    End Function


    Private Sub pnlPreview_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlPreview.MouseClick
        Dim x As Integer = e.Location.X
        Dim y As Integer = e.Location.Y

        Dim lza As LZAssignable
        ' Although the preview panel shows the typed canvas, hit-testing uses the base canvas,
        ' which works because both canvases share the same zone geometry.
        lza = FindAssignableZoneAtPoint(x, y, pnlPreview.Width, pnlPreview.Height)

        If (IsNothing(lza)) Then
            Exit Sub
        End If

        UpdatePropertyGrid(lza)

    End Sub


    ''' <summary>
    ''' One handler serves all nine colour labels. Tag is set by SetKeyTable and read through late
    ''' binding on sender, and labels never given a zone have a Nothing Tag, so their clicks do
    ''' nothing.
    ''' </summary>
    Private Sub lblColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblColor1.Click, lblColor2.Click, lblColor3.Click, lblColor4.Click, lblColor5.Click, lblColor6.Click, lblColor7.Click, lblColor8.Click, lblColor9.Click

        If (IsNothing(sender.Tag) = False) Then
            Dim lza As LZAssignable
            lza = DirectCast(sender.Tag, LZAssignable)
            If (IsNothing(lza)) Then
                System.Diagnostics.Debug.Assert(1 = 0)
            Else
                UpdatePropertyGrid(lza)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same behaviour as lblColor_Click, for the key name labels.
    ''' </summary>
    Private Sub lblKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblKey9.Click, lblKey8.Click, lblKey7.Click, lblKey6.Click, lblKey5.Click, lblKey4.Click, lblKey3.Click, lblKey2.Click, lblKey1.Click

        If (IsNothing(sender.Tag) = False) Then
            Dim lza As LZAssignable
            lza = DirectCast(sender.Tag, LZAssignable)
            If (IsNothing(lza)) Then
                System.Diagnostics.Debug.Assert(1 = 0)
            Else
                UpdatePropertyGrid(lza)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges the edited copy newLC back into the dialog. The zones of newLC must line up by index
    ''' with the current base zones, with an assignable zone wherever the base has one. Canvas
    ''' background settings are copied to both canvases, and then each assignable zone is compared
    ''' with its counterpart in newLC.
    ''' </summary>
    Private Sub UpdateLayoutCanvasesFromNewBase(ByVal newLC As LayoutCanvas)
        Dim bRefreshForm As Boolean = False
        Dim bAssignZoneDefaults As Boolean = False

        'copy changes to new base:  background image properties and resizing 
        mBaseTemplateCanvas.BackgroundImage = newLC.BackgroundImage
        mBaseTemplateCanvas.BackgroundImagePadding = newLC.BackgroundImagePadding
        mBaseTemplateCanvas.BackgroundColor = newLC.BackgroundColor

        mTypedLayoutCanvas.BackgroundImage = newLC.BackgroundImage
        mTypedLayoutCanvas.BackgroundImagePadding = newLC.BackgroundImagePadding
        mTypedLayoutCanvas.BackgroundColor = newLC.BackgroundColor

        Dim oldZone As LayoutZone
        Dim tempZone As LayoutZone
        Dim oldTypedZone As LayoutZone

        For ctr As Integer = 0 To mBaseTemplateCanvas.LayoutZones.Count - 1
            oldZone = mBaseTemplateCanvas.LayoutZones(ctr)
            tempZone = newLC.LayoutZones(ctr)
            oldTypedZone = mTypedLayoutCanvas.LayoutZones(ctr)

            If (TypeOf oldZone Is LZAssignable) Then

                Dim oldLZA As LZAssignable = CType(oldZone, LZAssignable)
                Dim tempLZA As LZAssignable = CType(tempZone, LZAssignable)

                ' A type change replaces the typed zone with a fresh one built from the new
                ' placeholder, discarding its old property values. For example, switching zone 2
                ' from Text to Clock gives a new LZClock with default settings.
                If (oldLZA.SelectedTypeIndex <> tempLZA.SelectedTypeIndex) Then
                    Dim oldTypedZone2 As LayoutZone = CreateTypedZone(tempLZA)

                    mTypedLayoutCanvas.LayoutZones(ctr) = oldTypedZone2
                    bAssignZoneDefaults = True

                Else 'the same zone types

                    Dim oldTypeZone As LayoutZone = mTypedLayoutCanvas.LayoutZones(ctr)

                    ' When the type is unchanged, only the geometry is copied, into both the old
                    ' base zone and its typed zone, so the typed zone keeps its property values.
                    ' For example, if LeftX moves from 100 to 150, both zones get 150.
                    If (oldZone.LeftX <> tempZone.LeftX) Then
                        oldZone.LeftX = tempZone.LeftX
                        oldTypeZone.LeftX = tempZone.LeftX
                        bRefreshForm = True
                    End If

                    If (oldZone.TopY <> tempZone.TopY) Then
                        oldZone.TopY = tempZone.TopY
                        oldTypeZone.TopY = tempZone.TopY
                        bRefreshForm = True
                    End If

                    If (oldZone.Width <> tempZone.Width) Then
                        oldZone.Width = tempZone.Width
                        oldTypeZone.Width = tempZone.Width
                        bRefreshForm = True
                    End If

                    If (oldZone.Height <> tempZone.Height) Then
                        oldZone.Height = tempZone.Height
                        oldTypeZone.Height = tempZone.Height
                        bRefreshForm = True
                    End If
                End If
            End If
        Next

        ' After any type change, newLC replaces the base canvas. Its zones carry no tags yet, so
        ' tags are rebuilt and zone 1 is reselected, which also stops the grid from pointing at a
        ' replaced typed zone. Without a type change the old base canvas stays in use, and only
        ' the geometry from newLC is applied.
        If (bAssignZoneDefaults = True) Then

            'new layout canvas; old zones kept but both base and typed zones modified for new layout canvas
            mBaseTemplateCanvas = newLC
            AddPropertyClassTags(mBaseTemplateCanvas, mTypedLayoutCanvas)   'tag LZAssignable zones with a List of Items:  the Name (string), the PropertyClass (Object Type), reference to LayoutZone.  

            Dim lza As LZAssignable = GetAssignableZoneByZoneNumber(mBaseTemplateCanvas, 1)
            If (Not IsNothing(lza)) Then
                UpdatePropertyGrid(lza)
            End If

        End If

        ' Redraws the base panel, the key and the preview so they reflect the merged canvases.
        Panel1.BackgroundImage = mBaseTemplateCanvas.GenerateGraphicsPanel(Panel1.Width, Panel1.Height)

        SetKeyTable()
        UpdatePreview()
    End Sub

    ''' <summary>
    ''' Requires lza.Tag to hold an AssignableZoneTag from AddPropertyClassTags. The heading reads,
    ''' for example, "Zone 3: Menu" for a zone whose Text is "3".
    ''' </summary>
    Private Sub UpdatePropertyGrid(ByVal lza As LZAssignable)
        Dim alz As AssignableZoneTag = DirectCast(lza.Tag, AssignableZoneTag)

        PropertyGrid1.SelectedObject = alz.PropertiesClass
        PropertyGrid1.Tag = alz.typedZone

        lblZoneProperties.Text = String.Format("Zone {0}: {1}", lza.Text, lza.Name)
    End Sub

    ''' <summary>
    ''' Gives the zone's string extended properties font defaults by substring match on the property
    ''' name: "Font Weight" and "Font Style" become "normal", and "Font Family" becomes "Verdana".
    ''' Properties of every other type keep the values the zone was created with.
    ''' </summary>
    Private Sub SetExtendedZonePropertyDefaultsForMP500(ByRef LZ As LayoutZone)


        Dim newCustomClass As New CustomClass
        Dim ps As List(Of LayoutZoneProperty) = LZ.GetExtendedPropertyDescriptors
        Dim npv As Dictionary(Of String, Object) = LZ.GetExtendedPropertyValues

        For Each lzp As LayoutZoneProperty In ps

            If (lzp.PropertyType.Equals(GetType(String))) Then
                If lzp.Name.Contains("Font Weight") = True Then
                    LZ.SetExtendedProperty(lzp.Name, "normal")
                ElseIf lzp.Name.Contains("Font Style") = True Then
                    LZ.SetExtendedProperty(lzp.Name, "normal")
                ElseIf lzp.Name.Contains("Font Family") = True Then
                    LZ.SetExtendedProperty(lzp.Name, "Verdana")
                End If
            ElseIf (lzp.PropertyType.Equals(GetType(Integer))) Then
            ElseIf (lzp.PropertyType.Equals(GetType(LayoutPadding))) Then
            ElseIf (lzp.PropertyType.Equals(GetType(LayoutImage))) Then
            ElseIf (lzp.PropertyType.Equals(GetType(LayoutTextProperties.HorizontalAlignments))) Then
            ElseIf (lzp.PropertyType.Equals(GetType(LayoutTextProperties.VerticalAlignments))) Then
            ElseIf (lzp.PropertyType.Equals(GetType(List(Of LayoutImage)))) Then
            ElseIf (lzp.PropertyType.Equals(GetType(LayoutColor))) Then
            ElseIf (lzp.PropertyType.Equals(GetType(List(Of String)))) Then
            ElseIf (lzp.PropertyType.Equals(GetType(Boolean))) Then
            ElseIf (lzp.PropertyType.Equals(GetType(Double))) Then
            End If

        Next

    End Sub

End Class
