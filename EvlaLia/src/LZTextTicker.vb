' Shows a list of text items in one layout zone and rotates through them in the generated web
' page. Designer drawing and web output are handed to a temporary LZText that is filled from this
' zone's settings and given the first item. For web output, a timer, shared script variables and a
' timer function are then added to that result. The variables hold the current index and the
' escaped items, and the function advances the index on each tick. Editing goes through PropList
' descriptors and the name-keyed Set/GetExtendedProperty pair, which must use the same name
' strings.
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class LZTextTicker
    Inherits LayoutZone
    Implements IMP500Website
    Implements IExternalReferences
    Implements IMP700Website
    Implements IWebsiteCreator


    ''' <summary>
    ''' Items shown in turn; only index 0 appears in the designer and in the page's initial markup,
    ''' and the rest appear only through the generated script.
    ''' </summary>
    Public TextList As New List(Of String)
    Public TextPadding As LayoutPadding = New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As LayoutTextProperties = New LayoutTextProperties
    Public BackgroundImage As New LayoutImage
    Public BackgroundImagePadding As LayoutPadding = New LayoutPadding(0)
    ''' <summary>
    ''' Milliseconds between rotations, shown to the editor in seconds under "Duration"; the default
    ''' 20500 is 20.5 seconds.
    ''' </summary>
    Public TimerMS As Integer = 20500
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public BorderSize As Integer = 0
    Public GradientFirstColor As New LayoutColor(Color.Black)
    Public GradientLastColor As New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False

    ''' <summary>
    ''' Descriptors for the editor, filled once in the constructor with the values the fields hold
    ''' at that time.
    ''' </summary>
    Private PropList As List(Of LayoutZoneProperty)

    Public Sub New()
        PropList = New List(Of LayoutZoneProperty)

        PropList.Add(New LayoutZoneProperty("Background Image", "Background Options", GetType(LayoutImage), Me.BackgroundImage, "Optional background image."))
        PropList.Add(New LayoutZoneProperty("Text List", "Text", GetType(List(Of String)), Me.TextList, "List of text items that rotate based on duration."))
        ' Duration is converted to seconds here, so the default 20500 becomes 20.5;
        ' SetExtendedProperty multiplies by 1000 to convert back.
        PropList.Add(New LayoutZoneProperty("Duration", "Text", GetType(Integer), Me.TimerMS / 1000, "Time to rotate text in seconds."))
        PropList.Add(New LayoutZoneProperty("Text Padding", "Text Properties", GetType(LayoutPadding), Me.TextPadding, "Padding around text."))
        PropList.Add(New LayoutZoneProperty("Font Family", "Text Properties", GetType(String), Me.TextProperties.FontFamily, "Font to use for text."))
        PropList.Add(New LayoutZoneProperty("Font Size", "Text Properties", GetType(Integer), Me.TextProperties.FontSize, "Size of text in pixels."))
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

        PropList.Add(New LayoutZoneProperty("Gradient First Color", "Background Options", GetType(LayoutColor), GradientFirstColor, "Top color for vertical gradient, Left color for horizontal gradient." _
             ))
        PropList.Add(New LayoutZoneProperty("Gradient Last Color", "Background Options", GetType(LayoutColor), GradientLastColor, "Bottom color for vertical gradient, Right color for horizontal gradient." _
                 ))
        PropList.Add(New LayoutZoneProperty("Gradient Enabled", "Background Options", GetType(Boolean), GradientEnable, "Set true if gradient is to be applied to background." _
                 ))
        PropList.Add(New LayoutZoneProperty("Gradient Mode", "Background Options", GetType(LayoutGradient.LayoutGradientMode), GradientMode, "Options for displaying the gradient." _
                 ))

    End Sub

    ''' <summary>
    ''' Produces three pieces that depend on each other: a timer whose handler name must match the
    ''' function declared below, shared variables holding the index and the item array, and that
    ''' function's body, which reads both variables. Every generated identifier is prefixed with the
    ''' web-safe zone name so that several tickers on one page do not collide.
    ''' </summary>
    Private Function GetJSComponents(ByVal outputFilePrefix As String) As List(Of JSComponent)
        Dim list As New List(Of JSComponent)
        Dim jsf As JSCFunctions

        ' Used as the prefix for every script identifier and for the target element id, so it must
        ' be the same value that CreateTimerCode computes.
        Dim vName As String = WebsiteUtil.WebSafeName(Me.Name)

        Dim jst As New JSCTimer
        jst.HandlerName = "timer_" & vName
        jst.TimerMS = Me.TimerMS
        jst.OneTime = False
        list.Add(jst)

        Dim jsv As New JSCSharedVars
        ' The index starts at 0, matching the first item already placed in the markup, so the
        ' first tick moves on to item 1.
        jsv.AddVar(vName + "_currentItem", "0")
        ' Builds the JS array literal by hand: each item is escaped and goes between double quotes,
        ' and items are joined by "," plus a newline. For example, {"A", "B"} becomes
        ' ["A",<newline>"B"]. An empty TextList still yields [""], an array of length one.
        Dim cmd As String = "["""
        Dim bFirst As Boolean = True
        For Each s As String In TextList
            If bFirst Then
                bFirst = False
            Else
                cmd = cmd & """," & ControlChars.NewLine & """"
            End If
            ' Backslashes are escaped first so that the backslashes added by the later
            ' replacements are not doubled. For example, a"b becomes a\"b, and a line break
            ' becomes \r\n. The U+2028 and U+2029 separators are escaped because a raw one inside
            ' a script string literal can break parsing.
            cmd = cmd & s.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(ChrW(&H2028), "\u2028").Replace(ChrW(&H2029), "\u2029")
        Next
        cmd = cmd & """]"
        jsv.AddVar(vName + "_entries", cmd)
        list.Add(jsv)


        jsf = New JSCFunctions
        jsf.AddLine("function timer_" & vName & "()")
        jsf.AddLine("{")

        Dim sCode As String
        sCode = CreateTimerCode()
        jsf.AppendCode(sCode)

        jsf.AddLine("}")
        jsf.AddLine("")
        list.Add(jsf)

        Return list
    End Function

    ''' <summary>
    ''' The body of the timer function. It advances the index and wraps it to 0 when it reaches the
    ''' array length. With three items, the index goes 1, 2, then 3, which becomes 0. With an empty
    ''' TextList the array is [""], so the index stays at 0.
    ''' </summary>
    Private Function CreateTimerCode() As String
        Dim sCode As String = ""
        Dim vName As String = WebsiteUtil.WebSafeName(Me.Name)

        sCode = vName & "_currentItem++;" & ControlChars.NewLine
        sCode += "if (" & vName & "_currentItem == " & vName & "_entries.length) {" & ControlChars.NewLine
        sCode += vName & "_currentItem = 0;" & ControlChars.NewLine
        sCode += "}" & ControlChars.NewLine
        ' Targets the element whose id is "p" followed by the web-safe name; each tick writes to
        ' whatever element has that id.
        sCode += "var tgt = document.getElementById(""p" & vName & """);" & ControlChars.NewLine

        sCode += "tgt.innerHTML = """";" & ControlChars.NewLine
        ' The item is assigned to innerHTML, so any markup in an item is rendered as HTML rather
        ' than shown as text.
        sCode += "tgt.innerHTML = " & vName & "_entries[" + vName + "_currentItem];" & ControlChars.NewLine

        Return sCode
    End Function

    ''' <summary>
    ''' The designer shows a static preview of the first item, or an empty string when the list is
    ''' empty. It reuses LZText drawing with every visual setting copied across.
    ''' </summary>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        Dim txt As String = ""
        If TextList.Count <> 0 Then
            txt = TextList(0)
        End If

        Dim lt As New LZText
        lt.BackgroundColor = Me.BackgroundColor
        lt.BackgroundImage = Me.BackgroundImage
        lt.BackgroundImagePadding = Me.BackgroundImagePadding
        lt.ForegroundColor = Me.ForegroundColor
        lt.TopY = Me.TopY
        lt.LeftX = Me.LeftX
        lt.Height = Me.Height
        lt.Width = Me.Width
        lt.Name = Me.Name
        lt.Text = txt
        lt.TextProperties = TextProperties
        lt.TextPadding = TextPadding

        lt.Opacity = Me.Opacity
        lt.BorderRadius = Me.BorderRadius
        lt.BorderSize = Me.BorderSize
        lt.GradientEnable = Me.GradientEnable
        lt.GradientFirstColor = Me.GradientFirstColor
        lt.GradientLastColor = Me.GradientLastColor
        lt.GradientMode = Me.GradientMode

        lt.AddToGraphicsPanel(gp, cc)
    End Sub

    ''' <summary>
    ''' Builds the MP500 page output by letting LZText produce markup for the first item. The JS
    ''' components are then replaced with this ticker's timer, variables and function, so any JS
    ''' components LZText returned are discarded.
    ''' </summary>
    Public Overloads Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
        Dim lt As New LZText
        lt.BackgroundColor = Me.BackgroundColor
        lt.BackgroundImage = Me.BackgroundImage
        lt.BackgroundImagePadding = Me.BackgroundImagePadding
        lt.ForegroundColor = Me.ForegroundColor
        lt.Height = Me.Height
        lt.LeftX = Me.LeftX
        lt.Name = Me.Name
        If TextList.Count <> 0 Then
            lt.Text = TextList(0)
        Else
            lt.Text = ""
        End If
        lt.TextProperties = TextProperties
        lt.TextPadding = TextPadding
        lt.TopY = Me.TopY
        lt.Width = Me.Width

        lt.Opacity = Me.Opacity
        lt.BorderRadius = Me.BorderRadius
        lt.BorderSize = Me.BorderSize
        lt.GradientEnable = Me.GradientEnable
        lt.GradientFirstColor = Me.GradientFirstColor
        lt.GradientLastColor = Me.GradientLastColor
        lt.GradientMode = Me.GradientMode

        Dim wc As MP500Website.WebsiteComponents
        wc = lt.GetWebsiteComponents(website, cc, outputFilePrefix)

        ' Assigned after LZText's output is built, so this ticker's script takes the place of
        ' anything LZText put in JSComponents.
        wc.JSComponents = GetJSComponents(outputFilePrefix)

        Return wc
    End Function
#Region "External Image File References"
    ''' <summary>
    ''' Reports the background image only when it has a file name. The name "BackgroundImage" is the
    ''' key that SetExternalRef matches.
    ''' </summary>
    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim list As New List(Of ExternalFileRef)
        If BackgroundImage.FileName.Length <> 0 Then
            Dim efr As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            list.Add(efr)
        End If
        Return list
    End Function

    ''' <summary>
    ''' Any ref whose name is not "BackgroundImage" is ignored.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Follows the same steps as the MP500 overload, for the MP700 output type.
    ''' </summary>
    Public Overloads Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        Dim lt As New LZText
        lt.BackgroundColor = Me.BackgroundColor
        lt.BackgroundImage = Me.BackgroundImage
        lt.BackgroundImagePadding = Me.BackgroundImagePadding
        lt.ForegroundColor = Me.ForegroundColor
        lt.Height = Me.Height
        lt.LeftX = Me.LeftX
        lt.Name = Me.Name
        If TextList.Count <> 0 Then
            lt.Text = TextList(0)
        Else
            lt.Text = ""
        End If
        lt.TextProperties = TextProperties
        lt.TextPadding = TextPadding
        lt.TopY = Me.TopY
        lt.Width = Me.Width
        lt.Opacity = Me.Opacity
        lt.BorderRadius = Me.BorderRadius
        lt.BorderSize = Me.BorderSize
        lt.GradientEnable = Me.GradientEnable
        lt.GradientFirstColor = Me.GradientFirstColor
        lt.GradientLastColor = Me.GradientLastColor
        lt.GradientMode = Me.GradientMode

        Dim wc As MP700Website.WebsiteComponents
        wc = lt.GetWebsiteComponents(website, cc, outputFilePrefix)

        wc.JSComponents = GetJSComponents(outputFilePrefix)

        Return wc
    End Function
    ''' <summary>
    ''' Base coordinates are converted first. The paddings and text properties are then replaced by
    ''' the converted values that ConvertCoordinates returns.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        TextPadding = TextPadding.ConvertCoordinates(cc)
        BackgroundImagePadding = BackgroundImagePadding.ConvertCoordinates(cc)
        TextProperties = TextProperties.ConvertCoordinates(cc)
    End Sub
    Public Overrides Function SupportsExtendedProperties() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Names must match the strings used in PropList and GetExtendedPropertyValue; an unknown name
    ''' changes nothing. Duration arrives in seconds and is stored in milliseconds, so 1.5 becomes
    ''' 1500. Font settings are written into TextProperties rather than replacing it.
    ''' </summary>
    Public Overrides Sub SetExtendedProperty(ByVal name As String, ByVal value As Object)
        Select Case name
            Case "Text List" : TextList = CType(value, List(Of String))
            Case "Duration" : TimerMS = CInt(value * 1000)
            Case "Text Padding" : TextPadding = CType(value, LayoutPadding)
            Case "Background Image" : BackgroundImage = CType(value, LayoutImage)
            ' "Background Image Padding" is handled here and in GetExtendedPropertyValue but has
            ' no PropList entry, so GetExtendedPropertyValues never includes it.
            Case "Background Image Padding" : BackgroundImagePadding = CType(value, LayoutPadding)
            Case "Font Family" : TextProperties.FontFamily = CStr(value)
            Case "Font Size" : TextProperties.FontSize = CInt(value)
            Case "Font Style" : TextProperties.FontStyle = CStr(value)
            Case "Font Weight" : TextProperties.FontWeight = CStr(value)
            Case "Horizontal Alignment" : TextProperties.AlignHoriz = CType(value, LayoutTextProperties.HorizontalAlignments)
            Case "Vertical Alignment" : TextProperties.AlignVert = CType(value, LayoutTextProperties.VerticalAlignments)
            Case "Background Color" : BackgroundColor = CType(value, LayoutColor)
            Case "Text Color" : ForegroundColor = CType(value, LayoutColor)
            Case "Border Radius" : BorderRadius = CInt(value)
            Case "Opacity" : Opacity = CDbl(value)
            Case "Border Size" : BorderSize = CInt(value)
            Case "Video Overlay" : VideoOverlay = CBool(value)
            Case "Gradient First Color" : GradientFirstColor = CType(value, LayoutColor)
            Case "Gradient Last Color" : GradientLastColor = CType(value, LayoutColor)
            Case "Gradient Enabled" : GradientEnable = CBool(value)
            Case "Gradient Mode" : GradientMode = CType(value, LayoutGradient.LayoutGradientMode)
        End Select
    End Sub
    ''' <summary>
    ''' Returns the list built in the constructor itself, not a copy.
    ''' </summary>
    Public Overrides Function GetExtendedPropertyDescriptors() As System.Collections.Generic.List(Of LayoutZoneProperty)
        Return PropList
    End Function
    ''' <summary>
    ''' Gathers current values by descriptor name and skips any that are Nothing. Dictionary.Add
    ''' would throw on a repeated name, so names in PropList must stay distinct.
    ''' </summary>
    Public Overrides Function GetExtendedPropertyValues() As Dictionary(Of String, Object)
        Dim list As New Dictionary(Of String, Object)
        Dim val As Object

        For Each zp As LayoutZoneProperty In PropList
            val = GetExtendedPropertyValue(zp.Name)
            If (Not IsNothing(val)) Then list.Add(zp.Name, val)
        Next
        Return list
    End Function
    Public Overrides Function GetExtendedPropertyValue(ByVal name As String) As Object
        Dim value As Object = Nothing

        Select Case name
            Case "Text List" : value = TextList
            Case "Text Padding" : value = TextPadding
            Case "Background Image" : value = BackgroundImage
            Case "Background Image Padding" : value = BackgroundImagePadding
            Case "Font Family" : value = TextProperties.FontFamily
            Case "Font Size" : value = TextProperties.FontSize
            Case "Font Style" : value = TextProperties.FontStyle
            Case "Font Weight" : value = TextProperties.FontWeight
            Case "Horizontal Alignment" : value = TextProperties.AlignHoriz
            Case "Vertical Alignment" : value = TextProperties.AlignVert
            Case "Background Color" : value = BackgroundColor
            Case "Text Color" : value = ForegroundColor
            ' Returned in seconds as a Double, so 20500 gives 20.5.
            Case "Duration" : value = TimerMS / 1000
            Case "Border Radius" : value = BorderRadius
            Case "Opacity" : value = Opacity
            Case "Border Size" : value = BorderSize
            Case "Video Overlay" : value = VideoOverlay
            Case "Gradient First Color" : value = GradientFirstColor
            Case "Gradient Last Color" : value = GradientLastColor
            Case "Gradient Enabled" : value = GradientEnable
            Case "Gradient Mode" : value = GradientMode
        End Select

        Return value
    End Function
    ''' <summary>
    ''' Builds generic website output through LZText with the first item. The inner zone always
    ''' receives False for edit mode, whatever EditMode holds.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim lt As New LZText
        lt.BackgroundColor = Me.BackgroundColor
        lt.BackgroundImage = Me.BackgroundImage
        lt.BackgroundImagePadding = Me.BackgroundImagePadding
        lt.ForegroundColor = Me.ForegroundColor
        lt.Height = Me.Height
        lt.LeftX = Me.LeftX
        lt.Name = Me.Name
        If TextList.Count <> 0 Then
            lt.Text = TextList(0)
        Else
            lt.Text = ""
        End If
        lt.TextProperties = TextProperties
        lt.TextPadding = TextPadding
        lt.TopY = Me.TopY
        lt.Width = Me.Width

        lt.Opacity = Me.Opacity
        lt.BorderRadius = Me.BorderRadius
        lt.BorderSize = Me.BorderSize
        lt.GradientEnable = Me.GradientEnable
        lt.GradientFirstColor = Me.GradientFirstColor
        lt.GradientLastColor = Me.GradientLastColor
        lt.GradientMode = Me.GradientMode
        Dim wc As WebsiteComponents
        wc = lt.CreateWebsiteComponents(websiteType, boptsMask, cc, outputFilePrefix, False)

        ' The HTML preview gets no rotation script and keeps whatever JS components LZText
        ' returned, so it shows only the first item. Every other website type gets the ticker's
        ' script in place of those components.
        If websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            wc.JSComponents = GetJSComponents(outputFilePrefix)
        End If
        Return wc
    End Function
End Class
