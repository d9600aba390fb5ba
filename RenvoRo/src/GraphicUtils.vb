''' <summary>
''' An empty class with no members.
''' </summary>
Public Class GraphicUtils

End Class
