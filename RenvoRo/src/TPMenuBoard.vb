' Defines a display panel for a menu board, and keeps nearly all of its settings as strings in the
' option store inherited from TemplatePanel. Each setting is keyed by the name of a member of the
' private Opts enum. The typed properties convert on every read and write, using CInt, CBool, the
' color and padding helpers, or ColumnTextProperties, and the constructor seeds defaults for most
' of these keys. AddToForm and AddToControl place a PictureBox sized through CoordConvert and keep
' it in mPB, which Activate checks, while AddToWebPage hands this panel to a WPCMenuBoard
' component instead. ExternalFileList and SubsituteExternalReferences both work on the same three
' background image names.
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml.Serialization


Public Class TPMenuBoard
    Inherits TemplatePanel

    ''' <summary>
    ''' Row coloring choice for the list, stored as its integer value rather than its name, so
    ''' changing these explicit numbers would change the meaning of values already stored.
    ''' </summary>
    Public Enum ListRowColorModes
        none = 0
        top_row_only = 1
        alternate_colors = 2
    End Enum


    ' Require an internal class to specify the column information for a text based column

    Public Class ColumnTextProperties
        ''' <summary>
        ''' Formatting for one list column, kept separately for the first row and for all other
        ''' rows; both alignments default to Center, the font fields default to empty and
        ''' WidthPercent defaults to 0.
        ''' </summary>
        Public Row1Align As String = "Center"
        Public Row1FontFamily As String = ""
        Public Row1FontStyle As String = ""
        Public Row1FontWeight As String = ""
        Public OtherRowsAlign As String = "Center"
        Public OtherRowsFontFamily As String = ""
        Public OtherRowsFontStyle As String = ""
        Public OtherRowsFontWeight As String = ""
        Public WidthPercent As Integer = 0

        ''' <summary>
        ''' Joins the nine fields with commas in the fixed order DeSerialize reads by position, so
        ''' the defaults give "Center,,,,Center,,,,0". Nothing is escaped, so a comma inside any
        ''' field, such as a font family list, produces extra fields.
        ''' </summary>
        Public Function Serialize() As String
            Dim ss As String = Row1Align & "," & Row1FontFamily & "," & Row1FontStyle & "," & Row1FontWeight & "," & OtherRowsAlign & "," & OtherRowsFontFamily & "," & OtherRowsFontStyle & "," & OtherRowsFontWeight & "," & WidthPercent
            Return ss
        End Function

        ''' <summary>
        ''' Splits on commas and fills the fields only when exactly nine pieces result; any other
        ''' count, including an empty string (one piece) or a value with an extra comma, silently
        ''' returns an object with all defaults. Example: "Left,Arial,,bold,Right,,,,25" gives
        ''' Row1Align Left, Row1FontWeight bold, OtherRowsAlign Right and WidthPercent 25.
        ''' </summary>
        Public Shared Function DeSerialize(ByVal serializedString As String) As ColumnTextProperties
            Dim ss As String = serializedString
            ' Split takes a Char separator, so the one-character string is converted with CType.
            Dim items() As String = ss.Split(CType(",", Char))
            Dim colProp As New ColumnTextProperties
            If items.Length = 9 Then
                colProp.Row1Align = items(0)
                colProp.Row1FontFamily = items(1)
                colProp.Row1FontStyle = items(2)
                colProp.Row1FontWeight = items(3)
                colProp.OtherRowsAlign = items(4)
                colProp.OtherRowsFontFamily = items(5)
                colProp.OtherRowsFontStyle = items(6)
                colProp.OtherRowsFontWeight = items(7)
                ' The ninth field must be integer text: CInt raises an exception otherwise, so a
                ' nine-field string with a non-numeric width fails here instead of falling back to
                ' defaults.
                colProp.WidthPercent = CInt(items(8))
            End If
            Return colProp
        End Function

    End Class


    ''' <summary>
    ''' Option keys, each used only through ToString, so a member's name is the key for SetOption
    ''' and GetOption. Renaming a member changes the key and leaves values stored under the old name
    ''' unreachable, while reordering members has no effect in this class.
    ''' </summary>
    Private Enum Opts
        num_rows
        num_cols
        page_count          ' how many pages the list is displayed over
        timer_ms            ' milliseconds to display each list page
        header_font_family
        header_font_size
        header_font_weight
        header_font_style
        header_text_align
        header_vert_align
        header_enable
        header_bg_image
        header_text_padding
        header_bg_color
        header_fg_color
        header_height_pct
        header_text
        footer_font_family
        footer_font_size
        footer_font_weight
        footer_font_style
        footer_text_align
        footer_vert_align
        footer_enable
        footer_bg_image
        footer_text_padding
        footer_bg_color
        footer_fg_color
        footer_height_pct
        footer_text
        list_font_family
        list_font_weight
        list_font_style
        list_col1_text_props
        list_col2_text_props
        list_col3_text_props
        list_col4_text_props
        list_bg_image
        list_row_color_mode
        list_alt1_row_color
        list_alt2_row_color
        menu_update_minutes
        menu_url
        menu_data
        menu_padding
    End Enum

    ''' <summary>
    ''' PictureBox made by the latest AddToForm or AddToControl call; it stays Nothing until one of
    ''' them runs, which is what Activate tests.
    ''' </summary>
    Private mPB As System.Windows.Forms.PictureBox = Nothing

    ''' <summary>
    ''' Records the concrete panel type, then seeds defaults so the typed getters find text to
    ''' convert: ten rows, one column, one page shown for 20000 ms. The header and footer colors,
    ''' the three list font options and the four column property options get no default here.
    ''' </summary>
    Public Sub New()
        ' need to tell the superclass what type of panel we are
        Dim myType As Type = GetType(TPMenuBoard)
        ' Stored as the assembly-qualified name, which carries the assembly as well as the
        ' namespace and class name.
        mTPanelType = myType.AssemblyQualifiedName

        ' Populate required values with defaults

        SetOption(Opts.num_rows.ToString, CStr(10))
        SetOption(Opts.num_cols.ToString, CStr(1))
        SetOption(Opts.page_count.ToString, CStr(1))
        SetOption(Opts.timer_ms.ToString, CStr(20000))
        SetOption(Opts.header_font_family.ToString, "sans-serif")
        SetOption(Opts.header_font_size.ToString, CStr(20))
        SetOption(Opts.header_font_weight.ToString, "normal")
        SetOption(Opts.header_font_style.ToString, "normal")
        SetOption(Opts.header_text_align.ToString, "center")
        SetOption(Opts.header_vert_align.ToString, "middle")
        SetOption(Opts.header_enable.ToString, "True")
        SetOption(Opts.header_bg_image.ToString, "")
        ' Paddings are kept as text made by ConvertPaddingToString and read back with
        ' ConvertPaddingFromString in the Padding properties, so both helpers must agree on the
        ' format.
        Dim hpad0 As New Padding(0)
        SetOption(Opts.header_text_padding.ToString, ConvertPaddingToString(hpad0))
        SetOption(Opts.header_height_pct.ToString, CStr(0))
        SetOption(Opts.header_text.ToString, "")


        SetOption(Opts.footer_font_family.ToString, "sans-serif")
        SetOption(Opts.footer_font_size.ToString, CStr(20))
        SetOption(Opts.footer_font_weight.ToString, "normal")
        SetOption(Opts.footer_font_style.ToString, "normal")
        SetOption(Opts.footer_text_align.ToString, "center")
        SetOption(Opts.footer_vert_align.ToString, "middle")
        SetOption(Opts.footer_enable.ToString, "True")
        SetOption(Opts.footer_bg_image.ToString, "")
        Dim fpad0 As New Padding(0)
        SetOption(Opts.footer_text_padding.ToString, ConvertPaddingToString(fpad0))
        SetOption(Opts.footer_height_pct.ToString, CStr(0))
        SetOption(Opts.footer_text.ToString, "")

        ' CStr of an enum value gives its number, so this stores "0", the form the
        ' ListRowColorMode getter parses with CInt.
        SetOption(Opts.list_row_color_mode.ToString, CStr(ListRowColorModes.none))
        ' Set through the properties so both white defaults pass through SerializeColor like any
        ' later change.
        Me.ListRowColor1 = Color.White
        Me.ListRowColor2 = Color.White

        SetOption(Opts.list_bg_image.ToString, "")

        ' Stored as the text "10", which MenuUpdateMinutes parses back to the integer 10.
        SetOption(Opts.menu_update_minutes.ToString, "10")
        SetOption(Opts.menu_url.ToString, "")
        SetOption(Opts.menu_data.ToString, "")
        Dim lpad0 As New Padding(0)
        SetOption(Opts.menu_padding.ToString, ConvertPaddingToString(lpad0))
    End Sub


    ''' <summary>
    ''' Turns the stored position and size, together with mMargin, into form coordinates through
    ''' CoordConvert and places a PictureBox there.
    ''' </summary>
    Public Overrides Sub AddToForm(form As System.Windows.Forms.Form, cc As CoordConvert)

        Dim loc As Point
        Dim sz As Size
        loc.X = cc.ConvertLeftX(mXloc, mMargin)
        loc.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim pbox As New System.Windows.Forms.PictureBox
        pbox.Location = loc
        pbox.Size = sz

        pbox.Name = ControlSafeName(mName)
        pbox.TabIndex = 1
        ' TabStop False keeps the box out of keyboard tab navigation.
        pbox.TabStop = False

        ' Fixed black here, whereas AddToControl fills the box with the panel's BackgroundColor.
        pbox.BackColor = Color.Black

        ' Keeps the reference for Activate; a second call replaces it, and the earlier box stays
        ' in its form's Controls.
        mPB = pbox


        form.Controls.Add(pbox)

    End Sub

    ''' <summary>
    ''' Returns at once when neither AddToForm nor AddToControl has created a PictureBox; with one
    ''' present the body does nothing further.
    ''' </summary>
    Public Overrides Sub Activate()

        If IsNothing(mPB) Then
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Web counterpart of AddToForm: the same coordinate conversion sizes and places a
    ''' WPCMenuBoard, which also receives this panel object and the converter. Margin goes through
    ''' cc.ConvertPadding, and padding is always a converted zero padding.
    ''' </summary>
    Public Overrides Sub AddToWebPage(wPage As ZENVAFENWebPage, cc As CoordConvert)

        Dim loc As Point
        Dim sz As Size
        loc.X = cc.ConvertLeftX(mXloc, mMargin)
        loc.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim wpComp As New WPCMenuBoard(Me, cc)
        wpComp.Name = WebSafeName(mName)
        wpComp.Width = sz.Width
        wpComp.Height = sz.Height
        wpComp.TopY = loc.Y
        wpComp.LeftX = loc.X
        wpComp.BackgroundColor = Me.BackgroundColor
        wpComp.ForegroundColor = Me.ForegroundColor
        wpComp.Margin = cc.ConvertPadding(Me.Margin)
        wpComp.Padding = cc.ConvertPadding(New Padding(0))

        wPage.AddComponent(wpComp)

    End Sub


    ''' <summary>
    ''' Same placement as AddToForm, but the PictureBox can go into any container control and takes
    ''' the panel's BackgroundColor.
    ''' </summary>
    Public Overrides Sub AddToControl(ctrl As System.Windows.Forms.Control, cc As CoordConvert)

        Dim loc As Point
        Dim sz As Size
        loc.X = cc.ConvertLeftX(mXloc, mMargin)
        loc.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim pbox As New System.Windows.Forms.PictureBox
        pbox.Location = loc
        pbox.Size = sz

        pbox.Name = ControlSafeName(mName)
        pbox.TabIndex = 1
        pbox.TabStop = False

        pbox.BackColor = Me.BackgroundColor

        mPB = pbox


        ctrl.Controls.Add(pbox)

    End Sub

    ''' <summary>
    ''' Lists the header, footer and list background image files that are set.
    ''' </summary>
    Public Overrides Function ExternalFileList() As List(Of String)
        Dim eFiles As New List(Of String)

        ' The If relies on VB converting the integer Length to Boolean, so empty names are skipped
        ' and any non-empty one is added; if two options name the same file it is listed twice.
        If Me.HeaderBackgroundImageFile.Length Then eFiles.Add(Me.HeaderBackgroundImageFile)
        If Me.FooterBackgroundImageFile.Length Then eFiles.Add(Me.FooterBackgroundImageFile)
        If Me.ListBackgroundImageFile.Length Then eFiles.Add(Me.ListBackgroundImageFile)
        Return eFiles

    End Function


    ''' <summary>
    ''' Replaces each non-empty header, footer or list image name found as a key in KeyTable. Names not in
    ''' the table are left unchanged.
    ''' </summary>
    Public Overrides Sub SubsituteExternalReferences(KeyTable As Dictionary(Of String, String))

        Dim eFiles As New List(Of String)
        Dim ss As String

        ' Each of the three names is replaced at most once by a single lookup, so a mapped value
        ' that is itself a key is not followed further.
        If Me.HeaderBackgroundImageFile.Length Then
            If KeyTable.ContainsKey(Me.HeaderBackgroundImageFile) Then
                Me.HeaderBackgroundImageFile = KeyTable.Item(Me.HeaderBackgroundImageFile)
            End If
        End If

        If Me.FooterBackgroundImageFile.Length Then
            If KeyTable.ContainsKey(Me.FooterBackgroundImageFile) Then
                Me.FooterBackgroundImageFile = KeyTable.Item(Me.FooterBackgroundImageFile)
            End If
        End If

        If Me.ListBackgroundImageFile.Length Then
            If KeyTable.ContainsKey(Me.ListBackgroundImageFile) Then
                Me.ListBackgroundImageFile = KeyTable.Item(Me.ListBackgroundImageFile)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stored as text and parsed with CInt on each read, so text that is not a whole number raises
    ''' an exception here; the same holds for the other Integer properties below.
    ''' </summary>
    Public Property NumberOfRows() As Integer
        Get
            Return CInt(Me.GetOption(Opts.num_rows.ToString))
        End Get
        Set(value As Integer)
            Me.SetOption(Opts.num_rows.ToString, CStr(value))
        End Set
    End Property

    Public Property NumberOfCols() As Integer
        Get
            Return CInt(Me.GetOption(Opts.num_cols.ToString))
        End Get
        Set(value As Integer)
            Me.SetOption(Opts.num_cols.ToString, CStr(value))
        End Set
    End Property

    Public Property PageCount() As Integer
        Get
            Return CInt(Me.GetOption(Opts.page_count.ToString))
        End Get
        Set(value As Integer)
            Me.SetOption(Opts.page_count.ToString, CStr(value))
        End Set
    End Property


    ''' <summary>
    ''' Milliseconds each list page stays up; the default of 20000 is 20 seconds.
    ''' </summary>
    Public Property TimerMS() As Integer
        Get
            Return CInt(Me.GetOption(Opts.timer_ms.ToString))
        End Get
        Set(value As Integer)
            Me.SetOption(Opts.timer_ms.ToString, CStr(value))
        End Set
    End Property

    Public Property HeaderFontFamily() As String
        Get
            Return CStr(Me.GetOption(Opts.header_font_family.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.header_font_family.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Kept as integer text; the extra CStr before CInt gives the same result as CInt alone.
    ''' </summary>
    Public Property HeaderFontSize() As Integer
        Get
            Return CInt(CStr(Me.GetOption(Opts.header_font_size.ToString)))
        End Get
        Set(value As Integer)
            Me.SetOption(Opts.header_font_size.ToString, CStr(value))
        End Set
    End Property



    Public Property HeaderFontWeight() As String
        Get
            Return CStr(Me.GetOption(Opts.header_font_weight.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.header_font_weight.ToString, value)
        End Set
    End Property


    Public Property HeaderFontStyle() As String
        Get
            Return CStr(Me.GetOption(Opts.header_font_style.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.header_font_style.ToString, value)
        End Set
    End Property

    Public Property HeaderTextAlign() As String
        Get
            Return Me.GetOption(Opts.header_text_align.ToString)
        End Get
        Set(value As String)
            Me.SetOption(Opts.header_text_align.ToString, value)
        End Set
    End Property

    Public Property HeaderVerticalAlign() As String
        Get
            Return Me.GetOption(Opts.header_vert_align.ToString)
        End Get
        Set(value As String)
            Me.SetOption(Opts.header_vert_align.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' CStr(True) writes "True" and CBool parses it back; with the constructor's seed, this returns
    ''' True until changed.
    ''' </summary>
    Public Property HeaderEnable() As Boolean
        Get
            Return CBool(Me.GetOption(Opts.header_enable.ToString))
        End Get
        Set(value As Boolean)
            Me.SetOption(Opts.header_enable.ToString, CStr(value))
        End Set
    End Property

    ''' <summary>
    ''' Uses the same string helpers as the constructor's zero default, so a value set here is read
    ''' back as an equal Padding.
    ''' </summary>
    Public Property HeaderTextPadding() As System.Windows.Forms.Padding
        Get
            Dim padBase As New PaddingConverter
            Dim s As String = Me.GetOption(Opts.header_text_padding.ToString)
            Return ConvertPaddingFromString(s)
        End Get
        Set(value As Windows.Forms.Padding)
            Dim s As String = PanelUtils.ConvertPaddingToString(value)
            Me.SetOption(Opts.header_text_padding.ToString, s)
        End Set
    End Property

    ''' <summary>
    ''' One of the three names ExternalFileList reports and SubsituteExternalReferences remaps; the
    ''' default is an empty name, which both skip.
    ''' </summary>
    Public Property HeaderBackgroundImageFile() As String
        Get
            Return CStr(Me.GetOption(Opts.header_bg_image.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.header_bg_image.ToString, value)
        End Set
    End Property


    Public Property HeaderHeightPercent() As Integer
        Get
            Return CInt(CStr(Me.GetOption(Opts.header_height_pct.ToString)))
        End Get
        Set(value As Integer)
            Me.SetOption(Opts.header_height_pct.ToString, CStr(value))
        End Set
    End Property

    Public Property HeaderText() As String
        Get
            Return CStr(Me.GetOption(Opts.header_text.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.header_text.ToString, value)
        End Set
    End Property

    Public Property FooterFontFamily() As String
        Get
            Return CStr(Me.GetOption(Opts.footer_font_family.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.footer_font_family.ToString, value)
        End Set
    End Property

    Public Property FooterFontSize() As Integer
        Get
            Return CInt(CStr(Me.GetOption(Opts.footer_font_size.ToString)))
        End Get
        Set(value As Integer)
            Me.SetOption(Opts.footer_font_size.ToString, CStr(value))
        End Set
    End Property

    Public Property FooterFontWeight() As String
        Get
            Return CStr(Me.GetOption(Opts.footer_font_weight.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.footer_font_weight.ToString, value)
        End Set
    End Property


    Public Property FooterFontStyle() As String
        Get
            Return CStr(Me.GetOption(Opts.footer_font_style.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.footer_font_style.ToString, value)
        End Set
    End Property

    Public Property FooterTextAlign() As String
        Get
            Return Me.GetOption(Opts.footer_text_align.ToString)
        End Get
        Set(value As String)
            Me.SetOption(Opts.footer_text_align.ToString, value)
        End Set
    End Property

    Public Property FooterVerticalAlign() As String
        Get
            Return Me.GetOption(Opts.footer_vert_align.ToString)
        End Get
        Set(value As String)
            Me.SetOption(Opts.footer_vert_align.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Works like HeaderEnable, with "True" seeded by the constructor.
    ''' </summary>
    Public Property FooterEnable() As Boolean
        Get
            Return CBool(Me.GetOption(Opts.footer_enable.ToString))
        End Get
        Set(value As Boolean)
            Me.SetOption(Opts.footer_enable.ToString, CStr(value))
        End Set
    End Property

    Public Property FooterTextPadding() As System.Windows.Forms.Padding
        Get
            Dim padBase As New PaddingConverter
            Dim s As String = Me.GetOption(Opts.footer_text_padding.ToString)
            Return ConvertPaddingFromString(s)
        End Get
        Set(value As Windows.Forms.Padding)
            Dim s As String = PanelUtils.ConvertPaddingToString(value)
            Me.SetOption(Opts.footer_text_padding.ToString, s)
        End Set
    End Property

    Public Property FooterBackgroundImageFile() As String
        Get
            Return CStr(Me.GetOption(Opts.footer_bg_image.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.footer_bg_image.ToString, value)
        End Set
    End Property


    Public Property FooterHeightPercent() As Integer
        Get
            Return CInt(CStr(Me.GetOption(Opts.footer_height_pct.ToString)))
        End Get
        Set(value As Integer)
            Me.SetOption(Opts.footer_height_pct.ToString, CStr(value))
        End Set
    End Property

    Public Property FooterText() As String
        Get
            Return CStr(Me.GetOption(Opts.footer_text.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.footer_text.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Integer view of the refresh interval, seeded as "10".
    ''' </summary>
    Public Property MenuUpdateMinutes() As Integer
        Get
            Return CInt(Me.GetOption(Opts.menu_update_minutes.ToString))
        End Get
        Set(value As Integer)
            Me.SetOption(Opts.menu_update_minutes.ToString, CStr(value))
        End Set
    End Property

    ''' <summary>
    ''' No default is seeded for this option or the two list font options after it, so their first
    ''' read returns whatever GetOption gives for an unset key.
    ''' </summary>
    Public Property ListFontFamily() As String
        Get
            Return CStr(Me.GetOption(Opts.list_font_family.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.list_font_family.ToString, value)
        End Set
    End Property

    Public Property ListFontWeight() As String
        Get
            Return CStr(Me.GetOption(Opts.list_font_weight.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.list_font_weight.ToString, value)
        End Set
    End Property


    Public Property ListFontStyle() As String
        Get
            Return CStr(Me.GetOption(Opts.list_font_style.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.list_font_style.ToString, value)
        End Set
    End Property


    ''' <summary>
    ''' XmlSerializer skips this Color property; the color is held only as the string SerializeColor
    ''' writes into the option store. The constructor seeds none of the four header and footer
    ''' colors, so a first read passes an unset option to DeserializeColor.
    ''' </summary>
    <XmlIgnore()> _
    Public Property HeaderBackgroundColor() As Color
        Get
            Return DeserializeColor(Me.GetOption(Opts.header_bg_color.ToString))
        End Get
        Set(ByVal value As Color)
            Dim s As String = SerializeColor(value)
            Me.SetOption(Opts.header_bg_color.ToString, s)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property HeaderForegroundColor() As Color
        Get
            Return DeserializeColor(Me.GetOption(Opts.header_fg_color.ToString))
        End Get
        Set(ByVal value As Color)
            Dim s As String = SerializeColor(value)
            Me.SetOption(Opts.header_fg_color.ToString, s)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property FooterBackgroundColor() As Color
        Get
            Return DeserializeColor(Me.GetOption(Opts.footer_bg_color.ToString))
        End Get
        Set(ByVal value As Color)
            Dim s As String = SerializeColor(value)
            Me.SetOption(Opts.footer_bg_color.ToString, s)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property FooterForegroundColor() As Color
        Get
            Return DeserializeColor(Me.GetOption(Opts.footer_fg_color.ToString))
        End Get
        Set(ByVal value As Color)
            Dim s As String = SerializeColor(value)
            Me.SetOption(Opts.footer_fg_color.ToString, s)
        End Set
    End Property

    ''' <summary>
    ''' Returned exactly as stored; the constructor seeds an empty string.
    ''' </summary>
    Public Property MenuURL() As String
        Get
            Dim ss As String = Me.GetOption(Opts.menu_url.ToString)
            Return ss
        End Get
        Set(value As String)
            Me.SetOption(Opts.menu_url.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' List-valued option read with GetOptionList and written with SetOptionList, unlike the
    ''' single-string options around it.
    ''' </summary>
    Public Property MenuData() As List(Of String)
        Get
            Dim ss As List(Of String) = Me.GetOptionList(Opts.menu_data.ToString)
            Return ss
        End Get
        Set(value As List(Of String))
            Me.SetOptionList(Opts.menu_data.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Each read deserializes a new ColumnTextProperties, so changing a field on the returned
    ''' object has no effect until the object is assigned back through the setter. The setter calls
    ''' Serialize on the value, so it needs a non-Nothing object.
    ''' </summary>
    Public Property ListCol1Properties() As ColumnTextProperties
        Get
            Dim ss As String = Me.GetOption(Opts.list_col1_text_props.ToString)
            Return ColumnTextProperties.DeSerialize(ss)
        End Get
        Set(value As ColumnTextProperties)
            Me.SetOption(Opts.list_col1_text_props.ToString, value.Serialize)
        End Set
    End Property

    ''' <summary>
    ''' Works like ListCol1Properties for the second column: read, change, then assign back.
    ''' </summary>
    Public Property ListCol2Properties() As ColumnTextProperties
        Get
            Dim ss As String = Me.GetOption(Opts.list_col2_text_props.ToString)
            Return ColumnTextProperties.DeSerialize(ss)
        End Get
        Set(value As ColumnTextProperties)
            Me.SetOption(Opts.list_col2_text_props.ToString, value.Serialize)
        End Set
    End Property

    ''' <summary>
    ''' Works like ListCol1Properties for the third column.
    ''' </summary>
    Public Property ListCol3Properties() As ColumnTextProperties
        Get
            Dim ss As String = Me.GetOption(Opts.list_col3_text_props.ToString)
            Return ColumnTextProperties.DeSerialize(ss)
        End Get
        Set(value As ColumnTextProperties)
            Me.SetOption(Opts.list_col3_text_props.ToString, value.Serialize)
        End Set
    End Property

    ''' <summary>
    ''' Works like ListCol1Properties for the fourth column.
    ''' </summary>
    Public Property ListCol4Properties() As ColumnTextProperties
        Get
            Dim ss As String = Me.GetOption(Opts.list_col4_text_props.ToString)
            Return ColumnTextProperties.DeSerialize(ss)
        End Get
        Set(value As ColumnTextProperties)
            Me.SetOption(Opts.list_col4_text_props.ToString, value.Serialize)
        End Set
    End Property


    ''' <summary>
    ''' Padding stored in the same text form as the header and footer paddings, with a zero default
    ''' from the constructor.
    ''' </summary>
    Public Property MenuPadding() As System.Windows.Forms.Padding
        Get
            Dim padBase As New PaddingConverter
            Dim s As String = Me.GetOption(Opts.menu_padding.ToString)
            Return ConvertPaddingFromString(s)
        End Get
        Set(value As Windows.Forms.Padding)
            Dim s As String = PanelUtils.ConvertPaddingToString(value)
            Me.SetOption(Opts.menu_padding.ToString, s)
        End Set
    End Property

    ''' <summary>
    ''' Third image name covered by ExternalFileList and SubsituteExternalReferences, seeded empty.
    ''' </summary>
    Public Property ListBackgroundImageFile() As String
        Get
            Return CStr(Me.GetOption(Opts.list_bg_image.ToString))
        End Get
        Set(value As String)
            Me.SetOption(Opts.list_bg_image.ToString, value)
        End Set
    End Property


    ''' <summary>
    ''' Paired with ListRowColor2 and ListRowColorMode; the constructor seeds both colors white
    ''' through these setters.
    ''' </summary>
    <XmlIgnore()> _
    Public Property ListRowColor1() As Color
        Get
            Return DeserializeColor(Me.GetOption(Opts.list_alt1_row_color.ToString))
        End Get
        Set(ByVal value As Color)
            Dim s As String = SerializeColor(value)
            Me.SetOption(Opts.list_alt1_row_color.ToString, s)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property ListRowColor2() As Color
        Get
            Return DeserializeColor(Me.GetOption(Opts.list_alt2_row_color.ToString))
        End Get
        Set(ByVal value As Color)
            Dim s As String = SerializeColor(value)
            Me.SetOption(Opts.list_alt2_row_color.ToString, s)
        End Set
    End Property

    ''' <summary>
    ''' CType from Integer to the enum does no range check, so a stored number other than 0, 1 or 2
    ''' comes back as an undefined ListRowColorModes value instead of raising an error.
    ''' </summary>
    Public Property ListRowColorMode() As ListRowColorModes
        Get
            Return CType(CInt(Me.GetOption(Opts.list_row_color_mode.ToString)), ListRowColorModes)
        End Get
        Set(value As ListRowColorModes)
            Me.SetOption(Opts.list_row_color_mode.ToString, CStr(CInt(value)))
        End Set
    End Property


End Class
