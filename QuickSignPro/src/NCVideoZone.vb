Imports UMD.HCIL.Piccolo.Nodes
Imports UMD.HCIL.PiccoloX.Nodes
Imports EvlaLia
Imports UMD.HCIL.Piccolo
Imports System.Windows.Forms
Imports UMD.HCIL.Piccolo.Event
Imports System.Drawing

''' <summary>
''' Video zone drawn as a filled rectangle with a media player icon; it becomes an LZAssignable that
''' accepts only Video.
''' </summary>
Public Class NCVideoZone
    Inherits NodeContainer

    Private mRect As PNode
    Private mLocalProperties As PropNCVideoZone
    Private mImage As PImage
    Const RectPadding As Integer = 0


    Public Sub New(ByVal parentCanvas As PCanvas)
        MyBase.New(GetType(NCVideoZone), parentCanvas, "Video Zone")
        mProperties = New PropNCVideoZone(Me)
        mLocalProperties = mProperties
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
        ' This handler is added after the bounds are set above, so RectChanged cannot run before
        ' mImage is assigned below.
        AddHandler rect.BoundsChanged, AddressOf RectChanged

        Dim I As New PImage(DialogLayoutDesigner.ToolboxImageList.Images("MediaPlayer.png"))
        ' Not pickable, so clicks on the icon go to the rectangle and start its move and mouse
        ' handlers.
        I.Pickable = False
        I.X = LeftX + 10
        I.Y = TopY + 10
        rect.AddChild(I)


        'Set the tag so that in future we can grab the object from the node object.
        rect.Tag = Me
        mRect = rect
        mImage = I
        MyBase.mPNode = mRect
        Return rect
    End Function

    Private Sub itemMouseDown(ByVal sender As Object, ByVal e As PInputEventArgs)
        If e.Button <> MouseButtons.Right Then
            DefaultTransformChangeHandler()
        End If
    End Sub

    Public Overrides Sub UpdateProperty(ByVal displayName As String, ByVal newval As Object)
        Select Case displayName
            Case "Background Color"
                ' newval is ignored; the properties must already hold the new colour before this
                ' runs.
                mRect.Brush = New SolidBrush(mLocalProperties.BackgroundColor)
            Case "Name"
                mName = CStr(newval)
            Case "XLoc"
                ' Stored minus the offset so X + OffsetX equals the entered value.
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
        sn.NCTypeString = GetType(NCVideoZone).AssemblyQualifiedName
        sn.PropNCTypeString = GetType(PropNCVideoZone).AssemblyQualifiedName
        sn.NCProperties = PropertyObject.GetPropertiesList()
        ' Adding the offset keeps moves that changed the offset rather than X and Y.
        sn.TopY = mRect.Y + mRect.OffsetY
        sn.LeftX = mRect.X + mRect.OffsetX
        sn.Height = mRect.Height
        sn.Width = mRect.Width
        Return sn
    End Function

    'Remember, the properties are relative to the screen.
    Private Sub RectChanged(ByVal sender As Object, ByVal e As PPropertyEventArgs)
        Dim rect As PNode = sender
        ' Keeps the icon 10 units inside the top-left corner after a resize or move, e.g. rect X =
        ' 40 gives icon X = 50.
        mImage.X = rect.X + 10
        mImage.Y = rect.Y + 10
    End Sub

    Public Overrides Function CreateLayoutZone() As LayoutZone
        ' Unlike the assignable panel, SelectedTypeIndex is left at its default and the only
        ' allowed type is Video.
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
        LZ.AllowedTypes.Add("Video")

        Return LZ
    End Function

End Class
