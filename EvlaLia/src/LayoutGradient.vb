' Stores a two-color gradient in a form XML serialization can handle, with LayoutColor wrappers
' for its ends, and turns it into a GDI+ LinearGradientBrush for a given rectangle.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class LayoutGradient

    Public Enum LayoutGradientMode
        Horizontal
        Vertical
        ForwardDiagonal
        BackwardDiagonal

    End Enum

    Public StartColor As LayoutColor = New LayoutColor

    Public EndColor As LayoutColor = New LayoutColor

    Public GradientMode As LayoutGradientMode

    Public Shared Function CreateLayoutGradient(ByVal leftColor As Color, ByVal rightColor As Color, ByVal mode As LayoutGradientMode) As LayoutGradient
        Dim gr As LayoutGradient = New LayoutGradient()
        gr.StartColor = New LayoutColor(leftColor)
        gr.EndColor = New LayoutColor(rightColor)
        gr.GradientMode = mode
        Return gr

    End Function


    Public Function ToLinearGradientBrush(ByVal rect As Rectangle) As LinearGradientBrush
        ' The cast relies on matching underlying values: Horizontal 0, Vertical 1, ForwardDiagonal
        ' 2 and BackwardDiagonal 3 follow LinearGradientMode's own order, so reordering this enum
        ' would change the brush direction.
        Dim lm As LinearGradientMode = CType(Me.GradientMode, LinearGradientMode)

        ' returns a LinearGradientBrush for the rectangular coordinates given

        Dim lgb As LinearGradientBrush = New LinearGradientBrush(rect, StartColor.ToSystemColor, EndColor.ToSystemColor, lm)
        Return lgb
    End Function

End Class
