''' <summary>
''' Holds a display name and a file name, both starting as empty strings rather than Nothing.
''' </summary>
Public Class ExternalFileRef
  Public Name As String = ""
  Public FileName As String = ""
  Public Sub New()
  End Sub
  Public Sub New(ByVal name As String, ByVal fileName As String)
    Me.Name = name
    Me.FileName = fileName
  End Sub
End Class
