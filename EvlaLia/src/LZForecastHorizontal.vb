' Generates a horizontal five-column weather forecast zone, both as a website fragment and as a
' design-time preview bitmap. The website path runs GeneratedHTML for placeholder-filled markup,
' GeneratedStyles for fixed CSS, GetJSComponents for the feed-polling script, and
' GetAdditionalFileList for the images and XML written beside the page. Three public entry points
' put those four results together in the same way. GeneratedHTML also computes every sub-area
' rectangle and stores it in mAreaRects, which MakePreviewImage reads right after calling it, so
' both outputs share one layout computation. The form of WeatherFeedFile (demo URL, other http
' URL, or local file) decides both which files are copied and which URL the script reads.
Option Strict On
Imports System.Drawing
Imports System.Xml


''' <summary>
''' Layout zone whose output depends on WeatherFeedFile, FontFamily, FeedUpdateMinutes and the
''' inherited size, position, name and background color; it exposes the same website content through
''' the MP500, MP700 and generic website interfaces.
''' </summary>
Public Class LZForecastHorizontal
	Inherits LayoutZone
	Implements IMP500Website, IMP700Website, IWebsiteCreator

	''' <summary>
	''' Pixel rectangles for each area of the widget, relative to the zone's top-left corner; filled
	''' by GeneratedHTML and read back by MakePreviewImage. s1 and s2 are the two vertical splitter
	''' images between the tomorrow, day 1 and day 2 columns.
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
	Public WeatherFeedFile As String = ""
	''' <summary>
	''' Substituted into the HTML template for $FONT_FAMILY$; the CSS classes from GeneratedStyles
	''' name sans-serif regardless of this value.
	''' </summary>
	Public FontFamily As String = "sans-serif"
	''' <summary>
	''' Becomes $FEED_RESET$ in the script template.
	''' </summary>
	Public FeedUpdateMinutes As Integer = 60
	''' <summary>
	''' Last layout computed by GeneratedHTML, replaced on every call and Nothing until the first
	''' one, so MakePreviewImage must call GeneratedHTML before reading it.
	''' </summary>
	Private mAreaRects As AreaRects

	' result is list of files required to be written to website (for any generic website).  convert is mp300 coordinate conversion object. 
	' outputfileprefix is path for destination of files.  NOTE there is no trailing \ in the prefix. 
	Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
		' Files are listed in the order added; the splitter image is appended in every case
		' because the HTML always references it through $SPLITTER_IMG$.
		Dim list As New List(Of WebFile)
		Dim newFile As WebFile

		' "http" is tested first, so any http or https value lands in this branch and is never
		' copied as a local file; a non-demo URL adds nothing here and the script fetches it
		' directly.
		If WeatherFeedFile.StartsWith("http") Then
			' only do these if pointing to our internal demo copy.
			If IsDemoURL() Then
				' The four icons the demo XML refers to, taken from embedded resources and written
				' under the output prefix.
				list.Add(WebFile.CreateBitmapWebFile(outputFilePrefix & "s_sct.jpg", EmbeddedResource.GetImage("s_sct.jpg")))
				list.Add(WebFile.CreateBitmapWebFile(outputFilePrefix & "s_bkn.jpg", EmbeddedResource.GetImage("s_bkn.jpg")))
				list.Add(WebFile.CreateBitmapWebFile(outputFilePrefix & "s_hi_shwrs40.jpg", EmbeddedResource.GetImage("s_hi_shwrs40.jpg")))
				list.Add(WebFile.CreateBitmapWebFile(outputFilePrefix & "s_hi_tsra50.jpg", EmbeddedResource.GetImage("s_hi_tsra50.jpg")))

				Dim aString = EmbeddedResource.GetFile("weather_demo.xml")

				' Bare image names inside the demo XML are rewritten to the same prefixed paths
				' the bitmaps above are written to; the names are appended straight to the prefix
				' with no separator added, both here and in the written paths.
				aString = aString.Replace("s_sct.jpg", outputFilePrefix & "s_sct.jpg")
				aString = aString.Replace("s_bkn.jpg", outputFilePrefix & "s_bkn.jpg")
				aString = aString.Replace("s_hi_shwrs40.jpg", outputFilePrefix & "s_hi_shwrs40.jpg")
				aString = aString.Replace("s_hi_tsra50.jpg", outputFilePrefix & "s_hi_tsra50.jpg")

				' Written as weather_demo.xml under the prefix, the same path GetJSComponents
				' gives the script as its feed URL in demo mode.
				newFile = WebFile.CreateStringDataWebFile(outputFilePrefix & "weather_demo.xml", aString)
				list.Add(newFile)
			End If
		Else
			' add the weather feed xml file if not an internet feed.  We don't edit it here.
			If WeatherFeedFile.Length <> 0 AndAlso Not WeatherFeedFile.StartsWith("http://") Then
				newFile = WebFile.CreateWebFile(WeatherFeedFile, outputFilePrefix & System.IO.Path.GetFileName(WeatherFeedFile))
				list.Add(newFile)
			End If
		End If

		list.Add(WebFile.CreateBitmapWebFile(outputFilePrefix & "splitter2.jpg", EmbeddedResource.GetImage("splitter2.jpg")))

		Return list
	End Function

	' result is javascript needed for validation, and any custom code for field initialization.
	Private Function GetJSComponents(ByVal outputFilePrefix As String) As List(Of JSComponent)
		' Builds the client-side parts: a request chain, a one-shot timer, two per-zone shared
		' variables and the feed script from the embedded template with its placeholders filled.
		Dim js As String
		Dim list As List(Of JSComponent)
		Dim func As JSCFunctions
		Dim ticker As JSCTimer
		Dim shared_vars As JSCSharedVars
		Dim xmlrc As JSCXMLRequestChain
		Dim feedReset As Integer
		Dim rss_url As String
		' Every generated JavaScript name is suffixed with this safe form of the zone name, so
		' several forecast zones on one page get separate timers, counters and functions.
		Dim safeName = WebsiteUtil.WebSafeName(Me.Name)

		list = New List(Of JSComponent)

		xmlrc = New JSCXMLRequestChain()
		list.Add(xmlrc)

		' The timer fires once, 9000 ms after it starts, calling getFeed_ plus the safe name; that
		' handler name has to match the function name the template yields once $WPC_NAME$ is
		' replaced by the same safe name.
		ticker = New JSCTimer()
		ticker.HandlerName = "getFeed_" & safeName
		ticker.TimerMS = 9000
		ticker.OneTime = True
		list.Add(ticker)

		shared_vars = New JSCSharedVars()
		' Initial values are JavaScript source text: a retry count starting at 3 and a counter
		' starting at 0, both per zone.
		shared_vars.AddVar("feedRetries_" & safeName, "3")
		shared_vars.AddVar("feedCounter_" & safeName, "0")
		list.Add(shared_vars)

		func = New JSCFunctions()

		js = EmbeddedResource.GetFile("forecast_horz_js.txt")

		' The feed URL must agree with GetAdditionalFileList. The demo URL maps to the rewritten
		' weather_demo.xml under the prefix, any other http value is used as is, and a local path
		' maps to the prefix plus its file name, where the copy was written.
		rss_url = WeatherFeedFile
		If WeatherFeedFile.StartsWith("http") Then
			If IsDemoURL() Then
				rss_url = outputFilePrefix & "weather_demo.xml"
			End If
		Else
			rss_url = outputFilePrefix & System.IO.Path.GetFileName(WeatherFeedFile)
		End If

		' $WPC_NAME$ gets the same safe name here as in GeneratedHTML, so names in the script and
		' in the markup carry the same suffix.
		js = js.Replace("$WPC_NAME$", safeName)
		js = js.Replace("$RSS_URL$", rss_url)

		' SHORT_RESET is fixed at 5, while FEED_RESET follows FeedUpdateMinutes (60 by default);
		' both enter the template as plain integer text.
		Dim shortReset As Integer = 5
		feedReset = Me.FeedUpdateMinutes
		js = js.Replace("$SHORT_RESET$", CStr(shortReset))
		js = js.Replace("$FEED_RESET$", CStr(feedReset))

		' The whole filled template goes into one JSCFunctions component.
		func.AppendCode(js)
		list.Add(func)

		Return list
	End Function

	' result is html text of generated site.  convert is mp300 coordinate conversion object. 
	' outputfileprefix is path for destination of files.  NOTE there is no trailing \ in the prefix. 
	Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
		Dim text As String = ""
		Dim bpTop As String = ""
		Dim newtext As String = ""

		' Size and position are converted to output pixels first. All layout below works in
		' converted pixels, with areas placed relative to the zone, while TOPY and LEFTX carry the
		' zone's own placement.
		Dim ht As Integer = cc.ConvertHeight(Height)
		Dim wd As Integer = cc.ConvertWidth(Width)
		Dim ypos As Integer = cc.ConvertHeight(TopY)
		Dim xpos As Integer = cc.ConvertWidth(LeftX)

		Dim safeName As String = WebsiteUtil.WebSafeName(Name)

		newtext = EmbeddedResource.GetFile("forecast_horz_html.txt")

		Dim totalHeight = ht
		Dim totalWidth = wd

		' The width is cut into five equal columns with CInt, which rounds to nearest (halves to
		' even), so five columns may not add up to the width. extraWidth holds the difference and
		' goes to the last column: width 1000 gives colWd 200 and extraWidth 0, while width 1003
		' gives colWd 201 (200.6 rounded) and extraWidth -2, which narrows column 5.
		Dim colWd = CInt(wd / 5)
		Dim extraWidth = totalWidth - 5 * colWd

		'''''''''''''''''''''
		' Compute columns

		' column 1
		Dim x = 0
		' Columns sit edge to edge from x = 0; with colWd 200 they start at 0, 200, 400, 600 and
		' 800.
		Dim today_current_col_rect = New Rectangle(x, 0, colWd, totalHeight)
		x += today_current_col_rect.Width

		' column 2
		Dim today_forecast_col_rect = New Rectangle(x, 0, colWd, totalHeight)
		x += today_forecast_col_rect.Width

		' column 3
		Dim tom_forecast_col_rect = New Rectangle(x, 0, colWd, totalHeight)
		x += tom_forecast_col_rect.Width

		' column 4
		Dim day1_forecast_col_rect = New Rectangle(x, 0, colWd, totalHeight)
		x += day1_forecast_col_rect.Width

		' column 5
		Dim day2_forecast_col_rect = New Rectangle(x, 0, colWd, totalHeight)

		''''''''''''''''''''''
		' Compute rows

		Dim colDay1 = CInt((totalHeight - 100) / 2)
		' Rows are a 100-pixel middle band, with the rest split into top (colDay1) and bottom
		' (colDay2). For height 300, both are 100. For height 303, (303-100)/2 = 101.5 rounds to
		' 102, and the adjustment below sets colDay2 to 102 + 303 - 304 = 101, so colDay1 + 100 +
		' colDay2 always equals the height.
		Dim colDay2 = colDay1

		Dim y = 0
		' last row takes up any remaining height
		colDay2 += totalHeight - (100 + colDay1 + colDay2)

		' col 1 row 1
		Dim today_current_city_rect = New Rectangle(today_current_col_rect.X, y, today_current_col_rect.Width, colDay1 + 5)
		' Column 1 moves its first boundary 5 pixels down: the city row is colDay1 + 5 and the
		' temperature row 95, so the temperature still ends at colDay1 + 100 and the today row
		' lines up with the other bottom rows. For height 300 the rows span 0–105, 105–200 and
		' 200–300.
		y += today_current_city_rect.Height

		' col 1 row 2
		Dim today_current_temp_rect = New Rectangle(today_current_col_rect.X, y, today_current_col_rect.Width, 95)
		y += today_current_temp_rect.Height

		' col 1 row 3
		Dim today_current_today_rect = New Rectangle(today_current_col_rect.X, y, today_current_col_rect.Width, colDay2)

		' Column 2 has only two rows. The icon is totalHeight - colDay2 tall (300 gives 200), and
		' the hi/lo row of colDay2 follows it.
		y = 0
		' col 2 row 1
		Dim today_forecast_icon_rect = New Rectangle(today_forecast_col_rect.X, y, today_forecast_col_rect.Width, totalHeight - colDay2)
		y += today_forecast_icon_rect.Height

		' col 2 row 2
		Dim today_forecast_hilo_rect = New Rectangle(today_forecast_col_rect.X, y, today_forecast_col_rect.Width, colDay2)

		' totdiv ends up as 5, the inset each column takes on any side facing a splitter, so that
		' the 10-pixel splitters sit in the gaps between column contents.
		Dim vhsplit As Boolean = True
		Dim totdiv = 0
		Dim colHudge As Integer = 0
		If vhsplit Then
			totdiv = 5       ' for vertical spliter and last line row/col align hudge.
		End If

		' col 3 row 1
		y = 0
		' Column 3 loses 5 pixels on its right. At width 1000, its rows span x 400–595, splitter 1
		' spans 595–605, column 4 content spans 605–795 (inset on both sides), splitter 2 spans
		' 795–805, and column 5 spans 805–1000.
		Dim tom_forecast_tom_rect = New Rectangle(tom_forecast_col_rect.X, y, tom_forecast_col_rect.Width - totdiv, colDay1)
		y += tom_forecast_tom_rect.Height

		' col 3 row 2
		Dim tom_forecast_icon_rect = New Rectangle(tom_forecast_col_rect.X, y, tom_forecast_col_rect.Width - totdiv, 100)
		y += tom_forecast_icon_rect.Height

		' col 3 row 3
		Dim tom_forecast_hilo_rect = New Rectangle(tom_forecast_col_rect.X, y, tom_forecast_col_rect.Width - totdiv, colDay2)

		' col 3 splitter spans all 3 rows
		Dim splitter_1_rect = New Rectangle(tom_forecast_col_rect.X + tom_forecast_hilo_rect.Width, 0, 10, totalHeight)

		' col 4 row 1
		y = 0
		Dim day1_forecast_weekday_rect = New Rectangle(day1_forecast_col_rect.X + totdiv, y, day1_forecast_col_rect.Width - 2 * totdiv, colDay1)
		y += day1_forecast_weekday_rect.Height

		' col 4 row 2
		Dim day1_forecast_icon_rect = New Rectangle(day1_forecast_col_rect.X + totdiv, y, day1_forecast_col_rect.Width - 2 * totdiv, 100)
		y += day1_forecast_icon_rect.Height

		' col 4 row 3
		Dim day1_forecast_hilo_rect = New Rectangle(day1_forecast_col_rect.X + totdiv, y, day1_forecast_col_rect.Width - 2 * totdiv, colDay2)

		' col 4 splitter spans all 3 rows
		Dim splitter_2_rect = New Rectangle(day1_forecast_col_rect.X + day1_forecast_hilo_rect.Width + totdiv, 0, 10, totalHeight)

		' col 5 row 1
		y = 0
		' Column 5 absorbs extraWidth, so its right edge lands on the zone's full width even after
		' colWd was rounded: width 1003 gives colWd 201 and extraWidth -2, so this column starts
		' at x 809 with width 194 and ends at 1003.
		Dim day2_forecast_weekday_rect = New Rectangle(day2_forecast_col_rect.X + totdiv, y, day2_forecast_col_rect.Width + extraWidth - totdiv, colDay1)
		y += day2_forecast_weekday_rect.Height

		' col 5 row 2
		Dim day2_forecast_icon_rect = New Rectangle(day2_forecast_col_rect.X + totdiv, y, day2_forecast_col_rect.Width + extraWidth - totdiv, 100)
		y += day2_forecast_icon_rect.Height

		' col 5 row 3
		Dim day2_forecast_hilo_rect = New Rectangle(day2_forecast_col_rect.X + totdiv, y, day2_forecast_col_rect.Width + extraWidth - totdiv, colDay2)

		'''''''
		' return and save result
		Dim result As New AreaRects()
		' Every rectangle is copied into a fresh AreaRects, which then replaces the stored layout
		' as a whole.
		result.day1Forecast_hilo = day1_forecast_hilo_rect
		result.day1Forecast_icon = day1_forecast_icon_rect
		result.day1Forecast_weekday = day1_forecast_weekday_rect
		result.day2Forecast_hilo = day2_forecast_hilo_rect
		result.day2Forecast_icon = day2_forecast_icon_rect
		result.day2Forecast_weekday = day2_forecast_weekday_rect
		result.s1 = splitter_1_rect
		result.s2 = splitter_2_rect
		result.todayCurrent_city = today_current_city_rect
		result.todayCurrent_temp = today_current_temp_rect
		result.todayCurrent_today = today_current_today_rect
		result.todayForecast_hilo = today_forecast_hilo_rect
		result.todayForecast_icon = today_forecast_icon_rect
		result.tomForecast_hilo = tom_forecast_hilo_rect
		result.tomForecast_icon = tom_forecast_icon_rect
		result.tomForecast_tom = tom_forecast_tom_rect


		' The stored layout reflects the CoordConvert passed to this call: after a preview build
		' it holds 742-wide preview coordinates, and after a website build it holds site
		' coordinates.
		mAreaRects = result

		' Each $..._SIZE$ placeholder becomes an inline CSS fragment from MakeSizeStyle,
		' positioning that area inside the zone.
		newtext = newtext.Replace("$TODAY_CURRENT_TODAY_SIZE$", MakeSizeStyle(today_current_today_rect))
		newtext = newtext.Replace("$TODAY_CURRENT_TEMP_SIZE$", MakeSizeStyle(today_current_temp_rect))
		newtext = newtext.Replace("$TODAY_CURRENT_CITY_SIZE$", MakeSizeStyle(today_current_city_rect))

		newtext = newtext.Replace("$TODAY_FORECAST_ICON_SIZE$", MakeSizeStyle(today_forecast_icon_rect))
		newtext = newtext.Replace("$TODAY_FORECAST_HILO_SIZE$", MakeSizeStyle(today_forecast_hilo_rect))

		newtext = newtext.Replace("$TOM_FORECAST_TOM_SIZE$", MakeSizeStyle(tom_forecast_tom_rect))
		newtext = newtext.Replace("$TOM_FORECAST_ICON_SIZE$", MakeSizeStyle(tom_forecast_icon_rect))
		newtext = newtext.Replace("$TOM_FORECAST_HILO_SIZE$", MakeSizeStyle(tom_forecast_hilo_rect))

		newtext = newtext.Replace("$SPLITTER_1_SIZE$", MakeSizeStyle(splitter_1_rect))

		newtext = newtext.Replace("$DAY1_FORECAST_WEEKDAY_SIZE$", MakeSizeStyle(day1_forecast_weekday_rect))
		newtext = newtext.Replace("$DAY1_FORECAST_ICON_SIZE$", MakeSizeStyle(day1_forecast_icon_rect))
		newtext = newtext.Replace("$DAY1_FORECAST_HILO_SIZE$", MakeSizeStyle(day1_forecast_hilo_rect))

		newtext = newtext.Replace("$SPLITTER_2_SIZE$", MakeSizeStyle(splitter_2_rect))

		newtext = newtext.Replace("$DAY2_FORECAST_WEEKDAY_SIZE$", MakeSizeStyle(day2_forecast_weekday_rect))
		newtext = newtext.Replace("$DAY2_FORECAST_ICON_SIZE$", MakeSizeStyle(day2_forecast_icon_rect))
		newtext = newtext.Replace("$DAY2_FORECAST_HILO_SIZE$", MakeSizeStyle(day2_forecast_hilo_rect))

		newtext = newtext.Replace("$FONT_FAMILY$", FontFamily)
		' Text color is fixed to white; only the background follows the zone's BackgroundColor.
		newtext = newtext.Replace("$FGCOLOR$", "#FFFFFF")
		newtext = newtext.Replace("$BGCOLOR$", BackgroundColor.ToHTMLHex())

		' Unlike the area styles, these carry the zone's own converted size and placement.
		newtext = newtext.Replace("$WIDTH$", CStr(wd))
		newtext = newtext.Replace("$HEIGHT$", CStr(ht))
		newtext = newtext.Replace("$TOPY$", CStr(ypos))
		newtext = newtext.Replace("$LEFTX$", CStr(xpos))
		newtext = newtext.Replace("$WPC_NAME$", safeName)
		' An empty prefix, as the preview uses, leaves the plain file name splitter2.jpg.
		newtext = newtext.Replace("$SPLITTER_IMG$", outputFilePrefix & "splitter2.jpg")

		Return newtext
	End Function

	Private Function IsDemoURL() As Boolean
		If String.Compare(WeatherFeedFile, "http://internaldemo", True) = 0 Then
			Return True
		End If
		Return False
	End Function

	Private Function MakeSizeStyle(ByVal rect As Rectangle) As String
		' Example: splitter 1 at width 1000 and height 300 gives "top:0px; left:595px;
		' height:300px; width:10px;".
		Return String.Format("top:{0}px; left:{1}px; height:{2}px; width:{3}px;", rect.Y, rect.X, rect.Height, rect.Width)
	End Function

	' result is css needed for generating site. 
	Private Function GeneratedStyles() As String
		Dim text As String

		' CSS for two paragraph classes: wfhilo, bottom-aligned 16px text with 5px bottom padding
		' for hi/lo rows, and wfday, top-aligned bold 20px text with 5px top padding for day
		' labels. Both use display: table-cell so that vertical-align takes effect.
		text = vbCrLf

		text &= "p.wfhilo" & vbCrLf
		text &= "{" & vbCrLf
		text &= " padding-top:0px;" & vbCrLf
		text &= " padding-left:0px;" & vbCrLf
		text &= " padding-right:0px;" & vbCrLf
		text &= " padding-bottom:5px;" & vbCrLf
		text &= " display: table-cell;" & vbCrLf
		text &= " text-align:center;" & vbCrLf
		text &= " vertical-align:bottom;" & vbCrLf
		text &= " font-family:sans-serif; " & vbCrLf
		text &= " font-size:16px;" & vbCrLf
		text &= " font-weight:normal; " & vbCrLf
		text &= " font-style:normal;" & vbCrLf
		text &= "}" & vbCrLf & vbCrLf

		text &= "p.wfday" & vbCrLf
		text &= "{" & vbCrLf
		text &= "padding-top:5px;" & vbCrLf
		text &= "padding-left:0px;" & vbCrLf
		text &= "padding-right:0px;" & vbCrLf
		text &= "padding-bottom:0px;" & vbCrLf
		text &= "display: table-cell;" & vbCrLf
		text &= "text-align:center;" & vbCrLf
		text &= "vertical-align:top;" & vbCrLf
		text &= "font-family:sans-serif;" & vbCrLf
		text &= "font-size:20px;" & vbCrLf
		text &= "font-weight:Bold;" & vbCrLf
		text &= "font-style:normal;" & vbCrLf
		text &= "}" & vbCrLf & vbCrLf

		Return text
	End Function

	Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
		' Any failure while building or placing the preview is swallowed, and the zone is simply
		' not drawn on the panel.
		Try
			' Building the preview also reruns the layout at preview scale and replaces
			' mAreaRects.
			Dim bm As Bitmap = MakePreviewImage()

			Dim xpos As Integer
			Dim ypos As Integer
			Dim wd As Integer
			Dim ht As Integer
			Dim imageResizeMode = LayoutGraphicsPanel.imageResizeMode.width_and_height

			' Position uses ConvertX/ConvertY and size uses ConvertHeight/ConvertWidth; the bitmap
			' is stretched to that box in both width and height.
			xpos = cc.ConvertX(LeftX)
			ypos = cc.ConvertY(TopY)
			ht = cc.ConvertHeight(Height)
			wd = cc.ConvertWidth(Width)

			gp.AddImagePanel(xpos, ypos, wd, ht, bm, imageResizeMode, LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor())
		Catch ex As Exception
			' if image not found, just don't draw.
		End Try
	End Sub

	Public Function MakePreviewImage() As System.Drawing.Bitmap
		Dim pr As Bitmap

		' the preview is allowed to be approximately this size but at the same scale as the original
		' set the size to the fixed width, and scale proportional height
		Dim _w = Me.Width
		Dim _h = Me.Height
		' The preview is laid out 742 pixels wide with its height kept in proportion: a zone of
		' 1920 by 360 gives 742 * 360 / 1920 = 139.125, rounded to 139. At that height the rows
		' come out as colDay1 20 (19.5 rounds to even), then 100, then colDay2 19.
		Dim ht As Integer = CInt(742 * _h / _w)
		Dim wd As Integer = 742 '  maxWd

		' Called only for its side effect. The HTML text is discarded, but mAreaRects is refilled
		' at preview scale before any panel below reads it; an empty prefix is enough because
		' nothing is written to disk.
		GeneratedHTML(New CoordConvert(New LayoutSize(Me.Width, Me.Height), New LayoutSize(wd, ht)), "")

		' Panels are layered in the order added on a 742-wide canvas, starting with a blank panel
		' in the background color over the whole area.
		Dim sgp As New LayoutGraphicsPanel(wd, ht)

		sgp.AddBlankPanel(0, 0, wd, ht, BackgroundColor.ToSystemColor())


		' todayCurrent_city
		Dim todayCurrent_city_props = New LayoutGraphicsPanel.TextProperties
		' Preview text is fixed sample content; no feed is read while building the preview.
		todayCurrent_city_props.text = " City, State"

		' set font options
		todayCurrent_city_props.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
		todayCurrent_city_props.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
		todayCurrent_city_props.pixelHeight = 20
		todayCurrent_city_props.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
		todayCurrent_city_props.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
		todayCurrent_city_props.textPadding = New LayoutPadding(0)

		With Me.mAreaRects
			sgp.AddTextPanel(.todayCurrent_city.X, .todayCurrent_city.Y, .todayCurrent_city.Width, .todayCurrent_city.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Color.White, BackgroundColor.ToSystemColor(), todayCurrent_city_props)
		End With

		' todayCurrent_temp
		Dim todayCurrent_temp_props = New LayoutGraphicsPanel.TextProperties
		' Chr(176) is the degree sign, so this text reads 80 followed by a degree sign.
		todayCurrent_temp_props.text = 80 & Chr(176)

		' set font options
		todayCurrent_temp_props.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
		todayCurrent_temp_props.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
		todayCurrent_temp_props.pixelHeight = 60
		todayCurrent_temp_props.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
		todayCurrent_temp_props.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
		todayCurrent_temp_props.textPadding = New LayoutPadding(0)

		With Me.mAreaRects
			sgp.AddTextPanel(.todayCurrent_temp.X, .todayCurrent_temp.Y, .todayCurrent_temp.Width, .todayCurrent_temp.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Color.White, BackgroundColor.ToSystemColor(), todayCurrent_temp_props)
		End With


		' todayCurrent_today 
		Dim todayCurrent_today_props = New LayoutGraphicsPanel.TextProperties
		todayCurrent_today_props.text = "Today"

		' set font options
		todayCurrent_today_props.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
		todayCurrent_today_props.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
		todayCurrent_today_props.pixelHeight = 20
		todayCurrent_today_props.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
		todayCurrent_today_props.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
		todayCurrent_today_props.textPadding = New LayoutPadding(0)

		With Me.mAreaRects
			sgp.AddTextPanel(.todayCurrent_today.X, .todayCurrent_today.Y, .todayCurrent_today.Width, .todayCurrent_today.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Color.White, BackgroundColor.ToSystemColor(), todayCurrent_today_props)
		End With

		' today's forecast graphic
		Try
			Dim mpic As Bitmap
			Dim imageResizeMode As LayoutGraphicsPanel.imageResizeMode
			' Each icon load is wrapped on its own, so a missing embedded image leaves only that
			' area showing the background while the other panels are still drawn.
			mpic = EmbeddedResource.GetImage("s_bkn.jpg")
			imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
			With Me.mAreaRects
				sgp.AddImagePanel(.todayForecast_icon.X, .todayForecast_icon.Y, .todayForecast_icon.Width, .todayForecast_icon.Height, mpic, imageResizeMode, LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor())
			End With
		Catch ex As System.Exception
			' if image not found, just don't draw.
		End Try


		'todayForecast_hilo
		Dim todayForecast_hilo_props = New LayoutGraphicsPanel.TextProperties
		todayForecast_hilo_props.text = "Hi 84" & Chr(176) & " Lo 70" & Chr(176)

		' set font options
		todayForecast_hilo_props.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
		todayForecast_hilo_props.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
		todayForecast_hilo_props.pixelHeight = 20
		todayForecast_hilo_props.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
		todayForecast_hilo_props.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
		todayForecast_hilo_props.textPadding = New LayoutPadding(0)

		With Me.mAreaRects
			sgp.AddTextPanel(.todayForecast_hilo.X, .todayForecast_hilo.Y, .todayForecast_hilo.Width, .todayForecast_hilo.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, Color.White, BackgroundColor.ToSystemColor(), todayForecast_hilo_props)
		End With


		' tomForecast_tom
		Dim tomForecast_tom_props = New LayoutGraphicsPanel.TextProperties
		tomForecast_tom_props.text = "Tomorrow"

		' set font options
		tomForecast_tom_props.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
		tomForecast_tom_props.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
		tomForecast_tom_props.pixelHeight = 20
		tomForecast_tom_props.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
		tomForecast_tom_props.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
		tomForecast_tom_props.textPadding = New LayoutPadding(0)

		With Me.mAreaRects
			sgp.AddTextPanel(.tomForecast_tom.X, .tomForecast_tom.Y, .tomForecast_tom.Width, .tomForecast_tom.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor(), Color.White, tomForecast_tom_props)
		End With


		' tommorow's forecast graphic
		Try
			Dim mpic As Bitmap
			Dim imageResizeMode As LayoutGraphicsPanel.imageResizeMode
			mpic = EmbeddedResource.GetImage("s_sct.jpg")
			imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
			With Me.mAreaRects
				sgp.AddImagePanel(.tomForecast_icon.X, .tomForecast_icon.Y, .tomForecast_icon.Width, .tomForecast_icon.Height, mpic, imageResizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
			End With
		Catch ex As System.Exception
			' if image not found, just don't draw.
		End Try


		'tomForecast_hilo
		Dim tomForecast_hilo_props = New LayoutGraphicsPanel.TextProperties
		tomForecast_hilo_props.text = "Hi 81" & Chr(176) & " Lo 68" & Chr(176)

		' set font options
		tomForecast_hilo_props.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
		tomForecast_hilo_props.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
		tomForecast_hilo_props.pixelHeight = 20
		tomForecast_hilo_props.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
		tomForecast_hilo_props.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
		tomForecast_hilo_props.textPadding = New LayoutPadding(0)

		With Me.mAreaRects
			sgp.AddTextPanel(.tomForecast_hilo.X, .tomForecast_hilo.Y, .tomForecast_hilo.Width, .tomForecast_hilo.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor(), Color.White, tomForecast_hilo_props)
		End With


		' splitter1
		' splitter image
		Try
			Dim mpic As Bitmap
			Dim imageResizeMode As LayoutGraphicsPanel.imageResizeMode
			' Both splitters reuse the embedded splitter2.jpg that GetAdditionalFileList also
			' writes for the website.
			mpic = EmbeddedResource.GetImage("splitter2.jpg")
			imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
			With Me.mAreaRects
				sgp.AddImagePanel(.s1.X, .s1.Y, .s1.Width, .s1.Height, mpic, imageResizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
			End With
		Catch ex As System.Exception
			' if image not found, just don't draw.
		End Try

		' day1 weekday
		Dim day1Forecast_weekday_props = New LayoutGraphicsPanel.TextProperties
		day1Forecast_weekday_props.text = "Wednesday"

		' set font options
		day1Forecast_weekday_props.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
		day1Forecast_weekday_props.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
		day1Forecast_weekday_props.pixelHeight = 20
		day1Forecast_weekday_props.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
		day1Forecast_weekday_props.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
		day1Forecast_weekday_props.textPadding = New LayoutPadding(0)

		With Me.mAreaRects
			sgp.AddTextPanel(.day1Forecast_weekday.X, .day1Forecast_weekday.Y, .day1Forecast_weekday.Width, .day1Forecast_weekday.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor(), Color.White, day1Forecast_weekday_props)
		End With

		' day1 forecast graphic
		Try
			Dim mpic As Bitmap
			Dim imageResizeMode As LayoutGraphicsPanel.imageResizeMode
			mpic = EmbeddedResource.GetImage("s_hi_shwrs40.jpg")
			imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
			With Me.mAreaRects
				sgp.AddImagePanel(.day1Forecast_icon.X, .day1Forecast_icon.Y, .day1Forecast_icon.Width, .day1Forecast_icon.Height, mpic, imageResizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
			End With
		Catch ex As System.Exception
			' if image not found, just don't draw.
		End Try


		' day1 hilo
		Dim day1Forecast_hilo_props = New LayoutGraphicsPanel.TextProperties
		day1Forecast_hilo_props.text = "Hi 76" & Chr(176) & " Lo 65" & Chr(176)

		' set font options
		day1Forecast_hilo_props.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
		day1Forecast_hilo_props.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
		day1Forecast_hilo_props.pixelHeight = 20
		day1Forecast_hilo_props.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
		day1Forecast_hilo_props.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
		day1Forecast_hilo_props.textPadding = New LayoutPadding(0)

		With Me.mAreaRects
			sgp.AddTextPanel(.day1Forecast_hilo.X, .day1Forecast_hilo.Y, .day1Forecast_hilo.Width, .day1Forecast_hilo.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor(), Color.White, day1Forecast_hilo_props)
		End With


		' splitter2
		' splitter image
		Try
			Dim mpic As Bitmap
			Dim imageResizeMode As LayoutGraphicsPanel.imageResizeMode
			mpic = EmbeddedResource.GetImage("splitter2.jpg")
			imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
			With Me.mAreaRects
				sgp.AddImagePanel(.s2.X, .s2.Y, .s2.Width, .s2.Height, mpic, imageResizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
			End With
		Catch ex As System.Exception
			' if image not found, just don't draw.
		End Try


		' day2 weekday
		Dim day2Forecast_weekday_props = New LayoutGraphicsPanel.TextProperties
		day2Forecast_weekday_props.text = "Thursday"

		' set font options
		day2Forecast_weekday_props.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
		day2Forecast_weekday_props.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
		day2Forecast_weekday_props.pixelHeight = 20
		day2Forecast_weekday_props.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
		day2Forecast_weekday_props.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
		day2Forecast_weekday_props.textPadding = New LayoutPadding(0)

		With Me.mAreaRects
			sgp.AddTextPanel(.day2Forecast_weekday.X, .day2Forecast_weekday.Y, .day2Forecast_weekday.Width, .day2Forecast_weekday.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor(), Color.White, day2Forecast_weekday_props)
		End With


		' day2 forecast graphic
		Try
			Dim mpic As Bitmap
			Dim imageResizeMode As LayoutGraphicsPanel.imageResizeMode
			mpic = EmbeddedResource.GetImage("s_hi_tsra50.jpg")
			imageResizeMode = LayoutGraphicsPanel.imageResizeMode.none
			With Me.mAreaRects
				sgp.AddImagePanel(.day2Forecast_icon.X, .day2Forecast_icon.Y, .day2Forecast_icon.Width, .day2Forecast_icon.Height, mpic, imageResizeMode, LayoutGraphicsPanel.imageAlign.center, Color.White)
			End With
		Catch ex As System.Exception
			' if image not found, just don't draw.
		End Try

		' day2 hilo
		Dim day2Forecast_hilo_props = New LayoutGraphicsPanel.TextProperties
		day2Forecast_hilo_props.text = "Hi 78" & Chr(176) & " Lo 67" & Chr(176)

		' set font options
		day2Forecast_hilo_props.fontFamily = LayoutGraphicsPanel.FontFamilies.SansSerif
		day2Forecast_hilo_props.fontStyle = LayoutGraphicsPanel.FontStyles.Bold
		day2Forecast_hilo_props.pixelHeight = 20
		day2Forecast_hilo_props.textHAlign = LayoutGraphicsPanel.textHorizontalAlign.center
		day2Forecast_hilo_props.textVAlign = LayoutGraphicsPanel.textVerticalAlign.middle
		day2Forecast_hilo_props.textPadding = New LayoutPadding(0)

		With Me.mAreaRects
			sgp.AddTextPanel(.day2Forecast_hilo.X, .day2Forecast_hilo.Y, .day2Forecast_hilo.Width, .day2Forecast_hilo.Height, Nothing, LayoutGraphicsPanel.imageResizeMode.none, LayoutGraphicsPanel.imageAlign.center, BackgroundColor.ToSystemColor(), Color.White, day2Forecast_hilo_props)
		End With


		' Panels were placed on the 742-wide canvas, but the bitmap is requested at the zone's own
		' Width and Height.
		pr = sgp.GenerateBitmapImage(Me.Width, Me.Height)
		Return pr
	End Function

	' result is html text, javascript and css needed for generating site. filenames is as above. 
	Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
		' The MP500, MP700 and generic entry points all build the same four parts. GeneratedHTML
		' runs first in each, so afterwards mAreaRects holds site-scale rectangles. The website
		' argument is not used.
		Dim comp = New MP500Website.WebsiteComponents()

		comp.htmlText = Me.GeneratedHTML(cc, outputFilePrefix)
		comp.styles = Me.GeneratedStyles()
		comp.JSComponents = Me.GetJSComponents(outputFilePrefix)
		comp.AdditionalFiles = Me.GetAdditionalFileList(cc, outputFilePrefix)

		Return comp
	End Function

	' result is html text, javascript and css needed for generating site. filenames is as above. 
	Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
		' Same assembly as the MP500 version, differing only in the component type returned.
		Dim comp = New MP700Website.WebsiteComponents()

		comp.htmlText = Me.GeneratedHTML(cc, outputFilePrefix)
		comp.styles = Me.GeneratedStyles()
		comp.JSComponents = Me.GetJSComponents(outputFilePrefix)
		comp.AdditionalFiles = Me.GetAdditionalFileList(cc, outputFilePrefix)

		Return comp
	End Function

	Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
		' No zone-specific adjustment is made; the layout is recomputed from the converted size
		' whenever HTML or a preview is generated.
		MyBase.AdjustCoordinates(cc)
	End Sub

	Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
		' websiteType, boptsMask and EditMode do not change the output; the result matches the
		' other two entry points.
		Dim comp = New WebsiteComponents()

		comp.htmlText = Me.GeneratedHTML(cc, outputFilePrefix)
		comp.styles = Me.GeneratedStyles()
		comp.JSComponents = Me.GetJSComponents(outputFilePrefix)
		comp.AdditionalFiles = Me.GetAdditionalFileList(cc, outputFilePrefix)

		Return comp
	End Function
End Class
