' Shows one image file. The file path and a resize flag are held in the base class's option store
' behind typed properties. Each output method converts the stored position and size through a
' CoordConvert, then builds a PictureBox, a WPCCenteredStaticImage web component, or an image
' panel on a GraphicsPanel. AddToForm creates an empty box that Activate fills later, while
' AddToControl loads the image at once. ExternalFileList reports the path and
' SubsituteExternalReferences rewrites it through a lookup table.
Imports System.Windows.Forms
Imports System.Drawing

Public Class TPStaticImage
    Inherits TemplatePanel

#Region "Configurable Options"
    ''' <summary>
    ''' Option keys: each member's ToString text is the key used in the option store.
    ''' </summary>
    Private Enum Opts
        image_file
        resize_image
    End Enum

    Public Property ImageFile() As String
        Get
            Return GetOption(Opts.image_file.ToString)
        End Get
        Set(ByVal value As String)
            SetOption(Opts.image_file.ToString, value)
        End Set
    End Property

    Public Property ResizeToFit() As Boolean
        Get
            Return GetOption(Opts.resize_image.ToString)
        End Get
        Set(ByVal value As Boolean)
            SetOption(Opts.resize_image.ToString, value)
        End Set
    End Property
#End Region

#Region "Construction"
    Public Sub New()
        '  Info that goes with this class
        Dim t As Type = GetType(TPStaticImage)
        mTPanelType = t.AssemblyQualifiedName     ' If you add a class, update this line

        ' Default options: can be changed by user
        SetOption(Opts.image_file.ToString, "")    ' no filename set
        ' CStr(True) stores the text "True", which the ResizeToFit getter reads back as True.
        SetOption(Opts.resize_image.ToString, CStr(True))   ' resize image to fit
    End Sub
#End Region

#Region "Activating this panel type"
    Public Overrides Sub AddToForm(ByVal form As System.Windows.Forms.Form, ByVal cc As CoordConvert)
        ' Get info on locations, sizes
        Dim sz As Size, ptf As Point
        ptf.X = cc.ConvertLeftX(mXloc, mMargin)
        ptf.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)


        '  Create controls
        Dim pb As New PictureBox
        pb.Location = ptf
        pb.Size = sz
        pb.Name = ControlSafeName(mName)
        pb.TabIndex = 1
        pb.TabStop = False
        pb.BackColor = BackgroundColor
        ' Saved so Activate can fill this box, since AddToForm itself loads no image.
        mPB = pb

        ' Add new controls to form
        form.Controls.Add(pb)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Set by AddToForm or AddToControl; Activate does nothing while it is Nothing.
    ''' </summary>
    Private mPB As PictureBox = Nothing
    Public Overrides Sub Activate()
        If IsNothing(mPB) Then Return   ' do nothing if no picture box made
        ' Reads the raw option, the same value the ImageFile property returns; an empty path means
        ' nothing to show.
        Dim fname As String = GetOption(Opts.image_file.ToString)
        If fname.Length = 0 Then Exit Sub
        Try
            Dim bm As Image = Bitmap.FromFile(fname)
            ' The old image is released only after the box holds the new one; any load failure is
            ' swallowed and the current image stays.
            Dim oldImage As Image = mPB.Image
            mPB.Image = bm
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch ex As Exception
            ' do nothing
        End Try
    End Sub
#End Region

#Region "Activating this in a website"
    Public Overrides Sub AddToWebPage(ByVal wPage As ZENVAFENWebPage, ByVal cc As CoordConvert)
        ' Get info on locations, sizes
        Dim sz As Size, ptf As Point
        ptf.X = cc.ConvertLeftX(mXloc, mMargin)
        ptf.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim srr As New WPCCenteredStaticImage
        srr.Name = WebSafeName(mName)
        srr.Width = sz.Width
        srr.Height = sz.Height
        srr.TopY = ptf.Y
        srr.LeftX = ptf.X
        srr.ImageFile = Me.ImageFile
        srr.BackgroundColor = Me.BackgroundColor
        srr.ResizeToFit = Me.ResizeToFit

        wPage.AddComponent(srr)
        Exit Sub

    End Sub
#End Region

#Region "Activating this panel to build a data projection file"
    Public Overrides Sub AddToControl(ByVal ctrl As System.Windows.Forms.Control, ByVal cc As CoordConvert)
        ' Get info on locations, sizes
        Dim sz As Size, ptf As Point
        ptf.X = cc.ConvertLeftX(mXloc, mMargin)
        ptf.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)

        '  Create controls
        Dim pb As New PictureBox
        pb.Location = ptf
        pb.Size = sz
        pb.Name = ControlSafeName(mName)
        pb.TabIndex = 1
        pb.TabStop = False
        pb.BackColor = BackgroundColor
        ' With ResizeToFit the image is stretched to fill the box regardless of its proportions;
        ' otherwise Zoom scales it to fit while keeping its aspect ratio.
        If ResizeToFit Then
            pb.SizeMode = PictureBoxSizeMode.StretchImage
        Else
            pb.SizeMode = PictureBoxSizeMode.Zoom
        End If
        ' An empty or unreadable path makes the Bitmap constructor throw; it is caught and the box
        ' is added without an image.
        Try
            pb.Image = New Bitmap(ImageFile)
        Catch ex As Exception
            'do nothing
        End Try

        mPB = pb

        'add new controls to control
        ctrl.Controls.Add(pb)
    End Sub

    Public Overrides Function ExternalFileList() As System.Collections.Generic.List(Of String)
        Dim xfl As New List(Of String)
        ' An empty path adds nothing, so the list is either empty or holds exactly one entry.
        If ImageFile.Length <> 0 Then xfl.Add(ImageFile)
        Return xfl
    End Function

    Public Overrides Sub AddToGraphicsPanel(ByVal gp As RenvoRo.GraphicsPanel, ByVal cc As RenvoRo.CoordConvert)

        ' Get info on locations, sizes
        Dim sz As Size, ptf As Point
        ptf.X = cc.ConvertLeftX(mXloc, mMargin)
        ptf.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)

        Dim bm As Bitmap = Nothing
        Try
            ' On failure bm stays Nothing and AddImagePanel is still called with it.
            bm = New Bitmap(ImageFile)
        Catch ex As Exception
            ' just leave bm as Nothing
        End Try

        Dim resize As GraphicsPanel.imageResizeMode
        If ResizeToFit Then
            resize = GraphicsPanel.imageResizeMode.width_and_height
        Else
            resize = GraphicsPanel.imageResizeMode.none
        End If
        gp.AddImagePanel(ptf.X, ptf.Y, sz.Width, sz.Height, bm, resize, GraphicsPanel.imageAlign.center, BackgroundColor)

    End Sub
    Public Overrides Sub SubsituteExternalReferences(ByVal KeyTable As System.Collections.Generic.Dictionary(Of String, String))
        ' all references will be replaced

        Dim xfl As New List(Of String)
        ' An empty path is skipped, and a path not found in the table is left unchanged.
        If ImageFile.Length <> 0 Then
            If KeyTable.ContainsKey(ImageFile) Then
                ImageFile = KeyTable(ImageFile)
            End If
        End If

    End Sub
#End Region

    
End Class
