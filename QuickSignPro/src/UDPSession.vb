' Wraps a UDP socket bound to a system-chosen local port, with a background thread that listens
' continuously and hands every datagram, with the sender's address and port, to the Receiver
' delegate. Send errors, receive errors and an optional reply timeout all reach the caller through
' the same delegate as an empty byte array, and the message is kept in LastError. StartSession
' must run before SendData or StopSession, because it creates the client and the thread. With a
' nonzero timeout, each successful send restarts a timer and each received datagram stops it; if
' the timer elapses first, the empty-array callback fires.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Timers

Public Class UDPSession
    Private myUdpClient As UdpClient
    Private mLastError As String
    Private tReceiver As Thread
    Public Delegate Sub ReceiveMessage(ByVal rdata() As Byte, ByVal Address As String, ByVal Port As Integer)
    Public Receiver As ReceiveMessage
    Private UdpTimer As System.Timers.Timer
    Private bUseTimer As Boolean
    Public ReadOnly Property LastError() As String
        Get
            Return mLastError
        End Get
    End Property

    Sub New()
        UdpTimer = New System.Timers.Timer
        UdpTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' The timeout is in milliseconds because it becomes Timer.Interval, and zero turns the reply
    ''' timer off. Removing the handler before adding it keeps exactly one handler attached when
    ''' StartSession is called again.
    ''' </summary>
    Public Sub StartSession(Optional ByVal timeout As Integer = 0)
        If timeout <> 0 Then
            UdpTimer.Interval = timeout
            bUseTimer = True
            RemoveHandler UdpTimer.Elapsed, AddressOf UdpTimeout
            AddHandler UdpTimer.Elapsed, AddressOf UdpTimeout
        Else
            bUseTimer = False
        End If
        UdpTimer.Enabled = False
        ' Port 0 asks the system for any free local port.
        myUdpClient = New UdpClient(0)
        tReceiver = New Thread(New ThreadStart(AddressOf Me.ReceiverThread))
        tReceiver.Start()
    End Sub

    Public Sub StopSession()
        UdpTimer.Enabled = False
        ' Receiver is cleared before the socket closes, so the receive error that closing causes
        ' on the listener thread finds no delegate to call.
        Receiver = Nothing
        myUdpClient.Close()
        tReceiver.Abort()
    End Sub

    Public Sub SendData(ByVal data() As Byte, ByVal length As Integer, ByVal IP As String, ByVal Port As Integer)
        Try
            myUdpClient.Send(data, length, IP, Port)
            ' The timer starts only after Send returns, so a failed send is reported once by the
            ' catch below and never also times out.
            StartReceiveTimout()
        Catch ex As Exception
            If Receiver IsNot Nothing Then
                ' send null byte
                Dim nulldata(-1) As Byte
                Receiver(nulldata, "", 0)
            End If
            mLastError = "Send Error: " & ex.Message
        End Try

    End Sub

    Private Sub ReceiverThread()
        ' listen continuously
        While True
            ' This endpoint only gives Receive somewhere to write; Receive replaces its address
            ' and port with the sender's.
            Dim RemoteIpEndPoint As New IPEndPoint(IPAddress.Parse("127.0.0.1"), 0)
            Try
                Dim rdata() As Byte = myUdpClient.Receive(RemoteIpEndPoint)
                ' The timer is stopped whether or not it is in use, which does nothing when it was
                ' never started.
                StopReceiveTimout()
                If Receiver IsNot Nothing Then
                    Receiver(rdata, RemoteIpEndPoint.Address.ToString, RemoteIpEndPoint.Port)
                End If
            Catch ex As Exception
                If Receiver IsNot Nothing Then
                    ' send null byte
                    Dim nulldata(-1) As Byte
                    Receiver(nulldata, RemoteIpEndPoint.Address.ToString, RemoteIpEndPoint.Port)
                End If
                mLastError = "Receive Error: " & ex.Message
            End Try
        End While

    End Sub

    Private Sub StartReceiveTimout()
        If bUseTimer Then
            UdpTimer.Stop()
            UdpTimer.Start()
        End If
    End Sub

    Private Sub ResetReceiveTimout()
        If bUseTimer And UdpTimer.Enabled Then
            UdpTimer.Stop()
            UdpTimer.Start()
        End If
    End Sub

    Private Sub StopReceiveTimout()
        UdpTimer.Stop()
    End Sub

    ''' <summary>
    ''' Elapsed is raised on a thread-pool thread, not on the receiver thread.
    ''' </summary>
    Private Sub UdpTimeout(ByVal Sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If bUseTimer Then
            If Receiver IsNot Nothing Then
                ' send null byte
                Dim nulldata(-1) As Byte
                Receiver(nulldata, "", 0)
                mLastError = "Receive Error: Timeout"
                UdpTimer.Stop()
            End If
        End If
    End Sub
End Class
