' Describes one XAPP package (display name, base name, file name, version text, description and a
' list of help entries) and converts it to and from XML with XmlSerializer. Serialize writes the
' public properties through a StringWriter. DeSerialize reads them back and falls back to an empty
' object when the text cannot be read.
Imports System.Xml.Serialization
Imports System.IO

Public Class XAPPDef
    Private m_FriendlyName As String = ""
    Private m_XAPPBaseName As String = ""
    Private m_FileName As String = ""
    Private m_VersionString As String = ""
    Private m_Description As String = ""

    ''' <summary>
    ''' Starts as an empty list so that a new object serializes without a null list; the setter can
    ''' still replace it with Nothing.
    ''' </summary>
    Private m_HelpList As List(Of XAPPHelpDesc) = New List(Of XAPPHelpDesc)()

    Public Property FriendlyName() As String
        Get
            Return Me.m_FriendlyName
        End Get
        Set(ByVal value As String)
            Me.m_FriendlyName = value
        End Set
    End Property

    Public Property XAPPBaseName() As String
        Get
            Return Me.m_XAPPBaseName
        End Get
        Set(ByVal value As String)
            Me.m_XAPPBaseName = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return Me.m_FileName
        End Get
        Set(ByVal value As String)
            Me.m_FileName = value
        End Set
    End Property


    Public Property VersionString() As String
        Get
            Return Me.m_VersionString
        End Get
        Set(ByVal value As String)
            Me.m_VersionString = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.m_Description
        End Get
        Set(ByVal value As String)
            Me.m_Description = value
        End Set
    End Property

    Public Property HelpDescriptors() As List(Of XAPPHelpDesc)
        Get
            Return Me.m_HelpList
        End Get
        Set(ByVal value As List(Of XAPPHelpDesc))
            Me.m_HelpList = value
        End Set
    End Property


    Public Function Serialize() As String
        Dim serializer As XmlSerializer = New XmlSerializer(GetType(XAPPDef))

        Dim sw As StringWriter = New StringWriter()
        serializer.Serialize(sw, Me)
        Return sw.ToString()
    End Function

    ''' <summary>
    ''' Any exception while reading, such as malformed XML or a different root element, yields a new
    ''' empty XAPPDef instead of an error, so callers cannot tell bad input from an empty
    ''' definition.
    ''' </summary>
    Public Shared Function DeSerialize(ByVal xmlString As String) As XAPPDef
        Dim serializer As XmlSerializer = New XmlSerializer(GetType(XAPPDef))
        Dim sw As StringReader = New StringReader(xmlString)
        Dim retObj As XAPPDef
        Try
            retObj = CType(serializer.Deserialize(sw), XAPPDef)
        Catch ex As Exception
            retObj = New XAPPDef()
        End Try
        sw.Close()
        Return retObj
    End Function


    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to create instances while
    ''' deserializing.
    ''' </summary>
    Public Sub New()

    End Sub


End Class
