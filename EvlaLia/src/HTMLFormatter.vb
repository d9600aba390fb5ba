' Writes through an indented ASCII XmlTextWriter into a memory stream and returns what the stream
' holds after a flush, decoded as ASCII. Any exception yields a fixed string instead.
Imports System.Text
Imports System.Xml
Imports System.IO

Public Class HTMLFormatter
    Shared Public Function JEFFWRITE(ByVal html As String) As String
    Dim ms As New System.IO.MemoryStream
    Try
      Dim writer As New XmlTextWriter(ms, System.Text.Encoding.ASCII)
      writer.Formatting = Formatting.Indented
      Dim doc As New XmlDocument
      writer.Flush()
      Dim enc As New ASCIIEncoding
      Return enc.GetString(ms.ToArray)
    Catch e As Exception
      Return "what the"
    End Try
  End Function
End Class
