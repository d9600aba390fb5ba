Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

Public Class FileUtils
  'write string to file, 
  'return true if written, false if there was an error
  'make sure the target directory exists first
  Public Shared Function StringToFile(ByVal strData As String, ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As Boolean
    Dim bAns As Boolean = False
    Try
      ' This StreamWriter constructor overwrites any existing file and writes UTF-8.
      Dim objReader As New StreamWriter(FullPath)
      objReader.Write(strData)
      objReader.Close()
      bAns = True
    Catch Ex As Exception
      ' file could not be written
      ErrInfo = Ex.Message
    End Try
    Return bAns
  End Function

  ' reads data from a file and returns it as a string
  ' if an error occurs, an empty string is returned, and 
  ' the ErrInfo variable is set
  Public Shared Function FileToString(ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As String
    Try
      'pass the file path and file name to the StreamReader constructor
      Dim sr As New StreamReader(FullPath)
      'read the entire contents into a string
      Dim content As String = sr.ReadToEnd()
      sr.Close()
      Return content
    Catch e As Exception
      ErrInfo = e.Message
      Return ""
    End Try
  End Function

  Public Shared Function GenerateHash(ByVal SourceText As String) As String
    'Create an encoding object to ensure the encoding standard for the source text
    Dim Ue As New UnicodeEncoding()
    'Retrieve a byte array based on the source text
    Dim ByteSourceText As [Byte]() = Ue.GetBytes(SourceText)
    'Instantiate an MD5 Provider object
    Dim Md5 As New MD5CryptoServiceProvider()
    'Compute the hash value from the source
    Dim ByteHash As [Byte]() = Md5.ComputeHash(ByteSourceText)
    'And convert it to String format for return
    Return Convert.ToBase64String(ByteHash)
  End Function
  Public Shared Function getFileMd5(ByVal filePath As String) As String
    ' The whole file is read into memory before hashing.
    Dim fileBytes() As Byte = File.ReadAllBytes(filePath)
    Dim Md5 As New MD5CryptoServiceProvider()
    'Compute the hash value from the source
    Dim ByteHash As [Byte]() = Md5.ComputeHash(fileBytes)
    'And convert it to String format for return
    Return Convert.ToBase64String(ByteHash)
  End Function
  Public Shared Function AreFilesSame(ByVal file1 As String, ByVal file2 As String) As Boolean
    Try
      Dim fi1 As New FileInfo(file1)
      Dim fi2 As New FileInfo(file2)
      ' Comparing lengths first skips hashing when the sizes differ. Equal hashes are taken to
      ' mean equal content.
      If (fi1.Length = fi2.Length) Then
        Dim hash1 As String = getFileMd5(file1)
        Dim hash2 As String = getFileMd5(file2)
        If (hash1 = hash2) Then
          Return True
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      ' Any error, including a missing file, is reported as "not the same".
      Return False
    End Try
  End Function
End Class
