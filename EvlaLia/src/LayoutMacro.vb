<Serializable()> _
Public Class LayoutMacro

    Public Name As String = ""
    Public Filename As String = "" 'Full file name for the macro source file.
    Public ContentRoot As String = "" 'Root path for the files that are referenced in the macro.

    Public Sub New()
    End Sub

    Public Sub New(ByVal source As LayoutMacro)
        CopyProperties(source)
    End Sub

    ''' <summary>
    ''' Copies the three strings field by field. The source must not be Nothing, and the result is
    ''' always True.
    ''' </summary>
    Public Function CopyProperties(ByVal source As LayoutMacro) As Boolean
        Name = source.Name
        Filename = source.Filename
        ContentRoot = source.ContentRoot
        Return True
    End Function

End Class
