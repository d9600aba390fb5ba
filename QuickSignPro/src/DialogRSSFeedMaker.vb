''' <summary>
''' This dialog edits an RSS feed as a channel title in tbMainTitle plus a list of item group boxes
''' in FlowLayoutPanel1, whose panel order is the item order written to the feed. Each group is
''' built by CreateRSSFeedItemGroup and carries a GBoxInfo in its Tag with its selection flag and
''' its title and description text boxes. Clicks on a group or its children go through
''' ProcessSelect, which sets the Selected flags that the move, remove and copy actions then act on.
''' The shared Edit function reuses one form instance: it clears the form, fills it from XML through
''' RSSFeedGenerator, shows it modally, and on OK returns XML rebuilt by GetXMLString.
''' </summary>
Public Class DialogRSSFeedMaker

    ''' <summary>
    ''' Edit reads this DialogResult back from ShowDialog to decide whether to rebuild the XML.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' Appends a blank item at the end of the panel, makes it the only selection, and puts the
    ''' caret in its title box so typing can start at once.
    ''' </summary>
    Private Sub btnAddItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddItems.Click
        Dim gb As GroupBox
        gb = CreateRSSFeedItemGroup("", "")
        FlowLayoutPanel1.Controls.Add(gb)
        SelectOne(gb)
        Dim itemInfo As GBoxInfo = gb.Tag
        itemInfo.ItemTitleTB.Focus()
    End Sub


    ''' <summary>
    ''' Offsets are in pixels relative to the group box. The title row sits at y 20, and the
    ''' description box runs from y 44 to 124, inside the 140-pixel height. The buttons span x 385
    ''' to 470, inside the 480-pixel width.
    ''' </summary>
    Private Const GROUPBOX_X_OFFSET As Integer = 2
    Private Const GROUPBOX_WIDTH As Integer = 480
    Private Const GROUPBOX_HEIGHT As Integer = 140

    Private Const ITEM_TITLE_LBL_X_OFFSET As Integer = 10
    Private Const ITEM_TITLE_LBL_Y_OFFSET As Integer = 20
    Private Const ITEM_TITLE_LBL_WIDTH As Integer = 60
    Private Const ITEM_TITLE_LBL_HEIGHT As Integer = 20
    Private Const ITEM_TITLE_TB_X_OFFSET As Integer = 75
    Private Const ITEM_TITLE_TB_Y_OFFSET As Integer = 20
    Private Const ITEM_TITLE_TB_WIDTH As Integer = 300
    Private Const ITEM_TITLE_TB_HEIGHT As Integer = 20

    Private Const DESCRIPTION_LBL_X_OFFSET As Integer = 10
    Private Const DESCRIPTION_LBL_Y_OFFSET As Integer = 44
    Private Const DESCRIPTION_LBL_WIDTH As Integer = 60
    Private Const DESCRIPTION_LBL_HEIGHT As Integer = 20
    Private Const DESCRIPTION_TB_X_OFFSET As Integer = 75
    Private Const DESCRIPTION_TB_Y_OFFSET As Integer = 44
    Private Const DESCRIPTION_TB_WIDTH As Integer = 300
    Private Const DESCRIPTION_TB_HEIGHT As Integer = 80

    Private Const PUB_DATE_X_OFFSET As Integer = 75
    Private Const PUB_DATE_Y_OFFSET As Integer = 44
    Private Const PUB_DATE_WIDTH As Integer = 300
    Private Const PUB_DATE_HEIGHT As Integer = 80

    Private Const BUTTON_HEIGHT As Integer = 26
    Private Const BUTTON_WIDTH As Integer = 85

    Private Const BUTTON_REMOVE_X_OFFSET As Integer = 385
    Private Const BUTTON_REMOVE_Y_OFFSET As Integer = 20
    Private Const BUTTON_REMOVE_WIDTH As Integer = 85
    Private Const BUTTON_REMOVE_HEIGHT As Integer = 26

    Private Const BUTTON_COPY_X_OFFSET As Integer = 385
    Private Const BUTTON_COPY_Y_OFFSET As Integer = 50
    Private Const BUTTON_COPY_WIDTH As Integer = 85
    Private Const BUTTON_COPY_HEIGHT As Integer = 26


    ''' <summary>
    ''' Per-group state kept in GroupBox.Tag. Selected is the flag that selection and move logic
    ''' read, while the text box references let GetXMLString, AddClonedGroup and the focus code
    ''' reach the group's fields without searching its children.
    ''' </summary>
    Private Class GBoxInfo
        Public Selected As Boolean

        Public ItemTitleTB As TextBox
        Public DescriptionTB As TextBox
        Public Sub New()
            Selected = False
        End Sub
    End Class
    ''' <summary>
    ''' Builds one item group but does not add it to the panel; callers add it and decide selection.
    ''' The title box is named "Item Title" so RemoveButton_Click can find it. Each button's Tag
    ''' holds the group, so its handler knows which item to act on. Label and text box clicks are
    ''' forwarded to ChildControl_Click, and clicks on the frame itself arrive through
    ''' MouseCaptureChanged.
    ''' </summary>
    Private Function CreateRSSFeedItemGroup(ByVal titleText As String, ByVal descriptionText As String) As GroupBox
        Dim txt As TextBox
        Dim lbl As Label
        Dim btn As Button
        Dim gb As GroupBox
        Dim itemInfo As New GBoxInfo
        gb = New GroupBox
        gb.Text = "Item"
        gb.Width = GROUPBOX_WIDTH
        gb.Height = GROUPBOX_HEIGHT
        gb.ForeColor = Color.Black

        gb.Tag = itemInfo
        AddHandler gb.MouseCaptureChanged, AddressOf GB_MouseCaptureChanged

        lbl = New Label
        lbl.Size = New Size(ITEM_TITLE_LBL_WIDTH, ITEM_TITLE_LBL_HEIGHT)
        lbl.Location = New Point(ITEM_TITLE_LBL_X_OFFSET, ITEM_TITLE_LBL_Y_OFFSET)
        lbl.Text = "Title"
        lbl.TextAlign = ContentAlignment.MiddleRight
        AddHandler lbl.Click, AddressOf ChildControl_Click

        gb.Controls.Add(lbl)

        txt = New TextBox
        txt.Name = "Item Title"
        txt.Size = New Size(ITEM_TITLE_TB_WIDTH, ITEM_TITLE_TB_HEIGHT)
        txt.Location = New Point(ITEM_TITLE_TB_X_OFFSET, ITEM_TITLE_TB_Y_OFFSET)
        AddHandler txt.Click, AddressOf ChildControl_Click
        txt.Text = titleText
        gb.Controls.Add(txt)
        itemInfo.ItemTitleTB = txt

        lbl = New Label
        lbl.Size = New Size(DESCRIPTION_LBL_WIDTH, DESCRIPTION_LBL_HEIGHT)
        lbl.Location = New Point(DESCRIPTION_LBL_X_OFFSET, DESCRIPTION_LBL_Y_OFFSET)
        lbl.Text = "Description"
        lbl.TextAlign = ContentAlignment.MiddleRight
        AddHandler lbl.Click, AddressOf ChildControl_Click
        gb.Controls.Add(lbl)

        txt = New TextBox
        txt.Size = New Size(DESCRIPTION_TB_WIDTH, DESCRIPTION_TB_HEIGHT)
        txt.Location = New Point(DESCRIPTION_TB_X_OFFSET, DESCRIPTION_TB_Y_OFFSET)
        AddHandler txt.Click, AddressOf ChildControl_Click
        txt.Multiline = True
        txt.Text = descriptionText
        gb.Controls.Add(txt)
        itemInfo.DescriptionTB = txt


        btn = New Button
        btn.Size = New Size(BUTTON_REMOVE_WIDTH, BUTTON_REMOVE_HEIGHT)
        btn.Location = New Point(BUTTON_REMOVE_X_OFFSET, BUTTON_REMOVE_Y_OFFSET)
        btn.Text = "Remove"
        btn.Tag = gb
        AddHandler btn.Click, AddressOf RemoveButton_Click
        gb.Controls.Add(btn)

        btn = New Button
        btn.Size = New Size(BUTTON_COPY_WIDTH, BUTTON_COPY_HEIGHT)
        btn.Location = New Point(BUTTON_COPY_X_OFFSET, BUTTON_COPY_Y_OFFSET)

        btn.Text = "Copy"
        btn.Tag = gb
        AddHandler btn.Click, AddressOf CopyButton_Click
        gb.Controls.Add(btn)

        Return gb
    End Function

    ''' <summary>
    ''' The neighbour is chosen and selected before the removal, while the indices still include the
    ''' removed group. With three items, removing index 2 selects index 1, and removing index 0
    ''' selects index 1, which becomes index 0 afterwards. With a single item, nothing is selected
    ''' after it is removed.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim btn As Button = sender
        Dim gbOverride As GroupBox = btn.Tag

        Dim idx As Integer = FlowLayoutPanel1.Controls.IndexOf(gbOverride)
        Dim selectIndex As Integer = -1

        Dim panelCount As Integer = FlowLayoutPanel1.Controls.Count

        If panelCount > 1 Then
            If idx = FlowLayoutPanel1.Controls.Count - 1 Then
                selectIndex = idx - 1
            Else
                selectIndex = idx + 1
            End If
            Dim gbSelect As GroupBox
            gbSelect = FlowLayoutPanel1.Controls.Item(selectIndex)
            For Each ctrl As Control In gbSelect.Controls
                If ctrl.Name = "Item Title" Then
                    ctrl.Focus()
                    Exit For
                End If
            Next
            SelectOne(gbSelect)
        End If


        FlowLayoutPanel1.Controls.Remove(gbOverride)
    End Sub

    ''' <summary>
    ''' The clone goes to the end of the panel, not next to the source group.
    ''' </summary>
    Private Sub CopyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim btn As Button = sender
        Dim gbOverride As GroupBox = btn.Tag
        AddClonedGroup(gbOverride)
    End Sub

    ''' <summary>
    ''' A mouse press on the group frame changes mouse capture, so this event serves as the click
    ''' for the group itself.
    ''' </summary>
    Private Sub GB_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim gb As GroupBox = sender
        ProcessSelect(gb)
    End Sub
    ''' <summary>
    ''' Ctrl is tested first, so holding Ctrl and Shift together adds one item rather than selecting
    ''' a range.
    ''' </summary>
    Private Sub ProcessSelect(ByVal gb As GroupBox)
        If My.Computer.Keyboard.CtrlKeyDown Then
            ControlKeySelect(gb)
        ElseIf My.Computer.Keyboard.ShiftKeyDown Then
            ShiftDownSelect(gb)
        Else
            SelectOne(gb)
        End If

    End Sub
    ''' <summary>
    ''' For Each casts every panel child to GroupBox, so the panel must hold only item groups.
    ''' </summary>
    Private Sub UnSelectAll()
        Dim gb As GroupBox


        For Each gb In FlowLayoutPanel1.Controls
            SetSelectedState(gb, False)
        Next
    End Sub

    Private Sub SelectAll()
        Dim gb As GroupBox

        For Each gb In FlowLayoutPanel1.Controls
            SetSelectedState(gb, True)
        Next
    End Sub
    ''' <summary>
    ''' Keeps the highlight colour and the Tag flag in step. Aquamarine marks a selected group, and
    ''' mGBDefaultColor restores the unselected look.
    ''' </summary>
    Private Sub SetSelectedState(ByRef gb As GroupBox, ByVal state As Boolean)
        Dim itemInfo As GBoxInfo = gb.Tag
        If state Then
            gb.BackColor = Color.Aquamarine
        Else
            gb.BackColor = mGBDefaultColor
        End If
        itemInfo.Selected = state

    End Sub
    ''' <summary>
    ''' Besides clearing other selections, this sets the anchor that ShiftDownSelect extends ranges
    ''' from.
    ''' </summary>
    Private Sub SelectOne(ByRef gb As GroupBox)
        UnSelectAll()
        SetSelectedState(gb, True)

        LastSelectedItem = gb
    End Sub
    ''' <summary>
    ''' Selection is read from the Tag flag, not from the background colour.
    ''' </summary>
    Private Function IsSelected(ByVal gb As GroupBox) As Boolean
        Dim itemInfo As GBoxInfo = gb.Tag
        Return itemInfo.Selected
    End Function

    Dim mLastSelectedItem As GroupBox
    ''' <summary>
    ''' Captured in the Load handler from a new GroupBox, so deselected groups return to the stock
    ''' GroupBox colour.
    ''' </summary>
    Dim mGBDefaultColor As Color
    ''' <summary>
    ''' Anchor for Shift range selection. SelectOne and ControlKeySelect set it, but ShiftDownSelect
    ''' does not, so repeated Shift-clicks all extend from the same anchor.
    ''' </summary>
    Public Property LastSelectedItem() As GroupBox
        Get
            Return mLastSelectedItem
        End Get
        Set(ByVal value As GroupBox)

            mLastSelectedItem = value
        End Set
    End Property
    ''' <summary>
    ''' A throwaway GroupBox supplies the default BackColor used when deselecting.
    ''' </summary>
    Private Sub DialogRSSFeedMaker_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim gb As New GroupBox
        mGBDefaultColor = gb.BackColor
    End Sub
    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        MoveUp(1)
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        MoveDown(1)
    End Sub

    Public Sub MoveUp(ByVal moveCount As Integer)
        For idxMove As Integer = 1 To moveCount

            Dim selectedGB As GroupBox
            Dim otherControl As GroupBox


            ' The forward scan swaps each selected item with an unselected one above it, so an
            ' adjacent selected block moves up together. For example, A,B*,C* becomes B,C*,A after
            ' one pass. The item at index 0 never moves.
            For idx As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
                Dim gbCurrent As GroupBox
                gbCurrent = FlowLayoutPanel1.Controls.Item(idx)
                If IsSelected(gbCurrent) AndAlso idx <> 0 AndAlso Not IsSelected(FlowLayoutPanel1.Controls.Item(idx - 1)) Then
                    Dim idxPrevious = idx - 1
                    selectedGB = FlowLayoutPanel1.Controls.Item(idxPrevious)
                    otherControl = FlowLayoutPanel1.Controls.Item(idx)

                    FlowLayoutPanel1.Controls.SetChildIndex(selectedGB, idx)
                    FlowLayoutPanel1.Controls.SetChildIndex(otherControl, idxPrevious)
                End If
            Next
        Next
    End Sub

    Public Sub MoveDown(ByVal moveCount As Integer)
        ' Mirror of MoveUp. Scanning from the end swaps each selected item with an unselected one
        ' below it, so an adjacent selected block moves as one. For example, A*,B*,C becomes
        ' C,A*,B* after one pass. The last item never moves, and a moveCount of zero or less does
        ' nothing.
        For idxMove As Integer = 1 To moveCount

            Dim selectedGB As GroupBox
            Dim otherControl As GroupBox


            For idx As Integer = FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
                Dim gbCurrent As GroupBox
                gbCurrent = FlowLayoutPanel1.Controls.Item(idx)
                If IsSelected(gbCurrent) AndAlso idx <> FlowLayoutPanel1.Controls.Count - 1 AndAlso Not IsSelected(FlowLayoutPanel1.Controls.Item(idx + 1)) Then
                    Dim idxNext = idx + 1
                    selectedGB = FlowLayoutPanel1.Controls.Item(idxNext)
                    otherControl = FlowLayoutPanel1.Controls.Item(idx)
                    FlowLayoutPanel1.Controls.SetChildIndex(selectedGB, idx)
                    FlowLayoutPanel1.Controls.SetChildIndex(otherControl, idxNext)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Clicking empty panel space clears every selection but leaves LastSelectedItem set, so a
    ''' later Shift-click still ranges from the old anchor.
    ''' </summary>
    Private Sub FlowLayoutPanel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.Click
        UnSelectAll()
    End Sub
    ''' <summary>
    ''' Selects the range between the anchor and gb, inclusive, and clears everything else,
    ''' including earlier Ctrl selections. The first loop finds which of the two comes first in
    ''' panel order. The range is then walked from that end: selection switches on at the anchor and
    ''' off after gb. For example, with A,B,C,D, anchor B and click on D, A is cleared and B, C and
    ''' D are selected.
    ''' </summary>
    Public Sub ShiftDownSelect(ByVal gb As GroupBox)
        If LastSelectedItem Is Nothing OrElse Object.ReferenceEquals(LastSelectedItem, gb) Then
            SelectOne(gb)
            Exit Sub
        End If

        Dim foundSelected As Boolean = False

        For Each otherItem As GroupBox In FlowLayoutPanel1.Controls
            If Object.ReferenceEquals(LastSelectedItem, otherItem) Then
                foundSelected = True
                Exit For
            ElseIf Object.ReferenceEquals(gb, otherItem) Then
                foundSelected = False
                Exit For
            End If

        Next


        Dim setSelected As Boolean = False

        If foundSelected Then
            For Each gbIn As GroupBox In FlowLayoutPanel1.Controls
                SetSelectedState(gbIn, False)
                If Object.ReferenceEquals(LastSelectedItem, gbIn) Then
                    setSelected = True
                ElseIf Object.ReferenceEquals(gb, gbIn) Then
                    setSelected = False
                    SetSelectedState(gbIn, True)
                End If
                If setSelected Then SetSelectedState(gbIn, True)
                gbIn.Refresh()
            Next
        Else
            ' gb comes before the anchor, so the walk runs from the end backwards, so the anchor
            ' is met before gb, and the same on/off logic applies.
            For idx As Integer = FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
                Dim gbIn As GroupBox
                gbIn = FlowLayoutPanel1.Controls.Item(idx)
                SetSelectedState(gbIn, False)
                If Object.ReferenceEquals(LastSelectedItem, gbIn) Then
                    setSelected = True
                ElseIf Object.ReferenceEquals(gb, gbIn) Then
                    setSelected = False
                    SetSelectedState(gbIn, True)
                End If
                If setSelected Then SetSelectedState(gbIn, True)
                gbIn.Refresh()
            Next


        End If

    End Sub
    ''' <summary>
    ''' Adds gb to the selection without touching others. A Ctrl-click on an already selected item
    ''' does not deselect it.
    ''' </summary>
    Public Sub ControlKeySelect(ByVal gb As GroupBox)
        SetSelectedState(gb, True)

        LastSelectedItem = gb
    End Sub
    ''' <summary>
    ''' Selected groups are gathered first and removed afterwards, so the panel's Controls
    ''' collection is not changed while it is being enumerated.
    ''' </summary>
    Private Sub btnRemoveSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSelected.Click
        Dim groupBoxArray As New List(Of GroupBox)
        Dim gb As GroupBox

        For Each gb In FlowLayoutPanel1.Controls
            If IsSelected(gb) Then
                groupBoxArray.Add(gb)
            End If
        Next
        For Each gb In groupBoxArray
            FlowLayoutPanel1.Controls.Remove(gb)
        Next


    End Sub

    ''' <summary>
    ''' Unlike ClearItems, this removes the groups from the panel without disposing them.
    ''' </summary>
    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        FlowLayoutPanel1.Controls.Clear()
    End Sub

    Private Sub TextBox_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tbOverride As TextBox = sender
        Dim gbOverride As GroupBox = tbOverride.Parent
        ProcessSelect(gbOverride)



    End Sub

    ''' <summary>
    ''' Labels and text boxes pass clicks to their parent group, so clicking anywhere in an item
    ''' selects it with the same Ctrl and Shift rules.
    ''' </summary>
    Private Sub ChildControl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ctrlOverride As Control = sender
        Dim gbOverride As GroupBox = ctrlOverride.Parent
        ProcessSelect(gbOverride)
    End Sub
    ''' <summary>
    ''' The new group carries the source's title and description text, is appended at the end, and
    ''' becomes the only selection with its title focused.
    ''' </summary>
    Private Sub AddClonedGroup(ByVal gb As GroupBox)
        Dim itemInfo As GBoxInfo = gb.Tag
        Dim gbNew As GroupBox
        gbNew = CreateRSSFeedItemGroup(itemInfo.ItemTitleTB.Text, itemInfo.DescriptionTB.Text)
        FlowLayoutPanel1.Controls.Add(gbNew)
        SelectOne(gbNew)
        Dim gBoxInfoNew As GBoxInfo = gbNew.Tag
        gBoxInfoNew.ItemTitleTB.Focus()

    End Sub

    ''' <summary>
    ''' The XML is built before the save dialog opens. On a failed write, errMsg is appended to the
    ''' message and the dialog stays open.
    ''' </summary>
    Private Sub btnExportRSS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportRSS.Click
        Dim rssString As String = GetXMLString()
        Dim errMsg As String = ""
        Dim sFD As New SaveFileDialog
        sFD.FileName = "RSSData.xml"
        sFD.Filter = "RSS File (XML) | *.xml"
        sFD.OverwritePrompt = True
        If sFD.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        Dim success As Boolean = EvlaLia.FileUtils.StringToFile(rssString, sFD.FileName, errMsg)
        If Not success Then
            CodeProject.Dialog.MsgBox.Show("Failed to save file! " + errMsg)

        End If

    End Sub

    ''' <summary>
    ''' ClearItems runs only after conversion succeeds, so a failed import leaves the current items
    ''' and title in place. On success, the first item is selected and focused.
    ''' </summary>
    Private Sub btnImportRSS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportRSS.Click
        Dim oFD As New OpenFileDialog
        oFD.Filter = "RSS File (XML) | *.xml"
        oFD.Multiselect = False
        If oFD.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        Dim errMsg As String = ""
        Dim fileName As String = oFD.FileName
        Dim rssData As New RSSFeedGenerator.RSSDataObj
        If Not RSSFeedGenerator.ConvertRSSFromFile(fileName, rssData, errMsg) Then
            CodeProject.Dialog.MsgBox.Show("Failed to import file! " + errMsg)
            Exit Sub
        End If
        ClearItems()
        Me.tbMainTitle.Text = rssData.Channel.Title
        Dim gb As GroupBox = Nothing
        For Each feedItem As RSSFeedGenerator.RSSItem In rssData.Items
            gb = CreateRSSFeedItemGroup(feedItem.TitleText, feedItem.DescriptionText)
            FlowLayoutPanel1.Controls.Add(gb)
        Next
        If FlowLayoutPanel1.Controls.Count = 0 Then Exit Sub
        gb = FlowLayoutPanel1.Controls.Item(0)
        Dim gBoxInfoNew As GBoxInfo = gb.Tag
        gBoxInfoNew.ItemTitleTB.Focus()
        SelectOne(gb)
    End Sub

    ''' <summary>
    ''' Walks from the last index down, so each Dispose, which shrinks the collection, never shifts
    ''' an index still to be visited.
    ''' </summary>
    Private Sub ClearItems()
        ' Disposing a group also removes it from the panel.
        For idx As Integer = FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
            FlowLayoutPanel1.Controls.Item(idx).Dispose()
        Next
    End Sub

    ''' <summary>
    ''' An empty string means an empty feed: items and title are cleared, matching GetXMLString,
    ''' which returns "" for an empty form. A parse failure shows a message and leaves the form
    ''' unchanged.
    ''' </summary>
    Public Sub FillFromXMLString(ByVal xmlString As String)
        Dim errMsg As String = ""

        If xmlString = "" Then
            ClearItems()
            Me.tbMainTitle.Text = ""
            Exit Sub
        End If

        Dim rssData As New RSSFeedGenerator.RSSDataObj
        If Not RSSFeedGenerator.ConvertRSSFromXMLString(xmlString, rssData, errMsg) Then
            CodeProject.Dialog.MsgBox.Show("Failed to import file! " + errMsg)

            Exit Sub
        End If
        ClearItems()
        Me.tbMainTitle.Text = rssData.Channel.Title
        Dim gb As GroupBox = Nothing
        For Each feedItem As RSSFeedGenerator.RSSItem In rssData.Items
            gb = CreateRSSFeedItemGroup(feedItem.TitleText, feedItem.DescriptionText)
            FlowLayoutPanel1.Controls.Add(gb)
        Next
        If FlowLayoutPanel1.Controls.Count = 0 Then Exit Sub
        gb = FlowLayoutPanel1.Controls.Item(0)
        Dim gBoxInfoNew As GBoxInfo = gb.Tag
        gBoxInfoNew.ItemTitleTB.Focus()
        SelectOne(gb)
    End Sub

    ''' <summary>
    ''' Items are emitted in panel order, including items whose fields are empty. Only a form with
    ''' no title and no items yields "", which FillFromXMLString reads back as an empty form.
    ''' </summary>
    Public Function GetXMLString() As String
        Dim itemList As New List(Of RSSFeedGenerator.RSSItem)
        For Each ctrl As Control In FlowLayoutPanel1.Controls
            Dim feedItem As New RSSFeedGenerator.RSSItem
            Dim gbInfo As GBoxInfo = ctrl.Tag
            feedItem.TitleText = gbInfo.ItemTitleTB.Text
            feedItem.DescriptionText = gbInfo.DescriptionTB.Text
            itemList.Add(feedItem)
        Next
        If Me.tbMainTitle.Text.Length = 0 AndAlso itemList.Count = 0 Then
            Return ""
        End If
        Return RSSFeedGenerator.GenerateSimpleRSSFile(Me.tbMainTitle.Text, itemList)
    End Function


    ''' <summary>
    ''' One instance is created for the class and reused by every Edit call, so its state must be
    ''' reset on each use.
    ''' </summary>
    Private Shared Form As New DialogRSSFeedMaker
    ''' <summary>
    ''' The form is cleared first so that, if InputValue fails to parse, the form is empty rather
    ''' than still showing the previous call's items. Cancel or closing the form returns InputValue
    ''' unchanged. Only OK returns a new RSS_XMLString built from the edited form.
    ''' </summary>
    Public Shared Function Edit(ByVal InputValue As RSS_XMLString, ByVal Title As String) As RSS_XMLString
        Form.Text = Title
        Form.FillFromXMLString("")
        Form.FillFromXMLString(InputValue.Value)

        Dim result As DialogResult

        result = Form.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            Return New RSS_XMLString(Form.GetXMLString)
        End If

        Return InputValue
    End Function


End Class
