''' <summary>
''' Emits one tab-indented JavaScript line that schedules HandlerName after TimerMS milliseconds. It
''' uses setTimeout when OneTime is True (runs once) and setInterval otherwise (repeats);
''' HandlerName is inserted verbatim, so False, tick, 500 gives setInterval(tick,500);.
''' </summary>
Public Class JSCTimer
    Inherits JSComponent

    Private mOneTime As Boolean = False
    Public Property OneTime() As Boolean
        Get
            Return mOneTime
        End Get
        Set(ByVal value As Boolean)
            mOneTime = value
        End Set
    End Property
    Public HandlerName As String
    Public TimerMS As Integer

    Public Sub New()
        myType = jscType.jsc_timer
    End Sub

    Public Overrides Function MakeJSCode() As String
        Dim resultStr As String = ""

        If mOneTime = True Then
            resultStr = vbTab + "setTimeout(" + HandlerName + "," + TimerMS.ToString + ");" + vbCrLf
        Else
            resultStr = vbTab + "setInterval(" + HandlerName + "," + TimerMS.ToString + ");" + vbCrLf
        End If

        Return resultStr

    End Function
End Class
