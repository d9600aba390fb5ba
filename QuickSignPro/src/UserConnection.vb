''' <summary>
''' One accepted TCP client of BaseServer. Reading starts at once; each read is raised as ASCII
''' text through DataReceived on a pool thread, and a closed or broken stream raises ClientClose.
''' </summary>
Public Class UserConnection
    Public client As System.Net.Sockets.TcpClient
    Private readBuffer(8191) As Byte

    Public Event DataReceived(ByVal sender As UserConnection, ByVal data As String)
    Public Event DataSent(ByVal sender As UserConnection, ByVal data As String)
    Public Event ClientClose(ByVal sender As UserConnection)

    Public Sub New(ByVal client As System.Net.Sockets.TcpClient)
        Me.client = client
        client.GetStream.BeginRead(readBuffer, 0, readBuffer.Length, AddressOf StreamReceiver, Nothing)
    End Sub

    Private Sub StreamReceiver(ByVal ar As IAsyncResult)
        Dim bytesRead As Integer
        Try
            bytesRead = client.GetStream.EndRead(ar)
        Catch ex As Exception
            bytesRead = 0
        End Try
        If bytesRead < 1 Then
            RaiseEvent ClientClose(Me)
            Return
        End If
        RaiseEvent DataReceived(Me, System.Text.Encoding.ASCII.GetString(readBuffer, 0, bytesRead))
        Try
            client.GetStream.BeginRead(readBuffer, 0, readBuffer.Length, AddressOf StreamReceiver, Nothing)
        Catch ex As Exception
            RaiseEvent ClientClose(Me)
        End Try
    End Sub
End Class
