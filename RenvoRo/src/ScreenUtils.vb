' Reports the primary screen's pixel size as text with the width first, so a 1920 by 1080 screen
' gives "1920 X 1080".
Option Explicit On
Public Class ScreenUtils
    Public Shared Function ScreenResolution() As String
        Dim x As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim y As Integer = Screen.PrimaryScreen.Bounds.Height

        Return CStr(x) + " X " + CStr(y)
    End Function
    Public Shared Function ConvertPoint(ByVal pnt As Point) As Size

    End Function
    Public Shared Function ConvertSize(ByVal sz As Size) As Size
        Dim curSize As Size
        Dim newSize As New Size
        newSize.Width = Screen.PrimaryScreen.Bounds.Width
        Return curSize
    End Function

End Class
