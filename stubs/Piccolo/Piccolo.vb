' Stand-in for the Piccolo.NET 2D graphics library (UMD.HCIL.Piccolo, UMD.HCIL.PiccoloX), written
' from QuickSignPro's layout designer: a canvas control that draws a layer of nodes (brush-filled
' rectangles, images) through its camera's view matrix, picks nodes under the mouse, raises node
' events, and has the pan, zoom and selection (click, shift-click, marquee, drag) handlers.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports UMD.HCIL.Piccolo
Imports UMD.HCIL.Piccolo.Event
Imports UMD.HCIL.Piccolo.Nodes
Imports UMD.HCIL.Piccolo.Util

Namespace UMD.HCIL.Piccolo.Util
    Public Class PMatrix
        Friend ReadOnly M As Matrix
        Friend Sub New(ByVal m As Matrix)
            Me.M = m
        End Sub
        Public Sub ScaleBy(ByVal sx As Single, ByVal sy As Single)
            M.Scale(sx, sy)
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the picked node, unlike Piccolo.NET's PPickPath, which records the whole path of
    ''' cameras and nodes from the canvas down to the picked node, with their transforms.
    ''' </summary>
    Public Class PPickPath
        Friend ReadOnly PickedNode As PNode
        Friend Sub New(ByVal n As PNode)
            PickedNode = n
        End Sub
    End Class
End Namespace

Namespace UMD.HCIL.Piccolo.Event
    Public Class PPropertyEventArgs
        Inherits EventArgs
    End Class
    Public Delegate Sub PPropertyEventHandler(ByVal sender As Object, ByVal e As PPropertyEventArgs)

    Public Class PInputEventArgs
        Inherits EventArgs
        Public ReadOnly Property Button As MouseButtons
        Friend ReadOnly Position As PointF   ' in view (layer) coordinates
        Friend ReadOnly Delta As SizeF       ' move since the last mouse event, in view coordinates
        Friend ReadOnly PickedNode As PNode
        Friend ReadOnly Modifiers As Keys
        Friend Sub New(ByVal button As MouseButtons, ByVal position As PointF, ByVal delta As SizeF, ByVal picked As PNode, ByVal modifiers As Keys)
            Me.Button = button : Me.Position = position : Me.Delta = delta : PickedNode = picked : Me.Modifiers = modifiers
        End Sub
    End Class
    Public Delegate Sub PInputEventHandler(ByVal sender As Object, ByVal e As PInputEventArgs)

    ''' <summary>Canvas input listener; the canvas (sender) calls it for each mouse event.</summary>
    Public Class PBasicInputEventHandler
        Public Overridable Sub OnMouseDown(ByVal sender As Object, ByVal e As PInputEventArgs)
        End Sub
        Public Overridable Sub OnMouseDrag(ByVal sender As Object, ByVal e As PInputEventArgs)
        End Sub
        Public Overridable Sub OnMouseUp(ByVal sender As Object, ByVal e As PInputEventArgs)
        End Sub
        Friend Overridable Sub Paint(ByVal g As Graphics)
        End Sub
    End Class

    ''' <summary>Left drag moves the view.</summary>
    Public Class PPanEventHandler
        Inherits PBasicInputEventHandler
        Public Overrides Sub OnMouseDrag(ByVal sender As Object, ByVal e As PInputEventArgs)
            If e.Button <> MouseButtons.Left Then Return
            Dim cam As PCamera = CType(sender, PCanvas).Camera
            Dim m As PMatrix = cam.ViewMatrix
            m.M.Translate(e.Delta.Width, e.Delta.Height)
            cam.ViewMatrix = m
        End Sub
    End Class

    ''' <summary>Right drag zooms about the pressed point: rightwards in, leftwards out.</summary>
    Public Class PZoomEventHandler
        Inherits PBasicInputEventHandler
        Private mAnchor As PointF
        Public Overrides Sub OnMouseDown(ByVal sender As Object, ByVal e As PInputEventArgs)
            mAnchor = e.Position
        End Sub
        Public Overrides Sub OnMouseDrag(ByVal sender As Object, ByVal e As PInputEventArgs)
            If e.Button <> MouseButtons.Right Then Return
            Dim cam As PCamera = CType(sender, PCanvas).Camera
            Dim m As PMatrix = cam.ViewMatrix
            Dim s As Single = CSng(Math.Exp(e.Delta.Width * m.M.Elements(0) / 100))
            m.M.Translate(mAnchor.X, mAnchor.Y) : m.M.Scale(s, s) : m.M.Translate(-mAnchor.X, -mAnchor.Y)
            cam.ViewMatrix = m
        End Sub
    End Class
End Namespace

Namespace UMD.HCIL.Piccolo
    Public Class PNode
        Private mX, mY, mWidth, mHeight, mOffsetX, mOffsetY As Single
        Private mBrush As Brush
        Private ReadOnly mChildren As New List(Of PNode)
        Friend Parent As PNode
        Public Property Pickable As Boolean = True
        Public Property Tag As Object
        Public Event TransformChanged As PPropertyEventHandler
        Public Event BoundsChanged As PPropertyEventHandler
        Public Event MouseDown As PInputEventHandler

        Public Property X As Single
            Get
                Return mX
            End Get
            Set(ByVal value As Single)
                Change(mX, value, False)
            End Set
        End Property
        Public Property Y As Single
            Get
                Return mY
            End Get
            Set(ByVal value As Single)
                Change(mY, value, False)
            End Set
        End Property
        Public Property Width As Single
            Get
                Return mWidth
            End Get
            Set(ByVal value As Single)
                Change(mWidth, value, False)
            End Set
        End Property
        Public Property Height As Single
            Get
                Return mHeight
            End Get
            Set(ByVal value As Single)
                Change(mHeight, value, False)
            End Set
        End Property
        Public Property OffsetX As Single
            Get
                Return mOffsetX
            End Get
            Set(ByVal value As Single)
                Change(mOffsetX, value, True)
            End Set
        End Property
        Public Property OffsetY As Single
            Get
                Return mOffsetY
            End Get
            Set(ByVal value As Single)
                Change(mOffsetY, value, True)
            End Set
        End Property
        Public Property Brush As Brush
            Get
                Return mBrush
            End Get
            Set(ByVal value As Brush)
                mBrush = value
                Repaint(GlobalFullBounds())
            End Set
        End Property

        Private Sub Change(ByRef field As Single, ByVal value As Single, ByVal transform As Boolean)
            If field = value Then Return
            Dim before As RectangleF = GlobalFullBounds()
            field = value
            Repaint(before) : Repaint(GlobalFullBounds())
            If transform Then RaiseEvent TransformChanged(Me, New PPropertyEventArgs()) Else RaiseEvent BoundsChanged(Me, New PPropertyEventArgs())
        End Sub

        ''' <summary>X, Y, Width, Height in the node's own coordinates (without its offset).</summary>
        Public ReadOnly Property Bounds As RectangleF
            Get
                Return New RectangleF(mX, mY, mWidth, mHeight)
            End Get
        End Property
        ''' <summary>Bounds moved by the offsets of this node and all its ancestors.</summary>
        Public ReadOnly Property GlobalBounds As RectangleF
            Get
                Dim r As RectangleF = Bounds
                r.Offset(OffsetSum(Me))
                Return r
            End Get
        End Property
        ''' <summary>Union of this node's and its descendants' bounds, in the parent's coordinates.</summary>
        Public ReadOnly Property FullBounds As RectangleF
            Get
                Dim r As RectangleF = Bounds
                For Each c As PNode In mChildren
                    r = RectangleF.Union(r, c.FullBounds)
                Next
                r.Offset(mOffsetX, mOffsetY)
                Return r
            End Get
        End Property
        Private Function GlobalFullBounds() As RectangleF
            Dim r As RectangleF = FullBounds
            r.Offset(OffsetSum(Parent))
            Return r
        End Function
        Private Shared Function OffsetSum(ByVal n As PNode) As PointF
            Dim p As New PointF(0, 0)
            While n IsNot Nothing
                p.X += n.mOffsetX : p.Y += n.mOffsetY : n = n.Parent
            End While
            Return p
        End Function

        Public ReadOnly Property ChildrenReference As List(Of PNode)
            Get
                Return mChildren
            End Get
        End Property
        Public Sub AddChild(ByVal child As PNode)
            If child.Parent IsNot Nothing Then child.Parent.RemoveChild(child)
            mChildren.Add(child)
            child.Parent = Me
            child.Repaint(child.GlobalFullBounds())
        End Sub
        Public Sub RemoveChild(ByVal child As PNode)
            Dim r As RectangleF = child.GlobalFullBounds()
            If mChildren.Remove(child) Then child.Parent = Nothing : Repaint(r)
        End Sub
        Public Sub RemoveAllChildren()
            For Each c As PNode In mChildren.ToArray()
                RemoveChild(c)
            Next
        End Sub
        ''' <summary>Puts the node last among its siblings, so it is drawn above them and picked first.</summary>
        Public Sub MoveToFront()
            If Parent Is Nothing Then Return
            Parent.mChildren.Remove(Me) : Parent.mChildren.Add(Me)
            Repaint(GlobalFullBounds())
        End Sub

        Friend Sub Repaint(ByVal r As RectangleF)
            Dim n As PNode = Me
            While n.Parent IsNot Nothing
                n = n.Parent
            End While
            If TypeOf n Is PLayer AndAlso CType(n, PLayer).Canvas IsNot Nothing Then CType(n, PLayer).Canvas.Repaint(r)
        End Sub

        Friend Sub FullPaint(ByVal g As Graphics)
            Dim state As GraphicsState = g.Save()
            g.TranslateTransform(mOffsetX, mOffsetY)
            Paint(g)
            For Each c As PNode In mChildren
                c.FullPaint(g)
            Next
            g.Restore(state)
        End Sub
        Friend Overridable Sub Paint(ByVal g As Graphics)
            If mBrush IsNot Nothing Then g.FillRectangle(mBrush, Bounds)
        End Sub

        ''' <summary>Topmost pickable node at p (in the parent's coordinates), or Nothing.</summary>
        Friend Function Pick(ByVal p As PointF) As PNode
            p = New PointF(p.X - mOffsetX, p.Y - mOffsetY)
            For i As Integer = mChildren.Count - 1 To 0 Step -1
                Dim hit As PNode = mChildren(i).Pick(p)
                If hit IsNot Nothing Then Return hit
            Next
            If Pickable AndAlso Bounds.Contains(p) Then Return Me
            Return Nothing
        End Function
        Friend Sub OnMouseDown(ByVal e As PInputEventArgs)
            RaiseEvent MouseDown(Me, e)
        End Sub
    End Class

    Public Class PLayer
        Inherits PNode
        Friend Canvas As PCanvas
    End Class

    Public Class PCamera
        Inherits PNode
        Friend View As New Matrix()
        Friend Canvas As PCanvas
        ''' <summary>Maps view (layer) coordinates to canvas pixels. Get returns a copy; set it back to apply.</summary>
        Public Property ViewMatrix As PMatrix
            Get
                Return New PMatrix(View.Clone())
            End Get
            Set(ByVal value As PMatrix)
                View = value.M.Clone()
                If Canvas IsNot Nothing Then Canvas.Invalidate()
            End Set
        End Property
        Public Function LocalToView(ByVal p As PointF) As PointF
            Dim m As Matrix = View.Clone()
            m.Invert()
            Dim pts As PointF() = {p}
            m.TransformPoints(pts)
            Return pts(0)
        End Function
        Public Function ViewToLocal(ByVal s As SizeF) As SizeF
            Dim v As PointF() = {New PointF(s.Width, s.Height)}
            View.TransformVectors(v)
            Return New SizeF(v(0))
        End Function
        Public Function ToPickPath() As PPickPath
            Return New PPickPath(Me)
        End Function
    End Class

    Public Class PInputManager
        ''' <summary>
        ''' A plain property in this stub, so setting it notifies no one, unlike Piccolo.NET, where
        ''' a change of keyboard focus sends focus-lost and focus-gained events to the listeners
        ''' involved.
        ''' </summary>
        Public Property KeyboardFocus As PPickPath
    End Class

    Public Class PRoot
        Public ReadOnly Property DefaultInputManager As New PInputManager()
    End Class

    ''' <summary>Control that shows Layer through Camera and sends mouse input to nodes and listeners.</summary>
    Public Class PCanvas
        Inherits Control
        Public ReadOnly Property Root As New PRoot()
        Public ReadOnly Property Layer As New PLayer()
        Public ReadOnly Property Camera As New PCamera()
        Public ReadOnly Property PanEventHandler As New PPanEventHandler()
        Public ReadOnly Property ZoomEventHandler As New PZoomEventHandler()
        ''' <summary>Text is drawn grid-fitted when True, antialiased when False.</summary>
        Public Property GridFitText As Boolean
        ''' <summary>When True a node change repaints only its area, else the whole canvas.</summary>
        Public Property RegionManagement As Boolean = True
        Private ReadOnly mListeners As New List(Of PBasicInputEventHandler)
        Private mLast As Point
        Private mPicked As PNode

        Public Sub New()
            Layer.Canvas = Me : Camera.Canvas = Me
            AddInputEventListener(PanEventHandler) : AddInputEventListener(ZoomEventHandler)
        End Sub
        Public Sub AddInputEventListener(ByVal listener As PBasicInputEventHandler)
            mListeners.Add(listener)
        End Sub
        Public Sub RemoveInputEventListener(ByVal listener As PBasicInputEventHandler)
            mListeners.Remove(listener)
        End Sub

        Friend Sub Repaint(ByVal r As RectangleF)
            If Not RegionManagement Then Invalidate() : Return
            Dim pts As PointF() = {r.Location, New PointF(r.Right, r.Bottom)}
            Camera.View.TransformPoints(pts)
            Dim px As Rectangle = Rectangle.FromLTRB(CInt(Math.Floor(Math.Min(pts(0).X, pts(1).X))), CInt(Math.Floor(Math.Min(pts(0).Y, pts(1).Y))),
                                                     CInt(Math.Ceiling(Math.Max(pts(0).X, pts(1).X))), CInt(Math.Ceiling(Math.Max(pts(0).Y, pts(1).Y))))
            px.Inflate(3, 3)
            Invalidate(px)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.TextRenderingHint = If(GridFitText, TextRenderingHint.AntiAliasGridFit, TextRenderingHint.AntiAlias)
            g.Transform = Camera.View
            Layer.FullPaint(g)
            For Each l As PBasicInputEventHandler In mListeners
                l.Paint(g)
            Next
        End Sub

        Private Function Args(ByVal e As MouseEventArgs) As PInputEventArgs
            Dim p As PointF = Camera.LocalToView(e.Location), last As PointF = Camera.LocalToView(mLast)
            mLast = e.Location
            Return New PInputEventArgs(e.Button, p, New SizeF(p.X - last.X, p.Y - last.Y), mPicked, ModifierKeys)
        End Function
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            mLast = e.Location
            mPicked = Layer.Pick(Camera.LocalToView(e.Location))
            Dim a As PInputEventArgs = Args(e)
            Dim n As PNode = mPicked
            While n IsNot Nothing AndAlso n IsNot Layer
                n.OnMouseDown(a) : n = n.Parent
            End While
            For Each l As PBasicInputEventHandler In mListeners.ToArray()
                l.OnMouseDown(Me, a)
            Next
        End Sub
        ''' <summary>
        ''' Only moves with a button held reach the listeners here, and no key or wheel input is
        ''' dispatched at all, whereas Piccolo.NET also passes plain mouse moves, key presses and
        ''' wheel turns to its input listeners.
        ''' </summary>
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If e.Button = MouseButtons.None Then Return
            Dim a As PInputEventArgs = Args(e)
            For Each l As PBasicInputEventHandler In mListeners.ToArray()
                l.OnMouseDrag(Me, a)
            Next
        End Sub
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim a As PInputEventArgs = Args(e)
            For Each l As PBasicInputEventHandler In mListeners.ToArray()
                l.OnMouseUp(Me, a)
            Next
            mPicked = Nothing
        End Sub
    End Class
End Namespace

Namespace UMD.HCIL.Piccolo.Nodes
    Public Class PPath
        Inherits PNode
        Public Shared Function CreateRectangle(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single) As PPath
            Dim p As New PPath()
            p.X = x : p.Y = y : p.Width = width : p.Height = height
            Return p
        End Function
        ''' <summary>
        ''' Strokes only the node's bounds rectangle with a thin black pen, unlike Piccolo.NET's
        ''' PPath, which fills and strokes whatever GraphicsPath it holds with its own brush and
        ''' pen.
        ''' </summary>
        Friend Overrides Sub Paint(ByVal g As Graphics)
            MyBase.Paint(g)
            Using pen As New Pen(Color.Black, 0)
                g.DrawRectangle(pen, X, Y, Width, Height)
            End Using
        End Sub
    End Class

    Public Class PImage
        Inherits PNode
        Private ReadOnly mImage As Image
        Public Sub New(ByVal image As Image)
            mImage = image
            If image IsNot Nothing Then Width = image.Width : Height = image.Height
        End Sub
        Friend Overrides Sub Paint(ByVal g As Graphics)
            MyBase.Paint(g)
            If mImage IsNot Nothing Then g.DrawImage(mImage, Bounds)
        End Sub
    End Class
End Namespace

Namespace UMD.HCIL.PiccoloX.Components
    ''' <summary>PCanvas that paints into a back buffer, so redraws do not flicker.</summary>
    Public Class PCacheCanvas
        Inherits UMD.HCIL.Piccolo.PCanvas
        Public Sub New()
            DoubleBuffered = True
        End Sub
    End Class
End Namespace

Namespace UMD.HCIL.PiccoloX.Events
    ''' <summary>
    ''' Selects children of selectableParent: a click selects the node under it (shift toggles), a drag
    ''' on empty space draws a marquee (a node under marqueeParent) and selects what it touches, and a
    ''' drag on a selected node moves the whole selection by changing the nodes' offsets.
    ''' </summary>
    Public Class PSelectionEventHandler
        Inherits PBasicInputEventHandler
        Private ReadOnly mMarqueeParent, mSelectableParent As PNode
        Private ReadOnly mSelection As New List(Of PNode)
        Private mMarquee As PPath
        Private mStart As PointF
        Private mDragging As Boolean

        Public Sub New(ByVal marqueeParent As PNode, ByVal selectableParent As PNode)
            mMarqueeParent = marqueeParent : mSelectableParent = selectableParent
        End Sub
        ''' <summary>The selected nodes still under the selectable parent.</summary>
        Public ReadOnly Property SelectionReference As List(Of PNode)
            Get
                mSelection.RemoveAll(Function(n) n.Parent IsNot mSelectableParent)
                Return mSelection
            End Get
        End Property

        Public Overrides Sub OnMouseDown(ByVal sender As Object, ByVal e As PInputEventArgs)
            If e.Button <> MouseButtons.Left Then Return
            Dim n As PNode = e.PickedNode
            While n IsNot Nothing AndAlso n.Parent IsNot mSelectableParent
                n = n.Parent
            End While
            Dim shift As Boolean = (e.Modifiers And Keys.Shift) = Keys.Shift
            mDragging = n IsNot Nothing
            If n Is Nothing Then
                If Not shift Then mSelection.Clear()
                mStart = e.Position
                mMarquee = PPath.CreateRectangle(mStart.X, mStart.Y, 0, 0)
                mMarquee.Pickable = False
                mMarqueeParent.AddChild(mMarquee)
            ElseIf shift AndAlso mSelection.Contains(n) Then
                mSelection.Remove(n)
                mDragging = False
            ElseIf Not mSelection.Contains(n) Then
                If Not shift Then mSelection.Clear()
                mSelection.Add(n)
            End If
            CType(sender, Control).Invalidate()
        End Sub

        Public Overrides Sub OnMouseDrag(ByVal sender As Object, ByVal e As PInputEventArgs)
            If mMarquee IsNot Nothing Then
                mMarquee.X = Math.Min(mStart.X, e.Position.X) : mMarquee.Y = Math.Min(mStart.Y, e.Position.Y)
                mMarquee.Width = Math.Abs(e.Position.X - mStart.X) : mMarquee.Height = Math.Abs(e.Position.Y - mStart.Y)
            ElseIf mDragging Then
                For Each n As PNode In SelectionReference
                    n.OffsetX += e.Delta.Width : n.OffsetY += e.Delta.Height
                Next
            End If
        End Sub

        Public Overrides Sub OnMouseUp(ByVal sender As Object, ByVal e As PInputEventArgs)
            mDragging = False
            If mMarquee Is Nothing Then Return
            Dim r As RectangleF = mMarquee.Bounds
            mMarqueeParent.RemoveChild(mMarquee)
            mMarquee = Nothing
            For Each c As PNode In mSelectableParent.ChildrenReference
                If c.Pickable AndAlso c.FullBounds.IntersectsWith(r) AndAlso Not mSelection.Contains(c) Then mSelection.Add(c)
            Next
            CType(sender, Control).Invalidate()
        End Sub

        ''' <summary>
        ''' Selected nodes only get a red dashed outline drawn over the canvas by the listener,
        ''' unlike Piccolo.NET, which adds bounds handles to each selected node that can be dragged
        ''' to resize it.
        ''' </summary>
        Friend Overrides Sub Paint(ByVal g As Graphics)
            Using pen As New Pen(Color.Red, 0)
                pen.DashStyle = DashStyle.Dash
                For Each n As PNode In SelectionReference
                    Dim r As RectangleF = n.GlobalBounds
                    g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height)
                Next
                If mMarquee IsNot Nothing Then g.DrawRectangle(pen, mMarquee.X, mMarquee.Y, mMarquee.Width, mMarquee.Height)
            End Using
        End Sub
    End Class
End Namespace
