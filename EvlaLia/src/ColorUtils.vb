' Converts between System.Drawing colors and text: hex strings are parsed through ColorConverter,
' "#RRGGBB" strings are written without alpha, a colon-separated form is written and read back,
' and a brightness test picks a readable foreground. SerializeColor and DeserializeColor form a
' round trip because the enum name written first is what Enum.Parse reads to choose the branch.
Option Strict On
Imports System.Drawing

Public Class ColorUtils
    Public Enum ColorFormat
        NamedColor
        ARGBColor
    End Enum
    Public Shared Function HexToColor(ByVal HexVal As String) As Drawing.Color
        Dim cc As New ColorConverter
        Return CType(cc.ConvertFromString(HexVal), Color)
    End Function
  Public Shared Function ColorToHex(ByVal col As Drawing.Color) As String
    ' Alpha is not written, so a half-transparent orange and its opaque twin both give "#FF8000".
    Return String.Format("#{0:X2}{1:X2}{2:X2}", col.R, col.G, col.B)
  End Function
  Public Shared Function ColorToHTMLHex(ByVal col As Drawing.Color) As String
    Return String.Format("#{0:X2}{1:X2}{2:X2}", col.R, col.G, col.B)
  End Function
  Public Shared Function ColorFromHTMLHex(ByVal HexVal As String) As Drawing.Color
    Dim cc As New ColorConverter
    Return CType(cc.ConvertFromString(HexVal), Color)
  End Function
  Public Shared Function GetContrastingColor(ByVal bgcol As Drawing.Color, ByVal Dark As Color, ByVal Light As Color) As Color
    ' The perceived brightness of red, green and blue is tested; a brightness of 128 or
    ' more picks Dark.
    If (CInt(bgcol.R) * 299 + CInt(bgcol.G) * 587 + CInt(bgcol.B) * 114) \ 1000 > 127 Then
      Return Dark
    Else
      Return Light
    End If
  End Function
  'COLOR SERIALIZE CODE
  Public Shared Function SerializeColor(ByVal color As Drawing.Color) As String
    ' Named colors come out as "NamedColor:Red", others as "ARGBColor:255:10:20:30" with alpha
    ' first.
    If color.IsNamedColor Then
      Return String.Format("{0}:{1}", ColorFormat.NamedColor, color.Name)
    Else
      Return String.Format("{0}:{1}:{2}:{3}:{4}", ColorFormat.ARGBColor, color.A, color.R, color.G, color.B)
    End If
  End Function
  Public Shared Function DeserializeColor(ByVal color__1 As String) As Drawing.Color
    ' A parse failure ends in the Catch and returns White. Failures include an empty string at
    ' Chars(0), a bad enum name and a field above 255 for Byte.Parse.
    Try
      ' check for hex value
      If color__1.Chars(0) = "#"c Then
        Dim cc As New ColorConverter
        Return CType(cc.ConvertFromString(color__1), Color)
      End If
      Dim fields As String() = color__1.Split(New Char() {":"c})
      Dim cf As ColorFormat = DirectCast([Enum].Parse(GetType(ColorFormat), fields(0), True), ColorFormat)
      Dim red, green, blue, alpha As Byte
      Select Case cf
        Case ColorFormat.NamedColor
          Return Drawing.Color.FromName(fields(1))
        Case ColorFormat.ARGBColor
          alpha = Byte.Parse(fields(1))
          red = Byte.Parse(fields(2))
          green = Byte.Parse(fields(3))
          blue = Byte.Parse(fields(4))
          Return Drawing.Color.FromArgb(CInt(alpha), CInt(red), CInt(green), CInt(blue))
        Case Else
      End Select
    Catch ex As Exception
      Return Drawing.Color.White
    End Try
  End Function
  'END SERIALIZE CODE
End Class
