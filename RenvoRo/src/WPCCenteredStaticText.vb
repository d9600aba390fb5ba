' Renders a block of text centered vertically inside an absolutely positioned box, using CSS table
' display so the paragraph acts as a middle-aligned cell. Two templates differ only in the div's
' leading style: one takes a background color, the other a non-repeating background image.
' GeneratedHTML picks the template from BackgroundImageFile and runs the base substitution for
' text, font, alignment, size and position. It then fills the background, padding and image
' placeholders that no option covers. GetAdditionalFileList reports the background image, always
' marked for resizing to fit.
Imports RenvoRo.WebComponentFile

Public Class WPCCenteredStaticText
    Inherits WebPageComponent

    ''' <summary>
    ''' In the plain template, $BACKGROUND_STYLE$ becomes either nothing or a background color
    ''' declaration.
    ''' </summary>
    Private Const baseHTMLText As String = _
"<div style=""$BACKGROUND_STYLE$ padding:0px; color:$FGCOLOR$; width:$WIDTH$px; height:$HEIGHT$px; top: $TOPY$px; left: $LEFTX$px; position: absolute; display:table"">" & vbCrLf & _
" <p style='$PADDING_STYLE$ display: table-cell; text-align:$ALIGN$; vertical-align:middle; font-family: $FONT_FAMILY$; font-size: $FONT_SIZE$;  font-weight: $FONT_WEIGHT$; font-style: $FONT_STYLE$'>$TEXT$</p>" & vbCrLf & _
"</div>" & vbCrLf

    ''' <summary>
    ''' In the image template, $BGIMAGE_FILE$ takes the image's bare file name. It has no background
    ''' color slot, so BackgroundColor has no effect in this variant.
    ''' </summary>
    Private Const baseHTMLText_bgImage As String = _
"<div style=""background-image:url($BGIMAGE_FILE$); background-repeat:no-repeat; padding:0px; color:$FGCOLOR$; width:$WIDTH$px; height:$HEIGHT$px; top: $TOPY$px; left: $LEFTX$px; position: absolute; display:table"">" & vbCrLf & _
" <p style='$PADDING_STYLE$ display: table-cell; text-align:$ALIGN$; vertical-align:middle; font-family: $FONT_FAMILY$; font-size: $FONT_SIZE$;  font-weight: $FONT_WEIGHT$; font-style: $FONT_STYLE$'>$TEXT$</p>" & vbCrLf & _
"</div>" & vbCrLf

    ''' <summary>
    ''' The ToString names of these members are the option keys; an option's HtmlID, not its key,
    ''' links it to a $NAME$ placeholder.
    ''' </summary>
    Private Enum Opts
        text
        font_family
        font_size
        font_weight
        font_style
        background_image
        text_align
    End Enum

    '*********************************************************************************
    'The custom top-level option "Text"
    '*********************************************************************************
    Public Property Text() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.text.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.text.ToString, value)
        End Set
    End Property

    '*********************************************************************************
    'The custom top-level option "Text Font"
    '*********************************************************************************
    Public Property FontFamily() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_family.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_family.ToString, value)
        End Set
    End Property

    '*********************************************************************************
    'The custom top-level option "Text Size"
    '*********************************************************************************
    Public Property FontSize() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_size.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_size.ToString, value)
        End Set
    End Property

    '*********************************************************************************
    'The custom top-level option "FontWeight"
    '*********************************************************************************
    Public Property FontWeight() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_weight.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_weight.ToString, value)
        End Set
    End Property

    '*********************************************************************************
    'The custom top-level option "FontStyle"
    '*********************************************************************************
    Public Property FontStyle() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_style.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_style.ToString, value)
        End Set
    End Property

    Public Property BackgroundImageFile() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.background_image.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.background_image.ToString, value)
        End Set
    End Property

    'Alignement of the text, (either left, right or center)according to mp-500 firmware
    Public Property TextAlign() As String
        Get
            ' The stored string goes as is into the paragraph's CSS text-align; the option starts
            ' as center.
            Return Convert.ToString(GetOptionValue(Opts.text_align.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.text_align.ToString, value)
        End Set
    End Property


    '*********************************************************************************
    'Constructor that sets all options to their initial values
    '*********************************************************************************
    Public Sub New()
        MyBase.New()

        ' This starts with the plain template, but GeneratedHTML reassigns mHTMLText on every call
        ' according to whether a background image is set.
        mHTMLText = baseHTMLText

        Dim stor_opt As WPCOption

        '	text (STRING)
        stor_opt = New WPCOption(Opts.text.ToString, "TEXT", "", "")
        AddOption(stor_opt)

        '	text-font. ("family") (STRING)
        stor_opt = New WPCOption(Opts.font_family.ToString, "FONT_FAMILY", "Helvetica", "Helvetica")
        AddOption(stor_opt)

        '	text-size, (STRING)
        stor_opt = New WPCOption(Opts.font_size.ToString, "FONT_SIZE", "medium", "medium")
        AddOption(stor_opt)

        '	text weight (STRING)
        stor_opt = New WPCOption(Opts.font_weight.ToString, "FONT_WEIGHT", "normal", "normal")
        AddOption(stor_opt)

        '	text style (STRING)
        stor_opt = New WPCOption(Opts.font_style.ToString, "FONT_STYLE", "normal", "normal")
        AddOption(stor_opt)

        '	Background image (STRING)
        stor_opt = New WPCOption(Opts.background_image.ToString, "", "", "")
        ' No HtmlID, so substitution ignores this option; GeneratedHTML writes its file name into
        ' $BGIMAGE_FILE$ itself.
        AddOption(stor_opt)

        '	align(string)
        stor_opt = New WPCOption(Opts.text_align.ToString, "ALIGN", "center", "center")
        AddOption(stor_opt)

    End Sub

    '*********************************************************************************
    'Generates the HTML by substituting for the options
    '*********************************************************************************
    Public Overrides Function GeneratedHTML() As String
        ' Despite its name, this holds the image's bare file name. It stays empty without an
        ' image, which later decides whether $BGIMAGE_FILE$ is replaced.
        Dim bg_style As String = "" 'we save this in case we need it inside the actual text
        If BackgroundImageFile.Length <> 0 Then
            ' Switching templates changes mHTMLText on the object itself, so the template kept
            ' between calls mirrors the image setting of the last render.
            mHTMLText = baseHTMLText_bgImage
            bg_style = IO.Path.GetFileName(BackgroundImageFile)
        Else
            mHTMLText = baseHTMLText
        End If

        ' Substitution runs first and fills $TEXT$, the four font placeholders, $ALIGN$,
        ' $FGCOLOR$, size and position. The remaining placeholders belong to no option and are
        ' handled below.
        Dim html_text As String = HTMLSimpleSubstitution(mHTMLText)

        ' A transparent background emits no declaration at all. The image template has no
        ' $BACKGROUND_STYLE$, so in that case neither Replace changes anything.
        If (Me.BackgroundColor = Color.Transparent) Then
            html_text = html_text.Replace("$BACKGROUND_STYLE$", "")
        Else
            html_text = html_text.Replace("$BACKGROUND_STYLE$", "background:" & (ColorUtils.ColorToHTMLHex(Me.BackgroundColor)) & ";")
        End If

        Dim padding_str As String = ""

        ' Padding.All is -1 when the four sides differ. Padding(5) gives padding:5px;, while
        ' Padding(1, 2, 3, 4) (left, top, right, bottom) gives padding-top:2px; padding-left:1px;
        ' padding-bottom:3px; padding-right:4px;.
        If mPadding.All <> -1 Then
            padding_str = "padding:" & mPadding.All & "px;"
        Else
            padding_str = "padding-top:" & mPadding.Top & "px; padding-left:" & mPadding.Left & "px; padding-bottom:" & mPadding.Bottom & "px; padding-right:" & mPadding.Right & "px;"
        End If

        html_text = html_text.Replace("$PADDING_STYLE$", padding_str)

        ' The guard leaves the plain template alone, since it has no $BGIMAGE_FILE$ and bg_style
        ' is empty whenever it was chosen.
        If bg_style.Length <> 0 Then
            html_text = html_text.Replace("$BGIMAGE_FILE$", bg_style)
        End If

        Return html_text
    End Function

    Public Overrides Function GetAdditionalFileList() As List(Of RenvoRo.WebComponentFile)
        Dim fileList As New List(Of RenvoRo.WebComponentFile)
        If Me.BackgroundImageFile.Length <> 0 Then
            Dim wcf As New WebComponentFile
            wcf.MP500FileType = MP500FileTypes.browser
            wcf.FullName = Me.BackgroundImageFile
            ' Background images always request resize to fit, whatever the component's size.
            wcf.ResizeToFit = True
            wcf.IsResizeableImage = True
            fileList.Add(wcf)
        End If
        Return fileList
    End Function
End Class
