' Renders one image centered both horizontally and vertically inside an absolutely positioned box.
' A div sized and placed from the base options holds a full-height, one-cell table, and that cell
' centers the img. The base substitution fills size, position and background color. The img src is
' filled separately with only the file name of ImageFile, while GetAdditionalFileList hands over
' the full path together with the ResizeToFit choice.
Imports RenvoRo.WebComponentFile

Public Class WPCCenteredStaticImage
    Inherits WebPageComponent

    Private Const baseHTMLText As String = "<div style=""width:$WIDTH$px; height:$HEIGHT$px; background:$BGCOLOR$; top: $TOPY$px; left: $LEFTX$px; position: absolute; vertical-align: middle;"" align=""center"">" & vbCrLf & _
      " <table cellpadding='0' cellspacing='0' border='0' style=""height: 100%"">" & vbCrLf & _
      "  <tr><td align=""center"" valign=""middle"">" & vbCrLf & _
      "   <img alt=""image not found"" src=""$IMG_FILE_NAMEONLY$"" style=""vertical-align: middle""/>" & vbCrLf & _
      "  </td></tr>" & vbCrLf & _
      " </table>" & vbCrLf & _
      "</div>" & vbCrLf

    Private Enum Opts
        image
        resize_image
    End Enum

    Public Property ImageFile() As String
        Get
            Return Convert.ToString(GetOptionValue(Opts.image.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.image.ToString, value)
        End Set
    End Property

    Public Property ResizeToFit() As Boolean
        Get
            ' Convert.ToBoolean reads the stored object; the option starts as True, so a new
            ' component asks for resizing unless told otherwise.
            Return Convert.ToBoolean(GetOptionValue(Opts.resize_image.ToString))
        End Get
        Set(ByVal value As Boolean)
            SetOption(Opts.resize_image.ToString, value)
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        mHTMLText = baseHTMLText

        Dim stor_opt As WPCOption

        '	image file
        stor_opt = New WPCOption(Opts.image.ToString, "IMAGEFILE", "", "")
        ' The template has no $IMAGEFILE$ placeholder, so the image reaches the HTML only through
        ' $IMG_FILE_NAMEONLY$ in GeneratedHTML.
        AddOption(stor_opt)

        '   resize-image, (bool)
        stor_opt = New WPCOption(Opts.resize_image.ToString, "", True, True)
        AddOption(stor_opt)

    End Sub

    Public Overrides Function GeneratedHTML() As String
        Dim text As String = HTMLSimpleSubstitution(mHTMLText)
        Dim img_path As String = ImageFile
        ' With no image set the src attribute stays empty; otherwise a path such as pics\logo.png
        ' becomes src set to logo.png.
        If img_path.Length <> 0 Then
            img_path = IO.Path.GetFileName(img_path)
        End If
        text = text.Replace("$IMG_FILE_NAMEONLY$", img_path)
        Return text
    End Function

    Public Overrides Function GetAdditionalFileList() As List(Of RenvoRo.WebComponentFile)
        Dim fileList As New List(Of RenvoRo.WebComponentFile)
        If Me.ImageFile.Length <> 0 Then
            Dim wcf As New WebComponentFile
            wcf.MP500FileType = MP500FileTypes.browser
            wcf.FullName = Me.ImageFile
            ' Unlike the background components, which always request resizing, this entry follows
            ' the component's own option.
            wcf.ResizeToFit = ResizeToFit
            wcf.IsResizeableImage = True
            fileList.Add(wcf)
        End If
        Return fileList
    End Function

End Class
