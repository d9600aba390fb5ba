' Models a table as two grids, one of per-cell formatting and one of cell text, each a list of
' rows that each hold a list of columns. The row and column counts live in public fields. The
' Friend NumOfRows and NumOfCols setters clamp a new count, then add default cells or empty
' strings or trim from the end, and only then record it. Copy constructors walk every row and
' cell, so a copy shares no row lists with its source. Getters throw on indices past the end while
' setters skip them, and the text grid round-trips through ObjectSerializer.
Imports System.Drawing
Imports System.Collections.Generic

''' <summary>
''' Formatting of one table cell, with one UseDefault flag for each formatting field. Its defaults
''' match LayoutTextProperties (sans-serif, 20, normal, left, middle) plus white text on black.
''' </summary>
Public Class LayoutTableCell
    Public UseDefaultFontFamily As Boolean = True
    Public UseDefaultFontStyle As Boolean = True
    Public UseDefaultFontWeight As Boolean = True
    Public UseDefaultFontSize As Boolean = True
    Public UseDefaultAlignHoriz As Boolean = True
    Public UseDefaultAlignVert As Boolean = True
    Public UseDefaultTextPadding As Boolean = True
    Public UseDefaultBackgroundColor As Boolean = True
    Public UseDefaultForegroundColor As Boolean = True

    Public FontFamily As String = "sans-serif"
    Public FontSize As Integer = 20
    Public FontWeight As String = "normal"
    Public FontStyle As String = "normal"

    Public AlignHoriz As LayoutTextProperties.HorizontalAlignments = LayoutTextProperties.HorizontalAlignments.left
    Public AlignVert As LayoutTextProperties.VerticalAlignments = LayoutTextProperties.VerticalAlignments.middle

    Public TextPadding As New LayoutPadding(0, 0, 0, 0)
    Public BackgroundColor As New LayoutColor(System.Drawing.Color.Black)
    Public ForegroundColor As New LayoutColor(System.Drawing.Color.White)


    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies every flag and value. Padding and both colors are built as new objects from the
    ''' source's, so the copy does not hold the source's instances.
    ''' </summary>
    Public Sub New(ByVal tableCell As LayoutTableCell)
        UseDefaultFontFamily = tableCell.UseDefaultFontFamily
        UseDefaultFontStyle = tableCell.UseDefaultFontStyle
        UseDefaultFontWeight = tableCell.UseDefaultFontWeight
        UseDefaultFontSize = tableCell.UseDefaultFontSize
        UseDefaultAlignHoriz = tableCell.UseDefaultAlignHoriz
        UseDefaultTextPadding = tableCell.UseDefaultTextPadding
        UseDefaultBackgroundColor = tableCell.UseDefaultBackgroundColor
        UseDefaultForegroundColor = tableCell.UseDefaultForegroundColor
        UseDefaultAlignVert = tableCell.UseDefaultAlignVert

        FontFamily = tableCell.FontFamily
        FontSize = tableCell.FontSize
        FontWeight = tableCell.FontWeight
        FontStyle = tableCell.FontStyle
        AlignHoriz = tableCell.AlignHoriz
        AlignVert = tableCell.AlignVert

        TextPadding = New LayoutPadding(tableCell.TextPadding)
        BackgroundColor = New LayoutColor(tableCell.BackgroundColor)
        ForegroundColor = New LayoutColor(tableCell.ForegroundColor)

    End Sub

    ''' <summary>
    ''' Only turns every UseDefault flag on; the stored font, alignment, padding and color values
    ''' stay as they were.
    ''' </summary>
    Public Sub SetAsDefaultCell()
        UseDefaultFontFamily = True
        UseDefaultFontStyle = True
        UseDefaultFontWeight = True
        UseDefaultFontSize = True
        UseDefaultAlignHoriz = True
        UseDefaultAlignVert = True
        UseDefaultTextPadding = True
        UseDefaultBackgroundColor = True
        UseDefaultForegroundColor = True

    End Sub

End Class

''' <summary>
''' One row of cell formatting, indexed by zero-based column.
''' </summary>
Public Class LayoutTableCellPropertiesRow

    Public ColumnCellProperties As New List(Of LayoutTableCell)

    Public Sub New()
    End Sub

    Public Sub New(ByVal cellPropsRow As LayoutTableCellPropertiesRow)

        Dim cellProps As LayoutTableCell

        For Each cellProps In cellPropsRow.ColumnCellProperties
            ' A new cell per source cell keeps column order and leaves the source row's cells
            ' unshared.
            Dim tbc As New LayoutTableCell(cellProps)

            ColumnCellProperties.Add(tbc)
        Next
    End Sub

End Class

''' <summary>
''' Formatting grid capped at MAXROWS by MAXCOLS. The resize and bounds code reads _rowcount and
''' _colcount as well as the list sizes, so the counts must stay equal to the list dimensions.
''' </summary>
Public Class LayoutTableCellProperties

    Public Const MAXROWS As Integer = 100
    Public Const MAXCOLS As Integer = 20

    ''' <summary>
    ''' Assigning these fields directly does not resize CellProperties; the NumOfRows and NumOfCols
    ''' setters change count and lists together.
    ''' </summary>
    Public _colcount As Integer = 0
    Public _rowcount As Integer = 0

    Public CellProperties As New List(Of LayoutTableCellPropertiesRow)

    Public Sub New()
    End Sub

    Public Sub New(ByVal cellProps As LayoutTableCellProperties)

        Dim row As LayoutTableCellPropertiesRow
        Dim rc As LayoutTableCellPropertiesRow

        ' Counts are taken as stored and each row is deep-copied, so the copy is consistent only
        ' if the source's counts matched its lists.
        _colcount = cellProps._colcount
        _rowcount = cellProps._rowcount

        For Each row In cellProps.CellProperties

            rc = New LayoutTableCellPropertiesRow(row)
            CellProperties.Add(rc)
        Next

    End Sub

    ''' <summary>
    ''' Appends rowcount rows of new default cells, each _colcount wide, so _colcount must already
    ''' hold the final column count.
    ''' </summary>
    Private Sub AddRows(ByVal rowcount As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim ltc As LayoutTableCell
        Dim row As LayoutTableCellPropertiesRow

        For i = 0 To rowcount - 1
            row = New LayoutTableCellPropertiesRow

            For j = 0 To _colcount - 1
                ltc = New LayoutTableCell
                row.ColumnCellProperties.Add(ltc)
            Next

            CellProperties.Add(row)
        Next
    End Sub

    <System.Xml.Serialization.XmlIgnore()> _
    Friend Property NumOfRows() As Integer
        Get
            Return _rowcount
        End Get

        Set(ByVal value As Integer)
            ' Clamps to 0..MAXROWS before anything else, so 150 becomes 100 and -3 becomes 0
            ' rather than raising an error.
            If value > MAXROWS Then
                value = MAXROWS
            End If

            If value < 0 Then
                value = 0
            End If

            If _rowcount = value Then Exit Property

            ' Growing appends default rows, and shrinking drops rows from the end. For example,
            ' going from 5 to 3 removes 2 rows starting at Count-2, which is index 3 when the list
            ' matches _rowcount.
            If value > _rowcount Then
                AddRows(value - _rowcount)
            Else
                Dim elements_to_remove As Integer = _rowcount - value
                CellProperties.RemoveRange(CellProperties.Count - elements_to_remove, elements_to_remove)
            End If

            _rowcount = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Friend Property NumOfCols() As Integer
        Get
            Return _colcount
        End Get

        Set(ByVal value As Integer)
            If value > MAXCOLS Then
                value = MAXCOLS
            End If

            If value < 0 Then
                value = 0
            End If

            ' With no rows there is nothing to widen, so only the count is stored; AddRows later
            ' uses it as the width of each new row.
            If _rowcount = 0 Then
                _colcount = value
                Exit Property
            End If

            If _colcount = value Then Exit Property

            If value > _colcount Then
                ' Each existing row gets the same number of new default cells appended at its end.
                Dim number_cols_to_add As Integer = value - _colcount
                Dim row As LayoutTableCellPropertiesRow
                For Each row In CellProperties
                    Dim i As Integer
                    For i = 0 To number_cols_to_add - 1
                        Dim ltc As New LayoutTableCell
                        row.ColumnCellProperties.Add(ltc)
                    Next
                Next
            Else
                'remove columns
                Dim elements_to_remove As Integer = _colcount - value
                ' This works out to the new count, so going from 6 to 4 removes 2 cells from index
                ' 4 in every row, dropping the trailing columns.
                Dim range_start As Integer = _colcount - elements_to_remove
                Dim row As LayoutTableCellPropertiesRow

                For Each row In CellProperties
                    row.ColumnCellProperties.RemoveRange(range_start, elements_to_remove)
                Next
            End If

            _colcount = value

        End Set
    End Property

    ''' <summary>
    ''' Checks only upper bounds; a negative index reaches the List indexer, which throws
    ''' ArgumentOutOfRangeException. The stored cell itself is returned, so changing it changes the
    ''' table.
    ''' </summary>
    Public Function GetTableCellProperties(ByVal zeroBasedRow As Integer, ByVal zeroBasedCol As Integer) As LayoutTableCell

        If zeroBasedRow < CellProperties.Count AndAlso zeroBasedCol < CellProperties(zeroBasedRow).ColumnCellProperties.Count Then
            Return CellProperties(zeroBasedRow).ColumnCellProperties(zeroBasedCol)
        Else
            Throw New ApplicationException("illegal index for LayoutTableDef.GetTableCellProperties")
        End If

    End Function

    Public Sub SetCellProperties(ByVal zeroBasedRow As Integer, ByVal zeroBasedCol As Integer, ByVal lcp As LayoutTableCell)

        ' Out-of-range indices are ignored without error, unlike GetTableCellProperties, and lcp
        ' is stored as given rather than copied.
        If zeroBasedRow < CellProperties.Count AndAlso zeroBasedCol < CellProperties(zeroBasedRow).ColumnCellProperties.Count Then
            CellProperties(zeroBasedRow).ColumnCellProperties(zeroBasedCol) = lcp
        End If

    End Sub

    'Sets the cell properties on all the cells on the specified column
    Public Sub SetCellPropertiesOnColumn(ByVal zeroBasedCol As Integer, ByVal lcp As LayoutTableCell)
        Dim row As LayoutTableCellPropertiesRow

        ' The same lcp instance goes into every row of the column, so editing one of those cells
        ' later changes them all; a column at or past _colcount changes nothing.
        For Each row In CellProperties
            If zeroBasedCol < _colcount Then
                row.ColumnCellProperties(zeroBasedCol) = lcp
            End If
        Next

    End Sub

    'Sets the cell properties on all the cells on the specified row
    Public Sub SetCellPropertiesOnRow(ByVal zeroBasedRow As Integer, ByVal lcp As LayoutTableCell)

        ' Checks against _rowcount rather than the list length, then puts the one lcp instance
        ' into every column of that row.
        If zeroBasedRow < _rowcount Then
            With CellProperties(zeroBasedRow)
                Dim i As Integer

                For i = 0 To .ColumnCellProperties.Count - 1
                    .ColumnCellProperties(i) = lcp
                Next
            End With
        End If
    End Sub
End Class


''' <summary>
''' Same grid scheme as LayoutTableCellProperties but with one string per cell, and new cells start
''' as empty strings.
''' </summary>
Public Class LayoutTableText

    Public Const MAXROWS As Integer = 100
    Public Const MAXCOLS As Integer = 20

    Public _colcount As Integer = 0
    Public _rowcount As Integer = 0

    Public TextData As New List(Of LayoutTableTextRow)

    Public Sub New()

    End Sub

    Public Sub New(ByVal tableText As LayoutTableText)

        Dim text As LayoutTableTextRow
        Dim rc As LayoutTableTextRow

        _colcount = tableText._colcount
        _rowcount = tableText._rowcount

        For Each text In tableText.TextData

            rc = New LayoutTableTextRow(text)
            TextData.Add(rc)
        Next
    End Sub

    ''' <summary>
    ''' Appends rows of _colcount empty strings, so _colcount must be set first.
    ''' </summary>
    Private Sub AddRows(ByVal rowcount As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim row As LayoutTableTextRow

        For i = 0 To rowcount - 1
            row = New LayoutTableTextRow

            For j = 0 To _colcount - 1
                row.ColumnText.Add("")
            Next

            TextData.Add(row)
        Next
    End Sub


    <System.Xml.Serialization.XmlIgnore()> _
    Friend Property NumOfRows() As Integer
        Get
            Return _rowcount
        End Get

        Set(ByVal value As Integer)
            ' Clamps to 0..MAXROWS before resizing, the same as the formatting grid.
            If value > MAXROWS Then
                value = MAXROWS
            End If

            If value < 0 Then
                value = 0
            End If

            If _rowcount = value Then Exit Property

            If value > _rowcount Then
                AddRows(value - _rowcount)
            Else
                Dim elements_to_remove As Integer = _rowcount - value
                ' Shrinking drops rows from the end; going from 4 to 1 removes 3 rows from index
                ' Count-3.
                TextData.RemoveRange(TextData.Count - elements_to_remove, elements_to_remove)
            End If

            _rowcount = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Friend Property NumOfCols() As Integer
        Get
            Return _colcount
        End Get

        Set(ByVal value As Integer)
            If value > MAXCOLS Then
                value = MAXCOLS
            End If

            If value < 0 Then
                value = 0
            End If

            ' Unlike the formatting grid, there is no shortcut for zero rows; with an empty
            ' TextData the loops below do nothing and only the count changes.
            If _colcount = value Then Exit Property

            If value > _colcount Then
                Dim number_cols_to_add As Integer = value - _colcount
                Dim row As LayoutTableTextRow
                For Each row In TextData
                    Dim i As Integer
                    For i = 0 To number_cols_to_add - 1
                        row.ColumnText.Add("")
                    Next
                Next
            Else
                'remove columns
                Dim elements_to_remove As Integer = _colcount - value
                ' This equals the new count, so going from 5 to 2 removes 3 strings from index 2
                ' in every row.
                Dim range_start As Integer = _colcount - elements_to_remove
                If range_start < 0 Then
                    range_start = 0
                End If

                Dim row As LayoutTableTextRow

                For Each row In TextData
                    row.ColumnText.RemoveRange(range_start, elements_to_remove)
                Next
            End If

            _colcount = value

        End Set
    End Property


    Public Function GetTableText(ByVal zeroBasedRow As Integer, ByVal zeroBasedCol As Integer) As String

        ' Throws ApplicationException for a row or column past the end, while negative indices
        ' reach the List indexer instead.
        If zeroBasedRow < TextData.Count AndAlso zeroBasedCol < TextData(zeroBasedRow).ColumnText.Count Then
            Return TextData(zeroBasedRow).ColumnText(zeroBasedCol)
        Else
            Throw New ApplicationException("illegal index for TableText.GetTableText")
        End If

    End Function

    Public Sub SetTableText(ByVal zeroBasedRow As Integer, ByVal zeroBasedCol As Integer, ByVal text As String)

        ' Indices past the end are ignored without error.
        If zeroBasedRow < TextData.Count AndAlso zeroBasedCol < TextData(zeroBasedRow).ColumnText.Count Then
            TextData(zeroBasedRow).ColumnText(zeroBasedCol) = text
        End If

    End Sub

    Public Function Serialize() As String
        ' Delegates to ObjectSerializer, passing TableText as the name; DeSerialize below reverses
        ' it and casts the result back to LayoutTableText.
        Return ObjectSerializer.Serialize(Me, "TableText")
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As LayoutTableText
        Return CType(ObjectSerializer.DeSerialize(GetType(LayoutTableText), xmlString), LayoutTableText)
    End Function

End Class

''' <summary>
''' One row of cell text, indexed by zero-based column; the copy constructor copies each string in
''' order.
''' </summary>
Public Class LayoutTableTextRow

    Public ColumnText As New List(Of String)

    Public Sub New()
    End Sub

    Public Sub New(ByVal text As LayoutTableTextRow)

        Dim colText As String

        For Each colText In text.ColumnText
            ColumnText.Add(colText)
        Next
    End Sub
End Class

''' <summary>
''' Column width settings: AutoSize starts True, and Width pairs with a WidthUnit of pixels or
''' percent, pixels by default.
''' </summary>
Public Class LayoutTableColumnWidth
    Enum WidthUnitTypes As Integer
        pixels = 0
        percent = 1
    End Enum

    Public AutoSize As Boolean = True
    Public Width As Integer = 0
    Public WidthUnit As WidthUnitTypes = WidthUnitTypes.pixels

    Public Sub New()
    End Sub

    Public Sub New(ByVal auto_size As Boolean, ByVal col_width As Integer, ByVal width_unit As WidthUnitTypes)
        AutoSize = auto_size
        Width = col_width
        WidthUnit = width_unit
    End Sub


End Class
