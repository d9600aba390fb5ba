' Holds one menu column's settings: text properties for the top list row, separate ones for the
' rows below it, and the column's share of the list width. LZMenuBoard keeps four of these, and
' AdjustCoordinates converts both text property sets of each one.
Partial Public Class LZMenuBoard

    Class ColumnTextProperties
        Sub New()

        End Sub

        Public Row1TextProperties As LayoutTextProperties = _
                  New LayoutTextProperties("sans-serif", _
                                           20, _
                                           "normal", _
                                           "normal", _
                                           LayoutTextProperties.HorizontalAlignments.center, _
                                           LayoutTextProperties.VerticalAlignments.middle)

        Public OtherRowsTextProperties As LayoutTextProperties = _
                  New LayoutTextProperties("sans-serif", _
                                           20, _
                                           "normal", _
                                           "normal", _
                                           LayoutTextProperties.HorizontalAlignments.center, _
                                           LayoutTextProperties.VerticalAlignments.middle)

        ''' <summary>
        ''' Percent of the list width. In the preview only the last top-row cell is stretched or
        ''' clipped to the list's right edge, so a zero share leaves other cells with no width.
        ''' </summary>
        Public WidthPercent As Integer = 0
    End Class

End Class
