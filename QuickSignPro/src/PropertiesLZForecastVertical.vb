' Presents a vertical weather-forecast zone object to a property grid, with each property getter
' reading the wrapped zone and each setter writing straight back to it, so edits take effect at
' once. The constructor records the zone's starting background and foreground colors. The
' ShouldSerialize functions compare the current colors with those recorded ones, because the color
' properties carry no DefaultValue attribute.
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Drawing
Public Class PropertiesLZForecastVertical

    Dim mLZ As EvlaLia.LZForecastVertical
    Dim mDefaultBGColor As Color
    Dim mDefaultFGColor As Color

    ''' <summary>
    ''' The colors captured here become the reference values, so a color counts as changed only
    ''' relative to its value when this wrapper was built; lz must not be Nothing, since its colors
    ''' are read immediately.
    ''' </summary>
    Public Sub New(ByVal lz As EvlaLia.LZForecastVertical)
        mLZ = lz
        mDefaultBGColor = lz.BackgroundColor.ToSystemColor
        mDefaultFGColor = lz.ForegroundColor.ToSystemColor
    End Sub

    <CategoryAttribute("Background Options"), _
    DisplayName("Background Color"), _
    Description("Background color.")> _
    Public Property BackgroundColor() As System.Drawing.Color
        Get
            Return mLZ.BackgroundColor.ToSystemColor()
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Sets LColor on the zone's existing color object rather than replacing it; the getter
            ' converts it back with ToSystemColor on each read.
            mLZ.BackgroundColor.LColor = value
        End Set
    End Property

    <CategoryAttribute("Weather Feed"), _
      System.ComponentModel.DefaultValue(60), _
      DisplayName("Update Minutes"), _
      Description("Time cycle to udpate the weather feed from server. Should generally not be less than 10 minutes.")> _
  Public Property UpdateMinutes() As Integer
        Get
            Return mLZ.FeedUpdateMinutes
        End Get
        Set(ByVal value As Integer)
            ' Passed through unchanged; this wrapper applies no range check of its own.
            mLZ.FeedUpdateMinutes = value
        End Set
    End Property

    <CategoryAttribute("Weather Feed"), _
      System.ComponentModel.DisplayName("Weather Feed URL"), _
      DefaultValue("http://internaldemo"), _
     System.ComponentModel.Description("Special weather feed URL to to get weather. Use http://internaldemo for demo purposes (weather info is fake).")> _
    Public Property WeatherFeedURL() As String
        Get
            Return mLZ.WeatherFeedFile
        End Get
        Set(ByVal value As String)
            mLZ.WeatherFeedFile = value
        End Set
    End Property

    Public Function ShouldSerializeBackgroundColor() As Boolean
        Return mLZ.BackgroundColor.ToSystemColor <> mDefaultBGColor
    End Function
    Public Function ShouldSerializeForegroundColor() As Boolean
        Return mLZ.ForegroundColor.ToSystemColor <> mDefaultFGColor
    End Function

End Class
