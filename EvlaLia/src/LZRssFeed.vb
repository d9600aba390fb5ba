''' <summary>
''' Turns an RSS ticker zone into website output and into an editor preview. GeneratedHTML fills the
''' placeholders of an embedded HTML template with the zone's converted position, its background and
''' four text slots ordered by vertical offset. GetJSComponents adds a request chain, a one-shot
''' start timer, per-zone shared variables and an embedded script that is given the feed URL. Two
''' file-list helpers bundle the background image and the feed XML, and the three website entry
''' points assemble these four pieces the same way. The feed file paths chosen in
''' GetOtherAdditionalFiles must match the URL built in GetJSComponents, and every generated id and
''' script variable carries the zone's web-safe name, so several tickers can share one page.
''' </summary>
Public Class LZRssFeed
  Inherits LayoutZone
  Implements IMP500Website
  Implements IMP700Website
  Implements IExternalReferences
  Implements IWebsiteCreator

  ''' <summary>
  ''' Three ways to title a feed entry, with fixed integer values 0, 1 and 2.
  ''' </summary>
  Enum FeedDisplayOptions
    description_only = 0
    description_plus_feed_title = 1
    description_plus_user_defined_title = 2
  End Enum

  ''' <summary>
  ''' Keys for the zone's settings. AddToGraphicsPanel uses the four *_Y_offset members as tags that
  ''' travel with each enabled field's offset during sorting, so the sorted tag order tells which
  ''' field sits in each slot.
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
    rss_data
  End Enum

  ''' <summary>
  ''' The background image and its padding are in layout units. A padding whose All value is 0
  ''' leaves the image at the top-left corner; any other padding offsets the image on the page and
  ''' shrinks the exported image file.
  ''' </summary>
  Public BackgroundImage As New LayoutImage
  Public BackgroundImagePadding As New LayoutPadding(0)

  ''' <summary>
  ''' An empty value means the inline RSSData is published as a file. A value starting with "http"
  ''' is a remote URL, which is bundled only when IsDemoURL matches. Any other value is a local file
  ''' that is copied into the output.
  ''' </summary>
  Public RssFeedFile As String = ""
  ''' <summary>
  ''' The ticker update interval in milliseconds. It reaches the script as $UPDATE_MS$ and is also
  ''' the divisor that turns FeedUpdateMinutes into a count of updates.
  ''' </summary>
  Public TimerMS As Integer = 20500

  Public MainTitleTextProperties As New LayoutTextProperties("sans-serif", 20, "normal", "normal", LayoutTextProperties.HorizontalAlignments.left, LayoutTextProperties.VerticalAlignments.top)
  ''' <summary>
  ''' Each Y offset is a percentage of the zone height, not a pixel value: 25 on a 200-pixel-high
  ''' zone places the text 50 pixels down.
  ''' </summary>
  Public MainTitleYOffset As Integer = 0
  ''' <summary>
  ''' The Enable flags reach the script as bMainTitle_, bItemTitle_, bDescription_ and bPubDate_
  ''' variables, and they decide which fields the preview draws. The HTML template still receives
  ''' all four slots.
  ''' </summary>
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

  ''' <summary>
  ''' Becomes the CSS padding of the text area on the page and shrinks the preview's text area.
  ''' MaxCharacters reaches the script as $MAXCHARS$.
  ''' </summary>
  Public TextPadding As New LayoutPadding(0)
  Public MaxCharacters As Integer = 200

  ''' <summary>
  ''' The feed refresh period in minutes. GetJSComponents converts it to a number of ticker updates.
  ''' </summary>
  Public FeedUpdateMinutes As Integer = 60

  Public UserDefinedMainTitle As String = ""

  ''' <summary>
  ''' Inline feed XML, written out as &lt;zone name&gt;.xml only when RssFeedFile is empty.
  ''' </summary>
  Public RSSData As String = ""

  ''' <summary>
  ''' Builds the zone's HTML by loading the template and replacing its $...$ tokens. The four text
  ''' fields are first sorted by Y offset, so that token number n always describes the n-th field
  ''' from the top.
  ''' </summary>
  Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String


    Dim sortedYOffsetArr() As Integer
    Dim sortOrderArr() As Integer

    Dim backgroundURL As String = ""
    Dim backgroundStyle As String = ""

    Dim x As Integer
    Dim y As Integer
    Dim w As Integer
    Dim h As Integer

    Dim nFeedChans As Integer
    Dim nFeedItems As Integer
    Dim nRows As Integer

    Dim PDtYOffset_id As Integer

    Dim pgWidth As Integer
    Dim pgHeight As Integer

    ' get the rendered html for the text
    Dim OutputHtml As String = ""

    ' Appending Wpc name at end of all 
    ' dynamically generated element
    Dim WpcNametemp As String = WebsiteUtil.WebSafeName(Name)

    ' The zone geometry is converted once to output pixels. Its height also scales the percentage
    ' offsets below.
    w = cc.ConvertWidth(Width)
    h = cc.ConvertHeight(Height)
    y = cc.ConvertY(TopY)
    x = cc.ConvertX(LeftX)

    ' setting the id's for different text fields

    nFeedChans = 1
    ' Together with nFeedChans = 1, these give the four fields the distinct tags 1 to 4. The tags
    ' ride along with the offsets through Array.Sort, and the Select Case below maps them back to
    ' main title, item title, description and publish date.
    nFeedItems = 2
    nRows = 3
    PDtYOffset_id = 4

    Dim filenametemp As String = "rss_ticker_customizable_html.txt"
    Dim resourceError As String = ""
    ' Every token replaced below comes from this embedded template. resourceError is not examined
    ' here.
    OutputHtml = EmbeddedResource.GetFile(filenametemp, resourceError)


    ' Three background cases: an image with or without padding, a plain colour, or nothing when
    ' the colour is transparent.
    If (BackgroundImage.FileName.Length <> 0) Then
      backgroundURL = outputFilePrefix + System.IO.Path.GetFileName(BackgroundImage.FileName)

      If (BackgroundImagePadding.All = 0) Then
        ' No padding: the image sits unrepeated at the top-left corner, and the colour fills the
        ' rest.
        backgroundStyle = String.Format("background-image:url({0}); " + _
                                       "background-repeat:no-repeat; " + _
                                       "background-color:{1};", _
                                                backgroundURL, _
                                                BackgroundColor.ToHTMLHex)
      Else

        ' Padded: the image is shifted by the converted left and top padding. This matches the
        ' smaller image that GetAdditionalFileList exports for the same padding.
        backgroundStyle = String.Format("background-image:url({0}); " + _
                                    "background-repeat:no-repeat; " + _
                                    "background-position:{1}px {2}px; " + _
                                    "background-color:{3};", _
                                              backgroundURL, _
                                              cc.ConvertX(BackgroundImagePadding.Left), _
                                              cc.ConvertY(BackgroundImagePadding.Top), _
                                              BackgroundColor.ToHTMLHex)

      End If
    Else
      ' Without an image, a transparent colour yields no style at all, so whatever lies behind the
      ' zone shows through.
      If BackgroundColor.IsTransparent Then
        backgroundStyle = ""
      Else
        backgroundStyle = "background:" & BackgroundColor.ToHTMLHex & ";"
      End If
    End If

    'Code added to display text based on increasing vertical height 
    Dim vertoffset As Integer() = {MainTitleYOffset, ItemTitleYOffset, _
                          DescriptionYOffset, PubDateYOffset}

    ' sortedYOffsetArr and vertoffset are the same array, as are sortOrderArr and sortOrder, so
    ' the sort below reorders both pairs in place.
    sortedYOffsetArr = vertoffset

    Dim sortOrder As Integer() = {nFeedChans, nFeedItems, nRows, PDtYOffset_id}

    sortOrderArr = sortOrder

    ' This sorts the offsets and reorders the tags alongside them. Defaults {0,25,50,75} keep tags
    ' {1,2,3,4}. With DescriptionYOffset = 10 the result is {0,10,25,75} with tags {1,3,2,4}, so
    ' slot 2 becomes the description. Array.Sort does not guarantee the order of equal offsets.
    System.Array.Sort(sortedYOffsetArr, sortOrderArr)

    pgHeight = h
    pgWidth = w

    ' Four slots, indexed by position from the top (0 = topmost), which matches the four fields.
    Dim TextYOffsetArr(3) As Integer
    Dim sortedtextAlign(3) As String
    Dim sortedVertAlign(3) As String
    Dim sortedFontFamily(3) As String
    Dim sortedFontSize(3) As String
    Dim sortedFontWeight(3) As String
    Dim sortedFontStyle(3) As String
    Dim sortedId(3) As String
    Dim sortedDefaultValue(3) As String

    Dim count As Integer
    Dim sortEntry As Integer

    count = 0

    ' count is the slot index. Each tag copies its field's offset, alignment, font, element id and
    ' starting text into that slot.
    For Each sortEntry In sortOrderArr
      Dim elementSortOrder As Integer
      elementSortOrder = sortEntry
      Select Case elementSortOrder
        Case nFeedChans ' main title'
          'passing textYOffset Value
          TextYOffsetArr(count) = CInt(pgHeight * MainTitleYOffset / 100)

          sortedtextAlign(count) = CStr(MainTitleTextProperties.AlignHoriz)
          sortedVertAlign(count) = CStr(MainTitleTextProperties.AlignVert)
          sortedFontFamily(count) = MainTitleTextProperties.FontFamily
          ' The font size is scaled like a height and stored as text for the template.
          sortedFontSize(count) = cc.ConvertHeight(MainTitleTextProperties.FontSize)
          sortedFontWeight(count) = MainTitleTextProperties.FontWeight
          sortedFontStyle(count) = MainTitleTextProperties.FontStyle
          sortedId(count) = "mainTitle_" + WpcNametemp

          ' Only the main-title slot can start with preset text; every other slot starts empty.
          If UserDefinedMainTitle.Length <> 0 Then
            sortedDefaultValue(count) = UserDefinedMainTitle
          Else
            sortedDefaultValue(count) = ""
          End If

        Case nFeedItems ' item title'
          ' passing textYOffset Value

          TextYOffsetArr(count) = CInt(pgHeight * ItemTitleYOffset / 100)

          sortedtextAlign(count) = CStr(ItemTitleTextProperties.AlignHoriz)
          sortedVertAlign(count) = CStr(ItemTitleTextProperties.AlignVert)
          sortedFontFamily(count) = ItemTitleTextProperties.FontFamily
          sortedFontSize(count) = cc.ConvertHeight(ItemTitleTextProperties.FontSize)
          sortedFontWeight(count) = ItemTitleTextProperties.FontWeight
          sortedFontStyle(count) = ItemTitleTextProperties.FontStyle
          sortedId(count) = "itemTitle_" + WpcNametemp
          sortedDefaultValue(count) = ""

        Case PDtYOffset_id ' Feed publish date'
          'passing textYOffset Value

          TextYOffsetArr(count) = CInt(pgHeight * PubDateYOffset / 100)

          sortedtextAlign(count) = CStr(PubDateTextProperties.AlignHoriz)
          sortedVertAlign(count) = CStr(PubDateTextProperties.AlignVert)

          sortedFontFamily(count) = PubDateTextProperties.FontFamily
          sortedFontSize(count) = cc.ConvertHeight(PubDateTextProperties.FontSize)
          sortedFontWeight(count) = PubDateTextProperties.FontWeight
          sortedFontStyle(count) = PubDateTextProperties.FontStyle

          sortedId(count) = "pubDate_" + WpcNametemp
          sortedDefaultValue(count) = ""


        Case nRows ' description'
          ' passing textYOffset Value

          TextYOffsetArr(count) = CInt(pgHeight * DescriptionYOffset / 100)

          sortedtextAlign(count) = CStr(DescriptionTextProperties.AlignHoriz)
          sortedVertAlign(count) = CStr(DescriptionTextProperties.AlignVert)
          sortedFontFamily(count) = DescriptionTextProperties.FontFamily
          sortedFontSize(count) = cc.ConvertHeight(DescriptionTextProperties.FontSize)
          sortedFontWeight(count) = DescriptionTextProperties.FontWeight
          sortedFontStyle(count) = DescriptionTextProperties.FontStyle
          sortedId(count) = "description_" + WpcNametemp
          sortedDefaultValue(count) = ""

      End Select

      count += 1

    Next

    Dim result As Integer

    Dim i As Integer = 0

    ' Tokens are numbered 1 to 4 by slot, so $TEXT1_...$ is always the topmost field whatever its
    ' type.
    While (i < 4)
      count = i + 1
      OutputHtml = OutputHtml.Replace("$TEXT" & count & "_TOPY$", TextYOffsetArr(i))

      OutputHtml = OutputHtml.Replace("$TEXTALIGN" & count & "$", sortedtextAlign(i))
      OutputHtml = OutputHtml.Replace("$VERTALIGN" & count & "$", sortedVertAlign(i))
      OutputHtml = OutputHtml.Replace("$FONTFAMILY" & count & "$", sortedFontFamily(i))
      OutputHtml = OutputHtml.Replace("$FONTSIZE" & count & "$", sortedFontSize(i))
      OutputHtml = OutputHtml.Replace("$FONTWEIGHT" & count & "$", sortedFontWeight(i))
      OutputHtml = OutputHtml.Replace("$FONTSTYLE" & count & "$", sortedFontStyle(i))
      OutputHtml = OutputHtml.Replace("$TEXT" & count & "_ID$", sortedId(i))
      OutputHtml = OutputHtml.Replace("$TEXT" & count & "$", sortedDefaultValue(i))

      ' A slot's height is the gap to the next slot's top, and the last slot runs to the bottom of
      ' the zone. Tops 0, 50, 100 and 150 on a 200-pixel zone give heights of 50 each, the last
      ' being 200 - 150. Equal offsets produce a height of 0.
      If (i < (4 - 1)) Then
        result = TextYOffsetArr(i + 1) - TextYOffsetArr(i)
        OutputHtml = OutputHtml.Replace("$TEXT" & count & "_HEIGHT$", (TextYOffsetArr(i + 1) - TextYOffsetArr(i)))
      Else
        result = pgHeight - TextYOffsetArr(i)
      End If

      OutputHtml = OutputHtml.Replace("$TEXT" & count & "_HEIGHT$", result)
      i += 1

    End While


    ' Text spans the full zone width. Inner spacing comes from $PADDING_STYLE$ below.
    OutputHtml = OutputHtml.Replace("$TEXT_WIDTH$", pgWidth)

    'Replace Other parameter
    OutputHtml = OutputHtml.Replace("$BACKGROUND_STYLE$", backgroundStyle)
    ' The integer values are converted implicitly to text by Replace.
    OutputHtml = OutputHtml.Replace("$WIDTH$", w)
    OutputHtml = OutputHtml.Replace("$HEIGHT$", h)
    OutputHtml = OutputHtml.Replace("$TOPY$", y)
    OutputHtml = OutputHtml.Replace("$LEFTX$", x)
    OutputHtml = OutputHtml.Replace("$BGCOLOR$", BackgroundColor.ToHTMLHex)
    OutputHtml = OutputHtml.Replace("$FGCOLOR$", Me.ForegroundColor.ToHTMLHex)
    ' The template's own element names pick up the same web-safe suffix as the ids above and the
    ' script variables.
    OutputHtml = OutputHtml.Replace("$WPC_NAME$", WpcNametemp)

    Dim paddingStyle As String
    ' The padding is converted to output units before it is turned into a CSS padding string.
    paddingStyle = WebsiteUtil.MakePaddingStyle(cc.ConvertPadding(Me.TextPadding))
    OutputHtml = OutputHtml.Replace("$PADDING_STYLE$", paddingStyle)


    Return OutputHtml

  End Function


  ''' <summary>
  ''' Lists the feed file the page must be able to load. The paths chosen here must equal the
  ''' feedURL that GetJSComponents builds for the same RssFeedFile value.
  ''' </summary>
  Private Function GetOtherAdditionalFiles(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)

    Dim wflist As New List(Of WebFile)

    Dim newFilepath As String = ""
    Dim wf As WebFile

    If RssFeedFile.Length = 0 Then
      ' add in new string data WebFile
      newFilepath = outputFilePrefix + WebsiteUtil.WebSafeName(Name) + ".xml"
      ' Inline feed: RSSData is written as <prefix><web-safe name>.xml.
      wf = WebFile.CreateStringDataWebFile(newFilepath, Me.RSSData)
      wflist.Add(wf)
    ElseIf RssFeedFile.StartsWith("http") Then
      ' Only the demo address is bundled, as the embedded topNews.xml. Any other http URL produces
      ' no file, and the page reads it remotely.
      If IsDemoURL() Then
        Dim filename As String = "topNews.xml"
        Dim demoFileData As String
        Dim resourceError As String = ""
        demoFileData = EmbeddedResource.GetFile(filename, resourceError)
        newFilepath = outputFilePrefix + "topNews.xml"
        wf = WebFile.CreateStringDataWebFile(newFilepath, demoFileData)
        wflist.Add(wf)
      End If

    ElseIf (RssFeedFile.Length <> 0) Then
      ' Local file: copied into the output under its own file name.
      newFilepath = outputFilePrefix + System.IO.Path.GetFileName(RssFeedFile)
      wf = WebFile.CreateWebFile(RssFeedFile, newFilepath)
      wflist.Add(wf)
    End If

    Return wflist
  End Function

  ''' <summary>
  ''' Builds the client-side pieces in this order: request chain, timer, shared variables, then the
  ''' embedded script with its tokens filled in.
  ''' </summary>
  Private Function GetJSComponents(ByVal outputFilePrefix As String) As List(Of JSComponent)
    Dim JScript As String = ""
    Dim retComp As New List(Of JSComponent)
    Dim jsfunctions As JSCFunctions
    Dim jsTimer As JSCTimer
    Dim jsSharedVars As JSCSharedVars
    Dim jsRequestChain As JSCXMLRequestChain
    Dim feedURL As String
    Dim FeedResetMinutes As Integer

    Dim shortFeedResetMinutes As Integer
    ' A fixed value of 5, passed as $SHORT_RESET$.
    shortFeedResetMinutes = 5
    Dim WpcNametemp As String
    WpcNametemp = WebsiteUtil.WebSafeName(Name)


    'Add in the chain 
    ' Using Multiple URL 
    jsRequestChain = New JSCXMLRequestChain
    retComp.Add(jsRequestChain)

    'Add in the timer
    jsTimer = New JSCTimer
    ' The handler name uses the same web-safe suffix that replaces $WPC_NAME$ in the script, which
    ' keeps each zone's handler distinct.
    jsTimer.HandlerName = "getFeed_" + WpcNametemp

    ' Fires once, 5500 ms after start. TimerMS is not used here; it reaches the script only as
    ' $UPDATE_MS$.
    jsTimer.TimerMS = 5500
    jsTimer.OneTime = True
    retComp.Add(jsTimer)

    'Add in the shared vars
    jsSharedVars = New JSCSharedVars
    ' Values are JavaScript literal text ("0", "false", "null"). Each name carries the zone suffix
    ' so two tickers on one page keep separate state.
    jsSharedVars.AddVar("currentItem_" & WpcNametemp, "0")


    jsSharedVars.AddVar("pgCount_" & WpcNametemp, "0")
    jsSharedVars.AddVar("pgStart_" & WpcNametemp, "0")
    jsSharedVars.AddVar("resp_valid_" & WpcNametemp, "false")
    jsSharedVars.AddVar("feedCounter_" & WpcNametemp, "0")
    jsSharedVars.AddVar("root_" & WpcNametemp, "null")
    jsSharedVars.AddVar("channels_" & WpcNametemp, "null")
    jsSharedVars.AddVar("items_" & WpcNametemp, "null")

    jsSharedVars.AddVar(WpcNametemp & "_Minute", "true")
    jsSharedVars.AddVar(WpcNametemp & "_first_call", "false")


    ' Making object on based of checkbox is checked or not 
    If (MainTitleEnable) Then
      jsSharedVars.AddVar("bMainTitle_" & WpcNametemp, "true")
    Else
      jsSharedVars.AddVar("bMainTitle_" & WpcNametemp, "false")
    End If

    If (ItemTitleEnable) Then
      jsSharedVars.AddVar("bItemTitle_" & WpcNametemp, "true")
    Else
      jsSharedVars.AddVar("bItemTitle_" & WpcNametemp, "false")
    End If

    If (DescriptionEnable) Then
      jsSharedVars.AddVar("bDescription_" & WpcNametemp, "true")
    Else
      jsSharedVars.AddVar("bDescription_" & WpcNametemp, "false")
    End If

    If (PubDateEnable) Then
      jsSharedVars.AddVar("bPubDate_" & WpcNametemp, "true")
    Else
      jsSharedVars.AddVar("bPubDate_" & WpcNametemp, "false")
    End If

    retComp.Add(jsSharedVars)

    'Add in the functions
    jsfunctions = New JSCFunctions

    Dim filename As String = "rss_ticker_customizable_js1.txt"
    Dim resourceError As String = ""
    JScript = EmbeddedResource.GetFile(filename, resourceError)

    feedURL = RssFeedFile

    If RssFeedFile.StartsWith("http") Then
      If IsDemoURL() Then
        feedURL = outputFilePrefix + "topNews.xml"
      End If
    Else
      If feedURL.Length = 0 Then
        feedURL = outputFilePrefix + WpcNametemp + ".xml"
      Else
        feedURL = outputFilePrefix + System.IO.Path.GetFileName(feedURL)
      End If

    End If
    ' Converting feed reset minutes to seconds
    FeedResetMinutes = 60 * FeedUpdateMinutes
    ' Converting the feed reset time to a count of ticker updates
    ' to implement in javascipt code
    FeedResetMinutes = (FeedResetMinutes / (TimerMS / 1000))

    ' FeedResetMinutes, computed just above, actually holds a count of updates. 60 minutes is 3600
    ' s, and with TimerMS = 20500 that gives 3600 / 20.5 = 175.6, stored as 176. A TimerMS of 0
    ' makes the divisor zero, and the Integer conversion then fails.
    JScript = JScript.Replace("$WPC_NAME$", WpcNametemp)
    JScript = JScript.Replace("$RSS_URL$", feedURL)

    ' The retry count is fixed at 3.
    JScript = JScript.Replace("$FEED_RETRIES$", 3)
    JScript = JScript.Replace("$SHORT_RESET$", shortFeedResetMinutes)

    JScript = JScript.Replace("$FEED_RESET$", FeedResetMinutes)
    JScript = JScript.Replace("$MAXCHARS$", MaxCharacters.ToString())

    JScript = JScript.Replace("$UPDATE_MS$", TimerMS)
    jsfunctions.AppendCode(JScript)
    retComp.Add(jsfunctions)

    Return retComp
  End Function

  ''' <summary>
  ''' A case-insensitive, whole-string comparison against the built-in demo address. Any other
  ''' spelling, such as one with a trailing slash, is treated as a real URL.
  ''' </summary>
  Private Function IsDemoURL() As Boolean
    If String.Compare(RssFeedFile, "http://internaldemo", True) = 0 Then
      Return True
    End If

    Return False
  End Function

  ''' <summary>
  ''' Draws the editor preview in this order: a blank panel in the background colour, then the
  ''' image, then one text panel per enabled field. The fields use the same top-to-bottom ordering
  ''' as the web page, but show placeholder text.
  ''' </summary>
  Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
    Dim x As Integer
    Dim y As Integer
    Dim w As Integer
    Dim h As Integer

    x = cc.ConvertX(LeftX)
    y = cc.ConvertY(TopY)
    h = cc.ConvertHeight(Height)
    w = cc.ConvertWidth(Width)

    ' Drawn first so the image and the text panels appear on top of it.
    gp.AddBlankPanel(x, y, w, h, BackgroundColor.ToSystemColor)

    If (BackgroundImage.FileName.Length <> 0) Then
      Dim newPad As LayoutPadding = BackgroundImagePadding.ConvertCoordinates(cc)
      ' The image is confined to the zone minus its converted padding and stretched to fill both
      ' width and height.
      gp.AddImagePanel(x + newPad.Left, y + newPad.Top, w - (newPad.Left + newPad.Right), h - (newPad.Top + newPad.Bottom), BackgroundImage, EvlaLia.LayoutGraphicsPanel.imageResizeMode.width_and_height, EvlaLia.LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor)
    End If

    'Text Panel
    ' This code is to get all the onscreen text in the proper order,
    ' so that it appears in the ticker exactly like it appears here.

    ' Variables.
    Dim vertoffset As New List(Of Integer)
    Dim optarray As New List(Of Opts)
    Dim sortedOpts() As Opts
    Dim sortedYOffsetArr() As Integer
    Dim panelHeight As Integer
    Dim textHeight As Integer
    Dim panelWidth As Integer

    ' Only enabled fields join the lists, so 0 to 4 entries are sorted. With none enabled, both
    ' loops below do nothing.
    If Me.MainTitleEnable Then
      vertoffset.Add(Me.MainTitleYOffset)
      optarray.Add(Opts.main_title_Y_offset)
    End If

    If Me.ItemTitleEnable Then
      vertoffset.Add(Me.ItemTitleYOffset)
      optarray.Add(Opts.item_title_Y_offset)
    End If

    If Me.DescriptionEnable Then
      vertoffset.Add(Me.DescriptionYOffset)
      optarray.Add(Opts.description_Y_offset)
    End If

    If Me.PubDateEnable Then
      vertoffset.Add(Me.PubDateYOffset)
      optarray.Add(Opts.pubdate_Y_offset)
    End If

    sortedYOffsetArr = vertoffset.ToArray
    sortedOpts = optarray.ToArray
    ' Sorting the arrray in ascending order
    System.Array.Sort(sortedYOffsetArr, sortedOpts)


    ' Getting the Padding value of Text and setting it  respective panel
    ' height and width
    Dim panelpadding As LayoutPadding = Me.TextPadding.ConvertCoordinates(cc)
    ' Here the offsets scale the padded height. GeneratedHTML scales the full zone height instead.
    panelHeight = h - (panelpadding.Top + panelpadding.Bottom)
    panelWidth = w - (panelpadding.Left + panelpadding.Right)

    ' creating array for holding text propertes of text fields
    Dim sortedYOffsetArrY(3) As Integer
    Dim sorttedAlignText(3) As String
    Dim sortedVertAlign(3) As String
    Dim sortedFamilyFont(3) As String
    Dim sortedFontILAN(3) As String
    Dim sortedFontSize(3) As String
    Dim sortedFontweight(3) As String
    Dim sortedFontStyle(3) As String
    Dim sortedText(3) As LayoutTextProperties
    Dim sortedDefVal(3) As String

    Dim defoptionfamily As LayoutGraphicsPanel.FontFamilies
    Dim defoptionFontStyle As LayoutGraphicsPanel.FontStyles

    defoptionfamily = LayoutGraphicsPanel.FontFamilies.SansSerif
    defoptionFontStyle = LayoutGraphicsPanel.FontStyles.Normal

    Dim count As Integer
    ' calculating ordering of all the onscreen text from top to bottom
    count = 0
    ' count is the slot from the top. Each slot gets converted text properties, placeholder text
    ' and a pixel offset.
    For Each opt As Opts In sortedOpts
      Select Case opt
        Case Opts.main_title_Y_offset
          sortedText(count) = MainTitleTextProperties.ConvertCoordinates(cc)
          If UserDefinedMainTitle.Length <> 0 Then
            sortedDefVal(count) = UserDefinedMainTitle
          Else
            sortedDefVal(count) = "Main Title"
          End If

          ' With a panelHeight of 180 and an offset of 25, this gives CInt(45) = 45.
          sortedYOffsetArrY(count) = CInt(panelHeight * Me.MainTitleYOffset / 100)

        Case Opts.item_title_Y_offset
          sortedText(count) = ItemTitleTextProperties.ConvertCoordinates(cc)
          sortedDefVal(count) = "Item Title"
          sortedYOffsetArrY(count) = CInt(panelHeight * Me.ItemTitleYOffset / 100)

        Case Opts.pubdate_Y_offset
          sortedText(count) = PubDateTextProperties.ConvertCoordinates(cc)
          ' The placeholder has the look of a feed publish date.
          sortedDefVal(count) = "Fri, 30 Apr 2010 10:21:05"
          sortedYOffsetArrY(count) = CInt(panelHeight * Me.PubDateYOffset / 100)

        Case Opts.description_Y_offset
          sortedText(count) = DescriptionTextProperties.ConvertCoordinates(cc)
          sortedDefVal(count) = "Description text"
          sortedYOffsetArrY(count) = CInt(panelHeight * Me.DescriptionYOffset / 100)

      End Select
      count += 1
    Next

    Dim sizearray As Integer
    sizearray = sortedOpts.Length

    ' Adding text in proper order from Top 

    count = 0
    textHeight = 0
    For Each myopt As Opts In sortedOpts
      ' As in GeneratedHTML, a slot reaches down to the next slot's top, and the last slot runs to
      ' the bottom of the padded area.
      If count < (sizearray - 1) Then
        textHeight = sortedYOffsetArrY(count + 1) - sortedYOffsetArrY(count)
      Else
        textHeight = panelHeight - sortedYOffsetArrY(count)
      End If
      ' A transparent text background lets the blank panel and the image show beneath the text.
      Dim bkg As New LayoutColor(Drawing.Color.Transparent)


      ' The panel top is the zone y plus the top padding plus the slot offset. Its left edge is
      ' indented by the left padding.
      gp.AddTextPanel(panelpadding.Left + x, sortedYOffsetArrY(count) + y + panelpadding.Top, panelWidth, textHeight, Nothing, EvlaLia.LayoutGraphicsPanel.imageResizeMode.none, EvlaLia.LayoutGraphicsPanel.imageAlign.center, Me.ForegroundColor, bkg, sortedDefVal(count), sortedText(count), New LayoutPadding(0))
      count += 1
    Next


    ' Textpanel ends

  End Sub

  ''' <summary>
  ''' Entry point for the first website type. The HTML, the script pieces and the files come from
  ''' the shared helpers.
  ''' </summary>
  Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As EvlaLia.MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
    Dim wc As New MP500Website.WebsiteComponents

    wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
    wc.styles = ""

    wc.JSComponents = GetJSComponents(outputFilePrefix)

    ' The image list is created first, and the feed files are appended to that same list.
    wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
    wc.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))

    Return wc
  End Function

  ''' <summary>
  ''' Exports the background image resized to the area it occupies on the page. It returns an empty
  ''' list when no image is set.
  ''' </summary>
  Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
    Dim simpleImage As New List(Of WebFile)

    If (BackgroundImage.FileName.Length <> 0) Then
      Dim h As Integer
      Dim w As Integer
      If (BackgroundImagePadding.All <> 0) Then
        ' Padding shrinks the target. A height of 100 with top and bottom padding of 10 each
        ' converts 80. Padding is subtracted in layout units before conversion.
        h = cc.ConvertHeight(Height - (BackgroundImagePadding.Top + BackgroundImagePadding.Bottom))
        w = cc.ConvertWidth(Width - (BackgroundImagePadding.Left + BackgroundImagePadding.Right))
      Else
        h = cc.ConvertHeight(Height)
        w = cc.ConvertWidth(Width)
      End If
      ' The size arguments are passed height first, then width.
      Dim wfi As WebFile = WebFile.CreateResizableImageWebFile(BackgroundImage.FileName, outputFilePrefix + System.IO.Path.GetFileName(BackgroundImage.FileName), h, w)
      simpleImage.Add(wfi)
    End If

    Return simpleImage

  End Function

#Region "IExternalReferences Members"

  ''' <summary>
  ''' Reports the background image as the only external file, under the name "BackgroundImage". The
  ''' list is empty when no image is set.
  ''' </summary>
  Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
    Dim erfList As New List(Of ExternalFileRef)
    If (Me.BackgroundImage.FileName.Length <> 0) Then
      Dim efr As New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
      erfList.Add(efr)
    End If

    Return erfList
  End Function

  ''' <summary>
  ''' Only the name produced by GetExternalRefs is honoured; any other name is ignored.
  ''' </summary>
  Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
    If (efr.Name = "BackgroundImage") Then
      Me.BackgroundImage.FileName = efr.FileName
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Entry point for the second website type; it assembles the same pieces as the first.
  ''' </summary>
  Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As EvlaLia.MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
    Dim wc As New MP700Website.WebsiteComponents

    wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
    wc.styles = ""

    wc.JSComponents = GetJSComponents(outputFilePrefix)

    wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
    wc.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))

    Return wc
  End Function

  ''' <summary>
  ''' The base class converts its own geometry first. The paddings and text properties are then
  ''' replaced with converted copies, so the stored values are in the new coordinate system
  ''' afterwards.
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
  ''' Generic entry point that assembles the same four pieces as the type-specific
  ''' GetWebsiteComponents methods.
  ''' </summary>
  Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
    Dim wc As New WebsiteComponents
    wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
    wc.styles = ""
    wc.JSComponents = GetJSComponents(outputFilePrefix)
    wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
    wc.AdditionalFiles.AddRange(GetOtherAdditionalFiles(cc, outputFilePrefix))

    Return wc
  End Function
End Class
