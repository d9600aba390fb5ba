''' <summary>
''' Holds a key name, a display label and an optional payload; list controls show the label through
''' ToString, while equality and hashing use Name alone.
''' </summary>
Public Class CBoxItem
    Public Name As String = ""
    Public FriendlyName As String = ""
    Public Tag As Object = Nothing

    Public Sub New(ByVal name As String, ByVal friendly_name As String, Optional ByVal Tag As Object = Nothing)
        Me.Name = name
        Me.FriendlyName = friendly_name
        Me.Tag = Tag
    End Sub

    Public Overrides Function ToString() As String
        Return Me.FriendlyName
    End Function

    ''' <summary>
    ''' Runtime types must match exactly, so a subclass never equals a base instance with the same
    ''' Name; FriendlyName and Tag play no part.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing OrElse Me.GetType IsNot obj.GetType Then
            Return False
        End If

        Dim item As CBoxItem = obj
        Return Me.Name = item.Name
    End Function

    Public Overrides Function GetHashCode() As Integer
        If String.IsNullOrEmpty(Me.Name) Then
            Return 0
        End If
        Return Me.Name.GetHashCode()
    End Function

    ''' <summary>
    ''' Example: name "A" with a 60-character description gives "A - " plus the description's first
    ''' 48 characters, while an empty description returns the name unchanged.
    ''' </summary>
    Public Shared Function MakeFriendlyName(ByVal name As String, ByVal description As String) As String
        Dim ret As String = name
        If description.Length > 0 Then
            If description.Length > 48 Then
                description = description.Remove(48)
            End If
            ret = name + " - " + description
        End If
        Return ret
    End Function

End Class
