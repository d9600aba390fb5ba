' Lays out a horizontal weather forecast as five columns of absolutely positioned areas and fills
' their sizes into an embedded HTML template, taking the feed location and update interval from
' the TPForecastHorizontal given to the constructor. GetAdditionalFileList and GetJSComponents
' treat the feed the same way: the demo URL swaps in embedded images and a demo XML file, any
' other http URL is used as is with nothing shipped, and a local path is shipped and referenced by
' its file name. The script side is an XML request chain, a one-time timer, shared retry counters
' and the embedded forecast script. GeneratedHTML also keeps its computed rectangles in
' mAreaRects.
Imports System.Drawing

Public Class WPCForecastHorizontal
    Inherits WebPageComponent

    ''' <summary>
    ''' Every method reads this without a check, so the component must be built with a non-Nothing
    ''' TPForecastHorizontal.
    ''' </summary>
    Private mBaseTP As TPForecastHorizontal

    ''' <summary>
    ''' Replaced on each GeneratedHTML call, so it holds the layout of the most recent render.
    ''' </summary>
    Private mAreaRects As AreaRects

    ''' <summary>
    ''' Each field is the rectangle for the template area of the same name; s1 and s2 are the two
    ''' 10-pixel splitter strips.
    ''' </summary>
    Private Class AreaRects
        Public todayCurrent_today As Rectangle
        Public todayCurrent_temp As Rectangle
        Public todayCurrent_city As Rectangle
        Public todayForecast_icon As Rectangle
        Public todayForecast_hilo As Rectangle
        Public tomForecast_tom As Rectangle
        Public tomForecast_icon As Rectangle
        Public tomForecast_hilo As Rectangle
        Public s1 As Rectangle
        Public day1Forecast_weekday As Rectangle
        Public day1Forecast_icon As Rectangle
        Public day1Forecast_hilo As Rectangle
        Public s2 As Rectangle
        Public day2Forecast_weekday As Rectangle
        Public day2Forecast_icon As Rectangle
        Public day2Forecast_hilo As Rectangle
    End Class

    Private Sub New()
        ' Do not use this constructor.  Use Public New(ByVal tp As TPForecastHorizontal)
    End Sub

    Public Sub New(ByVal tp As TPForecastHorizontal)
        mBaseTP = tp
    End Sub

    Public Overrides Function GetAdditionalFileList() As System.Collections.Generic.List(Of WebComponentFile)
        Dim flist As New List(Of WebComponentFile)
        Dim aFile As WebComponentFile
        ' Three cases: the demo URL, any other http URL (nothing to ship, the browser fetches it),
        ' or a local file path.
        If (mBaseTP.WeatherFeedFile.StartsWith("http")) Then
            ' The demo needs four embedded weather images plus the demo feed, shipped as string
            ' data rather than as a bitmap.
            If (IsDemoURL()) Then
                'embedded demo images and demo feed file
                aFile = New WebComponentFile
                aFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
                aFile.FullName = "s_sct.jpg"
                aFile.BitmapObject = FileUtils.GetEmbeddedImage("s_sct.jpg", "")
                aFile.IsBitmap = True
                flist.Add(aFile)

                aFile = New WebComponentFile
                aFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
                aFile.FullName = "s_bkn.jpg"
                aFile.BitmapObject = FileUtils.GetEmbeddedImage("s_bkn.jpg", "")
                aFile.IsBitmap = True
                flist.Add(aFile)

                aFile = New WebComponentFile
                aFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
                aFile.FullName = "s_hi_shwrs40.jpg"
                aFile.BitmapObject = FileUtils.GetEmbeddedImage("s_hi_shwrs40.jpg", "")
                aFile.IsBitmap = True
                flist.Add(aFile)

                aFile = New WebComponentFile
                aFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
                aFile.FullName = "s_hi_tsra50.jpg"
                aFile.BitmapObject = FileUtils.GetEmbeddedImage("s_hi_tsra50.jpg", "")
                aFile.IsBitmap = True
                flist.Add(aFile)

                aFile = New WebComponentFile
                aFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
                aFile.FullName = "weather_demo.xml"
                aFile.StringData = FileUtils.GetEmbeddedFile("weather_demo.xml", "")
                aFile.IsBitmap = False
                aFile.IsString = True
                flist.Add(aFile)
            End If
        Else
            aFile = New WebComponentFile
            aFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
            aFile.FullName = mBaseTP.WeatherFeedFile
            ' An empty path fails the http test and lands here, but is dropped by this length
            ' check, so no file entry is shipped for it.
            If (mBaseTP.WeatherFeedFile.Length <> 0) Then
                flist.Add(aFile)
            End If
        End If

        ' The splitter image is shipped in every case, whatever the feed source.
        aFile = New WebComponentFile
        aFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
        aFile.FullName = "splitter2.jpg"
        aFile.BitmapObject = FileUtils.GetEmbeddedImage("splitter2.jpg", "")
        aFile.IsBitmap = True
        flist.Add(aFile)

        Return flist
    End Function

    Public Overrides Function GetJSComponents() As System.Collections.Generic.List(Of JSComponent)
        Dim jscList As New List(Of JSComponent)
        Dim xmlretrieverchain As New JSCXMLRequestChain
        jscList.Add(xmlretrieverchain)

        Dim timer As New JSCTimer
        ' The timer fires once, after 9000 ms, to start the first feed request; the handler name
        ' carries the component name so instances do not collide.
        timer.HandlerName = "getFeed_" + Me.Name
        timer.TimerMS = 9000
        timer.OneTime = True
        jscList.Add(timer)

        Dim vars As New JSCSharedVars
        ' Both shared variable names are suffixed with the component name, and their values go
        ' into the script as strings.
        vars.AddVar("feedRetries_" + Me.Name, "3")
        vars.AddVar("feedCounter_" + Me.Name, "0")
        jscList.Add(vars)

        Dim funcs As New JSCFunctions
        Dim t As String
        t = FileUtils.GetEmbeddedFile("forecast_horz_js.txt", "")

        Dim feedURL As String = mBaseTP.WeatherFeedFile
        ' Mirrors GetAdditionalFileList: the demo URL becomes the shipped weather_demo.xml,
        ' another http URL is kept unchanged, and a local path is cut to its file name, e.g.
        ' C:\feeds\w.xml gives w.xml.
        If (mBaseTP.WeatherFeedFile.StartsWith("http")) Then
            If (IsDemoURL()) Then
                feedURL = "weather_demo.xml"
            End If
        Else
            feedURL = System.IO.Path.GetFileName(mBaseTP.WeatherFeedFile)
        End If
        t = t.Replace("$WPC_NAME$", Me.Name)
        t = t.Replace("$RSS_URL$", feedURL)
        ' A fixed 5 minutes fills $SHORT_RESET$, while $FEED_RESET$ takes the configured
        ' FeedUpdateMinutes.
        Dim shortRetryMin As Int32 = 5
        Dim feedResetMin As Int32 = mBaseTP.FeedUpdateMinutes
        t = t.Replace("$SHORT_RESET$", CStr(shortRetryMin))
        t = t.Replace("$FEED_RESET$", CStr(feedResetMin))

        funcs.AppendCode(t)
        jscList.Add(funcs)
        Return jscList
    End Function

    Private Function IsDemoURL() As Boolean
        If (String.Compare(mBaseTP.WeatherFeedFile, "http://internaldemo", True) = 0) Then
            Return True
        End If
        Return False
    End Function


    Public Overrides Function GeneratedHTML() As String
        Dim html As String = ""
        Dim txtout As String = ""
        Dim backstyle As String = ""


        Dim Height As Integer
        Dim Width As Integer

        html = FileUtils.GetEmbeddedFile("forecast_horz_html.txt", "")

        Height = Me.Height
        Width = Me.Width
        ' CInt rounds to the nearest integer, so extra_width can be negative: width 802 gives
        ' columns of 160 and extra 2, width 803 gives 161 and extra -2, and column 5 absorbs the
        ' difference.
        Dim weekdayWidth = CInt(Width / 5)
        Dim extra_width = Width - (5 * weekdayWidth)

        Dim workingX As Int32 = 0

        Dim workingY As Int32

        Dim col1 As New Rectangle(workingX, 0, weekdayWidth, Height)

        workingX += col1.Width

        Dim col2 As New Rectangle(workingX, 0, weekdayWidth, Height)

        workingX += col2.Width

        Dim col3 As New Rectangle(workingX, 0, weekdayWidth, Height)

        workingX += col3.Width

        Dim col4 As New Rectangle(workingX, 0, weekdayWidth, Height)

        workingX += col4.Width

        Dim col5 As New Rectangle(workingX, 0, weekdayWidth, Height)

        Dim smallestPart As Int32

        Dim largerVertPart As Int32

        ' largerVertPart takes the rounding remainder so the bands always total Height: Height 201
        ' gives 101/2 = 50.5, which CInt rounds to 50, leaving 1 over, so largerVertPart = 51;
        ' Height 203 gives 52 and 51.
        smallestPart = CInt((Height - 100) / 2)
        largerVertPart = smallestPart

        workingY = 0

        Dim remainingVSpace As Int32 = Height - (100 + smallestPart + largerVertPart)

        largerVertPart += remainingVSpace

        ' Column 1 stacks three bands of smallestPart + 5, 95 and largerVertPart, which add up to
        ' Height.
        Dim area1 As New Rectangle(col1.X, workingY, col1.Width, smallestPart + 5)
        workingY += area1.Height
        Dim area2 As New Rectangle(col1.X, workingY, col1.Width, 95)
        workingY += area2.Height
        Dim area3 As New Rectangle(col1.X, workingY, col1.Width, largerVertPart)

        workingY = 0
        ' Column 2 has only two bands, with the lower one sized like the bottom band of the other
        ' columns so their bottoms line up.
        Dim area4 As New Rectangle(col2.X, workingY, col2.Width, Height - largerVertPart)
        workingY += area4.Height
        Dim area5 As New Rectangle(col2.X, workingY, col2.Width, largerVertPart)

        Dim reduced As Boolean = True
        Dim offsetRects As Integer = 0
        Dim widthOffset As Int32 = 0
        If (reduced) Then
            ' Columns 3 to 5 are trimmed by offsetRects to fit the splitters: with columns of 160,
            ' column 3's areas end at 475, splitter 1 spans 475 to 485, column 4's areas start at
            ' 485 with width 150, and splitter 2 spans 635 to 645.
            offsetRects = 5
        End If

        workingY = 0
        Dim area6 As New Rectangle(col3.X, workingY, col3.Width - offsetRects, smallestPart)
        workingY += area6.Height
        Dim area7 As New Rectangle(col3.X, workingY, col3.Width - offsetRects, 100)
        workingY += area7.Height
        Dim area8 As New Rectangle(col3.X, workingY, col3.Width - offsetRects, largerVertPart)

        Dim area9 As New Rectangle(col3.X + area8.Width, 0, 10, Height) ' splitter1


        workingY = 0
        Dim area10 As New Rectangle(col4.X + offsetRects, workingY, col4.Width - (2 * offsetRects), smallestPart)
        workingY += area10.Height
        Dim area11 As New Rectangle(col4.X + offsetRects, workingY, col4.Width - (2 * offsetRects), 100)
        workingY += area11.Height
        Dim area12 As New Rectangle(col4.X + offsetRects, workingY, col4.Width - (2 * offsetRects), largerVertPart)

        Dim area13 As New Rectangle(col4.X + area12.Width + offsetRects, 0, 10, Height) 'splitter 2

        workingY = 0
        ' Column 5 is offset only on the left and also takes extra_width, so its right edge
        ' reaches the full component width.
        Dim area14 As New Rectangle(col5.X + offsetRects, workingY, col5.Width + extra_width - (offsetRects), smallestPart)
        workingY += area14.Height
        Dim area15 As New Rectangle(col5.X + offsetRects, workingY, col5.Width + extra_width - (offsetRects), 100)
        workingY += area15.Height
        Dim area16 As New Rectangle(col5.X + offsetRects, workingY, col5.Width + extra_width - (offsetRects), largerVertPart)

        ' Only this mapping ties the numbered areas to the named fields: column 1 holds the
        ' current city, temperature and today areas, column 2 today's forecast, and columns 3 to 5
        ' the following days.
        Dim areaR As AreaRects = New AreaRects
        areaR.day1Forecast_hilo = area12
        areaR.day1Forecast_icon = area11
        areaR.day1Forecast_weekday = area10
        areaR.day2Forecast_hilo = area16
        areaR.day2Forecast_icon = area15
        areaR.day2Forecast_weekday = area14
        areaR.s1 = area9
        areaR.s2 = area13
        areaR.todayCurrent_city = area1
        areaR.todayCurrent_temp = area2
        areaR.todayCurrent_today = area3
        areaR.todayForecast_hilo = area5
        areaR.todayForecast_icon = area4
        areaR.tomForecast_hilo = area8
        areaR.tomForecast_icon = area7
        areaR.tomForecast_tom = area6

        Me.mAreaRects = areaR

        Dim TPFH As TPForecastHorizontal = Me.mBaseTP

        ' Each size placeholder becomes absolute top, left, height and width values for its area.
        html = html.Replace("$TODAY_CURRENT_TODAY_SIZE$", MakeSizeStyle(area3))
        html = html.Replace("$TODAY_CURRENT_TEMP_SIZE$", MakeSizeStyle(area2))
        html = html.Replace("$TODAY_CURRENT_CITY_SIZE$", MakeSizeStyle(area1))
        html = html.Replace("$TODAY_FORECAST_ICON_SIZE$", MakeSizeStyle(area4))
        html = html.Replace("$TODAY_FORECAST_HILO_SIZE$", MakeSizeStyle(area5))
        html = html.Replace("$TOM_FORECAST_TOM_SIZE$", MakeSizeStyle(area6))
        html = html.Replace("$TOM_FORECAST_ICON_SIZE$", MakeSizeStyle(area7))
        html = html.Replace("$TOM_FORECAST_HILO_SIZE$", MakeSizeStyle(area8))
        html = html.Replace("$SPLITTER_1_SIZE$", MakeSizeStyle(area9))
        html = html.Replace("$DAY1_FORECAST_WEEKDAY_SIZE$", MakeSizeStyle(area10))
        html = html.Replace("$DAY1_FORECAST_ICON_SIZE$", MakeSizeStyle(area11))
        html = html.Replace("$DAY1_FORECAST_HILO_SIZE$", MakeSizeStyle(area12))
        html = html.Replace("$SPLITTER_2_SIZE$", MakeSizeStyle(area13))
        html = html.Replace("$DAY2_FORECAST_WEEKDAY_SIZE$", MakeSizeStyle(area14))
        html = html.Replace("$DAY2_FORECAST_ICON_SIZE$", MakeSizeStyle(area15))
        html = html.Replace("$DAY2_FORECAST_HILO_SIZE$", MakeSizeStyle(area16))

        ' The shared substitutions run first, and $WPC_NAME$ is replaced afterwards.
        html = Me.HTMLSimpleSubstitution(html)
        html = html.Replace("$WPC_NAME$", mName)
        TPFH = Nothing

        Return html

    End Function

    Private Function MakeSizeStyle(ByVal rect As Rectangle) As String
        ' The style string lists Y before X, e.g. Rectangle(320, 0, 155, 50) gives top:0px;
        ' left:320px; height:50px; width:155px;.
        Dim style As String = String.Format("top:{0}px; left:{1}px; height:{2}px; width:{3}px;", rect.Y, rect.X, rect.Height, rect.Width)
        Return style
    End Function

    Public Overrides Function GeneratedStyles() As String
        ' These two paragraph classes are fixed, with bottom-aligned 16px text for high and low
        ' values and bold top-aligned 20px text for day names, and none of the component's
        ' settings change them.
        Dim styles As String = vbCrLf


        styles += "p.wfhilo" + vbCrLf
        styles += "{" + vbCrLf
        styles += " padding-top:0px;" + vbCrLf
        styles += " padding-left:0px;" + vbCrLf
        styles += " padding-right:0px;" + vbCrLf
        styles += " padding-bottom:5px;" + vbCrLf
        styles += " display: table-cell;" + vbCrLf
        styles += " text-align:center;" + vbCrLf
        styles += " vertical-align:bottom;" + vbCrLf
        styles += " font-family:Helvetica,Verdana,Arial; " + vbCrLf
        styles += " font-size:16px;" + vbCrLf
        styles += " font-weight:normal; " + vbCrLf
        styles += " font-style:normal;" + vbCrLf
        styles += "}" + vbCrLf + vbCrLf

        styles += "p.wfday" + vbCrLf
        styles += "{" + vbCrLf
        styles += "padding-top:5px;" + vbCrLf
        styles += "padding-left:0px;" + vbCrLf
        styles += "padding-right:0px;" + vbCrLf
        styles += "padding-bottom:0px;" + vbCrLf
        styles += "display: table-cell;" + vbCrLf
        styles += "text-align:center;" + vbCrLf
        styles += "vertical-align:top;" + vbCrLf
        styles += "font-family:Helvetica,Verdana,Arial;" + vbCrLf
        styles += "font-size:20px;" + vbCrLf
        styles += "font-weight:Bold;" + vbCrLf
        styles += "font-style:normal;" + vbCrLf
        styles += "}" + vbCrLf + vbCrLf

        Return styles
    End Function

    ''' <summary>
    ''' The editor preview is EvlaLia's LZForecastHorizontal one, for a zone of this size and background.
    ''' </summary>
    Public Function MakePreviewImage(ByVal width As Integer, ByVal height As Integer) As Bitmap
        ' The preview is built only from the size and background color passed in, and does not use
        ' mAreaRects or the feed settings.
        Return New LZForecastHorizontal With {.Width = width, .Height = height, .BackgroundColor = New LayoutColor(BackgroundColor)}.MakePreviewImage()
    End Function
End Class
