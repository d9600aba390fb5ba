' Builds a weather forecast panel from a template whose settings (feed file, font family and
' update interval in minutes) are stored as text options in the base TemplatePanel. Each Add
' method first converts the panel's stored position and size through the given CoordConvert,
' taking the margin into account. A form gets only an empty black PictureBox, which is kept in
' mPB. A web page gets a WPCForecastVertical component, and a graphics panel gets a preview bitmap
' drawn by that same component. Activate relies on AddToForm having run first, because until then
' mPB is Nothing.
Imports System
Imports System.Windows
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Text

Public Class TPForecastVertical
    Inherits TemplatePanel

    ' ====================================================================================
    'An object whose purpose is to define the appearance and content of a 
    ' visual template panel. One of these templates is applied to each
    ' media type to define the layout and format of all panels of that
    ' type.
    ' ====================================================================================

    Private mPB As PictureBox = Nothing

    ''' <summary>
    ''' The text of each member's ToString is the option key used by the properties and the
    ''' constructor, so renaming a member changes the stored key.
    ''' </summary>
    Private Enum Opts

        ' -- Give the URL of the XML weather feed file here --

        weather_feed_file

        ' -- Name of font to be used for the display --
        font_family

        ' -- Number of minutes before updating the feed --
        feed_update_minutes

    End Enum

    Public Property WeatherFeedFile() As String
        Get
            WeatherFeedFile = GetOption(Opts.weather_feed_file.ToString)
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.weather_feed_file.ToString, Value)
        End Set
    End Property

    Public Property FontFamily() As String
        Get
            FontFamily = Convert.ToString(GetOption(Opts.font_family.ToString))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.font_family.ToString, Value)
        End Set
    End Property

    Public Property FeedUpdateMinutes() As Integer
        Get
            ' The option is stored as text, so CInt parses it on every read; the constructor's
            ' default of "60" reads back as 60.
            FeedUpdateMinutes = CInt(GetOption(Opts.feed_update_minutes.ToString))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.feed_update_minutes.ToString, CStr(Value))
        End Set
    End Property

    Public Sub New()
        MyBase.new()
        ' Records this class's assembly-qualified name in mTPanelType, then seeds all three
        ' options so that every getter finds a value before anything is configured.
        Dim [MyClass] As Type = GetType(TPForecastVertical)
        mTPanelType = [MyClass].AssemblyQualifiedName
        SetOption(Opts.weather_feed_file.ToString, "")
        SetOption(Opts.font_family.ToString, "sans-serif")
        SetOption(Opts.feed_update_minutes.ToString, "60")
    End Sub


    Overrides Sub AddToForm(ByVal form As Form, ByVal cc As CoordConvert)

        Dim pLoc As New Point
        Dim pSize As New Size

        pLoc.X = cc.ConvertLeftX(mXloc, mMargin)
        pLoc.Y = cc.ConvertTopY(mYloc, mMargin)
        pSize.Width = cc.ConvertWidth(mWidth, mMargin)
        pSize.Height = cc.ConvertHeight(mHeight, mMargin)

        '
        ' Create control and add it to the form
        '
        Dim pb As New PictureBox
        pb.Location = pLoc
        pb.Size = pSize
        pb.Name = ControlSafeName(mName)
        pb.TabIndex = 1
        pb.TabStop = False
        pb.BackColor = Color.Black
        ' Kept so that Activate can tell whether the form control has been created.
        mPB = pb
        form.Controls.Add(pb)

    End Sub

    Overrides Sub Activate()
        If IsNothing(mPB) Then Exit Sub
    End Sub

    Overrides Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)
        Dim pLoc As New Point
        Dim pSize As New Size

        pLoc.X = cc.ConvertLeftX(mXloc, mMargin)
        pLoc.Y = cc.ConvertTopY(mYloc, mMargin)
        pSize.Width = cc.ConvertWidth(mWidth, mMargin)
        pSize.Height = cc.ConvertHeight(mHeight, mMargin)

        ' The component is given this template itself, along with the converted geometry and
        ' colours set below, and its padding is forced to zero.
        Dim wForeCastVertical As New WPCForecastVertical(Me)

        wForeCastVertical.Name = WebSafeName(mName)
        wForeCastVertical.Width = pSize.Width
        wForeCastVertical.Height = pSize.Height
        wForeCastVertical.TopY = pLoc.Y
        wForeCastVertical.LeftX = pLoc.X
        wForeCastVertical.BackgroundColor = BackgroundColor
        wForeCastVertical.ForegroundColor = ForegroundColor
        wForeCastVertical.Margin = cc.ConvertPadding(Margin)
        wForeCastVertical.Padding = cc.ConvertPadding(New Padding(0))

        '
        ' this object will create it's own html from the variables
        ' that we just set above.
        '
        wPage.AddComponent(wForeCastVertical)
    End Sub

    Overrides Sub AddToControl(ByVal ctrl As Control, ByVal cc As CoordConvert)

    End Sub

    Protected Function ComputeFontSize(ByVal totalHeight As Integer, ByVal fontHeightpct As Integer) As Integer

        ' Divides by 100.0 as a floating-point number and rounds through CType, which rounds
        ' halves to even: a height of 200 at 15 percent gives 30, while 25 at 10 percent gives
        ' 2.5, which becomes 2.
        Return CType(totalHeight * fontHeightpct / 100.0#, Integer)

    End Function

    Overrides Sub AddToGraphicsPanel(ByVal gp As GraphicsPanel, ByVal cc As CoordConvert)

        Dim pLoc As New Point
        Dim pSize As New Size

        pLoc.X = cc.ConvertLeftX(mXloc, mMargin)
        pLoc.Y = cc.ConvertTopY(mYloc, mMargin)
        pSize.Width = cc.ConvertWidth(mWidth, mMargin)
        pSize.Height = cc.ConvertHeight(mHeight, mMargin)


        Dim wForeCastVertical As New WPCForecastVertical(Me)

        wForeCastVertical.Name = WebSafeName(mName)
        wForeCastVertical.Width = pSize.Width
        wForeCastVertical.Height = pSize.Height
        wForeCastVertical.TopY = pLoc.Y
        wForeCastVertical.LeftX = pLoc.X
        wForeCastVertical.BackgroundColor = BackgroundColor
        wForeCastVertical.ForegroundColor = ForegroundColor
        wForeCastVertical.Margin = cc.ConvertPadding(Margin)
        wForeCastVertical.Padding = cc.ConvertPadding(New Padding(0))

        ' Any exception while rendering or adding the image is caught and ignored, so the graphics
        ' panel is left with no image for this template.
        Try

            ' The preview is drawn at the unconverted mWidth and mHeight, and the width_and_height
            ' resize mode then stretches it to fill the converted rectangle, centred over the
            ' background colour.
            Dim img As Bitmap = wForeCastVertical.MakePreviewImage(mWidth, mHeight)

            Dim resMode As GraphicsPanel.imageResizeMode = GraphicsPanel.imageResizeMode.width_and_height

            gp.AddImagePanel(pLoc.X, pLoc.Y, pSize.Width, pSize.Height, img, resMode, GraphicsPanel.imageAlign.center, BackgroundColor)

        Catch ex As Exception

        End Try

    End Sub


End Class
