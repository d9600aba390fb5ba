' Holds a font family and a font file, and renders them as a CSS @font-face block.
Imports System.Text
Imports System.IO
Public Class FontFaceDef
  Public FontFamily As String = ""
  Public ShareFiles As Boolean = False
  Public FontFile As String = ""
  Public Sub New(ByVal FontFamilyName As String, ByVal FontFile As String)
    Me.FontFamily = FontFamilyName
    Me.FontFile = FontFile
  End Sub
  Public Sub New()

  End Sub
  Friend Function CreateCSS3Code(Optional ByVal outputfile_prefix As String = "") As String
    Dim DEBUG As Boolean = False
    Dim buff As New System.Text.StringBuilder
    Dim fpx As String = outputfile_prefix
    buff.AppendLine(" @font-face")
    buff.AppendLine("{")
    buff.AppendLine(String.Format(" font-family: {0};", FontFamily))
    buff.Append(" src:")
    ' Only the file name part of FontFile is used, after the prefix: "C:\f\a.ttf" with prefix
    ' "fonts/" gives src:url('fonts/a.ttf');. An empty FontFile leaves "src:;".
    If FontFile.Length Then
      buff.Append(String.Format("url('{0}{1}')", fpx, Path.GetFileName(FontFile)))
    End If
    buff.AppendLine(";")
    buff.AppendLine("}")

    Return buff.ToString
  End Function
End Class
