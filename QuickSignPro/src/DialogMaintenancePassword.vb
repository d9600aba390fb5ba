''' <summary>
''' Asks for the maintenance password; the caller checks tbPassword.Text after OK.
''' </summary>
Public Class DialogMaintenancePassword

    Private Sub DialogMaintenancePassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        tbPassword.Text = ""
    End Sub
End Class
