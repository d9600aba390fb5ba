' Stands in for CCMServerLib's WebRetrieve: fetching a page over HTTP.
Public Class WebRetrieve
    ''' <summary>The body of an HTTP GET of url as text; "" when the request fails.</summary>
    Public Shared Function getHTMLSource3(ByVal url As String) As String
        Try
            Using wc As New Net.WebClient
                Return wc.DownloadString(url)
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
