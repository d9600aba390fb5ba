Public Class ConvertUtil
    ''' <summary>ASCII text up to the first NUL byte, or of the whole array when there is none.</summary>
    Public Shared Function ByteArrayToStr(ByVal bytes() As Byte) As String
        Dim n As Integer = Array.IndexOf(bytes, CByte(0))
        If n < 0 Then n = bytes.Length
        Return System.Text.Encoding.ASCII.GetString(bytes, 0, n)
    End Function

    ''' <summary>Hex digits to their value, e.g. {"3"c, "C"c} gives 60.</summary>
    Public Shared Function HexCharArrayToInteger(ByVal chars() As Char) As Integer
        Return Convert.ToInt32(New String(chars), 16)
    End Function
End Class
