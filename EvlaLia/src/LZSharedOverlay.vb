' Builds the web output for a layout zone that hosts a shared overlay. The output has three parts:
' an absolutely positioned CSS box, an HTML fragment taken from an embedded template, and
' JavaScript that points at an overlay HTML file and starts it during page init. Both website
' entry points run the same chain of private builders: HTML, styles, JS components, then
' additional files. They differ in the overlay file name they pass. The MP700 path derives the
' name from the output prefix and the zone name, while CreateWebsiteComponents uses the
' OverlayFileName property set through the extended-property methods. In the editor the zone is
' drawn as a half-transparent text placeholder.
Imports System.Text

Public Class LZSharedOverlay
    Inherits LayoutZone
    Implements IExternalReferences
    Implements IMP700Website
    Implements IWebsiteCreator
    ''' <summary>
    ''' Descriptors shown by the property editor. The descriptor's initial value is captured in the
    ''' constructor, when OverlayFileName has not been assigned yet.
    ''' </summary>
    Private PropList As New List(Of LayoutZoneProperty)
    Public OverlayFileName As String

    Public Sub New()
        PropList.Add(New LayoutZoneProperty("Overlay File Name", "Output", GetType(String), OverlayFileName,
                                                "Name of the overlay file to call from plugin."))
    End Sub
    ''' <summary>
    ''' The rule targets object elements inside the div whose id is the web-safe zone name, the same
    ''' id the HTML template receives through $WPC_NAME$. z-index 9999 keeps the overlay above the
    ''' other zones' boxes. outputFilePrefix is not read here.
    ''' </summary>
    Private Function GeneratedStyles(cc As CoordConvert, outputFilePrefix As String) As String
        Dim sbStyle As New StringBuilder("")

        sbStyle.AppendLine()
        sbStyle.AppendLine(String.Format("div#{0} object", WebsiteUtil.WebSafeName(Name)))
        sbStyle.AppendLine("{")
        sbStyle.AppendLine(" padding: 0px;")
        sbStyle.AppendLine(String.Format(" color: {0};", ForegroundColor.ToHTMLHex))
        sbStyle.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
        sbStyle.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height)))
        sbStyle.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY)))
        sbStyle.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX)))
        sbStyle.AppendLine(String.Format(" position: absolute;"))
        sbStyle.AppendLine(String.Format(" z-index:9999;"))
        sbStyle.AppendLine("}")
        Return sbStyle.ToString

    End Function
    ''' <summary>
    ''' String.Replace substitutes every occurrence of $WPC_NAME$, so the template can use the zone
    ''' id as often as it needs to.
    ''' </summary>
    Private Function GeneratedHTML(cc As CoordConvert, outputFilePrefix As String) As String
        Dim templateFName As String = "mp700_overlay_html.txt"
        Dim template As String
        Dim qs As String = ""
        template = EmbeddedResource.GetFile(templateFName, qs)

        template = template.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Name))

        Return template
    End Function

    Public Overrides Sub AddToGraphicsPanel(gp As LayoutGraphicsPanel, cc As CoordConvert)
        Dim t As New LZText
        t.BackgroundColor = BackgroundColor
        t.ForegroundColor = ForegroundColor
        t.TopY = TopY
        t.LeftX = LeftX
        t.Height = Height
        t.Width = Width
        t.Name = Name
        t.Opacity = 0.5
        t.Text = "Shared Overlay"
        t.AddToGraphicsPanel(gp, cc)
    End Sub
    ''' <summary>
    ''' The list is created and returned empty, so this zone never adds files to the export.
    ''' </summary>
    Private Function GetAdditionalFileList(cc As CoordConvert, outputFilePrefix As String, overlayFileName As String) As List(Of WebFile)
        Dim flist As New List(Of WebFile)


        Return flist

    End Function
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        ' no external files
        Return New List(Of ExternalFileRef)
    End Function

    Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' nothing to do here
    End Sub

    Public Function GetWebsiteComponents(website As MP700Website, cc As CoordConvert, outputFilePrefix As String) As MP700Website.WebsiteComponents Implements IMP700Website.GetWebsiteComponents
        Dim wc As New MP700Website.WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = GeneratedStyles(cc, outputFilePrefix)

        ' Example: with the prefix "out/" and a web-safe name "Promo", the file name becomes
        ' "out/olPromo.html".
        Dim overlayFileName As String = outputFilePrefix & "ol" & WebsiteUtil.WebSafeName(Name) & ".html"
        wc.JSComponents = GetJSComponents(cc, overlayFileName)
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix, overlayFileName)

        Return wc
    End Function

    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)


    End Sub

    ''' <summary>
    ''' Returns two components: the function code taken from the overlay template, and init code
    ''' that calls it.
    ''' </summary>
    Private Function GetJSComponents(cc As CoordConvert, overlayFileName As String) As List(Of JSComponent)
        Dim jsl As New List(Of JSComponent)


        Dim wpcName As String = WebsiteUtil.WebSafeName(Name)

        ' add function
        ' always the same regardless of number of images
        Dim jscFuncs As New JSCFunctions
        ' NOTE: $PLUGIN_OPACITY$ would be passed into the html parameters from plugin
        Dim template As String
        Dim qs As String = ""
        ' The template receives the overlay file name, the zone id and an opacity value. Each
        ' placeholder is replaced everywhere it appears.
        template = EmbeddedResource.GetFile("mp700_overlay_js.txt", qs)
        template = template.Replace("$OVERLAY_HTML_FILE$", overlayFileName)
        template = template.Replace("$WPC_NAME$", wpcName)
        template = template.Replace("$PLUGIN_OPACITY$", 0)    ' temporary
        jscFuncs.AppendCode(template)
        jsl.Add(jscFuncs)

        ' add init code
        Dim jsci As New JSCInitCode
        Dim initCode As String = ""

        ' For the zone "Promo" this emits "playHtmlTag_Promo();" followed by CRLF, so the function
        ' template must define playHtmlTag_$WPC_NAME$ for the call to resolve.
        initCode = String.Format("playHtmlTag_{0}();{1}", wpcName, vbCrLf)
        jsci.SetCode(initCode)
        jsl.Add(jsci)

        Return jsl
    End Function

    Public Overrides Function SupportsExtendedProperties() As Boolean
        Return True
    End Function
    Public Overrides Sub SetExtendedProperty(name As String, value As Object)
        ' Names other than "Overlay File Name" are ignored silently.
        Select Case name
            Case "Overlay File Name"
                OverlayFileName = CType(value, String)

        End Select
    End Sub
    Public Overrides Function GetExtendedPropertyDescriptors() As List(Of LayoutZoneProperty)
        Return PropList
    End Function
    ''' <summary>
    ''' Properties whose current value is Nothing are left out of the dictionary, so an unset
    ''' OverlayFileName produces an empty result.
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
            Case "Overlay File Name"
                o = OverlayFileName

        End Select
        Return o
    End Function

    ''' <summary>
    ''' HTML and styles are always built. JavaScript is skipped for the HTML preview type, so the
    ''' preview shows only the static box.
    ''' </summary>
    Public Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer, cc As CoordConvert, outputFilePrefix As String, EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim wc As New WebsiteComponents

        wc.htmlText = GeneratedHTML(cc, outputFilePrefix)
        wc.styles = GeneratedStyles(cc, outputFilePrefix)

        If websiteType <> WebsiteCreator.WebSiteTypes.WEBSITE_HTML_PREVIEW Then
            wc.JSComponents = GetJSComponents(cc, OverlayFileName)
        End If
        wc.AdditionalFiles = GetAdditionalFileList(cc, outputFilePrefix, OverlayFileName)

        Return wc
    End Function

End Class
