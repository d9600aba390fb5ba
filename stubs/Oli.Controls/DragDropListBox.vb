' Stands in for Oli.Controls.DragDropListBox: the program uses only the members of ListBox.
Namespace Oli.Controls

    Public Class DragDropListBox
        Inherits ListBox
    End Class

End Namespace
