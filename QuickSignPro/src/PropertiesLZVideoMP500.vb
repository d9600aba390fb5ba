' Exposes an LZVideoMP500 zone's text and background settings to a property grid, reading and
' writing the zone object directly rather than a named property list. Colours, font settings,
' alignment, padding and the background image file each map to one member of the zone. Some string
' values are changed to the zone's stored form on the way in and back to a display form on the way
' out. The colours seen at construction become the baselines that the ShouldSerialize methods
' compare against, so the grid marks a colour as changed only once it differs from its starting
' value.
Imports EvlaLia

Public Class PropertiesLZVideoMP500

    Private mLZ As LZVideoMP500
    Private mDefaultBGColor As Color
    Private mDefaultFGColor As Color

    Public Sub New(ByVal lz As LZVideoMP500)
        Me.mLZ = lz
        ' These snapshots are taken once here. Later changes to the zone's colours do not move the
        ' baseline that ShouldSerializeBackgroundColor and ShouldSerializeForegroundColor use.
        mDefaultBGColor = mLZ.BackgroundColor.ToSystemColor
        mDefaultFGColor = mLZ.ForegroundColor.ToSystemColor
    End Sub

    <ComponentModel.DisplayName("Text Color")> _
 <ComponentModel.Category("Text Properties")> _
 <ComponentModel.Description("Text color.")> _
 Public Property ForegroundColor() As System.Drawing.Color
        Get
            Return mLZ.ForegroundColor.ToSystemColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Writes into the zone's existing colour object through LColor instead of replacing
            ' the object.
            mLZ.ForegroundColor.LColor = value
        End Set
    End Property

    <ComponentModel.DisplayName("Background Color")> _
    <ComponentModel.Category("Background Options")> _
    <ComponentModel.Description("Background color.")> _
    Public Property BackgroundColor() As System.Drawing.Color
        Get
            Return mLZ.BackgroundColor.ToSystemColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            mLZ.BackgroundColor.LColor = value
        End Set
    End Property

    <ComponentModel.DisplayName("Text")> _
   <System.ComponentModel.Category("Text")> _
   <System.ComponentModel.Description("Text that appears in zone.")> _
   Public Property Text() As String
        Get
            Return Me.mLZ.Text
        End Get
        Set(ByVal value As String)
            Me.mLZ.Text = value
        End Set
    End Property

    <ComponentModel.DisplayName("Name")> _
<ComponentModel.Browsable(False)> _
<ComponentModel.Description("Name of panel.")> _
Public Property PanelName() As String
        Get
            ' Browsable(False) hides this from the grid. It only forwards to the zone's Name for
            ' code that reads or sets it.
            Return mLZ.Name
        End Get
        Set(ByVal value As String)
            mLZ.Name = value
        End Set
    End Property

    <ComponentModel.DisplayName("Font Family")> _
    <ComponentModel.DefaultValue("Verdana")> _
        <ComponentModel.TypeConverter(GetType(MP500FontFamilyList))> _
    <ComponentModel.Category("Text Properties")> _
    <ComponentModel.Description("Font to use for text.")> _
    Public Property FontFamily() As String
        Get
            Return mLZ.TextProperties.FontFamily
        End Get
        Set(ByVal value As String)
            mLZ.TextProperties.FontFamily = value
        End Set
    End Property

    <ComponentModel.DisplayName("Font Size")> _
    <ComponentModel.DefaultValue(20)> _
    <ComponentModel.Category("Text Properties")> _
    <ComponentModel.Description("Size of text.")> _
    Public Property FontSize() As Integer
        Get
            Return mLZ.TextProperties.FontSize
        End Get
        Set(ByVal value As Integer)
            mLZ.TextProperties.FontSize = value
        End Set
    End Property

    <ComponentModel.Category("Text Properties")> _
    <ComponentModel.DisplayName("Font Style")> _
     <ComponentModel.TypeConverter(GetType(MP500FontStyle))> _
     <ComponentModel.DefaultValue("normal")> _
    <ComponentModel.Description("Font style either Normal or Italic.")> _
    Public Property FontStyle() As String
        Get
            ' The zone stores the style in lower case, and the getter reformats it with
            ' ConvertFirstCharToUpper for display. The setter lower-cases whatever the grid picks,
            ' so "Italic" is saved as "italic", the same form as the DefaultValue "normal".
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.TextProperties.FontStyle)
        End Get
        Set(ByVal value As String)
            mLZ.TextProperties.FontStyle = value.ToLower
        End Set
    End Property

    <ComponentModel.DisplayName("Font Weight")> _
    <ComponentModel.Category("Text Properties")> _
    <ComponentModel.DefaultValue("normal")> _
    <ComponentModel.TypeConverter(GetType(MP500FontWeight))> _
     <ComponentModel.Description("Font style either Normal or Bold.")> _
    Public Property FontWeight() As String
        Get
            Return ZoneProperties.ConvertFirstCharToUpper(mLZ.TextProperties.FontWeight)
        End Get
        Set(ByVal value As String)
            ' Same round trip as FontStyle: a choice of "Bold" is saved on the zone as "bold".
            mLZ.TextProperties.FontWeight = value.ToLower
        End Set
    End Property

    <ComponentModel.Category("Text Properties")> _
    <ComponentModel.DisplayName("Horizontal Alignment")> _
    <ComponentModel.DefaultValue("left")> _
    <ComponentModel.TypeConverter(GetType(MP500TextHorizontalAlign))> _
     <ComponentModel.Description("Horizontal text alignment either Center, Left, or Right.")> _
    Public Property TextHorizontalAlign() As String
        Get
            ' ConvertHorizontalAlignment runs in both directions. The getter converts the zone's
            ' stored value for display, and the setter converts the grid's choice back before
            ' storing it.
            Return ZoneProperties.ConvertHorizontalAlignment(mLZ.TextProperties.AlignHoriz)
        End Get
        Set(ByVal value As String)
            mLZ.TextProperties.AlignHoriz = ZoneProperties.ConvertHorizontalAlignment(value)
        End Set
    End Property

    <ComponentModel.Category("Text Properties")> _
    <ComponentModel.TypeConverter(GetType(MP500TextVerticalAlign))> _
    <ComponentModel.DisplayName("Vertical Alignment")> _
   <ComponentModel.DefaultValue("middle")> _
           <ComponentModel.Description("Horizontal text alignment either Middle, Top, or Bottom.")> _
    Public Property TextVerticalAlign() As String
        Get
            ' Same two-way conversion as the horizontal alignment, this time through
            ' ConvertVerticalAlignment and the zone's AlignVert.
            Return ZoneProperties.ConvertVerticalAlignment(mLZ.TextProperties.AlignVert)
        End Get
        Set(ByVal value As String)
            mLZ.TextProperties.AlignVert = ZoneProperties.ConvertVerticalAlignment(value)
        End Set
    End Property

    <System.ComponentModel.DisplayName("Text Padding")> _
    <System.ComponentModel.Category("Text Properties")> _
   <System.ComponentModel.Description("Padding (margins) around text.")> _
  <System.ComponentModel.TypeConverter(GetType(Padding))> _
    Public Property TextPadding() As Padding
        Get
            Return ZoneProperties.ConvertLayoutPadding(mLZ.TextPadding)
        End Get
        Set(ByVal value As Padding)
            ' Arguments are passed in Top, Left, Bottom, Right order. Keep that order matched to
            ' the LayoutPadding constructor when changing this, or the margins land on the wrong
            ' sides.
            mLZ.TextPadding = New LayoutPadding(value.Top, value.Left, _
                                        value.Bottom, value.Right)
        End Set
    End Property

    <ComponentModel.DisplayName("Background Image")> _
    <ComponentModel.Editor(GetType(SingleImageFileEditor), GetType(Drawing.Design.UITypeEditor))> _
        <ComponentModel.Category("Background Options")> _
            <ComponentModel.Description("Optional background image.")> _
    Public Property BackgroundImage() As String
        Get
            ' Only the file name is stored, on the zone's BackgroundImage object. The path is
            ' chosen through SingleImageFileEditor.
            Return mLZ.BackgroundImage.FileName
        End Get
        Set(ByVal value As String)
            mLZ.BackgroundImage.FileName = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Background Image Padding")> _
      <System.ComponentModel.Category("Background Options")> _
 <System.ComponentModel.Description("Padding (margins) around background image.")> _
   <System.ComponentModel.TypeConverter(GetType(Padding))> _
    Public Property BackgroundImagePadding() As Padding
        Get
            Return ZoneProperties.ConvertLayoutPadding(mLZ.BackgroundImagePadding)
        End Get
        Set(ByVal value As Padding)
            mLZ.BackgroundImagePadding = New LayoutPadding(value.Top, value.Left, _
                                                       value.Bottom, value.Right)
        End Set
    End Property

    Public Function ShouldSerializeBackgroundColor() As Boolean
        ' The property grid finds ShouldSerialize methods by property name and uses them to decide
        ' whether a value shows as changed. Here that means the current colour differs from the
        ' one captured in the constructor.
        Return mLZ.BackgroundColor.ToSystemColor <> mDefaultBGColor
    End Function
    Public Function ShouldSerializeForegroundColor() As Boolean
        Return mLZ.ForegroundColor.ToSystemColor <> mDefaultFGColor
    End Function

    Public Function ShouldSerializeTextPadding() As Boolean
        ' Padding counts as changed only when its All value is non-zero, so a zone whose All value
        ' is zero shows this setting as default.
        Return mLZ.TextPadding.All <> 0
    End Function

    Public Function ShouldSerializeBackgroundImagePadding() As Boolean
        Return mLZ.BackgroundImagePadding.All <> 0
    End Function

End Class
