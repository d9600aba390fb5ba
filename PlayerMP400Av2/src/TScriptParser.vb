Public Class TScriptParser
    ''' <summary>
    ''' One line of a player script as run_script executes it: the keyword (DELAY, GET, GET_MATCH,
    ''' LABEL, SET, TEXT, GOTO, EXIT_SCRIPT_FAIL, EXIT_SCRIPT_SUCCESS), its parameters in order, the
    ''' script line it came from, and whether it is a LABEL (whose parms(0) is the label name).
    ''' </summary>
    Public Class TScriptCommand
        Public cmd As String
        Public parms As New List(Of String)
        Public line_count As Integer
        Public isLabel As Boolean
    End Class
End Class
