' Stores padding for four sides as integers, built from one value, four values or another padding,
' and scaled through a CoordConvert into a new object.
Imports System.Xml.Serialization

Public Class LayoutPadding

    Public Top As Integer = 0
    Public Left As Integer = 0
    Public Bottom As Integer = 0
    Public Right As Integer = 0

    Public Sub New()
    End Sub

    Public Sub New(ByVal All As Integer)
        Top = All
        Left = All
        Bottom = All
        Right = All
    End Sub

    Public Sub New(ByVal lc As LayoutPadding)
        Top = lc.Top
        Left = lc.Left
        Bottom = lc.Bottom
        Right = lc.Right
    End Sub

    Public Sub New(ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer)
        Me.Top = top
        Me.Left = left
        Me.Bottom = bottom
        Me.Right = right
    End Sub

    ''' <summary>
    ''' Derived from the four sides and excluded from XML so it is not stored twice. It reads -1
    ''' when any side differs, so 2,2,2,3 gives -1, and a uniform padding of -1 reads the same.
    ''' </summary>
    <XmlIgnore()> _
    Public Property All() As Integer
        Get
            If (Top = Left) AndAlso (Left = Bottom) AndAlso (Bottom = Right) Then
                Return Top
            Else
                Return -1
            End If
        End Get
        Set(ByVal value As Integer)
            Left = value
            Top = value
            Bottom = value
            Right = value
        End Set
    End Property

    Public Function ConvertCoordinates(ByVal cc As CoordConvert) As LayoutPadding

        ' Top and bottom go through ConvertY, left and right through ConvertX, and the original
        ' padding is left unchanged.
        ConvertCoordinates = New LayoutPadding(cc.ConvertY(Top), cc.ConvertX(Left), cc.ConvertY(Bottom), cc.ConvertX(Right))

    End Function
End Class
