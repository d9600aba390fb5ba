''' <summary>
''' Asks for a player's MAC and IP address. OK closes only when both are valid; MACAddress comes
''' back as 12 lowercase hex digits without separators, the form player rows are keyed by.
''' </summary>
Public Class DialogAddPlayer

    Public ReadOnly Property MACAddress() As String
        Get
            Return tbMACAddress.Text.Trim().Replace(":", "").Replace("-", "").ToLower()
        End Get
    End Property

    Public ReadOnly Property IPAddress() As String
        Get
            Return tbIPAddress.Text.Trim()
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not System.Text.RegularExpressions.Regex.IsMatch(MACAddress, "^[0-9a-f]{12}$") Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid MAC address (ex. 00-16-E8-A1-B2-C3)", "")
            Return
        End If
        If Not System.Text.RegularExpressions.Regex.IsMatch(IPAddress, "^(\d{1,3})(\.\d{1,3}){3}$") OrElse Not System.Net.IPAddress.TryParse(IPAddress, Nothing) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid IP address (ex. 192.168.1.20)", "")
            Return
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
