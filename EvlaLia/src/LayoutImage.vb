''' <summary>
''' Holds the file name of an image, empty unless given to the constructor.
''' </summary>
Public Class LayoutImage
    Public FileName As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal file_name As String)
        FileName = file_name
    End Sub
End Class
