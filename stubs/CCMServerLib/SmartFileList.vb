' Stands in for CCMServerLib's SmartFileList and SmartFileItem: a list of files with their sizes.

''' <summary>One file: FullName as given (it may hold a folder), Size in bytes, Tag for the caller.</summary>
Public Class SmartFileItem
    Public FullName As String
    Public Size As Long
    Public Tag As Object

    Public Sub New(ByVal fullName As String, ByVal size As Long)
        Me.FullName = fullName
        Me.Size = size
    End Sub

    ''' <summary>The file name without its folder ("\" or "/" separated).</summary>
    Public ReadOnly Property Name As String
        Get
            Return IO.Path.GetFileName(FullName.Replace("\"c, "/"c))
        End Get
    End Property
End Class

''' <summary>Files compared by name (not folder), ignoring case.</summary>
Public Class SmartFileList
    Public List As New List(Of SmartFileItem)

    Public Sub Add(ByVal name As String, ByVal size As Long)
        List.Add(New SmartFileItem(name, size))
    End Sub

    Public Sub Add(ByVal item As SmartFileItem)
        List.Add(item)
    End Sub

    Public Sub Clear()
        List.Clear()
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    Public Function TotalFileSize() As Long
        Return List.Sum(Function(f) f.Size)
    End Function

    Public Sub RemoveFilesByName(ByVal name As String)
        List.RemoveAll(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
    End Sub

    Public Function FileInList(ByVal name As String) As Boolean
        Return List.Exists(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>A new list of copies of the items (same names, sizes and tags).</summary>
    Public Function Clone() As SmartFileList
        Dim c As New SmartFileList
        c.List.AddRange(List.Select(Function(f) New SmartFileItem(f.FullName, f.Size) With {.Tag = f.Tag}))
        Return c
    End Function

    ''' <summary>
    ''' The items of this list that other does not hold, compared by file name (byName) or by full
    ''' name, and without regard to case when ignoreCase is set.
    ''' </summary>
    Public Function NotInThisList(ByVal other As SmartFileList, ByVal byName As Boolean, ByVal ignoreCase As Boolean) As SmartFileList
        Dim cmp As StringComparison = If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
        Dim key As Func(Of SmartFileItem, String) = Function(f) If(byName, f.Name, f.FullName)
        Dim result As New SmartFileList
        result.List.AddRange(List.Where(Function(f) Not other.List.Exists(Function(o) String.Equals(key(o), key(f), cmp))))
        Return result
    End Function
End Class
