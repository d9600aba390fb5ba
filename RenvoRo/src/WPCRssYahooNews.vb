Option Explicit On
Option Strict On

''' <summary>
''' Shows one RSS item at a time inside a single div and advances to the next item on each timer
''' tick. Every setting is stored as a named option through AddOption and read back through
''' GetOptionValue.
''' </summary>
Public Class WPCRssYahooNews
    Inherits WebPageComponent

    ''' <summary>
    ''' An empty div whose id is the component name. The generated script replaces its innerHTML.
    ''' </summary>
    Private Const baseHTMLText As String = "" +
"<div id=""$WPC_NAME$"" align=""left"">" & vbCrLf &
"</div>" & vbCrLf
    ''' <summary>
    ''' Each member's ToString is the option key, so renaming a member changes the stored key.
    ''' </summary>
    Private Enum Opts
        timer_ms
        rss_feed_file
        font_family
        font_size
        font_weight
        font_style
    End Enum
#Region " Publics "
    ''' <summary>
    ''' The interval of the feed timer, in milliseconds. The stored object is converted with CInt on
    ''' each read.
    ''' </summary>
    Public Property TimerMS() As Integer
        Get
            Return CInt(GetOptionValue(Opts.timer_ms.ToString))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.timer_ms.ToString, Value)
        End Set
    End Property
    ''' <summary>
    ''' Either a URL or a local path. GetJSComponents and GetAdditionalFileList both branch on
    ''' whether it starts with "http".
    ''' </summary>
    Public Property RssFeedXMLFile() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.rss_feed_file.ToString))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.rss_feed_file.ToString, Value)
        End Set
    End Property

    Public Property FontFamily() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_family.ToString))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.font_family.ToString, Value)
        End Set
    End Property
    Public Property FontSize() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_size.ToString))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.font_size.ToString, Value)
        End Set
    End Property
    Public Property FontWeight() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_weight.ToString))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.font_weight.ToString, Value)
        End Set
    End Property
    Public Property FontStyle() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_style.ToString))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.font_style.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' Sets the template and registers the six options that the properties read. The defaults are a
    ''' 20500 ms interval, an empty feed, and sans-serif 20px normal text.
    ''' </summary>
    Public Sub New()
        mHTMLText = baseHTMLText
        Dim opt As New WPCOption(Opts.timer_ms.ToString, "TIMER_MS", CObj(20500), CObj(20500))
        AddOption(opt)
        opt = New WPCOption(Opts.rss_feed_file.ToString, "RSS_FILE", "", "")
        AddOption(opt)

        opt = New WPCOption(Opts.font_family.ToString, "FONT_FAMILY", "sans-serif", "sans-serif")
        AddOption(opt)
        opt = New WPCOption(Opts.font_size.ToString, "FONT_SIZE", "20px", "20px")
        AddOption(opt)
        opt = New WPCOption(Opts.font_weight.ToString, "FONT_WEIGHT", "normal", "normal")
        AddOption(opt)
        opt = New WPCOption(Opts.font_style.ToString, "FONT_STYLE", "normal", "normal")
        AddOption(opt)
    End Sub
#End Region

#Region " overrides "
    Public Overrides Function GeneratedHTML() As String
        Dim retX As String = HTMLSimpleSubstitution(mHTMLText)
        retX = retX.Replace("$WPC_NAME$", mName)
        Return retX
    End Function

    ''' <summary>
    ''' Positions the div absolutely and subtracts the padding from the component size, so the
    ''' content plus its padding fills the component. For example, Width 300 with 10px left and
    ''' right padding gives 280px.
    ''' </summary>
    Public Overrides Function GeneratedStyles() As String
        ' the css block for this text element specifically
        Dim mycss As New CssStyleBlock
        mycss.SetTag("div")
        mycss.SetID(Name)
        mycss.width = CStr(Me.Width - (mPadding.Right + mPadding.Left)) & "px"
        mycss.height = CStr(Me.Height - (mPadding.Bottom + mPadding.Top)) & "px"
        mycss.top = CStr(Me.TopY) & "px"
        mycss.left = CStr(Me.LeftX) & "px"
        mycss.position = "absolute"
        mycss.SetOption("vertical-align", "middle")
        mycss.SetOption("background", CStr(Me.GetOptionValue(BuiltInOpts.background_color.ToString)))
        mycss.SetOption("border-style", "none")
        mycss.SetOption("font-size", Convert.ToString(Me.GetOptionValue(Opts.font_size.ToString)))
        mycss.SetOption("font-weight", Convert.ToString(Me.GetOptionValue(Opts.font_weight.ToString)))
        mycss.SetOption("font-style", Convert.ToString(Me.GetOptionValue(Opts.font_style.ToString)))
        mycss.SetOption("font-family", Convert.ToString(Me.GetOptionValue(Opts.font_family.ToString)))
        mycss.SetOption("color", CStr(Me.GetOptionValue(BuiltInOpts.foreground_color.ToString)))
        mycss.SetOption("padding", CStr(mPadding.Top) & "px " & CStr(mPadding.Right) & "px " & CStr(mPadding.Bottom) & "px " & CStr(mPadding.Left) & "px")
        mycss.SetOption("margin", "0px")


        Return mycss.StyleBlock
    End Function

    ''' <summary>
    ''' Returns a timer, the item counter, and the generated getFeed function. The timer calls that
    ''' function every TimerMS milliseconds.
    ''' </summary>
    Public Overrides Function GetJSComponents() As System.Collections.Generic.List(Of JSComponent)
        Dim retlist As New List(Of JSComponent)
        Dim timer As New JSCTimer
        timer.HandlerName = "getFeed_" & Name
        timer.TimerMS = TimerMS
        retlist.Add(timer)

        Dim sharedVar As New JSCSharedVars
        sharedVar.AddVar("currentItem_" & Name, "0")
        retlist.Add(sharedVar)

        Dim myFunction As New JSCFunctions()
        myFunction.AddLine("function getFeed_" & Name & "()")
        myFunction.AddLine("{")
        ' Declared without var, so in the page script xmlhttp, like xmlResponseDoc below, becomes
        ' a global variable.
        myFunction.AddLine(" xmlhttp = new XMLHttpRequest();")


        ' URLs are requested unchanged. Local paths are reduced to the file name, matching the
        ' file that GetAdditionalFileList ships.
        Dim feedPath As String = RssFeedXMLFile
        If Not feedPath.StartsWith("http") Then feedPath = System.IO.Path.GetFileName(feedPath)
        ' The false argument makes the request synchronous, so the page waits for the response
        ' before continuing.
        Dim tempStr As String = " xmlhttp.open('GET', '" & feedPath & "', false);"
        myFunction.AddLine(tempStr)

        myFunction.AddLine(" xmlhttp.send(null);")
        ' Shows "not found" when there is no XML response or no rss element in it.
        myFunction.AddLine(" if(xmlhttp.responseXML == null || xmlhttp.responseXML.getElementsByTagName('rss').length == 0){")
        myFunction.AddLine("  document.getElementById('" & Name & "').innerHTML = ""<p>not found</p>"";")
        myFunction.AddLine(" }")
        myFunction.AddLine(" else {")

        myFunction.AddLine("  xmlResponseDoc = xmlhttp.responseXML;")
        myFunction.AddLine("  var root = xmlResponseDoc.getElementsByTagName('rss')[0];")
        myFunction.AddLine("  var channels = root.getElementsByTagName(""channel"");")
        myFunction.AddLine("  var items = channels[0].getElementsByTagName(""item"");")
        ' Wraps to the first item once the counter passes the end. Because the counter is
        ' incremented only after an item is shown, three items display as 0, 1, 2, 0 and so on.
        myFunction.AddLine("  var ci = currentItem_" & Name & ";")
        myFunction.AddLine("  if ( ci >= items.length) {")
        myFunction.AddLine("   currentItem_" & Name & " = 0;")
        myFunction.AddLine("   ci = 0;")
        myFunction.AddLine("  }")
        myFunction.AddLine("")
        myFunction.AddLine("  var descriptions = items[ci].getElementsByTagName(""description"");")
        myFunction.AddLine("  var titles = items[ci].getElementsByTagName(""title"");")
        myFunction.AddLine("  var title = titles[0].firstChild.nodeValue;")
        myFunction.AddLine("  var desc = descriptions[0].firstChild.nodeValue;")
        ' JavaScript replace with a string pattern changes only the first img tag, so only the
        ' first image gets the right padding.
        myFunction.AddLine("  var index = desc.indexOf('<img');")
        myFunction.AddLine("  if (index != -1) {")
        myFunction.AddLine("  desc = desc.replace('<img','<img style=""padding-right: 20px;""');")

        myFunction.AddLine("  }")

        ' The title and description are inserted as HTML markup, not as plain text.
        myFunction.AddLine("  document.getElementById('" & Name & "').innerHTML = '<p style=""margin:0px; padding:0px;"">' + title + '</p>' + desc;")
        myFunction.AddLine("  currentItem_" & Name & "+=1;")
        myFunction.AddLine(" }")
        myFunction.AddLine("}")
        myFunction.AddLine("")

        retlist.Add(myFunction)

        Return retlist
    End Function

    ''' <summary>
    ''' Feeds given as URLs are fetched live, so nothing is shipped for them. Any other value is
    ''' shipped as a browser file under its full path.
    ''' </summary>
    Public Overrides Function GetAdditionalFileList() As System.Collections.Generic.List(Of WebComponentFile)
        Dim retlist As New List(Of WebComponentFile)
        Dim anFile As New WebComponentFile()
        anFile.MP500FileType = WebComponentFile.MP500FileTypes.browser
        If Me.RssFeedXMLFile.StartsWith("http") Then
        Else
            anFile.FullName = Me.RssFeedXMLFile
            retlist.Add(anFile)
        End If
        Return retlist
    End Function

#End Region
End Class
