''' <summary>
''' Accumulates JavaScript function source through SetCode, AddLine and AppendCode, and MakeJSCode
''' returns it unchanged.
''' </summary>
Public Class JSCFunctions
    Inherits JSComponent

    Protected JSCode As String

    Public Sub New()
        myType = JSComponent.jscType.jsc_function
    End Sub

    Public Sub SetCode(ByVal code As String)
        JSCode = code
    End Sub
    Public Sub AddLine(ByVal line As String)
        ' JSCode starts as Nothing, which VB concatenation treats as empty, so the first AddLine
        ' needs no prior SetCode.
        JSCode = JSCode + line + vbCrLf
    End Sub
    Public Sub AppendCode(ByVal code As String)
        JSCode += code
    End Sub
    Public Sub ClearCode(ByVal code As String)
        JSCode = ""
    End Sub
    Public Sub AppendCodeIndex(ByVal code As String, ByVal spaceCount As String)
        JSCode += code
    End Sub
    Public Overrides Function MakeJSCode() As String
        Return JSCode
    End Function
End Class
