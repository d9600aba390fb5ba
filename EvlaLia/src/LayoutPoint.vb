''' <summary>
''' Integer X and Y pair, zero unless passed to the constructor.
''' </summary>
Public Class LayoutPoint
    Public X As Integer = 0
    Public Y As Integer = 0

    Public Sub New()

    End Sub

    Public Sub New(ByVal x As Integer, ByVal y As Integer)
        Me.X = x
        Me.Y = y
    End Sub
End Class
