Imports System.Net
Imports System.Net.Sockets
Imports PlayerMP400Av2
Imports Xunit

''' <summary>SNMPCommanderNTW against an SNMP agent on 127.0.0.1 that the test starts.</summary>
Public Class SNMPCommanderNTWTests
    Implements IDisposable

    ''' <summary>
    ''' Bound to port 0 on loopback so the system picks a free port; the Port property reads it back
    ''' for each request.
    ''' </summary>
    Private mAgent As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
    ''' <summary>
    ''' The agent's store, keyed by the dotted numeric OID, for example "1.3.6.1.4.1.99999.1.0". The
    ''' agent thread writes it, and tests read it directly to check how a SET was encoded.
    ''' </summary>
    Private mValues As New Dictionary(Of String, X690.Universal)
    Private mSnmp As New SNMPCommanderNTW

    Public Sub New()
        ' A tiny agent: GET answers the value last SET, or noSuchInstance.
        Dim agent As New Threading.Thread(
            Sub()
                Try
                    Do
                        Dim ep As IPEndPoint = Nothing
                        ' Receive fills ep with the sender's endpoint, so the reply goes back to
                        ' the same client socket.
                        Dim m As Snmp.Message = Snmp.Message.Decode(mAgent.Receive(ep))
                        Dim key As String = String.Join(".", m.Oid)
                        If m.PduType = Snmp.Message.SetRequest Then mValues(key) = m.Value
                        ' A SET stores its value before this lookup, so the response echoes what
                        ' was set. An OID never set gets an empty value with the noSuchInstance
                        ' tag.
                        If Not mValues.TryGetValue(key, m.Value) Then m.Value = New X690.Universal(&H81, New Byte() {})
                        m.PduType = Snmp.Message.Response
                        Dim b As Byte() = m.Encode()
                        mAgent.Send(b, b.Length, ep)
                    Loop
                Catch ex As ObjectDisposedException
                Catch ex As SocketException
                End Try
            End Sub)
        ' A background thread, so a Receive left blocked never keeps the test process alive.
        ' Dispose closes the socket, which ends the loop through the caught exceptions.
        agent.IsBackground = True
        agent.Start()

        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "mib" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        ' A MIB with one object: enterprises (1.3.6.1.4.1), then testCo 99999, then label 1. So
        ' "enterprises.testCo.label.0" resolves to 1.3.6.1.4.1.99999.1.0, the key read back below.
        IO.File.WriteAllText(IO.Path.Combine(dir, "TEST-MIB.txt"),
            "TEST-MIB DEFINITIONS ::= BEGIN" & vbLf &
            "IMPORTS enterprises, OBJECT-TYPE FROM RFC1155-SMI;" & vbLf &
            "testCo OBJECT IDENTIFIER ::= { enterprises 99999 }" & vbLf &
            "label OBJECT-TYPE SYNTAX DisplayString ACCESS read-write STATUS mandatory ::= { testCo 1 }" & vbLf &
            "END" & vbLf)
        Assert.True(mSnmp.LoadMIBDirectory(dir))
        mSnmp.SetSNMPV2C("public")
        mSnmp.ReceiveTimeOut = 3000
    End Sub

    Private ReadOnly Property Port As Integer
        Get
            Return CType(mAgent.Client.LocalEndPoint, IPEndPoint).Port
        End Get
    End Property

    <Fact>
    Public Sub SetThenGetRoundTrip()
        Assert.False(mSnmp.SNMPSet("enterprises.testCo.label.0", "127.0.0.1", Port, "public", "hello", ISNMPCommander.Type.StringValue).snmpError)
        Assert.Equal("hello", mSnmp.SNMPGet("enterprises.testCo.label.0", "127.0.0.1", Port, "public").resultMessage)
        ' With IntegerValue the text "42" must be sent as an X.690 INTEGER, universal tag 2, which
        ' is checked on the stored value. The GET by numeric OID turns it back into "42".
        Assert.False(mSnmp.SNMPSet("enterprises.testCo.label.0", "127.0.0.1", Port, "public", "42", ISNMPCommander.Type.IntegerValue).snmpError)
        Assert.Equal(2, mValues("1.3.6.1.4.1.99999.1.0").Tag)
        Assert.Equal("42", mSnmp.SNMPGet("1.3.6.1.4.1.99999.1.0", "127.0.0.1", Port, "public").resultMessage)
    End Sub

    <Fact>
    Public Sub MissingObjectIsResultNotFound()
        ' label.7 is a name the MIB knows but the agent holds no value for, so the agent answers
        ' noSuchInstance. "nothere" is not in the MIB at all and gives a different error type.
        Dim res As SNMPResult = mSnmp.SNMPGet("enterprises.testCo.label.7", "127.0.0.1", Port, "public")
        Assert.True(res.snmpError)
        Assert.Equal("Result not found", res.resultMessage)
        Assert.Equal(SNMPErrorType.snmp_non_existent_OID, mSnmp.SNMPGet("enterprises.testCo.nothere.0", "127.0.0.1", Port, "public").ErrorType)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mAgent.Close()
    End Sub
End Class
