' Turns one layout zone into a rotating RSS feed display: CSS, an HTML fragment and script
' components for generated web sites, plus a static preview drawn in the editor's graphics panel.
' GeneratedStyles, GeneratedHTML and GetJSComponents each build one output from the same public
' fields, and each website entry point calls them in turn and gathers their results.
' GetAdditionalFileList and GetOtherAdditionalFiles add the files those outputs refer to. The file
' names for the feed must agree between GetOtherAdditionalFiles, which writes or copies the feed
' file, and GetJSComponents, which tells the script where to fetch it. The editor reads and writes
' the public fields by display name through PropList and the two extended-property Select Case
' blocks, so all three must use the same strings.
Imports System.Text
Imports System.Collections.Generic

''' <summary>
''' The MP-500, MP-700 and generic website interfaces each lead to their own entry point, and all
''' three reach the same private generators with a different site type.
''' </summary>
Public Class LZRssFeed2
    Inherits LayoutZone
    Implements IMP500Website, IExternalReferences, IMP700Website, IWebsiteCreator

    '-----------------------------------------------
    Private Enum Opts
        ''' <summary>
        ''' AddToGraphicsPanel uses the four _Y_offset members as tags that are sorted in step with
        ''' the field offsets, so after the sort it knows which field each position belongs to.
        ''' </summary>
        rss_feed
        timer_ms
        main_title_font_family
        main_title_font_size
        main_title_font_weight
        main_title_font_style
        main_title_text_align
        main_title_Y_offset
        main_title_enable
        main_title_vert_align
        item_title_font_family
        item_title_font_size
        item_title_font_weight
        item_title_font_style
        item_title_text_align
        item_title_Y_offset
        item_title_enable
        item_title_vert_align
        description_font_family
        description_font_size
        description_font_weight
        description_font_style
        description_text_align
        description_Y_offset
        description_enable
        description_vert_align
        pubdate_font_family
        pubdate_font_size
        pubdate_font_weight
        pubdate_font_style
        pubdate_text_align
        pubdate_Y_offset
        pubdate_enable
        pubdate_vert_align
        bg_image_file
        text_padding
        feed_display_option
        max_chars
        feed_update_minutes
        user_defined_main_title
        rss_data
    End Enum

    '-----------------------------------------------

    Public BackgroundImage As New LayoutImage
    ''' <summary>
    ''' Stored in zone coordinates and rescaled by AdjustCoordinates together with the text padding.
    ''' </summary>
    Public BackgroundImagePadding As New LayoutPadding(0)
    ''' <summary>
    ''' Takes one of three forms: empty, so RSSData is written out as the feed XML; a value starting
    ''' with "http", used as a URL, with the demo URL replaced by a bundled feed file; or anything
    ''' else, treated as a local file path that is copied next to the site output.
    ''' </summary>
    Public RssFeedFile As String = "http://internaldemo"
    ''' <summary>
    ''' Milliseconds between item rotations in the script. The editor shows it in seconds through
    ''' the "Duration" property, so the default 20500 appears as 20.5.
    ''' </summary>
    Public TimerMS As Integer = 20500
    Public MainTitleTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.left, LayoutTextProperties.VerticalAlignments.top)
    ''' <summary>
    ''' This offset and the other three Y offsets are percentages of the zone's height inside the
    ''' border, not pixels, so 25 puts a field a quarter of the way down.
    ''' </summary>
    Public MainTitleYOffset As Integer = 0
    Public MainTitleEnable As Boolean = True
    Public ItemTitleTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.left, LayoutTextProperties.VerticalAlignments.top)
    Public ItemTitleYOffset As Integer = 25
    Public ItemTitleEnable As Boolean = True
    Public DescriptionTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.left, LayoutTextProperties.VerticalAlignments.top)
    Public DescriptionYOffset As Integer = 50
    Public DescriptionEnable As Boolean = True
    Public PubDateTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.left, LayoutTextProperties.VerticalAlignments.top)
    Public PubDateYOffset As Integer = 75
    Public PubDateEnable As Boolean = True
    Public TextPadding As New LayoutPadding(0)
    ''' <summary>
    ''' Passed unchanged to the script as $MAXCHARS$ and caps how many description characters it
    ''' shows at one time.
    ''' </summary>
    Public MaxCharacters As Integer = 200
    ''' <summary>
    ''' Converted in GetJSComponents from minutes into a count of rotation ticks before it reaches
    ''' the script.
    ''' </summary>
    Public FeedUpdateMinutes As Integer = 60
    Public UserDefinedMainTitle As String = ""
    ''' <summary>
    ''' Written out as the feed's XML file only when RssFeedFile is empty.
    ''' </summary>
    Public RSSData As String = ""
    Public BorderRadius As Integer = 0
    ''' <summary>
    ''' Emitted as CSS only when below 1.0, and passed to the preview panel in every case.
    ''' </summary>
    Public Opacity As Double = 1.0
    ''' <summary>
    ''' Given in zone units. Each side gets this width, and it is taken out of the space left for
    ''' the text fields.
    ''' </summary>
    Public BorderSize As Integer = 0
    Public GradientFirstColor As New LayoutColor(Drawing.Color.Black)
    Public GradientLastColor As New LayoutColor(Drawing.Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    ''' <summary>
    ''' A background image takes precedence over the gradient, so this flag has an effect only when
    ''' BackgroundImage has no file name.
    ''' </summary>
    Public GradientEnable As Boolean = False

    '-----------------------------------------------

    Private Function GeneratedStyles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal wsType As WebsiteCreator.WebSiteTypes) As String
        ' Builds the CSS rules: one for the zone's outer div, then an outer div rule and a
        ' paragraph rule for each of the four text fields. wsType decides whether a border shrinks
        ' the declared width and height. Values in zone units go through cc before they are
        ' written as pixels.
        Dim sbText As New Text.StringBuilder("")

        '====================================
        '' Determine style sheet items

        ' Slightly larger zone for border width
        Dim padBorder As New LayoutPadding(BorderSize)

        '====================================
        '' Build General Style Sheet
        sbText.AppendLine()
        ' Selectors are built from the web-safe zone name, which keeps each zone's rules separate
        ' when several zones share a page. GeneratedHTML and the script use the same name.
        sbText.AppendLine($"div#{WebsiteUtil.WebSafeName(Me.Name)}")
        sbText.AppendLine("{")

        ' Background color
        If (Me.BackgroundImage.FileName.Length <> 0) Then
            ' The image URL is the output prefix plus the bare file name, the same name
            ' GetAdditionalFileList gives the resized copy, so the two must stay in step.
            Dim imgUrl As String = outputFilePrefix + System.IO.Path.GetFileName(Me.BackgroundImage.FileName)
            sbText.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(imgUrl, Me.BackgroundColor, New LayoutPadding(0)))
        Else
            ' Gradient and plain color are used only when there is no background image. The
            ' gradient is rebuilt from the current first and last colors on every call.
            If (GradientEnable = True) Then
                Dim lg As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor(), GradientLastColor.ToSystemColor(), GradientMode)
                sbText.Append(WebsiteUtil.MakeCSSBackgroundStyle(lg))
            Else
                sbText.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))
            End If

        End If

        ' No padding
        sbText.AppendLine(" padding: 0px;")
        sbText.AppendLine($" color: {Me.ForegroundColor.ToHTMLHex()};")

        ' Location and size
        sbText.AppendLine($" top: {cc.ConvertY(Me.TopY)}px;")
        sbText.AppendLine($" left: {cc.ConvertX(Me.LeftX)}px;")
        sbText.AppendLine(" position: absolute;")
        sbText.AppendLine(" display: table;")

        ' The border width goes through cc as padding, so each side is converted the same way as
        ' other padding, and the width and height below come from the converted values.
        Dim bsConv As LayoutPadding = cc.ConvertPadding(padBorder)
        Dim bAll As Integer = bsConv.All

        ' With no border the div takes the zone's full converted size.
        If (bAll = 0) Then
            ' Normal edge, normal size
            sbText.AppendLine($" width: {cc.ConvertWidth(Me.Width)}px;")
            sbText.AppendLine($" height: {cc.ConvertHeight(Me.Height)}px;")
        Else
            ' Non-zero border size
            ' Make room for border
            If (wsType = WebsiteCreator.WebSiteTypes.WEBSITE_MP700) Then
                ' For MP-700 output the full size is declared even with a border. Every other site
                ' type subtracts the border widths instead.
                sbText.AppendLine($" width: {cc.ConvertWidth(Me.Width)}px;")
                sbText.AppendLine($" height: {cc.ConvertHeight(Me.Height)}px;")
            Else
                ' Under the default CSS box model the border sits outside the declared width. For
                ' example, a converted width of 400 with 5px borders gives 390 here, so content
                ' plus borders still spans 400.
                sbText.AppendLine($" width: {cc.ConvertWidth(Me.Width) - (bsConv.Left + bsConv.Right)}px;")
                sbText.AppendLine($" height: {cc.ConvertHeight(Me.Height) - (bsConv.Top + bsConv.Bottom)}px;")
            End If


            ' An All value of -1 takes the per-side branch, which writes each converted side width
            ' on its own. Any other non-zero value becomes one shorthand border.
            If (bAll = -1) Then
                sbText.AppendLine($" border-left: {bsConv.Left}px solid {Me.BackgroundColor.ToHTMLHex()};")
                sbText.AppendLine($" border-right: {bsConv.Right}px solid {Me.BackgroundColor.ToHTMLHex()};")
                sbText.AppendLine($" border-top: {bsConv.Top}px solid {Me.BackgroundColor.ToHTMLHex()};")
                sbText.AppendLine($" border-bottom: {bsConv.Bottom}px solid {Me.BackgroundColor.ToHTMLHex()};")
            Else
                ' The border is drawn in the background color, so it widens the background rather
                ' than adding a contrasting frame.
                sbText.AppendLine($" border: {bAll}px solid {Me.BackgroundColor.ToHTMLHex()};")
            End If
        End If

        ' The radius is converted along X, the same axis used for the zone's left edge.
        If (Me.BorderRadius <> 0) Then
            sbText.AppendLine($" border-radius: {cc.ConvertX(Me.BorderRadius)}px;")
        End If

        ' The invariant culture keeps the decimal point as '.', so 0.5 is written as "0.5" and not
        ' "0,5" on systems that use a comma.
        If (Me.Opacity < 1.0) Then
            sbText.AppendLine($" opacity: {Me.Opacity.ToString(Globalization.CultureInfo.InvariantCulture)};")
        End If

        sbText.AppendLine("}")
        sbText.AppendLine()

        '====================================
        '' Sort vertical layout items
        '' Set positions
        Dim pos() As Integer = New Integer(3) {}

        ' A disabled field gets -1 here. Because -1 is lower than any normal offset, the sort
        ' below puts disabled fields first. An enabled field whose offset is itself -1 is handled
        ' the same way as a disabled one.
        pos(0) = If(Me.MainTitleEnable, Me.MainTitleYOffset, -1)
        pos(1) = If(Me.ItemTitleEnable, Me.ItemTitleYOffset, -1)
        pos(2) = If(Me.DescriptionEnable, Me.DescriptionYOffset, -1)
        pos(3) = If(Me.PubDateEnable, Me.PubDateYOffset, -1)

        ' set up an array with the names of these items
        Dim sdList() As String = New String() {"mainTitle_", "itemTitle_", "description_", "pubDate_"}

        ' sort these two arrays together then the positions array will be in order
        Array.Sort(pos, sdList)

        ' Every field div gets the zone width minus both borders, converted once here because it
        ' is the same for all four.
        Dim tw As Integer = cc.ConvertWidth(Me.Width - (Me.BorderSize * 2))

        '' For each item that needs to be laid out vertically
        Dim a As Integer
        ' After the sort, sdList(a) names the field at position a and pos(a) holds its offset.
        ' Each field's height runs from its start down to the next field's start, so the order of
        ' the sort matters.
        For a = 0 To 3
            Dim startPos As Integer = -1
            Dim thisHeight As Integer = 0
            Dim layoutProperties As LayoutTextProperties = Nothing

            Select Case sdList(a)
                Case "mainTitle_"
                    layoutProperties = Me.MainTitleTextProperties
                Case "itemTitle_"
                    layoutProperties = Me.ItemTitleTextProperties
                Case "pubDate_"
                    layoutProperties = Me.PubDateTextProperties
                Case "description_"
                    layoutProperties = Me.DescriptionTextProperties
            End Select

            ' Start positions are computed in zone units from the height inside the border and
            ' converted only when written. For example, a height of 200, no border and offsets 0,
            ' 25, 50, 75 give starts 0, 50, 100 and 150. The result of the division is rounded
            ' when it is assigned to the Integer.
            If (pos(a) <> -1) Then
                startPos = (pos(a) * (Me.Height - (Me.BorderSize * 2)) / 100)
                If (a <> 3) Then
                    ' Each field's height is the gap to the next sorted offset. Disabled fields
                    ' sort first and never follow an enabled one, so the next entry is always
                    ' enabled and its offset is real.
                    thisHeight = ((pos(a + 1) * (Me.Height - (Me.BorderSize * 2)) / 100) - startPos)
                Else
                    ' The last field in sorted order stretches to the bottom of the inner area. In
                    ' the example above it gets 200 - 150 = 50.
                    thisHeight = Me.Height - (Me.BorderSize * 2) - startPos
                End If
            End If


            '================================
            sbText.AppendLine($"div#{sdList(a)}{WebsiteUtil.WebSafeName(Me.Name)}_outer")
            sbText.AppendLine("{")
            sbText.AppendLine(" padding: 0px;")
            ' A disabled field still gets a rule, but with zero size at the origin, so any element
            ' that carries its id takes no space.
            If (startPos <> -1) Then
                sbText.AppendLine($" top: {cc.ConvertHeight(startPos)}px;")
                sbText.AppendLine($" left: {0}px;")
                sbText.AppendLine($" width: {tw}px;")
                If (a = 3) Then
                    sbText.AppendLine($" height: {cc.ConvertHeight(thisHeight)}px;")
                Else
                    sbText.AppendLine($" height: {cc.ConvertHeight(thisHeight)}px;")
                End If
            Else
                sbText.AppendLine($" top: 0px;")
                sbText.AppendLine($" left: 0px;")
                sbText.AppendLine($" width: 0px;")
                sbText.AppendLine($" height: 0px;")

            End If
            sbText.AppendLine(" position: absolute;")
            sbText.AppendLine(" display: table;")
            sbText.AppendLine("}")
            sbText.AppendLine()
            ' The paragraph is a table cell inside the outer div, which is displayed as a table,
            ' so the vertical-align below positions the text inside the field's band.
            sbText.AppendLine($"p#{sdList(a)}{WebsiteUtil.WebSafeName(Me.Name)}")
            sbText.AppendLine()
            sbText.AppendLine("{")
            ' Text padding is converted here and applies inside each field's cell, on top of any
            ' border.
            sbText.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(Me.TextPadding)))  ' convert padding
            sbText.AppendLine(" display: table-cell;")
            sbText.AppendLine($" text-align: {LayoutTextProperties.HorizontalAlignmentToString(layoutProperties.AlignHoriz)};")
            sbText.AppendLine($" vertical-align: {LayoutTextProperties.VerticalAlignmentToString(layoutProperties.AlignVert)};")
            sbText.AppendLine($" font-family: {layoutProperties.FontFamily};")
            ' Font sizes are scaled with ConvertHeight, the same axis as the field heights, so
            ' text keeps its size relative to its band.
            sbText.AppendLine($" font-size: {cc.ConvertHeight(layoutProperties.FontSize)}px;")
            sbText.AppendLine($" font-weight: {layoutProperties.FontWeight};")
            sbText.AppendLine($" font-style: {layoutProperties.FontStyle};")
            sbText.AppendLine("}")
            sbText.AppendLine()

        Next

        ' The result is just the CSS text. Nothing here depends on the feed's content.
        Return sbText.ToString()
    End Function

    ''' <summary>
    ''' Fills the embedded HTML template for the zone. Every occurrence of each placeholder is
    ''' replaced. Enabled fields get fixed sample text, and the main title gets the user's title if
    ''' one is set. Disabled fields get an empty string, so their elements stay in place but have no
    ''' text.
    ''' </summary>
    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim str As String = ""
        Dim strData As String = ""

        Dim baseName As String = WebsiteUtil.WebSafeName(Me.Name)
        Dim w, h, t, l As Integer


        '===============================================
        ' Position/dimensions
        w = cc.ConvertWidth(Me.Width)
        h = cc.ConvertHeight(Me.Height)
        t = cc.ConvertY(Me.TopY)
        l = cc.ConvertX(Me.LeftX)

        ' The template comes from an embedded resource named rss_ticker2_html.txt, and its
        ' placeholders must match the Replace calls below.
        strData = EmbeddedResource.GetFile("rss_ticker2_html.txt", str)

        '===============================================
        ' Substitute text for general items
        strData = strData.Replace("$WPC_NAME$", baseName)

        ' A user-defined main title replaces the placeholder only when the main title is enabled
        ' and the title is not empty. Otherwise an enabled main title shows the fixed "Main Title"
        ' text.
        If (MainTitleEnable) Then
            ' Replace with user defined main title
            If (UserDefinedMainTitle.Length <> 0) Then
                strData = strData.Replace("$TEXT_MAIN$", UserDefinedMainTitle)
            Else
                strData = strData.Replace("$TEXT_MAIN$", "Main Title")
            End If
        Else
            strData = strData.Replace("$TEXT_MAIN$", "")
        End If

        ' The item title, description and publication date placeholders work the same way: fixed
        ' sample text when enabled, an empty string when disabled.
        If (ItemTitleEnable) Then
            strData = strData.Replace("$TEXT_ITEM$", "Item Title")
        Else
            strData = strData.Replace("$TEXT_ITEM$", "")
        End If

        If (DescriptionEnable) Then
            strData = strData.Replace("$TEXT_DESCRIPTION$", "Description")
        Else
            strData = strData.Replace("$TEXT_DESCRIPTION$", "")
        End If

        If (PubDateEnable) Then
            strData = strData.Replace("$TEXT_PUBDATE$", "Pub Date")
        Else
            strData = strData.Replace("$TEXT_PUBDATE$", "")
        End If

        Return strData

    End Function


    '-----------------------------------------------
    ' Find any addtional files (e.g. XML files) needed for the zone
    Private Function GetOtherAdditionalFiles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
        ' Returns the feed file the site needs, if any, named so that GetJSComponents points the
        ' script at the same path. A non-demo http URL adds nothing, because the script fetches it
        ' directly.
        Dim wfList As New List(Of WebFile)


        ' Check if XML feed data exists and generate it as a separate file
        ' The rss feed data may be in RssFeedFile or may be RssFeedData and we need to generate an XML file instead.
        Dim fName As String = ""
        Dim wf As WebFile
        ' The web-safe zone name makes the generated XML name unique per zone, for example a
        ' prefix plus a zone named News1 gives News1.xml.
        Dim baseName As String = WebsiteUtil.WebSafeName(Me.Name)

        '===============================================
        ' Check if XML feed data exists and generate it as a separate file
        ' The rss feed data may be in RssFeedFile or may be RssFeedData and we need to generate an XML file instead.

        If (Me.RssFeedFile.Length = 0) Then

            ' An empty RssFeedFile means RSSData holds the feed itself, and it is written out as
            ' text under the zone's name.
            fName = outputFilePrefix + baseName + ".xml"
            wf = WebFile.CreateStringDataWebFile(fName, Me.RSSData)

            wfList.Add(wf)

        ElseIf (Me.RssFeedFile.StartsWith("http") = True) Then
            ' Do something special for demo url. I made a file to distribute for sake of it. 
            ' I named it topNews.xml

            If (IsDemoURL() = True) Then
                ' The demo URL is served from a bundled topNews.xml. The check for http is
                ' case-sensitive while IsDemoURL ignores case, so only a demo URL written with a
                ' lowercase scheme reaches this branch.
                Dim resFile As String = "topNews.xml"
                Dim strData As String = ""
                Dim tmp As String = ""
                strData = EmbeddedResource.GetFile(resFile, tmp)

                fName = outputFilePrefix + "topNews.xml"
                wf = WebFile.CreateStringDataWebFile(fName, strData)

                wfList.Add(wf)
            End If

        ElseIf (RssFeedFile.Length <> 0) Then
            ' Any other non-empty value is treated as a local file. It is copied into the output
            ' under its bare file name, with its folders dropped.
            fName = outputFilePrefix + System.IO.Path.GetFileName(Me.RssFeedFile)
            wf = WebFile.CreateWebFile(Me.RssFeedFile, fName)			'rss file

            wfList.Add(wf)
        End If

        Return wfList
    End Function

    '----------------------------------------------------
    ' Generate JS components
    '
    Private Function GetJSComponents(ByVal outputFilePrefix As String) As List(Of JSComponent)
        ' Builds the script side of the zone: a request chain, a one-time start timer, per-zone
        ' shared variables and the feed-handling code from an embedded template with its
        ' placeholders filled in. The order of this list is the order in which the components are
        ' handed to the caller.
        Dim jsList As New List(Of JSComponent)
        Dim jss As JSCFunctions
        Dim jst As JSCTimer
        Dim jsv As JSCSharedVars
        Dim jsr As JSCXMLRequestChain


        '==============================================================
        '' Create XMLHttpRequest chain
        Dim baseName As String = WebsiteUtil.WebSafeName(Me.Name)

        ' Because it has handler code for responses included, we need to fill out the parameters
        ' to the constructor with the strings needed for the handlers.
        ' e.g. XML data file name, inline script to handle the data, and error handler name
        ' the constructor creates the handler names based on the ID of the XMLHttpRequest which
        ' is also the method variable name in sharedVars javascript object.
        jsr = New JSCXMLRequestChain()

        ' The request chain is added to the list before the timer and variables, with its
        ' constructor's defaults.
        jsList.Add(jsr)

        '' Timer for chain
        jst = New JSCTimer()
        ' A one-time 1000 ms timer with a handler name built from the same web-safe base name that
        ' replaces $WPC_NAME$ in the script template.
        jst.HandlerName = "getFeed_" + baseName
        jst.TimerMS = 1000
        jst.OneTime = True
        jsList.Add(jst)

        '====================================================
        ' Shared variables
        jsv = New JSCSharedVars()
        ' Every shared variable name carries the base name, so two feed zones on one page keep
        ' separate state. The values are script literal text such as "0", "false" and "null", not
        ' VB values.
        jsv.AddVar("currentItem_" + baseName, "0")
        jsv.AddVar("pgCount_" + baseName, "0")
        jsv.AddVar("pgStart_" + baseName, "0")
        jsv.AddVar("resp_valid_" + baseName, "false")
        jsv.AddVar("feedCounter_" + baseName, "0")
        jsv.AddVar("root_" + baseName, "null")   ' This holds reference to XML root
        jsv.AddVar("channels_" + baseName, "null")   ' This holds reference to XML channel node
        jsv.AddVar("items_" + baseName, "null")   ' This holds reference to XML item list
        jsv.AddVar(baseName + "_Minute", "true")	    ' Flags minutes start at true
        jsv.AddVar(baseName + "_first_call", "true")

        ' These four flags copy the enable settings into the script so it can tell which fields to
        ' fill in.
        If (Me.MainTitleEnable = True) Then
            jsv.AddVar("bMainTitle_" + baseName, "true")
        Else
            jsv.AddVar("bMainTitle_" + baseName, "false")
        End If

        If (Me.ItemTitleEnable = True) Then
            jsv.AddVar("bItemTitle_" + baseName, "true")
        Else
            jsv.AddVar("bItemTitle_" + baseName, "false")
        End If

        If (Me.DescriptionEnable = True) Then
            jsv.AddVar("bDescription_" + baseName, "true")
        Else
            jsv.AddVar("bDescription_" + baseName, "false")
        End If

        If (Me.PubDateEnable = True) Then
            jsv.AddVar("bPubDate_" + baseName, "true")
        Else
            jsv.AddVar("bPubDate_" + baseName, "false")
        End If

        jsList.Add(jsv)

        ' Java handler code for feed counter, feed updates, new feed, etc.
        jss = New JSCFunctions()


        ' The feed-handling script comes from the embedded resource rss_ticker2_js.txt. Each
        ' placeholder replaced below must exist in that text for the value to reach the page.
        Dim fileName As String = "rss_ticker2_js.txt"
        Dim defaultData As String = ""
        Dim c As String = EmbeddedResource.GetFile(fileName, defaultData)
        ' fName becomes $RSS_URL$. A non-demo http URL is used unchanged, the demo URL becomes the
        ' bundled topNews.xml, an empty value becomes the zone's generated XML, and a local path
        ' becomes its bare name under the prefix. These rules match GetOtherAdditionalFiles.
        Dim fName As String = Me.RssFeedFile

        ' This uses the same case-sensitive http test as GetOtherAdditionalFiles, so both decide
        ' the same way for any given value.
        If (Me.RssFeedFile.StartsWith("http") = True) Then
            If (IsDemoURL() = True) Then
                fName = outputFilePrefix + "topNews.xml"
            End If
        Else
            If (fName.Length = 0) Then
                fName = outputFilePrefix + baseName + ".xml"
            Else
                fName = outputFilePrefix + System.IO.Path.GetFileName(fName)
            End If
        End If

        ' Substitute values
        c = c.Replace("$WPC_NAME$", baseName)
        c = c.Replace("$RSS_URL$", fName)
        ' The integer arguments to Replace here and below are turned into their text form by late
        ' conversion.
        c = c.Replace("$FEED_RETRIES$", 3)


        Dim shortReset, feedReset As Integer

        shortReset = 5
        ' The update interval is turned into seconds and then divided by the rotation period in
        ' seconds. VB's "/" keeps the fraction, so 60 minutes with TimerMS 20500 gives 3600 / 20.5
        ' = 175.6, rounded to 176 ticks on assignment. A TimerMS of 0 makes the quotient infinite,
        ' and the conversion to Integer then throws.
        feedReset = 60 * Me.FeedUpdateMinutes

        ' Convert feedReset into counter for MP-500
        feedReset = feedReset / (Me.TimerMS / 1000)


        c = c.Replace("$SHORT_RESET$", shortReset)
        c = c.Replace("$FEED_RESET$", feedReset)
        c = c.Replace("$MAXCHARS$", Me.MaxCharacters.ToString())
        ' $UPDATE_MS$ gets the rotation period in milliseconds, while $FEED_RESET$ above is a
        ' count of ticks of that period.
        c = c.Replace("$UPDATE_MS$", Me.TimerMS)
        jss.AppendCode(c)

        jsList.Add(jss)

        Return jsList
    End Function

    Private Function IsDemoURL() As Boolean
        If (String.Compare(Me.RssFeedFile, "http://internaldemo", True) = 0) Then Return True
        Return False
    End Function

    '-----------------------------------------------------------------
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        ' Draws the editor preview: a background panel, then one text block for each enabled
        ' field, filled with sample text. Unlike GeneratedStyles, this works entirely in converted
        ' units and leaves disabled fields out of the layout.
        Dim x, y, height, width As Integer

        '================================
        x = cc.ConvertX(Me.LeftX)
        y = cc.ConvertY(Me.TopY)
        height = cc.ConvertHeight(Me.Height)
        width = cc.ConvertWidth(Me.Width)

        '================================
        ' background image
        Dim padd As LayoutPadding = cc.ConvertPadding(Me.TextPadding)
        ' Border size and radius are both scaled along X before they go to the panel.
        Dim bw As Integer = cc.ConvertWidth(Me.BorderSize)
        Dim br As Integer = cc.ConvertWidth(Me.BorderRadius)

        If (bw <> 0) Then
            padd.Left += bw : padd.Top += bw : padd.Right += bw : padd.Bottom += bw
        End If

        '================================
        ' background image
        If (Me.BackgroundImage.FileName.Length <> 0) Then
            ' The image is stretched to the full converted zone size and centered, and the border
            ' and radius are drawn by the panel call.
            gp.AddImagePanelWithBorder(x, y, width, height, Me.BackgroundImage, LayoutGraphicsPanel.imageResizeMode.width_and_height,
                                       LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor(), br, bw, Me.Opacity)
        Else
            If (GradientEnable = True) Then
                Dim lg As LayoutGradient = LayoutGradient.CreateLayoutGradient(GradientFirstColor.ToSystemColor(), GradientLastColor.ToSystemColor(), GradientMode)
                gp.AddPanelWithBorder(x, y, width, height, Me.BackgroundColor.ToSystemColor(), br, bw, Me.Opacity, lg)
            Else
                gp.AddPanelWithBorder(x, y, width, height, Me.BackgroundColor.ToSystemColor(), br, bw, Me.Opacity)
            End If
        End If

        '================================
        ' Sort vertical layout items
        '' Set positions
        Dim l1 As New List(Of Integer)
        ' Only enabled fields go into these lists, so the arrays may hold zero to four entries.
        ' With none enabled, both loops below do nothing and only the background is drawn.
        Dim l2 As New List(Of Opts)
        If (Me.MainTitleEnable = True) Then l1.Add(Me.MainTitleYOffset) : l2.Add(Opts.main_title_Y_offset)
        If (Me.ItemTitleEnable = True) Then l1.Add(Me.ItemTitleYOffset) : l2.Add(Opts.item_title_Y_offset)
        If (Me.DescriptionEnable = True) Then l1.Add(Me.DescriptionYOffset) : l2.Add(Opts.description_Y_offset)
        If (Me.PubDateEnable = True) Then l1.Add(Me.PubDateYOffset) : l2.Add(Opts.pubdate_Y_offset)
        Dim a1() As Integer = l1.ToArray()
        Dim a2() As Opts = l2.ToArray()

        ' Sort these two arrays together then the positions array will be in order
        Array.Sort(a1, a2)

        '================================
        ' text, title block
        Dim padding As LayoutPadding = Me.TextPadding.ConvertCoordinates(cc)
        ' The border width is added to the left and right text padding, which keeps text clear of
        ' the side borders. The top and bottom borders are handled through vBlockHeight and the Y
        ' offset instead.
        Dim textHMargin As Integer = cc.ConvertWidth(Me.BorderSize)
        padding.Left += textHMargin : padding.Right += textHMargin

        ' For example, a converted height of 200 with a 10px border leaves 180 for the fields.
        Dim vBlockHeight As Integer = height - textHMargin * 2
        Dim vBlockWidth As Integer = width

        ' Calculate positions and heights of fields
        Dim pos(3) As Integer
        Dim lpList() As LayoutTextProperties = New LayoutTextProperties(3) {}
        Dim textList() As String = New String(3) {}

        Dim o As Opts


        ' Layout the text
        Dim t As Integer = 0
        ' t follows the sorted order, so lpList, textList and pos line up with the sorted offsets.
        ' Array.Sort is not stable, so fields with equal offsets may come out in either order.
        For Each o In a2
            Select Case (o)
                Case Opts.main_title_Y_offset
                    lpList(t) = Me.MainTitleTextProperties.ConvertCoordinates(cc)
                    If (Me.UserDefinedMainTitle.Length <> 0) Then
                        textList(t) = Me.UserDefinedMainTitle
                    Else
                        textList(t) = "Main Title"
                    End If
                    ' Offsets are applied to the converted inner height. With the 180 above,
                    ' offsets 0 and 50 give positions 0 and 90, rounded on assignment to the
                    ' Integer.
                    pos(t) = vBlockHeight * Me.MainTitleYOffset / 100.0
                Case Opts.item_title_Y_offset
                    lpList(t) = Me.ItemTitleTextProperties.ConvertCoordinates(cc)
                    textList(t) = "Item Title"
                    pos(t) = vBlockHeight * Me.ItemTitleYOffset / 100.0
                Case Opts.pubdate_Y_offset
                    lpList(t) = Me.PubDateTextProperties.ConvertCoordinates(cc)
                    textList(t) = "Fri, 30 Apr 2010 10:21:05"
                    pos(t) = vBlockHeight * Me.PubDateYOffset / 100.0
                Case Opts.description_Y_offset
                    lpList(t) = Me.DescriptionTextProperties.ConvertCoordinates(cc)
                    textList(t) = "Description text"
                    pos(t) = vBlockHeight * Me.DescriptionYOffset / 100.0
            End Select

            t += 1
        Next

        ' posCount is the number of enabled fields, which is at most four, so pos and the other
        ' arrays sized 0 to 3 are never exceeded.
        Dim posCount As Integer = a2.Length
        t = 0
        Dim acount As Integer = 0

        ' Determine height to next field
        For Each ao In a2
            ' Each block is as tall as the gap to the next position, and the last reaches the
            ' bottom of the inner height. In the example, both blocks are 90 high. Two equal
            ' offsets give one block a height of zero.
            If (t < (posCount - 1)) Then
                acount = pos(t + 1) - pos(t)
            Else
                acount = vBlockHeight - pos(t)
            End If

            ' The top border is added to every field's Y, so in the example the blocks start at y
            ' + 10 and y + 100. The text background is transparent, so the panel drawn earlier
            ' shows through.
            gp.AddTextBlockWithOpacity(x, pos(t) + y + textHMargin, vBlockWidth, acount, Me.ForegroundColor, LayoutColor.TransparentColor(), textList(t), lpList(t), padding, True, Me.Opacity)
            t += 1
        Next
    End Sub

    '-----------------------------------------------------------------
    ' WebSite Support
    '
    Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
        ' MP-500 entry point. It passes -1 as the site type, which is not WEBSITE_MP700, so
        ' GeneratedStyles subtracts any border from the declared width and height.
        Dim wsc As New MP500Website.WebsiteComponents

        ' html generated first so the fields can be previewed correctly in HTML Preview document
        wsc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wsc.styles = GeneratedStyles(cc, outputFilePrefix, CType(-1, WebsiteCreator.WebSiteTypes))

        wsc.JSComponents = GetJSComponents(outputFilePrefix)

        ' The background image file goes first and the feed file is appended after it. The list
        ' from GetAdditionalFileList is extended in place.
        wsc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
        wsc.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))

        Return wsc
    End Function

    '-----------------------------------------------------------------
    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
        ' Lists the background image for output as a resizable copy. With a border, the copy is
        ' sized to the inner area, for example a height of 100 with a border of 5 resizes to
        ' ConvertHeight(90).
        Dim wfList As New List(Of WebFile)
        Dim wf As WebFile

        '================================
        ' background image
        Dim br As Integer = Me.BorderSize
        Dim padd As New LayoutPadding(br)

        If (Me.BackgroundImage.FileName.Length <> 0) Then
            Dim h, w As Integer

            ' The padding is built from BorderSize alone. Any non-zero All takes the shrinking
            ' branch, which subtracts both opposite sides.
            If (padd.All <> 0) Then
                h = cc.ConvertHeight(Me.Height - (padd.Top + padd.Bottom))
                w = cc.ConvertWidth(Me.Width - (padd.Left + padd.Right))
            Else
                h = cc.ConvertHeight(Me.Height)
                w = cc.ConvertWidth(Me.Width)
            End If

            Dim imgUrl As String = outputFilePrefix + System.IO.Path.GetFileName(Me.BackgroundImage.FileName)
            wf = WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName, imgUrl, h, w)
            wfList.Add(wf)
        End If

        Return wfList

    End Function


    '-----------------------------------------------------------------
    ' IExternalReferences support
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        ' Only the background image is reported as an external file. The feed path in RssFeedFile
        ' is not included.
        Dim efrList As New List(Of ExternalFileRef)
        Dim efr As ExternalFileRef

        '=================================================
        ' Check background image field
        If (Me.BackgroundImage.FileName.Length <> 0) Then
            efr = New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            efrList.Add(efr)
        End If

        Return efrList
    End Function

    ''' <summary>
    ''' Matches on the same "BackgroundImage" name that GetExternalRefs reports, so the two must
    ''' change together. Any other name is ignored.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        '=================================================
        ' Set background image field
        If (efr.Name = "BackgroundImage") Then
            Me.BackgroundImage.FileName = efr.FileName
        End If
    End Sub

    '-----------------------------------------------------------------
    ' MP-700 Website Support
    '
    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        ' MP-700 entry point. It passes WEBSITE_MP700, so the outer div keeps its full size even
        ' when a border is set.
        Dim wsc As New MP700Website.WebsiteComponents

        ' html generated first so the fields can be previewed correctly in HTML Preview document
        wsc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wsc.styles = GeneratedStyles(cc, outputFilePrefix,
                WebsiteCreator.WebSiteTypes.WEBSITE_MP700
                )

        '' Generate Javascript components
        wsc.JSComponents = GetJSComponents(outputFilePrefix)

        wsc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
        wsc.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))

        Return wsc
    End Function

    '-----------------------------------------------------------------
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        ' The base zone is adjusted first, then the padding and the four text property sets are
        ' replaced with converted copies. The Y offsets are percentages, so they need no
        ' conversion.
        MyBase.AdjustCoordinates(cc)
        Me.TextPadding = Me.TextPadding.ConvertCoordinates(cc)
        Me.BackgroundImagePadding = Me.BackgroundImagePadding.ConvertCoordinates(cc)

        Me.MainTitleTextProperties = Me.MainTitleTextProperties.ConvertCoordinates(cc)
        Me.ItemTitleTextProperties = Me.ItemTitleTextProperties.ConvertCoordinates(cc)
        Me.PubDateTextProperties = Me.PubDateTextProperties.ConvertCoordinates(cc)
        Me.DescriptionTextProperties = Me.DescriptionTextProperties.ConvertCoordinates(cc)
    End Sub

    '-----------------------------------------------------------------
    Private PropList As New List(Of LayoutZoneProperty)

    ''' <summary>
    ''' Registers one descriptor for each editable setting. Each descriptor's name must match a Case
    ''' in SetExtendedProperty and GetExtendedPropertyValue exactly, because the only link between
    ''' the three is this display string.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        '=============================
        '' Set up extended field
        Me.PropList.Add(New LayoutZoneProperty("Background Image", "Background Options", GetType(LayoutImage), CObj(Me.BackgroundImage), "Optional background image."))
        Me.PropList.Add(New LayoutZoneProperty("Background Color", "Background Options", GetType(LayoutColor), CObj(Me.BackgroundColor), "Background color."))
        Me.PropList.Add(New LayoutZoneProperty("RSS Url or File", "RSS Data", GetType(String), CObj(Me.RssFeedFile), "URL to desired news brief Rss feed or file containing Rss feed data. Use http://internaldemo for demo purposes ( RSS feed data is fake)."))
        Me.PropList.Add(New LayoutZoneProperty("Duration", "RSS Data", GetType(String), CObj(Me.TimerMS), "Time to rotate each Rss item in seconds."))
        Me.PropList.Add(New LayoutZoneProperty("Main Font Family", "Font Family", "Main Title Text Properties", GetType(String), CObj(Me.MainTitleTextProperties.FontFamily), "Font to use for text."))
        Me.PropList.Add(New LayoutZoneProperty("Main Font Size", "Font Size", "Main Title Text Properties", GetType(Integer), CObj(Me.MainTitleTextProperties.FontSize), "Size of text in pixels."))
        Me.PropList.Add(New LayoutZoneProperty("Main Font Style", "Font Style", "Main Title Text Properties", GetType(String), CObj(Me.MainTitleTextProperties.FontStyle), "Font style either Normal or Italic."))
        Me.PropList.Add(New LayoutZoneProperty("Main Font Weight", "Font Weight", "Main Title Text Properties", GetType(String), CObj(Me.MainTitleTextProperties.FontWeight), "Font weight either Normal or Bold."))
        Me.PropList.Add(New LayoutZoneProperty("Main Horizontal Alignment", "Horizontal Alignment", "Main Title Text Properties", GetType(LayoutTextProperties.HorizontalAlignments), CObj(Me.MainTitleTextProperties.AlignHoriz), "Horizontal text alignment either Center, Left, or Right."))
        Me.PropList.Add(New LayoutZoneProperty("Main Vertical Alignment", "Vertical Alignment", "Main Title Text Properties", GetType(LayoutTextProperties.VerticalAlignments), CObj(Me.MainTitleTextProperties.AlignVert), "Vertical text alignment either Middle, Top, or Bottom."))
        Me.PropList.Add(New LayoutZoneProperty("Main Title Location", "Main Title Options", GetType(Integer), CObj(Me.MainTitleYOffset), "Percentage of the Main Title field from top of RSS Area."))
        Me.PropList.Add(New LayoutZoneProperty("Main Title Enable", "Main Title Options", GetType(Boolean), CObj(Me.MainTitleEnable), "Enable or disable the Main Title field."))
        Me.PropList.Add(New LayoutZoneProperty("User Defined Title", "Main Title Options", GetType(String), CObj(Me.UserDefinedMainTitle), "If this is set, it will be used in place of Main Title (RSS Channel Title)."))
        Me.PropList.Add(New LayoutZoneProperty("Item Font Family", "Font Family", "Item Title Text Properties", GetType(String), CObj(Me.ItemTitleTextProperties.FontFamily), "Font to use for text."))
        Me.PropList.Add(New LayoutZoneProperty("Item Font Size", "Font Size", "Item Title Text Properties", GetType(Integer), CObj(Me.ItemTitleTextProperties.FontSize), "Size of text in pixels."))
        Me.PropList.Add(New LayoutZoneProperty("Item Font Style", "Font Style", "Item Title Text Properties", GetType(String), CObj(Me.ItemTitleTextProperties.FontStyle), "Font style either Normal or Italic."))
        Me.PropList.Add(New LayoutZoneProperty("Item Font Weight", "Font Weight", "Item Title Text Properties", GetType(String), CObj(Me.ItemTitleTextProperties.FontWeight), "Font weight either Normal or Bold."))
        Me.PropList.Add(New LayoutZoneProperty("Item Horizontal Alignment", "Horizontal Alignment", "Item Title Text Properties", GetType(LayoutTextProperties.HorizontalAlignments), CObj(Me.ItemTitleTextProperties.AlignHoriz), "Horizontal text alignment either Center, Left, or Right."))
        Me.PropList.Add(New LayoutZoneProperty("Item Vertical Alignment", "Vertical Alignment", "Item Title Text Properties", GetType(LayoutTextProperties.VerticalAlignments), CObj(Me.ItemTitleTextProperties.AlignVert), "Vertical text alignment either Middle, Top, or Bottom."))
        Me.PropList.Add(New LayoutZoneProperty("Item Title Location", "Item Title Options", GetType(Integer), CObj(Me.ItemTitleYOffset), "Percentage of the Item Title field from top of RSS Area."))
        Me.PropList.Add(New LayoutZoneProperty("Item Title Enable", "Item Title Options", GetType(Boolean), CObj(Me.ItemTitleEnable), "Enable or disable the Item Title field."))
        Me.PropList.Add(New LayoutZoneProperty("Description Font Family", "Font Family", "Description Text Properties", GetType(String), CObj(Me.DescriptionTextProperties.FontFamily), "Font to use for text."))
        Me.PropList.Add(New LayoutZoneProperty("Description Font Size", "Font Size", "Description Text Properties", GetType(Integer), CObj(Me.DescriptionTextProperties.FontSize), "Size of text in pixels."))
        Me.PropList.Add(New LayoutZoneProperty("Description Font Style", "Font Style", "Description Text Properties", GetType(String), CObj(Me.DescriptionTextProperties.FontStyle), "Font style either Normal or Italic."))
        Me.PropList.Add(New LayoutZoneProperty("Description Font Weight", "Font Weight", "Description Text Properties", GetType(String), CObj(Me.DescriptionTextProperties.FontWeight), "Font weight either Normal or Bold."))
        Me.PropList.Add(New LayoutZoneProperty("Description Horizontal Alignment", "Horizontal Alignment", "Description Text Properties", GetType(LayoutTextProperties.HorizontalAlignments), CObj(Me.DescriptionTextProperties.AlignHoriz), "Horizontal text alignment either Center, Left, or Right."))
        Me.PropList.Add(New LayoutZoneProperty("Description Vertical Alignment", "Vertical Alignment", "Description Text Properties", GetType(LayoutTextProperties.VerticalAlignments), CObj(Me.DescriptionTextProperties.AlignVert), "Vertical text alignment either Middle, Top, or Bottom."))
        Me.PropList.Add(New LayoutZoneProperty("Description Location", "Description Options", GetType(Integer), CObj(Me.DescriptionYOffset), "Percentage of the Description field from top of RSS Area."))
        Me.PropList.Add(New LayoutZoneProperty("Description Enable", "Description Options", GetType(Boolean), CObj(Me.DescriptionEnable), "Enable or disable the Description field."))
        Me.PropList.Add(New LayoutZoneProperty("Maximum Characters", "Description Options", GetType(Integer), CObj(Me.MaxCharacters), "The maximum characters to display at one time in the description field."))
        Me.PropList.Add(New LayoutZoneProperty("Pub Date Font Family", "Font Family", "Pub Date Text Properties", GetType(String), CObj(Me.PubDateTextProperties.FontFamily), "Font to use for text."))
        Me.PropList.Add(New LayoutZoneProperty("Pub Date Font Size", "Font Size", "Pub Date Text Properties", GetType(Integer), CObj(Me.PubDateTextProperties.FontSize), "Size of text in pixels."))
        Me.PropList.Add(New LayoutZoneProperty("Pub Date Font Style", "Font Style", "Pub Date Text Properties", GetType(String), CObj(Me.PubDateTextProperties.FontStyle), "Font style either Normal or Italic."))
        Me.PropList.Add(New LayoutZoneProperty("Pub Date Font Weight", "Font Weight", "Pub Date Text Properties", GetType(String), CObj(Me.PubDateTextProperties.FontWeight), "Font weight either Normal or Bold."))
        Me.PropList.Add(New LayoutZoneProperty("Pub Date Horizontal Alignment", "Horizontal Alignment", "Pub Date Text Properties", GetType(LayoutTextProperties.HorizontalAlignments), CObj(Me.PubDateTextProperties.AlignHoriz), "Horizontal text alignment either Center, Left, or Right."))
        Me.PropList.Add(New LayoutZoneProperty("Pub Date Vertical Alignment", "Vertical Alignment", "Pub Date Text Properties", GetType(LayoutTextProperties.VerticalAlignments), CObj(Me.PubDateTextProperties.AlignVert), "Vertical text alignment either Middle, Top, or Bottom."))
        Me.PropList.Add(New LayoutZoneProperty("Pub Date Location", "Pub Date Options", GetType(Integer), CObj(Me.PubDateYOffset), "Percentage of the Pub Date field from top of RSS Area."))
        Me.PropList.Add(New LayoutZoneProperty("Pub Date Enable", "Pub Date Options", GetType(Boolean), CObj(Me.PubDateEnable), "Enable or disable the Pub Date field."))
        Me.PropList.Add(New LayoutZoneProperty("Text Padding", "Overall Text Properties", GetType(LayoutPadding), CObj(Me.TextPadding), "Padding around text."))
        Me.PropList.Add(New LayoutZoneProperty("Text Color", "Overall Text Properties", GetType(LayoutColor), CObj(Me.ForegroundColor), "Text color."))
        Me.PropList.Add(New LayoutZoneProperty("Update Minutes", "RSS Data", GetType(Integer), CObj(Me.FeedUpdateMinutes), "Time cycle to udpate the feed from server in minutes. Should generally not be less than 10 minutes."))
        ' The description states the rule kept in GetOtherAdditionalFiles: this data is used only
        ' when the RSS URL or file is empty.
        Me.PropList.Add(New LayoutZoneProperty("Custom RSS Data", "RSS Data", GetType(String), CObj(Me.RSSData), "Custom Rss feed data. This data will be used for the feed if Rss Feed URL is blank."))

        Me.PropList.Add(New LayoutZoneProperty("Border Radius", "Style Options", GetType(Integer), CObj(Me.BorderRadius), "Radius of corners in pixels. (round corners) "))
        Me.PropList.Add(New LayoutZoneProperty("Opacity", "Style Options", GetType(Double), CObj(Me.Opacity), "How much the background shows through the zone. (0.0=transparent to 1.0=fully opaque)"))
        Me.PropList.Add(New LayoutZoneProperty("Border Size", "Style Options", GetType(Integer), CObj(Me.BorderSize), "Border size in pixels."))

        Me.PropList.Add(New LayoutZoneProperty("Video Overlay", "Overlay Options", GetType(Boolean), CObj(Me.VideoOverlay), "Set true if this zone is to be shown on top of the video zone."))

        Me.PropList.Add(New LayoutZoneProperty("Gradient First Color", "Background Options", GetType(LayoutColor), CObj(Me.GradientFirstColor), "Top color for vertical gradient, Left color for horizontal gradient."))
        Me.PropList.Add(New LayoutZoneProperty("Gradient Last Color", "Background Options", GetType(LayoutColor), CObj(Me.GradientLastColor), "Bottom color for vertical gradient, Right color for horizontal gradient."))
        Me.PropList.Add(New LayoutZoneProperty("Gradient Enabled", "Background Options", GetType(Boolean), CObj(Me.GradientEnable), "Set true if gradient is to be applied to background."))
        Me.PropList.Add(New LayoutZoneProperty("Gradient Mode", "Background Options", GetType(LayoutGradient.LayoutGradientMode), CObj(Me.GradientMode), "Options for displaying the gradient."))

    End Sub

    ''' <summary>
    ''' Returning True makes the editor use the descriptor list and the name-keyed accessors below.
    ''' </summary>
    Public Overrides Function SupportsExtendedProperties() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Assigns a value by display name. An unknown name matches no Case and is ignored without
    ''' error.
    ''' </summary>
    Public Overrides Sub SetExtendedProperty(ByVal name As String, ByVal value As Object)
        Select Case name
            Case "Background Image"
                Me.BackgroundImage = CType(value, LayoutImage)
            Case "Background Color"
                Me.BackgroundColor = CType(value, LayoutColor)
            Case "RSS Url or File"
                Me.RssFeedFile = CStr(value)
            Case "Duration"
                ' The editor works in seconds and the field in milliseconds, so 20.5 is stored as
                ' 20500. The late-bound multiply depends on the value being numeric.
                Me.TimerMS = value * 1000
            Case "Main Font Family"
                ' The font settings change the existing text property objects in place rather than
                ' replacing them.
                Me.MainTitleTextProperties.FontFamily = CStr(value)
            Case "Main Font Size"
                Me.MainTitleTextProperties.FontSize = CInt(value)
            Case "Main Font Style"
                Me.MainTitleTextProperties.FontStyle = CStr(value)
            Case "Main Font Weight"
                Me.MainTitleTextProperties.FontWeight = CStr(value)
            Case "Main Horizontal Alignment"
                Me.MainTitleTextProperties.AlignHoriz = CType(value, LayoutTextProperties.HorizontalAlignments)
            Case "Main Vertical Alignment"
                Me.MainTitleTextProperties.AlignVert = CType(value, LayoutTextProperties.VerticalAlignments)
            Case "Main Title Location"
                Me.MainTitleYOffset = CInt(value)
            Case "Main Title Enable"
                Me.MainTitleEnable = CBool(value)
            Case "User Defined Title"
                Me.UserDefinedMainTitle = CStr(value)
            Case "Item Font Family"
                Me.ItemTitleTextProperties.FontFamily = CStr(value)
            Case "Item Font Size"
                Me.ItemTitleTextProperties.FontSize = CInt(value)
            Case "Item Font Style"
                Me.ItemTitleTextProperties.FontStyle = CStr(value)
            Case "Item Font Weight"
                Me.ItemTitleTextProperties.FontWeight = CStr(value)
            Case "Item Horizontal Alignment"
                Me.ItemTitleTextProperties.AlignHoriz = CType(value, LayoutTextProperties.HorizontalAlignments)
            Case "Item Vertical Alignment"
                Me.ItemTitleTextProperties.AlignVert = CType(value, LayoutTextProperties.VerticalAlignments)
            Case "Item Title Location"
                Me.ItemTitleYOffset = CInt(value)
            Case "Item Title Enable"
                Me.ItemTitleEnable = CBool(value)
            Case "Description Font Family"
                Me.DescriptionTextProperties.FontFamily = CStr(value)
            Case "Description Font Size"
                Me.DescriptionTextProperties.FontSize = CInt(value)
            Case "Description Font Style"
                Me.DescriptionTextProperties.FontStyle = CStr(value)
            Case "Description Font Weight"
                Me.DescriptionTextProperties.FontWeight = CStr(value)
            Case "Description Horizontal Alignment"
                Me.DescriptionTextProperties.AlignHoriz = CType(value, LayoutTextProperties.HorizontalAlignments)
            Case "Description Vertical Alignment"
                Me.DescriptionTextProperties.AlignVert = CType(value, LayoutTextProperties.VerticalAlignments)
            Case "Description Location"
                Me.DescriptionYOffset = CInt(value)
            Case "Description Enable"
                Me.DescriptionEnable = CBool(value)
            Case "Maximum Characters"
                Me.MaxCharacters = CInt(value)
            Case "Pub Date Font Family"
                Me.PubDateTextProperties.FontFamily = CStr(value)
            Case "Pub Date Font Size"
                Me.PubDateTextProperties.FontSize = CInt(value)
            Case "Pub Date Font Style"
                Me.PubDateTextProperties.FontStyle = CStr(value)
            Case "Pub Date Font Weight"
                Me.PubDateTextProperties.FontWeight = CStr(value)
            Case "Pub Date Horizontal Alignment"
                Me.PubDateTextProperties.AlignHoriz = CType(value, LayoutTextProperties.HorizontalAlignments)
            Case "Pub Date Vertical Alignment"
                Me.PubDateTextProperties.AlignVert = CType(value, LayoutTextProperties.VerticalAlignments)
            Case "Pub Date Location"
                Me.PubDateYOffset = CInt(value)
            Case "Pub Date Enable"
                Me.PubDateEnable = CBool(value)
            Case "Text Padding"
                Me.TextPadding = CType(value, LayoutPadding)
            Case "Text Color"
                Me.ForegroundColor = CType(value, LayoutColor)
            Case "Update Minutes"
                Me.FeedUpdateMinutes = CInt(value)
            Case "Custom RSS Data"
                Me.RSSData = CStr(value)
            Case "Border Radius"
                Me.BorderRadius = CInt(value)
            Case "Opacity"
                Me.Opacity = CDbl(value)
            Case "Border Size"
                Me.BorderSize = CInt(value)
            Case "Video Overlay"
                Me.VideoOverlay = CBool(value)

            Case "Gradient First Color"
                Me.GradientFirstColor = CType(value, LayoutColor)
            Case "Gradient Last Color"
                Me.GradientLastColor = CType(value, LayoutColor)
            Case "Gradient Enabled"
                Me.GradientEnable = CBool(value)
            Case "Gradient Mode"
                Me.GradientMode = CType(value, LayoutGradient.LayoutGradientMode)

        End Select
    End Sub

    ''' <summary>
    ''' Returns the list built in the constructor itself, not a copy.
    ''' </summary>
    Public Overrides Function GetExtendedPropertyDescriptors() As List(Of LayoutZoneProperty)
        Return Me.PropList
    End Function

    ''' <summary>
    ''' Reads each descriptor's current value through GetExtendedPropertyValue. A null value,
    ''' including the Nothing returned for a name with no Case, is left out of the dictionary.
    ''' </summary>
    Public Overrides Function GetExtendedPropertyValues() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)
        For Each p As LayoutZoneProperty In Me.PropList
            Dim val As Object = Me.GetExtendedPropertyValue(p.Name)
            ' Without this check, a setting whose value is Nothing would be added with a null
            ' entry.
            If (IsNothing(val) = False) Then
                d.Add(p.Name, val)
            End If
        Next
        Return d
    End Function

    ''' <summary>
    ''' The reverse of SetExtendedProperty, using the same names and units.
    ''' </summary>
    Public Overrides Function GetExtendedPropertyValue(ByVal name As String) As Object
        Select Case name
            Case "Background Image"
                Return Me.BackgroundImage
            Case "Background Color"
                Return Me.BackgroundColor
            Case "RSS Url or File"
                Return Me.RssFeedFile
            Case "Duration"
                ' Returns seconds as a Double, so 20500 comes back as 20.5, the same unit
                ' SetExtendedProperty expects.
                Return Me.TimerMS / 1000.0
            Case "Main Font Family"
                Return Me.MainTitleTextProperties.FontFamily
            Case "Main Font Size"
                Return Me.MainTitleTextProperties.FontSize
            Case "Main Font Style"
                Return Me.MainTitleTextProperties.FontStyle
            Case "Main Font Weight"
                Return Me.MainTitleTextProperties.FontWeight
            Case "Main Horizontal Alignment"
                Return Me.MainTitleTextProperties.AlignHoriz
            Case "Main Vertical Alignment"
                Return Me.MainTitleTextProperties.AlignVert
            Case "Main Title Location"
                Return Me.MainTitleYOffset
            Case "Main Title Enable"
                Return Me.MainTitleEnable
            Case "User Defined Title"
                Return Me.UserDefinedMainTitle
            Case "Item Font Family"
                Return Me.ItemTitleTextProperties.FontFamily
            Case "Item Font Size"
                Return Me.ItemTitleTextProperties.FontSize
            Case "Item Font Style"
                Return Me.ItemTitleTextProperties.FontStyle
            Case "Item Font Weight"
                Return Me.ItemTitleTextProperties.FontWeight
            Case "Item Horizontal Alignment"
                Return Me.ItemTitleTextProperties.AlignHoriz
            Case "Item Vertical Alignment"
                Return Me.ItemTitleTextProperties.AlignVert
            Case "Item Title Location"
                Return Me.ItemTitleYOffset
            Case "Item Title Enable"
                Return Me.ItemTitleEnable
            Case "Description Font Family"
                Return Me.DescriptionTextProperties.FontFamily
            Case "Description Font Size"
                Return Me.DescriptionTextProperties.FontSize
            Case "Description Font Style"
                Return Me.DescriptionTextProperties.FontStyle
            Case "Description Font Weight"
                Return Me.DescriptionTextProperties.FontWeight
            Case "Description Horizontal Alignment"
                Return Me.DescriptionTextProperties.AlignHoriz
            Case "Description Vertical Alignment"
                Return Me.DescriptionTextProperties.AlignVert
            Case "Description Location"
                Return Me.DescriptionYOffset
            Case "Description Enable"
                Return Me.DescriptionEnable
            Case "Maximum Characters"
                Return Me.MaxCharacters
            Case "Pub Date Font Family"
                Return Me.PubDateTextProperties.FontFamily
            Case "Pub Date Font Size"
                Return Me.PubDateTextProperties.FontSize
            Case "Pub Date Font Style"
                Return Me.PubDateTextProperties.FontStyle
            Case "Pub Date Font Weight"
                Return Me.PubDateTextProperties.FontWeight
            Case "Pub Date Horizontal Alignment"
                Return Me.PubDateTextProperties.AlignHoriz
            Case "Pub Date Vertical Alignment"
                Return Me.PubDateTextProperties.AlignVert
            Case "Pub Date Location"
                Return Me.PubDateYOffset
            Case "Pub Date Enable"
                Return Me.PubDateEnable
            Case "Text Padding"
                Return Me.TextPadding
            Case "Text Color"
                Return Me.ForegroundColor
            Case "Update Minutes"
                Return Me.FeedUpdateMinutes
            Case "Custom RSS Data"
                Return Me.RSSData
            Case "Border Radius"
                Return Me.BorderRadius
            Case "Opacity"
                Return Me.Opacity
            Case "Border Size"
                Return Me.BorderSize
            Case "Video Overlay"
                Return Me.VideoOverlay

            Case "Gradient First Color"
                Return Me.GradientFirstColor
            Case "Gradient Last Color"
                Return Me.GradientLastColor
            Case "Gradient Enabled"
                Return Me.GradientEnable
            Case "Gradient Mode"
                Return Me.GradientMode
        End Select
        ' An unknown name falls through to Nothing, which GetExtendedPropertyValues then skips.
        Return Nothing
    End Function

    '-----------------------------------------------------------------
    ' MP-700 Website
    '
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        ' Generic entry point. It passes the caller's site type straight to GeneratedStyles, so
        ' the MP-700 sizing rule applies only when websiteType is WEBSITE_MP700. boptsMask and
        ' EditMode are accepted but do not affect the output.
        Dim wsc As New WebsiteComponents

        ' html generated first so the fields can be previewed correctly in HTML Preview document
        wsc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wsc.styles = GeneratedStyles(cc, outputFilePrefix, websiteType)

        ' An HTML preview gets no script components, so it shows only the placeholder text from
        ' GeneratedHTML. The background image and feed files are still listed.
        If (websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW) Then
            ' Generate Javascript components
            wsc.JSComponents = GetJSComponents(outputFilePrefix)
        End If

        wsc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
        wsc.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))

        Return wsc

    End Function

End Class
