' $Workfile: WPCForecastVertical.vb $
' $Revision: 1 $
' $Date: 8/19/09 11:04a $
Imports System.Drawing

Public Class WPCForecastVertical : Inherits WebPageComponent

    ''' <summary>
    ''' The feed settings owner; every method dereferences it, so it must be set through the public
    ''' constructor before any of them is called.
    ''' </summary>
    Private mBaseTP As TPForecastVertical

    ''' <summary>
    ''' Only the exact demo address counts, compared without regard to case; any other address is
    ''' treated as a live feed or a path.
    ''' </summary>
    Private Function IsDemoURL() As Boolean

        If String.Compare(mBaseTP.WeatherFeedFile, "http://internaldemo", True) = 0 Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Lists the extra files the page needs, chosen by WeatherFeedFile in three cases. The demo
    ''' address adds four embedded images and the embedded demo XML as text. Any other value
    ''' beginning "http" adds nothing, since the feed comes from that address. Anything else is
    ''' taken as a local file path and listed under that path unless it is empty. The splitter image
    ''' is added in all three cases.
    ''' </summary>
    Public Overrides Function GetAdditionalFileList() As System.Collections.Generic.List(Of WebComponentFile)
        Dim lst As New System.Collections.Generic.List(Of WebComponentFile)

        ' The prefix test is case-sensitive, so a value beginning "HTTP" goes to the local-path
        ' branch.
        If mBaseTP.WeatherFeedFile.StartsWith("http") Then
            If IsDemoURL() Then
                Dim wcf As WebComponentFile

                wcf = New WebComponentFile
                wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
                wcf.FullName = "s_sct.jpg"
                wcf.BitmapObject = FileUtils.GetEmbeddedImage("s_sct.jpg", "")
                wcf.IsBitmap = True
                lst.Add(wcf)

                wcf = New WebComponentFile
                wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
                wcf.FullName = "s_bkn.jpg"
                wcf.BitmapObject = FileUtils.GetEmbeddedImage("s_bkn.jpg", "")
                wcf.IsBitmap = True
                lst.Add(wcf)

                wcf = New WebComponentFile
                wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
                wcf.FullName = "s_hi_shwrs40.jpg"
                wcf.BitmapObject = FileUtils.GetEmbeddedImage("s_hi_shwrs40.jpg", "")
                wcf.IsBitmap = True
                lst.Add(wcf)

                wcf = New WebComponentFile
                wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
                wcf.FullName = "s_hi_tsra50.jpg"
                wcf.BitmapObject = FileUtils.GetEmbeddedImage("s_hi_tsra50.jpg", "")
                wcf.IsBitmap = True
                lst.Add(wcf)

                wcf = New WebComponentFile
                wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
                wcf.FullName = "weather_demo.xml"
                ' Carried as text rather than a bitmap, under the same name that GetJSComponents
                ' writes into the script for the demo address.
                wcf.StringData = FileUtils.GetEmbeddedFile("weather_demo.xml", "")
                wcf.IsBitmap = False
                wcf.IsString = True
                lst.Add(wcf)
            End If
        Else
            ' Only FullName is set; no bitmap or string data is attached, so this entry names the
            ' file rather than carrying its content.
            Dim wcf As New WebComponentFile
            wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
            wcf.FullName = mBaseTP.WeatherFeedFile
            ' An empty setting adds no entry, leaving only the splitter in the list.
            If mBaseTP.WeatherFeedFile.Length <> 0 Then
                lst.Add(wcf)
            End If
        End If

        ' Listed whatever the feed source, since GeneratedHTML always sizes four splitter boxes.
        Dim wcf2 As New WebComponentFile
        wcf2.MP500FileType = WebComponentFile.MP500FileTypes.browser
        wcf2.FullName = "s_splitter.jpg"
        wcf2.BitmapObject = FileUtils.GetEmbeddedImage("s_splitter.jpg", "")
        wcf2.IsBitmap = True
        lst.Add(wcf2)


        Return lst
    End Function


    Private mAreaRects As AreaRects

    Private Sub New()
        'to force use of constructor that takes tp
    End Sub

    Public Sub New(ByVal tp As TPForecastVertical)
        mBaseTP = tp
    End Sub

    ''' <summary>
    ''' Builds the client-side pieces: a request chain, a one-shot timer, per-instance counters, and
    ''' the feed script taken from an embedded template with its placeholders filled.
    ''' </summary>
    Public Overloads Overrides Function GetJSComponents() As System.Collections.Generic.List(Of JSComponent)
        Dim lst As New System.Collections.Generic.List(Of JSComponent)

        Dim jsc22 As New JSCXMLRequestChain
        lst.Add(jsc22)

        Dim jst As New JSCTimer
        ' Script names are suffixed with this component's Name so two forecast zones on one page
        ' keep separate handlers and counters.
        jst.HandlerName = "getFeed_" & Name
        ' 9 × 1000 ms gives one first fetch nine seconds after the timer starts; OneTime stops it
        ' repeating.
        jst.TimerMS = 1000 * 9
        jst.OneTime = True
        lst.Add(jst)


        Dim vars As New JSCSharedVars
        ' Initial values are passed as strings: 3 retries and a counter starting at 0.
        vars.AddVar("feedRetries_" & Name, "3")
        vars.AddVar("feedCounter_" & Name, "0")
        lst.Add(vars)

        Dim jsFunc As New JSCFunctions
        Dim code As String = FileUtils.GetEmbeddedFile("forecast_vert_js.txt", "")

        ' The script gets the feed in the form the browser can reach: a live http address
        ' unchanged, the demo address swapped for the bundled weather_demo.xml, and a local path
        ' cut to its file name, e.g. C:\feeds\wx.xml becomes wx.xml.
        Dim rssFileName As String = mBaseTP.WeatherFeedFile
        If mBaseTP.WeatherFeedFile.StartsWith("http") Then
            If IsDemoURL() Then
                rssFileName = "weather_demo.xml"
            End If
        Else
            rssFileName = System.IO.Path.GetFileName(mBaseTP.WeatherFeedFile)
        End If
        code = code.Replace("$WPC_NAME$", Name)
        code = code.Replace("$RSS_URL$", rssFileName)

        Dim shortResetMinutes As Integer = 5 'check every 5 minutes for updates
        Dim feedResetMinutes As Integer = mBaseTP.FeedUpdateMinutes
        ' The integer minutes are converted to text implicitly; the short interval is fixed at 5,
        ' while the feed interval comes from FeedUpdateMinutes.
        code = code.Replace("$SHORT_RESET$", shortResetMinutes)
        code = code.Replace("$FEED_RESET$", feedResetMinutes)

        jsFunc.AppendCode(code)
        lst.Add(jsFunc)

        Return lst
    End Function


    ''' <summary>
    ''' Lays the forecast out top to bottom in absolute pixels and writes each box into the template
    ''' as a CSS position string. The order is: city band, divider, today's label and current
    ''' temperature, then four rows of a day label over an icon/splitter/hi-lo strip. The boxes are
    ''' also kept in mAreaRects.
    ''' </summary>
    Public Overrides Function GeneratedHTML() As String

        Dim html As String = ""
        Dim styles As String = ""

        html = FileUtils.GetEmbeddedFile("forecast_vert_html.txt", "")

        Dim iHeight As Integer = 0
        iHeight = Me.Height
        Dim iWidth As Integer = 0
        iWidth = Me.Width

        ' Fixed band heights in pixels; only the icon rows, the city band and the temperature band
        ' change with Height.
        Dim dividerHeight As Integer = 4
        Dim tempHeight As Integer = 60
        Dim textHeight As Integer = 28
        Dim spacerHeight As Integer = 10

        Dim cityArea As Rectangle = Nothing
        Dim cityDivider As Rectangle = Nothing
        Dim todayDay As Rectangle = Nothing
        Dim todayTemp As Rectangle = Nothing
        Dim todayIcon As Rectangle = Nothing
        Dim todaySplit As Rectangle = Nothing
        Dim todayHiLo As Rectangle = Nothing
        Dim tomDay As Rectangle = Nothing
        Dim tomIcon As Rectangle = Nothing
        Dim tomSplit As Rectangle = Nothing
        Dim tomHiLo As Rectangle = Nothing
        Dim day1Day As Rectangle = Nothing
        Dim day1Icon As Rectangle = Nothing
        Dim day1Split As Rectangle = Nothing
        Dim day1HiLo As Rectangle = Nothing
        Dim day2Day As Rectangle = Nothing
        Dim day2Icon As Rectangle = Nothing
        Dim day2Split As Rectangle = Nothing
        Dim day2HiLo As Rectangle = Nothing
        Dim curPtr As Integer = 0

        ' The division gives a Double, which VB rounds to the nearest integer (halves to even)
        ' when it is passed to Rectangle; e.g. height 600 gives a 60px city band and 605 gives 60.
        cityArea = New Rectangle(0, curPtr, iWidth, iHeight / 10)
        curPtr += cityArea.Height
        cityDivider = New Rectangle(0, curPtr, iWidth, dividerHeight)
        curPtr += cityDivider.Height

        ' The four icon rows share what is left after the fixed bands. For height 600: 600 −
        ' (60+4+10+112+60) = 354, and 354/4 = 88.5, which rounds to even, giving 88.
        Dim iconSize As Integer = (iHeight - (cityArea.Height + dividerHeight + spacerHeight + 4 * textHeight + tempHeight)) / 4

        Dim mod4Height As Integer = 0
        ' Rounding loss goes to the temperature band: 600 − (246 + 352) = 2, so tempHeight becomes
        ' 62. When the quotient rounds up, e.g. height 605 gives 359/4 = 89.75 → 90, the result is
        ' −1 and the band shrinks by a pixel.
        mod4Height = iHeight - (cityArea.Height + dividerHeight + spacerHeight + 4 * textHeight + tempHeight + 4 * iconSize)

        tempHeight = tempHeight + mod4Height

        ' From 210px wide, the icon and hi-lo boxes split the width around a centred 10px
        ' splitter; narrower zones use a fixed 100px icon box.
        If iWidth >= 210 Then
            ' side by side row
            todayDay = New Rectangle(0, curPtr, iWidth, textHeight)
            curPtr += todayDay.Height
            todayTemp = New Rectangle(0, curPtr, iWidth, tempHeight)
            curPtr += todayTemp.Height

            ' For width 250: icon 0–120, splitter 120–130, and hi-lo from 130 with width 250 − 130
            ' = 120. For width 251, 120.5 and 130.5 both round to even (120 and 130), so the hi-lo
            ' box takes the extra pixel and is 121 wide.
            todayIcon = New Rectangle(0, curPtr, iWidth / 2 - 5, iconSize)
            todaySplit = New Rectangle(iWidth / 2 - 5, curPtr, 10, iconSize)
            todayHiLo = New Rectangle(iWidth / 2 + 5, curPtr, iWidth - CInt(iWidth / 2 + 5), iconSize)
            curPtr += iconSize
            tomDay = New Rectangle(0, curPtr, iWidth, textHeight)
            curPtr += tomDay.Height
            tomIcon = New Rectangle(0, curPtr, iWidth / 2 - 5, iconSize)
            tomSplit = New Rectangle(iWidth / 2 - 5, curPtr, 10, iconSize)
            tomHiLo = New Rectangle(iWidth / 2 + 5, curPtr, iWidth - CInt(iWidth / 2 + 5), iconSize)
            curPtr += iconSize
            day1Day = New Rectangle(0, curPtr, iWidth, textHeight)
            ' tomDay.Height equals textHeight, so this advances by the day1 label's own height.
            curPtr += tomDay.Height
            day1Icon = New Rectangle(0, curPtr, iWidth / 2 - 5, iconSize)
            day1Split = New Rectangle(iWidth / 2 - 5, curPtr, 10, iconSize)
            day1HiLo = New Rectangle(iWidth / 2 + 5, curPtr, iWidth - CInt(iWidth / 2 + 5), iconSize)
            curPtr += iconSize
            day2Day = New Rectangle(0, curPtr, iWidth, textHeight)
            curPtr += tomDay.Height
            day2Icon = New Rectangle(0, curPtr, iWidth / 2 - 5, iconSize)
            day2Split = New Rectangle(iWidth / 2 - 5, curPtr, 10, iconSize)
            day2HiLo = New Rectangle(iWidth / 2 + 5, curPtr, iWidth - CInt(iWidth / 2 + 5), iconSize)
            ' With height 600 the rows end at 590; spacerHeight was subtracted in the icon formula
            ' but no box is placed for it, so it stays as space at the bottom.
            curPtr += iconSize
        Else
            todayDay = New Rectangle(0, curPtr, iWidth, textHeight)
            curPtr += todayDay.Height
            todayTemp = New Rectangle(0, curPtr, iWidth, tempHeight)
            curPtr += todayTemp.Height

            ' The icon box is 100px whatever the width, and hi-lo takes width − 110, e.g. 80 for a
            ' 190px zone.
            todayIcon = New Rectangle(0, curPtr, 100, iconSize)
            todaySplit = New Rectangle(100, curPtr, 10, iconSize)
            todayHiLo = New Rectangle(110, curPtr, iWidth - 110, iconSize)
            curPtr += iconSize
            tomDay = New Rectangle(0, curPtr, iWidth, textHeight)
            curPtr += tomDay.Height
            tomIcon = New Rectangle(0, curPtr, 100, iconSize)
            tomSplit = New Rectangle(100, curPtr, 10, iconSize)
            tomHiLo = New Rectangle(110, curPtr, iWidth - 110, iconSize)
            curPtr += iconSize
            day1Day = New Rectangle(0, curPtr, iWidth, textHeight)
            curPtr += tomDay.Height
            day1Icon = New Rectangle(0, curPtr, 100, iconSize)
            day1Split = New Rectangle(100, curPtr, 10, iconSize)
            day1HiLo = New Rectangle(110, curPtr, iWidth - 110, iconSize)
            curPtr += iconSize
            day2Day = New Rectangle(0, curPtr, iWidth, textHeight)
            curPtr += tomDay.Height
            day2Icon = New Rectangle(0, curPtr, 100, iconSize)
            day2Split = New Rectangle(100, curPtr, 10, iconSize)
            day2HiLo = New Rectangle(110, curPtr, iWidth - 110, iconSize)
            curPtr += iconSize

        End If

        ' A new AreaRects replaces the previous one on each call, so it always reflects the last
        ' size rendered.
        mAreaRects = New AreaRects
        mAreaRects.cityArea = cityArea
        mAreaRects.cityDivider = cityDivider
        mAreaRects.todayDay = todayDay
        mAreaRects.todayTemp = todayTemp
        mAreaRects.todayIcon = todayIcon
        mAreaRects.todaySplit = todaySplit
        mAreaRects.todayHiLo = todayHiLo

        mAreaRects.tomDay = tomDay
        mAreaRects.tomIcon = tomIcon
        mAreaRects.tomSplit = tomSplit
        mAreaRects.tomHiLo = tomHiLo

        mAreaRects.day1Day = day1Day
        mAreaRects.day1Icon = day1Icon
        mAreaRects.day1Split = day1Split
        mAreaRects.day1HiLo = day1HiLo

        mAreaRects.day2Day = day2Day
        mAreaRects.day2Icon = day2Icon
        mAreaRects.day2Split = day2Split
        mAreaRects.day2HiLo = day2HiLo

        With mBaseTP
            ' Each placeholder receives the position string for its box; the template keys differ
            ' from the variable names, e.g. tomDay fills $TOM_FORECAST_TOM_SIZE$.
            html = html.Replace("$CITY_SIZE$", MakeSizeStyle(cityArea))
            html = html.Replace("$CITY_DIVIDER_SIZE$", MakeSizeStyle(cityDivider))
            html = html.Replace("$TODAY_CURRENT_TODAY_SIZE$", MakeSizeStyle(todayDay))
            html = html.Replace("$TODAY_CURRENT_TEMP_SIZE$", MakeSizeStyle(todayTemp))
            html = html.Replace("$TODAY_FORECAST_ICON_SIZE$", MakeSizeStyle(todayIcon))
            html = html.Replace("$SPLITTER_TODAY_SIZE$", MakeSizeStyle(todaySplit))
            html = html.Replace("$TODAY_FORECAST_HILO_SIZE$", MakeSizeStyle(todayHiLo))

            ' Replace receives a Double converted to text, so an odd difference gives a fraction:
            ' iconSize 88 gives -6, and iconSize 89 gives -5.5.
            html = html.Replace("$TEMP_NOW_PAD_OFFSET$", (iconSize - 100) / 2)

            html = html.Replace("$TOM_FORECAST_TOM_SIZE$", MakeSizeStyle(tomDay))
            html = html.Replace("$TOM_FORECAST_ICON_SIZE$", MakeSizeStyle(tomIcon))
            html = html.Replace("$SPLITTER_TOM_SIZE$", MakeSizeStyle(tomSplit))
            html = html.Replace("$TOM_FORECAST_HILO_SIZE$", MakeSizeStyle(tomHiLo))

            html = html.Replace("$DAY1_FORECAST_WEEKDAY_SIZE$", MakeSizeStyle(day1Day))
            html = html.Replace("$DAY1_FORECAST_ICON_SIZE$", MakeSizeStyle(day1Icon))
            html = html.Replace("$SPLITTER_DAY1_SIZE$", MakeSizeStyle(day1Split))
            html = html.Replace("$DAY1_FORECAST_HILO_SIZE$", MakeSizeStyle(day1HiLo))

            html = html.Replace("$DAY2_FORECAST_WEEKDAY_SIZE$", MakeSizeStyle(day2Day))
            html = html.Replace("$DAY2_FORECAST_ICON_SIZE$", MakeSizeStyle(day2Icon))
            html = html.Replace("$SPLITTER_DAY2_SIZE$", MakeSizeStyle(day2Split))
            html = html.Replace("$DAY2_FORECAST_HILO_SIZE$", MakeSizeStyle(day2HiLo))

            html = HTMLSimpleSubstitution(html)

            html = html.Replace("$WPC_NAME$", mName)

        End With

        Return html

    End Function

    ''' <summary>
    ''' Y comes first in the output: Rectangle(0, 64, 250, 28) gives "top:64px; left:0px;
    ''' height:28px; width:250px;".
    ''' </summary>
    Private Function MakeSizeStyle(ByVal rect As Rectangle) As String
        Return String.Format("top:{0}px; left:{1}px; height:{2}px; width:{3}px;", rect.Y, rect.X, rect.Height, rect.Width)
    End Function

    ''' <summary>
    ''' Holds the 19 boxes from the last GeneratedHTML call, one field for each sized area of the
    ''' template.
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
    ''' Defines four paragraph classes. Each zeroes its padding, except 5px side padding on the city
    ''' text, and uses table-cell display so that vertical-align:middle centres the text in its
    ''' sized box. Font sizes are 48px for the current temperature, 25px for the city, 20px for day
    ''' labels and 18px for hi-lo. The block starts with a line break.
    ''' </summary>
    Public Overrides Function GeneratedStyles() As String
        Dim css As String

        css = vbCrLf

        css = css + "p.wfvhilo" & vbCrLf & _
"{" & vbCrLf & _
" padding-top:0px;" & vbCrLf & _
" padding-left:0px;" & vbCrLf & _
" padding-right:0px;" & vbCrLf & _
" padding-bottom:0px;" & vbCrLf & _
" display: table-cell;" & vbCrLf & _
" text-align:center;" & vbCrLf & _
" vertical-align:middle;" & vbCrLf & _
" font-family:Helvetica,Verdana,Arial; " & vbCrLf & _
" font-size:18px;" & vbCrLf & _
" font-weight:Bold; " & vbCrLf & _
" font-style:normal;" & vbCrLf & _
"}" & vbCrLf & _
vbCrLf


        css = css + "p.wfvday" & vbCrLf & _
"{" & vbCrLf & _
"padding-top:0px;" & vbCrLf & _
"padding-left:0px;" & vbCrLf & _
"padding-right:0px;" & vbCrLf & _
"padding-bottom:0px;" & vbCrLf & _
"display: table-cell;" & vbCrLf & _
"text-align:center;" & vbCrLf & _
"vertical-align:middle;" & vbCrLf & _
"font-family:Helvetica,Verdana,Arial;" & vbCrLf & _
"font-size:20px;" & vbCrLf & _
"font-weight:Bold;" & vbCrLf & _
"font-style:normal;" & vbCrLf & _
"}" & vbCrLf & _
vbCrLf


        css = css + "p.wfvcity" & vbCrLf & _
"{" & vbCrLf & _
"padding-top:0px;" & vbCrLf & _
"padding-left:5px;" & vbCrLf & _
"padding-right:5px;" & vbCrLf & _
"padding-bottom:0px;" & vbCrLf & _
"display: table-cell;" & vbCrLf & _
"text-align:center;" & vbCrLf & _
"vertical-align:middle;" & vbCrLf & _
"font-family:Helvetica,Verdana,Arial;" & vbCrLf & _
"font-size:25px;" & vbCrLf & _
"font-weight:Bold;" & vbCrLf & _
"font-style:normal;" & vbCrLf & _
"}" & vbCrLf & _
vbCrLf


        css = css + "p.wfvtempnow" & vbCrLf & _
"{" & vbCrLf & _
"padding-top:0px;" & vbCrLf & _
"padding-left:0px;" & vbCrLf & _
"padding-right:0px;" & vbCrLf & _
"padding-bottom:0px;" & vbCrLf & _
"display: table-cell;" & vbCrLf & _
"text-align:center;" & vbCrLf & _
"vertical-align:middle;" & vbCrLf & _
"font-family:Helvetica,Verdana,Arial;" & vbCrLf & _
"font-size:48px;" & vbCrLf & _
"font-weight:Bold;" & vbCrLf & _
"font-style:normal;" & vbCrLf & _
"}" & vbCrLf & _
vbCrLf


        Return css

    End Function
    ''' <summary>
    ''' The editor preview is EvlaLia's LZForecastVertical one, for a zone of this size and background.
    ''' </summary>
    Public Function MakePreviewImage(ByVal width As Integer, ByVal height As Integer) As Bitmap
        ' Width and height come from the arguments, not from this component's own size; only the
        ' background colour is taken from the component.
        Return New LZForecastVertical With {.Width = width, .Height = height, .BackgroundColor = New LayoutColor(BackgroundColor)}.MakePreviewImage()
    End Function
End Class
