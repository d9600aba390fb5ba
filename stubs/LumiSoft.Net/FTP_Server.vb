' Stands in for LumiSoft.Net.FTP.Server (FTP_Server and its event args): a small FTP server on port 21
' (USER, PASS, PWD, CWD, TYPE, PASV, LIST, RETR, STOR, DELE, NOOP, QUIT) that leaves
' authentication and all file access to its events.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace LumiSoft.Net.FTP.Server

    Public Class FileSysEntry_EventArgs
        Inherits EventArgs
        Public Name As String
        Public Validated As Boolean = True
        Public FileStream As Stream
        Public DirInfo As DataSet

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class ValidateIP_EventArgs
        Inherits EventArgs
        Public Validated As Boolean = True
        Public RemoteEndPoint As IPEndPoint
    End Class

    ''' <summary>
    ''' Unlike LumiSoft's AuthUser_EventArgs, which passes the user name and password to the
    ''' handler, this stub's args carry neither the USER name nor the PASS text, so a handler can
    ''' only accept or refuse the login blindly.
    ''' </summary>
    Public Class AuthUser_EventArgs
        Inherits EventArgs
        Public Validated As Boolean = False
    End Class

    Public Class UploadProgress_EventArgs
        Inherits EventArgs
        Public FileName As String
        Public BytesUploaded As Long
        Public Complete As Boolean
        Public [Error] As Boolean
    End Class

    Public Class FTP_Server
        Public Event GetDirInfo(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs)
        Public Event GetFile(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs)
        Public Event StoreFile(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs)
        Public Event DeleteFile(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs)
        Public Event DirExists(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs)
        Public Event ValidateIPAddress(ByVal sender As Object, ByVal e As ValidateIP_EventArgs)
        Public Event AuthUser(ByVal sender As Object, ByVal e As AuthUser_EventArgs)
        Public Event UploadProgress(ByVal sender As Object, ByVal e As UploadProgress_EventArgs)

        ''' <summary>Address to listen on; empty or invalid means all addresses.</summary>
        Public IpAddress As String = ""
        ''' <summary>Milliseconds to wait for a data connection or data.</summary>
        Public CommandIdleTimeOut As Integer = 60000
        ''' <summary>Milliseconds a session may wait for its next command.</summary>
        Public SessionIdleTimeOut As Integer = 30000
        Public MaxBadCommands As Integer = 30
        Public LogCommands As Boolean

        Private m_Listener As TcpListener
        Private ReadOnly m_Sessions As New List(Of TcpClient)

        Public Property Enabled() As Boolean
            Get
                Return m_Listener IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                If value = Enabled Then Return
                If value Then
                    Dim ip As System.Net.IPAddress = Nothing
                    If Not System.Net.IPAddress.TryParse(IpAddress, ip) Then ip = System.Net.IPAddress.Any
                    ' The port is fixed at 21 in this stub, unlike the library's server, which
                    ' takes its port as a setting.
                    m_Listener = New TcpListener(ip, 21)
                    m_Listener.Start()
                    Dim t As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
                    t.Start(m_Listener)
                Else
                    m_Listener.Stop()
                    m_Listener = Nothing
                    SyncLock m_Sessions
                        For Each c As TcpClient In m_Sessions
                            c.Close()
                        Next
                        m_Sessions.Clear()
                    End SyncLock
                End If
            End Set
        End Property

        Private Sub AcceptLoop(ByVal listener As Object)
            Try
                Do
                    Dim c As TcpClient = CType(listener, TcpListener).AcceptTcpClient()
                    SyncLock m_Sessions
                        m_Sessions.Add(c)
                    End SyncLock
                    Dim t As New Thread(AddressOf Session) With {.IsBackground = True}
                    t.Start(c)
                Loop
            Catch ex As SocketException
                ' Enabled = False stopped the listener.
            Catch ex As ObjectDisposedException
            End Try
        End Sub

        Private Sub Session(ByVal o As Object)
            Dim client As TcpClient = CType(o, TcpClient)
            Dim pasv As TcpListener = Nothing
            Try
                client.ReceiveTimeout = SessionIdleTimeOut
                Dim ns As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(ns, System.Text.Encoding.UTF8)
                Dim writer As New StreamWriter(ns, New System.Text.UTF8Encoding(False)) With {.AutoFlush = True, .NewLine = vbCrLf}

                Dim ipe As New ValidateIP_EventArgs With {.RemoteEndPoint = CType(client.Client.RemoteEndPoint, IPEndPoint)}
                RaiseEvent ValidateIPAddress(Me, ipe)
                If Not ipe.Validated Then
                    writer.WriteLine("421 Access denied.")
                    Return
                End If
                writer.WriteLine("220 FTP server ready.")

                Dim loggedIn As Boolean = False
                Dim cwd As String = "/"
                Dim badCommands As Integer = 0
                Do
                    Dim line As String = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    If LogCommands Then Trace.WriteLine("FTP " & line)
                    Dim sp As Integer = line.IndexOf(" "c)
                    Dim cmd As String = If(sp < 0, line, line.Substring(0, sp)).ToUpperInvariant()
                    Dim arg As String = If(sp < 0, "", line.Substring(sp + 1))
                    Dim path As String = If(arg.StartsWith("/"), arg, cwd.TrimEnd("/"c) & "/" & arg)
                    Dim reply As String

                    If Not loggedIn AndAlso cmd <> "USER" AndAlso cmd <> "PASS" AndAlso cmd <> "QUIT" Then
                        reply = "530 Please log in with USER and PASS."
                    Else
                        Select Case cmd
                            Case "USER"
                                reply = "331 Password required for " & arg & "."
                            Case "PASS"
                                Dim au As New AuthUser_EventArgs()
                                RaiseEvent AuthUser(Me, au)
                                loggedIn = au.Validated
                                reply = If(loggedIn, "230 User logged in.", "530 Login incorrect.")
                            Case "PWD"
                                reply = "257 """ & cwd & """ is current directory."
                            Case "CWD"
                                Dim de As New FileSysEntry_EventArgs(path)
                                RaiseEvent DirExists(Me, de)
                                If de.Validated Then cwd = path
                                reply = If(de.Validated, "250 Directory changed.", "550 No such directory.")
                            Case "TYPE", "NOOP"
                                reply = "200 OK."
                            Case "PASV"
                                If pasv IsNot Nothing Then pasv.Stop()
                                Dim local As System.Net.IPAddress = CType(client.Client.LocalEndPoint, IPEndPoint).Address
                                pasv = New TcpListener(local, 0)
                                pasv.Start()
                                Dim port As Integer = CType(pasv.LocalEndpoint, IPEndPoint).Port
                                reply = "227 Entering Passive Mode (" & local.ToString().Replace("."c, ","c) & "," & (port \ 256) & "," & (port Mod 256) & ")."
                            Case "LIST"
                                Dim de As New FileSysEntry_EventArgs(If(arg.StartsWith("-") OrElse arg = "", cwd, path))
                                de.DirInfo = New DataSet()
                                Dim tbl As DataTable = de.DirInfo.Tables.Add("DirInfo")
                                tbl.Columns.Add("Name", GetType(String))
                                tbl.Columns.Add("Date", GetType(DateTime))
                                tbl.Columns.Add("Size", GetType(Long))
                                tbl.Columns.Add("IsDirectory", GetType(Boolean))
                                RaiseEvent GetDirInfo(Me, de)
                                If Not de.Validated OrElse pasv Is Nothing Then
                                    reply = "550 Cannot list directory."
                                Else
                                    Dim text As New System.Text.StringBuilder()
                                    For Each r As DataRow In tbl.Rows
                                        Dim size As Long = If(IsDBNull(r("Size")), 0L, CLng(r("Size")))
                                        text.AppendFormat(Globalization.CultureInfo.InvariantCulture, "{0} 1 owner group {1,12} {2:MMM dd HH:mm} {3}" & vbCrLf, _
                                            If(CBool(r("IsDirectory")), "drwxr-xr-x", "-rw-r--r--"), size, r("Date"), r("Name"))
                                    Next
                                    writer.WriteLine("150 Opening data connection.")
                                    Using data As TcpClient = AcceptData(pasv)
                                        Dim b As Byte() = System.Text.Encoding.UTF8.GetBytes(text.ToString())
                                        data.GetStream().Write(b, 0, b.Length)
                                    End Using
                                    reply = "226 Transfer complete."
                                End If
                            Case "RETR"
                                Dim fe As New FileSysEntry_EventArgs(path)
                                RaiseEvent GetFile(Me, fe)
                                If Not fe.Validated OrElse fe.FileStream Is Nothing OrElse pasv Is Nothing Then
                                    reply = "550 File not available."
                                Else
                                    writer.WriteLine("150 Opening data connection.")
                                    Using src As Stream = fe.FileStream, data As TcpClient = AcceptData(pasv)
                                        src.CopyTo(data.GetStream())
                                    End Using
                                    reply = "226 Transfer complete."
                                End If
                            Case "STOR"
                                Dim fe As New FileSysEntry_EventArgs(path)
                                RaiseEvent StoreFile(Me, fe)
                                If Not fe.Validated OrElse fe.FileStream Is Nothing OrElse pasv Is Nothing Then
                                    reply = "550 Cannot store file."
                                Else
                                    writer.WriteLine("150 Opening data connection.")
                                    reply = Receive(fe.FileStream, pasv, System.IO.Path.GetFileName(arg))
                                End If
                            Case "DELE"
                                Dim fe As New FileSysEntry_EventArgs(path)
                                RaiseEvent DeleteFile(Me, fe)
                                reply = If(fe.Validated, "250 File deleted.", "550 Cannot delete file.")
                            Case "QUIT"
                                writer.WriteLine("221 Goodbye.")
                                Exit Do
                            ' Any command not handled above gets 502 in this stub, including PORT
                            ' (active-mode transfers), MKD, RMD and renames, all of which
                            ' LumiSoft's FTP session supports.
                            Case Else
                                reply = "502 Command not implemented."
                        End Select
                    End If

                    If reply.StartsWith("5") Then badCommands += 1
                    If badCommands > MaxBadCommands Then
                        writer.WriteLine("421 Too many bad commands, closing.")
                        Exit Do
                    End If
                    writer.WriteLine(reply)
                Loop
            Catch ex As Exception
                ' Timeout, disconnect or Enabled = False: the session ends.
            Finally
                If pasv IsNot Nothing Then pasv.Stop()
                client.Close()
                SyncLock m_Sessions
                    m_Sessions.Remove(client)
                End SyncLock
            End Try
        End Sub

        Private Function AcceptData(ByVal pasv As TcpListener) As TcpClient
            Dim ar As IAsyncResult = pasv.BeginAcceptTcpClient(Nothing, Nothing)
            If Not ar.AsyncWaitHandle.WaitOne(CommandIdleTimeOut) Then Throw New TimeoutException("No data connection.")
            Dim data As TcpClient = pasv.EndAcceptTcpClient(ar)
            data.ReceiveTimeout = CommandIdleTimeOut
            Return data
        End Function

        ''' <summary>Copies the upload into the stream StoreFile gave, raising UploadProgress as bytes arrive.</summary>
        Private Function Receive(ByVal target As Stream, ByVal pasv As TcpListener, ByVal fileName As String) As String
            Dim pe As New UploadProgress_EventArgs With {.FileName = fileName}
            Try
                Using dest As Stream = target, data As TcpClient = AcceptData(pasv)
                    Dim ds As NetworkStream = data.GetStream()
                    Dim buf(65535) As Byte
                    Do
                        Dim n As Integer = ds.Read(buf, 0, buf.Length)
                        If n = 0 Then Exit Do
                        dest.Write(buf, 0, n)
                        pe.BytesUploaded += n
                        RaiseEvent UploadProgress(Me, pe)
                    Loop
                End Using
            Catch ex As Exception
                pe.Error = True
            End Try
            pe.Complete = True
            RaiseEvent UploadProgress(Me, pe)
            Return If(pe.Error, "426 Transfer aborted.", "226 Transfer complete.")
        End Function
    End Class

End Namespace
