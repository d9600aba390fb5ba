' A Windows Forms user control that shows ucMediaItem controls in a FlowLayoutPanel, tracks which
' ones are selected, and lets the user reorder them or drag them in from another list. Display
' order is the order of the panel's Controls collection, and every reorder or sort swaps
' neighbours with SetChildIndex. A drag carries a DragDropData object holding the source panel and
' the items. DragEnter picks the effect by comparing that source with this panel against the two
' drop flags. DragDrop then either shifts the selected block in place through MoveUp/MoveDown or
' appends the incoming items. LastSelectedItem is the anchor for range selection; SelectOne,
' ControlKeySelect and SaveAsLastSelection set it, and SetUnSelected clears it.
Imports System.ComponentModel


Public Class ucMediaList

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FlowLayoutPanel1.Tag = Me

    End Sub

    Private bCopyOnly As Boolean
    <Description("Only allow copy from this list, not move"), DefaultValue(False), Browsable(True)> _
    Public Property CopyOnly() As Boolean
        Get
            Return bCopyOnly
        End Get
        Set(ByVal value As Boolean)
            bCopyOnly = value
        End Set
    End Property

    ''' <summary>
    ''' When False, DoMediaPanelDragDrop and AddMultipleMediaItems skip any item for which
    ''' IsSameMedia matches an existing item; AddMediaItem and AddMediaRange never check.
    ''' </summary>
    Private bAllowDuplicates As Boolean
    <Description("Allow duplicate items in list"), DefaultValue(False), Browsable(True)> _
    Public Property AllowDuplicates() As Boolean
        Get
            Return bAllowDuplicates
        End Get
        Set(ByVal value As Boolean)
            bAllowDuplicates = value
        End Set
    End Property

    ''' <summary>
    ''' Backs AllowDropFromSelf, which gates reordering by dragging within this same panel; it does
    ''' not change the panel's own AllowDrop.
    ''' </summary>
    Private bAllowDropToSelf As Boolean
    <Description("Allow resorting of items"), DefaultValue(False), Browsable(True)> _
    Public Property AllowDropFromSelf() As Boolean
        Get
            Return bAllowDropToSelf
        End Get
        Set(ByVal value As Boolean)
            bAllowDropToSelf = value
        End Set
    End Property

    Private bAllowDrop As Boolean
    <Description("Allow drop to list"), DefaultValue(False), Browsable(True)> _
    Public Property AllowDropFromOthers() As Boolean
        Get
            Return bAllowDrop
        End Get
        Set(ByVal value As Boolean)
            bAllowDrop = value
            ' The panel raises drag events only while its AllowDrop is True, and only this
            ' property sets it.
            FlowLayoutPanel1.AllowDrop = value
        End Set
    End Property

    ''' <summary>
    ''' When True, AddMediaItem, AddMediaRange and drops from another list are followed by
    ''' SortbyLabel, and the drop position is ignored; AddMultipleMediaItems does not sort.
    ''' </summary>
    Private bAutoSort As Boolean
    <Description("Allow sort the list after drop"), DefaultValue(False), Browsable(True)> _
   Public Property AutoSort() As Boolean
        Get
            Return bAutoSort
        End Get
        Set(ByVal value As Boolean)
            bAutoSort = value
        End Set
    End Property

    Private Sub FlowLayoutPanel1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FlowLayoutPanel1.DragDrop
        DoMediaPanelDragDrop(sender, e)
    End Sub

    Private Sub FlowLayoutPanel1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FlowLayoutPanel1.DragEnter
        DoMediaPanelDragEnter(sender, e)
    End Sub

    Private Sub FlowLayoutPanel1_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.DragLeave
        DoMediaPanelDragLeave(sender, e)
    End Sub

    Private Sub FlowLayoutPanel1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FlowLayoutPanel1.DragOver

    End Sub

    ''' <summary>
    ''' Only a DragDropData payload changes e.Effect; any other format leaves the effect as the
    ''' framework set it. Both allowed cases report Copy.
    ''' </summary>
    Private Sub DoMediaPanelDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim flp As System.Windows.Forms.FlowLayoutPanel = CType(sender, System.Windows.Forms.FlowLayoutPanel)

        ' See if the data includes media items.   
        If e.Data.GetDataPresent(GetType(DragDropData)) Then
            e.Effect = System.Windows.Forms.DragDropEffects.None
            Dim DDData As DragDropData = CType(e.Data.GetData(GetType(DragDropData)), DragDropData)

            If Object.ReferenceEquals(DDData.sourceFLP, flp) Then 'same control
                If Me.AllowDropFromSelf Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.None
                End If
            Else
                ' With drops from others disabled, the effect stays None from the reset above, so
                ' the drop is refused.
                If Me.AllowDropFromOthers Then
                    e.Effect = DragDropEffects.Copy
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assumes the payload is DragDropData, which DragEnter requires before it allows any drop.
    ''' </summary>
    Private Sub DoMediaPanelDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim DDData As DragDropData = CType(e.Data.GetData(GetType(DragDropData)), DragDropData)
        Dim flp As System.Windows.Forms.FlowLayoutPanel = CType(sender, System.Windows.Forms.FlowLayoutPanel)
   
        If Object.ReferenceEquals(DDData.sourceFLP, flp) Then 'same control
            If Me.AllowDropFromSelf Then
                ' e.X and e.Y are screen coordinates, so they are converted to the panel's client
                ' space before being compared with item locations.
                Dim nDropPos As Point = FlowLayoutPanel1.PointToClient(New Point(e.X, e.Y))
                Dim nFirstSelectedItem As Integer = -1
                Dim nInsertPos As Integer = -1
                Dim bHalf As Boolean = False

                ' Finds two indexes in one pass: the first selected item, and the first item whose
                ' bottom edge lies below the drop point. Only Y is compared, so the horizontal
                ' position within a row does not matter. bHalf marks a drop in the gap above that
                ' item. Example: items 50 high at Y 0, 50, 100 and a drop at Y 120 gives
                ' nInsertPos 2 with bHalf False.
                For idx As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
                    Dim item As ucMediaItem = CType(FlowLayoutPanel1.Controls.Item(idx), ucMediaItem)
                    If nFirstSelectedItem = -1 AndAlso item.Selected Then
                        nFirstSelectedItem = idx
                    End If

                    If nInsertPos = -1 Then
                        If nDropPos.Y < item.Location.Y + item.Size.Height Then
                            nInsertPos = idx
                            If nDropPos.Y < item.Location.Y Then
                                bHalf = True
                            End If
                        End If
                    End If

                    If nFirstSelectedItem <> -1 AndAlso nInsertPos <> -1 Then
                        Exit For
                    End If
                Next

                ' Nothing is selected, so there is nothing to move.
                If nFirstSelectedItem = -1 Then
                    Exit Sub
                End If

                ' A drop below the last item means the end of the list.
                If nInsertPos = -1 Then
                    nInsertPos = FlowLayoutPanel1.Controls.Count
                End If

                If nFirstSelectedItem = nInsertPos Then
                    Exit Sub
                End If

                ' Example: one selected item at 0 dropped onto item 2 (not in a gap) gives
                ' MoveDown(2-0-1+1) = 2, so it lands at index 2. In the gap above item 2 it gives
                ' MoveDown(1), which puts it just before that item. Selected at 4, dropped on 1,
                ' gives MoveUp(3).
                If nFirstSelectedItem = Math.Max(nFirstSelectedItem, nInsertPos) Then
                    MoveUp(nFirstSelectedItem - nInsertPos)
                Else
                    If bHalf Then
                        MoveDown(nInsertPos - nFirstSelectedItem - SelectedItems().Count)
                    Else
                        MoveDown(nInsertPos - nFirstSelectedItem - SelectedItems().Count + 1)
                    End If
                End If
            End If
            ' A drop from this same panel never adds items, whether or not reordering is allowed.
            Exit Sub
        End If

        ' Clearing the selection first leaves only the newly added items selected. The positioning
        ' step below relies on this to find them.
        Me.UnSelectAll()

        ' In Windows Forms, adding a control that already has a parent moves it out of that
        ' parent.
        For Each item As ucMediaItem In DDData.items
            If Me.AllowDuplicates Then
                flp.Controls.Add(item)
                item.Selected = True
                SaveAsLastSelection(item)
            Else ' No duplicates allowed
                Dim bNotDup As Boolean = True
                ' The check also covers items added earlier in this loop, so duplicates inside the
                ' payload are dropped too.
                For Each existingItem As ucMediaItem In flp.Controls
                    If existingItem.IsSameMedia(item) Then
                        bNotDup = False
                        Exit For
                    End If
                Next
                If bNotDup Then
                    flp.Controls.Add(item)
                    item.Selected = True
                    SaveAsLastSelection(item)
                End If
            End If
        Next

        If Me.AutoSort Then
            SortbyLabel()
        Else
            ' New items were appended at the end, so the first selected index is the first new
            ' item. Example: five existing items and two dropped give selected indexes 5 and 6. A
            ' drop on item 1 gives MoveUp(4), which moves both to indexes 1 and 2.
            Dim nDropPos As Point = FlowLayoutPanel1.PointToClient(New Point(e.X, e.Y))
            Dim nFirstSelectedItem As Integer = -1
            Dim nInsertPos As Integer = -1
            Dim bHalf As Boolean = False

            For idx As Integer = 0 To FlowLayoutPanel1.Controls.Count - 1
                Dim item As ucMediaItem = CType(FlowLayoutPanel1.Controls.Item(idx), ucMediaItem)
                If nFirstSelectedItem = -1 AndAlso item.Selected Then
                    nFirstSelectedItem = idx
                End If

                If nInsertPos = -1 Then
                    If nDropPos.Y < item.Location.Y + item.Size.Height Then
                        nInsertPos = idx
                        If nDropPos.Y < item.Location.Y Then
                            bHalf = True
                        End If
                    End If
                End If

                If nFirstSelectedItem <> -1 AndAlso nInsertPos <> -1 Then
                    Exit For
                End If
            Next

            If nFirstSelectedItem = -1 Then
                Exit Sub
            End If

            If nInsertPos = -1 Then
                nInsertPos = FlowLayoutPanel1.Controls.Count
            End If

            If nFirstSelectedItem = nInsertPos Then
                Exit Sub
            End If

            If nFirstSelectedItem = Math.Max(nFirstSelectedItem, nInsertPos) Then
                MoveUp(nFirstSelectedItem - nInsertPos)
            Else
                If bHalf Then
                    ' Here the new items are already at the end, so MoveDown finds no unselected
                    ' item below them and leaves them in place.
                    MoveDown(nInsertPos - nFirstSelectedItem - 1)
                Else
                    MoveDown(nInsertPos - nFirstSelectedItem)
                End If
            End If
        End If
    End Sub

    Private Sub DoMediaPanelDragLeave(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' This is the drag payload. sourceFLP is compared by reference to tell a reorder apart from a
    ''' drop from another list, and items are the controls to add.
    ''' </summary>
    Public Class DragDropData
        Public sourceFLP As System.Windows.Forms.FlowLayoutPanel
        Public items As List(Of ucMediaItem)
    End Class

    ''' <summary>
    ''' Adds without a duplicate check or a change of selection, then sorts ascending if AutoSort is
    ''' set.
    ''' </summary>
    Public Sub AddMediaRange(ByVal mia() As ucMediaItem)
        Me.FlowLayoutPanel1.Controls.AddRange(mia)
        If Me.AutoSort Then
            SortbyLabel()
        End If
    End Sub

    Public Sub AddMediaItem(ByVal mi As ucMediaItem)
        Me.FlowLayoutPanel1.Controls.Add(mi)
        If Me.AutoSort Then
            SortbyLabel()
        End If
    End Sub

    ''' <summary>
    ''' Removes every item from the panel; LastSelectedItem keeps whatever reference it held.
    ''' </summary>
    Public Sub Clear()
        Me.FlowLayoutPanel1.Controls.Clear()
    End Sub

    ''' <summary>
    ''' This is the anchor for shift-range selection. ShiftDownSelect reads it but never moves it,
    ''' so repeated shift-clicks pivot on the same item.
    ''' </summary>
    Private LastSelectedItem As ucMediaItem

    ''' <summary>
    ''' Selects every item from the anchor to mi inclusive, in panel order, and unselects all
    ''' others. Without an anchor, or when mi is the anchor, it behaves like a plain click.
    ''' </summary>
    Public Sub ShiftDownSelect(ByVal mi As ucMediaItem)
        If LastSelectedItem Is Nothing OrElse Object.ReferenceEquals(LastSelectedItem, mi) Then
            Me.SelectOne(mi)
            Exit Sub
        End If

        ' Finds which of the two comes first. bStart is True only if the anchor precedes mi. If
        ' the anchor is no longer in the panel, mi is reached first and the reverse walk is used.
        Dim bStart As Boolean = False
        For Each item As ucMediaItem In Me.FlowLayoutPanel1.Controls
            If Object.ReferenceEquals(LastSelectedItem, item) Then
                bStart = True
                Exit For
            End If
            If Object.ReferenceEquals(mi, item) Then
                bStart = False
                Exit For
            End If
        Next

        Dim bSelected As Boolean = False
        ' Example: with items A B C D E, anchor B and a click on D, the walk sets A off, B on, C
        ' on, D on (ending the run) and E off. Each item is repainted right after its state is
        ' set.
        If bStart Then
            For Each item As ucMediaItem In Me.FlowLayoutPanel1.Controls
                item.Selected = False
                If Object.ReferenceEquals(LastSelectedItem, item) Then
                    bSelected = True
                Else
                    If Object.ReferenceEquals(mi, item) Then
                        bSelected = False
                        item.Selected = True
                    End If
                End If

                If bSelected Then
                    item.Selected = True
                End If

                item.Refresh()
            Next
        Else
            ' This mirrors the forward walk from the end, for when mi lies above the anchor.
            For idx As Integer = Me.FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
                Dim item As ucMediaItem = CType(FlowLayoutPanel1.Controls.Item(idx), ucMediaItem)
                item.Selected = False
                If Object.ReferenceEquals(LastSelectedItem, item) Then
                    bSelected = True
                Else
                    If Object.ReferenceEquals(mi, item) Then
                        bSelected = False
                        item.Selected = True
                    End If
                End If

                If bSelected Then
                    item.Selected = True
                End If

                item.Refresh()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Goes through SetUnSelected so the anchor is cleared as well.
    ''' </summary>
    Public Sub UnSelectAll()
        For Each mi As ucMediaItem In Me.FlowLayoutPanel1.Controls
            Me.SetUnSelected(mi)
        Next
    End Sub

    ''' <summary>
    ''' Leaves the anchor unchanged.
    ''' </summary>
    Public Sub SelectAll()
        For Each mi As ucMediaItem In Me.FlowLayoutPanel1.Controls
            mi.Selected = True
        Next
    End Sub

    Public Sub SelectOne(ByVal mi As ucMediaItem)
        Me.UnSelectAll()
        mi.Selected = True
        SaveAsLastSelection(mi)
    End Sub

    ''' <summary>
    ''' Adds mi to the selection without clearing others and without toggling, and makes it the new
    ''' anchor.
    ''' </summary>
    Public Sub ControlKeySelect(ByVal mi As ucMediaItem)
        mi.Selected = True
        SaveAsLastSelection(mi)
    End Sub

    Public Sub SaveAsLastSelection(ByVal mi As ucMediaItem)
        LastSelectedItem = mi
    End Sub

    ''' <summary>
    ''' Clears the anchor only when the item being unselected is the anchor itself.
    ''' </summary>
    Public Sub SetUnSelected(ByVal mi As ucMediaItem)
        mi.Selected = False
        If Object.ReferenceEquals(mi, LastSelectedItem) Then
            LastSelectedItem = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns a Clone of each selected item in display order, leaving the originals in the panel.
    ''' SelectedItems returns the same items by reference.
    ''' </summary>
    Public Function ClonedSelectedItems() As List(Of ucMediaItem)
        Dim fp As New List(Of ucMediaItem)
        For Each mi As ucMediaItem In Me.FlowLayoutPanel1.Controls
            If mi.Selected = True Then
                fp.Add(mi.Clone)
            End If
        Next
        Return fp
    End Function

    Public Function SelectedItems() As List(Of ucMediaItem)
        Dim fp As New List(Of ucMediaItem)
        For Each mi As ucMediaItem In Me.FlowLayoutPanel1.Controls
            If mi.Selected = True Then
                fp.Add(mi)
            End If

        Next
        Return fp
    End Function

    ''' <summary>
    ''' Clicking the panel background, outside any item, clears the selection.
    ''' </summary>
    Private Sub FlowLayoutPanel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.Click
        UnSelectAll()
    End Sub

    ''' <summary>
    ''' Each cycle scans from the top and swaps every selected item with an unselected neighbour
    ''' above it. Because the scan goes downward, a contiguous block moves up one place per cycle.
    ''' Example: in [A, B*, C*, D] one cycle gives [B*, C*, A, D]. Items blocked at index 0 stay
    ''' put, so extra cycles do nothing.
    ''' </summary>
    Public Sub MoveUp(ByVal moveCount As Integer)
        For cyc As Integer = 1 To moveCount
            For idx As Integer = 0 To Me.FlowLayoutPanel1.Controls.Count - 1
                Dim upperItem As ucMediaItem
                Dim lowerItem As ucMediaItem
                Dim mediaItem As ucMediaItem = CType(FlowLayoutPanel1.Controls.Item(idx), ucMediaItem)
                If mediaItem.Selected Then
                    If idx = 0 Then
                        'go none
                    ElseIf CType(FlowLayoutPanel1.Controls.Item(idx - 1), ucMediaItem).Selected Then
                        'selected item above could not move, go none
                    Else
                        upperItem = CType(FlowLayoutPanel1.Controls.Item(idx - 1), ucMediaItem)
                        lowerItem = CType(FlowLayoutPanel1.Controls.Item(idx), ucMediaItem)

                        ' Moving the upper item to idx and then the lower item to idx-1 swaps the
                        ' pair.
                        FlowLayoutPanel1.Controls.SetChildIndex(upperItem, idx)
                        FlowLayoutPanel1.Controls.SetChildIndex(lowerItem, idx - 1)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' This mirrors MoveUp, scanning from the bottom so a selected block moves down one place per
    ''' cycle and stops at the end.
    ''' </summary>
    Public Sub MoveDown(ByVal moveCount As Integer)
        For cyc As Integer = 1 To moveCount
            For idx As Integer = Me.FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
                Dim upperItem As ucMediaItem
                Dim lowerItem As ucMediaItem
                Dim mediaItem As ucMediaItem = CType(FlowLayoutPanel1.Controls.Item(idx), ucMediaItem)
                If mediaItem.Selected Then
                    If idx = Me.FlowLayoutPanel1.Controls.Count - 1 Then
                        'end of line, go none
                    ElseIf CType(FlowLayoutPanel1.Controls.Item(idx + 1), ucMediaItem).Selected Then
                        'selected item below could not move, go none
                    Else
                        upperItem = CType(FlowLayoutPanel1.Controls.Item(idx + 1), ucMediaItem)
                        lowerItem = CType(FlowLayoutPanel1.Controls.Item(idx), ucMediaItem)
                        FlowLayoutPanel1.Controls.SetChildIndex(upperItem, idx)
                        FlowLayoutPanel1.Controls.SetChildIndex(lowerItem, idx + 1)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' A bubble sort that compares lblFileName.Text without regard to case. Each outer pass carries
    ''' the smallest remaining name up to index idx. Only a strictly smaller name swaps, so equal
    ''' names keep their relative order.
    ''' </summary>
    Public Sub SortASC()
        For idx As Integer = 0 To Me.FlowLayoutPanel1.Controls.Count - 1
            For idx2 As Integer = Me.FlowLayoutPanel1.Controls.Count - 1 To idx + 1 Step -1
                Dim checkItem As ucMediaItem = CType(FlowLayoutPanel1.Controls.Item(idx2 - 1), ucMediaItem)
                Dim originalItem As ucMediaItem = CType(FlowLayoutPanel1.Controls.Item(idx2), ucMediaItem)
                If String.Compare(originalItem.lblFileName.Text, checkItem.lblFileName.Text, True) < 0 Then
                    'swap
                    FlowLayoutPanel1.Controls.SetChildIndex(checkItem, idx2)
                    FlowLayoutPanel1.Controls.SetChildIndex(originalItem, idx2 - 1)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' This mirrors SortASC with the comparison reversed, so the largest name rises to the top.
    ''' </summary>
    Public Sub SortDESC()
        For idx As Integer = 0 To Me.FlowLayoutPanel1.Controls.Count - 1
            For idx2 As Integer = Me.FlowLayoutPanel1.Controls.Count - 1 To idx + 1 Step -1
                Dim checkItem As ucMediaItem = CType(FlowLayoutPanel1.Controls.Item(idx2 - 1), ucMediaItem)
                Dim originalItem As ucMediaItem = CType(FlowLayoutPanel1.Controls.Item(idx2), ucMediaItem)
                If String.Compare(originalItem.lblFileName.Text, checkItem.lblFileName.Text, True) > 0 Then
                    'swap
                    FlowLayoutPanel1.Controls.SetChildIndex(checkItem, idx2)
                    FlowLayoutPanel1.Controls.SetChildIndex(originalItem, idx2 - 1)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Always sorts ascending; the AutoSort paths call it.
    ''' </summary>
    Public Sub SortbyLabel()
        Me.SortASC()
    End Sub

    ''' <summary>
    ''' Applies the same duplicate rule as a drop but changes no selection, does no sorting and
    ''' appends everything at the end.
    ''' </summary>
    Public Sub AddMultipleMediaItems(ByVal items As List(Of ucMediaItem))
        For Each item As ucMediaItem In items
            If Me.AllowDuplicates Then
                Me.FlowLayoutPanel1.Controls.Add(item)
            Else
                Dim bNotDup As Boolean = True
                For Each existingMI As ucMediaItem In FlowLayoutPanel1.Controls
                    If existingMI.IsSameMedia(item) = True Then
                        bNotDup = False
                        Exit For
                    End If
                Next
                If bNotDup Then
                    FlowLayoutPanel1.Controls.Add(item)
                End If
            End If
        Next
    End Sub

End Class
