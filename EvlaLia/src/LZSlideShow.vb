' Turns a layout zone into a rotating image slide show for several website targets and draws its
' preview in the editor. Each image becomes its own absolutely positioned div named
' <zone>_<index>. Only the first div is placed at the zone's top; the rest are parked above the
' page. The slideshow JavaScript then uses a repeating timer, a current-index variable and an
' array of div ids to move divs between the parked top and the visible top. GeneratedStyles and
' GetAdditionalFileList build the same output path for each image, so each CSS background refers
' to the file the export writes. Editor properties are read and written by name, and Duration is
' converted between seconds and TimerMS.
Imports System.Text

Public Class LZSlideShow
    Inherits LayoutZone
    Implements IMP500Website
    Implements IExternalReferences
    Implements IMP700Website
    Implements IWebsiteCreator
    Public ImageList As New List(Of LayoutImage)
    Public ImagePadding As New LayoutPadding(0)
    ''' <summary>
    ''' Rotation interval in milliseconds. The editor shows it in seconds, so the default appears as
    ''' 20.5.
    ''' </summary>
    Public TimerMS As Integer = 20500
    Public ResizeToFit As Boolean = True
    Public MaintainAspectRatio As Boolean = True
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0
    Public BorderSize As Integer = 0
    ''' <summary>
    ''' Each descriptor's display value is captured in the constructor from the field defaults.
    ''' Duration is entered as TimerMS / 1000.
    ''' </summary>
    Private PropList As New List(Of LayoutZoneProperty)

    Public Sub New()

        PropList.Add(New LayoutZoneProperty("Background Color", "Background Options", GetType(LayoutColor), BackgroundColor,
                                            "Background color."))

        PropList.Add(New LayoutZoneProperty("Image List", "Images", GetType(List(Of LayoutImage)), ImageList,
                                            "List of images for slide show."))

        PropList.Add(New LayoutZoneProperty("Auto Resize", "Images", GetType(Boolean), ResizeToFit,
    "True to resize the images to fit zone."))

        PropList.Add(New LayoutZoneProperty("Duration", "Images", GetType(Integer), TimerMS / 1000,
    "Time to rotate images in seconds."))

        PropList.Add(New LayoutZoneProperty("Border Radius", "Style Options", GetType(Integer), BorderRadius,
    "Radius of corners in pixels. (round corners) "))

        PropList.Add(New LayoutZoneProperty("Opacity", "Style Options", GetType(Double), Opacity,
"How much the background shows through the zone. (0.0=transparent to 1.0=fully opaque)"))

        PropList.Add(New LayoutZoneProperty("Border Size", "Style Options", GetType(Integer), BorderSize,
"Border size in pixels."))

        PropList.Add(New LayoutZoneProperty("Video Overlay", "Overlay Options", GetType(Boolean), VideoOverlay,
     "Set true if this zone is to be shown on top of the video zone."))

    End Sub

    Private Function GetImageID() As String
        Return "img" & WebsiteUtil.WebSafeName(Name)
    End Function
    ''' <summary>
    ''' wsType decides how borders affect size. Only WEBSITE_MP700 keeps the full converted size.
    ''' Any other value, including the -1 passed by the MP500 path, subtracts the converted border
    ''' widths.
    ''' </summary>
    Private Function GeneratedStyles(cc As CoordConvert, outputFilePrefix As String, wsType As WebsiteCreator.WebSiteTypes) As String
        Dim sbStyle As New StringBuilder("")
        Dim brd As New LayoutPadding(BorderSize)
        If ImageList.Count <> 0 Then
            Dim ind As Integer = 0
            Dim fpath As String = ""
            For Each li As LayoutImage In ImageList
                sbStyle.AppendLine()
                sbStyle.AppendLine(String.Format("div#{0}_{1}", WebsiteUtil.WebSafeName(Name), ind))
                sbStyle.AppendLine("{")
                sbStyle.AppendLine(" padding: 0px;")
                ' The VB Integer-to-Boolean conversion makes any non-zero length true, so an image
                ' with an empty FileName falls through to a plain background.
                If li.FileName.Length Then
                    ' The image index is put before the file name part, so two images with the same
                    ' name in different folders get separate output paths.
                    fpath = outputFilePrefix + ind.ToString() + "_" + System.IO.Path.GetFileName(li.FileName)
                    sbStyle.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(fpath, BackgroundColor, New LayoutPadding(0)))

                Else

                    sbStyle.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
                End If
                sbStyle.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
                sbStyle.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
                ' Only the first image starts in view. For example, a converted height of 200
                ' parks the others at top -300, the same value the JS template receives as
                ' $OLD_TOP$.
                If ind = 0 Then
                    sbStyle.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
                Else
                    sbStyle.AppendLine(String.Format(" top: {0}px;", -(cc.ConvertHeight(Height) + 100)))
                End If
                sbStyle.AppendLine(String.Format(" position: absolute;"))
                sbStyle.AppendLine(String.Format(" display: table;"))
                Dim cbrd As LayoutPadding = cc.ConvertPadding(brd)
                ' A converted border of 0 keeps the full size. Example for non-MP700 output: width
                ' 400 with a 5px border on each side gives width 390.
                Select Case cbrd.All
                    Case 0
                        sbStyle.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
                        sbStyle.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
                    Case Else
                        ' borders subtract out from the size of the actual element
                        ' except on MP700 - there this would subtract out of the total size because the width parameter affects the element being shown
                        ' and would change to something less than the available area
                        If wsType = WebsiteCreator.WebSiteTypes.WEBSITE_MP700 Then
                            sbStyle.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
                            sbStyle.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
                        Else
                            sbStyle.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width) - (cbrd.Left + cbrd.Right)))
                            sbStyle.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height) - (cbrd.Top + cbrd.Bottom)))
                        End If

                        ' When All is -1 the four sides are written separately with their own
                        ' widths. Otherwise one border shorthand uses the common width. Both use
                        ' the background colour.
                        If cbrd.All = -1 Then
                            sbStyle.AppendLine(String.Format(" border-left: {0}px solid {1};", cbrd.Left, BackgroundColor.ToHTMLHex))
                            sbStyle.AppendLine(String.Format(" border-right: {0}px solid {1};", cbrd.Right, BackgroundColor.ToHTMLHex))
                            sbStyle.AppendLine(String.Format(" border-top: {0}px solid {1};", cbrd.Top, BackgroundColor.ToHTMLHex))
                            sbStyle.AppendLine(String.Format(" border-bottom: {0}px solid {1};", cbrd.Bottom, BackgroundColor.ToHTMLHex))
                        Else
                            sbStyle.AppendLine(String.Format(" border: {0}px solid {1};", cbrd.All, BackgroundColor.ToHTMLHex))
                        End If
                End Select


                If BorderRadius <> 0 Then
                    ' The radius is scaled with ConvertX, so it follows horizontal scaling only.
                    sbStyle.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(BorderRadius)))
                End If

                If Opacity < 1.0 Then
                    ' InvariantCulture keeps the decimal point as '.', so CSS stays valid on
                    ' systems whose culture uses a comma.
                    sbStyle.AppendLine(String.Format(" opacity: {0};", Opacity.ToString(Globalization.CultureInfo.InvariantCulture)))
                End If
                sbStyle.AppendLine("}")
                sbStyle.AppendLine()
                ind += 1
            Next
        Else
            ' With no images, one div named after the zone alone is emitted, always in view. This
            ' matches the single-div HTML branch.
            sbStyle.AppendLine()
            sbStyle.AppendLine(String.Format("div#{0}", WebsiteUtil.WebSafeName(Name)))
            sbStyle.AppendLine("{")
            sbStyle.Append(WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor))
            sbStyle.AppendLine(" padding: 0px;")
            sbStyle.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
            sbStyle.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
            sbStyle.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
            sbStyle.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
            sbStyle.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))

            sbStyle.AppendLine(String.Format(" position: absolute;"))
            sbStyle.AppendLine(String.Format(" display: table;"))

            sbStyle.AppendLine("}")
            sbStyle.AppendLine()
        End If

        Return sbStyle.ToString
    End Function


    ''' <summary>
    ''' Returns a String typed as Object. With images, there is one copy of the panel template per
    ''' image, each id suffixed with its index to match the CSS selectors. Without images, there is
    ''' one copy using the bare zone name.
    ''' </summary>
    Private Function GeneratedHTML(cc As CoordConvert, outputFilePrefix As String) As Object
        Dim sbHTML As String
        Dim singleTemplate As String
        Dim templateFName As String = "panel_html.txt"
        Dim template As String
        Dim qs As String = ""
        template = EmbeddedResource.GetFile(templateFName, qs)
        sbHTML = ""
        If ImageList.Count <> 0 Then
            Dim ind As Integer = 0
            Dim fpath As String = ""
            For Each li As LayoutImage In ImageList
                singleTemplate = template
                singleTemplate = singleTemplate.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name) & "_" & ind)
                sbHTML = sbHTML & singleTemplate & vbCrLf
                ind += 1
            Next
        Else
            template = template.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))
            sbHTML = template
        End If


        Return sbHTML
    End Function

    ''' <summary>
    ''' Output order is: the timer, the shared variables, then the function template. The names
    ''' timer_&lt;zone&gt;, currentImg_&lt;zone&gt; and imgId_&lt;zone&gt; tie these pieces to the
    ''' code inside slideshow_js.txt.
    ''' </summary>
    Private Function GetJSComponents(cc As CoordConvert, outputFilePrefix As String) As List(Of JSComponent)
        Dim jsl As New List(Of JSComponent)


        Dim wpcName As String = WebsiteUtil.WebSafeName(Name)
        ' add timer
        Dim jtmr = New JSCTimer
        jtmr.HandlerName = "timer_" & wpcName
        jtmr.TimerMS = TimerMS
        jtmr.OneTime = False
        jsl.Add(jtmr)

        ' add current cue
        Dim svs As New JSCSharedVars
        ' The index starts at 0, matching the image whose div GeneratedStyles places in view.
        svs.AddVar("currentImg_" & wpcName, "0")

        ' add array of images
        Dim imgIdArray As String = "[" & Chr(34)
        Dim imgInd As Integer = 0
        For Each li As LayoutImage In ImageList
            If imgInd <> 0 Then
                imgIdArray = imgIdArray & Chr(34) & "," & Chr(34)
            End If
            imgIdArray = imgIdArray & wpcName & "_" & imgInd

            imgInd += 1
        Next
        imgIdArray = imgIdArray & Chr(34) & "]"
        svs.AddVar("imgId_" & wpcName, imgIdArray)
        jsl.Add(svs)

        ' add function
        ' always the same regardless of number of images
        Dim jscFuncs As New JSCFunctions
        ' slide show flash
        Dim template As String
        Dim qs As String = ""
        template = EmbeddedResource.GetFile("slideshow_js.txt", qs)
        template = template.Replace("$WPC_NAME$", wpcName)
        ' Both tops are converted with the same formulas GeneratedStyles uses, so the script moves
        ' each div exactly between its parked position and its visible position.
        template = template.Replace("$OLD_TOP$", -(cc.ConvertHeight(Height) + 100))
        template = template.Replace("$NEW_TOP$", cc.ConvertY(TopY))
        jscFuncs.AppendCode(template)
        jsl.Add(jscFuncs)

        Return jsl
    End Function

    ''' <summary>
    ''' Produces one WebFile per image, in list order. It returns an empty list when there are no
    ''' images.
    ''' </summary>
    Private Function GetAdditionalFileList(cc As CoordConvert, outputFilePrefix As String) As List(Of WebFile)

        Dim brd As New LayoutPadding(BorderSize)
        Dim flist As New List(Of WebFile)
        Dim wf As WebFile
        Dim fpath As String = ""
        Dim imgHeight As Integer = 0
        Dim imgWidth As Integer = 0
        Dim ind As Integer = 0
        For Each li As LayoutImage In ImageList
            ' adjust height and width for border and / or padding

            If brd.All <> 0 Then
                ' border subtracts out from inside 
                imgHeight = cc.ConvertHeight(Height - (brd.Top + brd.Bottom))
                imgWidth = cc.ConvertWidth(Width - (brd.Left + brd.Right))
            Else
                imgHeight = cc.ConvertHeight(Height)
                imgWidth = cc.ConvertWidth(Width)
            End If

            ' This must stay identical to the path built in GeneratedStyles, or the CSS background
            ' will name a file that is never written.
            fpath = outputFilePrefix + ind.ToString() + "_" + System.IO.Path.GetFileName(li.FileName)
            ind += 1
            ' With ResizeToFit the image is written resized to the inner zone size. Otherwise it
            ' is copied as is.
            If ResizeToFit Then
                wf = WebFile.CreateResizableImageWebFile(li.FileName, fpath, imgHeight, imgWidth)
                flist.Add(wf)
            Else
                wf = WebFile.CreateWebFile(li.FileName, fpath)
                flist.Add(wf)
            End If

        Next

        Return flist

    End Function
    ' IMP500Website Interface
    Public Function GetWebsiteComponents(website As MP500Website, cc As CoordConvert, outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
        Dim wc As New MP500Website.WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        ' -1 is not WEBSITE_MP700, so MP500 styles subtract border widths from the element size.
        wc.styles = GeneratedStyles(cc, outputFilePrefix, -1)
        wc.JSComponents = GetJSComponents(cc, outputFilePrefix)
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return wc
    End Function

    Public Overrides Sub AddToGraphicsPanel(gp As LayoutGraphicsPanel, cc As CoordConvert)

        ' Only the first image is previewed. Coordinates, border width and radius are all
        ' converted to panel scale first.
        Dim left As Integer = cc.ConvertX(LeftX)
        Dim top As Integer = cc.ConvertY(TopY)
        Dim iheight As Integer = cc.ConvertHeight(Height)
        Dim iwidth As Integer = cc.ConvertWidth(Width)
        Dim bwidth = cc.ConvertWidth(BorderSize)
        Dim bradius = cc.ConvertWidth(BorderRadius)
        If ImageList.Count <> 0 Then
            If ResizeToFit Then
                gp.AddImagePanelWithBorder(left, top, iwidth, iheight, ImageList(0), LayoutGraphicsPanel.imageResizeMode.width_and_height, LayoutGraphicsPanel.imageAlign.center,
                                           BackgroundColor.ToSystemColor(), bradius, bwidth, Opacity)

            Else
                Try
                    Using bmImage As New System.Drawing.Bitmap(ImageList(0).FileName)
                        ' The bitmap's pixel size is treated as relative to a 1024x768 layout and
                        ' scaled to the panel's size. Example: if NewSize were 512x384, a 200x100
                        ' image would be drawn at 100x50.
                        Dim ogSize As New LayoutSize(1024, 768)
                        Dim tcc As New CoordConvert(ogSize, cc.NewSize)
                        iheight = tcc.ConvertHeight(bmImage.Height)
                        iwidth = tcc.ConvertWidth(bmImage.Width)
                    End Using

                    ' Any failure in this block, such as a missing or unreadable file, leaves the
                    ' zone undrawn.
                    gp.AddImagePanelWithBorder(left, top, iwidth, iheight, ImageList(0), LayoutGraphicsPanel.imageResizeMode.width_and_height, LayoutGraphicsPanel.imageAlign.center,
                                               BackgroundColor.ToSystemColor(), bradius, bwidth, Opacity)
                Catch ex As Exception

                End Try
            End If

        Else
            ' With no images, only a coloured panel with the zone's border, radius and opacity is
            ' drawn.
            gp.AddPanelWithBorder(left, top, iwidth, iheight, BackgroundColor.ToSystemColor, bradius, bwidth, Opacity)
        End If
    End Sub

    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim lfer As New List(Of ExternalFileRef)
        If ImageList.Count <> 0 Then
            Dim imgId As Integer = 0
            Dim efr As ExternalFileRef
            For Each img In ImageList
                ' The names "Image 0", "Image 1" and so on encode the list index. SetExternalRef
                ' parses that index back.
                efr = New ExternalFileRef("Image " & imgId, img.FileName)
                imgId += 1
                lfer.Add(efr)
            Next
        End If
        Return lfer
    End Function

    Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' find image from name
        If efr.Name.Contains("Image") Then
            ' Example: for "Image 3" the substring after the last space is " 3". Integer.TryParse
            ' accepts the leading space and yields 3, which is then range-checked against
            ' ImageList.
            Dim sp As Integer = efr.Name.LastIndexOf(" "c)
            If sp <> -1 Then
                Dim indStr As String = efr.Name.Substring(sp)
                Dim indNum As Integer = -1
                If Integer.TryParse(indStr, indNum) Then
                    If indNum >= 0 AndAlso indNum < ImageList.Count Then
                        Dim imgToChange As LayoutImage = ImageList(indNum)
                        ' The LayoutImage in the list is changed in place, so no new list is
                        ' assigned.
                        imgToChange.FileName = efr.FileName
                    End If
                End If
            End If
        End If
    End Sub

    ' IMP700Website Interface
    Public Function GetWebsiteComponents(website As MP700Website, cc As CoordConvert, outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        Dim wc As New MP700Website.WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        ' Passing WEBSITE_MP700 keeps borders from shrinking the element size.
        wc.styles = GeneratedStyles(cc, outputFilePrefix, WebsiteCreator.WebSiteTypes.WEBSITE_MP700)
        wc.JSComponents = GetJSComponents(cc, outputFilePrefix)
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return wc
    End Function

    Public Overrides Function SupportsExtendedProperties() As Boolean
        Return True
    End Function
    Public Overrides Sub SetExtendedProperty(name As String, value As Object)
        Select Case name
            Case "Background Color"
                Me.BackgroundColor = CType(value, LayoutColor)
            Case "Image List"
                ' The list is replaced by reference with the editor's object.
                Me.ImageList = CType(value, List(Of LayoutImage))
            Case "Auto Resize"
                Me.ResizeToFit = CType(value, Boolean)
            ' "Image Padding" has no descriptor in PropList, but it can still be set and read by
            ' name.
            Case "Image Padding"
                Me.ImagePadding = CType(value, LayoutPadding)
            Case "Duration"
                ' Seconds become milliseconds. Example: 2.5 becomes 2500. Non-whole results are
                ' rounded by the Integer conversion.
                Me.TimerMS = CType(value * 1000, Integer)
            Case "Border Radius"
                Me.BorderRadius = CType(value, Integer)
            Case "Opacity"
                ' Assigned with an implicit conversion to Double.
                Me.Opacity = value
            Case "Border Size"
                Me.BorderSize = CType(value, Integer)
            Case "Video Overlay"
                Me.VideoOverlay = CType(value, Boolean)
        End Select
    End Sub
    Public Overrides Function GetExtendedPropertyDescriptors() As List(Of LayoutZoneProperty)
        Return PropList
    End Function
    ''' <summary>
    ''' Only names present in PropList are collected, and values that are Nothing are skipped.
    ''' </summary>
    Public Overrides Function GetExtendedPropertyValues() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)
        For Each lep As LayoutZoneProperty In PropList
            Dim o As Object = GetExtendedPropertyValue(lep.Name)
            If Not IsNothing(o) Then
                dict.Add(lep.Name, o)
            End If
        Next
        Return dict
    End Function

    Public Overrides Function GetExtendedPropertyValue(name As String) As Object
        Dim o As Object = Nothing
        Select Case name
            Case "Background Color"
                o = Me.BackgroundColor
            Case "Image List"
                o = Me.ImageList
            Case "Auto Resize"
                o = Me.ResizeToFit
            Case "Image Padding"
                o = ImagePadding
            Case "Duration"
                ' Returned in seconds using floating-point division. Example: 20500 becomes 20.5.
                o = TimerMS / 1000
            Case "Border Radius"
                o = BorderRadius
            Case "Opacity"
                o = Opacity
            Case "Border Size"
                o = BorderSize
            Case "Video Overlay"
                o = Me.VideoOverlay
        End Select
        Return o
    End Function

    ''' <summary>
    ''' Styles use the requested site type, so only MP700 keeps the full size when a border is set.
    ''' The HTML preview type gets no JavaScript, so only the first image stays visible.
    ''' </summary>
    Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim wc As New WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = GeneratedStyles(cc, outputFilePrefix, websiteType)

        If websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            wc.JSComponents = GetJSComponents(cc, outputFilePrefix)
        End If
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix)

        Return wc
    End Function
End Class
