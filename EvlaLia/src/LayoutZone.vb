' Base class for a rectangular display zone with position, size, colors, display index and layer,
' plus overridable hooks for derived zone types. The XmlInclude list lets an XML serializer write
' and read those derived types wherever a LayoutZone is declared, such as LayoutGroup.Zones.
' AdjustCoordinates rescales the zone in place, while the extended-property methods default to
' reporting no properties.
Option Strict On
Imports System.Collections.Generic

''' <summary>
''' A derived zone type left off this list cannot be serialized through a member declared as
''' LayoutZone.
''' </summary>
<System.Xml.Serialization.XmlInclude(GetType(LZClock))> _
<System.Xml.Serialization.XmlInclude(GetType(LZPluginTest))> _
<System.Xml.Serialization.XmlInclude(GetType(LZText))> _
<System.Xml.Serialization.XmlInclude(GetType(LZImage))> _
<System.Xml.Serialization.XmlInclude(GetType(LZAssignable))> _
<System.Xml.Serialization.XmlInclude(GetType(LZVideoMP500))> _
<System.Xml.Serialization.XmlInclude(GetType(LZVideoMP700))> _
<System.Xml.Serialization.XmlInclude(GetType(LZVideoOverlay))> _
<System.Xml.Serialization.XmlInclude(GetType(LZMenuBoard))> _
<System.Xml.Serialization.XmlInclude(GetType(LZSlideShow))> _
<System.Xml.Serialization.XmlInclude(GetType(LZRssFeed))> _
<System.Xml.Serialization.XmlInclude(GetType(LZRssFeed2))> _
<System.Xml.Serialization.XmlInclude(GetType(LZRssFeed500))> _
<System.Xml.Serialization.XmlInclude(GetType(LZCurrentWeather))> _
<System.Xml.Serialization.XmlInclude(GetType(LZForecastVertical))> _
<System.Xml.Serialization.XmlInclude(GetType(LZForecastHorizontal))> _
<System.Xml.Serialization.XmlInclude(GetType(LZTable))> _
<System.Xml.Serialization.XmlInclude(GetType(LZPanel))> _
<System.Xml.Serialization.XmlInclude(GetType(LZTextScroller))> _
<System.Xml.Serialization.XmlInclude(GetType(LZTextTicker))> _
Public Class LayoutZone
    Public Name As String = "unnamed"
    Public TopY As Integer = 0
    Public LeftX As Integer = 0
    Public Width As Integer = 0
    Public Height As Integer = 0
    Public BackgroundColor As New LayoutColor(System.Drawing.Color.Black)
    Public ForegroundColor As New LayoutColor(System.Drawing.Color.White)
    Public DisplayIndex As Integer = -1
    ''' <summary>
    ''' LayoutGroup.GetTopMostZone picks the zone with the highest value here, where ties go to the
    ''' later zone and negative values never win.
    ''' </summary>
    Public LayerNumber As Integer = 0
    Public VideoOverlay As Boolean = False

    <System.Xml.Serialization.XmlIgnore()> _
    Public Tag As Object 'can be used by external apps to store a tag with any layout zone which will not be serialized

    ''' <summary>
    ''' Overwrites the fields in place, so each call converts the already converted values again.
    ''' Position uses ConvertX and ConvertY, and size uses ConvertWidth and ConvertHeight.
    ''' </summary>
    Public Overridable Sub AdjustCoordinates(ByVal cc As CoordConvert)
        LeftX = cc.ConvertX(LeftX)
        TopY = cc.ConvertY(TopY)
        Height = cc.ConvertHeight(Height)
        Width = cc.ConvertWidth(Width)
    End Sub

    ''' <summary>
    ''' Empty here, so a zone type that does not override it adds nothing to the panel.
    ''' </summary>
    Public Overridable Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)

    End Sub

    ''' <summary>
    ''' The base reports no extended properties: it returns an empty descriptor list and value
    ''' dictionary, Nothing for single lookups, and SetExtendedProperty ignores its input.
    ''' </summary>
    Public Overridable Function SupportsExtendedProperties() As Boolean
        Return False
    End Function

    Public Overridable Sub SetExtendedProperty(ByVal name As String, ByVal value As Object)
    End Sub

    Public Overridable Function GetExtendedPropertyDescriptors() As List(Of LayoutZoneProperty)
        Return New List(Of LayoutZoneProperty)
    End Function

    Public Overridable Function GetExtendedProperty(ByVal name As String) As LayoutZoneProperty
        Return Nothing
    End Function

    Public Overridable Function GetExtendedPropertyValue(ByVal name As String) As Object
        Return Nothing
    End Function

    Public Overridable Function GetExtendedPropertyValues() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object)
    End Function
End Class
