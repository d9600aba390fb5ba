Imports System.Drawing

''' <summary>Clock to show current time.</summary>
'''
Public Class LZClock
    Inherits LayoutZone
    Implements IMP500Website, IExternalReferences, IMP700Website, IWebsiteCreator

#Region "Variables"
    ' Default values for text properties:
    '    sans-serif, 20, normal, normal, center, middle

    ''' <summary>Padding around text.</summary>
    Public TextPadding As LayoutPadding = New LayoutPadding(0, 0, 0, 0)
    ''' <summary>Text properties.</summary>
    Public TextProperties As LayoutTextProperties = New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.center, LayoutTextProperties.VerticalAlignments.middle)
    ''' <summary>Optional background image.</summary>
    Public BackgroundImage As LayoutImage = New LayoutImage
    ''' <summary>Radius of corner.</summary>
    Public BorderRadius As Integer = 0
    ''' <summary>Zone opacity: 0.0 is fully transparent, 1.0 is fully opaque.</summary>
    Public Opacity As Double = 1.0
    ''' <summary>Size of border.</summary>
    Public BorderSize As Integer = 0

    ''' <summary>First color of gradient</summary>
    Public GradientFirstColor As LayoutColor = New LayoutColor(Color.Black)
    ''' <summary>Last color of gradient</summary>
    Public GradientLastColor As LayoutColor = New LayoutColor(Color.White)
    ''' <summary>Gradient fill orientation.</summary>
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    ''' <summary>Set true if gradient fill is to be used.</summary>
    Public GradientEnable As Boolean = False

    ''' <summary>List of properties the calling application can display and use in a custom fashion.</summary>
    Private PropList As List(Of LayoutZoneProperty)

#End Region


    ''' <summary>
    ''' Builds the extended property list once per instance. Every name here must also appear as
    ''' a Case in SetExtendedProperty and GetExtendedPropertyValue, or that property can't be
    ''' set or read. Value-type defaults such as Border Radius and Opacity are stored as boxed
    ''' copies, so current values must be read through GetExtendedPropertyValue, not from this
    ''' list.
    ''' </summary>
    Public Sub New()
        PropList = New List(Of LayoutZoneProperty)
        ' List order is the order GetExtendedPropertyValues walks. A duplicate name would make
        ' its Dictionary.Add throw ArgumentException.
        PropList.Add(New LayoutZoneProperty("Background Image", "Background Options", GetType(LayoutImage), Me.BackgroundImage, "Optional background image."))
        PropList.Add(New LayoutZoneProperty("Text Padding", "Text Properties", GetType(LayoutPadding), Me.TextPadding, "Padding around text."))
        PropList.Add(New LayoutZoneProperty("Font Family", "Text Properties", GetType(String), Me.TextProperties.FontFamily, "Font to use for text."))
        PropList.Add(New LayoutZoneProperty("Font Size", "Text Properties", GetType(Integer), Me.TextProperties.FontSize, "Size of text."))
        PropList.Add(New LayoutZoneProperty("Font Style", "Text Properties", GetType(String), Me.TextProperties.FontStyle, "Font style either Normal or Italic."))
        PropList.Add(New LayoutZoneProperty("Font Weight", "Text Properties", GetType(String), Me.TextProperties.FontWeight, "Font weight either Normal or Bold."))
        PropList.Add(New LayoutZoneProperty("Horizontal Alignment", "Text Properties", GetType(LayoutTextProperties.HorizontalAlignments), Me.TextProperties.AlignHoriz, "Horizontal text alignment either Center, Left, or Right."))
        PropList.Add(New LayoutZoneProperty("Vertical Alignment", "Text Properties", GetType(LayoutTextProperties.VerticalAlignments), Me.TextProperties.AlignVert, "Vertical text alignment either Middle, Top, or Bottom."))
        PropList.Add(New LayoutZoneProperty("Background Color", "Background Options", GetType(LayoutColor), Me.BackgroundColor, "Background color."))
        PropList.Add(New LayoutZoneProperty("Text Color", "Text Properties", GetType(LayoutColor), Me.ForegroundColor, "Text color."))
        PropList.Add(New LayoutZoneProperty("Border Radius", "Style Options", GetType(Integer), Me.BorderRadius, "Radius of corners in pixels. (round corners) "))
        PropList.Add(New LayoutZoneProperty("Opacity", "Style Options", GetType(Double), Me.Opacity, "How much the background shows through the zone. (0.0=transparent to 1.0=fully opaque)"))
        PropList.Add(New LayoutZoneProperty("Border Size", "Style Options", GetType(Integer), Me.BorderSize, "Border size in pixels."))
        PropList.Add(New LayoutZoneProperty("Video Overlay", "Overlay Options", GetType(Boolean), Me.VideoOverlay, "Set true if this zone is to be shown on top of the video zone."))
        PropList.Add(New LayoutZoneProperty("Gradient First Color", "Background Options", GetType(LayoutColor), Me.GradientFirstColor, "Top color for vertical gradient, Left color for horizontal gradient."))
        PropList.Add(New LayoutZoneProperty("Gradient Last Color", "Background Options", GetType(LayoutColor), Me.GradientLastColor, "Bottom color for vertical gradient, Right color for horizontal gradient."))
        PropList.Add(New LayoutZoneProperty("Gradient Enabled", "Background Options", GetType(Boolean), Me.GradientEnable, "Set true if gradient is to be applied to background."))
        PropList.Add(New LayoutZoneProperty("Gradient Mode", "Background Options", GetType(LayoutGradient.LayoutGradientMode), Me.GradientMode, "Options for displaying the gradient."))
    End Sub

    ''' <summary>
    ''' Returns the scripts that keep the clock current: a repeating timer and the clock
    ''' function from the embedded template, plus a start-up call on MP700 pages.
    ''' </summary>
    Private Function GetJSComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes) As List(Of JSComponent)
        Dim jscText As String
        ' create the timer that will call the handler function
        ' Also create the function that will be called by the timer
        Dim websafeZoneName As String = WebsiteUtil.WebSafeName(Me.Name)

        Dim jscList As New List(Of JSComponent)

        Dim jsct As New JSCTimer
        jsct.HandlerName = "clock_" & websafeZoneName
        ' TimerMS is in milliseconds: 30210 ms is about 30.2 seconds between ticks.
        jsct.TimerMS = 30210
        jscList.Add(jsct)

        Dim jscsv As New JSCSharedVars
        ' nothing is put in here, it is used to initialize shared variables

        Dim jscf As New JSCFunctions
        ' create the function that will be called by the timer
        Dim errorMessage As String = ""
        ' The template is read fresh on every call and shared by all clock zones; the
        ' zone-specific parts come only from the placeholder substitution below.
        jscText = EmbeddedResource.GetFile("clock_js.txt", errorMessage)
        ' replace place holders with specific values
        jscText = jscText.Replace("$WPC_NAME$", websafeZoneName)
        jscf.AppendCode(jscText)
        jscList.Add(jscf)

        ' Only MP700 pages get an explicit first call after load. Other website types rely on
        ' the timer component alone.
        If websiteType = WebsiteCreator.WebSiteTypes.WEBSITE_MP700 Then
            ' start the timer loop after the page load
            Dim jsci As New JSCInitCode
            Dim initCode As String = ""
            ' This must produce the same name as websafeZoneName so the call reaches the
            ' function defined from the template.
            initCode &= " clock_" & WebsiteUtil.WebSafeName(Me.Name) & "();" & vbCrLf
            jsci.SetCode(initCode)
            jscList.Add(jsci)
        End If


        Return jscList
    End Function

    ''' <summary>Add zone image to layout graphics panel</summary>
    ''' <param name="gp">Layout graphics panel where image is to be placed.</param>
    ''' <param name="cc">Coordinate converter for stretching zone to match
    ''' supplied graphics panel dimensions</param>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        ' create a text witht the appropriate properties
        ' use it to display the text
        Dim lz As New LZText
        lz.BackgroundColor = Me.BackgroundColor
        lz.BackgroundImage = Me.BackgroundImage
        lz.ForegroundColor = Me.ForegroundColor
        lz.TopY = Me.TopY
        lz.LeftX = Me.LeftX
        lz.Height = Me.Height
        lz.Width = Me.Width
        lz.Name = Me.Name
        ' Fixed sample text in the same three-line layout as the live clock (weekday, date,
        ' time), so the editor shows realistic size and wrapping without depending on the
        ' current time.
        lz.Text = "Wednesday" & vbNewLine & "31 Jan 2010" & vbNewLine & "10:00 AM"
        lz.TextProperties = Me.TextProperties
        lz.TextPadding = Me.TextPadding
        lz.BorderSize = Me.BorderSize
        lz.Opacity = Me.Opacity
        lz.BorderRadius = Me.BorderRadius
        lz.GradientEnable = Me.GradientEnable
        lz.GradientFirstColor = Me.GradientFirstColor
        lz.GradientLastColor = Me.GradientLastColor
        lz.GradientMode = Me.GradientMode
        lz.AddToGraphicsPanel(gp, cc)
    End Sub

    ''' <summary>Creates JavaScript code for MP500 websites</summary>
    Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
        ' create a text with the appropriate properties
        ' get the javascript commands for writing the text is returned
        Dim lz As New LZText
        lz.BackgroundColor = Me.BackgroundColor
        lz.BackgroundImage = Me.BackgroundImage
        lz.ForegroundColor = Me.ForegroundColor
        lz.Height = Me.Height
        lz.LeftX = Me.LeftX
        lz.Name = Me.Name
        ' the text within the clock might change, so leave it blank
        lz.Text = ""
        lz.TextProperties = Me.TextProperties
        lz.TextPadding = Me.TextPadding
        lz.TopY = Me.TopY
        lz.Width = Me.Width
        lz.BorderSize = Me.BorderSize
        lz.Opacity = Me.Opacity
        lz.BorderRadius = Me.BorderRadius
        ' Text is left blank because the script fills it in at run time.
        Dim wc As MP500Website.WebsiteComponents = lz.GetWebsiteComponents(website, cc, outputFilePrefix)
        ' This overwrites, not appends to, whatever script components LZText returned.
        wc.JSComponents = GetJSComponents(WebsiteCreator.WebSiteTypes.WEBSITE_MP500)

        Return wc
    End Function

    ''' <summary>Get all external file references.</summary>
    ''' <returns>List of external file references.</returns>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim b As New List(Of ExternalFileRef)
        If Me.BackgroundImage.FileName.Length <> 0 Then
            Dim efr As New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            b.Add(efr)
        End If
        Return b
    End Function

    ''' <summary>Given a name and value for an external file reference, assign the filename to the appropriate variable within layout zone.</summary>
    ''' <param name="efr">Name of external file reference and it's value.</param>
    ''' <remarks></remarks>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If efr.Name = "BackgroundImage" Then
            Me.BackgroundImage.FileName = efr.FileName
        End If
    End Sub

    ''' <summary>Creates JavaScript code for MP700 websites</summary>
    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        ' create a text with the appropriate properties
        ' get the javascript commands for writing the text is returned
        Dim lz As New LZText
        lz.BackgroundColor = Me.BackgroundColor
        lz.BackgroundImage = Me.BackgroundImage
        lz.ForegroundColor = Me.ForegroundColor
        lz.Height = Me.Height
        lz.LeftX = Me.LeftX
        lz.Name = Me.Name
        ' the text within the clock might change, so leave it blank
        lz.Text = ""
        lz.TextProperties = Me.TextProperties
        lz.TextPadding = Me.TextPadding
        lz.TopY = Me.TopY
        lz.Width = Me.Width
        lz.BorderSize = Me.BorderSize
        lz.Opacity = Me.Opacity
        lz.BorderRadius = Me.BorderRadius
        lz.GradientEnable = Me.GradientEnable
        lz.GradientFirstColor = Me.GradientFirstColor
        lz.GradientLastColor = Me.GradientLastColor
        lz.GradientMode = Me.GradientMode
        Dim wc As MP700Website.WebsiteComponents = lz.GetWebsiteComponents(website, cc, outputFilePrefix)
        wc.JSComponents = GetJSComponents(WebsiteCreator.WebSiteTypes.WEBSITE_MP700)
        Return wc
    End Function

    ''' <summary>
    ''' Adjust the coordinates of the zone, and the variables contained in the zone.
    ''' </summary>
    ''' <param name="cc">Coordinate conversion object that dictates how the coordinates
    ''' are adjusted.</param>
    ''' <remarks></remarks>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        ' The base call adjusts the zone's own position and size. Padding and text properties
        ' are converted with the same cc and assigned back, because ConvertCoordinates returns
        ' the converted value.
        MyBase.AdjustCoordinates(cc)
        Me.TextPadding = Me.TextPadding.ConvertCoordinates(cc)
        Me.TextProperties = Me.TextProperties.ConvertCoordinates(cc)
    End Sub

    ''' <summary>Override so that extended properties can be used.</summary>
    Public Overrides Function SupportsExtendedProperties() As Boolean
        ' Returning True tells callers to use PropList and the extended property methods below
        ' for this zone.
        Return True
    End Function

    ''' <summary>Set a layout zone property.</summary>
    ''' <param name="name">Name of property to set.</param>
    ''' <param name="value">Value to set property to.</param>
    Public Overrides Sub SetExtendedProperty(ByVal name As String, ByVal value As Object)
        ' value arrives as Object and is converted on assignment. A value of an unsuitable
        ' type throws InvalidCastException. Unknown names are ignored without error.
        Select Case name
            Case "Text Padding"
                TextPadding = value
            Case "Background Image"
                BackgroundImage = value
            Case "Font Family"
                ' Font settings change fields inside the existing TextProperties; that object
                ' itself is not replaced.
                TextProperties.FontFamily = value
            Case "Font Size"
                TextProperties.FontSize = value
            Case "Font Style"
                TextProperties.FontStyle = value
            Case "Font Weight"
                TextProperties.FontWeight = value
            Case "Horizontal Alignment"
                TextProperties.AlignHoriz = value
            Case "Vertical Alignment"
                TextProperties.AlignVert = value
            Case "Background Color"
                BackgroundColor = value
            Case "Text Color"
                ForegroundColor = value
            Case "Border Radius"
                BorderRadius = value
            Case "Opacity"
                Opacity = value
            Case "Border Size"
                BorderSize = value
            Case "Video Overlay"
                VideoOverlay = value
            Case "Gradient First Color"
                GradientFirstColor = value
            Case "Gradient Last Color"
                GradientLastColor = value
            Case "Gradient Enabled"
                GradientEnable = value
            Case "Gradient Mode"
                GradientMode = value
        End Select
    End Sub

    ''' <summary>Get a list of property descriptors the calling application can display and use in a custom fashion.</summary>
    ''' <returns>Enumeration of property descriptors.</returns>
    Public Overrides Function GetExtendedPropertyDescriptors() As System.Collections.Generic.List(Of LayoutZoneProperty)
        ' Returns the live list, not a copy. Adding or removing entries changes what
        ' GetExtendedPropertyValues reports for this zone.
        Return PropList
    End Function

    ''' <summary>Gets the current values for all properties of this layout zone.</summary>
    ''' <returns>Key value pair holding property name as Key, and the property value.</returns>
    Public Overrides Function GetExtendedPropertyValues() As Dictionary(Of String, Object)
        Dim b As New Dictionary(Of String, Object)
        Dim v As Object

        ' Only names in PropList are reported. A property whose value is Nothing is left out,
        ' so the dictionary may have fewer keys than PropList has entries.
        For Each p As LayoutZoneProperty In PropList
            v = GetExtendedPropertyValue(p.Name)
            If Not IsNothing(v) Then
                b.Add(p.Name, v)
            End If
        Next

        Return b
    End Function

    ''' <summary>Get the current value of the specified property.</summary>
    ''' <param name="name">Name of property value to retrieve.</param>
    ''' <returns>Property value if successful, nothing if name invalid.</returns>
    Public Overrides Function GetExtendedPropertyValue(ByVal name As String) As Object
        ' An unrecognised name falls through every Case and returns Nothing.
        Dim v As Object = Nothing
        Select Case name
            Case "Text Padding"
                v = TextPadding
            Case "Background Image"
                v = BackgroundImage
            Case "Font Family"
                v = TextProperties.FontFamily
            Case "Font Size"
                v = TextProperties.FontSize
            Case "Font Style"
                v = TextProperties.FontStyle
            Case "Font Weight"
                v = TextProperties.FontWeight
            Case "Horizontal Alignment"
                v = TextProperties.AlignHoriz
            Case "Vertical Alignment"
                v = TextProperties.AlignVert
            Case "Background Color"
                v = BackgroundColor
            Case "Text Color"
                v = ForegroundColor
            Case "Border Radius"
                v = BorderRadius
            Case "Opacity"
                v = Opacity
            Case "Border Size"
                v = BorderSize
            Case "Video Overlay"
                v = VideoOverlay
            Case "Gradient First Color"
                v = GradientFirstColor
            Case "Gradient Last Color"
                v = GradientLastColor
            Case "Gradient Enabled"
                v = GradientEnable
            Case "Gradient Mode"
                v = GradientMode
        End Select

        Return v
    End Function

    ''' <summary>Create JavaScript code for specific website</summary>
    Public Overloads Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        ' create a text with the appropriate properties
        ' get the javascript commands for writing the text is returned
        Dim lz As New LZText
        lz.BackgroundColor = Me.BackgroundColor
        lz.BackgroundImage = Me.BackgroundImage
        lz.ForegroundColor = Me.ForegroundColor
        lz.Height = Me.Height
        lz.LeftX = Me.LeftX
        lz.Name = Me.Name
        ' for editing purposes, display the current date
        If websiteType = WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            Dim tt As Date = Now
            ' For example, Wednesday 31 Jan 2010 at 10:00 gives "Wednesday", "31 Jan 2010" and
            ' "10:00 AM" on separate lines. "dd" pads the day to two digits, while "h" leaves
            ' the hour unpadded.
            lz.Text = String.Format("{0}{1}{2}{3}{4}", tt.ToString("dddd"), vbNewLine, tt.ToString("dd MMM yyyy"), vbNewLine, tt.ToString("h:mm tt"))
        Else
            ' the text within the clock might change, so leave it blank
            lz.Text = ""
        End If
        lz.TextProperties = Me.TextProperties
        lz.TextPadding = Me.TextPadding
        lz.TopY = Me.TopY
        lz.Width = Me.Width
        lz.BorderSize = Me.BorderSize
        lz.Opacity = Me.Opacity
        lz.BorderRadius = Me.BorderRadius
        lz.GradientEnable = Me.GradientEnable
        lz.GradientFirstColor = Me.GradientFirstColor
        lz.GradientLastColor = Me.GradientLastColor
        lz.GradientMode = Me.GradientMode
        ' The caller's EditMode is not passed on; the delegate is always given False.
        Dim wc As WebsiteComponents = lz.CreateWebsiteComponents(websiteType, boptsMask, cc, outputFilePrefix, False)
        ' A preview gets no clock scripts, so its generated time stays as shown. Every other
        ' type gets the timer scripts for that type, which replace the components LZText
        ' returned.
        If websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            wc.JSComponents = GetJSComponents(websiteType)
        End If
        Return wc
    End Function

End Class
