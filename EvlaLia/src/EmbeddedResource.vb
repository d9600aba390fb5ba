Imports System.IO
Imports System.Reflection
Imports System.Drawing
Public Class EmbeddedResource
  Public Shared Function GetFile(ByVal FileName As String, Optional ByRef ErrInfo As String = "") As String
    Dim Assy As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
    For Each res As String In Assy.GetManifestResourceNames()
      ' This is a substring match, so "logo.png" also matches "big_logo.png", and whichever is
      ' listed first wins.
      If (res.IndexOf(FileName) > -1) Then
        Try
          Dim str As New StreamReader(Assy.GetManifestResourceStream(res))
          Dim data As String = str.ReadToEnd
          str.Close()
          Return data
        Catch ex As Exception
          ErrInfo = ex.Message
          Return ""
        End Try
      End If
    Next
    Return ""
  End Function
  Public Shared Function GetImage(ByVal FileName As String, Optional ByRef ErrInfo As String = "") As System.Drawing.Bitmap
    Dim Assy As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
    For Each res As String In Assy.GetManifestResourceNames()
      If (res.IndexOf(FileName) > -1) Then
        Try
          Dim str As Stream = Assy.GetManifestResourceStream(res)
          Dim c As Bitmap = System.Drawing.Image.FromStream(str)
          Return c
        Catch ex As Exception
          ErrInfo = ex.Message
          Return New System.Drawing.Bitmap(1, 1)
        End Try
      End If
    Next
    Return New System.Drawing.Bitmap(1, 1)
  End Function
End Class
