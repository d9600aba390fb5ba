' Builds one bitmap from a list of rectangular sub-panels, each a colour fill, an image, or text
' over an optional background image. Callers create the panel, add sub-panels through the Add
' helpers or AddSubPanel, and then call GenerateBitmapImage. That method paints the background and
' then each sub-panel in the order added, so later panels cover earlier ones. Resizing is done by
' ImageScaler.ResizeImage.
Imports System.Drawing.Drawing2D
Public Class GraphicsPanel
    ''' <summary>
    ''' Plain record read by GenerateBitmapImage. Which fields matter depends on spType: for
    ''' example, textP is read only for text panels and must then be set. Drawing order follows list
    ''' position, not Level.
    ''' </summary>
    Public Class SubPanel
        Public spType As subPanelType
        Public Height As Integer = 0
        Public Width As Integer = 0
        Public XLoc As Integer = 0
        Public YLoc As Integer = 0
        Public spImage As Drawing.Image
        Public Level As Integer
        Public align As imageAlign
        Public resize As imageResizeMode
        Public bgcolor As Color
        Public fgcolor As Color
        Public textP As TextProperties
        Public number As Integer
    End Class
    ''' <summary>
    ''' pixelHeight is used as the font size in pixels and must be positive, because the default of
    ''' 0 makes the Font constructor throw.
    ''' </summary>
    Public Class TextProperties
        Public text As String
        Public pixelHeight As Integer = 0
        Public fontFamily As FontFamilies
        Public fontStyle As FontStyles
        Public textHAlign As textHorizontalAlign = textHorizontalAlign.center
        Public textVAlign As textVerticalAlign = textVerticalAlign.middle
        Public AutoWrap As Boolean = True
        Public textPadding As Padding
    End Class
    ''' <summary>
    ''' AddNumberedBlankPanel builds its panels with the text type, and GenerateBitmapImage has no
    ''' branch for numbered.
    ''' </summary>
    Public Enum subPanelType
        image
        text
        blank
        numbered
    End Enum
    Public Enum FontStyles
        Italic
        Normal
        Bold
    End Enum
    Public Enum FontFamilies
        Serif
        SansSerif
        Monospace
    End Enum
    Public Enum imageAlign
        top_left
        top_right
        bottom_left
        bottom_right
        center
        middle_left
        middle_right
        middle_top
        middle_bottom
    End Enum
    Public Enum imageResizeMode
        width_and_height
        by_width_maintain_aspect_ratio
        by_height_maintain_aspect_ratio
        none
    End Enum
    Public Enum textVerticalAlign
        top
        middle
        bottom
    End Enum
    Public Enum textHorizontalAlign
        left
        center
        right
    End Enum
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return mWidth
        End Get
        Set(ByVal Value As Integer)
            mWidth = Value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return mHeight
        End Get
        Set(ByVal Value As Integer)
            mHeight = Value
        End Set
    End Property
    Public Property XOffset() As Integer
        Get
            Return mXOffset
        End Get
        Set(ByVal Value As Integer)
            mXOffset = Value
        End Set
    End Property
    Public Property YOffset() As Integer
        Get
            Return mYOffset
        End Get
        Set(ByVal Value As Integer)
            mYOffset = Value
        End Set
    End Property
    Public Property BackgroundColor() As Color
        Get
            Return mBackgroundColor
        End Get
        Set(ByVal Value As Color)
            mBackgroundColor = Value
        End Set
    End Property
    ''' <summary>
    ''' The only constructor replaces these defaults and creates mSubPanels, so the list exists
    ''' before any Add call.
    ''' </summary>
    Dim mName As String = ""
    Dim mHeight As Integer = 768 - 6
    Dim mWidth As Integer = 1024 - 6
    Dim mXOffset As Integer = 0
    Dim mYOffset As Integer = 0
    Dim mBackgroundColor As Color = Color.Black
    Dim mSubPanels As Generic.List(Of SubPanel)

    Public Sub New(ByVal title As String, ByVal width As Integer, ByVal height As Integer)
        mName = title
        mWidth = width
        mHeight = height
        mSubPanels = New Generic.List(Of SubPanel)
    End Sub

    ''' <summary>
    ''' SubPanel is a class, so the list holds a reference, and changes made to sp before
    ''' GenerateBitmapImage show in the output.
    ''' </summary>
    Public Sub AddSubPanel(ByVal sp As SubPanel)
        mSubPanels.Add(sp)
    End Sub
    ''' <summary>
    ''' Each call returns a new bitmap owned by the caller and leaves the sub-panel list unchanged,
    ''' so repeated calls redraw the same content.
    ''' </summary>
    Public Function GenerateBitmapImage() As Bitmap
        Dim bmpRet As Bitmap = New Bitmap(mWidth, mHeight)
        Dim g As Graphics = Drawing.Graphics.FromImage(bmpRet)
        Dim brsBG As New SolidBrush(mBackgroundColor)
        Dim xOff As Integer = 0
        Dim yOff As Integer = 0


        g.InterpolationMode = InterpolationMode.HighQualityBicubic

        g.FillRectangle(brsBG, 0, 0, mWidth, mHeight)


        For Each sp As GraphicsPanel.SubPanel In mSubPanels
            ' Panels with zero or negative size are skipped before any type-specific work, which
            ' keeps the Bitmap constructors below from receiving invalid sizes.
            If sp.Width <= 0 Then Continue For
            If sp.Height <= 0 Then Continue For
            Select Case sp.spType
                Case GraphicsPanel.subPanelType.image
                    If sp.resize = GraphicsPanel.imageResizeMode.width_and_height Then
                        ' The copy is stretched to exactly the sub-panel size, ignoring aspect
                        ' ratio, and is disposed once drawn.
                        Dim bmpScaled As Bitmap = ImageScaler.ResizeImage(sp.Width, sp.Height, sp.spImage)
                        g.DrawImage(bmpScaled, sp.XLoc, sp.YLoc)
                        If bmpScaled IsNot sp.spImage Then bmpScaled.Dispose()
                    ElseIf sp.resize = GraphicsPanel.imageResizeMode.none Then
                        If sp.align = GraphicsPanel.imageAlign.center Then
                            'fill a rectangle with the background color to make sure that when the image is centered
                            'the background is the same as the image.
                            Dim bg As New SolidBrush(sp.bgcolor)
                            g.FillRectangle(bg, sp.XLoc, sp.YLoc, sp.Width, sp.Height)
                            bg.Dispose()

                            ' These offsets centre the image in the sub-panel. Example: a 200x100
                            ' panel with a 120x60 image gives 40 and 20. The division yields a
                            ' Double that is rounded half to even on assignment, so 79/2 becomes
                            ' 40 and 77/2 becomes 38. An image larger than the panel gives
                            ' negative offsets and extends past the panel's left and top edges.
                            Dim xEmpy As Integer = (sp.Width - sp.spImage.Width) / 2
                            Dim yEmpy As Integer = (sp.Height - sp.spImage.Height) / 2
                            g.DrawImage(sp.spImage, sp.XLoc + xEmpy, sp.YLoc + yEmpy, sp.spImage.Width, sp.spImage.Height)

                        End If
                    End If
                Case GraphicsPanel.subPanelType.blank
                    ' Blank panels, including image panels added with no image, are a plain fill
                    ' in bgcolor.
                    Dim bg As New SolidBrush(sp.bgcolor)

                    g.FillRectangle(bg, sp.XLoc, sp.YLoc, sp.Width, sp.Height)
                    bg.Dispose()
                Case GraphicsPanel.subPanelType.text
                    If sp.Width = 0 Then Continue For
                    If sp.Height = 0 Then Continue For
                    ' Text is drawn on a separate pane the size of the sub-panel and then copied
                    ' onto the main bitmap, so text cannot spread outside the sub-panel rectangle.
                    Dim bmpTextPane As Bitmap = New Bitmap(sp.Width, sp.Height)
                    Dim g2 As Graphics = Graphics.FromImage(bmpTextPane)


                    ' When a background image is present but not stretched, nothing else is
                    ' painted on the pane, so the main bitmap shows through around the text.
                    g2.Clear(Color.Transparent)


                    g2.SmoothingMode = SmoothingMode.AntiAlias
                    g2.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    Dim fStyle As System.Drawing.FontStyle = FontStyle.Regular
                    Select Case sp.textP.fontStyle
                        Case GraphicsPanel.FontStyles.Bold
                            fStyle = FontStyle.Bold
                        Case GraphicsPanel.FontStyles.Normal
                        Case GraphicsPanel.FontStyles.Italic
                            fStyle = FontStyle.Italic
                    End Select
                    Dim fontName As String = "Arial"
                    Select Case sp.textP.fontFamily
                        Case GraphicsPanel.FontFamilies.SansSerif
                            fontName = "Arial"
                        Case GraphicsPanel.FontFamilies.Serif
                            fontName = "Times New Roman"
                        Case GraphicsPanel.FontFamilies.Monospace
                            fontName = "Courier New"
                    End Select
                    ' GraphicsUnit.Pixel makes pixelHeight a size in pixels rather than points.
                    Dim objFont As Font = New System.Drawing.Font(fontName, sp.textP.pixelHeight, fStyle, GraphicsUnit.Pixel)

                    ' A background image is drawn only with width_and_height, stretched over the
                    ' whole pane. Without an image, the pane is filled with bgcolor, which
                    ' replaces the transparent clear.
                    If IsNothing(sp.spImage) = False Then
                        If sp.resize = GraphicsPanel.imageResizeMode.width_and_height Then
                            Dim bmpScaled As Bitmap = ImageScaler.ResizeImage(sp.Width, sp.Height, sp.spImage)
                            g2.DrawImage(bmpScaled, 0, 0)
                            If bmpScaled IsNot sp.spImage Then bmpScaled.Dispose()
                        End If

                    Else
                        g2.Clear(sp.bgcolor)

                    End If

                    Dim format As New System.Drawing.StringFormat()
                    Select Case sp.textP.textHAlign
                        Case GraphicsPanel.textHorizontalAlign.center
                            format.Alignment = Drawing.StringAlignment.Center
                        Case GraphicsPanel.textHorizontalAlign.left
                            format.Alignment = Drawing.StringAlignment.Near
                        Case GraphicsPanel.textHorizontalAlign.right
                            format.Alignment = Drawing.StringAlignment.Far
                    End Select
                    Select Case sp.textP.textVAlign
                        Case GraphicsPanel.textVerticalAlign.top
                            format.LineAlignment = Drawing.StringAlignment.Near
                        Case GraphicsPanel.textVerticalAlign.middle
                            format.LineAlignment = Drawing.StringAlignment.Center
                        Case GraphicsPanel.textVerticalAlign.bottom
                            format.LineAlignment = Drawing.StringAlignment.Far
                    End Select
                    Dim pad As Padding = sp.textP.textPadding

                    ' xOff and yOff stay 0, so the rectangle is in pane coordinates. Example: a
                    ' 200x50 pane with padding 5 on every side gives a 190x40 rectangle at (5,5),
                    ' and DrawString wraps and clips the text inside it.
                    Dim r As RectangleF = New RectangleF(xOff + pad.Left, yOff + pad.Top, sp.Width - (pad.Right + pad.Left), sp.Height - (pad.Top + pad.Bottom))

                    Dim fgBrush As New SolidBrush(sp.fgcolor)
                    g2.DrawString(sp.textP.text, objFont, fgBrush, r, format)
                    fgBrush.Dispose()
                    format.Dispose()
                    objFont.Dispose()
                    g2.Dispose()
                    g.DrawImage(bmpTextPane, sp.XLoc, sp.YLoc)
                    bmpTextPane.Dispose()

            End Select

        Next

        brsBG.Dispose()
        g.Dispose()
        Return bmpRet
    End Function

    ''' <summary>
    ''' A source smaller than both limits is returned as loaded. Otherwise the longer side is set to
    ''' its limit and the other side is scaled by the same ratio: 800x600 into 200x200 gives a ratio
    ''' of 0.25 and a 200x150 result. Square images take the height branch. Any failure, such as a
    ''' missing or non-image file, returns Nothing.
    ''' </summary>
    Private Function CreateThumbnail(ByVal lcFilename As String, ByVal lnWidth As Integer, ByVal lnHeight As Integer) As System.Drawing.Bitmap
        CreateThumbnail = Nothing
        Try
            Dim loBMP As Bitmap = New Bitmap(lcFilename)
            Dim loFormat As System.Drawing.Imaging.ImageFormat = loBMP.RawFormat
            Dim lnAY As Integer = 0
            Dim lnAX As Integer = 0
            Dim tnWidth As Integer
            Dim tnHeight As Integer
            Dim newWidth, newHeight As Integer

            tnWidth = loBMP.Width
            tnHeight = loBMP.Height

            newWidth = 0

            newHeight = 0

            ' The comparisons are strict, so an image exactly at a limit still goes through
            ' scaling.
            If (tnWidth < lnWidth And tnHeight < lnHeight) Then
                Return loBMP
            Else

                If (tnWidth > tnHeight) Then
                    Dim ratio As Decimal = (CType(lnWidth, Decimal) / CType(tnWidth, Decimal))
                    newWidth = lnWidth
                    Dim lnTemp As Decimal = tnHeight * ratio
                    ' CType from Decimal rounds half to even, so 150.5 becomes 150.
                    newHeight = CType(lnTemp, Integer)
                Else
                    Dim ratio As Decimal = (CType(lnHeight, Decimal) / CType(tnHeight, Decimal))
                    newHeight = lnHeight
                    Dim lnTemp As Decimal = tnWidth * ratio
                    newWidth = CType(lnTemp, Integer)
                End If

                CreateThumbnail = New Bitmap(newWidth, newHeight)
                Dim g As Graphics = Graphics.FromImage(CreateThumbnail)

                g.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                ' The white fill comes first so that transparent areas of the source end up white
                ' in the thumbnail.
                g.FillRectangle(Brushes.White, 0, 0, newWidth, newHeight)
                g.DrawImage(loBMP, 0, 0, newWidth, newHeight)
                g.Dispose()

                ' The source is released only on this path; on the early return it is itself the
                ' result.
                loBMP.Dispose()
            End If
        Catch
            Return Nothing
        End Try
        Return CreateThumbnail
    End Function

    ''' <summary>
    ''' Returns a new bitmap scaled uniformly, with CInt rounding each side: 640x480 at 0.5 gives
    ''' 320x240. A factor that rounds a side to 0 makes the Bitmap constructor throw. The source is
    ''' neither modified nor disposed.
    ''' </summary>
    Shared Function ScaleImage(ByVal scale_factor As Single, ByVal bm_source As Bitmap) As Bitmap
        ' Make a Bitmap to display the result.
        Dim bm_dest As New Bitmap(CInt(bm_source.Width * scale_factor), _
            CInt(bm_source.Height * scale_factor))

        ' Scale the image.
        Dim gr_dest As Graphics = Graphics.FromImage(bm_dest)
        ' Drawing one pixel past the bitmap's width and height makes the image reach the right and
        ' bottom edges, and the excess is clipped.
        gr_dest.DrawImage(bm_source, 0, 0, _
            bm_dest.Width + 1, _
            bm_dest.Height + 1)

        gr_dest.Dispose()
        Return bm_dest
    End Function

    ''' <summary>
    ''' Passing Nothing for img turns the panel into a blank fill in bgcolor. With an image, only
    ''' width_and_height, or none with center alignment, produce drawing.
    ''' </summary>
    Public Sub AddImagePanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal img As Drawing.Image, ByVal resizeMode As GraphicsPanel.imageResizeMode, ByVal imgAlign As imageAlign, ByVal bgcolor As Color)
        Dim sp As New GraphicsPanel.SubPanel
        If IsNothing(img) Then
            sp.spType = GraphicsPanel.subPanelType.blank
        Else
            sp.spType = GraphicsPanel.subPanelType.image
        End If

        sp.align = imgAlign
        sp.resize = resizeMode
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = img
        sp.bgcolor = bgcolor
        AddSubPanel(sp)
    End Sub

    Public Sub AddBlankPanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgcolor As Color)
        Dim sp As New GraphicsPanel.SubPanel
        sp.spType = GraphicsPanel.subPanelType.blank
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = Nothing
        sp.bgcolor = bgcolor
        AddSubPanel(sp)
    End Sub
    ''' <summary>
    ''' textP must not be Nothing, because GenerateBitmapImage reads its font settings. bgImage may
    ''' be Nothing, which gives a plain bgcolor background.
    ''' </summary>
    Public Sub AddTextPanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgImage As System.Drawing.Image, ByVal resizeMode As GraphicsPanel.imageResizeMode, ByVal imgAlign As imageAlign, ByVal fgcolor As Color, ByVal bgcolor As Color, ByVal textP As GraphicsPanel.TextProperties)
        Dim sp As New GraphicsPanel.SubPanel
        sp.spType = GraphicsPanel.subPanelType.text
        sp.align = imgAlign
        sp.resize = resizeMode
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0

        sp.spImage = bgImage
        sp.textP = textP
        sp.bgcolor = bgcolor
        sp.fgcolor = fgcolor
        AddSubPanel(sp)
    End Sub
    ''' <summary>
    ''' Renders num as bold, centred sans-serif text on a bgcolor fill, with the text colour taken
    ''' from ColorUtils.GetContrastingColor against black and white. textHeight must be positive for
    ''' the font to be created.
    ''' </summary>
    Public Sub AddNumberedBlankPanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal textHeight As Integer, ByVal bgcolor As Color, ByVal fgcolor As Color, ByVal num As Integer)
        Dim tp As New GraphicsPanel.TextProperties
        tp.text = CType(num, String)
        tp.fontFamily = GraphicsPanel.FontFamilies.SansSerif
        tp.fontStyle = GraphicsPanel.FontStyles.Bold
        tp.pixelHeight = textHeight
        tp.textHAlign = GraphicsPanel.textHorizontalAlign.center
        tp.textVAlign = GraphicsPanel.textVerticalAlign.middle


        Dim sp As New GraphicsPanel.SubPanel
        sp.spType = GraphicsPanel.subPanelType.text
        sp.align = GraphicsPanel.imageAlign.center
        sp.resize = GraphicsPanel.imageResizeMode.none
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = Nothing
        sp.textP = tp
        sp.bgcolor = bgcolor
        sp.fgcolor = ColorUtils.GetContrastingColor(bgcolor, Color.Black, Color.White)
        AddSubPanel(sp)
    End Sub


End Class
