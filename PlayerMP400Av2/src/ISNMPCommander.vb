''' <summary>
''' One SNMP backend of MP400ACommander (NTW, SIMULATOR or STANDARD). Timeouts are in
''' milliseconds; MaxRetries counts the extra attempts after the first.
''' </summary>
Public Interface ISNMPCommander

    ''' <summary>
    ''' How SNMPSet sends Value. The other names are the same values under the names callers use:
    ''' 1 guess from the text, 2 string, 3 integer, 4 IP address.
    ''' </summary>
    Enum Type
        AutoDetect = 1
        StringValue = 2
        IntegerValue = 3
        IPAddress = 4
        stOctetStr = StringValue
        SNMPString = StringValue
        [STRING] = StringValue
        TypeString = StringValue
        SetString = StringValue
        OctetString = StringValue
        stInteger = IntegerValue
        SNMPInteger = IntegerValue
        [INTEGER] = IntegerValue
        INTEGER32 = IntegerValue
        TypeInteger = IntegerValue
        SetInt = IntegerValue
    End Enum

    Property Community As String
    Property MaxRetries As Integer
    Property SendTimeOut As Integer
    Property ReceiveTimeOut As Integer
    Property v3UserName As String
    Property v3AuthPWD As String
    Property v3PrivPWD As String
    Property v3ContextName As String
    ReadOnly Property Information As String
    ReadOnly Property MIBDirectory As String
    ReadOnly Property MIBManager As RFC1157.Mgmt

    Sub SetSNMPV1(ByVal community As String)
    Sub SetSNMPV2C(ByVal community As String)
    Sub SetSNMPV3(ByVal UserName As String, ByVal AuthPassWord As String)
    Sub SetSNMPV3(ByVal UserName As String)
    Function LoadMIBDirectory(ByVal dir As String) As Boolean
    Function SNMPGet(ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String) As SNMPResult
    Function SNMPSet(ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String, ByVal Value As String, ByVal Type As Type) As SNMPResult
    Function SNMPWalk(ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String) As SNMPWalkResult
    Function LookUp(ByVal OID As String) As SNMPResult
    Function GetLocalIP() As Object
    Function GetAutoCompleteSource() As List(Of String)

End Interface
