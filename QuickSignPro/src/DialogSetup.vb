' Shows and saves the application's setup: the FFmpeg executable path and whether the HTTP server
' address is auto-detected or set to a chosen local IP. On load, the local IP list is filled
' first, then the saved mode and address are read back from Main. Browse and Default only change
' the text box. The OK handler validates the input, stores the mode, address and FFmpeg path, and
' saves settings; Cancel closes without saving.
Imports CasparMessenger.Utils
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports AppUpdate.AppUpdater

Public Class DialogSetup

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' The port is checked first, then the IP only in specific mode, so no setting is changed
        ' unless both checks pass.
        If Utilities.ValidatePort(txtPort.Text) = False Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid port number" & vbCrLf & _
                            "Typically, should use a number from 5000 to 49151", "")
            Return
        End If

        If rbUseSpecific.Checked AndAlso Utilities.ValidateIPAddress(cbIPaddress.Text) = False Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid IP address ", "")
            Return
        End If

        If rbAutoDetect.Checked Then
            My.Settings.AutoDetect = True
        Else
            My.Settings.AutoDetect = False
            ' The stored HTTPServerIP is replaced only in specific mode; choosing auto-detect
            ' leaves the earlier address in settings.
            My.Settings.HTTPServerIP = cbIPaddress.Text
        End If

        Main.SetFFmpegPath(tbFFmpegPath.Text)

        My.Settings.Save()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub DialogSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tbFFmpegPath.Text = Main.FFmpegPath()

        Dim selIP As String

        FillLocalIPs()

        ' The mode and address come from Main rather than straight from My.Settings.
        If My.Forms.Main.IsAutoIP() Then
            EnableAutoDetect(True)
        Else
            selIP = My.Forms.Main.UserIP()
            cbIPaddress.Text = selIP
            EnableAutoDetect(False)
        End If

    End Sub

    Private Sub btnFFmpegBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFFmpegBrowse.Click
        Dim fileDialog As New OpenFileDialog
        Dim file As String

        Dim files As New List(Of String)

        fileDialog.Filter = "FFmpeg Executable | ffmpeg.exe;ffmpeg"
        fileDialog.Multiselect = False
        ' The dialog opens in the folder of the current FFmpeg path.
        fileDialog.InitialDirectory = Path.GetDirectoryName(Main.FFmpegPath())

        If fileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Return
        End If

        file = Path.GetFileName(fileDialog.FileName())

        ' String.Compare here is case-sensitive, so a file chosen as "FFMPEG.EXE" is silently
        ' ignored and the text box keeps its old value.
        If String.Compare(file, "ffmpeg.exe") = 0 OrElse String.Compare(file, "ffmpeg") = 0 Then
            tbFFmpegPath.Text = fileDialog.FileName
        End If
    End Sub

    Private Sub btnFFmpegDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFFmpegDefault.Click
        tbFFmpegPath.Text() = Main.FFmpegPathDefault()
    End Sub

    Private Sub EnableAutoDetect(ByVal enable As Boolean)
        ' Changing these radios raises rbAutoDetect_CheckedChanged, which calls back here with the
        ' same value, so the state settles after one pass.
        Me.rbAutoDetect.Checked = enable
        Me.rbUseSpecific.Checked = Not enable

        Me.cbIPaddress.Enabled = Not enable
        Me.lblEnterIP.Enabled = Not enable
    End Sub

    Private Sub rbAutoDetect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAutoDetect.CheckedChanged
        If rbAutoDetect.Checked Then
            EnableAutoDetect(True)
        Else
            EnableAutoDetect(False)
        End If
    End Sub

    Private Sub FillLocalIPs()
        Dim addresses() As System.Net.IPAddress

        ' The list is cleared first so that loading the dialog again does not add duplicate
        ' addresses.
        cbIPaddress.Items.Clear()

        addresses = Util.GetLocalIPs()

        For Each address As System.Net.IPAddress In addresses
            Me.cbIPaddress.Items.Add(address.ToString)
        Next

    End Sub

End Class
