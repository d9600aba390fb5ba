' Holds a web loader project's settings (a URL, an output folder, default_pl, default_layout and a
' list of schedules) and turns them into XML and back through EvlaLia.ObjectSerializer. The
' XmlElement attributes set the element names.
Imports System.Xml.Serialization
Imports CelabsAPI

Public Class WebLoaderProject
    <XmlElement("url")> _
    Public url_to_web_folder As String = ""

    <XmlElement("output_folder")> _
    Public ouput_folder As String = ""

    <XmlElement("default_pl")> _
    Public default_pl As String = ""

     <XmlElement("default_layout")> _
    Public default_layout As String = ""

    ''' <summary>
    ''' Each schedule is written as its own repeated "schedule" element, with no wrapping list
    ''' element.
    ''' </summary>
    <XmlElement("schedule")>
    Public schedules As New List(Of WLPSchedule)


#Region "Project Serialization"
    Public Function Serialize() As String
        'use a generic serializer class

        Return EvlaLia.ObjectSerializer.Serialize(Me, "WebLoaderProject")
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As WebLoaderProject
        Return EvlaLia.ObjectSerializer.DeSerialize(GetType(WebLoaderProject), xmlString)
    End Function
#End Region
End Class
