''' <summary>
''' Holds a rectangle as a left-top position plus width and height; the parameterless constructor
''' leaves all four at zero.
''' </summary>
Public Class LayoutArea
    Public X As Integer = 0
    Public Y As Integer = 0
    Public Width As Integer = 0
    Public Height As Integer = 0

    Public Sub New()

    End Sub

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        Me.X = x
        Me.Y = y
        Me.Width = width
        Me.Height = height
    End Sub

End Class
