''' <summary>
''' Base for pieces of generated JavaScript. Each subclass overwrites the jsc_unknown set here with
''' its own myType and returns its script from MakeJSCode.
''' </summary>
Public MustInherit Class JSComponent
  Public Enum jscType
    jsc_unknown
    jsc_variable
    jsc_function
    jsc_timer
    jsc_init_code
    jsc_unload_code
    jsc_xml_request_chain
  End Enum
  Protected myType As jscType
  Public MustOverride Function MakeJSCode() As String
  Protected Sub New()
    Me.myType = jscType.jsc_unknown
  End Sub
  Public ReadOnly Property ComponentType() As jscType
    Get
      Return myType
    End Get
  End Property
End Class
