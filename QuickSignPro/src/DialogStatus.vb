''' <summary>
''' Shows the progress of one loader request. The caller sets the title, handlers and request,
''' then calls ShowDialog; the request starts once the dialog is shown and the dialog can only be
''' closed after EnableOKButton(True).
''' </summary>
Public Class DialogStatus

    Public Delegate Sub CancelRequestHandler()
    Public Event CancelRequest As CancelRequestHandler
    Private lastCancelRequestHandler As CancelRequestHandler
    Private Loader As TNETLoader
    Private LoaderCommand As TNETLoader.Commands
    Private LoaderData As Object
    Private mAllowClose As Boolean = True

    Public Sub SetTitle(ByVal title As String)
        Me.Text = title
    End Sub

    Public Sub SetInitialMessage(ByVal msg As String)
        tbMessages.Text = msg
    End Sub

    ''' <summary>
    ''' Keeps at most one handler on CancelRequest, as DialogFileManager does.
    ''' </summary>
    Public Sub SetCancelRequestHandler(ByVal cancelHandler As CancelRequestHandler)
        If lastCancelRequestHandler IsNot Nothing Then
            RemoveHandler CancelRequest, lastCancelRequestHandler
        End If
        lastCancelRequestHandler = cancelHandler
        AddHandler CancelRequest, cancelHandler
    End Sub

    ''' <summary>
    ''' The request is sent when the dialog is next shown.
    ''' </summary>
    Public Sub SetLoaderRequest(ByVal ldr As TNETLoader, ByVal cmd As TNETLoader.Commands, ByVal data As Object)
        Loader = ldr
        LoaderCommand = cmd
        LoaderData = data
    End Sub

    Private Delegate Sub AddMessageDelegate(ByVal msg As String, ByVal NoCR As Boolean)
    Public Sub AddMessage(ByVal msg As String, ByVal NoCR As Boolean)
        If InvokeRequired Then
            Me.Invoke(New AddMessageDelegate(AddressOf AddMessage), New Object() {msg, NoCR})
        ElseIf NoCR Then
            tbMessages.AppendText(msg)
        Else
            tbMessages.AppendText(msg + vbCrLf)
        End If
    End Sub

    Private Delegate Sub EnableOkButtonDelegate(ByVal enabled As Boolean)
    ''' <summary>
    ''' OK and Cancel are always in opposite states; True also allows closing.
    ''' </summary>
    Public Sub EnableOKButton(ByVal enabled As Boolean)
        If InvokeRequired Then
            Me.Invoke(New EnableOkButtonDelegate(AddressOf EnableOKButton), New Object() {enabled})
        Else
            OK_Button.Enabled = enabled
            btnCancel.Enabled = Not enabled
            mAllowClose = enabled
        End If
    End Sub

    Private Delegate Sub SetProgressBarDelegate(ByVal percent As Integer)
    Public Sub SetProgressBar(ByVal percent As Integer)
        If InvokeRequired Then
            Me.Invoke(New SetProgressBarDelegate(AddressOf SetProgressBar), New Object() {percent})
        Else
            ProgressBar1.Value = percent
        End If
    End Sub

    Private Sub DialogStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ProgressBar1.Value = 0
    End Sub

    Private Sub DialogStatus_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Loader IsNot Nothing Then
            Dim ldr As TNETLoader = Loader
            Loader = Nothing
            ldr.PerformAction(LoaderCommand, LoaderData)
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        RaiseEvent CancelRequest()
    End Sub

    Private Sub DialogStatus_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not mAllowClose Then
            e.Cancel = True
        End If
    End Sub
End Class
