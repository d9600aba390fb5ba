Imports System.Net
Imports System.Net.NetworkInformation

''' <summary>
''' Pings every address of the class C subnet of each given local IP on a background thread and
''' keeps the hosts whose hardware address matches one of the masks ("?" matches any digit).
''' Events are raised on that thread.
''' </summary>
Public Class IPSearch

    Public Class IPMacObj
        Public IP As String = ""
        Public MAC As String = ""
    End Class

    Public Event Complete(ByVal success As Boolean)
    ''' <summary>
    ''' "progress count" is sent once per address tried, so 255 per subnet.
    ''' </summary>
    Public Event StatusUpdate(ByVal msg As String)

    Public IPMacPairList As New List(Of IPMacObj)
    Private mCancel As Boolean

    Public Sub PerformIPSearch(ByVal subnets() As String, ByVal macMasks As List(Of String))
        mCancel = False
        IPMacPairList.Clear()
        Dim t As New Threading.Thread(Sub() Search(subnets, macMasks))
        t.IsBackground = True
        t.Start()
    End Sub

    Public Sub CancelIPSearch()
        mCancel = True
    End Sub

    Private Sub Search(ByVal subnets() As String, ByVal macMasks As List(Of String))
        For Each subnet As String In subnets
            Dim b() As Byte = IPAddress.Parse(subnet).GetAddressBytes
            RaiseEvent StatusUpdate("Searching " & b(0) & "." & b(1) & "." & b(2) & ".*")
            For i As Integer = 1 To 255
                If mCancel Then
                    RaiseEvent Complete(False)
                    Return
                End If
                RaiseEvent StatusUpdate("progress count")
                If i = 255 Then Continue For
                b(3) = CByte(i)
                Dim ip As String = New IPAddress(b).ToString
                Try
                    If New Ping().Send(ip, 200).Status <> IPStatus.Success Then Continue For
                Catch ex As Exception
                    Continue For
                End Try
                Dim mac As String = LookupMAC(ip)
                For Each mask As String In macMasks
                    If mac Like mask Then
                        IPMacPairList.Add(New IPMacObj With {.IP = ip, .MAC = mac})
                        RaiseEvent StatusUpdate("Player found: " & ip & " " & mac)
                        Exit For
                    End If
                Next
            Next
        Next
        RaiseEvent Complete(True)
    End Sub

    ''' <summary>
    ''' Reads the hardware address of a host just pinged from the ARP table (/proc/net/arp, or the
    ''' output of "arp -a" where that file is missing); "" when it is not there. The result is 12
    ''' upper-case hex digits.
    ''' </summary>
    Private Shared Function LookupMAC(ByVal ip As String) As String
        Dim table As String
        Try
            If IO.File.Exists("/proc/net/arp") Then
                table = IO.File.ReadAllText("/proc/net/arp")
            Else
                Dim psi As New ProcessStartInfo("arp", "-a " & ip)
                psi.UseShellExecute = False
                psi.RedirectStandardOutput = True
                psi.CreateNoWindow = True
                Dim p As Process = Process.Start(psi)
                table = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
            End If
        Catch ex As Exception
            Return ""
        End Try
        For Each line As String In table.Split(New Char() {Chr(10)})
            Dim m = Text.RegularExpressions.Regex.Match(line, "^\s*" & Text.RegularExpressions.Regex.Escape(ip) & "\s.*?(([0-9A-Fa-f]{2}[-:]){5}[0-9A-Fa-f]{2})")
            If m.Success Then Return m.Groups(1).Value.Replace(":", "").Replace("-", "").ToUpper
        Next
        Return ""
    End Function
End Class
