' Stands in for CLWebServer.MyWebServer: a small HTTP server that answers GET requests on a port with the
' file (or text) an HTTPRedirector maps the requested name to, reporting progress through StatusUpdate.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace Global.CLWebServer

    Public Class MyWebServer
        Public Enum WebServerEventType
            ServerDownloadStatus
            HTTPGet
            ServerIdle
            DownloadComplete
        End Enum

        Public Class ed_download_progress
            Public downloaded_size As Long
            Public percent_complete As Integer
        End Class

        Public Class ed_http_get
            Public request_file_name As String
        End Class

        Public Class ed_request_complete
            Public ErrorOccurred As Boolean
            Public Message As String
        End Class

        Public Event StatusUpdate(ByVal etype As WebServerEventType, ByVal edata As Object)

        Private ReadOnly m_Redirector As Global.QuickSignPro.HTTPRedirector
        Private ReadOnly m_Listener As TcpListener
        Private m_Active As Integer

        Public Sub New(ByVal r As Global.QuickSignPro.HTTPRedirector, ByVal port As Integer)
            m_Redirector = r
            m_Listener = New TcpListener(IPAddress.Any, port)
            m_Listener.Start()
            Dim t As New Thread(AddressOf AcceptLoop)
            t.IsBackground = True
            t.Start()
        End Sub

        Public Sub CloseServer()
            m_Listener.Stop()
        End Sub

        Private Sub AcceptLoop()
            Try
                Do
                    Dim client As TcpClient = m_Listener.AcceptTcpClient()
                    ThreadPool.QueueUserWorkItem(Sub() Serve(client))
                Loop
            Catch ex As SocketException
                ' The listener was stopped by CloseServer.
            Catch ex As ObjectDisposedException
            End Try
        End Sub

        Private Sub Serve(ByVal client As TcpClient)
            Interlocked.Increment(m_Active)
            Dim done As New ed_request_complete()
            Try
                Using client
                    Dim ns As NetworkStream = client.GetStream()
                    Dim reader As New StreamReader(ns)
                    Dim parts As String() = reader.ReadLine().Split(" "c)
                    Do While reader.ReadLine().Length > 0
                    Loop
                    If parts.Length < 2 OrElse parts(0) <> "GET" Then
                        WriteHead(ns, "501 Not Implemented", 0, "text/plain")
                        Return
                    End If
                    Dim name As String = Uri.UnescapeDataString(parts(1).Split("?"c)(0).TrimStart("/"c))
                    RaiseEvent StatusUpdate(WebServerEventType.HTTPGet, New ed_http_get With {.request_file_name = name})

                    Dim source As String = m_Redirector.GetFileAndPath(name)
                    Dim body As Stream
                    Try
                        If m_Redirector.IsString(name) Then
                            body = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(source))
                        Else
                            body = New FileStream(source, FileMode.Open, FileAccess.Read, FileShare.Read)
                        End If
                    Catch ex As Exception
                        WriteHead(ns, "404 Not Found", 0, "text/plain")
                        Throw New IOException("File not found: " & name)
                    End Try

                    Using body
                        WriteHead(ns, "200 OK", body.Length, System.Web.MimeMapping.GetMimeMapping(name))
                        Dim buf(65535) As Byte
                        Dim sent As Long = 0
                        Dim lastPct As Integer = -1
                        Do
                            Dim n As Integer = body.Read(buf, 0, buf.Length)
                            If n = 0 Then Exit Do
                            ns.Write(buf, 0, n)
                            sent += n
                            Dim pct As Integer = CInt(sent * 100 \ body.Length)
                            If pct <> lastPct Then
                                lastPct = pct
                                RaiseEvent StatusUpdate(WebServerEventType.ServerDownloadStatus, New ed_download_progress With {.downloaded_size = sent, .percent_complete = pct})
                            End If
                        Loop
                    End Using
                End Using
            Catch ex As Exception
                done.ErrorOccurred = True
                done.Message = ex.Message
            End Try
            RaiseEvent StatusUpdate(WebServerEventType.DownloadComplete, done)
            If Interlocked.Decrement(m_Active) = 0 Then RaiseEvent StatusUpdate(WebServerEventType.ServerIdle, Nothing)
        End Sub

        Private Shared Sub WriteHead(ByVal ns As Stream, ByVal status As String, ByVal length As Long, ByVal contentType As String)
            Dim head As String = "HTTP/1.0 " & status & vbCrLf & "Content-Type: " & contentType & vbCrLf & _
                "Content-Length: " & length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf
            Dim b As Byte() = System.Text.Encoding.ASCII.GetBytes(head)
            ns.Write(b, 0, b.Length)
        End Sub
    End Class

End Namespace
