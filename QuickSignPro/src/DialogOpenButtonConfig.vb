' Shows a modal dialog listing the button configurations held in
' Main.DataManager.DataTableButtonConfig, using the first column of each row as the name. The
' dialog lets the user choose one name or delete one or all configurations. A caller reads
' SelectedConfiguration after an OK result, and OK is refused until a name is highlighted. Each
' delete marks rows in the in-memory table, saves them with ApplyChangesToDB, and updates the list
' only if the save succeeds. On failure the rows are restored with RejectChanges and the error
' text is shown.
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Drawing.Design.UITypeEditor
Imports System.Drawing.Printing
Imports CodeProject.Dialog

Public Class DialogOpenButtonConfig

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Me.SelectedConfiguration.Length = 0 Then
            MsgBox.Show(Me, "Please highlight a configuration", "")
            Exit Sub
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogOpenButtonConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim drCurrent As DataRow
        Dim dt As DTButtonConfig = Main.DataManager.DataTableButtonConfig
        ListBox1.Items.Clear()
        For Each drCurrent In dt.Table.Rows
            ListBox1.Items.Add(drCurrent.Item(0))
        Next
        ' An empty table closes the dialog straight away with Cancel, so the caller never receives
        ' an OK with nothing to pick.
        If ListBox1.Items.Count = 0 Then
            MsgBox.Show(Me, "No configurations available", "")
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Function SelectedConfiguration() As String
        ' SelectedIndex is -1 when nothing is highlighted, and the empty string returned then is
        ' the "no selection" value that OK and Delete test for.
        If ListBox1.SelectedIndex <> -1 Then
            Return ListBox1.Items(ListBox1.SelectedIndex)
        Else
            Return ""
        End If
    End Function

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim name As String
        Dim drCurrent As DataRow
        Dim dt As DTButtonConfig
        Dim strError As String

        name = SelectedConfiguration()
        If name.Length = 0 Then
            MsgBox.Show(Me, "Please highlight a configuration", "")
            Exit Sub
        End If

        dt = Main.DataManager.DataTableButtonConfig
        strError = ""
        ' Rows.Find searches by primary key, so it relies on the key holding the same value shown
        ' in the list; if no row matches, nothing changes.
        drCurrent = dt.Table.Rows.Find(name)
        If Not IsNothing(drCurrent) Then
            drCurrent.Delete()
            If dt.ApplyChangesToDB(strError) Then
                ListBox1.Items.Remove(name)
            Else
                ' Restores the deleted row, so the table again matches both the database and the
                ' list.
                drCurrent.RejectChanges()
                MsgBox.Show(Me, strError, "")
            End If
        End If
    End Sub

    Private Sub btnDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAll.Click
        Dim drCurrent As DataRow
        Dim dt As DTButtonConfig = Main.DataManager.DataTableButtonConfig
        Dim strError As String = ""

        Dim res As DialogResult = MsgBox.Show(Me, "Are you sure you want to delete all?", "", MessageBoxButtons.YesNo)
        If res = DialogResult.Yes Then
            For Each drCurrent In dt.Table.Rows
                drCurrent.Delete()
            Next
            If dt.ApplyChangesToDB(strError) Then
                ListBox1.Items.Clear()
            Else
                ' Only rows still marked Deleted are restored, undoing the whole batch after a
                ' failed save.
                For Each drCurrent In dt.Table.Rows
                    If drCurrent.RowState = DataRowState.Deleted Then drCurrent.RejectChanges()
                Next
                MsgBox.Show(Me, strError, "")
                ' Leaves the dialog open so the user sees the list unchanged.
                Exit Sub
            End If

            ' Closes as Cancel after a successful delete-all, so no configuration is returned.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If

    End Sub
End Class
