''' <summary>
''' Dialog that edits a tuner channel, a play duration in seconds and a play-always flag. Each of
''' the three is a property bound directly to its control, so callers set them before showing the
''' dialog and read them after an OK result. OK validates the duration only when play-always is off.
''' The checkbox handler and Load keep the seconds box disabled while play-always is on.
''' </summary>
Public Class DialogSelectTuner


    Public Property Channel() As String
        Get
            Return Me.tbTunerChannel.Text
        End Get
        Set(ByVal value As String)
            Me.tbTunerChannel.Text = value
        End Set
    End Property

    Public Property Duration() As String
        Get
            Return Me.tbSeconds.Text
        End Get
        Set(ByVal value As String)
            Me.tbSeconds.Text = value
        End Set
    End Property

    Public Property PlayAlways() As Boolean
        Get
            Return Me.chkbPlayAlways.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.chkbPlayAlways.Checked = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        ' With play-always on, the seconds box is disabled and held at 0, so no range check is
        ' needed.
        If Not PlayAlways Then
            Dim iTmp As Integer = 0
            If Not Integer.TryParse(Me.tbSeconds.Text, iTmp) Then
                CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid duration between 0 and 31500", "")
                Return
            End If
            If iTmp < 0 OrElse iTmp > 31500 Then
                CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid duration between 0 and 31500", "")
                Return
            End If
            ' Writes back the parsed value so Duration returns the normalized number; for example
            ' "+045" becomes "45".
            Me.tbSeconds.Text = iTmp
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub chkbPlayAlways_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbPlayAlways.CheckedChanged
        If Me.chkbPlayAlways.Checked Then
            tbSeconds.Enabled = False
            Label2.Enabled = False
            tbSeconds.Text = 0
        Else
            tbSeconds.Enabled = True
            Label2.Enabled = True
        End If
    End Sub

    Private Sub DialogSelectTuner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' CheckedChanged fires only when the value changes, so Load applies the enabled state for
        ' whatever value the checkbox already holds.
        If Me.chkbPlayAlways.Checked Then
            tbSeconds.Enabled = False
            Label2.Enabled = False

        Else
            tbSeconds.Enabled = True
            Label2.Enabled = True

        End If
    End Sub
End Class
