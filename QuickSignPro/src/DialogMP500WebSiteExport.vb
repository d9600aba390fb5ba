''' <summary>
''' Lets the user choose a base folder for a website export and reports OK or Cancel to the caller
''' through DialogResult. The browse handler puts the chosen path into tbWebsiteFolder.
''' </summary>
Public Class DialogMP500WebSiteExport

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        Dim folderBrowserDialog1 As New FolderBrowserDialog()

        folderBrowserDialog1.ShowNewFolderButton = True

        Dim result As DialogResult = folderBrowserDialog1.ShowDialog()
        Dim path As String = ""

        If result = DialogResult.OK Then

            ' Rejects a drive root: a path such as C:\ is exactly 3 characters long, so a
            ' selection that short shows a message and leaves tbWebsiteFolder unchanged.
            If (folderBrowserDialog1.SelectedPath.Length <= 3) Then

                MessageBox.Show(Me, "Website base directory must not be a root directory. Choose a different directory.", "")
                Exit Sub

            End If

            Me.tbWebsiteFolder.Text = folderBrowserDialog1.SelectedPath

        End If

    End Sub
End Class
