' Opens an RSS document, checks that it holds an rss element with a channel inside it, and then
' gathers the description elements of each item under the first channel. A missing tag, or any
' exception such as an unreadable file or malformed XML, sets ErrMsg and returns False.
Imports System.Xml
Public Class FeedFixer
    Public Function ConvertXMLFeed(ByVal SourceXMLFile As String, ByVal DestXMLFile As String, ByVal destImageFolder As String, ByRef ErrMsg As String) As Boolean
        Try
            Dim oDoc As New XmlDocument
            oDoc.Load(SourceXMLFile)
            Dim eChannel As XmlElement
            Dim xItems As XmlNodeList

            Dim xRSS As XmlNodeList = oDoc.GetElementsByTagName("rss")
            If xRSS.Count = 0 Then
                ErrMsg = "rss tag not found"
                Return False
            End If
            Dim eRSS As XmlElement = xRSS(0)
            ' Only the first rss and the first channel are used, and GetElementsByTagName searches
            ' all descendants, not just direct children.
            Dim xChannel As XmlNodeList = eRSS.GetElementsByTagName("channel")
            If xChannel.Count = 0 Then
                ErrMsg = "channel tag not found"
                Return False
            End If
            eChannel = xChannel(0)
            xItems = eChannel.GetElementsByTagName("item")
            For Each eItem As XmlElement In xItems
                Dim xDescriptions As XmlNodeList = eItem.GetElementsByTagName("description")

            Next
        Catch ex As Exception
            ErrMsg = ex.Message
            Return False
        End Try
    End Function
End Class
