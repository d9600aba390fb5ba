''' <summary>
''' Shows the name, version and description of an XAPPDef in one shared dialog instance: ShowInfo
''' fills the labels and text box, then opens it modally, and OK sets DialogResult to OK and closes
''' it.
''' </summary>
Public Class DialogXAPPInfo
    Private Shared DLG As New DialogXAPPInfo
    Public Shared Sub ShowInfo(ByVal xd As XAPPDef)
        DLG.lblName.Text = "Name: " & xd.FriendlyName
        DLG.lblVersion.Text = "Verision: " & xd.VersionString
        DLG.tbDescription.Text = xd.Description
        DLG.ShowDialog()
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
