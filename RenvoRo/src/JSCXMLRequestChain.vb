''' <summary>
''' Registers as the XML request chain component kind, but MakeJSCode contributes an empty string.
''' </summary>
Public Class JSCXMLRequestChain
    Inherits JSComponent

    Public Sub New()
        myType = jscType.jsc_xml_request_chain
    End Sub


    Public Overrides Function MakeJSCode() As String
        Return ""
    End Function
End Class
