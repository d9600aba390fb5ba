''' <summary>
''' Holds one block of initialization code, which SetCode replaces whole and MakeJSCode returns
''' unchanged.
''' </summary>
Public Class JSCInitCode
    Inherits JSComponent

    Protected JSCode As String
    Public Sub New()
        myType = JSComponent.jscType.jsc_init_code
    End Sub
    Public Sub SetCode(ByVal code As String)
        JSCode = code
    End Sub

    Public Overrides Function MakeJSCode() As String
        Return JSCode
    End Function
End Class
