''' <summary>
''' A layout zone that shows an RSS feed's main title, item title, description and publication date
''' as four stacked text blocks, both as an editor preview and as generated web content.
''' GeneratedHTML fills an embedded HTML template with positions and fonts, GetJSComponents fills an
''' embedded script template with the feed location and timing, and the two file-list methods supply
''' the background image and feed XML the page loads. All three website entry points assemble these
''' same pieces. Both renderers sort the blocks by their Y offsets, which are percentages of the
''' zone height, and give each block the height up to the next one. The feed file name written into
''' the script must match the name under which the feed file is exported.
''' </summary>
Public Class LZRSSFeedScroller
    Inherits LayoutZone
    Implements IMP500Website
    Implements IMP700Website
    Implements IExternalReferences
    Implements IWebsiteCreator

    Enum FeedDisplayOptions
        description_only
        description_plus_feed_title
        description_plus_user_defined_title
    End Enum

    ''' <summary>
    ''' Option keys; within this class only the four Y-offset members are used, as labels that
    ''' AddToGraphicsPanel sorts together with the enabled blocks' offsets.
    ''' </summary>
    Private Enum Opts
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

        rss_data   'not user-editable
    End Enum


    'user-set options
    Public BackgroundImage As LayoutImage = New LayoutImage()
    ''' <summary>
    ''' Inset of the background image from the zone edges; when nonzero, GeneratedHTML positions the
    ''' image at its left and top values and GetAdditionalFileList shrinks the exported image by all
    ''' four sides.
    ''' </summary>
    Public BackgroundImagePadding As New LayoutPadding(0)
    ''' <summary>
    ''' Feed source in three forms: empty means RSSData is exported as the zone's own .xml file,
    ''' text starting with "http" is used as a URL (only the demo address gets a bundled copy), and
    ''' anything else is a local file copied next to the page.
    ''' </summary>
    Public RssFeedFile As String = ""

    ''' <summary>
    ''' Script update interval in milliseconds; besides filling $UPDATE_MS$, it is the divisor that
    ''' turns FeedUpdateMinutes into a tick count.
    ''' </summary>
    Public TimerMS As Integer = 20500
    Public MainTitleTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.left, LayoutTextProperties.VerticalAlignments.top)
    ''' <summary>
    ''' Y offsets are percentages of the zone height, not coordinates, which is why
    ''' AdjustCoordinates leaves them unchanged; the defaults 0, 25, 50 and 75 stack the four blocks
    ''' in quarters.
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
    ''' Substituted into the script template as $MAXCHARS$.
    ''' </summary>
    Public MaxCharacters As Integer = 200

    Public FeedUpdateMinutes As Integer = 60

    Public UserDefinedMainTitle As String = ""
    ''' <summary>
    ''' Feed XML text exported as the zone's own .xml file when RssFeedFile is empty.
    ''' </summary>
    Public RSSData As String = ""


    ''' <summary>
    ''' Builds the zone's HTML from an embedded template: the background style, four text blocks
    ''' ordered by Y offset with their tops, heights and fonts, then the box position and colours.
    ''' All four blocks are emitted whatever their enable flags are; those flags reach the page only
    ''' as script variables.
    ''' </summary>
    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim bgattrib As String = ""
        Dim bgStyle As String = ""
        Dim boxHeight As Integer
        Dim boxWidth As Integer
        Dim boxLeft As Integer
        Dim boxTop As Integer
        Dim textString() As String
        Dim textAlign() As String
        Dim vertAlign() As String
        Dim fontFamily() As String
        Dim fontSize() As String
        Dim fontWeight() As String
        Dim fontStyle() As String
        Dim pad As LayoutPadding
        Dim wpc_name As String = WebsiteUtil.WebSafeName(MyBase.Name)
        Dim html As String = ""
        Dim sortValues() As Integer
        Dim sortLabels() As Integer

        ' Label codes for main title, item title, description and pubdate; they travel with the
        ' offsets through the sort, so each slot knows which block it holds.
        Dim t As Integer = 1
        Dim ic As Integer = 2
        Dim d As Integer = 3
        Dim p As Integer = 4

        ' Zone geometry converted to output coordinates; the text tops below are computed from
        ' this converted height.
        boxWidth = cc.ConvertWidth(MyBase.Width)
        boxHeight = cc.ConvertHeight(MyBase.Height)
        boxTop = cc.ConvertY(MyBase.TopY)
        boxLeft = cc.ConvertX(MyBase.LeftX)

        html = EmbeddedResource.GetFile("rss_ticker_customizable_html.txt", "")

        ' With an image, the CSS url uses the same prefix plus file name that
        ' GetAdditionalFileList gives the exported image, and background-position is written only
        ' when padding is set. Without an image, a transparent colour yields no background style
        ' at all.
        If BackgroundImage.FileName.Length <> 0 Then
            bgattrib = outputFilePrefix & System.IO.Path.GetFileName(BackgroundImage.FileName)
            If BackgroundImagePadding.All = 0 Then
                bgStyle = String.Format("background-image:url({0}); background-repeat:no-repeat; background-color:{1};", bgattrib, MyBase.BackgroundColor.ToHTMLHex)
            Else
                bgStyle = String.Format("background-image:url({0}); background-repeat:no-repeat; background-position:{1}px {2}px; background-color:{3};", bgattrib, cc.ConvertX(BackgroundImagePadding.Left), cc.ConvertY(BackgroundImagePadding.Top), MyBase.BackgroundColor.ToHTMLHex)
            End If
        Else
            If MyBase.BackgroundColor.IsTransparent Then
                bgStyle = ""
            Else
                bgStyle = "background:" & MyBase.BackgroundColor.ToHTMLHex & ";"
            End If
        End If

        'create sort arrays for text values
        sortValues = New Integer(3) {Me.MainTitleYOffset, Me.ItemTitleYOffset, Me.DescriptionYOffset, Me.PubDateYOffset}
        sortLabels = New Integer(3) {t, ic, d, p}
        ' Keys and labels are sorted together: offsets {60,0,30,90} for main, item, description
        ' and pubdate become {0,30,60,90}, and the labels become {2,3,1,4}. Array.Sort is not
        ' stable, so blocks with equal offsets have no fixed order.
        Array.Sort(sortValues, sortLabels)  'sort both arrays using sortValues as the key

        Dim curHeight As Integer = boxHeight
            Dim nextYOffset As Integer
            Dim textHeight As Integer
            Dim textWidth As Integer = boxWidth
            Dim textTops() As Integer
            Dim textIDs() As String
            Dim index As Integer
            Dim t2 As Integer

            ReDim textTops(3)
            ReDim textIDs(3)
            ReDim textAlign(3)
            ReDim vertAlign(3)
            ReDim fontFamily(3)
            ReDim fontSize(3)
            ReDim fontWeight(3)
            ReDim fontStyle(3)
            ReDim textString(3)

        ' t2 is the slot index in sorted order; slot n fills the template symbols numbered n+1.
        t2 = 0
        For Each sortLabel As Integer In sortLabels
            Select Case sortLabel
                Case t
                    ' The Double result of the percentage is rounded on assignment to Integer; for
                    ' example, a height of 150 at 25% gives 37.5, which is stored as 38.
                    textTops(t2) = curHeight * Me.MainTitleYOffset / 100

                    textAlign(t2) = Me.MainTitleTextProperties.AlignHoriz
                    vertAlign(t2) = Me.MainTitleTextProperties.AlignVert
                    fontFamily(t2) = Me.MainTitleTextProperties.FontFamily
                    fontSize(t2) = cc.ConvertHeight(Me.MainTitleTextProperties.FontSize)

                    fontWeight(t2) = Me.MainTitleTextProperties.FontWeight
                    fontStyle(t2) = Me.MainTitleTextProperties.FontStyle
                    textIDs(t2) = "mainTitle_" & wpc_name
                    ' Only the main title carries text in the markup, and only when a user-defined
                    ' title is set; the other slots start empty.
                    If Me.UserDefinedMainTitle.Length <> 0 Then
                        textString(t2) = Me.UserDefinedMainTitle
                    Else
                        textString(t2) = ""
                    End If

                Case ic
                    textTops(t2) = curHeight * Me.ItemTitleYOffset / 100
                    textAlign(t2) = Me.ItemTitleTextProperties.AlignHoriz
                    vertAlign(t2) = Me.ItemTitleTextProperties.AlignVert
                    fontFamily(t2) = Me.ItemTitleTextProperties.FontFamily
                    fontSize(t2) = cc.ConvertHeight(Me.ItemTitleTextProperties.FontSize)

                    fontWeight(t2) = Me.ItemTitleTextProperties.FontWeight
                    fontStyle(t2) = Me.ItemTitleTextProperties.FontStyle
                    textIDs(t2) = "itemTitle_" & wpc_name
                    textString(t2) = ""

                Case p
                    textTops(t2) = curHeight * Me.PubDateYOffset / 100
                    textAlign(t2) = Me.PubDateTextProperties.AlignHoriz
                    vertAlign(t2) = Me.PubDateTextProperties.AlignVert
                    fontFamily(t2) = Me.PubDateTextProperties.FontFamily

                    fontSize(t2) = cc.ConvertHeight(Me.PubDateTextProperties.FontSize)

                    fontWeight(t2) = Me.PubDateTextProperties.FontWeight
                    fontStyle(t2) = Me.PubDateTextProperties.FontStyle
                    textIDs(t2) = "pubDate_" & wpc_name
                    textString(t2) = ""

                Case d
                    textTops(t2) = curHeight * Me.DescriptionYOffset / 100
                    textAlign(t2) = Me.DescriptionTextProperties.AlignHoriz
                    vertAlign(t2) = Me.DescriptionTextProperties.AlignVert
                    fontFamily(t2) = Me.DescriptionTextProperties.FontFamily

                    fontSize(t2) = cc.ConvertHeight(Me.DescriptionTextProperties.FontSize)

                    fontWeight(t2) = Me.DescriptionTextProperties.FontWeight
                    fontStyle(t2) = Me.DescriptionTextProperties.FontStyle
                    textIDs(t2) = "description_" & wpc_name
                    textString(t2) = ""

            End Select
            t2 += 1

        Next

        ' Each placeholder is replaced by its slot's value; Integer values become strings through
        ' implicit conversion.
        For index = 0 To 3
            t2 = index + 1 'adjust symbol index to 1-based
            html = html.Replace("$TEXT" & t2 & "_TOPY$", textTops(index))
            html = html.Replace("$TEXTALIGN" & t2 & "$", textAlign(index))
            html = html.Replace("$VERTALIGN" & t2 & "$", vertAlign(index))
            html = html.Replace("$FONTFAMILY" & t2 & "$", fontFamily(index))
            html = html.Replace("$FONTSIZE" & t2 & "$", fontSize(index))
            html = html.Replace("$FONTWEIGHT" & t2 & "$", fontWeight(index))
            html = html.Replace("$FONTSTYLE" & t2 & "$", fontStyle(index))
            html = html.Replace("$TEXT" & t2 & "_ID$", textIDs(index))
            html = html.Replace("$TEXT" & t2 & "$", textString(index))

            ' A slot's height runs to the next slot's top, and the last slot's height runs to the
            ' zone bottom; for example, a height of 200 with offsets 0/25/50/75 gives tops 0, 50,
            ' 100 and 150 and four heights of 50.
            If index < 3 Then
                nextYOffset = textTops(index + 1)
                html = html.Replace("$TEXT" & t2 & "_HEIGHT$", textTops(index + 1) - textTops(index))
            Else
                nextYOffset = curHeight
            End If
            html = html.Replace("$TEXT" & t2 & "_HEIGHT$", nextYOffset - textTops(index))

        Next

        ' Each block spans the full converted zone width.
        html = html.Replace("$TEXT_WIDTH$", textWidth)

        html = html.Replace("$BACKGROUND_STYLE$", bgStyle)
        html = html.Replace("$WIDTH$", boxWidth)
        html = html.Replace("$HEIGHT$", boxHeight)
        html = html.Replace("$TOPY$", boxTop)
        html = html.Replace("$LEFTX$", boxLeft)
        html = html.Replace("$BGCOLOR$", MyBase.BackgroundColor.ToHTMLHex)
        html = html.Replace("$FGCOLOR$", MyBase.ForegroundColor.ToHTMLHex)
        html = html.Replace("$WPC_NAME$", wpc_name)
        ' Text padding is converted to output coordinates and rendered as a style string for the
        ' $PADDING_STYLE$ placeholder.
        Dim textPad As String = WebsiteUtil.MakePaddingStyle(cc.ConvertPadding(Me.TextPadding))

        html = html.Replace("$PADDING_STYLE$", textPad)

        Return html

    End Function


    ''' <summary>
    ''' Lists the feed XML the page needs, under the same names GetJSComponents writes into the
    ''' script. A non-demo http URL adds nothing, since the script is given that URL directly.
    ''' </summary>
    Private Function GetOtherAdditionalFiles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
        Dim l As New List(Of WebFile)
        Dim wf As WebFile
        Dim outFile As String = ""

        ' Empty source: the stored RSSData text becomes a generated file named after the zone.
        If Me.RssFeedFile.Length = 0 Then
            outFile = outputFilePrefix & WebsiteUtil.WebSafeName(MyBase.Name) & ".xml"
            wf = WebFile.CreateStringDataWebFile(outFile, Me.RSSData)
            l.Add(wf)

        ElseIf Me.RssFeedFile.StartsWith("http") Then
            If IsDemoURL() Then
                Dim html As String



                ' The demo address is served from the bundled topNews.xml, exported under the
                ' prefix so the script can load it locally.
                html = EmbeddedResource.GetFile("topNews.xml", "")
                outFile = outputFilePrefix & "topNews.xml"
                wf = WebFile.CreateStringDataWebFile(outFile, html)
                l.Add(wf)

            End If

        ElseIf Me.RssFeedFile.Length <> 0 Then
            ' A local feed file is copied under its bare file name, matching the $RSS_URL$ value
            ' built in GetJSComponents.
            outFile = outputFilePrefix & System.IO.Path.GetFileName(Me.RssFeedFile)

            wf = WebFile.CreateWebFile(Me.RssFeedFile, outFile)
            l.Add(wf)
        End If


        Return l
    End Function

    ''' <summary>
    ''' Builds the script pieces for the page: an XML request helper, a one-shot start timer,
    ''' per-zone shared state, and the feed script filled from an embedded template.
    ''' </summary>
    Private Function GetJSComponents(ByVal outputFilePrefix As String) As List(Of JSComponent)
        Dim c As New List(Of JSComponent)
        Dim jsFunc As JSCFunctions
        Dim jscTimer As JSCTimer
        Dim jsVars As JSCSharedVars
        Dim wpc_name As String = WebsiteUtil.WebSafeName(MyBase.Name)
        Dim jscXMLRequest As JSCXMLRequestChain
        Dim jcsFunc1 As String
        Dim outFileName As String
        Dim feedReset As Integer
        Dim shortReset As Integer

        jscXMLRequest = New JSCXMLRequestChain
        c.Add(jscXMLRequest)

        jscTimer = New JSCTimer
        ' The timer fires once, 5.5 s after start; its handler name carries the zone suffix, the
        ' same suffix substituted into the script template as $WPC_NAME$.
        jscTimer.HandlerName = "getFeed_" & wpc_name
        jscTimer.TimerMS = 5500
        jscTimer.OneTime = True
        c.Add(jscTimer)

        ' Every shared variable is suffixed with the zone's web-safe name, so several feed zones
        ' on one page keep separate state.
        jsVars = New JSCSharedVars
        jsVars.AddVar("currentItem_" & wpc_name, "0")
        jsVars.AddVar("pgCount_" & wpc_name, "0")
        jsVars.AddVar("pgStart_" & wpc_name, "0")
        jsVars.AddVar("resp_valid_" & wpc_name, "false")
        jsVars.AddVar("feedCounter_" & wpc_name, "0")
        jsVars.AddVar("root_" & wpc_name, "null")
        jsVars.AddVar("channels_" & wpc_name, "null")
        jsVars.AddVar("items_" & wpc_name, "null")
        jsVars.AddVar(wpc_name & "_Minute", "true")

        ' Enable flags are written as JavaScript boolean literals; this is the only place they
        ' affect the generated page.
        If Me.MainTitleEnable Then
            jsVars.AddVar("bMainTitle_" & wpc_name, "true")
        Else
            jsVars.AddVar("bMainTitle_" & wpc_name, "false")
        End If

        If Me.ItemTitleEnable Then
            jsVars.AddVar("bItemTitle_" & wpc_name, "true")
        Else
            jsVars.AddVar("bItemTitle_" & wpc_name, "false")
        End If

        If Me.DescriptionEnable Then
            jsVars.AddVar("bDescription_" & wpc_name, "true")
        Else
            jsVars.AddVar("bDescription_" & wpc_name, "false")
        End If

        If Me.PubDateEnable Then
            jsVars.AddVar("bPubDate_" & wpc_name, "true")
        Else
            jsVars.AddVar("bPubDate_" & wpc_name, "false")
        End If

        c.Add(jsVars)

        jsFunc = New JSCFunctions
        jcsFunc1 = EmbeddedResource.GetFile("rss_ticker_customizable_js1.txt", "")
        ' The URL given to the script follows the same three cases as GetOtherAdditionalFiles; a
        ' non-demo http URL is passed through unchanged.
        outFileName = Me.RssFeedFile

        If Me.RssFeedFile.StartsWith("http") Then
            If IsDemoURL() Then
                outFileName = outputFilePrefix & "topNews.xml"
            End If
        Else
            If outFileName.Length = 0 Then
                outFileName = outputFilePrefix & wpc_name & ".xml"
            Else
                outFileName = outputFilePrefix & System.IO.Path.GetFileName(outFileName)
            End If
        End If

        jcsFunc1 = jcsFunc1.Replace("$WPC_NAME$", wpc_name)
        jcsFunc1 = jcsFunc1.Replace("$RSS_URL$", outFileName)
        ' The retry count and the short reset are fixed values, not user options.
        jcsFunc1 = jcsFunc1.Replace("$FEED_RETRIES$", 3)

        'create counters for resets
        shortReset = CInt(5)

        'create counters for resets
        feedReset = 60 * Me.FeedUpdateMinutes

        ' Converts the update period into timer ticks: 60 minutes is 3600 s, and at the default
        ' 20500 ms that is 3600 / 20.5 = 175.6, which CInt rounds to 176. A TimerMS of zero makes
        ' the divisor zero, and CInt then throws an OverflowException on the infinite result.
        feedReset = CInt(feedReset / (Me.TimerMS / 1000))

        jcsFunc1 = jcsFunc1.Replace("$SHORT_RESET$", shortReset)
        jcsFunc1 = jcsFunc1.Replace("$FEED_RESET$", feedReset)

        jcsFunc1 = jcsFunc1.Replace("$MAXCHARS$", Me.MaxCharacters.ToString)
        jcsFunc1 = jcsFunc1.Replace("$UPDATE_MS$", Me.TimerMS)

        jsFunc.AppendCode(jcsFunc1)
        c.Add(jsFunc)

        Return c
    End Function

    ''' <summary>
    ''' True only for the fixed demo address, compared case-insensitively with String.Compare.
    ''' </summary>
    Private Function IsDemoURL() As Boolean

        If String.Compare(Me.RssFeedFile, "http://internaldemo", True) = 0 Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Draws the editor preview: a blank panel in the background colour, the background image
    ''' fitted inside its padding, then one text panel per enabled block with sample text, stacked
    ''' by Y offset inside the text padding.
    ''' </summary>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)

        Dim x As Integer = cc.ConvertX(MyBase.LeftX)
        Dim y As Integer = cc.ConvertY(MyBase.TopY)
        Dim panelHeight As Integer = cc.ConvertHeight(Me.Height)
        Dim panelWidth As Integer = cc.ConvertWidth(Me.Width)
        Dim pad As LayoutPadding
        Dim v1, v2 As Integer

        gp.AddBlankPanel(x, y, panelWidth, panelHeight, MyBase.BackgroundColor.ToSystemColor)

        If Me.BackgroundImage.FileName.Length <> 0 Then
            pad = Me.BackgroundImagePadding.ConvertCoordinates(cc)
            ' The image is resized to the padded rectangle; for example, a 300-wide panel with 10
            ' left and 20 right padding gets a 270-wide image starting 10 in.
            gp.AddImagePanel(x + pad.Left, y + pad.Top, panelWidth - (pad.Left + pad.Right), panelHeight - (pad.Top + pad.Bottom), Me.BackgroundImage, LayoutGraphicsPanel.imageResizeMode.width_and_height, LayoutGraphicsPanel.imageAlign.center, MyBase.BackgroundColor.ToSystemColor)
        End If

        Dim textHeight As Integer
        Dim boxHeight As Integer
        Dim boxWidth As Integer
        Dim textWidth As Integer
        Dim textTops() As Integer
        Dim textLabels() As String
        Dim textIDs() As String
        Dim textAligns() As String
        Dim fontFamilies() As String
        Dim fontSizes() As String
        Dim fontWeights() As String
        Dim vertAligns() As String
        Dim fontStyles() As String
        Dim fonts() As LayoutTextProperties
        Dim strings() As String
        Dim textCount As Integer
        Dim numText As Integer

        Dim selectedFontFamily As LayoutGraphicsPanel.FontFamilies = LayoutGraphicsPanel.FontFamilies.SansSerif
        Dim selectedFontStyle As LayoutGraphicsPanel.FontStyles = LayoutGraphicsPanel.FontStyles.Normal


        'create sort arrays for text values
        Dim chosenYOffsets As New List(Of Integer)
        ' Unlike GeneratedHTML, only enabled blocks enter the sort, so the count here ranges from
        ' zero to four, and the later loops run over that count.
        Dim chosenOpts As New List(Of Opts)
        If Me.MainTitleEnable Then
            chosenYOffsets.Add(Me.MainTitleYOffset)
            chosenOpts.Add(Opts.main_title_Y_offset)
        End If
        If Me.ItemTitleEnable Then
            chosenYOffsets.Add(Me.ItemTitleYOffset)
            chosenOpts.Add(Opts.item_title_Y_offset)
        End If
        If Me.DescriptionEnable Then
            chosenYOffsets.Add(Me.DescriptionYOffset)
            chosenOpts.Add(Opts.description_Y_offset)
        End If
        If Me.PubDateEnable Then
            chosenYOffsets.Add(Me.PubDateYOffset)
            chosenOpts.Add(Opts.pubdate_Y_offset)
        End If
        Dim ySortVals As Integer() = chosenYOffsets.ToArray
        Dim optSortVals As Opts() = chosenOpts.ToArray
        ' Opts values serve as the labels and are reordered with their offsets.
        Array.Sort(ySortVals, optSortVals)  'sort both arrays using sortValues as the key

        pad = Me.TextPadding.ConvertCoordinates(cc)


        ' Text tops are percentages of the padded box height and are shifted by pad.Top when
        ' drawn.
        boxHeight = panelHeight - (pad.Top + pad.Bottom)
        boxWidth = panelWidth - (pad.Left + pad.Right)

        ReDim textTops(3)
        ReDim textLabels(3)
        ReDim textIDs(3)
        ReDim textAligns(3)
        ReDim vertAligns(3)
        ReDim fontFamilies(3)
        ReDim fontSizes(3)
        ReDim fontWeights(3)
        ReDim fontStyles(3)
        ReDim fonts(3)
        ReDim strings(3)

        numText = 0

        ' numText counts the sorted, enabled blocks, so it fills the four-element arrays densely
        ' from zero.
        For Each feedItem As Opts In optSortVals

            Select Case feedItem
                Case Opts.main_title_Y_offset
                    ' Fonts are converted to panel coordinates; preview strings are fixed samples,
                    ' except that a user-defined main title is shown as entered.
                    fonts(numText) = Me.MainTitleTextProperties.ConvertCoordinates(cc)
                    If Me.UserDefinedMainTitle.Length <> 0 Then
                        strings(numText) = Me.UserDefinedMainTitle
                    Else
                        strings(numText) = "Main Title"
                    End If

                    textTops(numText) = boxHeight * Me.MainTitleYOffset / 100

                Case Opts.item_title_Y_offset
                    fonts(numText) = Me.ItemTitleTextProperties.ConvertCoordinates(cc)
                    strings(numText) = "Item Title"

                    textTops(numText) = boxHeight * Me.ItemTitleYOffset / 100

                Case Opts.pubdate_Y_offset
                    fonts(numText) = Me.PubDateTextProperties.ConvertCoordinates(cc)
                    ' Fixed sample publication text used only in the preview.
                    strings(numText) = "Fri, 30 Apr 2010 10:21:05"

                    textTops(numText) = boxHeight * Me.PubDateYOffset / 100

                Case Opts.description_Y_offset
                    fonts(numText) = Me.DescriptionTextProperties.ConvertCoordinates(cc)
                    strings(numText) = "Description text"
                    textTops(numText) = boxHeight * Me.DescriptionYOffset / 100

            End Select
            numText += 1

        Next

        textCount = optSortVals.Length

        textWidth = boxWidth
        numText = 0
        textHeight = 0

        For Each Opt As Opts In optSortVals

            ' Same height rule as the web output, but measured against the padded box, so the last
            ' enabled block reaches the box bottom. With no enabled blocks, both loops are skipped
            ' and only the background is drawn.
            If numText < textCount - 1 Then
                textHeight = textTops(numText + 1) - textTops(numText)
            Else
                textHeight = boxHeight - textTops(numText)
            End If
            ' Text panels get a transparent background, so the background panel and image stay
            ' visible behind them.
            Dim trans As New LayoutColor(System.Drawing.Color.Transparent)
            gp.AddTextPanel(pad.Left + x, textTops(numText) + y + pad.Top, textWidth, textHeight, _
                            Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, _
                            Me.ForegroundColor, trans, strings(numText), fonts(numText), New LayoutPadding(0))

            numText += 1
        Next

    End Sub

    ''' <summary>
    ''' MP500 entry point; it assembles the same HTML, script and files as the other two website
    ''' entry points.
    ''' </summary>
    Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements EvlaLia.IMP500Website.GetWebsiteComponents

        Dim wc As New MP500Website.WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = ""
        wc.JSComponents = GetJSComponents(outputFilePrefix)

        ' The background image list must be created first, since the feed files are appended to
        ' it.
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        'get additional wpc files 
        wc.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))

        Return wc

    End Function

    ''' <summary>
    ''' Exports the background image resized to the converted zone size minus its padding, under the
    ''' same name GeneratedHTML uses in the CSS url; with no image set, the list is empty.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
        Dim l As New List(Of WebFile)
        Dim fileId As String
        Dim outputFilePath As String
        Dim bgImHeight As Integer
        Dim bgImWidth As Integer

        If Me.BackgroundImage.FileName.Length <> 0 Then
            If Me.BackgroundImagePadding.All <> 0 Then
                ' Padding is subtracted before conversion; for example, a height of 400 with 20
                ' top and 30 bottom padding converts 350.
                bgImHeight = cc.ConvertHeight(Me.Height - (Me.BackgroundImagePadding.Top + Me.BackgroundImagePadding.Bottom))
                bgImWidth = cc.ConvertWidth(Me.Width - (Me.BackgroundImagePadding.Left + Me.BackgroundImagePadding.Right))
            Else
                bgImHeight = cc.ConvertHeight(Me.Height)
                bgImWidth = cc.ConvertWidth(Me.Width)
            End If
            fileId = outputFilePrefix & System.IO.Path.GetFileName(Me.BackgroundImage.FileName)
            ' Height is passed before width in this call.
            Dim webFile As WebFile = WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName, fileId, bgImHeight, bgImWidth)
            l.Add(webFile)
        End If

        Return l
    End Function

    ''' <summary>
    ''' Reports the background image as the single external file, keyed "BackgroundImage";
    ''' SetExternalRef accepts a replacement path only under that key.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim l As New List(Of ExternalFileRef)
        Dim r As ExternalFileRef

        If Me.BackgroundImage.FileName.Length <> 0 Then
            r = New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            l.Add(r)
        End If
        Return l
    End Function

    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' Other reference names are ignored.
        If efr.Name = "BackgroundImage" Then
            Me.BackgroundImage.FileName = efr.FileName
        End If

    End Sub


    ''' <summary>
    ''' MP700 entry point; it builds the same pieces as the MP500 one.
    ''' </summary>
    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents

        Dim wc As New MP700Website.WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = ""
        wc.JSComponents = GetJSComponents(outputFilePrefix)

        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
        'get additional wpc files 
        wc.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))


        Return wc

    End Function
    ''' <summary>
    ''' Converts every coordinate-based setting, assigning each converted padding and text-property
    ''' value back; Y offsets are percentages and stay as they are.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        Me.TextPadding = Me.TextPadding.ConvertCoordinates(cc)
        Me.BackgroundImagePadding = Me.BackgroundImagePadding.ConvertCoordinates(cc)
        Me.MainTitleTextProperties = Me.MainTitleTextProperties.ConvertCoordinates(cc)
        Me.ItemTitleTextProperties = Me.ItemTitleTextProperties.ConvertCoordinates(cc)
        Me.PubDateTextProperties = Me.PubDateTextProperties.ConvertCoordinates(cc)
        Me.DescriptionTextProperties = Me.DescriptionTextProperties.ConvertCoordinates(cc)

    End Sub
    ''' <summary>
    ''' Generic creator entry point; the website type, options mask and edit mode are not consulted,
    ''' so its output equals that of the other two entry points.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents

        Dim wc As New WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = ""
        wc.JSComponents = GetJSComponents(outputFilePrefix)

        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
        'get additional wpc files 
        wc.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))


        Return wc

    End Function

End Class
