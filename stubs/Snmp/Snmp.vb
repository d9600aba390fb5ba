' Stands in for the SNMP library (Snmp.dll) behind SNMPCommander: SNMP v1/v2c messages with one
' variable each, sent over UDP (Message, ManagerSession), and the manager's item and subtree views.
Imports System.Net
Imports System.Net.Sockets
Imports X690

Namespace Snmp

    ''' <summary>
    ''' SEQUENCE { version, community, PDU { request-id, error-status, error-index,
    ''' SEQUENCE OF { SEQUENCE { name, value } } } }, with a single variable binding.
    ''' </summary>
    Public Class Message
        Public Const GetRequest As Byte = &HA0
        Public Const GetNextRequest As Byte = &HA1
        Public Const Response As Byte = &HA2
        Public Const SetRequest As Byte = &HA3

        ''' <summary>0 = SNMP v1, 1 = SNMP v2c.</summary>
        Public Version As Integer = 1
        Public Community As String = "public"
        Public PduType As Byte = GetRequest
        Public RequestId As Integer
        Public ErrorStatus As Integer
        Public ErrorIndex As Integer
        Public Oid As UInteger() = {}
        Public Value As New Universal(5, New Byte() {})

        Public Function Encode() As Byte()
            Dim vb As New Universal(&H30, New Universal(Oid), Value)
            Dim pdu As New Universal(PduType, New Universal(RequestId), New Universal(ErrorStatus), New Universal(ErrorIndex), New Universal(&H30, vb))
            Return New Universal(&H30, New Universal(Version), New Universal(Community), pdu).Encode()
        End Function

        ''' <summary>Throws on a packet that is not an SNMP message.</summary>
        Public Shared Function Decode(ByVal buf As Byte()) As Message
            Dim top As List(Of Universal) = Universal.Decode(buf, 0).Items()
            Dim pdu As List(Of Universal) = top(2).Items()
            Dim m As New Message With {.Version = CInt(top(0).ToLong()), .Community = top(1).ToString(), .PduType = top(2).Tag,
                .RequestId = CInt(pdu(0).ToLong()), .ErrorStatus = CInt(pdu(1).ToLong()), .ErrorIndex = CInt(pdu(2).ToLong())}
            Dim vbl As List(Of Universal) = pdu(3).Items()
            If vbl.Count > 0 Then
                m.Oid = vbl(0).Items()(0).ToOid()
                m.Value = vbl(0).Items()(1)
            End If
            Return m
        End Function
    End Class

    ''' <summary>
    ''' A UDP conversation with one agent. Timeouts are in milliseconds; a request without an answer
    ''' in time throws a SocketException.
    ''' </summary>
    Public Class ManagerSession
        Private Shared sNextId As Integer = Environment.TickCount And &HFFFFFF
        Private mClient As UdpClient
        Private mCommunity As String
        Public Version As Integer = 1

        Public Sub New(ByVal host As String, ByVal community As String, ByVal port As Integer, ByVal receiveTimeout As Integer, ByVal sendTimeout As Integer)
            mCommunity = community
            mClient = New UdpClient()
            mClient.Client.ReceiveTimeout = receiveTimeout
            mClient.Client.SendTimeout = sendTimeout
            mClient.Connect(host, port)
        End Sub

        ''' <summary>Sends one request and returns the response that carries its request id.</summary>
        Public Function Send(ByVal pduType As Byte, ByVal oid As UInteger(), ByVal value As Universal) As Message
            Dim m As New Message With {.Version = Version, .Community = mCommunity, .PduType = pduType, .Oid = oid,
                .RequestId = Threading.Interlocked.Increment(sNextId)}
            If value IsNot Nothing Then m.Value = value
            Dim b As Byte() = m.Encode()
            mClient.Send(b, b.Length)
            Do
                Dim ep As IPEndPoint = Nothing
                Dim r As Message = Message.Decode(mClient.Receive(ep))
                If r.RequestId = m.RequestId Then Return r
            Loop
        End Function

        Public Sub Close()
            mClient.Close()
        End Sub
    End Class

    ''' <summary>One object of the agent: reading Value sends a GET, writing it sends a SET.</summary>
    Public Class ManagerItem
        Private mSession As ManagerSession
        Private mValue As Universal
        Public ReadOnly Oid As UInteger()

        Public Sub New(ByVal session As ManagerSession, ByVal oid As UInteger())
            mSession = session
            Me.Oid = oid
        End Sub

        ''' <summary>An item already read by a walk; its Value is not fetched again.</summary>
        Friend Sub New(ByVal session As ManagerSession, ByVal oid As UInteger(), ByVal value As Universal)
            Me.New(session, oid)
            mValue = value
        End Sub

        Public Property Value As Universal
            Get
                If mValue IsNot Nothing Then Return mValue
                Return Checked(mSession.Send(Message.GetRequest, Oid, Nothing)).Value
            End Get
            Set(ByVal v As Universal)
                Checked(mSession.Send(Message.SetRequest, Oid, v))
            End Set
        End Property

        Friend Shared Function Checked(ByVal m As Message) As Message
            If m.ErrorStatus <> 0 Then Throw New Exception("SNMP error-status " & m.ErrorStatus & " at index " & m.ErrorIndex)
            Return m
        End Function
    End Class

    ''' <summary>
    ''' Every object below root, read at construction with GETNEXT until the agent answers with an
    ''' object outside root, endOfMibView or (v1) noSuchName.
    ''' </summary>
    Public Class ManagerSubTree
        Implements IEnumerable

        Private mItems As New List(Of ManagerItem)

        Public Sub New(ByVal session As ManagerSession, ByVal root As UInteger())
            Dim oid As UInteger() = root
            Do
                Dim m As Message = session.Send(Message.GetNextRequest, oid, Nothing)
                If m.ErrorStatus = 2 Then Exit Do
                ManagerItem.Checked(m)
                If m.Value.Tag >= &H80 OrElse m.Oid.Length <= root.Length OrElse Not m.Oid.Take(root.Length).SequenceEqual(root) _
                    OrElse m.Oid.SequenceEqual(oid) Then Exit Do
                mItems.Add(New ManagerItem(session, m.Oid, m.Value))
                oid = m.Oid
            Loop
        End Sub

        Public ReadOnly Property Length As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

End Namespace
