' Handles the template panel's buttons by passing each action on to Main, DialogExportLayout or
' LayoutImportExport, and hands Main.DataManager to every export and import call. Both delete
' handlers first collect grid rows into a list, then pass that list with Main.DGVTemplates to
' Main.TemplateDeleteRows in one call. A failed import shows its message in a dialog.
Imports System.Windows.Forms.VisualStyles
Public Class UCTemplatePanel

    Private Sub btnNewTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewTemplate.Click
        Main.TemplateNewRow()
    End Sub

    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        ' Only rows marked Selected go into the list; if none are selected, an empty list is still
        ' passed to TemplateDeleteRows.
        Dim RowList As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVTemplates.DGV.Rows
            If row.Selected Then
                RowList.Add(row)
            End If
        Next

        Main.TemplateDeleteRows(Main.DGVTemplates, RowList)
    End Sub
    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Dim RowList As New List(Of DataGridViewRow)
        ' Every row in the grid is added, regardless of selection.
        For Each row As DataGridViewRow In Main.DGVTemplates.DGV.Rows
            RowList.Add(row)
        Next
        Main.TemplateDeleteRows(Main.DGVTemplates, RowList)
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        DialogExportLayout.ShowExportDialog(Main.DataManager)
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim failMsg As String = ""

        ' On a False result, the dialog text is "Import failed, " followed by failMsg as it stands
        ' after the call.
        If Not LayoutImportExport.PerformImport(Main.DataManager, failMsg) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Import failed, " + failMsg, "")
        End If
    End Sub

    Private Sub btnImportSample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportSample.Click
        Dim failMsg As String = ""

        If Not LayoutImportExport.PerformImportSample(Main.DataManager, failMsg) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Import failed, " + failMsg, "")
        End If
    End Sub

    Private Sub btnLayoutDesigner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLayoutDesigner.Click
        Main.LayoutDesigner()
    End Sub
End Class
