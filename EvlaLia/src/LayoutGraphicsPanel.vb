' Composes one bitmap from a list of rectangular sub-panels laid out on a canvas of fixed pixel
' size: image panels, solid fills, text panels, and bordered panels with rounded corners,
' gradients or opacity. The Add methods fill in a SubPanel record and append it to mSubPanels in
' call order. Some of them load a bitmap from a LayoutImage file name, and some map
' LayoutTextProperties through BestGuessFontFamily and BestGuessFontStyle. GenerateBitmapImage
' fills the canvas with the background color, then draws the panels in list order, so later panels
' paint over earlier ones. It uses RoundCorners, ChangeOpacity and CreateGradientImage, which each
' return a new bitmap. Last, it scales the canvas to the requested output size.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Collections.Generic

Public Class LayoutGraphicsPanel

    ''' <summary>
    ''' Chooses which Case of GenerateBitmapImage draws a panel. A type with no Case there
    ''' (numbered) draws nothing; AddNumberedBlankPanel stores its number as a text panel instead.
    ''' </summary>
    Enum subPanelType
        image = 0 'has an image
        text 'just text with backgound image
        blank 'a solid color
        numbered 'a solid color and number
        ''' <summary>
        ''' Drawn on an offscreen bitmap so that a border inset, rounded corners, a gradient and
        ''' opacity can be applied before it reaches the canvas.
        ''' </summary>
        super_panel
        ''' <summary>
        ''' Text drawn on an offscreen bitmap with a transparent or solid background, then faded by
        ''' opacity; it never carries a background image.
        ''' </summary>
        super_text
    End Enum
    ''' <summary>
    ''' GenerateBitmapImage acts only on center, and only when the resize mode is none; with other
    ''' values such an image is not drawn.
    ''' </summary>
    Enum imageAlign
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
    ''' <summary>
    ''' Only width_and_height and none have drawing code in GenerateBitmapImage; with the two
    ''' aspect-ratio modes no image is drawn for the panel.
    ''' </summary>
    Enum imageResizeMode
        width_and_height 'resize to width and height. Can result in image distortion
        by_width_maintain_aspect_ratio 'width fixed, height fixed on aspect ratio
        by_height_maintain_aspect_ratio 'height fixed, width fixed on aspect ratio
        none ' do not resize image, place at top left
    End Enum
    ''' <summary>
    ''' Mapped to GDI+ generic families by ConvertToSystemFontFamily, and to concrete font names by
    ''' ConvertFontFamily.
    ''' </summary>
    Enum FontFamilies
        Serif
        SansSerif
        Monospace
    End Enum
    ''' <summary>
    ''' Turned into a System.Drawing.FontStyle when text is drawn; Normal falls through to
    ''' FontStyle.Regular.
    ''' </summary>
    Enum FontStyles
        Italic
        Normal
        Bold
        Italic_And_Bold
    End Enum
    Enum textHorizontalAlign
        left
        center
        right
    End Enum
    Enum textVerticalAlign
        top
        middle
        bottom
    End Enum
    ''' <summary>
    ''' Text settings shared by the text and super_text panels; one instance may be referenced by
    ''' more than one panel, because it is stored by reference.
    ''' </summary>
    Class TextProperties
        Public text As String
        ''' <summary>
        ''' Used as the Font size in GraphicsUnit.Pixel. The GDI+ Font constructor rejects sizes
        ''' that are not positive, so the default 0 must be replaced before rendering.
        ''' </summary>
        Public pixelHeight As Integer = 0
        Public fontFamily As FontFamilies
        Public fontStyle As FontStyles
        Public textHAlign As textHorizontalAlign = textHorizontalAlign.center
        Public textVAlign As textVerticalAlign = textVerticalAlign.middle
        ''' <summary>
        ''' When False, rendering adds StringFormatFlags.NoWrap so the text is not broken into lines
        ''' at the layout rectangle's width.
        ''' </summary>
        Public AutoWrap As Boolean = True
        ''' <summary>
        ''' Shrinks the text layout rectangle from each side of the panel before DrawString.
        ''' </summary>
        Public textPadding As LayoutPadding
    End Class
    ''' <summary>
    ''' One rectangle in canvas pixel coordinates, with its top-left corner at (XLoc, YLoc). Which
    ''' of the other fields matter depends on spType.
    ''' </summary>
    Class SubPanel
        Public spType As subPanelType
        Public Height As Integer = 0
        Public Width As Integer = 0
        Public XLoc As Integer = 0
        Public YLoc As Integer = 0
        ''' <summary>
        ''' Held by reference; the caller's Image is never disposed here, only intermediate bitmaps
        ''' made from it.
        ''' </summary>
        Public spImage As Image
        Public Level As Integer
        Public align As imageAlign
        Public resize As imageResizeMode
        Public bgcolor As Color
        Public fgcolor As Color
        Public textP As TextProperties
        Public number As Integer
        ''' <summary>
        ''' Tested as a truth value: any nonzero radius turns on rounding through RoundCorners.
        ''' </summary>
        Public borderRadius As Integer = 0
        ''' <summary>
        ''' Drawn directly when exactly 1. Any other value goes through ChangeOpacity, which happens
        ''' only for super_panel, super_text, and image panels that also have a border radius.
        ''' </summary>
        Public opacity As Double = 1
        ''' <summary>
        ''' In super_panel rendering the image or gradient is inset by this many pixels on every
        ''' side, so a ring of bgcolor that wide shows around it.
        ''' </summary>
        Public borderSize As Integer = 0
        ''' <summary>
        ''' Drawn only when the super_panel has no image, since the image branch is tested first.
        ''' </summary>
        Public spLinearGradient As LayoutGradient = Nothing
    End Class
    ''' <summary>
    ''' Layout canvas size in pixels; the constructor always overwrites both defaults.
    ''' </summary>
    Private mHeight As Integer = 762
    Private mWidth As Integer = 1018
    Private mBackgroundColor As Color = Color.Black
    Public ReadOnly Property Width() As Integer
        Get
            Return mWidth
        End Get
    End Property
    Public ReadOnly Property Height() As Integer
        Get
            Return mHeight
        End Get
    End Property
    ''' <summary>
    ''' Fills the whole canvas before any panel is drawn.
    ''' </summary>
    Public Property BackgroundColor() As Color
        Get
            Return mBackgroundColor

        End Get
        Set(ByVal value As Color)
            mBackgroundColor = value

        End Set
    End Property
    ''' <summary>
    ''' Draw order: the first panel added is painted first and can be covered by later ones.
    ''' </summary>
    Private mSubPanels As List(Of SubPanel)
    ''' <summary>
    ''' Panel coordinates are relative to this canvas. GenerateBitmapImage allocates a Bitmap of
    ''' this size, which fails if either value is not positive.
    ''' </summary>
    Sub New(ByVal width As Integer, ByVal height As Integer)
        mWidth = width
        mHeight = height
        mSubPanels = New List(Of SubPanel)
    End Sub
    ''' <summary>
    ''' Appends the record as given with no validation; it stays referenced, so later changes to its
    ''' fields show up in the next render.
    ''' </summary>
    Public Sub AddSubPanel(ByVal sp As SubPanel)
        mSubPanels.Add(sp)
    End Sub
    ''' <summary>
    ''' Stores bgcolor in mBackgroundColor before rendering, so the new background also applies to
    ''' every later call of the two-argument overload.
    ''' </summary>
    Public Function GenerateBitmapImage(ByVal outputWidth As Integer, ByVal outputHeight As Integer, ByVal bgcolor As Color) As Bitmap

        mBackgroundColor = bgcolor
        Return GenerateBitmapImage(outputWidth, outputHeight)

    End Function
    ''' <summary>
    ''' A Nothing image makes a blank panel filled with bgcolor instead of an image panel.
    ''' </summary>
    Public Sub AddImagePanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal img As Image, ByVal resizeMode As imageResizeMode, ByVal imgAlign As imageAlign, ByVal bgcolor As Color)
        Dim sp As New SubPanel
        If IsNothing(img) Then
            sp.spType = subPanelType.blank
        Else
            sp.spType = subPanelType.image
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
    ''' <summary>
    ''' Solid rectangle of bgcolor with no image, text or rounding.
    ''' </summary>
    Public Sub AddBlankPanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgcolor As Color)
        Dim sp As New SubPanel
        sp.spType = subPanelType.blank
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
    ''' Text over an optional background image. The image is drawn only when resizeMode is
    ''' width_and_height. With no image the panel is cleared to bgcolor; with an image and another
    ''' resize mode, the area behind the text stays transparent.
    ''' </summary>
    Public Sub AddTextPanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgImage As Image, ByVal resizeMode As imageResizeMode, ByVal imgAlign As imageAlign, ByVal fgcolor As Color, ByVal bgcolor As Color, ByVal textP As TextProperties)
        Dim sp As New SubPanel

        sp.spType = subPanelType.text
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
    ''' Renders the number as a bold sans-serif label centred in a text panel.
    ''' </summary>
    Public Sub AddNumberedBlankPanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal textHeight As Integer, ByVal bgcolor As Color, ByVal fgcolor As Color, ByVal num As Integer)
        Dim sp As SubPanel
        Dim tp As New TextProperties

        tp.text = CStr(num)
        tp.fontFamily = FontFamilies.SansSerif
        tp.fontStyle = FontStyles.Bold
        tp.pixelHeight = textHeight
        tp.textHAlign = textHorizontalAlign.center
        tp.textVAlign = textVerticalAlign.middle
        sp = New SubPanel
        sp.spType = subPanelType.text
        sp.align = imageAlign.center
        sp.resize = imageResizeMode.none
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = Nothing
        sp.textP = tp
        sp.bgcolor = bgcolor
        ' The text color is picked by ColorUtils.GetContrastingColor from bgcolor, choosing
        ' between black and white, so the number stays readable on any fill.
        sp.fgcolor = ColorUtils.GetContrastingColor(bgcolor, Color.Black, Color.White)
        AddSubPanel(sp)
    End Sub

    ''' <summary>
    ''' Same as the other AddTextPanel overload, but font, style and alignments come from layout
    ''' descriptors and the background image is loaded from its file name.
    ''' </summary>
    Public Sub AddTextPanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgImage As LayoutImage, ByVal resizeMode As imageResizeMode, ByVal imgAlign As imageAlign, ByVal fgcolor As LayoutColor, ByVal bgcolor As LayoutColor, ByVal Text As String, ByVal textOpt As LayoutTextProperties, ByVal textPadding As LayoutPadding)
        Dim sp As New SubPanel
        Dim ff As FontFamilies
        Dim fs As FontStyles
        Dim tp As New TextProperties
        Dim tbmp As Bitmap = Nothing

        ' A font name or style the guessers do not recognise ends up as SansSerif and Normal.
        ff = BestGuessFontFamily(textOpt.FontFamily)
        fs = BestGuessFontStyle(textOpt.FontStyle, textOpt.FontWeight)
        tp.text = Text
        tp.fontFamily = ff
        tp.fontStyle = fs
        tp.pixelHeight = textOpt.FontSize

        ' Center is preset and only left or right replace it, so center and any unrecognised value
        ' both give centred text.
        tp.textHAlign = textHorizontalAlign.center
        Select Case textOpt.AlignHoriz
            Case LayoutTextProperties.HorizontalAlignments.left
                tp.textHAlign = textHorizontalAlign.left
            Case LayoutTextProperties.HorizontalAlignments.right
                tp.textHAlign = textHorizontalAlign.right

        End Select
        ' Middle is preset and only top or bottom replace it.
        tp.textVAlign = textVerticalAlign.middle
        Select Case textOpt.AlignVert
            Case LayoutTextProperties.VerticalAlignments.top
                tp.textVAlign = textVerticalAlign.top
            Case LayoutTextProperties.VerticalAlignments.bottom
                tp.textVAlign = textVerticalAlign.bottom
        End Select

        tp.textPadding = textPadding
        If Not IsNothing(bgImage) Then
            ' A file name of nonzero length is tried. The Length integer is used as a Boolean, so
            ' any positive length counts as True.
            If bgImage.FileName.Length Then
                Try

                    ' Any load failure is swallowed and tbmp stays Nothing, so the panel is drawn
                    ' as text on a bgcolor fill.
                    tbmp = New Bitmap(bgImage.FileName)
                Catch ex As Exception

                End Try
            End If
        End If

        sp.spType = subPanelType.text
        sp.align = imgAlign
        sp.resize = resizeMode
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = tbmp
        sp.textP = tp
        sp.bgcolor = bgcolor.LColor
        sp.fgcolor = fgcolor.LColor
        AddSubPanel(sp)
    End Sub
    ''' <summary>
    ''' Loads the image from the LayoutImage file name. A load failure, or a name of zero length,
    ''' makes a blank bgcolor panel instead.
    ''' </summary>
    Public Sub AddImagePanel(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgImage As LayoutImage, ByVal resizeMode As imageResizeMode, ByVal imgAlign As imageAlign, ByVal bgcolor As Color)
        Dim sp As New SubPanel
        Dim tbmp As Bitmap = Nothing

        If bgImage.FileName.Length Then
            Try
                tbmp = New Bitmap(bgImage.FileName)
            Catch ex As Exception
            End Try
        End If
        ' The panel type follows whether loading succeeded, not whether a name was given.
        If IsNothing(tbmp) Then
            sp.spType = subPanelType.blank
        Else
            sp.spType = subPanelType.image
        End If
        sp.align = imgAlign
        sp.resize = resizeMode
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = tbmp

        sp.bgcolor = bgcolor
        AddSubPanel(sp)

    End Sub
    ''' <summary>
    ''' Text on a plain bgcolor background with no image. wrap sets AutoWrap; the default True lets
    ''' lines break at the padded width.
    ''' </summary>
    Public Sub AddTextBlock(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal fgcolor As LayoutColor, ByVal bgcolor As LayoutColor, ByVal Text As String, ByVal textOpt As LayoutTextProperties, ByVal textPadding As LayoutPadding, Optional ByVal wrap As Boolean = True)
        Dim sp As New SubPanel
        Dim ff As FontFamilies
        Dim fs As FontStyles
        Dim tp As New TextProperties


        ff = BestGuessFontFamily(textOpt.FontFamily)
        fs = BestGuessFontStyle(textOpt.FontStyle, textOpt.FontWeight)
        tp.text = Text
        tp.fontFamily = ff
        tp.fontStyle = fs
        tp.pixelHeight = textOpt.FontSize

        tp.textHAlign = textHorizontalAlign.center
        Select Case textOpt.AlignHoriz
            Case LayoutTextProperties.HorizontalAlignments.left
                tp.textHAlign = textHorizontalAlign.left
            Case LayoutTextProperties.HorizontalAlignments.right
                tp.textHAlign = textHorizontalAlign.right

        End Select
        tp.textVAlign = textVerticalAlign.middle
        Select Case textOpt.AlignVert
            Case LayoutTextProperties.VerticalAlignments.top
                tp.textVAlign = textVerticalAlign.top
            Case LayoutTextProperties.VerticalAlignments.bottom
                tp.textVAlign = textVerticalAlign.bottom
        End Select

        tp.textPadding = textPadding


        sp.spType = subPanelType.text
        sp.align = imageAlign.center
        sp.resize = imageResizeMode.none
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = Nothing
        sp.textP = tp
        sp.bgcolor = bgcolor.LColor
        sp.fgcolor = fgcolor.LColor
        sp.textP.AutoWrap = wrap
        AddSubPanel(sp)
    End Sub

    ''' <summary>
    ''' Renders all panels onto a canvas of the layout size, then returns it, or a copy scaled to
    ''' outputWidth by outputHeight. The caller owns the returned bitmap.
    ''' </summary>
    Public Function GenerateBitmapImage(ByVal outputWidth As Integer, ByVal outputHeight As Integer) As Bitmap
        ' The canvas is always built at the layout size, so panel coordinates need no scaling;
        ' scaling is the final step.
        Dim bmp As New Bitmap(mWidth, mHeight)
        Dim g As Graphics
        Dim cX, cY As Integer

        Dim brush As New SolidBrush(mBackgroundColor)
        cX = 0
        cY = 0
        g = Graphics.FromImage(bmp)
        ' Affects every DrawImage that scales onto the canvas.
        g.InterpolationMode = InterpolationMode.HighQualityBicubic
        g.FillRectangle(brush, 0, 0, mWidth, mHeight)

        For Each sp As SubPanel In mSubPanels
            ' Panels with no area are skipped before any offscreen Bitmap is allocated, since a
            ' Bitmap of zero width or height cannot be created.
            If sp.Width <= 0 Then Continue For
            If sp.Height <= 0 Then Continue For
            Select Case sp.spType
                Case subPanelType.super_panel
                    Dim bmpSuper As Bitmap
                    Dim gSuper As Graphics
                    Dim tbrush As SolidBrush
                    Dim cheight, cwidth, innerX, innerY, tradius As Integer
                    Dim img As Bitmap

                    cheight = sp.Height
                    cwidth = sp.Width
                    innerX = sp.XLoc
                    innerY = sp.YLoc
                    tradius = sp.borderRadius

                    ' Border inset, for example Width 200, Height 100, borderSize 10, borderRadius
                    ' 30: the inner area is 180 by 80 at offset 10, and the inner radius is 30 -
                    ' 10 = 20.
                    If sp.borderSize <> 0 Then
                        cheight = cheight - sp.borderSize * 2
                        cwidth = cwidth - sp.borderSize * 2
                        innerX = innerX + sp.borderSize
                        innerY = innerY + sp.borderSize
                        ' The inner radius never goes below zero. With borderRadius 8 and
                        ' borderSize 10 it becomes 0, and the inner content keeps square corners.
                        tradius = IIf(sp.borderRadius - sp.borderSize <= 0, 0, sp.borderRadius - sp.borderSize)
                    End If
                    ' The offscreen bitmap spans the full panel. Clearing it to bgcolor gives both
                    ' the panel fill and the visible border ring around content drawn at
                    ' (borderSize, borderSize).
                    bmpSuper = New Bitmap(sp.Width, sp.Height)
                    gSuper = Graphics.FromImage(bmpSuper)

                    gSuper.Clear(sp.bgcolor)
                    If Not IsNothing(sp.spImage) Then
                        If sp.resize = imageResizeMode.width_and_height Then
                            ' The image is stretched to the inner area, not the full panel, and
                            ' then rounded with the inner radius so it matches the outer rounding.
                            img = ImageScaler.ResizeImage(cwidth, cheight, sp.spImage)
                            If tradius Then
                                Dim imgResized As Bitmap = img
                                img = RoundCorners(imgResized, tradius, Color.Transparent)
                                ' The source bitmap is disposed only when it is a new object,
                                ' never when it is the panel's own spImage.
                                If imgResized IsNot sp.spImage Then imgResized.Dispose()
                            End If
                            gSuper.DrawImage(img, sp.borderSize, sp.borderSize)
                            If img IsNot sp.spImage Then img.Dispose()
                        ElseIf sp.resize = imageResizeMode.none Then
                            ' With no resizing, a centred image is placed in the full panel,
                            ' ignoring the border inset, and clipped to the panel's bitmap.
                            If sp.align = imageAlign.center Then
                                Dim locX, locY As Integer
                                ' The integer difference divided by 2 gives a Double, which is
                                ' rounded back to Integer on assignment. A 101-pixel panel and a
                                ' 50-pixel image give 25.5, stored as 26. A larger image gives a
                                ' negative offset, so it overhangs evenly on both sides.
                                locX = CInt(sp.Width - sp.spImage.Width) / 2
                                locY = CInt(sp.Height - sp.spImage.Height) / 2
                                gSuper.DrawImage(sp.spImage, locX, locY, sp.spImage.Width, sp.spImage.Height)
                            End If
                        End If
                    ElseIf Not IsNothing(sp.spLinearGradient) Then

                        ' The gradient fills only the inner area; the border ring keeps bgcolor.
                        img = CreateGradientImage(cwidth, cheight, sp.spLinearGradient)
                        If tradius Then
                            Dim imgGradient As Bitmap = img
                            img = RoundCorners(imgGradient, tradius, Color.Transparent)
                            imgGradient.Dispose()
                        End If
                        gSuper.DrawImage(img, sp.borderSize, sp.borderSize)
                        img.Dispose()
                    End If
                    gSuper.Dispose()
                    ' Outer rounding uses the full borderRadius with Transparent corners, so the
                    ' canvas below shows through them.
                    If sp.borderRadius Then
                        Dim bmpSquare As Bitmap = bmpSuper
                        bmpSuper = RoundCorners(bmpSquare, sp.borderRadius, Color.Transparent)
                        bmpSquare.Dispose()
                    End If
                    ' ChangeOpacity returns a faded copy, which is drawn and disposed; bmpSuper is
                    ' disposed in both paths.
                    If sp.opacity <> 1 Then
                        Dim nimg As Bitmap = ChangeOpacity(bmpSuper, sp.opacity)
                        g.DrawImage(nimg, sp.XLoc, sp.YLoc)
                        nimg.Dispose()
                    Else
                        g.DrawImage(bmpSuper, sp.XLoc, sp.YLoc)
                    End If
                    bmpSuper.Dispose()

                Case subPanelType.super_text
                    If sp.Width = 0 OrElse sp.Height = 0 Then Continue For
                    Dim bmpText As New Bitmap(sp.Width, sp.Height)
                    Dim gText As Graphics = Graphics.FromImage(bmpText)
                    Dim tfs As System.Drawing.FontStyle
                    Dim tff As FontFamily
                    Dim tf As System.Drawing.Font
                    Dim tsf As StringFormat
                    Dim tpadding As LayoutPadding
                    Dim trectf As RectangleF

                    ' Starts transparent, so when bgcolor is Color.Transparent only the glyphs
                    ' cover the canvas.
                    gText.Clear(Color.Transparent)
                    gText.SmoothingMode = SmoothingMode.AntiAlias
                    gText.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    tfs = FontStyle.Regular
                    Select Case sp.textP.fontStyle
                        Case FontStyles.Bold
                            tfs = FontStyle.Bold
                        Case FontStyles.Italic
                            tfs = FontStyle.Italic
                        Case FontStyles.Italic_And_Bold
                            tfs = FontStyle.Bold Or FontStyle.Italic
                    End Select
                    tff = ConvertToSystemFontFamily(sp.textP.fontFamily)
                    tf = New Font(tff, sp.textP.pixelHeight, tfs, GraphicsUnit.Pixel)
                    ' Color inequality compares the name as well as the ARGB value, so only the
                    ' named Color.Transparent skips this fill.
                    If sp.bgcolor <> Color.Transparent Then
                        gText.Clear(sp.bgcolor)
                    End If
                    tsf = New StringFormat()
                    Select Case sp.textP.textHAlign
                        Case textHorizontalAlign.center
                            tsf.Alignment = StringAlignment.Center
                        Case textHorizontalAlign.left
                            tsf.Alignment = StringAlignment.Near
                        Case textHorizontalAlign.right
                            tsf.Alignment = StringAlignment.Far
                    End Select
                    Select Case sp.textP.textVAlign
                        Case textVerticalAlign.top
                            tsf.LineAlignment = StringAlignment.Near
                        Case textVerticalAlign.middle
                            tsf.LineAlignment = StringAlignment.Center
                        Case textVerticalAlign.bottom
                            tsf.LineAlignment = StringAlignment.Far
                    End Select
                    tpadding = sp.textP.textPadding
                    ' Padding shrinks the layout rectangle. For Width 300 with Left 10 and Right
                    ' 20, the text area starts at x 10 and is 270 wide.
                    trectf = New RectangleF(0 + tpadding.Left, 0 + tpadding.Top, sp.Width - (tpadding.Right + tpadding.Left), sp.Height - (tpadding.Top + tpadding.Bottom))
                    Dim tbrush As New SolidBrush(sp.fgcolor)
                    If sp.textP.AutoWrap Then
                        gText.DrawString(sp.textP.text, tf, tbrush, trectf, tsf)
                    Else
                        tsf.FormatFlags = StringFormatFlags.NoWrap
                        gText.DrawString(sp.textP.text, tf, tbrush, trectf, tsf)

                    End If
                    tbrush.Dispose()
                    tsf.Dispose()
                    tf.Dispose()
                    gText.Dispose()
                    ' Fading happens after the text and background are complete, so both are faded
                    ' together.
                    If sp.opacity <> 1 Then
                        Dim bmpOpaque As Bitmap = bmpText
                        bmpText = ChangeOpacity(bmpOpaque, sp.opacity)
                        bmpOpaque.Dispose()
                    End If

                    g.DrawImage(bmpText, sp.XLoc, sp.YLoc)
                    bmpText.Dispose()


                Case subPanelType.image


                    ' The image is stretched to the panel size, ignoring aspect ratio.
                    If sp.resize = imageResizeMode.width_and_height Then
                        Dim img As Bitmap = ImageScaler.ResizeImage(sp.Width, sp.Height, sp.spImage)
                        If sp.borderRadius Then
                            ' Rounded corners here are filled with the panel's bgcolor, not made
                            ' transparent as in super_panel.
                            Dim imgRounded As Bitmap = RoundCorners(img, sp.borderRadius, sp.bgcolor)
                            ' Opacity is applied only in this rounded path; an unrounded stretched
                            ' image is always drawn fully opaque.
                            If sp.opacity <> 1 Then
                                Dim nimg As Bitmap = ChangeOpacity(imgRounded, sp.opacity)
                                g.DrawImage(nimg, sp.XLoc, sp.YLoc)
                            Else
                                g.DrawImage(imgRounded, sp.XLoc, sp.YLoc)
                            End If
                        Else
                            g.DrawImage(img, sp.XLoc, sp.YLoc)
                        End If

                    ElseIf sp.resize = imageResizeMode.none Then
                        ' The whole panel rectangle is filled with bgcolor first, then the image
                        ' is drawn at natural size and centred. A larger image extends beyond the
                        ' panel on the canvas, because it is drawn directly and not on a clipped
                        ' offscreen bitmap.
                        If sp.align = imageAlign.center Then
                            'center and top-left for now
                            ' no scaling, no cropping, just placement on background

                            Dim br As New SolidBrush(sp.bgcolor)
                            g.FillRectangle(br, sp.XLoc, sp.YLoc, sp.Width, sp.Height)
                            Dim locX, locY As Integer
                            locX = CInt(sp.Width - sp.spImage.Width) / 2
                            locY = CInt(sp.Height - sp.spImage.Height) / 2
                            g.DrawImage(sp.spImage, sp.XLoc + locX, sp.YLoc + locY, sp.spImage.Width, sp.spImage.Height)
                        End If

                    End If
                Case subPanelType.blank
                    Dim br As New SolidBrush(sp.bgcolor)
                    g.FillRectangle(br, sp.XLoc, sp.YLoc, sp.Width, sp.Height)

                ' Text panels render offscreen at panel size, then are drawn at full opacity; the
                ' opacity field is not applied here.
                Case subPanelType.text
                    If sp.Width = 0 OrElse sp.Height = 0 Then Continue For
                    Dim bmpText As New Bitmap(sp.Width, sp.Height)
                    Dim gText As Graphics = Graphics.FromImage(bmpText)
                    Dim tfs As System.Drawing.FontStyle
                    Dim tff As FontFamily
                    Dim tf As System.Drawing.Font
                    Dim tsf As StringFormat
                    Dim tpadding As LayoutPadding
                    Dim trectf As RectangleF

                    gText.Clear(Color.Transparent)
                    gText.SmoothingMode = SmoothingMode.AntiAlias
                    gText.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    tfs = FontStyle.Regular
                    Select Case sp.textP.fontStyle
                        Case FontStyles.Bold
                            tfs = FontStyle.Bold
                        Case FontStyles.Italic
                            tfs = FontStyle.Italic
                        Case FontStyles.Italic_And_Bold
                            tfs = FontStyle.Bold Or FontStyle.Italic
                    End Select
                    tff = ConvertToSystemFontFamily(sp.textP.fontFamily)
                    tf = New Font(tff, sp.textP.pixelHeight, tfs, GraphicsUnit.Pixel)
                    ' A background image replaces the bgcolor fill but is drawn only when
                    ' stretched with width_and_height; any other resize mode leaves the background
                    ' transparent.
                    If Not IsNothing(sp.spImage) Then
                        If sp.resize = imageResizeMode.width_and_height Then
                            Dim bmpImg As Bitmap = ImageScaler.ResizeImage(sp.Width, sp.Height, sp.spImage)
                            gText.DrawImage(bmpImg, 0, 0)
                        End If

                    Else
                        gText.Clear(sp.bgcolor)
                    End If
                    tsf = New StringFormat()
                    Select Case sp.textP.textHAlign
                        Case textHorizontalAlign.center
                            tsf.Alignment = StringAlignment.Center
                        Case textHorizontalAlign.left
                            tsf.Alignment = StringAlignment.Near
                        Case textHorizontalAlign.right
                            tsf.Alignment = StringAlignment.Far
                    End Select
                    Select Case sp.textP.textVAlign
                        Case textVerticalAlign.top
                            tsf.LineAlignment = StringAlignment.Near
                        Case textVerticalAlign.middle
                            tsf.LineAlignment = StringAlignment.Center
                        Case textVerticalAlign.bottom
                            tsf.LineAlignment = StringAlignment.Far
                    End Select
                    tpadding = sp.textP.textPadding
                    trectf = New RectangleF(0 + tpadding.Left, 0 + tpadding.Top, sp.Width - (tpadding.Right + tpadding.Left), sp.Height - (tpadding.Top + tpadding.Bottom))
                    Dim tbrush As New SolidBrush(sp.fgcolor)
                    If sp.textP.AutoWrap Then
                        gText.DrawString(sp.textP.text, tf, tbrush, trectf, tsf)
                    Else
                        tsf.FormatFlags = StringFormatFlags.NoWrap
                        gText.DrawString(sp.textP.text, tf, tbrush, trectf, tsf)
                    End If
                    tbrush.Dispose()
                    tsf.Dispose()
                    tf.Dispose()
                    gText.Dispose()
                    g.DrawImage(bmpText, sp.XLoc, sp.YLoc)
                    bmpText.Dispose()
            End Select
        Next
        g.Dispose()
        brush.Dispose()
        ' If the requested size equals the layout size the canvas itself is returned. Otherwise
        ' ImageScaler makes a scaled copy and the canvas is disposed.
        If outputWidth = mWidth AndAlso outputHeight = mHeight Then
            Return bmp
        Else
            Dim resized As Bitmap = ImageScaler.ResizeImage(outputWidth, outputHeight, bmp)
            bmp.Dispose()
            Return resized

        End If
    End Function
    ''' <summary>
    ''' Maps the enum to a concrete font name, with Arial for sans-serif and for any value not
    ''' listed.
    ''' </summary>
    Private Function ConvertFontFamily(ByVal ff As FontFamilies)
        Dim strF As String
        strF = "Arial"
        Select Case ff
            Case FontFamilies.SansSerif
                strF = "Arial"
            Case FontFamilies.Serif
                strF = "Times New Roman"
            Case FontFamilies.Monospace
                strF = "Courier New"

        End Select
        Return strF
    End Function
    ''' <summary>
    ''' Maps the enum to a GDI+ generic family, so rendering does not depend on a particular
    ''' installed font name. SansSerif is the fallback.
    ''' </summary>
    Private Function ConvertToSystemFontFamily(ByVal ff As FontFamilies) As FontFamily
        Dim strF As New FontFamily(Drawing.Text.GenericFontFamilies.SansSerif)
        Select Case ff
            Case FontFamilies.SansSerif
                strF = New FontFamily(Drawing.Text.GenericFontFamilies.SansSerif)
            Case FontFamilies.Serif
                strF = New FontFamily(Drawing.Text.GenericFontFamilies.Serif)
            Case FontFamilies.Monospace
                strF = New FontFamily(Drawing.Text.GenericFontFamilies.Monospace)
        End Select
        Return strF
    End Function

    ''' <summary>
    ''' Returns a new bitmap the size of StartImage, with the image inside a rounded rectangle and
    ''' BackgroundColor in the four clipped corners. StartImage is not disposed.
    ''' </summary>
    Public Function RoundCorners(ByVal StartImage As Image, ByVal CornerRadius As Integer, ByVal BackgroundColor As Color) As Bitmap

        ' AddArc takes the bounding box of the arc's ellipse, so the radius is doubled to get its
        ' diameter. Radius 10 gives 20 by 20 boxes in each corner.
        CornerRadius *= 2
        Dim RoundedImage As New Bitmap(StartImage.Width, StartImage.Height)
        Dim g As Graphics = Graphics.FromImage(RoundedImage)
        g.Clear(BackgroundColor)
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' A TextureBrush tiles the image from the origin, so filling the path copies the source
        ' pixels at their own positions.
        Dim brush As New TextureBrush(StartImage)
        Dim gp As New GraphicsPath()
        ' The arcs run clockwise from the top-left (start 180) through top-right (270),
        ' bottom-right (0) and bottom-left (90). FillPath joins them with straight edges into one
        ' closed shape.
        gp.AddArc(0, 0, CornerRadius, CornerRadius, 180, 90)
        gp.AddArc(0 + RoundedImage.Width - CornerRadius, 0, CornerRadius, CornerRadius, 270, 90)
        gp.AddArc(0 + RoundedImage.Width - CornerRadius, 0 + RoundedImage.Height - CornerRadius, CornerRadius, CornerRadius, 0, 90)
        gp.AddArc(0, 0 + RoundedImage.Height - CornerRadius, CornerRadius, CornerRadius, 90, 90)
        g.FillPath(brush, gp)
        gp.Dispose()
        brush.Dispose()
        g.Dispose()
        Return RoundedImage
    End Function
    ''' <summary>
    ''' Bordered, rounded panel with no image; it is drawn as bgcolor only, because the delegated
    ''' call passes no image and no gradient.
    ''' </summary>
    Public Sub AddPanelWithBorder(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgcolor As Color, ByVal BorderRadius As Integer, ByVal BorderSize As Integer, ByVal Opacity As Double)
        AddImagePanelWithBorder(LeftX, TopY, Width, Height, Nothing, imageResizeMode.none, imageAlign.center, bgcolor, BorderRadius, BorderSize, Opacity)
    End Sub
    ''' <summary>
    ''' Bordered panel whose inner area is filled with the linear gradient lg, since no image is
    ''' set.
    ''' </summary>
    Public Sub AddPanelWithBorder(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgcolor As Color, ByVal BorderRadius As Integer, ByVal BorderSize As Integer, ByVal Opacity As Double, ByVal lg As LayoutGradient)
        Dim sp As New SubPanel
        Dim tbmp As Bitmap = Nothing

        sp.spType = subPanelType.super_panel
        sp.align = imageAlign.center
        sp.resize = imageResizeMode.none
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = tbmp
        sp.bgcolor = bgcolor
        sp.borderRadius = BorderRadius
        sp.borderSize = BorderSize
        sp.opacity = Opacity
        sp.spLinearGradient = lg

        AddSubPanel(sp)

    End Sub
    ''' <summary>
    ''' Bordered, rounded, optionally faded panel with an image loaded from a file. A missing or
    ''' unreadable file leaves only bgcolor and the border.
    ''' </summary>
    Public Sub AddImagePanelWithBorder(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal bgImage As LayoutImage, ByVal resizeMode As imageResizeMode, ByVal imgAlign As imageAlign, ByVal bgcolor As Color, ByVal BorderRadius As Integer, ByVal BorderSize As Integer, ByVal Opacity As Double)
        Dim sp As New SubPanel
        Dim tbmp As Bitmap = Nothing

        If Not IsNothing(bgImage) Then
            If bgImage.FileName.Length Then
                Try
                    ' Load errors are swallowed; the panel stays super_panel and simply draws
                    ' without an image.
                    tbmp = New Bitmap(bgImage.FileName)
                Catch ex As Exception
                End Try
            End If
        End If
        sp.spType = subPanelType.super_panel
        sp.align = imgAlign
        sp.resize = resizeMode
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = tbmp

        sp.bgcolor = bgcolor
        sp.borderRadius = BorderRadius
        sp.borderSize = BorderSize
        sp.opacity = Opacity
        sp.spLinearGradient = Nothing
        AddSubPanel(sp)
    End Sub

    ''' <summary>
    ''' Returns a new bitmap with every pixel's alpha scaled by opacityvalue, which is narrowed from
    ''' Double to Single by callers.
    ''' </summary>
    Public Function ChangeOpacity(ByVal img As Image, ByVal opacityvalue As Single) As Bitmap
        Dim img2 As New Bitmap(img.Width, img.Height)
        Dim gr As Graphics = Graphics.FromImage(img2)

        Dim colormatrix As New ColorMatrix()
        ' The default ColorMatrix is the identity, and Matrix33 scales alpha. At 0.5 a fully
        ' opaque pixel (alpha 255) ends up about half transparent, while RGB is unchanged.
        colormatrix.Matrix33 = opacityvalue
        Dim imgAttribute As New ImageAttributes()
        imgAttribute.SetColorMatrix(colormatrix, ColorMatrixFlag.[Default], ColorAdjustType.Bitmap)
        gr.DrawImage(img, New Rectangle(0, 0, img2.Width, img2.Height), 0, 0, img.Width, _
         img.Height, GraphicsUnit.Pixel, imgAttribute)
        gr.Dispose()

        Return img2
    End Function
    ''' <summary>
    ''' Like AddTextBlock but creates a super_text panel, so Opacity is applied and a Transparent
    ''' bgcolor leaves the canvas visible behind the text.
    ''' </summary>
    Public Sub AddTextBlockWithOpacity(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal fgcolor As LayoutColor, ByVal bgcolor As LayoutColor, ByVal Text As String, ByVal textOpt As LayoutTextProperties, ByVal textPadding As LayoutPadding, ByVal wrap As Boolean, ByVal Opacity As Double)
        Dim sp As New SubPanel
        Dim ff As FontFamilies
        Dim fs As FontStyles
        Dim tp As New TextProperties


        ff = BestGuessFontFamily(textOpt.FontFamily)
        fs = BestGuessFontStyle(textOpt.FontStyle, textOpt.FontWeight)
        tp.text = Text
        tp.fontFamily = ff
        tp.fontStyle = fs
        tp.pixelHeight = textOpt.FontSize

        tp.textHAlign = textHorizontalAlign.center
        Select Case textOpt.AlignHoriz
            Case LayoutTextProperties.HorizontalAlignments.left
                tp.textHAlign = textHorizontalAlign.left
            Case LayoutTextProperties.HorizontalAlignments.right
                tp.textHAlign = textHorizontalAlign.right

        End Select
        tp.textVAlign = textVerticalAlign.middle
        Select Case textOpt.AlignVert
            Case LayoutTextProperties.VerticalAlignments.top
                tp.textVAlign = textVerticalAlign.top
            Case LayoutTextProperties.VerticalAlignments.bottom
                tp.textVAlign = textVerticalAlign.bottom
        End Select

        tp.textPadding = textPadding


        sp.spType = subPanelType.super_text
        sp.align = imageAlign.center
        sp.resize = imageResizeMode.none
        sp.XLoc = LeftX
        sp.YLoc = TopY
        sp.Width = Width
        sp.Height = Height
        sp.Level = 0
        sp.spImage = Nothing
        sp.textP = tp
        sp.bgcolor = bgcolor.LColor
        sp.fgcolor = fgcolor.LColor
        sp.textP.AutoWrap = wrap
        sp.opacity = Opacity
        AddSubPanel(sp)
    End Sub
    ''' <summary>
    ''' Classifies a font name by substrings, ignoring case, and tests in a fixed order. "Sans" is
    ''' checked first, so "Sans Serif" gives SansSerif rather than Serif, and "Sans Mono" gives
    ''' Monospace.
    ''' </summary>
    Private Function BestGuessFontFamily(ByVal fontName As String) As FontFamilies
        Dim fstyle As FontFamilies = FontFamilies.SansSerif
        If fontName.IndexOf("Sans", StringComparison.CurrentCultureIgnoreCase) <> -1 Then
            If fontName.IndexOf("mono", StringComparison.CurrentCultureIgnoreCase) <> -1 Then
                Return FontFamilies.Monospace
            Else
                Return fstyle
            End If
        End If
        ' Reached only without "Sans": any name containing Serif or Times, such as "Times New
        ' Roman", is Serif.
        If fontName.IndexOf("Serif", StringComparison.CurrentCultureIgnoreCase) <> -1 OrElse fontName.IndexOf("Times", StringComparison.CurrentCultureIgnoreCase) <> -1 Then
            Return FontFamilies.Serif
        End If


        ' Courier or mono names give Monospace; any other name, such as "Arial", falls through to
        ' SansSerif.
        If fontName.IndexOf("Courier", StringComparison.CurrentCultureIgnoreCase) <> -1 OrElse fontName.IndexOf("mono", StringComparison.CurrentCultureIgnoreCase) <> -1 Then
            Return FontFamilies.Monospace
        End If

        Return fstyle

    End Function
    ''' <summary>
    ''' Bold is detected only as "bold" or "Bold" in weight, and italic only as "italic" or "Italic"
    ''' in styleName. Weight "bold" with style "italic" gives Italic_And_Bold, while a numeric
    ''' weight such as "700" stays Normal.
    ''' </summary>
    Private Function BestGuessFontStyle(ByVal styleName As String, ByVal weight As String) As FontStyles
        Dim fstyle As FontStyles = FontStyles.Normal
        If weight.Contains("bold") OrElse weight.Contains("Bold") Then
            If styleName.Contains("italic") OrElse styleName.Contains("Italic") Then
                fstyle = FontStyles.Italic_And_Bold
            Else
                fstyle = FontStyles.Bold
            End If

        ElseIf styleName.Contains("italic") OrElse styleName.Contains("Italic") Then
            fstyle = FontStyles.Italic
        End If
        Return fstyle
    End Function

    ''' <summary>
    ''' Returns a new bitmap fully covered by the gradient. The brush from
    ''' LayoutGradient.ToLinearGradientBrush is sized to the whole image rectangle, so the gradient
    ''' spans it edge to edge.
    ''' </summary>
    Public Function CreateGradientImage(ByVal Width As Integer, ByVal Height As Integer, ByVal lg As LayoutGradient) As Bitmap
        Dim img As New Bitmap(Width, Height)
        Dim g As Graphics = Graphics.FromImage(img)

        Dim lGradBrush As LinearGradientBrush
        Dim r As Rectangle
        r = New Rectangle(0, 0, Width, Height)
        lGradBrush = lg.ToLinearGradientBrush(r)

        g.FillRectangle(lGradBrush, 0, 0, Width, Height)
        lGradBrush.Dispose()
        g.Dispose()
        Return img
    End Function

End Class
