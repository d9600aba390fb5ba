' Describes a video zone for a property grid: its name, background colour, a fixed panel type, and
' its size and position, all stored as text entries in the base class list. Unlike the layout
' panel it keeps no list of assignable types. Its type is seeded as "Video" and shown read-only.
Imports EvlaLia
Imports System.ComponentModel

Public Class PropNCVideoZone
    Inherits PropNCBase

    Public Sub New(ByVal nc As NodeContainer)
        MyBase.New(nc)
        Me.SetProperty("Background Color", ColorUtils.ColorToHex(Color.White))
        Me.SetProperty("Panel Name", "")
        ' "Video" matches the DefaultValue attribute. ReadOnly(True) on PanelType stops the grid
        ' from editing it, although code can still call the setter.
        Me.SetProperty("Panel Type", "Video")
        ' Integers are stored as their text, so 50 becomes "50", which the CInt calls in the size
        ' and location getters parse back.
        Me.SetProperty("Width", 50)
        Me.SetProperty("Height", 50)
        Me.SetProperty("XLoc", 0)
        Me.SetProperty("YLoc", 0)
    End Sub

    <Description("Name of panel."), DisplayName("Name")> _
    Public Property PanelName() As String
        Get
            Return Me.GetProperty("Panel Name")
        End Get
        Set(ByVal value As String)
            Me.SetProperty("Panel Name", value)
        End Set
    End Property

    <Category("Appearance"), Description("Background color."), DisplayName("Background Color")> _
    Public Property BackgroundColor() As System.Drawing.Color
        Get
            ' Colours round-trip through hex text, with ColorUtils.ColorToHex on write and
            ' HexToColor on read.
            Return ColorUtils.HexToColor(Me.GetProperty("Background Color"))
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.SetProperty("Background Color", ColorUtils.ColorToHex(value))
        End Set
    End Property

    <[ReadOnly](True), DefaultValue("Video"), DisplayName("Panel Type"), Category("Layout Attributes"), Description("Panel type name.")> _
    Public Property PanelType() As String
        Get
            Return Me.GetProperty("Panel Type")
        End Get
        Set(ByVal value As String)
            Me.SetProperty("Panel Type", value)
        End Set
    End Property

    <DisplayName("Height"), Category("Location and Size"), Description("Height of zone.")> _
    Public Property Height() As Integer
        Get
            Return CInt(Me.GetProperty("Height"))
        End Get
        Set(ByVal Value As Integer)
            Me.SetProperty("Height", Value)
        End Set
    End Property

    <Category("Location and Size"), Description("Width of zone."), DisplayName("Width")> _
    Public Property Width() As Integer
        Get
            Return CInt(Me.GetProperty("Width"))
        End Get
        Set(ByVal Value As Integer)
            Me.SetProperty("Width", Value)
        End Set
    End Property

    <Category("Location and Size"), DisplayName("XLoc"), Description("Left x coordinate of zone.")> _
    Public Property XLoc() As Integer
        Get
            Return CInt(Me.GetProperty("XLoc"))
        End Get
        Set(ByVal Value As Integer)
            Me.SetProperty("XLoc", Value)
        End Set
    End Property

    <Category("Location and Size"), DisplayName("YLoc"), Description("Top y coordinate of zone.")> _
    Public Property YLoc() As Integer
        Get
            Return CInt(Me.GetProperty("YLoc"))
        End Get
        Set(ByVal Value As Integer)
            Me.SetProperty("YLoc", Value)
        End Set
    End Property
End Class
