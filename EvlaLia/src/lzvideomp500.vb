' Defines a layout zone that looks like a text zone in the editor and, on the generated website,
' adds script that places and plays a video playlist. Drawing, website output and GetLZText each
' copy the zone's geometry, colors, text and background onto a fresh LZText and hand the work to
' it. GetWebsiteComponents keeps the LZText's website output but replaces its script list with
' this zone's own components. Those scripts name every variable and function after the web-safe
' zone name. The video rectangle comes either from stored values or from the layout coordinates
' scaled to the website's video resolution.
Imports System.Xml.Serialization

Public Class LZVideoMP500
    Inherits LayoutZone
    Implements IMP500Website
    Implements IExternalReferences

#Region "Data members"
    'Core Data
    Public Text As String = ""
    Public TextPadding As New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As New LayoutTextProperties
    Public BackgroundImage As New LayoutImage
    Public BackgroundImagePadding As New LayoutPadding(0)

    ' Hidden data fields
    <XmlIgnore()> _
    Friend VideoResolutionWidth As Integer = 1920
    <XmlIgnore()> _
    Friend VideoResolutionHeight As Integer = 1080
    <XmlIgnore()> _
    Friend MP500PlaylistName As String = "H2"
    ''' <summary>
    ''' Selects how GetJSComponents fills the video rectangle; auto_calculate is the first member
    ''' and the initial mode, and any value other than absolute or relative falls to the
    ''' auto-calculated branch.
    ''' </summary>
    Enum VideoCoordModes
        auto_calculate
        absolute
        relative
    End Enum
    <XmlIgnore()> _
    Friend AutoCalculateCoords As Boolean = True
    <XmlIgnore()> _
    Friend VideoCoordMode As VideoCoordModes = VideoCoordModes.auto_calculate
    <XmlIgnore()> _
    Friend VideoX As Integer = 0
    <XmlIgnore()> _
    Friend VideoY As Integer = 0
    <XmlIgnore()> _
    Friend VideoWidth As Integer = 0
    <XmlIgnore()> _
    Friend VideoHeight As Integer = 0

#End Region

#Region "Variable Mapping Code"

    ''' <summary>
    ''' The editor draws this zone as a plain text zone: a temporary LZText receives the shared
    ''' appearance and geometry and renders itself, so no video-specific content appears.
    ''' </summary>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        Dim textzone As New LZText
        textzone.BackgroundColor = BackgroundColor
        textzone.BackgroundImage = BackgroundImage
        textzone.BackgroundImagePadding = BackgroundImagePadding
        textzone.ForegroundColor = ForegroundColor
        textzone.TopY = TopY
        textzone.LeftX = LeftX
        textzone.Height = Height
        textzone.Width = Width
        textzone.Name = Name
        textzone.Text = Text
        textzone.TextProperties = TextProperties
        textzone.TextPadding = TextPadding
        textzone.AddToGraphicsPanel(gp, cc)
    End Sub

#End Region

#Region "IMP500Website Implementation"

    ''' <summary>
    ''' LZText produces the HTML and styles, then its JSComponents are overwritten with the video
    ''' script, so any script LZText returned is dropped.
    ''' </summary>
    Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents

        ' Just do a proxy to LZText through this object
        Dim txtzone As New LZText
        txtzone.BackgroundColor = BackgroundColor
        txtzone.BackgroundImage = BackgroundImage
        txtzone.BackgroundImagePadding = BackgroundImagePadding
        txtzone.ForegroundColor = ForegroundColor
        txtzone.Height = Height
        txtzone.LeftX = LeftX
        txtzone.Name = Name
        txtzone.Text = Text
        txtzone.TextProperties = TextProperties
        txtzone.TextPadding = TextPadding
        txtzone.TopY = TopY
        txtzone.Width = Width

        Dim WC As MP500Website.WebsiteComponents = txtzone.GetWebsiteComponents(website, cc, outputFilePrefix)

        WC.JSComponents = GetJSComponents(website, cc)

        Return WC
    End Function
    ''' <summary>
    ''' Builds four script components in this order: shared variables, the play and stop functions,
    ''' init code and unload code. Every generated identifier starts with the web-safe zone name, so
    ''' zones with different names get separate variables and functions on one page.
    ''' </summary>
    Private Function GetJSComponents(ByVal website As MP500Website, ByVal cc As CoordConvert) As List(Of JSComponent)
        Dim contents As String = ""

        Dim JSClist As New List(Of JSComponent)
        Dim JSC_initcode As JSCInitCode
        Dim JSC_functions As JSCFunctions
        Dim JSC_unloadcode As JSCUnloadCode
        Dim JSC_sharedvars As JSCSharedVars

        Dim wname As String = WebsiteUtil.WebSafeName(Name)
        ' Create shared variables
        JSC_sharedvars = New JSCSharedVars
        ' Each variable holds a quoted prefix ending in a type letter and a space; the functions
        ' below append the number as text, so for example xPosition becomes that prefix followed
        ' by 960.
        JSC_sharedvars.AddVar(wname + "_coordMode", """.1.3.6.1.4.1.27276.3.3.23.0 i """)
        JSC_sharedvars.AddVar(wname + "_activeLayer", """.1.3.6.1.4.1.27276.3.3.30.0 i """)
        JSC_sharedvars.AddVar(wname + "_xPosition", """.1.3.6.1.4.1.27276.3.3.24.0 i """)
        JSC_sharedvars.AddVar(wname + "_yPosition", """.1.3.6.1.4.1.27276.3.3.25.0 i """)
        JSC_sharedvars.AddVar(wname + "_xSize", """.1.3.6.1.4.1.27276.3.3.26.0 i """)
        JSC_sharedvars.AddVar(wname + "_ySize", """.1.3.6.1.4.1.27276.3.3.27.0 i """)
        JSC_sharedvars.AddVar(wname + "_playLayer", """.1.3.6.1.4.1.27276.3.3.32.0 s """)
        JSC_sharedvars.AddVar(wname + "_playMode", """.1.3.6.1.4.1.27276.3.3.9.0 i """)
        JSClist.Add(JSC_sharedvars)

        ' Create Javascript Functions
        JSC_functions = New JSCFunctions

        JSC_functions.AddLine("function " & wname & "_playPlaylist()")
        JSC_functions.AddLine("{")
        ' Absolute and relative modes send the stored VideoX, VideoY, VideoWidth and VideoHeight
        ' unchanged. They differ in the coordMode value, 1 versus 0, and in relative mode
        ' activeLayer is sent before the rectangle rather than after it.
        If Me.VideoCoordMode = VideoCoordModes.absolute Then
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_coordMode + ""1"");")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_xPosition + """ & Me.VideoX & """);")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_yPosition + """ & Me.VideoY & """);")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_xSize + """ & Me.VideoWidth & """);")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_ySize + """ & Me.VideoHeight & """);")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_activeLayer + ""1"");")
        ElseIf Me.VideoCoordMode = VideoCoordModes.relative Then
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_coordMode + ""0"");")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_activeLayer + ""1"");")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_xPosition + """ & Me.VideoX & """);")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_yPosition + """ & Me.VideoY & """);")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_xSize + """ & Me.VideoWidth & """);")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_ySize + """ & Me.VideoHeight & """);")
        Else    ' Default to enabled, set the absolute coords
            ' cc first converts the layout rectangle to browser pixels, and the website offsets
            ' shift only the position, not the size. The extra offset passed to the X and Y
            ' conversions is zero. Example: a 1920x1080 video resolution, zero website offsets and
            ' a converted rectangle at 512,384 sized 256x192 give x 960, y 540, w 480, h 270.
            Dim y, x, w, h As Integer
            x = BrowserToVideoX(cc.ConvertX(LeftX) + website.XOffset _
                                    , website.VideoResolutionWidth, 0)
            y = BrowserToVideoY(cc.ConvertY(TopY) + website.YOffset _
                                    , website.VideoResolutionHeight, 0)
            w = BrowserToVideoWidth(cc.ConvertWidth(Width) _
                                    , website.VideoResolutionWidth)
            h = BrowserToVideoHeight(cc.ConvertHeight(Height) _
                                     , website.VideoResolutionHeight)

            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_coordMode + ""1"");")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_xPosition + """ & x & """);")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_yPosition + """ & y & """);")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_xSize + """ & w & """);")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_ySize + """ & h & """);")
            JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_activeLayer + ""1"");")
        End If
        ' Playback is requested only after the rectangle and layer are sent; the playlist name
        ' comes from the website, not from this zone's MP500PlaylistName field.
        JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_playLayer + ""ide::playlist://" & website.MP500PlaylistName & "?internal=1"" );")
        JSC_functions.AddLine("}")
        JSC_functions.AddLine("")
        JSC_functions.AddLine("function " & wname & "_stopMovie()")
        JSC_functions.AddLine("{")
        JSC_functions.AddLine("	TSIComm( 0x0301, " & wname & "_playMode + ""33"" );")
        JSC_functions.AddLine("}")
        JSC_functions.AddLine("")
        JSClist.Add(JSC_functions)


        ' Create init code
        JSC_initcode = New JSCInitCode
        contents = ""
        ' On page load the init code calls the play function defined above, and the unload code
        ' calls the stop function, so these name prefixes must match the function definitions.
        contents &= Chr(9) & wname & "_playPlaylist();" & vbCrLf
        JSC_initcode.SetCode(contents)
        JSClist.Add(JSC_initcode)

        ' Create unload code
        JSC_unloadcode = New JSCUnloadCode
        contents = ""
        contents &= " " & wname & "_stopMovie();" & vbCrLf
        JSC_unloadcode.SetCode(contents)
        JSClist.Add(JSC_unloadcode)

        Return JSClist
    End Function

    ''' <summary>
    ''' Scales a browser X coordinate to video pixels assuming a 1024-pixel-wide browser area, then
    ''' adds the extra offset scaled from a 1920-pixel reference. CInt rounds each part separately,
    ''' with halves going to even. Example: BrowserX 512, VidOutWidth 1920 and the default offset 19
    ''' give 960 + 19 = 979; VidOutWidth 1280 gives 640 + CInt(12.67) = 653.
    ''' </summary>
    Friend Shared Function BrowserToVideoX(ByVal BrowserX As Integer _
                , ByVal VidOutWidth As Integer _
                , Optional ByVal MagicBrowserXOffset As Integer = 19 _
                ) As Integer
        Dim d_browserX As Double = CDbl(BrowserX)
        Dim ratio As Double
        Dim scaleWideningFactor As Double
        Dim VOW As Double = CDbl(VidOutWidth)

        scaleWideningFactor = VOW * MagicBrowserXOffset / 1920
        ratio = VOW / 1024 * d_browserX
        Return CInt(ratio) + CInt(scaleWideningFactor)
    End Function

    ''' <summary>
    ''' Works like BrowserToVideoX, except the browser height is the smaller of 768 and the video
    ''' height and the offset is scaled from a 1080-pixel reference. Example: BrowserY 100,
    ''' VidOutHeight 1080 and offset 16 give CInt(140.625) + 16 = 157. With VidOutHeight 600 the
    ''' browser height becomes 600, the ratio is 1, and the result is 100 + CInt(8.89) = 109.
    ''' </summary>
    Friend Shared Function BrowserToVideoY(ByVal BrowserY As Integer _
            , ByVal VidOutHeight As Integer _
            , Optional ByVal MagicBrowserYOffset As Integer = 16 _
            ) As Integer
        Dim d_browserY As Double = CDbl(BrowserY)
        Dim browserHeight As Double
        Dim scaleWideningFactor As Double
        Dim ratio As Double
        Dim VOH As Double = CDbl(VidOutHeight)


        scaleWideningFactor = VOH * MagicBrowserYOffset / 1080
        browserHeight = Math.Min(768, VOH)
        ratio = VOH / browserHeight * d_browserY
        Return CInt(ratio) + CInt(scaleWideningFactor)
    End Function

    ''' <summary>
    ''' Uses the same 1024-pixel browser width as BrowserToVideoX but adds no offset, so 1024 maps
    ''' exactly to VidOutWidth.
    ''' </summary>
    Friend Shared Function BrowserToVideoWidth(ByVal BrowserWidth As Integer _
            , ByVal VidOutWidth As Integer _
       ) As Integer
        Dim d_browserWidth As Double = CDbl(BrowserWidth)
        Dim ratio As Double
        Dim VOW As Double = CDbl(VidOutWidth)

        ratio = VOW / 1024 * d_browserWidth
        Return CInt(ratio)
    End Function

    ''' <summary>
    ''' Uses the same min(768, VidOutHeight) browser area as BrowserToVideoY, without the offset;
    ''' for example 768 at VidOutHeight 1080 gives 1080.
    ''' </summary>
    Friend Shared Function BrowserToVideoHeight(ByVal BrowserHeight As Integer _
            , ByVal VidOutHeight As Integer _
    )
        Dim d_browserHeight As Double = CDbl(BrowserHeight)
        Dim browserAreaHeight As Double
        Dim ratio As Double
        Dim VOH As Double = CDbl(VidOutHeight)

        browserAreaHeight = Math.Min(768, VOH)
        ratio = VOH / browserAreaHeight * d_browserHeight
        Return CInt(ratio)
    End Function
#End Region

#Region "IExternalReferences implementation"
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim flist As New List(Of ExternalFileRef)

        ' The Integer length converts to Boolean, so only a non-empty file name produces a
        ' reference, keyed by the name SetExternalRef matches on.
        If BackgroundImage.FileName.Length Then
            Dim efr As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            flist.Add(efr)
        End If
        Return flist
    End Function


    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' References with any other name are ignored, so only the background image file name can
        ' change here.
        Select Case efr.Name
            Case "BackgroundImage"
                BackgroundImage.FileName = efr.FileName
        End Select
    End Sub

    ''' <summary>
    ''' Returns the same LZText mirror that AddToGraphicsPanel and GetWebsiteComponents build
    ''' internally, without drawing or generating anything.
    ''' </summary>
    Public Function GetLZText() As LZText
        Dim txtzone As New LZText
        txtzone.BackgroundColor = BackgroundColor
        txtzone.BackgroundImage = BackgroundImage
        txtzone.BackgroundImagePadding = BackgroundImagePadding
        txtzone.ForegroundColor = ForegroundColor
        txtzone.TopY = TopY
        txtzone.LeftX = LeftX
        txtzone.Height = Height
        txtzone.Width = Width
        txtzone.Name = Name
        txtzone.Text = Text
        txtzone.TextProperties = TextProperties
        txtzone.TextPadding = TextPadding
        Return txtzone
    End Function
#End Region

End Class
