' Turns a LayoutCanvas into a single HTML page, plus the media files that go with it, for an MP700
' output of a set pixel size. GenerateWebSite creates the video, image, playlist and browser
' folders and then calls GenerateWebSiteNoSubDirs with the browser folder. That method calls
' GenerateWebPage and then writes each WebFile that was collected. GenerateWebPage builds the body
' style and an optional background, asks each zone that implements IMP700Website for its
' WebsiteComponents, and merges their styles, HTML, script pieces and files. CreateJSCode then
' orders the script and reports through JSCodeCreateInfo whether the body needs onload or onunload
' handlers.
Imports System.Drawing
Imports System.IO
Imports System.Text

Public Class MP700Website
    ''' <summary>
    ''' The defaults give a 1366 by 768 page shifted 20 pixels down. OutputWidth and OutputHeight
    ''' set the target size for the coordinate converter and the size of any background.
    ''' </summary>
    Public OutputHeight As Integer = 768
    Public OutputWidth As Integer = 1366
    Public XOffset As Integer = 0
    Public YOffset As Integer = 20
    ''' <summary>
    ''' Each zone receives this instance in GetWebsiteComponents, so these public settings are open
    ''' to zones. The defaults are 1920 by 1080 and an empty playlist path.
    ''' </summary>
    Public VideoResolutionWidth As Integer = 1920
    Public VideoResolutionHeight As Integer = 1080
    Public MP700PlaylistFile As String = ""

    ''' <summary>
    ''' Each overload sets only the values it takes and the rest keep their field defaults. This one
    ''' leaves the video resolution at 1920 by 1080 and the playlist path empty.
    ''' </summary>
    Public Sub New(ByVal XOffset As Integer, ByVal YOffset As Integer, ByVal OutputWidth As Integer, ByVal OutputHeight As Integer)
        Me.OutputHeight = OutputHeight
        Me.OutputWidth = OutputWidth
        Me.XOffset = XOffset
        Me.YOffset = YOffset
    End Sub

    Public Sub New(ByVal XOffset As Integer, ByVal YOffset As Integer, ByVal OutputWidth As Integer, ByVal OutputHeight As Integer, ByVal MP700PLPath As String)
        Me.OutputHeight = OutputHeight
        Me.OutputWidth = OutputWidth
        Me.XOffset = XOffset
        Me.YOffset = YOffset
        Me.MP700PlaylistFile = MP700PLPath
    End Sub

    Public Sub New(ByVal XOffset As Integer, ByVal YOffset As Integer, ByVal OutputWidth As Integer, ByVal OutputHeight As Integer, ByVal VideoResWidth As Integer, ByVal VideoResHeight As Integer, ByVal MP700PLPath As String)
        Me.OutputHeight = OutputHeight
        Me.OutputWidth = OutputWidth
        Me.XOffset = XOffset
        Me.YOffset = YOffset
        Me.VideoResolutionWidth = VideoResWidth
        Me.VideoResolutionHeight = VideoResHeight
        Me.MP700PlaylistFile = MP700PLPath
    End Sub

    ''' <summary>
    ''' Keeps every default: offsets 0 and 20, and output 1366 by 768.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Inside this class the name WebsiteComponents resolves to this nested type, not to the
    ''' top-level class with the same fields, so the ccList declaration in GenerateWebPage uses this
    ''' one.
    ''' </summary>
    Public Class WebsiteComponents
        Public htmlText As String = ""
        Public styles As String = ""
        Public JSComponents As List(Of JSComponent) = New List(Of JSComponent)
        Public AdditionalFiles As List(Of WebFile) = New List(Of WebFile)
    End Class
    'This function generates a single page of html for all components. It does not generate subdirectories for media. 
    'If you want to generate the MP700 website including subdirectories for media, use the GenerateWebSite function, and pass it a top level directory to
    'put everything in. 
    Public Function GenerateWebSiteNoSubDirs(ByVal LC As LayoutCanvas, ByVal baseName As String, ByVal TopLevelDir As String, ByVal HtmlTitle As String, ByRef errMsg As String) As Boolean
        ' ret starts True and turns False on the first failed file. errMsg collects the messages,
        ' and the loop stops after that file.
        Dim ret As Boolean = True
        If (Directory.Exists(TopLevelDir) = False) Then

            errMsg = String.Format("Directory not found: {0}", TopLevelDir)
            Return False
        End If

        'find the file name and additional file names
        'Return a list of files that should accompany this page.
        Dim moreFiles As New List(Of WebFile)
        ' GenerateWebPage fills moreFiles with the background and zone files while it builds the
        ' HTML, so the page text and its file list come from one pass.
        Dim strContents As String = GenerateWebPage(LC, baseName, moreFiles, HtmlTitle)
        ' With baseName "main" and TopLevelDir "C:\out", the page is written to C:\out\main.html.
        Dim pageFileName As String = String.Format("{0}\{1}.html", TopLevelDir, baseName)
        If FileUtils.StringToFile(strContents, pageFileName, errMsg) = False Then
            errMsg = "Failed to write file " + pageFileName
            Return False
        End If

        For Each extraFile As WebFile In moreFiles
            'File path is always top level dir
            Dim outputFilePath As String
            Dim jpegFileName As String
            ' Only the file-name part of OutputFileName is kept, so "media\a.jpg" becomes
            ' TopLevelDir\a.jpg. This matches the flat url names that GenerateWebPage writes into
            ' the page, such as the background name prefixed with baseName.
            jpegFileName = Path.GetFileName(extraFile.OutputFileName)
            outputFilePath = TopLevelDir & "\" + jpegFileName

            If extraFile.FileDataType = WebFile.fileDataTypes.string_data Then
                If FileUtils.StringToFile(extraFile.StringData, outputFilePath, "") = False Then
                    errMsg = errMsg + "Failed to write " + outputFilePath + vbNewLine
                    ret = False
                End If
            ElseIf (extraFile.FileDataType = WebFile.fileDataTypes.bitmap_object) Then
                Dim bitMapError As String = ""
                Dim outImage As Bitmap = extraFile.BitmapObj
                If (extraFile.ResizeableImage = True) Then
                    outImage = ImageScaler.ResizeImage(extraFile.ResizeWidth, extraFile.ResizeHeight, outImage)
                End If
                Try
                    ' Bitmaps are always saved as JPEG, whatever extension the output name
                    ' carries.
                    outImage.Save(outputFilePath, System.Drawing.Imaging.ImageFormat.Jpeg)
                Catch ex As Exception
                    bitMapError = ex.Message
                Finally
                    ' If ResizeImage returned a different object, only that object is disposed.
                    ' The WebFile's own BitmapObj is never disposed here.
                    If (outImage IsNot extraFile.BitmapObj) Then
                        outImage.Dispose()
                    End If
                End Try
                If (bitMapError.Length <> 0) Then
                    errMsg = "Failed to write " + outputFilePath + vbNewLine
                    ret = False
                End If
            ElseIf (extraFile.FileDataType = WebFile.fileDataTypes.existing_file) Then
                If (extraFile.ResizeableImage = True) Then
                    ' A resizable existing file needs both sizes to be nonzero. A zero in either
                    ' one is reported as an error and no scaling is done.
                    If ((extraFile.ResizeWidth = 0) OrElse (extraFile.ResizeHeight = 0)) Then
                        errMsg = errMsg & "Invalid height and width for " & extraFile.ExistingFileName & vbNewLine
                        ret = False
                    Else
                        If (File.Exists(extraFile.ExistingFileName)) Then
                            If (ImageScaler.ScaleImageMaintainFormat(extraFile.ExistingFileName, outputFilePath, extraFile.ResizeWidth, extraFile.ResizeHeight) = False) Then
                                errMsg = errMsg & "Failed to scale image " & extraFile.ExistingFileName & vbNewLine
                                ret = False
                            End If
                        Else
                            errMsg = errMsg + "File not found: " & extraFile.ExistingFileName & vbNewLine
                            ret = False
                        End If

                    End If
                Else 'file is a video or not resizeable image
                    Try
                        ' File.Copy is called with overwrite, so generating again into a folder
                        ' that already holds the file replaces it.
                        File.Copy(extraFile.ExistingFileName, outputFilePath, True)
                    Catch ex As Exception
                        errMsg = errMsg & "Failed to copy image " & extraFile.ExistingFileName & vbNewLine
                        ret = False
                    End Try
                End If
            End If 'extrafile.filetype
            ' This is checked after each file, so one failure stops the rest of the files from
            ' being written. Files written before it stay on disk.
            If (ret = False) Then
                Exit For
            End If
        Next
        Return ret

    End Function

    'Create a website in subdirectories of TopLevelDir
    'On return, the website will have all requires subdirectories and all files.
    Public Function GenerateWebSite(ByVal LC As LayoutCanvas, ByVal baseName As String, ByVal TopLevelDir As String, ByVal HtmlTitle As String, ByRef errMsg As String) As Boolean
        Dim ret As Boolean = True
        If (Directory.Exists(TopLevelDir) = False) Then
            errMsg = "Directory not found"
            Return False
        End If
        ' Each subfolder is created only if it is missing, so calling this again on the same
        ' top-level directory reuses the folders. A failure to create one returns at once with the
        ' exception text.
        If (Directory.Exists(TopLevelDir + "\video") = False) Then
            Try
                Directory.CreateDirectory(TopLevelDir + "\video")
            Catch ex As Exception
                errMsg = "Failed to create video directory: " + ex.Message
                Return False
            End Try
        End If
        If (Directory.Exists(TopLevelDir + "\image") = False) Then
            Try
                Directory.CreateDirectory(TopLevelDir + "\image")
            Catch ex As Exception
                errMsg = "Failed to create image directory: " + ex.Message
                Return False
            End Try
        End If
        If (Directory.Exists(TopLevelDir + "\playlist") = False) Then
            Try
                Directory.CreateDirectory(TopLevelDir + "\playlist")
            Catch ex As Exception
                errMsg = "Failed to create playlist directory: " + ex.Message
                Return False
            End Try
        End If
        If (Directory.Exists(TopLevelDir + "\browser") = False) Then
            Try
                Directory.CreateDirectory(TopLevelDir + "\browser")
            Catch ex As Exception
                errMsg = "Failed to create browser directory: " + ex.Message
                Return False
            End Try
        End If

        ' Only the browser folder receives output: the page and every accompanying file are
        ' written flat into TopLevelDir\browser.
        Return GenerateWebSiteNoSubDirs(LC, baseName, TopLevelDir + "\browser", HtmlTitle, errMsg)
    End Function

    'Generate a html webpage for layoutcanvas LC
    Private Function GenerateWebPage(ByVal LC As LayoutCanvas, ByVal baseName As String, ByRef additionalFileList As List(Of WebFile), ByVal HtmlTitle As String) As String
        Dim styles As String = ""
        Dim htmlTemplate As String
        Dim JSTemplate As String = ""
        Dim bodyAttributes As String

        Dim zonesHTML As String = ""

        Dim jsCodInf As New JSCodeCreateInfo

        Dim stylesString As String

        ' The converter is built from the canvas size and the output size, and each zone receives
        ' it.
        Dim fromSize As New LayoutSize(LC.CanvasWidth, LC.CanvasHeight)
        Dim ToSize As New LayoutSize(Me.OutputWidth, Me.OutputHeight)
        Dim MyCoordConvert As New CoordConvert(fromSize, ToSize)

        Dim vcListJS As New List(Of JSComponent)
        Dim sb As New StringBuilder

        ' The base body rule sets the canvas colour, hides overflow and removes margin and
        ' padding. Zone style blocks are appended after it.
        sb.AppendLine("body")
        sb.AppendLine("{")
        sb.AppendLine(String.Format(" background-color: {0};", LC.BackgroundColor.ToHTMLHex()))
        sb.AppendLine(" overflow: hidden;")
        sb.AppendLine(" margin: 0px;")
        sb.AppendLine(" padding: 0px;")
        sb.AppendLine("}")
        sb.AppendLine()
        styles = sb.ToString()
        ' A background is added only when the canvas names an image. It is an absolutely
        ' positioned div at 0,0 with the full output size, placed ahead of all zone HTML.
        If (LC.BackgroundImage.FileName.Length <> 0) Then
            Dim bkgndHTML As String
            Dim bkImageInsert As String
            Dim bkStyleInsert As String
            Dim bkgWFile As WebFile
            bkgndHTML = "    <div style=""width:$WIDTH$px; height:$HEIGHT$px; $BACKGROUND_STYLE$ top: $TOPY$px; left: $LEFTX$px; position: absolute;"">" + vbNewLine
            bkgndHTML = bkgndHTML + "    </div>" + vbNewLine
            bkgndHTML = bkgndHTML.Replace("$WIDTH$", OutputWidth)
            bkgndHTML = bkgndHTML.Replace("$HEIGHT$", OutputHeight)
            bkgndHTML = bkgndHTML.Replace("$TOPY$", 0)
            bkgndHTML = bkgndHTML.Replace("$LEFTX$", 0)

            bkImageInsert = ""
            bkStyleInsert = ""
            ' The url is baseName plus the source file name, so "main" and "C:\img\bg.png" give
            ' "mainbg.png". The WebFile uses the same name as its output name, so the written file
            ' matches the url.
            bkImageInsert = baseName & Path.GetFileName(LC.BackgroundImage.FileName)
            bkStyleInsert = "background-image:url(" + bkImageInsert + "); " + "background-repeat:no-repeat;"
            bkgndHTML = bkgndHTML.Replace("$BACKGROUND_STYLE$", bkStyleInsert)
            zonesHTML = zonesHTML + bkgndHTML
            ' The image is queued as an existing file resized to OutputWidth by OutputHeight,
            ' which is the size of the div.
            bkgWFile = WebFile.CreateResizableImageWebFile(LC.BackgroundImage.FileName, bkImageInsert, OutputHeight, OutputWidth)
            additionalFileList.Add(bkgWFile)
        End If

        Dim myWebsite As IMP700Website
        Dim LayoutZone As LayoutZone
        Dim counter As Integer = 1
        Dim z_id As String
        Dim inHTML As String
        Dim ccList As WebsiteComponents

        For Each LayoutZone In LC.LayoutZones
            ' Zones that do not implement IMP700Website are skipped and take no id.
            If (IsNothing(LayoutZone.GetType.GetInterface("IMP700Website")) = False) Then
                myWebsite = CType(LayoutZone, IMP700Website)
                ' Ids are numbered only across contributing zones. With baseName "main", the first
                ' two such zones get "mainz1" and "mainz2", whatever other zones sit between them.
                z_id = baseName & "z" & counter
                counter = counter + 1
                ccList = myWebsite.GetWebsiteComponents(Me, MyCoordConvert, z_id)
                stylesString = ccList.styles
                ' Empty style and HTML blocks are skipped, and each style block gets its own
                ' trailing newline.
                If (stylesString.Length <> 0) Then
                    styles = styles & stylesString & ControlChars.NewLine
                End If

                inHTML = ccList.htmlText
                If (inHTML.Length <> 0) Then
                    zonesHTML = zonesHTML & inHTML
                End If
                ' Script pieces and files are gathered in zone order. The script is assembled
                ' once, after the loop, so the shared request-chain script appears only once.
                vcListJS.AddRange(ccList.JSComponents)
                additionalFileList.AddRange(ccList.AdditionalFiles)

            End If
        Next

        ' CreateJSCode fills jsCodInf, so its flags are read only after this call.
        JSTemplate = CreateJSCode(vcListJS, jsCodInf)

        bodyAttributes = ""
        ' The onload and onunload attributes are added only when CreateJSCode emitted the matching
        ' function, so the body never calls a loadPage or unloadPage that does not exist.
        If (jsCodInf.onloadRequired = True) Then
            bodyAttributes = bodyAttributes & " onload='loadPage();'"
        End If
        If (jsCodInf.onunloadRequired = True) Then
            bodyAttributes = bodyAttributes & " onunload='unloadPage();'"
        End If

        ' Placeholders in the embedded template are replaced one after another. The canvas name
        ' passes through WebSafeName, while the title is inserted as given and the integer margins
        ' are converted to text.
        htmlTemplate = EmbeddedResource.GetFile("base_html_MP700.txt", "")
        htmlTemplate = htmlTemplate.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(LC.CanvasName))
        htmlTemplate = htmlTemplate.Replace("$MYTITLE$", HtmlTitle)
        htmlTemplate = htmlTemplate.Replace("$INSERTED_STYLES$", styles)
        htmlTemplate = htmlTemplate.Replace("$INSERTED_JAVASCRIPT$", JSTemplate)
        htmlTemplate = htmlTemplate.Replace("$BODY_ATTRIBUTES$", bodyAttributes)
        htmlTemplate = htmlTemplate.Replace("$LEFTMARGIN$", XOffset)
        htmlTemplate = htmlTemplate.Replace("$TOPMARGIN$", YOffset)
        htmlTemplate = htmlTemplate.Replace("$INSERTED_ZONES$", zonesHTML)

        Return htmlTemplate
    End Function

    ''' <summary>
    ''' Groups the script pieces by type and emits them in a fixed order: variables, a blank line,
    ''' the shared request-chain script, functions, and then the loadPage and unloadPage wrappers.
    ''' Components of any other type are ignored.
    ''' </summary>
    Private Function CreateJSCode(ByVal jsList As List(Of JSComponent), ByRef createInfo As JSCodeCreateInfo) As String
        Dim retJS As String = ""
        Dim insertJS As String
        Dim variableJS As String = ""
        Dim functionJS As String = ""
        Dim initJS As String = ""
        Dim unloadJS As String = ""
        Dim timerJS As String = ""
        Dim hasChains As Boolean = False
        For Each js As JSComponent In jsList
            If (js.ComponentType = JSComponent.jscType.jsc_variable) Then
                variableJS = variableJS & js.MakeJSCode
            ElseIf (js.ComponentType = JSComponent.jscType.jsc_xml_request_chain) Then
                hasChains = True
            ElseIf (js.ComponentType = JSComponent.jscType.jsc_function) Then
                functionJS = functionJS + js.MakeJSCode
            ElseIf (js.ComponentType = JSComponent.jscType.jsc_timer) Then
                timerJS = timerJS & js.MakeJSCode
            ElseIf (js.ComponentType = JSComponent.jscType.jsc_init_code) Then
                initJS = initJS & js.MakeJSCode
            ElseIf (js.ComponentType = JSComponent.jscType.jsc_unload_code) Then
                unloadJS = unloadJS & js.MakeJSCode
            End If

        Next

        retJS = variableJS
        retJS = retJS + vbNewLine
        If (hasChains = True) Then
            insertJS = EmbeddedResource.GetFile("xml_request_chain_js.txt", "")
            retJS = retJS & insertJS
        End If

        retJS = retJS & functionJS

        ' Timer code runs before init code inside loadPage, whatever their order in jsList.
        insertJS = timerJS & initJS
        If (insertJS.Length <> 0) Then
            retJS = retJS + "function loadPage()" + vbNewLine + "{" + vbNewLine
            retJS = retJS + insertJS
            retJS = retJS + "}" + vbNewLine
            ' The flags are set only here, and only when the wrapper body is nonempty.
            createInfo.onloadRequired = True
        End If
        If (unloadJS.Length <> 0) Then
            retJS = retJS + "function unloadPage()" + vbNewLine + "{" + vbNewLine
            retJS = retJS + unloadJS
            retJS = retJS + "}" + vbNewLine
            createInfo.onunloadRequired = True
        End If


        Return retJS

    End Function

    ''' <summary>
    ''' This is passed by reference into CreateJSCode. Both flags start False, so a page with no
    ''' timer, init or unload code gets no body handlers.
    ''' </summary>
    Private Class JSCodeCreateInfo
        Public onloadRequired As Boolean = False
        Public onunloadRequired As Boolean = False
    End Class


End Class
