' PlayerStandIn stands in for the media players the program manages (it is not a device). For each
' loopback address given it answers SNMP v2c GET, GETNEXT and SET on UDP 161 and the scheduler's
' RELOAD on TCP 12800; it answers the program's broadcast scan (127.255.255.255:161) from each
' player's own address. Objects HostSIMULATOR covers (current item, transfer control, free space,
' file listing, playlists, layers, play mode, config save) use its per-player state through
' SNMPCommanderSIMULATOR; other objects keep the value last SET or a plain default. Told to store a
' file (store*File, firmware/software upgrade address, the X-App and splash commands on system.80.0)
' it fetches the URL over HTTP and lists the file afterwards; erasexapp clears the X-App version;
' formatMedia starts a format that mediaStatus reports; on ftpPut it uploads the named file to the FTP
' server named, from its own address. One line is printed per request handled.
'   mono PlayerStandIn.exe 127.0.0.2=0016E8000002 127.0.0.3=0016E8000003=Scheduler
' (address=MAC[=X-App version reported on system.36.0]; UDP 161 needs root.)
Imports System.Net
Imports System.Net.Sockets
Imports PlayerMP400Av2
Imports X690

Module PlayerStandIn

    Private Class Player
        Public IP As String
        Public Socket As UdpClient
        ''' <summary>Values by numeric OID: the defaults and every value SET.</summary>
        Public Values As New Dictionary(Of String, Universal)
        ''' <summary>transferControl while the stand-in itself transfers; Nothing defers to the simulator.</summary>
        Public Transfer As String
        Public Files As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)
        ''' <summary>When formatMedia was last set; mediaStatus follows the format from then.</summary>
        Public Formatted As Date
    End Class

    Private Sim As New SNMPCommanderSIMULATOR
    Private Mib As RFC1157.Mgmt
    Private ReadOnly Lock As New Object

    Sub Main(ByVal args As String())
        Dim mibDir As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MIBDL")
        If args.Length = 0 OrElse Not Sim.LoadMIBDirectory(mibDir) Then
            Console.WriteLine("usage: PlayerStandIn.exe 127.0.0.2=0016E8000002 [...] (MIB files in " & mibDir & ")")
            Environment.Exit(1)
        End If
        Mib = Sim.MIBManager
        Dim players As New List(Of Player)
        For Each a As String In args
            Dim p As String() = a.Split("="c)
            Dim pl As New Player With {.IP = p(0), .Socket = New UdpClient(New IPEndPoint(IPAddress.Parse(p(0)), 161))}
            pl.Values(Key("network.macAddress.0")) = New Universal(4, Enumerable.Range(0, 6).Select(Function(i) Convert.ToByte(p(1).Substring(i * 2, 2), 16)).ToArray())
            pl.Values(Key("network.tnetIPAddress.0")) = New Universal(p(0))
            pl.Values(Key("system.36.0")) = New Universal(If(p.Length > 2, p(2), ""))
            pl.Values(Key("monitor.videoDisplayResolution.0")) = New Universal(8)
            pl.Values(Key("system.timeZone.0")) = New Universal(0)
            pl.Values(Key("system.modulatorPresence.0")) = New Universal(1)
            pl.Values(Key("system.modulatorChannel.0")) = New Universal(0)
            pl.Values(Key("system.currentClockTicks.0")) = New Universal(CInt((Date.UtcNow - New Date(1970, 1, 1)).TotalSeconds))
            players.Add(pl)
            Start(Sub() Serve(pl))
            Dim tcp As New TcpListener(IPAddress.Parse(pl.IP), 12800)
            tcp.Start()
            Start(Sub() Reload(pl, tcp))
            Console.WriteLine("player " & pl.IP & " MAC " & p(1))
        Next
        Dim bc As New UdpClient(New IPEndPoint(IPAddress.Parse("127.255.255.255"), 161))
        Start(Sub()
                  Do
                      Dim ep As IPEndPoint = Nothing
                      Dim b As Byte() = bc.Receive(ep)
                      For Each pl As Player In players
                          Reply(pl, b, ep, "broadcast ")
                      Next
                  Loop
              End Sub)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Private Sub Start(ByVal work As Threading.ThreadStart)
        Dim t As New Threading.Thread(work)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Function Key(ByVal name As String) As String
        Return String.Join(".", Mib.OID("enterprises.technovare.tsiHD." & name))
    End Function

    Private Sub Serve(ByVal pl As Player)
        Do
            Dim ep As IPEndPoint = Nothing
            Dim b As Byte() = pl.Socket.Receive(ep)
            Reply(pl, b, ep, "")
        Loop
    End Sub

    Private Sub Reply(ByVal pl As Player, ByVal b As Byte(), ByVal ep As IPEndPoint, ByVal how As String)
        Try
            Dim m As Snmp.Message = Snmp.Message.Decode(b)
            Dim kind As String = If(m.PduType = Snmp.Message.SetRequest, "SET", If(m.PduType = Snmp.Message.GetNextRequest, "GETNEXT", "GET"))
            SyncLock Lock
                If m.PduType = Snmp.Message.SetRequest Then DoSet(pl, m.Oid, m.Value)
                If m.PduType = Snmp.Message.GetNextRequest Then
                    Dim nxt As UInteger() = NextOid(pl, m.Oid)
                    If nxt Is Nothing Then m.Value = New Universal(&H82, New Byte() {}) Else m.Oid = nxt
                End If
                If m.Value.Tag <> &H82 Then m.Value = GetValue(pl, m.Oid)
            End SyncLock
            m.PduType = Snmp.Message.Response
            Dim r As Byte() = m.Encode()
            pl.Socket.Send(r, r.Length, ep)
            Dim shown As String = If(m.Value.Tag = 4 AndAlso m.Value.Data.Any(Function(x) x < 32 OrElse x > 126), BitConverter.ToString(m.Value.Data), m.Value.ToString())
            Console.WriteLine(pl.IP & " " & how & kind & " " & Mib.Lookup(m.Oid) & " = " & shown)
        Catch ex As Exception
            Console.WriteLine(pl.IP & " bad request from " & ep.ToString() & ": " & ex.Message)
        End Try
    End Sub

    Private Function GetValue(ByVal pl As Player, ByVal oid As UInteger()) As Universal
        Dim name As String = Mib.Lookup(oid)
        If name.EndsWith("transferControl.0") AndAlso pl.Transfer IsNot Nothing Then Return New Universal(CInt(pl.Transfer))
        If name.EndsWith("mediaStatus.0") AndAlso pl.Formatted <> Date.MinValue Then
            ' Eight digits, the hex percent, the state: formatting (7) for about 7 s, then done (B).
            Dim pc As Integer = Math.Min(100, CInt((Date.Now - pl.Formatted).TotalSeconds * 15))
            Return New Universal("00000000" & pc.ToString("X2") & If(pc < 100, "7", "B"))
        End If
        Dim r As SNMPResult = Sim.SNMPGet(name, pl.IP, 161, "public")
        Dim num As Integer
        If Not r.snmpError Then Return If(Integer.TryParse(r.resultMessage, num), New Universal(num), New Universal(r.resultMessage))
        Dim v As Universal = Nothing
        If pl.Values.TryGetValue(String.Join(".", oid), v) Then Return v
        Return New Universal(&H81, New Byte() {})
    End Function

    Private Sub DoSet(ByVal pl As Player, ByVal oid As UInteger(), ByVal value As Universal)
        Dim name As String = Mib.Lookup(oid)
        Dim text As String = value.ToString()
        pl.Values(String.Join(".", oid)) = value
        Dim parts As String() = name.Split("."c)
        Select Case parts(parts.Length - 2).ToLowerInvariant()
            Case "storevideofile", "storeimagefile", "storebrowserfile", "storeplaylistfile"
                ' The simulator lists the file once the fetch is done (storeVideoFile stands for all three kinds).
                ' A playlist is not listed: the simulator's playlist step would fetch it a second time.
                If name.EndsWith("storePlaylistFile.0") Then
                    Fetch(pl, text, "255", "1", "134", Nothing)
                Else
                    Fetch(pl, text, "255", Nothing, "134", Sub() Sim.SNMPSet("enterprises.technovare.tsiHD.media.storeVideoFile.0", pl.IP, 161, "public", Uri.UnescapeDataString(text), ISNMPCommander.Type.StringValue))
                End If
            Case "firmwareupgradeaddress", "softwareupgradeaddress"
                ' Fetched, the file burns (242) for a few seconds, then the upgrade is done (240).
                Fetch(pl, text, "241", "242", "245", Sub() Start(Sub()
                                                                     Threading.Thread.Sleep(6000)
                                                                     pl.Transfer = "240"
                                                                 End Sub))
            Case "80"
                Dim cmd As String() = text.Split(";"c)
                If cmd.Length > 2 AndAlso cmd(1) = "downloadxapp" Then
                    Fetch(pl, cmd(2), "145", "144", "146", Sub() pl.Values(Key("system.36.0")) = New Universal(IO.Path.GetFileNameWithoutExtension(cmd(2))))
                ElseIf cmd.Length > 2 AndAlso cmd(1) = "downloadsplash" Then
                    Fetch(pl, cmd(2), "255", "1", "134", Nothing)
                ElseIf cmd.Length > 1 AndAlso cmd(1) = "erasexapp" Then
                    pl.Values(Key("system.36.0")) = New Universal("")
                End If
            Case "formatmedia"
                pl.Formatted = Date.Now
            Case "ftpput"
                ' "VIDEO,name,ftp://server": the bytes fetched for name (none for the simulator's own files).
                Dim f As String() = text.Split(","c)
                Dim data As Byte() = New Byte() {}
                pl.Files.TryGetValue(f(1), data)
                Start(Sub() Console.WriteLine(pl.IP & " ftpPut " & f(1) & " to " & f(2) & ": " & FtpPut(pl.IP, If(data, New Byte() {}), f(1), f(2))))
            Case Else
                Sim.SNMPSet(name, pl.IP, 161, "public", text, ISNMPCommander.Type.AutoDetect)
        End Select
    End Sub

    ''' <summary>
    ''' Fetches url in the background; transferControl reads busy meanwhile, then done (Nothing: the
    ''' simulator's) or failed. after runs once the file is in.
    ''' </summary>
    Private Sub Fetch(ByVal pl As Player, ByVal url As String, ByVal busy As String, ByVal done As String, ByVal failed As String, ByVal after As Action)
        pl.Transfer = busy
        Start(Sub()
                  Dim data As Byte() = Nothing
                  Dim msg As String
                  Try
                      Using wc As New WebClient
                          data = wc.DownloadData(url)
                      End Using
                      msg = data.Length & " bytes"
                  Catch ex As Exception
                      msg = ex.Message
                  End Try
                  SyncLock Lock
                      pl.Transfer = If(data Is Nothing, failed, done)
                      If data IsNot Nothing Then
                          pl.Files(IO.Path.GetFileName(New Uri(url).LocalPath)) = data
                          If after IsNot Nothing Then after()
                      End If
                  End SyncLock
                  Console.WriteLine(pl.IP & " fetched " & url & ": " & msg)
              End Sub)
    End Sub

    ''' <summary>
    ''' Stores data as name on the FTP server (anonymous, passive mode), connecting from the
    ''' player's own address as a player on the network does; FtpWebRequest cannot bind one under
    ''' Mono. True once the server confirms the transfer.
    ''' </summary>
    Private Function FtpPut(ByVal ip As String, ByVal data As Byte(), ByVal name As String, ByVal server As String) As Boolean
        Dim host As New Uri(If(server.Contains("://"), server, "ftp://" & server))
        Try
            Using ctl As New TcpClient(New IPEndPoint(IPAddress.Parse(ip), 0))
                ctl.Connect(host.Host, If(host.Port > 0, host.Port, 21))
                Dim r As New IO.StreamReader(ctl.GetStream())
                Dim w As New IO.StreamWriter(ctl.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
                Dim ask = Function(cmd As String) As String
                              If cmd IsNot Nothing Then w.WriteLine(cmd)
                              Dim line As String = r.ReadLine()
                              While line IsNot Nothing AndAlso line.Length > 3 AndAlso line(3) = "-"c
                                  line = r.ReadLine()
                              End While
                              Return If(line, "")
                          End Function
                If Not ask(Nothing).StartsWith("220") OrElse Not ask("USER anonymous").StartsWith("3") _
                    OrElse Not ask("PASS player").StartsWith("230") OrElse Not ask("TYPE I").StartsWith("200") Then Return False
                Dim pasv As String = ask("PASV")
                If Not pasv.StartsWith("227") Then Return False
                Dim n As Integer() = pasv.Substring(pasv.IndexOf("("c) + 1).TrimEnd(")"c, "."c).Split(","c).Select(Function(x) Integer.Parse(x.Trim())).ToArray()
                Using dataConn As New TcpClient(New IPEndPoint(IPAddress.Parse(ip), 0))
                    dataConn.Connect(String.Join(".", n.Take(4)), n(4) * 256 + n(5))
                    If Not ask("STOR " & name).StartsWith("1") Then Return False
                    dataConn.GetStream().Write(data, 0, data.Length)
                End Using
                Dim stored As Boolean = ask(Nothing).StartsWith("226")
                ask("QUIT")
                Return stored
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>The next OID after oid among the file listing rows and the values held.</summary>
    Private Function NextOid(ByVal pl As Player, ByVal oid As UInteger()) As UInteger()
        Dim keys As List(Of UInteger()) = pl.Values.Keys.Select(Function(k) k.Split("."c).Select(Function(s) UInteger.Parse(s)).ToArray()).ToList()
        Dim entry As String = "enterprises.technovare.tsiHD.media.fileListingTable.dirListingEntry."
        Dim i As UInteger = 0
        While Not Sim.SNMPGet(entry & "fileName." & i, pl.IP, 161, "public").snmpError
            keys.Add(Mib.OID(entry & "fileName." & i))
            keys.Add(Mib.OID(entry & "fileSize." & i))
            i += 1UI
        End While
        keys.Sort(AddressOf Compare)
        Return keys.FirstOrDefault(Function(k) Compare(k, oid) > 0)
    End Function

    Private Function Compare(ByVal a As UInteger(), ByVal b As UInteger()) As Integer
        For i As Integer = 0 To Math.Min(a.Length, b.Length) - 1
            If a(i) <> b(i) Then Return a(i).CompareTo(b(i))
        Next
        Return a.Length.CompareTo(b.Length)
    End Function

    ''' <summary>The scheduler X-App's TCP command port: RELOAD is answered OK.</summary>
    Private Sub Reload(ByVal pl As Player, ByVal tcp As TcpListener)
        Do
            Using c As TcpClient = tcp.AcceptTcpClient()
                Dim s As NetworkStream = c.GetStream()
                Dim buf(255) As Byte
                Dim cmd As String = Text.Encoding.ASCII.GetString(buf, 0, s.Read(buf, 0, buf.Length)).Trim()
                Dim answer As Byte() = Text.Encoding.ASCII.GetBytes(If(cmd = "RELOAD", "OK", "ERROR"))
                s.Write(answer, 0, answer.Length)
                Console.WriteLine(pl.IP & " TCP " & cmd)
            End Using
        Loop
    End Sub

End Module
