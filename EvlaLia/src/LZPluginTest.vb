' Provides a sample zone that shows text over a background color and optional image, and exposes
' its settings as named extended properties. One list of property descriptors, built in the
' constructor, names each property. SetExtendedProperty and GetExtendedPropertyValue map those
' same names onto fields, so the three must stay in step. The zone draws itself in a graphics
' panel directly. For websites it copies its settings into a new LZText and returns that zone's
' output, so web pages look like a text zone.
Imports System
Imports System.Drawing
Imports System.Collections.Generic

Public Class LZPluginTest
    Inherits LayoutZone
    Implements IMP700Website, IWebsiteCreator

    ''' <summary>
    ''' Descriptors for the property editor; each Name must match a Case in both SetExtendedProperty
    ''' and GetExtendedPropertyValue or that property cannot be set or read.
    ''' </summary>
    Private PropList As List(Of LayoutZoneProperty)
    Public Text As String = "EXTENDED PLUGIN"
    Public TextPadding As New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As New LayoutTextProperties
    Public BackgroundImage As New LayoutImage
    Public BackgroundImagePadding As New LayoutPadding(0)
    ''' <summary>
    ''' Editable through the "Image List" property but not drawn and not passed to web output.
    ''' </summary>
    Public ImageList As New List(Of LayoutImage)
    Public MyIntegerProperty As Integer = 0


    Public Sub New()
        ' Each descriptor receives the field's value at construction time. SetExtendedProperty
        ' later assigns new values to the fields, not to these entries, so current values must be
        ' read through GetExtendedPropertyValue(s).
        Me.PropList = New List(Of LayoutZoneProperty)
        Me.PropList.Add(New LayoutZoneProperty("Background Image", "Background Options", GetType(LayoutImage), Me.BackgroundImage, ""))
        Me.PropList.Add(New LayoutZoneProperty("Background Image Padding", "Background Options", GetType(LayoutPadding), Me.BackgroundImagePadding, ""))
        Me.PropList.Add(New LayoutZoneProperty("Text", "Text Properties", GetType(String), Me.Text, ""))
        Me.PropList.Add(New LayoutZoneProperty("Text Padding", "Text Properties", GetType(LayoutPadding), Me.TextPadding, ""))
        Me.PropList.Add(New LayoutZoneProperty("Font Family", "Text Properties", GetType(String), Me.TextProperties.FontFamily, "Font to use for text."))
        Me.PropList.Add(New LayoutZoneProperty("Font Size", "Text Properties", GetType(Integer), Me.TextProperties.FontSize, "Size of text."))
        Me.PropList.Add(New LayoutZoneProperty("Font Style", "Text Properties", GetType(String), Me.TextProperties.FontStyle, "Font style either Normal or Italic."))
        Me.PropList.Add(New LayoutZoneProperty("Font Weight", "Text Properties", GetType(String), Me.TextProperties.FontWeight, "Font weight either Normal or Bold."))
        Me.PropList.Add(New LayoutZoneProperty("Horizontal Alignment", "Text Properties", GetType(LayoutTextProperties.HorizontalAlignments), Me.TextProperties.AlignHoriz, "Horizontal text alignment either Center, Left, or Right."))
        Me.PropList.Add(New LayoutZoneProperty("Vertical Alignment", "Text Properties", GetType(LayoutTextProperties.VerticalAlignments), Me.TextProperties.AlignVert, "Vertical text alignment either Middle, Top, or Bottom."))
        Me.PropList.Add(New LayoutZoneProperty("Image List", "Images", GetType(List(Of LayoutImage)), Me.ImageList, "Image file name."))
    End Sub

#Region "Graphics Panel Support"
    ''' <summary>
    ''' Override this method used by Most zones during report generation.
    ''' </summary>
    ''' <param name="gp">LayoutGraphicsPanel object to draw the zone on.</param>
    ''' <param name="cc">CoordConvert</param>
    ''' <remarks>This routine is coded for a simple example and only supports text and a background image.
    ''' Images are not included.  For more complex zones, the developer may need to write new support 
    ''' routines in the LayoutGraphicsPanel object as needed. Check the other LZ routines for additional 
    ''' support options.</remarks>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        Dim zoneH, zoneW, zoneX, zoneY As Integer
        Dim textPadding As LayoutPadding
        Dim backPadding As LayoutPadding

        ' Zone position and size are converted once and used for the fill, the image and the text
        ' block alike.
        zoneX = cc.ConvertX(Me.LeftX)
        zoneY = cc.ConvertY(Me.TopY)
        zoneH = cc.ConvertHeight(Me.Height)
        zoneW = cc.ConvertWidth(Me.Width)
        ' Text padding is converted through cc.ConvertPadding, while the image padding below uses
        ' the padding's own ConvertCoordinates.
        textPadding = cc.ConvertPadding(Me.TextPadding)

        'Add background
        gp.AddBlankPanel(zoneX, zoneY, zoneW, zoneH, Me.BackgroundColor.ToSystemColor)
        If Me.BackgroundImage.FileName.Length Then
            backPadding = Me.BackgroundImagePadding.ConvertCoordinates(cc)
            ' The image area is the zone shrunk by the converted padding: a zone 300 high with top
            ' 10 and bottom 20 padding gives an image 270 high, starting 10 below the zone top.
            gp.AddImagePanel(zoneX + backPadding.Left, zoneY + backPadding.Top, zoneW - (backPadding.Left + backPadding.Right), _
                             zoneH - (backPadding.Top + backPadding.Bottom), Me.BackgroundImage, LayoutGraphicsPanel.imageResizeMode.width_and_height, _
                             LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor)
        End If

        'Add Text
        gp.AddTextBlock(zoneX, zoneY, zoneW, zoneH, Me.ForegroundColor, LayoutColor.TransparentColor, _
                        Me.Text, Me.TextProperties.ConvertCoordinates(cc), _
                        textPadding, True)

    End Sub
#End Region

#Region "MP700 Website Implementation"
    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, _
                                         ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        ' Copies the zone's settings into a new LZText and returns its output;
        ' BackgroundImagePadding and ImageList are not copied, so they have no effect on the page.
        Dim lz As New LZText

        lz.BackgroundColor = Me.BackgroundColor
        lz.BackgroundImage = Me.BackgroundImage
        lz.ForegroundColor = Me.ForegroundColor
        lz.Height = Me.Height
        lz.LeftX = Me.LeftX
        lz.Name = Me.Name
        lz.Text = Me.Text
        lz.TextProperties = Me.TextProperties
        lz.TextPadding = Me.TextPadding
        lz.TopY = Me.TopY
        lz.Width = Me.Width

        Return lz.GetWebsiteComponents(website, cc, outputFilePrefix)
    End Function
#End Region

#Region "IEditableProperties Implementation"
    Public Overrides Function SupportsExtendedProperties() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Names not matched by any Case are ignored. Values are converted implicitly or with CStr,
    ''' CInt or CType, so a value of the wrong kind fails during conversion; "Font Size" given "12"
    ''' becomes 12.
    ''' </summary>
    Public Overrides Sub SetExtendedProperty(ByVal name As String, ByVal value As Object)
        Select Case name
            Case "Text"
                Me.Text = value
            Case "Text Padding"
                Me.TextPadding = value
            Case "Background Image"
                Me.BackgroundImage = value
            Case "Background Image Padding"
                Me.BackgroundImagePadding = value
            Case "Font Family"
                Me.TextProperties.FontFamily = CStr(value)
            Case "Font Size"
                Me.TextProperties.FontSize = CInt(value)
            Case "Font Style"
                Me.TextProperties.FontStyle = value
            Case "Font Weight"
                Me.TextProperties.FontWeight = value
            Case "Horizontal Alignment"
                ' The alignments are stored through CInt, so the value may be an enum member or
                ' its underlying number.
                Me.TextProperties.AlignHoriz = CInt(value)
            Case "Vertical Alignment"
                Me.TextProperties.AlignVert = CInt(value)
            Case "Image List"
                Me.ImageList = CType(value, List(Of LayoutImage))
        End Select
    End Sub

    Public Overrides Function GetExtendedPropertyDescriptors() As List(Of LayoutZoneProperty)
        ' Returns the list built in the constructor itself, not a copy.
        Return Me.PropList
    End Function

    Public Overrides Function GetExtendedPropertyValues() As Dictionary(Of String, Object)
        Dim propDict As New Dictionary(Of String, Object)
        Dim pvalue As Object

        ' Reads each described property by name; Dictionary.Add would throw if two descriptors
        ' shared a name.
        For Each lzp As LayoutZoneProperty In Me.PropList
            pvalue = Me.GetExtendedPropertyValue(lzp.Name)
            ' A property whose value is Nothing, such as Text set to Nothing, is left out rather
            ' than stored as a Nothing entry.
            If Not IsNothing(pvalue) Then propDict.Add(lzp.Name, pvalue)
        Next

        Return propDict
    End Function

    Public Overrides Function GetExtendedPropertyValue(ByVal name As String) As Object
        Dim pvalue As Object = Nothing

        ' An unknown name falls through and returns Nothing, which GetExtendedPropertyValues
        ' treats as absent.
        Select Case name
            Case "Text"
                pvalue = Me.Text
            Case "Text Padding"
                pvalue = Me.TextPadding
            Case "Background Image"
                pvalue = Me.BackgroundImage
            Case "Background Image Padding"
                pvalue = Me.BackgroundImagePadding
            Case "Font Family"
                pvalue = Me.TextProperties.FontFamily
            Case "Font Size"
                pvalue = Me.TextProperties.FontSize
            Case "Font Style"
                pvalue = Me.TextProperties.FontStyle
            Case "Font Weight"
                pvalue = Me.TextProperties.FontWeight
            Case "Horizontal Alignment"
                pvalue = Me.TextProperties.AlignHoriz
            Case "Vertical Alignment"
                pvalue = Me.TextProperties.AlignVert
            Case "Image List"
                pvalue = Me.ImageList
        End Select

        Return pvalue

    End Function
#End Region

#Region "IWebsiteCreator Implementation"
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, _
                                            ByVal cc As CoordConvert, ByVal outputFilePrefix As String, _
                                            ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        ' Builds the same LZText copy as GetWebsiteComponents and passes websiteType, boptsMask,
        ' cc and the prefix on to it; EditMode is not forwarded, and False is passed instead.
        Dim lz As New LZText

        lz.BackgroundColor = Me.BackgroundColor
        lz.BackgroundImage = Me.BackgroundImage
        lz.ForegroundColor = Me.ForegroundColor
        lz.Height = Me.Height
        lz.LeftX = Me.LeftX
        lz.Name = Me.Name
        lz.Text = Me.Text
        lz.TextProperties = Me.TextProperties
        lz.TextPadding = Me.TextPadding
        lz.TopY = Me.TopY
        lz.Width = Me.Width

        Return lz.CreateWebsiteComponents(websiteType, boptsMask, cc, outputFilePrefix, False)
    End Function
#End Region

End Class
