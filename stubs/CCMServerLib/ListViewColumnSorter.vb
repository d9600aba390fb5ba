' Stands in for CCMServerLib's ListViewColumnSorter: sorts a ListView by one column's text, or with
' CustomFileSizeSort by the size that text such as "1.53 MB" stands for.
Imports System.Globalization

Public Class ListViewColumnSorter
    Implements IComparer
    Public Property SortColumn As Integer = 0
    Public Property Order As SortOrder = SortOrder.None
    Public Property CustomFileSizeSort As Boolean = False

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim a As String = CType(x, ListViewItem).SubItems(SortColumn).Text
        Dim b As String = CType(y, ListViewItem).SubItems(SortColumn).Text
        Dim result As Integer
        If CustomFileSizeSort Then
            result = SizeOf(a).CompareTo(SizeOf(b))
        Else
            result = String.Compare(a, b, StringComparison.CurrentCultureIgnoreCase)
        End If
        If Order = SortOrder.Descending Then Return -result
        If Order = SortOrder.None Then Return 0
        Return result
    End Function

    ' "999 bytes", "1.53 KB", "12.3 MB", "123 GB", "1.00 TB" (decimal units) as a number of bytes.
    Private Shared Function SizeOf(ByVal text As String) As Double
        Dim parts As String() = text.Split(" "c)
        Dim number As Double
        Double.TryParse(parts(0), NumberStyles.Float, CultureInfo.InvariantCulture, number)
        Return number * 1000 ^ Math.Max(0, Array.IndexOf({"bytes", "KB", "MB", "GB", "TB"}, parts(parts.Length - 1)))
    End Function
End Class
