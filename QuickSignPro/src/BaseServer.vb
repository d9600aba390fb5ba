''' <summary>
''' Runs a TCP server whose listener thread accepts connections, wraps each in a UserConnection, and
''' records it in the clients table with the connection as both key and value. Events from each
''' connection are forwarded as this class's own events. StartServer blocks until the listener
''' thread signals that it has bound the port, or until 30 seconds pass. StopServer stops the
''' listener and then closes every tracked client. Both CloseClient and OnClientDisconnect remove
''' the connection from the table and raise ClientDisConnected.
''' </summary>
Public Class BaseServer
    ''' <summary>
    ''' DoListen reads this when it creates the listener, so change it before calling StartServer.
    ''' </summary>
    Public Port As Integer = 1000
    Public clients As New Hashtable
    Public listener As System.Net.Sockets.TcpListener
    Public listenerThread As System.Threading.Thread

    Public Event StatusUpdate(ByVal sStatus As String)
    Public Event DataReceived(ByVal sender As UserConnection, ByVal Data As String)
    Public Event ClientConnected(ByVal sender As UserConnection)
    Public Event ClientDisConnected(ByVal sender As UserConnection)

    Private Class ThreadParms
        Public mreset As System.Threading.ManualResetEvent
        Public baseIP As System.Net.IPAddress
    End Class

    Public Sub StartServer()
        StartServer(System.Net.IPAddress.Any)
    End Sub

    Public Sub StartServer(ByVal baseIP As System.Net.IPAddress)
        Dim mreset As New System.Threading.ManualResetEvent(False)
        Dim s As Boolean
        mreset.Reset()

        Dim ts As New System.Threading.ParameterizedThreadStart(AddressOf DoListen)
        listenerThread = New System.Threading.Thread(ts)
        ' A foreground thread keeps the process alive while it is blocked in AcceptTcpClient.
        listenerThread.IsBackground = False
        Dim TP As New ThreadParms
        TP.mreset = mreset
        TP.baseIP = baseIP
        listenerThread.Start(TP)
        ' This is False on timeout or if DoListen failed before signalling, because its Catch path
        ' never calls Set. In that case no "Server started" status is raised.
        s = mreset.WaitOne(TimeSpan.FromSeconds(30), False)
        System.Threading.Thread.Sleep(1000)
        If s Then
            RaiseEvent StatusUpdate("Server started")
        End If
    End Sub

    Public Sub StopServer()
        On Error Resume Next
        ' Stopping the listener makes the blocking AcceptTcpClient in DoListen throw, so the loop
        ' ends through its Catch.
        listener.Stop()

        Dim uc As UserConnection
        ' It enumerates a copy because CloseClient removes entries from clients, and removing from
        ' the table being enumerated would throw.
        Dim IDE As IDictionaryEnumerator = New Hashtable(clients).GetEnumerator
        While IDE.MoveNext
            uc = IDE.Value
            CloseClient(uc)
        End While

        RaiseEvent StatusUpdate("Server stopped")
    End Sub

    Public Sub CloseClient(ByVal cUserConnection As UserConnection)
        ' If any step fails, execution skips to the next one, so removal and the event still
        ' happen when a socket is already closed.
        On Error Resume Next
        Dim ns As System.Net.Sockets.NetworkStream
        ns = cUserConnection.client.GetStream
        ns.Close()
        cUserConnection.client.Close()
        clients.Remove(cUserConnection)
        RaiseEvent ClientDisConnected(cUserConnection)
    End Sub

    Private Sub DoListen(ByVal tp As ThreadParms)
        Dim uc As UserConnection

        Try
            listener = New System.Net.Sockets.TcpListener(tp.baseIP, Port)

            listener.Start()

            ' Set is called only after Start succeeds. A bind failure goes to Catch, and
            ' StartServer then waits out its full timeout.
            tp.mreset.Set()

            While True
                uc = New UserConnection(listener.AcceptTcpClient)
                ' The connection is tracked and ClientConnected is raised before its event
                ' handlers are attached.
                clients.Add(uc, uc)
                OnClientConnect(uc)
                AddHandler uc.DataReceived, AddressOf OnDataReceived
                AddHandler uc.ClientClose, AddressOf OnClientDisconnect
                AddHandler uc.DataSent, AddressOf OnClientDataSent
                RaiseEvent StatusUpdate("New connection found: waiting for log-in")
            End While
        Catch ex As Exception
            RaiseEvent StatusUpdate(ex.Message)
        End Try
    End Sub

    Public Sub OnClientDataSent(ByVal sender As UserConnection, ByVal data As String)
        RaiseEvent StatusUpdate(data)
    End Sub

    Public Sub OnDataReceived(ByVal sender As UserConnection, ByVal data As String)
        ' Empty payloads are dropped and never reach DataReceived subscribers.
        If Len(data) > 0 Then
            RaiseEvent DataReceived(sender, data)
        End If
    End Sub

    Public Sub OnClientConnect(ByVal sender As UserConnection)
        RaiseEvent ClientConnected(sender)
    End Sub

    Public Sub OnClientDisconnect(ByVal sender As UserConnection)
        On Error Resume Next
        sender.client.Close()
        clients.Remove(sender)
        RaiseEvent ClientDisConnected(sender)
        sender = Nothing
    End Sub
End Class
