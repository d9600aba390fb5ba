' Renders a rotating text ticker: an absolutely positioned div holding a vertically centred
' paragraph whose text is replaced in the browser on a repeating timer. The constructor registers
' each setting as an option. GeneratedHTML picks a template, lets HTMLSimpleSubstitution fill the
' tokens it does not handle itself (such as $TEXT$ and $FGCOLOR$), and then replaces the
' background, name, padding and image tokens. GetAdditionalFileList ships the background image so
' the markup can refer to it by file name alone. GetJSComponents emits a timer, shared index and
' entry variables, and the handler that CreateTimerCode builds.
Imports System.Drawing
Imports System.IO
Public Class WPCTextTicker
    Inherits WebPageComponent


    ''' <summary>
    ''' Template used without a background image; $BACKGROUND_STYLE$ later becomes either nothing or
    ''' a colour declaration.
    ''' </summary>
    Private Const baseHTMLText As String = _
"<div id=""$WPC_NAME$"" style=""$BACKGROUND_STYLE$ padding:0px; color:$FGCOLOR$; width:$WIDTH$px; height:$HEIGHT$px; top: $TOPY$px; left: $LEFTX$px; position: absolute; display:table"">" & vbCrLf & _
" <p id=""p$WPC_NAME$"" style='$PADDING_STYLE$ display: table-cell; text-align:$ALIGN$; vertical-align:middle; font-family: $FONT_FAMILY$; font-size: $FONT_SIZE$;  font-weight: $FONT_WEIGHT$; font-style: $FONT_STYLE$'>$TEXT$</p>" & vbCrLf & _
"</div>" & vbCrLf


    ''' <summary>
    ''' Template used with a background image; $BGIMAGE_FILE$ receives only the file name, matching
    ''' the file listed by GetAdditionalFileList.
    ''' </summary>
    Private Const baseHTMLText_bgImage As String = _
"<div id=""$WPC_NAME$"" style=""background-image:url($BGIMAGE_FILE$); background-repeat:no-repeat; padding:0px; color:$FGCOLOR$; width:$WIDTH$px; height:$HEIGHT$px; top: $TOPY$px; left: $LEFTX$px; position: absolute; display:table"">" & vbCrLf & _
" <p id=""p$WPC_NAME$"" style='$PADDING_STYLE$ display: table-cell; text-align:$ALIGN$; vertical-align:middle; font-family: $FONT_FAMILY$; font-size: $FONT_SIZE$;  font-weight: $FONT_WEIGHT$; font-style: $FONT_STYLE$'>$TEXT$</p>" & vbCrLf & _
"</div>" & vbCrLf

    ''' <summary>
    ''' Each member's ToString text is the key under which its option is stored and read.
    ''' </summary>
    Private Enum Opts
        text
        font_family
        font_size
        font_weight
        font_style
        background_image
        text_list
        timer_ms
        text_align
    End Enum

    ''' <summary>
    ''' Kept private because GeneratedHTML overwrites it with the first Text_List entry whenever the
    ''' list is non-empty.
    ''' </summary>
    Private Property Text() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.text.ToString))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.text.ToString, Value)
        End Set
    End Property

    Public Property FontFamily() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_family.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_family.ToString, value)
        End Set
    End Property

    Public Property FontSize() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_size.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_size.ToString, value)
        End Set
    End Property

    Public Property FontWeight() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.font_weight.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_weight.ToString, value)
        End Set
    End Property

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

    Public Property Text_List() As List(Of String)
        Get
            Return DirectCast(GetOptionValue(Opts.text_list.ToString), List(Of String))
        End Get
        Set(ByVal value As List(Of String))
            SetOption(Opts.text_list.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' CType throws if the stored option value cannot convert to Integer.
    ''' </summary>
    Public Property TimerMS() As Integer
        Get
            Return CType(GetOptionValue(Opts.timer_ms.ToString), Integer)
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.timer_ms.ToString, value)
        End Set
    End Property

    Public Property TextAlign() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.text_align.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.text_align.ToString, value)
        End Set
    End Property

    Public Sub New()
        ' Starts with the plain template; GeneratedHTML chooses again on every call from the
        ' current BackgroundImageFile.
        mHTMLText = baseHTMLText

        '****Set up Option metadata
        Dim opt As New WPCOption(Opts.text.ToString, "TEXT", "", "")
        AddOption(opt)
        opt = New WPCOption(Opts.font_family.ToString, "FONT_FAMILY", "Helvetica", "Helvetica")
        AddOption(opt)
        opt = New WPCOption(Opts.font_size.ToString, "FONT_SIZE", "medium", "medium")
        AddOption(opt)
        opt = New WPCOption(Opts.font_weight.ToString, "FONT_WEIGHT", "normal", "normal")
        AddOption(opt)
        opt = New WPCOption(Opts.font_style.ToString, "FONT_STYLE", "normal", "normal")
        AddOption(opt)
        opt = New WPCOption(Opts.background_image.ToString, "", "", "")
        AddOption(opt)

        opt = New WPCOption(Opts.text_list.ToString, "TEXT_LIST", New List(Of String), New List(Of String))
        AddOption(opt)

        ' The timer reads this as milliseconds, so the default shows each entry for 20.5 seconds.
        opt = New WPCOption(Opts.timer_ms.ToString, "TIMER_MS", 20500, 20500)
        AddOption(opt)

        opt = New WPCOption(Opts.text_align.ToString, "ALIGN", "center", "center")
        AddOption(opt)

    End Sub

    Public Overrides Function GeneratedHTML() As String
        Dim BGImageName As String = ""
        ' A non-zero Length converts to True; an unset option comes back from Convert.ToString as
        ' an empty string and selects the plain template.
        If BackgroundImageFile.Length Then
            mHTMLText = baseHTMLText_bgImage
            BGImageName = Path.GetFileName(BackgroundImageFile)
        Else
            mHTMLText = baseHTMLText
        End If

        '****set initial Text to first entry on the list,
        '****if there are any text entries.
        If Text_List.Count Then
            ' The first entry is visible as soon as the page loads, which is why the script index
            ' starts at 0. With an empty list, Text keeps whatever value it already had.
            Text = Text_List(0)
        End If

        Dim res As String
        res = HTMLSimpleSubstitution(mHTMLText)

        ' A transparent colour emits no background declaration at all, rather than a colour value.
        If BackgroundColor = Color.Transparent Then
            res = res.Replace("$BACKGROUND_STYLE$", "")
        Else
            res = res.Replace("$BACKGROUND_STYLE$", "background:" & ColorUtils.ColorToHTMLHex(BackgroundColor) & ";")
        End If

        res = res.Replace("$WPC_NAME$", mName)

        Dim style As String = ""
        ' An All value of -1 marks sides that differ. For example, Top 2, Left 4, Bottom 2, Right
        ' 4 produces four separate padding properties instead of one shorthand.
        If mPadding.All <> -1 Then
            style = "padding:" & CType(mPadding.All, String) & "px;"
        Else
            style = "padding-top:" & CType(mPadding.Top, String) & "px; padding-left:" & CType(mPadding.Left, String) & "px; " & _
            "padding-bottom:" & CType(mPadding.Bottom, String) & "px; padding-right:" & CType(mPadding.Right, String) & "px;"
        End If
        res = res.Replace("$PADDING_STYLE$", style)

        ' Only the image template contains $BGIMAGE_FILE$, so skipping the replacement without an
        ' image leaves nothing behind.
        If BGImageName.Length Then
            res = res.Replace("$BGIMAGE_FILE$", BGImageName)

        End If


        Return res

    End Function

    Public Overrides Function GetAdditionalFileList() As System.Collections.Generic.List(Of WebComponentFile)
        Dim fileList As New List(Of WebComponentFile)

        ' The same test as GeneratedHTML, so the image file is shipped exactly when the image
        ' template is used.
        If BackgroundImageFile.Length Then
            Dim wcf As New WebComponentFile
            wcf.MP500FileType = WebComponentFile.MP500FileTypes.browser
            wcf.FullName = BackgroundImageFile
            wcf.ResizeToFit = True
            wcf.IsResizeableImage = True
            fileList.Add(wcf)
        End If
        Return fileList
    End Function
    Public Overrides Function GetJSComponents() As List(Of JSComponent)
        '****Create a timer,
        '*** using the timerMS as the length of timeout.
        '****Create shared function vars
        '****
        Dim res As New List(Of JSComponent)

        Dim timer As New JSCTimer

        ' This name must match the function header emitted below, or the timer calls a function
        ' that does not exist.
        timer.HandlerName = "timer_" & Name
        timer.TimerMS = TimerMS
        ' A repeating timer keeps the ticker cycling indefinitely.
        timer.OneTime = False
        res.Add(timer)

        '****Create the shared variables
        Dim sharedvars As New JSCSharedVars
        ' Index 0 matches the entry GeneratedHTML already rendered.
        sharedvars.AddVar(Name & "_currentItem", "0")
        ' Builds a JavaScript array literal. Entries A and say "hi" become ["A",<newline>"say
        ' \"hi\""]. An empty list still emits the opening and closing quotes, giving [""], a
        ' one-element array.
        Dim tl As String = "[""" '" '*** this closing double-quote is to keep it from screwing up syn-highlighting
        Dim first As Boolean = True
        For Each Text As String In Text_List
            If first Then
                first = False
            Else
                tl &= """," & vbCrLf & """"
            End If
            ' Backslashes are escaped first so that the backslashes added for quotes and line
            ' breaks are not doubled. Concatenating "" turns a Nothing entry into an empty string.
            tl &= (Text & "").Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n")
        Next
        tl &= """]" '*** double-quote is to stop syntax-highlighting problems
        sharedvars.AddVar(Name & "_entries", tl)
        res.Add(sharedvars)

        '****Create the function for handling the timer event
        Dim func As New JSCFunctions
        ' The name matches the HandlerName set on the timer above.
        func.AddLine("function timer_" & Name & "()")
        func.AddLine("{")

        Dim funcCode As String = CreateTimerCode()
        func.AppendCode(funcCode)
        func.AddLine("}")
        func.AddLine("")


        res.Add(func)
        Return res
    End Function
    Private Function CreateTimerCode() As String
        Dim res As String = ""

        '****First, increment the counter
        res = Name & "_currentItem++;" & vbCrLf
        '****Second, see if it's the end of the array...if so, reset to zero.
        res &= "if (" & Name & "_currentItem == " & Name & "_entries.length) {" & vbCrLf
        ' Wraps around after the last entry. With 3 entries, the index goes 1, 2, then 3, which
        ' resets to 0. So the first tick shows the second entry, and a one-entry list always stays
        ' at 0.
        res &= Name & "_currentItem = 0;" & vbCrLf
        res &= "}" & vbCrLf


        '****find the object (tgt)
        '****

        'For each attribute (the id is a pain, it is a combination of 'p' and the name),
        'set the value...e.g document.getElementByID("pTimeDate").innertext = WPCTimeDate_entries[WPCTimeDate_currentItem];


        res &= "var tgt = document.getElementById(""p" & Name & """);" & vbCrLf
        ' Finds the paragraph by "p" plus Name, which matches the template's p$WPC_NAME$ id only
        ' when Name equals the mName substituted there.
        res &= "tgt.innerText = " & Name & "_entries[" & Name & "_currentItem];" & vbCrLf




        Return res
    End Function

End Class
