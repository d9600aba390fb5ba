Imports System.ComponentModel

''' <summary>
''' Shows one RSS feed zone in a property grid. Every getter reads from mLZ and every setter
''' writes to it. Apart from the two colours captured in the constructor, the class keeps no
''' state of its own, so an edit reaches the zone as soon as the grid commits it.
''' </summary>
Public Class PropertiesLZRSSFeed

    ''' <summary>
    ''' Set once in the constructor and never replaced, so every property works on the same zone
    ''' for the life of this object.
    ''' </summary>
    Private mLZ As EvlaLia.LZRssFeed
    ''' <summary>
    ''' These hold the zone's colours as they were when this object was built. They act as the
    ''' "default" for ShouldSerializeBackgroundColor and ShouldSerializeForegroundColor, so a
    ''' colour counts as changed only relative to that moment.
    ''' </summary>
    Private mDefaultBGColor As Color
    Private mDefaultFGColor As Color

    ''' <summary>
    ''' Class to hold RSS feed zone properties to be displayed in the IDE.
    ''' </summary>
    ''' <param name="lz">The LZRSSFeed Feed layout zone to use</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal lz As EvlaLia.LZRssFeed)
        ' lz must not be Nothing, because the next two lines read its colours straight away.
        mLZ = lz
        ' The snapshot is taken before the grid can change anything, so it records the
        ' starting values.
        mDefaultBGColor = lz.BackgroundColor.ToSystemColor
        mDefaultFGColor = lz.ForegroundColor.ToSystemColor
    End Sub

    ''' <summary>
    ''' Background color of zone
    ''' </summary>
    <DisplayName("Background Color")> _
    <Description("Background color.")> _
    <Category("Background Options")> _
    Public Property BackgroundColor() As Color
        Get
            ' The value is converted on every read, so the grid always shows the zone's
            ' current colour. The setter writes into LColor of the zone's existing colour
            ' object rather than assigning a new one.
            Return mLZ.BackgroundColor.ToSystemColor
        End Get
        Set(ByVal value As Color)
            ' Set background color
            mLZ.BackgroundColor.LColor = value
        End Set
    End Property

    ''' <summary>
    ''' Path to optional background image
    ''' </summary>
    <Editor(GetType(SingleImageFileEditor), GetType(System.Drawing.Design.UITypeEditor)), Category("Background Options"), DisplayName("Background Image"), Description("Optional background image.")> _
    Public Property BackgroundImage() As String
        Get
            ' The path is stored exactly as the editor or user returns it, with no check. An
            ' empty string reaches the zone unchanged.
            Return mLZ.BackgroundImage.FileName
        End Get
        Set(ByVal value As String)
            ' Set background image
            mLZ.BackgroundImage.FileName = value
        End Set
    End Property

    ''' <summary>
    ''' Padding all the way around background image (i.e. the margins around the image)
    ''' </summary>
    <TypeConverter(GetType(Padding)), Category("Background Options"), DisplayName("Background Image Padding"), Description("Padding (margins) around background image.")> _
    Public Property BackgroundImagePadding() As Padding
        Get
            ' The getter turns the zone's LayoutPadding into a Windows Forms Padding for the
            ' grid. The setter builds a new LayoutPadding from the sides in the order Top,
            ' Left, Bottom, Right. For example, a grid value with Left 5 and Top 10 becomes
            ' New LayoutPadding(10, 5, 0, 0). Keep that argument order if the setter is
            ' edited.
            Return ZoneProperties.ConvertLayoutPadding(CType(mLZ.BackgroundImagePadding, EvlaLia.LayoutPadding))
        End Get
        Set(ByVal value As Padding)
            ' Set zone padding
            mLZ.BackgroundImagePadding = New EvlaLia.LayoutPadding(value.Top, value.Left, value.Bottom, value.Right)
        End Set
    End Property

    ''' <summary>
    ''' Foreground (text) color of zone
    ''' </summary>
    <Description("Text color."), Category("Overall Text Properties"), DisplayName("Text Color")> _
    Public Property ForegroundColor() As Color
        Get
            ' Like BackgroundColor, the setter changes LColor on the zone's existing colour
            ' object.
            Return mLZ.ForegroundColor.ToSystemColor
        End Get
        Set(ByVal value As Color)
            ' Set foreground color
            mLZ.ForegroundColor.LColor = value
        End Set
    End Property


    ''' <summary>
    ''' Overall text padding of the entire feed display (i.e. the margins around the text)
    ''' </summary>
    <TypeConverter(GetType(Padding)), Category("Overall Text Properties"), DisplayName("Text Padding"), Description("Padding (margins) around text.")> _
    Public Property OverallTextPadding() As Padding
        Get
            ' The setter passes the sides in the same Top, Left, Bottom, Right order as the
            ' background image padding. Padding is a structure, so changing one side in the
            ' grid sends the whole value back through the setter.
            Return ZoneProperties.ConvertLayoutPadding(mLZ.TextPadding)
        End Get
        Set(ByVal value As Padding)
            'the layout zone text padding
            mLZ.TextPadding = New EvlaLia.LayoutPadding(value.Top, value.Left, value.Bottom, value.Right)
        End Set
    End Property


    ''' <summary>
    ''' Name of zone
    ''' </summary>
    <DisplayName("Name"), Description("Name of panel."), Browsable(False)> _
    Public Property PanelName() As String
        Get
            ' Browsable(False) hides this from the grid, but code can still read and write the
            ' zone name through it.
            Return mLZ.Name
        End Get
        Set(ByVal value As String)
            ' Set panel name
            mLZ.Name = value
        End Set
    End Property





    ''' <summary>
    ''' Gets or sets the font family used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the font family to use for text.</value>
    <Category("Main Title Text Properties"), Description("Font to use for text."), DefaultValue("Verdana"), _
    TypeConverter(GetType(MP500FontFamilyList)), DisplayName("Font Family")> Public Property FontFamily() As String
        Get
            ' The DefaultValue attribute only decides when the grid shows the value in bold
            ' and what Reset restores. It does not set the zone's starting value. The family
            ' name is stored unchanged, unlike style and weight.
            Return mLZ.MainTitleTextProperties.FontFamily
        End Get
        Set(ByVal value As String)
            mLZ.MainTitleTextProperties.FontFamily = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font size used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.Int32 containing the font size to use for text.</value>
    <Category("Main Title Text Properties"), Description("Size of text."), DefaultValue(20), DisplayName("Font Size")> Public Property FontSize() As Int32
        Get
            Return mLZ.MainTitleTextProperties.FontSize
        End Get
        Set(ByVal value As Int32)
            ' No range check is made. Any Int32, including zero or a negative number, goes to
            ' the zone.
            mLZ.MainTitleTextProperties.FontSize = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font style used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the font style to use for text. Values supported are "Normal" and "Italic" (default value is Normal).</value>
    <Category("Main Title Text Properties"), Description("Font style either Normal or Italic."), DefaultValue("Normal"), DisplayName("Font Style"), TypeConverter(GetType(MP500FontStyle))> Public Property FontStyle() As String
        Get
            ' Style is stored in lower case and shown with a capital first letter. For
            ' example, "Italic" is stored as "italic" and read back as "Italic".
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.MainTitleTextProperties.FontStyle)
        End Get
        Set(ByVal value As String)
            ' value must not be Nothing, because ToLower is called on it.
            mLZ.MainTitleTextProperties.FontStyle = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font weight used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the font weight to use for text. Values supported are "Normal" and "Bold" (default value is Normal).</value>
    <Category("Main Title Text Properties"), Description("Font style either Normal or Bold."), DefaultValue("Normal"), DisplayName("Font Weight"), TypeConverter(GetType(MP500FontWeight))> Public Property FontWeight() As String
        Get
            ' Weight uses the same rule as style: stored lower case, shown with the first
            ' letter capitalised, so "Bold" becomes "bold" and back.
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.MainTitleTextProperties.FontWeight)
        End Get
        Set(ByVal value As String)
            ' value must not be Nothing, because ToLower is called on it.
            mLZ.MainTitleTextProperties.FontWeight = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the horizontal alignment used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the horizontal text alignment to use for text. Values supported are "Center", "Left", and "Right" (default value is Left).</value>
    <Category("Main Title Text Properties"), Description("Horizontal text alignment either Center, Left, or Right."), DefaultValue("Left"), DisplayName("Horizontal Alignment"), TypeConverter(GetType(MP500TextHorizontalAlign))> Public Property TextHorizontalAlign() As String
        Get
            ' Alignment passes through ZoneProperties.ConvertHorizontalAlignment on both read
            ' and write. The grid therefore works only with the converted names, never with
            ' the zone's stored form.
            Return ZoneProperties.ConvertHorizontalAlignment(mLZ.MainTitleTextProperties.AlignHoriz)
        End Get
        Set(ByVal value As String)
            mLZ.MainTitleTextProperties.AlignHoriz = ZoneProperties.ConvertHorizontalAlignment(value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the vertical alignment used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the vertical text alignment to use for text. Values supported are "Middle", "Top", and "Bottom" (default value is Middle).</value>
    <Category("Main Title Text Properties"), Description("Horizontal text alignment either Middle, Top, or Bottom."), DefaultValue("Middle"), DisplayName("Vertical Alignment"), TypeConverter(GetType(MP500TextVerticalAlign))> Public Property TextVerticalAlign() As String
        Get
            Return ZoneProperties.ConvertVerticalAlignment(mLZ.MainTitleTextProperties.AlignVert)
        End Get
        Set(ByVal value As String)
            ' Vertical alignment is converted both ways through
            ' ZoneProperties.ConvertVerticalAlignment, matching the horizontal case.
            mLZ.MainTitleTextProperties.AlignVert = ZoneProperties.ConvertVerticalAlignment(value)
        End Set
    End Property

    '**
    ' * Item Title Text Properties
    ' **/


    ''' <summary>
    ''' Gets or sets the font family used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the font family to use for text.</value>
    <Category("Item Title Text Properties"), Description("Font to use for text."), DefaultValue("Verdana"), _
    TypeConverter(GetType(MP500FontFamilyList)), DisplayName("Font Family")> Public Property ItemTitleFontFamily() As String
        Get
            ' The four text sections share display names such as "Font Family". Only their
            ' Category tells them apart in the grid, so each property name must stay distinct.
            Return mLZ.ItemTitleTextProperties.FontFamily
        End Get
        Set(ByVal value As String)
            mLZ.ItemTitleTextProperties.FontFamily = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font size used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.Int32 containing the font size to use for text.</value>
    <Category("Item Title Text Properties"), Description("Size of text."), DefaultValue(20), DisplayName("Font Size")> Public Property ItemTitleFontSize() As Int32
        Get
            Return mLZ.ItemTitleTextProperties.FontSize
        End Get
        Set(ByVal value As Int32)
            mLZ.ItemTitleTextProperties.FontSize = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font style used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the font style to use for text. Values supported are "Normal" and "Italic" (default value is Normal).</value>
    <Category("Item Title Text Properties"), Description("Font style either Normal or Italic."), DefaultValue("Normal"), DisplayName("Font Style"), TypeConverter(GetType(MP500FontStyle))> Public Property ItemTitleFontStyle() As String
        Get
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.ItemTitleTextProperties.FontStyle)
        End Get
        Set(ByVal value As String)
            ' Same lower-case storage as the main title style. value must not be Nothing.
            mLZ.ItemTitleTextProperties.FontStyle = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font weight used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the font weight to use for text. Values supported are "Normal" and "Bold" (default value is Normal).</value>
    <Category("Item Title Text Properties"), Description("Font style either Normal or Bold."), DefaultValue("Normal"), DisplayName("Font Weight"), TypeConverter(GetType(MP500FontWeight))> Public Property ItemTitleFontWeight() As String
        Get
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.ItemTitleTextProperties.FontWeight)
        End Get
        Set(ByVal value As String)
            ' Same lower-case storage as the main title weight. value must not be Nothing.
            mLZ.ItemTitleTextProperties.FontWeight = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the horizontal alignment used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the horizontal text alignment to use for text. Values supported are "Center", "Left", and "Right" (default value is Left).</value>
    <Category("Item Title Text Properties"), Description("Horizontal text alignment either Center, Left, or Right."), DefaultValue("Left"), DisplayName("Horizontal Alignment"), TypeConverter(GetType(MP500TextHorizontalAlign))> Public Property ItemTitleTextHorizontalAlign() As String
        Get
            Return ZoneProperties.ConvertHorizontalAlignment(mLZ.ItemTitleTextProperties.AlignHoriz)
        End Get
        Set(ByVal value As String)
            mLZ.ItemTitleTextProperties.AlignHoriz = ZoneProperties.ConvertHorizontalAlignment(value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the vertical alignment used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the vertical text alignment to use for text. Values supported are "Middle", "Top", and "Bottom" (default value is Middle).</value>
    <Category("Item Title Text Properties"), Description("Horizontal text alignment either Middle, Top, or Bottom."), DefaultValue("Middle"), DisplayName("Vertical Alignment"), TypeConverter(GetType(MP500TextVerticalAlign))> Public Property ItemTitleTextVerticalAlign() As String
        Get
            Return ZoneProperties.ConvertVerticalAlignment(mLZ.ItemTitleTextProperties.AlignVert)
        End Get
        Set(ByVal value As String)
            mLZ.ItemTitleTextProperties.AlignVert = ZoneProperties.ConvertVerticalAlignment(value)
        End Set
    End Property

    '* Description Text Properties
    ' **/


    ''' <summary>
    ''' Gets or sets the font family used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the font family to use for text.</value>
    <Category("Description Text Properties"), Description("Font to use for text."), DefaultValue("Verdana"), _
    TypeConverter(GetType(MP500FontFamilyList)), DisplayName("Font Family")> Public Property DescriptionFontFamily() As String
        Get
            Return mLZ.DescriptionTextProperties.FontFamily
        End Get
        Set(ByVal value As String)
            mLZ.DescriptionTextProperties.FontFamily = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font size used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.Int32 containing the font size to use for text.</value>
    <Category("Description Text Properties"), Description("Size of text."), DefaultValue(20), DisplayName("Font Size")> Public Property DescriptionFontSize() As Int32
        Get
            Return mLZ.DescriptionTextProperties.FontSize
        End Get
        Set(ByVal value As Int32)
            mLZ.DescriptionTextProperties.FontSize = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font style used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the font style to use for text. Values supported are "Normal" and "Italic" (default value is Normal).</value>
    <Category("Description Text Properties"), Description("Font style either Normal or Italic."), DefaultValue("Normal"), DisplayName("Font Style"), TypeConverter(GetType(MP500FontStyle))> Public Property DescriptionFontStyle() As String
        Get
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.DescriptionTextProperties.FontStyle)
        End Get
        Set(ByVal value As String)
            ' Same lower-case storage as the other style setters. value must not be Nothing.
            mLZ.DescriptionTextProperties.FontStyle = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font weight used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the font weight to use for text. Values supported are "Normal" and "Bold" (default value is Normal).</value>
    <Category("Description Text Properties"), Description("Font style either Normal or Bold."), DefaultValue("Normal"), DisplayName("Font Weight"), TypeConverter(GetType(MP500FontWeight))> Public Property DescriptionFontWeight() As String
        Get
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.DescriptionTextProperties.FontWeight)
        End Get
        Set(ByVal value As String)
            ' Same lower-case storage as the other weight setters. value must not be Nothing.
            mLZ.DescriptionTextProperties.FontWeight = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the horizontal alignment used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the horizontal text alignment to use for text. Values supported are "Center", "Left", and "Right" (default value is Left).</value>
    <Category("Description Text Properties"), Description("Horizontal text alignment either Center, Left, or Right."), DefaultValue("Left"), DisplayName("Horizontal Alignment"), TypeConverter(GetType(MP500TextHorizontalAlign))> Public Property DescriptionTextHorizontalAlign() As String
        Get
            Return ZoneProperties.ConvertHorizontalAlignment(mLZ.DescriptionTextProperties.AlignHoriz)
        End Get
        Set(ByVal value As String)
            mLZ.DescriptionTextProperties.AlignHoriz = ZoneProperties.ConvertHorizontalAlignment(value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the vertical alignment used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the vertical text alignment to use for text. Values supported are "Middle", "Top", and "Bottom" (default value is Middle).</value>
    <Category("Description Text Properties"), Description("Horizontal text alignment either Middle, Top, or Bottom."), DefaultValue("Middle"), DisplayName("Vertical Alignment"), TypeConverter(GetType(MP500TextVerticalAlign))> Public Property DescriptionTextVerticalAlign() As String
        Get
            Return ZoneProperties.ConvertVerticalAlignment(mLZ.DescriptionTextProperties.AlignVert)
        End Get
        Set(ByVal value As String)
            mLZ.DescriptionTextProperties.AlignVert = ZoneProperties.ConvertVerticalAlignment(value)
        End Set
    End Property


    '* Pub Date Text Properties
    ' */


    ''' <summary>
    ''' Gets or sets the font family used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the font family to use for text.</value>
    <Category("Pub Date Text Properties"), Description("Font to use for text."), DefaultValue("Verdana"), _
    TypeConverter(GetType(MP500FontFamilyList)), DisplayName("Font Family")> Public Property PubDateFontFamily() As String
        Get
            Return mLZ.PubDateTextProperties.FontFamily
        End Get
        Set(ByVal value As String)
            mLZ.PubDateTextProperties.FontFamily = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font size used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.Int32 containing the font size to use for text.</value>
    <Category("Pub Date Text Properties"), Description("Size of text."), DefaultValue(20), DisplayName("Font Size")> Public Property PubDateFontSize() As Int32
        Get
            Return mLZ.PubDateTextProperties.FontSize
        End Get
        Set(ByVal value As Int32)
            mLZ.PubDateTextProperties.FontSize = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font style used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the font style to use for text. Values supported are "Normal" and "Italic" (default value is Normal).</value>
    <Category("Pub Date Text Properties"), Description("Font style either Normal or Italic."), DefaultValue("Normal"), DisplayName("Font Style"), TypeConverter(GetType(MP500FontStyle))> Public Property PubDateFontStyle() As String
        Get
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.PubDateTextProperties.FontStyle)
        End Get
        Set(ByVal value As String)
            ' Same lower-case storage as the other style setters. value must not be Nothing.
            mLZ.PubDateTextProperties.FontStyle = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font weight used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the font weight to use for text. Values supported are "Normal" and "Bold" (default value is Normal).</value>
    <Category("Pub Date Text Properties"), Description("Font style either Normal or Bold."), DefaultValue("Normal"), DisplayName("Font Weight"), TypeConverter(GetType(MP500FontWeight))> Public Property PubDateFontWeight() As String
        Get
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.PubDateTextProperties.FontWeight)
        End Get
        Set(ByVal value As String)
            ' Same lower-case storage as the other weight setters. value must not be Nothing.
            mLZ.PubDateTextProperties.FontWeight = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the horizontal alignment used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the horizontal text alignment to use for text. Values supported are "Center", "Left", and "Right" (default value is Left).</value>
    <Category("Pub Date Text Properties"), Description("Horizontal text alignment either Center, Left, or Right."), DefaultValue("Left"), DisplayName("Horizontal Alignment"), TypeConverter(GetType(MP500TextHorizontalAlign))> Public Property PubDateTextHorizontalAlign() As String
        Get
            Return ZoneProperties.ConvertHorizontalAlignment(mLZ.PubDateTextProperties.AlignHoriz)
        End Get
        Set(ByVal value As String)
            mLZ.PubDateTextProperties.AlignHoriz = ZoneProperties.ConvertHorizontalAlignment(value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the vertical alignment used by the CCMTemplate's LZ_RSS_Feed objects.
    ''' </summary>
    ''' <value> A System.String containing the vertical text alignment to use for text. Values supported are "Middle", "Top", and "Bottom" (default value is Middle).</value>
    <Category("Pub Date Text Properties"), Description("Horizontal text alignment either Middle, Top, or Bottom."), DefaultValue("Middle"), DisplayName("Vertical Alignment"), TypeConverter(GetType(MP500TextVerticalAlign))> Public Property PubDateTextVerticalAlign() As String
        Get
            Return ZoneProperties.ConvertVerticalAlignment(mLZ.PubDateTextProperties.AlignVert)
        End Get
        Set(ByVal value As String)
            mLZ.PubDateTextProperties.AlignVert = ZoneProperties.ConvertVerticalAlignment(value)
        End Set
    End Property


    '* Main Title Properties
    ' */

    ''' <summary>
    ''' Gets or sets the offset from the top of the Rss feed display of the Main Title field.
    ''' </summary>
    ''' <value> A System.Int32 containing the zone-relative offset from the top of the Rss feed area of the Main Title field.</value>
    <TypeConverter(GetType(Padding)), Category("Main Title Options"), DefaultValue(0), DisplayName("Main Title Location"), Description("Percentage of the Main Title field from top of Rss Area.")> Public Property MainTitleYOffset() As Int32
        Get
            ' The offset goes to the zone with no range check. The grid defaults of 0, 25, 50
            ' and 75 for the title, item title, description and pub date fields place them at
            ' quarter steps down the feed area.
            Return mLZ.MainTitleYOffset
        End Get
        Set(ByVal value As Int32)
            mLZ.MainTitleYOffset = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a flag indicating whether or not the Main Title field is enabled.
    ''' </summary>
    ''' <value> A System.Boolean containing a flag indicating whether or not the Main Title field is enabled.</value>
    <TypeConverter(GetType(Padding)), Category("Main Title Options"), DefaultValue(True), DisplayName("Main Title Enable"), Description("Enable or disable the Main Title field.")> Public Property MainTitleEnable() As Boolean
        Get
            ' The flag is passed through unchanged. Hiding the field here does not clear its
            ' text settings.
            Return mLZ.MainTitleEnable
        End Get
        Set(ByVal value As Boolean)
            mLZ.MainTitleEnable = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a field containing a string value which overrides the RSS feed title on the display.
    ''' </summary>
    ''' <value> A System.String containing a string value (can be null for the default value, "") which overrides the current Rss Feed title if the title field is not empty.</value>
    <Category("Main Title Options"), TypeConverter(GetType(Padding)), Description("If set, this will be used as main title, otherwise the RSS channel title will be used."), DisplayName("User Defined Title")> Public Property MainTitleUserDefinedTitle() As String
        Get
            ' The value is stored exactly as given, so Nothing and an empty string both reach
            ' the zone unchanged.
            Return mLZ.UserDefinedMainTitle
        End Get
        Set(ByVal value As String)
            mLZ.UserDefinedMainTitle = value
        End Set
    End Property

    '* Item Title Options
    ' */

    ''' <summary>
    ''' Gets or sets the offset from the top of the Rss feed display of the Item Title field.
    ''' </summary>
    ''' <value> A System.Int32 containing the item title field's offset from the top of the Rss feed area.</value>
    <Category("Item Title Options"), DefaultValue(25), TypeConverter(GetType(Padding)), DisplayName("Item Title Location"), Description("Percentage of the item title field from top of Rss Area.")> Public Property ItemTitleYOffset() As Int32
        Get
            Return mLZ.ItemTitleYOffset
        End Get
        Set(ByVal value As Int32)
            mLZ.ItemTitleYOffset = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a flag indicating whether or not the Item Title field is enabled.
    ''' </summary>
    ''' <value> A System.Boolean containing a flag indicating whether or not the Item Title field is enabled.</value>
    <Category("Item Title Options"), TypeConverter(GetType(Padding)), DefaultValue(True), DisplayName("Item Title Enable"), Description("Enable or disable the item title field.")> Public Property ItemTitleEnable() As Boolean
        Get
            Return mLZ.ItemTitleEnable
        End Get
        Set(ByVal value As Boolean)
            mLZ.ItemTitleEnable = value
        End Set
    End Property

    ' Description Options
    ''' <summary>
    ''' Gets or sets the offset from the top of the Rss feed display of the Description field.
    ''' </summary>
    ''' <value> A System.Int32 containing Description field's zone-relative offset from the top of the Rss feed area.</value>
    <Category("Description Options"), TypeConverter(GetType(Padding)), DisplayName("Description Location"), DefaultValue(50), Description("Percentage of the description field from top of Rss Area.")> Public Property DescriptionYOffset() As Int32
        Get
            Return mLZ.DescriptionYOffset
        End Get
        Set(ByVal value As Int32)
            mLZ.DescriptionYOffset = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a flag indicating whether or not the Description field is enabled.
    ''' </summary>
    ''' <value> A System.Boolean containing a flag indicating whether or not the Description field is enabled.</value>
    <TypeConverter(GetType(Padding)), DisplayName("Description Enable"), Category("Description Options"), DefaultValue(True), Description("Enable or disable the description field.")> Public Property DescriptionEnable() As Boolean
        Get
            Return mLZ.DescriptionEnable
        End Get
        Set(ByVal value As Boolean)
            mLZ.DescriptionEnable = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the maximum number of characters displayed at one time in the description field.
    ''' </summary>
    ''' <value> A System.Int32 containing the maximum number of characters displayed at one time in the description field.</value>
    <DefaultValue(200), Category("Description Options"), Description("The maximum characters to display at one time in the description field."), TypeConverter(GetType(Padding)), DisplayName("Maximum Characters")> Public Property DescriptionMaxCharacters() As Int32
        Get
            ' This maps to the zone's MaxCharacters, not to a member named after the
            ' description. No range check is made.
            Return mLZ.MaxCharacters
        End Get
        Set(ByVal value As Int32)
            mLZ.MaxCharacters = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the offset from the top of the Rss feed display of the PubDate field.
    ''' </summary>
    ''' <value> A System.Int32 containing PubDate field's zone-relative offset from the top of the Rss feed area.</value>
    <DefaultValue(75), TypeConverter(GetType(Padding)), Category("Pub Date Options"), Description("Percentage of the pub date field from top of Rss Area."), DisplayName("Pub Date Location")> Public Property PubDateYOffset() As Int32
        Get
            Return mLZ.PubDateYOffset
        End Get
        Set(ByVal value As Int32)
            mLZ.PubDateYOffset = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a flag indicating whether or not the PubDate field is enabled.
    ''' </summary>
    ''' <value> A System.Boolean containing a flag indicating whether or not the PubDate field is enabled.</value>
    <Description("Enable or disable the pub date field."), DefaultValue(True), TypeConverter(GetType(Padding)), DisplayName("Pub Date Enable"), Category("Pub Date Options")> Public Property PubDateEnable() As Boolean
        Get
            Return mLZ.PubDateEnable
        End Get
        Set(ByVal value As Boolean)
            mLZ.PubDateEnable = value
        End Set
    End Property

    ' Rss Feed Data


    ''' <summary>
    ''' Gets or sets the Rss feed source.
    ''' </summary>
    ''' <value> A System.String containing the URL (or File) that the Rss feed data comes from.</value>
    <DefaultValue("http://internaldemo"), Description("URL to desired news brief Rss feed or file containing Rss feed data. Use http://internaldemo for demo purposes ( RSS feed data is fake)."), DisplayName("Rss Feed URL or File"), Category("Rss Feed Data")> Public Property RSSFeedURL() As String
        Get
            Return mLZ.RssFeedFile
        End Get
        Set(ByVal value As String)
            mLZ.RssFeedFile = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Rss data.
    ''' </summary>
    ''' <value> A System.String containing the Rss data to use for the feed.</value>
    <Description("Custom Rss feed data. This data will be used for the feed if Rss Feed URL is blank."), Category("Rss Feed Data"), Editor(GetType(RSSDataEditor), GetType(System.Drawing.Design.UITypeEditor)), DisplayName("Rss Feed Data")> Public Property RSSData() As RSS_XMLString
        Get
            ' Each read wraps the zone's string in a new RSS_XMLString. Only the Value string
            ' of whatever the editor returns is kept. The setter needs a non-Nothing value
            ' because it reads value.Value.
            Return New RSS_XMLString(mLZ.RSSData)
        End Get
        Set(ByVal value As RSS_XMLString)
            mLZ.RSSData = value.Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the time each Rss item is displayed before rotating to the next.
    ''' </summary>
    ''' <value> A System.Int32 containing the rotation time in seconds.</value>
    <Description("Time to rotate each Rss item in seconds."), DefaultValue(20), DisplayName("Duration"), Category("Rss Feed Data")> Public Property Duration() As Int32
        Get
            ' TimerMS holds milliseconds and the grid shows whole seconds. "/" divides as
            ' floating point, and CInt rounds half to even. For example, 2500 ms shows as 2
            ' and 3500 ms shows as 4.
            Return CInt(mLZ.TimerMS / 1000)
        End Get
        Set(ByVal value As Int32)
            ' Seconds are multiplied by 1000 for storage, for example 20 becomes 20000. The
            ' multiplication is Integer arithmetic, so values above 2147483 overflow. Negative
            ' values are not rejected.
            mLZ.TimerMS = CInt(value * 1000)
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the timer cycle for refreshing the Rss feed data (in minutes).
    ''' </summary>
    ''' <value> A System.Int32 containing the time length (in minutes) between cycles of the timer that updates the Rss feed data.</value>
    <DisplayName("Update Minutes"), Description("Time cycle to udpate the feed from server. Should generally not be less than 10 minutes."), DefaultValue(60), Category("Rss Feed Data")> Public Property UpdateMinutes() As Int32
        Get
            ' The value is stored unchecked. The ten-minute guidance in the Description
            ' attribute is not enforced here.
            Return mLZ.FeedUpdateMinutes
        End Get
        Set(ByVal value As Int32)
            mLZ.FeedUpdateMinutes = value
        End Set
    End Property

    ''' <summary>
    ''' Checks background color against default color
    ''' </summary>
    ''' <returns></returns>
    Public Function ShouldSerializeBackgroundColor() As Boolean
        ' The property grid finds ShouldSerializeBackgroundColor by name. Renaming
        ' BackgroundColor without renaming this method breaks the bold display and the
        ' serialisation check.
        Return (mLZ.BackgroundColor.ToSystemColor <> mDefaultBGColor)
    End Function

    ''' <summary>
    ''' Checks foreground color against default color
    ''' </summary>
    ''' <returns></returns>
    Public Function ShouldSerializeForegroundColor() As Boolean
        ' Compares against the colour captured in the constructor, so setting the colour back
        ' to that value counts as unchanged.
        Return (mLZ.ForegroundColor.ToSystemColor <> mDefaultFGColor)
    End Function

    ''' <summary>
    ''' Checks if text padding is default
    ''' </summary>
    ''' <returns></returns>
    Public Function ShouldSerializeTextPadding() As Boolean
        Return (CType(mLZ.TextPadding, EvlaLia.LayoutPadding).All <> 0)
    End Function

    ''' <summary>
    ''' Found by name by the property grid for OverallTextPadding.
    ''' </summary>
    ''' <returns></returns>
    Private Function ShouldSerializeOverallTextPadding() As Boolean
        Return ShouldSerializeTextPadding()
    End Function

    ''' <summary>
    ''' Checks if background image padding is default
    ''' </summary>
    ''' <returns></returns>
    Public Function ShouldSerializeBackgroundImagePadding() As Boolean
        ' The grid finds this method by name for BackgroundImagePadding. The padding counts as
        ' changed whenever its All value is not zero.
        Return (mLZ.BackgroundImagePadding.All <> 0)
    End Function
End Class
