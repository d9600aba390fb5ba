' Defines a playlist entry and a named playlist that can be deep-copied and turned into XML text
' and back. PlaylistItem.Copy duplicates every field, and PlayListObj.Copy builds a fresh list of
' those copies, so the two playlists share no items. Serialize and DeSerialize use XmlSerializer
' on the public read/write properties (name and item list). Tag is never written to XML, and
' DeSerialize gives an empty playlist rather than failing on empty or unreadable text.
Imports System.Xml.Serialization
Imports System.IO

Public Class PlaylistItem
    ''' <summary>
    ''' The numeric values are what ends up in the stored XML for Type, so changing them would
    ''' misread playlists already saved.
    ''' </summary>
    Enum PlaylistItemType
        pliVideo = 0
        pliImage = 1
        pliChannelTuner = 2
        pliChannelStream = 3
    End Enum
    Public FileName As String = ""
    Public Type As PlaylistItemType = PlaylistItemType.pliVideo
    Public Duration As Integer = 0
    Public channelData As String = ""

    ''' <summary>
    ''' All four fields are strings, an enum or an integer, so the copy shares nothing mutable with
    ''' the original.
    ''' </summary>
    Public Function Copy() As PlaylistItem
        Dim n As New PlaylistItem
        n.FileName = FileName
        n.Type = Type
        n.Duration = Duration
        n.channelData = channelData
        Return n
    End Function
End Class

Public Class PlayListObj
    Private m_Name As String = ""
    Private m_PL As List(Of PlaylistItem)
    Private m_Tag As Object

    Public Sub New()
        m_PL = New List(Of PlaylistItem)
    End Sub
    ''' <summary>
    ''' Keeps the caller's list itself, not a copy, so later changes made through either reference
    ''' are seen by both.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal PList As List(Of PlaylistItem))
        m_Name = Name
        m_PL = PList
    End Sub
    Public Property PlayListName() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Public Property PlayList() As List(Of PlaylistItem)
        Get
            Return m_PL
        End Get
        Set(ByVal value As List(Of PlaylistItem))
            m_PL = value
        End Set
    End Property

    ''' <summary>
    ''' Starts from the parameterless constructor so the new list is empty, then adds a copy of each
    ''' item in order; Tag is not carried over.
    ''' </summary>
    Public Function Copy() As PlayListObj
        Dim n As New PlayListObj
        n.m_Name = PlayListName
        Dim pli As PlaylistItem
        For Each pli2 As PlaylistItem In m_PL
            pli = pli2.Copy
            n.m_PL.Add(pli)
        Next
        Return n
    End Function

    ''' <summary>
    ''' Tag is left out of the output because of its XmlIgnore attribute, so it is lost on a round
    ''' trip.
    ''' </summary>
    Public Function Serialize() As String
        Dim xmlSerializer As New XmlSerializer(GetType(PlayListObj))
        Dim writer As New StringWriter()
        xmlSerializer.Serialize(writer, Me)
        Return writer.ToString()
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As PlayListObj
        Dim obj As PlayListObj = Nothing
        ' Empty text is treated as an empty playlist without invoking the serializer.
        If xmlString.Length() = 0 Then Return New PlayListObj
        Dim xmlSerializer As New XmlSerializer(GetType(PlayListObj))
        Dim reader As New StringReader(xmlString)
        ' Any deserialization error is swallowed and an empty playlist is returned, so callers
        ' cannot tell malformed XML from an empty playlist.
        Try
            obj = xmlSerializer.Deserialize(reader)
        Catch ex As Exception
            obj = New PlayListObj
        End Try

        reader.Close()
        Return obj
    End Function

    ''' <summary>
    ''' Holds arbitrary caller data that is neither serialized nor copied.
    ''' </summary>
    <XmlIgnore> Public Property Tag() As Object
        Get
            Return m_Tag
        End Get
        Set(ByVal value As Object)
            m_Tag = value
        End Set
    End Property
End Class
