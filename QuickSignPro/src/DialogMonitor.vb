' Sets up the monitor dialog's list view as a five-column detail table of player name, IP, status,
' current video and current template. The column widths are fractions of the list view's width at
' load time.
Imports System.Windows.Forms

Public Class DialogMonitor

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogMonitor_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' PlayerName
        ' PlayerIP
        ' PlayerStatus
        ' CurrentVideo
        ' CurrentTemplate
        Me.ListView1.Columns.Add("PlayerName", "Name")
        ' Each column is added with a key, so the sizing below can find it by name instead of by
        ' position.
        Me.ListView1.Columns.Add("PlayerIP", "IP")
        Me.ListView1.Columns.Add("PlayerStatus", "Status")
        Me.ListView1.Columns.Add("CurrentVideo", "Current Video")
        Me.ListView1.Columns.Add("CurrentTemplate", "Current Template")

        Me.ListView1.View = View.Details

        Dim w As Integer = Me.ListView1.Width
        ' The fractions add up to 98 percent of the width, leaving a small margin. For a width of
        ' 500 the columns get 90, 50, 50, 150 and 150.
        Me.ListView1.Columns("PlayerName").Width = w * 18 / 100
        Me.ListView1.Columns("PlayerIP").Width = w * 10 / 100
        Me.ListView1.Columns("PlayerStatus").Width = w * 10 / 100
        Me.ListView1.Columns("CurrentVideo").Width = w * 30 / 100
        Me.ListView1.Columns("CurrentTemplate").Width = w * 30 / 100

    End Sub

End Class
