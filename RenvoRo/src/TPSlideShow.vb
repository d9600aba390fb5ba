' Shows a list of image files as a slide show. Its settings (the file list, an interval in
' milliseconds and a resize flag) live in the base class's option store behind typed properties.
' Each output method first converts the panel's stored position and size through a CoordConvert.
' It then builds its own target: a PictureBox on a form or control, a WPCSlideShow component on a
' web page, or a single image panel on a GraphicsPanel. AddToForm or AddToControl must run before
' Activate, because Activate only fills the PictureBox they save, and it loads just the first list
' entry.
Imports System.Windows.Forms
Imports System.Drawing

Public Class TPSlideShow
    Inherits TemplatePanel

#Region "Configurable Options"
    ''' <summary>
    ''' Option keys: each member's name, through ToString, is the key string in the option store, so
    ''' renaming a member changes the stored key.
    ''' </summary>
    Private Enum Opts
        image_list
        timer_ms
        resize_image
    End Enum

    Public Property Image_List() As List(Of String)
        Get
            Return GetOptionList(Opts.image_list.ToString)
        End Get
        Set(ByVal value As List(Of String))
            SetOptionList(Opts.image_list.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' Interval in milliseconds, stored as text and converted to Integer on read, so the default
    ''' "20500" reads back as 20500.
    ''' </summary>
    Public Property TimerMS() As Integer
        Get
            Return GetOption(Opts.timer_ms.ToString)
        End Get
        Set(ByVal value As Integer)
            SetOption(Opts.timer_ms.ToString, value)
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
    ''' <summary>
    ''' Picture box made by the latest AddToForm or AddToControl call; Activate draws into it and
    ''' returns at once while it is Nothing.
    ''' </summary>
    Private mPB As PictureBox = Nothing
    Public Sub New()
        '  Info that goes with this class
        Dim t As Type = GetType(TPSlideShow)
        mTPanelType = t.AssemblyQualifiedName     ' If you add a class, update this line

        ' Default options: can be changed by user
        SetOption(Opts.image_list.ToString, "")     ' no list
        SetOption(Opts.timer_ms.ToString, "20500")  ' 20 seconds, 500 ms
        SetOption(Opts.resize_image.ToString, "True")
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
        ' Kept so that a later Activate call can load the first image into this box.
        mPB = pb

        ' Add new controls to form
        form.Controls.Add(pb)
        Exit Sub

    End Sub

    Public Overrides Sub Activate()
        If IsNothing(mPB) Then Return   ' do nothing if no picture box made
        Dim lst As List(Of String) = Image_List
        ' An empty list or an empty first name leaves the box as it is; only the first entry is
        ' ever loaded here.
        If lst.Count = 0 Then Exit Sub
        Dim fname As String = lst(0)
        If fname.Length = 0 Then Exit Sub
        Try
            Dim bm As Image = Bitmap.FromFile(fname)
            ' The new image is assigned before the old one is disposed, so the box never holds a
            ' disposed image; if loading throws, the previous image stays shown.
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

        Dim srr As New WPCSlideShow
        srr.Name = WebSafeName(mName)
        srr.Width = sz.Width
        srr.Height = sz.Height
        srr.TopY = ptf.Y
        srr.LeftX = ptf.X
        ' The web component gets the interval and the whole list, so the slide timing there comes
        ' from these values.
        srr.TimerMS = Me.TimerMS
        srr.Image_List = Me.Image_List
        srr.BackgroundColor = Me.BackgroundColor
        srr.ResizeToFit = Me.ResizeToFit

        wPage.AddComponent(srr)
        Exit Sub

    End Sub
#End Region

#Region "Activating this panel to build a projection file"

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
        mPB = pb

        ' Add new controls to control
        ctrl.Controls.Add(pb)
        Exit Sub
    End Sub

    Public Overrides Function ExternalFileList() As System.Collections.Generic.List(Of String)
        Dim xfl As New List(Of String)
        ' GetRange over the full count returns a new list, so a caller can change it without
        ' altering the stored option.
        xfl = Image_List.GetRange(0, Image_List.Count)
        Return xfl
    End Function

    Public Overrides Sub AddToGraphicsPanel(ByVal gp As RenvoRo.GraphicsPanel, ByVal cc As RenvoRo.CoordConvert)
        ' Get info on locations, sizes
        Dim sz As Size, ptf As Point
        ptf.X = cc.ConvertLeftX(mXloc, mMargin)
        ptf.Y = cc.ConvertTopY(mYloc, mMargin)
        sz.Width = cc.ConvertWidth(mWidth, mMargin)
        sz.Height = cc.ConvertHeight(mHeight, mMargin)

        ' open the first file in the list for now
        Dim bm As Bitmap = Nothing
        Try
            ' With an empty list the index throws; the exception is caught and bm stays Nothing,
            ' so AddImagePanel is called with no bitmap.
            bm = New Bitmap(Image_List(0))
        Catch ex As Exception
            ' do nothing
        End Try
        Dim resize As GraphicsPanel.imageResizeMode
        ' ResizeToFit maps to width-and-height scaling; otherwise the image is passed with no
        ' resizing.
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

        ' Each name is looked up by exact key; names not in the table are kept, and order and
        ' duplicates are preserved. Reassigning the loop variable only affects what is added to
        ' the new list.
        For Each fname As String In Image_List
            If KeyTable.ContainsKey(fname) Then
                fname = KeyTable(fname)
            End If
            xfl.Add(fname)
        Next
        ' Assigning the property writes the whole rebuilt list back to the option store in one
        ' step.
        Image_List = xfl
    End Sub
#End Region

End Class
