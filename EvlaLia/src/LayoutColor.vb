Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class LayoutColor

' This is a simple package to include a color value. The problem we are trying to solve is that serialization by XML won't
' do System.Drawing.Color since there is no default constructor. We have to have an easily serialized form of this color
' structure. This is a combination of the couple of other properties that store a color, and the private mLColor value is
' converted conveniently to and from the ColorString field. Unlike the other encapsulated color values, the LColor value
' is not automatically saved in the color string.

<Xml.Serialization.XmlIgnore()> Private mLColor As Color = Color.Black

Public Sub New()

End Sub

Public Sub New(ByVal col As Color)
    mLColor = col
End Sub

Public Sub New(ByVal col As LayoutColor)
    mLColor = col.mLColor
End Sub


''' <summary>
''' This is the XML-serialized form of the colour, and setting it replaces the colour.
''' </summary>
Public Property ColorString() As String
    Get
        Return ColorUtils.SerializeColor(mLColor)
    End Get
    Set(ByVal value As String)
        mLColor = ColorUtils.DeserializeColor(value)
    End Set
End Property

<Xml.Serialization.XmlIgnore()> _
Public Property LColor() As Color
    Get
        Return mLColor
    End Get
    Set(ByVal value As Color)
        mLColor = value
    End Set
End Property


Public Function IsTransparent() As Boolean
    ' System.Drawing.Color equality also compares the known-colour name, so an ARGB value with
    ' alpha 0 is not counted as transparent here.
    If (Me.LColor = System.Drawing.Color.Transparent) Then
        Return True
    Else
        Return False
    End If
End Function

Public Sub SetTransparent()
    Me.LColor = System.Drawing.Color.Transparent
End Sub

Public Function ToHTMLHex() As String
    If Me.IsTransparent Then
        Return "transparent"
    Else
        ' Alpha is dropped. Any non-transparent colour is emitted as opaque #RRGGBB.
        Return System.String.Format("#{0:X2}{1:X2}{2:X2}", Me.LColor.R, Me.LColor.G, Me.LColor.B)
    End If
End Function


Public Function ToSystemColor() As Color
    Return mLColor
End Function

Public Shared Function TransparentColor() As LayoutColor
    Dim lc As LayoutColor = New LayoutColor(Color.Transparent)
    Return lc

End Function
End Class
