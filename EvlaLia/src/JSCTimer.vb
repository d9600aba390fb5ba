''' <summary>
''' Emits one tab-indented JavaScript line that schedules the function named by HandlerName after
''' TimerMS milliseconds. HandlerName is inserted as written, as a bare identifier, and the
''' constructor tags the component as a timer.
''' </summary>
Public Class JSCTimer
  Inherits JSComponent
  Public HandlerName As String
  Public TimerMS As Integer
  Private mOneTime As Boolean = False
  Public Sub New()
    myType = jscType.jsc_timer
  End Sub

  Public Property OneTime() As Boolean
    Get
      Return mOneTime
    End Get
    Set(ByVal value As Boolean)
      mOneTime = value
    End Set
  End Property

  Public Overrides Function MakeJSCode() As String
    Dim b As String = ""
    ' OneTime picks setTimeout (runs once) over setInterval (repeats). HandlerName "tick" with 500
    ' gives setInterval(tick,500);.
    If OneTime Then
      ' TimerMS is written as plain integer text, so zero or negative values are emitted
      ' unchanged.
      b = vbTab & "setTimeout(" & HandlerName & "," & TimerMS & ");" & vbCrLf
    Else
      b = vbTab & "setInterval(" & HandlerName & "," & TimerMS & ");" & vbCrLf
    End If
    Return b
  End Function
End Class
