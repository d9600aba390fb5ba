Imports CCMServerLib

Public Class ucExtendedMediaItem

    Dim NotSelectedColor As Color = Color.Bisque
    Dim SelectedColor As Color = Color.CadetBlue

    Dim EventCount As Integer = 0
    Dim DragStartCount As Integer = 0
    Dim mFileSize As Long

    ''' <summary>
    ''' Threshold for GiveFeedback calls. The count only reaches 5 when a drag actually ran.
    ''' </summary>
    Dim DragStarted As Integer = 5

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' set selected color to default
        Me.BackColor = NotSelectedColor

        ' need to assign same events to all other controls so they can all be used to select the item.
        ' this can make for some sensative controls so don't have too small a margin otherwise too sensative.
        AddHandler PictureBox1.MouseDown, AddressOf Me.ucExtendedMediaItem_MouseDown
        ' lblOptional is not wired, so clicking it does not select the item.
        AddHandler lblFileName.MouseDown, AddressOf Me.ucExtendedMediaItem_MouseDown
        AddHandler lblSize.MouseDown, AddressOf Me.ucExtendedMediaItem_MouseDown

    End Sub

    ''' <summary>
    ''' Set selection through this property rather than bSelected, so the background colour stays in
    ''' step.
    ''' </summary>
    Public Property Selected() As Boolean
        Set(ByVal value As Boolean)
            bSelected = value
            If bSelected Then
                Me.BackColor = SelectedColor
            Else
                Me.BackColor = NotSelectedColor
            End If
        End Set
        Get
            Return bSelected
        End Get
    End Property
    Dim bSelected As Boolean


    Public Sub SetMedia(ByVal fname As String, ByVal fsize As Long, ByVal optionalText As String, ByVal pvi As Bitmap, ByVal Tag As Object)
        Me.lblFileName.Text = fname
        ' The label shows formatted text, while mFileSize keeps the raw byte count.
        Me.lblSize.Text = Utilities.FormatBigNumber(fsize)
        Me.lblOptional.Text = optionalText
        Me.mFileSize = fsize
        Me.PictureBox1.Image = pvi
        Me.Tag = Tag
    End Sub

    Public Function Clone() As ucExtendedMediaItem
        Dim ue As New ucExtendedMediaItem
        ue.lblFileName.Text = Me.lblFileName.Text
        ue.lblSize.Text = Me.lblSize.Text
        ue.lblOptional.Text = Me.lblOptional.Text
        ue.mFileSize = Me.mFileSize
        ue.PictureBox1.Image = Me.PictureBox1.Image
        ue.Tag = Me.Tag
        ' A clone starts unselected. Image and Tag are the same references as in the source item.
        ue.BackColor = NotSelectedColor

        Return ue

    End Function

    Private Sub ucExtendedMediaItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' check card selection on mouse down

        DragStartCount = 0

        ' Parent.Tag must hold the owning ucExtendedMediaList. Without it, a mouse down is
        ' ignored.
        If Not Me.Parent.Tag Is Nothing Then
            Dim ucEML As ucExtendedMediaList = Me.Parent.Tag

            Dim dddata As New ucExtendedMediaList.DragDropData
            dddata.sourceFLP = Me.Parent

            If Me.Selected = False Then
                ' must select if not already selected
                If ucEML.MultiSelect Then
                    If My.Computer.Keyboard.ShiftKeyDown Then
                        ucEML.ShiftDownSelect(Me)
                    ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                        ucEML.ControlKeySelect(Me)
                    Else
                        ucEML.SelectOne(Me)
                    End If
                    Me.Refresh()
                Else
                    ' must select if not already selected
                    ucEML.SelectOne(Me)
                    Me.Refresh()
                End If
            End If


            Dim de As DragDropEffects
            ' CopyOnly drags clones of every selected item and leaves the originals in place.
            ' Otherwise only this item is dragged, even when several are selected.
            If ucEML.CopyOnly Then
                Dim ume As ucExtendedMediaItem = Me.Clone
                dddata.items = ucEML.ClonedSelectedItems
                ' DoDragDrop blocks until the drop or cancel, so the selection below runs after
                ' the drag ends.
                de = Me.DoDragDrop(dddata, DragDropEffects.All)
            Else
                dddata.items = New List(Of ucExtendedMediaItem)
                dddata.items.Add(Me)
                de = Me.DoDragDrop(dddata, DragDropEffects.All)
            End If

            If My.Computer.Keyboard.ShiftKeyDown Then
                ucEML.ShiftDownSelect(Me)
            ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                ucEML.ControlKeySelect(Me)
            Else
                ' DragStartCount was reset at mouse down. It equals DragStarted only after at
                ' least five feedback calls.
                If DragStartCount = DragStarted Then
                    ' then there actually was a drag start
                    ucEML.ControlKeySelect(Me)
                Else
                    ' else no drag started
                    ucEML.SelectOne(Me)
                End If
            End If

        End If

    End Sub


    Private Sub ucExtendedMediaItem_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
    End Sub

    Private Sub ucExtendedMediaItem_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles Me.GiveFeedback
        ' don't do anything on button down or this is always called
        ' try setting a threshold for calling this to see if a drag actually starts

        If DragStartCount < DragStarted Then
            ' Capped at DragStarted so the equality test after the drag still holds.
            DragStartCount += 1
        End If

    End Sub

    Private Sub ucExtendedMediaItem_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

    End Sub

    ''' <summary>
    ''' Only file name text is compared, and size and Tag are ignored. obj must be a
    ''' ucExtendedMediaItem.
    ''' </summary>
    Function IsSameMedia(ByVal obj As Object) As Boolean
        Dim pckup2 As ucExtendedMediaItem = obj
        If pckup2.lblFileName.Text = Me.lblFileName.Text Then
            IsSameMedia = True
        Else
            IsSameMedia = False
        End If
    End Function


End Class
