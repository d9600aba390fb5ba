''' <summary>
''' Lets the user pick a layout and exports it with LayoutImportExport.PerformExport.
''' </summary>
Public Class DialogExportLayout

    Public Shared Sub ShowExportDialog(ByVal dm As DataManagerQS)
        Using dlg As New DialogExportLayout
            For Each r As DataRow In dm.DataTableTemplateInfo.Table.Rows
                dlg.cbLayout.Items.Add(dm.DataTableTemplateInfo.GetData(r, DTTemplateInfo.cIndex.template_name, ""))
            Next
            ' Items.Count converts to Boolean here, so any nonzero count preselects the first
            ' layout.
            If dlg.cbLayout.Items.Count Then dlg.cbLayout.SelectedIndex = 0
            ' With no layouts SelectedIndex stays -1, so pressing OK still exports nothing.
            If dlg.ShowDialog(Main) <> System.Windows.Forms.DialogResult.OK OrElse dlg.cbLayout.SelectedIndex < 0 Then Return

            Dim errmsg As String = ""
            ' The layout is exported by its shown name; whatever errmsg holds afterwards is added
            ' to the failure message.
            If Not LayoutImportExport.PerformExport(dm, dlg.cbLayout.Text, errmsg) Then
                CodeProject.Dialog.MsgBox.Show(Main, "Export failed, " + errmsg, "")
            End If
        End Using
    End Sub
End Class
