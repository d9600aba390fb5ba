' Stands in for CLAppUpdate (UpdateChecker, update): asks the update server, by an asynchronous HTTP GET,
' whether a newer version exists. The server answers with the XML of an update object.
Imports System.Net

Public Class update
    Public update_available As Boolean
End Class

Public Class UpdateChecker
    Public Class UpdateResult
        Public gotError As Boolean
        Public updateObj As update
    End Class

    ''' <summary>Raised on a worker thread when the check ends.</summary>
    Public Event UpdateCompleted(ByVal r As UpdateResult)

    Public Sub StartCheckUpdate(ByVal url As String)
        Task.Run(Sub() CheckUpdate(url))
    End Sub

    Private Sub CheckUpdate(ByVal url As String)
        Dim r As New UpdateResult()
        Try
            Using wc As New WebClient()
                Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(update))
                r.updateObj = CType(xs.Deserialize(New IO.StringReader(wc.DownloadString(url))), update)
            End Using
        Catch ex As Exception
            r.gotError = True
        End Try
        RaiseEvent UpdateCompleted(r)
    End Sub
End Class
