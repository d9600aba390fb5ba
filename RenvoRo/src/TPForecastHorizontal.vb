' Describes a horizontal weather forecast panel configured by a feed file path, a font family and
' a feed update interval in minutes, all kept as string options. On a form it only places a black
' PictureBox, remembered in mPB. For both web pages and graphics panels it builds a
' WPCForecastHorizontal from itself, with converted geometry and margin and zero padding. The
' graphics panel path also asks that component for a preview bitmap, sized from the unconverted
' width and height, and draws it as an image panel.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Xml.Serialization

Public Class TPForecastHorizontal
    Inherits TemplatePanel
    ''' <summary>
    ''' Assigned only by AddToForm; Activate returns early while it is still Nothing.
    ''' </summary>
    Private mPB As PictureBox = Nothing

    Private Enum Opts As Integer
        weather_feed_file = 0
        font_family = 1
        feed_update_minutes = 2
    End Enum


    Public Property WeatherFeedFile() As String
        Get
            Dim F_O As String
            F_O = Me.GetOption(Opts.weather_feed_file.ToString())
            Return F_O
        End Get
        Set(ByVal Value As String)
            Me.SetOption(Opts.weather_feed_file.ToString(), Value)
        End Set
    End Property

    Public Property FontFamily() As String
        Get
            Return Convert.ToString(Me.GetOption(Opts.font_family.ToString()))
        End Get
        Set(ByVal Value As String)
            Me.SetOption(Opts.font_family.ToString(), Value)
        End Set
    End Property

    Public Property FeedUpdateMinutes() As Integer
        Get
            ' The stored string becomes an Integer implicitly, so a non-numeric option value
            ' throws when this property is read.
            Return Me.GetOption(Opts.feed_update_minutes.ToString())
        End Get
        Set(ByVal value As Integer)
            Me.SetOption(Opts.feed_update_minutes.ToString(), value)
        End Set
    End Property

    Public Sub New()
        Dim tPanelType As Type
        tPanelType = GetType(TPForecastHorizontal)
        Me.mTPanelType = tPanelType.AssemblyQualifiedName
        'Set defaults
        Me.SetOption(Opts.weather_feed_file.ToString(), "")
        Me.SetOption(Opts.font_family.ToString(), "sans-serif")
        ' Stored directly as the string "60", which FeedUpdateMinutes reads back as 60.
        Me.SetOption(Opts.feed_update_minutes.ToString(), "60")
    End Sub

    Public Overrides Sub AddToForm(ByVal form As System.Windows.Forms.Form, ByVal cc As CoordConvert)
        Dim pt As Point
        Dim szf As Size

        'Convert coordinates to device independent values
        pt.X = cc.ConvertLeftX(mXloc, Me.mMargin)
        pt.Y = cc.ConvertTopY(mYloc, Me.mMargin)
        szf.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        szf.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)

        Dim pbox As New PictureBox()
        pbox.Location = pt
        pbox.Size = szf
        pbox.Name = Me.ControlSafeName(Me.mName)
        pbox.TabIndex = 1
        pbox.TabStop = False

        ' The placeholder is black whatever BackgroundColor is set to.
        pbox.BackColor = Color.Black
        mPB = pbox
        form.Controls.Add(pbox)
        
    End Sub


    Public Overrides Sub Activate()
        If IsNothing(Me.mPB) Then
            Exit Sub
        End If

    End Sub


    Public Overrides Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)
        Dim pt As Point
        Dim szf As Size

        'Convert coordinates to device independent values
        pt.X = cc.ConvertLeftX(mXloc, Me.mMargin)
        pt.Y = cc.ConvertTopY(mYloc, Me.mMargin)
        szf.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        szf.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)

        ' The component is constructed from this panel; only geometry, colors, margin and padding
        ' are set on it explicitly here.
        Dim wpForecast As New WPCForecastHorizontal(Me)
        wpForecast.Name = Me.WebSafeName(Me.mName)
        wpForecast.Width = szf.Width
        wpForecast.Height = szf.Height
        wpForecast.TopY = pt.Y
        wpForecast.LeftX = pt.X

        wpForecast.BackgroundColor = Me.BackgroundColor
        wpForecast.ForegroundColor = Me.ForegroundColor
        ' The margin goes through ConvertPadding, and the padding is always a converted all-zero
        ' Padding, so this panel has no text padding option.
        wpForecast.Margin = cc.ConvertPadding(Me.Margin)
        wpForecast.Padding = cc.ConvertPadding(New System.Windows.Forms.Padding(0))
        wPage.AddComponent(wpForecast)


    End Sub

    Public Overrides Sub AddToControl(ByVal ctrl As System.Windows.Forms.Control, ByVal cc As CoordConvert)


    End Sub

    '** Computes the font size based on total height of text box
    '* Font height is a percentage of total height
    Protected Function ComputeFontSize(ByVal totalHeight As Integer, _
                ByVal fontHeightpct As Integer) As Integer

        ' Integer percentage of the height, rounded by CInt: totalHeight 150 at 40 percent gives
        ' 150*40/100 = 60, while 25 at 10 percent gives 2.5, which CInt's round-half-to-even turns
        ' into 2.
        Return CInt((totalHeight * fontHeightpct) / 100)
    End Function


    Public Overrides Sub AddToGraphicsPanel(ByVal gp As GraphicsPanel, ByVal cc As CoordConvert)
        'Compute the locations and bounds of the graphics panel containing the forecast
        Dim pt As Point
        Dim sizef As Size

        'Convert coordinates to device independent values
        pt.X = cc.ConvertLeftX(mXloc, Me.mMargin)
        pt.Y = cc.ConvertTopY(mYloc, Me.mMargin)
        sizef.Width = cc.ConvertWidth(Me.mWidth, Me.mMargin)
        sizef.Height = cc.ConvertHeight(Me.mHeight, Me.mMargin)

        ' Built exactly as in AddToWebPage, but here the component is used only to render a
        ' preview image.
        Dim wpForecast As New WPCForecastHorizontal(Me)
        wpForecast.Name = Me.WebSafeName(Me.mName)
        wpForecast.Width = sizef.Width
        wpForecast.Height = sizef.Height
        wpForecast.TopY = pt.Y
        wpForecast.LeftX = pt.X
        wpForecast.BackgroundColor = Me.BackgroundColor
        wpForecast.ForegroundColor = Me.ForegroundColor
        wpForecast.Margin = cc.ConvertPadding(Me.Margin)
        wpForecast.Padding = cc.ConvertPadding(New System.Windows.Forms.Padding(0))

        '* get a preview and make it into a bitmap
        Try
            ' Anything thrown while making the preview or adding it is caught below and ignored,
            ' so a failure leaves no image panel for this forecast.
            Dim bm As Bitmap
            ' The preview is requested at the stored, unconverted width and height, then placed in
            ' the converted box with width_and_height resize.
            bm = wpForecast.MakePreviewImage(Me.mWidth, Me.mHeight)

            '* add a bitmap
            Dim resize As GraphicsPanel.imageResizeMode
            resize = GraphicsPanel.imageResizeMode.width_and_height
            gp.AddImagePanel(pt.X, pt.Y, sizef.Width, sizef.Height, bm, resize, _
                            GraphicsPanel.imageAlign.center, Me.BackgroundColor)
        Catch ex As Exception
        End Try

    End Sub

End Class
