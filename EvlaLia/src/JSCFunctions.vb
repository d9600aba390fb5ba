''' <summary>
''' Accumulates raw function script in JSCode and returns it unchanged from MakeJSCode. AddLine ends
''' each line with CRLF, while AppendCode adds text as it is.
''' </summary>
Public Class JSCFunctions
  Inherits JSComponent
  Protected JSCode As String
  Public Sub New()
    myType = jscType.jsc_function
  End Sub
  Public Sub SetCode(ByVal code As String)
    Me.JSCode = code
  End Sub
  Public Sub AddLine(ByVal line As String)
    Me.JSCode &= line & vbCrLf

  End Sub
  Public Sub AppendCode(ByVal code As String)
    Me.JSCode &= code
  End Sub
  Public Sub ClearCode(ByVal code As String)
    Me.JSCode = ""
  End Sub
  Public Sub AppendCodeIndex(ByVal code As String, ByVal spaceCount As String)
    Me.JSCode &= code
  End Sub
  Public Overrides Function MakeJSCode() As String
    ' This returns Nothing if no code was ever set or appended.
    Return Me.JSCode
  End Function
End Class
