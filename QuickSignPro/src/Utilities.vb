Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Text.RegularExpressions

''' <summary>
''' Shared helpers that convert between strings, bytes, hex text, XML and DataSets, check IP and
''' port text, and format byte counts; the class keeps no state between calls.
''' </summary>
Public Class Utilities

    Public Shared Function BinaryDataToString() As String
        Return Nothing
    End Function

    Public Shared Function StringToByteArray(ByVal str As String) As Byte()
        ' ASCII encoding: characters above &H7F become "?".
        Dim enc As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
        ' ASCII uses one byte per character, so the array is as long as the string; a null string
        ' makes GetBytes throw.
        Return enc.GetBytes(str)

    End Function

    Public Shared Function ByteArrayToString(ByVal dBytes() As Byte) As String
        ' Bytes above &H7F decode as "?".
        Dim enc As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
        ' Each byte yields exactly one character, so the string length equals the array length.
        Dim Dstring As String = enc.GetString(dBytes)
        Return Dstring
    End Function

    Public Shared Function ByteArrayToHexString(ByVal byteArray As Byte()) As String
        Dim temp As New System.Text.StringBuilder()

        ' An empty array gives an empty string; a null array throws when Length is read.
        For i As Integer = 0 To byteArray.Length - 1
            ' Each byte becomes two hex digits plus "h ", e.g. {&H0A, &HFF} gives "0Ah FFh " with
            ' a trailing space.
            temp.Append((byteArray(i)).ToString("X2") & "h ")
        Next
        Return temp.ToString()
    End Function

    Public Shared Function ByteArrayToMixedHexAscii(ByVal byteArray As Byte()) As String
        Dim temp As New System.Text.StringBuilder()

        For i As Integer = 0 To byteArray.Length - 1
            ' Bytes below &H14 or above &H7F are written as hex, others as characters, e.g. {&H41,
            ' &H0D} gives "A0Dh ".
            If byteArray(i) < &H14 Or byteArray(i) > &H7F Then
                temp.Append((byteArray(i)).ToString("X2") & "h ")
            Else
                ' Only byte values from &H14 to &H7F reach this branch, and Chr maps those to the
                ' character with the same code.
                temp.Append(Chr(byteArray(i)))
            End If
        Next

        Return temp.ToString()
    End Function

    ''' <summary>
    ''' Instance method, unlike the rest; an empty string returns True.
    ''' </summary>
    Public Function IsAscii(ByVal str As String) As Boolean
        ' A null string throws here rather than returning False.
        Dim arrChar() As Char = str.ToCharArray
        Dim c As Char
        For Each c In arrChar
            ' AscW gives the UTF-16 code unit, so any non-ASCII character fails, including each
            ' half of a surrogate pair.
            If AscW(c) > &H7F Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Shared Function ConvertXMLToDataSet(ByVal xmlData As String) As DataSet
        Try
            Dim xmlSR As StringReader
            Dim xmlDS As DataSet
            Dim xmlTR As XmlTextReader
            ' The new DataSet has no schema, so ReadXml infers the tables and columns from the XML
            ' itself.
            xmlDS = New DataSet()
            ' A null xmlData makes the StringReader constructor throw, which the Catch turns into
            ' Nothing.
            xmlSR = New StringReader(xmlData)
            xmlTR = New XmlTextReader(xmlSR)
            ' No external resources are resolved while reading. Any parse error returns Nothing
            ' rather than throwing.
            xmlTR.XmlResolver = Nothing
            xmlDS.ReadXml(xmlTR)
            xmlTR.Close()
            Return xmlDS
        Catch
            Return Nothing
        End Try
    End Function

    Public Shared Function ConvertDataSetToXML(ByVal xmlDS As DataSet) As String
        Try
            Dim MyStream As New MemoryStream()
            ' Written as UTF-16, so it is decoded with the matching UnicodeEncoding below. Any
            ' failure returns an empty string.
            Dim MyXmlTextWriter As New XmlTextWriter(MyStream, System.Text.Encoding.Unicode)
            xmlDS.WriteXml(MyXmlTextWriter)
            Dim Count As Integer = CInt(MyStream.Length)
            ' The upper bound is Count - 1, so a zero-length stream gives an empty array.
            Dim arr(Count - 1) As [Byte]
            MyStream.Seek(0, SeekOrigin.Begin)
            MyStream.Read(arr, 0, Count)
            Dim utf As New UnicodeEncoding()
            MyXmlTextWriter.Close()
            Dim returnValue As String = utf.GetString(arr).Trim()
            Return returnValue
        Catch
            Return String.Empty
        End Try
    End Function

    Public Shared Function ValidateIPAddress(ByVal str As String) As Boolean
        Dim pattern As String
        pattern = "^(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)$"
        Dim m As Match = Regex.Match(str, pattern)
        If m.Success = False Then
            Return False
        End If
        Return True
    End Function

    'returns true if portstring has a valid number between 1-65535
    Public Shared Function ValidatePort(ByVal portstr As String) As Boolean
        'check if digit
        If Char.IsDigit(portstr) Then
            Dim port As Integer
            ' Only the first character was tested as a digit, so TryParse still rejects text such
            ' as "80x" and values too large for Integer.
            If Not Integer.TryParse(portstr, port) Then Return False
            ' For example, "0" and "65536" return False, and "1" and "65535" return True.
            If port > 65535 Or port < 1 Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

    Public Shared Function App_Path() As String
        ' The result is the application's base folder, so it does not depend on the current
        ' working directory.
        Return System.AppDomain.CurrentDomain.BaseDirectory
    End Function

    Public Shared Function WriteXMLToDataSet(ByVal xmlData As String, ByRef ds As DataSet) As Boolean
        Dim xmlSR As StringReader
        Dim xmlTR As XmlTextReader
        ' Rows are cleared before parsing, so a failed read still leaves ds without rows; the
        ' schema is kept.
        Utilities.ClearTable(ds)
        Try
            xmlSR = New StringReader(xmlData)
            xmlTR = New XmlTextReader(xmlSR)
            xmlTR.XmlResolver = Nothing
            ' The rows are read into ds, which may already hold tables and columns, so the
            ' existing schema takes part in how the XML is read.
            ds.ReadXml(xmlTR)
            xmlTR.Close()
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Shared Sub ClearTable(ByVal table As DataSet)
        Try
            ' Clear removes the rows from every table and keeps the schema. Only DataException is
            ' swallowed, so a null DataSet still throws to the caller, and WriteXMLToDataSet calls
            ' this outside its Try.
            table.Clear()
        Catch ex As DataException
        End Try
    End Sub

    ''' <summary>
    ''' Decimal units with three significant digits, truncated: 1,536,000 gives "1.53 MB",
    ''' 12,345,678 gives "12.3 MB", 123,456,789 gives "123 MB". Below 1000, including zero and
    ''' negatives, it prints bytes.
    ''' </summary>
    Public Shared Function FormatBigNumber(ByVal number As Long) As String
        Dim val As Long = number
        Dim workingStr As String = ""
        Select Case val
            ' The cases are tested from the largest threshold down, so the largest unit whose
            ' threshold is met is used.
            Case Is >= 1000000000000
                ' Each branch divides so that the quotient is the value in that unit times 100;
                ' the Long is then converted implicitly to a string.
                workingStr = val \ 10000000000
                If workingStr.Length = 5 Then
                    workingStr = workingStr.Substring(0, 3)
                ElseIf workingStr.Length = 4 Then
                    workingStr = workingStr.Substring(0, 3)
                    workingStr = workingStr.Insert(2, ".")
                Else
                    workingStr = workingStr.Insert(1, ".")
                End If
                workingStr = workingStr & " TB"

            Case Is >= 1000000000
                workingStr = val \ 10000000
                If workingStr.Length = 5 Then
                    workingStr = workingStr.Substring(0, 3)
                ElseIf workingStr.Length = 4 Then
                    workingStr = workingStr.Substring(0, 3)
                    workingStr = workingStr.Insert(2, ".")
                Else
                    workingStr = workingStr.Insert(1, ".")
                End If
                workingStr = workingStr & " GB"

            Case Is >= 1000000
                ' For 1,536,000 the quotient is 153, which has three digits, so a dot goes after
                ' the first digit. For 12,345,678 the quotient is 1234, which is cut to "123" with
                ' a dot before the last digit. For 123,456,789 the quotient is 12345, which is cut
                ' to "123".
                workingStr = val \ 10000
                If workingStr.Length = 5 Then
                    workingStr = workingStr.Substring(0, 3)
                ElseIf workingStr.Length = 4 Then
                    workingStr = workingStr.Substring(0, 3)
                    workingStr = workingStr.Insert(2, ".")
                Else
                    workingStr = workingStr.Insert(1, ".")
                End If
                workingStr = workingStr & " MB"

            Case Is >= 1000
                workingStr = val \ 10
                If workingStr.Length = 5 Then
                    workingStr = workingStr.Substring(0, 3)
                ElseIf workingStr.Length = 4 Then
                    workingStr = workingStr.Substring(0, 3)
                    workingStr = workingStr.Insert(2, ".")
                Else
                    workingStr = workingStr.Insert(1, ".")
                End If
                workingStr = workingStr & " KB"

            Case Else
                ' Values below 1000, including negatives, are printed without any scaling.
                workingStr = val & " bytes"

        End Select
        Return workingStr
    End Function


End Class
