' Holds the font family, size, weight and style plus the horizontal and vertical alignment for
' text. It converts the alignments to and from lowercase names and scales the font size through a
' CoordConvert.
Imports System.Drawing

Public Class LayoutTextProperties
    Public FontFamily As String = "sans-serif"
    Public FontSize As Integer = 20
    Public FontWeight As String = "normal"
    Public FontStyle As String = "normal"

    Public AlignHoriz As HorizontalAlignments = HorizontalAlignments.left
    Public AlignVert As VerticalAlignments = VerticalAlignments.middle

    Public Enum HorizontalAlignments As Integer
        left = 0
        center = 1
        right = 2
    End Enum

    Public Enum VerticalAlignments As Integer
        top = 0
        middle = 1
        bottom = 2
    End Enum

    Public Sub New()

    End Sub

    Public Sub New(ByVal FontFamily As String, ByVal FontSize As Integer, ByVal FontWeight As String, _
                        ByVal FontStyle As String, ByVal AlignHoriz As HorizontalAlignments, ByVal AlignVert As VerticalAlignments)
        Me.FontFamily = FontFamily
        Me.FontSize = FontSize
        Me.FontWeight = FontWeight
        Me.FontStyle = FontStyle
        Me.AlignHoriz = AlignHoriz
        Me.AlignVert = AlignVert
    End Sub

    Public Sub New(ByVal ltp As LayoutTextProperties)
        FontFamily = ltp.FontFamily
        FontSize = ltp.FontSize
        FontWeight = ltp.FontWeight
        FontStyle = ltp.FontStyle
        AlignHoriz = ltp.AlignHoriz
        AlignVert = ltp.AlignVert
    End Sub

    ''' <summary>
    ''' Matches case-insensitively. Anything other than center or right, including Nothing, gives
    ''' left: RIGHT gives right and justify gives left.
    ''' </summary>
    Public Shared Function HorizontalAlignmentFromString(ByVal align As String) As HorizontalAlignments
        Dim ha As HorizontalAlignments = HorizontalAlignments.left

        If String.Compare(align, "center", True) = 0 Then
            ha = HorizontalAlignments.center

        ElseIf String.Compare(align, "right", True) = 0 Then
            ha = HorizontalAlignments.right

        End If

        Return ha
    End Function

    ''' <summary>
    ''' Uses the same scheme but falls back to middle, so TOP gives top and baseline gives middle.
    ''' </summary>
    Public Shared Function VerticalAlignmentFromString(ByVal align As String) As VerticalAlignments
        Dim va As VerticalAlignments = VerticalAlignments.middle

        If String.Compare(align, "top", True) = 0 Then
            va = VerticalAlignments.top

        ElseIf String.Compare(align, "bottom", True) = 0 Then
            va = VerticalAlignments.bottom

        End If

        Return va
    End Function

    Public Shared Function HorizontalAlignmentToString(ByVal align As HorizontalAlignments) As String

        Select Case align
            Case HorizontalAlignments.center
                Return "center"
            Case HorizontalAlignments.left
                Return "left"
            Case HorizontalAlignments.right
                Return "right"
            ' Catches integers cast into the enum that match no member, returning left so the
            ' result is still a name HorizontalAlignmentFromString reads back.
            Case Else
                Return "left"
        End Select

    End Function

    Public Shared Function VerticalAlignmentToString(ByVal align As VerticalAlignments) As String

        Select Case align
            Case VerticalAlignments.bottom
                Return "bottom"
            Case VerticalAlignments.middle
                Return "middle"
            Case VerticalAlignments.top
                Return "top"
            ' Values outside the enum fall back to middle, keeping the output readable by
            ' VerticalAlignmentFromString.
            Case Else
                Return "middle"
        End Select

    End Function

    Public Function ConvertCoordinates(ByVal cc As CoordConvert) As LayoutTextProperties

        ' The font size goes through ConvertY, so it scales like a vertical coordinate. Every
        ' other field is copied as is, and this instance is left unchanged.
        ConvertCoordinates = New LayoutTextProperties(Me.FontFamily, cc.ConvertY(Me.FontSize), Me.FontWeight, Me.FontStyle, Me.AlignHoriz, Me.AlignVert)

    End Function
End Class
