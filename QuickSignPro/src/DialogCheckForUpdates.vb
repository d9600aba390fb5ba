Imports CLAppUpdate

''' <summary>
''' Asks the update server, as Main does at start, whether an update is available and shows the
''' answer.
''' </summary>
Public Class DialogCheckForUpdates

    Private Sub DialogCheckForUpdates_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        lblStatus.Text = "Checking for updates ..."
        Dim cver As String = Application.ProductVersion.Replace(".", "")
        Dim uc As New UpdateChecker
        AddHandler uc.UpdateCompleted, AddressOf CheckUpdateComplete
        uc.StartCheckUpdate(My.Settings.UpdateAddress + "/update.php?v=" & cver & "&id=" & My.Settings.UpdateID)
    End Sub

    Private Delegate Sub CheckUpdateCompleteDelegate(ByVal r As UpdateChecker.UpdateResult)
    Private Sub CheckUpdateComplete(ByVal r As UpdateChecker.UpdateResult)
        ' UpdateCompleted may be raised on another thread, so the method calls itself again
        ' through Invoke on the UI thread before touching lblStatus.
        If Me.InvokeRequired Then
            Me.Invoke(New CheckUpdateCompleteDelegate(AddressOf CheckUpdateComplete), r)
        ElseIf r.gotError Then
            lblStatus.Text = "Unable to check for updates."
        ElseIf r.updateObj.update_available Then
            lblStatus.Text = "An update is available."
        Else
            lblStatus.Text = "No update is available."
        End If
    End Sub
End Class
