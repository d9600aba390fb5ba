' Converts stored template canvases, held as serialized strings, into layout canvases and writes
' the results back, either into the template-info data table or into .xml files in a folder. There
' are two conversion paths: one turns every typed panel into a generic assignable zone for a base
' layout, and the other builds a specific zone class for each panel type. Both deserialize the
' template, reject null or zero-sized canvases, copy size and name, fold the supported
' orientations into one value, and take background color and image from the background panel.
' Small converter functions translate legacy option strings for fonts, alignment, padding, colors
' and row modes. The two public entry points append messages to a caller-supplied error list and
' return False whenever that list is not empty.
Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Has only shared members; UpdateDB and UpdateMyLayouts are the public entry points and drive the
''' private converters.
''' </summary>
Public Class CanvasConverter
    ''' <summary>
    ''' Member names are the texts accepted in a template's "Supported Orientations" option, because
    ''' GetSupportedOrientations parses strings against them, so renaming a member changes which
    ''' stored values are recognised.
    ''' </summary>
    Public Enum LayoutOrientations
        normal
        flip_horz
        flip_vert
        flip_horz_and_vert
        unknown
    End Enum
    ''' <summary>
    ''' Copies the array into a new list on each call, so a caller may change the result without
    ''' affecting later calls. The strings are the "Panel Type" values handled by the Select Case in
    ''' CreateTypedLayoutZoneFromTemplatePanel.
    ''' </summary>
    Private Shared Function PanelTypes() As List(Of String)
        Dim strAry() As String = _
             {
                "Video", _
                "Text", _
                "Text Ticker", _
                "Image", _
                "Image Slide Show", _
                "Current Weather", _
                "Weather Forecast (Horizontal)", _
                "Weather Forecast (Vertical)", _
                "Clock", _
                "RSS Ticker", _
                "Menu Board"}

        Return New List(Of String)(strAry)
    End Function

    ''' <summary>
    ''' Builds the base layout: each non-background panel that has a "Panel Type" option becomes a
    ''' generic assignable zone that keeps the panel's geometry and colors plus a list of types it
    ''' may take. Returns Nothing when the string does not deserialize or the canvas has zero height
    ''' or width, and both callers treat Nothing as a failed conversion.
    ''' </summary>
    Private Shared Function BaseTemplateCanvasToBaseLayoutCanvas(ByVal tcanvasStr As String) As EvlaLia.LayoutCanvas
        Dim tcanvas As RenvoRo.TemplateCanvas = RenvoRo.TemplateCanvas.DeSerialize(tcanvasStr)
        If Microsoft.VisualBasic.IsNothing(tcanvas) Then
            Return Nothing
        End If
        ' A zero dimension ends the conversion before any layout object is created.
        If tcanvas.Height = 0 OrElse tcanvas.Width = 0 Then
            Return Nothing
        End If

        '
        ' create an empty layout canvas 
        '
        Dim canvas As EvlaLia.LayoutCanvas = New EvlaLia.LayoutCanvas
        canvas.CanvasHeight = tcanvas.Height
        canvas.CanvasName = tcanvas.Name
        canvas.CanvasWidth = tcanvas.Width
        ' Background padding is always zero here because the template carries no value for it.
        canvas.BackgroundImagePadding = New EvlaLia.LayoutPadding(0)

        '
        ' get the permitted orientations 
        '

        Dim orientationsList As List(Of LayoutOrientations) = GetSupportedOrientations(tcanvas)
        ' The flags collect every flip seen in the list so that separate entries combine; for
        ' example, a list holding flip_vert and flip_horz yields flip_horz_and_vert below, the
        ' same as a single flip_horz_and_vert entry.
        Dim can_flip_vert As Boolean = False
        Dim can_flip_horz As Boolean = False
        ' Stays 0 when the list is empty or holds only normal or unknown, since those match none
        ' of the branches below.
        canvas.ValidOrientations = 0

        For Each orientation As LayoutOrientations In orientationsList
            If orientation = LayoutOrientations.flip_vert Then
                can_flip_vert = True
            ElseIf orientation = LayoutOrientations.flip_horz Then
                can_flip_horz = True
            ElseIf orientation = LayoutOrientations.flip_horz_and_vert Then
                can_flip_vert = True
                can_flip_horz = True
            End If
        Next

        ' The combined case is tested first so that having both flags never falls through to a
        ' single-flip value.
        If can_flip_vert And can_flip_horz Then
            canvas.ValidOrientations = EvlaLia.LayoutCanvas.LayoutOrientations.flip_horz_and_vert
        ElseIf can_flip_vert Then
            canvas.ValidOrientations = EvlaLia.LayoutCanvas.LayoutOrientations.flip_vert
        ElseIf can_flip_horz Then
            canvas.ValidOrientations = EvlaLia.LayoutCanvas.LayoutOrientations.flip_horz
        End If


        ' Numbers the labels of non-video zones. It starts at 1 and the label shown is video_count
        ' + 1, so the first non-video zone reads "2" and the next "3", while video zones always
        ' read "1".
        Dim video_count As Integer = 1
        For Each pnl As RenvoRo.TemplatePanel In tcanvas.PanelList
            ' Type.GetType returns Nothing for a type name it cannot resolve, so such a panel
            ' fails this test and is handled as an ordinary panel.
            If GetType(RenvoRo.TPBackground) Is Type.GetType(pnl.TPanelType) Then
                '
                ' grab the background color and image 
                '
                canvas.BackgroundColor = New EvlaLia.LayoutColor(pnl.BackgroundColor)
                Dim bg_image_file As String = pnl.GetOption("bg_image_file")
                canvas.BackgroundImage = New EvlaLia.LayoutImage(bg_image_file)
            Else
                Dim panelType As String = pnl.GetOption("Panel Type")
                ' A panel without a "Panel Type" option produces no zone at all.
                If panelType.Length <> 0 Then

                    Dim video As New EvlaLia.LZAssignable

                    ' An explicit "Panel Type List" option is used as given; without one, only a
                    ' "Video" panel gets a one-item list containing "Video", and other types keep
                    ' the zone's own AllowedTypes.
                    Dim allowed_types As List(Of String) = pnl.GetOptionList("Panel Type List")
                    If allowed_types.Count = 0 Then
                        If panelType = "Video" Then
                            allowed_types = New List(Of String)
                            allowed_types.Add("Video")
                            video.AllowedTypes = allowed_types
                        End If
                    Else
                        video.AllowedTypes = allowed_types
                    End If

                    video.BackgroundColor = New EvlaLia.LayoutColor(pnl.BackgroundColor)
                    video.ForegroundColor = New EvlaLia.LayoutColor(pnl.ForegroundColor)
                    ' Zones start with an empty background image and zero padding instead of
                    ' copying anything from the panel.
                    video.BackgroundImage = New EvlaLia.LayoutImage("")
                    video.BackgroundImagePadding = New EvlaLia.LayoutPadding(0)

                    ' -1 is the same display index that CreateTypedLayoutZoneFromTemplatePanel
                    ' gives typed zones.
                    video.DisplayIndex = -1
                    video.Height = pnl.Height
                    video.LeftX = pnl.XLoc
                    video.Name = pnl.Name
                    video.TopY = pnl.YLoc
                    video.Width = pnl.Width

                    ' Selects the position of the panel's own type in the allowed list; for the
                    ' list "Video", "Image", "Clock" and the type "Image", the index is 1. If the
                    ' type is not in the list, SelectedTypeIndex keeps its prior value.
                    For index As Integer = 0 To video.AllowedTypes.Count - 1
                        If video.AllowedTypes.Item(index) = panelType Then
                            video.SelectedTypeIndex = index
                            Exit For
                        End If
                    Next

                    ' The first allowed type decides the label style: a list starting with
                    ' anything but "Video" gets a running number, and a list starting with "Video"
                    ' gets "1" without advancing the counter.
                    If video.AllowedTypes(0) <> "Video" Then
                        ' Chooses black or white, whichever the color utility reports as
                        ' contrasting with the zone background, so the number label stays
                        ' readable.
                        video.ForegroundColor = New EvlaLia.LayoutColor(EvlaLia.ColorUtils.GetContrastingColor(video.BackgroundColor.ToSystemColor, System.Drawing.Color.Black, System.Drawing.Color.White))
                        video.Text = String.Format("{0}", video_count + 1)
                        ' The label font is half the smaller dimension; a 400 by 151 zone gives
                        ' Min(200, 75.5) = 75.5, which CType rounds to the even integer 76.
                        Dim font_size As Integer = CType(Math.Min(video.Height / 2.0, video.Width / 2.0), Integer)
                        video.TextProperties.FontSize = font_size
                        video.TextProperties.AlignVert = EvlaLia.LayoutTextProperties.VerticalAlignments.Middle
                        video.TextProperties.AlignHoriz = EvlaLia.LayoutTextProperties.HorizontalAlignments.Center
                        video_count += 1
                    Else
                        video.Text = "1"
                        Dim font_size As Integer = CType(Math.Min(video.Height / 2.0, video.Width / 2.0), Integer)
                        video.TextProperties.FontSize = font_size
                        video.TextProperties.AlignVert = EvlaLia.LayoutTextProperties.VerticalAlignments.Middle
                        video.TextProperties.AlignHoriz = EvlaLia.LayoutTextProperties.HorizontalAlignments.Center

                        video.ForegroundColor = New EvlaLia.LayoutColor(EvlaLia.ColorUtils.GetContrastingColor(video.BackgroundColor.ToSystemColor, System.Drawing.Color.Black, System.Drawing.Color.White))
                    End If

                    ' Zones are appended in the order of the template's panel list.
                    canvas.LayoutZones.Add(video)
                End If
            End If
        Next pnl

        Return canvas
    End Function

    ''' <summary>
    ''' Builds the typed layout, where CreateTypedLayoutZoneFromTemplatePanel turns each panel into
    ''' a zone class chosen by its "Panel Type". It returns Nothing early in the same cases as the
    ''' base conversion: a string that does not deserialize or a zero-sized canvas.
    ''' </summary>
    Private Shared Function TemplateCanvasToTypedLayoutCanvas(ByVal tcanvasStr As String) As EvlaLia.LayoutCanvas
        Dim tcanvas As RenvoRo.TemplateCanvas = RenvoRo.TemplateCanvas.DeSerialize(tcanvasStr)
        If Microsoft.VisualBasic.IsNothing(tcanvas) Then
            Return Nothing
        End If
        If tcanvas.Height = 0 OrElse tcanvas.Width = 0 Then
            Return Nothing
        End If

        '
        ' create an empty layout canvas 
        '

        Dim canvas As EvlaLia.LayoutCanvas = New EvlaLia.LayoutCanvas
        canvas.CanvasHeight = tcanvas.Height
        canvas.CanvasName = tcanvas.Name
        canvas.CanvasWidth = tcanvas.Width
        canvas.BackgroundImagePadding = New EvlaLia.LayoutPadding(0)

        '
        ' grab the background color 
        '

        For Each pnl As RenvoRo.TemplatePanel In tcanvas.PanelList
            ' The first pass over the panels reads only background panels; if there are several,
            ' each one overwrites the last, so the final one in the list sets the canvas
            ' background.
            If GetType(RenvoRo.TPBackground) Is Type.GetType(pnl.TPanelType) Then
                '
                ' grab the background color and image 
                '
                canvas.BackgroundColor = New EvlaLia.LayoutColor(pnl.BackgroundColor)
                Dim bg_image_file As String = pnl.GetOption("bg_image_file")
                canvas.BackgroundImage = New EvlaLia.LayoutImage(bg_image_file)
            End If
        Next pnl

        '
        ' get the permitted orientations 
        '

        Dim orientationsList As List(Of LayoutOrientations) = GetSupportedOrientations(tcanvas)
        Dim can_flip_vert As Boolean = False
        Dim can_flip_horz As Boolean = False
        canvas.ValidOrientations = 0

        For Each orientation As LayoutOrientations In orientationsList
            If orientation = LayoutOrientations.flip_vert Then
                can_flip_vert = True
            ElseIf orientation = LayoutOrientations.flip_horz Then
                can_flip_horz = True
            ElseIf orientation = LayoutOrientations.flip_horz_and_vert Then
                can_flip_vert = True
                can_flip_horz = True
            End If
        Next

        If can_flip_vert And can_flip_horz Then
            canvas.ValidOrientations = EvlaLia.LayoutCanvas.LayoutOrientations.flip_horz_and_vert
        ElseIf can_flip_vert Then
            canvas.ValidOrientations = EvlaLia.LayoutCanvas.LayoutOrientations.flip_vert
        ElseIf can_flip_horz Then
            canvas.ValidOrientations = EvlaLia.LayoutCanvas.LayoutOrientations.flip_horz
        End If

        '
        ' convert all of the panels 
        '

        For Each pnl As RenvoRo.TemplatePanel In tcanvas.PanelList
            Dim lyt As EvlaLia.LayoutZone
            ' The template's full height is passed down so that legacy font sizes can be converted
            ' against it.
            lyt = CreateTypedLayoutZoneFromTemplatePanel(pnl, tcanvas.Height)
            If Not Microsoft.VisualBasic.IsNothing(lyt) Then
                canvas.LayoutZones.Add(lyt)
            End If
        Next pnl

        Return canvas
    End Function


    ''' <summary>
    ''' Maps one template panel to a new typed zone by exact "Panel Type" string, fills the
    ''' type-specific fields from the panel's named options, then copies the common geometry and
    ''' colors. Returns Nothing for the background panel, for an empty type, and for any type not
    ''' listed in the Select Case.
    ''' </summary>
    Private Shared Function CreateTypedLayoutZoneFromTemplatePanel(ByVal pnl As RenvoRo.TemplatePanel, ByVal origTemplateHeight As Integer) As EvlaLia.LayoutZone
        '
        ' never handle background panel and only handle panels that have a type defined 
        '
        If GetType(RenvoRo.TPBackground) Is Type.GetType(pnl.TPanelType) Then
            Return Nothing
        End If

        Dim empty_panel As EvlaLia.LayoutZone
        Dim panelType As String = pnl.GetOption("Panel Type")
        If panelType.Length = 0 Then
            Return Nothing
        End If
        ' Stays Nothing unless a Case branch below assigns it, which is how unrecognized types
        ' come out as Nothing.
        empty_panel = Nothing

        '
        ' create a new typed panel that matches the template panel type
        '
        Select Case panelType
            Case "Current Weather"
                Dim panel As New EvlaLia.LZCurrentWeather
                ' One converted family is shared by all four text parts of the current-weather
                ' zone.
                Dim font_family_str As String = ConvertLegacyFontFamily(pnl.GetOption("Font Family"))
                panel.CityTextProperties.FontFamily = font_family_str
                panel.DayTextProperties.FontFamily = font_family_str
                panel.RangeTextProperties.FontFamily = font_family_str
                panel.TemperatureTextProperties.FontFamily = font_family_str

                Dim update_minutes_str As String = pnl.GetOption("Update Minutes")
                Dim default_update_minutes As Integer = 10
                ' TryParse sets its output to 0 when parsing fails, so the default is assigned
                ' again; "15" gives 15, while "" or "abc" gives 10.
                If Not Integer.TryParse(update_minutes_str, default_update_minutes) Then default_update_minutes = 10
                panel.WeatherUpdateMinutes = default_update_minutes

                panel.WeatherFeedFile = pnl.GetOption("Weather Feed URL")
                empty_panel = panel

            Case "Weather Forecast (Horizontal)"
                Dim panel As New EvlaLia.LZForecastHorizontal
                Dim update_minutes_str As String = pnl.GetOption("Update Minutes")
                Dim default_update_minutes As Integer = 60
                ' Forecast zones default to 60 minutes instead of 10, and the default is restored
                ' the same way after a failed parse.
                If Not Integer.TryParse(update_minutes_str, default_update_minutes) Then default_update_minutes = 60
                panel.FeedUpdateMinutes = default_update_minutes

                panel.WeatherFeedFile = pnl.GetOption("Weather Feed URL")
                empty_panel = panel

            Case "Weather Forecast (Vertical)"
                Dim panel As New EvlaLia.LZForecastVertical
                Dim update_minutes_str As String = pnl.GetOption("Update Minutes")
                Dim default_update_minutes As Integer = 60
                If Not Integer.TryParse(update_minutes_str, default_update_minutes) Then default_update_minutes = 60
                panel.FeedUpdateMinutes = default_update_minutes

                panel.WeatherFeedFile = pnl.GetOption("Weather Feed URL")
                empty_panel = panel

            Case "Video"
                ' Only the background image is specific to video; everything else comes from the
                ' common block at the end.
                Dim panel As New EvlaLia.LZVideoMP500
                panel.BackgroundImage = New EvlaLia.LayoutImage(pnl.GetOption("Background Image"))
                empty_panel = panel

            Case "Text"
                Dim panel As New EvlaLia.LZText
                panel.TextProperties = CreateTextProperties(pnl, origTemplateHeight)
                panel.Text = pnl.GetOption("Text")
                panel.BackgroundImage = New EvlaLia.LayoutImage(pnl.GetOption("Background Image"))
                ' Padding is read from a text option and falls back to zero padding when it does
                ' not parse.
                panel.TextPadding = ConvertLegacyPaddingFromString(pnl.GetOption("Text Padding"))
                empty_panel = panel

            Case "Text Ticker"
                Dim panel As New EvlaLia.LZTextTicker
                panel.TextProperties = CreateTextProperties(pnl, origTemplateHeight)

                panel.TextList = pnl.GetOptionList("Text List")
                panel.BackgroundImage = New EvlaLia.LayoutImage(pnl.GetOption("Background Image"))
                panel.TextPadding = ConvertLegacyPaddingFromString(pnl.GetOption("Text Padding"))

                ' Duration is stored in seconds and converted to milliseconds: "15" gives 15000,
                ' and an unparsable value gives 20 * 1000 = 20000.
                Dim duration_str As String = pnl.GetOption("Duration")
                Dim default_duration As Integer = 20
                If Not Integer.TryParse(duration_str, default_duration) Then default_duration = 20
                panel.TimerMS = default_duration * 1000

                empty_panel = panel

            Case "Image"
                Dim panel As New EvlaLia.LZImage
                panel.ImageFile = New EvlaLia.LayoutImage(pnl.GetOption("Image File"))
                ' The image zone reads its padding from "User Margins" rather than from "Text
                ' Padding".
                panel.ImagePadding = ConvertLegacyPaddingFromString(pnl.GetOption("User Margins"))

                empty_panel = panel

            Case "Image Slide Show"
                Dim panel As New EvlaLia.LZSlideShow
                ' Each file name in the slide show list becomes one layout image, kept in the same
                ' order.
                panel.ImageList = ConvertLegacyImageList(pnl.GetOptionList("Image File List"))
                Dim duration_str As String = pnl.GetOption("Duration")
                Dim default_duration As Integer = 20
                If Not Integer.TryParse(duration_str, default_duration) Then default_duration = 20
                ' Uses the same 20-second default and seconds-to-milliseconds conversion as the
                ' ticker.
                panel.TimerMS = default_duration * 1000
                empty_panel = panel

            Case "Clock"
                Dim panel As New EvlaLia.LZClock
                panel.TextProperties = CreateTextProperties(pnl, origTemplateHeight)
                panel.BackgroundImage = New EvlaLia.LayoutImage(pnl.GetOption("Background Image"))
                panel.TextPadding = ConvertLegacyPaddingFromString(pnl.GetOption("Text Padding"))
                empty_panel = panel

            Case "RSS Ticker"
                Dim panel As New EvlaLia.LZRssFeed
                ' Each entry is a prefix for option names, so "Item Title" reads "Item Title Font
                ' Family", "Item Title Font Size" and so on; the inner Select Case routes the
                ' results to the matching group of zone properties.
                Dim textRowList() As String = {"Main Title", "Item Title", "Description", "Pub Date"}
                Dim tpitem As EvlaLia.LayoutTextProperties
                For n As Integer = 0 To textRowList.Count - 1
                    Dim item As String = textRowList(n)
                    tpitem = New EvlaLia.LayoutTextProperties
                    Dim font_family_str As String = ConvertLegacyFontFamily(pnl.GetOption(item & " Font Family"))
                    tpitem.FontFamily = font_family_str
                    tpitem.FontStyle = ConvertLegacyFontStyle(pnl.GetOption(item & " Font Style"))
                    tpitem.FontWeight = ConvertLegacyFontWeight(pnl.GetOption(item & " Font Weight"))
                    ' Converted against the template height, like every other legacy font size in
                    ' this class.
                    tpitem.FontSize = ConvertLegacyFontSize(pnl.GetOption(item & " Font Size"), origTemplateHeight)
                    tpitem.AlignHoriz = ConvertLegacyHorizontalAlignment(pnl.GetOption(item & " Text Align"))
                    tpitem.AlignVert = ConvertLegacyVerticalAlignment(pnl.GetOption(item & " Vertical Align"))
                    Dim enable As Boolean = True
                    Boolean.TryParse(pnl.GetOption(item & " Enable"), enable)

                    Dim y_offset As Integer = 0
                    Integer.TryParse(pnl.GetOption(item & " Y Offset"), y_offset)

                    Select Case item
                        Case "Main Title"
                            panel.MainTitleTextProperties = tpitem
                            panel.MainTitleEnable = enable
                            panel.MainTitleYOffset = y_offset
                        Case "Item Title"
                            panel.ItemTitleTextProperties = tpitem
                            panel.ItemTitleEnable = enable
                            panel.ItemTitleYOffset = y_offset
                        Case "Description"
                            panel.DescriptionTextProperties = tpitem
                            panel.DescriptionEnable = enable
                            panel.DescriptionYOffset = y_offset
                        Case "Pub Date"
                            panel.PubDateTextProperties = tpitem
                            panel.PubDateEnable = enable
                            panel.PubDateYOffset = y_offset
                    End Select
                Next
                panel.TextPadding = ConvertLegacyPaddingFromString(pnl.GetOption("Text Padding"))
                panel.RSSData = pnl.GetOption("RSS Feed Data")
                panel.BackgroundImage = New EvlaLia.LayoutImage(pnl.GetOption("Background Image"))
                Dim duration_str As String = pnl.GetOption("Duration")
                Dim default_duration As Integer = 20
                If Not Integer.TryParse(duration_str, default_duration) Then default_duration = 20
                ' Uses the same 20-second default and seconds-to-milliseconds conversion as the
                ' other timed zones.
                panel.TimerMS = default_duration * 1000

                panel.RssFeedFile = pnl.GetOption("RSS Feed URL")
                Dim max_num_chars As Integer = 200
                Integer.TryParse(pnl.GetOption("Max Characters"), max_num_chars)

                Dim update_minutes As Integer = 10
                ' Refresh defaults to 10 minutes and is restored after a failed parse, as for
                ' current weather.
                If Not Integer.TryParse(pnl.GetOption("Update Minutes"), update_minutes) Then update_minutes = 10
                panel.FeedUpdateMinutes = update_minutes
                panel.UserDefinedMainTitle = pnl.GetOption("User Defined Main Title")

                empty_panel = panel

            Case "Menu Board"
                Dim panel As New EvlaLia.LZMenuBoard

                ' Header and footer share one loop; the prefix selects options such as "Header
                ' Height Percent" or "Footer Text", and the Select Case assigns them to the
                ' matching zone properties.
                Dim partList() As String = {"Header", "Footer"}
                Dim tpitem As EvlaLia.LayoutTextProperties
                For Each item As String In partList
                    tpitem = New EvlaLia.LayoutTextProperties
                    Dim font_family_str As String = ConvertLegacyFontFamily(pnl.GetOption(item & " Font Family"))
                    tpitem.FontFamily = font_family_str
                    tpitem.FontStyle = ConvertLegacyFontStyle(pnl.GetOption(item & " Font Style"))
                    tpitem.FontWeight = ConvertLegacyFontWeight(pnl.GetOption(item & " Font Weight"))
                    tpitem.FontSize = ConvertLegacyFontSize(pnl.GetOption(item & " Font Size"), origTemplateHeight)
                    tpitem.AlignHoriz = ConvertLegacyHorizontalAlignment(pnl.GetOption(item & " Text Align"))
                    tpitem.AlignVert = ConvertLegacyVerticalAlignment(pnl.GetOption(item & " Vertical Align"))
                    Dim enable As Boolean = True
                    Boolean.TryParse(pnl.GetOption(item & " Enable"), enable)

                    Dim height_percent As Integer = 0
                    ' Starts at 0, which is also the value TryParse leaves when the text does not
                    ' parse.
                    Integer.TryParse(pnl.GetOption(item & " Height Percent"), height_percent)

                    Dim text_padding As EvlaLia.LayoutPadding = ConvertLegacyPaddingFromString(pnl.GetOption(item & " Text Padding"))

                    ' Header and footer colors come from serialized color strings, unlike the
                    ' zone's main colors, which come from the panel's color properties.
                    Dim bg_color As EvlaLia.LayoutColor = ConvertLegacyColorString(pnl.GetOption(item & " Background Color"))
                    Dim fg_color As EvlaLia.LayoutColor = ConvertLegacyColorString(pnl.GetOption(item & " Foreground Color"))
                    Dim image As EvlaLia.LayoutImage = New EvlaLia.LayoutImage(pnl.GetOption(item & " Background Image"))

                    Dim text As String = pnl.GetOption(item & " Text")

                    Select Case item
                        Case "Header"
                            panel.HeaderTextProperties = tpitem
                            panel.HeaderBackgroundColor = bg_color
                            panel.HeaderBackgroundImage = image
                            panel.HeaderEnable = enable
                            panel.HeaderForegroundColor = fg_color
                            panel.HeaderHeightPercent = height_percent
                            panel.HeaderText = text
                            panel.HeaderTextPadding = text_padding
                        Case "Footer"
                            panel.FooterTextProperties = tpitem
                            panel.FooterBackgroundColor = bg_color
                            panel.FooterBackgroundImage = image
                            panel.FooterEnable = enable
                            panel.FooterForegroundColor = fg_color
                            panel.FooterHeightPercent = height_percent
                            panel.FooterText = text
                            panel.FooterTextPadding = text_padding
                    End Select
                Next

                ' List text sets only family, style and weight; size and alignment keep the values
                ' of a new LayoutTextProperties.
                tpitem = New EvlaLia.LayoutTextProperties
                Dim list_font_family_str As String = ConvertLegacyFontFamily(pnl.GetOption("List Font Family"))
                tpitem.FontFamily = list_font_family_str
                tpitem.FontStyle = ConvertLegacyFontStyle(pnl.GetOption("List Font Style"))
                tpitem.FontWeight = ConvertLegacyFontWeight(pnl.GetOption("List Font Weight"))
                panel.ListTextProperties = tpitem

                Dim list_num_cols As Integer = 1
                Integer.TryParse(pnl.GetOption("List Num Cols"), list_num_cols)
                ' TryParse leaves 0 on a failed parse, and 0 is replaced by 1, so empty or
                ' non-numeric text gives one column.
                If list_num_cols = 0 Then list_num_cols = 1
                panel.NumberOfCols = list_num_cols

                ' All four column settings are read whatever the column count is; each one is a
                ' serialized object stored in its own option.
                Dim col1_properties As RenvoRo.TPMenuBoard.ColumnTextProperties = RenvoRo.TPMenuBoard.ColumnTextProperties.DeSerialize(pnl.GetOption("List Col1 Properties"))
                Dim col2_properties As RenvoRo.TPMenuBoard.ColumnTextProperties = RenvoRo.TPMenuBoard.ColumnTextProperties.DeSerialize(pnl.GetOption("List Col2 Properties"))
                Dim col3_properties As RenvoRo.TPMenuBoard.ColumnTextProperties = RenvoRo.TPMenuBoard.ColumnTextProperties.DeSerialize(pnl.GetOption("List Col3 Properties"))
                Dim col4_properties As RenvoRo.TPMenuBoard.ColumnTextProperties = RenvoRo.TPMenuBoard.ColumnTextProperties.DeSerialize(pnl.GetOption("List Col4 Properties"))

                panel.ListCol1Properties = ConvertLegacyTemplateColumnProperties(col1_properties)
                panel.ListCol2Properties = ConvertLegacyTemplateColumnProperties(col2_properties)
                panel.ListCol3Properties = ConvertLegacyTemplateColumnProperties(col3_properties)
                panel.ListCol4Properties = ConvertLegacyTemplateColumnProperties(col4_properties)

                panel.MenuData = pnl.GetOptionList("List Data")

                Dim num_rows As Integer = 0
                ' Row count stays 0 when the option does not parse.
                Integer.TryParse(pnl.GetOption("List Row Count"), num_rows)
                panel.NumberOfRows = num_rows

                panel.ListRowColor1 = ConvertLegacyColorString(pnl.GetOption("List Row Color 1"))
                panel.ListRowColor2 = ConvertLegacyColorString(pnl.GetOption("List Row Color 2"))
                ' The row color mode is stored as a number in text and mapped by
                ' ConvertLegacyRowColorModeString.
                panel.ListRowColorMode = ConvertLegacyRowColorModeString(pnl.GetOption("List Row Color Mode"))

                Dim duration_secs As Integer = 20
                If Not Integer.TryParse(pnl.GetOption("Duration"), duration_secs) Then duration_secs = 20
                ' Menu duration follows the same seconds-to-milliseconds rule with a 20-second
                ' default.
                panel.TimerMS = duration_secs * 1000

                panel.MenuURL = pnl.GetOption("Menu URL")

                Dim menu_update_minutes As Integer = 60
                ' Menu refresh defaults to 60 minutes when the option does not parse.
                If Not Integer.TryParse(pnl.GetOption("Update Minutes"), menu_update_minutes) Then menu_update_minutes = 60
                panel.MenuUpdateMinutes = menu_update_minutes

                panel.ListBackgroundImage = New EvlaLia.LayoutImage(pnl.GetOption("List Background Image"))

                empty_panel = panel
        End Select

        ' Common fields are copied after the type-specific ones, so geometry, name and main colors
        ' of every created zone come from the panel itself.
        If Not Microsoft.VisualBasic.IsNothing(empty_panel) Then
            '
            ' now copy all of the general information to the layout zone
            '
            empty_panel.BackgroundColor = New EvlaLia.LayoutColor(pnl.BackgroundColor)

            empty_panel.DisplayIndex = -1
            empty_panel.ForegroundColor = New EvlaLia.LayoutColor(pnl.ForegroundColor)
            empty_panel.Height = pnl.Height
            empty_panel.LeftX = pnl.XLoc
            empty_panel.Name = pnl.Name
            empty_panel.TopY = pnl.YLoc
            empty_panel.Width = pnl.Width
        End If

        Return empty_panel
    End Function


    ''' <summary>
    ''' Builds text properties from the panel's unprefixed font options for the Text, Text Ticker
    ''' and Clock zones. Vertical alignment is fixed at Middle whatever the template stores, and
    ''' horizontal alignment comes from "Text Align".
    ''' </summary>
    Private Shared Function CreateTextProperties(ByVal pnl As RenvoRo.TemplatePanel, ByVal origTemplateHeight As Integer) As EvlaLia.LayoutTextProperties
        '
        ' setup the text properties 
        '
        Dim tp As New EvlaLia.LayoutTextProperties()
        Dim font_family_str As String = ConvertLegacyFontFamily(pnl.GetOption("Font Family"))
        tp.FontFamily = font_family_str
        tp.FontStyle = ConvertLegacyFontStyle(pnl.GetOption("Font Style"))
        tp.FontWeight = ConvertLegacyFontWeight(pnl.GetOption("Font Weight"))
        tp.FontSize = ConvertLegacyFontSize(pnl.GetOption("Font Size"), origTemplateHeight)
        tp.AlignVert = EvlaLia.LayoutTextProperties.VerticalAlignments.Middle
        tp.AlignHoriz = ConvertLegacyHorizontalAlignment(pnl.GetOption("Text Align"))

        Return tp
    End Function
    ''' <summary>
    ''' Collects orientations from the first canvas option named "Supported Orientations". Entries
    ''' that do not parse as a LayoutOrientations member are skipped, so the result may be empty.
    ''' Enum.Parse also accepts numeric text, so "2" adds flip_vert.
    ''' </summary>
    Private Shared Function GetSupportedOrientations(ByVal tc As RenvoRo.TemplateCanvas) As List(Of LayoutOrientations)
        Dim orientationList As New List(Of LayoutOrientations)

        For Each [option] As RenvoRo.TCanvasOption In tc.TCanvasOpts
            If [option].OptName = "Supported Orientations" Then
                For Each orientation As String In [option].OptionList
                    Try
                        ' Enum.Parse without an ignoreCase argument is case-sensitive, so
                        ' "Flip_Vert" throws, lands in the Catch and is dropped.
                        Dim item As LayoutOrientations = CType([Enum].Parse(GetType(LayoutOrientations), orientation), LayoutOrientations)
                        orientationList.Add(item)
                    Catch ex As Exception
                        '
                        ' just continue if it fails to convert 
                        ' 
                    End Try
                Next
                ' Only the first matching option is read; a later option with the same name is
                ' ignored.
                Exit For
            End If
        Next [option]
        Return orientationList
    End Function
    ''' <summary>
    ''' Maps a legacy family name to one of three generic families by substring. "Sans-Serif" is
    ''' tested first because it also contains "Serif": "Verdana Sans-Serif" gives sans-serif, "Times
    ''' Serif" gives serif, and anything with neither word, including an empty string, gives
    ''' monospaced.
    ''' </summary>
    Private Shared Function ConvertLegacyFontFamily(ByVal font_family As String) As String
        Dim font_family_str As String = "sans-serif"
        If font_family.Contains("Sans-Serif") Or font_family.Contains("sans-serif") Then
            font_family_str = "sans-serif"
        ElseIf font_family.Contains("Serif") Or font_family.Contains("serif") Then
            font_family_str = "serif"
        Else
            font_family_str = "monospaced"
        End If
        Return font_family_str
    End Function

    ''' <summary>
    ''' Style and weight keep their text and are only lower-cased, so "Italic" becomes "italic".
    ''' </summary>
    Private Shared Function ConvertLegacyFontStyle(ByVal font_style As String) As String
        Return font_style.ToLower
    End Function

    Private Shared Function ConvertLegacyFontWeight(ByVal font_weight As String) As String
        Return font_weight.ToLower
    End Function

    ''' <summary>
    ''' Converts the stored font size with MP500FontProperties.ConvertFontSizeProperty, passing the
    ''' original template height, then turns the result into an Int32.
    ''' </summary>
    Private Shared Function ConvertLegacyFontSize(ByVal font_size As String, ByVal template_height As String) As Integer
        Return Convert.ToInt32(MP500FontProperties.ConvertFontSizeProperty(font_size, CInt(template_height)))
    End Function

    ''' <summary>
    ''' The comparison ignores case: "left" or "LEFT" gives Left, "right" gives Right, and anything
    ''' else, including an empty string, gives Center.
    ''' </summary>
    Private Shared Function ConvertLegacyHorizontalAlignment(ByVal halign As String) As EvlaLia.LayoutTextProperties.HorizontalAlignments
        Dim align As EvlaLia.LayoutTextProperties.HorizontalAlignments = EvlaLia.LayoutTextProperties.HorizontalAlignments.Center
        If 0 = String.Compare(halign, "Left", True) Then
            align = EvlaLia.LayoutTextProperties.HorizontalAlignments.Left
        ElseIf 0 = String.Compare(halign, "Right", True) Then
            align = EvlaLia.LayoutTextProperties.HorizontalAlignments.Right
        End If
        Return align
    End Function

    ''' <summary>
    ''' Same pattern for vertical alignment: "bottom" gives Bottom, "top" gives Top, and any other
    ''' text gives Middle.
    ''' </summary>
    Private Shared Function ConvertLegacyVerticalAlignment(ByVal valign As String) As EvlaLia.LayoutTextProperties.VerticalAlignments
        Dim align As EvlaLia.LayoutTextProperties.VerticalAlignments = EvlaLia.LayoutTextProperties.VerticalAlignments.Middle
        If 0 = String.Compare(valign, "Bottom", True) Then
            align = EvlaLia.LayoutTextProperties.VerticalAlignments.Bottom
        ElseIf String.Compare(valign, "Top", True) = 0 Then
            align = EvlaLia.LayoutTextProperties.VerticalAlignments.Top
        End If
        Return align
    End Function

    ''' <summary>
    ''' Parses the legacy text with the Windows Forms PaddingConverter, and any exception gives zero
    ''' padding. The parsed values are passed to LayoutPadding in top, left, bottom, right order;
    ''' for example, "5, 10, 15, 20" parses as Left 5, Top 10, Right 15, Bottom 20 and is passed as
    ''' 10, 5, 20, 15.
    ''' </summary>
    Private Shared Function ConvertLegacyPaddingFromString(ByVal padding_str As String) As EvlaLia.LayoutPadding
        Dim cnv As New PaddingConverter
        Dim pad_obj As Padding
        Try
            pad_obj = CType(cnv.ConvertFromString(padding_str), Padding)
        Catch ex As Exception
            pad_obj = New Padding(0)
        End Try
        Return New EvlaLia.LayoutPadding(pad_obj.Top, pad_obj.Left, pad_obj.Bottom, pad_obj.Right)
    End Function

    ''' <summary>
    ''' Wraps each name in a LayoutImage in list order; an empty input list gives an empty result.
    ''' </summary>
    Private Shared Function ConvertLegacyImageList(ByVal imgList As List(Of String)) As List(Of EvlaLia.LayoutImage)
        Dim retList As New List(Of EvlaLia.LayoutImage)
        For Each imgName As String In imgList
            retList.Add(New EvlaLia.LayoutImage(imgName))
        Next imgName
        Return retList
    End Function
    ''' <summary>
    ''' Parsing is left to ColorUtils.DeserializeColor, and the resulting color is wrapped in a
    ''' LayoutColor.
    ''' </summary>
    Private Shared Function ConvertLegacyColorString(ByVal colorStr As String) As EvlaLia.LayoutColor
        Dim col As Color = EvlaLia.ColorUtils.DeserializeColor(colorStr)
        Return New EvlaLia.LayoutColor(col)
    End Function

    ''' <summary>
    ''' Converts one menu board column's legacy settings into two text property sets, one for the
    ''' first row and one for all other rows. Each set gets converted family, style, weight and
    ''' horizontal alignment, with vertical alignment fixed at Middle and no font size set. The
    ''' width percent is copied unchanged.
    ''' </summary>
    Private Shared Function ConvertLegacyTemplateColumnProperties(ByVal ctp As RenvoRo.TPMenuBoard.ColumnTextProperties) As EvlaLia.LZMenuBoard.ColumnTextProperties
        Dim retp As New EvlaLia.LZMenuBoard.ColumnTextProperties
        Dim tp As EvlaLia.LayoutTextProperties

        '
        ' row 1 
        '
        tp = New EvlaLia.LayoutTextProperties

        Dim font_family_str As String = ConvertLegacyFontFamily(ctp.Row1FontFamily)
        tp.FontFamily = font_family_str

        tp.FontStyle = ConvertLegacyFontStyle(ctp.Row1FontStyle)
        tp.FontWeight = ConvertLegacyFontWeight(ctp.Row1FontWeight)
        tp.AlignHoriz = ConvertLegacyHorizontalAlignment(ctp.Row1Align)
        tp.AlignVert = EvlaLia.LayoutTextProperties.VerticalAlignments.Middle

        retp.Row1TextProperties = tp

        '
        ' other rows
        '
        tp = New EvlaLia.LayoutTextProperties

        font_family_str = ConvertLegacyFontFamily(ctp.OtherRowsFontFamily)
        tp.FontFamily = font_family_str

        tp.FontStyle = ConvertLegacyFontStyle(ctp.OtherRowsFontStyle)
        tp.FontWeight = ConvertLegacyFontWeight(ctp.OtherRowsFontWeight)
        tp.AlignHoriz = ConvertLegacyHorizontalAlignment(ctp.OtherRowsAlign)
        tp.AlignVert = EvlaLia.LayoutTextProperties.VerticalAlignments.Middle

        retp.OtherRowsTextProperties = tp
        retp.WidthPercent = ctp.WidthPercent

        Return retp
    End Function

    ''' <summary>
    ''' Text that does not parse is treated as 0, and any number that matches none of the three
    ''' legacy modes maps to none.
    ''' </summary>
    Private Shared Function ConvertLegacyRowColorModeString(ByVal modeStr As String) As EvlaLia.LZMenuBoard.ListRowColorModes
        Dim modeInt As Integer = 0
        Integer.TryParse(modeStr, modeInt)


        ' Cases compare against the numeric values of the RenvoRo enum members, so a match depends
        ' on those values, not on the member names.
        Select Case modeInt
            Case RenvoRo.TPMenuBoard.ListRowColorModes.top_row_only
                Return EvlaLia.LZMenuBoard.ListRowColorModes.top_row_only
            Case RenvoRo.TPMenuBoard.ListRowColorModes.none
                Return EvlaLia.LZMenuBoard.ListRowColorModes.none
            Case RenvoRo.TPMenuBoard.ListRowColorModes.alternate_colors
                Return EvlaLia.LZMenuBoard.ListRowColorModes.alternate_colors
            Case Else
                Return EvlaLia.LZMenuBoard.ListRowColorModes.none
        End Select
    End Function

    ''' <summary>
    ''' Converts every row of the template-info table in place. Column 3 holds the base template
    ''' canvas and column 2 the typed one; each is replaced by its serialized layout canvas, and
    ''' column 4 receives a new preview. A failing row adds a message naming the template and the
    ''' loop moves on. Changes go to the database once, after all rows, even when some failed.
    ''' errList is not cleared, so messages already in it also produce False.
    ''' </summary>
    Public Shared Function UpdateDB(ByRef errList As List(Of String)) As Boolean
        Dim templateInfoTable As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo

        Dim serStr As String = ""
        Dim errString As String

        For Each dr As DataRow In templateInfoTable.Table.Rows
            ' Column 0 supplies the name used in error messages, or "?" when it is absent.
            Dim templateName As String = CType(templateInfoTable.GetData(dr, 0, "?"), String)
            Dim errFlag As Boolean = False
            '
            ' base template canvas 
            '
            Dim canvasStr As String = CType(templateInfoTable.GetData(dr, 3, ""), String)
            ' An empty stored canvas counts as a failure, and the column is left as it was.
            If canvasStr = "" Then
                errFlag = True
            Else
                Dim layoutCanvas As EvlaLia.LayoutCanvas = CanvasConverter.BaseTemplateCanvasToBaseLayoutCanvas(canvasStr)
                If Not Microsoft.VisualBasic.IsNothing(layoutCanvas) Then
                    serStr = layoutCanvas.Serialize()
                    ' An empty serialization counts as a failure, and the old value in the column
                    ' is kept.
                    If serStr = "" Then
                        errFlag = True
                    Else
                        templateInfoTable.SetData(dr, 3, serStr)
                    End If
                Else
                    errFlag = True
                End If
            End If
            If errFlag Then
                errList.Add("Failed to convert template base for " & templateName & ".")
            End If

            '
            ' typed template 
            '
            errFlag = False
            canvasStr = CType(templateInfoTable.GetData(dr, 2, ""), String)
            If canvasStr = "" Then
                errFlag = True
            Else
                Dim layoutCanvas As EvlaLia.LayoutCanvas = CanvasConverter.TemplateCanvasToTypedLayoutCanvas(canvasStr)
                If Not Microsoft.VisualBasic.IsNothing(layoutCanvas) Then
                    serStr = layoutCanvas.Serialize()
                    If serStr = "" Then
                        errFlag = True
                    Else
                        templateInfoTable.SetData(dr, 2, serStr)
                        ' The preview is drawn from the converted typed canvas at 220 by 123 and
                        ' stored as text in column 4; it is regenerated only when the typed
                        ' conversion succeeds.
                        Dim bmp As Bitmap = layoutCanvas.GenerateGraphicsPanel(220, 123)
                        Dim preview_str As String = PreviewManager.Instance().GeneratePreviewFromBitMap(bmp)
                        templateInfoTable.SetData(dr, 4, preview_str)
                    End If
                Else
                    errFlag = True
                End If
            End If
            If errFlag Then
                errList.Add("Failed to convert template data for " & templateName & ".")
            End If

        Next dr

        errString = ""
        ' A single fixed message is recorded when applying the changes fails.
        If Not templateInfoTable.ApplyChangesToDB(errString) Then
            errList.Add("Failed to update DB with new layout format.")
        End If
        If errList.Count <> 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Overwrites each .xml file directly inside layoutPath with its base layout conversion. If the
    ''' folder does not exist, nothing is converted and the result depends only on what errList
    ''' already held.
    ''' </summary>
    Public Shared Function UpdateMyLayouts(ByVal layoutPath As String, ByRef errList As List(Of String)) As Boolean

        Dim di As DirectoryInfo = New DirectoryInfo(layoutPath)
        If di.Exists Then
            For Each f As FileInfo In di.GetFiles()
                ' The extension test is an exact string comparison, so a file ending in ".XML" is
                ' not converted.
                If f.Extension = ".xml" Then
                    Dim encoding_name As String = ""
                    ' encoding_name starts empty, and the same variable is passed to the write
                    ' below, so whatever the read leaves in it is reused for the output.
                    Dim contentsStr As String = EvlaLia.FileUtils.FileToString(f.FullName, encoding_name)
                    ' An empty read is reported and the file is skipped, so an empty file also
                    ' counts as an error.
                    If contentsStr.Length = 0 Then
                        errList.Add(String.Format("Error reading {0}", f.FullName))
                        Continue For
                    End If
                    Dim lc As EvlaLia.LayoutCanvas = CanvasConverter.BaseTemplateCanvasToBaseLayoutCanvas(contentsStr)
                    ' When the contents do not convert, the file is left untouched and no message
                    ' is added.
                    If Not Microsoft.VisualBasic.IsNothing(lc) Then
                        Dim serStr As String = lc.Serialize()
                        If serStr.Length = 0 Then
                            errList.Add(String.Format("Could not convert template {0}", f.FullName))
                        Else
                            ' The file is written back to its own path; there is no separate
                            ' output location.
                            If Not EvlaLia.FileUtils.StringToFile(serStr, f.FullName, encoding_name) Then
                                errList.Add(String.Format("Error importing {0}", f.FullName))
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Any entry in errList, including entries present before the call, makes the result False.
        If errList.Count <> 0 Then
            Return False
        Else
            Return True
        End If
    End Function
End Class
