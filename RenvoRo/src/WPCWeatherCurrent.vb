' Builds a web page component that shows current weather as stacked horizontal bands: day, an
' image, temperature, range and city. Every setting is held in the base class's option store under
' the name of an Opts member, and the typed properties convert to and from those stored values.
' The constructor must register each option with its default before any property reads it.
' GetAdditionalFileList chooses the files to ship with the page, GetJSComponents prepares the
' script that fetches and refreshes the feed, and GeneratedHTML fills an embedded HTML template
' with the band positions and styles. The feed path is resolved the same way in the file list and
' in the script, so the script asks for the file that was shipped.
Imports System.Drawing
Imports System.IO


''' <summary>
''' Every property reads and writes through GetOptionValue and SetOption, so an option's value lives
''' only in the base class store and not in any field of this class.
''' </summary>
Public Class WPCWeatherCurrent
    Inherits WebPageComponent

    ''' <summary>
    ''' Each member's ToString result is the option key. For example,
    ''' Opts.day_font_family.ToString() gives "day_font_family", which is the key the constructor
    ''' registers and the key the DayFontFamily property reads. Renaming a member therefore changes
    ''' the stored key for that option.
    ''' </summary>
    Private Enum Opts
        day_font_family
        day_font_size
        day_font_weight
        day_font_style
        day_text_align
        day_Y_offset
        day_enable
        day_vert_align
        day_bgcolor
        day_fgcolor

        temp_font_family
        temp_font_size
        temp_font_weight
        temp_font_style
        temp_text_align
        temp_Y_offset
        temp_enable
        temp_vert_align
        temp_bgcolor
        temp_fgcolor

        range_font_family
        range_font_size
        range_font_weight
        range_font_style
        range_text_align
        range_Y_offset
        range_enable
        range_vert_align
        range_bgcolor
        range_fgcolor

        city_font_family
        city_font_size
        city_font_weight
        city_font_style
        city_text_align
        city_Y_offset
        city_enable
        city_vert_align
        city_bgcolor
        city_fgcolor

        image_Y_offset
        image_enable
        image_bgcolor

        background_image
        timer_ms
        weather_feed_file
        weather_update_time
    End Enum

    ''' <summary>
    ''' String options are returned through Convert.ToString, so the getter still yields a string
    ''' whatever object type the store hands back. Setters pass the value through unchanged.
    ''' </summary>
    Public Property DayFontFamily() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.day_font_family.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.day_font_family.ToString(), Value)
        End Set
    End Property

    Public Property DayFontSize() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.day_font_size.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.day_font_size.ToString(), Value)
        End Set
    End Property

    Public Property DayFontWeight() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.day_font_weight.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.day_font_weight.ToString(), Value)
        End Set
    End Property

    Public Property DayFontStyle() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.day_font_style.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.day_font_style.ToString(), Value)
        End Set
    End Property

    Public Property DayTextAlign() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.day_text_align.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.day_text_align.ToString(), Value)
        End Set
    End Property

    ''' <summary>
    ''' Boolean options are stored as text and parsed with CBool. The default "True" gives True, and
    ''' text that CBool cannot parse throws an InvalidCastException here rather than when the option
    ''' is set.
    ''' </summary>
    Public Property DayEnable() As Boolean
        Get
            Return CBool(Convert.ToString(GetOptionValue(Opts.day_enable.ToString())))
        End Get
        Set(ByVal Value As Boolean)
            SetOption(Opts.day_enable.ToString(), Value)
        End Set
    End Property

    ''' <summary>
    ''' Vertical offsets are read back through CInt. GeneratedHTML treats them as percentages of the
    ''' component's inner height, so 25 places the day band a quarter of the way down.
    ''' </summary>
    Public Property DayYOffset() As Integer
        Get
            Return CInt(Convert.ToString(GetOptionValue(Opts.day_Y_offset.ToString())))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.day_Y_offset.ToString(), Value)
        End Set
    End Property

    Public Property DayVerticalAlign() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.day_vert_align.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.day_vert_align.ToString(), Value)
        End Set
    End Property

    ''' <summary>
    ''' Colours are stored as strings: SerializeColor turns a Color into the stored text on set, and
    ''' DeserializeColor turns it back into a Color on get, so both directions have to agree on one
    ''' text format.
    ''' </summary>
    Public Property DayBackgroundColor() As Color
        Get
            Return ColorUtils.DeserializeColor(Convert.ToString(GetOptionValue(Opts.day_bgcolor.ToString())))
        End Get
        Set(ByVal Value As Color)
            Dim s As String = ColorUtils.SerializeColor(Value)
            SetOption(Opts.day_bgcolor.ToString(), s)
        End Set
    End Property

    Public Property DayForegroundColor() As Color
        Get
            Return ColorUtils.DeserializeColor(Convert.ToString(GetOptionValue(Opts.day_fgcolor.ToString())))
        End Get
        Set(ByVal Value As Color)
            Dim s As String = ColorUtils.SerializeColor(Value)
            ' Calling ToString a second time on a string returns the same text, so this key is
            ' still "day_fgcolor".
            SetOption(Opts.day_fgcolor.ToString().ToString(), s)
        End Set
    End Property

    ''' <summary>
    ''' The temperature band has the same set of ten options as the day band, kept under keys with
    ''' the temp_ prefix.
    ''' </summary>
    Public Property TempFontFamily() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.temp_font_family.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.temp_font_family.ToString(), Value)
        End Set
    End Property

    Public Property TempFontSize() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.temp_font_size.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.temp_font_size.ToString(), Value)
        End Set
    End Property

    Public Property TempFontWeight() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.temp_font_weight.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.temp_font_weight.ToString(), Value)
        End Set
    End Property

    Public Property TempFontStyle() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.temp_font_style.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.temp_font_style.ToString(), Value)
        End Set
    End Property

    Public Property TempTextAlign() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.temp_text_align.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.temp_text_align.ToString(), Value)
        End Set
    End Property

    Public Property TempEnable() As Boolean
        Get
            Return CBool(Convert.ToString(GetOptionValue(Opts.temp_enable.ToString())))
        End Get
        Set(ByVal Value As Boolean)
            SetOption(Opts.temp_enable.ToString(), Value)
        End Set
    End Property

    Public Property TempYOffset() As Integer
        Get
            Return CInt(Convert.ToString(GetOptionValue(Opts.temp_Y_offset.ToString())))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.temp_Y_offset.ToString(), Value)
        End Set
    End Property

    Public Property TempVerticalAlign() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.temp_vert_align.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.temp_vert_align.ToString(), Value)
        End Set
    End Property

    Public Property TempBackgroundColor() As Color
        Get
            Return ColorUtils.DeserializeColor(Convert.ToString(GetOptionValue(Opts.temp_bgcolor.ToString())))
        End Get
        Set(ByVal Value As Color)
            Dim s As String = ColorUtils.SerializeColor(Value)
            SetOption(Opts.temp_bgcolor.ToString(), s)
        End Set
    End Property

    Public Property TempForegroundColor() As Color
        Get
            Return ColorUtils.DeserializeColor(Convert.ToString(GetOptionValue(Opts.temp_fgcolor.ToString())))
        End Get
        Set(ByVal Value As Color)
            Dim s As String = ColorUtils.SerializeColor(Value)
            SetOption(Opts.temp_fgcolor.ToString().ToString(), s)
        End Set
    End Property


    ''' <summary>
    ''' The range band repeats the same ten-option pattern under range_ keys; GeneratedHTML sizes it
    ''' from the gap between the range and city offsets.
    ''' </summary>
    Public Property RangeFontFamily() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.range_font_family.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.range_font_family.ToString(), Value)
        End Set
    End Property

    Public Property RangeFontSize() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.range_font_size.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.range_font_size.ToString(), Value)
        End Set
    End Property

    Public Property RangeFontWeight() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.range_font_weight.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.range_font_weight.ToString(), Value)
        End Set
    End Property

    Public Property RangeFontStyle() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.range_font_style.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.range_font_style.ToString(), Value)
        End Set
    End Property

    Public Property RangeTextAlign() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.range_text_align.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.range_text_align.ToString(), Value)
        End Set
    End Property

    Public Property RangeEnable() As Boolean
        Get
            Return CBool(Convert.ToString(GetOptionValue(Opts.range_enable.ToString())))
        End Get
        Set(ByVal Value As Boolean)
            SetOption(Opts.range_enable.ToString(), Value)
        End Set
    End Property

    Public Property RangeYOffset() As Integer
        Get
            Return CInt(Convert.ToString(GetOptionValue(Opts.range_Y_offset.ToString())))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.range_Y_offset.ToString(), Value)
        End Set
    End Property

    Public Property RangeVerticalAlign() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.range_vert_align.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.range_vert_align.ToString(), Value)
        End Set
    End Property

    Public Property RangeBackgroundColor() As Color
        Get
            Return ColorUtils.DeserializeColor(Convert.ToString(GetOptionValue(Opts.range_bgcolor.ToString())))
        End Get
        Set(ByVal Value As Color)
            Dim s As String = ColorUtils.SerializeColor(Value)
            SetOption(Opts.range_bgcolor.ToString(), s)
        End Set
    End Property

    Public Property RangeForegroundColor() As Color
        Get
            Return ColorUtils.DeserializeColor(Convert.ToString(GetOptionValue(Opts.range_fgcolor.ToString())))
        End Get
        Set(ByVal Value As Color)
            Dim s As String = ColorUtils.SerializeColor(Value)
            SetOption(Opts.range_fgcolor.ToString().ToString(), s)
        End Set
    End Property

    ''' <summary>
    ''' The image band has only three options: enable, vertical offset and background colour. It has
    ''' no font settings because it shows no text of its own.
    ''' </summary>
    Public Property ImageEnable() As Boolean
        Get
            Return CBool(Convert.ToString(GetOptionValue(Opts.image_enable.ToString())))
        End Get
        Set(ByVal Value As Boolean)
            SetOption(Opts.image_enable.ToString(), Value)
        End Set
    End Property

    Public Property ImageYOffset() As Integer
        Get
            Return CInt(Convert.ToString(GetOptionValue(Opts.image_Y_offset.ToString())))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.image_Y_offset.ToString(), Value)
        End Set
    End Property

    Public Property ImageBackgroundColor() As Color
        Get
            Return ColorUtils.DeserializeColor(Convert.ToString(GetOptionValue(Opts.image_bgcolor.ToString())))
        End Get
        Set(ByVal Value As Color)
            Dim s As String = ColorUtils.SerializeColor(Value)
            SetOption(Opts.image_bgcolor.ToString(), s)
        End Set
    End Property

    ''' <summary>
    ''' The city band is the last band. Its height runs from its own offset down to the bottom of
    ''' the inner area instead of stopping at another band's offset.
    ''' </summary>
    Public Property CityFontFamily() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.city_font_family.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.city_font_family.ToString(), Value)
        End Set
    End Property

    Public Property CityFontSize() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.city_font_size.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.city_font_size.ToString(), Value)
        End Set
    End Property

    Public Property CityFontWeight() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.city_font_weight.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.city_font_weight.ToString(), Value)
        End Set
    End Property

    Public Property CityFontStyle() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.city_font_style.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.city_font_style.ToString(), Value)
        End Set
    End Property

    Public Property CityTextAlign() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.city_text_align.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.city_text_align.ToString(), Value)
        End Set
    End Property

    Public Property CityEnable() As Boolean
        Get
            Return CBool(Convert.ToString(GetOptionValue(Opts.city_enable.ToString())))
        End Get
        Set(ByVal Value As Boolean)
            SetOption(Opts.city_enable.ToString(), Value)
        End Set
    End Property

    Public Property CityYOffset() As Integer
        Get
            Return CInt(Convert.ToString(GetOptionValue(Opts.city_Y_offset.ToString())))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.city_Y_offset.ToString(), Value)
        End Set
    End Property

    Public Property CityVerticalAlign() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.city_vert_align.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.city_vert_align.ToString(), Value)
        End Set
    End Property

    Public Property CityBackgroundColor() As Color
        Get
            Return ColorUtils.DeserializeColor(Convert.ToString(GetOptionValue(Opts.city_bgcolor.ToString())))
        End Get
        Set(ByVal Value As Color)
            Dim s As String = ColorUtils.SerializeColor(Value)
            SetOption(Opts.city_bgcolor.ToString(), s)
        End Set
    End Property

    Public Property CityForegroundColor() As Color
        Get
            Return ColorUtils.DeserializeColor(Convert.ToString(GetOptionValue(Opts.city_fgcolor.ToString())))
        End Get
        Set(ByVal Value As Color)
            Dim s As String = ColorUtils.SerializeColor(Value)
            SetOption(Opts.city_fgcolor.ToString().ToString(), s)
        End Set
    End Property

    ''' <summary>
    ''' An empty file name means the component has no background image. Both GetAdditionalFileList
    ''' and GeneratedHTML test the length of this value to decide between the image and a plain
    ''' colour.
    ''' </summary>
    Public Property BackgroundImageFile() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.background_image.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.background_image.ToString(), Value)
        End Set
    End Property

    ''' <summary>
    ''' This getter applies CInt to the stored object directly, without Convert.ToString first; the
    ''' constructor stores the default as the integer 20500. GetJSComponents divides by this value
    ''' to count refresh cycles.
    ''' </summary>
    Public Property TimerMS() As Integer
        Get
            Return CInt(GetOptionValue(Opts.timer_ms.ToString()))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.timer_ms.ToString(), Value)
        End Set
    End Property

    ''' <summary>
    ''' The prefix of this value controls the path the feed takes. A value starting with "http" is
    ''' fetched from the remote source or, for the demo address, replaced by embedded files. Any
    ''' other value is treated as a local file that is shipped with the page and named by its file
    ''' name only.
    ''' </summary>
    Public Property WeatherFeedFile() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.weather_feed_file.ToString()))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.weather_feed_file.ToString(), Value)
        End Set
    End Property

    ''' <summary>
    ''' Minutes between feed reloads. GetJSComponents converts this value into a number of timer
    ''' cycles, so it only has an effect together with TimerMS.
    ''' </summary>
    Public Property WeatherUpdateMinutes() As Integer
        Get
            Return CInt(GetOptionValue(Opts.weather_update_time.ToString()))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.weather_update_time.ToString(), Value)
        End Set
    End Property


    ''' <summary>
    ''' Registers every option with its default before any property can be read; a getter whose key
    ''' was never added here would have nothing to look up.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Dim opt As WPCOption

        ' The first argument is the Opts member name, the same key the properties pass. In every
        ' call the last two arguments carry the same starting value.
        opt = New WPCOption(Opts.day_font_family.ToString(), "day_FONT_FAMILY", "Helvetica", "Helvetica")
        AddOption(opt)
        opt = New WPCOption(Opts.day_font_size.ToString(), "day_FONT_SIZE", "medium", "medium")
        AddOption(opt)
        opt = New WPCOption(Opts.day_font_weight.ToString(), "day_FONT_WEIGHT", "normal", "normal")
        AddOption(opt)
        opt = New WPCOption(Opts.day_font_style.ToString(), "day_FONT_STYLE", "normal", "normal")
        AddOption(opt)
        opt = New WPCOption(Opts.day_text_align.ToString(), "day_ALIGN", "left", "left")
        AddOption(opt)
        ' Enable defaults are the text "True" so that the CBool in each Enable getter can parse
        ' them.
        opt = New WPCOption(Opts.day_enable.ToString(), "day_ENABLE", "True", "True")
        AddOption(opt)
        ' Offset defaults of "0" place the band at the top. With every offset left at 0, each band
        ' height in GeneratedHTML works out to 0, and the city band takes the whole inner height.
        opt = New WPCOption(Opts.day_Y_offset.ToString(), "day_Y_OFFSET", "0", "0")
        AddOption(opt)
        opt = New WPCOption(Opts.day_vert_align.ToString(), "day_VERT_ALIGN", "top", "top")
        AddOption(opt)
        opt = New WPCOption(Opts.day_bgcolor.ToString(), "day_BG_COLOR", "#ffffff", "#ffffff")
        AddOption(opt)
        opt = New WPCOption(Opts.day_fgcolor.ToString(), "day_FG_COLOR", "#000000", "#000000")
        AddOption(opt)

        opt = New WPCOption(Opts.temp_font_family.ToString(), "temp_FONT_FAMILY", "Helvetica", "Helvetica")
        AddOption(opt)
        opt = New WPCOption(Opts.temp_font_size.ToString(), "temp_FONT_SIZE", "medium", "medium")
        AddOption(opt)
        opt = New WPCOption(Opts.temp_font_weight.ToString(), "temp_FONT_WEIGHT", "normal", "normal")
        AddOption(opt)
        opt = New WPCOption(Opts.temp_font_style.ToString(), "temp_FONT_STYLE", "normal", "normal")
        AddOption(opt)
        opt = New WPCOption(Opts.temp_text_align.ToString(), "temp_ALIGN", "left", "left")
        AddOption(opt)
        opt = New WPCOption(Opts.temp_enable.ToString(), "temp_ENABLE", "True", "True")
        AddOption(opt)
        opt = New WPCOption(Opts.temp_Y_offset.ToString(), "temp_Y_OFFSET", "0", "0")
        AddOption(opt)
        opt = New WPCOption(Opts.temp_vert_align.ToString(), "temp_VERT_ALIGN", "top", "top")
        AddOption(opt)
        opt = New WPCOption(Opts.temp_bgcolor.ToString(), "temp_BG_COLOR", "#ffffff", "#ffffff")
        AddOption(opt)
        opt = New WPCOption(Opts.temp_fgcolor.ToString(), "temp_FG_COLOR", "#000000", "#000000")
        AddOption(opt)

        opt = New WPCOption(Opts.range_font_family.ToString(), "range_FONT_FAMILY", "Helvetica", "Helvetica")
        AddOption(opt)
        opt = New WPCOption(Opts.range_font_size.ToString(), "range_FONT_SIZE", "medium", "medium")
        AddOption(opt)
        opt = New WPCOption(Opts.range_font_weight.ToString(), "range_FONT_WEIGHT", "normal", "normal")
        AddOption(opt)
        opt = New WPCOption(Opts.range_font_style.ToString(), "range_FONT_STYLE", "normal", "normal")
        AddOption(opt)
        opt = New WPCOption(Opts.range_text_align.ToString(), "range_ALIGN", "left", "left")
        AddOption(opt)
        opt = New WPCOption(Opts.range_enable.ToString(), "range_ENABLE", "True", "True")
        AddOption(opt)
        opt = New WPCOption(Opts.range_Y_offset.ToString(), "range_Y_OFFSET", "0", "0")
        AddOption(opt)
        opt = New WPCOption(Opts.range_vert_align.ToString(), "range_VERT_ALIGN", "top", "top")
        AddOption(opt)
        opt = New WPCOption(Opts.range_bgcolor.ToString(), "range_BG_COLOR", "#ffffff", "#ffffff")
        AddOption(opt)
        opt = New WPCOption(Opts.range_fgcolor.ToString(), "range_FG_COLOR", "#000000", "#000000")
        AddOption(opt)

        opt = New WPCOption(Opts.city_font_family.ToString(), "city_FONT_FAMILY", "Helvetica", "Helvetica")
        AddOption(opt)
        opt = New WPCOption(Opts.city_font_size.ToString(), "city_FONT_SIZE", "medium", "medium")
        AddOption(opt)
        opt = New WPCOption(Opts.city_font_weight.ToString(), "city_FONT_WEIGHT", "normal", "normal")
        AddOption(opt)
        opt = New WPCOption(Opts.city_font_style.ToString(), "city_FONT_STYLE", "normal", "normal")
        AddOption(opt)
        opt = New WPCOption(Opts.city_text_align.ToString(), "city_ALIGN", "left", "left")
        AddOption(opt)
        opt = New WPCOption(Opts.city_enable.ToString(), "city_ENABLE", "True", "True")
        AddOption(opt)
        opt = New WPCOption(Opts.city_Y_offset.ToString(), "city_Y_OFFSET", "0", "0")
        AddOption(opt)
        opt = New WPCOption(Opts.city_vert_align.ToString(), "city_VERT_ALIGN", "top", "top")
        AddOption(opt)
        opt = New WPCOption(Opts.city_bgcolor.ToString(), "city_BG_COLOR", "#ffffff", "#ffffff")
        AddOption(opt)
        opt = New WPCOption(Opts.city_fgcolor.ToString(), "city_FG_COLOR", "#000000", "#000000")
        AddOption(opt)

        opt = New WPCOption(Opts.image_Y_offset.ToString(), "image_Y_OFFSET", "0", "0")
        AddOption(opt)
        opt = New WPCOption(Opts.image_enable.ToString(), "image_ENABLE", "True", "True")
        AddOption(opt)
        opt = New WPCOption(Opts.image_bgcolor.ToString(), "image_BG_COLOR", "#ffffff", "#ffffff")
        AddOption(opt)

        ' The background image has an empty default, so by default no image file is shipped and
        ' GeneratedHTML uses the background colour style.
        opt = New WPCOption(Opts.background_image.ToString(), "", "", "")
        AddOption(opt)
        ' The timer default is stored as an integer rather than text, which the TimerMS getter's
        ' direct CInt accepts.
        opt = New WPCOption(Opts.timer_ms.ToString(), "TIMER_MS", 20500, 20500)
        AddOption(opt)
        opt = New WPCOption(Opts.weather_feed_file.ToString(), "WEATHER_FILE", "", "")
        AddOption(opt)
        ' The default of 10 minutes, together with the 20500 ms timer, gives a feed reset count of
        ' 29 in GetJSComponents.
        opt = New WPCOption(Opts.weather_update_time.ToString, "", 10, 10)
        AddOption(opt)
    End Sub


    ''' <summary>
    ''' Collects the extra files that must go out with the page: the optional background image, the
    ''' feed file when it is local, or the embedded demo image and feed when the demo address is
    ''' set. A remote feed that is not the demo adds nothing, because the script fetches it by its
    ''' full URL.
    ''' </summary>
    Public Overrides Function GetAdditionalFileList() As List(Of WebComponentFile)
        Dim files As New List(Of WebComponentFile)
        Dim wcf As WebComponentFile

        ' The background image is flagged as resizable and fit to size; only its full name is
        ' given, and the file itself is not loaded here.
        If BackgroundImageFile.Length <> 0 Then
            wcf = New WebComponentFile
            wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
            wcf.FullName = BackgroundImageFile
            wcf.ResizeToFit = True
            wcf.IsResizeableImage = True
            files.Add(wcf)
        End If

        If WeatherFeedFile.StartsWith("http") Then
            If IsDemoURL() = True Then
                wcf = New WebComponentFile
                wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
                ' The demo image and demo feed are loaded from embedded resources, so the demo
                ' works without any file on disk.
                wcf.FullName = "bkn.jpg"
                wcf.BitmapObject = FileUtils.GetEmbeddedImage("bkn.jpg", "")
                wcf.IsBitmap = True
                files.Add(wcf)

                wcf = New WebComponentFile
                wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
                ' This name must match the path that GetJSComponents writes into $RSS_URL$ for the
                ' demo, so that the script requests exactly the file shipped here.
                wcf.FullName = (("weather_demo.xml"))
                wcf.StringData = FileUtils.GetEmbeddedFile("weather_demo.xml", "")
                wcf.IsBitmap = False
                wcf.IsString = True
                files.Add(wcf)
            End If
        Else
            ' The component file is created even when the feed name is empty, but it is added only
            ' when there is a name, so an empty feed setting ships nothing.
            wcf = New WebComponentFile
            wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
            wcf.FullName = WeatherFeedFile
            If WeatherFeedFile.Length <> 0 Then
                files.Add(wcf)
            End If
        End If

        Return files
    End Function

    'Create an instance of each JavaScript component and set the parameters of each
    'Replace any tokens in JScript code    
    Public Overrides Function GetJSComponents() As List(Of JSComponent)
        ' Builds the script pieces in a fixed list order: the XML request chain, a one-time timer,
        ' the shared counters, and then the feed script with its tokens filled in.
        Dim JScript As String
        Dim JSComps As New List(Of JSComponent)

        Dim jscXMLChain As New JSCXMLRequestChain()
        JSComps.Add(jscXMLChain)
        Dim jsc3 As New JSCTimer()
        ' The handler name and the shared variable names carry the component Name as a suffix, so
        ' several weather components on one page keep separate handlers and counters.
        jsc3.HandlerName = "getFeed_" & Name
        ' The first feed request fires once, 12000 ms after start, no matter what TimerMS is set
        ' to.
        jsc3.TimerMS = 12000
        jsc3.OneTime = True
        JSComps.Add(jsc3)

        Dim jscSharedVar As New JSCSharedVars()
        ' The retry and counter values start as the text "3" and "0"; the embedded script is
        ' expected to read and update them.
        jscSharedVar.AddVar("feedRetries_" & Name, "3")
        jscSharedVar.AddVar("feedCounter_" & Name, "0")
        JSComps.Add(jscSharedVar)

        Dim jsc As New JSCFunctions()
        JScript = FileUtils.GetEmbeddedFile("weather_current2_js.txt", "")

        Dim weatherFeedFullPath As String
        weatherFeedFullPath = WeatherFeedFile

        ' Resolves the feed path the same way GetAdditionalFileList does. A remote non-demo feed
        ' keeps its full URL, the demo address maps to the shipped demo file, and a local file is
        ' reduced to its file name because it is shipped next to the page.
        If WeatherFeedFile.StartsWith("http") Then
            If IsDemoURL() = True Then
                weatherFeedFullPath = "weather_demo.xml"
            End If
        Else
            weatherFeedFullPath = Path.GetFileName(WeatherFeedFile)
        End If

        ' Tokens are replaced with plain String.Replace, so every occurrence in the embedded
        ' script is replaced and tokens that are absent are silently ignored.
        JScript = JScript.Replace("$WPC_NAME$", Name)
        JScript = JScript.Replace("$RSS_URL$", weatherFeedFullPath)

        '60 minutes, divided by the amount of secs
        Dim shortReset As Integer
        Dim feedReset As Integer
        shortReset = 5                              '5 minutes
        ' This gives the reload interval in seconds; for example, 10 minutes gives 600.
        feedReset = 60 * WeatherUpdateMinutes        'N minutes divided by secs of each current cycle

        ' TimerMS / 1000 uses floating division, so 20500 ms gives 20.5 s per cycle. Then 600 /
        ' 20.5 is about 29.27, and assigning that to the Integer rounds it to 29 cycles. A TimerMS
        ' of 0 makes the divisor 0, the quotient infinite, and the conversion to Integer throws an
        ' OverflowException.
        feedReset = feedReset / (TimerMS / 1000)
        JScript = JScript.Replace("$SHORT_RESET$", CStr(shortReset))
        JScript = JScript.Replace("$FEED_RESET$", CStr(feedReset))

        ' The script is appended only after all tokens are replaced, so the JSCFunctions component
        ' receives the finished code.
        jsc.AppendCode(JScript)
        JSComps.Add(jsc)
        Return JSComps
    End Function

    'Generate the HTML, replace any tokens in HTML code
    Public Overrides Function GeneratedHTML() As String
        ' Fills the embedded HTML template token by token. The band tops come from percentage
        ' offsets of the inner height, each band's height is the gap to the next band's top, and
        ' standard and padding substitutions follow the band-specific ones.
        Dim bgImageFilename As String = ""
        Dim bgSyle As String = ""
        Dim HTMLTemplate As String = ""
        HTMLTemplate = FileUtils.GetEmbeddedFile("weather_current1_html.txt", "")

        'Set background settings
        If BackgroundImageFile.Length <> 0 Then
            ' Only the file name goes into the CSS url(), matching the background file that
            ' GetAdditionalFileList ships alongside the page.
            bgImageFilename = Path.GetFileName(BackgroundImageFile)
            bgSyle = "background-image:url(" & bgImageFilename & "); background-repeat:no-repeat;"
        Else
            ' This inserts a $BGCOLOR$ token rather than a colour. It is placed into the template
            ' before HTMLSimpleSubstitution runs, so the token is still present when that step
            ' processes the template.
            bgSyle = "background:$BGCOLOR$;"
        End If


        ' Inner size is the component size minus its margins. For example, a height of 220 with
        ' top and bottom margins of 10 gives 200.
        Dim compHeight As Integer = Height - (mMargin.Top + mMargin.Bottom)
        Dim compWidth As Integer = Width - (mMargin.Left + mMargin.Right)

        Dim topY(3) As Integer
        Dim enable(3) As String
        Dim fontFamily(3) As String
        Dim fontSize(3) As String
        Dim fontWeight(3) As String
        Dim fontStyle(3) As String
        Dim textAlign(3) As String
        Dim vertAlign(3) As String
        Dim yOffset(3) As String
        Dim dayTopY As Integer
        Dim imageTopY As Integer
        Dim tempTopY As Integer
        Dim rangeTopY As Integer
        Dim cityTopY As Integer

        ' Each offset is read as a percentage of the inner height, and the result is rounded when
        ' assigned to an Integer. With a height of 200 and offsets of 0, 20, 50, 70 and 85 for
        ' day, image, temp, range and city, the tops are 0, 40, 100, 140 and 170.
        dayTopY = compHeight * DayYOffset / 100
        imageTopY = compHeight * ImageYOffset / 100
        tempTopY = compHeight * TempYOffset / 100
        rangeTopY = compHeight * RangeYOffset / 100
        cityTopY = compHeight * CityYOffset / 100

        'Replace template values for day
        HTMLTemplate = HTMLTemplate.Replace("$DAY_TOPY$", CStr(dayTopY))
        ' Each height is the next band's top minus this band's top, so heights are non-negative
        ' only when the offsets rise in the order day, image, temp, range, city. With the example
        ' tops, the day band is 40 high.
        HTMLTemplate = HTMLTemplate.Replace("$DAY_HEIGHT$", CStr(imageTopY - dayTopY))
        HTMLTemplate = HTMLTemplate.Replace("$DAY_BG_STYLE$", "background:" & ColorUtils.ColorToHTMLHex(DayBackgroundColor) & ";")

        HTMLTemplate = HTMLTemplate.Replace("$DAY_PADDING_STYLE$", "padding:0px;")

        Dim s As String
        ' The final colour argument is Color.White for the day and city bands but the component's
        ' BackgroundColor for the temperature and range bands.
        s = MakeTextStyle(DayTextAlign, DayVerticalAlign, DayFontFamily, DayFontSize, DayFontWeight, DayFontStyle, Color.White)
        HTMLTemplate = HTMLTemplate.Replace("$DAY_TEXT_STYLE$", s)

        'Replace template values for image
        HTMLTemplate = HTMLTemplate.Replace("$IMAGE_TOPY$", CStr(imageTopY))
        ' Continuing the example, the image band spans 100 minus 40, which is 60.
        HTMLTemplate = HTMLTemplate.Replace("$IMAGE_HEIGHT$", CStr(tempTopY - imageTopY))
        HTMLTemplate = HTMLTemplate.Replace("$IMAGE_BGCOLOR$", ColorUtils.ColorToHTMLHex(ImageBackgroundColor))

        'Replace template values for temperature
        HTMLTemplate = HTMLTemplate.Replace("$TEMP_TOPY$", CStr(tempTopY))
        ' The temperature band height runs to the range top, 140 minus 100, which is 40 in the
        ' example.
        HTMLTemplate = HTMLTemplate.Replace("$TEMP_HEIGHT$", CStr(rangeTopY - tempTopY))
        HTMLTemplate = HTMLTemplate.Replace("$TEMP_BG_STYLE$", "background:" & ColorUtils.ColorToHTMLHex(TempBackgroundColor) & ";")
        HTMLTemplate = HTMLTemplate.Replace("$TEMP_PADDING_STYLE$", "padding:0px;")
        s = MakeTextStyle(TempTextAlign, TempVerticalAlign, TempFontFamily, TempFontSize, TempFontWeight, TempFontStyle, BackgroundColor)
        HTMLTemplate = HTMLTemplate.Replace("$TEMP_TEXT_STYLE$", s)

        'Replace template values for range
        HTMLTemplate = HTMLTemplate.Replace("$RANGE_TOPY$", CStr(rangeTopY))
        ' The range band height runs to the city top, 170 minus 140, which is 30 in the example.
        HTMLTemplate = HTMLTemplate.Replace("$RANGE_HEIGHT$", CStr(cityTopY - rangeTopY))
        ' This style names splitter.jpg, and the name is written into the template as is; this
        ' method does not ship the file.
        HTMLTemplate = HTMLTemplate.Replace("$RANGE_BG_STYLE$", "background-image:url(splitter.jpg); " & " background-repeat:no-repeat; " & " background:" & ColorUtils.ColorToHTMLHex(RangeBackgroundColor) & ";")
        HTMLTemplate = HTMLTemplate.Replace("$RANGE_PADDING_STYLE$", "padding:0px;")
        s = MakeTextStyle(RangeTextAlign, RangeVerticalAlign, RangeFontFamily, RangeFontSize, RangeFontWeight, RangeFontStyle, BackgroundColor)
        HTMLTemplate = HTMLTemplate.Replace("$RANGE_TEXT_STYLE$", s)

        'Replace template values for city
        HTMLTemplate = HTMLTemplate.Replace("$CITY_TOPY$", CStr(cityTopY))
        ' The city band fills the rest of the inner height, 200 minus 170, which is 30 in the
        ' example, so the five heights together add up to compHeight.
        HTMLTemplate = HTMLTemplate.Replace("$CITY_HEIGHT$", CStr(compHeight - cityTopY))
        HTMLTemplate = HTMLTemplate.Replace("$CITY_BG_STYLE$", "background:" & ColorUtils.ColorToHTMLHex(CityBackgroundColor) & ";")
        HTMLTemplate = HTMLTemplate.Replace("$CITY_PADDING_STYLE$", "padding:0px;")
        s = MakeTextStyle(CityTextAlign, CityVerticalAlign, CityFontFamily, CityFontSize, CityFontWeight, CityFontStyle, Color.White)
        HTMLTemplate = HTMLTemplate.Replace("$CITY_TEXT_STYLE$", s)

        ' Every band gets the same text width, the inner width after the left and right margins.
        HTMLTemplate = HTMLTemplate.Replace("$TEXT_WIDTH$", CStr(compWidth))

        'Replace template values for background
        HTMLTemplate = HTMLTemplate.Replace("$BACKGROUND_STYLE$", bgSyle)

        'Do standard substitutions
        HTMLTemplate = HTMLSimpleSubstitution(HTMLTemplate)

        'Member vars
        HTMLTemplate = HTMLTemplate.Replace("$WPC_NAME$", mName)

        'Setup master padding (from API) if given.  This overrides the invidual padding sides
        Dim padding As String
        ' An All value other than -1 gives one uniform padding. At -1, each of the four sides is
        ' written out separately from its own value.
        padding = ""
        If mPadding.All <> -1 Then
            padding = "padding:" & mPadding.All & "px;"
        Else
            padding = "padding-top:" & mPadding.Top & "px; padding-left:" & mPadding.Left & "px; padding-bottom:" & mPadding.Bottom & "px; padding-right:" & mPadding.Right & "px;"
        End If
        HTMLTemplate = HTMLTemplate.Replace("$PADDING_STYLE$", padding)

        ' $IMAGE_FILE$ is replaced with an empty string, so the template never carries an image
        ' file name from this method.
        HTMLTemplate = HTMLTemplate.Replace("$IMAGE_FILE$", "")

        Return HTMLTemplate
    End Function

    ''' <summary>
    ''' Checks for the demo address with String.Compare, ignoring case. The check is an exact
    ''' whole-string match, so any extra path or trailing slash after the address makes it return
    ''' False.
    ''' </summary>
    Private Function IsDemoURL() As Boolean
        'if start with http, check for internaldemo
        If String.Compare(WeatherFeedFile, "http://internaldemo", True) = 0 Then
            Return True
        End If


        Return False
    End Function

End Class
