Imports System.Data

Public Class DialogSelectPlaylist

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' don't allow OK without highlighting a playlist
        If SelectedPlaylist.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please highlight a playlist", "")
            Exit Sub
        End If

        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub DialogSelectPlaylist_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' fill the list box
        ' Second column is an optional description, so only first coll is shown.

        ' get data from data store
        Dim dtPlaylist As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo

        ' put data into list box
        ListBox1.Items.Clear()
        For Each dr As DataRow In dtPlaylist.Table.Rows
            ListBox1.Items.Add(dr.Item(0))
        Next

        ' Closing with Cancel during Load means ShowDialog returns Cancel without the user acting
        ' when no playlists exist.
        If ListBox1.Items.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "No playlists available", "")
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        End If


    End Sub

    ''' <summary>
    ''' Returns the playlist name from column 0, or "" when no row is highlighted.
    ''' </summary>
    Public Function SelectedPlaylist() As String

        If ListBox1.SelectedIndex <> -1 Then
            Return CStr(ListBox1.Items(ListBox1.SelectedIndex))
        Else
            Return ""
        End If

    End Function


End Class
