''' <summary>
''' Renders a clock element for a web page from an embedded HTML template and script. The
''' constructor registers seven options with defaults (Helvetica, medium size, normal weight and
''' style, no background image, centered and middle aligned), and each property reads or writes one
''' of them through the base class's option store. GeneratedHTML fills the template's background,
''' padding and text-style placeholders. GetJSComponents supplies a timer and the clock script.
''' GetAdditionalFileList ships the background image, so the image named in the page and the file
''' shipped both come from the same property.
''' </summary>
Public Class WPCClock
    Inherits WebPageComponent

    ''' <summary>
    ''' Each member's name, through ToString, is the option key used by both the constructor and the
    ''' properties, so renaming a member changes the key on both sides together.
    ''' </summary>
    Private Enum Opts
        font_family
        font_size
        font_weight
        font_style
        background_image
        text_align
        vert_align

    End Enum

    Public Property FontFamily() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_family.ToString()))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_family.ToString(), value)
        End Set
    End Property


    Public Property FontSize() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_size.ToString()))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_size.ToString(), value)
        End Set
    End Property

    Public Property FontWeight() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_weight.ToString()))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_weight.ToString(), value)
        End Set
    End Property

    Public Property FontStyle() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_style.ToString()))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_style.ToString(), value)
        End Set
    End Property

    Public Property BackgroundImageFile() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.background_image.ToString()))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.background_image.ToString(), value)
        End Set
    End Property

    Public Property TextAlign() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.text_align.ToString()))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.text_align.ToString(), value)
        End Set
    End Property

    Public Property VerticalAlign() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.vert_align.ToString()))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.vert_align.ToString(), value)
        End Set
    End Property


    Public Sub New()

        Dim o As New WPCOption(Opts.font_family.ToString(), "FONT_FAMILY", "Helvetica", "Helvetica")
        AddOption(o)

        o = New WPCOption(Opts.font_size.ToString(), "FONT_SIZE", "medium", "medium")
        AddOption(o)

        o = New WPCOption(Opts.font_weight.ToString(), "FONT_WEIGHT", "normal", "normal")
        AddOption(o)

        o = New WPCOption(Opts.font_style.ToString(), "FONT_STYLE", "normal", "normal")
        AddOption(o)

        ' The background image option starts empty, so by default no file is shipped and
        ' GeneratedHTML falls back to the background color.
        o = New WPCOption(Opts.background_image.ToString(), "", "", "")
        AddOption(o)

        o = New WPCOption(Opts.text_align.ToString(), "ALIGN", "center", "center")
        AddOption(o)

        o = New WPCOption(Opts.vert_align.ToString, "VERTICAL ALIGN", "middle", "middle")
        AddOption(o)
    End Sub

    Public Overrides Function GetAdditionalFileList() As System.Collections.Generic.List(Of WebComponentFile)
        Dim flist As New List(Of WebComponentFile)

        ' An empty property adds nothing and the returned list is empty; a set image is flagged to
        ' be resized to fit the component.
        If (Me.BackgroundImageFile.Length <> 0) Then
            Dim webfile As New WebComponentFile
            webfile.MP500FileType = WebComponentFile.MP500FileTypes.browser
            webfile.FullName = Me.BackgroundImageFile
            webfile.ResizeToFit = True
            webfile.IsResizeableImage = True
            flist.Add(webfile)
        End If

        Return flist

    End Function

    Public Overrides Function GetJSComponents() As System.Collections.Generic.List(Of JSComponent)
        Dim jscList As New List(Of JSComponent)

        Dim timer As New JSCTimer
        ' The handler name is built from the component name, the same value put in place of
        ' $WPC_NAME$ in the script below, so each clock instance gets its own handler.
        timer.HandlerName = "clock_" + Me.Name
        timer.TimerMS = 30210

        jscList.Add(timer)

        Dim vars As New JSCSharedVars

        Dim funcs As New JSCFunctions
        Dim t As String
        t = FileUtils.GetEmbeddedFile("clock_js.txt", "")
        t = t.Replace("$WPC_NAME$", Me.Name)
        funcs.AppendCode(t)
        jscList.Add(funcs)
        Return jscList
    End Function

    Public Overrides Function GeneratedHTML() As String
        Dim backstyle As String = ""
        Dim bgimage As String = ""
        Dim html As String = FileUtils.GetEmbeddedFile("clock_html.txt", "")


        ' A background image takes precedence over any color; a Transparent background color
        ' yields an empty style, and any other color becomes a background rule with the color in
        ' hex form.
        If Me.BackgroundImageFile.Length <> 0 Then
            ' The url holds only the file name, e.g. C:\img\face.png gives url(face.png), not the
            ' full path kept in the option.
            bgimage = System.IO.Path.GetFileName(Me.BackgroundImageFile)
            backstyle = "background-image:url(" + bgimage + "); background-repeat:no-repeat;"
        ElseIf (Me.BackgroundColor = System.Drawing.Color.Transparent) Then
            backstyle = ""
        Else
            backstyle = "background:" + ColorUtils.ColorToHTMLHex(Me.BackgroundColor) + ";"
        End If

        html = html.Replace("$BACKGROUND_STYLE$", backstyle)
        html = Me.HTMLSimpleSubstitution(html)
        html = html.Replace("$WPC_NAME$", Me.mName)


        Dim padstyle As String = ""
        ' When the padding's All value is -1 the four sides are written separately; otherwise one
        ' value covers all of them, e.g. All = 4 gives padding:4px;.
        If Me.mPadding.All <> -1 Then
            padstyle = "padding:" + Me.mPadding.All.ToString + "px;"
        Else
            padstyle = "padding-top:" + Me.mPadding.Top.ToString + "px; padding-left:" + mPadding.Left.ToString + "px; padding-bottom:" + mPadding.Bottom.ToString + "px; padding-right:" + mPadding.Right.ToString + "px;"
        End If
        html = html.Replace("$PADDING_STYLE$", padstyle)


        ' Alignment and font come from this component's options, while the color comes from the
        ' base class's ForegroundColor.
        Dim textstyle As String = Me.MakeTextStyle(Me.TextAlign, Me.VerticalAlign, Me.FontFamily, Me.FontSize, Me.FontWeight, Me.FontStyle, Me.ForegroundColor)

        html = html.Replace("$TEXT_STYLE$", textstyle)


        Return html
    End Function
End Class
