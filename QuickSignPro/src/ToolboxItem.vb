' Base for toolbox entries. Subclasses supply a node container for a canvas and their own label,
' and can build that label with the shared helper, which stores the item on the label.
Imports UMD.HCIL.PiccoloX.Components

Public MustInherit Class ToolboxItem
    Protected mImage As Image
    Dim mLabel As String
    Dim mLBL As Label

    Public MustOverride Function CreateNodeContainer(ByVal canvas As PCacheCanvas) As NodeContainer
    Public MustOverride Function CreateToolBoxLabel() As Label

    Protected Function CreateDefaultToolboxLabel(ByVal text As String, ByVal img As Image) As Label
        mLBL = New Label
        mLBL.Text = "       " + text  ' pad so that there is a margin for the image
        mLBL.TextAlign = ContentAlignment.MiddleLeft
        mLBL.Image = img
        mLBL.ImageAlign = ContentAlignment.MiddleLeft
        mLBL.MinimumSize = New Drawing.Size(125, 25)

        ' Lets a handler that receives the label get back to its toolbox item.
        mLBL.Tag = Me
        CreateDefaultToolboxLabel = mLBL

    End Function

End Class
