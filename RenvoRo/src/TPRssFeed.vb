' Defines an RSS feed panel for the template system. Its settings live in the base panel's option
' store under keys named after the Opts members, and typed properties read and write those
' entries. The constructor gives every option a default value. AddToForm or AddToControl then
' places a placeholder PictureBox on a Windows Forms surface, while AddToWebPage copies the
' converted geometry and settings into a WPCRssYahooNews component on the page. ExternalFileList
' reports the background image file, if one is set.
Imports System.Windows.Forms 
Imports System.Drawing

Public Class TPRssFeed: Inherits TemplatePanel
    ''' <summary>
    ''' Each member's ToString name is the option key, so Opts.timer_ms reads and writes the entry
    ''' "timer_ms"; renaming a member changes its key and no longer matches values already stored
    ''' under the old name.
    ''' </summary>
    Private Enum Opts
        rss_feed
        timer_ms
        font_family
        font_size
        font_weight
        font_style
        text_align
        bg_image_file
    End Enum
    Private mPB As PictureBox = Nothing 'This displays the panel in the local TemplateEditor form
    Public Property RssFeedFile As String
        Get
            Dim kname As String = Opts.rss_feed.ToString
            Dim url As String = GetOption(kname)
            Return url
        End Get
        Set(ByVal value As String)
            SetOption(Opts.rss_feed.ToString, value)
        End Set
    End Property
    ''' <summary>
    ''' The constructor stores this default as the string "20500", so the getter depends on the
    ''' stored value converting to Integer when it returns.
    ''' </summary>
    Public Property TimerMS As Integer
        Get
            Return GetOption(Opts.timer_ms.ToString)
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.timer_ms.ToString, value)
        End Set
    End Property
    Public Property FontFamily As String
        Get
            Return Convert.ToString(GetOption(Opts.font_family.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_family.ToString, value)
        End Set
    End Property
    ''' <summary>
    ''' The default is stored as the number 20; the getter passes it through Convert.ToString and it
    ''' is converted back to Integer on return.
    ''' </summary>
    Public Property FontSize As Integer
        Get
            Return Convert.ToString(GetOption(Opts.font_size.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.font_size.ToString, value)
        End Set
    End Property
    Public Property FontWeight As String
        Get
            Return Convert.ToString(GetOption(Opts.font_weight.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_weight.ToString, value)
        End Set
    End Property
    Public Property FontStyle As String
        Get
            Return Convert.ToString(GetOption(Opts.font_style.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_style.ToString, value)
        End Set
    End Property
    Public Property TextAlign As String
        Get
            Return GetOption(Opts.text_align.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.text_align.ToString, value)
        End Set
    End Property
    Public Property BackgroundImageFile As String
        Get
            Return GetOption(Opts.bg_image_file.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.bg_image_file.ToString, value)
        End Set
    End Property
    ''' <summary>
    ''' Seeds all eight options so that each typed getter has a stored value to convert, whether
    ''' that default was given as text or as a number.
    ''' </summary>
    Public Sub New()
        Dim t As Type = GetType(TPRssFeed)
        mTPanelType = t.AssemblyQualifiedName
        SetOption(Opts.rss_feed.ToString, "")
        SetOption(Opts.timer_ms.ToString(), "20500")
        SetOption(Opts.font_family.ToString(), "sans-serif")
        SetOption(Opts.font_size.ToString(), 20)
        SetOption(Opts.font_weight.ToString(), "normal")
        SetOption(Opts.font_style.ToString(), "normal")
        SetOption(Opts.text_align.ToString(), "center")
        SetOption(Opts.bg_image_file.ToString(), "")

    End Sub
    ''' <summary>
    ''' Builds the editor placeholder: position and size each pass through cc together with the
    ''' margin. The box is always black here, unlike AddToControl, and storing it in mPB lets
    ''' Activate get past its null check.
    ''' </summary>
    Public Overrides Sub AddToForm(ByVal form As System.Windows.Forms.Form, ByVal cc As CoordConvert)
        Dim xloc As Integer = cc.ConvertLeftX(mXloc, mMargin)
        Dim yloc As Integer = cc.ConvertTopY(mYloc, mMargin)
        Dim width As Integer = cc.ConvertWidth(mWidth, mMargin)
        Dim height As Integer = cc.ConvertHeight(mHeight, mMargin)
        Dim ploc As New Point(xloc, yloc)
        Dim psize As New Size(width, height)
        Dim pbox As New System.Windows.Forms.PictureBox()
        pbox.Location = ploc
        pbox.Size = psize
        pbox.Name = ControlSafeName(mName)
        pbox.TabIndex = 1
        pbox.TabStop = False
        pbox.BackColor = Color.Black
        mPB = pbox
        form.Controls.Add(pbox)
    End Sub

    ''' <summary>
    ''' mPB is assigned only in AddToForm and AddToControl, so a call made before either of them
    ''' returns immediately.
    ''' </summary>
    Public Overrides Sub Activate()
        If IsNothing(mPB) Then
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Converts geometry the same way as the form methods, then copies the timer, feed file,
    ''' colours, font settings and margin into the web component.
    ''' </summary>
    Public Overrides Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)
        Dim xloc As Integer = cc.ConvertLeftX(mXloc, mMargin)
        Dim yloc As Integer = cc.ConvertTopY(mYloc, mMargin)
        Dim width As Integer = cc.ConvertWidth(mWidth, mMargin)
        Dim height As Integer = cc.ConvertHeight(mHeight, mMargin)
        Dim ploc As New Point(xloc, yloc)
        Dim psize As New Size(width, height)
        Dim objc As New WPCRssYahooNews
        objc.Name = WebSafeName(mName)
        objc.Width = psize.Width
        objc.Height = psize.Height
        objc.TopY = ploc.Y
        objc.LeftX = ploc.X
        objc.TimerMS = TimerMS
        objc.RssFeedXMLFile = RssFeedFile
        objc.BackgroundColor = BackgroundColor
        objc.ForegroundColor = ForegroundColor
        objc.FontFamily = FontFamily
        ' The font size is not converted through cc here; the template value is sent as CSS
        ' pixels, so 20 becomes "20px".
        objc.FontSize = FontSize & "px"
        objc.FontStyle = FontStyle
        objc.FontWeight = FontWeight
        objc.Margin = Margin
        ' Padding comes from no option: Padding(left, top, right, bottom) gives 10 left, 10 top,
        ' 20 right and 10 bottom.
        objc.Padding = New System.Windows.Forms.Padding(10, 10, 20, 10)
        wPage.AddComponent(objc)
    End Sub

    ''' <summary>
    ''' Same placement as AddToForm, but the box is hosted in any control and filled with the
    ''' panel's BackgroundColor.
    ''' </summary>
    Public Overrides Sub AddToControl(ByVal ctrl As System.Windows.Forms.Control, ByVal cc As CoordConvert)
        Dim xloc As Integer = cc.ConvertLeftX(mXloc, mMargin)
        Dim yloc As Integer = cc.ConvertTopY(mYloc, mMargin)
        Dim width As Integer = cc.ConvertWidth(mWidth, mMargin)
        Dim height As Integer = cc.ConvertHeight(mHeight, mMargin)
        Dim ploc As New Point(xloc, yloc)
        Dim psize As New Size(width, height)
        Dim pbox As New System.Windows.Forms.PictureBox()
        pbox.Location = ploc
        pbox.Size = psize
        pbox.Name = ControlSafeName(mName)
        pbox.TabIndex = 1
        pbox.TabStop = False
        pbox.BackColor = BackgroundColor
        mPB = pbox
        ctrl.Controls.Add(pbox)
    End Sub
    ''' <summary>
    ''' Returns an empty list when no background image is set, and otherwise a one-item list holding
    ''' that path.
    ''' </summary>
    Public Overrides Function ExternalFileList() As System.Collections.Generic.List(Of String)
        Dim ret As New List(Of String)
        If (BackgroundImageFile.Length > 0) Then
            ret.Add(BackgroundImageFile)
        End If
        Return ret
    End Function
End Class
