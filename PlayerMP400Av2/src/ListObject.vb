''' <summary>
''' Stores name/id pairs in a linked list of ListItem structures. Add works as an upsert: a matching
''' name takes the new id, otherwise a matching id takes the new name, otherwise the pair is
''' appended. When nothing matches, LookUp returns "UNKNOWN" and the Find overloads return an empty
''' ListItem.
''' </summary>
Public Class ListObject


    Structure ListItem
        Dim name As String
        Dim id As Integer
    End Structure

    Dim LList As LinkedList(Of ListItem)

    Sub New()
        LList = New LinkedList(Of ListItem)
    End Sub

    Function Add(ByVal name As String, ByVal id As Integer) As ListItem
        For Each li As ListItem In Me.LList
            If (li.name = name) Then
                ' ListItem is a structure, so li is a copy. Find locates the node by value
                ' equality, and the changed copy is written back through node.Value.
                Dim node As LinkedListNode(Of ListItem) = Me.LList.Find(li)
                li.id = id
                node.Value = li
                Return li
            End If
        Next li

        ' With ("a", 1) stored, Add("b", 1) renames that entry to ("b", 1) rather than appending a
        ' new one.
        For Each li As ListItem In Me.LList
            If (li.id = id) Then
                Dim node As LinkedListNode(Of ListItem) = Me.LList.Find(li)
                li.name = name
                node.Value = li
                Return li
            End If
        Next li

        Dim ltmp As ListItem
        ltmp.name = name
        ltmp.id = id
        Me.LList.AddLast(ltmp)
        Return ltmp

    End Function

    Function LookUp(ByVal id As Integer) As String
        For Each li As ListItem In Me.LList
            If (li.id = id) Then
                Return li.name
            End If
        Next li
        Return "UNKNOWN"
    End Function

    Function Find(ByVal id As Integer) As ListItem
        For Each li As ListItem In Me.LList
            If (li.id = id) Then
                Return li
            End If
        Next li
    End Function

    Function Find(ByVal name As String) As ListItem
        For Each li As ListItem In Me.LList
            If (li.name = name) Then
                Return li
            End If
        Next li
    End Function


End Class
