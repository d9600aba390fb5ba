' Holds a named layout with a description and a list of file names, and converts it to indented
' UTF-8 XML text and back with XmlSerializer. Both directions absorb errors: a failed write
' returns whatever text was produced, and failed parsing returns an empty layout.
Imports System.Text
Imports System.Xml
Imports System.IO
Imports System.Xml.Serialization

Public Class ExportedLayout
    Public LayoutName As String = ""
    Public Description As String = ""
    Public FileList As New List(Of String)

    Public Function Serialize() As String

        Dim ms As New MemoryStream

        Dim xmlSet As New XmlWriterSettings
        xmlSet.NewLineChars = vbNewLine
        xmlSet.Indent = True
        ' This encoding emits no byte order mark, so the text decoded at the end starts directly
        ' with the XML declaration naming utf-8.
        Dim encoding As New UTF8Encoding
        xmlSet.Encoding = encoding


        Dim w As XmlWriter = XmlWriter.Create(ms, xmlSet)

        Try
            Dim XmlS As XmlSerializer = New XmlSerializer(GetType(ExportedLayout))
            XmlS.Serialize(w, Me)
        Catch e As Exception
            Console.WriteLine(e.Message)
        End Try

        Return UTF8ByteArrayToString(ms.ToArray())
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As ExportedLayout
        Dim layout As ExportedLayout
        Dim XmlS As XmlSerializer = New XmlSerializer(GetType(ExportedLayout))
        Dim sr As New StringReader(xmlString)
        Try
            layout = XmlS.Deserialize(sr)
        Catch e As Exception
            ' Malformed input yields a layout with an empty name, description and file list.
            layout = New ExportedLayout()
        End Try
        sr.Close()
        Return layout
    End Function


    Private Function UTF8ByteArrayToString(ByVal characters() As Byte) As String

        Dim encoding As New UTF8Encoding()
        Dim constructedString As String = encoding.GetString(characters)
        Return (constructedString)
    End Function


    Private Function StringToUTF8ByteArray(ByVal pXmlString As String) As Byte()
        Dim encoding As New UTF8Encoding()
        Dim byteArray As Byte() = encoding.GetBytes(pXmlString)
        Return byteArray
    End Function

End Class
