' Turns a layout zone that is only a colored area with an optional background image into output
' for three website builders and for a graphics panel. GeneratedHTML fills a markup template with
' the zone's converted position, size, colors and background style. GetAdditionalFileList lists
' the image file to resize and copy alongside that markup. The three website entry points build
' their result from these two helpers, so a change to either one changes every website output. The
' external reference methods let callers read and rewrite the image path under the single name
' "BackgroundImage".
Imports System
Imports System.Drawing
Imports System.Collections.Generic

Public Class LZPanel
    Inherits LayoutZone
    Implements IMP500Website, IExternalReferences, IMP700Website, IWebsiteCreator

    ''' <summary>
    ''' An empty FileName means no image; every method here checks FileName.Length before using the
    ''' image.
    ''' </summary>
    Public BackgroundImage As New LayoutImage
    ''' <summary>
    ''' Insets the image from the zone edges, in the same units as the zone's coordinates until
    ''' AdjustCoordinates converts it.
    ''' </summary>
    Public BackgroundImagePadding As New LayoutPadding(0)


    ''' <summary>
    ''' Builds the zone's markup by substituting placeholders in an embedded template; cc maps
    ''' layout coordinates to output pixels, and outputFilePrefix is put before the image's bare
    ''' file name so the url matches the file that GetAdditionalFileList writes.
    ''' </summary>
    Private Function GeneratedHTML(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Const HTML_FILE As String = "panel_html.txt"
        Dim backStyleCode As String
        Dim backImageFile As String
        Dim html As String

        ' String.Replace swaps every occurrence, so a placeholder used several times in the
        ' template is filled everywhere.
        html = EmbeddedResource.GetFile(HTML_FILE, "")
        html = html.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Me.Name))
        html = html.Replace("$FGCOLOR$", Me.ForegroundColor.ToHTMLHex)
        html = html.Replace("$WIDTH$", cc.ConvertWidth(Me.Width))
        html = html.Replace("$HEIGHT$", cc.ConvertHeight(Me.Height))
        html = html.Replace("$TOPY$", cc.ConvertY(Me.TopY))
        html = html.Replace("$LEFTX$", cc.ConvertX(Me.LeftX))
        backStyleCode = ""
        If Me.BackgroundImage.FileName.Length Then
            ' With prefix "site_" and FileName "C:\img\bg.png", Path.GetFileName gives "bg.png",
            ' so the url is "site_bg.png".
            backImageFile = outputFilePrefix & System.IO.Path.GetFileName(Me.BackgroundImage.FileName)
            ' With no padding the image starts at the zone's corner; otherwise the top and left
            ' padding, converted with cc, become a background-position offset, and the background
            ' color fills the uncovered space.
            If Me.BackgroundImagePadding.All = 0 Then
                backStyleCode = String.Format("background-image:url({0}); background-repeat:no-repeat; background-color:{1};", backImageFile, Me.BackgroundColor.ToHTMLHex)
            Else
                'we cannot do a resizable image here because the css padding will be wrong
                backStyleCode = String.Format("background-image:url({0}); background-repeat:no-repeat; " & _
                                              "background-position:{1}px {2}px; background-color:{3};", backImageFile, _
                                              cc.ConvertX(Me.BackgroundImagePadding.Left), _
                                              cc.ConvertY(Me.BackgroundImagePadding.Top), _
                                              Me.BackgroundColor.ToHTMLHex)
            End If
        ElseIf Me.BackgroundColor.IsTransparent Then
            ' A transparent color with no image produces no background rule at all, leaving the
            ' placeholder empty.
            backStyleCode = ""
        Else
            backStyleCode = "background:" & Me.BackgroundColor.ToHTMLHex & ";"
        End If
        html = html.Replace("$BACKGROUND_STYLE$", backStyleCode)

        Return html
    End Function


#Region "IMP500Website Implementation"
    Public Function GetWebsiteComponents(ByVal website As MP500Website, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As MP500Website.WebsiteComponents Implements IMP500Website.GetWebsiteComponents
        Dim wpc As New MP500Website.WebsiteComponents

        ' The styles are empty and the JS list is empty but not Nothing, so callers can iterate it
        ' without a null check.
        wpc.htmlText = Me.GeneratedHTML(cc, outputFilePrefix)
        wpc.styles = ""
        wpc.JSComponents = New List(Of JSComponent)
        wpc.AdditionalFiles = Me.GetAdditionalFileList(cc, outputFilePrefix)
        Return wpc
    End Function
#End Region

#Region "IMP700Website Implementation"
    Public Function GetWebsiteComponents(ByVal website As MP700Website, ByVal cc As CoordConvert, _
                                         ByVal outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        Dim wpc As New MP700Website.WebsiteComponents

        wpc.htmlText = Me.GeneratedHTML(cc, outputFilePrefix)
        wpc.styles = ""
        wpc.JSComponents = New List(Of JSComponent)
        wpc.AdditionalFiles = Me.GetAdditionalFileList(cc, outputFilePrefix)

        Return wpc
    End Function
#End Region
    ''' <summary>
    ''' Override this method used by Most zones during report generation.
    ''' </summary>
    ''' <param name="gp">LayoutGraphicsPanel object to draw the zone on.</param>
    ''' <param name="cc">CoordConvert</param>
    ''' <remarks>This is just a background image if any</remarks>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As LayoutGraphicsPanel, ByVal cc As CoordConvert)
        Dim zoneW, zoneH, zoneX, zoneY As Integer
        Dim bgPadding As LayoutPadding

        ' The fill covers the whole converted zone rectangle; the image goes inside it, shrunk by
        ' the converted padding on each side.
        zoneX = cc.ConvertX(Me.LeftX)
        zoneY = cc.ConvertY(Me.TopY)
        zoneH = cc.ConvertHeight(Me.Height)
        zoneW = cc.ConvertWidth(Me.Width)
        gp.AddBlankPanel(zoneX, zoneY, zoneW, zoneH, Me.BackgroundColor.ToSystemColor)
        If Me.BackgroundImage.FileName.Length Then
            bgPadding = Me.BackgroundImagePadding.ConvertCoordinates(cc)
            ' With zoneX 10, zoneW 200, left padding 5 and right padding 15, the image panel
            ' starts at x 15 and is 180 wide, stretched in both directions and centered.
            gp.AddImagePanel(zoneX + bgPadding.Left, zoneY + bgPadding.Top, zoneW - (bgPadding.Left + bgPadding.Right), _
                             zoneH - (bgPadding.Top + bgPadding.Bottom), Me.BackgroundImage, LayoutGraphicsPanel.imageResizeMode.width_and_height, _
                             LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor)
        End If
    End Sub

    ''' <summary>
    ''' Returns at most one entry, the background image to be resized and written under the same
    ''' prefixed name that GeneratedHTML puts in its url; with no image the list is empty.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of WebFile)
        Dim afiles As New List(Of WebFile)
        Dim wf As WebFile
        Dim w, h As Integer

        If Me.BackgroundImage.FileName.Length Then
            If Me.BackgroundImagePadding.All Then
                ' Padding is subtracted in layout units before conversion: a Height of 100 with
                ' top 5 and bottom 10 gives ConvertHeight(85).
                h = cc.ConvertHeight(Me.Height - (Me.BackgroundImagePadding.Top + Me.BackgroundImagePadding.Bottom))
                w = cc.ConvertWidth(Me.Width - (Me.BackgroundImagePadding.Left + Me.BackgroundImagePadding.Right))
            Else
                h = cc.ConvertHeight(Me.Height)
                w = cc.ConvertWidth(Me.Width)
            End If
            wf = WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName, outputFilePrefix & System.IO.Path.GetFileName(Me.BackgroundImage.FileName), h, w)
            afiles.Add(wf)
        End If
        Return afiles
    End Function

#Region "IExternalReferences Implementation"
    ''' <summary>
    ''' Reports the background image path under the name "BackgroundImage", or an empty list when no
    ''' image is set.
    ''' </summary>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of EvlaLia.ExternalFileRef) Implements EvlaLia.IExternalReferences.GetExternalRefs
        Dim refs As New List(Of ExternalFileRef)
        Dim efr As ExternalFileRef

        If Me.BackgroundImage.FileName.Length Then
            efr = New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            refs.Add(efr)
        End If
        Return refs
    End Function

    Public Sub SetExternalRef(ByVal efr As EvlaLia.ExternalFileRef) Implements EvlaLia.IExternalReferences.SetExternalRef
        ' Only the name that GetExternalRefs emits is recognized, so a reference read there and
        ' written back updates the image path; other names are ignored.
        If efr.Name = "BackgroundImage" Then
            Me.BackgroundImage.FileName = efr.FileName
        End If
    End Sub
#End Region

    Public Overloads Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        ' The base call converts the zone's own coordinates; the padding is then replaced with a
        ' converted copy so it stays in the same units as the zone.
        Me.BackgroundImagePadding = Me.BackgroundImagePadding.ConvertCoordinates(cc)
    End Sub


#Region "IWebsiteCreator Implementation"
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, _
                                            ByVal cc As CoordConvert, ByVal outputFilePrefix As String, _
                                            ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim comps As New WebsiteComponents

        ' Produces the same markup and file list as the two GetWebsiteComponents methods;
        ' websiteType, boptsMask and EditMode do not affect the result.
        comps.htmlText = Me.GeneratedHTML(cc, outputFilePrefix)
        comps.styles = ""
        comps.JSComponents = New List(Of JSComponent)
        comps.AdditionalFiles = Me.GetAdditionalFileList(cc, outputFilePrefix)
        Return comps
    End Function
#End Region

End Class
