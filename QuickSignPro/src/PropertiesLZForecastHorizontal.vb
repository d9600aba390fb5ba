' Wraps a horizontal forecast object for display in a property grid, passing background color,
' update minutes and feed address straight through to it. Colors read at construction serve as
' defaults, and the ShouldSerialize functions compare the current colors against them to decide
' whether the grid treats a color as changed.
Imports System.ComponentModel

Public Class PropertiesLZForecastHorizontal
    Private mLZ As EvlaLia.LZForecastHorizontal
    Private mDefaultBGColor As Color
    Private mDefaultFGColor As Color

    Public Sub New(ByVal lz As EvlaLia.LZForecastHorizontal)
        mLZ = lz
        mDefaultBGColor = lz.BackgroundColor.ToSystemColor
        mDefaultFGColor = lz.ForegroundColor.ToSystemColor
    End Sub

    <Description("Background color."), DisplayName("Background Color"), Category("Background Options")> Public Property BackgroundColor() As Color
        Get
            Return mLZ.BackgroundColor.ToSystemColor
        End Get
        Set(ByVal value As Color)
            ' Writes the grid's Color into the LColor member, while the getter converts back
            ' through ToSystemColor.
            mLZ.BackgroundColor.LColor = value
        End Set
    End Property
    ''' <summary>
    ''' Maps onto the wrapped object's FeedUpdateMinutes, whereas the current-weather wrapper uses
    ''' WeatherUpdateMinutes. No limit is enforced here.
    ''' </summary>
    <Description("Time cycle to udpate the weather feed from server. Should generally not be less than 10 minutes."), DisplayName("Update Minutes"), Category("Weather Feed"), System.ComponentModel.DefaultValueAttribute(60)> Public Property UpdateMinutes() As Integer
        Get
            Return mLZ.FeedUpdateMinutes

        End Get
        Set(ByVal Value As Integer)
            mLZ.FeedUpdateMinutes = Value

        End Set
    End Property
    <Description("Special weather feed URL to to get weather. Use http://internaldemo for demo purposes (weather info is fake)."), DisplayName("Weather Feed URL"), Category("Weather Feed"), DefaultValue("http://internaldemo")> Public Property WeatherFeedURL() As String
        Get
            Return mLZ.WeatherFeedFile
        End Get
        Set(ByVal value As String)
            mLZ.WeatherFeedFile = value
        End Set
    End Property

    Public Function ShouldSerializeBackgroundColor() As Boolean
        Return (mLZ.BackgroundColor.ToSystemColor <> mDefaultBGColor)
    End Function
    Public Function ShouldSerializeForegroundColor() As Boolean
        Return (mLZ.ForegroundColor.ToSystemColor <> mDefaultFGColor)
    End Function
End Class
