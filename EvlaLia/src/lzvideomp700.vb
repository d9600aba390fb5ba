' Defines a layout zone that reserves a rectangle for a media player plugin on generated websites
' and looks like an empty text zone in the editor. Its HTML comes from an embedded template chosen
' by website type, and its CSS positions a div named after the zone. Its script comes from another
' embedded template, with the playlist, border size and video mode filled in. The editor reads and
' writes the background color, video mode and playlist name through the extended-property methods,
' keyed by the names registered in the constructor.
Imports System.Xml.Serialization
Imports System.Text

Public Class LZVideoMP700
    Inherits LayoutZone
    Implements IMP700Website
    Implements IExternalReferences
    Implements IWebsiteCreator

#Region "Data members"
    Public BackgroundImage As New LayoutImage
    Public BorderSize As Integer
    Public BorderRadius As Integer
    Public Opacity As Double
    Public VideoMode As Integer
    Public PlaylistName As String

#End Region

#Region "Extended Property Code"
    Private PropList As List(Of LayoutZoneProperty)

    ''' <summary>
    ''' Registers the three extended properties. Each descriptor receives the field's value at
    ''' construction time, and later reads and writes go through GetExtendedPropertyValue and
    ''' SetExtendedProperty, whose name strings must match these.
    ''' </summary>
    Sub New()
        ' standard inits
        BorderSize = 0
        BorderRadius = 0
        Opacity = 1.0
        VideoMode = 0
        PlaylistName = ""

        'Setup my extended property list 
        PropList = New List(Of LayoutZoneProperty)
        PropList.Add(New LayoutZoneProperty("Background Color" _
                                            , "Background Options" _
                                            , GetType(LayoutColor) _
                                            , BackgroundColor _
                                            , "Background color." _
                                            ))
        PropList.Add(New LayoutZoneProperty("Video Mode" _
                                            , "Misc" _
                                            , GetType(Integer) _
                                            , VideoMode _
                                            , "This determines how video is scaled in the video area. Normal=0, Wide=1, Anamorphic=2, Fill=3." _
                                            ))
        PropList.Add(New LayoutZoneProperty("Playlist Name" _
                                            , "Misc" _
                                            , GetType(String) _
                                            , PlaylistName _
                                            , "Name of playlist." _
                                            ))

    End Sub
#End Region

#Region "Variable Mapping Code"

    ''' <summary>
    ''' The editor preview is a text zone with empty text and no background image, padding or text
    ''' properties, so only colors and geometry show.
    ''' </summary>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        Dim textzone As New LZText
        textzone.BackgroundColor = BackgroundColor
        textzone.ForegroundColor = ForegroundColor
        textzone.TopY = TopY
        textzone.LeftX = LeftX
        textzone.Height = Height
        textzone.Width = Width
        textzone.Name = Name
        textzone.Text = ""
        textzone.AddToGraphicsPanel(gp, cc)
    End Sub

#End Region

#Region "IMP700Website Implementation"
    ''' <summary>
    ''' Emits one CSS rule for div#&lt;web-safe name&gt;, absolutely positioned in cc-converted
    ''' browser pixels. A background image is referenced by its bare file name with outputFilePrefix
    ''' in front, so the page refers to it under that name; for example prefix site_ and
    ''' images\bg.png give site_bg.png.
    ''' </summary>
    Private Function GeneratedStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim bordercss As StringBuilder = New StringBuilder("")
        Dim padding As LayoutPadding

        padding = New LayoutPadding(BorderSize)

        bordercss.AppendLine()
        bordercss.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        bordercss.AppendLine("{")
        ' A non-zero length converts to True; an empty file name falls back to a plain background
        ' color.
        If (BackgroundImage.FileName.Length) Then
            Dim filenameOnly As String = (outputFilePrefix & IO.Path.GetFileName(BackgroundImage.FileName))
            bordercss.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(filenameOnly, BackgroundColor, New LayoutPadding(0)))
        Else
            bordercss.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
        End If
        bordercss.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex()))
        bordercss.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        bordercss.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        bordercss.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        bordercss.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        bordercss.AppendLine(String.Format(" position: absolute;"))
        bordercss.AppendLine(String.Format(" display: table;"))
        bordercss.AppendLine("}")

        bordercss.AppendLine()

        Return bordercss.ToString
    End Function

    ''' <summary>
    ''' HTML preview uses the generic panel template and every other type uses the plugin template.
    ''' In both, $WPC_NAME$, $WIDTH$ and $HEIGHT$ are replaced, with the sizes converted to text
    ''' implicitly.
    ''' </summary>
    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal wsType As WebsiteCreator.WebSiteTypes) As String
        Dim bordersize As Integer
        Dim contents As String = ""
        If wsType = WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            contents = EmbeddedResource.GetFile("panel_html.txt", "")
        Else
            contents = EmbeddedResource.GetFile("mp700_plugin_html.txt", "")
        End If
        contents = contents.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))
        bordersize = Me.BorderSize
        contents = contents.Replace("$WIDTH$", cc.ConvertWidth(Width))
        contents = contents.Replace("$HEIGHT$", cc.ConvertHeight(Height))
        Return contents
    End Function

    ''' <summary>
    ''' Builds three components: a shared variable initialized to null, the plugin script from the
    ''' embedded template, and init code. The shared variable name is fixed rather than derived from
    ''' the zone name.
    ''' </summary>
    Private Function GetJSComponents(ByVal plname As String, ByVal cc As CoordConvert) As List(Of JSComponent)
        Dim JSClist As New List(Of JSComponent)

        ' Create Javascript Functions
        Dim Contents As String
        Dim JSC_functions As New JSCFunctions
        Dim wname As String = WebsiteUtil.WebSafeName(Name)
        Dim JSC_sharedvars = New JSCSharedVars()

        JSC_sharedvars.AddVar("MediaPlayerPlugin", "null")
        JSClist.Add(JSC_sharedvars)


        ' Add Code from Text File
        Contents = EmbeddedResource.GetFile("mp700_plugin_js.txt", "")
        Contents = Contents.Replace("$VIDEO_PLAYLIST$", plname)
        ' cc converts the border size as a width before it is substituted.
        Contents = Contents.Replace("$BORDERSIZE$", cc.ConvertWidth(Me.BorderSize))
        Dim idx As Integer
        ' Modes outside 0 to 3 are written as 0: VideoMode 5 gives idx 0 and the text 0, while
        ' VideoMode 2 gives idx 1 and the text 2. IIf treats idx as a Boolean and evaluates both
        ' branches.
        If VideoMode < 0 OrElse VideoMode > 3 Then
            idx = 0
        Else
            idx = 1
        End If
        Contents = Contents.Replace("$VIDEO_MODE$", IIf(idx, _
                               Me.VideoMode, 0))

        JSC_functions.AppendCode(Contents)
        JSClist.Add(JSC_functions)

        ' Create init code
        Dim JSC_initcode As New JSCInitCode
        Contents = ""
        ' On page load the init code calls CalcVideoPosition before playPluginPlaylist; no unload
        ' code is added.
        Contents &= "CalcVideoPosition();" & vbCrLf
        Contents &= "playPluginPlaylist();" & vbCrLf
        JSC_initcode.SetCode(Contents)
        JSClist.Add(JSC_initcode)

        Return JSClist
    End Function
#End Region

#Region "IExternalReferences implementation"
    Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim flist As New List(Of ExternalFileRef)

        ' Only a non-empty file name, where the length converts to True, yields a reference keyed
        ' BackgroundImage.
        If Me.BackgroundImage.FileName.Length Then
            Dim efr As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            flist.Add(efr)
        End If
        Return flist
    End Function

    Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        Select Case efr.Name
            Case "BackgroundImage"
                BackgroundImage.FileName = efr.FileName
        End Select
    End Sub

    ''' <summary>
    ''' The MP700Website path always uses the plugin HTML template and takes the playlist from the
    ''' website's MP700PlaylistFile rather than the zone's PlaylistName.
    ''' </summary>
    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        Dim WC As New MP700Website.WebsiteComponents
        WC.htmlText = GeneratedHTML(cc, outputFilePrefix, WebsiteCreator.WebSiteTypes.WEBSITE_MP700)
        WC.styles = GeneratedStyles(cc, outputFilePrefix)
        WC.JSComponents = GetJSComponents(website.MP700PlaylistFile, cc)

        Return WC
    End Function
#End Region

#Region "Overridden methods to handle extended properties"

    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
    End Sub

    Public Overrides Function SupportsExtendedProperties() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' value is converted implicitly to each field's type, so a value that cannot convert raises a
    ''' cast exception; unknown names are ignored.
    ''' </summary>
    Public Overrides Sub SetExtendedProperty(ByVal name As String, ByVal value As Object)
        Select Case name
            Case "Background Color"
                BackgroundColor = value
            Case "Video Mode"
                VideoMode = value
            Case "Playlist Name"
                PlaylistName = value
        End Select
    End Sub

    Public Overrides Function GetExtendedPropertyDescriptors() As System.Collections.Generic.List(Of EvlaLia.LayoutZoneProperty)
        Return PropList
    End Function

    ''' <summary>
    ''' Goes through the registered descriptors and reads each current value; a property whose value
    ''' is Nothing, such as a PlaylistName set to Nothing, is left out of the dictionary.
    ''' </summary>
    Public Overrides Function GetExtendedPropertyValues() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)
        For Each p As LayoutZoneProperty In Me.PropList
            Dim val As Object = GetExtendedPropertyValue(p.Name)
            If (Not IsNothing(val)) Then d.Add(p.Name, val)
        Next
        Return d
    End Function
    ''' <summary>
    ''' Returns Nothing for any name not listed, and GetExtendedPropertyValues treats that as
    ''' absent.
    ''' </summary>
    Public Overrides Function GetExtendedPropertyValue(ByVal name As String) As Object
        Dim rval As Object = Nothing
        Select Case name
            Case "Background Color"
                rval = BackgroundColor
            Case "Video Mode"
                rval = VideoMode
            Case "Playlist Name"
                rval = PlaylistName
        End Select
        Return rval
    End Function
#End Region

#Region "IWebsiteCreator Implementation"
    Enum VideoCoordModes
        auto_calculate
        absolute
        relative
    End Enum

    ''' <summary>
    ''' The generic website path picks the HTML template by websiteType and uses the zone's own
    ''' PlaylistName for the script.
    ''' </summary>
    Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes _
                     , ByVal boptsMask As Integer _
                     , ByVal cc As CoordConvert _
                     , ByVal outputFilePrefix As String _
                     , ByVal EditMode As Boolean _
                     ) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim WC As New WebsiteComponents
        WC.htmlText = GeneratedHTML(cc, outputFilePrefix, websiteType)
        WC.styles = GeneratedStyles(cc, outputFilePrefix)
        ' For HTML preview no script is generated, so JSComponents keeps the value a new
        ' WebsiteComponents starts with.
        If websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            WC.JSComponents = GetJSComponents(PlaylistName, cc)
        End If

        Return WC
    End Function
#End Region

End Class
