''' <summary>
''' Holds the settings of an RSS ticker panel as named options and turns them into screen, web and
''' preview elements. Each public property reads or writes one option through the inherited
''' GetOption and SetOption, keyed by the name of an Opts member. The constructor seeds defaults for
''' every key except user_defined_main_title. AddToForm and AddToControl place a bare PictureBox and
''' keep it in mPB, AddToWebPage hands the panel itself to a WPCRssTickerCustomizable component, and
''' AddToGraphicsPanel draws a static layout with sample text. ExternalFileList and
''' SubsituteExternalReferences both work on the background image path, the only external file this
''' class reports.
''' </summary>
Public Class TPRssTickerCustomizable
    Inherits TemplatePanel

    ''' <summary>
    ''' Holds the last PictureBox created by AddToForm or AddToControl; it stays Nothing until one
    ''' of them runs, and Activate returns early while it is Nothing.
    ''' </summary>
    Private mPB As PictureBox = Nothing

    ''' <summary>
    ''' Saved under feed_display_option as its integer value (description_only 0,
    ''' description_plus_feed_title 1, description_plus_user_defined_title 2), so reordering or
    ''' inserting members changes the meaning of values already saved.
    ''' </summary>
    Public Enum FeedDisplayOptions
        description_only            'always show the description
        description_plus_feed_title 'always show the description of the feed that was just displayed, plus the title if it's different than the user defined main title
        description_plus_user_defined_title 'always show the description along with the user defined title.
    End Enum


    ''' <summary>
    ''' GetOption and SetOption use the member name produced by ToString as the key, so renaming a
    ''' member changes its key and it no longer matches values saved under the old name.
    ''' </summary>
    Private Enum Opts
        rss_feed                      'string - url of rss feed
        timer_ms                      'int - number of milliseconds between change
        main_title_font_family        'sans-serif, serif, monospace
        main_title_font_size          'int (pixels)
        main_title_font_weight        'normal, bold
        main_title_font_style         'normal, italic
        main_title_text_align         ' [left|center|right] where to align the text horizontally
        main_title_Y_offset           'Y offset assuming max height is 100
        main_title_enable             'True | False - weather to show main title even if it's from an feed
        main_title_vert_align         ' [top|center|bottom]  vertical alignment
        item_title_font_family        'sans-serif, serif, monospace
        item_title_font_size          'int (pixels)
        item_title_font_weight        'normal, bold
        item_title_font_style         'normal, italic
        item_title_text_align         ' [left|center|right] where to align the text horizontally
        item_title_Y_offset           'Y offset assuming max height is 100% (1-100)
        item_title_enable             'True | False - whether to show item title
        item_title_vert_align         ' [top|center|bottom]  vertical alignment
        description_font_family       'sans-serif, serif, monospace
        description_font_size         'int (pixels) - for the main text that's retrieved
        description_font_weight       'normal, bold
        description_font_style        'normal, italic
        description_text_align        ' [left|center|right] where to align the text horizontally
        description_Y_offset          'Y offset assuming max height is 100
        description_enable            'True | False - whether to show description (the main text that's retrieved).
        description_vert_align        'top | center | bottom] - vertical alignment
        pubdate_font_family           'sans-serif, serif, monospace
        pubdate_font_size             'int (pixels)
        pubdate_font_weight           'normal, bold
        pubdate_font_style            'normal, italic
        pubdate_text_align            ' [left|center|right] where to align the text horizontally
        pubdate_Y_offset              'Y offset assuming max height is 100
        pubdate_enable                'True | False - whether to show the pubdate (not that important so ensure that it's off if you wish to use)
        pubdate_vert_align            ' [top|center|bottom]  vertical alignment
        bg_image_file                 'not used after populate commplete
        text_padding                  'used to denote the margins around text
        feed_display_option           'enum - see FeedDisplayOptions
        max_chars                     'megative numbers or 0 will not be truncated
        feed_update_minutes           'integer value of minutes between updates
        user_defined_main_title       'this wil be displayed at the top of the rotation
        rss_data                      'string containing the serialized list of rss items 
    End Enum

    Public Property RssFeedFile() As String
        Get
            Dim res As String = GetOption(Opts.rss_feed.ToString)
            Return res
        End Get
        Set(ByVal value As String)
            SetOption(Opts.rss_feed.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' The getter converts with CInt, so a stored value that is not numeric text throws
    ''' InvalidCastException; the constructor default "20500" reads back as 20500 milliseconds.
    ''' </summary>
    Public Property TimerMS() As Integer
        Get
            Return CInt(GetOption(Opts.timer_ms.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.timer_ms.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' The family, weight and style strings are not checked here; AddToGraphicsPanel maps them
    ''' through PanelUtils.ConvertFamily and PanelUtils.ConvertStyle, which take the style and
    ''' weight together.
    ''' </summary>
    Public Property MainTitleFontFamily() As String
        Get
            Dim s As String = Convert.ToString(GetOption(Opts.main_title_font_family.ToString))
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.main_title_font_family.ToString, value)
        End Set
    End Property
    Public Property MainTitleFontSize() As Integer
        Get
            ' Reads through Convert.ToString and then CInt, so the default 20 comes back as 20;
            ' AddToGraphicsPanel passes the number through CoordConvert.ConvertHeight before using
            ' it as a pixel height.
            Dim s As Integer = CInt(Convert.ToString(GetOption(Opts.main_title_font_size.ToString)))
            Return s
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.main_title_font_size.ToString, value)
        End Set
    End Property
    Public Property MainTitleFontWeight() As String
        Get
            Dim s As String = Convert.ToString(GetOption(Opts.main_title_font_weight.ToString))
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.main_title_font_weight.ToString, value)
        End Set
    End Property
    Public Property MainTitleFontStyle() As String
        Get
            Dim s As String = Convert.ToString(GetOption(Opts.main_title_font_style.ToString))
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.main_title_font_style.ToString, value)
        End Set
    End Property
    Public Property MainTitleTextAlign() As String
        Get
            Return GetOption(Opts.main_title_text_align.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.main_title_text_align.ToString, value)
        End Set
    End Property
    ''' <summary>
    ''' Gives the percentage of the panel height at which this row starts; AddToGraphicsPanel
    ''' multiplies it by the converted panel height and divides by 100, so 25 on a 200-pixel panel
    ''' starts the row at pixel 50.
    ''' </summary>
    Public Property MainTitleYOffset() As Integer
        Get
            Return CInt(GetOption(Opts.main_title_Y_offset.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.main_title_Y_offset.ToString, value)
        End Set
    End Property
    ''' <summary>
    ''' CBool accepts the "True" or "False" text the constructor stores; when False, the row is left
    ''' out of the preview layout and the enabled row above it, if any, extends down to cover its
    ''' space.
    ''' </summary>
    Public Property MainTitleEnable() As Boolean
        Get
            Return CBool(GetOption(Opts.main_title_enable.ToString))
        End Get
        Set(ByVal value As Boolean)
            SetOption(Opts.main_title_enable.ToString, value)
        End Set
    End Property
    Public Property MainTitleVerticalAlign() As String
        Get
            Return GetOption(Opts.main_title_vert_align.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.main_title_vert_align.ToString, value)
        End Set
    End Property

    Public Property ItemTitleFontFamily() As String
        Get
            Dim s As String = Convert.ToString(GetOption(Opts.item_title_font_family.ToString))
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.item_title_font_family.ToString, value)
        End Set
    End Property
    Public Property ItemTitleFontSize() As Integer
        Get
            Dim s As Integer = CInt(Convert.ToString(GetOption(Opts.item_title_font_size.ToString)))
            Return s
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.item_title_font_size.ToString, value)
        End Set
    End Property
    Public Property ItemTitleFontWeight() As String
        Get
            Dim s As String = Convert.ToString(GetOption(Opts.item_title_font_weight.ToString))
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.item_title_font_weight.ToString, value)
        End Set
    End Property
    Public Property ItemTitleFontStyle() As String
        Get
            Dim s As String = Convert.ToString(GetOption(Opts.item_title_font_style.ToString))
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.item_title_font_style.ToString, value)
        End Set
    End Property
    Public Property ItemTitleTextAlign() As String
        Get
            Return GetOption(Opts.item_title_text_align.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.item_title_text_align.ToString, value)
        End Set
    End Property
    Public Property ItemTitleYOffset() As Integer
        Get
            Return CInt(GetOption(Opts.item_title_Y_offset.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.item_title_Y_offset.ToString, value)
        End Set
    End Property
    Public Property ItemTitleEnable() As Boolean
        Get
            Return CBool(GetOption(Opts.item_title_enable.ToString))
        End Get
        Set(ByVal value As Boolean)
            SetOption(Opts.item_title_enable.ToString, value)
        End Set
    End Property
    Public Property ItemTitleVerticalAlign() As String
        Get
            Return GetOption(Opts.item_title_vert_align.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.item_title_vert_align.ToString, value)
        End Set
    End Property

    Public Property DescriptionFontFamily() As String
        Get
            Dim s As String = Convert.ToString(GetOption(Opts.description_font_family.ToString))
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.description_font_family.ToString, value)
        End Set
    End Property
    Public Property DescriptionFontSize() As Integer
        Get
            Dim s As Integer = CInt(Convert.ToString(GetOption(Opts.description_font_size.ToString)))
            Return s
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.description_font_size.ToString, value)
        End Set
    End Property
    Public Property DescriptionFontWeight() As String
        Get
            Dim s As String = Convert.ToString(GetOption(Opts.description_font_weight.ToString))
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.description_font_weight.ToString, value)
        End Set
    End Property
    Public Property DescriptionFontStyle() As String
        Get
            Dim s As String = Convert.ToString(GetOption(Opts.description_font_style.ToString))
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.description_font_style.ToString, value)
        End Set
    End Property
    Public Property DescriptionTextAlign() As String
        Get
            Return GetOption(Opts.description_text_align.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.description_text_align.ToString, value)
        End Set
    End Property
    Public Property DescriptionYOffset() As Integer
        Get
            Return CInt(GetOption(Opts.description_Y_offset.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.description_Y_offset.ToString, value)
        End Set
    End Property
    Public Property DescriptionEnable() As Boolean
        Get
            Return CBool(GetOption(Opts.description_enable.ToString))
        End Get
        Set(ByVal value As Boolean)
            SetOption(Opts.description_enable.ToString, value)
        End Set
    End Property
    Public Property DescriptionVerticalAlign() As String
        Get
            Return GetOption(Opts.description_vert_align.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.description_vert_align.ToString, value)
        End Set
    End Property

    Public Property PubDateFontFamily() As String
        Get
            Dim s As String = Convert.ToString(GetOption(Opts.pubdate_font_family.ToString))
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.pubdate_font_family.ToString, value)
        End Set
    End Property
    Public Property PubDateFontSize() As Integer
        Get
            Dim s As Integer = CInt(Convert.ToString(GetOption(Opts.pubdate_font_size.ToString)))
            Return s
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.pubdate_font_size.ToString, value)
        End Set
    End Property
    Public Property PubDateFontWeight() As String
        Get
            Dim s As String = Convert.ToString(GetOption(Opts.pubdate_font_weight.ToString))
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.pubdate_font_weight.ToString, value)
        End Set
    End Property
    Public Property PubDateFontStyle() As String
        Get
            Dim s As String = Convert.ToString(GetOption(Opts.pubdate_font_style.ToString))
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.pubdate_font_style.ToString, value)
        End Set
    End Property
    Public Property PubDateTextAlign() As String
        Get
            Return GetOption(Opts.pubdate_text_align.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.pubdate_text_align.ToString, value)
        End Set
    End Property
    Public Property PubDateYOffset() As Integer
        Get
            Return CInt(GetOption(Opts.pubdate_Y_offset.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.pubdate_Y_offset.ToString, value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to "True" with an offset of 75, so on the default layout the sample date fills the
    ''' bottom quarter of the preview.
    ''' </summary>
    Public Property PubDateEnable() As Boolean
        Get
            Return CBool(GetOption(Opts.pubdate_enable.ToString))
        End Get
        Set(ByVal value As Boolean)
            SetOption(Opts.pubdate_enable.ToString, value)
        End Set
    End Property
    Public Property PubDateVerticalAlign() As String
        Get
            Return GetOption(Opts.pubdate_vert_align.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.pubdate_vert_align.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Gives the path of the image drawn under the text in AddToGraphicsPanel; an empty string
    ''' gives a blank panel in BackgroundColor and an empty ExternalFileList instead.
    ''' </summary>
    Public Property BackgroundImageFile() As String
        Get
            Dim s As String = GetOption(Opts.bg_image_file.ToString)
            Return s
        End Get
        Set(ByVal value As String)
            SetOption(Opts.bg_image_file.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as text made by PanelUtils.ConvertPaddingToString and read back by
    ''' PanelUtils.ConvertPaddingFromString, so both directions must use the same format; the same
    ''' padding is applied to every preview text row and to the web component.
    ''' </summary>
    Public Property TextPadding() As Padding
        Get
            Dim pc As New PaddingConverter
            Dim s As String = GetOption(Opts.text_padding.ToString)
            Return PanelUtils.ConvertPaddingFromString(s)
        End Get
        Set(ByVal value As Padding)
            Dim s As String = PanelUtils.ConvertPaddingToString(value)
            SetOption(Opts.text_padding.ToString, s)
        End Set
    End Property


    ''' <summary>
    ''' Stored as the enum's integer in text form, so description_plus_user_defined_title is saved
    ''' as "2"; the getter converts back with CInt and then CType, and an integer outside 0 to 2
    ''' yields an undefined enum value rather than an error.
    ''' </summary>
    Public Property FeedDisplayOption() As FeedDisplayOptions
        Get
            Return CType(CInt(GetOption(Opts.feed_display_option.ToString)), FeedDisplayOptions)
        End Get
        Set(ByVal value As FeedDisplayOptions)
            SetOption(Opts.feed_display_option.ToString, CInt(value).ToString)
        End Set
    End Property

    Public Property MaxCharacters() As Integer
        Get
            Return CInt(GetOption(Opts.max_chars.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.max_chars.ToString, value)
        End Set
    End Property

    Public Property FeedUpdateMinutes() As Integer
        Get
            Return CInt(GetOption(Opts.feed_update_minutes.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.feed_update_minutes.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' The constructor sets no default for this key; when the value is non-empty it replaces the
    ''' "Main Title" placeholder in the AddToGraphicsPanel preview.
    ''' </summary>
    Public Property UserDefinedMainTitle() As String
        Get
            Return GetOption(Opts.user_defined_main_title.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.user_defined_main_title.ToString, value)
        End Set
    End Property

    Public Property RSSData() As String
        Get
            Return GetOption(Opts.rss_data.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.rss_data.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Values go to SetOption in mixed forms, such as 20, "True" and "20500", and the typed getters
    ''' convert them back with CInt or CBool. A replacement default must therefore be text or a
    ''' value those conversions accept.
    ''' </summary>
    Public Sub New()
        ' Records the assembly-qualified name of this class in the inherited mTPanelType field.
        mTPanelType = GetType(TPRssTickerCustomizable).AssemblyQualifiedName

        SetOption(Opts.rss_feed.ToString, "")
        SetOption(Opts.timer_ms.ToString, "20500")
        SetOption(Opts.main_title_font_family.ToString, "sans-serif")
        SetOption(Opts.main_title_font_size.ToString, 20)
        SetOption(Opts.main_title_font_weight.ToString, "normal")
        SetOption(Opts.main_title_font_style.ToString, "normal")
        SetOption(Opts.main_title_text_align.ToString, "center")
        SetOption(Opts.main_title_Y_offset.ToString, 0)
        SetOption(Opts.main_title_enable.ToString, "True")
        SetOption(Opts.main_title_vert_align.ToString, "top")

        SetOption(Opts.item_title_font_family.ToString, "sans-serif")
        SetOption(Opts.item_title_font_size.ToString, 20)
        SetOption(Opts.item_title_font_weight.ToString, "normal")
        SetOption(Opts.item_title_font_style.ToString, "normal")
        SetOption(Opts.item_title_text_align.ToString, "center")
        SetOption(Opts.item_title_Y_offset.ToString, 25)
        SetOption(Opts.item_title_enable.ToString, "True")
        SetOption(Opts.item_title_vert_align.ToString, "top")

        SetOption(Opts.description_font_family.ToString, "sans-serif")
        SetOption(Opts.description_font_size.ToString, 20)
        SetOption(Opts.description_font_weight.ToString, "normal")
        SetOption(Opts.description_font_style.ToString, "normal")
        SetOption(Opts.description_text_align.ToString, "center")
        SetOption(Opts.description_Y_offset.ToString, 50)
        SetOption(Opts.description_enable.ToString, "True")
        SetOption(Opts.description_vert_align.ToString, "top")

        SetOption(Opts.pubdate_font_family.ToString, "sans-serif")
        SetOption(Opts.pubdate_font_size.ToString, 20)
        SetOption(Opts.pubdate_font_weight.ToString, "normal")
        SetOption(Opts.pubdate_font_style.ToString, "normal")
        SetOption(Opts.pubdate_text_align.ToString, "center")
        SetOption(Opts.pubdate_Y_offset.ToString, 75)
        SetOption(Opts.pubdate_enable.ToString, "True")
        SetOption(Opts.pubdate_vert_align.ToString, "top")

        SetOption(Opts.bg_image_file.ToString, "")
        ' Sets zero padding on all four sides, saved in the same string format the TextPadding
        ' getter reads.
        Dim v As New Padding(0)
        SetOption(Opts.text_padding.ToString, PanelUtils.ConvertPaddingToString(v))
        ' "0" reads back as FeedDisplayOptions.description_only.
        SetOption(Opts.feed_display_option.ToString, "0")
        SetOption(Opts.max_chars.ToString, "200")
        SetOption(Opts.feed_update_minutes.ToString, "10")

        SetOption(Opts.rss_data.ToString, "")


    End Sub

    ''' <summary>
    ''' Location and size come from the stored position, size and margin, converted through
    ''' CoordConvert. The PictureBox here is always black whatever BackgroundColor holds, unlike the
    ''' one built by AddToControl.
    ''' </summary>
    Public Overrides Sub AddToForm(ByVal form As System.Windows.Forms.Form, ByVal cc As CoordConvert)
        Dim sz As Size
        Dim pt As Point
        pt.X = cc.ConvertLeftX(mXloc, mMargin)
        pt.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim pb As New PictureBox
        pb.Location = pt
        pb.Size = sz
        pb.Name = ControlSafeName(mName)
        pb.TabIndex = 1
        pb.TabStop = False
        pb.BackColor = Color.Black

        ' Overwrites any earlier reference, so only the most recently created PictureBox is
        ' remembered.
        mPB = pb
        form.Controls.Add(pb)
    End Sub

    Public Overrides Sub Activate()
        If IsNothing(mPB) Then Return
    End Sub

    ''' <summary>
    ''' Passes this panel and the converter into WPCRssTickerCustomizable. It then copies the
    ''' converted bounds and both colors onto the component, along with the margin and TextPadding
    ''' converted through CoordConvert, and adds the component to the page.
    ''' </summary>
    Public Overrides Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)
        Dim sz As Size
        Dim pt As Point
        pt.X = cc.ConvertLeftX(mXloc, mMargin)
        pt.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim wpc As New WPCRssTickerCustomizable(Me, cc)
        wpc.Name = WebSafeName(mName)
        wpc.Width = sz.Width
        wpc.Height = sz.Height

        wpc.TopY = pt.Y
        wpc.LeftX = pt.X
        wpc.BackgroundColor = BackgroundColor
        wpc.ForegroundColor = ForegroundColor

        wpc.Margin = cc.ConvertPadding(Margin)
        wpc.Padding = cc.ConvertPadding(TextPadding)
        wPage.AddComponent(wpc)
    End Sub

    ''' <summary>
    ''' Uses the same bounds calculation as AddToForm, but the PictureBox takes BackgroundColor and
    ''' is added to an arbitrary control's collection; it also replaces mPB.
    ''' </summary>
    Public Overrides Sub AddToControl(ByVal ctrl As Windows.Forms.Control, ByVal cc As CoordConvert)
        Dim sz As Size
        Dim pt As Point
        pt.X = cc.ConvertLeftX(mXloc, mMargin)
        pt.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim pb As New PictureBox
        pb.Location = pt
        pb.Size = sz
        pb.Name = ControlSafeName(mName)
        pb.TabIndex = 1
        pb.TabStop = False
        pb.BackColor = BackgroundColor

        mPB = pb
        ctrl.Controls.Add(pb)
    End Sub

    ''' <summary>
    ''' Returns the background image path when one is set, and an empty list when the option is
    ''' empty.
    ''' </summary>
    Public Overrides Function ExternalFileList() As System.Collections.Generic.List(Of String)
        Dim l As New Generic.List(Of String)
        If BackgroundImageFile.Length <> 0 Then
            l.Add(BackgroundImageFile)
        End If
        Return l
    End Function

    ''' <summary>
    ''' Draws a static preview: first a background, either an image or a blank panel, then one text
    ''' panel for each enabled row, stacked by their Y offsets. Each row shows placeholder text,
    ''' except the main title, which shows UserDefinedMainTitle when that is set.
    ''' </summary>
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As GraphicsPanel, ByVal cc As CoordConvert)
        Dim sz As Size
        Dim pt As Point

        pt.X = cc.ConvertLeftX(mXloc, mMargin)
        pt.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)

        If BackgroundImageFile.Length <> 0 Then
            Dim bmp As Bitmap = Nothing
            ' A missing or unreadable file makes New Bitmap throw; the exception is swallowed, so
            ' bmp stays Nothing and is still passed to AddImagePanel.
            Try
                bmp = New Bitmap(BackgroundImageFile)
            Catch ex As Exception
            End Try
            Dim resizeMode As GraphicsPanel.imageResizeMode = GraphicsPanel.imageResizeMode.width_and_height
            gp.AddImagePanel(pt.X, pt.Y, sz.Width, sz.Height, bmp, resizeMode, GraphicsPanel.imageAlign.center, BackgroundColor)
        Else
            gp.AddBlankPanel(pt.X, pt.Y, sz.Width, sz.Height, BackgroundColor)
        End If

        ' l and optlist grow in step, so entry i of the offsets always belongs to entry i of the
        ' option keys; the four enable flags allow at most four entries.
        Dim l As New Generic.List(Of Integer)
        Dim optlist As New Generic.List(Of Opts)
        If MainTitleEnable Then
            l.Add(MainTitleYOffset)
            optlist.Add(Opts.main_title_Y_offset)
        End If

        If ItemTitleEnable Then
            l.Add(ItemTitleYOffset)
            optlist.Add(Opts.item_title_Y_offset)
        End If

        If DescriptionEnable Then
            l.Add(DescriptionYOffset)
            optlist.Add(Opts.description_Y_offset)
        End If

        ' The pub date row is included whenever it is enabled.
        If PubDateEnable Then
            l.Add(PubDateYOffset)
            optlist.Add(Opts.pubdate_Y_offset)
        End If

        Dim yoff As Integer() = l.ToArray
        Dim optArray As Opts() = optlist.ToArray
        ' Sorts the offsets ascending and moves each Opts key with its offset, which puts the rows
        ' in top-to-bottom order whatever order they were added in. Array.Sort is not stable, so
        ' two rows with equal offsets can come out in either order.
        Array.Sort(yoff, optArray)

        ' sz.Height has already been converted, so the offsets computed below are pixels of the
        ' displayed panel.
        Dim panel_height As Integer = sz.Height
        Dim panel_width As Integer = sz.Width
        Dim pixel_height As Integer
        Dim text_height As Integer
        Dim x As Integer

        'Note, the array can't be bigger than this because all items are unique keys
        Dim pix_offsets(3) As Integer
        Dim family(3) As String
        Dim ysizes(3) As String
        Dim weights(3) As String
        Dim styles(3) As String
        Dim alignH(3) As String
        Dim alignV(3) As String
        Dim text(3) As String
        Dim colors(3) As String

        ' Holds one TextProperties per possible row; the loop below fills them in sorted order, so
        ' txtprop(idx) and pix_offsets(idx) always describe the same row.
        Dim txtprop(3) As GraphicsPanel.TextProperties
        txtprop(0) = New GraphicsPanel.TextProperties
        txtprop(1) = New GraphicsPanel.TextProperties
        txtprop(2) = New GraphicsPanel.TextProperties
        txtprop(3) = New GraphicsPanel.TextProperties

        Dim fam As GraphicsPanel.FontFamilies = GraphicsPanel.FontFamilies.SansSerif
        Dim sty As GraphicsPanel.FontStyles = GraphicsPanel.FontStyles.Normal
        Dim idx As Integer

        idx = 0
        ' Each branch converts its row's font size through CoordConvert.ConvertHeight and maps its
        ' family, style and alignment through PanelUtils; all rows share the converted
        ' TextPadding.
        For Each o As Opts In optArray
            Select Case o
                Case Opts.main_title_Y_offset
                    pixel_height = cc.ConvertHeight(MainTitleFontSize)
                    fam = PanelUtils.ConvertFamily(MainTitleFontFamily)
                    sty = PanelUtils.ConvertStyle(MainTitleFontStyle, MainTitleFontWeight)

                    txtprop(idx).fontFamily = fam
                    txtprop(idx).fontStyle = sty
                    txtprop(idx).pixelHeight = pixel_height
                    txtprop(idx).textHAlign = PanelUtils.ConvertTextAlign(MainTitleTextAlign)
                    txtprop(idx).textVAlign = PanelUtils.ConvertVerticalAlign(MainTitleVerticalAlign)
                    txtprop(idx).textPadding = cc.ConvertPadding(TextPadding)


                    If UserDefinedMainTitle.Length <> 0 Then
                        txtprop(idx).text = UserDefinedMainTitle
                    Else
                        txtprop(idx).text = "Main Title"
                    End If

                    ' CInt rounds halves to the nearest even number: on a 250-pixel panel an
                    ' offset of 25 gives 62.5, which becomes 62.
                    pix_offsets(idx) = CInt(panel_height * MainTitleYOffset / 100.0)
                Case Opts.item_title_Y_offset
                    pixel_height = cc.ConvertHeight(ItemTitleFontSize)
                    fam = PanelUtils.ConvertFamily(ItemTitleFontFamily)
                    sty = PanelUtils.ConvertStyle(ItemTitleFontStyle, ItemTitleFontWeight)

                    txtprop(idx).fontFamily = fam
                    txtprop(idx).fontStyle = sty
                    txtprop(idx).pixelHeight = pixel_height
                    txtprop(idx).textHAlign = PanelUtils.ConvertTextAlign(ItemTitleTextAlign)
                    txtprop(idx).textVAlign = PanelUtils.ConvertVerticalAlign(ItemTitleVerticalAlign)
                    txtprop(idx).textPadding = cc.ConvertPadding(TextPadding)
                    txtprop(idx).text = "Item Title"


                    pix_offsets(idx) = CInt(panel_height * (ItemTitleYOffset) / 100.0)
                Case Opts.pubdate_Y_offset
                    pixel_height = cc.ConvertHeight(PubDateFontSize)
                    fam = PanelUtils.ConvertFamily(PubDateFontFamily)
                    sty = PanelUtils.ConvertStyle(PubDateFontStyle, PubDateFontWeight)

                    txtprop(idx).fontFamily = fam
                    txtprop(idx).fontStyle = sty
                    txtprop(idx).pixelHeight = pixel_height
                    txtprop(idx).textHAlign = PanelUtils.ConvertTextAlign(PubDateTextAlign)
                    txtprop(idx).textVAlign = PanelUtils.ConvertVerticalAlign(PubDateVerticalAlign)
                    txtprop(idx).textPadding = cc.ConvertPadding(TextPadding)
                    ' Uses a fixed sample date string as the placeholder for this row.
                    txtprop(idx).text = "Fri, 30 Apr 2010 10:21:05"

                    pix_offsets(idx) = CInt(panel_height * (PubDateYOffset) / 100.0)
                Case Opts.description_Y_offset
                    pixel_height = cc.ConvertHeight(DescriptionFontSize)
                    fam = PanelUtils.ConvertFamily(DescriptionFontFamily)
                    sty = PanelUtils.ConvertStyle(DescriptionFontStyle, DescriptionFontWeight)

                    txtprop(idx).fontFamily = fam
                    txtprop(idx).fontStyle = sty
                    txtprop(idx).pixelHeight = pixel_height
                    txtprop(idx).textHAlign = PanelUtils.ConvertTextAlign(DescriptionTextAlign)
                    txtprop(idx).textVAlign = PanelUtils.ConvertVerticalAlign(DescriptionVerticalAlign)
                    txtprop(idx).textPadding = cc.ConvertPadding(TextPadding)
                    txtprop(idx).text = "Description text"

                    pix_offsets(idx) = CInt(panel_height * (DescriptionYOffset) / 100.0)
            End Select
            idx += 1
        Next

        ' This is zero when every row is disabled; the loop below then adds nothing and only the
        ' background is drawn.
        Dim num_items As Integer = optArray.Length

        idx = 0
        text_height = 0
        x = 0
        ' Each row runs from its own offset to the next row's offset, and the last row runs to the
        ' bottom of the panel. With the default offsets 0, 25, 50 and 75 on a 200-pixel panel, the
        ' rows start at 0, 50, 100 and 150 and each is 50 high; with the description disabled, the
        ' item title becomes 100 high.
        For Each o As Opts In optArray
            ' Two rows with equal offsets give the earlier one a height of 0. An offset above 100
            ' starts its row below the panel, and if that row is last its height is negative.
            If idx < (num_items - 1) Then
                text_height = pix_offsets(idx + 1) - pix_offsets(idx)
            Else
                text_height = panel_height - pix_offsets(idx)
            End If

            ' Every text panel spans the full converted width starting at pt.X, and is moved down
            ' by the panel top pt.Y plus its own pixel offset.
            gp.AddTextPanel(x + pt.X, pix_offsets(idx) + pt.Y, sz.Width, text_height, Nothing, GraphicsPanel.imageResizeMode.none, GraphicsPanel.imageAlign.center, ForegroundColor, Color.Transparent, txtprop(idx))

            idx += 1
        Next
    End Sub

    ''' <summary>
    ''' Replaces the background image path with its mapped value when the path is set and is a key
    ''' in KeyTable; an empty path or a missing key leaves the option unchanged.
    ''' </summary>
    Public Overrides Sub SubsituteExternalReferences(ByVal KeyTable As System.Collections.Generic.Dictionary(Of String, String))
        Dim l As New Generic.List(Of String)
        If BackgroundImageFile.Length <> 0 AndAlso KeyTable.ContainsKey(BackgroundImageFile) Then
            BackgroundImageFile = KeyTable.Item(BackgroundImageFile)
        End If
    End Sub
End Class
