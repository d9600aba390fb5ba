' Exposes a layout canvas's background color, name, background image and image padding to a
' property grid. Color, name and image file name pass straight through. Padding is converted
' between the Windows Forms Padding type and LayoutPadding in both directions.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Design
Imports EvlaLia

Public Class PropertiesLayoutCanvas
    Private mLC As EvlaLia.LayoutCanvas
    Private mDefaultBGColor As Color
    Private mDefaultFGColor As Color

    Public Sub New(ByVal lc As EvlaLia.LayoutCanvas)
        mLC = lc
        ' Only the background color default is captured; ShouldSerializeBackgroundColor compares
        ' against it.
        mDefaultBGColor = lc.BackgroundColor.ToSystemColor

    End Sub
    <Description("Background color."), DisplayName("Background Color"), Category("Overall Layout Properties")> Public Property BackgroundColor() As Color
        Get
            Return mLC.BackgroundColor.ToSystemColor
        End Get
        Set(ByVal Value As Color)
            mLC.BackgroundColor.LColor = Value
        End Set
    End Property
    ''' <summary>
    ''' Browsable(False) hides the name from the grid, but code can still read and set it.
    ''' </summary>
    <Description("Name of panel."), DisplayName("Name"), Browsable(False)> Public Property PanelName() As String
        Get
            Return mLC.CanvasName
        End Get
        Set(ByVal Value As String)
            mLC.CanvasName = Value
        End Set
    End Property
    ''' <summary>
    ''' The grid edits this file name through SingleImageFileEditor.
    ''' </summary>
    <Description("Optional background image."), DisplayName("Background Image"), Category("Overall Layout Properties"), Editor(GetType(SingleImageFileEditor), GetType(UITypeEditor))> Public Property BackgroundImage() As String
        Get
            Return mLC.BackgroundImage.FileName
        End Get
        Set(ByVal Value As String)
            mLC.BackgroundImage.FileName = Value
        End Set
    End Property
    <Description("Padding (margins) around background image."), DisplayName("Background Image Padding"), Category("Overall Layout Properties"), TypeConverterAttribute(GetType(Padding))> Public Property BackgroundImagePadding() As Padding
        Get
            Return ZoneProperties.ConvertLayoutPadding(mLC.BackgroundImagePadding)
        End Get
        Set(ByVal Value As Padding)
            ' A new LayoutPadding is built from the sides in Top, Left, Bottom, Right order; keep
            ' this order in step with LayoutPadding's constructor when editing.
            mLC.BackgroundImagePadding = New EvlaLia.LayoutPadding(Value.Top, Value.Left, Value.Bottom, Value.Right)
        End Set
    End Property
    Public Function ShouldSerializeBackgroundColor() As Boolean
        Return (mLC.BackgroundColor.ToSystemColor <> mDefaultBGColor)
    End Function
    Public Function ShouldSerializeBackgroundImagePadding() As Boolean
        ' The grid treats the padding as changed only when its All value is non-zero.
        Return (mLC.BackgroundImagePadding.All <> 0)
    End Function
    
End Class
