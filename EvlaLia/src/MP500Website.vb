' Builds a static HTML page from a LayoutCanvas and writes it, with its supporting files, into a
' "browser" folder under a chosen top-level directory. GenerateWebSite makes sure the video,
' image, playlist and browser subfolders exist, calls GenerateWebPage, then writes out every
' WebFile gathered along the way as text, a JPEG bitmap, a scaled image or a plain copy.
' GenerateWebPage scales canvas coordinates to the output size through one CoordConvert and
' collects styles, HTML, JavaScript pieces and extra files from each zone that implements
' IMP500Website. It then fills the placeholders of an embedded template. CreateJSCode orders the
' JavaScript pieces by kind and reports through JSCodeCreateInfo whether body load and unload
' handlers are needed, while the helper functions map canvas areas into video-resolution pixels or
' percentages using the same output size and offsets.
Imports System.Text
Imports System.IO

''' <summary>
''' Each instance carries the output geometry and video settings. GenerateWebPage passes the
''' instance itself to every zone's GetWebsiteComponents, so zones can read these public fields
''' while building their parts.
''' </summary>
Public Class MP500Website
    ''' <summary>
    ''' Target page size in pixels. Canvas coordinates are scaled to it, and the background image
    ''' div and its resized image use it too.
    ''' </summary>
    Public OutputHeight As Integer = 768
    Public OutputWidth As Integer = 1024

    ''' <summary>
    ''' These become the template's left and top margins. They are also added to converted browser X
    ''' and Y, but not to width or height, before mapping into video coordinates.
    ''' </summary>
    Public XOffset As Integer = 0
    Public YOffset As Integer = 0
    ''' <summary>
    ''' The relative helpers divide by these fields rather than by the vidRes arguments they
    ''' receive. A zero here turns the division into Infinity or NaN, and CInt then throws an
    ''' OverflowException.
    ''' </summary>
    Public VideoResolutionWidth As Integer = 1920
    Public VideoResolutionHeight As Integer = 1080
    Public MP500PlaylistName As String = "H2"

    ''' <summary>
    ''' Sets only the page geometry, so the video resolution and playlist name keep their default
    ''' values.
    ''' </summary>
    Public Sub New(ByVal XOffset As Integer, ByVal YOffset As Integer, ByVal OutputWidth As Integer, ByVal OutputHeight As Integer)
        Me.OutputHeight = OutputHeight
        Me.OutputWidth = OutputWidth
        Me.XOffset = XOffset
        Me.YOffset = YOffset

    End Sub

    Public Sub New(ByVal XOffset As Integer, ByVal YOffset As Integer, ByVal OutputWidth As Integer, ByVal OutputHeight As Integer, ByVal VideoResWidth As Integer, ByVal VideoResHeight As Integer, ByVal MP500PLName As String)
        Me.OutputHeight = OutputHeight
        Me.OutputWidth = OutputWidth
        Me.XOffset = XOffset
        Me.YOffset = YOffset
        Me.VideoResolutionWidth = VideoResWidth
        Me.VideoResolutionHeight = VideoResHeight
        Me.MP500PlaylistName = MP500PLName

    End Sub

    ''' <summary>
    ''' Leaves every field at its declared default: 1024x768 output, no offset, 1920x1080 video.
    ''' </summary>
    Public Sub New()
    End Sub


    ''' <summary>
    ''' Returns True only if every step succeeds. errMsg is ByRef and is either set or appended to
    ''' on failure, so callers should pass an empty string.
    ''' </summary>
    Public Function GenerateWebSite(ByVal LC As LayoutCanvas, ByVal baseName As String, ByVal TopLevelDir As String, ByVal HtmlTitle As String, ByRef errMsg As String) As Boolean
        Dim AdditionalFilesList As List(Of WebFile)
        Dim htmlText As String
        Dim htmlFilename As String
        Dim successFlag As Boolean = True

        ' The top-level directory has to exist already; only the subfolders below it are created
        ' here.
        If Not Directory.Exists(TopLevelDir) Then
            errMsg = "Directory not found"
            Return False
        End If
        ' Each subfolder is created only when it is missing, and the first creation failure ends
        ' the method.
        If Not Directory.Exists(Path.Combine(TopLevelDir, "video")) Then
            Try
                Directory.CreateDirectory(Path.Combine(TopLevelDir, "video"))
            Catch ex As Exception
                errMsg = "Failed to create video directory: " & ex.Message
                Return False

            End Try
        End If
        If Not Directory.Exists(Path.Combine(TopLevelDir, "image")) Then
            Try
                Directory.CreateDirectory(Path.Combine(TopLevelDir, "image"))
            Catch ex As Exception
                errMsg = "Failed to create image directory: " & ex.Message
                Return False
            End Try
        End If
        If Not Directory.Exists(Path.Combine(TopLevelDir, "playlist")) Then
            Try
                Directory.CreateDirectory(Path.Combine(TopLevelDir, "playlist"))
            Catch ex As Exception
                errMsg = "Failed to create playlist directory: " & ex.Message
                Return False
            End Try
        End If

        If Not Directory.Exists(Path.Combine(TopLevelDir, "browser")) Then
            Try
                Directory.CreateDirectory(Path.Combine(TopLevelDir, "browser"))
            Catch ex As Exception
                errMsg = "Failed to create browser directory: " & ex.Message
                Return False
            End Try
        End If


        ' GenerateWebPage fills this list through its ByRef parameter with every file the
        ' generated HTML refers to.
        AdditionalFilesList = New List(Of WebFile)
        htmlText = GenerateWebPage(LC, baseName, AdditionalFilesList, HtmlTitle)
        htmlFilename = Path.Combine(TopLevelDir, "browser", baseName & ".html")
        ' Any message that StringToFile put into errMsg is replaced by this generic one.
        If Not FileUtils.StringToFile(htmlText, htmlFilename, errMsg) Then
            errMsg = "Failed to write file " & htmlFilename
            Return False
        End If

        ' Write the additional files out
        For Each webf As WebFile In AdditionalFilesList
            Dim outFilename As String
            Dim justFilename As String

            ' Only the file-name part of OutputFileName is kept, so all extra files land flat in
            ' the browser folder. Two entries with the same name aim at the same path.
            justFilename = Path.GetFileName(webf.OutputFileName)
            outFilename = Path.Combine(TopLevelDir, "browser", justFilename)
            If webf.FileDataType = WebFile.fileDataTypes.string_data Then
                ' Passing a literal "" discards StringToFile's own error text; only the generic
                ' line is appended.
                If Not (FileUtils.StringToFile(webf.StringData, outFilename, "")) Then
                    errMsg &= "Failed to write " & outFilename & vbNewLine
                    successFlag = False
                End If
            ElseIf webf.FileDataType = WebFile.fileDataTypes.bitmap_object Then
                Dim tmpBmp As System.Drawing.Bitmap
                Dim msgx As String

                msgx = ""
                tmpBmp = webf.BitmapObj
                ' The resized copy replaces tmpBmp, and the WebFile's own bitmap is left
                ' untouched.
                If webf.ResizeableImage Then
                    tmpBmp = ImageScaler.ResizeImage(webf.ResizeWidth, webf.ResizeHeight, tmpBmp)
                End If
                Try
                    ' Saved as JPEG whatever extension outFilename carries.
                    tmpBmp.Save(outFilename, System.Drawing.Imaging.ImageFormat.Jpeg)
                Catch ex As Exception
                    msgx = ex.Message
                End Try
                ' Only a bitmap made by the resize is disposed here; the WebFile keeps ownership
                ' of BitmapObj.
                If tmpBmp IsNot webf.BitmapObj Then tmpBmp.Dispose()
                If msgx.Length <> 0 Then
                    errMsg = "Failed to write " & outFilename & vbNewLine
                    successFlag = False
                End If
            ElseIf webf.FileDataType = WebFile.fileDataTypes.existing_file Then
                If webf.ResizeableImage Then
                    ' A zero width or height is reported before ImageScaler is ever called.
                    If (webf.ResizeWidth = 0 OrElse webf.ResizeHeight = 0) Then
                        errMsg &= "Invalid height and width for " & webf.ExistingFileName & vbNewLine
                        successFlag = False
                    Else
                        If ImageScaler.ScaleImage(webf.ExistingFileName, outFilename, webf.ResizeWidth, webf.ResizeHeight) = False Then
                            errMsg &= "Failed to scale image " & webf.ExistingFileName & vbNewLine
                            successFlag = False
                        End If
                    End If
                Else
                    Try
                        ' File.Copy with overwrite replaces a target left by an earlier run.
                        File.Copy(webf.ExistingFileName, outFilename, True)
                    Catch ex As Exception
                        errMsg &= "Failed to copy image " & webf.ExistingFileName & vbNewLine
                        successFlag = False
                    End Try
                End If
            End If
            ' The loop stops at the first failed file. Files already written stay on disk.
            If successFlag = False Then
                Exit For
            End If
        Next

        Return successFlag
    End Function

    ''' <summary>
    ''' Builds the whole HTML document as a string. As a side effect it appends to
    ''' additionalFileList every file the page needs, and GenerateWebSite writes those files out
    ''' afterwards.
    ''' </summary>
    Private Function GenerateWebPage(ByVal LC As LayoutCanvas, ByVal baseName As String, _
                                     ByRef additionalFileList As List(Of WebFile), ByVal HtmlTitle As String) As String
        Dim cvtr As CoordConvert
        Dim templateHTML As String
        Dim fullHTML As String
        Dim JSFullCode As String
        Dim cumulativeStyles As String = ""
        Dim cumulativeHTML As String = ""
        Dim cumulativeJSx As New JSCodeCreateInfo
        Dim bodyAttributes As String = ""
        Dim jsComponentList As List(Of JSComponent)
        Dim output_size As LayoutSize
        Dim canvas_size As LayoutSize
        Dim zoneCount As Integer
        Dim z As LayoutZone
        Dim iwz As IMP500Website
        Dim zoneBaseName As String
        Dim websiteComponents As WebsiteComponents
        Dim newTextComp As String
        Dim newStyleComp As String
        Dim newBackStyle As String
        Dim tmpstr As String
        Dim outFilename As String
        Dim wfx As WebFile

        ' A single converter built from the canvas and output sizes is handed to every zone, so
        ' all zones scale their coordinates the same way.
        canvas_size = New LayoutSize(LC.CanvasWidth, LC.CanvasHeight)
        output_size = New LayoutSize(OutputWidth, OutputHeight)
        cvtr = New CoordConvert(canvas_size, output_size)
        jsComponentList = New List(Of JSComponent)

        Dim sb As StringBuilder
        ' The body rule sets the canvas background colour and removes scrollbars, margin and
        ' padding. Page placement then comes only from the template's margin placeholders.
        sb = New StringBuilder
        sb.AppendLine("body")
        sb.AppendLine("{")
        sb.AppendLine(String.Format(" background-color: {0};", LC.BackgroundColor.ToHTMLHex))
        sb.AppendLine(" overflow: hidden;")
        sb.AppendLine(" margin: 0px;")
        sb.AppendLine(" padding: 0px;")
        sb.AppendLine("}")
        sb.AppendLine()
        cumulativeStyles = sb.ToString

        ' The background div is emitted only when a background image file name is set. It covers
        ' the whole output area, anchored at 0,0.
        If LC.BackgroundImage.FileName.Length <> 0 Then
            tmpstr = "    <div style=""width:$WIDTH$px; height:$HEIGHT$px; $BACKGROUND_STYLE$ top: $TOPY$px; left: $LEFTX$px; position: absolute;"">" & vbNewLine & _
                    "    </div>" & vbNewLine
            tmpstr = tmpstr.Replace("$WIDTH$", CStr(OutputWidth))
            tmpstr = tmpstr.Replace("$HEIGHT$", CStr(OutputHeight))
            tmpstr = tmpstr.Replace("$TOPY$", CStr(0))
            tmpstr = tmpstr.Replace("$LEFTX$", CStr(0))
            newBackStyle = ""
            outFilename = ""
            ' The page's baseName is put in front of the image's own name. For example, baseName
            ' "lobby" with "C:\img\bg.png" gives "lobbybg.png", which is also the URL used in the
            ' style.
            outFilename = baseName & Path.GetFileName(LC.BackgroundImage.FileName)
            newBackStyle = "background-image:url(" & outFilename & "); background-repeat:no-repeat;"
            tmpstr = tmpstr.Replace("$BACKGROUND_STYLE$", newBackStyle)
            cumulativeHTML &= tmpstr
            ' The image is queued as a resizable existing-file entry, so GenerateWebSite scales it
            ' to the output size instead of copying it.
            wfx = WebFile.CreateResizableImageWebFile(LC.BackgroundImage.FileName, outFilename, OutputHeight, OutputWidth)
            additionalFileList.Add(wfx)
        End If


        ' Only zones that implement the interface use up a number. With baseName "lobby", the
        ' first and second such zones become "lobbyz1" and "lobbyz2", even if other zones sit
        ' between them.
        zoneCount = 1
        For Each z In LC.LayoutZones
            ' The check uses the interface by name. Zones without it add nothing to the page.
            If (IsNothing(z.GetType.GetInterface("IMP500Website")) = False) Then
                iwz = CType(z, IMP500Website)
                ' This base name is used to create the HTML div id and the html file name
                zoneBaseName = baseName & "z" & zoneCount
                zoneCount += 1
                websiteComponents = iwz.GetWebsiteComponents(Me, cvtr, zoneBaseName)
                newStyleComp = websiteComponents.styles
                ' Empty style blocks are skipped, and each non-empty one is followed by a newline.
                ' HTML is added in canvas zone order, so later zones come later in the document.
                If newStyleComp.Length <> 0 Then
                    cumulativeStyles += newStyleComp & vbNewLine
                End If
                newTextComp = websiteComponents.htmlText
                If newTextComp.Length <> 0 Then
                    cumulativeHTML += newTextComp
                End If
                jsComponentList.AddRange(websiteComponents.JSComponents)
                additionalFileList.AddRange(websiteComponents.AdditionalFiles)
            End If
        Next

        ' CreateJSCode fills cumulativeJSx, so it has to run before the body attributes are chosen
        ' below.
        JSFullCode = CreateJSCode(jsComponentList, cumulativeJSx)

        bodyAttributes = ""
        If cumulativeJSx.onloadRequired Then
            bodyAttributes &= " onload='loadPage();'"
        End If
        If cumulativeJSx.onunloadRequired Then
            bodyAttributes &= " onunload='unloadPage();'"
        End If

        ' Replace changes every occurrence of each token. Zone HTML is inserted last, so tokens
        ' inside it stay literal. Styles and script are inserted earlier, so tokens inside them
        ' would still be replaced by later steps. The title is inserted as is.
        templateHTML = EmbeddedResource.GetFile("base_html.txt", "")
        fullHTML = templateHTML.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(LC.CanvasName))
        fullHTML = fullHTML.Replace("$MYTITLE$", HtmlTitle)
        fullHTML = fullHTML.Replace("$INSERTED_STYLES$", cumulativeStyles)
        fullHTML = fullHTML.Replace("$INSERTED_JAVASCRIPT$", JSFullCode)
        fullHTML = fullHTML.Replace("$BODY_ATTRIBUTES$", bodyAttributes)
        fullHTML = fullHTML.Replace("$LEFTMARGIN$", CStr(XOffset))
        fullHTML = fullHTML.Replace("$TOPMARGIN$", CStr(YOffset))
        fullHTML = fullHTML.Replace("$INSERTED_ZONES$", cumulativeHTML)


        Return fullHTML

    End Function

    ' ----------------------------------------------------------------------------------------------------

    Public Shared Function CreateJSCode(ByVal jsList As List(Of JSComponent), ByRef createInfo As JSCodeCreateInfo) As String
        ' Groups the components by kind into one script. The order is variables, a blank line, the
        ' shared XML request chain code, functions, then loadPage and unloadPage. Within each kind
        ' the list order is kept, and kinds not tested below are dropped.
        Dim jsComp As JSComponent
        Dim tmp As String
        Dim b As Boolean
        Dim identifiedVariables As String
        Dim identifiedFunctions As String
        Dim timerCode As String
        Dim initCode As String
        Dim unloadCode As String
        Dim final As String

        identifiedVariables = ""
        identifiedFunctions = ""
        timerCode = ""
        initCode = ""
        unloadCode = ""

        ' This flag only records that some component wants the XML request chain. Those components
        ' produce no code of their own here; the embedded chain script is added once, however many
        ' of them there are.
        b = False
        For Each jsComp In jsList
            If jsComp.ComponentType = JSComponent.jscType.jsc_variable Then
                identifiedVariables &= jsComp.MakeJSCode()
            ElseIf jsComp.ComponentType = JSComponent.jscType.jsc_xml_request_chain Then
                b = True
            ElseIf jsComp.ComponentType = JSComponent.jscType.jsc_function Then
                identifiedFunctions &= jsComp.MakeJSCode()
            ElseIf jsComp.ComponentType = JSComponent.jscType.jsc_timer Then
                timerCode &= jsComp.MakeJSCode()
            ElseIf jsComp.ComponentType = JSComponent.jscType.jsc_init_code Then
                initCode &= jsComp.MakeJSCode()
            ElseIf jsComp.ComponentType = JSComponent.jscType.jsc_unload_code Then
                unloadCode &= jsComp.MakeJSCode()
            End If
        Next

        final = identifiedVariables
        final &= vbNewLine
        If b Then
            tmp = EmbeddedResource.GetFile("xml_request_chain_js.txt", "")
            final &= tmp
        End If

        final &= identifiedFunctions

        ' Timer code runs before init code inside loadPage. A single timer with no init code still
        ' creates loadPage and sets onloadRequired.
        tmp = timerCode & initCode
        If tmp.Length <> 0 Then
            final &= "function loadPage()" & vbNewLine
            final &= "{" & vbNewLine
            final &= tmp
            final &= "}" & vbNewLine
            ' The flags are only ever set to True here, never cleared, so a reused
            ' JSCodeCreateInfo keeps True values from an earlier call.
            createInfo.onloadRequired = True
        End If

        If unloadCode.Length <> 0 Then
            final &= "function unloadPage()" & vbNewLine
            final &= "{" & vbNewLine
            final &= unloadCode
            final &= "}" & vbNewLine
            createInfo.onunloadRequired = True
        End If

        Return final
    End Function

#Region "Helpers"

    ''' <summary>
    ''' Only exact, case-sensitive matches of the three generic names are mapped. Anything else,
    ''' such as "Arial" or "Serif", is returned unchanged.
    ''' </summary>
    Public Shared Function ConvertFontFamily(ByVal font_family As String) As String
        Dim ff As String = font_family

        If font_family = "sans-serif" Then
            ff = "Verdana"
        ElseIf font_family = "serif" Then
            ff = "Times New Roman"
        ElseIf font_family = "mono" Then
            ff = "Courier"
        End If
        Return ff
    End Function 'ConvertFontFamily

    ''' <summary>
    ''' Maps a zone's box in three steps: from canvas units to browser pixels via CoordConvert, then
    ''' adds XOffset and YOffset to the position only, then converts to video-resolution pixels with
    ''' the LZVideoMP500 helpers.
    ''' </summary>
    Public Function ComputeAbsoluteLayoutVideoAreas(ByVal canvasWidth As Integer, ByVal canvasHeight As Integer, _
                                                    ByVal vidResWidth As Integer, ByVal vidResHeight As Integer, ByVal lz As LZVideoMP500) As LayoutArea
        ' Convert lz.leftx to video coords, etc
        Dim ca As LayoutArea
        Dim cvtr As CoordConvert
        Dim canvas_size As LayoutSize
        Dim output_size As LayoutSize

        canvas_size = New LayoutSize(canvasWidth, canvasHeight)
        output_size = New LayoutSize(OutputWidth, OutputHeight)
        cvtr = New CoordConvert(canvas_size, output_size)
        ca = New LayoutArea

        ca.X = LZVideoMP500.BrowserToVideoX(cvtr.ConvertX(lz.LeftX) + XOffset, vidResWidth, 0)
        ca.Y = LZVideoMP500.BrowserToVideoY(cvtr.ConvertY(lz.TopY) + YOffset, vidResHeight, 0)
        ca.Width = LZVideoMP500.BrowserToVideoWidth(cvtr.ConvertWidth(lz.Width), vidResWidth)
        ca.Height = CInt(LZVideoMP500.BrowserToVideoHeight(cvtr.ConvertHeight(lz.Height), vidResHeight))

        Return ca
    End Function

 
    ''' <summary>
    ''' Expresses the absolute video box as whole percentages of VideoResolutionWidth and
    ''' VideoResolutionHeight.
    ''' </summary>
    Public Function ComputeRelativeLayoutVideoAreas(ByVal canvasWidth As Integer, ByVal canvasHeight As Integer, _
                                                    ByVal vidResWidth As Integer, ByVal vidResHeight As Integer, ByVal lz As LZVideoMP500) As LayoutArea
        ' Convert lz.leftx to Video Area relative coord percentages
        Dim la, relative_la As LayoutArea

        ' first get absolute LA in video resolution coords
        la = ComputeAbsoluteLayoutVideoAreas(canvasWidth, canvasHeight, vidResWidth, vidResHeight, lz)

        relative_la = New LayoutArea
        ' The "/" operator divides in floating point and CInt rounds to the nearest integer, with
        ' halves going to even. For example, X 960 over 1920 gives 50, and X 25 over 1920 gives
        ' 1.302, which becomes 1.
        relative_la.X = CInt((la.X * 100) / VideoResolutionWidth)
        relative_la.Y = CInt((la.Y * 100) / VideoResolutionHeight)
        relative_la.Width = CInt((la.Width * 100) / VideoResolutionWidth)
        relative_la.Height = CInt((la.Height * 100) / VideoResolutionHeight)

        Return relative_la
    End Function

    ''' <summary>
    ''' Overload for a plain LayoutArea, using the same conversion steps as the zone version above.
    ''' </summary>
    Public Function ComputeAbsoluteLayoutVideoAreas(ByVal canvasWidth As Integer, ByVal canvasHeight As Integer, _
                                                    ByVal vidResWidth As Integer, ByVal vidResHeight As Integer, ByVal la As LayoutArea) As LayoutArea
        ' Convert la.X to video coords, etc
        Dim new_la As LayoutArea
        Dim cvtr As CoordConvert
        Dim canvas_size As LayoutSize
        Dim output_size As LayoutSize

        canvas_size = New LayoutSize(canvasWidth, canvasHeight)
        output_size = New LayoutSize(OutputWidth, OutputHeight)
        cvtr = New CoordConvert(canvas_size, output_size)
        new_la = New LayoutArea
        new_la.X = LZVideoMP500.BrowserToVideoX(cvtr.ConvertX(la.X) + XOffset, vidResWidth, 0)
        new_la.Y = LZVideoMP500.BrowserToVideoY(cvtr.ConvertY(la.Y) + YOffset, vidResHeight, 0)
        new_la.Width = LZVideoMP500.BrowserToVideoWidth(cvtr.ConvertWidth(la.Width), vidResWidth)
        new_la.Height = CInt(LZVideoMP500.BrowserToVideoHeight(cvtr.ConvertHeight(la.Height), vidResHeight))

        Return new_la
    End Function

     
    ''' <summary>
    ''' Percentage form of the LayoutArea overload, with the same rounding as the zone version.
    ''' </summary>
    Public Function ComputeRelativeLayoutVideoAreas(ByVal canvasWidth As Integer, ByVal canvasHeight As Integer, _
                                                    ByVal vidResWidth As Integer, ByVal vidResHeight As Integer, ByVal la As LayoutArea) As LayoutArea
        ' Convert la.X to Video Area relative coord percentages
        Dim new_la, relative_la As LayoutArea

        ' first get absolute LA in video resolution coords
        new_la = ComputeAbsoluteLayoutVideoAreas(canvasWidth, canvasHeight, vidResWidth, vidResHeight, la)

        relative_la = New LayoutArea
        relative_la.X = CInt((new_la.X * 100) / VideoResolutionWidth)
        relative_la.Y = CInt((new_la.Y * 100) / VideoResolutionHeight)
        relative_la.Width = CInt((new_la.Width * 100) / VideoResolutionWidth)
        relative_la.Height = CInt((new_la.Height * 100) / VideoResolutionHeight)

        Return relative_la
    End Function


#End Region


    ''' <summary>
    ''' Everything one zone contributes to a page. GenerateWebPage reads Length on both strings and
    ''' calls AddRange on both lists without null checks, so the initializers and the constructor
    ''' must keep them non-null.
    ''' </summary>
    Public Class WebsiteComponents
        Public htmlText As String = ""
        Public styles As String = ""
        Public JSComponents As List(Of JSComponent)
        Public AdditionalFiles As List(Of WebFile)

        Public Sub New()
            JSComponents = New List(Of JSComponent)
            AdditionalFiles = New List(Of WebFile)
        End Sub
    End Class

    ''' <summary>
    ''' Filled in by CreateJSCode and read by GenerateWebPage to decide whether the body tag gets
    ''' onload and onunload calls.
    ''' </summary>
    Public Class JSCodeCreateInfo
        Public onloadRequired As Boolean = False
        Public onunloadRequired As Boolean = False

    End Class
End Class
