Imports System.IO

''' <summary>
''' The page the template panels add their components to. GenerateWebSite builds it like
''' MP500Website.GenerateWebSite does for layout zones: WPCHeader, each component's styles, script
''' and HTML, then WPCEnder.
''' </summary>
Public Class ZENVAFENWebPage
    Public XOffset As Integer = 0
    Public YOffset As Integer = 0
    Private mComponents As New List(Of WebPageComponent)

    Public Sub AddComponent(ByVal wpc As WebPageComponent)
        mComponents.Add(wpc)
    End Sub

    ''' <summary>
    ''' Writes TopLevelDir/browser/baseName.html, and each component's files into the folder its
    ''' MP500FileType names, under their bare file names as the components' HTML refers to them.
    ''' </summary>
    Public Sub GenerateWebSite(ByVal baseName As String, ByVal TopLevelDir As String, ByVal HtmlTitle As String)
        Dim hdr As New WPCHeader, info As New MP500Website.JSCodeCreateInfo, body As String = "", jsList As New List(Of JSComponent)
        For Each wpc As WebPageComponent In mComponents
            hdr.Styles &= wpc.GeneratedStyles() & vbNewLine
            body &= wpc.GeneratedHTML()
            jsList.AddRange(wpc.GetJSComponents())
            For Each wcf As WebComponentFile In wpc.GetAdditionalFileList()
                Dim outName As String = Path.Combine(Directory.CreateDirectory(Path.Combine(TopLevelDir, wcf.MP500FileType.ToString())).FullName, Path.GetFileName(wcf.FullName))
                If wcf.IsString Then
                    File.WriteAllText(outName, wcf.StringData)
                ElseIf wcf.IsBitmap Then
                    wcf.BitmapObject.Save(outName, Imaging.ImageFormat.Jpeg)
                Else
                    File.Copy(wcf.FullName, outName, True)
                End If
            Next
        Next
        hdr.Title = HtmlTitle
        hdr.XOffset = XOffset
        hdr.YOffset = YOffset
        hdr.JSCode = MP500Website.CreateJSCode(jsList, info)
        If info.onloadRequired Then hdr.onloadFunction = "loadPage"
        If info.onunloadRequired Then hdr.onunloadFunction = "unloadPage"
        Directory.CreateDirectory(Path.Combine(TopLevelDir, "browser"))
        File.WriteAllText(Path.Combine(TopLevelDir, "browser", baseName & ".html"), hdr.GeneratedHTML() & body & New WPCEnder().GeneratedHTML())
    End Sub
End Class
