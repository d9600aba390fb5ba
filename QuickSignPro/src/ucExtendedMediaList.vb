''' <summary>
''' A user control that lists media items in a FlowLayoutPanel, with selection, reordering, sorting
''' and drag-and-drop between lists. The list order is the panel's child-control order, and only
''' SetChildIndex rearranges it. Each item's Selected flag holds the selection, and LastSelectedItem
''' is the anchor for shift-click ranges. A drop carries a DragDropData: a drop from the same panel
''' shifts the selected block to the drop point, while one from another panel appends, selects, then
''' sorts or positions the new items. The property flags decide which drops are accepted, whether
''' IsSameMedia duplicates are skipped and whether adds re-sort by file label.
''' </summary>
Public Class ucExtendedMediaList

    ''' <summary>
    ''' Storing the control in the panel's Tag lets code that holds only the panel get back to the
    ''' owning list.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.FlowLayoutPanel1.Tag = Me

    End Sub

    ''' <summary>
    ''' Drag payload: the panel the drag started from, which is compared by reference on drop to
    ''' tell a reorder from a transfer, and the items to place.
    ''' </summary>
    Public Class DragDropData
        Public sourceFLP As FlowLayoutPanel
        Public items As List(Of ucExtendedMediaItem)
    End Class

    Private bCopyOnly As Boolean = False
    <ComponentModel.Browsable(True)> _
    <ComponentModel.Description("Only allow copy from this list, not move")> _
    <ComponentModel.DefaultValue(False)> _
    Public Property CopyOnly() As Boolean
        Get
            Return bCopyOnly
        End Get
        Set(ByVal value As Boolean)
            bCopyOnly = value
        End Set
    End Property

    ''' <summary>
    ''' When off, incoming items that IsSameMedia matches against an existing item are skipped on
    ''' drop and in AddMultipleMediaItems, but AddMediaItem adds regardless.
    ''' </summary>
    Private bAllowDuplicates As Boolean = False
    <ComponentModel.Browsable(True)> _
    <ComponentModel.Description("Allow duplicate items in list")> _
    <ComponentModel.DefaultValue(False)> _
    Public Property AllowDuplicates() As Boolean
        Get
            Return bAllowDuplicates
        End Get
        Set(ByVal value As Boolean)
            bAllowDuplicates = value
        End Set
    End Property

    ''' <summary>
    ''' Governs only drops whose source panel is this one; the panel must also accept drops, which
    ''' AllowDropFromOthers switches.
    ''' </summary>
    Private bAllowDropToSelf As Boolean = False
    <ComponentModel.Browsable(True)> _
    <ComponentModel.Description("Allow resorting of items")> _
    <ComponentModel.DefaultValue(False)> _
    Public Property AllowDropFromSelf() As Boolean
        Get
            Return bAllowDropToSelf
        End Get
        Set(ByVal value As Boolean)
            bAllowDropToSelf = value
        End Set
    End Property

    Private bAllowDrop As Boolean = False
    <ComponentModel.Browsable(True)> _
    <ComponentModel.Description("Allow drop to list")> _
    <ComponentModel.DefaultValue(False)> _
    Public Property AllowDropFromOthers() As Boolean
        Get
            Return bAllowDrop
        End Get
        Set(ByVal value As Boolean)
            bAllowDrop = value
            ' Mirrors the flag onto the panel, whose drag events, including those for a same-list
            ' reorder, fire only while its AllowDrop is on.
            FlowLayoutPanel1.AllowDrop = value
        End Set
    End Property

    ''' <summary>
    ''' Anchor for shift-click ranges; set by SelectOne, ControlKeySelect and transfer drops,
    ''' cleared when SetUnSelected clears this item.
    ''' </summary>
    Private LastSelectedItem As ucExtendedMediaItem

    ''' <summary>
    ''' When on, AddMediaItem and drops from other lists re-sort the whole list by file label;
    ''' AddMultipleMediaItems does not.
    ''' </summary>
    Private bAutoSort As Boolean = False
    <ComponentModel.Browsable(True)> _
    <ComponentModel.Description("Allow sort the list after drop")> _
    <ComponentModel.DefaultValue(False)> _
    Public Property AutoSort() As Boolean
        Get
            Return bAutoSort
        End Get
        Set(ByVal value As Boolean)
            bAutoSort = value
        End Set
    End Property

    Private bMultiSelect As Boolean = False
    <ComponentModel.Browsable(True)> _
    <ComponentModel.Description("Enable multiple selected items")> _
    <ComponentModel.DefaultValue(False)> _
    Public Property MultiSelect() As Boolean
        Get
            Return bMultiSelect
        End Get
        Set(ByVal value As Boolean)
            bMultiSelect = value
        End Set
    End Property

    Private Sub FlowLayoutPanel1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FlowLayoutPanel1.DragDrop
        DoMediaPanelDragDrop(sender, e)
    End Sub

    Private Sub FlowLayoutPanel1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FlowLayoutPanel1.DragEnter
        DoMediaPanelDragEnter(sender, e)
    End Sub

    Private Sub FlowLayoutPanel1_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.DragLeave
        DoMediaPanelDragLeave(sender, TryCast(e, System.Windows.Forms.DragEventArgs))
    End Sub

    Private Sub FlowLayoutPanel1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FlowLayoutPanel1.DragOver

    End Sub

    ''' <summary>
    ''' Copy is reported for both reorders and transfers, and a drag without DragDropData leaves the
    ''' effect as it came.
    ''' </summary>
    Private Sub DoMediaPanelDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim fl As FlowLayoutPanel = CType(sender, FlowLayoutPanel)
        If e.Data.GetDataPresent(GetType(ucExtendedMediaList.DragDropData)) Then
            ' Starting from None refuses a drag from another list unless AllowDropFromOthers is
            ' set.
            e.Effect = DragDropEffects.None
            Dim data As DragDropData = CType(e.Data.GetData(GetType(DragDropData)), DragDropData)
            If data.sourceFLP Is fl Then
                If AllowDropFromSelf Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.None
                End If
            Else
                If AllowDropFromOthers Then
                    e.Effect = DragDropEffects.Copy
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reorders within this list or takes items from another one; in both cases the selected block
    ''' ends up next to the item under the drop point, unless AutoSort applies.
    ''' </summary>
    Private Sub DoMediaPanelDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim data As DragDropData = CType(e.Data.GetData(GetType(DragDropData)), DragDropData)

        Dim fl As FlowLayoutPanel = CType(sender, FlowLayoutPanel)
        If data.sourceFLP Is fl Then
            If AllowDropFromSelf Then
                ' Drop coordinates arrive in screen space and item locations are panel-relative.
                Dim dragPoint As Point = FlowLayoutPanel1.PointToClient(New Point(e.X, e.Y))
                Dim luItemIndex As Integer = -1
                Dim llCurrentSelection As Integer = -1
                Dim lbByFirstHalf As Boolean = False
                ' One pass finds the first selected index and the target: the first item whose
                ' bottom edge lies below the drop Y. Only vertical position is compared, and
                ' lbByFirstHalf marks a drop in the gap above the target rather than on it.
                For cc As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
                    Dim mi As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc), ucExtendedMediaItem)
                    If llCurrentSelection = -1 AndAlso mi.Selected Then
                        llCurrentSelection = cc
                    End If
                    If luItemIndex = -1 Then
                        If dragPoint.Y < (mi.Location.Y + mi.Size.Height) Then
                            luItemIndex = cc
                            If dragPoint.Y < mi.Location.Y Then
                                lbByFirstHalf = True
                            End If
                        End If
                    End If

                    If llCurrentSelection <> -1 AndAlso luItemIndex <> -1 Then Exit For
                Next
                If llCurrentSelection = -1 Then Exit Sub
                ' Dropping below every item targets one past the last index.
                If luItemIndex = -1 Then luItemIndex = FlowLayoutPanel1.Controls.Count
                If llCurrentSelection = luItemIndex Then Exit Sub
                ' The selection lies below the target, so it moves up by the gap; e.g. selected 3
                ' dropped on item 1 gives MoveUp(2), landing at index 1.
                If llCurrentSelection = Math.Max(llCurrentSelection, luItemIndex) Then
                    MoveUp(llCurrentSelection - luItemIndex)
                Else
                    ' Moving down, a drop on the target lands at its index, a drop in the gap
                    ' above it one before; e.g. selected 1, target 3 gives MoveDown(2) to index 3,
                    ' or MoveDown(1) to index 2 in the gap.
                    If lbByFirstHalf Then
                        MoveDown(luItemIndex - llCurrentSelection - 1)
                    Else
                        MoveDown(luItemIndex - llCurrentSelection)
                    End If

                End If
            End If
        Else
            ' Only the incoming items end up selected, so the positioning scan below finds them.
            UnSelectAll()
            For Each mi As ucExtendedMediaItem In data.items
                If AllowDuplicates Then
                    ' A WinForms control has one parent, so an item still hosted by the source
                    ' panel leaves it here; dropping clones keeps the source list intact.
                    fl.Controls.Add(mi)
                    mi.Selected = True
                    ' The last item added becomes the shift-click anchor.
                    SaveAsLastSelection(mi)
                Else
                    Dim lbAdd As Boolean = True
                    ' The check also sees items added earlier in this same drop, so duplicates
                    ' within the payload collapse too.
                    For Each mi2 As ucExtendedMediaItem In fl.Controls
                        If mi2.IsSameMedia(mi) Then
                            lbAdd = False
                            Exit For
                        End If
                    Next
                    If lbAdd Then
                        fl.Controls.Add(mi)
                        mi.Selected = True
                        SaveAsLastSelection(mi)
                    End If
                End If
            Next
            ' Sorting decides the final order, so drop-point positioning is skipped.
            If AutoSort Then
                SortbyLabel()
                Exit Sub
            End If

            'then do move on the list
            Dim dragPoint2 As Point = FlowLayoutPanel1.PointToClient(New Point(e.X, e.Y))
            ' New items sit at the end, so the first selected one is found last and MoveUp usually
            ' runs; e.g. 4 existing items plus 2 dropped on item 1 gives MoveUp(3), moving the
            ' block from 4..5 to 1..2.
            Dim luItemIndex2 As Integer = -1
            Dim llCurrentSelection2 As Integer = -1
            Dim lbByFirstHalf2 As Boolean = False
            For cc As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
                Dim mi As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc), ucExtendedMediaItem)
                If llCurrentSelection2 = -1 AndAlso mi.Selected Then
                    llCurrentSelection2 = cc
                End If
                If luItemIndex2 = -1 Then
                    If dragPoint2.Y < (mi.Location.Y + mi.Size.Height) Then
                        luItemIndex2 = cc
                        If dragPoint2.Y < mi.Location.Y Then
                            lbByFirstHalf2 = True
                        End If
                    End If
                End If

                If llCurrentSelection2 <> -1 AndAlso luItemIndex2 <> -1 Then Exit For
            Next
            ' Nothing is selected when every dropped item was skipped as a duplicate.
            If llCurrentSelection2 = -1 Then Exit Sub
            If luItemIndex2 = -1 Then luItemIndex2 = FlowLayoutPanel1.Controls.Count
            If llCurrentSelection2 = luItemIndex2 Then Exit Sub
            If llCurrentSelection2 = Math.Max(llCurrentSelection2, luItemIndex2) Then
                MoveUp(llCurrentSelection2 - luItemIndex2)
            Else
                If lbByFirstHalf2 Then
                    MoveDown(luItemIndex2 - llCurrentSelection2 - 1)
                Else
                    MoveDown(luItemIndex2 - llCurrentSelection2)
                End If

            End If

        End If
    End Sub


    Private Sub DoMediaPanelDragLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

    End Sub

    ''' <summary>
    ''' Adds without a duplicate check and without changing the selection.
    ''' </summary>
    Public Sub AddMediaItem(ByVal mi As ucExtendedMediaItem)
        FlowLayoutPanel1.Controls.Add(mi)
        If AutoSort Then
            SortbyLabel()
        End If
    End Sub

    Public Sub Clear()
        FlowLayoutPanel1.Controls.Clear()
    End Sub

    ''' <summary>
    ''' Shift-click: selects exactly the run from the anchor to mi inclusive and clears everything
    ''' else; the anchor stays put so later shift-clicks extend from the same point.
    ''' </summary>
    Public Sub ShiftDownSelect(ByVal mi As ucExtendedMediaItem)
        If LastSelectedItem Is Nothing OrElse LastSelectedItem Is mi Then
            SelectOne(mi)
        Else
            'get the current direction
            Dim lbObNewFromLastOld As Boolean = False
            ' Whichever of the anchor or mi appears first in panel order fixes the scan direction.
            For Each mi2 As ucExtendedMediaItem In FlowLayoutPanel1.Controls
                If LastSelectedItem Is mi2 Then
                    lbObNewFromLastOld = True
                    Exit For
                ElseIf mi Is mi2 Then
                    lbObNewFromLastOld = False
                    Exit For
                End If

            Next
            Dim lbIsInbetween As Boolean = False
            ' Example: items A..E, anchor B, click D: A cleared, B switches the run on, C
            ' selected, D selected and ends the run, E cleared.
            If lbObNewFromLastOld Then
                For Each mi2 As ucExtendedMediaItem In FlowLayoutPanel1.Controls
                    mi2.Selected = False
                    If LastSelectedItem Is mi2 Then
                        lbIsInbetween = True
                    ElseIf mi Is mi2 Then
                        lbIsInbetween = False
                        mi2.Selected = True
                    End If
                    If lbIsInbetween Then
                        mi2.Selected = True
                    End If
                    mi2.Refresh()
                Next
            Else
                ' The same walk done from the end, for when mi precedes the anchor; if the anchor
                ' is not in the panel, the run never starts and only mi is selected.
                For cc As Integer = FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
                    Dim mi2 As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc), ucExtendedMediaItem)
                    mi2.Selected = False
                    If LastSelectedItem Is mi2 Then
                        lbIsInbetween = True
                    ElseIf mi Is mi2 Then
                        lbIsInbetween = False
                        mi2.Selected = True
                    End If
                    If lbIsInbetween Then
                        mi2.Selected = True
                    End If
                    mi2.Refresh()
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Goes through SetUnSelected so the anchor is dropped as well.
    ''' </summary>
    Public Sub UnSelectAll()
        For Each mi2 As ucExtendedMediaItem In FlowLayoutPanel1.Controls
            SetUnSelected(mi2)
        Next
    End Sub

    ''' <summary>
    ''' Leaves the anchor unchanged.
    ''' </summary>
    Public Sub SelectAll()
        For Each mi As ucExtendedMediaItem In FlowLayoutPanel1.Controls
            mi.Selected = True
        Next
    End Sub

    Public Sub SelectOne(ByVal mi As ucExtendedMediaItem)
        UnSelectAll()
        mi.Selected = True
        SaveAsLastSelection(mi)
    End Sub

    ''' <summary>
    ''' Adds mi to the selection without clearing others; it never deselects.
    ''' </summary>
    Public Sub ControlKeySelect(ByVal mi As ucExtendedMediaItem)
        mi.Selected = True
        SaveAsLastSelection(mi)
    End Sub

    Public Sub SaveAsLastSelection(ByVal mi As ucExtendedMediaItem)
        LastSelectedItem = mi
    End Sub

    ''' <summary>
    ''' Only the anchor's own deselection clears LastSelectedItem.
    ''' </summary>
    Public Sub SetUnSelected(ByVal mi As ucExtendedMediaItem)
        mi.Selected = False
        If mi Is LastSelectedItem Then
            LastSelectedItem = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns each selected item's Clone result in panel order; the hosted items themselves stay
    ''' where they are.
    ''' </summary>
    Public Function ClonedSelectedItems() As List(Of ucExtendedMediaItem)
        Dim re As New List(Of ucExtendedMediaItem)
        For Each mi As ucExtendedMediaItem In FlowLayoutPanel1.Controls
            If mi.Selected Then
                re.Add(mi.Clone)
            End If
        Next
        Return re
    End Function

    ''' <summary>
    ''' Returns the hosted controls themselves, in panel order; adding them to another list moves
    ''' them out of this one.
    ''' </summary>
    Public Function SelectedItems() As List(Of ucExtendedMediaItem)
        Dim re As New List(Of ucExtendedMediaItem)
        For Each mi As ucExtendedMediaItem In FlowLayoutPanel1.Controls
            If mi.Selected Then
                re.Add(mi)
            End If
        Next
        Return re
    End Function

    ''' <summary>
    ''' Clicks on an item go to the item, so this fires only for the panel background and clears the
    ''' selection there.
    ''' </summary>
    Private Sub FlowLayoutPanel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.Click
        UnSelectAll()
    End Sub

    ''' <summary>
    ''' Each pass swaps every selected item with an unselected neighbour directly above, so a
    ''' contiguous block moves up one slot per pass; items at the top or under another selected item
    ''' stop. E.g. [A,B*,C*,D] becomes [B*,C*,A,D].
    ''' </summary>
    Public Sub MoveUp(ByVal moveCount As Integer)
        For vc As Integer = 1 To moveCount
            For cc As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
                Dim mi As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc), ucExtendedMediaItem)
                If mi.Selected AndAlso cc <> 0 AndAlso Not CType(FlowLayoutPanel1.Controls.Item(cc - 1), ucExtendedMediaItem).Selected Then
                    Dim miL As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc - 1), ucExtendedMediaItem)
                    Dim miC As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc), ucExtendedMediaItem)
                    ' Moving miL to cc shifts miC down to cc-1, so together the calls swap the two
                    ' neighbours.
                    FlowLayoutPanel1.Controls.SetChildIndex(miL, cc)
                    FlowLayoutPanel1.Controls.SetChildIndex(miC, cc - 1)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Mirror of MoveUp: scans from the bottom so a selected block moves down one slot per pass and
    ''' stops at the end.
    ''' </summary>
    Public Sub MoveDown(ByVal moveCount As Integer)
        For vc As Integer = 1 To moveCount
            For cc As Integer = FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
                Dim mi As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc), ucExtendedMediaItem)
                If mi.Selected AndAlso cc <> FlowLayoutPanel1.Controls.Count - 1 AndAlso Not CType(FlowLayoutPanel1.Controls.Item(cc + 1), ucExtendedMediaItem).Selected Then
                    Dim miL As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc + 1), ucExtendedMediaItem)
                    Dim miC As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc), ucExtendedMediaItem)
                    FlowLayoutPanel1.Controls.SetChildIndex(miL, cc)
                    FlowLayoutPanel1.Controls.SetChildIndex(miC, cc + 1)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Ascending case-insensitive sort on each item's file-name label: for each position, any later
    ''' item that compares smaller is swapped in. Equal labels are never swapped.
    ''' </summary>
    Public Sub SortbyLabel()
        For cc1 As Integer = 0 To FlowLayoutPanel1.Controls.Count - 2
            Dim mi1 As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc1), ucExtendedMediaItem)
            For cc2 As Integer = cc1 + 1 To FlowLayoutPanel1.Controls.Count - 1
                Dim mi2 As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc2), ucExtendedMediaItem)
                If String.Compare(mi2.lblFileName.Text, mi1.lblFileName.Text, True) < 0 Then
                    ' SetChildIndex moves an item and shifts those in between, so moving mi1 to
                    ' cc2 then mi2 to cc1 swaps just those two and leaves the items between where
                    ' they were.
                    FlowLayoutPanel1.Controls.SetChildIndex(mi1, cc2)
                    FlowLayoutPanel1.Controls.SetChildIndex(mi2, cc1)
                    ' Later items must now be compared against the item that holds cc1.
                    mi1 = mi2
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same ascending label sort as SortbyLabel.
    ''' </summary>
    Public Sub SortASC()
        For cc1 As Integer = 0 To FlowLayoutPanel1.Controls.Count - 2
            Dim mi1 As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc1), ucExtendedMediaItem)
            For cc2 As Integer = cc1 + 1 To FlowLayoutPanel1.Controls.Count - 1
                Dim mi2 As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc2), ucExtendedMediaItem)
                If String.Compare(mi2.lblFileName.Text, mi1.lblFileName.Text, True) < 0 Then
                    FlowLayoutPanel1.Controls.SetChildIndex(mi1, cc2)
                    FlowLayoutPanel1.Controls.SetChildIndex(mi2, cc1)
                    mi1 = mi2
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same exchange sort with the comparison reversed, giving descending case-insensitive label
    ''' order.
    ''' </summary>
    Public Sub SortDESC()
        For cc1 As Integer = 0 To FlowLayoutPanel1.Controls.Count - 2
            Dim mi1 As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc1), ucExtendedMediaItem)
            For cc2 As Integer = cc1 + 1 To FlowLayoutPanel1.Controls.Count - 1
                Dim mi2 As ucExtendedMediaItem = CType(FlowLayoutPanel1.Controls.Item(cc2), ucExtendedMediaItem)
                If String.Compare(mi2.lblFileName.Text, mi1.lblFileName.Text, True) > 0 Then
                    FlowLayoutPanel1.Controls.SetChildIndex(mi1, cc2)
                    FlowLayoutPanel1.Controls.SetChildIndex(mi2, cc1)
                    mi1 = mi2
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Bulk add without selecting or sorting; the duplicate check also sees items added earlier in
    ''' the same call.
    ''' </summary>
    Public Sub AddMultipleMediaItems(ByVal items As List(Of ucExtendedMediaItem))
        For Each mi As ucExtendedMediaItem In items
            If AllowDuplicates Then
                FlowLayoutPanel1.Controls.Add(mi)
            Else
                Dim lbAdd As Boolean = True
                For Each mi2 As ucExtendedMediaItem In FlowLayoutPanel1.Controls
                    If mi2.IsSameMedia(mi) Then
                        lbAdd = False
                        Exit For
                    End If
                Next
                If lbAdd Then
                    FlowLayoutPanel1.Controls.Add(mi)
                End If
            End If
        Next

    End Sub
End Class
