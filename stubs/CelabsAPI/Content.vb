' Stands in for CelabsAPI (content and its elements, MD5Sum): the content descriptor a player reads
' (content.xml / SchedulerContent.xml): servers, files, playlists, layouts and schedule, written as XML.
Imports System.Xml
Imports System.Xml.Serialization

Public Class content
    Public id As String
    Public name As String
    Public flag As Boolean
    Public servers As New content_server_element
    Public files As New content_files_element
    Public playlists As New List(Of content_playlist_element)
    Public layouts As New List(Of content_layout_element)
    Public schedule As New content_schedule_element

    Public Sub New()
    End Sub

    Public Sub New(ByVal id As String, ByVal name As String, ByVal flag As Boolean)
        Me.id = id : Me.name = name : Me.flag = flag
    End Sub

    Public Function Serialize() As String
        Dim sw As New IO.StringWriter()
        Using xw As XmlWriter = XmlWriter.Create(sw, New XmlWriterSettings With {.Indent = True, .OmitXmlDeclaration = True})
            Call New XmlSerializer(GetType(content)).Serialize(xw, Me)
        End Using
        Return sw.ToString()
    End Function
End Class

Public Class content_server_element
    Public server_items As New List(Of server_item_element)
End Class

Public Class server_item_element
    Public idx As Integer
    Public url As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal idx As Integer, ByVal url As String)
        Me.idx = idx : Me.url = url
    End Sub
End Class

Public Class content_files_element
    Public f_items As New List(Of file_item_element)
End Class

Public Class file_item_element
    Public idx As Integer
    Public n As Integer
    Public type As String
    Public file As String
    Public size As Integer
    Public s As String
    Public hash As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal idx As Integer, ByVal n As Integer, ByVal type As String, ByVal file As String, ByVal size As Integer, ByVal s As String, Optional ByVal hash As String = "")
        Me.idx = idx : Me.n = n : Me.type = type : Me.file = file : Me.size = size : Me.s = s : Me.hash = hash
    End Sub
End Class

Public Class content_playlist_element
    Public idx As Integer
    Public name As String
    Public pl_items As New List(Of pl_item_element)
    Public Sub New()
    End Sub
    Public Sub New(ByVal idx As Integer, ByVal name As String)
        Me.idx = idx : Me.name = name
    End Sub
End Class

Public Class pl_item_element
    Public type As String
    Public findex As Integer
    Public duration As Integer
    Public Sub New()
    End Sub
    Public Sub New(ByVal type As String, ByVal findex As Integer, ByVal duration As Integer)
        Me.type = type : Me.findex = findex : Me.duration = duration
    End Sub
End Class

Public Class content_layout_element
    Public idx As Integer
    Public name As String
    Public vid_area_1080 As layout_vid_area_element
    Public vid_area_720 As layout_vid_area_element
    Public vid_area_pct As layout_vid_area_element
    Public layout_files As New layout_files_element
    Public layout_playlist As New layout_playlist_element
    Public Sub New()
    End Sub
    Public Sub New(ByVal idx As Integer, ByVal name As String)
        Me.idx = idx : Me.name = name
    End Sub
End Class

Public Class layout_vid_area_element
    Public x As Integer
    Public y As Integer
    Public w As Integer
    Public h As Integer
    Public Sub New()
    End Sub
    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        Me.x = x : Me.y = y : Me.w = w : Me.h = h
    End Sub
End Class

Public Class layout_files_element
    Public lo_files As New List(Of lo_file_element)
End Class

Public Class lo_file_element
    Public type As String
    Public findex As Integer
    Public Sub New()
    End Sub
    Public Sub New(ByVal type As String, ByVal findex As Integer)
        Me.type = type : Me.findex = findex
    End Sub
End Class

Public Class layout_playlist_element
    Public lo_pl_items As New List(Of lo_pl_item_element)
End Class

Public Class lo_pl_item_element
    Public file As String
    Public findex As Integer
    Public Sub New()
    End Sub
    Public Sub New(ByVal file As String, ByVal findex As Integer)
        Me.file = file : Me.findex = findex
    End Sub
End Class

Public Class content_schedule_element
    Public default_pindex As Integer = -1
    Public default_lindex As Integer = -1
    Public sched_items As New List(Of sched_item_element)
End Class

Public Class sched_item_element
    Public idx As Integer
    Public start As DateTime
    Public [end] As DateTime
    Public pindex As Integer
    Public lindex As Integer
    Public day_items As New List(Of day_item_element)
    Public Sub New()
    End Sub
    Public Sub New(ByVal idx As Integer, ByVal start As DateTime, ByVal [end] As DateTime)
        Me.idx = idx : Me.start = start : Me.end = [end]
    End Sub
End Class

Public Class day_item_element
    Public day As String
    Public mode As String
    Public time As String

    ''' <summary>0 = Sunday ... 6 = Saturday (DayOfWeek numbering), as "sun" ... "sat".</summary>
    Public Shared Function DayNumberToString(ByVal day As Integer) As String
        Return CType(day, DayOfWeek).ToString().Substring(0, 3).ToLowerInvariant()
    End Function
End Class

Public Class MD5Sum
    ''' <summary>MD5 of the stream's contents from its current position, as lowercase hex.</summary>
    Public Shared Function FromFileStream(ByVal stream As IO.Stream) As String
        Using h As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            Return BitConverter.ToString(h.ComputeHash(stream)).Replace("-", "").ToLowerInvariant()
        End Using
    End Function
End Class
