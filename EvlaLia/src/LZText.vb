Option Explicit On
Option Strict On

Imports System.Drawing.Drawing2D

''' <summary>
''' Class for defining layout zones whose contents is text
''' </summary>
''' <remarks></remarks>
Public Class LZText
    Inherits LayoutZone
    Implements IMP500Website, IExternalReferences, IMP700Website, IWebsiteCreator


    ''' <summary>
    ''' The text of the text zone
    ''' </summary>
    ''' <remarks></remarks>
    Public Text As String = ""
    Public TextPadding As New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As New LayoutTextProperties

    Public BackgroundImage As New LayoutImage
    Public BackgroundImagePadding As New LayoutPadding(0)
    Public BorderRadius As Integer = 0
    ''' <summary>
    ''' The range is 0.0 (transparent) to 1.0 (opaque). Only values below 1.0 produce an opacity
    ''' rule.
    ''' </summary>
    Public Opacity As Double = 1D
    Public BorderSize As Integer = 0
    Public TextOpacity As Double = 1D
    ''' <summary>
    ''' True keeps text and background in one div that shares Opacity. False splits them so
    ''' TextOpacity applies to the text alone.
    ''' </summary>
    Public IgnoreTextOpacity As Boolean = True

    Public GradientFirstColor As New LayoutColor(System.Drawing.Color.Black)
    Public GradientLastColor As New LayoutColor(System.Drawing.Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False

    Public BorderColor As New LayoutColor(Drawing.Color.Black)



#Region "Extended Property Methods"
    Private PropList As New List(Of LayoutZoneProperty)

    ''' <summary>
    ''' Each descriptor name must match a Case string in GetOrSetExtendedProperty. A descriptor
    ''' without a matching Case reads back as Nothing and is dropped by GetExtendedPropertyValues.
    ''' The default passed to each descriptor is the field's value when the zone is constructed.
    ''' </summary>
    Public Sub New()
        PropList.Add(New LayoutZoneProperty("Background Image", "Background Options", GetType(LayoutImage), BackgroundImage, "Optional background image."))
        PropList.Add(New LayoutZoneProperty("Text", "Text", GetType(String), Text, "Text that appears in zone."))
        PropList.Add(New LayoutZoneProperty("Text Padding", "Text Properties", GetType(LayoutPadding), TextPadding, "Padding around text."))
        PropList.Add(New LayoutZoneProperty("Font Family", "Text Properties", GetType(String), TextProperties.FontFamily, "Font to use for text."))
        PropList.Add(New LayoutZoneProperty("Font Size", "Text Properties", GetType(Integer), TextProperties.FontSize, "Size of text in pixels."))
        PropList.Add(New LayoutZoneProperty("Font Style", "Text Properties", GetType(String), TextProperties.FontStyle, "Font style either Normal or Italic."))
        PropList.Add(New LayoutZoneProperty("Font Weight", "Text Properties", GetType(String), TextProperties.FontWeight, "Font weight either Normal or Bold."))
        PropList.Add(New LayoutZoneProperty("Horizontal Alignment", "Text Properties", GetType(LayoutTextProperties.HorizontalAlignments), TextProperties.AlignHoriz, "Horizontal text alignment either Center, Left, or Right."))
        PropList.Add(New LayoutZoneProperty("Vertical Alignment", "Text Properties", GetType(LayoutTextProperties.VerticalAlignments), TextProperties.AlignVert, "Vertical text alignment either Middle, Top, or Bottom."))
        PropList.Add(New LayoutZoneProperty("Background Color", "Background Options", GetType(LayoutColor), BackgroundColor, "Background color."))
        PropList.Add(New LayoutZoneProperty("Text Color", "Text Properties", GetType(LayoutColor), ForegroundColor, "Text color."))
        PropList.Add(New LayoutZoneProperty("Border Radius", "Style Options", GetType(Integer), BorderRadius, "Radius of corners in pixels. (round corners) "))
        PropList.Add(New LayoutZoneProperty("Opacity", "Style Options", GetType(Double), Opacity, "How much the background shows through the zone. (0.0=transparent to 1.0=fully opaque)"))
        PropList.Add(New LayoutZoneProperty("Border Size", "Style Options", GetType(Integer), BorderSize, "Border size in pixels."))
        PropList.Add(New LayoutZoneProperty("Text Opacity", "Style Options", GetType(Double), Opacity, "Optional opacity of the text. (0.0=transparent to 1.0=fully opaque)"))
        PropList.Add(New LayoutZoneProperty("Ignore Text Opacity", "Style Options", GetType(Boolean), IgnoreTextOpacity, "Set true if text opacity is same as overall opacity."))
        PropList.Add(New LayoutZoneProperty("Video Overlay", "Overlay Options", GetType(Boolean), VideoOverlay, "Set true if this zone is to be shown on top of the video zone."))

        PropList.Add(New LayoutZoneProperty("Gradient First Color", "Background Options", GetType(LayoutColor), GradientFirstColor, "Top color for vertical gradient, Left color for horizontal gradient."))
        PropList.Add(New LayoutZoneProperty("Gradient Last Color", "Background Options", GetType(LayoutColor), GradientLastColor, "Bottom color for vertical gradient, Right color for horizontal gradient."))
        PropList.Add(New LayoutZoneProperty("Gradient Enabled", "Background Options", GetType(Boolean), GradientEnable, "Set true if gradient is to be applied to background."))
        PropList.Add(New LayoutZoneProperty("Gradient Mode", "Background Options", GetType(LayoutGradient.LayoutGradientMode), GradientMode, "Options for displaying the gradient."))
    End Sub
#End Region

#Region "Website Creation Methods"
    ''' <summary>
    ''' Creates the components needed to add the text to a html page.
    ''' </summary>
    ''' <param name="website">Website where the page containing the text will be added.</param>
    ''' <param name="cc">The coordinate convert object</param>
    ''' <param name="outputFilePrefix"></param>
    ''' <returns>Class containing components needed for webpage. Loaded with needed data.</returns>
    ''' <remarks></remarks>
    Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
        ' Published MP500 output always passes mask 0 and EditMode False. The page therefore uses
        ' vertical-align and gets no textarea styles. No script components are ever added.
        Dim webComp As New MP500Website.WebsiteComponents
        webComp.htmlText = GeneratedHTML(WebsiteCreator.WebSiteTypes.WEBSITE_MP500, 0, cc, outputFilePrefix, False)
        webComp.styles = GeneratedStyles(WebsiteCreator.WebSiteTypes.WEBSITE_MP500, 0, cc, outputFilePrefix, False)

        webComp.JSComponents = New List(Of JSComponent)
        webComp.AdditionalFiles = GetAdditionalFileList(WebsiteCreator.WebSiteTypes.WEBSITE_MP500, 0, cc, outputFilePrefix, False)
        Return webComp
    End Function

    ''' <summary>
    ''' Creates the components needed to add the text to a html page.
    ''' </summary>
    ''' <param name="websiteType"></param>
    ''' <param name="boptsMask"></param>
    ''' <param name="cc">The coordinate convert object</param>
    ''' <param name="EditMode"></param>
    ''' <returns>Class containing components needed for webpage. Loaded with needed data.</returns>
    ''' <remarks></remarks>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, _
                                            ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents _
            Implements IWebsiteCreator.CreateWebsiteComponents
        ' The mask and EditMode are passed straight through. They control vertical alignment
        ' handling, the textarea styles and the HTML template.
        Dim webComp As New WebsiteComponents
        webComp.htmlText = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        webComp.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)

        webComp.JSComponents = New List(Of JSComponent)
        webComp.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        Return webComp
    End Function

    ''' <summary>
    ''' Create a string of generated styles for text block
    ''' </summary>
    ''' <param name="websiteType"></param>
    ''' <param name="boptsMask"></param>
    ''' <param name="cc">Conversion Ratios</param>
    ''' <param name="outputFilePrefix">prefix to prepend to generated files</param>
    ''' <param name="EditMode"></param>
    ''' <returns>String to add to style sheet</returns>
    ''' <remarks></remarks>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, _
                                     ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim BorderThickness As Integer
        Dim BorderSizePadding As New LayoutPadding(BorderSize)
        Dim ConvertedBorderPadding As LayoutPadding
        Dim sb As New System.Text.StringBuilder("")

        sb.AppendLine()

        ' first style block - background
        If IgnoreTextOpacity = False Then
            sb.AppendLine(String.Format("div#{0}1", WebSafeName(Me.Name)))
        Else
            sb.AppendLine(String.Format("div#{0}", WebSafeName(Me.Name)))
        End If
        sb.AppendLine("{")

        ' check for background image
        If BackgroundImage.FileName.Length <> 0 Then
            Dim Outputfn As String = outputFilePrefix & System.IO.Path.GetFileName(Me.BackgroundImage.FileName)
            sb.Append(MakeCSSBackgroundWithImageStyle(Outputfn, BackgroundColor, New LayoutPadding(0)))
        ElseIf (Me.GradientEnable = True) Then
            Dim gzGradient As LayoutGradient
            gzGradient = LayoutGradient.CreateLayoutGradient(Me.GradientFirstColor.ToSystemColor, Me.GradientLastColor.ToSystemColor, Me.GradientMode)
            sb.Append(MakeCSSBackgroundStyle(gzGradient))
        Else
            sb.Append(MakeCSSBackgroundStyle(BackgroundColor))
        End If

        ' The outer div carries no padding. Text padding is applied to the inner paragraph
        ' instead, so the box size stays equal to the zone size.
        sb.AppendLine(" padding: 0px;")
        sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
        sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        sb.AppendLine(" position: absolute;")
        ' Display table on the div, with table-cell on the paragraph below, is what lets
        ' vertical-align position the text inside the zone.
        sb.AppendLine(" display: table;")

        ' add border if any                 
        ConvertedBorderPadding = cc.ConvertPadding(BorderSizePadding)
        BorderThickness = ConvertedBorderPadding.All
        ' A border that converts to 0 writes only the plain converted size, with no border rule.
        Select Case BorderThickness
            Case 0
                sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
                sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
            ' Outside MP700, the border widths are subtracted from the converted size. CSS width
            ' and height exclude the border, so this keeps the outer box equal to the zone. For
            ' example, 400px wide with a 2px border on each side writes width 396px. MP700 keeps
            ' the full converted size.
            Case Else
                If websiteType = WebsiteCreator.WebSiteTypes.WEBSITE_MP700 Then
                    sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
                    sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
                Else
                    sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width) - (ConvertedBorderPadding.Left + ConvertedBorderPadding.Right)))
                    sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height) - (ConvertedBorderPadding.Top + ConvertedBorderPadding.Bottom)))
                End If
                ' When All reports -1, each side is written with its own converted width instead
                ' of one shorthand border.
                If BorderThickness = -1 Then
                    sb.AppendLine(String.Format(" border-left: {0}px solid {1};", ConvertedBorderPadding.Left, BackgroundColor.ToHTMLHex))
                    sb.AppendLine(String.Format(" border-right: {0}px solid {1};", ConvertedBorderPadding.Right, BackgroundColor.ToHTMLHex))
                    sb.AppendLine(String.Format(" border-top: {0}px solid {1};", ConvertedBorderPadding.Top, BackgroundColor.ToHTMLHex))
                    sb.AppendLine(String.Format(" border-bottom: {0}px solid {1};", ConvertedBorderPadding.Bottom, BackgroundColor.ToHTMLHex))
                Else
                    sb.AppendLine(String.Format(" border: {0}px solid {1};", BorderThickness, BackgroundColor.ToHTMLHex))
                End If
        End Select

        ' The radius is written only when it is nonzero, and it is converted with the X scale.
        If BorderRadius <> 0 Then sb.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
        ' Opacity is written only below 1.0. At the default of 1 the rule is left out entirely.
        If Opacity < 1.0 Then sb.AppendLine(String.Format(" opacity: {0};", Opacity.ToString(Globalization.CultureInfo.InvariantCulture)))
        sb.AppendLine("}")
        sb.AppendLine()

        ' second style block - only if ignore text opacity is set to false is the background transparent
        If IgnoreTextOpacity = False Then
            sb.AppendLine(String.Format("div#{0}", WebSafeName(Me.Name)))
            sb.AppendLine("{")
            sb.AppendLine(" padding: 0px;")
            sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
            sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width - 2 * BorderSize)))
            sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Me.Height - 2 * BorderSize)))
            sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(Me.TopY + BorderSize)))
            sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(Me.LeftX + BorderSize)))
            sb.AppendLine(String.Format(" position: absolute;"))
            sb.AppendLine(String.Format(" display: table;"))
            If TextOpacity < 1.0 Then sb.AppendLine(String.Format(" opacity: {0};", TextOpacity.ToString(Globalization.CultureInfo.InvariantCulture)))
            sb.AppendLine("}")
            sb.AppendLine()
        End If

        ' text div and p will contain text coordinates and properties
        sb.AppendLine(String.Format("div#{0} p", WebSafeName(Me.Name)))
        sb.AppendLine()
        sb.AppendLine("{")

        ' text padding 
        sb.Append(MakeCSSPaddingStyle(cc.ConvertPadding(TextPadding)))
        sb.AppendLine(" display: table-cell;")
        sb.AppendLine(String.Format(" text-align: {0};", TextProperties.AlignHoriz.ToString))

        ' if editing website must use line-height and margin values because vertical align does not translate
        ' to textbox verticalAlight property
        If (boptsMask And 2) <> 0 Then
            If TextProperties.AlignVert <> LayoutTextProperties.VerticalAlignments.top Then
                If TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.middle Then
                    sb.AppendLine(String.Format(" line-height: {0}px;", cc.ConvertHeight(Height - 2 * BorderSize)))
                ElseIf TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.bottom Then
                    sb.AppendLine(String.Format(" margin-top: {0}px;", cc.ConvertHeight(Height - 2 * BorderSize) - cc.ConvertHeight(TextProperties.FontSize)))
                End If
            End If
        Else
            sb.AppendLine(String.Format(" vertical-align: {0};", TextProperties.AlignVert.ToString))
        End If

        ' convert font family if needed
        If websiteType = WebsiteCreator.WebSiteTypes.WEBSITE_MP500 Then
            sb.AppendLine(String.Format(" font-family: {0};", MP500Website.ConvertFontFamily(TextProperties.FontFamily)))
        Else
            sb.AppendLine(String.Format(" font-family: {0};", TextProperties.FontFamily))
        End If

        sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(TextProperties.FontSize)))
        sb.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
        sb.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))
        sb.AppendLine("}")
        sb.AppendLine()

        ' generated styles for text block editing
        If EditMode = True Then
            ' text div and p will contain text coordinates and properties
            sb.AppendLine(String.Format("div#{0} textarea", WebSafeName(Me.Name)))
            sb.AppendLine()
            sb.AppendLine("{")

            ' text padding 
            sb.Append(MakeCSSPaddingStyle(cc.ConvertPadding(TextPadding)))
            sb.AppendLine(" display: table-cell;")
            sb.AppendLine(String.Format(" text-align: {0};", TextProperties.AlignHoriz.ToString))
            ' convert font family if needed
            If websiteType = WebsiteCreator.WebSiteTypes.WEBSITE_MP500 Then
                sb.AppendLine(String.Format(" font-family: {0};", MP500Website.ConvertFontFamily(TextProperties.FontFamily)))
            Else
                sb.AppendLine(String.Format(" font-family: {0};", TextProperties.FontFamily))
            End If

            sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(TextProperties.FontSize)))
            sb.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
            sb.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))
            sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width)))
            sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
            sb.AppendLine(String.Format(" background: {0};", "transparent"))
            ' The border shorthand that follows overrides border-style none, because later
            ' declarations win in CSS. The textarea therefore shows a 1px outline in the text
            ' colour.
            sb.AppendLine(String.Format(" border-style: {0};", "none"))
            sb.AppendLine(String.Format(" border: 1px solid {0};", ForegroundColor.ToHTMLHex))
            sb.AppendLine("}")
            sb.AppendLine()
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Generate HTML for text block
    ''' </summary>
    ''' <param name="websiteType"></param>
    ''' <param name="boptsMask"></param>
    ''' <param name="cc"></param>
    ''' <param name="outputFilePrefix"></param>
    ''' <param name="EditMode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GeneratedHTML(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, _
                                   ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim ResourceName As String = ""
        Dim FileContents As String = ""

        ' The template is picked from two flags: edit mode versus published, and split versus
        ' shared opacity. The with_opacity templates pair with the two-div CSS written when
        ' IgnoreTextOpacity is False.
        If EditMode Then
            ResourceName = "text_block_editable_html.txt"
            If (IgnoreTextOpacity = False) Then
                ResourceName = "text_block_with_opacity_editable_html.txt"
            End If
            FileContents = EmbeddedResource.GetFile(ResourceName, "")
            FileContents = FileContents.Replace("$WPC_NAME$", WebSafeName(Me.Name))

            ' the text goes in the tag, not as a value in the tag
            FileContents = FileContents.Replace("$TEXT$", Me.Text)

        Else
            ResourceName = "text_block_html.txt"
            If (IgnoreTextOpacity = False) Then
                ResourceName = "text_block_with_opacity_html.txt"
            End If

            FileContents = EmbeddedResource.GetFile(ResourceName, "")
            FileContents = FileContents.Replace("$WPC_NAME$", WebSafeName(Me.Name))

            ' the text goes in the tag, not as a value in the tag
            FileContents = FileContents.Replace("$TEXT$", Me.Text)
        End If
        Return FileContents
    End Function

    ''' <summary>
    ''' Add the layout zone to a graphics panel for web page or thumbnail display.
    ''' </summary>
    ''' <param name="gp"></param>
    ''' <param name="cc"></param>
    ''' <remarks></remarks>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        Dim x As Integer = cc.ConvertX(LeftX)
        Dim y As Integer = cc.ConvertY(TopY)
        Dim h As Integer = cc.ConvertHeight(Height)
        Dim w As Integer = cc.ConvertWidth(Width)
        Dim tp As LayoutPadding = cc.ConvertPadding(TextPadding)
        Dim borderSizeP As Integer = cc.ConvertWidth(BorderSize)
        Dim borderRad As Integer = cc.ConvertWidth(BorderRadius)

        ' The text padding grows by the border width on all four sides, so the preview text starts
        ' inside the border. One ConvertWidth value is used for every side.
        If (borderSizeP <> 0) Then
            tp.Left += borderSizeP
            tp.Top += borderSizeP
            tp.Right += borderSizeP
            tp.Bottom += borderSizeP
        End If

        ' add the background
        If BackgroundImage.FileName.Length <> 0 Then

            gp.AddImagePanelWithBorder(x, y, w, h, BackgroundImage, LayoutGraphicsPanel.imageResizeMode.width_and_height, LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor, borderRad, borderSizeP, Opacity)

        ElseIf (Me.GradientEnable = True) Then
            Dim gzGradient As LayoutGradient
            gzGradient = LayoutGradient.CreateLayoutGradient(Me.GradientFirstColor.ToSystemColor, Me.GradientLastColor.ToSystemColor, Me.GradientMode)
            gp.AddPanelWithBorder(x, y, w, h, BackgroundColor.ToSystemColor, borderRad, borderSizeP, Opacity, gzGradient)
        Else
            gp.AddPanelWithBorder(x, y, w, h, BackgroundColor.ToSystemColor, borderRad, borderSizeP, Opacity)

        End If

        ' With IgnoreTextOpacity set, the text fades with the zone's overall Opacity. Otherwise
        ' TextOpacity alone applies to it, matching the split divs in the generated CSS.
        If IgnoreTextOpacity = True Then
            gp.AddTextBlockWithOpacity(x, y, w, h, ForegroundColor, LayoutColor.TransparentColor(), Text, TextProperties.ConvertCoordinates(cc), tp, True, Opacity)
        Else
            gp.AddTextBlockWithOpacity(x, y, w, h, ForegroundColor, LayoutColor.TransparentColor(), Text, TextProperties.ConvertCoordinates(cc), tp, True, TextOpacity)
        End If


    End Sub

    ''' <summary>
    ''' Create a list of web files and their content (bitmap, file name, etc.) that need to be packaged.
    ''' </summary>
    ''' <param name="websiteType"></param>
    ''' <param name="boptsMask"></param>
    ''' <param name="cc">Conversion Ratios</param>
    ''' <param name="outputFilePrefix">prefix to prepend to generated files</param>
    ''' <param name="EditMode"></param>
    ''' <returns>List of files to add to web package.</returns>
    ''' <remarks></remarks>
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, _
                                           ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        Dim BorderSizePadding As New LayoutPadding(BorderSize)
        Dim WebFiles As New List(Of WebFile)
        If BackgroundImage.FileName.Length <> 0 Then

            ' The output name is the prefix plus the bare file name. GeneratedStyles builds the
            ' same name for the CSS background URL, so the two must stay in step or the page will
            ' point at a file that is not packaged.
            Dim Outputfn As String = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            Dim ImageWF As WebFile
            ' make copies of original images in media directory, resizing if needed
            ' all images are scaled based on the zones real width, height, and aspect ratio
            Dim Height As Integer
            Dim Width As Integer
            If (BorderSizePadding.All <> 0) Then
                Height = cc.ConvertHeight(Me.Height - (BorderSizePadding.Top + BorderSizePadding.Bottom))
                Width = cc.ConvertWidth(Me.Width - (BorderSizePadding.Left + BorderSizePadding.Right))
            Else
                Height = cc.ConvertHeight(Me.Height)
                Width = cc.ConvertWidth(Me.Width)
            End If
            ImageWF = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, Outputfn, Height, Width)
            WebFiles.Add(ImageWF)
        End If
        Return WebFiles
    End Function

#End Region

#Region "External Reference Methods"
    ''' <summary>
    ''' Gets a list of any file names used by this file 
    ''' The referenced must be present for this zone to display properly
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>If there are no references, an empty list is returned.</remarks>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim ret As New List(Of ExternalFileRef)

        ' An empty file name means there is no background image, and the returned list is empty.
        If (BackgroundImage.FileName.Length <> 0) Then
            Dim efr As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            ret.Add(efr)
        End If

        Return ret
    End Function


    ''' <summary>
    ''' Set up the file name of an external reference
    ''' </summary>
    ''' <param name="efr"></param>
    ''' <remarks></remarks>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' The name must match the "BackgroundImage" key written by GetExternalRefs. Any other name
        ' is ignored.
        If (efr.Name = "BackgroundImage") Then
            BackgroundImage.FileName = efr.FileName
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Creates the components needed to add the text to a html page.
    ''' </summary>
    ''' <param name="website">Website where the page containing the text will be added.</param>
    ''' <param name="cc">The coordinate convert object</param>
    ''' <param name="outputFilePrefix"></param>
    ''' <returns>Class containing components needed for webpage. Loaded with needed data.</returns>
    ''' <remarks></remarks>
    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        ' Same as the MP500 overload, except that MP700 keeps the full zone size when a border is
        ' present, and the font family is not converted.
        Dim webComp As New MP700Website.WebsiteComponents
        webComp.htmlText = GeneratedHTML(WebsiteCreator.WebSiteTypes.WEBSITE_MP700, 0, cc, outputFilePrefix, False)
        webComp.styles = GeneratedStyles(WebsiteCreator.WebSiteTypes.WEBSITE_MP700, 0, cc, outputFilePrefix, False)

        webComp.JSComponents = New List(Of JSComponent)
        webComp.AdditionalFiles = GetAdditionalFileList(WebsiteCreator.WebSiteTypes.WEBSITE_MP700, 0, cc, outputFilePrefix, False)
        Return webComp
    End Function

    ''' <summary>
    ''' The padding, background image padding and text properties are replaced by their converted
    ''' copies. Later conversions therefore start from the adjusted values, not the ones originally
    ''' stored.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        Me.TextPadding = Me.TextPadding.ConvertCoordinates(cc)
        Me.BackgroundImagePadding = Me.BackgroundImagePadding.ConvertCoordinates(cc)
        Me.TextProperties = Me.TextProperties.ConvertCoordinates(cc)
    End Sub

#Region "Extended Property Methods"
    ''' <summary>
    ''' Returns true because this layout zone can use the extended properties.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function SupportsExtendedProperties() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Set an extended property.
    ''' </summary>
    ''' <param name="name">Name of the property to set.</param>
    ''' <param name="value">Value to set the property to.</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetExtendedProperty(ByVal name As String, ByVal value As Object)
        GetOrSetExtendedProperty(name, value)
    End Sub

    ''' <summary>Gets the properties description - name, category, type, description, etc.
    ''' </summary>
    ''' <returns>List of properties specific to this layout zone type.</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetExtendedPropertyDescriptors() As System.Collections.Generic.List(Of LayoutZoneProperty)
        Return PropList
    End Function

    ''' <summary>
    ''' Get a list of the extended properties name and value.
    ''' </summary>
    ''' <returns>Dictionary of items containing all the property names and values.</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetExtendedPropertyValues() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)
        Dim value As Object

        ' Only properties with a non-Nothing value are returned, keyed by their descriptor name.
        For Each prop As LayoutZoneProperty In PropList
            value = GetExtendedPropertyValue(prop.Name)
            If IsNothing(value) = False Then
                ret.Add(prop.Name, value)
            End If
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Gets the value of the specified extended property.
    ''' </summary>
    ''' <param name="name">The name of the property to get the value of.</param>
    ''' <returns>Value of the property. Can be either simple type or a object class.</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetExtendedPropertyValue(ByVal name As String) As Object
        Return GetOrSetExtendedProperty(name)
    End Function
#End Region

    ''' <summary>
    ''' The input tag name is "i" followed by the web-safe zone name.
    ''' </summary>
    Public Shared Function GetInputTagName(ByVal NameOfZone As String) As String
        Dim tagName As String
        tagName = WebsiteUtil.WebSafeName(NameOfZone)
        Return String.Format("i{0}", tagName)
    End Function


    ''' <summary>
    ''' Passing Nothing only reads the property, so nothing can be cleared to Nothing by name. A
    ''' boxed False or 0 is not Nothing, so those values are still set. An unknown name returns
    ''' Nothing and changes nothing. A value that cannot be converted to the property's type makes
    ''' CType throw.
    ''' </summary>
    Private Function GetOrSetExtendedProperty(ByVal name As String, Optional ByVal value As Object = Nothing) As Object
        Dim ret As Object = Nothing
        Dim set_value As Boolean = False
        If IsNothing(value) = False Then
            set_value = True
        End If

        Select Case name
            Case "Text"
                If set_value Then Text = CType(value, String)
                ret = Text
            Case "Text Padding"
                If set_value Then TextPadding = CType(value, LayoutPadding)
                ret = TextPadding
            Case "Background Image"
                If set_value Then BackgroundImage = CType(value, LayoutImage)
                ret = BackgroundImage
            ' This name has a Case but no descriptor in PropList. It can be set and read by name,
            ' but GetExtendedPropertyValues never lists it.
            Case "Background Image Padding"
                If set_value Then BackgroundImagePadding = CType(value, LayoutPadding)
                ret = BackgroundImagePadding
            Case "Font Family"
                If set_value Then TextProperties.FontFamily = CType(value, String)
                ret = TextProperties.FontFamily
            Case "Font Size"
                If set_value Then TextProperties.FontSize = CType(value, Integer)
                ret = TextProperties.FontSize
            Case "Font Style"
                If set_value Then TextProperties.FontStyle = CType(value, String)
                ret = TextProperties.FontStyle
            Case "Font Weight"
                If set_value Then TextProperties.FontWeight = CType(value, String)
                ret = TextProperties.FontWeight
            Case "Horizontal Alignment"
                If set_value Then TextProperties.AlignHoriz = CType(value, LayoutTextProperties.HorizontalAlignments)
                ret = TextProperties.AlignHoriz
            Case "Vertical Alignment"
                If set_value Then TextProperties.AlignVert = CType(value, LayoutTextProperties.VerticalAlignments)
                ret = TextProperties.AlignVert
            Case "Background Color"
                If set_value Then BackgroundColor = CType(value, LayoutColor)
                ret = BackgroundColor
            Case "Text Color"
                If set_value Then ForegroundColor = CType(value, LayoutColor)
                ret = ForegroundColor
            Case "Border Radius"
                If set_value Then BorderRadius = CType(value, Integer)
                ret = BorderRadius
            Case "Opacity"
                If set_value Then Opacity = CType(value, Double)
                ret = Opacity
            Case "Border Size"
                If set_value Then BorderSize = CType(value, Integer)
                ret = BorderSize
            Case "Text Opacity"
                If set_value Then TextOpacity = CType(value, Double)
                ret = TextOpacity
            Case "Ignore Text Opacity"
                If set_value Then IgnoreTextOpacity = CType(value, Boolean)
                ret = IgnoreTextOpacity
            Case "Video Overlay"
                If set_value Then VideoOverlay = CType(value, Boolean)
                ret = VideoOverlay
            Case "Gradient First Color"
                If set_value Then GradientFirstColor = CType(value, LayoutColor)
                ret = GradientFirstColor
            Case "Gradient Last Color"
                If set_value Then GradientLastColor = CType(value, LayoutColor)
                ret = GradientLastColor
            Case "Gradient Enabled"
                If set_value Then GradientEnable = CType(value, Boolean)
                ret = GradientEnable
            Case "Gradient Mode"
                If set_value Then GradientMode = CType(value, LayoutGradient.LayoutGradientMode)
                ret = GradientMode
        End Select

        Return ret
    End Function


End Class
