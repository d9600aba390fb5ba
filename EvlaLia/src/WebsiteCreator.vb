' Turns a layout canvas and a WebsiteDef into one HTML page, plus the images, fonts and sub-pages
' it refers to, written into a single folder. GenerateWebSite chooses between the shared-overlay
' split and plain GenerateWebPage, writes the page, then writes every WebFile those calls
' collected. GenerateWebPage builds the body CSS and the background div. It then asks each zone
' that implements IWebsiteCreator for its styles, HTML, script components and files, and fills an
' embedded template. CreateJSCode orders the script parts and reports through JSCodeCreateInfo
' whether load and unload handlers are needed. WebsiteUtil supplies CSS fragments, and
' XMLStringWriter is a StringWriter that reports a chosen encoding.
Imports System.Drawing
Imports System.IO
Imports System.Text

''' <summary>
''' Keeps no fields; a page's state travels through parameters and the additionalFileList that page
''' generation fills and GenerateWebSite consumes.
''' </summary>
Public Class WebsiteCreator
    ''' <summary>
    ''' Target screen sizes in pixels; WebsiteDef's defaults pair MP700_HEIGHT with MP500_WIDTH,
    ''' giving 1024 by 768.
    ''' </summary>
    Public Const MP700_HEIGHT As Integer = 768
    Public Const MP700_WIDTH As Integer = 1366
    Public Const MP500_HEIGHT As Integer = 768
    Public Const MP500_WIDTH As Integer = 1024

    Public Enum WebSiteTypes
        WEBSITE_MP500 = 0
        WEBSITE_MP700 = 1
        WEBSITE_NORMAL = 2
        WEBSITE_HTML_PREVIEW = 3
    End Enum
    ''' <summary>
    ''' Each value is one bit, so several can be OR-ed into the integer WebsiteDef.BrowserOptions,
    ''' which zones receive as boptsMask.
    ''' </summary>
    Public Enum BrowserOptions
        DIV_RENDERS_BORDER_ON_INSIDE = 1
        IE_VERTICAL_ALIGN = 2
    End Enum
    ''' <summary>
    ''' CreateJSCode sets these flags when it emits loadPage or unloadPage, so the body tag only
    ''' names handlers that exist.
    ''' </summary>
    Private Class JSCodeCreateInfo
        Public onloadRequired As Boolean = False
        Public onunloadRequired As Boolean = False
    End Class

    ''' <summary>
    ''' Returns True only when the page and every additional file were written; errMsg collects the
    ''' reason. The folder must already exist, because nothing here creates it.
    ''' </summary>
    Public Function GenerateWebSite(ByVal LC As LayoutCanvas, ByVal wd As WebsiteDef, ByVal TopLevelDir As String, ByRef errMsg As String) As Boolean
        Dim res As Boolean = True
        If IO.Directory.Exists(TopLevelDir) = False Then
            errMsg = String.Format("Directory not found: {0}", TopLevelDir)
            Return False
        End If


        Dim additionalFileList As New List(Of WebFile)
        Dim htmlStr As String = ""
        ' The overlay split is used only for MP700 sites; every other type ignores SharedOverlay.
        If wd.SharedOverlay = True And _
           wd.wsType = WebSiteTypes.WEBSITE_MP700 Then
            htmlStr = GenerateWebPageWithSharedOverlay(LC, wd, additionalFileList)
        Else
            htmlStr = GenerateWebPage(LC, wd, additionalFileList)
        End If


        ' For example, TopLevelDir "C:\out" and baseName "html" give "C:\out\html.html".
        Dim outputFileName As String = String.Format("{0}\{1}.html", TopLevelDir, wd.baseName)
        ' errMsg goes to StringToFile by reference, but a failure replaces whatever it put there
        ' with this fixed message.
        If FileUtils.StringToFile(htmlStr, outputFileName, errMsg) = False Then
            errMsg = "Failed to write file " & outputFileName
            Return False
        End If


        Dim shortFile As String
        For Each wf As WebFile In additionalFileList
            ' Only the file name part is kept, so every additional file lands directly in
            ' TopLevelDir whatever folder its OutputFileName names.
            shortFile = IO.Path.GetFileName(wf.OutputFileName)
            Dim fullFileName As String = TopLevelDir & "\" & shortFile
            If wf.FileDataType = WebFile.fileDataTypes.string_data Then
                If FileUtils.StringToFile(wf.StringData, fullFileName, "") = False Then
                    errMsg = errMsg & "Failed to write " & fullFileName & vbCrLf
                    res = False
                End If
            ElseIf wf.FileDataType = WebFile.fileDataTypes.bitmap_object Then
                Dim strError As String = ""
                Dim bmp As Bitmap
                bmp = wf.BitmapObj
                ' Resizing yields a second bitmap, so bmp may differ from wf.BitmapObj from here
                ' on.
                If wf.ResizeableImage = True Then
                    bmp = ImageScaler.ResizeImage(wf.ResizeWidth, wf.ResizeHeight, bmp)
                End If
                Try
                    ' Saved as JPEG whatever extension the output name has; the exception is
                    ' caught so the disposal below still runs.
                    bmp.Save(fullFileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                Catch ex As Exception
                    strError = ex.Message
                End Try
                ' Only the resized copy made here is disposed; the WebFile's own bitmap stays
                ' usable by its owner.
                If bmp IsNot wf.BitmapObj Then
                    bmp.Dispose()
                End If
                If strError.Length <> 0 Then
                    errMsg = "Failed to write " & fullFileName & vbCrLf
                    res = False
                End If
            ElseIf wf.FileDataType = WebFile.fileDataTypes.existing_file Then
                If wf.ResizeableImage = True Then
                    ' Scaling needs both target dimensions; a zero in either one marks this file
                    ' as failed instead of copying it unscaled.
                    If wf.ResizeWidth = 0 OrElse _
                       wf.ResizeHeight = 0 Then
                        errMsg = errMsg & "Invalid height and width for " & wf.ExistingFileName & vbCrLf
                        res = False
                    Else
                        If System.IO.File.Exists(wf.ExistingFileName) = True Then
                            ' ScaleImageMaintainFormat writes the scaled result itself, keeping
                            ' the source image format rather than forcing JPEG.
                            If ImageScaler.ScaleImageMaintainFormat(wf.ExistingFileName, fullFileName, wf.ResizeWidth, wf.ResizeHeight) = False Then
                                errMsg = errMsg & "Failed to scale image " & wf.ExistingFileName & vbCrLf
                                res = False
                            End If
                        Else
                            errMsg = errMsg & "File not found: " & wf.ExistingFileName & vbCrLf
                            res = False
                        End If
                    End If
                Else
                    Try
                        ' File.Copy with overwrite replaces an existing target, so a repeated
                        ' name replaces the earlier file.
                        IO.File.Copy(wf.ExistingFileName, fullFileName, True)
                    Catch ex As Exception
                        errMsg = errMsg & "Failed to copy image " & wf.ExistingFileName & vbCrLf
                        res = False
                    End Try
                End If
            End If

            ' Stops at the first file that fails; files already written stay on disk and later
            ' files are not attempted.
            If res = False Then Return res
        Next wf


        Return res
    End Function
    ''' <summary>
    ''' Builds one complete HTML page for the canvas. It also appends to additionalFileList every
    ''' file that page refers to, so the caller must write them next to the page. The order is
    ''' fixed: body CSS, background div, font faces, then zones in canvas order, then script, then
    ''' template filling. Zones later in the list therefore appear later in both the CSS and the
    ''' body.
    ''' </summary>
    Private Function GenerateWebPage(ByVal LC As LayoutCanvas, ByVal wd As WebsiteDef, ByRef additionalFileList As List(Of WebFile)) As String
        Dim outputStr As String = ""
        Dim zoneStr As String = ""
        Dim jsStrings As String = ""
        Dim styleStr As String = ""
        Dim createInfo As New WebsiteCreator.JSCodeCreateInfo()
        Dim htmlBody As String = ""
        Dim additionalStyles As String = ""
        Dim originalLayoutSize As LayoutSize = New LayoutSize(LC.CanvasWidth, LC.CanvasHeight)
        Dim newLayoutSize As New LayoutSize(wd.Width, wd.Height)
        ' cc maps positions from the canvas size to the WebsiteDef size; each zone gets the same
        ' converter so all zones scale alike.
        Dim cc As New CoordConvert(originalLayoutSize, newLayoutSize)
        Dim jsComponents As New List(Of JSComponent)

        'set up styles
        Dim sBuilder As New StringBuilder()
        sBuilder.AppendLine("body")
        sBuilder.AppendLine("{")
        sBuilder.AppendLine(String.Format(" background-color: {0};", LC.BackgroundColor.ToHTMLHex))
        If wd.HideScrollbars = True Then
            sBuilder.AppendLine(" overflow: hidden;")
        End If
        sBuilder.AppendLine(" margin: 0px;")
        sBuilder.AppendLine(" padding: 0px;")
        ' Rotates the whole body 90 degrees in WebKit browsers, for screens mounted in the other
        ' orientation.
        If wd.WebKitRotate90 = True Then
            sBuilder.AppendLine(" -webkit-transform: scale(1) rotate(90deg) translate(0px);")
        End If
        sBuilder.AppendLine("}")
        sBuilder.AppendLine()
        styleStr = sBuilder.ToString

        'set up any background images
        If LC.BackgroundImage.FileName.Length <> 0 Then
            ' Placeholders are filled by string replacement below. The div is absolutely placed at
            ' 0,0 with the full target size, so it sits behind the zones that follow.
            Dim bgImgHtml As String = "    <div style=""width:$WIDTH$px; height:$HEIGHT$px; $BACKGROUND_STYLE$ top: $TOPY$px; left: $LEFTX$px; position: absolute;"">" & vbCrLf & "    </div>" & vbCrLf

            bgImgHtml = bgImgHtml.Replace("$WIDTH$", wd.Width)
            bgImgHtml = bgImgHtml.Replace("$HEIGHT$", wd.Height)
            bgImgHtml = bgImgHtml.Replace("$TOPY$", 0)
            bgImgHtml = bgImgHtml.Replace("$LEFTX$", 0)

            Dim bgPngFile As String = ""
            Dim bgPngStyle As String = ""
            ' The base name is prefixed so two sites in one folder keep separate copies. For
            ' example, baseName "html" and "C:\img\bg.png" give "htmlbg.png", the name the CSS url
            ' uses.
            bgPngFile = wd.baseName & Path.GetFileName(LC.BackgroundImage.FileName)
            bgPngStyle = "background-image:url(" & bgPngFile & "); background-repeat:no-repeat;"
            bgImgHtml = bgImgHtml.Replace("$BACKGROUND_STYLE$", bgPngStyle)
            zoneStr = zoneStr & bgImgHtml

            ' The image is listed as resizable to the target page size, so GenerateWebSite scales
            ' it rather than copying it.
            Dim wf As WebFile = WebFile.CreateResizableImageWebFile(LC.BackgroundImage.FileName, bgPngFile, wd.Height, wd.Width)
            additionalFileList.Add(wf)
        End If


        'Add any font face references
        If wd.UseFontFace = True AndAlso _
           wd.wsType = WebSiteTypes.WEBSITE_MP700 Then
            For Each fdef As FontFaceDef In LC.FontFaceDefs
                styleStr = styleStr & fdef.CreateCSS3Code("")
                styleStr = styleStr & vbCrLf
                Dim wf As WebFile = WebFile.CreateWebFile(fdef.FontFile, IO.Path.GetFileName(fdef.FontFile))
                additionalFileList.Add(wf)
            Next
        End If

        Dim zone As LayoutZone
        Dim zoneNumber As Integer = 1
        For Each zone In LC.LayoutZones
            ' The interface is looked up by name, so only zones implementing IWebsiteCreator
            ' produce output; other zones are skipped silently.
            If IsNothing(zone.GetType.GetInterface("IWebsiteCreator")) = False Then
                Dim website As IWebsiteCreator = zone
                ' Numbering counts only producing zones. For example, baseName "html" gives
                ' "htmlz1", "htmlz2" and so on, keeping each zone's generated files apart.
                Dim outputFileNamePrefix As String = wd.baseName & "z" & zoneNumber
                zoneNumber = zoneNumber + 1
                Dim EditModeChecked As Boolean = False
                ' EditModeAllZones wins over the list; otherwise a zone is in edit mode only when
                ' its Name appears in EditModeZones.
                If wd.EditModeAllZones = True Then
                    EditModeChecked = True
                ElseIf wd.EditModeZones.Count <> 0 Then
                    If wd.EditModeZones.Contains(zone.Name) = True Then
                        EditModeChecked = True
                    End If
                End If

                Dim wComps As WebsiteComponents
                wComps = website.CreateWebsiteComponents(wd.wsType, wd.BrowserOptions, cc, outputFileNamePrefix, EditModeChecked)
                additionalStyles = wComps.styles
                If additionalStyles.Length <> 0 Then
                    styleStr = styleStr & additionalStyles & vbCrLf
                End If
                htmlBody = wComps.htmlText
                If htmlBody.Length <> 0 Then
                    zoneStr = zoneStr & htmlBody
                End If
                ' Script parts are only gathered here; CreateJSCode merges them from all zones at
                ' once so shared loadPage and unloadPage functions are built once.
                jsComponents.AddRange(wComps.JSComponents)

                additionalFileList.AddRange(wComps.AdditionalFiles)
            End If
        Next

        'gather all the components and generate the JS
        jsStrings = jsStrings & CreateJSCode(jsComponents, createInfo)
        Dim bodyAttributes As String = ""
        If createInfo.onloadRequired = True Then
            bodyAttributes = bodyAttributes & " onload='loadPage();'"
        End If
        If createInfo.onunloadRequired = True Then
            bodyAttributes = bodyAttributes & " onunload='unloadPage();'"
        End If

        'create the final html
        Dim res As String = ""
        ' The same embedded template is used for every site type; each $NAME$ placeholder is
        ' replaced once the parts are ready.
        Dim txtFile = "base_html_MP700.txt"
        Dim txtFolder As String = ""
        res = EmbeddedResource.GetFile(txtFile, txtFolder)

        ' For example, a canvas named "Main Screen (1)" becomes "Main_Screen_1".
        res = res.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(LC.CanvasName))
        res = res.Replace("$MYTITLE$", wd.HtmlTitle)
        res = res.Replace("$INSERTED_STYLES$", styleStr)
        res = res.Replace("$INSERTED_JAVASCRIPT$", jsStrings)
        res = res.Replace("$BODY_ATTRIBUTES$", bodyAttributes)
        res = res.Replace("$LEFTMARGIN$", wd.LeftXOffset)
        res = res.Replace("$TOPMARGIN$", wd.TopYOffset)
        res = res.Replace("$INSERTED_ZONES$", zoneStr)

        Return res

    End Function
    ''' <summary>
    ''' Merges every zone's script parts into one block in a fixed order: variables, a line break,
    ''' the request-chain script, functions, loadPage, then unloadPage. Parts of any other type are
    ''' dropped. createInfo reports which handler functions were written.
    ''' </summary>
    Private Function CreateJSCode(ByVal jsList As List(Of JSComponent), ByRef createInfo As WebsiteCreator.JSCodeCreateInfo) As String
        Dim res As String = ""
        Dim jsVariables As String = ""
        Dim jsFunctions As String = ""
        Dim jsTimers As String = ""
        Dim jsInitCode As String = ""
        Dim jsUnloadCode As String = ""
        Dim jsXmlRequestChain As Boolean = False


        Dim js As JSComponent
        For Each js In jsList
            If js.ComponentType = JSComponent.jscType.jsc_variable Then
                jsVariables = jsVariables & js.MakeJSCode
            ElseIf js.ComponentType = JSComponent.jscType.jsc_xml_request_chain Then
                ' Request-chain components add no code of their own; any number of them cause the
                ' shared script to be included just once.
                jsXmlRequestChain = True
            ElseIf js.ComponentType = JSComponent.jscType.jsc_function Then
                jsFunctions = jsFunctions & js.MakeJSCode
            ElseIf js.ComponentType = JSComponent.jscType.jsc_timer Then
                jsTimers = jsTimers & js.MakeJSCode
            ElseIf js.ComponentType = JSComponent.jscType.jsc_init_code Then
                jsInitCode = jsInitCode & js.MakeJSCode
            ElseIf js.ComponentType = JSComponent.jscType.jsc_unload_code Then
                jsUnloadCode = jsUnloadCode & js.MakeJSCode
            End If
        Next js

        res = jsVariables
        res = res & vbCrLf
        If jsXmlRequestChain = True Then
            Dim xmlPage As String = ""
            Dim txtFile = "xml_request_chain_js.txt"
            Dim txtFolder As String = ""
            xmlPage = EmbeddedResource.GetFile(txtFile, txtFolder)

            res = res & xmlPage
        End If

        res = res & jsFunctions
        'the timer and init code go inside of the loadPage function
        'the unload code goes inside of the unloadPage function

        'timers
        Dim loadStr As String = jsTimers & jsInitCode
        ' Timers come before init code inside loadPage. With no timers and no init code there is
        ' no loadPage and no onload attribute; for example, a list holding only unload code yields
        ' just unloadPage.
        If loadStr.Length <> 0 Then
            res = res & "function loadPage()" & vbCrLf & "{" & vbCrLf
            res = res & loadStr
            res = res & "}" & vbCrLf
            createInfo.onloadRequired = True
        End If

        If jsUnloadCode.Length <> 0 Then
            res = res & "function unloadPage()" & vbCrLf & "{" & vbCrLf
            res = res & jsUnloadCode
            res = res & "}" & vbCrLf
            createInfo.onunloadRequired = True
        End If

        Return res
    End Function
    ''' <summary>
    ''' Splits the canvas when any zone is marked VideoOverlay. The overlay zones go on a second,
    ''' transparent page, written as "&lt;baseName&gt;_sol.html". The remaining zones go on the main
    ''' page, together with an LZSharedOverlay zone covering the whole canvas and pointing at that
    ''' file. With no overlay zone, this is the same as GenerateWebPage.
    ''' </summary>
    Private Function GenerateWebPageWithSharedOverlay(ByVal LC As LayoutCanvas, ByVal wd As WebsiteDef, ByRef additionalFileList As List(Of WebFile)) As String
        'look for a video overlay
        Dim videoOverlayFound As Boolean = False
        For Each zone As LayoutZone In LC.LayoutZones
            If zone.VideoOverlay = True Then
                videoOverlayFound = True
                Exit For
            End If
        Next

        ' An overlay zone falls through to the split below; without one, the normal single page is
        ' returned.
        If videoOverlayFound = True Then
            'split
        Else
            Return GenerateWebPage(LC, wd, additionalFileList)
        End If

        'Layout for the real video content
        Dim videoCanvas As New LayoutCanvas()
        videoCanvas.CanvasName = LC.CanvasName
        videoCanvas.CanvasWidth = LC.CanvasWidth
        videoCanvas.CanvasHeight = LC.CanvasHeight
        videoCanvas.BackgroundColor = LC.BackgroundColor
        videoCanvas.BackgroundImage = LC.BackgroundImage
        videoCanvas.BackgroundImagePadding = LC.BackgroundImagePadding
        videoCanvas.ValidOrientations = LC.ValidOrientations
        videoCanvas.ResizeBGImageToFit = LC.ResizeBGImageToFit

        'Layout for the video overlays
        Dim overlayCanvas As New LayoutCanvas()
        overlayCanvas.CanvasName = LC.CanvasName
        overlayCanvas.CanvasWidth = LC.CanvasWidth
        overlayCanvas.CanvasHeight = LC.CanvasHeight
        overlayCanvas.BackgroundColor = LayoutColor.TransparentColor
        overlayCanvas.ValidOrientations = LC.ValidOrientations
        overlayCanvas.ResizeBGImageToFit = LC.ResizeBGImageToFit

        'create shared overlay zone for the video content layout
        Dim SharedOverlayFileName As String = String.Format("{0}_sol.html", wd.baseName)
        ' Sized to the full canvas so the overlay page lines up with the page beneath it.
        Dim LZSharedOverlayZone As New LZSharedOverlay()
        LZSharedOverlayZone.Width = LC.CanvasWidth
        LZSharedOverlayZone.Height = LC.CanvasHeight
        LZSharedOverlayZone.OverlayFileName = SharedOverlayFileName
        LZSharedOverlayZone.Name = "Shared Overlay"

        For Each zone As LayoutZone In LC.LayoutZones
            If zone.VideoOverlay = True Then
                overlayCanvas.LayoutZones.Add(zone)
            Else
                videoCanvas.LayoutZones.Add(zone)
            End If
        Next
        ' Added last, so the overlay zone comes after every other zone in the main page.
        videoCanvas.LayoutZones.Add(LZSharedOverlayZone)

        'create the website for the shared overlay
        Dim newWd As WebsiteDef = wd.Copy()
        newWd.baseName = String.Format("{0}_sol", wd.baseName)
        newWd.HtmlTitle = "Shared Overlay"
        ' Both pages append to the same additionalFileList, so GenerateWebSite writes the files of
        ' both, and the overlay page itself, into one folder.
        Dim sharedOverlayHTML As String = GenerateWebPage(overlayCanvas, newWd, additionalFileList)
        Dim wf As WebFile = WebFile.CreateStringDataWebFile(SharedOverlayFileName, sharedOverlayHTML)
        additionalFileList.Add(wf)

        'create the website for the video content
        Return GenerateWebPage(videoCanvas, wd, additionalFileList)
    End Function
    ''' <summary>
    ''' Returns True only for these three family names; any other name, including one differing in
    ''' spacing, gives False.
    ''' </summary>
    Private Function IsMP7XXBuiltInFontFamily(ByVal fontFamilyName As String)
        Dim builtIn As Boolean = False
        Select Case fontFamilyName
            Case "DejaVu Sans"
                builtIn = True
            Case "DejaVu Serif"
                builtIn = True
            Case "DejaVu Sans Mono"
                builtIn = True
        End Select
        Return builtIn
    End Function

End Class

''' <summary>
''' Every option for one generated site; the defaults give a normal 1024 by 768 site named "html".
''' </summary>
Public Class WebsiteDef
    Public AbsoluteCoords As Boolean = True
    Public wsType As WebsiteCreator.WebSiteTypes = WebsiteCreator.WebSiteTypes.WEBSITE_NORMAL
    Public Height As Integer = WebsiteCreator.MP700_HEIGHT
    Public Width As Integer = WebsiteCreator.MP500_WIDTH
    Public LeftXOffset As Integer = 0
    Public TopYOffset As Integer = 0
    Public baseName As String = "html"
    Public HtmlTitle As String = "title"
    ''' <summary>
    ''' A bit mask of WebsiteCreator.BrowserOptions values, handed to zones as boptsMask.
    ''' </summary>
    Public BrowserOptions As Integer = WebsiteCreator.BrowserOptions.DIV_RENDERS_BORDER_ON_INSIDE
    Public EditModeAllZones As Boolean = False
    ''' <summary>
    ''' Holds zone names, matched against LayoutZone.Name when EditModeAllZones is False.
    ''' </summary>
    Public EditModeZones As New List(Of String)  '(layoutZone.Name)
    Public WebKitRotate90 As Boolean = False
    Public HideCursor As Boolean = True
    Public HideScrollbars As Boolean = True
    Public SharedOverlay As Boolean = False
    Public UseFontFace As Boolean = False

    ''' <summary>
    ''' Copies field by field, so a field added to the class must also be added here or copies will
    ''' carry its default.
    ''' </summary>
    Friend Function Copy() As WebsiteDef
        Dim res As New WebsiteDef()
        res.AbsoluteCoords = AbsoluteCoords
        res.wsType = wsType
        res.Height = Height
        res.Width = Width
        res.LeftXOffset = LeftXOffset
        res.TopYOffset = TopYOffset
        res.baseName = baseName
        res.HtmlTitle = HtmlTitle
        res.BrowserOptions = BrowserOptions
        res.EditModeAllZones = EditModeAllZones
        ' The list is a reference type, so the copy and the source share one EditModeZones list;
        ' changes through either show in both.
        res.EditModeZones = EditModeZones
        res.WebKitRotate90 = WebKitRotate90
        res.HideCursor = HideCursor
        res.HideScrollbars = HideScrollbars
        res.SharedOverlay = SharedOverlay
        res.UseFontFace = UseFontFace

        Return res

    End Function
End Class

Public Class WebsiteUtil
    ''' <summary>
    ''' Trims the name, drops parentheses and turns spaces into underscores; for example, " A (b) c
    ''' " becomes "A_b_c".
    ''' </summary>
    Public Shared Function WebSafeName(ByVal name As String) As String
        Dim res As String = name.Trim
        res = res.Replace("(", "")
        res = res.Replace(")", "")
        res = res.Replace(" ", "_")
        Return res
    End Function
    ''' <summary>
    ''' Only turns underscores back into spaces, so parentheses removed by WebSafeName are not
    ''' restored; "A_b_c" becomes "A b c".
    ''' </summary>
    Public Shared Function FromWebSafeName(ByVal websafename As String) As String
        Dim res As String
        res = websafename.Replace("_"c, " "c)
        Return res
    End Function
    ''' <summary>
    ''' An All value of -1 means the sides differ; for example, All 5 gives "padding:5px;",
    ''' otherwise all four sides are written on one line.
    ''' </summary>
    Public Shared Function MakePaddingStyle(ByVal pd As LayoutPadding) As String
        Dim res As String = ""
        If pd.All <> -1 Then
            res = "padding:" & pd.All & "px;"
        Else
            res = "padding-top:" & pd.Top & "px; padding-left:" & pd.Left & "px; padding-bottom:" & pd.Bottom & "px; padding-right:" & pd.Right & "px;"
        End If

        Return res
    End Function
    ''' <summary>
    ''' Same choice as MakePaddingStyle, but each declaration is indented by one space and ends with
    ''' CRLF, for use inside a CSS rule block.
    ''' </summary>
    Public Shared Function MakeCSSPaddingStyle(ByVal pd As LayoutPadding) As String
        Dim res As String = ""
        If pd.All <> -1 Then
            res = String.Format(" padding:{0}px;{1}", pd.All, vbCrLf)
        Else
            res = String.Format(" padding-top: {0}px;{1}", pd.Top, vbCrLf)
            res = res & String.Format(" padding-left: {0}px;{1}", pd.Left, vbCrLf)
            res = res & String.Format(" padding-bottom: {0}px;{1}", pd.Bottom, vbCrLf)
            res = res & String.Format(" padding-right: {0}px;{1}", pd.Right, vbCrLf)
        End If

        Return res
    End Function
    ''' <summary>
    ''' Returns an empty string when there is no image file name, even if a color is given.
    ''' Otherwise it emits the image, no-repeat and the background color.
    ''' </summary>
    Public Shared Function MakeCSSBackgroundWithImageStyle(ByVal bgFileName As String, ByVal bgColor As LayoutColor, ByVal bgPadding As LayoutPadding) As String
        Dim sb As New StringBuilder("")
        If bgFileName.Length <> 0 Then
            ' Names with spaces are quoted inside url() so the CSS still parses.
            If bgFileName.Contains(" ") = True Then
                sb.AppendFormat(" background-image: url(""{0}"");", bgFileName)
            Else
                sb.AppendFormat(" background-image: url({0});", bgFileName)
            End If
            sb.AppendLine()
            sb.AppendLine(" background-repeat: no-repeat;")
            sb.AppendFormat(" background-color: {0};", bgColor.ToHTMLHex)
            sb.AppendLine()
            ' Any All value other than 0, including -1, offsets the image by Left and Top; for
            ' example, Left 4 and Top 6 give "background-position: 4px 6px;".
            If bgPadding.All <> 0 Then
                sb.AppendFormat(" background-position: {0}px {1}px;", bgPadding.Left, bgPadding.Top)
                sb.AppendLine()
            End If
        Else
            Return ""
        End If
        Return sb.ToString
    End Function
    Public Shared Function MakeCSSBackgroundStyle(ByVal bgColor As LayoutColor) As String
        ' Transparent colors emit nothing, so the element shows whatever lies beneath it.
        If bgColor.IsTransparent Then
            Return ""
        End If
        Return String.Format(" background: {0};{1}", bgColor.ToHTMLHex, vbCrLf)
    End Function
    Public Shared Function MakeCSSBackgroundStyle(ByVal lgb As LayoutGradient) As String
        ' Vertical runs top to bottom; every other mode falls to the left-to-right gradient.
        If lgb.GradientMode = LayoutGradient.LayoutGradientMode.Vertical Then
            Return String.Format("background: -webkit-gradient(linear, center top, center bottom, from({0}), to({1}) );", lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex, vbCrLf)
        Else
            Return String.Format("background: -webkit-gradient(linear, left center, right center, from({0}), to({1}) );", lgb.StartColor.ToHTMLHex, lgb.EndColor.ToHTMLHex, vbCrLf)
        End If
    End Function

End Class

''' <summary>
''' A StringWriter whose Encoding property reports a chosen encoding instead of the UTF-16 a
''' StringWriter reports by default.
''' </summary>
Public Class XMLStringWriter
    Inherits StringWriter
    Private m_encoding As Encoding

    ''' <summary>
    ''' Lines written through this writer end with CRLF.
    ''' </summary>
    Public Sub New(ByVal encoding As Encoding)
        m_encoding = encoding
        NewLine = vbCrLf
    End Sub
    ''' <summary>
    ''' A consumer that reads Encoding, such as an XmlWriter writing its declaration, sees the
    ''' encoding given to the constructor.
    ''' </summary>
    Public Overrides ReadOnly Property Encoding() As Encoding
        Get
            Return m_encoding
        End Get
    End Property
End Class
