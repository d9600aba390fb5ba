Imports System.IO
Imports Xunit

Public Class WebSiteTests

    ' A new temporary folder holding an 8 x 8 photo.jpg.
    Private Shared Function NewDirWithPhoto() As String
        ' Same random temp folder pattern, created here because the bitmap is saved into it.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        ' A real JPEG is written so that image and slideshow zones point at an existing file.
        Using bmp As New Bitmap(8, 8)
            bmp.Save(Path.Combine(dir, "photo.jpg"), Imaging.ImageFormat.Jpeg)
        End Using
        Return dir
    End Function

    <Fact>
    Public Sub ExportedPageHoldsEveryZone()
        Dim dir As String = NewDirWithPhoto()
        Dim img As String = Path.Combine(dir, "photo.jpg")
        Dim feed As String = Path.Combine(dir, "feed.xml")
        ' A local feed file with minimal XML, so one weather zone uses a file path instead of a
        ' URL.
        File.WriteAllText(feed, "<weather/>")
        Dim table As New LZTable With {.Name = "Prices"}
        table.TableText.SetTableText(0, 0, "Coffee 2.50")
        Dim menu As New LZMenuBoard With {.Name = "Menu", .HeaderText = "Lunch Menu"}
        menu.MenuData.Add("Soup,4.50")
        Dim ticker As New LZTextTicker With {.Name = "Ticker"}
        ticker.TextList.Add("Open late tonight")
        Dim show As New LZSlideShow With {.Name = "Show"}
        show.ImageList.Add(New LayoutImage With {.FileName = img})
        ' Each zone with a piece of its own content that the page must carry.
        Dim zones As New Dictionary(Of LayoutZone, String) From {
            {New LZText With {.Name = "Greeting", .Text = "Welcome in"}, "Welcome in"},
            {New LZImage With {.Name = "Logo", .ImageFile = New LayoutImage With {.FileName = img}}, "storez2photo.jpg"},
            {show, "div#Show_0"},
            {New LZClock With {.Name = "Clock"}, "function clock_Clock()"},
            {New LZCurrentWeather With {.Name = "Now", .WeatherFeedFile = "http://internaldemo"}, "storez5weather_demo.xml"},
            {New LZForecastHorizontal With {.Name = "Wide", .WeatherFeedFile = "http://internaldemo"}, "Wide_hilo3"},
            {New LZForecastVertical With {.Name = "Tall", .WeatherFeedFile = "http://internaldemo"}, "Tall_hilo3"},
            {menu, "Lunch Menu"},
            {New LZRssFeed500 With {.Name = "News"}, "storez9topNews.xml"},
            {New LZRSSFeedScroller With {.Name = "Scroll", .RssFeedFile = "http://internaldemo", .UserDefinedMainTitle = "Headlines"}, "Headlines"},
            {ticker, "Open late tonight"},
            {table, "Coffee 2.50"},
            {New LZVideoMP500 With {.Name = "Video", .Text = "Now playing"}, "Now playing"},
            {New LZCurrentWeather With {.Name = "Local", .WeatherFeedFile = feed}, "feed.xml"}}
        Dim lc As New LayoutCanvas With {.CanvasName = "Store"}
        ' Zones are laid out four to a row; the count before each Add is the zone's index, so the
        ' sixth zone (count 5) gets LeftX 320 and TopY 180.
        For Each z As LayoutZone In zones.Keys
            z.LeftX = (lc.LayoutZones.Count Mod 4) * 320
            z.TopY = (lc.LayoutZones.Count \ 4) * 180
            z.Width = 310
            z.Height = 170
            lc.LayoutZones.Add(z)
        Next
        Dim errMsg As String = ""
        ' errMsg is read after GenerateWebSite runs, so any text that call leaves in it becomes
        ' the failure message.
        Assert.True(New MP500Website().GenerateWebSite(lc, "store", dir, "Store", errMsg), errMsg)
        Dim html As String = File.ReadAllText(Path.Combine(dir, "browser", "store.html"))
        ' Every zone's expected string must appear. The expected file names join "store", "z", the
        ' zone's position counting from one, and a file name: Logo is second, giving
        ' storez2photo.jpg.
        For Each content As String In zones.Values
            Assert.Contains(content, html)
        Next
        ' No "$INSERTED" text may be left behind in the finished page.
        Assert.DoesNotContain("$INSERTED", html)
        ' The weather zone in position 5 must also put this image file into the site.
        Assert.True(File.Exists(Path.Combine(dir, "browser", "storez5bkn.jpg")))
        ' Published again into the same folder, as a second publish of the layout does.
        Assert.True(New MP500Website().GenerateWebSite(lc, "store", dir, "Store", errMsg), errMsg)
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub Mp700PageKeepsABorderedImageWholeAndShipsTheLocalDataFilesOfATableAndAMenu()
        Dim dir As String = NewDirWithPhoto()
        Dim img As String = Path.Combine(dir, "photo.jpg")
        Dim data As String = Path.Combine(dir, "prices.xml")
        File.WriteAllText(data, "<table/>")
        Dim lunch As String = Path.Combine(dir, "lunch.xml")
        File.WriteAllText(lunch, "<menu/>")
        Dim lc As New LayoutCanvas With {.CanvasName = "Store", .CanvasWidth = 1366, .CanvasHeight = 768}
        lc.LayoutZones.Add(New LZImage With {.Name = "Logo", .ImageFile = New LayoutImage With {.FileName = img}, .BorderSize = 5, .Width = 300, .Height = 200})
        lc.LayoutZones.Add(New LZTable With {.Name = "Prices", .AutoLoad = True, .AutoLoadURL = data, .LeftX = 400, .Width = 300, .Height = 200})
        lc.LayoutZones.Add(New LZMenuBoard With {.Name = "Lunch", .MenuURL = lunch, .TopY = 300, .Width = 300, .Height = 200})
        Dim errMsg As String = ""
        ' The whole zone size set on the bordered image is checked below against the generated
        ' CSS.
        Assert.True(New MP700Website(0, 0, 1366, 768).GenerateWebSite(lc, "store", dir, "Store", errMsg), errMsg)
        Dim browser As String = Path.Combine(dir, "browser")
        ' All .html files in the folder are joined, so the checks pass whichever page file holds
        ' the content.
        Dim page As String = String.Join("", Directory.GetFiles(browser).Where(Function(f) f.EndsWith(".html")).Select(AddressOf File.ReadAllText))
        ' An MP700 page keeps the whole zone size inside a border.
        Assert.Matches("div#Logo\s*\{[^}]*width: 300px;[^}]*height: 200px;", page)
        ' The table's and the menu's scripts load their local data files from the site, so the site
        ' carries them.
        For Each name As String In {"prices.xml", "lunch.xml"}
            ' The search pattern allows a prefix on the copied file's name, Single demands exactly
            ' one match, and the page must name that file.
            Assert.Contains(Path.GetFileName(Directory.GetFiles(browser, "*" & name).Single()), page)
        Next
        Directory.Delete(dir, True)
    End Sub
End Class
