''' <summary>
''' A small modal dialog whose LayoutName property reads and writes the text box directly, so a
''' caller can preset a name, show the dialog and read the edited text back; the OK and Cancel
''' buttons set DialogResult and close it.
''' </summary>
Public Class DialogLayoutSaveAs


    Public Property LayoutName() As String
        Get
            Return tbLayoutName.Text
        End Get
        Set(ByVal value As String)
            tbLayoutName.Text = value
        End Set
    End Property


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
