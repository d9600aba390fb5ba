' Static helpers move text between strings, disk files and resources embedded in the running
' assembly, and MD5 hashing is used to compare files. The loaders report failure rather than
' throw: they return an empty string or a 1x1 bitmap and put the exception message in the optional
' ErrInfo. Embedded lookups match any manifest resource whose name contains the given text, so a
' short FileName can match several resources. AreFilesSame compares sizes before it calls
' getFileMd5 on both files.
Imports System.IO
Public Class FileUtils

    ''' <summary>
    ''' Creates or overwrites the file at FullPath, and returns True only when both the write and
    ''' the close succeed.
    ''' </summary>
    Public Shared Function StringToFile(ByVal strData As String, ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As Boolean
        Dim bAns As Boolean = False
        Dim objReader As StreamWriter
        Try
            objReader = New StreamWriter(FullPath)
            objReader.Write(strData)
            objReader.Close()
            bAns = True
        Catch Ex As Exception
            ErrInfo = Ex.Message
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' On failure the result is an empty string, which only ErrInfo tells apart from an empty file.
    ''' </summary>
    Public Shared Function FileToString(ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As String
        Dim strContents As String
        Dim objReader As StreamReader
        Try
            objReader = New StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch Ex As Exception
            ErrInfo = Ex.Message
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' This is an instance method, unlike the others here. The DataTable must have a column named
    ''' exactly FileName, and each line of every matching resource becomes one row in that column,
    ''' in read order.
    ''' </summary>
    Public Sub GetFileContents(ByVal FileName As String, ByVal DataTable As System.Data.DataTable)
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        For Each sContName As String In myAssembly.GetManifestResourceNames()
            If sContName.IndexOf(FileName) > -1 Then
                Using myTextStreamReader As New StreamReader(myAssembly.GetManifestResourceStream(sContName))
                While myTextStreamReader.Peek() > -1
                    Dim Line As String = myTextStreamReader.ReadLine()
                    Dim MyRow As DataRow = DataTable.NewRow()
                    MyRow.Item(FileName) = Line
                    DataTable.Rows.Add(MyRow)
                End While
                End Using
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the content of the first resource in manifest order whose name contains FileName.
    ''' When nothing matches, it returns an empty string and leaves ErrInfo untouched.
    ''' </summary>
    Public Shared Function GetEmbeddedFile(ByVal FileName As String, Optional ByRef ErrInfo As String = "") As String
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        For Each sContName As String In myAssembly.GetManifestResourceNames()
            If sContName.IndexOf(FileName) > -1 Then
                Try
                    Dim myTextStreamReader As New StreamReader(myAssembly.GetManifestResourceStream(sContName))
                    Dim strContents As String = myTextStreamReader.ReadToEnd()
                    myTextStreamReader.Close()
                    Return strContents
                Catch ex As Exception
                    ErrInfo = ex.Message
                    Return ""
                End Try
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Returns a new 1x1 bitmap both when no resource matches and when decoding fails, so callers
    ''' always get an image object.
    ''' </summary>
    Public Shared Function GetEmbeddedImage(ByVal FileName As String, Optional ByRef ErrInfo As String = "") As Bitmap
        Dim bmpImage As Bitmap
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        For Each sContName As String In myAssembly.GetManifestResourceNames()
            If sContName.IndexOf(FileName) > -1 Then
                Try
                    Dim ios As IO.Stream = myAssembly.GetManifestResourceStream(sContName)
                    bmpImage = Bitmap.FromStream(ios)
                    Return bmpImage
                Catch ex As Exception
                    ErrInfo = ex.Message
                    Return New Bitmap(1, 1)
                End Try
            End If
        Next
        Return New Bitmap(1, 1)
    End Function

    ''' <summary>
    ''' Hashes the UTF-16 little-endian bytes of the text, so the same characters hashed from
    ''' another encoding give a different result. The 16-byte digest becomes a 24-character Base64
    ''' string.
    ''' </summary>
    Public Shared Function GenerateHash(ByVal SourceText As String) As String
        Dim Ue As New System.Text.UnicodeEncoding()
        Dim ByteSourceText As Byte() = Ue.GetBytes(SourceText)
        Dim Md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim ByteHash As Byte() = Md5.ComputeHash(ByteSourceText)
        Return Convert.ToBase64String(ByteHash)
    End Function

    Public Shared Function getFileMd5(ByVal filePath As String) As String
        Dim fileMd5 As Byte() = IO.File.ReadAllBytes(filePath)
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim byteHash As Byte() = md5.ComputeHash(fileMd5)
        Return Convert.ToBase64String(byteHash)
    End Function
    ''' <summary>
    ''' Files of different lengths return False without being hashed. Equal lengths compare MD5
    ''' digests, and any exception, such as a missing file, also returns False.
    ''' </summary>
    Public Shared Function AreFilesSame(ByVal file1 As String, ByVal file2 As String) As Boolean
        Dim bRet As Boolean = True
        Try
            Dim info1 As New IO.FileInfo(file1)
            Dim info2 As New IO.FileInfo(file2)
            If info1.Length = info2.Length Then
                Dim md5hash1 As String = getFileMd5(file1)
                Dim md5h2 As String = getFileMd5(file2)
                If md5hash1 = md5h2 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
