''' <summary>
''' A web page component that shows an RSS feed as a positioned box, showing one item description at
''' a time and splitting long descriptions into pages. The constructor registers the options behind
''' the public properties, and these values feed three outputs. GetAdditionalFileList names the
''' background image and any local feed file that must travel with the page. GetJSComponents builds
''' a repeating timer, per-instance shared variables and the ticker script with its tick counts
''' filled in, plus an init call that fetches at once. GeneratedHTML fills an embedded HTML
''' template. Every script variable and element id carries the component name as a suffix, so
''' several tickers can share one page.
''' </summary>
Public Class WPCRssTicker
    Inherits WebPageComponent

    ''' <summary>
    ''' Stored through the feed_display_option option, whose default 0 is description_only.
    ''' GeneratedHTML tests all three values but builds the same background style for each.
    ''' </summary>
    Public Enum FeedDisplayOptions
        description_only
        description_plus_feed_title
        description_plus_user_defined_title
    End Enum

    ''' <summary>
    ''' Markup template with $NAME$ tokens that are filled by string replacement. The constructor
    ''' assigns it to mHTMLText, but GeneratedHTML overwrites mHTMLText with the embedded
    ''' rss_ticker_html.txt before substituting anything.
    ''' </summary>
    Private Const baseHTMLText As String = _
        "<div id=""$WPC_NAME$"" style=""background:$BGCOLOR$; " & _
        "padding:0px; color:$BGCOLOR$; " & _
        "width:$WIDTH$px; height:$HEIGHT$px; " & _
        "top: $TOPY$px; left: $LEFTX$px; " & _
        "position: absolute; display:table"">" & vbCrLf & _
    " <p id=""p$WPC_NAME$"" style='$PADDING_STYLE$ " & _
        "display: table-cell; " & _
        "text-align:$ALIGN$; " & _
        "vertical-align:middle; " & _
        "font-family: $FONT_FAMILY$; " & _
        "font-size: $FONT_SIZE$;  " & _
        "font-weight: $FONT_WEIGHT$; " & _
        "font-style: $FONT_STYLE$'>$TEXT$</p>" & vbCrLf & _
    "</div>" & vbCrLf

    ''' <summary>
    ''' Same layout as baseHTMLText, but the outer div draws a non-repeating background image where
    ''' the other draws a background colour.
    ''' </summary>
    Private Const baseHTMLText_bgImage As String = _
        "<div id=""$WPC_NAME$"" style=""background-image:url($BGIMAGE_FILE$); " & _
        "background-repeat:no-repeat; " & _
        "padding:0px; color:$BGCOLOR$; " & _
        "width:$WIDTH$px; height:$HEIGHT$px; " & _
        "top: $TOPY$px; left: $LEFTX$px; " & _
        "position: absolute; display:table"">" & vbCrLf & _
    " <p id=""p$WPC_NAME$"" style='$PADDING_STYLE$ " & _
        "display: table-cell; " & _
        "text-align:$ALIGN$; " & _
        "vertical-align:middle; " & _
        "font-family: $FONT_FAMILY$; " & _
        "font-size: $FONT_SIZE$;  " & _
        "font-weight: $FONT_WEIGHT$; " & _
        "font-style: $FONT_STYLE$'>$TEXT$</p>" & vbCrLf & _
    "</div>" & vbCrLf

    ''' <summary>
    ''' Stacks a title paragraph with id "t" plus the name, in a fixed 30px bold font, above the
    ''' description paragraph with id "p" plus the name. The feed script writes to both ids.
    ''' </summary>
    Private Const baseHTMLText_bgImage_title As String = _
        "<div id=""$WPC_NAME$"" style=""background-image:url($BGIMAGE_FILE$); " & _
        "background-repeat:no-repeat; " & _
        "padding:0px; color:$BGCOLOR$; " & _
        "width:$WIDTH$px; height:$HEIGHT$px; " & _
        "top: $TOPY$px; left: $LEFTX$px; " & _
        "position: absolute; display:table"">" & vbCrLf & _
        " <div>" & vbCrLf & _
        "  <p id=""t$WPC_NAME$"" style='$PADDING_STYLE$ " & _
        "display: table-cell; " & _
        "text-align:$ALIGN$; " & _
        "vertical-align:middle; " & _
        "font-family: $FONT_FAMILY$; " & _
        "font-size: 30px;  " & _
        "font-weight: bold; " & _
        "font-style: $FONT_STYLE$'>$TITLE$</p>" & vbCrLf & _
        " </div>" & vbCrLf & _
        " <div>" & vbCrLf & _
        "  <p id=""p$WPC_NAME$"" style='$PADDING_STYLE$ " & _
        "display: table-cell; " & _
        "text-align:$ALIGN$; " & _
        "vertical-align:middle; " & _
        "font-family: $FONT_FAMILY$; " & _
        "font-size: $FONT_SIZE$;  " & _
        "font-weight: $FONT_WEIGHT$; " & _
        "font-style: $FONT_STYLE$'>$TEXT$</p>" & vbCrLf & _
        " </div>" & vbCrLf & _
        "</div>" & vbCrLf


    ''' <summary>
    ''' Script fragment run on each timer tick. feedCounter counts ticks until the next fetch: at
    ''' zero, with retries left, it does a synchronous GET. A null response uses up one retry, and
    ''' once the retries are gone it shows "unavailable", drops the cached document and waits
    ''' SHORT_RESET ticks. A good response caches the item list and waits FEED_RESET ticks. With no
    ''' document it returns, and otherwise it wraps currentItem back to 0 past the last item and
    ''' takes the current item's description and title nodes.
    ''' </summary>
    Private Const jsReadFeedCode As String = _
" if(feedCounter_$WPC_NAME$ == 0) {" & vbCrLf & _
"  if(feedRetries_$WPC_NAME$) {" & vbCrLf & _
"   xmlhttp = new XMLHttpRequest();" & vbCrLf & _
"   xmlhttp.open('GET', '$RSS_URL$', false);" & vbCrLf & _
"   xmlhttp.send(null);" & vbCrLf & _
"   if(xmlhttp.responseText == null || xmlhttp.responseXML == null){" & vbCrLf & _
"    feedRetries_$WPC_NAME$--;" & vbCrLf & _
"    if(feedRetries_$WPC_NAME$==0) {" & vbCrLf & _
"     feedCounter_$WPC_NAME$=$SHORT_RESET$;" & vbCrLf & _
"     feedRetries_$WPC_NAME$=$FEED_RETRIES$;" & vbCrLf & _
"     document.getElementById('p$WPC_NAME$').innerHTML = ""unavailable"";" & vbCrLf & _
"     document.getElementById('t$WPC_NAME$').innerHTML = '&nbsp<br/>&nbsp;';" & vbCrLf & _
"     xmlResponseDoc_$WPC_NAME$ = null;" & vbCrLf & _
"    }" & vbCrLf & _
"   }" & vbCrLf & _
"   else {" & vbCrLf & _
"    xmlResponseDoc_$WPC_NAME$ = xmlhttp.responseXML;" & vbCrLf & _
"    root_$WPC_NAME$ = xmlResponseDoc_$WPC_NAME$.getElementsByTagName('rss')[0];" & vbCrLf & _
"    channels_$WPC_NAME$ = root_$WPC_NAME$.getElementsByTagName(""channel"");" & vbCrLf & _
"    items_$WPC_NAME$ = channels_$WPC_NAME$[0].getElementsByTagName(""item"");" & vbCrLf & _
"    feedRetries_$WPC_NAME$=$FEED_RETRIES$;" & vbCrLf & _
"    feedCounter_$WPC_NAME$=$FEED_RESET$;" & vbCrLf & _
"   }" & vbCrLf & _
"  }" & vbCrLf & _
" }" & vbCrLf & _
" else {" & vbCrLf & _
"  feedCounter_$WPC_NAME$--;" & vbCrLf & _
" }" & vbCrLf & _
" if( xmlResponseDoc_$WPC_NAME$==null) {" & vbCrLf & _
"  return;" & vbCrLf & _
" }" & vbCrLf & _
" var ci = currentItem_$WPC_NAME$;" & vbCrLf & _
" if ( ci >= items_$WPC_NAME$.length) {" & vbCrLf & _
"  currentItem_$WPC_NAME$ = 0;" & vbCrLf & _
"   ci = 0;" & vbCrLf & _
"  }" & vbCrLf & _
"  var descriptions = items_$WPC_NAME$[ci].getElementsByTagName(""description"");" & vbCrLf & _
"  var titles = items_$WPC_NAME$[ci].getElementsByTagName(""title"");" & vbCrLf

    ''' <summary>
    ''' Shows desc in pages of at most maxchars characters, cutting at the last space whose offset
    ''' in the window is above maxchars/2, else hard at maxchars. Example with maxchars 200, a
    ''' 450-character desc and a space at 190: page one is chars 0–189 plus " ...", pgStart becomes
    ''' 190 and pgCount 1. The next tick has 260 left, which is over 200, so it cuts again. The last
    ''' page is prefixed "... ", advances currentItem and resets pgCount to 0. A desc that fits is
    ''' shown whole and advances at once.
    ''' </summary>
    Private Const jspagingcode As String = _
 "  if (pgCount_$WPC_NAME$==0) { " & vbCrLf & _
 "   var paged_desc = """"; " & vbCrLf & _
 "   if (desc.length > maxchars) {" & vbCrLf & _
 "    var cutlength = maxchars; " & vbCrLf & _
 "    for (i=maxchars-1;i>maxchars/2;i--) {" & vbCrLf & _
 "     if (desc.charAt(i)=="" "") {" & vbCrLf & _
 "  " & vbTab & "   cutlength = i;" & vbCrLf & _
 " " & vbTab & "   break;" & vbCrLf & _
 "     }" & vbCrLf & _
 "    }" & vbCrLf & _
 "    paged_desc = desc.substr(0,cutlength);" & vbCrLf & _
 "    document.getElementById('p$WPC_NAME$').innerHTML = paged_desc + "" ..."";" & vbCrLf & _
 "    pgStart_$WPC_NAME$ = cutlength" & vbCrLf & _
 "    pgCount_$WPC_NAME$=1;" & vbCrLf & _
 "   }" & vbCrLf & _
 "   else {" & vbCrLf & _
 "    document.getElementById('p$WPC_NAME$').innerHTML = desc;" & vbCrLf & _
 "    currentItem_$WPC_NAME$+=1;" & vbCrLf & _
 "   }" & vbCrLf & _
 "  }" & vbCrLf & _
 "  else {" & vbCrLf & _
 "   if ((desc.length - pgStart_$WPC_NAME$) > maxchars) {" & vbCrLf & _
 "    var cutlength = maxchars;" & vbCrLf & _
 "    for (i=maxchars-1;i>maxchars/2;i--) {" & vbCrLf & _
 "     if (desc.charAt(pgStart_$WPC_NAME$+i)=="" "") {" & vbCrLf & _
 "  " & vbTab & "   cutlength = i;" & vbCrLf & _
 "      break;" & vbCrLf & _
 "     }" & vbCrLf & _
 "    }" & vbCrLf & _
 "    paged_desc = desc.substr(pgStart_$WPC_NAME$,cutlength);" & vbCrLf & _
 "    document.getElementById('p$WPC_NAME$').innerHTML = ""... "" + paged_desc + "" ..."";" & vbCrLf & _
 "    pgStart_$WPC_NAME$ = pgStart_$WPC_NAME$+cutlength;" & vbCrLf & _
 "    pgCount_$WPC_NAME$+=1;" & vbCrLf & _
 "   }" & vbCrLf & _
 "   else {" & vbCrLf & _
 "    paged_desc = desc.substr(pgStart_$WPC_NAME$);" & vbCrLf & _
 "    document.getElementById('p$WPC_NAME$').innerHTML = ""... "" + paged_desc;" & vbCrLf & _
 "    currentItem_$WPC_NAME$+=1;" & vbCrLf & _
 "    pgCount_$WPC_NAME$=0;" & vbCrLf & _
 "   }" & vbCrLf & _
 "  }" & vbCrLf

    ''' <summary>
    ''' Each member's ToString is the key of one WPCOption registered in the constructor and read
    ''' back by the matching property.
    ''' </summary>
    Private Enum Opts
        text
        font_family
        font_size
        font_weight
        font_style
        background_image
        text_list
        timer_ms
        text_align
        rss_feed_file
        max_chars
        feed_display_option
        feed_update_time
    End Enum

    ''' <summary>
    ''' Convert.ToString turns whatever the option store holds into a string for the templates.
    ''' </summary>
    Private Property Text() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.text.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.text.ToString, value)
        End Set
    End Property

    Public Property FontFamily() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_family.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_family.ToString, value)
        End Set
    End Property

    Public Property FontSize() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_size.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_size.ToString, value)
        End Set
    End Property

    Public Property FontWeight() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_weight.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_weight.ToString, value)
        End Set
    End Property

    Public Property FontStyle() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_style.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_style.ToString, value)
        End Set
    End Property

    Public Property BackgroundImageFile() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.background_image.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.background_image.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Tick interval of the generated JavaScript timer, in milliseconds. The value from
    ''' GetOptionValue is converted implicitly to Integer. GetJSComponents also divides by it to
    ''' turn seconds into tick counts, so it must be positive.
    ''' </summary>
    Public Property TimerMS() As Integer
        Get
            Return GetOptionValue(Opts.timer_ms.ToString)
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.timer_ms.ToString, value)
        End Set
    End Property

    Public Property TextAlign() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.text_align.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.text_align.ToString, value)
        End Set
    End Property

    Public Property RssFeedXMLFile() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.rss_feed_file.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.rss_feed_file.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Page length in characters for long descriptions; written into the script's $MAXCHARS$ token.
    ''' </summary>
    Public Property MaxCharacters() As Integer
        Get
            Return GetOptionValue(Opts.max_chars.ToString)
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.max_chars.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Selects which HTML layout branch GeneratedHTML takes. The stored value is converted
    ''' implicitly back to the enum.
    ''' </summary>
    Public Property FeedDisplayOption() As WPCRssTicker.FeedDisplayOptions
        Get
            Return GetOptionValue(Opts.feed_display_option.ToString)
        End Get
        Set(ByVal value As WPCRssTicker.FeedDisplayOptions)
            SetOption(Opts.feed_display_option.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Minutes between successful feed reloads. GetJSComponents converts it to a tick count with
    ''' TimerMS.
    ''' </summary>
    Public Property FeedUpdateMinutes() As Integer
        Get
            Return GetOptionValue(Opts.feed_update_time.ToString)
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.feed_update_time.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Registers every option with its defaults. Where a second argument is given, such as
    ''' "FONT_FAMILY" or "ALIGN", it matches a $...$ token in the templates. The last three options
    ''' get no token and are read only through their properties in GetJSComponents.
    ''' </summary>
    Public Sub New()

        mHTMLText = baseHTMLText

        Dim wpco As WPCOption

        wpco = New WPCOption(Opts.text.ToString, "TEXT")
        AddOption(wpco)

        wpco = New WPCOption(Opts.font_family.ToString, "FONT_FAMILY", _
            "Helvetica", "Helvetica")
        AddOption(wpco)

        wpco = New WPCOption(Opts.font_size.ToString, "FONT_SIZE", _
            "medium", "medium")
        AddOption(wpco)

        wpco = New WPCOption(Opts.font_weight.ToString, "FONT_WEIGHT", "normal", "normal")
        AddOption(wpco)

        wpco = New WPCOption(Opts.font_style.ToString, "FONT_STYLE", "normal", "normal")
        AddOption(wpco)

        wpco = New WPCOption(Opts.background_image.ToString, "")
        AddOption(wpco)

        ' With the 20500 ms default and the 10-minute feed default, both reset counts come to
        ' about 29 ticks.
        wpco = New WPCOption(Opts.timer_ms.ToString, "TIMER_MS", 20500, 20500)
        AddOption(wpco)

        wpco = New WPCOption(Opts.text_align.ToString, "ALIGN", "center", "center")
        AddOption(wpco)

        wpco = New WPCOption(Opts.rss_feed_file.ToString, "RSS_FILE")
        AddOption(wpco)

        ' Default 0 is FeedDisplayOptions.description_only.
        wpco = New WPCOption(Opts.feed_display_option.ToString, , 0, 0)
        AddOption(wpco)

        wpco = New WPCOption(Opts.max_chars.ToString, , 200, 200)
        AddOption(wpco)

        wpco = New WPCOption(Opts.feed_update_time.ToString, , 10, 10)
        AddOption(wpco)

    End Sub

    ''' <summary>
    ''' Lists the files the page needs beside its HTML. The image is added only when its path is
    ''' non-empty, because a non-zero Length converts to True.
    ''' </summary>
    Public Overrides Function GetAdditionalFileList() As System.Collections.Generic.List(Of WebComponentFile)
        Dim list As New List(Of WebComponentFile)
        Dim wcf As WebComponentFile

        If Me.BackgroundImageFile.Length Then
            wcf = New WebComponentFile()
            wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
            wcf.FullName = Me.BackgroundImageFile
            wcf.ResizeToFit = True
            wcf.IsResizeableImage = True
            list.Add(wcf)
        End If

        ' Case-sensitive prefix test, which also matches "https". A remote feed is fetched by the
        ' script straight from its URL, so no file is listed.
        If Me.RssFeedXMLFile.StartsWith("http") Then
            ' do nothing
        Else
            wcf = New WebComponentFile()
            wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
            wcf.FullName = Me.RssFeedXMLFile
            list.Add(wcf)
        End If

        Return list

    End Function


    ''' <summary>
    ''' Returns, in order: a timer calling getFeed_ plus Name every TimerMS, the shared per-instance
    ''' variables, the feed script from rss_ticker_js.txt with its tokens replaced, and init code.
    ''' </summary>
    Public Overrides Function GetJSComponents() As System.Collections.Generic.List(Of JSComponent)

        Dim list As New List(Of JSComponent)

        Dim jsc As JSComponent
        Dim jsf As JSCFunctions

        Dim jst As New JSCTimer
        jst.HandlerName = "getFeed_" + Me.Name
        jst.TimerMS = Me.TimerMS
        list.Add(jst)

        ' Names are suffixed with Name to match the $WPC_NAME$ substitution in the script.
        ' feedCounter starts at 0 so the first call fetches at once. feedRetries starts at 3, the
        ' same value written for $FEED_RETRIES$.
        Dim jssv As New JSCSharedVars
        jssv.AddVar("currentItem_" + Me.Name, "0")
        jssv.AddVar("pgCount_" + Me.Name, "0")
        jssv.AddVar("pgStart_" + Me.Name, "0")
        jssv.AddVar("xmlResponseDoc_" + Me.Name, "null")
        jssv.AddVar("feedRetries_" + Me.Name, "3")
        jssv.AddVar("feedCounter_" + Me.Name, "0")
        jssv.AddVar("root_" + Me.Name, "null")
        jssv.AddVar("channels_" + Me.Name, "null")
        jssv.AddVar("items_" + Me.Name, "null")
        list.Add(jssv)

        jsf = New JSCFunctions
        Dim filename As String = "rss_ticker_js.txt"
        Dim jsCode As String = FileUtils.GetEmbeddedFile(filename)

        Dim feedFilename As String
        feedFilename = Me.RssFeedXMLFile
        If Me.RssFeedXMLFile.StartsWith("http") Then
            ' read the url directly
        Else
            ' A local feed is reduced to its bare file name, so the script requests it relative to
            ' the page, as GetAdditionalFileList lists the full path for copying.
            feedFilename = IO.Path.GetFileName(Me.RssFeedXMLFile)
        End If
        jsCode = jsCode.Replace("$WPC_NAME$", Me.Name)
        jsCode = jsCode.Replace("$RSS_URL$", feedFilename)
        ' The Integer 3 is converted implicitly to the string "3".
        jsCode = jsCode.Replace("$FEED_RETRIES$", 3)

        Dim shortReset, feedReset As Integer

        ' Assigning the Double to an Integer rounds to the nearest whole number, with halves going
        ' to even. shortReset is the number of ticks in 600 seconds: at 20500 ms, 600/20.5 = 29.27
        ' rounds to 29. feedReset for 5 minutes is 300/20.5 = 14.63, which rounds to 15. A TimerMS
        ' of 0 gives an infinite Double, and converting that to Integer throws OverflowException.
        shortReset = 600.0 / (Me.TimerMS / 1000.0)
        feedReset = 60 * Me.FeedUpdateMinutes
        feedReset = feedReset / (Me.TimerMS / 1000.0)

        jsCode = jsCode.Replace("$SHORT_RESET$", shortReset)
        jsCode = jsCode.Replace("$FEED_RESET$", feedReset)

        jsCode = jsCode.Replace("$MAXCHARS$", Me.MaxCharacters.ToString)

        jsf.AppendCode(jsCode)
        list.Add(jsf)

        ' jsc is typed as JSComponent, so DirectCast is needed to reach SetCode. Calling getFeed
        ' once at start-up shows the feed without waiting a full TimerMS.
        jsc = New JSCInitCode()
        Dim jsInitCode As String = ""
        jsInitCode = " getFeed_" + Me.Name + "();" + vbCrLf
        DirectCast(jsc, JSCInitCode).SetCode(jsInitCode)
        list.Add(jsc)

        Return list

    End Function

    ''' <summary>
    ''' Reloads the embedded template on every call. An option value outside the three enum members
    ''' leaves backgroundStyle empty. The image is referenced by bare file name, alongside the full
    ''' path that GetAdditionalFileList lists.
    ''' </summary>
    Public Overrides Function GeneratedHTML() As String

        Dim bgImageFilename As String = ""
        Dim backgroundStyle As String = ""

        mHTMLText = FileUtils.GetEmbeddedFile("rss_ticker_html.txt")
        If Me.FeedDisplayOption = FeedDisplayOptions.description_only Then

            If Me.BackgroundImageFile.Length Then
                bgImageFilename = IO.Path.GetFileName(Me.BackgroundImageFile)
                backgroundStyle = "background-image:url(" + bgImageFilename + "); background-repeat:no-repeat;"
            Else
                backgroundStyle = "background:$BGCOLOR$;"
            End If

        ElseIf Me.FeedDisplayOption = FeedDisplayOptions.description_plus_feed_title Then
            If Me.BackgroundImageFile.Length Then
                bgImageFilename = IO.Path.GetFileName(Me.BackgroundImageFile)
                backgroundStyle = "background-image:url(" + bgImageFilename + "); background-repeat:no-repeat;"
            Else
                backgroundStyle = "background:$BGCOLOR$;"
            End If

        ElseIf Me.FeedDisplayOption = FeedDisplayOptions.description_plus_user_defined_title Then
            If Me.BackgroundImageFile.Length Then
                bgImageFilename = IO.Path.GetFileName(Me.BackgroundImageFile)
                backgroundStyle = "background-image:url(" + bgImageFilename + "); background-repeat:no-repeat;"
            Else
                backgroundStyle = "background:$BGCOLOR$;"
            End If

        End If
        ' The style is inserted before HTMLSimpleSubstitution runs, so the $BGCOLOR$ token it may
        ' carry is in place for that pass.
        Dim newHtml As String = mHTMLText.Replace("$BACKGROUND_STYLE$", backgroundStyle)

        newHtml = HTMLSimpleSubstitution(newHtml)

        newHtml = newHtml.Replace("$WPC_NAME$", mName)

        Dim topY, dateTopY As Integer
        Dim padStyle As String = ""

        ' An All value of -1 means the sides differ, so each side is written out. Otherwise one
        ' shorthand is used; for example, All = 5 gives "padding:5px;".
        If Me.mPadding.All <> -1 Then
            padStyle = "padding:" + Me.mPadding.All.ToString + "px;"
        Else
            padStyle = _
            "padding-top:" + Me.mPadding.Top.ToString() + "px; " & _
            "padding-left:" + Me.mPadding.Left.ToString() + "px; " & _
            "padding-bottom:" + Me.mPadding.Bottom.ToString() + "px; " & _
            "padding-right:" + Me.mPadding.Right.ToString() + "px;"
        End If

        newHtml = newHtml.Replace("$PADDING_STYLE$", padStyle)

        ' The / operator divides as Double and the result rounds on assignment. For a Height of
        ' 150, topY is 49.5, which rounds to 50, and dateTopY is 120. Replace converts the
        ' Integers to strings.
        topY = Me.Height * 33 / 100
        dateTopY = Me.Height * 80 / 100
        newHtml = newHtml.Replace("$DESC_TOP$", topY)
        newHtml = newHtml.Replace("$DATE_TOP$", dateTopY)

        Return newHtml

    End Function

End Class
