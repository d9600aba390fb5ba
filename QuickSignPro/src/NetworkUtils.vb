Imports System.Net
Imports System.Net.NetworkInformation

''' <summary>
''' Subnet helpers on top of Scanner.GetIPV4_IPsAndMasks; the local address list itself is
''' Util.GetLocalIPs.
''' </summary>
Public Class NetworkUtils

    ''' <summary>
    ''' One block of text per network interface: name, description, type, state and its
    ''' addresses.
    ''' </summary>
    Public Shared Function ShowNetworkInterfaces() As String
        Dim sb As New Text.StringBuilder
        For Each ni As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            sb.AppendLine(ni.Name & " (" & ni.Description & ")")
            sb.AppendLine("  Type: " & ni.NetworkInterfaceType.ToString & ", Status: " & ni.OperationalStatus.ToString)
            For Each ua As UnicastIPAddressInformation In ni.GetIPProperties().UnicastAddresses
                sb.AppendLine("  Address: " & ua.Address.ToString)
            Next
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' True when both IPv4 addresses are on the same subnet under the mask.
    ''' </summary>
    Public Shared Function CompareSubnet(ByVal ip1 As IPAddress, ByVal ip2 As IPAddress, ByVal mask As IPAddress) As Boolean
        Dim a() As Byte = ip1.GetAddressBytes
        Dim b() As Byte = ip2.GetAddressBytes
        Dim m() As Byte = mask.GetAddressBytes
        If a.Length <> m.Length OrElse b.Length <> m.Length Then Return False
        For i As Integer = 0 To m.Length - 1
            If (a(i) And m(i)) <> (b(i) And m(i)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' The first local IPv4 address on the player's subnet, or "" when there is none or the
    ''' player address does not parse.
    ''' </summary>
    Public Shared Function DetermineLocalIP(ByVal playerIP As String) As String
        Dim player As IPAddress = Nothing
        If Not IPAddress.TryParse(playerIP, player) Then Return ""
        For Each ipm As Scanner.IPandMask In Scanner.GetIPV4_IPsAndMasks()
            If CompareSubnet(ipm.IP, player, ipm.Mask) Then Return ipm.IP.ToString
        Next
        Return ""
    End Function
End Class
