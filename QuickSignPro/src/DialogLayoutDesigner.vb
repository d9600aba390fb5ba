' Implements a form for designing screen layouts made of rectangular zones on a Piccolo canvas
' whose logical space is fixed at VIEW_WIDTH x VIEW_HEIGHT and scaled onto the control. Zones are
' created by dragging toolbox labels onto the canvas. Each canvas node carries its NodeContainer
' in Tag, and nearly every handler finds zones by walking the layer's children or the selection
' handler's selection and casting that Tag. Menu handlers align, stretch, expand, centre and lock
' zones by zeroing a node's offset and writing its X, Y, Width or Height. Layouts are turned into
' LayoutCanvas objects, both for saving to XML and for change checks that compare a fresh
' serialization with mLastSavedLC. Opening a layout rebuilds the canvas from a LayoutCanvas.
Imports UMD.HCIL.Piccolo
Imports UMD.HCIL.Piccolo.Nodes
Imports UMD.HCIL.Piccolo.Util
Imports UMD.HCIL.Piccolo.Event
Imports UMD.HCIL.PiccoloX
Imports UMD.HCIL.PiccoloX.Events
Imports UMD.HCIL.PiccoloX.Nodes
Imports UMD.HCIL.PiccoloX.Components
Imports System.Runtime.InteropServices
Imports System.IO
Imports CodeProject.Dialog
Imports EvlaLia


''' <summary>
''' The form keeps four pieces of state. mFirstLoad guards one-time canvas setup. mTemplateOptions
''' is shown in PropertyGrid2. mSelectionEventHandler is the selection handler whose selection the
''' menu commands read. mLastSavedLC is the serialized layout at the last save or open, empty for a
''' new layout, and OkToExit and OkToContinue compare against it.
''' </summary>
Public Class DialogLayoutDesigner
    'flags
    Private mFirstLoad As Boolean = True
    'template stuff
    Private mTemplateOptions As TemplateOptions
    'event handlers
    Private mSelectionEventHandler As PSelectionEventHandler
    'layout stuff
    Private mLastSavedLC As String = ""


    ''' <summary>
    ''' Logical layout size in layout units. Load scales the camera so this area fills the control,
    ''' and the edge, expand, centre and save code treat these values as the canvas bounds.
    ''' </summary>
    Private Const VIEW_WIDTH As Integer = 1024
    Private Const VIEW_HEIGHT As Integer = 768
    ''' <summary>
    ''' Starting size of a dropped zone that is not a video zone.
    ''' </summary>
    Private Const NEW_ASSIGNABLE_ZONE_WIDTH As Integer = 200
    Private Const NEW_ASSIGNABLE_ZONE_HEIGHT As Integer = 200
    ''' <summary>
    ''' Starting size of a dropped video zone.
    ''' </summary>
    Private Const NEW_VIDEO_ZONE_WIDTH As Integer = 533
    Private Const NEW_VIDEO_ZONE_HEIGHT As Integer = 400

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Returns the current options object. NewLayout and OpenLayoutCanvas replace this object, so a
    ''' reference held across those calls points to stale options.
    ''' </summary>
    Public ReadOnly Property TemplateOptions() As TemplateOptions
        Get
            Return mTemplateOptions
        End Get
    End Property


    'exit without saving
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The dialog closes with Cancel only when OkToExit allows it. OkToExit asks the user only
        ' if the canvas differs from the last saved or opened layout.
        If (OkToExit()) Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every Load. The canvas setup inside the mFirstLoad guard happens once, so listeners,
    ''' toolbox labels and the view scale are not added twice when the form is shown again.
    ''' NewLayout runs every time.
    ''' </summary>
    Private Sub DialogLayoutDesigner_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'tool box stuff - needs to happen once before the first call to NewTemplate

        If (mFirstLoad) Then
            mFirstLoad = False
            'disable pan and zoom
            Me.PCacheCanvas1.RemoveInputEventListener(Me.PCacheCanvas1.PanEventHandler)
            Me.PCacheCanvas1.RemoveInputEventListener(Me.PCacheCanvas1.ZoomEventHandler)

            ' The selection handler works on the layer's children. Its SelectionReference is what
            ' all alignment, stretch, expand and centre commands read.
            mSelectionEventHandler = New PSelectionEventHandler(PCacheCanvas1.Layer, PCacheCanvas1.Layer)
            Me.PCacheCanvas1.AddInputEventListener(mSelectionEventHandler)
            'set the keyboard focus to PCacheCanvas1 rather than the default Camera
            Me.PCacheCanvas1.Root.DefaultInputManager.KeyboardFocus = Me.PCacheCanvas1.Camera.ToPickPath()
            'scale the view
            Dim m As PMatrix = Me.PCacheCanvas1.Camera.ViewMatrix
            ' Scales the view so the layout area fills the control. For a 512 x 384 control the
            ' factors are 512/1024 = 0.5 and 384/768 = 0.5, so node coordinates stay in layout
            ' units whatever the control's pixel size.
            m.ScaleBy(Convert.ToSingle(Me.PCacheCanvas1.Width) / Convert.ToSingle(VIEW_WIDTH), Convert.ToSingle(Me.PCacheCanvas1.Height) / Convert.ToSingle(VIEW_HEIGHT))
            Me.PCacheCanvas1.Camera.ViewMatrix = m
            Me.lblCanvasSize.Text = String.Format("Player Browser {0} x {1} (W x H)", VIEW_WIDTH, VIEW_HEIGHT)
            'for the toolbox
            ToolboxInitialize()
        End If


        ' Every load starts from an empty, unnamed layout, even when the form instance is reused.
        NewLayout()
    End Sub

    ''' <summary>
    ''' ToolboxInitialize attaches this to each toolbox label. It highlights the label and starts a
    ''' Copy drag that carries the Label object itself, which PCacheCanvas1_DragDrop reads back by
    ''' type.
    ''' </summary>
    Private Sub Label1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim lblSender As Label = CType(sender, Label)
        ToolboxSelectItem(lblSender)
        Me.DoDragDrop(lblSender, DragDropEffects.Copy)
    End Sub

    Private Sub PCacheCanvas1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PCacheCanvas1.DragEnter
        ' Only label drags and file drops get the Copy effect. Anything else keeps the default
        ' effect, so the canvas refuses the drop.
        If e.Data.GetDataPresent(GetType(Label)) OrElse e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' The drag arguments carry screen coordinates, so they are converted to canvas client
    ''' coordinates before a node is placed.
    ''' </summary>
    Private Sub PCacheCanvas1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PCacheCanvas1.DragDrop
        Dim WindowsMousePoint As New Point(e.X, e.Y)
        Dim ClientPoint As Point
        ClientPoint = Me.PCacheCanvas1.PointToClient(WindowsMousePoint)

        'get the startup location of the new zone
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Each dropped file path is passed to Utils.IsSupportedImage. This branch adds nothing
            ' to the canvas.
            Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
            Dim filestring As String
            For Each filestring In files
                Utils.IsSupportedImage(filestring)

            Next
        ElseIf e.Data.GetDataPresent(GetType(Label)) Then
            Dim selectedLabel As Label = e.Data.GetData(GetType(Label))
            ' The label's Tag holds the ToolboxItem set up by CreateToolBoxLabel, and that item
            ' builds a NodeContainer of the matching zone type.
            Dim tBI As ToolboxItem = selectedLabel.Tag
            Dim newNc As NodeContainer = tBI.CreateNodeContainer(Me.PCacheCanvas1)

            ' Moves and resizes of the new zone are routed to NodeSizeorLocationChange, which
            ' writes the rounded values into the zone's property object.
            newNc.SizeorLocationChangeHandler = AddressOf Me.NodeSizeorLocationChange 'add events for node movement and resize

            Dim ncNode As PNode
            'check to see if only one video zone
            Dim typ As Type = newNc.GetType
            Dim startingWidth As Integer = NEW_ASSIGNABLE_ZONE_WIDTH
            Dim startingHeight As Integer = NEW_ASSIGNABLE_ZONE_HEIGHT

            ' Video zones get their own starting size. Every other type keeps the assignable-zone
            ' size.
            If typ Is GetType(NCVideoZone) Then
                startingWidth = NEW_VIDEO_ZONE_WIDTH
                startingHeight = NEW_VIDEO_ZONE_HEIGHT
            End If

            ' The node is created at the drop point with the chosen size. Its position and size
            ' are then snapped to whole numbers taken from GlobalBounds, so an X of 123.6 becomes
            ' 124.
            ncNode = newNc.CreateCanvasNode(ClientPoint.X, ClientPoint.Y, startingWidth, startingHeight)

            'round start pos
            ncNode.X = Math.Round(ncNode.GlobalBounds.X, 0)
            ncNode.Y = Math.Round(ncNode.GlobalBounds.Y, 0)

            'round the widths and heights
            ncNode.Width = Math.Round(ncNode.GlobalBounds.Width, 0)
            ncNode.Height = Math.Round(ncNode.GlobalBounds.Height, 0)

            'the node container is saved with the node
            If Not IsNothing(ncNode.Tag) Then
                Dim nc As NodeContainer = ncNode.Tag
                If Not LimitExceeded(nc.GetType) Then
                    PCacheCanvas1.Layer.AddChild(ncNode)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Highlights the chosen label and resets every other control in the toolbox panel. Each
    ''' control is cast to Label, so the panel must hold only labels, as ToolboxInitialize fills it.
    ''' </summary>
    Private Sub ToolboxSelectItem(ByVal lbl As Label)
        'highlight
        Dim ctrlSelected As Control = lbl
        For Each ctrlLoop As Control In FlowLayoutPanel1.Controls
            If Object.ReferenceEquals(ctrlLoop, ctrlSelected) Then
                lbl.BackColor = Color.AntiqueWhite
                lbl.BorderStyle = BorderStyle.Fixed3D
                lbl.Refresh()
            Else
                Dim lblOther As Label = ctrlLoop
                lblOther.BackColor = SystemColors.Control
                lblOther.BorderStyle = BorderStyle.None
                lblOther.Refresh()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills the toolbox with one label per zone type and hooks their MouseDown. Each call adds
    ''' more labels and handlers, which is why Load runs it only under the mFirstLoad guard.
    ''' </summary>
    Private Sub ToolboxInitialize()
        ' Put items to tool box
        Dim tBI As ToolboxItem = New TBI_VideoZone()
        FlowLayoutPanel1.Controls.Add(tBI.CreateToolBoxLabel())

        tBI = New TBI_LayoutPanel()
        FlowLayoutPanel1.Controls.Add(tBI.CreateToolBoxLabel())

        ' Attach mouse event to all labels
        Dim lbl As Control
        ' Handlers are attached after both labels are added, so one loop covers every toolbox
        ' entry.
        For Each lbl In Me.FlowLayoutPanel1.Controls
            AddHandler lbl.MouseDown, AddressOf Label1_MouseDown
        Next
    End Sub

    ''' <summary>
    ''' Clicking the canvas gives it focus so keyboard input reaches the canvas.
    ''' </summary>
    Private Sub PCacheCanvas1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PCacheCanvas1.Click
        Me.PCacheCanvas1.Focus()
    End Sub

    ''' <summary>
    ''' Shows a zone's property object in PropertyGrid1 under a heading with the zone's name.
    ''' PropertyGrid1_PropertyValueChanged later casts this object to PropNCBase.
    ''' </summary>
    Public Sub UpdateComponentPropertyGrid(ByVal componentName As String, ByVal propertyObject As Object)
        Me.Label1.Text = "Zone Properties: " & componentName
        Me.PropertyGrid1.SelectedObject = propertyObject
    End Sub

    Private Sub PropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged
        ' Grid edits are pushed back through the owning NodeContainer by the property's display
        ' name, so the zone on the canvas follows the grid. The cast throws if the grid holds an
        ' object that is not a PropNCBase.
        Dim propNCBase As PropNCBase = CType(Me.PropertyGrid1.SelectedObject, PropNCBase)
        propNCBase.ParentNodeContainer.UpdateProperty(e.ChangedItem.PropertyDescriptor.DisplayName, e.ChangedItem.Value)
    End Sub


    ''' <summary>
    ''' Creates fresh options, shows them in PropertyGrid2 and names them with GenerateLayoutName.
    ''' NewLayout runs this before it reads the background color.
    ''' </summary>
    Private Sub InitializeTemplateOptions()
        mTemplateOptions = New TemplateOptions()
        Me.PropertyGrid2.SelectedObject = mTemplateOptions
        mTemplateOptions.Name = GenerateLayoutName()
    End Sub

    ''' <summary>
    ''' Options are matched by their display name. Only the background color and background image
    ''' change the canvas directly; other options change only the TemplateOptions object.
    ''' </summary>
    Private Sub PropertyGrid2_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid2.PropertyValueChanged
        Dim propName As String = e.ChangedItem.PropertyDescriptor.DisplayName

        If propName = "Background Color" Then
            Dim col As Color = e.ChangedItem.Value
            ' Transparent cannot be used as the canvas back color, so it is refused with a message
            ' and the canvas keeps its current color.
            If col <> Color.Transparent Then
                Me.PCacheCanvas1.BackColor = e.ChangedItem.Value
            Else
                MsgBox.Show("Transparent not suported.")
            End If
        ElseIf propName = "Background Image" Then
            Dim imgname As String = e.ChangedItem.Value
            ' An empty image name clears the canvas background. Otherwise the file is loaded,
            ' ImageScaler resizes it to the canvas size, and the source bitmap is disposed so the
            ' file handle is released.
            If imgname = "" Then
                Me.PCacheCanvas1.BackgroundImage = Nothing
            Else
                Try
                    Dim bm1 As Bitmap = New Bitmap(imgname)
                    Dim bmNew As Bitmap = ImageScaler.ResizeImage(PCacheCanvas1.Width, PCacheCanvas1.Height, bm1)
                    bm1.Dispose()
                    Me.PCacheCanvas1.BackgroundImage = bmNew
                Catch ex As Exception
                    MsgBox.Show("Failed to load image.")
                End Try
            End If
        End If


    End Sub


    ''' <summary>
    ''' Saves under the current template name without the Save As dialog. SaveLayout shows its own
    ''' message for most failures, and this handler adds a general error naming the layout.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' an option to just save without exiting
        ' only valid if dialog box is not up
        If (Not SaveLayout(Me.TemplateOptions.Name)) Then
            MsgBox.Show(Me, "Error saving " + Me.TemplateOptions.Name, "")
        End If
    End Sub

    ''' <summary>
    ''' OkToContinue decides whether the current layout may be replaced. The list dialog returns the
    ''' chosen layout through lc by reference, and nothing happens unless it returns OK with a
    ''' layout.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        If OkToContinue() Then
            Dim lc As LayoutCanvas = Nothing
            ' The layouts folder is myLayouts under the parent of Application.UserAppDataPath, the
            ' same folder SaveLayout writes to.
            Dim dr As DialogResult = DialogLayoutList.ShowLayoutList(IO.Path.GetDirectoryName(Application.UserAppDataPath) & "/myLayouts", lc)
            If dr = Windows.Forms.DialogResult.OK AndAlso Not IsNothing(lc) Then
                ' After opening, every zone is made unpickable, so no zone can be selected or
                ' dragged until it is unlocked.
                OpenLayoutCanvas(lc)
                LockAll()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Aligns the left edges of two or more selected zones to the smallest left X among them. The
    ''' first zone seeds the minimum, and a later zone counts only if its X is above 0. For X values
    ''' 40, 10 and 0 in that order the result is 10.
    ''' </summary>
    Private Sub LeftToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftToolStripMenuItem.Click
        If mSelectionEventHandler.SelectionReference.Count <= 1 Then Return
        'find the leftmost position
        Dim selectedPNode As PNode
        Dim leftX As Single = 0.0F
        Dim first As Boolean = True
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim nc As NodeContainer = CType(selectedPNode.Tag, NodeContainer)
                If first Then
                    leftX = nc.Node.GlobalBounds.X
                    first = False
                Else
                    ' look for 0 width and/or height nodes to prevent default x to 0
                    If nc.Node.GlobalBounds.X > 0 Then
                        If nc.Node.GlobalBounds.X < leftX Then
                            leftX = nc.Node.GlobalBounds.X
                        End If
                    End If
                End If
            End If
        Next

        Dim selectedPNode2 As PNode
        For Each selectedPNode2 In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode2.Tag) Then
                Dim nc2 As NodeContainer = CType(selectedPNode2.Tag, NodeContainer)
                ' The offset is zeroed before X is written, so the new X is not added to an
                ' existing offset. Zones already on the target edge are left alone.
                If nc2.Node.GlobalBounds.X <> leftX Then
                    nc2.Node.OffsetX = 0
                    nc2.Node.X = leftX
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Aligns right edges to the largest X + Width among the selected zones. After the first zone,
    ''' a zone counts only if its left X is above 0. Each moved zone keeps its width and gets X =
    ''' right edge minus width, so a right edge of 600 and a width of 150 give X 450.
    ''' </summary>
    Private Sub RightToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightToolStripMenuItem.Click
        If mSelectionEventHandler.SelectionReference.Count <= 1 Then Return
        Dim rightX As Single = 0.0F
        Dim first As Boolean = True
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim nc As NodeContainer = CType(selectedPNode.Tag, NodeContainer)
                Dim tempX As Single = nc.Node.GlobalBounds.X + nc.Node.GlobalBounds.Width
                If first Then
                    rightX = tempX
                    first = False
                Else
                    If nc.Node.GlobalBounds.X > 0 Then
                        If tempX > rightX Then
                            rightX = tempX
                        End If
                    End If
                End If
            End If
        Next

        Dim selectedPNode2 As PNode
        For Each selectedPNode2 In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode2.Tag) Then
                Dim nc2 As NodeContainer = CType(selectedPNode2.Tag, NodeContainer)
                Dim tempX2 As Single = nc2.Node.GlobalBounds.X + nc2.Node.GlobalBounds.Width
                If (tempX2 <> rightX) Then
                    nc2.Node.OffsetX = 0
                    nc2.Node.X = rightX - nc2.Node.Width
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Works like left alignment on the Y axis. The smallest top wins, and after the first zone a
    ''' zone whose top is 0 or less is ignored.
    ''' </summary>
    Private Sub TopToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopToolStripMenuItem1.Click
        If mSelectionEventHandler.SelectionReference.Count <= 1 Then Return
        Dim topY As Single = 0.0F
        Dim first As Boolean = True
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim nc As NodeContainer = CType(selectedPNode.Tag, NodeContainer)
                If first Then
                    topY = nc.Node.GlobalBounds.Y
                    first = False
                Else
                    If nc.Node.GlobalBounds.Y > 0 Then
                        If nc.Node.GlobalBounds.Y < topY Then
                            topY = nc.Node.GlobalBounds.Y
                        End If
                    End If
                End If

            End If
        Next

        Dim selectedPNode2 As PNode
        For Each selectedPNode2 In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode2.Tag) Then
                Dim nc2 As NodeContainer = CType(selectedPNode2.Tag, NodeContainer)
                Dim tempY2 As Single = nc2.Node.GlobalBounds.Y
                If tempY2 <> topY Then
                    nc2.Node.OffsetY = 0
                    nc2.Node.Y = topY
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Aligns bottoms to the largest Y + Height and places each zone at that bottom minus its own
    ''' height. A bottom of 700 and a height of 200 give Y 500.
    ''' </summary>
    Private Sub BottomToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomToolStripMenuItem1.Click
        If mSelectionEventHandler.SelectionReference.Count <= 1 Then Return
        Dim bottomY As Single = 0.0F
        Dim first As Boolean = True
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim nc As NodeContainer = CType(selectedPNode.Tag, NodeContainer)

                Dim tempY As Single = nc.Node.GlobalBounds.Y + nc.Node.GlobalBounds.Height

                If first Then
                    bottomY = tempY
                    first = False
                Else
                    If nc.Node.GlobalBounds.Y > 0 Then
                        If tempY > bottomY Then
                            bottomY = tempY
                        End If
                    End If
                End If
            End If
        Next

        Dim selectedPNode2 As PNode
        For Each selectedPNode2 In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode2.Tag) Then
                Dim nc2 As NodeContainer = CType(selectedPNode2.Tag, NodeContainer)
                Dim tempY2 As Single = nc2.Node.GlobalBounds.Y + nc2.Node.GlobalBounds.Height

                If tempY2 <> bottomY Then
                    nc2.Node.OffsetY = 0
                    nc2.Node.Y = bottomY - nc2.Node.Height
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves every selected zone to X 0 without changing its size.
    ''' </summary>
    Private Sub LeftEdgeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftEdgeToolStripMenuItem.Click
        If mSelectionEventHandler.SelectionReference.Count = 0 Then Return
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim nc As NodeContainer = CType(selectedPNode.Tag, NodeContainer)
                nc.Node.OffsetX = 0
                nc.Node.X = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Places each selected zone so its right edge meets VIEW_WIDTH. A zone 200 wide gets X 1024 -
    ''' 200 = 824.
    ''' </summary>
    Private Sub RightEdgeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightEdgeToolStripMenuItem.Click
        If mSelectionEventHandler.SelectionReference.Count = 0 Then Return
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim nc As NodeContainer = CType(selectedPNode.Tag, NodeContainer)
                nc.Node.OffsetX = 0
                nc.Node.X = Convert.ToSingle(VIEW_WIDTH) - nc.Node.Width
            End If
        Next

    End Sub

    ''' <summary>
    ''' Moves every selected zone to Y 0 without changing its size.
    ''' </summary>
    Private Sub TopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopToolStripMenuItem.Click
        If mSelectionEventHandler.SelectionReference.Count = 0 Then Return
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim nc As NodeContainer = CType(selectedPNode.Tag, NodeContainer)
                nc.Node.OffsetY = 0
                nc.Node.Y = 0
            End If
        Next

    End Sub

    ''' <summary>
    ''' Places each selected zone so its bottom meets VIEW_HEIGHT. A zone 200 high gets Y 768 - 200
    ''' = 568.
    ''' </summary>
    Private Sub BottomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomToolStripMenuItem.Click
        If mSelectionEventHandler.SelectionReference.Count = 0 Then Return
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim nc As NodeContainer = CType(selectedPNode.Tag, NodeContainer)
                nc.Node.OffsetY = 0
                nc.Node.Y = Convert.ToSingle(VIEW_HEIGHT) - nc.Node.Height
            End If
        Next
    End Sub


    ''' <summary>
    ''' Stretches each zone to the left edge while keeping its right edge. A zone at X 100 with
    ''' width 200 has its right edge at 300, so it becomes X 0, width 300.
    ''' </summary>
    Private Sub LeftToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftToolStripMenuItem1.Click
        If mSelectionEventHandler.SelectionReference.Count = 0 Then Return
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim nc As NodeContainer = CType(selectedPNode.Tag, NodeContainer)
                Dim tempX As Single = nc.Node.GlobalBounds.X + nc.Node.GlobalBounds.Width
                ' The width is taken from the old right edge before the offset and X are reset,
                ' because GlobalBounds changes once they are.
                nc.Node.Width = tempX
                nc.Node.OffsetX = 0
                nc.Node.X = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stretches each zone to the right edge while keeping X. The width becomes VIEW_WIDTH minus X,
    ''' so a zone at X 100 gets width 924.
    ''' </summary>
    Private Sub RightToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightToolStripMenuItem1.Click
        If mSelectionEventHandler.SelectionReference.Count = 0 Then Return
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim nc As NodeContainer = CType(selectedPNode.Tag, NodeContainer)
                Dim tempX As Single = Convert.ToSingle(VIEW_WIDTH) - nc.Node.GlobalBounds.X
                nc.Node.Width = tempX
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stretches each zone to the top edge while keeping its bottom. The height becomes the old
    ''' bottom, then Y is set to 0.
    ''' </summary>
    Private Sub TopToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopToolStripMenuItem2.Click
        If mSelectionEventHandler.SelectionReference.Count = 0 Then Return
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim nc As NodeContainer = CType(selectedPNode.Tag, NodeContainer)
                Dim tempY As Single = nc.Node.GlobalBounds.Y + nc.Node.GlobalBounds.Height
                nc.Node.Height = tempY
                nc.Node.OffsetY = 0
                nc.Node.Y = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stretches each zone to the bottom edge while keeping Y. The height becomes VIEW_HEIGHT minus
    ''' Y, so Y 168 gives height 600.
    ''' </summary>
    Private Sub BottomToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomToolStripMenuItem2.Click
        If mSelectionEventHandler.SelectionReference.Count = 0 Then Return
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim nc As NodeContainer = CType(selectedPNode.Tag, NodeContainer)
                Dim tempY As Single = Convert.ToSingle(VIEW_HEIGHT) - nc.Node.GlobalBounds.Y
                nc.Node.Height = tempY
            End If
        Next
    End Sub


    ''' <summary>
    ''' Works only when exactly one zone is selected. The first selected node with a NodeContainer
    ''' is handed to ExpandLeft.
    ''' </summary>
    Private Sub LeftToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftToolStripMenuItem2.Click
        ' make the selection as left as possible with out moving anything under it
        If mSelectionEventHandler.SelectionReference.Count <> 1 Then Return
        Dim leftX As Single = 0.0F
        Dim topY As Single = 0
        Dim bottomY As Single = 0
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                leftX = nc.Node.GlobalBounds.X
                topY = nc.Node.GlobalBounds.Y
                bottomY = nc.Node.GlobalBounds.Y + nc.Node.GlobalBounds.Height
                Exit For
            End If
        Next

        ExpandLeft(nc)
    End Sub

    ''' <summary>
    ''' Same single-selection rule as above, handing the zone to ExpandRight.
    ''' </summary>
    Private Sub RightToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightToolStripMenuItem2.Click
        If mSelectionEventHandler.SelectionReference.Count <> 1 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                Exit For
            End If
        Next

        ExpandRight(nc)
    End Sub

    ''' <summary>
    ''' Grows the zone leftwards while keeping its right edge fixed. It stops at the nearest zone
    ''' that lies wholly to its left and shares part of its vertical range, or at X 0 if there is
    ''' none. The new X is that blocker's right edge minus 1, so the two zones overlap by one unit.
    ''' </summary>
    Private Sub ExpandLeft(ByVal ncToExpand As NodeContainer)
        ' expand left as far is possible without impeding flow
        Dim leftX As Single = ncToExpand.Node.GlobalBounds.X
        Dim topY As Single = ncToExpand.Node.GlobalBounds.Y
        Dim bottomY As Single = ncToExpand.Node.GlobalBounds.Y + ncToExpand.Node.GlobalBounds.Height
        Dim first As Boolean = True
        Dim nodeWidth As Single = 0
        Dim node As PNode
        For Each node In PCacheCanvas1.Layer.ChildrenReference
            If Not IsNothing(node.Tag) Then
                Dim nc As NodeContainer = CType(node.Tag, NodeContainer)
                ' skip myself
                If Object.ReferenceEquals(nc, ncToExpand) Then
                    Continue For
                End If

                ' Only zones whose right edge is strictly left of this zone's X can block. Zones
                ' that overlap it horizontally are ignored.
                If nc.Node.GlobalBounds.X + nc.Node.GlobalBounds.Width < leftX Then
                    ' that would impede
                    If nc.Node.GlobalBounds.Y + nc.Node.GlobalBounds.Height < topY Then
                        Continue For
                    End If
                    If (nc.Node.GlobalBounds.Y) > (bottomY) Then
                        Continue For
                    End If
                    ' Keeps the rightmost blocking right edge, stored one unit to the left of that
                    ' edge.
                    If (nc.Node.GlobalBounds.X + nc.Node.GlobalBounds.Width) > nodeWidth Then
                        nodeWidth = nc.Node.GlobalBounds.X + nc.Node.GlobalBounds.Width - 1
                    End If
                End If
            End If
        Next

        ' make the width of the node cover to this new left
        Dim newWidth As Single = ncToExpand.Node.GlobalBounds.X - nodeWidth + ncToExpand.Node.GlobalBounds.Width

        ' set position and width
        ncToExpand.Node.Width = newWidth
        ' The width was already set from the old bounds. A zone at X 300 with width 100 and a
        ' blocker ending at 200 gets X 199 and width 300 - 199 + 100 = 201, so its right edge
        ' stays at 400.
        ncToExpand.Node.OffsetX = 0
        ncToExpand.Node.X = nodeWidth
    End Sub

    ''' <summary>
    ''' Grows the zone rightwards while keeping X. It stops at the nearest zone that starts to the
    ''' right of its right edge and shares part of its vertical range, or at VIEW_WIDTH if there is
    ''' none. The new right edge is that blocker's X plus 1, so the zones overlap by one unit.
    ''' </summary>
    Private Sub ExpandRight(ByVal ncToExpand As NodeContainer)
        ' expand right as far is possible without impeding flow
        Dim rightX As Single = ncToExpand.Node.GlobalBounds.X + ncToExpand.Node.GlobalBounds.Width
        Dim topY As Single = ncToExpand.Node.GlobalBounds.Y
        Dim bottomY As Single = ncToExpand.Node.GlobalBounds.Y + ncToExpand.Node.GlobalBounds.Height
        Dim first As Boolean = True
        Dim nodeWidth As Single = Convert.ToSingle(VIEW_WIDTH)
        Dim node As PNode
        For Each node In PCacheCanvas1.Layer.ChildrenReference
            If Not IsNothing(node.Tag) Then
                Dim nc As NodeContainer = CType(node.Tag, NodeContainer)
                ' skip myself
                If Object.ReferenceEquals(nc, ncToExpand) Then
                    Continue For
                End If
                If nc.Node.GlobalBounds.X > rightX Then
                    ' that would impede
                    If nc.Node.GlobalBounds.Y + nc.Node.GlobalBounds.Height < topY Then
                        Continue For
                    End If
                    If (nc.Node.GlobalBounds.Y) > (bottomY) Then
                        Continue For
                    End If

                    ' Keeps the leftmost blocking X, stored one unit to the right. Blockers at X
                    ' 700 and then 600 leave 601, and a zone at X 100 then gets width 501.
                    If nc.Node.GlobalBounds.X < nodeWidth Then
                        nodeWidth = nc.Node.GlobalBounds.X + 1
                    End If
                End If
            End If
        Next

        ' make the width of the node cover to this new right
        Dim newWidth As Single = nodeWidth - ncToExpand.Node.GlobalBounds.X

        ' set width
        ncToExpand.Node.Width = newWidth
    End Sub


    ''' <summary>
    ''' Exactly one selected zone is expanded upwards.
    ''' </summary>
    Private Sub TopToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopToolStripMenuItem3.Click
        If mSelectionEventHandler.SelectionReference.Count <> 1 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                Exit For
            End If
        Next

        ExpandTop(nc)
    End Sub

    ''' <summary>
    ''' Exactly one selected zone is expanded downwards.
    ''' </summary>
    Private Sub BottomToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomToolStripMenuItem3.Click
        If mSelectionEventHandler.SelectionReference.Count <> 1 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                Exit For
            End If
        Next

        ExpandBottom(nc)
    End Sub


    ''' <summary>
    ''' The vertical counterpart of ExpandLeft. It grows the zone upwards while keeping its bottom,
    ''' up to the lowest bottom edge minus 1 among zones wholly above it that share part of its
    ''' horizontal range, or to Y 0 if there is none.
    ''' </summary>
    Private Sub ExpandTop(ByVal ncToExpand As NodeContainer)
        ' expand top as far is possible without impeding flow
        Dim leftX As Single = ncToExpand.Node.GlobalBounds.X
        Dim topY As Single = ncToExpand.Node.GlobalBounds.Y
        Dim rightX As Single = ncToExpand.Node.GlobalBounds.X + ncToExpand.Node.GlobalBounds.Width
        Dim first As Boolean = True
        Dim nodeTop As Single = 0
        Dim node As PNode
        For Each node In PCacheCanvas1.Layer.ChildrenReference
            If Not IsNothing(node.Tag) Then
                Dim nc As NodeContainer = CType(node.Tag, NodeContainer)
                ' skip myself
                If Object.ReferenceEquals(nc, ncToExpand) Then
                    Continue For
                End If

                ' Only zones whose bottom is strictly above this zone's top can block. Horizontal
                ' overlap is checked next.
                If nc.Node.GlobalBounds.Y + nc.Node.GlobalBounds.Height < topY Then
                    ' that would impede
                    If nc.Node.GlobalBounds.X + nc.Node.GlobalBounds.Width < leftX Then
                        Continue For
                    End If
                    If (nc.Node.GlobalBounds.X) > (rightX) Then
                        Continue For
                    End If
                    If (nc.Node.GlobalBounds.Y + nc.Node.GlobalBounds.Height) > nodeTop Then
                        nodeTop = nc.Node.GlobalBounds.Y + nc.Node.GlobalBounds.Height - 1
                    End If
                End If
            End If
        Next

        ' make the height of the node cover to this new top
        Dim newHeight As Single = ncToExpand.Node.GlobalBounds.Y - nodeTop + ncToExpand.Node.GlobalBounds.Height

        ' set position and height
        ncToExpand.Node.Height = newHeight
        ' A zone at Y 300 with height 100, below a blocker ending at 250, gets Y 249 and height
        ' 300 - 249 + 100 = 151, so its bottom stays at 400.
        ncToExpand.Node.OffsetY = 0
        ncToExpand.Node.Y = nodeTop
    End Sub


    ''' <summary>
    ''' Grows the zone downwards while keeping Y. It stops one unit past the top of the highest zone
    ''' wholly below it that shares part of its horizontal range, or at VIEW_HEIGHT if there is
    ''' none.
    ''' </summary>
    Private Sub ExpandBottom(ByVal ncToExpand As NodeContainer)
        ' expand bottom as far is possible without impeding flow
        Dim leftX As Single = ncToExpand.Node.GlobalBounds.X
        Dim bottomY As Single = ncToExpand.Node.GlobalBounds.Y + ncToExpand.Node.GlobalBounds.Height
        Dim rightX As Single = ncToExpand.Node.GlobalBounds.X + ncToExpand.Node.GlobalBounds.Width
        Dim first As Boolean = True
        Dim nodeBottom As Single = Convert.ToSingle(VIEW_HEIGHT)
        Dim node As PNode
        For Each node In PCacheCanvas1.Layer.ChildrenReference
            If Not IsNothing(node.Tag) Then
                Dim nc As NodeContainer = CType(node.Tag, NodeContainer)
                ' skip myself
                If Object.ReferenceEquals(ncToExpand, nc) Then
                    Continue For
                End If
                If (nc.Node.GlobalBounds.Y) > (bottomY) Then
                    ' that would impede
                    If (nc.Node.GlobalBounds.X + nc.Node.GlobalBounds.Width) < leftX Then
                        Continue For
                    End If
                    If (nc.Node.GlobalBounds.X) > (rightX) Then
                        Continue For
                    End If

                    ' Blockers starting at Y 600 and then 500 leave 501, so a zone at Y 100 gets
                    ' height 401.
                    If nc.Node.GlobalBounds.Y < nodeBottom Then
                        nodeBottom = nc.Node.GlobalBounds.Y + 1
                    End If
                End If
            End If
        Next

        ' make the height of the node cover to this new bottom
        Dim newHeight As Single = nodeBottom - ncToExpand.Node.GlobalBounds.Y

        ' set height
        ncToExpand.Node.Height = newHeight
    End Sub


    ''' <summary>
    ''' Expands one zone left, then down, then up. The vertical steps read the bounds left by
    ''' ExpandLeft, so the widened span decides which zones block them.
    ''' </summary>
    Private Sub LeftToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftToolStripMenuItem3.Click
        ' make the selection as left as possible with out moving anything under it
        If mSelectionEventHandler.SelectionReference.Count <> 1 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                Exit For
            End If
        Next

        ExpandLeft(nc)
        ExpandBottom(nc)
        ExpandTop(nc)
    End Sub

    ''' <summary>
    ''' Expands one zone right first, then down and up over the widened span.
    ''' </summary>
    Private Sub RightToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightToolStripMenuItem3.Click
        If mSelectionEventHandler.SelectionReference.Count <> 1 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                Exit For
            End If
        Next

        ExpandRight(nc)
        ExpandBottom(nc)
        ExpandTop(nc)
    End Sub

    ''' <summary>
    ''' Expands left and right before expanding up, so the upward search tests horizontal overlap
    ''' against the full new width.
    ''' </summary>
    Private Sub TopToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopToolStripMenuItem4.Click
        If mSelectionEventHandler.SelectionReference.Count <> 1 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                Exit For
            End If
        Next

        ExpandLeft(nc)
        ExpandRight(nc)
        ExpandTop(nc)
    End Sub

    ''' <summary>
    ''' Expands left, down, then right. The rightward search tests vertical overlap against the
    ''' already lowered bottom.
    ''' </summary>
    Private Sub BottomToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomToolStripMenuItem4.Click
        If mSelectionEventHandler.SelectionReference.Count <> 1 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                Exit For
            End If
        Next

        ExpandLeft(nc)
        ExpandBottom(nc)
        ExpandRight(nc)
    End Sub

    ''' <summary>
    ''' Expands one zone in all four directions in a fixed order. Each step reads the bounds the
    ''' previous step left, so changing the order can change the result.
    ''' </summary>
    Private Sub AllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllToolStripMenuItem.Click
        If mSelectionEventHandler.SelectionReference.Count <> 1 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                Exit For
            End If
        Next

        ExpandLeft(nc)
        ExpandRight(nc)
        ExpandBottom(nc)
        ExpandTop(nc)
    End Sub

    Private Sub ProportionalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' This option is now unused.
    End Sub

    ''' <summary>
    ''' Each NodeContainer calls this back through SizeorLocationChangeHandler. It rounds the
    ''' reported position and size, stores them under XLoc, YLoc, Width and Height, shows them in
    ''' the status label and refreshes PropertyGrid1. Math.Round rounds halves to even, so 12.5
    ''' becomes 12 and 13.5 becomes 14.
    ''' </summary>
    Public Sub NodeSizeorLocationChange(ByVal NC As NodeContainer, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)

        'need to round
        Dim newX As Integer = Math.Round(x, 0)
        Dim newY As Integer = Math.Round(y, 0)
        Dim newW As Integer = Math.Round(width, 0)
        Dim newH As Integer = Math.Round(height, 0)

        NC.PropertyObject.SetProperty("XLoc", newX)
        NC.PropertyObject.SetProperty("YLoc", newY)
        NC.PropertyObject.SetProperty("Width", newW)
        NC.PropertyObject.SetProperty("Height", newH)
        Me.Label3.Text = String.Format("({0},{1}) {2}x{3}", newX, newY, newW, newH)

        Me.PropertyGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Sets each selected zone's height to 9/16 of its width and leaves the width alone. The width
    ''' is converted from view to camera-local units, the height is computed and rounded there, and
    ''' then it is converted back. A local width of 640 gives a height of 360.
    ''' </summary>
    Private Sub FixedWidthToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FixedWidthToolStripMenuItem.Click
        ' change to 16:9 by changing only height
        If mSelectionEventHandler.SelectionReference.Count = 0 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)

                Dim sz As SizeF = Me.PCacheCanvas1.Camera.ViewToLocal(New SizeF(nc.Node.GlobalBounds.Width, nc.Node.GlobalBounds.Height))

                Dim newH As Single = Math.Round((9.0 * sz.Width) / 16.0, 0)

                Dim newPHH As PointF = Me.PCacheCanvas1.Camera.LocalToView(New PointF(0, newH))
                nc.Node.Height = Math.Round(newPHH.Y)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets each selected zone's width to 16/9 of its height and leaves the height alone, using the
    ''' same unit round trip. A local height of 360 gives a width of 640.
    ''' </summary>
    Private Sub FixedHeightToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FixedHeightToolStripMenuItem.Click
        ' change to 16:9 by changing only width
        If mSelectionEventHandler.SelectionReference.Count = 0 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)

                Dim sz As SizeF = Me.PCacheCanvas1.Camera.ViewToLocal(New SizeF(nc.Node.GlobalBounds.Width, nc.Node.GlobalBounds.Height))
                Dim newW As Single = Math.Round((16.0 * sz.Height) / 9.0, 0)
                Dim newPHH As PointF = Me.PCacheCanvas1.Camera.LocalToView(New PointF(newW, 0))
                nc.Node.Width = Math.Round(newPHH.X)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Counts zones whose NodeContainer type equals nodeType exactly, so subclasses are not
    ''' counted. Layout panels are limited to 8 and video zones to 1; other types have no limit. On
    ''' refusal it shows the message itself and returns True, so callers only need to skip the add.
    ''' </summary>
    Private Function LimitExceeded(ByVal nodeType As Type) As Boolean
        'sum up zones already on canvas and compare to allowed number
        Dim count As Integer = 0

        Dim node As PNode
        For Each node In PCacheCanvas1.Layer.ChildrenReference
            If Not IsNothing(node.Tag) Then
                Dim nc As NodeContainer = CType(node.Tag, NodeContainer)
                If nodeType Is nc.GetType Then
                    count += 1
                End If
            End If
        Next
        ' With 8 panels already placed the count is 8, so the ninth drop is refused.
        If nodeType Is GetType(NCLayoutPanel) Then
            If count >= 8 Then
                MsgBox.Show(Me, "Only 8 or less Assignable Zones permitted.", "")
                Return True
            End If
        ElseIf nodeType Is GetType(NCVideoZone) Then
            If count >= 1 Then
                MsgBox.Show(Me, "Only 1 Video Zone permitted.", "")
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Checks the name, makes sure the layouts folder exists, and asks before overwriting an
    ''' existing file when saving under a new name. It then writes the serialized layout and records
    ''' it in mLastSavedLC. Every failure shows its own message and returns False.
    ''' </summary>
    Private Function SaveLayout(ByVal layoutName As String) As Boolean
        Dim errMsg As String

        If layoutName.Length = 0 Then
            MsgBox.Show(Me, "Please enter a layout name")
            Return False
        End If
        ' Names with characters that are illegal in Windows file names are refused before any path
        ' is built.
        If IsIllegalFilename(layoutName) Then
            MsgBox.Show(Me, "Invalid characters in layout name: " + layoutName, "")
            Return False
        End If
        Dim directoryPath As String = IO.Path.GetDirectoryName(Application.UserAppDataPath) & "/myLayouts"

        Dim d As DirectoryInfo = Nothing
        Try
            d = New DirectoryInfo(directoryPath)
        Catch e As System.Exception
            MsgBox.Show(Me, "Invalid directory error.", "")
            Return False
        End Try


        Dim directoryCreated As Boolean = False
        ' directoryCreated records that the folder was just created and is therefore empty, so the
        ' overwrite check below can skip listing it.
        If Not d.Exists Then
            Try
                Directory.CreateDirectory(directoryPath)
                directoryCreated = True
            Catch e As System.Exception
                MsgBox.Show(Me, "Failed to create layout directory.", "")
                Return False
            End Try
        End If

        ' The file name is the layout name with spaces turned into underscores plus .xml, so Main
        ' Screen becomes Main_Screen.xml.
        Dim layoutFileName As String = CreateLayoutFileName(layoutName)

        ' check to see if file has same name and name was changed
        If layoutName <> Me.TemplateOptions.Name Then
            If Not directoryCreated Then
                Dim sa As System.IO.FileInfo() = d.GetFiles("*.xml", System.IO.SearchOption.TopDirectoryOnly)
                For Each t As System.IO.FileInfo In sa
                    If (t.Name = layoutFileName) Then
                        Dim dr As DialogResult
                        ' Any answer but Yes cancels the save. With Yes the file is overwritten
                        ' below.
                        dr = MsgBox.Show(Me, "Layout of same name exists. Yes to overwrite.", "", MessageBoxButtons.YesNo)
                        If dr <> DialogResult.Yes Then
                            Return False
                        End If
                    End If
                Next
            End If
        End If

        ' The layout is serialized from the live canvas under the given name. StringToFile fills
        ' errMsg on failure, and after a successful write the serialization becomes the
        ' mLastSavedLC baseline for change checks.
        Dim lc As LayoutCanvas = MakeLayoutCanvas(layoutName)
        errMsg = ""
        If Not FileUtils.StringToFile(lc.Serialize(), directoryPath & "\" & layoutFileName, errMsg) Then
            MsgBox.Show(Me, "Failed to save file: " & errMsg, "")
            Return False
        End If

        'all is good
        mLastSavedLC = lc.Serialize()
        Return True
    End Function

    ''' <summary>
    ''' Only spaces are replaced and other characters pass through, which is why SaveLayout runs
    ''' IsIllegalFilename first.
    ''' </summary>
    Private Function CreateLayoutFileName(ByVal layoutName As String)
        Dim fileName As String = layoutName.Replace(" "c, "_")
        fileName = fileName + ".xml"
        Return fileName
    End Function



    ''' <summary>
    ''' Checks for the characters &lt; &gt; : / \ | ? * and the double quote, Chr(34). Any one of
    ''' them makes the name illegal.
    ''' </summary>
    Private Function IsIllegalFilename(ByVal fileName As String) As Boolean
        Dim badchars As Char() = {"<", ">", ":", "/", "\", "|", "?", "*", Chr(34)}
        If fileName.IndexOfAny(badchars) <> -1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns an empty name. SaveLayout refuses empty names, so a new layout must be named in the
    ''' Save As dialog before it can be saved.
    ''' </summary>
    Private Function GenerateLayoutName() As String
        Return ""

    End Function

    ''' <summary>
    ''' Removes the zone the context menu was opened on. PCacheCanvas1_MouseClick stores that
    ''' NodeContainer in the menu's Tag before showing the menu.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click

        Dim nc As NodeContainer = CType(ContextMenuStrip1.Tag, NodeContainer)
        PCacheCanvas1.Layer.RemoveChild(nc.Node)
    End Sub

    ''' <summary>
    ''' The click is converted from control pixels to view coordinates by the camera, so zones can
    ''' be hit-tested against their bounds in layout units.
    ''' </summary>
    Private Sub PCacheCanvas1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PCacheCanvas1.MouseClick
        'get the location where the mouse was clicked in the viewer's
        'coordinate system
        Dim pos As PointF = Me.PCacheCanvas1.Camera.LocalToView(New Point(e.X, e.Y))

        'if right click, look for a node then show context menu
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim rNode As PNode
            ' A right-click opens the context menu for the first zone in child order whose full
            ' bounds contain the point. This is a bounds test rather than picking, so locked zones
            ' are found too and can be unlocked.
            For Each rNode In PCacheCanvas1.Layer.ChildrenReference
                If Not IsNothing(rNode.Tag) Then
                    Dim nc As NodeContainer = CType(rNode.Tag, NodeContainer)
                    Dim rP As PPath = nc.Node
                    If rP.FullBounds.Contains(pos.X, pos.Y) Then
                        ContextMenuStrip1.Tag = nc
                        ContextMenuStrip1.Show(Me.PCacheCanvas1, New Point(e.X, e.Y))
                        Exit For
                    End If
                End If
            Next
            'if left, look for a node then show props
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            Dim selectNode As PNode
            ' A left-click loads every zone containing the point into the grid in turn. With
            ' overlapping zones, the last one in child order is the one left showing.
            For Each selectNode In PCacheCanvas1.Layer.ChildrenReference
                If Not IsNothing(selectNode.Tag) Then
                    Dim nc As NodeContainer = CType(selectNode.Tag, NodeContainer)
                    Dim rP As PPath = nc.Node
                    If rP.FullBounds.Contains(pos.X, pos.Y) Then
                        UpdateComponentPropertyGrid(nc.Name, nc.PropertyObject)
                    End If
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' A locked zone is made unpickable, so the selection handler can no longer select or drag it.
    ''' The context menu still reaches it through MouseClick's bounds test.
    ''' </summary>
    Private Sub LockToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LockToolStripMenuItem.Click
        Dim nc As NodeContainer = CType(ContextMenuStrip1.Tag, NodeContainer)
        Dim pn As PNode = nc.Node
        pn.Pickable = False
    End Sub

    ''' <summary>
    ''' Makes the zone under the context menu pickable again, so it can be selected and dragged.
    ''' </summary>
    Private Sub UnlockToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnlockToolStripMenuItem.Click
        Dim nc As NodeContainer = CType(ContextMenuStrip1.Tag, NodeContainer)
        Dim pn As PNode = nc.Node
        pn.Pickable = True
    End Sub


    ''' <summary>
    ''' Enables only the menu item that changes the zone's current lock state. If no zone has been
    ''' stored in Tag yet, both items keep their previous state.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        If Not IsNothing(Me.ContextMenuStrip1.Tag) Then
            Dim nc As NodeContainer = CType(Me.ContextMenuStrip1.Tag, NodeContainer)
            Dim pn As PNode = nc.Node
            If pn.Pickable Then
                Dim tsmi As ToolStripMenuItem = ContextMenuStrip1.Items("UnlockTooLStripMenuItem")
                tsmi.Enabled = False
                tsmi = ContextMenuStrip1.Items("LockTooLStripMenuItem")
                tsmi.Enabled = True
            Else
                Dim tsmi As ToolStripMenuItem = ContextMenuStrip1.Items("UnlockTooLStripMenuItem")
                tsmi.Enabled = True
                tsmi = ContextMenuStrip1.Items("LockTooLStripMenuItem")
                tsmi.Enabled = False
            End If
        End If
    End Sub

    Private Sub DeleteAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAllToolStripMenuItem.Click
        ' Nothing is removed unless the user answers Yes.
        Dim selected As DialogResult = MsgBox.Show(Me, "Are you sure you want to delete all the zones?", "", MessageBoxButtons.YesNo)
        Dim listToDelete As New List(Of PNode)
        If selected = Windows.Forms.DialogResult.Yes Then
            Dim node As PNode
            ' The children are copied to a list first, so no node is removed while
            ' ChildrenReference is being enumerated.
            For Each node In PCacheCanvas1.Layer.ChildrenReference
                ' need to add to array
                listToDelete.Add(node)
            Next
            Dim node2 As PNode
            For Each node2 In listToDelete
                PCacheCanvas1.Layer.RemoveChild(node2)
            Next
            ' PropertyGrid1 is cleared because the zone it showed has been removed.
            Me.PropertyGrid1.SelectedObject = Nothing

        End If


    End Sub

    Private Sub LockToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LockToolStripMenuItem1.Click
        'locks all
        LockAll()
    End Sub

    Private Sub UnlockZonesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnlockZonesToolStripMenuItem.Click
        UnlockAll()
    End Sub

    ''' <summary>
    ''' Makes every child of the layer pickable, including any child without a NodeContainer.
    ''' </summary>
    Private Sub UnlockAll()
        Dim node As PNode
        For Each node In PCacheCanvas1.Layer.ChildrenReference
            node.Pickable = True
        Next
    End Sub

    ''' <summary>
    ''' Makes every child of the layer unpickable. Opening a layout also calls this.
    ''' </summary>
    Private Sub LockAll()
        Dim node As PNode
        For Each node In PCacheCanvas1.Layer.ChildrenReference
            node.Pickable = False
        Next

    End Sub

    ''' <summary>
    ''' Shows the Save As dialog seeded with the current name.
    ''' </summary>
    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveLayoutAs(Me.TemplateOptions.Name)
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        'put up help dialog
        ' The help file path comes from the main form's HelpProvider, so that form must exist when
        ' Help is clicked.
        Help.ShowHelp(Me, My.Forms.Main.HelpProvider1.HelpNamespace, "layout_designer.htm")
    End Sub

    ''' <summary>
    ''' Builds a LayoutCanvas from the live canvas using the fixed view size and the template's
    ''' background settings. The first video zone in child order is added first and the other zones
    ''' follow in child order, so a video zone, if present, leads LayoutZones. The same canvas
    ''' always yields the same order, which keeps serializations comparable.
    ''' </summary>
    Private Function MakeLayoutCanvas(ByVal layoutName As String) As LayoutCanvas

        'create a canvas representation from current canvas layers 
        Dim lc As New LayoutCanvas()
        lc.CanvasName = layoutName
        lc.CanvasWidth = VIEW_WIDTH
        lc.CanvasHeight = VIEW_HEIGHT
        lc.BackgroundColor = New LayoutColor(Me.TemplateOptions.BackgroundColor)
        ' A background image is written only when the options name a file.
        If (Me.TemplateOptions.BackgroundImage.Length <> 0) Then
            lc.BackgroundImage = New LayoutImage(Me.TemplateOptions.BackgroundImage)
        End If

        'first pass save the video zone
        Dim node As PNode
        For Each node In PCacheCanvas1.Layer.ChildrenReference
            If Not IsNothing(node.Tag) Then
                Dim nc As NodeContainer = CType(node.Tag, NodeContainer)
                Dim nodeType As Type = nc.GetType
                If nodeType Is GetType(NCVideoZone) Then
                    Dim lz As LayoutZone = nc.CreateLayoutZone()
                    lc.LayoutZones.Add(lz)
                    Exit For
                End If
            End If
        Next
        'second pass does everybody but the video zone
        Dim node2 As PNode
        For Each node2 In PCacheCanvas1.Layer.ChildrenReference
            If Not IsNothing(node2.Tag) Then
                Dim nc As NodeContainer = CType(node2.Tag, NodeContainer)
                Dim nodeType As Type = nc.GetType
                If Not (nodeType Is GetType(NCVideoZone)) Then
                    Dim lz As LayoutZone = nc.CreateLayoutZone()
                    lc.LayoutZones.Add(lz)
                End If
            End If
        Next
        ' Every layout built here gets the unknown orientation.
        lc.ValidOrientations = LayoutCanvas.LayoutOrientations.unknown

        Return lc

    End Function

    ''' <summary>
    ''' Shows the shared Save As form seeded with the current name and saves under the name it
    ''' returns. On success the template takes that name and PropertyGrid2 is refreshed. Every
    ''' branch sets isResolved, so the loop body runs once, and Cancel returns False without a
    ''' message.
    ''' </summary>
    Private Function SaveLayoutAs(ByVal layoutNameNow As String) As Boolean

        My.Forms.DialogLayoutSaveAs.LayoutName = layoutNameNow
        'look for exit
        Dim isResolved As Boolean = False
        Dim result As Boolean = False
        Do
            Dim dr As DialogResult
            dr = My.Forms.DialogLayoutSaveAs.ShowDialog()
            ' look at dr result
            If dr = Windows.Forms.DialogResult.OK Then
                If SaveLayout(My.Forms.DialogLayoutSaveAs.LayoutName) Then
                    Me.TemplateOptions.Name = My.Forms.DialogLayoutSaveAs.LayoutName
                    Me.PropertyGrid2.Refresh()
                    isResolved = True
                    result = True
                Else
                    ' At this point the template still holds the old name, so the message names
                    ' the old layout, not the one the user typed.
                    MsgBox.Show(Me, "Error saving " & Me.TemplateOptions.Name, "")
                    isResolved = True
                    result = False
                End If
            Else
                isResolved = True
            End If
        Loop Until isResolved

        Return result
    End Function

    ''' <summary>
    ''' The Save button does the same as Save As on the menu.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveLayoutAs(Me.TemplateOptions.Name)
    End Sub


    ''' <summary>
    ''' Lets the dialog close without asking when mLastSavedLC is empty, as after NewLayout, or when
    ''' a fresh serialization matches it. Otherwise it asks and returns False only when the user
    ''' answers No.
    ''' </summary>
    Private Function OkToExit() As Boolean

        ' do the check for changes
        If mLastSavedLC.Length = 0 Then
            ' empty conditions
            Return True
        End If

        Dim lc As LayoutCanvas = MakeLayoutCanvas(Me.TemplateOptions.Name)
        Dim s As String = lc.Serialize()
        If s = mLastSavedLC Then
            Return True
        End If

        If MsgBox.Show("Exit without saving?", "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Uses the same change test as OkToExit and guards New and Open. If the layout changed it asks
    ''' whether to save: Yes returns False so the caller stops and the user can save, and No returns
    ''' True so the changes are discarded.
    ''' </summary>
    Private Function OkToContinue() As Boolean
        ' do the check for changes
        If mLastSavedLC.Length = 0 Then
            ' empty conditions
            Return True
        End If

        Dim lc As LayoutCanvas = MakeLayoutCanvas(Me.TemplateOptions.Name)
        Dim s As String = lc.Serialize()
        If s = mLastSavedLC Then
            Return True
        End If

        If MsgBox.Show("Save changes?", "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Replaces the canvas and the template options with the contents of lc: the background color
    ''' and image, then one zone per LZAssignable entry. It ends by serializing the rebuilt canvas
    ''' into mLastSavedLC, so a layout that was just opened counts as unchanged.
    ''' </summary>
    Private Function OpenLayoutCanvas(ByVal lc As LayoutCanvas) As Boolean

        'remove all current nodes
        Me.PCacheCanvas1.Layer.RemoveAllChildren()
        mTemplateOptions = New TemplateOptions()
        mTemplateOptions.Name = lc.CanvasName

        Me.TemplateOptions.BackgroundColor = lc.BackgroundColor.ToSystemColor
        ' The canvas color is applied only when fully opaque, with alpha 255. Otherwise the canvas
        ' keeps its previous color while the options hold the loaded one.
        If Me.TemplateOptions.BackgroundColor.A = 255 Then Me.PCacheCanvas1.BackColor = Me.TemplateOptions.BackgroundColor
        ' The image is loaded the same way as in the options grid: resized to the canvas and the
        ' source bitmap disposed. A failure leaves the previous background.
        If (lc.BackgroundImage.FileName.Length <> 0) Then
            Me.TemplateOptions.BackgroundImage = lc.BackgroundImage.FileName
            'put the picture on the viewer, scaling proportionately and centering the image
            Try
                Dim bm1 As Bitmap = New Bitmap(mTemplateOptions.BackgroundImage)
                Dim bmNew As Bitmap = ImageScaler.ResizeImage(PCacheCanvas1.Width, PCacheCanvas1.Height, bm1)
                bm1.Dispose()
                PCacheCanvas1.BackgroundImage = bmNew
            Catch ex As Exception
                MsgBox.Show("Failed to load image.")
            End Try
        Else
            Me.PCacheCanvas1.BackgroundImage = Nothing
        End If
        'fix dimensions?
        If (lc.CanvasHeight <> VIEW_HEIGHT) OrElse (lc.CanvasWidth <> VIEW_WIDTH) Then
            ' A layout saved at another canvas size has its zones adjusted by ResetZoneDimensions
            ' before they are built.
            lc.ResetZoneDimensions(VIEW_WIDTH, VIEW_HEIGHT)
        End If


        Dim LayZone As LayoutZone
        For Each LayZone In lc.LayoutZones

            ' Only assignable zones are rebuilt. Any other LayoutZone type in lc is skipped.
            If TypeOf (LayZone) Is LZAssignable Then
                ' The zone type is recovered from the name: any assignable zone whose name
                ' contains Video Zone becomes an NCVideoZone, and the rest become layout panels.
                If LayZone.Name.Contains("Video Zone") Then
                    ' Video Zone
                    Dim newNc As New NCVideoZone(PCacheCanvas1)
                    Dim prop As PropNCVideoZone = CType(newNc.PropertyObject, PropNCVideoZone)
                    prop.BackgroundColor = LayZone.BackgroundColor.ToSystemColor
                    prop.Height = LayZone.Height
                    prop.Width = LayZone.Width
                    prop.PanelName = LayZone.Name
                    prop.XLoc = LayZone.LeftX
                    prop.YLoc = LayZone.TopY
                    newNc.SizeorLocationChangeHandler = AddressOf Me.NodeSizeorLocationChange 'add events for node movement and resize

                    ' Unlike a drop from the toolbox, this path sets Tag itself and does not call
                    ' LimitExceeded or round the values.
                    Dim ncNode As PNode = newNc.CreateCanvasNode(LayZone.LeftX, LayZone.TopY, LayZone.Width, LayZone.Height)
                    'save a pointer to the node container with the node
                    ncNode.Tag = newNc
                    PCacheCanvas1.Layer.AddChild(ncNode)
                Else
                    ' LayoutPanel
                    Dim lza As LZAssignable = CType(LayZone, LZAssignable)
                    Dim newPanelNc As New NCLayoutPanel(PCacheCanvas1)
                    Dim prop As PropNCLayoutPanel = CType(newPanelNc.PropertyObject, PropNCLayoutPanel)
                    prop.BackgroundColor = LayZone.BackgroundColor.ToSystemColor
                    prop.Height = LayZone.Height
                    prop.Width = LayZone.Width
                    prop.PanelName = LayZone.Name
                    prop.XLoc = LayZone.LeftX
                    prop.YLoc = LayZone.TopY
                    ' A negative SelectedTypeIndex means no type was chosen, so the panel gets a
                    ' placeholder type. The full AllowedTypes list is handed to the property
                    ' object as its Panel Type List.
                    If lza.SelectedTypeIndex >= 0 Then
                        prop.PanelType = lza.AllowedTypes(lza.SelectedTypeIndex)
                    Else
                        prop.PanelType = "<not specified>"
                    End If
                    prop.SetPropertyList("Panel Type List", lza.AllowedTypes)
                    newPanelNc.SizeorLocationChangeHandler = AddressOf Me.NodeSizeorLocationChange 'add events for node movement and resize

                    Dim ncNode As PNode = newPanelNc.CreateCanvasNode(LayZone.LeftX, LayZone.TopY, LayZone.Width, LayZone.Height)
                    'save a pointer to the node container with the node
                    ncNode.Tag = newPanelNc
                    PCacheCanvas1.Layer.AddChild(ncNode)
                End If
            End If
        Next

        ' PropertyGrid2 is pointed at the new options object, because the object it showed has
        ' been replaced.
        Me.PropertyGrid2.SelectedObject = mTemplateOptions


        ' The baseline is taken from the rebuilt canvas rather than from lc, so later change
        ' checks compare like with like.
        Dim newLayout As LayoutCanvas = MakeLayoutCanvas(mTemplateOptions.Name)
        mLastSavedLC = newLayout.Serialize()
        Return True
    End Function

    ''' <summary>
    ''' Clears all zones and creates fresh template options, then applies their background color and
    ''' image. It resets the zone property panel and status label, and empties mLastSavedLC so the
    ''' change checks treat the new layout as unchanged.
    ''' </summary>
    Private Sub NewLayout()
        'remove all current nodes
        Me.PCacheCanvas1.Layer.RemoveAllChildren()

        InitializeTemplateOptions()
        Me.PCacheCanvas1.BackColor = Me.TemplateOptions.BackgroundColor

        ' An image is loaded only if the fresh options name one, using the same resize-and-dispose
        ' steps as the options grid.
        If (mTemplateOptions.BackgroundImage.Length <> 0) Then

            'put the picture on the viewer, scaling proportionately and centering the image
            Try
                Dim bm1 As Bitmap = New Bitmap(mTemplateOptions.BackgroundImage)
                Dim bmNew As Bitmap = ImageScaler.ResizeImage(PCacheCanvas1.Width, PCacheCanvas1.Height, bm1)
                bm1.Dispose()
                PCacheCanvas1.BackgroundImage = bmNew
            Catch ex As Exception
                MsgBox.Show("Failed to load image.")
            End Try
        Else
            'clear background image
            Me.PCacheCanvas1.BackgroundImage = Nothing
        End If

        Me.Label1.Text = "Zone Properties: "
        Me.PropertyGrid1.SelectedObject = Nothing
        Me.Label3.Text = ""
        mLastSavedLC = ""

    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        ' The new layout replaces the current one only when OkToContinue allows it.
        If (OkToContinue()) Then NewLayout()
    End Sub

    ''' <summary>
    ''' Round-trips the canvas through a LayoutCanvas. AdjustZoneDimensions(20) changes the zones,
    ''' and OpenLayoutCanvas rebuilds every node and replaces the options and the mLastSavedLC
    ''' baseline, so the adjusted layout counts as unchanged and its zones come back pickable.
    ''' </summary>
    Private Sub AutoAlignEdgesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoAlignEdgesToolStripMenuItem.Click
        'makes all assignable zones even . .
        Dim lc As LayoutCanvas = MakeLayoutCanvas(Me.TemplateOptions.Name)
        lc.AdjustZoneDimensions(20)
        OpenLayoutCanvas(lc)
    End Sub

    ''' <summary>
    ''' Centres the single selected zone on the layout, since 512 and 384 are half of VIEW_WIDTH and
    ''' VIEW_HEIGHT. A 200 x 100 zone gets X 412 and Y 334.
    ''' </summary>
    Private Sub ToScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToScreenToolStripMenuItem.Click
        If mSelectionEventHandler.SelectionReference.Count <> 1 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                nc.Node.OffsetX = 0
                nc.Node.X = Math.Round((512 - (nc.Node.Width / 2)), 0)
                nc.Node.OffsetY = 0
                nc.Node.Y = Math.Round((384 - (nc.Node.Height / 2)), 0)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves the single selected zone to the end of the layer's children. That draws it on top and
    ''' makes it last in MakeLayoutCanvas's second pass.
    ''' </summary>
    Private Sub BringToFrontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BringToFrontToolStripMenuItem.Click
        If mSelectionEventHandler.SelectionReference.Count <> 1 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                nc.Node.MoveToFront()
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Centres the single selected zone on the first other layer child that contains its centre
    ''' point; if none does, nothing moves. Centres are X + Offset + half the size, so a 100 x 50
    ''' zone inside a 400 x 300 zone at (200,100) gets X 350 and Y 225.
    ''' </summary>
    Private Sub ToBackgroundZoneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToBackgroundZoneToolStripMenuItem.Click
        If mSelectionEventHandler.SelectionReference.Count <> 1 Then Return

        ' find the background zone's cx, cy for the selected
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                Dim NC As NodeContainer = CType(selectedPNode.Tag, NodeContainer)

                ' get the center of the selected node
                Dim cX As Single = (selectedPNode.Width / 2) + selectedPNode.X + selectedPNode.OffsetX
                Dim cY As Single = (selectedPNode.Height / 2) + selectedPNode.Y + selectedPNode.OffsetY

                Dim pt As PointF = New PointF(cX, cY)

                'search for a node that contains that center point
                Dim node As PNode
                For Each node In PCacheCanvas1.Layer.ChildrenReference
                    ' Every other child is a candidate, including children without a
                    ' NodeContainer. Only the selected node itself is skipped.
                    If Object.ReferenceEquals(node, selectedPNode) Then Continue For
                    If node.Bounds.Contains(pt.X, pt.Y) Then
                        selectedPNode.OffsetX = 0
                        selectedPNode.X = Math.Round((node.X + node.OffsetX + node.Bounds.Width / 2) - (selectedPNode.Width / 2), 0, MidpointRounding.ToEven)
                        selectedPNode.OffsetY = 0
                        selectedPNode.Y = Math.Round((node.Y + node.OffsetY + (node.Bounds.Height / 2)) - (selectedPNode.Height / 2), 0)
                        Return
                    End If
                Next
                Return

            End If
        Next

    End Sub

    ''' <summary>
    ''' Centres horizontally only the first selected zone that has a NodeContainer, even when
    ''' several are selected, because the loop returns after one. A zone 300 wide gets X 362.
    ''' </summary>
    Private Sub HorizontalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HorizontalToolStripMenuItem.Click
        If mSelectionEventHandler.SelectionReference.Count < 1 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                nc.Node.OffsetX = 0
                nc.Node.X = Math.Round((512 - (nc.Node.Width / 2)), 0)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Centres vertically only the first selected zone that has a NodeContainer. A zone 200 high
    ''' gets Y 284.
    ''' </summary>
    Private Sub VerticalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerticalToolStripMenuItem.Click
        If mSelectionEventHandler.SelectionReference.Count < 1 Then Return
        Dim nc As NodeContainer = Nothing
        Dim selectedPNode As PNode
        For Each selectedPNode In mSelectionEventHandler.SelectionReference
            If Not IsNothing(selectedPNode.Tag) Then
                nc = CType(selectedPNode.Tag, NodeContainer)
                nc.Node.OffsetY = 0
                nc.Node.Y = Math.Round((384 - (nc.Node.Height / 2)), 0)
                Return
            End If
        Next
    End Sub
End Class
