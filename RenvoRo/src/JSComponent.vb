''' <summary>
''' Base class for components that emit JavaScript: each subclass sets myType in its constructor and
''' supplies its code text through MakeJSCode.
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
    Protected myType As jscType = jscType.jsc_unknown
    Public ReadOnly Property ComponentType() As jscType
        Get
            Return myType
        End Get
    End Property
    Public MustOverride Function MakeJSCode() As String
End Class
