' Renders a full-page background: an absolutely positioned div whose inline style shows one
' non-repeating image, plus a body rule that paints the page in the component's background color.
' The image path is kept in a string option with no HTML placeholder, so GeneratedHTML writes the
' background style itself. It then lets HTMLSimpleSubstitution fill size and position, and inserts
' the component name last. GetAdditionalFileList reports the same image by its full path, while
' the HTML names only the bare file name.
Imports RenvoRo.WebComponentFile

Public Class WPCBackground
    Inherits WebPageComponent

    'the base HTML string
    Private Const baseHTMLText As String = "<div id=""$WPC_NAME$"" style=""width:$WIDTH$px; height:$HEIGHT$px; $BACKGROUND_STYLE$ top: $TOPY$px; left: $LEFTX$px; position: absolute;"">" & vbCrLf & "</div>" & vbCrLf

    ''' <summary>
    ''' The body color rule is returned whether or not an image is set, so the page color applies
    ''' even when GeneratedHTML outputs nothing.
    ''' </summary>
    Public Overrides Function GeneratedStyles() As String
        Dim styleText As String = "body" & vbCrLf & "{" & vbCrLf & " " & "background-color: " & ColorUtils.ColorToHTMLHex(Me.BackgroundColor) & ";" & vbCrLf & "}"
        Return styleText
    End Function

    Private Enum Opts
        background_image
    End Enum

    '************************************************************************************
    ' Custom Top Level BGImage property
    '************************************************************************************
    Public Property BackgroundImageFile() As String
        Get
            ' Convert.ToString turns a Nothing value into an empty string, so callers can test
            ' Length without a null check.
            Return Convert.ToString(GetOptionValue(Opts.background_image.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.background_image.ToString, value)
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        mHTMLText = baseHTMLText

        Dim stor_opt As WPCOption

        ' An empty HtmlID keeps this option out of HTMLSimpleSubstitution; only GeneratedHTML
        ' places its value in the template.
        stor_opt = New WPCOption(Opts.background_image.ToString, "", "", "")
        AddOption(stor_opt)

    End Sub

    Public Overrides Function GeneratedHTML() As String
        Dim html_text As String = mHTMLText
        Dim bg_style As String = ""
        Dim bg_path As String = ""
        If Me.BackgroundImageFile.Length <> 0 Then
            ' Only the file name goes into the CSS url, e.g. a path pics\bg.png becomes
            ' url(bg.png).
            bg_path = IO.Path.GetFileName(BackgroundImageFile)
            bg_style = "background-image:url(" & bg_path & "); background-repeat:no-repeat;"
        Else
            Return "" 'WAIT! This is a background, and if there's no image then we don't need it..
        End If

        ' This is replaced before the generic pass because $BACKGROUND_STYLE$ is no option's
        ' HtmlID, so substitution would leave it in place.
        html_text = html_text.Replace("$BACKGROUND_STYLE$", bg_style)

        html_text = HTMLSimpleSubstitution(html_text)

        ' String.Replace with a Nothing replacement removes the placeholder, so an unnamed
        ' component gets an empty id.
        html_text = html_text.Replace("$WPC_NAME$", mName)

        Return html_text
    End Function

    Public Overrides Function GetAdditionalFileList() As List(Of RenvoRo.WebComponentFile)
        Dim fileList As New List(Of RenvoRo.WebComponentFile)
        If Me.BackgroundImageFile.Length <> 0 Then
            Dim wcf As New WebComponentFile
            wcf.MP500FileType = MP500FileTypes.browser
            wcf.FullName = Me.BackgroundImageFile
            wcf.ResizeToFit = True
            wcf.IsResizeableImage = True
            fileList.Add(wcf)
        End If
        Return fileList
    End Function

End Class
