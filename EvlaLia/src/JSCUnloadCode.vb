''' <summary>
''' Holds one block of unload script, which SetCode replaces whole and MakeJSCode returns unchanged.
''' </summary>
Public Class JSCUnloadCode
  Inherits JSComponent
  Protected JSCode As String
  Public Sub New()
    myType = jscType.jsc_unload_code
  End Sub
  Public Sub SetCode(ByVal code As String)
    Me.JSCode = code
  End Sub
  Public Overrides Function MakeJSCode() As String
    Return Me.JSCode
  End Function
End Class
