' Defines a layout zone that shows one line of text, which the exported page moves with an
' embedded script. On the design-time graphics panel it draws the zone as a background panel with
' a text block on top. For a website it produces HTML, CSS, script and image files. Named
' properties come in through SetExtendedProperty and go out through GetExtendedPropertyValue, and
' PropList supplies the descriptors an editor lists. GetWebsiteComponents and
' CreateWebsiteComponents both call GeneratedHTML, GeneratedStyles, GetJSComponents and
' GetAdditionalFileList with the same CoordConvert and file prefix, so sizes and image names agree
' across the outputs. Every element id, CSS selector and script variable starts with the web-safe
' zone name, so several scrollers can share one page.
Imports System.Text
Imports System.Drawing

Public Class LZTextScroller
   Inherits LayoutZone
    Implements IExternalReferences
    Implements IMP700Website
    Implements IWebsiteCreator

    ''' <summary>
    ''' The text to scroll. It starts as an empty string rather than Nothing, so
    ''' GetExtendedPropertyValues always reports it.
    ''' </summary>
    Public Text As String = ""
    ''' <summary>
    ''' Padding is in layout units. AdjustCoordinates converts it in place, and the renderers
    ''' convert a copy through the CoordConvert they are given.
    ''' </summary>
    Public TextPadding As LayoutPadding = New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As LayoutTextProperties = New LayoutTextProperties()
    ''' <summary>
    ''' Background image. It is treated as absent while FileName is empty, and when set it takes
    ''' precedence over the gradient and the plain background color everywhere it is drawn.
    ''' </summary>
    Public BackgroundImage As LayoutImage = New LayoutImage()
    Public BackgroundImagePadding As LayoutPadding = New LayoutPadding(0)
    Public BorderRadius As Integer = 0
    ''' <summary>
    ''' Opacity from 0.0 to 1.0. CSS output only writes it when it is below 1.
    ''' </summary>
    Public Opacity As Double = 1.0
    ''' <summary>
    ''' Border width in layout units. It is used for drawing, for the CSS border and for shrinking
    ''' the exported background image.
    ''' </summary>
    Public BorderSize As Integer = 0
    Public GradientFirstColor As LayoutColor = New LayoutColor(Color.Black)
    Public GradientLastColor As LayoutColor = New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    ''' <summary>
    ''' The gradient is only used when this is True and no background image is set.
    ''' </summary>
    Public GradientEnable As Boolean = False

    ''' <summary>
    ''' Property descriptors built once in the constructor. Each entry receives the field's value at
    ''' construction time, while current values are read through GetExtendedPropertyValue. Its names
    ''' must match the Case labels in SetExtendedProperty and GetExtendedPropertyValue.
    ''' </summary>
    Private PropList As List(Of LayoutZoneProperty)

    Public Sub New()
        MyBase.New()

        ' "Background Image Padding" and "Horizontal Alignment" are handled by the getter and
        ' setter but are not listed here, so GetExtendedPropertyValues never reports them.
        PropList = New List(Of LayoutZoneProperty)
        PropList.Add(New LayoutZoneProperty("Background Image", "Background Options", GetType(LayoutImage), BackgroundImage, "Optional background image."))
        PropList.Add(New LayoutZoneProperty("Text", "Text", GetType(String), Text, "Text that is scrolled."))
        PropList.Add(New LayoutZoneProperty("Text Padding", "Text Properties", GetType(LayoutPadding), TextPadding, "Padding around text."))
        PropList.Add(New LayoutZoneProperty("Font Family", "Text Properties", GetType(String), TextProperties.FontFamily, "Font to use for text."))
        PropList.Add(New LayoutZoneProperty("Font Size", "Text Properties", GetType(Integer), TextProperties.FontSize, "Size of text."))
        PropList.Add(New LayoutZoneProperty("Font Style", "Text Properties", GetType(String), TextProperties.FontStyle, "Font style either Normal or Italic."))
        PropList.Add(New LayoutZoneProperty("Font Weight", "Text Properties", GetType(String), TextProperties.FontWeight, "Font weight either Normal or Bold."))
        PropList.Add(New LayoutZoneProperty("Vertical Alignment", "Text Properties", GetType(LayoutTextProperties.VerticalAlignments), TextProperties.AlignVert, _
                                            "Vertical text alignment either Middle, Top, or Bottom."))
        PropList.Add(New LayoutZoneProperty("Background Color", "Background Options", GetType(LayoutColor), BackgroundColor, "Background color."))
        PropList.Add(New LayoutZoneProperty("Text Color", "Text Properties", GetType(LayoutColor), ForegroundColor, "Text color."))
        PropList.Add(New LayoutZoneProperty("Border Radius", "Style Options", GetType(Integer), BorderRadius, "Radius of corners. (round corners) "))
        PropList.Add(New LayoutZoneProperty("Opacity", "Style Options", GetType(Double), Opacity, "How much the background shows through the zone. (0.0=transparent to 1.0=fully opaque)"))
        PropList.Add(New LayoutZoneProperty("Gradient First Color", "Background Options", GetType(LayoutColor), GradientFirstColor, "Top color for vertical gradient, Left color for horizontal gradient."))
        PropList.Add(New LayoutZoneProperty("Gradient Last Color", "Background Options", GetType(LayoutColor), GradientLastColor, "Bottom color for vertical gradient, Right color for horizontal gradient."))
        PropList.Add(New LayoutZoneProperty("Gradient Enabled", "Background Options", GetType(Boolean), GradientEnable, "Set true if gradient is to be applied to background."))
        PropList.Add(New LayoutZoneProperty("Gradient Mode", "Background Options", GetType(LayoutGradient.LayoutGradientMode), GradientMode, "Options for displaying the gradient."))
        PropList.Add(New LayoutZoneProperty("Border Size", "Style Options", GetType(Integer), BorderSize, "Border size in pixels."))
        PropList.Add(New LayoutZoneProperty("Video Overlay", "Overlay Options", GetType(Boolean), VideoOverlay, "Set true if this zone is to be shown on top of the video zone."))

    End Sub

    ''' <summary>
    ''' Builds three script pieces in order: shared variables, the function code taken from the
    ''' embedded resource with placeholders replaced, and init code that starts the scroller.
    ''' </summary>
    Private Function GetJSComponents(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of JSComponent)
        Dim rc As New List(Of JSComponent)
        Dim sJS As String
        Dim eCodes As String
        Dim iCode As JSCInitCode
        Dim funcs As JSCFunctions
        Dim vars As JSCSharedVars
        Dim wpcName As String = WebsiteUtil.WebSafeName(Name)

        vars = New JSCSharedVars()
        ' The variable names carry the zone prefix, so two scrollers on one page keep separate
        ' scroll state. The initial values are emitted as script literals, given here as strings.
        vars.AddVar(wpcName + "_oScroll", "null")
        vars.AddVar(wpcName + "_RightStart", "0")
        vars.AddVar(wpcName + "_intIntervalId", "-1")
        vars.AddVar(wpcName + "_blnRunning", "false")
        vars.AddVar(wpcName + "_intMoveIncrement", "-2")
        vars.AddVar(wpcName + "_intTimeIncrement", "30")
        rc.Add(vars)

        funcs = New JSCFunctions()

        Dim scrollPadding As LayoutPadding
        sJS = EmbeddedResource.GetFile("text_scroller_js.txt", "")
        sJS = sJS.Replace("$WPC_NAME$", wpcName)
        scrollPadding = cc.ConvertPadding(TextPadding)
        ' Right edge of the scroll area in output pixels: converted width plus converted left
        ' minus the right text padding. For example, width 400 and left 100 with right padding 10
        ' gives 490.
        sJS = sJS.Replace("$SCROLL_AREA_RIGHT$", CStr(cc.ConvertWidth(Width) + cc.ConvertWidth(LeftX) - scrollPadding.Right))
        funcs.AppendCode(sJS)

        rc.Add(funcs)

        iCode = New JSCInitCode()
        eCodes = ""
        ' The init code is a single call to <name>_initScroll() using the same prefix that
        ' replaced $WPC_NAME$ in the function code.
        eCodes = String.Format("{0}_initScroll();{1}", wpcName, vbCrLf)
        iCode.SetCode(eCodes)
        rc.Add(iCode)

        Return rc
    End Function

    ''' <summary>
    ''' Writes four CSS rules: the outer zone div, the inner "chopper" div that clips to the padded
    ''' area, the span holder, and the paragraph inside it that carries the font settings.
    ''' </summary>
    Private Function GeneratedStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim s As StringBuilder
        Dim bDetailed As Boolean = False

        Dim padding As LayoutPadding = cc.ConvertPadding(TextPadding)
        bDetailed = False
        ' Determine the style for the text area depending on the padding. 
        If padding.Left > 0 OrElse padding.Right > 0 Then
            bDetailed = True
        End If

        ' BorderSize is wrapped in a uniform padding so it passes through the same conversion as
        ' the text padding. The converted sides may then differ, for example when the horizontal
        ' and vertical scales differ.
        Dim borderPadding As LayoutPadding = New LayoutPadding(BorderSize)
        Dim cBorder As LayoutPadding = cc.ConvertPadding(borderPadding)

        s = New StringBuilder("")
        s.AppendLine()
        s.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
        s.AppendLine("{")

        ' The order here is the same as in AddToGraphicsPanel: an image wins over a gradient, and
        ' a gradient wins over a plain color. The image name is built exactly as in
        ' GetAdditionalFileList, so the CSS points at the file that is written.
        If BackgroundImage.FileName.Length <> 0 Then
            Dim imageName As String = outputFilePrefix + System.IO.Path.GetFileName(BackgroundImage.FileName)
            s.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(imageName, BackgroundColor, New LayoutPadding(0)))
        ElseIf GradientEnable Then
            Dim lgrad As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor(), GradientLastColor.ToSystemColor(), GradientMode)
            s.Append(WebsiteUtil.MakeCSSBackgroundStyle(lgrad))
        Else
            s.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
        End If

        s.AppendLine(" padding: 0px;")
        s.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex()))
        s.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        s.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        s.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        s.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        s.AppendLine(" position: absolute;")
        s.AppendLine(" display: table;")
        s.AppendLine(" overflow: hidden;")

        ' A zero border writes no border rule. An All value of -1 is treated as sides that differ,
        ' so each side is written from its own converted value. Any other value gives one
        ' shorthand border. In every case the border uses the background color.
        Select Case cBorder.All

            Case Is <> 0
                If cBorder.All = -1 Then
                    s.AppendLine(String.Format(" border-left: {0}px solid {1};", cBorder.Left, Me.BackgroundColor.ToHTMLHex()))
                    s.AppendLine(String.Format(" border-right: {0}px solid {1};", cBorder.Right, Me.BackgroundColor.ToHTMLHex()))
                    s.AppendLine(String.Format(" border-top: {0}px solid {1};", cBorder.Top, Me.BackgroundColor.ToHTMLHex()))
                    s.AppendLine(String.Format(" border-bottom: {0}px solid {1};", cBorder.Bottom, Me.BackgroundColor.ToHTMLHex()))
                Else
                    s.AppendLine(String.Format(" border: {0}px solid {1};", cBorder.All, Me.BackgroundColor.ToHTMLHex()))
                End If

            Case Else

        End Select

        If Me.BorderRadius <> 0 Then
            s.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
        End If

        ' Set the opacity for the zone.
        ' Opacity less than 1, reduces the opacity value.
        If (Me.Opacity < 1) Then
            ' The value is formatted with the invariant culture so the decimal separator is always
            ' a period, giving 0.5 rather than 0,5 under comma-decimal cultures.
            s.AppendLine(String.Format(" opacity: {0};", Me.Opacity.ToString(Globalization.CultureInfo.InvariantCulture)))
        End If

        s.AppendLine("}")
        s.AppendLine()

        ' Chopper
        s.AppendLine(String.Format("div#{0}_chopper", WebsiteUtil.WebSafeName(Name)))
        s.AppendLine("{")
        s.AppendLine(" padding: 0px;")
        ' The chopper is narrowed by the left and right padding and borders and shifted right by
        ' the left padding. For example, width 300 with padding 10 on each side and border 2 gives
        ' width 276 at left 10.
        s.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width) - (padding.Left + padding.Right + cBorder.Left + cBorder.Right)))
        s.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        s.AppendLine(String.Format(" left: {0}px;", padding.Left))
        s.AppendLine(" position: absolute;")
        s.AppendLine(" display: table;")
        s.AppendLine(" overflow: hidden;")
        s.AppendLine("}")
        s.AppendLine()

        ' div id="txtScroller_spanHolder"
        s.AppendLine(String.Format("div#{0}_spanHolder", WebsiteUtil.WebSafeName(Name)))
        s.AppendLine("{")
        s.AppendLine(" padding: 0px;")
        ' Only the height is reduced here, by the top and bottom padding and borders. The width is
        ' left to the content so the text can run past the chopper's clipped edge.
        s.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height) - (padding.Top + padding.Bottom + cBorder.Top + cBorder.Bottom)))
        s.AppendLine(" position: absolute;")
        s.AppendLine(" display: table;")
        s.AppendLine(" overflow: hidden;")
        s.AppendLine("}")
        s.AppendLine()

        ' div id="txtScroller_spanHolder p"
        s.AppendLine(String.Format("div#{0}_spanHolder p", WebsiteUtil.WebSafeName(Name)))
        s.AppendLine("{")
        s.AppendLine(" padding: 0px;")
        ' A table cell inside a table-display holder lets vertical-align position the single line
        ' vertically.
        s.AppendLine(" display: table-cell;")
        s.AppendLine(String.Format(" text-align: {0};", "left"))
        ' The enum member name is written as it is, so its spelling becomes the CSS value.
        s.AppendLine(String.Format(" vertical-align: {0};", TextProperties.AlignVert.ToString()))
        s.AppendLine(String.Format(" font-family: {0};", TextProperties.FontFamily))
        ' The font size goes through the height conversion, so text scales with the vertical
        ' output scale.
        s.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(TextProperties.FontSize)))
        s.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
        s.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))
        ' nowrap keeps the whole text on one line, which is what gets moved.
        s.AppendLine(" white-space: nowrap;")
        s.AppendLine("}")
        s.AppendLine()

        Return s.ToString()
    End Function

    ''' <summary>
    ''' Fills the embedded HTML template by replacing $WPC_NAME$ with the web-safe zone name and
    ''' $TEXT$ with Text. The computed padding flag does not affect the result.
    ''' </summary>
    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String

        Dim htmlText As String = ""
        Dim padding As LayoutPadding
        Dim bDetailed As Boolean = False

        padding = cc.ConvertPadding(TextPadding)

        bDetailed = False

        ' Determine the style for the text area depending on the padding. 
        If padding.Left > 0 OrElse padding.Right > 0 Then
            bDetailed = True
        End If

        htmlText = EmbeddedResource.GetFile("text_scroller_html.txt", "")

        htmlText = htmlText.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))
        htmlText = htmlText.Replace("$TEXT$", Text)

        Return htmlText
    End Function

    ''' <summary>
    ''' Draws the design-time view: one background panel (image, gradient or plain color) with the
    ''' same border, radius and opacity, then the text block over the same rectangle.
    ''' </summary>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)

        Dim x As Integer
        Dim y As Integer
        Dim h As Integer
        Dim w As Integer
        Dim padding As LayoutPadding
        Dim tp As LayoutTextProperties
        Dim cBorderSize As Integer
        Dim cBorderRadius As Integer

        x = cc.ConvertX(LeftX)
        y = cc.ConvertY(TopY)
        h = cc.ConvertHeight(Height)
        w = cc.ConvertWidth(Width)
        padding = cc.ConvertPadding(TextPadding)
        cBorderSize = cc.ConvertWidth(BorderSize)
        cBorderRadius = cc.ConvertWidth(BorderRadius)

        ' The converted border is added to every side of the text padding so the text sits inside
        ' the border. For example, padding 5 with border 2 places the text 7 pixels in.
        If cBorderSize <> 0 Then
            padding.Left = padding.Left + cBorderSize
            padding.Top = padding.Top + cBorderSize
            padding.Right = padding.Right + cBorderSize
            padding.Bottom = padding.Bottom + cBorderSize
        End If

        If BackgroundImage.FileName.Length <> 0 Then
            gp.AddImagePanelWithBorder(x, y, w, h, BackgroundImage, LayoutGraphicsPanel.imageResizeMode.width_and_height, LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor(), cBorderRadius, cBorderSize, Opacity)
        ElseIf GradientEnable Then
            Dim lgrad As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor(), GradientLastColor.ToSystemColor(), GradientMode)
            gp.AddPanelWithBorder(x, y, w, h, BackgroundColor.ToSystemColor(), cBorderRadius, cBorderSize, Opacity, lgrad)
        Else
            gp.AddPanelWithBorder(x, y, w, h, BackgroundColor.ToSystemColor(), cBorderRadius, cBorderSize, Opacity)
        End If

        ' A fresh text-properties object copies the zone's font settings but forces left
        ' horizontal alignment, matching the text-align: left written to the CSS.
        tp = New LayoutTextProperties()
        tp.AlignHoriz = LayoutTextProperties.HorizontalAlignments.left
        tp.AlignVert = TextProperties.AlignVert
        tp.FontFamily = TextProperties.FontFamily
        tp.FontSize = TextProperties.FontSize
        tp.FontStyle = TextProperties.FontStyle
        tp.FontWeight = TextProperties.FontWeight
        ' The text block gets a transparent background so the panel drawn above shows through. The
        ' same opacity is applied to it.
        gp.AddTextBlockWithOpacity(x, y, w, h, Me.ForegroundColor, LayoutColor.TransparentColor(), Text, tp.ConvertCoordinates(cc), padding, False, Opacity)
    End Sub

    ''' <summary>
    ''' Returns the background image as a resizable web file when one is set, otherwise an empty
    ''' list.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)

        Dim lstWebFiles As List(Of WebFile) = New List(Of WebFile)
        Dim CBorderSize As LayoutPadding = New LayoutPadding(BorderSize)

        If BackgroundImage.FileName.Length <> 0 Then
            Dim imgHeight As Integer
            Dim imgWidth As Integer

            ' The border is subtracted in layout units before conversion. For example, Height 100
            ' with BorderSize 5 becomes ConvertHeight(90). With no border the full zone size is
            ' used.
            If CBorderSize.All <> 0 Then
                imgHeight = cc.ConvertHeight(Height - (CBorderSize.Top + CBorderSize.Bottom))
                imgWidth = cc.ConvertWidth(Width - (CBorderSize.Left + CBorderSize.Right))
            Else
                imgHeight = cc.ConvertHeight(Height)
                imgWidth = cc.ConvertWidth(Width)
            End If
            ' Prefix plus bare file name. This matches the name GeneratedStyles uses in the CSS
            ' background.
            Dim imageName As String = outputFilePrefix + System.IO.Path.GetFileName(BackgroundImage.FileName)

            Dim wfBackgroundImage As WebFile = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, imageName, imgHeight, imgWidth)
            lstWebFiles.Add(wfBackgroundImage)
        End If
        Return lstWebFiles
    End Function

    ''' <summary>
    ''' Reports at most one external file, under the key "BackgroundImage", and only when an image
    ''' is set.
    ''' </summary>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim lst As List(Of ExternalFileRef) = New List(Of ExternalFileRef)
        Dim elem As ExternalFileRef

        If BackgroundImage.FileName.Length <> 0 Then
            elem = New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            lst.Add(elem)
        End If
        Return lst
    End Function

    ''' <summary>
    ''' Only the "BackgroundImage" key is recognised, and other names are ignored. The new file name
    ''' is written into the existing LayoutImage object.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If efr.Name = "BackgroundImage" Then
            Me.BackgroundImage.FileName = efr.FileName
        End If
    End Sub

    ''' <summary>
    ''' Produces every website part, including the script, whatever the output type.
    ''' </summary>
    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents

        Dim wc As MP700Website.WebsiteComponents = New MP700Website.WebsiteComponents()

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = GeneratedStyles(cc, outputFilePrefix)

        wc.JSComponents = GetJSComponents(cc, outputFilePrefix)
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return wc
    End Function

    ''' <summary>
    ''' The base zone geometry is converted first. Then the padding and text property fields are
    ''' replaced with converted copies, so after this call the stored values are in the new
    ''' coordinate space.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        TextPadding = TextPadding.ConvertCoordinates(cc)
        BackgroundImagePadding = BackgroundImagePadding.ConvertCoordinates(cc)
        TextProperties = TextProperties.ConvertCoordinates(cc)

    End Sub

    Public Overrides Function SupportsExtendedProperties() As Boolean
        ' Always True for this zone, which supports the named properties handled below.
        Return True
    End Function

    ''' <summary>
    ''' Unknown names are ignored. CType converts the value to the field's type and throws
    ''' InvalidCastException when it cannot. Font settings are written into the existing
    ''' TextProperties object rather than replacing it.
    ''' </summary>
    Public Overrides Sub SetExtendedProperty(ByVal name As String, ByVal value As Object)
        Select Case name
            Case "Text"
                Text = CType(value, String)
            Case "Text Padding"
                TextPadding = CType(value, LayoutPadding)
            Case "Background Image"
                BackgroundImage = CType(value, LayoutImage)
            Case "Background Image Padding"
                BackgroundImagePadding = CType(value, LayoutPadding)
            Case "Font Family"
                TextProperties.FontFamily = CType(value, String)
            Case "Font Size"
                TextProperties.FontSize = CType(value, Integer)
            Case "Font Style"
                TextProperties.FontStyle = CType(value, String)
            Case "Font Weight"
                TextProperties.FontWeight = CType(value, String)
            Case "Horizontal Alignment"
                TextProperties.AlignHoriz = CType(value, LayoutTextProperties.HorizontalAlignments)
            Case "Vertical Alignment"
                TextProperties.AlignVert = CType(value, LayoutTextProperties.VerticalAlignments)
            Case "Background Color"
                BackgroundColor = CType(value, LayoutColor)
            Case "Text Color"
                ForegroundColor = CType(value, LayoutColor)
            Case "Border Radius"
                BorderRadius = CType(value, Integer)
            Case "Opacity"
                Opacity = CType(value, Double)
            Case "Border Size"
                BorderSize = CType(value, Integer)
            Case "Video Overlay"
                VideoOverlay = CType(value, Boolean)
            Case "Gradient First Color"
                GradientFirstColor = CType(value, LayoutColor)
            Case "Gradient Last Color"
                GradientLastColor = CType(value, LayoutColor)
            Case "Gradient Enabled"
                GradientEnable = CType(value, Boolean)
            Case "Gradient Mode"
                GradientMode = CType(value, LayoutGradient.LayoutGradientMode)
        End Select
    End Sub

    Public Overrides Function GetExtendedPropertyDescriptors() As System.Collections.Generic.List(Of LayoutZoneProperty)
        Return PropList
    End Function

    Public Overrides Function GetExtendedPropertyValues() As System.Collections.Generic.Dictionary(Of String, Object)
        ' Walks only the PropList names, so each key appears once and Add cannot meet a duplicate.
        ' Properties whose current value is Nothing are left out.
        Dim dictProps As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        For Each prop As LayoutZoneProperty In PropList
            Dim value As Object = GetExtendedPropertyValue(prop.Name)
            If Not IsNothing(value) Then
                dictProps.Add(prop.Name, value)
            End If
        Next
        Return dictProps
    End Function

    Public Overrides Function GetExtendedPropertyValue(ByVal name As String) As Object
        ' Stays Nothing for any name not listed below. Value types such as BorderSize and Opacity
        ' are returned boxed.
        Dim rc As Object = Nothing
        Select Case name
            Case "Text"
                rc = Text
            Case "Text Padding"
                rc = TextPadding
            Case "Background Image"
                rc = BackgroundImage
            Case "Background Image Padding"
                rc = BackgroundImagePadding
            Case "Font Family"
                rc = TextProperties.FontFamily
            Case "Font Size"
                rc = TextProperties.FontSize
            Case "Font Style"
                rc = TextProperties.FontStyle
            Case "Font Weight"
                rc = TextProperties.FontWeight
            Case "Horizontal Alignment"
                rc = TextProperties.AlignHoriz
            Case "Vertical Alignment"
                rc = TextProperties.AlignVert
            Case "Background Color"
                rc = BackgroundColor
            Case "Text Color"
                rc = ForegroundColor
            Case "Border Radius"
                rc = BorderRadius
            Case "Opacity"
                rc = Opacity
            Case "Border Size"
                rc = BorderSize
            Case "Video Overlay"
                rc = VideoOverlay
            Case "Gradient First Color"
                rc = GradientFirstColor
            Case "Gradient Last Color"
                rc = GradientLastColor
            Case "Gradient Enabled"
                rc = GradientEnable
            Case "Gradient Mode"
                rc = GradientMode
        End Select

        Return rc
    End Function

    ''' <summary>
    ''' Same parts as GetWebsiteComponents, except that the HTML preview type gets no script, so the
    ''' text is not moved in the preview.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents

        Dim wc As WebsiteComponents = New WebsiteComponents()

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = GeneratedStyles(cc, outputFilePrefix)

        If websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            wc.JSComponents = GetJSComponents(cc, outputFilePrefix)
        End If
        ' Image files are still listed for the preview, because the CSS background refers to them
        ' whatever the output type.
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return wc
    End Function

End Class
