' Stands in for CCMServerLib's FTPService: uploading a stream to an FTP server.
Public Class FTPService
    ''' <summary>
    ''' Stores the stream as target/remoteName (FTP STOR, anonymous unless target carries
    ''' user:password@). Returns False when there is no stream or the upload fails.
    ''' </summary>
    Public Shared Function FTPUpload(ByVal source As IO.Stream, ByVal remoteName As String, ByVal target As String) As Boolean
        If source Is Nothing Then Return False
        If Not target.Contains("://") Then target = "ftp://" & target
        Try
            Dim req As Net.FtpWebRequest = CType(Net.WebRequest.Create(target.TrimEnd("/"c) & "/" & remoteName), Net.FtpWebRequest)
            req.Method = Net.WebRequestMethods.Ftp.UploadFile
            Using s As IO.Stream = req.GetRequestStream()
                source.CopyTo(s)
            End Using
            req.GetResponse().Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
