''' <summary>
''' A selectable tile that shows three text lines and a preview image, with a background colour that
''' shows whether it is selected. A left-button press on the tile, its picture, or its first two
''' labels works through the ucMediaList held in the parent's Tag. That list updates the selection
''' according to Shift or Ctrl, and then a drag starts. GiveFeedback counts feedback events during
''' the drag. When DoDragDrop returns, that count decides how the selection is settled. Two items
''' count as the same media when their top labels match.
''' </summary>
Public Class ucMediaItem
    Private NotSelectedColor As Color = Color.Bisque
    Private SelectedColor As Color = Color.CadetBlue
    Private EventCount As Integer = 0
    Private DragStartCount As Integer = 0

    ''' <summary>
    ''' Setting this also repaints the background, so callers never set the colour themselves.
    ''' </summary>
    Public Property Selected() As Boolean
        Get
            Return bSelected
        End Get
        Set(ByVal value As Boolean)
            bSelected = value
            If bSelected Then
                BackColor = SelectedColor
            Else
                BackColor = NotSelectedColor
            End If
        End Set
    End Property
    Private bSelected As Boolean
    Private mFileSize As Int64

    Public Sub SetMediaItemData(ByVal topText As String, ByVal middleText As String, ByVal bottomText As String, ByVal pvi As Bitmap, ByVal Tag As Object)
        lblFileName.Text = topText
        lblSize.Text = middleText
        lblOptional.Text = bottomText
        PictureBox1.Image = pvi
        Me.Tag = Tag
    End Sub

    ''' <summary>
    ''' The copy shares the same Bitmap reference and Tag object, and it always starts unselected.
    ''' </summary>
    Public Function Clone() As ucMediaItem
        Dim newItem As New ucMediaItem
        newItem.lblFileName.Text = Me.lblFileName.Text
        newItem.lblSize.Text = Me.lblSize.Text
        newItem.lblOptional.Text = Me.lblOptional.Text
        newItem.mFileSize = Me.mFileSize
        newItem.PictureBox1.Image = Me.PictureBox1.Image
        newItem.Tag = Me.Tag
        newItem.BackColor = NotSelectedColor

        Return newItem
    End Function

    Public Sub New()
        InitializeComponent()

        BackColor = NotSelectedColor
        ' The child controls cover the tile, so their presses are sent to the same handler.
        ' lblOptional is not wired, so pressing it does nothing.
        AddHandler PictureBox1.MouseDown, AddressOf ucMediaItem_MouseDown
        AddHandler lblFileName.MouseDown, AddressOf ucMediaItem_MouseDown
        AddHandler lblSize.MouseDown, AddressOf ucMediaItem_MouseDown

    End Sub

    Private Sub ucMediaItem_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Resetting here makes the count at the end reflect only this drag.
        DragStartCount = 0

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Return
        End If

        If Not Parent.Tag Is Nothing Then
            Dim _mediaList As ucMediaList = Parent.Tag
            Dim _dragData As New ucMediaList.DragDropData
            _dragData.sourceFLP = Parent

            ' An item that is already selected keeps the current selection until the drag has
            ' finished.
            If Selected = False Then
                If My.Computer.Keyboard.ShiftKeyDown Then
                    _mediaList.ShiftDownSelect(Me)
                ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                    _mediaList.ControlKeySelect(Me)
                Else
                    _mediaList.SelectOne(Me)
                End If

                Refresh()
            End If

            Dim _DragEffectResult As DragDropEffects

            ' In copy mode all selected items travel as clones. Otherwise only this item travels.
            If _mediaList.CopyOnly Then
                Dim _nucMediaItem As ucMediaItem = Me.Clone

                _dragData.items = _mediaList.ClonedSelectedItems
                ' DoDragDrop blocks until the drop completes or is cancelled.
                _DragEffectResult = DoDragDrop(_dragData, DragDropEffects.All)
            Else
                _dragData.items = New List(Of ucMediaItem)
                _dragData.items.Add(Me)

                _DragEffectResult = DoDragDrop(_dragData, DragDropEffects.All)
            End If

            If My.Computer.Keyboard.ShiftKeyDown Then
                _mediaList.ShiftDownSelect(Me)
            ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                _mediaList.ControlKeySelect(Me)
            Else
                ' Reaching the cap of 5 feedback events is treated as a real drag, and it toggles
                ' this item. Fewer events, for example 2, collapse the selection to this item
                ' alone.
                If DragStartCount = DragStarted Then
                    _mediaList.ControlKeySelect(Me)
                Else
                    _mediaList.SelectOne(Me)
                End If

            End If

        End If

    End Sub

    Private Sub ucMediaItem_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragOver

    End Sub
    Private DragStarted As Integer = 5

    Private Sub ucMediaItem_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles MyBase.GiveFeedback
        If DragStartCount < DragStarted Then
            DragStartCount += 1
        End If
    End Sub

    Private Sub ucMediaItem_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter

    End Sub

    ''' <summary>
    ''' The argument must be a ucMediaItem. Only the top label text is compared.
    ''' </summary>
    Public Function IsSameMedia(ByVal obj As Object) As Boolean
        Dim temp As ucMediaItem = obj
        If temp.lblFileName.Text = Me.lblFileName.Text Then
            Return True
        End If
        Return False
    End Function

End Class
