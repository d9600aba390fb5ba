' Adapts a current-weather object to a property grid. Each property reads from and writes to the
' wrapped object, and the attributes supply the grid's labels, help text and categories. The
' colors captured at construction act as defaults, so ShouldSerializeBackgroundColor reports a
' change only against the color the object had when the wrapper was built.
Imports System.ComponentModel

Public Class PropertiesLZCurrentWeather
    Private mLZ As EvlaLia.LZCurrentWeather
    Private mDefaultBGColor As Color
    Private mDefaultFGColor As Color

    ''' <summary>
    ''' The defaults come from the object's current colors, so a wrapper built after an edit treats
    ''' the edited color as the default.
    ''' </summary>
    Public Sub New(ByVal lz As EvlaLia.LZCurrentWeather)
        mLZ = lz
        mDefaultBGColor = lz.BackgroundColor.ToSystemColor
        mDefaultFGColor = lz.ForegroundColor.ToSystemColor
    End Sub

    <Description("Background color."), DisplayName("Background Color"), Category("Background Options")> Public Property BackgroundColor() As Color
        Get
            Return mLZ.BackgroundColor.ToSystemColor
        End Get
        Set(ByVal Value As Color)
            mLZ.BackgroundColor.LColor = Value
        End Set
    End Property
    ''' <summary>
    ''' DefaultValue(60) makes the grid show any other value in bold and reset to 60. The value is
    ''' passed through without a range check.
    ''' </summary>
    <Description("Time cycle to udpate the weather feed from server. Should generally not be less than 10 minutes."), DisplayName("Update Minutes"), Category("Weather Feed"), System.ComponentModel.DefaultValueAttribute(60)> Public Property UpdateMinutes() As Integer
        Get
            Return mLZ.WeatherUpdateMinutes
        End Get
        Set(ByVal Value As Integer)
            mLZ.WeatherUpdateMinutes = Value
        End Set
    End Property
    <Description("Special weather feed URL to to get weather. Use http://internaldemo for demo purposes (weather info is fake)."), DisplayName("Weather Feed URL"), Category("Weather Feed"), System.ComponentModel.DefaultValueAttribute("http://internaldemo")> Public Property WeatherFeedURL() As String
        Get
            Return mLZ.WeatherFeedFile

        End Get
        Set(ByVal Value As String)
            mLZ.WeatherFeedFile = Value
        End Set
    End Property
    Public Function ShouldSerializeBackgroundColor() As Boolean
        Return (mLZ.BackgroundColor.ToSystemColor <> mDefaultBGColor)
    End Function
    Public Function ShouldSerializeForegroundColor() As Boolean
        Return (mLZ.ForegroundColor.ToSystemColor <> mDefaultFGColor)
    End Function
End Class
