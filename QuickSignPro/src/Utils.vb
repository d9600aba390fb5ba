''' <summary>
''' Shared helpers: IsSupportedImage compares a file's extension with .jpg, .png and .gif
''' case-sensitively, so "photo.JPG" gives False, and the browser methods return a fixed 1018 by 762
''' simulation size.
''' </summary>
Public Class Utils

    Public Shared Function IsSupportedImage(ByVal filename As String) As Boolean
        Dim filext As String = IO.Path.GetExtension(filename)
        Dim clist As String() = New String() {".jpg", ".png", ".gif"}
        For Each ext As String In clist
            If ext = filext Then Return True
        Next
        Return False
    End Function

    'Simulation resolution
    Public Shared Function MP500BrowserWidth() As Integer
        Return 1018
    End Function

    Public Shared Function MP500BrowserHeight() As Integer
        Return 762
    End Function
End Class
