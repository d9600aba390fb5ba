' Two toolbox entries, each pairing a keyed icon and label text with a factory for its node
' container.
Option Strict On
Public Class TBI_LayoutPanel
   Inherits ToolboxItem

   Public Sub New()
      MyBase.New()
      ' The icon is looked up by key in the shared image list, so this name must match an image
      ' added there.
      mImage = DialogLayoutDesigner.ToolboxImageList.Images("blank_panel.png")
   End Sub

   Public Overrides Function CreateToolBoxLabel() As System.Windows.Forms.Label
      Return Me.CreateDefaultToolboxLabel("Assignable Zone", mImage)
   End Function

   ''' <summary>
   ''' Each call builds a new container tied to the given canvas.
   ''' </summary>
   Public Overrides Function CreateNodeContainer(ByVal canvas As UMD.HCIL.PiccoloX.Components.PCacheCanvas) As NodeContainer
      Return New NCLayoutPanel(canvas)

   End Function
End Class

Public Class TBI_VideoZone
   Inherits ToolboxItem

   Public Sub New()
      MyBase.New()
      mImage = DialogLayoutDesigner.ToolboxImageList.Images("MediaPlayer.png")
   End Sub

   Public Overrides Function CreateToolBoxLabel() As System.Windows.Forms.Label
      Return Me.CreateDefaultToolboxLabel("Video Zone", mImage)
   End Function

   Public Overrides Function CreateNodeContainer(ByVal canvas As UMD.HCIL.PiccoloX.Components.PCacheCanvas) As NodeContainer
      Return New NCVideoZone(canvas)

   End Function
End Class
