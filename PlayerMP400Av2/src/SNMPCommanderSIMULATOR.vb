Imports System.Reflection

''' <summary>
''' Backend without a network: each Get or Set goes to the HostSIMULATOR method get_ or set_ plus
''' the OID's last name (case-insensitive), or plus the last two names when that is how the method
''' is named (dirListingEntry.fileName.3 -> get_dirListingEntryFileName with index 3). The prefix
''' (technovare.tnet300, technovare.tsiHD, nordalia.tsiHD) does not matter. An object the
''' simulator does not cover gives "Result not found".
''' </summary>
Public Class SNMPCommanderSIMULATOR
    Inherits SNMPCommanderNTW

    Private m_Host As New HostSIMULATOR

    Public Overrides Function SNMPGet(ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String) As SNMPResult
        Return Route("get_", OID, Host, Port, Nothing)
    End Function

    Public Overrides Function SNMPSet(ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String, ByVal Value As String, ByVal Type As ISNMPCommander.Type) As SNMPResult
        Return Route("set_", OID, Host, Port, Value)
    End Function

    ''' <summary>
    ''' Only the file listing table (…dirListingEntry) can be walked: the names as
    ''' 1.3.6.1.4.1.27276.3.4.6.1.2.N lines, then the sizes as …3.4.6.1.3.N lines.
    ''' </summary>
    Public Overrides Function SNMPWalk(ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal Community As String) As SNMPWalkResult
        If Not OID.EndsWith("dirListingEntry", StringComparison.OrdinalIgnoreCase) Then
            Return New SNMPWalkResult("Non-Existent OID!", New List(Of String), SNMPErrorType.snmp_non_existent_OID)
        End If
        Dim lines As New List(Of String)
        Dim sizes As New List(Of String)
        Dim i As Integer = 0
        Do
            Dim res As SNMPResult = m_Host.get_dirListingEntryFileName(Host, CStr(Port), i)
            If res.ErrorType = SNMPErrorType.snmp_unimplemented Then Exit Do
            If res.snmpError Then Return New SNMPWalkResult(res.resultMessage, New List(Of String), res.ErrorType)
            lines.Add("1.3.6.1.4.1.27276.3.4.6.1.2." & i & ": " & res.resultMessage)
            sizes.Add("1.3.6.1.4.1.27276.3.4.6.1.3." & i & ": " & m_Host.get_dirListingEntryFileSize(Host, CStr(Port), i).resultMessage)
            i += 1
        Loop
        lines.AddRange(sizes)
        Return New SNMPWalkResult("", lines, SNMPErrorType.snmp_no_error)
    End Function

    Private Function Route(ByVal prefix As String, ByVal OID As String, ByVal Host As String, ByVal Port As Integer, ByVal value As String) As SNMPResult
        Dim parts As String() = OID.Split("."c)
        Dim n As Integer = parts.Length
        Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase
        Dim m As MethodInfo = If(n > 1, GetType(HostSIMULATOR).GetMethod(prefix & parts(n - 2), flags), Nothing)
        If m Is Nothing AndAlso n > 2 Then m = GetType(HostSIMULATOR).GetMethod(prefix & parts(n - 3) & parts(n - 2), flags)
        If m Is Nothing Then Return New SNMPResult("Result not found", SNMPErrorType.snmp_unimplemented)
        Dim index As Integer = 0
        Integer.TryParse(parts(n - 1), index)
        Dim args As Object() = {Host, CStr(Port), If(value IsNot Nothing, CObj(value), CObj(index))}
        ReDim Preserve args(m.GetParameters().Length - 1)
        Return CType(m.Invoke(m_Host, args), SNMPResult)
    End Function

End Class
