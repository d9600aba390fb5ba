' Defines a current-weather panel whose feed file, dwell time, font family and feed update minutes
' sit in the base option store under the Opts names, with defaults set in the constructor. For the
' web page it builds a WPCWeatherCurrent laid out as five stacked bands: day, image, temperature,
' range and city. Each band starts at a fixed percentage of the panel height, and its font size is
' derived from its band height by ComputeFontSize. The form and control outputs only place a
' PictureBox and keep it in mPB, which Activate checks.
Imports System.Windows.Forms

Public Class TPWeatherCurrent
    Inherits TemplatePanel

    Public Enum FeedDisplayOptions
        description_only
        description_plus_feed_title
        description_plus_user_defined_title
    End Enum

    ''' <summary>
    ''' Option keys; each member's ToString name is the key in the store.
    ''' </summary>
    Private Enum Opts
        weather_feed_file
        timer_ms
        font_family
        feed_update_minutes
        feed_type
    End Enum

    Public Property WeatherFeedFile() As String
        Get
            Dim fn As String = GetOption(Opts.weather_feed_file.ToString)
            Return fn
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.weather_feed_file.ToString, Value)
        End Set
    End Property

    Public Property TimerMS() As Integer
        Get
            Return GetOption(Opts.timer_ms.ToString)
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.timer_ms.ToString, Value)
        End Set
    End Property
    Public Property FontFamily() As String
        Get
            Return Convert.ToString(GetOption(Opts.font_family.ToString))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.font_family.ToString, Value)
        End Set
    End Property
    Public Property FeedUpdateMinutes() As Integer
        Get
            Return GetOption(Opts.feed_update_minutes.ToString)
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.feed_update_minutes.ToString, Value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults: no feed file, a 60000 ms dwell time, sans-serif, and a feed update every 10
    ''' minutes.
    ''' </summary>
    Sub New()
        Dim t As Type = GetType(TPWeatherCurrent)
        mTPanelType = t.AssemblyQualifiedName

        SetOption(Opts.weather_feed_file.ToString, "")
        SetOption(Opts.timer_ms.ToString, "60000")
        SetOption(Opts.font_family.ToString, "sans-serif")
        SetOption(Opts.feed_update_minutes.ToString, "10")
    End Sub
    ''' <summary>
    ''' Holds the PictureBox made by the latest call to AddToForm or AddToControl. Each call
    ''' replaces it, and it stays Nothing until one of them runs.
    ''' </summary>
    Private mPB As PictureBox = Nothing
    Public Overrides Sub AddToForm(ByVal form As System.Windows.Forms.Form, ByVal cc As CoordConvert)
        Dim pt As Point
        pt.X = cc.ConvertLeftX(mXloc, mMargin)
        pt.Y = cc.ConvertTopY(mYloc, mMargin)
        Dim s As Size
        s.Width = cc.ConvertWidth(mWidth, mMargin)
        s.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim pb As New PictureBox
        pb.Location = pt
        pb.Size = s
        pb.Name = ControlSafeName(mName)
        pb.TabIndex = 1
        pb.TabStop = False
        ' On a form the box is always black, while AddToControl uses the panel's BackgroundColor.
        pb.BackColor = Drawing.Color.Black
        mPB = pb
        form.Controls.Add(pb)
    End Sub

    Public Overrides Sub Activate()
        ' Returns at once when no PictureBox has been created yet.
        If IsNothing(mPB) Then Exit Sub

    End Sub
    Public Overrides Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)
        Dim ptL As New Point
        ptL.X = cc.ConvertLeftX(mXloc, mMargin)
        ptL.Y = cc.ConvertTopY(mYloc, mMargin)
        Dim szS As New Size
        szS.Width = cc.ConvertWidth(mWidth, mMargin)
        szS.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim wpc As New WPCWeatherCurrent
        wpc.Name = WebSafeName(mName)
        wpc.Width = szS.Width
        wpc.Height = szS.Height
        wpc.TopY = ptL.Y
        wpc.LeftX = ptL.X
        wpc.TimerMS = Me.TimerMS
        wpc.WeatherFeedFile = Me.WeatherFeedFile
        wpc.BackgroundColor = BackgroundColor
        wpc.ForegroundColor = ForegroundColor

        ' Band start offsets, as percentages of the panel height: day at 0, image at 15,
        ' temperature at 55, range at 75 and city at 85. Each band runs to the next offset, and
        ' the city band runs to 100.
        Dim dayHeightpct As Integer = 0
        Dim imageHeightPct As Integer = 15
        Dim todayHeightpct As Integer = 55
        Dim tomorrowHeightpct As Integer = 75
        Dim rangeHeightPct As Integer = 85
        wpc.DayFontFamily = FontFamily

        ' Each band's font is a percentage of its band height. For a 400-pixel panel, the day band
        ' is 400*15/100 = 60 and its font 60*35/100 = 21. Temperature is 80, giving 48; range is
        ' 40, giving 16; city is 60, giving 15.
        wpc.DayFontSize = ComputeFontSize(szS.Height * imageHeightPct / 100, 35)
        wpc.DayFontWeight = "Bold"
        wpc.DayFontStyle = "normal"
        wpc.DayTextAlign = "center"
        wpc.DayYOffset = dayHeightpct
        wpc.DayEnable = True
        wpc.DayVerticalAlign = "middle"
        ' The day and city bands use the panel background with white text. The image, temperature
        ' and range bands use white backgrounds, with the panel background colour as the text
        ' colour.
        wpc.DayBackgroundColor = Me.BackgroundColor
        wpc.DayForegroundColor = Drawing.Color.White

        wpc.ImageYOffset = imageHeightPct
        wpc.ImageEnable = True
        wpc.ImageBackgroundColor = Drawing.Color.White

        wpc.TempFontFamily = FontFamily
        wpc.TempFontSize = ComputeFontSize(szS.Height * (tomorrowHeightpct - todayHeightpct) / 100, 60)
        wpc.TempFontWeight = "Bold"
        wpc.TempFontStyle = "normal"
        wpc.TempTextAlign = "center"
        wpc.TempYOffset = todayHeightpct
        wpc.TempEnable = True
        wpc.TempVerticalAlign = "middle"
        wpc.TempBackgroundColor = Drawing.Color.White
        wpc.TempForegroundColor = Me.BackgroundColor

        wpc.RangeFontFamily = FontFamily
        wpc.RangeFontSize = ComputeFontSize(szS.Height * (rangeHeightPct - tomorrowHeightpct) / 100, 40)
        wpc.RangeFontWeight = "Bold"
        wpc.RangeFontStyle = "normal"
        wpc.RangeTextAlign = "center"
        wpc.RangeYOffset = tomorrowHeightpct
        wpc.RangeEnable = True
        wpc.RangeVerticalAlign = "middle"
        wpc.RangeBackgroundColor = Drawing.Color.White
        wpc.RangeForegroundColor = Me.BackgroundColor

        wpc.CityFontFamily = FontFamily
        wpc.CityFontSize = ComputeFontSize(szS.Height * (100 - rangeHeightPct) / 100, 25)
        wpc.CityFontWeight = "Bold"
        wpc.CityFontStyle = "normal"
        wpc.CityTextAlign = "center"
        wpc.CityYOffset = rangeHeightPct
        wpc.CityEnable = True
        wpc.CityVerticalAlign = "middle"
        wpc.CityBackgroundColor = BackgroundColor
        wpc.CityForegroundColor = Drawing.Color.White

        ' The web component gets no margin, padding or background image, whatever the panel's own
        ' settings are.
        wpc.Margin = New Padding(0)
        wpc.Padding = New Padding(0)
        wpc.BackgroundImageFile = ""
        wpc.WeatherUpdateMinutes = FeedUpdateMinutes

        wPage.AddComponent(wpc)
    End Sub


    Public Overrides Sub AddToControl(ByVal ctrl As System.Windows.Forms.Control, ByVal cc As CoordConvert)
        Dim pt As Point
        pt.X = cc.ConvertLeftX(mXloc, mMargin)
        pt.Y = cc.ConvertTopY(mYloc, mMargin)
        Dim s As Size
        s.Width = cc.ConvertWidth(mWidth, mMargin)
        s.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim pb As New PictureBox
        pb.Location = pt
        pb.Size = s
        pb.Name = ControlSafeName(mName)
        pb.TabIndex = 1
        pb.TabStop = False
        pb.BackColor = BackgroundColor
        mPB = pb
        ctrl.Controls.Add(pb)
    End Sub

    ''' <summary>
    ''' Returns fontHeightpct percent of totalHeight. The division yields a Double, which is
    ''' narrowed to Integer on assignment, so 60*35/100 is exactly 21 while 50*35/100 = 17.5 becomes
    ''' 18. Callers' Double arguments are likewise rounded on the way in.
    ''' </summary>
    Protected Function ComputeFontSize(ByVal totalHeight As Integer, ByVal fontHeightpct As Integer) As Integer
        Dim rval As Integer = totalHeight * fontHeightpct / 100
        Return rval
    End Function
End Class
