''' <summary>
''' The default SNMP backend: SNMP v2c (or v1) GET, SET and GETNEXT walks over UDP through the Snmp
''' library's codec, with names turned into OIDs by the MIB files LoadMIBDirectory read. Every
''' request opens its own session and closes it before returning.
''' </summary>
Public Class SNMPCommanderNTW
    Implements ISNMPCommander

    Private m_MIBParser As NetToolWorks.Snmp.Mib.MibParser
    Private m_MIBDirectory As String = ""
    ''' <summary>0 = SNMP v1, 1 = SNMP v2c, as sent in the message.</summary>
    Private m_Version As Integer = 1

    Public Property Community As String = "public" Implements ISNMPCommander.Community
    Public Property MaxRetries As Integer = 0 Implements ISNMPCommander.MaxRetries
    Public Property SendTimeOut As Integer = 5000 Implements ISNMPCommander.SendTimeOut
    Public Property ReceiveTimeOut As Integer = 5000 Implements ISNMPCommander.ReceiveTimeOut
    Public Property v3UserName As String = "" Implements ISNMPCommander.v3UserName
    Public Property v3AuthPWD As String = "" Implements ISNMPCommander.v3AuthPWD
    Public Property v3PrivPWD As String = "" Implements ISNMPCommander.v3PrivPWD
    Public Property v3ContextName As String = "" Implements ISNMPCommander.v3ContextName

    Public ReadOnly Property Information As String Implements ISNMPCommander.Information
        Get
            Return "SNMP over UDP, version " & If(m_Version = 0, "1", "2c")
        End Get
    End Property

    Public ReadOnly Property MIBDirectory As String Implements ISNMPCommander.MIBDirectory
        Get
            Return m_MIBDirectory
        End Get
    End Property

    Public ReadOnly Property MIBManager As RFC1157.Mgmt Implements ISNMPCommander.MIBManager
        Get
            Return m_MIBParser
        End Get
    End Property

    Public Sub SetSNMPV1(ByVal community As String) Implements ISNMPCommander.SetSNMPV1
        m_Version = 0
        Me.Community = community
    End Sub

    Public Sub SetSNMPV2C(ByVal community As String) Implements ISNMPCommander.SetSNMPV2C
        m_Version = 1
        Me.Community = community
    End Sub

    ''' <summary>SNMP v3 (USM) is not spoken by this backend.</summary>
    Public Sub SetSNMPV3(ByVal UserName As String, ByVal AuthPassWord As String) Implements ISNMPCommander.SetSNMPV3
        Throw New NotSupportedException("SNMP v3 is not supported by " & Me.GetType().Name)
    End Sub

    Public Sub SetSNMPV3(ByVal UserName As String) Implements ISNMPCommander.SetSNMPV3
        SetSNMPV3(UserName, "")
    End Sub

    ''' <summary>
    ''' Reads every *.txt MIB file of dir. Returns False, keeping the MIB loaded before, when dir
    ''' or one of its files cannot be read.
    ''' </summary>
    Public Function LoadMIBDirectory(ByVal dir As String) As Boolean Implements ISNMPCommander.LoadMIBDirectory
        dir = dir.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim parser As New NetToolWorks.Snmp.Mib.MibParser
        Try
            For Each f As String In IO.Directory.GetFiles(dir, "*.txt")
                parser.ParseMibFile(f)
            Next
        Catch ex As Exception
            Return False
        End Try
        m_MIBParser = parser
        m_MIBDirectory = dir
        Return True
    End Function

    Public Overridable Function SNMPGet(ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String) As SNMPResult Implements ISNMPCommander.SNMPGet
        Return Request(Snmp.Message.GetRequest, OID, Host, Port, Community, Nothing)
    End Function

    ''' <summary>
    ''' IntegerValue needs integer text; AutoDetect sends integer text as INTEGER and anything else
    ''' as OCTET STRING; IPAddress sends an IpAddress.
    ''' </summary>
    Public Overridable Function SNMPSet(ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String, ByVal Value As String, ByVal Type As ISNMPCommander.Type) As SNMPResult Implements ISNMPCommander.SNMPSet
        Dim num As Integer
        Dim ip As Net.IPAddress = Nothing
        Dim v As X690.Universal
        If Type = ISNMPCommander.Type.IPAddress Then
            If Not Net.IPAddress.TryParse(Value, ip) Then Return New SNMPResult("Value is not an IP address", SNMPErrorType.snmp_other_error)
            v = New X690.Universal(&H40, ip.GetAddressBytes())
        ElseIf Type <> ISNMPCommander.Type.StringValue AndAlso Integer.TryParse(Value, num) Then
            v = New X690.Universal(num)
        ElseIf Type = ISNMPCommander.Type.IntegerValue Then
            Return New SNMPResult("Value is non-integer", SNMPErrorType.snmp_other_error)
        Else
            v = New X690.Universal(Value)
        End If
        Return Request(Snmp.Message.SetRequest, OID, Host, Port, Community, v)
    End Function

    ''' <summary>
    ''' One line "numeric.oid: value" per object below OID, e.g.
    ''' "1.3.6.1.4.1.27276.3.4.6.1.2.0: clip.mpg". A single attempt; MaxRetries is not used.
    ''' </summary>
    Public Overridable Function SNMPWalk(ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String) As SNMPWalkResult Implements ISNMPCommander.SNMPWalk
        Dim vOID As UInteger()
        Try
            vOID = m_MIBParser.OID(OID)
        Catch
            Return New SNMPWalkResult("Non-Existent OID!", New List(Of String), SNMPErrorType.snmp_non_existent_OID)
        End Try
        Dim session As Snmp.ManagerSession = Nothing
        Try
            session = New Snmp.ManagerSession(Host, Community, Port, ReceiveTimeOut, SendTimeOut) With {.Version = m_Version}
            Dim lines As New List(Of String)
            For Each item As Snmp.ManagerItem In New Snmp.ManagerSubTree(session, vOID)
                lines.Add(String.Join(".", item.Oid) & ": " & item.Value.ToString())
            Next
            Return New SNMPWalkResult("", lines, SNMPErrorType.snmp_no_error)
        Catch ex As Exception
            Return New SNMPWalkResult("SNMP Walk Error! " & ex.Message, New List(Of String), SNMPErrorType.snmp_communication_error)
        Finally
            If session IsNot Nothing Then session.Close()
        End Try
    End Function

    ''' <summary>A name turned into numbers and back into a name.</summary>
    Public Function LookUp(ByVal OID As String) As SNMPResult Implements ISNMPCommander.LookUp
        Try
            Return New SNMPResult(m_MIBParser.Lookup(m_MIBParser.OID(OID)), SNMPErrorType.snmp_no_error)
        Catch
            Return New SNMPResult("Non-Existent OID!", SNMPErrorType.snmp_non_existent_OID)
        End Try
    End Function

    Public Function GetLocalIP() As Object Implements ISNMPCommander.GetLocalIP
        Return ""
    End Function

    Public Function GetAutoCompleteSource() As List(Of String) Implements ISNMPCommander.GetAutoCompleteSource
        Return SNMPCommander.GetMIBStrings("enterprises.nordalia", MIBManager)
    End Function

    ''' <summary>
    ''' A v2c GET request for a numeric OID ("1.3.6.1.4.1.27276.3.1.8.0") with this commander's
    ''' community, as sent by Scanner's broadcast.
    ''' </summary>
    Public Function Make2CPacket(ByVal numericOid As String) As Byte()
        Dim m As New Snmp.Message With {.Community = Community, .Oid = numericOid.Trim("."c).Split("."c).Select(Function(s) UInteger.Parse(s)).ToArray()}
        Return m.Encode()
    End Function

    ''' <summary>The value of a response packet read the way SNMPGet reads it.</summary>
    Public Function Decode2CPacket(ByVal packet As Byte()) As SNMPResult
        Try
            Return ToResult(Snmp.Message.Decode(packet))
        Catch ex As Exception
            Return New SNMPResult("Not an SNMP packet: " & ex.Message, SNMPErrorType.snmp_other_error)
        End Try
    End Function

    ''' <summary>
    ''' An unknown name gives "Non-Existent OID!", no answer "SNMP Communication Error!". Up to
    ''' MaxRetries + 1 attempts.
    ''' </summary>
    Private Function Request(ByVal pduType As Byte, ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String, ByVal value As X690.Universal) As SNMPResult
        Dim vOID As UInteger()
        Try
            vOID = m_MIBParser.OID(OID)
        Catch
            Return New SNMPResult("Non-Existent OID!", SNMPErrorType.snmp_non_existent_OID)
        End Try
        Dim session As Snmp.ManagerSession = Nothing
        Try
            session = New Snmp.ManagerSession(Host, Community, Port, ReceiveTimeOut, SendTimeOut) With {.Version = m_Version}
            Dim tries As Integer = MaxRetries
            Do
                Try
                    Return ToResult(session.Send(pduType, vOID, value))
                Catch ex As Exception When tries > 0
                    tries -= 1
                End Try
            Loop
        Catch ex As Exception
            Return New SNMPResult("SNMP Communication Error! " & ex.Message, SNMPErrorType.snmp_communication_error)
        Finally
            If session IsNot Nothing Then session.Close()
        End Try
    End Function

    ''' <summary>
    ''' A missing object (noSuchName, noSuchObject, noSuchInstance, endOfMibView) gives "Result not
    ''' found" as snmp_unimplemented, which also ends the file listing by index.
    ''' </summary>
    Private Shared Function ToResult(ByVal m As Snmp.Message) As SNMPResult
        If m.ErrorStatus = 2 OrElse m.Value.Tag >= &H80 Then Return New SNMPResult("Result not found", SNMPErrorType.snmp_unimplemented)
        If m.ErrorStatus <> 0 Then Return New SNMPResult("SNMP Error! error-status " & m.ErrorStatus, SNMPErrorType.snmp_other_error)
        Return New SNMPResult(m.Value.ToString(), SNMPErrorType.snmp_no_error)
    End Function

End Class
