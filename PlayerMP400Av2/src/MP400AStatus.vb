''' <summary>
''' One report of a command to its caller's StatusCallBack: progress, result or completion.
''' extStatusObj holds the es_* object of the status code, userDataObj what the caller passed in.
''' </summary>
Public Class MP400AStatus
    Public command_name As String
    Public status_code As MP400ACommander.StatusCode
    Public message As String
    Public extStatusObj As Object
    Public userDataObj As Object

    Public Sub New(ByVal command_name As String, ByVal status_code As MP400ACommander.StatusCode, ByVal message As String, ByVal extStatusObj As Object, ByVal userDataObj As Object)
        Me.command_name = command_name
        Me.status_code = status_code
        Me.message = message
        Me.extStatusObj = extStatusObj
        Me.userDataObj = userDataObj
    End Sub
End Class
