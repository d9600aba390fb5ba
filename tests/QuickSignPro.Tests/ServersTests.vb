Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Xunit

''' <summary>
''' TNETLoader's HTTP server (StartHttpServer / StopHttpServer) and FTP server (FtP_Server1 with its
''' event handlers), run on 127.0.0.1. The FTP server listens on port 21.
''' </summary>
Public Class ServersTests
    ''' <summary>
    ''' TNETLoader's servers and their state are private instance members, reached through
    ''' reflection with these flags.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    Private Shared Function NewTempDir() As String
        ' A random folder under the temp path, so runs never share files.
        Dim d As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(d)
        Return d
    End Function

    <Fact>
    Public Sub HttpServerServesMappedFileAndReportsMissingOne()
        Dim dir As String = NewTempDir()
        File.WriteAllText(Path.Combine(dir, "clip.txt"), "clip data")
        Dim loader As New TNETLoader(Nothing)
        Dim messages As New List(Of String)
        ' The handler runs on the server's threads, so the list is locked both here and when it is
        ' read.
        loader.SetTLEventHandler(Sub(eo)
                                     SyncLock messages
                                         messages.Add(eo.Message)
                                     End SyncLock
                                 End Sub)
        ' The server raises its events on its own threads, some after the reply has gone out.
        Dim raised = Function(m As String) System.Threading.SpinWait.SpinUntil(Function()
                                                                                    SyncLock messages
                                                                                        Return messages.Contains(m)
                                                                                    End SyncLock
                                                                                End Function, 5000)
        ' Only names added to the redirector are served; "missing.txt" is never added.
        Dim redirector As New HTTPRedirector(dir)
        redirector.Add("clip.txt", Path.Combine(dir, "clip.txt"), False)
        ' Port 0 lets the OS choose a free port. The listener is stopped and only the number is
        ' kept for the server.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim url As String = "http://127.0.0.1:" & port & "/"
        ' No proxy, so requests go straight to the loopback server.
        Dim wc As New WebClient With {.Proxy = Nothing}

        GetType(TNETLoader).GetMethod("StartHttpServer", Flags).Invoke(loader, New Object() {redirector, port})
        Try
            Assert.Equal("clip data", wc.DownloadString(url & "clip.txt"))
            Assert.True(raised("Downloading file clip.txt ..."))
            ' An unmapped name must come back as 404 and raise the server-error message.
            Dim ex As WebException = Assert.Throws(Of WebException)(Function() wc.DownloadString(url & "missing.txt"))
            Assert.Equal(HttpStatusCode.NotFound, CType(ex.Response, HttpWebResponse).StatusCode)
            Assert.True(raised("SERVER ERROR: File not found: missing.txt"))
        Finally
            GetType(TNETLoader).GetMethod("StopHttpServer", Flags).Invoke(loader, Nothing)
        End Try
        ' After StopHttpServer, nothing answers on the port, so the same download that worked must
        ' now fail.
        Assert.Throws(Of WebException)(Function() wc.DownloadString(url & "clip.txt"))
    End Sub

    <Fact>
    Public Sub FtpServerStoresUpload()
        Dim dir As String = NewTempDir()
        Dim data As Byte() = System.Text.Encoding.ASCII.GetBytes("player log")
        Dim loader As New TNETLoader(Nothing)
        ' What run_upload_files sets before it asks the player to upload.
        GetType(TNETLoader).GetField("m_FtpRoot", Flags).SetValue(loader, dir)
        ' The expected size of the upload, set to the bytes about to be sent.
        GetType(TNETLoader).GetField("m_TotalBytesThisFile", Flags).SetValue(loader, CLng(data.Length))
        GetType(TNETLoader).GetField("m_FTPMaxProgress", Flags).SetValue(loader, 100)
        ' The IP of ftpPlayer is the only host the server lets upload; each call replaces the
        ' player.
        Dim uploadingPlayer = Sub(ip As String) GetType(TNETLoader).GetField("ftpPlayer", Flags).SetValue(loader, New PlayerObj With {.IPAddress = ip})
        Dim ftp As LumiSoft.Net.FTP.Server.FTP_Server = GetType(TNETLoader).GetProperty("FtP_Server1", Flags).GetValue(loader)
        ftp.IpAddress = "127.0.0.1"
        ftp.Enabled = True
        Dim upload = Sub()
                         ' Anonymous login with an empty password.
                         Dim req As FtpWebRequest = CType(WebRequest.Create("ftp://127.0.0.1/log.txt"), FtpWebRequest)
                         req.Method = WebRequestMethods.Ftp.UploadFile
                         req.Credentials = New NetworkCredential("anonymous", "")
                         req.Proxy = Nothing
                         Using s As Stream = req.GetRequestStream()
                             s.Write(data, 0, data.Length)
                         End Using
                         ' GetResponse finishes the transfer, and it is where a refused upload
                         ' throws WebException.
                         req.GetResponse().Close()
                     End Sub
        Try
            ' Another host than the player asked to upload is turned away.
            uploadingPlayer("127.0.0.2")
            Assert.Throws(Of WebException)(upload)
            Assert.False(File.Exists(Path.Combine(dir, "log.txt")))
            uploadingPlayer("127.0.0.1")
            upload()
        Finally
            ' Disabling the server in the Finally frees port 21 even when an assert fails.
            ftp.Enabled = False
        End Try
        Assert.Equal(data, File.ReadAllBytes(Path.Combine(dir, "log.txt")))
        ' The enum field is read by reflection and both sides are compared as Integer.
        Assert.Equal(CInt(TNETLoader.FTPUploadStates.FTPUploadComplete), CInt(GetType(TNETLoader).GetField("m_FTPUploadState", Flags).GetValue(loader)))
    End Sub
End Class
