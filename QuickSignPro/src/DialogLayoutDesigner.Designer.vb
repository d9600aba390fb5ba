<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogLayoutDesigner
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogLayoutDesigner))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.lblCanvasSize = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.Label4 = New System.Windows.Forms.Label
        Me.PCacheCanvas1 = New UMD.HCIL.PiccoloX.Components.PCacheCanvas
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.PropertyGrid2 = New System.Windows.Forms.PropertyGrid
        Me.Label2 = New System.Windows.Forms.Label
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LockToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.UnlockZonesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FormatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AlignToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LeftToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TopToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.BottomToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.AutoAlignEdgesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CenterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToBackgroundZoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetVerticalSpacingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetHorizontalSpacingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FillToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LeftToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.RightToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.TopToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.BottomToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.StretchToEdgeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LeftToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.RightToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.TopToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.BottomToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.FillToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.LeftToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.RightToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.TopToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.BottomToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.AllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MatchSizeToBiggestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SizeToBiggestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SizeToSmallestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WidthToBiggestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WidthToSmallestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HeightToBiggestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HeightToSmallestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MoveToEdgeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LeftEdgeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RightEdgeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BottomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetSizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Set169RatioToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.FixedWidthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FixedHeightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.BringToFrontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UnlockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolboxImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.btnHelp = New System.Windows.Forms.Button
        Me.HorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SplitContainer1)
        Me.Panel1.Location = New System.Drawing.Point(13, 39)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(786, 597)
        Me.Panel1.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblCanvasSize)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.FlowLayoutPanel1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PCacheCanvas1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(786, 597)
        Me.SplitContainer1.SplitterDistance = 376
        Me.SplitContainer1.TabIndex = 10
        '
        'lblCanvasSize
        '
        Me.lblCanvasSize.Location = New System.Drawing.Point(385, 350)
        Me.lblCanvasSize.Name = "lblCanvasSize"
        Me.lblCanvasSize.Size = New System.Drawing.Size(205, 13)
        Me.lblCanvasSize.TabIndex = 11
        Me.lblCanvasSize.Text = "lblCanvasSize"
        Me.lblCanvasSize.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(613, 277)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(154, 59)
        Me.TextBox1.TabIndex = 10
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = "Drag items from tool box to canvas. 1 Video Zone plus up to 4 Assignable Zones per" & _
            "mitted."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 350)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Label3"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoScroll = True
        Me.FlowLayoutPanel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(613, 31)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(154, 217)
        Me.FlowLayoutPanel1.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label4.Location = New System.Drawing.Point(613, 12)
        Me.Label4.MinimumSize = New System.Drawing.Size(154, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(154, 20)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Toolbox"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PCacheCanvas1
        '
        Me.PCacheCanvas1.AllowDrop = True
        Me.PCacheCanvas1.BackColor = System.Drawing.Color.Black
        Me.PCacheCanvas1.GridFitText = False
        Me.PCacheCanvas1.Location = New System.Drawing.Point(14, 12)
        Me.PCacheCanvas1.Name = "PCacheCanvas1"
        Me.PCacheCanvas1.RegionManagement = True
        Me.PCacheCanvas1.Size = New System.Drawing.Size(576, 324)
        Me.PCacheCanvas1.TabIndex = 0
        Me.PCacheCanvas1.Text = "PCacheCanvas1"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.PropertyGrid2)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label2)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.PropertyGrid1)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer2.Size = New System.Drawing.Size(786, 217)
        Me.SplitContainer2.SplitterDistance = 273
        Me.SplitContainer2.TabIndex = 0
        '
        'PropertyGrid2
        '
        Me.PropertyGrid2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid2.Location = New System.Drawing.Point(0, 20)
        Me.PropertyGrid2.Margin = New System.Windows.Forms.Padding(3, 50, 3, 3)
        Me.PropertyGrid2.Name = "PropertyGrid2"
        Me.PropertyGrid2.Size = New System.Drawing.Size(269, 193)
        Me.PropertyGrid2.TabIndex = 12
        Me.PropertyGrid2.ToolbarVisible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.MinimumSize = New System.Drawing.Size(154, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(269, 20)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Layout Base Options"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.Location = New System.Drawing.Point(0, 20)
        Me.PropertyGrid1.Margin = New System.Windows.Forms.Padding(3, 50, 3, 3)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(505, 193)
        Me.PropertyGrid1.TabIndex = 11
        Me.PropertyGrid1.ToolbarVisible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.MinimumSize = New System.Drawing.Size(154, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(505, 20)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Zone Properties"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(598, 642)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(121, 23)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(725, 642)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Exit"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.EditToolStripMenuItem, Me.FormatToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(813, 24)
        Me.MenuStrip1.TabIndex = 11
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.SaveAsToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(37, 20)
        Me.ToolStripMenuItem1.Text = "File"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.NewToolStripMenuItem.Text = "New"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteAllToolStripMenuItem, Me.LockToolStripMenuItem1, Me.UnlockZonesToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'DeleteAllToolStripMenuItem
        '
        Me.DeleteAllToolStripMenuItem.Name = "DeleteAllToolStripMenuItem"
        Me.DeleteAllToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.DeleteAllToolStripMenuItem.Text = "Delete All"
        '
        'LockToolStripMenuItem1
        '
        Me.LockToolStripMenuItem1.Name = "LockToolStripMenuItem1"
        Me.LockToolStripMenuItem1.Size = New System.Drawing.Size(128, 22)
        Me.LockToolStripMenuItem1.Text = "Lock All"
        '
        'UnlockZonesToolStripMenuItem
        '
        Me.UnlockZonesToolStripMenuItem.Name = "UnlockZonesToolStripMenuItem"
        Me.UnlockZonesToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.UnlockZonesToolStripMenuItem.Text = "Unlock All"
        '
        'FormatToolStripMenuItem
        '
        Me.FormatToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AlignToolStripMenuItem, Me.AutoAlignEdgesToolStripMenuItem, Me.CenterToolStripMenuItem, Me.SetVerticalSpacingToolStripMenuItem, Me.SetHorizontalSpacingToolStripMenuItem, Me.FillToolStripMenuItem, Me.StretchToEdgeToolStripMenuItem, Me.FillToolStripMenuItem1, Me.MatchSizeToBiggestToolStripMenuItem, Me.MoveToEdgeToolStripMenuItem, Me.SetSizeToolStripMenuItem, Me.Set169RatioToolStripMenuItem1})
        Me.FormatToolStripMenuItem.Name = "FormatToolStripMenuItem"
        Me.FormatToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.FormatToolStripMenuItem.Text = "Format"
        '
        'AlignToolStripMenuItem
        '
        Me.AlignToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LeftToolStripMenuItem, Me.RightToolStripMenuItem, Me.TopToolStripMenuItem1, Me.BottomToolStripMenuItem1})
        Me.AlignToolStripMenuItem.Name = "AlignToolStripMenuItem"
        Me.AlignToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.AlignToolStripMenuItem.Text = "Align"
        '
        'LeftToolStripMenuItem
        '
        Me.LeftToolStripMenuItem.Name = "LeftToolStripMenuItem"
        Me.LeftToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.LeftToolStripMenuItem.Text = "Left"
        '
        'RightToolStripMenuItem
        '
        Me.RightToolStripMenuItem.Name = "RightToolStripMenuItem"
        Me.RightToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.RightToolStripMenuItem.Text = "Right"
        '
        'TopToolStripMenuItem1
        '
        Me.TopToolStripMenuItem1.Name = "TopToolStripMenuItem1"
        Me.TopToolStripMenuItem1.Size = New System.Drawing.Size(114, 22)
        Me.TopToolStripMenuItem1.Text = "Top"
        '
        'BottomToolStripMenuItem1
        '
        Me.BottomToolStripMenuItem1.Name = "BottomToolStripMenuItem1"
        Me.BottomToolStripMenuItem1.Size = New System.Drawing.Size(114, 22)
        Me.BottomToolStripMenuItem1.Text = "Bottom"
        '
        'AutoAlignEdgesToolStripMenuItem
        '
        Me.AutoAlignEdgesToolStripMenuItem.Name = "AutoAlignEdgesToolStripMenuItem"
        Me.AutoAlignEdgesToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.AutoAlignEdgesToolStripMenuItem.Text = "Auto Align Edges"
        '
        'CenterToolStripMenuItem
        '
        Me.CenterToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HorizontalToolStripMenuItem, Me.VerticalToolStripMenuItem, Me.ToScreenToolStripMenuItem, Me.ToBackgroundZoneToolStripMenuItem})
        Me.CenterToolStripMenuItem.Name = "CenterToolStripMenuItem"
        Me.CenterToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.CenterToolStripMenuItem.Text = "Center"
        '
        'ToScreenToolStripMenuItem
        '
        Me.ToScreenToolStripMenuItem.Name = "ToScreenToolStripMenuItem"
        Me.ToScreenToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ToScreenToolStripMenuItem.Text = "To Screen"
        '
        'ToBackgroundZoneToolStripMenuItem
        '
        Me.ToBackgroundZoneToolStripMenuItem.Name = "ToBackgroundZoneToolStripMenuItem"
        Me.ToBackgroundZoneToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ToBackgroundZoneToolStripMenuItem.Text = "To Background Zone"
        '
        'SetVerticalSpacingToolStripMenuItem
        '
        Me.SetVerticalSpacingToolStripMenuItem.Name = "SetVerticalSpacingToolStripMenuItem"
        Me.SetVerticalSpacingToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.SetVerticalSpacingToolStripMenuItem.Text = "Equalize Vertical Spacing"
        Me.SetVerticalSpacingToolStripMenuItem.Visible = False
        '
        'SetHorizontalSpacingToolStripMenuItem
        '
        Me.SetHorizontalSpacingToolStripMenuItem.Name = "SetHorizontalSpacingToolStripMenuItem"
        Me.SetHorizontalSpacingToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.SetHorizontalSpacingToolStripMenuItem.Text = "Equalize Horizontal Spacing"
        Me.SetHorizontalSpacingToolStripMenuItem.Visible = False
        '
        'FillToolStripMenuItem
        '
        Me.FillToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LeftToolStripMenuItem2, Me.RightToolStripMenuItem2, Me.TopToolStripMenuItem3, Me.BottomToolStripMenuItem3})
        Me.FillToolStripMenuItem.Name = "FillToolStripMenuItem"
        Me.FillToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.FillToolStripMenuItem.Text = "Expand"
        '
        'LeftToolStripMenuItem2
        '
        Me.LeftToolStripMenuItem2.Name = "LeftToolStripMenuItem2"
        Me.LeftToolStripMenuItem2.Size = New System.Drawing.Size(114, 22)
        Me.LeftToolStripMenuItem2.Text = "Left"
        '
        'RightToolStripMenuItem2
        '
        Me.RightToolStripMenuItem2.Name = "RightToolStripMenuItem2"
        Me.RightToolStripMenuItem2.Size = New System.Drawing.Size(114, 22)
        Me.RightToolStripMenuItem2.Text = "Right"
        '
        'TopToolStripMenuItem3
        '
        Me.TopToolStripMenuItem3.Name = "TopToolStripMenuItem3"
        Me.TopToolStripMenuItem3.Size = New System.Drawing.Size(114, 22)
        Me.TopToolStripMenuItem3.Text = "Top"
        '
        'BottomToolStripMenuItem3
        '
        Me.BottomToolStripMenuItem3.Name = "BottomToolStripMenuItem3"
        Me.BottomToolStripMenuItem3.Size = New System.Drawing.Size(114, 22)
        Me.BottomToolStripMenuItem3.Text = "Bottom"
        '
        'StretchToEdgeToolStripMenuItem
        '
        Me.StretchToEdgeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LeftToolStripMenuItem1, Me.RightToolStripMenuItem1, Me.TopToolStripMenuItem2, Me.BottomToolStripMenuItem2})
        Me.StretchToEdgeToolStripMenuItem.Name = "StretchToEdgeToolStripMenuItem"
        Me.StretchToEdgeToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.StretchToEdgeToolStripMenuItem.Text = "Expand to Edge"
        '
        'LeftToolStripMenuItem1
        '
        Me.LeftToolStripMenuItem1.Name = "LeftToolStripMenuItem1"
        Me.LeftToolStripMenuItem1.Size = New System.Drawing.Size(114, 22)
        Me.LeftToolStripMenuItem1.Text = "Left"
        '
        'RightToolStripMenuItem1
        '
        Me.RightToolStripMenuItem1.Name = "RightToolStripMenuItem1"
        Me.RightToolStripMenuItem1.Size = New System.Drawing.Size(114, 22)
        Me.RightToolStripMenuItem1.Text = "Right"
        '
        'TopToolStripMenuItem2
        '
        Me.TopToolStripMenuItem2.Name = "TopToolStripMenuItem2"
        Me.TopToolStripMenuItem2.Size = New System.Drawing.Size(114, 22)
        Me.TopToolStripMenuItem2.Text = "Top"
        '
        'BottomToolStripMenuItem2
        '
        Me.BottomToolStripMenuItem2.Name = "BottomToolStripMenuItem2"
        Me.BottomToolStripMenuItem2.Size = New System.Drawing.Size(114, 22)
        Me.BottomToolStripMenuItem2.Text = "Bottom"
        '
        'FillToolStripMenuItem1
        '
        Me.FillToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LeftToolStripMenuItem3, Me.RightToolStripMenuItem3, Me.TopToolStripMenuItem4, Me.BottomToolStripMenuItem4, Me.AllToolStripMenuItem})
        Me.FillToolStripMenuItem1.Name = "FillToolStripMenuItem1"
        Me.FillToolStripMenuItem1.Size = New System.Drawing.Size(220, 22)
        Me.FillToolStripMenuItem1.Text = "Fill"
        '
        'LeftToolStripMenuItem3
        '
        Me.LeftToolStripMenuItem3.Name = "LeftToolStripMenuItem3"
        Me.LeftToolStripMenuItem3.Size = New System.Drawing.Size(114, 22)
        Me.LeftToolStripMenuItem3.Text = "Left"
        '
        'RightToolStripMenuItem3
        '
        Me.RightToolStripMenuItem3.Name = "RightToolStripMenuItem3"
        Me.RightToolStripMenuItem3.Size = New System.Drawing.Size(114, 22)
        Me.RightToolStripMenuItem3.Text = "Right"
        '
        'TopToolStripMenuItem4
        '
        Me.TopToolStripMenuItem4.Name = "TopToolStripMenuItem4"
        Me.TopToolStripMenuItem4.Size = New System.Drawing.Size(114, 22)
        Me.TopToolStripMenuItem4.Text = "Top"
        '
        'BottomToolStripMenuItem4
        '
        Me.BottomToolStripMenuItem4.Name = "BottomToolStripMenuItem4"
        Me.BottomToolStripMenuItem4.Size = New System.Drawing.Size(114, 22)
        Me.BottomToolStripMenuItem4.Text = "Bottom"
        '
        'AllToolStripMenuItem
        '
        Me.AllToolStripMenuItem.Name = "AllToolStripMenuItem"
        Me.AllToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.AllToolStripMenuItem.Text = "All"
        '
        'MatchSizeToBiggestToolStripMenuItem
        '
        Me.MatchSizeToBiggestToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SizeToBiggestToolStripMenuItem, Me.SizeToSmallestToolStripMenuItem, Me.WidthToBiggestToolStripMenuItem, Me.WidthToSmallestToolStripMenuItem, Me.HeightToBiggestToolStripMenuItem, Me.HeightToSmallestToolStripMenuItem})
        Me.MatchSizeToBiggestToolStripMenuItem.Name = "MatchSizeToBiggestToolStripMenuItem"
        Me.MatchSizeToBiggestToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.MatchSizeToBiggestToolStripMenuItem.Text = "Match"
        Me.MatchSizeToBiggestToolStripMenuItem.Visible = False
        '
        'SizeToBiggestToolStripMenuItem
        '
        Me.SizeToBiggestToolStripMenuItem.Name = "SizeToBiggestToolStripMenuItem"
        Me.SizeToBiggestToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.SizeToBiggestToolStripMenuItem.Text = "Size to Biggest"
        '
        'SizeToSmallestToolStripMenuItem
        '
        Me.SizeToSmallestToolStripMenuItem.Name = "SizeToSmallestToolStripMenuItem"
        Me.SizeToSmallestToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.SizeToSmallestToolStripMenuItem.Text = "Size to Smallest"
        '
        'WidthToBiggestToolStripMenuItem
        '
        Me.WidthToBiggestToolStripMenuItem.Name = "WidthToBiggestToolStripMenuItem"
        Me.WidthToBiggestToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.WidthToBiggestToolStripMenuItem.Text = "Width to Biggest"
        '
        'WidthToSmallestToolStripMenuItem
        '
        Me.WidthToSmallestToolStripMenuItem.Name = "WidthToSmallestToolStripMenuItem"
        Me.WidthToSmallestToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.WidthToSmallestToolStripMenuItem.Text = "Width to Smallest"
        '
        'HeightToBiggestToolStripMenuItem
        '
        Me.HeightToBiggestToolStripMenuItem.Name = "HeightToBiggestToolStripMenuItem"
        Me.HeightToBiggestToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.HeightToBiggestToolStripMenuItem.Text = "Height to Biggest"
        '
        'HeightToSmallestToolStripMenuItem
        '
        Me.HeightToSmallestToolStripMenuItem.Name = "HeightToSmallestToolStripMenuItem"
        Me.HeightToSmallestToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.HeightToSmallestToolStripMenuItem.Text = "Height to Smallest"
        '
        'MoveToEdgeToolStripMenuItem
        '
        Me.MoveToEdgeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LeftEdgeToolStripMenuItem, Me.RightEdgeToolStripMenuItem, Me.TopToolStripMenuItem, Me.BottomToolStripMenuItem})
        Me.MoveToEdgeToolStripMenuItem.Name = "MoveToEdgeToolStripMenuItem"
        Me.MoveToEdgeToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.MoveToEdgeToolStripMenuItem.Text = "Move to Edge"
        '
        'LeftEdgeToolStripMenuItem
        '
        Me.LeftEdgeToolStripMenuItem.Name = "LeftEdgeToolStripMenuItem"
        Me.LeftEdgeToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.LeftEdgeToolStripMenuItem.Text = "Left"
        '
        'RightEdgeToolStripMenuItem
        '
        Me.RightEdgeToolStripMenuItem.Name = "RightEdgeToolStripMenuItem"
        Me.RightEdgeToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.RightEdgeToolStripMenuItem.Text = "Right"
        '
        'TopToolStripMenuItem
        '
        Me.TopToolStripMenuItem.Name = "TopToolStripMenuItem"
        Me.TopToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.TopToolStripMenuItem.Text = "Top "
        '
        'BottomToolStripMenuItem
        '
        Me.BottomToolStripMenuItem.Name = "BottomToolStripMenuItem"
        Me.BottomToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.BottomToolStripMenuItem.Text = "Bottom"
        '
        'SetSizeToolStripMenuItem
        '
        Me.SetSizeToolStripMenuItem.Name = "SetSizeToolStripMenuItem"
        Me.SetSizeToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.SetSizeToolStripMenuItem.Text = "Set Size"
        Me.SetSizeToolStripMenuItem.Visible = False
        '
        'Set169RatioToolStripMenuItem1
        '
        Me.Set169RatioToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FixedWidthToolStripMenuItem, Me.FixedHeightToolStripMenuItem})
        Me.Set169RatioToolStripMenuItem1.Name = "Set169RatioToolStripMenuItem1"
        Me.Set169RatioToolStripMenuItem1.Size = New System.Drawing.Size(220, 22)
        Me.Set169RatioToolStripMenuItem1.Text = "Set 16:9 Ratio"
        '
        'FixedWidthToolStripMenuItem
        '
        Me.FixedWidthToolStripMenuItem.Name = "FixedWidthToolStripMenuItem"
        Me.FixedWidthToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.FixedWidthToolStripMenuItem.Text = "Fixed Width"
        '
        'FixedHeightToolStripMenuItem
        '
        Me.FixedHeightToolStripMenuItem.Name = "FixedHeightToolStripMenuItem"
        Me.FixedHeightToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.FixedHeightToolStripMenuItem.Text = "Fixed Height"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemProperties, Me.BringToFrontToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.LockToolStripMenuItem, Me.UnlockToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(151, 114)
        '
        'ToolStripMenuItemProperties
        '
        Me.ToolStripMenuItemProperties.Enabled = False
        Me.ToolStripMenuItemProperties.Name = "ToolStripMenuItemProperties"
        Me.ToolStripMenuItemProperties.Size = New System.Drawing.Size(127, 22)
        Me.ToolStripMenuItemProperties.Text = "Properties"
        Me.ToolStripMenuItemProperties.Visible = False
        '
        'BringToFrontToolStripMenuItem
        '
        Me.BringToFrontToolStripMenuItem.Name = "BringToFrontToolStripMenuItem"
        Me.BringToFrontToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.BringToFrontToolStripMenuItem.Text = "Bring To Front"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'LockToolStripMenuItem
        '
        Me.LockToolStripMenuItem.Name = "LockToolStripMenuItem"
        Me.LockToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.LockToolStripMenuItem.Text = "Lock"
        '
        'UnlockToolStripMenuItem
        '
        Me.UnlockToolStripMenuItem.Name = "UnlockToolStripMenuItem"
        Me.UnlockToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.UnlockToolStripMenuItem.Text = "Unlock"
        '
        'ToolboxImageList
        '
        Me.ToolboxImageList.ImageStream = CType(resources.GetObject("ToolboxImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolboxImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ToolboxImageList.Images.SetKeyName(0, "MediaPlayer.png")
        Me.ToolboxImageList.Images.SetKeyName(1, "Tuner.png")
        Me.ToolboxImageList.Images.SetKeyName(2, "font.png")
        Me.ToolboxImageList.Images.SetKeyName(3, "photo.png")
        Me.ToolboxImageList.Images.SetKeyName(4, "photos.png")
        Me.ToolboxImageList.Images.SetKeyName(5, "feed.png")
        Me.ToolboxImageList.Images.SetKeyName(6, "blank_panel.png")
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(12, 642)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 12
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'HorizontalToolStripMenuItem
        '
        Me.HorizontalToolStripMenuItem.Name = "HorizontalToolStripMenuItem"
        Me.HorizontalToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.HorizontalToolStripMenuItem.Text = "Horizontal"
        '
        'VerticalToolStripMenuItem
        '
        Me.VerticalToolStripMenuItem.Name = "VerticalToolStripMenuItem"
        Me.VerticalToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.VerticalToolStripMenuItem.Text = "Vertical"
        '
        'DialogLayoutDesigner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(813, 677)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "DialogLayoutDesigner"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Base Layout Designer"
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PCacheCanvas1 As UMD.HCIL.PiccoloX.Components.PCacheCanvas
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents PropertyGrid2 As System.Windows.Forms.PropertyGrid
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FormatToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AlignToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeftToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BottomToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetVerticalSpacingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetHorizontalSpacingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FillToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeftToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BottomToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StretchToEdgeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeftToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BottomToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FillToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeftToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BottomToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MatchSizeToBiggestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SizeToBiggestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SizeToSmallestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WidthToBiggestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WidthToSmallestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HeightToBiggestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HeightToSmallestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveToEdgeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeftEdgeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightEdgeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BottomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetSizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Set169RatioToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FixedWidthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FixedHeightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolboxImageList As System.Windows.Forms.ImageList
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents lblCanvasSize As System.Windows.Forms.Label
    Friend WithEvents LockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnlockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LockToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnlockZonesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoAlignEdgesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CenterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToBackgroundZoneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BringToFrontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HorizontalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerticalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
