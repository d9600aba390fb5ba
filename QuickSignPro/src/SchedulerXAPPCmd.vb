Option Strict Off
Imports System
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Sends ASCII command strings to a player over TCP or UDP, on port 12888 unless another is given.
''' </summary>
Public Class SchedulerXAPPCmd

   ''' <summary>
   ''' Send a TCP command, with response, to the player
   ''' </summary>
   Public Shared Function SendTCPCommand(ByVal server As String, ByVal message As String, ByRef resultMsg As String, ByRef errmsg As String, Optional ByVal port As Integer = 12888) As Boolean
      ' On any exception this returns False and errmsg holds only the exception type name;
      ' resultMsg is left as it was.
      Dim ret As Boolean = True
      Dim client As System.Net.Sockets.TcpClient = Nothing
      Try
         ' Create a TcpClient.
         ' Note, for this client to work you need to have a TcpServer 
         ' connected to the same address as specified by the server, port
         ' combination.
         client = New System.Net.Sockets.TcpClient(server, port)

         ' Jan 20, 2010
         ' TcpClient will just wait if the network is not connected.
         ' You don't get any exceptions.  This allows you to request
         ' a file update even when the network is not connected.
         ' Set the receive timeout so then we don't hang forever
         client.ReceiveTimeout = 5000    ' milleseconds

         ' Translate the passed message into ASCII and store it as a Byte array.
         Dim data As [Byte]() = System.Text.Encoding.ASCII.GetBytes(message)

         ' Get a client stream for reading and writing.
         Dim netStream As NetworkStream = client.GetStream()

         ' Send the message to the connected TcpServer.
         netStream.Write(data, 0, data.Length)

         Console.WriteLine("Sent: {0}", message)

         ' Receive the TcpServer.response.

         ' Buffer to store the response bytes.
         data = New [Byte](256) {}

         ' String to store the response ASCII representation.
         Dim returnData As [String] = [String].Empty

         ' Read the first batch of the TcpServer response bytes.
         Dim bytes As Int32 = netStream.Read(data, 0, data.Length)
         ' The VB bound 256 gives a 257-byte buffer, and only one Read is made, so a longer reply
         ' is cut to what arrived in that read.
         returnData = System.Text.Encoding.ASCII.GetString(data, 0, bytes)
         Console.WriteLine("Received: {0}", returnData)
         ' resultMsg is set only when the connect, write and read all succeed.
         resultMsg = returnData

         ' Close everything.
         client.Close()
      Catch e As ArgumentNullException
         ret = False
         errmsg = "ArgumentNullException"
      Catch e As SocketException
         ret = False
         errmsg = "SocketException"
      Catch e As Exception
         ret = False
         errmsg = "Unknown Exception"
      Finally
         If client IsNot Nothing Then client.Close()
      End Try

      Return ret

   End Function

   ''' <summary>
   ''' Send a TCP command to the player (gives no feedback)
   ''' </summary>
   ''' <param name="server">player ip address</param>
   ''' <param name="message">message to send</param>
   ''' <param name="port">port</param>
   Public Shared Sub SendOLDTCPCommand(ByVal server As String, ByVal message As String, Optional ByVal port As Integer = 12888)
      ' Errors go only to the console; the caller gets no result or error text.
      Dim client As System.Net.Sockets.TcpClient = Nothing
      Try
         ' Create a TcpClient.
         ' Note, for this client to work you need to have a TcpServer 
         ' connected to the same address as specified by the server, port
         ' combination.
         client = New System.Net.Sockets.TcpClient(server, port)

         ' Jan 20, 2010
         ' TcpClient will just wait if the network is not connected.
         ' You don't get any exceptions.  This allows you to request
         ' a file update even when the network is not connected.
         ' Set the receive timeout so then we don't hang forever
         client.ReceiveTimeout = 5    ' milleseconds

         ' Translate the passed message into ASCII and store it as a Byte array.
         Dim data As [Byte]() = System.Text.Encoding.ASCII.GetBytes(message)

         ' Get a client stream for reading and writing.
         Dim netStream As NetworkStream = client.GetStream()

         ' Send the message to the connected TcpServer.
         netStream.Write(data, 0, data.Length)

         Console.WriteLine("Sent: {0}", message)

         ' Receive the TcpServer.response.

         ' Buffer to store the response bytes.
         data = New [Byte](256) {}

         ' String to store the response ASCII representation.
         Dim returnData As [String] = [String].Empty

         ' Read the first batch of the TcpServer response bytes.
         Dim bytes As Int32 = netStream.Read(data, 0, data.Length)
         returnData = System.Text.Encoding.ASCII.GetString(data, 0, bytes)
         Console.WriteLine("Received: {0}", returnData)

         ' Close everything.
         client.Close()
      Catch e As ArgumentNullException
         Console.WriteLine("ArgumentNullException: {0}", e)
      Catch e As SocketException
         Console.WriteLine("SocketException: {0}", e)
      Catch e As Exception
         Console.WriteLine("Exception: {0}", e)
      Finally
         If client IsNot Nothing Then client.Close()
      End Try

   End Sub

   ''' <summary>
   ''' Send a UDP command without waiting for response
   ''' </summary>
   ''' <param name="playerIP">ip address</param>
   ''' <param name="message">message</param>
   ''' <param name="port">port</param>
   Public Shared Sub Send1WayUDPCommand(ByVal playerIP As String, ByVal message As String, Optional ByVal port As Integer = 12888)
      ' Create ip endpoint object
      Dim playerAddress As IPAddress = System.Net.IPAddress.Parse(playerIP)
      ' Parse throws on a host name or malformed address, and this method has no Try, so that
      ' exception reaches the caller.
      Dim ipe As New IPEndPoint(playerAddress, port)

      ' Use UDP for communications
      Dim client As New UdpClient()

      ' get message as array of bytes
      Dim sdata As Byte() = Encoding.ASCII.GetBytes(message)

      ' Send the command to the player
      client.Send(sdata, sdata.Length, ipe)

      ' Close the udp socket
      client.Close()

   End Sub

   ''' <summary>
   ''' Send a UDP to the player and wait for the reply
   ''' </summary>
   ''' <param name="playerIP">ip address</param>
   ''' <param name="message">message to send</param>
   ''' <param name="port">port</param>
   ''' <param name="retData">reply from player</param>
   ''' <param name="ErrorMsg">error</param>
   Public Shared Function SendUDPCommand(ByVal playerIP As String, ByVal message As String, ByVal port As Integer, ByRef retData As String, ByRef ErrorMsg As String) As Boolean
      ' Returns True only when a datagram arrives before the receive timeout.
      Dim ret As Boolean = False

      ' Create ip endpoint object
      Dim playerAddress As IPAddress = System.Net.IPAddress.Parse(playerIP)
      Dim ipe As New IPEndPoint(playerAddress, port)

      ' Use UDP for communications
      Dim client As New UdpClient()

      ' get message as array of bytes
      Dim sdata As Byte() = Encoding.ASCII.GetBytes(message)

      ' Send the command to the player
      client.Send(sdata, sdata.Length, ipe)

      ' Get ready to receive a response from any ip
      client.EnableBroadcast = False
      ' Receive waits up to 5000 ms; a timeout raises a SocketException, caught below, so the
      ' result is False.
      client.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, 5000)
      ' Any address and port 0 accept a reply from any sender; after Receive this holds the
      ' sender's endpoint.
      Dim RemoteEndPoint As New IPEndPoint(IPAddress.Any, 0)

      Dim exitloop As Boolean = False

      Try

         ' Look for the response
         While (Not exitloop)
            ' The loop ends after the first datagram, so only one reply is kept, from whichever
            ' host answers first.
            Dim rdata As Byte() = client.Receive(RemoteEndPoint)

            retData = Encoding.ASCII.GetString(rdata, 0, rdata.Length)
            Console.WriteLine("Received udp data from {0} :" & vbLf & " {1}" & vbLf, RemoteEndPoint.ToString(), retData)
            ret = True
            exitloop = True

         End While
      Catch ex As Exception
         ret = False
         ErrorMsg = ex.Message
      Finally
         ' The socket is closed on both success and failure; the Parse and Send calls above sit
         ' outside this Try.
         client.Close()
      End Try

      Return ret

   End Function

End Class
