' Describes a layout panel for a property grid: its name, background colour, default panel type,
' the list of assignable panel types, and its size and position. Each typed property converts to
' and from the base class's named entries, so the constructor seeds every key before any getter
' runs. Colours are kept as hex text through ColorUtils and numbers as decimal text, and the
' panel-type choices come from ZoneProperties through the nested converter.
Imports EvlaLia

Public Class PropNCLayoutPanel
    Inherits PropNCBase

    Public Sub New(ByVal nc As NodeContainer)
        MyBase.New(nc)
        ' Seeding matters for the numeric getters, because CInt needs stored digits such as "50"
        ' to give back 50, while a key that was never set reads as "". Integers passed to
        ' SetProperty become text by implicit conversion, so Width 50 is stored as "50".
        Me.SetProperty("Background Color", ColorUtils.ColorToHex(Color.Gray))
        Me.SetProperty("Panel Name", "")
        ' "<not specified>" matches both the DefaultValue attribute on PanelType and the first
        ' choice PanelTypeList offers, so a new panel shows this setting as unchanged in the grid.
        Me.SetProperty("Panel Type", "<not specified>")
        Me.SetPropertyList("Panel Type List", ZoneProperties.AssignablePanelTypes)
        Me.SetProperty("Width", 50)
        Me.SetProperty("Height", 50)
        Me.SetProperty("XLoc", 0)
        Me.SetProperty("YLoc", 0)
    End Sub

    <System.ComponentModel.Description("Name of panel.")> _
    <System.ComponentModel.DisplayName("Name")> _
   Public Property PanelName() As String
        Get
            Return Me.GetProperty("Panel Name")
        End Get
        Set(ByVal value As String)
            Me.SetProperty("Panel Name", value)
        End Set
    End Property

    <ComponentModel.DisplayName("Background Color")> _
 <ComponentModel.Category("Appearance")> _
 <ComponentModel.Description("Background color.")> _
 Public Property BackgroundColor() As System.Drawing.Color
        Get
            Return ColorUtils.HexToColor(Me.GetProperty("Background Color"))
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.SetProperty("Background Color", ColorUtils.ColorToHex(value))
        End Set
    End Property

    <ComponentModel.Category("Layout Attributes")> _
        <ComponentModel.TypeConverter(GetType(PanelTypeList))> _
    <ComponentModel.DefaultValue("<not specified>")> _
     <ComponentModel.DisplayName("Default Panel Type")> _
   <ComponentModel.Description("Panel type name.")> _
    Public Property PanelType() As String
        Get
            Return Me.GetProperty("Panel Type")
        End Get
        Set(ByVal value As String)
            Me.SetProperty("Panel Type", value)
        End Set
    End Property

    <ComponentModel.Category("Layout Attributes")> _
     <ComponentModel.Editor(GetType(PanelTypesListEditor), GetType(Drawing.Design.UITypeEditor))> _
        <ComponentModel.DisplayName("Panel Type List")> _
    <ComponentModel.Description("List of panel types that can be assigned to this panel.")> _
    Public Property OptionalTypeList() As PanelTypesList
        Get
            ' Each read wraps the stored list in a new PanelTypesList. The editor's result is
            ' stored only when the grid assigns the property, and the setter then saves
            ' value.Value under the same key.
            Return New PanelTypesList(Me.GetPropertyList("Panel Type List"))
        End Get
        Set(ByVal value As PanelTypesList)
            SetPropertyList("Panel Type List", value.Value)
        End Set
    End Property

    <ComponentModel.DisplayName("Height")> _
    <ComponentModel.Category("Location and Size")> _
          <ComponentModel.Description("Height of zone.")> _
    Public Property Height() As Integer
        Get
            ' CInt parses the stored text, so Height reads back whatever SetProperty last saved,
            ' for example "50" gives 50.
            Return CInt(Me.GetProperty("Height"))
        End Get

        Set(ByVal Value As Integer)
            Me.SetProperty("Height", Value)
        End Set
    End Property


    <ComponentModel.Category("Location and Size")> _
    <ComponentModel.DisplayName("Width")> _
           <ComponentModel.Description("Width of zone.")> _
    Public Property Width() As Integer
        Get
            Return CInt(Me.GetProperty("Width"))
        End Get
        Set(ByVal Value As Integer)
            Me.SetProperty("Width", Value)
        End Set
    End Property

    <ComponentModel.Category("Location and Size")> _
     <ComponentModel.DisplayName("XLoc")> _
        <ComponentModel.Description("Left x coordinate of zone.")> _
    Public Property XLoc() As Integer
        Get
            Return CInt(Me.GetProperty("XLoc"))
        End Get
        Set(ByVal Value As Integer)
            Me.SetProperty("XLoc", Value)
        End Set
    End Property

    <ComponentModel.Category("Location and Size")> _
     <ComponentModel.DisplayName("YLoc")> _
           <ComponentModel.Description("Top y coordinate of zone.")> _
    Public Property YLoc() As Integer
        Get
            Return CInt(Me.GetProperty("YLoc"))
        End Get
        Set(ByVal Value As Integer)
            Me.SetProperty("YLoc", Value)
        End Set
    End Property

    ''' <summary>
    ''' Supplies the drop-down for PanelType: "&lt;not specified&gt;" first, then every name in
    ''' ZoneProperties.PanelTypes in order. Because GetStandardValuesExclusive returns True, the
    ''' grid accepts only those values and no free text.
    ''' </summary>
    Private Class PanelTypeList
        Inherits System.ComponentModel.StringConverter

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim fontFamilies As New List(Of String)
            fontFamilies.Add("<not specified>")
            fontFamilies.AddRange(ZoneProperties.PanelTypes)
            Return New System.ComponentModel.TypeConverter.StandardValuesCollection(fontFamilies)
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class
End Class
