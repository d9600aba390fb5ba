''' <summary>
''' Video Overlay Zone - for MP700
''' </summary>
Public Class LZVideoOverlay
	Inherits LayoutZone
    Implements IMP500Website
    Implements IExternalReferences
    Implements IMP700Website
    Implements IWebsiteCreator

	Public Text As String = ""
	Public TextPadding As New LayoutPadding(0, 0, 0, 0)
	Public TextProperties As New LayoutTextProperties()

	' background image is controlled by AutoResize setting
	''' <summary>
	''' optional background image
	''' </summary>
    Public BackgroundImage As New LayoutImage
    ''' <summary>
    ''' Copied into the preview text zone and rescaled by AdjustCoordinates, but never read when the
    ''' website output is built. SetExtendedProperty and GetExtendedPropertyValue accept "Background
    ''' Image Padding", but it has no descriptor in PropList.
    ''' </summary>
    Public BackgroundImagePadding As New LayoutPadding(0)
    ''' <summary>
    ''' Non-zero adds a border-radius rule to the overlay page. The value passes through
    ''' cc.ConvertX, so it is scaled like a horizontal coordinate.
    ''' </summary>
    Public BorderRadius As Integer = 0
    ''' <summary>
    ''' Written to CSS only when below 1.0. At 1.0 or above, no opacity rule is emitted.
    ''' </summary>
    Public Opacity As Double = 1
    ''' <summary>
    ''' Used in two places: as uniform padding that shrinks a resized background image, and as a
    ''' border width in the overlay page styles. The border is drawn in the background color.
    ''' </summary>
    Public BorderSize As Integer = 0

	''' <summary>
	''' resize zone to full screen. this only affects the background color and
	''' image for this zone type (stretch them).
	''' </summary>
	Public ResizeToFit As Boolean = True

    ''' <summary>
    ''' Descriptor list for the property editor, built once in the constructor. It is returned as
    ''' the same instance by GetExtendedPropertyDescriptors. Its names drive
    ''' GetExtendedPropertyValues, so each name must match a Case string in GetExtendedPropertyValue
    ''' and SetExtendedProperty.
    ''' </summary>
    Private PropList As New System.Collections.Generic.List(Of LayoutZoneProperty)

	''' <summary>
	''' Registers fifteen descriptors, each with the field's value at construction time. Current
	''' values are always read back through GetExtendedPropertyValue by name, not from these
	''' descriptors.
	''' </summary>
	Public Sub New()
		PropList.Add(New LayoutZoneProperty("Background Image", "Background Options", GetType(LayoutImage), BackgroundImage, "Optional background image."))
		PropList.Add(New LayoutZoneProperty("Text", "Text", GetType(String), Text, "Text that appears in zone."))
		PropList.Add(New LayoutZoneProperty("Text Padding", "Text Properties", GetType(LayoutPadding), TextPadding, "Padding around text."))
		PropList.Add(New LayoutZoneProperty("Font Family", "Text Properties", GetType(String), TextProperties.FontFamily, "Font to use for text."))
		PropList.Add(New LayoutZoneProperty("Font Size", "Text Properties", GetType(Integer), TextProperties.FontSize, "Size of text."))
		PropList.Add(New LayoutZoneProperty("Font Style", "Text Properties", GetType(String), TextProperties.FontStyle, "Font style either Normal or Italic."))
		PropList.Add(New LayoutZoneProperty("Font Weight", "Text Properties", GetType(String), TextProperties.FontWeight, "Font weight either Normal or Bold."))
        PropList.Add(New LayoutZoneProperty("Horizontal Alignment", "Text Properties", GetType(LayoutTextProperties.HorizontalAlignments), TextProperties.AlignHoriz, "Horizontal text alignment either Center, Left, or Right."))
		PropList.Add(New LayoutZoneProperty("Vertical Alignment", "Text Properties", GetType(LayoutTextProperties.VerticalAlignments), TextProperties.AlignVert, "Vertical text alignment either Middle, Top, or Bottom."))
		PropList.Add(New LayoutZoneProperty("Background Color", "Background Options", GetType(LayoutColor), BackgroundColor, "Background color."))
		PropList.Add(New LayoutZoneProperty("Text Color", "Text Properties", GetType(LayoutColor), ForegroundColor, "Text color."))
		PropList.Add(New LayoutZoneProperty("Border Radius", "Style Options", GetType(Integer), BorderRadius, "Radius of corners. (round corners) "))
		PropList.Add(New LayoutZoneProperty("Opacity", "Style Options", GetType(Double), Opacity, "How much the background shows through the zone. (0.0=transparent to 1.0=fully opaque)"))
		PropList.Add(New LayoutZoneProperty("Auto Resize", "Background Options", GetType(Boolean), ResizeToFit, "True to resize the background image to match zone size."))
        PropList.Add(New LayoutZoneProperty("Border Size", "Style Options", GetType(Integer), BorderSize, "Border size in pixels."))
	End Sub

	''' <summary>
	''' convert zone to html div statements, storing file references for later
	''' copying to website directory
	''' </summary>
    Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents

		' The MP500 path leaves styles empty. Only the MP700 and IWebsiteCreator paths add the
		' positioning CSS from GeneratedStyles.
		Dim wz As New MP500Website.WebsiteComponents

		wz.htmlText = GeneratedHTML(cc, outputFilePrefix)
		wz.styles = ""


        ' we only need the file name here (not a full path name)
        Dim OverlayFileName As String = outputFilePrefix + "ol" + WebsiteUtil.WebSafeName(Name) + ".html"
        ' The JavaScript receives only the overlay page's file name, so it must match the name
        ' given to that generated file in GetAdditionalFileList.
        wz.JSComponents = GetJSComponents(cc, OverlayFileName)

        ' Returns the background image file (when one is set) plus the generated overlay page,
        ' both written beside the main site using the same prefix.
        wz.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix, OverlayFileName)

		Return wz
	End Function

	''' <summary>
	''' generate css styles to position the video overlay plugin
	''' </summary>
    Private Function GeneratedStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
		' Builds one CSS rule for the object element inside the zone's div. It is positioned
		' absolutely at the converted coordinates, and z-index 9999 keeps it above the page's
		' other zones. For example, a zone named Zone1 gives the selector "div#Zone1 object".
		Dim out As New System.Text.StringBuilder("")
		out.AppendLine()
		out.AppendLine(String.Format("div#{0} object", WebsiteUtil.WebSafeName(Name)))
		out.AppendLine("{")

		out.AppendLine(" padding: 0px;")
        out.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
        out.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        out.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        out.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        out.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        out.AppendLine(String.Format(" position: absolute;"))
        out.AppendLine(String.Format(" z-index:9999;"))
        out.AppendLine("}")


		Return out.ToString
	End Function

    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        ' If the template resource cannot be read, the empty default is returned, and the zone
        ' contributes no HTML to the main page.
        Dim resource As String = "mp700_overlay_html.txt"
        Dim default_resource As String = ""

        Dim sb As String = EmbeddedResource.GetFile(resource, default_resource)
        ' Only the zone name is substituted here; the overlay text is placed in the separate
        ' overlay page instead.
        sb = sb.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))

        Return sb
    End Function

    ''' <summary>
    ''' convert to text zone and include in layout preview
    ''' </summary>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        ' The layout preview draws this zone as an ordinary text zone with the same geometry,
        ' colors, text and style values. ResizeToFit is not transferred, so the preview does not
        ' reflect it.
        Dim z As New LZText
        z.BackgroundColor = BackgroundColor
        z.BackgroundImage = BackgroundImage
        z.BackgroundImagePadding = BackgroundImagePadding
        z.ForegroundColor = ForegroundColor
        z.TopY = TopY
        z.LeftX = LeftX
        z.Height = Height
        z.Width = Width
        z.Name = Name
        z.Text = Text
        z.TextProperties = TextProperties
        z.TextPadding = TextPadding
        z.Opacity = Opacity
        z.BorderRadius = BorderRadius
        z.BorderSize = BorderSize
        z.AddToGraphicsPanel(gp, cc)
    End Sub
    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal overlayFileName As String) As List(Of WebFile)
        ' Treats BorderSize as equal padding on all four sides. It is used only to shrink the
        ' target size of a resized background image.
        Dim oneFullPad As New LayoutPadding(BorderSize)
        Dim out As New List(Of WebFile)

        ' A non-empty file name means a background image is configured. With an empty name, only
        ' the overlay page is produced.
        If BackgroundImage.FileName.Length Then
            Dim y As Integer
            Dim x As Integer
            ' When All is nonzero, both opposing sides are subtracted before conversion. For
            ' example, Height 200 with a top and bottom of 10 each gives ConvertHeight(180).
            If oneFullPad.All Then
                y = cc.ConvertHeight(Height - (oneFullPad.Top + oneFullPad.Bottom))
                x = cc.ConvertWidth(Width - (oneFullPad.Left + oneFullPad.Right))
            Else
                y = cc.ConvertHeight(Height)
                x = cc.ConvertWidth(Width)
            End If
            ' Keeps only the file name and prefixes it. For example, prefix "p1_" with
            ' "C:\img\bg.png" gives "p1_bg.png". GeneratedOverlayInternalStyles builds the same
            ' name for its CSS background reference, so the two must stay identical.
            Dim newBackFile As String = outputFilePrefix + System.IO.Path.GetFileName(BackgroundImage.FileName)
            ' With ResizeToFit the image is scaled to the converted zone size, passed height first
            ' and then width. Otherwise it is copied unchanged.
            If ResizeToFit Then
                Dim f As WebFile = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, newBackFile, y, x)
                out.Add(f)
            Else
                Dim f As WebFile = WebFile.CreateWebFile(BackgroundImage.FileName, newBackFile)
                out.Add(f)
            End If
        End If

        ' The overlay page is generated as in-memory text and saved under overlayFileName, the
        ' same name the JavaScript loads.
        Dim zonehtml As String = GeneratedOverlayInternalHTML(cc, outputFilePrefix)
        Dim wf As WebFile = WebFile.CreateStringDataWebFile(overlayFileName, zonehtml)
        out.Add(wf)

        Return out


    End Function


#Region "IExternalFileRefs"
    ''' <summary>
    ''' contains additional file links, e.g. the background image
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        ' Returns an empty list, not Nothing, when no background image is set.
        Dim out As New List(Of ExternalFileRef)

        If BackgroundImage.FileName.Length Then
            Dim efrImg As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            out.Add(efrImg)
        End If

        Return out

    End Function

    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' The key "BackgroundImage" must match the name given in GetExternalRefs. Refs with any
        ' other name are ignored.
        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
        End If
    End Sub
#End Region


    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        Dim wz As New MP700Website.WebsiteComponents

        wz.htmlText = GeneratedHTML(cc, outputFilePrefix)
        ' Unlike the MP500 path, this fills styles with the absolute positioning rule for the
        ' overlay object.
        wz.styles = GeneratedStyles(cc, outputFilePrefix)

        ' we only need the file name here (not a full path name)
        Dim OverlayFileName As String = outputFilePrefix + "ol" + WebsiteUtil.WebSafeName(Name) + ".html"
        wz.JSComponents = GetJSComponents(cc, OverlayFileName)

        wz.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix, OverlayFileName)

        Return wz
    End Function
    ''' <summary>
    ''' convert coordinates to from template to monitor coords
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        ' The base call converts the zone's own position and size. The paddings and text
        ' properties are converted here, so they are scaled by the same cc.
        MyBase.AdjustCoordinates(cc)
        TextPadding = TextPadding.ConvertCoordinates(cc)
        BackgroundImagePadding = BackgroundImagePadding.ConvertCoordinates(cc)
        TextProperties = TextProperties.ConvertCoordinates(cc)

    End Sub

#Region "IWebsiteCreator"
    ''' <summary>
    ''' Produces the CSS embedded in the separate overlay page: a box rule for the zone's div and a
    ''' text rule for its paragraph.
    ''' </summary>
    Private Function GeneratedOverlayInternalStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String

        ' html includes padding then a background image then a rectangle
        Dim out As New System.Text.StringBuilder("")
        ' BorderSize becomes uniform padding, which is converted below and then written as the
        ' border width.
        Dim pv As New LayoutPadding(BorderSize)
        out.AppendLine()
        out.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        out.AppendLine("{")
        ' With an image, the background rule references the prefixed file name built in
        ' GetAdditionalFileList, using zero padding. Without one, only the background color is
        ' used.
        If BackgroundImage.FileName.Length Then

            Dim newBackFile As String = outputFilePrefix + System.IO.Path.GetFileName(BackgroundImage.FileName)
            out.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(newBackFile, BackgroundColor, New LayoutPadding(0)))

        Else
            ' otheriwise create rectangle shape behind zone
            out.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
        End If
        ' Converts the border padding to output pixels before choosing which border rules to
        ' write.
        Dim cpv As LayoutPadding = cc.ConvertPadding(pv)

        out.AppendLine(" padding: 0px;")
        out.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
        out.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        out.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))

        ' Table display on the div pairs with table-cell on the paragraph, so vertical-align in
        ' the paragraph rule positions the text vertically inside the box.
        out.AppendLine(String.Format(" display: table;"))

        ' tbis will be damn tricky to locate edges since the box is transparent - required for borders.
        ' will need Java to position within box manually
        Select Case cpv.All
            Case 0

            Case -1
                out.AppendLine(String.Format(" border-left: {0}px solid {1};", cpv.Left, BackgroundColor.ToHTMLHex))
                out.AppendLine(String.Format(" border-right: {0}px solid {1};", cpv.Right, BackgroundColor.ToHTMLHex))
                out.AppendLine(String.Format(" border-top: {0}px solid {1};", cpv.Top, BackgroundColor.ToHTMLHex))
                out.AppendLine(String.Format(" border-bottom: {0}px solid {1};", cpv.Bottom, BackgroundColor.ToHTMLHex))

            Case Else
                out.AppendLine(String.Format(" border: {0}px solid {1};", cpv.All, BackgroundColor.ToHTMLHex))
        End Select


        If BorderRadius Then
            out.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
        End If
        If Opacity < 1.0 Then
            ' InvariantCulture keeps a period as the decimal mark, for example 0.5 is written as
            ' "0.5" regardless of system locale.
            out.AppendLine(String.Format(" opacity: {0};", Opacity.ToString(Globalization.CultureInfo.InvariantCulture)))
        End If
        out.AppendLine("}")
        out.AppendLine()


        ' Paragraph rule for the overlay text. The alignments are written from the enum names via
        ' ToString.
        out.AppendLine(String.Format("div#{0} p", WebsiteUtil.WebSafeName(Name)))
        out.AppendLine()
        out.AppendLine("{")

        out.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(TextPadding)))
        out.AppendLine(" display: table-cell;")
        out.AppendLine(String.Format(" text-align: {0};", TextProperties.AlignHoriz.ToString))
        out.AppendLine(String.Format(" vertical-align: {0};", TextProperties.AlignVert.ToString))
        out.AppendLine(String.Format(" font-family: {0};", TextProperties.FontFamily))
        ' Font size is scaled with the height conversion, so text grows and shrinks with vertical
        ' scaling.
        out.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(TextProperties.FontSize)))

        out.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
        out.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))

        out.AppendLine("}")
        out.AppendLine()

        Return out.ToString

    End Function

    ''' <summary>
    ''' Fills the overlay text template with the zone name and Text. It then wraps that fragment,
    ''' together with the generated styles, into the base page template to produce a complete
    ''' standalone HTML document.
    ''' </summary>
    Private Function GeneratedOverlayInternalHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim zonehtml As String
        Dim resource As String = "overlay_text_html.txt"
        Dim default_resource As String = ""
        zonehtml = EmbeddedResource.GetFile(resource, default_resource)
        zonehtml = zonehtml.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))
        zonehtml = zonehtml.Replace("$TEXT$", Text)

        Dim sb As New System.Text.StringBuilder
        ' The body rule removes margins and scrolling so the overlay content sits flush at the
        ' page origin.
        sb.AppendLine("body")
        sb.AppendLine("{")
        sb.AppendLine(" overflow: hidden;")
        sb.AppendLine(" margin:0px;")
        sb.AppendLine(" padding:0px;")
        sb.AppendLine("}")

        sb.Append(GeneratedOverlayInternalStyles(cc, outputFilePrefix))

        Dim resourcePage As String = "base_html.txt"
        Dim default_resourcetext As String = ""
        Dim page As String
        page = EmbeddedResource.GetFile(resourcePage, default_resourcetext)
        ' The page-level name adds the suffix "Overlay", which keeps it distinct from the zone div
        ' name used inside the page.
        page = page.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name) + "Overlay")
        page = page.Replace("$MYTITLE$", "Video Overlay")
        page = page.Replace("$INSERTED_STYLES$", sb.ToString)
        page = page.Replace("$INSERTED_JAVASCRIPT$", "")
        page = page.Replace("$BODY_ATTRIBUTES$", "")
        ' The integer 0 is converted to the string "0" for the replacement.
        page = page.Replace("$LEFTMARGIN$", 0)
        page = page.Replace("$TOPMARGIN$", 0)
        page = page.Replace("$INSERTED_ZONES$", zonehtml)

        Return page

    End Function

    ''' <summary>
    ''' optional javascript code for initialization and event handling
    ''' </summary>
    Private Function GetJSComponents(ByVal cc As CoordConvert, ByVal overlayFileName As String) As System.Collections.Generic.List(Of JSComponent)
        ' Returns two components: the overlay function code from the template, and an init snippet
        ' that calls it.
        Dim out As New System.Collections.Generic.List(Of JSComponent)
        Dim code As String
        Dim myName As String = WebsiteUtil.WebSafeName(Name)
        Dim funccall As JSCFunctions = New JSCFunctions
        Dim resource As String = "mp700_overlay_js.txt"
        Dim default_resource As String = ""

        code = EmbeddedResource.GetFile(resource, default_resource)

        ' The template receives the overlay page file name and the zone name. $PLUGIN_OPACITY$ is
        ' always replaced with 0, independent of the Opacity field.
        code = code.Replace("$OVERLAY_HTML_FILE$", overlayFileName)
        code = code.Replace("$WPC_NAME$", myName)
        code = code.Replace("$PLUGIN_OPACITY$", 0)

        funccall.AppendCode(code)
        out.Add(funccall)

        Dim inits As New JSCInitCode
        Dim codeinit As String = ""
        ' For a zone named Zone1, this gives "playHtmlTag_Zone1();" followed by CRLF. The call
        ' uses the same web-safe name substituted for $WPC_NAME$ above.
        codeinit = String.Format("playHtmlTag_{0}();{1}", myName, vbCrLf)
        inits.SetCode(codeinit)
        out.Add(inits)

        Return out
    End Function

    Public Overrides Function SupportsExtendedProperties() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Values are assigned through implicit conversion from Object, so a value of the wrong type
    ''' fails at runtime. Unknown names are silently ignored.
    ''' </summary>
    Public Overrides Sub SetExtendedProperty(ByVal name As String, ByVal value As Object)
        Select Case name
            Case "Text" : Me.Text = value
            Case "Text Padding" : Me.TextPadding = value
            Case "Background Image" : Me.BackgroundImage = value
            Case "Background Image Padding" : Me.BackgroundImagePadding = value
            Case "Font Family" : Me.TextProperties.FontFamily = value
            Case "Font Size" : Me.TextProperties.FontSize = value
            Case "Font Style" : Me.TextProperties.FontStyle = value
            Case "Font Weight" : Me.TextProperties.FontWeight = value
            Case "Horizontal Alignment" : Me.TextProperties.AlignHoriz = value
            Case "Vertical Alignment" : Me.TextProperties.AlignVert = value
            Case "Background Color" : Me.BackgroundColor = value
            Case "Text Color" : Me.ForegroundColor = value
            Case "Border Radius" : Me.BorderRadius = value
            Case "Opacity" : Me.Opacity = value
            Case "Auto Resize" : Me.ResizeToFit = value
            Case "Border Size" : Me.BorderSize = value
            Case Else
        End Select
    End Sub


    Public Overrides Function GetExtendedPropertyDescriptors() As System.Collections.Generic.List(Of LayoutZoneProperty)
        Return PropList
    End Function

    ''' <summary>
    ''' Collects the current value for every registered descriptor and skips any that return
    ''' Nothing. "Background Image Padding" has no descriptor, so it never appears here.
    ''' </summary>
    Public Overrides Function GetExtendedPropertyValues() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim out As New Dictionary(Of String, Object)
        For Each zp As LayoutZoneProperty In PropList
            Dim value As Object = GetExtendedPropertyValue(zp.Name)
            If Not IsNothing(value) Then
                out.Add(zp.Name, value)
            End If
        Next
        Return out
    End Function

    ''' <summary>
    ''' Returns Nothing for names it does not recognize, which GetExtendedPropertyValues relies on
    ''' to skip them.
    ''' </summary>
    Public Overrides Function GetExtendedPropertyValue(ByVal name As String) As Object
        Select Case name
            Case "Text" : Return Me.Text
            Case "Text Padding" : Return Me.TextPadding
            Case "Background Image" : Return Me.BackgroundImage
            Case "Background Image Padding" : Return Me.BackgroundImagePadding
            Case "Font Family" : Return Me.TextProperties.FontFamily
            Case "Font Size" : Return Me.TextProperties.FontSize
            Case "Font Style" : Return Me.TextProperties.FontStyle
            Case "Font Weight" : Return Me.TextProperties.FontWeight
            Case "Horizontal Alignment" : Return Me.TextProperties.AlignHoriz
            Case "Vertical Alignment" : Return Me.TextProperties.AlignVert
            Case "Background Color" : Return Me.BackgroundColor
            Case "Text Color" : Return Me.ForegroundColor
            Case "Border Radius" : Return Me.BorderRadius
            Case "Opacity" : Return Me.Opacity
            Case "Auto Resize" : Return Me.ResizeToFit
            Case "Border Size" : Return Me.BorderSize
            Case Else
                Return Nothing
        End Select
    End Function


    ''' <summary>
    ''' Builds the same components as the MP700 path. For HTML preview output it leaves JSComponents
    ''' unset, but the additional files, including the overlay page, are still produced.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim wz As New WebsiteComponents

        wz.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wz.styles = GeneratedStyles(cc, outputFilePrefix)

        ' we only need the file name here (not a full path name)
        Dim OverlayFileName As String = outputFilePrefix + "ol" + WebsiteUtil.WebSafeName(Name) + ".html"
        If websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            wz.JSComponents = GetJSComponents(cc, OverlayFileName)
        End If
        wz.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix, OverlayFileName)

        Return wz
    End Function
#End Region

End Class
