' Converts objects to and from XML strings with XmlSerializer, in three matched pairs: the default
' root element, a root name chosen by the caller, and a chosen root plus extra types the
' serializer must know. Each Serialize writes indented output with no XML declaration, and maps an
' empty prefix to an empty namespace so the standard xsi and xsd declarations are left out. A
' string round-trips only through the DeSerialize that takes the same root name and extra types.
' Each DeSerialize returns Nothing on any failure instead of throwing.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

Public Class ObjectSerializer

    ' Added override to selectively choose serialized root name.

    Public Shared Function Serialize(ByVal ObjectToSerialize As Object) As String

        ' Serializing Nothing fails here because GetType is called on the object. The runtime
        ' type, not the declared type, decides the shape of the XML.
        Dim t As System.Type = ObjectToSerialize.GetType
        Dim mySerializer As XmlSerializer = New XmlSerializer(t)

        Dim mySettings As XmlWriterSettings = New System.Xml.XmlWriterSettings()
        mySettings.OmitXmlDeclaration = True
        mySettings.Indent = True
        mySettings.Encoding = System.Text.Encoding.UTF8

        Dim myString As New XMLStringWriter(Encoding.UTF8)
        Dim myXWriter As XmlWriter = XmlWriter.Create(myString, mySettings)

        Dim myXNs As New XmlSerializerNamespaces()
        myXNs.Add(String.Empty, String.Empty)


        mySerializer.Serialize(myXWriter, ObjectToSerialize, myXNs)
        Return myString.ToString
    End Function
    Public Shared Function DeSerialize( _
    ByVal type As System.Type, ByVal xmlString As String) As Object

        Dim mySerializer As New XmlSerializer(type)

        Dim sReader As New StringReader(xmlString)

        Try
            ' Malformed XML, a root-name mismatch and an unknown element type all land in the
            ' Catch, so a Nothing result cannot tell them apart.
            DeSerialize = mySerializer.Deserialize(sReader)
        Catch ex As Exception
            DeSerialize = Nothing
        End Try
        sReader.Close()
    End Function
    Public Shared Function Serialize(ByVal ObjectToSerialize As Object, ByVal rootname As String) As String

        ' The root attribute replaces the type's own root name, so the same class can be written
        ' under different element names.
        Dim RootAttribute As XmlRootAttribute = New XmlRootAttribute(rootname)
        Dim t As System.Type = ObjectToSerialize.GetType
        Dim mySerializer As XmlSerializer = New XmlSerializer(t, RootAttribute)

        Dim mySettings As XmlWriterSettings = New System.Xml.XmlWriterSettings()
        mySettings.OmitXmlDeclaration = True
        mySettings.Indent = True
        mySettings.Encoding = System.Text.Encoding.UTF8

        Dim myString As New XMLStringWriter(Encoding.UTF8)
        Dim myXWriter As XmlWriter = XmlWriter.Create(myString, mySettings)

        Dim myXNs As New XmlSerializerNamespaces()
        myXNs.Add(String.Empty, String.Empty)


        mySerializer.Serialize(myXWriter, ObjectToSerialize, myXNs)
        Return myString.ToString
    End Function
    Public Shared Function DeSerialize( _
    ByVal type As System.Type, ByVal xmlString As String, ByVal rootname As String) As Object

        Dim RootAttribute As XmlRootAttribute = New XmlRootAttribute(rootname)
        Dim mySerializer As New XmlSerializer(type, RootAttribute)

        Dim sReader As New StringReader(xmlString)

        Try
            DeSerialize = mySerializer.Deserialize(sReader)

        Catch ex As Exception
            DeSerialize = Nothing
        End Try
        sReader.Close()
    End Function
    Public Shared Function Serialize(ByVal ObjectToSerialize As Object, ByVal rootname As String, ByVal extraTypes() As Type) As String

        Dim RootAttribute As XmlRootAttribute = New XmlRootAttribute(rootname)
        Dim t As System.Type = ObjectToSerialize.GetType
        Dim mySerializer As XmlSerializer
        ' Empty overrides and an empty default namespace are passed. extraTypes lets members typed
        ' as a base class hold derived instances.
        mySerializer = New XmlSerializer(t, New XmlAttributeOverrides, extraTypes, RootAttribute, "")


        Dim mySettings As XmlWriterSettings = New System.Xml.XmlWriterSettings()
        mySettings.OmitXmlDeclaration = True
        mySettings.Indent = True
        mySettings.Encoding = System.Text.Encoding.UTF8

        Dim myString As New XMLStringWriter(Encoding.UTF8)
        Dim myXWriter As XmlWriter = XmlWriter.Create(myString, mySettings)

        Dim myXNs As New XmlSerializerNamespaces()
        myXNs.Add(String.Empty, String.Empty)

        mySerializer.Serialize(myXWriter, ObjectToSerialize, myXNs)

        Return myString.ToString
    End Function
    Public Shared Function DeSerialize( _
    ByVal type As System.Type, _
    ByVal xmlString As String, _
    ByVal rootname As String, _
    ByVal extraTypes() As Type) As Object

        Dim RootAttribute As XmlRootAttribute = New XmlRootAttribute(rootname)
        Dim mySerializer As XmlSerializer

        ' This needs the same extraTypes and root name that were used when serializing. Otherwise
        ' derived elements fail and Nothing comes back.
        mySerializer = New XmlSerializer(type, New XmlAttributeOverrides, extraTypes, RootAttribute, "")

        Dim sReader As New StringReader(xmlString)

        Try
            DeSerialize = mySerializer.Deserialize(sReader)
        Catch ex As Exception
            DeSerialize = Nothing
        End Try
        sReader.Close()
    End Function
End Class
