' Adapts a menu-board zone object to a property grid, grouping its header, menu list and footer
' settings into categories through ComponentModel attributes. Each property getter reads the
' wrapped zone and each setter writes straight back to it, converting between grid-friendly types
' and the zone's own. Colors go through ToSystemColor and LColor, paddings through LayoutPadding,
' font words through case changes, and column formats and menu text through small wrapper objects
' handled by custom editors. The constructor records five starting colors, and the ShouldSerialize
' functions at the end compare against them to tell the grid which colors have changed.
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Drawing
Public Class PropertiesLZMenuBoard

    ''' <summary>
    ''' Shared by every property below; edits land on this object at once, so there is no separate
    ''' apply step.
    ''' </summary>
    Dim mLZ As EvlaLia.LZMenuBoard
    Dim mDefaultListBGColor As Color
    Dim mDefaultHeaderBGColor As Color
    Dim mDefaultHeaderFGColor As Color
    Dim mDefaultFooterBGColor As Color
    Dim mDefaultFooterFGColor As Color

    ''' <summary>
    ''' The colors captured here become the reference points for the ShouldSerialize functions, so
    ''' any later color change, whether made through the grid or elsewhere, is reported as changed;
    ''' lz must not be Nothing, since its colors are read immediately.
    ''' </summary>
    Public Sub New(ByVal lz As EvlaLia.LZMenuBoard)
        mLZ = lz
        mDefaultHeaderBGColor = lz.HeaderBackgroundColor.ToSystemColor
        mDefaultHeaderFGColor = lz.HeaderForegroundColor.ToSystemColor
        mDefaultFooterBGColor = lz.FooterBackgroundColor.ToSystemColor
        mDefaultFooterFGColor = lz.FooterForegroundColor.ToSystemColor
        ' The list default comes from the zone's general BackgroundColor, which is what
        ' MenuListBackgroundColor exposes.
        mDefaultListBGColor = lz.BackgroundColor.ToSystemColor
    End Sub

#Region "Header Format Properties"
    'Heading 
    <CategoryAttribute("Header Format"), _
     DefaultValue(0), _
       DisplayName("Header Height Percentage"), _
       Description("Size of menu header as a percentage of zone height."),
       TypeConverter(GetType(Padding))> _
    Public Property HeaderHeightPercentage() As Integer
        Get
            Return mLZ.HeaderHeightPercent
        End Get
        Set(ByVal value As Integer)
            ' DefaultValue(0) makes the grid treat any non-zero percentage as changed; the value
            ' is passed through without a range check, so for example 150 would be stored as is.
            mLZ.HeaderHeightPercent = value
        End Set
    End Property
    <CategoryAttribute("Header Format"), _
     DefaultValue(0), _
       DisplayName("Header Enable"), _
       Description("Enable or disable the menu header."),
       TypeConverter(GetType(Padding))> _
    Public Property HeaderEnable() As Boolean
        Get
            Return mLZ.HeaderEnable
        End Get
        Set(ByVal value As Boolean)
            ' Only the flag is written; HeaderHeightPercent keeps whatever value it already had.
            mLZ.HeaderEnable = value
        End Set
    End Property
#End Region

#Region "Header Text Properties"
    <CategoryAttribute("Header Text"), _
    DisplayName("Text"), _
    Description("Text that appears in header area.")> _
    Public Property HeaderText() As String
        Get
            Return mLZ.HeaderText
        End Get
        Set(ByVal Value As String)
            ' Text goes to the zone unchanged, including Nothing or an empty string.
            mLZ.HeaderText = Value
        End Set
    End Property
    <CategoryAttribute("Header Text"), _
    DisplayName("Text Color"), _
    Description("Color of text in header area.")> _
    Public Property HeaderForegroundColor() As System.Drawing.Color
        Get
            Return mLZ.HeaderForegroundColor.ToSystemColor()
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Sets LColor on the zone's existing color object rather than replacing it; the getter
            ' converts back with ToSystemColor on each read.
            mLZ.HeaderForegroundColor.LColor = value
        End Set
    End Property
    <CategoryAttribute("Header Background Options"), _
    DisplayName("Background Color"), _
    Description("Background color of header area.")> _
    Public Property HeaderBackgroundColor() As System.Drawing.Color
        Get
            Return mLZ.HeaderBackgroundColor.ToSystemColor()
        End Get
        Set(ByVal value As System.Drawing.Color)
            mLZ.HeaderBackgroundColor.LColor = value
        End Set
    End Property
    ''' <summary>
    ''' Only the image's file name is exposed; SingleImageFileEditor supplies the picker, and the
    ''' setter writes FileName on the zone's existing image object rather than creating a new one.
    ''' </summary>
    <CategoryAttribute("Header Background Options"), _
    DisplayName("Background Image"), _
    Description("Optional background image placed in header area."), _
    Editor(GetType(SingleImageFileEditor), GetType(UITypeEditor))> _
    Public Property HeaderBackgroundImage() As String
        Get
            Return mLZ.HeaderBackgroundImage.FileName
        End Get
        Set(ByVal value As String)
            mLZ.HeaderBackgroundImage.FileName = value
        End Set
    End Property

    <CategoryAttribute("Header Background Options"), _
       DisplayName("Background Image Padding"), _
       Description("Padding (margins) around background image placed in header area."),
       TypeConverter(GetType(Padding))> _
   Public Property HeaderBackgroundImagePadding() As Padding
        Get
            ' ZoneProperties.ConvertLayoutPadding turns the zone's LayoutPadding into a Windows
            ' Forms Padding for display.
            Return ZoneProperties.ConvertLayoutPadding(mLZ.HeaderBackgroundImagePadding)
        End Get
        Set(ByVal value As Padding)
            ' The arguments are passed in the order Top, Left, Bottom, Right; for instance a grid
            ' padding of Left 5, Top 10, Right 15, Bottom 20 becomes New LayoutPadding(10, 5, 20,
            ' 15). The other padding setters below use the same order.
            mLZ.HeaderBackgroundImagePadding = New EvlaLia.LayoutPadding(value.Top, value.Left, value.Bottom, value.Right)
        End Set
    End Property

    ''' <summary>
    ''' MP500FontFamilyList supplies the grid's choices; the name is stored as given, and
    ''' DefaultValue Verdana only governs bold display and reset in the grid, not the zone's
    ''' starting font.
    ''' </summary>
    <CategoryAttribute("Header Text Properties"), _
    System.ComponentModel.DisplayName("Font Family"), _
    Description("Font to use for text."), _
     TypeConverter(GetType(MP500FontFamilyList)), _
    DefaultValue("Verdana")> _
    Public Property HeaderFontFamily() As String
        Get
            Return mLZ.HeaderTextProperties.FontFamily
        End Get
        Set(ByVal Value As String)
            mLZ.HeaderTextProperties.FontFamily = Value
        End Set
    End Property

    <CategoryAttribute("Header Text Properties"), _
     System.ComponentModel.DisplayName("Font Size"), _
    Description("Size of text."), _
    DefaultValue(20)> _
    Public Property HeaderFontSize() As Integer
        Get
            Return mLZ.HeaderTextProperties.FontSize
        End Get
        Set(ByVal value As Integer)
            ' Passed through unchanged; DefaultValue(20) marks any other size as changed in the
            ' grid.
            mLZ.HeaderTextProperties.FontSize = value
        End Set
    End Property

    <CategoryAttribute("Header Text Properties"), _
    System.ComponentModel.DisplayName("Font Style"), _
    Description("Font style either Normal or Italic."), _
      DefaultValue("Normal"), _
     TypeConverter(GetType(MP500FontStyle))> _
    Public Property HeaderFontStyle() As String
        Get
            ' The zone keeps style words in lower case while the grid shows them capitalized:
            ' choosing Italic stores italic, and reading it back gives Italic again through
            ' ConvertFirstCharToUpper.
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.HeaderTextProperties.FontStyle)
        End Get
        Set(ByVal Value As String)
            ' Value must not be Nothing, because ToLower is called on it directly.
            mLZ.HeaderTextProperties.FontStyle = Value.ToLower
        End Set
    End Property

    <CategoryAttribute("Header Text Properties"), _
     System.ComponentModel.DisplayName("Font Weight"), _
     TypeConverter(GetType(MP500FontWeight)), _
     Description("Font style either Normal or Bold."), _
     DefaultValue("Normal")> _
    Public Property HeaderFontWeight() As String
        Get
            ' Same case round trip as the style: Bold is stored as bold and shown as Bold.
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.HeaderTextProperties.FontWeight)
        End Get
        Set(ByVal Value As String)
            mLZ.HeaderTextProperties.FontWeight = Value.ToLower
        End Set
    End Property

    <CategoryAttribute("Header Text Properties"), _
     TypeConverter(GetType(MP500TextHorizontalAlign)), _
     System.ComponentModel.DisplayName("Horizontal Alignment"), _
     Description("Horizontal text alignment either Center, Left, or Right."), _
     DefaultValue("Left")> _
        Public Property HeaderTextHorizontalAlign() As String
        Get
            ' ZoneProperties.ConvertHorizontalAlignment is called in both directions, turning the
            ' zone's stored alignment into the grid's display word here and the chosen word back
            ' into the stored form in the setter.
            Return ZoneProperties.ConvertHorizontalAlignment(mLZ.HeaderTextProperties.AlignHoriz)
        End Get
        Set(ByVal Value As String)
            mLZ.HeaderTextProperties.AlignHoriz = ZoneProperties.ConvertHorizontalAlignment(Value)
        End Set
    End Property

    <System.ComponentModel.DisplayName("Vertical Alignment"),
    DefaultValue("Middle"), _
    Description("Horizontal text alignment either Middle, Top, or Bottom."), _
    CategoryAttribute("Header Text Properties"), _
    TypeConverter(GetType(MP500TextVerticalAlign))> _
    Public Property HeaderTextVerticalAlign() As String
        Get
            ' Same two-way conversion as horizontal alignment, through ConvertVerticalAlignment.
            Return ZoneProperties.ConvertVerticalAlignment(mLZ.HeaderTextProperties.AlignVert)
        End Get
        Set(ByVal Value As String)
            mLZ.HeaderTextProperties.AlignVert = ZoneProperties.ConvertVerticalAlignment(Value)
        End Set
    End Property

    <CategoryAttribute("Header Text Properties"), _
    DisplayName("Text Padding"), _
     Description("Padding (margins) around text."),
     TypeConverter(GetType(Padding))> _
    Public Property HeaderTextPadding() As Padding
        Get
            ' Text padding is separate from the background image padding above, though both use
            ' the same conversion in each direction.
            Return ZoneProperties.ConvertLayoutPadding(mLZ.HeaderTextPadding)
        End Get
        Set(ByVal value As Padding)
            mLZ.HeaderTextPadding = New EvlaLia.LayoutPadding(value.Top, value.Left, value.Bottom, value.Right)
        End Set
    End Property
#End Region

#Region "Menu Background Options"
    ''' <summary>
    ''' Exposes the zone's general BackgroundColor under the menu category; its ShouldSerialize
    ''' counterpart is ShouldSerializeMenuListBackgroundColor, matched by property name.
    ''' </summary>
    <CategoryAttribute("Menu Background Options"), _
     DisplayName("Background Color"), _
     Description("Background color of menu area.")> _
     Public Property MenuListBackgroundColor() As System.Drawing.Color
        Get
            Return mLZ.BackgroundColor.ToSystemColor()
        End Get
        Set(ByVal value As System.Drawing.Color)
            mLZ.BackgroundColor.LColor = value
        End Set
    End Property
    <CategoryAttribute("Menu Background Options"), _
         DisplayName("Background Image"), _
         Description("Optional background image placed in menu area."), _
         Editor(GetType(SingleImageFileEditor), GetType(UITypeEditor))> _
         Public Property MenuListBackgroundImage() As String
        Get
            Return mLZ.ListBackgroundImage.FileName
        End Get
        Set(ByVal value As String)
            ' Writes FileName on the zone's ListBackgroundImage object, the list-area counterpart
            ' of the header image.
            mLZ.ListBackgroundImage.FileName = value
        End Set
    End Property
    <CategoryAttribute("Menu Background Options"), _
      DisplayName("Background Image Padding"), _
      Description("Padding (margins) around background image placed in menu area."),
      TypeConverter(GetType(Padding))> _
  Public Property MenuListBackgroundImagePadding() As Padding
        Get
            Return ZoneProperties.ConvertLayoutPadding(mLZ.ListBackgroundImagePadding)
        End Get
        Set(ByVal value As Padding)
            ' Same Top, Left, Bottom, Right argument order as the header image padding.
            mLZ.ListBackgroundImagePadding = New EvlaLia.LayoutPadding(value.Top, value.Left, value.Bottom, value.Right)
        End Set
    End Property

    <CategoryAttribute("Menu Background Options"), _
     DisplayName("Row Background Color Mode"), _
    TypeConverter(GetType(EvlaLia.LZMenuBoard.ListRowColorModes)), _
    Description("Determines how odd row and even row background colors are utilized. This setting ignored if a background image is specified")> _
	    Public Property MenuBGColorMode() As EvlaLia.LZMenuBoard.ListRowColorModes
        Get
            Return mLZ.ListRowColorMode
        End Get
        Set(ByVal ColorMode As EvlaLia.LZMenuBoard.ListRowColorModes)
            ' Only the mode is stored here; this wrapper does not itself check whether a list
            ' background image is set.
            mLZ.ListRowColorMode = ColorMode
        End Set
    End Property

    ''' <summary>
    ''' ListRowColor1 backs the odd rows and ListRowColor2 the even ones; neither color has a
    ''' recorded starting value in the constructor or a ShouldSerialize function.
    ''' </summary>
    <CategoryAttribute("Menu Background Options"), _
    DisplayName("Odd Row Background Color"), _
    Description("The background color to use for the odd rows if row background color mode set to alternate_colors. Background color for row 1 if colore mode set to top_row_only.")> _
    Public Property MenuOddRowBgColor() As System.Drawing.Color
        Get
            Return mLZ.ListRowColor1.ToSystemColor()
        End Get
        Set(ByVal value As System.Drawing.Color)
            mLZ.ListRowColor1.LColor = value
        End Set
    End Property

    <CategoryAttribute("Menu Background Options"), _
    DisplayName("Even Row Background Color"), _
    Description("The background color to use for the even rows if row background color mode set to alternate_colors.")> _
    Public Property MenuEvenRowBgColor() As System.Drawing.Color
        Get
            Return mLZ.ListRowColor2.ToSystemColor()
        End Get
        Set(ByVal value As System.Drawing.Color)
            mLZ.ListRowColor2.LColor = value
        End Set
    End Property
#End Region

#Region "Menu Text Properties"
    <CategoryAttribute("Menu Text Properties"), _
        DisplayName("Menu Format"), _
        Description("Font and other text properties for menu area."), _
        Editor(GetType(MenuBoardListPropertyEditor), GetType(UITypeEditor))> _
    Public Property ListFormat() As MenuBoardListProperties
        Get
            ' Each read builds a fresh ListFormatProperties from the zone's column count and four
            ' column property sets and wraps it for MenuBoardListPropertyEditor, so a changed
            ' column count reaches the zone only when the edited result is assigned back through
            ' the setter.
            Dim listFormatProps As New ListFormatProperties
            listFormatProps.numOfCol = mLZ.NumberOfCols
            listFormatProps.col1 = mLZ.ListCol1Properties
            listFormatProps.col2 = mLZ.ListCol2Properties
            listFormatProps.col3 = mLZ.ListCol3Properties
            listFormatProps.col4 = mLZ.ListCol4Properties

            Return New MenuBoardListProperties(listFormatProps)

        End Get
        Set(ByVal value As MenuBoardListProperties)
            ' All five fields are copied back in one step, with all four column sets written
            ' whatever numOfCol says.
            Dim listFormatProps As ListFormatProperties = value.Value
            mLZ.NumberOfCols = listFormatProps.numOfCol
            mLZ.ListCol1Properties = listFormatProps.col1
            mLZ.ListCol2Properties = listFormatProps.col2
            mLZ.ListCol3Properties = listFormatProps.col3
            mLZ.ListCol4Properties = listFormatProps.col4
        End Set
    End Property

    <CategoryAttribute("Menu Text"), _
       DisplayName("Menu Text Items"), _
       Description("Comma delimited menu data. Assumes 4 columns max. Ex:" & ControlChars.CrLf & "menu item1,$4.99,," & ControlChars.CrLf & "menu item2,$2.68,,"), _
       Editor(GetType(MenuListDataEditor), GetType(UITypeEditor))> _
       Public Property ListData() As MenuListData
        Get
            ' Wraps the zone's raw menu text for MenuListDataEditor; the setter stores value.Value
            ' back without parsing, so the comma-delimited layout is not checked here.
            Return New MenuListData(mLZ.MenuData)
        End Get
        Set(ByVal value As MenuListData)
            mLZ.MenuData = value.Value
        End Set
    End Property

    ''' <summary>
    ''' Maps to the zone's general ForegroundColor; no starting value is recorded for it, so no
    ''' ShouldSerialize function covers it.
    ''' </summary>
    <CategoryAttribute("Menu Text"), _
    DisplayName("Text Color"), _
        Description("Color of text in menu area.")> _
    Public Property MenuListTextColor() As System.Drawing.Color
        Get
            Return mLZ.ForegroundColor.ToSystemColor()
        End Get
        Set(ByVal value As System.Drawing.Color)
            mLZ.ForegroundColor.LColor = value
        End Set
    End Property
    <CategoryAttribute("Menu Text"), _
       DisplayName("Number of Rows"), _
       DefaultValue(0), _
       Description("Number of rows of text in menu area.")> _
     Public Property NumberofRows() As Integer
        Get
            Return mLZ.NumberOfRows
        End Get
        Set(ByVal Value As Integer)
            ' Passed through unchanged; DefaultValue(0) makes any positive row count show as
            ' changed.
            mLZ.NumberOfRows = Value
        End Set
    End Property

#End Region

#Region "Footer Format Properties"
    <CategoryAttribute("Footer Format"), _
     DefaultValue(0), _
       DisplayName("Footer Height Percentage"), _
       Description("Size of menu footer as a percentage of zone height."),
       TypeConverter(GetType(Padding))> _
    Public Property FooterHeightPercentage() As Integer
        Get
            Return mLZ.FooterHeightPercent
        End Get
        Set(ByVal value As Integer)
            ' Footer counterpart of HeaderHeightPercentage, with the same pass-through and default
            ' of 0.
            mLZ.FooterHeightPercent = value
        End Set
    End Property

    <CategoryAttribute("Footer Format"), _
     DefaultValue(0), _
       DisplayName("Footer Enable"), _
       Description("Enable or disable the menu Footer."),
       TypeConverter(GetType(Padding))> _
    Public Property FooterEnable() As Boolean
        Get
            Return mLZ.FooterEnable
        End Get
        Set(ByVal value As Boolean)
            ' Only the footer flag changes; FooterHeightPercent keeps its value.
            mLZ.FooterEnable = value
        End Set
    End Property
#End Region

#Region "Footer Text Properties"
    <CategoryAttribute("Footer Text"), _
    DisplayName("Text"), _
    Description("Text that appears in footer area.")> _
    Public Property FooterText() As String
        Get
            Return mLZ.FooterText
        End Get
        Set(ByVal Value As String)
            ' Stored unchanged, like the header text.
            mLZ.FooterText = Value
        End Set
    End Property
    <CategoryAttribute("Footer Text"), _
    DisplayName("Text Color"), _
    Description("Color of text in footer area.")> _
    Public Property FooterForegroundColor() As System.Drawing.Color
        Get
            Return mLZ.FooterForegroundColor.ToSystemColor()
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Like the header colors, this writes LColor on the zone's existing footer color
            ' object.
            mLZ.FooterForegroundColor.LColor = value
        End Set
    End Property
    <CategoryAttribute("Footer Background Options"), _
    DisplayName("Background Color"), _
    Description("Background color of footer area.")> _
    Public Property FooterBackgroundColor() As System.Drawing.Color
        Get
            Return mLZ.FooterBackgroundColor.ToSystemColor()
        End Get
        Set(ByVal value As System.Drawing.Color)
            mLZ.FooterBackgroundColor.LColor = value
        End Set
    End Property
    <CategoryAttribute("Footer Background Options"), _
    DisplayName("Background Image"), _
    Description("Optional background image placed in Footer area."), _
    Editor(GetType(SingleImageFileEditor), GetType(UITypeEditor))> _
    Public Property FooterBackgroundImage() As String
        Get
            Return mLZ.FooterBackgroundImage.FileName
        End Get
        Set(ByVal value As String)
            ' Sets FileName on the zone's FooterBackgroundImage object.
            mLZ.FooterBackgroundImage.FileName = value
        End Set
    End Property

    <CategoryAttribute("Footer Background Options"), _
       DisplayName("Background Image Padding"), _
       Description("Padding (margins) around background image placed in Footer area."),
       TypeConverter(GetType(Padding))> _
   Public Property FooterBackgroundImagePadding() As Padding
        Get
            Return ZoneProperties.ConvertLayoutPadding(mLZ.FooterBackgroundImagePadding)
        End Get
        Set(ByVal value As Padding)
            ' Same Top, Left, Bottom, Right argument order as the header paddings.
            mLZ.FooterBackgroundImagePadding = New EvlaLia.LayoutPadding(value.Top, value.Left, value.Bottom, value.Right)
        End Set
    End Property

    ''' <summary>
    ''' Footer fonts live in FooterTextProperties, separate from the header's HeaderTextProperties,
    ''' so the two can differ.
    ''' </summary>
    <CategoryAttribute("Footer Text Properties"), _
    System.ComponentModel.DisplayName("Font Family"), _
    Description("Font to use for text."), _
     TypeConverter(GetType(MP500FontFamilyList)), _
    DefaultValue("Verdana")> _
    Public Property FooterFontFamily() As String
        Get
            Return mLZ.FooterTextProperties.FontFamily
        End Get
        Set(ByVal Value As String)
            mLZ.FooterTextProperties.FontFamily = Value
        End Set
    End Property

    <CategoryAttribute("Footer Text Properties"), _
     System.ComponentModel.DisplayName("Font Size"), _
    Description("Size of text."), _
    DefaultValue(20)> _
    Public Property FooterFontSize() As Integer
        Get
            Return mLZ.FooterTextProperties.FontSize
        End Get
        Set(ByVal value As Integer)
            mLZ.FooterTextProperties.FontSize = value
        End Set
    End Property

    <CategoryAttribute("Footer Text Properties"), _
    System.ComponentModel.DisplayName("Font Style"), _
    Description("Font style either Normal or Italic."), _
     TypeConverter(GetType(MP500FontStyle)), _
     DefaultValue("Normal")> _
    Public Property FooterFontStyle() As String
        Get
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.FooterTextProperties.FontStyle)
        End Get
        Set(ByVal Value As String)
            ' Stored lower case and shown capitalized, as in the header; Value must not be
            ' Nothing.
            mLZ.FooterTextProperties.FontStyle = Value.ToLower
        End Set
    End Property

    <CategoryAttribute("Footer Text Properties"), _
     System.ComponentModel.DisplayName("Font Weight"), _
   TypeConverter(GetType(MP500FontWeight)), _
    Description("Font style either Normal or Bold."), _
    DefaultValue("Normal")> _
    Public Property FooterFontWeight() As String
        Get
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.FooterTextProperties.FontWeight)
        End Get
        Set(ByVal Value As String)
            ' Same lower-case storage and capitalized display as the footer style.
            mLZ.FooterTextProperties.FontWeight = Value.ToLower
        End Set
    End Property

    <CategoryAttribute("Footer Text Properties"), _
        TypeConverter(GetType(MP500TextHorizontalAlign)), _
         DefaultValue("Left"), System.ComponentModel.DisplayName("Horizontal Alignment"), _
         Description("Horizontal text alignment either Center, Left, or Right.")> _
        Public Property FooterTextHorizontalAlign() As String
        Get
            Return ZoneProperties.ConvertHorizontalAlignment(mLZ.FooterTextProperties.AlignHoriz)
        End Get
        Set(ByVal Value As String)
            ' Same two-way helper as the header alignment, applied to FooterTextProperties.
            mLZ.FooterTextProperties.AlignHoriz = ZoneProperties.ConvertHorizontalAlignment(Value)
        End Set
    End Property

    <CategoryAttribute("Footer Text Properties"), _
    DefaultValue("Middle"), _
    System.ComponentModel.DisplayName("Vertical Alignment"), _
    Description("Horizontal text alignment either Middle, Top, or Bottom."), _
    TypeConverter(GetType(MP500TextVerticalAlign))> _
    Public Property FooterTextVerticalAlign() As String
        Get
            Return ZoneProperties.ConvertVerticalAlignment(mLZ.FooterTextProperties.AlignVert)
        End Get
        Set(ByVal Value As String)
            ' Vertical counterpart, converted with ConvertVerticalAlignment in both directions.
            mLZ.FooterTextProperties.AlignVert = ZoneProperties.ConvertVerticalAlignment(Value)
        End Set
    End Property

    <CategoryAttribute("Footer Text Properties"), _
    DisplayName("Text Padding"), _
     Description("Padding (margins) around text."),
     TypeConverter(GetType(Padding))> _
    Public Property FooterTextPadding() As Padding
        Get
            Return ZoneProperties.ConvertLayoutPadding(mLZ.FooterTextPadding)
        End Get
        Set(ByVal value As Padding)
            ' Written as a new LayoutPadding on each set, replacing the zone's previous footer
            ' text padding object.
            mLZ.FooterTextPadding = New EvlaLia.LayoutPadding(value.Top, value.Left, value.Bottom, value.Right)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The grid finds ShouldSerialize methods by the property name after the prefix; returning True
    ''' marks the value as changed, shows it in bold and keeps it when serializing. With a recorded
    ''' header background of white, picking black returns True, while picking white again returns
    ''' False.
    ''' </summary>
    Public Function ShouldSerializeHeaderBackgroundColor() As Boolean
        Return mLZ.HeaderBackgroundColor.ToSystemColor <> mDefaultHeaderBGColor
    End Function
    ''' <summary>
    ''' Compares against the header text color captured by the constructor.
    ''' </summary>
    Public Function ShouldSerializeHeaderForegroundColor() As Boolean
        Return mLZ.HeaderForegroundColor.ToSystemColor <> mDefaultHeaderFGColor
    End Function
    ''' <summary>
    ''' Footer colors use the same comparison. Under the Color &lt;&gt; operator, a named color and
    ''' an unnamed color with the same ARGB value still compare unequal.
    ''' </summary>
    Public Function ShouldSerializeFooterBackgroundColor() As Boolean
        Return mLZ.FooterBackgroundColor.ToSystemColor <> mDefaultFooterBGColor
    End Function
    ''' <summary>
    ''' Mirrors the footer background check for the footer text color.
    ''' </summary>
    Public Function ShouldSerializeFooterForegroundColor() As Boolean
        Return mLZ.FooterForegroundColor.ToSystemColor <> mDefaultFooterFGColor
    End Function

    ''' <summary>
    ''' Named after MenuListBackgroundColor so it pairs with that property, even though both read
    ''' the zone's general BackgroundColor.
    ''' </summary>
    Public Function ShouldSerializeMenuListBackgroundColor() As Boolean
        Return mLZ.BackgroundColor.ToSystemColor <> mDefaultListBGColor
    End Function

End Class
