''' <summary>
''' The media playlist loaded into slot H2 (layer 1): Items are file names, written as VIDEO
''' entries of a PlaylistVersion 2.0 playlist that loops.
''' </summary>
Public Class MP400AMediaPL
    Public Items As New List(Of String)
    Protected LayerType As String = "Video"
    Protected EntryType As String = "VIDEO"

    ''' <summary>
    ''' Two files give "[CONTROL]", "PlaylistVersion=2.0", "LayerType=Video", "[LIST]",
    ''' "ENTRY1 = VIDEO, a.mpg", "ENTRY2 = VIDEO, b.mpg", "ENTRY3 = LOOP,0".
    ''' </summary>
    Public Function CreateMP400AOutputFile() As String
        Dim sp As String = "[CONTROL]" & vbCrLf & "PlaylistVersion=2.0" & vbCrLf & "LayerType=" & LayerType & vbCrLf & "[LIST]" & vbCrLf
        For i As Integer = 0 To Items.Count - 1
            sp &= "ENTRY" & (i + 1) & " = " & EntryType & ", " & Items(i) & vbCrLf
        Next
        If EntryType = "VIDEO" Then sp &= "ENTRY" & (Items.Count + 1) & " = LOOP,0" & vbCrLf
        Return sp
    End Function
End Class

''' <summary>
''' The browser playlist loaded into slot H3 (layer 0): Items are pages, written as BROWSER entries
''' of a Browser layer playlist.
''' </summary>
Public Class MP400ABrowserPL
    Inherits MP400AMediaPL

    Public Sub New()
        LayerType = "Browser"
        EntryType = "BROWSER"
    End Sub
End Class
