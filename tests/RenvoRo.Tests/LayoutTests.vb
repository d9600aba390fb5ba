Imports System.IO
Imports Xunit

Public Class LayoutTests

    ''' <summary>
    ''' Writes a canvas with one text zone, reads it back from its own serialized form, and checks
    ''' that the names, numbers and zone type survive the trip.
    ''' </summary>
    <Fact>
    Public Sub LayoutCanvasSerializesAndReadsBack()
        Dim lc As New EvlaLia.LayoutCanvas With {.CanvasName = "Main", .CanvasWidth = 1920}
        lc.LayoutZones.Add(New EvlaLia.LZText With {.Name = "Greeting", .Text = "Hello", .LeftX = 10, .Width = 300})
        ' DeSerialize is fed only the output of Serialize, so the test covers both directions
        ' without fixing the stored format.
        Dim back As EvlaLia.LayoutCanvas = EvlaLia.LayoutCanvas.DeSerialize(lc.Serialize())
        ' Assert.Single fails unless exactly one zone comes back, and Assert.IsType needs the
        ' exact LZText type, so a zone read back as a plain or different zone type also fails.
        Dim zone As EvlaLia.LZText = Assert.IsType(Of EvlaLia.LZText)(Assert.Single(back.LayoutZones))
        Assert.Equal("Main", back.CanvasName)
        Assert.Equal(1920, back.CanvasWidth)
        Assert.Equal("Hello", zone.Text)
        Assert.Equal(300, zone.Width)
    End Sub

    <Fact>
    Public Sub TemplateDeserializedAndCopiedIndependently()
        Dim tc As New RenvoRo.TemplateCanvas With {.Width = 1024, .Height = 768}
        tc.AddPanel(New RenvoRo.TPStaticText With {.Name = "Title", .Text = "Hello", .Width = 400, .Height = 100})
        Dim back As RenvoRo.TemplateCanvas = RenvoRo.TemplateCanvas.DeSerialize(tc.Serialize())
        ' Equals is checked after the round trip so that a field the serializer drops shows up as
        ' inequality.
        Assert.True(back.Equals(tc))
        Dim cp As RenvoRo.TemplateCanvas = back.Copy()
        Assert.True(cp.Equals(back))
        ' Only the copy's panel is changed, so the next check passes only if Copy gives the copy
        ' panels of its own rather than sharing the original's.
        cp.PanelList(0).SetOption("text", "Changed")
        Assert.Equal("Hello", back.PanelList(0).GetOption("text"))
    End Sub

    <Fact>
    Public Sub TemplateWebPageHoldsPanelText()
        ' Displayed size is half the full size, and the expectations below follow from it: XLoc
        ' 100 must show as "left: 50px", and PanelXOffset 7 as "margin-left:7px".
        Dim tc As New RenvoRo.TemplateCanvas With {.Width = 1024, .Height = 768, .DisplayedWidth = 512, .DisplayedHeight = 384, .PanelXOffset = 7}
        tc.AddPanel(New RenvoRo.TPStaticText With {.Name = "Title", .Text = "Hello there", .XLoc = 100, .Width = 400, .Height = 100})
        ' A ticker added with its default options.
        tc.AddPanel(New RenvoRo.TPTextTicker With {.Name = "News", .Text = "Open late", .YLoc = 200, .Width = 400, .Height = 100})
        Dim page As New RenvoRo.ZENVAFENWebPage
        tc.AddPanelsToWebPage(page)
        ' A random folder under the temp path keeps test runs from colliding; it is removed at the
        ' end.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        page.GenerateWebSite("page", dir, "My Page")
        ' The page is read from the "browser" subfolder, named after the first argument plus
        ' ".html".
        Dim html As String = File.ReadAllText(Path.Combine(dir, "browser", "page.html"))
        Assert.Contains("<title>My Page</title>", html)
        Assert.Contains("margin-left:7px", html)
        Assert.Contains("Hello there", html)
        Assert.Contains("left: 50px", html)
        Assert.Contains("font-size: 10px;", html)
        ' The page must end with the closing html tag followed by a CRLF.
        Assert.EndsWith("</html>" & vbCrLf, html)
        Directory.Delete(dir, True)
    End Sub
End Class
