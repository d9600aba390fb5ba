''' <summary>
''' Two plain settings holders with identical public fields, one for an idle loop and one for a
''' single button; each constructor starts the holder disabled with empty strings, so no string
''' field begins as Nothing.
''' </summary>
Public Class MP500IdleLoopConfig
    Public Enabled As Boolean
    Public SourceType As String
    Public SourceValue As String
    Public PlayMode As String

    Sub New()
        Enabled = False
        SourceType = ""
        SourceValue = ""
        PlayMode = ""
    End Sub
End Class

Public Class MP500SingleButtonConfig
    Public Enabled As Boolean
    Public SourceType As String
    Public SourceValue As String
    Public PlayMode As String

    Sub New()
        Enabled = False
        SourceType = ""
        SourceValue = ""
        PlayMode = ""
    End Sub
End Class
