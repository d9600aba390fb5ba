' Shows a modal dialog that previews a bundled HTML template in a browser control and reports OK
' or Cancel through DialogResult.
Imports System.Windows.Forms
Public Class DialogTemplateOptions

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogTemplateOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim path As String = System.AppDomain.CurrentDomain.BaseDirectory()
        ' BaseDirectory ends with a separator, so plain concatenation gives the templates folder
        ' next to the executable.
        path = path + "templates\template0000.html"
        ' ReadAllBytes throws when the template file is missing.
        Dim fs As New System.IO.MemoryStream(System.IO.File.ReadAllBytes(path))
        Me.WebBrowser1.DocumentStream = fs
    End Sub
End Class
