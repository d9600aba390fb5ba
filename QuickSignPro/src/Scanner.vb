' Finds devices on the local IPv4 networks by broadcasting an SNMP request and collecting the
' replies. GetIPV4_IPsAndMasks lists the IPv4 unicast addresses with their masks,
' CalculateBroadcastIP turns each into a subnet broadcast address, and PerformScan sends one
' request per distinct broadcast address to UDP port 161. Every reply that decodes as OK becomes a
' ScannedPlayer holding the sender's IP and a hex string built from the reply.
#Region "Using directives"
Imports System.Net
Imports System.Data
Imports System.Net.Sockets
Imports System.Text
#End Region

Public Class Scanner

	Public Class ScannedPlayer
		Public Ip As String = ""
		Public MAC As String = ""
		Public Sub New(ByVal ipstring As String, ByVal MACstring As String)
			Ip = ipstring
			MAC = MACstring
		End Sub
	End Class

	Public Class IPandMask
		Public IP As System.Net.IPAddress
		Public Mask As System.Net.IPAddress
	End Class

	''' <summary>
	''' Addresses without an IPv4 mask are skipped, so every returned entry has both IP and Mask set
	''' for CalculateBroadcastIP.
	''' </summary>
	Public Shared Function GetIPV4_IPsAndMasks() As List(Of IPandMask)
		Dim netInterfaces() As System.Net.NetworkInformation.NetworkInterface
		netInterfaces = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
		Dim retList As New System.Collections.Generic.List(Of IPandMask)()
		If netInterfaces Is Nothing OrElse netInterfaces.Length < 1 Then
			Return retList
		End If
		For Each netInterface As System.Net.NetworkInformation.NetworkInterface In netInterfaces
			Dim ipProps As System.Net.NetworkInformation.IPInterfaceProperties = netInterface.GetIPProperties()
			Dim strIpAddresses As String = ""
			Dim unicastIpAddressInformations As System.Net.NetworkInformation.UnicastIPAddressInformationCollection = ipProps.UnicastAddresses
			If unicastIpAddressInformations IsNot Nothing Then
				For Each unicastAddressInfo As System.Net.NetworkInformation.UnicastIPAddressInformation In unicastIpAddressInformations
					If unicastAddressInfo.Address.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
						Dim t As New IPandMask()
						t.IP = unicastAddressInfo.Address 'This is a valid IPv4 address.
						If t.IP.AddressFamily = Sockets.AddressFamily.InterNetwork AndAlso Not IsNothing(unicastAddressInfo.IPv4Mask) Then
							t.Mask = unicastAddressInfo.IPv4Mask
							retList.Add(t)
						End If
					End If
				Next
			End If
		Next
		Return retList
	End Function

	Public Shared Function PerformScan() As ScannedPlayer()
		Dim ips = GetIPV4_IPsAndMasks()
		Dim errorMsg As String = ""
		Dim l As New List(Of ScannedPlayer)
		Dim usedBroadcasts As New List(Of String)
		If ips.Count = 0 Then Return l.ToArray
		For Each ipv4 As IPandMask In ips
			Dim snmp As New PlayerMP400Av2.SNMPCommanderNTW
			Dim buff() As Byte = snmp.Make2CPacket("1.3.6.1.4.1.27276.3.1.8.0")
			Dim s = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
			s.EnableBroadcast = True
			s.Close()
			Dim dEP As Net.IPAddress = CalculateBroadcastIP(ipv4)
			' Interfaces on the same subnet give the same broadcast address, so each subnet is
			' probed only once.
			If usedBroadcasts.Contains(dEP.ToString) Then

			Else
				usedBroadcasts.Add(dEP.ToString)
				Dim uS As UdpClient = Nothing
				Try
					Dim destEndPoint = New IPEndPoint(dEP, 161)
					uS = New UdpClient()
					uS.EnableBroadcast = True
					uS.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, 5000)
					uS.Send(buff, buff.Length, destEndPoint)
				Catch ex As Exception
					If uS IsNot Nothing Then uS.Close()
					' A send failure shows the message and returns the players found so far,
					' leaving any remaining addresses unscanned.
					CodeProject.Dialog.MsgBox.Show(My.Forms.Main, "Network Error: " & ex.Message, "")
					Return l.ToArray
				End Try
				Dim sEP As New IPEndPoint(IPAddress.Any, 0)
				Dim complete As Boolean = False
				Try
					' complete is never set, so the loop ends only when Receive throws, such as
					' after 5000 ms with no reply; the catch swallows that and Finally closes the
					' client.
					Do While complete = False
						Dim bt() As Byte = uS.Receive(sEP)
						Dim p As PlayerMP400Av2.SNMPResult = snmp.Decode2CPacket(bt)
						If p.ErrorType = PlayerMP400Av2.SNMPErrorType.OK Then
							'get the mac 
							Dim mac As String = ""
							' Each character's code becomes two hex digits, e.g. codes 0, 26, 43
							' give "001A2B"; codes above 255 give more digits.
							For Each c As Char In p.resultMessage
								Dim s16 As Int16 = Convert.ToInt16(c)
								mac &= s16.ToString("X2")
							Next
							'Get the ip address (stored in a <ip>:<port> format) and remove the port number
							Dim ipstring = sEP.ToString
							Dim pindex As Integer = ipstring.IndexOf(":"c)
							If pindex <> -1 Then ipstring = ipstring.Remove(pindex)
							Dim sp As New QuickSignPro.Scanner.ScannedPlayer(ipstring, mac)
							l.Add(sp)
						End If
					Loop
				Catch ex As Exception
				Finally
					uS.Close()
				End Try
			End If
		Next
		Return l.ToArray
	End Function

	Private Shared Function CalculateBroadcastIP(ByVal ipm As IPandMask) As System.Net.IPAddress
		Dim ipNoByte As UInteger
		Dim maskNobyte As UInteger
		Dim broadCastAddrByte As UInteger
		Dim ipAddr As System.Net.IPAddress = ipm.IP
		Dim submask As System.Net.IPAddress = ipm.Mask
		ipNoByte = System.BitConverter.ToUInt32(ipAddr.GetAddressBytes, 0)
		maskNobyte = System.BitConverter.ToUInt32(submask.GetAddressBytes, 0)
		broadCastAddrByte = Not maskNobyte
		broadCastAddrByte = broadCastAddrByte Or ipNoByte
		Return New System.Net.IPAddress(System.BitConverter.GetBytes(broadCastAddrByte))
	End Function

End Class
