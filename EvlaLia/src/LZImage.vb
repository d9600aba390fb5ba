' Represents a layout zone that shows an image file, or a plain coloured panel when no file is
' set. It draws itself on a graphics panel for preview, and it builds HTML, CSS and a list of
' files to copy for website output. The three website interfaces share the same private generators
' and differ only in the site type they pass down. Its settings are also read and written by
' display name through the extended-property methods, which share the descriptor list built in the
' constructor.
Imports System.Text
Public Class LZImage
    Inherits LayoutZone
    Implements IMP500Website
    Implements IExternalReferences
    Implements IMP700Website
    Implements IWebsiteCreator
    ''' <summary>
    ''' An empty filename means no image, and every output path tests filename.Length before
    ''' touching the file.
    ''' </summary>
    Public ImageFile As New LayoutImage
    Public ImagePadding As New LayoutPadding(0)
    ''' <summary>
    ''' When true, the image is stretched to the zone and a resized copy is exported. When false, it
    ''' is drawn at its own pixel size and copied unchanged.
    ''' </summary>
    Public ResizeToFit As Boolean = True
    Public MaintainAspectRatio As Boolean = True
    Public BorderRadius As Integer = 0
    ''' <summary>
    ''' Values below 1 add a CSS opacity rule, and 1 leaves it out.
    ''' </summary>
    Public Opacity As Double = 1
    Public BorderSize As Integer = 0
    ''' <summary>
    ''' Descriptors for the property editor. Its names also decide which properties
    ''' GetExtendedPropertyValues reports.
    ''' </summary>
    Private PropList As New List(Of LayoutZoneProperty)
    Public Sub New()
        MyBase.New()
        '
        'create the property list
        '
        PropList.Add(New LayoutZoneProperty("Background Color", "Background Options", GetType(LayoutColor), BackgroundColor, "Background color."))
        PropList.Add(New LayoutZoneProperty("Image", "Image", GetType(LayoutImage), ImageFile, "Image file name."))
        PropList.Add(New LayoutZoneProperty("Auto Resize", "Image", GetType(Boolean), ResizeToFit, "True to resize the image to fit zone."))
        PropList.Add(New LayoutZoneProperty("Border Radius", "Style Options", GetType(Integer), BorderRadius, "Radius of corners in pixels. (round corners) "))
        PropList.Add(New LayoutZoneProperty("Opacity", "Style Options", GetType(Double), Opacity, "How much the background shows through the zone. (0.0=transparent to 1.0=fully opaque)"))
        PropList.Add(New LayoutZoneProperty("Border Size", "Style Options", GetType(Integer), BorderSize, "Border size in pixels."))
        PropList.Add(New LayoutZoneProperty("Video Overlay", "Overlay Options", GetType(Boolean), VideoOverlay, "Set true if this zone is to be shown on top of the video zone."))
    End Sub
    ''' <summary>
    ''' Builds one CSS rule for div#&lt;web-safe name&gt;, the same id the HTML template receives,
    ''' so the rule applies to that panel. wsType changes only how width and height treat the
    ''' border.
    ''' </summary>
    Private Function GeneratedStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal wsType As WebsiteCreator.WebSiteTypes) As String
        Dim sb As New stringBuilder("")
        Dim bsize As Integer
        Dim mpBorder As LayoutPadding
        Dim mpBorderSafe As LayoutPadding
        '
        mpBorder = New LayoutPadding(BorderSize)
        '
        sb.AppendLine()
        sb.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(name)))
        sb.AppendLine("{")
        ' A non-zero Length converts to True, so any file name selects the image background.
        If ImageFile.filename.Length Then
            ' The CSS points at prefix plus bare file name, the same target name
            ' GetAdditionalFileList gives the exported copy, so the reference resolves.
            Dim imgFile As String = outputFilePrefix & System.IO.Path.GetFileName(ImageFile.filename)
            sb.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(imgFile, BackgroundColor, New LayoutPadding(0)))
        Else
            sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
        End If
        sb.AppendLine(" padding: 0px;")

        sb.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
        sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        sb.AppendLine(" position: absolute;")
        sb.AppendLine(" display: table;")
        '
        'handle boxmodel properly, override the browser
        '
        mpBorderSafe = cc.ConvertPadding(mpBorder)
        ' An All of -1 is handled as sides that differ and is written per side below. Zero means
        ' no border.
        bsize = mpBorderSafe.All
        If bsize = 0 Then
            sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
            sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        Else
            ' MP700 keeps the full zone size. Other types subtract the border so that content plus
            ' border fills the zone under the content-box model. Example: converted width 200 with
            ' a 5px border on each side gives width 190, which plus 10 of border makes 200.
            If wsType = WebsiteCreator.WebSiteTypes.WEBSITE_MP700 Then
                sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
                sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
            Else
                sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width) - (mpBorderSafe.Left + mpBorderSafe.Right)))
                sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height) - (mpBorderSafe.Top + mpBorderSafe.Bottom)))
            End If

            If bsize = -1 Then
                ' The border uses the background colour, so it looks like part of the zone fill
                ' rather than a separate frame.
                sb.AppendLine(String.Format(" border-left: {0}px solid {1};", mpBorderSafe.Left, BackgroundColor.ToHTMLHex))
                sb.AppendLine(String.Format(" border-right: {0}px solid {1};", mpBorderSafe.Right, BackgroundColor.ToHTMLHex))
                sb.AppendLine(String.Format(" border-top: {0}px solid {1};", mpBorderSafe.Top, BackgroundColor.ToHTMLHex))
                sb.AppendLine(String.Format(" border-bottom: {0}px solid {1};", mpBorderSafe.Bottom, BackgroundColor.ToHTMLHex))
            Else
                sb.AppendLine(String.Format(" border: {0}px solid {1};", bsize, BackgroundColor.ToHTMLHex))
            End If
        End If
        ' Any non-zero radius is emitted. It is scaled with ConvertX, so only the horizontal scale
        ' applies.
        If BorderRadius Then sb.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
        ' Invariant culture keeps the decimal point as "." (0.5, not 0,5), which CSS requires.
        If Opacity < 1 Then sb.AppendLine(String.Format(" opacity: {0};", Opacity.ToString(Globalization.CultureInfo.InvariantCulture)))
        sb.AppendLine("}")
        sb.AppendLine()
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Loads the panel template and fills in the zone's web-safe name. The image itself comes from
    ''' the CSS background, not from this markup.
    ''' </summary>
    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String)
        Dim tdiv As String
        tdiv = EmbeddedResource.GetFile("panel_html.txt", "")
        tdiv = tdiv.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(name))
        Return tdiv
    End Function
    ''' <summary>
    ''' Draws the preview: converts position, size, border and radius to screen units, then adds an
    ''' image panel or a plain panel.
    ''' </summary>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        '
        'map the object coords to the screen coords (scale, offset, rotate)
        '
        Dim x As Integer = cc.ConvertX(LeftX)
        Dim y As Integer = cc.ConvertY(TopY)
        Dim h As Integer = cc.ConvertHeight(Height)
        Dim w As Integer = cc.ConvertWidth(Width)
        Dim bw As Integer = cc.ConvertWidth(BorderSize)
        Dim r As Integer = cc.ConvertWidth(BorderRadius)
        '
        If ImageFile.filename.Length Then
            If ResizeToFit Then
                gp.AddImagePanelWithBorder(x, y, w, h, ImageFile, LayoutGraphicsPanel.imageResizeMode.width_and_height, LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor, r, bw, Opacity)
            Else
                ' Reads the bitmap only to get its pixel size, then converts that size from a
                ' fixed 1024x768 reference to the current size so the natural image scales with
                ' the preview. Any failure, such as a missing or unreadable file, is swallowed and
                ' nothing is drawn for this zone.
                Try
                    Dim scz As LayoutSize
                    Using img As New System.Drawing.Bitmap(ImageFile.filename)
                    scz = New LayoutSize(1024, 768)
                    Dim cc2 As New CoordConvert(scz, cc.NewSize)
                    h = cc2.ConvertHeight(img.Height)
                    w = cc2.ConvertWidth(img.Width)
                    End Using
                    gp.AddImagePanelWithBorder(x, y, w, h, ImageFile, LayoutGraphicsPanel.imageResizeMode.width_and_height, LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor, r, bw, Opacity)
                Catch ex As Exception
                End Try
            End If
        Else
            ' With no image, the same colour, radius, border and opacity are drawn as a plain
            ' panel.
            gp.AddPanelWithBorder(x, y, w, h, BackgroundColor.ToSystemColor, r, bw, Opacity)
        End If
    End Sub
    Public Function GetWebsiteComponents(website As MP500Website, cc As CoordConvert, outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
        Dim W As New MP500Website.WebsiteComponents
        W.htmlText = GeneratedHTML(cc, outputFilePrefix)
        ' Passing -1 never matches WEBSITE_MP700, so MP500 output always takes the
        ' border-subtracting size branch.
        W.styles = GeneratedStyles(cc, outputFilePrefix, -1)
        W.JSComponents = New List(Of JSComponent)
        W.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
        Return W
    End Function
    '
    Private Function GetAdditionalFileList(cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
        ' Returns the image to export, or an empty list when there is no image. The target name
        ' matches the one used in GeneratedStyles.
        Dim fileList As New List(Of WebFile)
        Dim mp_nobdr As New LayoutPadding(BorderSize)
        '
        If ImageFile.filename.Length Then
            If ResizeToFit Then
                'get the image dimensions
                Dim ncheight As Integer
                Dim ncwidth As Integer
                ' Any non-zero border, including -1, is subtracted in layout units before
                ' conversion, so the resized image fits inside the border.
                If mp_nobdr.All Then
                    ncheight = cc.ConvertHeight(Height - (mp_nobdr.Top + mp_nobdr.Bottom))
                    ncwidth = cc.ConvertWidth(Width - (mp_nobdr.Left + mp_nobdr.Right))
                Else
                    ncheight = cc.ConvertHeight(Height)
                    ncwidth = cc.ConvertWidth(Width)
                End If
                Dim imgFile As String = outputFilePrefix & System.IO.Path.GetFileName(ImageFile.filename)
                ' Height is passed before width here.
                Dim wf As WebFile = WebFile.CreateResizableImageWebFile(ImageFile.filename, imgFile, ncheight, ncwidth)
                fileList.Add(wf)
            Else
                'add the file
                Dim imgFile As String = outputFilePrefix & System.IO.Path.GetFileName(ImageFile.filename)
                Dim wf As WebFile = WebFile.CreateWebFile(ImageFile.filename, imgFile)
                fileList.Add(wf)
            End If
        End If
        Return fileList
    End Function
    ''' <summary>
    ''' Reports the image path under the key "ImageFile", the same key SetExternalRef matches, so a
    ''' caller can relocate the file and write the new path back. The list is empty when there is no
    ''' image.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim efrList As New List(Of ExternalFileRef)
        If ImageFile.filename.Length Then
            Dim ref As New ExternalFileRef("ImageFile", ImageFile.filename)
            efrList.Add(ref)
        End If
        Return efrList
    End Function

    Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If efr.Name = "ImageFile" Then
            ' Only the filename is replaced. The rest of the existing LayoutImage object is kept,
            ' and names other than "ImageFile" are ignored.
            ImageFile.filename = efr.FileName
        End If
    End Sub

    Public Function GetWebsiteComponents1(website As MP700Website, cc As CoordConvert, outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        Dim W As New MP700Website.WebsiteComponents
        W.htmlText = GeneratedHTML(cc, outputFilePrefix)
        ' Same output as the MP500 version, except the MP700 type keeps full width and height when
        ' there is a border.
        W.styles = GeneratedStyles(cc, outputFilePrefix, WebsiteCreator.WebSiteTypes.WEBSITE_MP700)
        W.JSComponents = New List(Of JSComponent)
        W.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
        Return W

    End Function
    '
    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        ' The base zone converts its own coordinates first. The padding is then converted with the
        ' same converter so it stays in the same units.
        MyBase.AdjustCoordinates(cc)
        ImagePadding = ImagePadding.ConvertCoordinates(cc)
    End Sub
    Public Overrides Function SupportsExtendedProperties() As Boolean
        Return True
    End Function
    '
    Public Overrides Sub SetExtendedProperty(name As String, value As Object)
        ' Unknown names fall through and change nothing. CType, CBool, CInt and CDbl throw if the
        ' value cannot be converted to the field's type.
        Select Case name
            Case "Background Color"
                BackgroundColor = CType(value, LayoutColor)
            Case "Image"
                ImageFile = CType(value, LayoutImage)
            Case "Auto Resize"
                ResizeToFit = CBool(value)
            Case "Image Padding"
                ImagePadding = CType(value, LayoutPadding)
            Case "Border Radius"
                BorderRadius = CInt(value)
            Case "Opacity"
                Opacity = CDbl(value)
            Case "Border Size"
                BorderSize = CInt(value)
            Case "Video Overlay"
                VideoOverlay = CBool(value)
        End Select
    End Sub
    Public Overrides Function GetExtendedPropertyDescriptors() As System.Collections.Generic.List(Of LayoutZoneProperty)
        Return propList
    End Function
    Public Overrides Function GetExtendedPropertyValues() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim objValues As New Dictionary(Of String, Object)
        Dim objName As String
        Dim objValue As Object
        '
        For Each prop As LayoutZoneProperty In PropList
            objName = prop.Name
            objValue = GetExtendedPropertyValue(objName)
            If IsNothing(objValue) = False Then
                objValues.Add(objName, objValue)
            End If
        Next
        Return objValues
    End Function
    Public Overrides Function GetExtendedPropertyValue(name As String) As Object
        Dim obj As Object = Nothing
        ' Unknown names return Nothing, which GetExtendedPropertyValues treats as "skip".
        Select Case name
            Case "Background Color"
                obj = BackgroundColor
            Case "Image"
                obj = ImageFile
            Case "Auto Resize"
                obj = ResizeToFit
            Case "Image Padding"
                obj = ImagePadding
            Case "Border Radius"
                obj = BorderRadius
            Case "Opacity"
                obj = Opacity
            Case "Border Size"
                obj = BorderSize
            Case "Video Overlay"
                obj = VideoOverlay
        End Select
        Return obj
    End Function

    Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements EvlaLia.IWebsiteCreator.CreateWebsiteComponents
        Dim Wsite As New WebsiteComponents
        Wsite.htmlText = GeneratedHTML(cc, outputFilePrefix)
        ' The caller's website type goes straight through, so the size rule depends on whether it
        ' is WEBSITE_MP700.
        Wsite.styles = GeneratedStyles(cc, outputFilePrefix, websiteType)
        Wsite.JSComponents = New List(Of JSComponent)
        Wsite.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
        Return Wsite
    End Function
End Class
