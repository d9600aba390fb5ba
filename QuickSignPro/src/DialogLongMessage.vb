''' <summary>
''' Shows a message too long for a message box in a scrolling text box.
''' </summary>
Public Class DialogLongMessage

    Public Sub SetTitleAndMessage(ByVal title As String, ByVal msg As String)
        Me.Text = title
        tbMessage.Text = msg
    End Sub
End Class
