' Describes a text ticker panel. Its settings live in the base class option store, keyed by the
' Opts names, and are turned into three outputs: a WinForms Label, a web page ticker component,
' and a text panel on a GraphicsPanel preview. The constructor records the panel type name and
' gives every option a default before any of these run. The typed properties read and write the
' stored strings, converting on the way. Each Add method first converts the panel's position and
' size through the CoordConvert it is given. The Label shows only Text, while the web and graphics
' outputs take their text from Text_List.
Imports System.Drawing.Text
Imports System.Windows.Forms

Public Class TPTextTicker
    Inherits TemplatePanel

    Enum FontFamilies
        Serif
        SansSerif
        Monospace
    End Enum
    Enum FontStyles
        Italic
        Normal
    End Enum
    Enum FontWeights
        Bold
        Normal
    End Enum

    ''' <summary>
    ''' Keys into the option store. Each member's ToString name, such as "font_size", is the stored
    ''' key, so renaming a member changes the key it reads and writes.
    ''' </summary>
    Private Enum Opts
        text
        font_family
        font_size
        font_weight
        font_style
        autosize
        bg_image_file
        text_list
        timer_ms
        sync_panel
        text_align
        text_padding
    End Enum

    ''' <summary>
    ''' Single text string for this panel
    ''' </summary>
    Public Property Text() As String
        Get
            Return GetOption(Opts.text.ToString)
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.text.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' Font family for all text displayed in this panel
    ''' </summary>
    ''' <remarks>square, monospaced serif</remarks>
    Public Property FontFamily() As String
        Get
            Return Convert.ToString(GetOption(Opts.font_family.ToString))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.font_family.ToString, Value)
        End Set
    End Property
    ''' <summary>
    ''' Font height for all text in this control expressed in pixels
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            ' The stored value is text. It is read back as a string and narrowed to Integer on
            ' return, so the default "20" yields 20, and text that is not a number raises a
            ' conversion error.
            Return Convert.ToString(GetOption(Opts.font_size.ToString))
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.font_size.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' Font weight of the text in this panel. Bold, Normal
    ''' </summary>
    Public Property FontWeight() As String
        Get
            Return Convert.ToString(GetOption(Opts.font_weight.ToString))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.font_weight.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' Font style of the text in this panel. Italic, Normal
    ''' </summary>
    Public Property FontStyle() As String
        Get
            Return Convert.ToString(GetOption(Opts.font_style.ToString))
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.font_style.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' Automatically resize the text so that is fits within the panel
    ''' </summary>
    Public Property AutoSize() As Boolean
        Get
            ' Convert.ToBoolean parses the stored text, whose default is "False" from
            ' False.ToString.
            Return Convert.ToBoolean(GetOption(Opts.autosize.ToString))
        End Get
        Set(ByVal Value As Boolean)
            SetOption(Opts.autosize.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' Optional background image for this panel
    ''' </summary>
    Public Property BackgroundImageFile() As String
        Get
            Return GetOption(Opts.bg_image_file.ToString)
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.bg_image_file.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' List of text strings that switch within this panel
    ''' </summary>
    Public Property Text_List() As List(Of String)
        Get
            ' Read and written through the list accessors rather than GetOption and SetOption,
            ' although the constructor seeds this key with an empty string.
            Return GetOptionList(Opts.text_list.ToString)
        End Get
        Set(ByVal Value As List(Of String))
            SetOptionList(Opts.text_list.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' Dwell time in milliseconds for each text section within the panel
    ''' </summary>
    Public Property TimerMS() As Integer
        Get
            ' Narrowed to Integer from the stored text; the default "20500" gives 20500 ms.
            Return GetOption(Opts.timer_ms.ToString)
        End Get
        Set(ByVal Value As Integer)
            SetOption(Opts.timer_ms.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' Name of the sync panel name for dwell time control. Not implemented yet
    ''' </summary>
    Public Property SyncPanelName() As String
        Get
            Return GetOption(Opts.sync_panel.ToString)
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.sync_panel.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' Left, Right, or Center align the text within a text area of the panel
    ''' </summary>
    Public Property TextAlign() As String
        Get
            Return GetOption(Opts.text_align.ToString)
        End Get
        Set(ByVal Value As String)
            SetOption(Opts.text_align.ToString, Value)
        End Set
    End Property

    ''' <summary>
    ''' Specifies how much padding is added around the text to offset it from the edge of this panel
    ''' </summary>
    Public Property TextPadding() As Padding
        Get
            Dim ppc As New PaddingConverter
            Dim str As String = GetOption(Opts.text_padding.ToString)
            ' Padding is kept as a string and rebuilt by PanelUtils, the reverse of the conversion
            ' that the setter and the constructor use to store it.
            Return PanelUtils.ConvertPaddingFromString(str)
        End Get
        Set(ByVal Value As Padding)
            Dim str As String = PanelUtils.ConvertPaddingToString(Value)
            SetOption(Opts.text_padding.ToString, str)
        End Set
    End Property
    ''' <summary>
    ''' Records the assembly-qualified type name in mTPanelType, then gives each option a default.
    ''' Numbers and Booleans are stored as strings, which the typed getters convert back.
    ''' </summary>
    Sub New()
        Dim t As Type = GetType(TPTextTicker)
        mTPanelType = t.AssemblyQualifiedName

        SetOption(Opts.font_family.ToString, "Helvetica")
        SetOption(Opts.font_size.ToString, "20")
        SetOption(Opts.font_weight.ToString, "normal")
        SetOption(Opts.font_style.ToString, "normal")
        SetOption(Opts.text.ToString, "")
        SetOption(Opts.autosize.ToString, False.ToString)
        SetOption(Opts.bg_image_file.ToString, "")
        SetOption(Opts.text_list.ToString, "")
        SetOption(Opts.timer_ms.ToString, "20500")
        SetOption(Opts.sync_panel.ToString, "")
        SetOption(Opts.text_align.ToString, "center")
        SetOption(Opts.text_align.ToString, "center")

        ' Zero padding on all four sides, stored in the same string form that TextPadding reads.
        Dim pad As New Padding(0)
        SetOption(Opts.text_padding.ToString, PanelUtils.ConvertPaddingToString(pad))
    End Sub

    ''' <summary>
    ''' Adds no control to a form; a Label is built only by AddToControl.
    ''' </summary>
    Public Overrides Sub AddToForm(ByVal form As System.Windows.Forms.Form, ByVal cc As CoordConvert)

    End Sub
    Public Overrides Sub AddToControl(ByVal ctrl As System.Windows.Forms.Control, ByVal cc As CoordConvert)
        Dim pt As Point
        ' Position and size are derived by the converter from the panel's own coordinates, with
        ' the margin applied.
        pt.X = cc.ConvertLeftX(mXloc, mMargin)
        pt.Y = cc.ConvertTopY(mYloc, mMargin)
        Dim s As Size
        s.Width = cc.ConvertWidth(mWidth, mMargin)
        s.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim lbl As New Label
        lbl.Location = pt
        lbl.Size = s
        lbl.Name = ControlSafeName(mName)
        lbl.TabIndex = 1
        lbl.TabStop = False

        lbl.BackColor = Me.BackgroundColor
        lbl.ForeColor = Me.ForegroundColor
        ' Only the single Text value is shown on the Label; Text_List is not used here.
        lbl.Text = Text

        ' Matched without regard to case. Any value other than center, left or right leaves the
        ' Label's default alignment in place.
        If String.Compare(Me.TextAlign, "center", True) = 0 Then
            lbl.TextAlign = Drawing.ContentAlignment.MiddleCenter
        ElseIf String.Compare(Me.TextAlign, "left", True) = 0 Then
            lbl.TextAlign = Drawing.ContentAlignment.MiddleLeft
        ElseIf String.Compare(Me.TextAlign, "right", True) = 0 Then
            lbl.TextAlign = Drawing.ContentAlignment.MiddleRight
        End If
        If Me.BackgroundImageFile.Length <> 0 Then
            ' The file is opened only when a path is set. The loaded bitmap is disposed at End
            ' Using, after ImageScaler has produced the image for the Label's width and height.
            Using bmp As New Bitmap(BackgroundImageFile)
                lbl.Image = ImageScaler.ResizeImage(s.Width, s.Height, bmp)
            End Using
            lbl.ImageAlign = Drawing.ContentAlignment.MiddleCenter
        End If
        ctrl.Controls.Add(lbl)

    End Sub

    Public Overrides Sub Activate()

    End Sub

    Public Overrides Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)
        Dim pt As Point
        pt.X = cc.ConvertLeftX(mXloc, mMargin)
        pt.Y = cc.ConvertTopY(mYloc, mMargin)
        Dim s As Size
        s.Width = cc.ConvertWidth(mWidth, mMargin)
        s.Height = cc.ConvertHeight(mHeight, mMargin)

        ' The web component gets the converted rectangle plus the list, colours, image path, font
        ' family, dwell time and alignment. Text and AutoSize are not passed to it.
        Dim tt As New WPCTextTicker
        tt.Name = WebSafeName(mName)
        tt.Width = s.Width
        tt.Height = s.Height
        tt.TopY = pt.Y
        tt.LeftX = pt.X

        tt.Text_List = Me.Text_List
        tt.BackgroundColor = Me.BackgroundColor
        tt.ForegroundColor = Me.ForegroundColor
        tt.BackgroundImageFile = Me.BackgroundImageFile
        tt.FontFamily = Me.FontFamily
        ' Margin and text padding go through the same CoordConvert as the position and size.
        tt.Margin = cc.ConvertPadding(mMargin)
        tt.TimerMS = Me.TimerMS
        tt.Padding = cc.ConvertPadding(TextPadding)
        tt.TextAlign = Me.TextAlign

        ' calculate the font size for the web page
        Dim rawFontHeight As Integer = cc.ConvertHeight(FontSize)
        Dim ccw As Size
        ccw.Width = 1024
        ccw.Height = 768
        Dim ccf As Size
        ccf.Width = 1024
        ccf.Height = 576
        Dim cc1 As New CoordConvert(ccw, ccf)
        Dim finalFontHeight As Integer = cc1.ConvertHeight(rawFontHeight)
        ' The page font size is the height returned by cc plus a px suffix. For example, if
        ' cc.ConvertHeight turns 20 into 30, FontSize becomes "30px".
        tt.FontSize = rawFontHeight.ToString & "px"
        tt.FontWeight = Me.FontWeight
        tt.FontStyle = Me.FontStyle

        wPage.AddComponent(tt)
    End Sub
    ''' <summary>
    ''' Lists the files this panel depends on: the background image path when one is set, otherwise
    ''' an empty list.
    ''' </summary>
    Public Overrides Function ExternalFileList() As System.Collections.Generic.List(Of String)
        Dim xfl As New List(Of String)
        If Me.BackgroundImageFile.Length <> 0 Then
            xfl.Add(Me.BackgroundImageFile)
        End If
        Return xfl
    End Function
    Public Overrides Sub AddToGraphicsPanel(ByVal gp As GraphicsPanel, ByVal cc As CoordConvert)
        Dim PanelLeftX As Integer = cc.ConvertLeftX(mXloc, mMargin)
        Dim PanelTopY As Integer = cc.ConvertTopY(mYloc, mMargin)
        Dim PanelWidth As Integer = cc.ConvertWidth(mWidth, mMargin)
        Dim PanelHeight As Integer = cc.ConvertHeight(mHeight, mMargin)

        ' Computed the same way as in AddToWebPage, so the preview and the page use one font
        ' height.
        Dim rawFontHeight As Integer = cc.ConvertHeight(FontSize)
        Dim ccw As Size
        ccw.Width = 1024
        ccw.Height = 768
        Dim ccf As Size
        ccf.Width = 1024
        ccf.Height = 576
        Dim cc1 As New CoordConvert(ccw, ccf)
        Dim finalFontHeight As Integer = cc1.ConvertHeight(rawFontHeight)

        Dim bg As Bitmap = Nothing
        Dim irMode As GraphicsPanel.imageResizeMode = GraphicsPanel.imageResizeMode.none
        ' A file that cannot be loaded is ignored. In that case bg stays Nothing, yet irMode is
        ' still set to width_and_height, so AddTextPanel gets a resize mode with no image.
        If Me.BackgroundImageFile.Length <> 0 Then
            Try
                bg = New Bitmap(Me.BackgroundImageFile)
            Catch ex As Exception

            End Try
            irMode = GraphicsPanel.imageResizeMode.width_and_height
        End If

        ' Anything other than "monospaced", "monospace" or "serif", in any case, is drawn as
        ' sans-serif. The default "Helvetica" is one such value.
        Dim ffamily As GraphicsPanel.FontFamilies = GraphicsPanel.FontFamilies.SansSerif
        If String.Compare(Me.FontFamily, "monospaced", True) = 0 OrElse String.Compare(Me.FontFamily, "monospace", True) = 0 Then
            ffamily = GraphicsPanel.FontFamilies.Monospace
        ElseIf String.Compare(Me.FontFamily, "serif", True) = 0 Then
            ffamily = GraphicsPanel.FontFamilies.Serif
        End If

        Dim ffstyle As GraphicsPanel.FontStyles = GraphicsPanel.FontStyles.Normal
        ' Style and weight collapse into one value, and italic is tested first. Style "italic"
        ' with weight "bold" gives Italic; Bold is chosen only when the style is not italic.
        If String.Compare(Me.FontStyle, "italic", True) = 0 Then
            ffstyle = GraphicsPanel.FontStyles.Italic
        ElseIf String.Compare(Me.FontWeight, "bold", True) = 0 Then
            ffstyle = GraphicsPanel.FontStyles.Bold
        End If

        Dim tp As New GraphicsPanel.TextProperties
        ' The preview shows only the first list entry, or the fixed words "Text Ticker" when the
        ' list is empty. The single Text property is not used here.
        If Me.Text_List.Count <> 0 Then
            tp.text = Me.Text_List.Item(0)
        Else
            tp.text = "Text Ticker"
        End If
        tp.fontFamily = ffamily
        tp.fontStyle = ffstyle
        tp.pixelHeight = rawFontHeight
        tp.textHAlign = GraphicsPanel.textHorizontalAlign.center
        ' This match is case-sensitive, unlike the one in AddToControl. Values such as "Left" or
        ' "RIGHT" fall through and stay centred.
        Select Case Me.TextAlign
            Case "left"
                tp.textHAlign = GraphicsPanel.textHorizontalAlign.left
            Case "right"
                tp.textHAlign = GraphicsPanel.textHorizontalAlign.right
        End Select
        tp.textVAlign = GraphicsPanel.textVerticalAlign.middle
        tp.textPadding = cc.ConvertPadding(Me.TextPadding)

        ' Passes the converted rectangle, the background image with its resize mode and centre
        ' alignment, both colours and the text settings in one call.
        gp.AddTextPanel(PanelLeftX, PanelTopY, PanelWidth, PanelHeight, bg, irMode, GraphicsPanel.imageAlign.center, Me.ForegroundColor, Me.BackgroundColor, tp)
    End Sub
    ''' <summary>
    ''' Rewrites the background image path through KeyTable, whose keys are current paths. An empty
    ''' path, or one not in the table, is left as it is.
    ''' </summary>
    Public Overrides Sub SubsituteExternalReferences(ByVal KeyTable As System.Collections.Generic.Dictionary(Of String, String))
        Dim xfl As New List(Of String)
        If Me.BackgroundImageFile.Length <> 0 AndAlso KeyTable.ContainsKey(Me.BackgroundImageFile) Then
            Me.BackgroundImageFile = KeyTable(Me.BackgroundImageFile)
        End If
    End Sub

End Class
