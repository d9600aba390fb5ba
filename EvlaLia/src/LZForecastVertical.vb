' Builds a vertical weather-forecast zone for generated web pages: a city header, a divider, and
' four day rows (today, tomorrow and two later days). Each day row has a label, an icon cell, a
' splitter and a hi/lo cell, and today also gets a current-temperature band. GeneratedHTML works
' out every cell rectangle from the zone size, fills an embedded HTML template with them and
' stores them in mAreaRects. MakePreviewImage calls it first, then draws sample data into those
' same rectangles. The three website entry points bundle the same HTML, fixed CSS, a script built
' from an embedded template, and extra files chosen by WeatherFeedFile.
Imports System.Drawing

Public Class LZForecastVertical
    Inherits LayoutZone
    Implements IMP500Website
    Implements IMP700Website
    Implements IWebsiteCreator

    ''' <summary>
    ''' Cell layout from the most recent GeneratedHTML call, in that call's target pixels.
    ''' MakePreviewImage reads it, so it is meaningful only after GeneratedHTML has run at the scale
    ''' being drawn.
    ''' </summary>
    Private mAreaRects As AreaRects
    Public WeatherFeedFile As String = ""
    ''' <summary>
    ''' Substituted into the HTML template's $FONT_FAMILY$ slot. GeneratedStyles hard-codes
    ''' sans-serif and does not read this field.
    ''' </summary>
    Public FontFamily As String = "sans-serif"
    ''' <summary>
    ''' Substituted as the $FEED_RESET$ value of the page script by GetJSComponents.
    ''' </summary>
    Public FeedUpdateMinutes As Integer = 60

    ''' <summary>
    ''' One rectangle per cell, relative to the zone's own top-left corner (x and y start at 0), so
    ''' they can serve both as CSS offsets inside the zone and as drawing positions on the preview
    ''' panel. Label, temperature, city and divider cells span the full width; icon, split and hi/lo
    ''' cells share one row side by side.
    ''' </summary>
    Private Class AreaRects
        Public cityArea As Rectangle
        Public cityDivider As Rectangle
        Public todayDay As Rectangle
        Public todayTemp As Rectangle
        Public todayIcon As Rectangle
        Public todaySplit As Rectangle
        Public todayHiLo As Rectangle
        Public tomDay As Rectangle
        Public tomIcon As Rectangle
        Public tomSplit As Rectangle
        Public tomHiLo As Rectangle
        Public day1Day As Rectangle
        Public day1Icon As Rectangle
        Public day1Split As Rectangle
        Public day1HiLo As Rectangle
        Public day2Day As Rectangle
        Public day2Icon As Rectangle
        Public day2Split As Rectangle
        Public day2HiLo As Rectangle
    End Class

    ''' <summary>
    ''' Lists the files the generated site needs beside its HTML, each named with outputFilePrefix
    ''' so several zones can share one output folder. The splitter image is always added, because
    ''' the HTML template's $SPLITTER_IMG$ points at it. An empty WeatherFeedFile matches neither
    ''' branch and yields only the splitter.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
        Dim ret As New List(Of WebFile)
        Dim bmp As System.Drawing.Bitmap
        Dim wf As WebFile

        ' Any http URL enters this branch, but only the demo URL adds files. A real remote feed
        ' needs nothing copied, because GetJSComponents leaves the URL unchanged for the script to
        ' fetch.
        If (WeatherFeedFile.StartsWith("http")) Then
            ' The demo needs its sample icons and XML shipped with the site, since the page has no
            ' real feed to read.
            If (Me.IsDemoURL()) Then
                bmp = EmbeddedResource.GetImage("s_sct.jpg", "")
                wf = WebFile.CreateBitmapWebFile(outputFilePrefix & "s_sct.jpg", bmp)
                ret.Add(wf)

                bmp = EmbeddedResource.GetImage("s_bkn.jpg", "")
                wf = WebFile.CreateBitmapWebFile(outputFilePrefix & "s_bkn.jpg", bmp)
                ret.Add(wf)

                bmp = EmbeddedResource.GetImage("s_hi_shwrs40.jpg", "")
                wf = WebFile.CreateBitmapWebFile(outputFilePrefix & "s_hi_shwrs40.jpg", bmp)
                ret.Add(wf)

                bmp = EmbeddedResource.GetImage("s_hi_tsra50.jpg", "")
                wf = WebFile.CreateBitmapWebFile(outputFilePrefix & "s_hi_tsra50.jpg", bmp)
                ret.Add(wf)

                ' The bundled demo XML names its icons without the prefix. Each name is rewritten
                ' to the prefixed copy written above so the demo feed points at files that really
                ' exist in the output.
                Dim strData As String
                strData = EmbeddedResource.GetFile("weather_demo.xml", "")
                strData = strData.Replace("s_sct.jpg", outputFilePrefix & "s_sct.jpg")
                strData = strData.Replace("s_bkn.jpg", outputFilePrefix & "s_bkn.jpg")
                strData = strData.Replace("s_hi_shwrs40.jpg", outputFilePrefix & "s_hi_shwrs40.jpg")
                strData = strData.Replace("s_hi_tsra50.jpg", outputFilePrefix & "s_hi_tsra50.jpg")
                ' Saved as prefix + weather_demo.xml, the same URL that GetJSComponents hands to
                ' the script for the demo case.
                wf = WebFile.CreateStringDataWebFile(outputFilePrefix & "weather_demo.xml", strData)
                ret.Add(wf)
            End If

        ElseIf (WeatherFeedFile.Length <> 0 AndAlso WeatherFeedFile.StartsWith("http://") = False) Then
            ' Reaching here means a non-empty value that does not start with http, i.e. a local
            ' path. The file is copied under prefix + its bare file name, which matches the rssURL
            ' built in GetJSComponents.
            wf = WebFile.CreateWebFile(WeatherFeedFile, outputFilePrefix & System.IO.Path.GetFileName(WeatherFeedFile))
            ret.Add(wf)
        End If

        bmp = EmbeddedResource.GetImage("s_splitter.jpg", "")
        wf = WebFile.CreateBitmapWebFile(outputFilePrefix & "s_splitter.jpg", bmp)
        ret.Add(wf)

        Return ret
    End Function

    ''' <summary>
    ''' Assembles the client-side pieces: an XML request helper, a one-shot timer that calls
    ''' getFeed_&lt;name&gt; after 9000 ms, two shared counters, and the forecast script from an
    ''' embedded template with its $…$ slots filled. Every script name is suffixed with the web-safe
    ''' zone name, so zones with different names get separate handlers and variables on one page.
    ''' </summary>
    Private Function GetJSComponents(ByVal outputFilePrefix As String) As List(Of JSComponent)

        Dim wpcName As String = WebsiteUtil.WebSafeName(Name)
        Dim JSComponents As List(Of JSComponent)
        JSComponents = New List(Of JSComponent)

        Dim jscXMLReq As New JSCXMLRequestChain()
        JSComponents.Add(jscXMLReq)

        Dim jscTimer As New JSCTimer()
        jscTimer.HandlerName = "getFeed_" & wpcName
        jscTimer.TimerMS = 9000
        jscTimer.OneTime = True
        JSComponents.Add(jscTimer)

        Dim jscVars As New JSCSharedVars()
        ' Starting values for the script's retry limit (3) and counter (0), emitted as text
        ' literals into the shared variable block.
        jscVars.AddVar("feedRetries_" & wpcName, "3")
        jscVars.AddVar("feedCounter_" & wpcName, "0")
        JSComponents.Add(jscVars)

        Dim jsCode As New JSCFunctions()
        Dim strTemp As String
        strTemp = EmbeddedResource.GetFile("forecast_vert_js.txt", "")

        ' The feed URL follows the same three cases as GetAdditionalFileList so the script
        ' requests a file that was actually produced. A remote URL stays unchanged; the demo maps
        ' to prefix + weather_demo.xml; a local path maps to prefix + file name. An empty
        ' WeatherFeedFile falls to the Else branch, and because GetFileName("") is empty, rssURL
        ' becomes just the prefix.
        Dim rssURL As String
        rssURL = WeatherFeedFile
        If (WeatherFeedFile.StartsWith("http")) Then
            If (IsDemoURL()) Then
                rssURL = outputFilePrefix + "weather_demo.xml"
            End If
        Else
            rssURL = outputFilePrefix + System.IO.Path.GetFileName(WeatherFeedFile)
        End If

        ' Placeholders are plain text substitutions, so every occurrence of each token in the
        ' template is replaced.
        strTemp = strTemp.Replace("$WPC_NAME$", wpcName)
        strTemp = strTemp.Replace("$RSS_URL$", rssURL)

        Dim shortResetMin As Integer
        Dim feedResetMin As Integer
        ' Fixed value for $SHORT_RESET$. Only $FEED_RESET$ follows the FeedUpdateMinutes setting.
        shortResetMin = 5
        feedResetMin = Me.FeedUpdateMinutes

        strTemp = strTemp.Replace("$SHORT_RESET$", CStr(shortResetMin))
        strTemp = strTemp.Replace("$FEED_RESET$", CStr(feedResetMin))

        jsCode.AppendCode(strTemp)
        JSComponents.Add(jsCode)

        Return JSComponents

    End Function

    ''' <summary>
    ''' Converts the zone to target pixels through cc, stacks the cells top to bottom into a fresh
    ''' AreaRects, saves it to mAreaRects and substitutes each rectangle into the HTML template as a
    ''' CSS position/size string. Side effect: every call, including the preview's, replaces
    ''' mAreaRects with rectangles at that call's scale.
    ''' </summary>
    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim txt As String = ""

        '------- BEGIN site HTML ----------
        Dim rowPadding As Integer = 10
        Dim output As String = ""
        Dim aligns As String = ""
        Dim iHeight As Integer
        Dim iWidth As Integer
        Dim iTopY As Integer
        Dim iLeftX As Integer

        ' Size and position are converted separately. Only the size drives the layout; TopY and
        ' LeftX go straight into the template's $TOPY$ and $LEFTX$ slots.
        iHeight = cc.ConvertHeight(Me.Height)
        iWidth = cc.ConvertWidth(Me.Width)
        iTopY = cc.ConvertHeight(Me.TopY)
        iLeftX = cc.ConvertWidth(Me.LeftX)

        Dim wpcName As String = WebsiteUtil.WebSafeName(Name)

        output = EmbeddedResource.GetFile("forecast_vert_html.txt", "")

        Dim cityAreaHeight As Integer
        Dim layoutWidth As Integer = iWidth
        Dim layoutHeight As Integer = iHeight
        Dim dividerHeight As Integer = 4
        Dim minRowHeight As Integer = 60
        Dim minRowInfoHeight As Integer = 28
        Dim highLowWidth As Integer
        Dim currentTop As Integer = 0
        ' Integer assignment from / rounds to the nearest value with ties to even: a height of 730
        ' gives 73, and 735 (73.5) gives 74.
        cityAreaHeight = layoutHeight / 10
        Dim defaultRowHeight As Integer
        Dim extraHeight As Integer

        currentTop = 0

        Dim rects As New AreaRects()

        rects.cityArea = New Rectangle(0, currentTop, layoutWidth, cityAreaHeight)
        currentTop += rects.cityArea.Height

        rects.cityDivider = New Rectangle(0, currentTop, layoutWidth, dividerHeight)
        currentTop += rects.cityDivider.Height

        ' The height left after fixed parts (city, divider, padding, four label rows, minimum
        ' temperature band) is shared equally among the four icon rows. With layoutHeight 730: 730
        ' − (73 + 4 + 10 + 112 + 60) = 471, and 471 / 4 = 117.75, which rounds to 118.
        defaultRowHeight = (layoutHeight - (rects.cityArea.Height + dividerHeight + rowPadding + (4 * minRowInfoHeight) + minRowHeight)) / 4
        highLowWidth = 0
        ' extraHeight is whatever rounding left over or overshot, and it is folded into the
        ' temperature band. Continuing 730: 730 − (259 + 472) = −1, so minRowHeight becomes 59.
        ' The stacked cells then total exactly layoutHeight − rowPadding (720 here), while
        ' rowPadding is never placed.
        extraHeight = layoutHeight - (rects.cityArea.Height + dividerHeight + rowPadding + (4 * minRowInfoHeight) + minRowHeight + (4 * defaultRowHeight))
        minRowHeight += extraHeight

        ' Wide zones split each icon row into two halves around a 10 px splitter. Narrow zones use
        ' a fixed 100 px icon cell and give the hi/lo cell whatever width remains.
        If (layoutWidth >= 210) Then
            rects.todayDay = New Rectangle(0, currentTop, layoutWidth, minRowInfoHeight)
            currentTop += rects.todayDay.Height

            rects.todayTemp = New Rectangle(0, currentTop, layoutWidth, minRowHeight)
            currentTop += rects.todayTemp.Height

            ' For width 400: icon 0..195 (width 195), splitter at 195 width 10, hi/lo at 205 width
            ' 400 − 205 = 195. The CInt on the hi/lo width keeps that width consistent with its
            ' rounded x position.
            rects.todayIcon = New Rectangle(0, currentTop, layoutWidth / 2 - 5, defaultRowHeight)
            rects.todaySplit = New Rectangle(layoutWidth / 2 - 5, currentTop, 10, defaultRowHeight)
            rects.todayHiLo = New Rectangle(layoutWidth / 2 + 5, currentTop, layoutWidth - CInt(layoutWidth / 2 + 5), defaultRowHeight)
            currentTop += defaultRowHeight

            rects.tomDay = New Rectangle(0, currentTop, layoutWidth, minRowInfoHeight)
            currentTop += rects.tomDay.Height

            rects.tomIcon = New Rectangle(0, currentTop, layoutWidth / 2 - 5, defaultRowHeight)
            rects.tomSplit = New Rectangle(layoutWidth / 2 - 5, currentTop, 10, defaultRowHeight)
            rects.tomHiLo = New Rectangle(layoutWidth / 2 + 5, currentTop, layoutWidth - CInt(layoutWidth / 2 + 5), defaultRowHeight)
            currentTop += defaultRowHeight

            rects.day1Day = New Rectangle(0, currentTop, layoutWidth, minRowInfoHeight)
            ' Advances by one label-row height. tomDay.Height equals minRowInfoHeight, the same
            ' height as day1Day.
            currentTop += rects.tomDay.Height

            rects.day1Icon = New Rectangle(0, currentTop, layoutWidth / 2 - 5, defaultRowHeight)
            rects.day1Split = New Rectangle(layoutWidth / 2 - 5, currentTop, 10, defaultRowHeight)
            rects.day1HiLo = New Rectangle(layoutWidth / 2 + 5, currentTop, layoutWidth - CInt(layoutWidth / 2 + 5), defaultRowHeight)
            currentTop += defaultRowHeight

            rects.day2Day = New Rectangle(0, currentTop, layoutWidth, minRowInfoHeight)
            currentTop += rects.tomDay.Height

            rects.day2Icon = New Rectangle(0, currentTop, layoutWidth / 2 - 5, defaultRowHeight)
            rects.day2Split = New Rectangle(layoutWidth / 2 - 5, currentTop, 10, defaultRowHeight)
            rects.day2HiLo = New Rectangle(layoutWidth / 2 + 5, currentTop, layoutWidth - CInt(layoutWidth / 2 + 5), defaultRowHeight)
            currentTop += defaultRowHeight
        Else
            rects.todayDay = New Rectangle(0, currentTop, layoutWidth, minRowInfoHeight)
            currentTop += rects.todayDay.Height

            rects.todayTemp = New Rectangle(0, currentTop, layoutWidth, minRowHeight)
            currentTop += rects.todayTemp.Height

            ' Fixed split: icon 0..100, splitter 100..110, hi/lo from 110 to the right edge. For
            ' width 200, the hi/lo cell is 90 wide.
            rects.todayIcon = New Rectangle(0, currentTop, 100, defaultRowHeight)
            rects.todaySplit = New Rectangle(100, currentTop, 10, defaultRowHeight)
            rects.todayHiLo = New Rectangle(110, currentTop, layoutWidth - 110, defaultRowHeight)
            currentTop += defaultRowHeight

            rects.tomDay = New Rectangle(0, currentTop, layoutWidth, minRowInfoHeight)
            currentTop += rects.tomDay.Height

            rects.tomIcon = New Rectangle(0, currentTop, 100, defaultRowHeight)
            rects.tomSplit = New Rectangle(100, currentTop, 10, defaultRowHeight)
            rects.tomHiLo = New Rectangle(110, currentTop, layoutWidth - 110, defaultRowHeight)
            currentTop += defaultRowHeight

            rects.day1Day = New Rectangle(0, currentTop, layoutWidth, minRowInfoHeight)
            currentTop += rects.tomDay.Height

            rects.day1Icon = New Rectangle(0, currentTop, 100, defaultRowHeight)
            rects.day1Split = New Rectangle(100, currentTop, 10, defaultRowHeight)
            rects.day1HiLo = New Rectangle(110, currentTop, layoutWidth - 110, defaultRowHeight)
            currentTop += defaultRowHeight

            rects.day2Day = New Rectangle(0, currentTop, layoutWidth, minRowInfoHeight)
            ' Advances by minRowInfoHeight, read from tomDay as in the wide branch.
            currentTop += rects.tomDay.Height

            rects.day2Icon = New Rectangle(0, currentTop, 100, defaultRowHeight)
            rects.day2Split = New Rectangle(100, currentTop, 10, defaultRowHeight)
            rects.day2HiLo = New Rectangle(110, currentTop, layoutWidth - 110, defaultRowHeight)
            currentTop += defaultRowHeight
        End If

        ' Stored before the template substitutions so MakePreviewImage can draw into exactly the
        ' same cells this layout produced.
        mAreaRects = rects

        output = output.Replace("$CITY_SIZE$", MakeSizeStyle(rects.cityArea))
        output = output.Replace("$CITY_DIVIDER_SIZE$", MakeSizeStyle(rects.cityDivider))
        output = output.Replace("$TODAY_CURRENT_TODAY_SIZE$", MakeSizeStyle(rects.todayDay))
        output = output.Replace("$TODAY_CURRENT_TEMP_SIZE$", MakeSizeStyle(rects.todayTemp))
        output = output.Replace("$TODAY_FORECAST_ICON_SIZE$", MakeSizeStyle(rects.todayIcon))
        output = output.Replace("$SPLITTER_TODAY_SIZE$", MakeSizeStyle(rects.todaySplit))
        output = output.Replace("$TODAY_FORECAST_HILO_SIZE$", MakeSizeStyle(rects.todayHiLo))
        ' Centers a 100 px block in the icon-row height; with defaultRowHeight 118 this gives 9.
        ' The value is a Double converted to text, so an odd row height gives a fractional offset
        ' such as 8.5. MakePreviewImage pads the temperature text with the same expression.
        output = output.Replace("$TEMP_NOW_PAD_OFFSET$", (defaultRowHeight - 100) / 2)

        output = output.Replace("$TOM_FORECAST_TOM_SIZE$", MakeSizeStyle(rects.tomDay))
        output = output.Replace("$TOM_FORECAST_ICON_SIZE$", MakeSizeStyle(rects.tomIcon))
        output = output.Replace("$SPLITTER_TOM_SIZE$", MakeSizeStyle(rects.tomSplit))
        output = output.Replace("$TOM_FORECAST_HILO_SIZE$", MakeSizeStyle(rects.tomHiLo))

        output = output.Replace("$DAY1_FORECAST_WEEKDAY_SIZE$", MakeSizeStyle(rects.day1Day))
        output = output.Replace("$DAY1_FORECAST_ICON_SIZE$", MakeSizeStyle(rects.day1Icon))
        output = output.Replace("$SPLITTER_DAY1_SIZE$", MakeSizeStyle(rects.day1Split))
        output = output.Replace("$DAY1_FORECAST_HILO_SIZE$", MakeSizeStyle(rects.day1HiLo))

        output = output.Replace("$DAY2_FORECAST_WEEKDAY_SIZE$", MakeSizeStyle(rects.day2Day))
        output = output.Replace("$DAY2_FORECAST_ICON_SIZE$", MakeSizeStyle(rects.day2Icon))
        output = output.Replace("$SPLITTER_DAY2_SIZE$", MakeSizeStyle(rects.day2Split))
        output = output.Replace("$DAY2_FORECAST_HILO_SIZE$", MakeSizeStyle(rects.day2HiLo))


        output = output.Replace("$FONT_FAMILY$", Me.FontFamily)
        ' Foreground text color is fixed at white, while the background comes from the zone's
        ' BackgroundColor.
        output = output.Replace("$FGCOLOR$", "#FFFFFF")
        output = output.Replace("$BGCOLOR$", Me.BackgroundColor.ToHTMLHex)
        output = output.Replace("$WIDTH$", layoutWidth)
        output = output.Replace("$HEIGHT$", layoutHeight)
        output = output.Replace("$TOPY$", iTopY)
        output = output.Replace("$LEFTX$", iLeftX)
        output = output.Replace("$WPC_NAME$", wpcName)
        ' Must match the prefixed splitter file name that GetAdditionalFileList always adds.
        output = output.Replace("$SPLITTER_IMG$", outputFilePrefix & "s_splitter.jpg")

        Return output

    End Function

    Private Function IsDemoURL() As Boolean

        If (String.Compare(Me.WeatherFeedFile, "http://internaldemo", True) = 0) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Formats a rectangle as inline CSS with Y as top and X as left. Rectangle(0, 77, 400, 28)
    ''' gives "top:77px; left:0px; height:28px; width:400px;".
    ''' </summary>
    Private Function MakeSizeStyle(ByVal rect As Rectangle) As String
        Dim sz As String
        sz = "top:{0}px; left:{1}px; height:{2}px; width:{3}px;"
        sz = String.Format(sz, rect.Y, rect.X, rect.Height, rect.Width)
        Return sz
    End Function

    ''' <summary>
    ''' Returns the CSS classes used by the template's text cells: hi/lo 18 px, day labels 20 px,
    ''' city 25 px with 5 px side padding, current temperature 48 px. All are bold and use
    ''' table-cell display with vertical-align middle, so text centers vertically inside the sized
    ''' cells. The font family here is fixed, not taken from FontFamily.
    ''' </summary>
    Private Function GeneratedStyles() As String

        Dim ret As String = vbCrLf

        ret += "p.wfvhilo" & vbCrLf
        ret += "{" & vbCrLf
        ret += " padding-top:0px;" & vbCrLf
        ret += " padding-left:0px;" & vbCrLf
        ret += " padding-right:0px;" & vbCrLf
        ret += " padding-bottom:0px;" & vbCrLf
        ret += " display: table-cell;" & vbCrLf
        ret += " text-align:center;" & vbCrLf
        ret += " vertical-align:middle;" & vbCrLf
        ret += " font-family:sans-serif; " & vbCrLf
        ret += " font-size:18px;" & vbCrLf
        ret += " font-weight:Bold; " & vbCrLf
        ret += " font-style:normal;" & vbCrLf
        ret += "}" & vbCrLf & vbCrLf

        ret += "p.wfvday" & vbCrLf
        ret += "{" & vbCrLf
        ret += "padding-top:0px;" & vbCrLf
        ret += "padding-left:0px;" & vbCrLf
        ret += "padding-right:0px;" & vbCrLf
        ret += "padding-bottom:0px;" & vbCrLf
        ret += "display: table-cell;" & vbCrLf
        ret += "text-align:center;" & vbCrLf
        ret += "vertical-align:middle;" & vbCrLf
        ret += "font-family:sans-serif;" & vbCrLf
        ret += "font-size:20px;" & vbCrLf
        ret += "font-weight:Bold;" & vbCrLf
        ret += "font-style:normal;" & vbCrLf
        ret += "}" & vbCrLf & vbCrLf

        ret += "p.wfvcity" & vbCrLf
        ret += "{" & vbCrLf
        ret += "padding-top:0px;" & vbCrLf
        ret += "padding-left:5px;" & vbCrLf
        ret += "padding-right:5px;" & vbCrLf
        ret += "padding-bottom:0px;" & vbCrLf
        ret += "display: table-cell;" & vbCrLf
        ret += "text-align:center;" & vbCrLf
        ret += "vertical-align:middle;" & vbCrLf
        ret += "font-family:sans-serif;" & vbCrLf
        ret += "font-size:25px;" & vbCrLf
        ret += "font-weight:Bold;" & vbCrLf
        ret += "font-style:normal;" & vbCrLf
        ret += "}" & vbCrLf & vbCrLf

        ret += "p.wfvtempnow" & vbCrLf
        ret += "{" & vbCrLf
        ret += "padding-top:0px;" & vbCrLf
        ret += "padding-left:0px;" & vbCrLf
        ret += "padding-right:0px;" & vbCrLf
        ret += "padding-bottom:0px;" & vbCrLf
        ret += "display: table-cell;" & vbCrLf
        ret += "text-align:center;" & vbCrLf
        ret += "vertical-align:middle;" & vbCrLf
        ret += "font-family:sans-serif;" & vbCrLf
        ret += "font-size:48px;" & vbCrLf
        ret += "font-weight:Bold;" & vbCrLf
        ret += "font-style:normal;" & vbCrLf
        ret += "}" & vbCrLf & vbCrLf

        Return ret

    End Function
    ''' <summary>
    ''' Draws a design-time picture of the zone with hard-coded sample text and bundled icons. It
    ''' first runs GeneratedHTML at preview scale only to refresh mAreaRects, discarding the HTML,
    ''' and then paints each cell into a panel of that size. A zero Height divides by zero when
    ''' computing previewWidth.
    ''' </summary>
    Public Function MakePreviewImage() As System.Drawing.Bitmap
        Dim panel As LayoutGraphicsPanel
        Dim layoutWidth As Integer = Me.Width
        Dim layoutHeight As Integer = Me.Height
        Dim previewHeight As Integer = 730
        ' The preview is always 730 px tall, with width kept in the zone's aspect ratio: a 400 ×
        ' 800 zone gives 730 × 400 / 800 = 365.
        Dim previewWidth As Integer = (730 * layoutWidth) / layoutHeight

        ' Must run before any mAreaRects read below, because it is what fills mAreaRects at
        ' preview scale. An empty prefix is enough because the returned HTML is not used.
        GeneratedHTML(New CoordConvert(New LayoutSize(Me.Width, Me.Height), New LayoutSize(previewWidth, previewHeight)), "")

        panel = New LayoutGraphicsPanel(previewWidth, previewHeight)
        panel.AddBlankPanel(0, 0, previewWidth, previewHeight, Me.BackgroundColor.ToSystemColor)

        Dim tprops As New LayoutGraphicsPanel.TextProperties
        tprops.text = "City, State"
        tprops.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
        tprops.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
        tprops.pixelHeight = 20
        tprops.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
        tprops.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
        tprops.textPadding = New LayoutPadding(0)

        ' Label cells draw the background color as text on white, the reverse of the hi/lo and
        ' temperature cells, which draw white text on the background color.
        panel.AddTextPanel(Me.mAreaRects.cityArea.X, Me.mAreaRects.cityArea.Y, Me.mAreaRects.cityArea.Width, Me.mAreaRects.cityArea.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Color.White, Me.BackgroundColor.ToSystemColor, tprops)
        panel.AddBlankPanel(Me.mAreaRects.cityDivider.X, Me.mAreaRects.cityDivider.Y, Me.mAreaRects.cityDivider.Width, Me.mAreaRects.cityDivider.Height, Color.White)

        Dim ttProps As New LayoutGraphicsPanel.TextProperties
        ttProps.text = "Today"
        ttProps.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
        ttProps.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
        ttProps.pixelHeight = 20
        ttProps.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
        ttProps.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
        ttProps.textPadding = New LayoutPadding(0)

        panel.AddTextPanel(Me.mAreaRects.todayDay.X, Me.mAreaRects.todayDay.Y, Me.mAreaRects.todayDay.Width, Me.mAreaRects.todayDay.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Color.White, Me.BackgroundColor.ToSystemColor, ttProps)

        Dim ttemp As New LayoutGraphicsPanel.TextProperties
        ttemp.text = "78" & Chr(176)
        ttemp.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
        ttemp.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
        ttemp.pixelHeight = 48
        ttemp.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
        ttemp.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
        ' Top padding uses the same (icon row height − 100) / 2 offset as the page's
        ' $TEMP_NOW_PAD_OFFSET$, so the preview temperature sits where the page places it.
        ttemp.textPadding = New LayoutPadding(0, (Me.mAreaRects.todayIcon.Height - 100) / 2, 0, 0)

        panel.AddTextPanel(Me.mAreaRects.todayTemp.X, Me.mAreaRects.todayTemp.Y, Me.mAreaRects.todayTemp.Width, Me.mAreaRects.todayTemp.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor, Color.White, ttemp)

        ' Each image is drawn in its own Try, so a failed resource load or panel add drops only
        ' that image and the rest of the preview still renders.
        Try
            Dim m_image As System.Drawing.Bitmap = EmbeddedResource.GetImage("s_bkn.jpg", "")
            Dim resizeMode As LayoutGraphicsPanel.imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
            panel.AddImagePanel(Me.mAreaRects.todayIcon.X, Me.mAreaRects.todayIcon.Y, Me.mAreaRects.todayIcon.Width, Me.mAreaRects.todayIcon.Height, m_image, resizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
        Catch ex As Exception
        End Try

        Try
            Dim m_image As System.Drawing.Bitmap = EmbeddedResource.GetImage("s_splitter.jpg", "")
            Dim resizeMode As LayoutGraphicsPanel.imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
            panel.AddImagePanel(Me.mAreaRects.todaySplit.X, Me.mAreaRects.todaySplit.Y, Me.mAreaRects.todaySplit.Width, Me.mAreaRects.todaySplit.Height, m_image, resizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
        Catch ex As Exception
        End Try

        Dim tHiLo As New LayoutGraphicsPanel.TextProperties
        tHiLo.text = "Hi 84" & Chr(176) & vbNewLine & "Lo 70" & Chr(176)
        tHiLo.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
        tHiLo.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
        tHiLo.pixelHeight = 20
        tHiLo.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
        tHiLo.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
        tHiLo.textPadding = New LayoutPadding(0)

        panel.AddTextPanel(Me.mAreaRects.todayHiLo.X, Me.mAreaRects.todayHiLo.Y, Me.mAreaRects.todayHiLo.Width, Me.mAreaRects.todayHiLo.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor, Color.White, tHiLo)

        Dim ttom As New LayoutGraphicsPanel.TextProperties
        ttom.text = "Tomorrow"
        ttom.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
        ttom.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
        ttom.pixelHeight = 20
        ttom.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
        ttom.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
        ttom.textPadding = New LayoutPadding(0)

        panel.AddTextPanel(Me.mAreaRects.tomDay.X, Me.mAreaRects.tomDay.Y, Me.mAreaRects.tomDay.Width, Me.mAreaRects.tomDay.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Color.White, Me.BackgroundColor.ToSystemColor, ttom)

        Try
            Dim m_image As System.Drawing.Bitmap = EmbeddedResource.GetImage("s_sct.jpg", "")
            Dim resizeMode As LayoutGraphicsPanel.imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
            panel.AddImagePanel(Me.mAreaRects.tomIcon.X, Me.mAreaRects.tomIcon.Y, Me.mAreaRects.tomIcon.Width, Me.mAreaRects.tomIcon.Height, m_image, resizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
        Catch ex As Exception
        End Try

        Try
            Dim m_image As System.Drawing.Bitmap = EmbeddedResource.GetImage("s_splitter.jpg", "")
            Dim resizeMode As LayoutGraphicsPanel.imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
            panel.AddImagePanel(Me.mAreaRects.tomSplit.X, Me.mAreaRects.tomSplit.Y, Me.mAreaRects.tomSplit.Width, Me.mAreaRects.tomSplit.Height, m_image, resizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
        Catch ex As Exception
        End Try

        Dim tOmHiLo As New LayoutGraphicsPanel.TextProperties
        tOmHiLo.text = "Hi 81" & Chr(176) & vbNewLine & "Lo 68" & Chr(176)
        tOmHiLo.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
        tOmHiLo.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
        tOmHiLo.pixelHeight = 20
        tOmHiLo.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
        tOmHiLo.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
        tOmHiLo.textPadding = New LayoutPadding(0)

        panel.AddTextPanel(Me.mAreaRects.tomHiLo.X, Me.mAreaRects.tomHiLo.Y, Me.mAreaRects.tomHiLo.Width, Me.mAreaRects.tomHiLo.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor, Color.White, tOmHiLo)

        Dim fh1Day As New LayoutGraphicsPanel.TextProperties
        fh1Day.text = "Wednesday"
        fh1Day.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
        fh1Day.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
        fh1Day.pixelHeight = 20
        fh1Day.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
        fh1Day.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
        fh1Day.textPadding = New LayoutPadding(0)

        panel.AddTextPanel(Me.mAreaRects.day1Day.X, Me.mAreaRects.day1Day.Y, Me.mAreaRects.day1Day.Width, Me.mAreaRects.day1Day.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Color.White, Me.BackgroundColor.ToSystemColor, fh1Day)

        Try
            Dim m_image As System.Drawing.Bitmap = EmbeddedResource.GetImage("s_hi_shwrs40.jpg", "")
            Dim resizeMode As LayoutGraphicsPanel.imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
            panel.AddImagePanel(Me.mAreaRects.day1Icon.X, Me.mAreaRects.day1Icon.Y, Me.mAreaRects.day1Icon.Width, Me.mAreaRects.day1Icon.Height, m_image, resizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
        Catch ex As Exception
        End Try

        Try
            Dim m_image As System.Drawing.Bitmap = EmbeddedResource.GetImage("s_splitter.jpg", "")
            Dim resizeMode As LayoutGraphicsPanel.imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
            panel.AddImagePanel(Me.mAreaRects.day1Split.X, Me.mAreaRects.day1Split.Y, Me.mAreaRects.day1Split.Width, Me.mAreaRects.day1Split.Height, m_image, resizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
        Catch ex As Exception
        End Try

        Dim f1HiLo As New LayoutGraphicsPanel.TextProperties
        f1HiLo.text = "Hi 76" & Chr(176) & vbNewLine & "Lo 65" & Chr(176)
        f1HiLo.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
        f1HiLo.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
        f1HiLo.pixelHeight = 20
        f1HiLo.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
        f1HiLo.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
        f1HiLo.textPadding = New LayoutPadding(0)

        panel.AddTextPanel(Me.mAreaRects.day1HiLo.X, Me.mAreaRects.day1HiLo.Y, Me.mAreaRects.day1HiLo.Width, Me.mAreaRects.day1HiLo.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor, Color.White, f1HiLo)

        Dim fh2Day As New LayoutGraphicsPanel.TextProperties
        fh2Day.text = "Thursday"
        fh2Day.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
        fh2Day.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
        fh2Day.pixelHeight = 20
        fh2Day.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
        fh2Day.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
        fh2Day.textPadding = New LayoutPadding(0)

        panel.AddTextPanel(Me.mAreaRects.day2Day.X, Me.mAreaRects.day2Day.Y, Me.mAreaRects.day2Day.Width, Me.mAreaRects.day2Day.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Color.White, Me.BackgroundColor.ToSystemColor, fh2Day)

        Try
            Dim m_image As System.Drawing.Bitmap = EmbeddedResource.GetImage("s_hi_shwrs40.jpg", "")
            Dim resizeMode As LayoutGraphicsPanel.imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
            panel.AddImagePanel(Me.mAreaRects.day2Icon.X, Me.mAreaRects.day2Icon.Y, Me.mAreaRects.day2Icon.Width, Me.mAreaRects.day2Icon.Height, m_image, resizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
        Catch ex As Exception
        End Try

        Try
            Dim m_image As System.Drawing.Bitmap = EmbeddedResource.GetImage("s_splitter.jpg", "")
            Dim resizeMode As LayoutGraphicsPanel.imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
            panel.AddImagePanel(Me.mAreaRects.day2Split.X, Me.mAreaRects.day2Split.Y, Me.mAreaRects.day2Split.Width, Me.mAreaRects.day2Split.Height, m_image, resizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
        Catch ex As Exception
        End Try

        Dim f2HiLo As New LayoutGraphicsPanel.TextProperties
        f2HiLo.text = "Hi 76" & Chr(176) & vbNewLine & "Lo 65" & Chr(176)
        f2HiLo.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
        f2HiLo.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
        f2HiLo.pixelHeight = 20
        f2HiLo.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
        f2HiLo.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
        f2HiLo.textPadding = New LayoutPadding(0)

        panel.AddTextPanel(Me.mAreaRects.day2HiLo.X, Me.mAreaRects.day2HiLo.Y, Me.mAreaRects.day2HiLo.Width, Me.mAreaRects.day2HiLo.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor, Color.White, f2HiLo)

        ' Panels were placed at preview scale; the final bitmap is requested at the zone's own
        ' Width and Height.
        Return panel.GenerateBitmapImage(Me.Width, Me.Height)
    End Function

    ''' <summary>
    ''' Entry point for one website type. It rebuilds HTML, styles, script and file list on every
    ''' call, and the HTML step also replaces mAreaRects with the layout at cc's scale.
    ''' </summary>
    Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents

        Dim wc As New MP500Website.WebsiteComponents()

        wc.htmlText = Me.GeneratedHTML(cc, outputFilePrefix)
        wc.styles = Me.GeneratedStyles
        wc.JSComponents = Me.GetJSComponents(outputFilePrefix)
        wc.AdditionalFiles = Me.GetAdditionalFileList(cc, outputFilePrefix)
        Return wc

    End Function

    ''' <summary>
    ''' Places the preview bitmap on the layout panel, scaled to fill the zone's converted bounds.
    ''' Any exception while building or adding it is swallowed, so the zone simply does not appear
    ''' on that panel.
    ''' </summary>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        Dim pImage As System.Drawing.Bitmap
        Dim resizeMode As LayoutGraphicsPanel.imageResizeMode = LayoutGraphicsPanel.imageResizeMode.width_and_height
        Try
            pImage = Me.MakePreviewImage()
            gp.AddImagePanel(cc.ConvertX(Me.LeftX), cc.ConvertY(Me.TopY), cc.ConvertWidth(Me.Width), cc.ConvertHeight(Me.Height), pImage, resizeMode, LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor)
        Catch ex As Exception

        End Try

    End Sub

#Region "IMP700Website Implementation"
    ''' <summary>
    ''' Same assembly as the other entry points, returning this website type's component container.
    ''' Each call rebuilds everything and overwrites mAreaRects.
    ''' </summary>
    Public Function GetWebsiteComponents(ByVal website As MP700Website, _
                                         ByVal cc As CoordConvert, _
                                         ByVal outputFilePrefix As String) _
                                         As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents

        Dim wc As New MP700Website.WebsiteComponents()

        wc.htmlText = Me.GeneratedHTML(cc, outputFilePrefix)
        wc.styles = Me.GeneratedStyles
        wc.JSComponents = Me.GetJSComponents(outputFilePrefix)
        wc.AdditionalFiles = Me.GetAdditionalFileList(cc, outputFilePrefix)
        Return wc

    End Function

#End Region

    ''' <summary>
    ''' Adds no zone-specific adjustment; coordinate handling is left to LayoutZone.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
    End Sub

#Region "IWebsiteCreator Implementation"
    ''' <summary>
    ''' Generic entry point producing the same HTML, styles, script and files as the typed versions.
    ''' The websiteType, options mask and edit flag do not change the output.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents

        Dim wc As New WebsiteComponents()

        wc.htmlText = Me.GeneratedHTML(cc, outputFilePrefix)
        wc.styles = Me.GeneratedStyles
        wc.JSComponents = Me.GetJSComponents(outputFilePrefix)
        wc.AdditionalFiles = Me.GetAdditionalFileList(cc, outputFilePrefix)
        Return wc

    End Function

#End Region

End Class
