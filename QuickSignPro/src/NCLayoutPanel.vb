Imports UMD.HCIL.Piccolo.Nodes
Imports UMD.HCIL.PiccoloX.Nodes
Imports EvlaLia
Imports UMD.HCIL.Piccolo
Imports System.Windows.Forms
Imports UMD.HCIL.Piccolo.Event
Imports System.Drawing

''' <summary>
''' Assignable zone drawn as a filled rectangle on the canvas; it becomes an LZAssignable whose
''' allowed types come from the optional type list.
''' </summary>
Public Class NCLayoutPanel
    Inherits NodeContainer

    Private mRect As PNode
    Private mLocalProperties As PropNCLayoutPanel
    Const RectPadding As Integer = 0


    Public Sub New(ByVal parentCanvas As PCanvas)
        MyBase.New(GetType(NCLayoutPanel), parentCanvas, "Assignable Zone")
        mProperties = New PropNCLayoutPanel(Me)
        mLocalProperties = mProperties
        ' New zones default to 50 by 50.
        mLocalProperties.Width = 50
        mLocalProperties.Height = 50
        mProperties.SetProperty("Panel Name", mName)
    End Sub

    Public Overrides Function CreateCanvasNode(ByVal LeftX As Integer, ByVal TopY As Integer, ByVal Width As Integer, ByVal Height As Integer) As UMD.HCIL.Piccolo.PNode

        Dim rect As PNode = PPath.CreateRectangle(LeftX, TopY, Width, Height)
        rect.Brush = New SolidBrush(mLocalProperties.BackgroundColor)
        rect.X = LeftX
        rect.Y = TopY
        rect.Width = Width
        rect.Height = Height
        AddHandler rect.TransformChanged, AddressOf DefaultTransformChangeHandler
        AddHandler rect.BoundsChanged, AddressOf DefaultBoundsChangedHandler
        AddHandler rect.MouseDown, AddressOf itemMouseDown
        'Set the tag so that in future we can grab the object from the node object.
        rect.Tag = Me
        mRect = rect
        MyBase.mPNode = mRect
        Return rect
    End Function

    Private Sub itemMouseDown(ByVal sender As Object, ByVal e As PInputEventArgs)
        ' A right-click does not call the transform handler.
        If e.Button <> MouseButtons.Right Then
            DefaultTransformChangeHandler()
        End If
    End Sub

    ''' <summary>
    ''' Display names not listed here are ignored.
    ''' </summary>
    Public Overrides Sub UpdateProperty(ByVal displayName As String, ByVal newval As Object)
        Select Case displayName
            Case "Background Color"
                ' newval is ignored here; the colour is read back from the properties, so they
                ' must already hold the new colour before this is called.
                mRect.Brush = New SolidBrush(mLocalProperties.BackgroundColor)
            Case "Name"
                mName = CStr(newval)
            Case "XLoc"
                ' X is stored minus the offset so that X + OffsetX equals the entered value, e.g.
                ' 120 entered with offset 20 gives X = 100.
                Me.Node.X = Convert.ToSingle(newval) - Me.Node.OffsetX
            Case "YLoc"
                Me.Node.Y = Convert.ToSingle(newval) - Me.Node.OffsetY
            Case "Width"
                Me.Node.Width = Convert.ToSingle(newval)
            Case "Height"
                Me.Node.Height = Convert.ToSingle(newval)
        End Select
    End Sub

    Public Overrides Function MakeSerializableNode() As SerializableNode
        Dim sn As New SerializableNode

        'Set the type so that in the future, when we deserialize we can know what type it is.
        sn.NCTypeString = GetType(NCLayoutPanel).AssemblyQualifiedName
        sn.PropNCTypeString = GetType(PropNCLayoutPanel).AssemblyQualifiedName
        sn.NCProperties = PropertyObject.GetPropertiesList()
        ' Adding the offset keeps moves that changed the offset rather than X and Y.
        sn.TopY = mRect.Y + mRect.OffsetY
        sn.LeftX = mRect.X + mRect.OffsetX
        sn.Height = mRect.Height
        sn.Width = mRect.Width
        Return sn
    End Function

    Public Overrides Function CreateLayoutZone() As LayoutZone
        Dim LZ As New LZAssignable

        LZ.Name = Name

        ' The layout zone coordinates are relative to the layout, not the screen.
        ' The panel coordinates are relative to the screen. To create an accurate 
        ' representation, we should draw out the coordinates relative to the layout.
        LZ.LeftX = Me.Node.X + Me.Node.OffsetX
        LZ.TopY = Me.Node.Y + Me.Node.OffsetY
        LZ.Width = Me.Node.Width
        LZ.Height = Me.Node.Height

        LZ.BackgroundColor = New LayoutColor(mLocalProperties.BackgroundColor)

        'Add in the available types.
        LZ.AllowedTypes.AddRange(mLocalProperties.OptionalTypeList.Value)

        'Set the default property.
        If mLocalProperties.PanelType.Length = 0 Then
            LZ.SelectedTypeIndex = -1
        Else
            ' IndexOf gives -1 when PanelType is not in the allowed list, so an unmatched type
            ' ends up the same as an empty one. This must follow the AddRange above.
            LZ.SelectedTypeIndex = LZ.AllowedTypes.IndexOf(mLocalProperties.PanelType)
        End If

        Return LZ
    End Function

End Class
