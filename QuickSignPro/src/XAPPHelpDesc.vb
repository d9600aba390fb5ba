''' <summary>
''' Holds one help entry for XAPPDef: an integer type and a path.
''' </summary>
Public Class XAPPHelpDesc
    Public HelpType As Integer
    Public Path As String

    Public Sub New()

    End Sub

End Class
