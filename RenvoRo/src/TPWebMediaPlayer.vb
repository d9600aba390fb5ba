''' <summary>
''' Defines a media player panel whose settings are kept in the base option store under the Opts
''' names and seeded by the constructor. These cover a media list, the playlist choice and name,
''' percent and absolute placement, a background image and a resize flag. For the web page it builds
''' a WPCMediaPlayer from this panel and the CoordConvert, placed by the panel rectangle converted
''' without margin. The control output is a PictureBox in the background colour. The graphics
''' preview adds a blank panel and then an image panel over the same rectangle, with resizing
''' governed by ResizeToFit.
''' </summary>
Public Class TPWebMediaPlayer
    Inherits TemplatePanel

    ''' <summary>
    ''' Option keys; each member's ToString name is the key in the store.
    ''' </summary>
    Private Enum Opts
        media_list
        timer_ms
        use_existing_pl
        pl_name
        width_percent
        height_percent
        topy_percent
        leftx_percent
        absolute_coord_mode
        absolute_x
        absolute_y
        absolute_width
        absolute_height
        bg_image_file
        resize_image
    End Enum


    ''' <summary>
    ''' List of media objects for this panel
    ''' </summary>
    Public Property Media_List() As List(Of String)
        Get
            Return GetOptionList(Opts.media_list.ToString)
        End Get
        Set(ByVal Value As List(Of String))
            SetOptionList(Opts.media_list.ToString, Value)
        End Set
    End Property

    Public Property UseExistingPlaylist() As Boolean
        Get
            ' Parsed with Convert.ToBoolean from the stored text, whose default is the string form
            ' of False.
            Return Convert.ToBoolean(GetOption(Opts.use_existing_pl.ToString))
        End Get
        Set(ByVal Value As Boolean)
            SetOption(Opts.use_existing_pl.ToString, Value)
        End Set
    End Property
    Public Property PlaylistName() As String
        Get
            Return GetOption(Opts.pl_name.ToString)
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.pl_name.ToString, Value)
        End Set
    End Property
    ''' <summary>
    ''' The percent placement values are stored as text and narrowed to Integer on read. Their
    ''' defaults give 100 percent width and height, starting at 0, 0.
    ''' </summary>
    Public Property WidthPercent() As Integer
        Get
            Return GetOption(Opts.width_percent.ToString)
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.width_percent.ToString, Value)
        End Set
    End Property
    Public Property HeightPercent() As Integer
        Get
            Return GetOption(Opts.height_percent.ToString)
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.height_percent.ToString, Value)
        End Set
    End Property
    Public Property TopYPercent() As Integer
        Get
            Return GetOption(Opts.topy_percent.ToString)
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.topy_percent.ToString, Value)
        End Set
    End Property
    Public Property LeftXPercent() As Integer
        Get
            Return GetOption(Opts.leftx_percent.ToString)
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.leftx_percent.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' apply full screen absolute coordinates (AbsoluteX, AbsoluteY, AbsoluteWidth, AbsoluteHeight rather than panel coordinates
    ''' </summary>
    Public Property AbsoluteCoordMode() As Boolean
        Get
            Return Convert.ToBoolean(GetOption(Opts.absolute_coord_mode.ToString))
        End Get
        Set(ByVal Value As Boolean)
            SetOption(Opts.absolute_coord_mode.ToString, Value)
        End Set
    End Property
    Public Property AbsoluteX() As Integer
        Get
            ' Read with Convert.ToInt32. The constructor seeds no default for the absolute values,
            ' unlike the percent ones.
            Return Convert.ToInt32(GetOption(Opts.absolute_x.ToString))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.absolute_x.ToString, Value)
        End Set
    End Property
    Public Property AbsoluteY() As Integer
        Get
            Return Convert.ToInt32(GetOption(Opts.absolute_y.ToString))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.absolute_y.ToString, Value)
        End Set
    End Property
    Public Property AbsoluteWidth() As Integer
        Get
            Return Convert.ToInt32(GetOption(Opts.absolute_width.ToString))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.absolute_width.ToString, Value)
        End Set
    End Property
    Public Property AbsoluteHeight() As Integer
        Get
            Return Convert.ToInt32(GetOption(Opts.absolute_height.ToString))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.absolute_height.ToString, Value)
        End Set
    End Property

    Public Property BackgroundImageFile() As String
        Get
            Return GetOption(Opts.bg_image_file.ToString)
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.bg_image_file.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' if true image will be resized to fit within the panel. Otherwise image chosen will be real size centered in the panel
    ''' </summary>
    Public Property ResizeToFit() As Boolean
        Get
            ' Narrowed to Boolean from the stored value. The constructor stores True, so images
            ' are resized unless this is cleared.
            Return GetOption(Opts.resize_image.ToString)
        End Get
        Set(ByVal Value As Boolean)
            SetOption(Opts.resize_image.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' Records the type name, then seeds the defaults: an empty media list, no existing playlist,
    ''' playlist name "H1", full-size percent placement at 0, 0, absolute mode off, no background
    ''' image and resizing on.
    ''' </summary>
    Sub New()
        Dim t As Type = GetType(TPWebMediaPlayer)
        mTPanelType = t.AssemblyQualifiedName

        SetOptionList(Opts.media_list.ToString, New List(Of String))
        SetOption(Opts.use_existing_pl.ToString, Convert.ToString(False))
        SetOption(Opts.pl_name.ToString, "H1")
        SetOption(Opts.height_percent.ToString, "100")
        SetOption(Opts.width_percent.ToString, "100")
        SetOption(Opts.leftx_percent.ToString, "0")
        SetOption(Opts.topy_percent.ToString, "0")
        SetOption(Opts.absolute_coord_mode.ToString, Convert.ToString(False))
        SetOption(Opts.bg_image_file.ToString, "")
        SetOption(Opts.resize_image.ToString, True)
    End Sub

    Public Overrides Sub AddToForm(ByVal form As System.Windows.Forms.Form, ByVal cc As CoordConvert)
        Dim pt As Point
        pt.X = cc.ConvertLeftX(mXloc, mMargin)
        pt.Y = cc.ConvertTopY(mYloc, mMargin)
        Dim s As Size
        s.Width = cc.ConvertWidth(mWidth, mMargin)
        s.Height = cc.ConvertHeight(mHeight, mMargin)

    End Sub
    Public Overrides Sub Activate()

    End Sub

    Public Overrides Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)
        Dim pt As Point
        ' Uses the converter overloads that take no margin, unlike AddToControl and AddToForm.
        pt.X = cc.ConvertX(mXloc)
        pt.Y = cc.ConvertY(mYloc)
        Dim s As Size
        s.Width = cc.ConvertWidth(mWidth)
        s.Height = cc.ConvertHeight(mHeight)

        ' The component receives this panel and the converter; only the name, rectangle and
        ' background colour are set on it here.
        Dim wpc As New WPCMediaPlayer(Me, cc)

        wpc.Name = WebSafeName(mName)
        wpc.Name = WebSafeName(mName)
        wpc.Width = s.Width
        wpc.Height = s.Height
        wpc.TopY = pt.Y
        wpc.LeftX = pt.X
        wpc.BackgroundColor = BackgroundColor

        wPage.AddComponent(wpc)

    End Sub

    Public Overrides Sub AddToControl(ByVal ctrl As System.Windows.Forms.Control, ByVal cc As CoordConvert)
        Dim pt As Point
        pt.X = cc.ConvertLeftX(mXloc, mMargin)
        pt.Y = cc.ConvertTopY(mYloc, mMargin)
        Dim s As Size
        s.Width = cc.ConvertWidth(mWidth, mMargin)
        s.Height = cc.ConvertHeight(mHeight, mMargin)

        ' The control output is a PictureBox filled with the panel background colour and nothing
        ' else.
        Dim pb As New PictureBox
        pb.Location = pt
        pb.Size = s
        pb.Name = ControlSafeName(mName)
        pb.TabIndex = 1
        pb.TabStop = False
        pb.BackColor = BackgroundColor
        ctrl.Controls.Add(pb)
    End Sub

    Public Overrides Sub AddToGraphicsPanel(ByVal gp As GraphicsPanel, ByVal cc As CoordConvert)
        Dim PanelLeftX As Integer = cc.ConvertLeftX(mXloc, mMargin)
        Dim PanelTopY As Integer = cc.ConvertTopY(mYloc, mMargin)

        ' create a blank panel that will enclose the picture panel
        Dim bpWidth As Integer = cc.ConvertWidth(mWidth)
        Dim bpHeight As Integer = cc.ConvertHeight(mHeight)
        ' The blank and image panels both use the rectangle converted without margin, the same one
        ' the web output uses.
        Dim bpLeftX As Integer = cc.ConvertX(mXloc)
        Dim bpTopY As Integer = cc.ConvertY(mYloc)

        ' Added before the image panel, on the same rectangle, in the background colour.
        gp.AddBlankPanel(bpLeftX, bpTopY, bpWidth, bpHeight, BackgroundColor)

        Dim bg As Bitmap = Nothing
        Dim irMode As GraphicsPanel.imageResizeMode = GraphicsPanel.imageResizeMode.none
        If Me.BackgroundImageFile.Length <> 0 Then
            ' A file that cannot be loaded is ignored and bg stays Nothing; with no path set, bg
            ' is also Nothing.
            Try
                bg = New Bitmap(Me.BackgroundImageFile)
            Catch ex As Exception

            End Try
            irMode = GraphicsPanel.imageResizeMode.width_and_height
        End If

        ' This choice replaces the mode set above, so the resize mode depends only on ResizeToFit:
        ' True gives width_and_height and False gives none, whether or not an image loaded.
        If Me.ResizeToFit Then
            irMode = GraphicsPanel.imageResizeMode.width_and_height
        Else
            irMode = GraphicsPanel.imageResizeMode.none
        End If

        ' Passed with centre alignment and the panel background colour.
        gp.AddImagePanel(bpLeftX, bpTopY, bpWidth, bpHeight, bg, irMode, GraphicsPanel.imageAlign.center, Me.BackgroundColor)

    End Sub

End Class
