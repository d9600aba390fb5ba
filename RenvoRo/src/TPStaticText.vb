' Shows a block of text with font, alignment, padding and an optional background image. All
' settings are kept as strings in the base class's option store behind typed properties.
' AddToControl builds a Label, and AddToWebPage builds a WPCCenteredStaticText component.
' AddToGraphicsPanel maps the string settings onto GraphicsPanel's own font, style and alignment
' enums. Each of them first converts the stored position and size through a CoordConvert.
' AddToForm and Activate do no work. The background image path is the panel's one external file,
' reported by ExternalFileList and rewritten by SubsituteExternalReferences.
Imports System.Windows.Forms
Imports System.Drawing

Public Class TPStaticText
    Inherits TemplatePanel

#Region "Configurable Options"
    ''' <summary>
    ''' Option keys: each member's ToString text is the key used in the option store.
    ''' </summary>
    Private Enum Opts
        text
        font_family
        font_size
        font_weight
        font_style
        autosize
        bg_image_file
        text_align
        text_padding
    End Enum

    ' Fonts supported by internal graphics routine
    Public Enum FontFamilies
        Serif
        SansSerif
        Monospace
    End Enum
    Public Enum FontWeights
        Bold
        Normal
    End Enum
    Public Enum FontStyles
        Italic
        Normal
    End Enum

    Public Property Text() As String
        Get
            Return GetOption(Opts.text.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.text.ToString, value)
        End Set
    End Property

    Public Property FontFamily() As String
        Get
            Return Convert.ToString(GetOption(Opts.font_family.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_family.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Height in layout pixels; the stored text, such as the default "20", becomes an Integer on
    ''' read, and each output path scales it with ConvertHeight before use.
    ''' </summary>
    Public Property FontSize() As Integer     ' in pixels
        Get
            Return Convert.ToString(GetOption(Opts.font_size.ToString))
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.font_size.ToString, value)
        End Set
    End Property

    Public Property FontWeight() As String   ' (normal || bold)
        Get
            Return Convert.ToString(GetOption(Opts.font_weight.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_weight.ToString, value)
        End Set
    End Property

    Public Property FontStyle() As String  ' (normal || italic)
        Get
            Return Convert.ToString(GetOption(Opts.font_style.ToString))
        End Get
        Set(ByVal value As String)
            SetOption(Opts.font_style.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as text; Convert.ToBoolean accepts "True" or "False" in any letter case, so the
    ''' default False.ToString reads back as False.
    ''' </summary>
    Public Property AutoSize() As Boolean
        Get
            Return Convert.ToBoolean(GetOption(Opts.autosize.ToString))
        End Get
        Set(ByVal value As Boolean)
            SetOption(Opts.autosize.ToString, value)
        End Set
    End Property

    Public Property BackgroundImageFile() As String
        Get
            Return GetOption(Opts.bg_image_file.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.bg_image_file.ToString, value)
        End Set
    End Property

    Public Property TextAlign() As String
        Get
            Return GetOption(Opts.text_align.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.text_align.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Padding is kept as a string and rebuilt through PanelUtils on every read, so a set followed
    ''' by a get passes through both conversions.
    ''' </summary>
    Public Property TextPadding() As Padding
        Get
            Dim Pc As New PaddingConverter
            Dim P As String = GetOption(Opts.text_padding.ToString)
            Return PanelUtils.ConvertPaddingFromString(P)
        End Get
        Set(ByVal Val As Padding)
            Dim P As String = PanelUtils.ConvertPaddingToString(Val)
            SetOption(Opts.text_padding.ToString, P)
        End Set
    End Property
#End Region

#Region "Construction"
    Public Sub New()
        '  Info that goes with this class
        Dim t As Type = GetType(TPStaticText)
        mTPanelType = t.AssemblyQualifiedName     ' If you add a class, update this line

        ' Default options: can be changed by user
        SetOption(Opts.font_family.ToString, "Helvetica")
        SetOption(Opts.font_size.ToString, "20")
        SetOption(Opts.font_weight.ToString, "normal")
        SetOption(Opts.font_style.ToString, "normal")
        SetOption(Opts.text.ToString, "")
        SetOption(Opts.autosize.ToString, False.ToString)
        SetOption(Opts.bg_image_file.ToString, "")
        SetOption(Opts.text_align.ToString, "center")
        ' Default text padding is zero on all four sides.
        Dim defpad As New Padding(0)
        SetOption(Opts.text_padding.ToString, PanelUtils.ConvertPaddingToString(defpad))
    End Sub
#End Region

#Region "Activating this panel type"
    Public Overrides Sub AddToForm(ByVal form As System.Windows.Forms.Form, ByVal cc As CoordConvert)
        ' Nothing is added to a form for this panel type; the Label is built only in AddToControl.
        Exit Sub
    End Sub

    Public Overrides Sub AddToControl(ByVal ctrl As System.Windows.Forms.Control, ByVal cc As CoordConvert)
        ' Get info on locations, sizes
        Dim sz As Size, ptf As Point
        ptf.X = cc.ConvertLeftX(mXloc, mMargin)
        ptf.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)


        '  Create controls
        Dim lbl As New Label
        lbl.Location = ptf
        lbl.Size = sz
        lbl.Name = ControlSafeName(mName)
        lbl.TabIndex = 1
        lbl.TabStop = False
        lbl.BackColor = BackgroundColor
        lbl.ForeColor = ForegroundColor
        lbl.Text = Text
        ' Alignment names match without regard to case; any other value leaves the Label's own
        ' default alignment in place.
        If String.Compare(TextAlign, "center", True) = 0 Then
            lbl.TextAlign = ContentAlignment.MiddleCenter
        ElseIf String.Compare(TextAlign, "left", True) = 0 Then
            lbl.TextAlign = ContentAlignment.MiddleLeft
        ElseIf String.Compare(TextAlign, "right", True) = 0 Then
            lbl.TextAlign = ContentAlignment.MiddleRight
        End If
        ' There is no Try here, so a missing or unreadable background file raises out of
        ' AddToControl. The Using block disposes the loaded bitmap once ImageScaler.ResizeImage
        ' has returned the image the label keeps.
        If BackgroundImageFile.Length <> 0 Then
            Using bm As New Bitmap(BackgroundImageFile)
                lbl.Image = ImageScaler.ResizeImage(sz.Width, sz.Height, bm)
            End Using
            lbl.ImageAlign = ContentAlignment.MiddleCenter
        End If

        ' Add new controls to control
        ctrl.Controls.Add(lbl)
        Exit Sub
    End Sub
    Public Overrides Sub Activate()
        '  Text label does not have to draw anything
    End Sub
#End Region

#Region "Activating this in a website"
    Public Overrides Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)
        Dim sz As Size, ptf As Point
        ptf.X = cc.ConvertLeftX(mXloc, mMargin)
        ptf.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim cst As New WPCCenteredStaticText
        cst.Name = WebSafeName(mName)
        cst.Width = sz.Width
        cst.Height = sz.Height
        cst.TopY = ptf.Y
        cst.LeftX = ptf.X
        cst.Text = Text
        cst.BackgroundColor = BackgroundColor
        cst.ForegroundColor = ForegroundColor
        cst.BackgroundImageFile = BackgroundImageFile
        cst.FontFamily = FontFamily
        ' Margin is the panel's own margin and Padding is the text padding, both scaled through
        ' the same CoordConvert as the position.
        cst.Margin = cc.ConvertPadding(mMargin)     ' Get the margin from the Panel
        cst.Padding = cc.ConvertPadding(TextPadding)    ' text's padding inside panel
        cst.TextAlign = TextAlign

        'remember font sizes are the natural size (eg pixels) of the screen 
        'they are being viewed and not necessarily the pixels used on the machine
        'doing real-time rendering -- it is yet one more place a setting has to be adjusted
        'so that objects are the same size on different monitors.  Improvements are possible here
        'such as computing font size dynamically in the browser.
        Dim FSPx As Integer
        ' The font size is scaled like any height and then written as CSS pixels; for example, a
        ' converted value of 24 becomes "24px".
        FSPx = cc.ConvertHeight(FontSize)   ' font size in displayed pixels
        Dim size1024x576 As New Size(1024, 576)
        Dim size1024x768 As New Size(1024, 768)
        Dim displayCC As New CoordConvert(size1024x768, size1024x576)

        Dim HfontSize As Integer = displayCC.ConvertHeight(FSPx)
        cst.FontSize = CStr(FSPx) & "px"
        ' Weight and style pass through as the stored strings, such as "normal" or "bold".
        cst.FontWeight = FontWeight
        cst.FontStyle = FontStyle

        wPage.AddComponent(cst)
        Exit Sub

    End Sub
#End Region

#Region "Activating this in a GraphicsPanel"
    Public Overrides Function ExternalFileList() As System.Collections.Generic.List(Of String)
        Dim xfl As New List(Of String)
        If BackgroundImageFile.Length <> 0 Then xfl.Add(BackgroundImageFile)
        Return xfl
    End Function

    Public Overrides Sub AddToGraphicsPanel(ByVal gp As RenvoRo.GraphicsPanel, ByVal cc As RenvoRo.CoordConvert)
        Dim sz As Size, ptf As Point, fSizeP As Integer, fFam As GraphicsPanel.FontFamilies, bm As Bitmap
        ptf.X = cc.ConvertLeftX(mXloc, mMargin)
        ptf.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)
        ' The font size is scaled by the same height conversion as the panel, so the text grows
        ' with the layout.
        fSizeP = cc.ConvertHeight(FontSize)

        bm = Nothing
        Dim resize As GraphicsPanel.imageResizeMode = GraphicsPanel.imageResizeMode.none
        ' With a background path set, resize asks for width-and-height fitting even if loading
        ' fails and bm stays Nothing; without a path, bm is Nothing and resize stays none.
        If BackgroundImageFile.Length <> 0 Then
            Try
                bm = New Bitmap(BackgroundImageFile)
            Catch ex As Exception
            End Try
            resize = GraphicsPanel.imageResizeMode.width_and_height
        End If

        Dim gTextProp As New GraphicsPanel.TextProperties
        ' set text properties for this label
        ' these are internal commands to the graphics panel
        '  family, style, and font settings
        fFam = GraphicsPanel.FontFamilies.SansSerif
        ' Matching ignores case and accepts "monospaced" or "monospace". Anything else, including
        ' "Helvetica", gives SansSerif.
        If String.Compare(FontFamily, "monospaced", True) = 0 OrElse String.Compare(FontFamily, "monospace", True) = 0 Then
            fFam = GraphicsPanel.FontFamilies.Monospace
        ElseIf String.Compare(FontFamily, "serif", True) = 0 Then
            fFam = GraphicsPanel.FontFamilies.Serif
        End If
        Dim style As GraphicsPanel.FontStyles = GraphicsPanel.FontStyles.Normal
        ' Only one style can be chosen, and italic is checked first. FontStyle "Italic" with
        ' FontWeight "bold" yields Italic, while "normal" with "BOLD" yields Bold.
        If String.Compare(FontStyle, "italic", True) = 0 Then
            style = GraphicsPanel.FontStyles.Italic
        ElseIf String.Compare(FontWeight, "bold", True) = 0 Then
            style = GraphicsPanel.FontStyles.Bold
        End If
        gTextProp.text = Text
        gTextProp.fontFamily = fFam
        gTextProp.fontStyle = style
        gTextProp.pixelHeight = fSizeP
        gTextProp.textHAlign = GraphicsPanel.textHorizontalAlign.center
        ' This match is case-sensitive, unlike the Label path: only "left" and "right" change the
        ' alignment, so "Left" or "center" keep the center default.
        Select Case TextAlign
            Case "left"
                gTextProp.textHAlign = GraphicsPanel.textHorizontalAlign.left
            Case "right"
                gTextProp.textHAlign = GraphicsPanel.textHorizontalAlign.right
        End Select
        ' Vertical alignment is always middle, in line with the Middle alignments used for the
        ' Label.
        gTextProp.textVAlign = GraphicsPanel.textVerticalAlign.middle
        gTextProp.textPadding = cc.ConvertPadding(TextPadding)
        gp.AddTextPanel(ptf.X, ptf.Y, sz.Width, sz.Height, bm, resize, GraphicsPanel.imageAlign.center, ForegroundColor, BackgroundColor, gTextProp)

    End Sub
    Public Overrides Sub SubsituteExternalReferences(ByVal KeyTable As System.Collections.Generic.Dictionary(Of String, String))
        ' all references will be replaced
        Dim xfl As New List(Of String)
        ' Only a non-empty path found exactly in the table is replaced; otherwise the option stays
        ' as it was.
        If BackgroundImageFile.Length <> 0 Then
            If KeyTable.ContainsKey(BackgroundImageFile) Then
                BackgroundImageFile = KeyTable(BackgroundImageFile)
            End If
        End If
    End Sub
#End Region

End Class
