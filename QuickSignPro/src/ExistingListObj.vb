' Keeps a list of file entries, each with a name, a byte size and an integer media type from
' MP500FileTypes. It converts the list to and from XML text, and to and from the SmartFileList
' type from CCMServerLib. Entries come in through the SmartFileList constructor or AddFile and are
' removed by name plus type. They leave as XML from Serialize, or as a new SmartFileList from
' GetSmartFileList with the type carried in each item's Tag.
Imports CCMServerLib
Imports System.IO
Imports System.Xml.Serialization

Public Class ExistingListObj
    Public Enum MP500FileTypes
        Video = 0
        Audio = 1
        Picture = 2
        Playlist = 3
        Browser = 4
    End Enum

    Public Class FileItem
        Public Name As String
        Public Size As Long
        ''' <summary>
        ''' Stored as Integer rather than the enum, so it holds whatever the Tag conversion yields;
        ''' XML carries it as a number.
        ''' </summary>
        Public MP500Type As Integer
    End Class

    Private m_Files As New List(Of FileItem)

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor to create instances while deserializing,
    ''' and DeSerialize uses it for its empty results.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal PList As SmartFileList)
        For Each item As SmartFileItem In PList.List
            Dim fitem As New FileItem

            fitem.Name = item.Name
            fitem.Size = item.Size
            ' An item with no Tag keeps the default MP500Type of 0, which matches Video.
            If Not IsNothing(item.Tag) Then
                fitem.MP500Type = Convert.ToInt32(item.Tag)
            End If

            m_Files.Add(fitem)
        Next
    End Sub

    ''' <summary>
    ''' Hands out the internal list itself, so callers' changes alter this object. XmlSerializer
    ''' reads and writes entries through this property because m_Files is private.
    ''' </summary>
    Public Property FileList() As List(Of FileItem)
        Get
            Return m_Files
        End Get
        Set(ByVal Value As List(Of FileItem))
            m_Files = Value
        End Set
    End Property

    Public Sub AddFile(ByVal fname As String, ByVal fsize As Long, ByVal type As MP500FileTypes)
        Dim fitem As New FileItem
        fitem.Name = fname
        fitem.Size = fsize
        fitem.MP500Type = type
        m_Files.Add(fitem)
    End Sub

    Public Function Serialize() As String
        Dim XmlS As XmlSerializer = New XmlSerializer(GetType(ExistingListObj))
        Dim sw As New StringWriter
        XmlS.Serialize(sw, Me)
        Return sw.ToString
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As ExistingListObj
        Dim existlist As ExistingListObj = Nothing

        ' An empty string gives an empty list, and malformed XML caught below gives one too, so
        ' the result alone does not tell the two apart.
        If xmlString.Length = 0 Then
            Return New ExistingListObj
        End If

        Dim XmlS As XmlSerializer = New XmlSerializer(GetType(ExistingListObj))
        Dim sr As New StringReader(xmlString)

        Try
            existlist = XmlS.Deserialize(sr)
        Catch e As Exception
            existlist = New ExistingListObj
        End Try

        sr.Close()
        Return existlist
    End Function

    Public Function TotalFileSize() As Long
        Dim total As Long = 0
        For Each fitem As FileItem In m_Files
            total += fitem.Size
        Next

        Return total
    End Function

    Public Sub RemoveFile(ByVal name As String, ByVal FileType As MP500FileTypes)

        Dim removeList As New List(Of FileItem)

        For Each item As FileItem In m_Files
            ' Only the first entry matching both name and type is removed, and duplicates remain.
            ' Removal waits for the second loop because changing a List during For Each throws.
            If item.Name = name AndAlso FileType = item.MP500Type Then
                removeList.Add(item)
                Exit For
            End If
        Next

        For Each item As FileItem In removeList
            m_Files.Remove(item)
        Next
    End Sub

    Public Sub RemoveFiles(ByVal sfl As SmartFileList)

        Dim removeList As New List(Of FileItem)

        ' Each stored entry is removed at most once, when any incoming item has the same name and
        ' a Tag equal to its type.
        For Each item As FileItem In m_Files
            For Each smfile As SmartFileItem In sfl.List
                Dim filetype As MP500FileTypes = DirectCast(smfile.Tag, MP500FileTypes)
                If item.Name = smfile.Name AndAlso filetype = item.MP500Type Then
                    removeList.Add(item)
                    Exit For
                End If
            Next
        Next

        For Each item As FileItem In removeList
            m_Files.Remove(item)
        Next
    End Sub

    Public Sub RemoveAll()
        m_Files.Clear()
    End Sub

    Public Function GetSmartFileList() As SmartFileList
        Dim lstNew As New SmartFileList

        For Each fitem As FileItem In m_Files
            Dim newitem As New SmartFileItem(fitem.Name, fitem.Size)
            ' The Integer type goes back into Tag, so the constructor's Convert.ToInt32 restores
            ' it on a round trip.
            newitem.Tag = fitem.MP500Type
            lstNew.Add(newitem)
        Next

        Return lstNew
    End Function

End Class
