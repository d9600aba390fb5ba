' Lets the user pick a playlist, a layout or fullscreen, and an optional timeout, and returns
' those choices through ByRef arguments. RunDialog resets the shared DLG instance with Init, shows
' it modally, and reads its controls only on OK. The OK handler keeps the dialog open until the
' timeout text parses as an integer, unless no timeout is checked.
Imports CodeProject.Dialog

Public Class DialogSelectPlaylistAndLayout

    ''' <summary>
    ''' RunDialog always initializes, shows and reads this shared instance, whichever instance it is
    ''' called on.
    ''' </summary>
    Private Shared DLG As New DialogSelectPlaylistAndLayout

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If (DLG.chkbNoTimeout.Checked = True) Then
            'Nothing to do
        Else
            Dim i = 0
            ' Any integer text passes, for example "60" or "-5"; "1.5" or an empty box keeps the
            ' dialog open.
            If Not Integer.TryParse(Me.tbTimeout.Text, i) Then
                MsgBox.Show("Please enter a valid timeout!", "")
                Exit Sub
            End If
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Function RunDialog(ByRef plName As String, ByRef layoutName As String, ByRef timeout As Integer) As DialogResult
        DLG.Init()
        Dim res = DLG.ShowDialog

        If res = Windows.Forms.DialogResult.OK Then
            plName = DLG.cboxPlaylist.Text
            ' The fullscreen entry is returned as an empty layout name.
            If DLG.cboxLayout.Text = "Fullscreen (no layout)" Then
                layoutName = ""
            Else
                layoutName = DLG.cboxLayout.Text
            End If
            If (DLG.chkbNoTimeout.Checked = True) Then
                timeout = 0
            Else
                Dim i = 0
                ' The OK handler has already checked this text, so i gets the parsed value.
                Integer.TryParse(DLG.tbTimeout.Text, i)
                timeout = i
            End If
        End If
        Return res
    End Function
    Private Sub Init()
        Dim DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo()
        Dim row As DataRow
        Me.cboxPlaylist.Items.Clear()
        ' Column 0 of each playlist row gives the name that is shown.
        For Each row In DTPlaylistInfo.Table.Rows
            Me.cboxPlaylist.Items.Add(row.Item(0))
        Next
        If (Me.cboxPlaylist.Items.Count <> 0) Then
            Me.cboxPlaylist.SelectedIndex = 0
        End If

        Dim DTTemplateInfo = Main.DataManager.DataTableTemplateInfo()
        Me.cboxLayout.Items.Clear()
        ' Fullscreen is added first, so the list is never empty and it is the default choice.
        Me.cboxLayout.Items.Add("Fullscreen (no layout)")
        For Each row In DTTemplateInfo.Table.Rows
            Me.cboxLayout.Items.Add(row.Item(0))
        Next
        If (Me.cboxLayout.Items.Count <> 0) Then
            Me.cboxLayout.SelectedIndex = 0
        End If

        ' Every run starts with 60 shown but disabled and no timeout checked, so leaving these
        ' unchanged returns a timeout of 0.
        DLG.tbTimeout.Text = 60
        DLG.tbTimeout.Enabled = False
        DLG.chkbNoTimeout.Checked = True
    End Sub


    Private Sub chkbNoTimeout_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbNoTimeout.CheckedChanged
        ' The textbox is editable only while a timeout is wanted.
        If (Me.chkbNoTimeout.Checked = True) Then
            DLG.tbTimeout.Enabled = False

        Else
            DLG.tbTimeout.Enabled = True
        End If
    End Sub
End Class
