' Stands in for Oli.Controls.DragDropListBox: a ListBox whose items can be reordered by dragging them.
Namespace Oli.Controls

    Public Class DragDropListBox
        Inherits ListBox

        Private dragItem As Object

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim i As Integer = IndexFromPoint(e.Location)
            dragItem = If(i >= 0, Items(i), Nothing)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If AllowDrop AndAlso e.Button = MouseButtons.Left AndAlso dragItem IsNot Nothing Then
                DoDragDrop(dragItem, DragDropEffects.Move)
                dragItem = Nothing
            End If
        End Sub

        Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
            MyBase.OnDragOver(e)
            If dragItem IsNot Nothing Then e.Effect = DragDropEffects.Move
        End Sub

        Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
            MyBase.OnDragDrop(e)
            ' DoDragDrop blocks until the drop, so dragItem is still the dragged item here.
            Dim item As Object = dragItem
            If item Is Nothing Then Return
            Dim target As Integer = IndexFromPoint(PointToClient(New Point(e.X, e.Y)))
            Items.Remove(item)
            If target < 0 OrElse target > Items.Count Then target = Items.Count
            Items.Insert(target, item)
            ClearSelected()
            SetSelected(target, True)
        End Sub
    End Class

End Namespace
