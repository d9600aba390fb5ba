' Renders a current-weather zone as five stacked bands: day name, condition image, temperature,
' low/high range and city. AddToGraphicsPanel draws an editor preview from fixed sample text and
' an embedded image. For web output, GeneratedHTML fills an embedded HTML template,
' GetJSComponents fills an embedded script, and GetAdditionalFileList gathers the files those two
' refer to by prefixed name. All three website interfaces call the same three builders. The band
' boundaries (0, 15, 55, 75 and 85 percent of zone height) are written out separately in the
' preview and in the HTML, so changing one set without the other makes them disagree.
Imports System.Drawing
Public Class LZCurrentWeather
    Inherits LayoutZone
    Implements IMP500Website
    Implements IExternalReferences
    Implements IMP700Website
    Implements IWebsiteCreator

    Public WeatherFeedFile As String = ""
    ''' <summary>
    ''' Used only to turn WeatherUpdateMinutes into a tick count for $FEED_RESET$. The JSCTimer
    ''' built in GetJSComponents keeps its own fixed interval.
    ''' </summary>
    Public TimerMS As Integer = 60000
    ''' <summary>
    ''' Fills only the template's $FONT_FAMILY$; each band's own font comes from its text properties
    ''' below.
    ''' </summary>
    Public FontFamily As String = "sans-serif"

    Public WeatherUpdateMinutes As Integer = 10


    ''' <summary>
    ''' The size given here is overwritten by GeneratedHTML on every run. The preview builds copies
    ''' with computed sizes instead of writing into these objects.
    ''' </summary>
    Public DayTextProperties As New LayoutTextProperties("sans-serif", 20, "bold", "normal", LayoutTextProperties.HorizontalAlignments.center, LayoutTextProperties.VerticalAlignments.middle)
    Public TemperatureTextProperties As New LayoutTextProperties("sans-serif", 20, "bold", "normal", LayoutTextProperties.HorizontalAlignments.center, LayoutTextProperties.VerticalAlignments.middle)
    Public RangeTextProperties As New LayoutTextProperties("sans-serif", 20, "bold", "normal", LayoutTextProperties.HorizontalAlignments.center, LayoutTextProperties.VerticalAlignments.middle)
    Public CityTextProperties As New LayoutTextProperties("sans-serif", 20, "bold", "normal", LayoutTextProperties.HorizontalAlignments.center, LayoutTextProperties.VerticalAlignments.middle)

    ''' <summary>
    ''' The background image appears only in the HTML and the file list, never in the preview.
    ''' </summary>
    Public BackgroundImage As New LayoutImage
    Public BackgroundImagePadding As New LayoutPadding(0)


    ''' <summary>
    ''' Builds the components in the same way as the MP700 and IWebsiteCreator methods, with no
    ''' setting from the website object.
    ''' </summary>
    Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
        Dim wcomp As New MP500Website.WebsiteComponents
        wcomp.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wcomp.styles = ""
        wcomp.JSComponents = GetJSComponents(outputFilePrefix)
        wcomp.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
        Return wcomp
    End Function

    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        ' Draws with fixed sample values ("Wednesday", 78°, Lo 58°/Hi 80°, a sample city) rather
        ' than feed data.
        Dim x, y, width, height, dayTopPct, imageTopPct, tempTopPct, rangeTopPct As Integer
        Dim cityTop As Integer
        Dim rangeText, cityText As String

        x = cc.ConvertX(Me.LeftX)
        y = cc.ConvertY(Me.TopY)
        height = cc.ConvertHeight(Me.Height)
        width = cc.ConvertWidth(Me.Width)

        ' Band tops as percentages of zone height. At height 200 the bands are day 0–30, image
        ' 30–110, temperature 110–150, range 150–170 and city 170–200.
        dayTopPct = 0
        imageTopPct = 15
        tempTopPct = 55
        rangeTopPct = 75
        cityTop = 85

        gp.AddBlankPanel(x, y, width, height, Color.White)

        Dim fontprops As LayoutTextProperties
        Dim lp As LayoutTextProperties
        lp = Me.DayTextProperties
        ' Font size is 35% of the day band height. At height 400 the band is 60 pixels, so the
        ' font is 21.
        fontprops = New LayoutTextProperties(lp.FontFamily, ComputeFontSize(CInt(height * imageTopPct / 100.0), 35), lp.FontWeight, lp.FontStyle, lp.AlignHoriz, lp.AlignVert)
        ' The two colour arguments come in the opposite order here and for the city band than for
        ' the temperature and range bands. This mirrors the HTML, where day and city use white
        ' text on the zone colour and the others use zone-colour text on white.
        gp.AddTextPanel(x, CInt(y + height * dayTopPct / 100.0), width, CInt(height * imageTopPct / 100.0), Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, New LayoutColor(Color.White), Me.BackgroundColor, "Wednesday", fontprops, New LayoutPadding(0))

        ' Any exception while loading or placing the image is swallowed, so the text bands are
        ' still drawn.
        Try
            Dim bmp As Bitmap
            Dim imageresize As LayoutGraphicsPanel.imageResizeMode
            Dim mywidth As Integer
            bmp = EmbeddedResource.GetImage("hot.jpg", "")
            imageresize = LayoutGraphicsPanel.imageResizeMode.width_and_height
            ' The image is a square whose side is the image band height (40% of the zone), capped
            ' at the zone width and centred. Height 200 and width 60 give 80, capped to 60, at
            ' offset 0.
            mywidth = CInt(height * (tempTopPct - imageTopPct) / 100.0)
            If mywidth > width Then mywidth = width
            gp.AddImagePanel(CInt(x + (width - mywidth) / 2.0), CInt(y + (height * imageTopPct) / 100.0), mywidth, mywidth, bmp, imageresize, LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor)
        Catch ex As Exception

        End Try

        lp = Me.TemperatureTextProperties
        fontprops = New LayoutTextProperties(lp.FontFamily, ComputeFontSize(CInt(height * (rangeTopPct - tempTopPct) / 100.0), 60), lp.FontWeight, lp.FontStyle, lp.AlignHoriz, lp.AlignVert)
        ' Chr(176) is the degree sign appended to the sample temperature.
        gp.AddTextPanel(x, CInt(y + height * tempTopPct / 100.0), width, CInt(height * (rangeTopPct - tempTopPct) / 100.0), Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor, New LayoutColor(Color.White), "78" + Chr(176), fontprops, New LayoutPadding(0))

        lp = Me.RangeTextProperties
        fontprops = New LayoutTextProperties(lp.FontFamily, ComputeFontSize(CInt(height * (cityTop - rangeTopPct) / 100.0), 40), lp.FontWeight, lp.FontStyle, lp.AlignHoriz, lp.AlignVert)
        rangeText = "Lo 58" + Chr(176) + "    Hi 80" + Chr(176)
        gp.AddTextPanel(x, CInt(y + height * rangeTopPct / 100.0), width, CInt(height * (cityTop - rangeTopPct) / 100.0), Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor, New LayoutColor(Color.White), rangeText, fontprops, New LayoutPadding(0))

        lp = Me.CityTextProperties
        fontprops = New LayoutTextProperties(lp.FontFamily, ComputeFontSize(CInt(height * (100 - cityTop) / 100.0), 25), lp.FontWeight, lp.FontStyle, lp.AlignHoriz, lp.AlignVert)
        cityText = "Any City Usa, State"
        gp.AddTextPanel(x, CInt(y + height * cityTop / 100.0), width, CInt(height * (100 - cityTop) / 100.0), Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, New LayoutColor(Color.White), Me.BackgroundColor, cityText, fontprops, New LayoutPadding(0))
    End Sub

    ''' <summary>
    ''' Lists the files the HTML and script refer to, each written under outputFilePrefix so they
    ''' resolve beside the page.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
        Dim flist As New List(Of WebFile)
        Dim wfile As WebFile
        Dim ht As Integer
        Dim wd As Integer

        'If have a background image, create a webfile for it...
        If Me.BackgroundImage.FileName.Length <> 0 Then
            ' With any padding, the image is resized to the zone minus the padding on each side;
            ' otherwise it is resized to the full zone.
            If Me.BackgroundImagePadding.All <> 0 Then
                ht = cc.ConvertHeight(Me.Height - (Me.BackgroundImagePadding.Top + Me.BackgroundImagePadding.Bottom))
                wd = cc.ConvertWidth(Me.Width - (Me.BackgroundImagePadding.Left + Me.BackgroundImagePadding.Right))
            Else
                ht = cc.ConvertHeight(Me.Height)
                wd = cc.ConvertWidth(Me.Width)
            End If
            ' Only the file name is kept, behind the prefix. GeneratedHTML builds the same name
            ' for the CSS url, so the two must change together.
            Dim outputFile As String = outputFilePrefix + IO.Path.GetFileName(BackgroundImage.FileName)
            wfile = WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName, outputFile, ht, wd)
            flist.Add(wfile)
        End If

        'IF the weather feed file is one of the "internal demos", then add needed demo files
        'from resource file to the output
        If Me.WeatherFeedFile.StartsWith("http") Then
            If IsDemoURL() Then
                Dim bmp As Bitmap
                Dim xmlfile As String

                bmp = EmbeddedResource.GetImage("bkn.jpg", "")
                wfile = WebFile.CreateBitmapWebFile(outputFilePrefix + "bkn.jpg", bmp)
                flist.Add(wfile)

                xmlfile = EmbeddedResource.GetFile("weather_demo.xml", "")
                ' References to bkn.jpg inside the demo XML are rewritten to the prefixed copy
                ' added just above.
                xmlfile = xmlfile.Replace("bkn.jpg", outputFilePrefix + "bkn.jpg")
                wfile = WebFile.CreateStringDataWebFile(outputFilePrefix + "weather_demo.xml", xmlfile)
                flist.Add(wfile)
            End If
        ElseIf Me.WeatherFeedFile.Length <> 0 Then
            ' A local feed is copied beside the output, matching the feedurl that GetJSComponents
            ' gives the script.
            wfile = WebFile.CreateWebFile(Me.WeatherFeedFile, outputFilePrefix + IO.Path.GetFileName(Me.WeatherFeedFile))
            flist.Add(wfile)
        End If
        Return flist
    End Function

    ''' <summary>
    ''' Returns a request helper, a one-shot timer, the shared counters and the filled feed script,
    ''' in that order.
    ''' </summary>
    Private Function GetJSComponents(ByVal outputFilePrefix As String) As List(Of JSComponent)
        Dim jsstring, wpname, feedurl As String
        Dim jslist As List(Of JSComponent)
        Dim xmpreq As JSCXMLRequestChain
        Dim timer As JSCTimer
        Dim vars As JSCSharedVars
        Dim funcs As JSCFunctions
        Dim shortreset As Integer
        Dim feedreset As Integer

        ' This suffix goes into the timer handler name, the shared variable names and $WPC_NAME$,
        ' so several weather zones can share one page.
        wpname = WebsiteUtil.WebSafeName(Me.Name)


        jslist = New List(Of JSComponent)

        xmpreq = New JSCXMLRequestChain
        jslist.Add(xmpreq)

        timer = New JSCTimer
        timer.HandlerName = "getFeed_" + wpname
        ' Fires once, 12000 ms after start, calling the handler named with the zone's suffix.
        timer.TimerMS = 12000
        timer.OneTime = True
        jslist.Add(timer)

        vars = New JSCSharedVars
        ' Initial values are passed as script literals: 3 retries and a counter of 0.
        vars.AddVar("feedRetries_" + wpname, "3")
        vars.AddVar("feedCounter_" + wpname, "0")
        jslist.Add(vars)


        funcs = New JSCFunctions
        jsstring = EmbeddedResource.GetFile("weather_current_js.txt", "")

        feedurl = Me.WeatherFeedFile
        ' Chooses the same target as GetAdditionalFileList: the prefixed demo XML, an http URL
        ' unchanged, or the prefixed copy of a local file.
        If Me.WeatherFeedFile.StartsWith("http") Then
            If IsDemoURL() Then
                feedurl = outputFilePrefix + "weather_demo.xml"
            End If
        Else
            ' For a feed that is not http, the script is given the file name under the prefix,
            ' without the directory, as the feed is copied.
            feedurl = outputFilePrefix + IO.Path.GetFileName(Me.WeatherFeedFile)
        End If
        jsstring = jsstring.Replace("$WPC_NAME$", wpname)
        jsstring = jsstring.Replace("$RSS_URL$", feedurl)

        ' The feed reset is expressed in TimerMS ticks. For example, 10 minutes at 60000 ms gives
        ' 600 / 60 = 10, and 15 minutes at 45000 ms gives 900 / 45 = 20. A TimerMS of zero makes
        ' the divisor zero, and CInt of the resulting infinity throws OverflowException.
        shortreset = 5
        feedreset = WeatherUpdateMinutes * 60
        feedreset = CInt(feedreset / (TimerMS / 1000.0))
        jsstring = jsstring.Replace("$SHORT_RESET$", CStr(shortreset))
        jsstring = jsstring.Replace("$FEED_RESET$", CStr(feedreset))


        funcs.AppendCode(jsstring)
        jslist.Add(funcs)

        Return jslist
    End Function

    ''' <summary>
    ''' Fills the embedded template's placeholders with pixel geometry, per-band CSS and colours. It
    ''' also sets FontSize on the zone's four text property objects.
    ''' </summary>
    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim htmlstring As String = ""
        Dim bgstyle As String = ""
        Dim fileName As String = ""
        Dim width, height, top, left, textwidth As Integer
        Dim dayTopPct, imageTopPct, tempTopPct, rangeTopPct As Integer
        Dim dayHeight, imageHeight, tempHeight, rangeHeight, cityHeight As Integer
        Dim cityTop As Integer
        Dim paddingstyle As String
        Dim wpname As String
        Dim padding As LayoutPadding
        Dim textProps As String
        Dim rangeImageStyle As String

        wpname = WebsiteUtil.WebSafeName(Me.Name)

        htmlstring = EmbeddedResource.GetFile("weather_current_html.txt", "")
        height = cc.ConvertHeight(Me.Height)
        width = cc.ConvertWidth(Me.Width)
        top = cc.ConvertHeight(Me.TopY)
        left = cc.ConvertWidth(Me.LeftX)


        '-- Handle background image if speccified.  Assume full width...
        If Me.BackgroundImage.FileName.Length <> 0 Then
            fileName = outputFilePrefix + IO.Path.GetFileName(Me.BackgroundImage.FileName)
            ' Without padding the image sits at the top-left; otherwise it is offset by the
            ' converted left and top padding.
            If Me.BackgroundImagePadding.All = 0 Then
                bgstyle = String.Format("background-image:url({0}); background-repeat:no-repeat; background-color:{1};", fileName, Me.BackgroundColor.ToHTMLHex)
            Else
                bgstyle = String.Format("background-image:url({0}); background-repeat:no-repeat; background-position:{1}px {2}px; background-color:{3};", fileName, cc.ConvertX(Me.BackgroundImagePadding.Left), cc.ConvertY(Me.BackgroundImagePadding.Top), Me.BackgroundColor.ToHTMLHex)
            End If
        Else
            ' No background image ..., just fill with background color if specified...
            If Me.BackgroundColor.IsTransparent() Then
                bgstyle = ""
            Else
                bgstyle = "background:" + Me.BackgroundColor.ToHTMLHex() + ";"
            End If
        End If


        textwidth = width

        dayTopPct = 0
        imageTopPct = 15
        tempTopPct = 55
        rangeTopPct = 75
        cityTop = 85


        ' Despite their names, these hold the cumulative pixel tops of each band. Each band's
        ' height is the difference between consecutive tops. At height 200 the tops are 0, 30,
        ' 110, 150 and 170, which gives heights of 30, 80, 40, 20 and 30.
        dayHeight = CInt(height * (dayTopPct) / 100.0)
        imageHeight = CInt(height * (imageTopPct) / 100.0)
        tempHeight = CInt(height * (tempTopPct) / 100.0)
        rangeHeight = CInt(height * (rangeTopPct) / 100.0)
        cityHeight = CInt(height * (cityTop) / 100.0)


        htmlstring = htmlstring.Replace("$DAY_TOPY$", CStr(dayHeight))
        htmlstring = htmlstring.Replace("$DAY_HEIGHT$", CStr(imageHeight - dayHeight))
        htmlstring = htmlstring.Replace("$DAY_BG_STYLE$", "background:" + Me.BackgroundColor.ToHTMLHex() + ";")
        htmlstring = htmlstring.Replace("$DAY_PADDING_STYLE$", "padding:0px;")
        ' Writes the computed size into the zone's own DayTextProperties, so the value persists
        ' after this call.
        Me.DayTextProperties.FontSize = ComputeFontSize(CInt(height * imageTopPct / 100.0), 35)
        textProps = MakeTextStyle(Me.DayTextProperties, Color.White)
        htmlstring = htmlstring.Replace("$DAY_TEXT_STYLE$", textProps)

        htmlstring = htmlstring.Replace("$IMAGE_TOPY$", CStr(imageHeight))
        htmlstring = htmlstring.Replace("$IMAGE_HEIGHT$", CStr(tempHeight - imageHeight))
        htmlstring = htmlstring.Replace("$IMAGE_BGCOLOR$", New LayoutColor(Color.White).ToHTMLHex())

        htmlstring = htmlstring.Replace("$TEMP_TOPY$", CStr(tempHeight))
        htmlstring = htmlstring.Replace("$TEMP_HEIGHT$", CStr(rangeHeight - tempHeight))
        htmlstring = htmlstring.Replace("$TEMP_BG_STYLE$", "background:" + New LayoutColor(Color.White).ToHTMLHex() + ";")
        htmlstring = htmlstring.Replace("$TEMP_PADDING_STYLE$", "padding:0px;")
        ' Temperature text is 60% of its band, which is 20% of the zone height. At height 200 the
        ' band is 40 pixels, so the font is 24.
        Me.TemperatureTextProperties.FontSize = ComputeFontSize(CInt(height * (rangeTopPct - tempTopPct) / 100.0), 60)
        textProps = MakeTextStyle(Me.TemperatureTextProperties, Me.BackgroundColor.ToSystemColor)
        htmlstring = htmlstring.Replace("$TEMP_TEXT_STYLE$", textProps)


        htmlstring = htmlstring.Replace("$RANGE_TOPY$", CStr(rangeHeight))
        htmlstring = htmlstring.Replace("$RANGE_HEIGHT$", CStr(cityHeight - rangeHeight))

        ' The range band style names splitter.jpg under the output prefix and sets a white
        ' background.
        rangeImageStyle = String.Format("background-image:url({0}splitter.jpg); " _
        + " background-repeat:no-repeat; " _
        + " background:{1};", _
        outputFilePrefix, _
        New LayoutColor(Color.White).ToHTMLHex)
        htmlstring = htmlstring.Replace("$RANGE_BG_STYLE$", rangeImageStyle)

        htmlstring = htmlstring.Replace("$RANGE_PADDING_STYLE$", "padding:0px;")
        ' Range text is 40% of a band that is 10% of the zone height. At height 200 the band is 20
        ' pixels, so the font is 8.
        Me.RangeTextProperties.FontSize = ComputeFontSize(CInt(height * (cityTop - rangeTopPct) / 100.0), 40)
        textProps = MakeTextStyle(Me.RangeTextProperties, Me.BackgroundColor.ToSystemColor)
        htmlstring = htmlstring.Replace("$RANGE_TEXT_STYLE$", textProps)

        htmlstring = htmlstring.Replace("$CITY_TOPY$", CStr(cityHeight))
        htmlstring = htmlstring.Replace("$CITY_HEIGHT$", CStr(height - cityHeight))
        htmlstring = htmlstring.Replace("$CITY_BG_STYLE$", "background:" + Me.BackgroundColor.ToHTMLHex() + ";")
        htmlstring = htmlstring.Replace("$CITY_PADDING_STYLE$", "padding:0px;")
        ' City text is 25% of the bottom 15% band. At height 200 the band is 30 pixels, and
        ' CInt(7.5) rounds to even, giving 7.
        Me.CityTextProperties.FontSize = ComputeFontSize(CInt(height * (100 - cityTop) / 100.0), 25)
        textProps = MakeTextStyle(Me.CityTextProperties, Color.White)
        htmlstring = htmlstring.Replace("$CITY_TEXT_STYLE$", textProps)

        htmlstring = htmlstring.Replace("$TEXT_WIDTH$", CStr(textwidth))
        htmlstring = htmlstring.Replace("$BACKGROUND_STYLE$", bgstyle)
        htmlstring = htmlstring.Replace("$FONT_FAMILY$", Me.FontFamily)
        htmlstring = htmlstring.Replace("$FGCOLOR$", Me.ForegroundColor.ToHTMLHex)
        htmlstring = htmlstring.Replace("$BGCOLOR$", Me.BackgroundColor.ToHTMLHex)


        ' Replace only touches placeholders present in the template, so any not found are left
        ' unchanged. A band placeholder such as $DAY_HEIGHT$ isn't matched by $HEIGHT$, because
        ' the character before HEIGHT is "_" rather than "$".
        htmlstring = htmlstring.Replace("$WIDTH$", CStr(width))
        htmlstring = htmlstring.Replace("$HEIGHT$", CStr(height))
        htmlstring = htmlstring.Replace("$TOPY$", CStr(top))
        htmlstring = htmlstring.Replace("$LEFTX$", CStr(left))
        htmlstring = htmlstring.Replace("$WPC_NAME$", wpname)

        ' Padding is always zero here, whatever BackgroundImagePadding holds; that padding affects
        ' only the background position and the resized image.
        padding = New LayoutPadding(0)
        paddingstyle = WebsiteUtil.MakePaddingStyle(padding)
        htmlstring = htmlstring.Replace("$PADDING_STYLE$", paddingstyle)
        ' The template's image slot is left empty in the generated HTML.
        htmlstring = htmlstring.Replace("$IMAGE_FILE$", "")
        Return htmlstring
    End Function

    Private Function IsDemoURL() As Boolean
        ' An exact, case-insensitive match with the demo marker; a longer URL that only starts
        ' with it doesn't match.
        If String.Compare(Me.WeatherFeedFile, "http://internaldemo", True) = 0 Then
            Return True
        End If
        Return False
    End Function

    Private Function ComputeFontSize(ByVal totalHeight As Integer, ByVal fontHeightpct As Integer) As Integer
        ' Rounds to an integer with banker's rounding. For example, 30 × 35 / 100 = 10.5 gives 10.
        Return CInt(totalHeight * fontHeightpct / 100.0)
    End Function

    Private Function MakeTextStyle(ByVal lp As LayoutTextProperties, ByVal textcolor As Color) As String
        Dim result As String
        Dim colorstring As String

        colorstring = ColorUtils.ColorToHTMLHex(textcolor)
        ' Alignment enum names go straight into CSS via ToString, so they must match valid CSS
        ' keywords such as center and middle.
        result = String.Format("text-align:{0}; vertical-align:{1}; font-family:{2}; font-size:{3}px; font-weight:{4}; font-style:{5}; color:{6};", _
            lp.AlignHoriz.ToString(), lp.AlignVert.ToString, lp.FontFamily, lp.FontSize, lp.FontWeight, lp.FontStyle, colorstring)
        Return result
    End Function

    ''' <summary>
    ''' Reports only the background image; the weather feed file is never listed here.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim list As New System.Collections.Generic.List(Of ExternalFileRef)
        Dim efr As ExternalFileRef

        If Me.BackgroundImage.FileName.Length <> 0 Then
            efr = New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            list.Add(efr)
        End If

        Return list

    End Function

    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef

        ' Names other than "BackgroundImage" are ignored.
        If efr.Name = "BackgroundImage" Then
            Me.BackgroundImage.FileName = efr.FileName
        End If

    End Sub

    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        Dim wcomp As New MP700Website.WebsiteComponents
        wcomp.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wcomp.styles = ""
        wcomp.JSComponents = GetJSComponents(outputFilePrefix)
        wcomp.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)
        Return wcomp
    End Function

    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        ' The padding is converted along with the base coordinates, so it stays in the same space
        ' as LeftX, TopY, Width and Height. GetAdditionalFileList subtracts it from Width and
        ' Height before converting the result.
        MyBase.AdjustCoordinates(cc)
        Me.BackgroundImagePadding = Me.BackgroundImagePadding.ConvertCoordinates(cc)
    End Sub

    ''' <summary>
    ''' The website type, options mask and edit-mode flag don't affect the output; the result
    ''' matches the MP500 and MP700 methods.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim wc As New WebsiteComponents
        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = ""
        wc.JSComponents = GetJSComponents(outputFilePrefix)
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return wc
    End Function
End Class
