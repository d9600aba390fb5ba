Option Explicit On
Option Strict On

''' <summary>
''' Renders a four-line RSS ticker from the settings in a TPRssTickerCustomizable. It supplies three
''' outputs: the files to ship with the page, JavaScript parts filled from an embedded template, and
''' HTML filled from another embedded template. The first two choose the feed file name the same way
''' in each of the three feed cases, so the name the script requests matches the file that is
''' shipped.
''' </summary>
Public Class WPCRssTickerCustomizable
    Inherits WebPageComponent

    ''' <summary>
    ''' Source of every ticker setting. It is read on each call and never written in this class.
    ''' </summary>
    Private mBaseTP As TPRssTickerCustomizable
    ''' <summary>
    ''' Used only to convert each line's font size through ConvertHeight before it goes into the
    ''' HTML.
    ''' </summary>
    Private mCC As CoordConvert

    ''' <summary>
    ''' Every override dereferences both arguments without a check, so passing Nothing here fails
    ''' later, on the first call that uses them.
    ''' </summary>
    Public Sub New(ByVal tp As TPRssTickerCustomizable, ByVal cc As CoordConvert)
        Me.New()
        mBaseTP = tp
        mCC = cc
    End Sub

    ''' <summary>
    ''' Reachable only through Me.New, so outside code cannot create a ticker without settings.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Lists an optional background image, then at most one feed entry. Which feed entry is added
    ''' depends on the form of RssFeedFile.
    ''' </summary>
    Public Overrides Function GetAdditionalFileList() As System.Collections.Generic.List(Of WebComponentFile)
        Dim filelist As New List(Of WebComponentFile)
        Dim compFile As WebComponentFile
        ' The image entry keeps the full path, because GeneratedHTML refers to the image by file
        ' name only and relies on it being shipped beside the page.
        If mBaseTP.BackgroundImageFile.Length <> 0 Then
            compFile = New WebComponentFile
            compFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
            compFile.FullName = mBaseTP.BackgroundImageFile
            compFile.ResizeToFit = True
            compFile.IsResizeableImage = True


            filelist.Add(compFile)
        End If

        ' Blank RssFeedFile: the inline RSSData ships as a string file named after the component.
        ' A URL: only the demo address ships the embedded topNews.xml, and any other URL is
        ' requested live, so nothing ships. Otherwise it is a local path shipped as is. For
        ' example, "C:\feeds\news.xml" ships that file, and the script asks for "news.xml".
        If mBaseTP.RssFeedFile.Length = 0 Then
            compFile = New WebComponentFile
            compFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
            compFile.IsString = True
            compFile.StringData = mBaseTP.RSSData
            compFile.FullName = mName & ".xml"
            filelist.Add(compFile)
        ElseIf mBaseTP.RssFeedFile.StartsWith("http") Then
            If IsDemoURL() Then
                compFile = New WebComponentFile
                compFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
                compFile.FullName = "topNews.xml"
                compFile.StringData = FileUtils.GetEmbeddedFile("topNews.xml", "")
                compFile.IsBitmap = False
                compFile.IsString = True
                filelist.Add(compFile)
            End If
        Else
            compFile = New WebComponentFile
            compFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
            compFile.FullName = mBaseTP.RssFeedFile
            If mBaseTP.RssFeedFile.Length <> 0 Then
                filelist.Add(compFile)
            End If
        End If
        Return filelist
    End Function

    ''' <summary>
    ''' Returns four parts in this order: an XML request chain, a one-shot timer, the shared
    ''' variables, and one function block built from the embedded script template.
    ''' </summary>
    Public Overrides Function GetJSComponents() As System.Collections.Generic.List(Of JSComponent)
        Dim retlist As New List(Of JSComponent)

        Dim fillvar As String

        Dim xmlrequestchain As New JSCXMLRequestChain
        retlist.Add(xmlrequestchain)

        ' Fires once, 5.5 s after start. The handler name carries the component name so that
        ' several tickers on one page do not share a handler.
        Dim timer As New JSCTimer
        timer.HandlerName = "getFeed_" & Name
        timer.TimerMS = 5500
        timer.OneTime = True
        retlist.Add(timer)

        ' Every variable name carries the component name to keep it unique per instance. Initial
        ' values are JavaScript literals written as strings, such as "0", "false" and "null".
        Dim sharedVar As New JSCSharedVars
        sharedVar.AddVar("currentItem_" & Name, "0")
        sharedVar.AddVar("pgCount_" & Name, "0")
        sharedVar.AddVar("pgStart_" & Name, "0")
        sharedVar.AddVar("resp_valid_" & Name, "false")
        sharedVar.AddVar("feedCounter_" & Name, "0")
        sharedVar.AddVar("root_" & Name, "null")
        sharedVar.AddVar("channels_" & Name, "null")
        sharedVar.AddVar("items_" & Name, "null")
        sharedVar.AddVar(Name & "_Minute", "true")

        ' Each of the four Enable settings becomes a JavaScript boolean literal that the template
        ' script can read per line.
        If mBaseTP.MainTitleEnable Then
            sharedVar.AddVar("bMainTitle_" & Name, "true")
        Else
            sharedVar.AddVar("bMainTitle_" & Name, "false")
        End If
        If mBaseTP.ItemTitleEnable Then
            sharedVar.AddVar("bItemTitle_" & Name, "true")
        Else
            sharedVar.AddVar("bItemTitle_" & Name, "false")
        End If
        If mBaseTP.DescriptionEnable Then
            sharedVar.AddVar("bDescription_" & Name, "true")
        Else
            sharedVar.AddVar("bDescription_" & Name, "false")
        End If
        If mBaseTP.PubDateEnable Then
            sharedVar.AddVar("bPubDate_" & Name, "true")
        Else
            sharedVar.AddVar("bPubDate_" & Name, "false")
        End If

        retlist.Add(sharedVar)

        Dim myFunction As New JSCFunctions()
        fillvar = FileUtils.GetEmbeddedFile("rss_ticker_customizable_js1.txt", "")


        ' Mirrors the feed cases in GetAdditionalFileList. The demo address maps to "topNews.xml",
        ' another URL is used unchanged, a blank setting maps to the component name plus ".xml",
        ' and a local path is reduced to its file name.
        Dim modrsss As String
        If mBaseTP.RssFeedFile.StartsWith("http") Then ' if the file is a url then use the demo file or the url itself
            If IsDemoURL() Then
                modrsss = "topNews.xml"
            Else
                modrsss = mBaseTP.RssFeedFile

            End If
        ElseIf mBaseTP.RssFeedFile.Length = 0 Then 'if the rssfeedfile is blank then use a filename from the name
            modrsss = mName & ".xml"
        Else 'otherwise use the filename provided and assume its a local file
            modrsss = System.IO.Path.GetFileName(mBaseTP.RssFeedFile)
        End If


        ' Plain string replacement changes every occurrence of a placeholder. A placeholder that
        ' is absent from the template is simply a no-op.
        fillvar = fillvar.Replace("$WPC_NAME$", Name)
        fillvar = fillvar.Replace("$RSS_URL$", modrsss)

        'number of feed retries before we get the short timeout

        fillvar = fillvar.Replace("$FEED_RETRIES$", CStr(3))

        'when we get the short timeout
        Dim shortReset As Integer = 5

        'calculate how many timeouts for a feed refresh
        Dim feedReset As Integer
        ' Converts the refresh period into a count of timer ticks. For example, 10 minutes with
        ' TimerMS 5000 gives 600 / 5 = 120 ticks. A non-whole result is rounded by CInt, so 60 / 7
        ' ≈ 8.57 becomes 9. TimerMS of 0 yields an infinite double, and CInt then throws an
        ' OverflowException.
        feedReset = 60 * mBaseTP.FeedUpdateMinutes
        feedReset = CInt(feedReset / (mBaseTP.TimerMS / 1000))


        ' Five intervals is the short reset count placed into the script.
        fillvar = fillvar.Replace("$SHORT_RESET$", CStr(shortReset)) ' this many intervals to short reset timeout
        fillvar = fillvar.Replace("$FEED_RESET$", CStr(feedReset)) ' this many ticks to reload the feed





        ' Both values are inserted as plain numbers, with no range checking.
        fillvar = fillvar.Replace("$MAXCHARS$", mBaseTP.MaxCharacters.ToString)
        fillvar = fillvar.Replace("$UPDATE_MS$", CStr(mBaseTP.TimerMS))


        ' The whole filled template becomes the body of a single function component.
        myFunction.AppendCode(fillvar)
        retlist.Add(myFunction)
        Return retlist
    End Function

    ''' <summary>
    ''' Builds four stacked text boxes from the embedded HTML template. The boxes are ordered top to
    ''' bottom by their Y offsets, followed by the background, name and padding substitutions.
    ''' </summary>
    Public Overrides Function GeneratedHTML() As String

        Dim htmlText As String = FileUtils.GetEmbeddedFile("rss_ticker_customizable_html.txt", "")

        Dim backgroundImage As String = ""
        Dim backgroundStyle As String = ""
        ' A background image takes precedence over the background colour. A transparent colour
        ' produces no background style at all.
        If mBaseTP.BackgroundImageFile.Length <> 0 Then
            backgroundImage = System.IO.Path.GetFileName(mBaseTP.BackgroundImageFile)
            backgroundStyle = "background-image:url(" & backgroundImage & "); background-repeat:no-repeat;"
        Else
            If Me.BackgroundColor = Color.Transparent Then
                backgroundStyle = ""
            Else
                backgroundStyle = "background:" & ColorUtils.ColorToHTMLHex(Me.BackgroundColor) & ";"
            End If
        End If


        ' The offsets are percentages of the inner height. Array.Sort with a key array and an item
        ' array sorts the offsets ascending and moves the line keys along with them, so slot 0
        ' holds the topmost line. For example, offsets 0, 20, 40, 10 sort to keys 1, 4, 2, 3,
        ' which puts the publication date second. Array.Sort is not stable, so the order of equal
        ' offsets is not guaranteed.
        Dim textLine(3) As Integer
        textLine(0) = mBaseTP.MainTitleYOffset
        textLine(1) = mBaseTP.ItemTitleYOffset
        textLine(2) = mBaseTP.DescriptionYOffset
        textLine(3) = mBaseTP.PubDateYOffset
        Dim textLineKey(3) As Integer
        Const MAIN_TITLE As Integer = 1
        Const ITEM_TITLE As Integer = 2
        Const DESCRIPTION As Integer = 3
        Const PUB_DATE As Integer = 4

        textLineKey(0) = MAIN_TITLE
        textLineKey(1) = ITEM_TITLE
        textLineKey(2) = DESCRIPTION
        textLineKey(3) = PUB_DATE

        Array.Sort(textLine, textLineKey)

        ' The inner area excludes margins, and all tops and heights below are computed inside it.
        Dim iHeight As Integer = Me.Height - (mMargin.Top + mMargin.Bottom)
        Dim iWidth As Integer = Me.Width - (mMargin.Left + mMargin.Right)
        Dim topY(3) As Integer
        Dim textAlign(3) As String
        Dim verticalAlign(3) As String
        Dim fontFamily(3) As String
        Dim fontSize(3) As String
        Dim fontWeight(3) As String
        Dim fontStyle(3) As String
        Dim textName(3) As String
        Dim textText(3) As String

        Dim index As Integer = 0
        ' Fills one slot per line in sorted order. Each top is that line's percentage of the inner
        ' height, so 25% of 200 gives 50.
        For Each textkey As Integer In textLineKey

            Select Case textkey
                Case MAIN_TITLE
                    topY(index) = CInt(iHeight * mBaseTP.MainTitleYOffset / 100)
                    textAlign(index) = mBaseTP.MainTitleTextAlign
                    verticalAlign(index) = mBaseTP.MainTitleVerticalAlign
                    fontFamily(index) = mBaseTP.MainTitleFontFamily
                    fontSize(index) = CStr(mCC.ConvertHeight(mBaseTP.MainTitleFontSize))
                    fontWeight(index) = mBaseTP.MainTitleFontWeight
                    fontStyle(index) = mBaseTP.MainTitleFontStyle
                    textName(index) = "mainTitle_" & Name
                    ' Only the main title receives static text. The other three lines start empty
                    ' in the HTML.
                    If mBaseTP.UserDefinedMainTitle.Length <> 0 Then
                        textText(index) = mBaseTP.UserDefinedMainTitle
                    Else
                        textText(index) = ""
                    End If

                Case ITEM_TITLE
                    topY(index) = CInt(iHeight * mBaseTP.ItemTitleYOffset / 100)
                    textAlign(index) = mBaseTP.ItemTitleTextAlign
                    verticalAlign(index) = mBaseTP.ItemTitleVerticalAlign
                    fontFamily(index) = mBaseTP.ItemTitleFontFamily
                    fontSize(index) = CStr(mCC.ConvertHeight(mBaseTP.ItemTitleFontSize))
                    fontWeight(index) = mBaseTP.ItemTitleFontWeight
                    fontStyle(index) = mBaseTP.ItemTitleFontStyle
                    textName(index) = "itemTitle_" & Name
                    textText(index) = ""
                Case PUB_DATE
                    topY(index) = CInt(iHeight * mBaseTP.PubDateYOffset / 100)
                    textAlign(index) = mBaseTP.PubDateTextAlign
                    verticalAlign(index) = mBaseTP.PubDateVerticalAlign
                    fontFamily(index) = mBaseTP.PubDateFontFamily
                    fontSize(index) = CStr(mCC.ConvertHeight(mBaseTP.PubDateFontSize))
                    fontWeight(index) = mBaseTP.PubDateFontWeight
                    fontStyle(index) = mBaseTP.PubDateFontStyle
                    textName(index) = "pubDate_" & Name
                    textText(index) = ""
                Case DESCRIPTION
                    topY(index) = CInt(iHeight * mBaseTP.DescriptionYOffset / 100)
                    textAlign(index) = mBaseTP.DescriptionTextAlign
                    verticalAlign(index) = mBaseTP.DescriptionVerticalAlign
                    fontFamily(index) = mBaseTP.DescriptionFontFamily
                    fontSize(index) = CStr(mCC.ConvertHeight(mBaseTP.DescriptionFontSize))
                    fontWeight(index) = mBaseTP.DescriptionFontWeight
                    fontStyle(index) = mBaseTP.DescriptionFontStyle
                    textName(index) = "description_" & Name
                    textText(index) = ""
            End Select
            index += 1
        Next

        ' Slot t fills the placeholders numbered t+1. Each box is as tall as the gap to the next
        ' box's top, and the last box takes the rest of the inner height. For example, tops 0, 20,
        ' 40, 80 with a height of 200 give heights 20, 20, 40, 120.
        Dim t As Integer
        Dim textHeight As Integer ' compute the height of the text box so that it doesn't overlap
        For t = 0 To 3
            Dim i As Integer = t + 1
            ' fill in the html for a set of textboxs
            htmlText = htmlText.Replace("$TEXT" & i & "_TOPY$", CStr(topY(t)))
            htmlText = htmlText.Replace("$TEXTALIGN" & i & "$", textAlign(t))
            htmlText = htmlText.Replace("$VERTALIGN" & i & "$", verticalAlign(t))
            htmlText = htmlText.Replace("$FONTFAMILY" & i & "$", fontFamily(t))
            htmlText = htmlText.Replace("$FONTSIZE" & i & "$", fontSize(t))
            htmlText = htmlText.Replace("$FONTWEIGHT" & i & "$", fontWeight(t))
            htmlText = htmlText.Replace("$FONTSTYLE" & i & "$", fontStyle(t))
            htmlText = htmlText.Replace("$TEXT" & i & "_ID$", textName(t))
            htmlText = htmlText.Replace("$TEXT" & i & "$", textText(t))

            If t < 3 Then 'if not last then compute textHeight from difference between text tops
                textHeight = topY(t + 1) - topY(t)
                htmlText = htmlText.Replace("$TEXT" & i & "_HEIGHT$", CStr(topY(t + 1) - topY(t)))
            Else ' otherwise compute textheight from remainder
                textHeight = iHeight - topY(t)
            End If
            htmlText = htmlText.Replace("$TEXT" & i & "_HEIGHT$", CStr(textHeight))
        Next
        htmlText = htmlText.Replace("$TEXT_WIDTH$", CStr(iWidth))

        htmlText = htmlText.Replace("$BACKGROUND_STYLE$", backgroundStyle)
        ' Runs after the ticker-specific placeholders are filled, and before the name is
        ' substituted.
        htmlText = HTMLSimpleSubstitution(htmlText)
        htmlText = htmlText.Replace("$WPC_NAME$", mName)
        Dim paddingstyle As String = ""
        ' When mPadding.All is -1 the sides differ, so each side is written separately. Otherwise
        ' a single shorthand value is written.
        If mPadding.All <> -1 Then
            paddingstyle = "padding:" & CStr(mPadding.All) & "px;"
        Else
            paddingstyle = "padding-top:" & CStr(mPadding.Top) & "px; padding-left:" & CStr(mPadding.Left) & "px; padding-bottom:" & CStr(mPadding.Bottom) & "px; padding-right:" & CStr(mPadding.Right) & "px;"
        End If

        htmlText = htmlText.Replace("$PADDING_STYLE$", paddingstyle)
        Return htmlText
    End Function

    ''' <summary>
    ''' Compares RssFeedFile with one fixed demo address, ignoring case. Any other text, including
    ''' added spaces or a trailing slash, counts as a real URL.
    ''' </summary>
    Private Function IsDemoURL() As Boolean
        If String.Compare(mBaseTP.RssFeedFile, "http://internaldemo", True) = 0 Then
            Return True
        End If
        Return False

    End Function
End Class
