' Provides the modal dialog that edits a list of file paths held in a list box. Edit fills one
' shared form instance from the incoming PlaylistFiles and shows it modally. On OK it reads the
' paths back into a new PlaylistFiles. Each entry is a PlaylistItem that keeps the full path,
' while the cbFullPath check box decides whether entries display as full paths or as file names
' only. Buttons add files through a file dialog, remove the selected entries or clear the list.
Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.IO

Public Class DialogPlayListProperty
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' One form instance serves every Edit call, so each call must replace the previous contents
    ''' through SetPlayList.
    ''' </summary>
    Shared Form As New DialogPlayListProperty

    ''' <summary>
    ''' A list box entry: FullPath is what goes back to the caller, and ToString chooses what the
    ''' box displays, for example "C:\clips\intro.mp4" shows as "intro.mp4" under
    ''' FORMAT_FILENAME_ONLY.
    ''' </summary>
    Private Class PlaylistItem
        Public Const FORMAT_FULL As Integer = 0
        Public Const FORMAT_FILENAME_ONLY As Integer = 1

        Private sFormat As Integer
        Private mFullPath As String
        Private mFilename As String

        Sub New(ByVal FullPath As String)
            mFullPath = FullPath
            mFilename = System.IO.Path.GetFileName(FullPath)
            sFormat = FORMAT_FULL
        End Sub

        Public ReadOnly Property FullPath() As String
            Get
                Return mFullPath
            End Get
        End Property

        Public ReadOnly Property FileName() As String
            Get
                Return mFilename
            End Get
        End Property

        Public Property ToStringFormat() As Integer
            Get
                Return sFormat
            End Get
            Set(ByVal value As Integer)
                sFormat = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Select Case sFormat
                Case FORMAT_FULL
                    Return FullPath
                Case FORMAT_FILENAME_ONLY
                    Return FileName
                ' Any format value other than the two constants falls back to the full path.
                Case Else
                    Return FullPath
            End Select
        End Function
    End Class

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The DialogResult set before Close is the value that ShowDialog returns inside Edit.
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Starts the Property Editor with the list entries of InputValue.PlaylistFiles.
    ''' </summary>
    ''' <param name="InputValue"></param>
    ''' <param name="Title"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function Edit(ByVal InputValue As PlaylistFiles, ByVal Title As String) As PlaylistFiles
        Form.Text = Title
        Form.SetPlayList(InputValue.Value)
        ' Cancel or closing the window returns the original object, so the caller sees no change.
        ' OK returns a new wrapper, which gives the grid a different reference to store.
        Dim mResult As DialogResult = Form.ShowDialog()
        If mResult = System.Windows.Forms.DialogResult.OK Then
            Return New PlaylistFiles(Form.PlaylistFiles)
        Else
            Return InputValue
        End If
    End Function

    Public Property PlaylistFiles() As List(Of String)
        Get
            Return GetPlayList()
        End Get
        Set(ByVal value As List(Of String))
            SetPlayList(value)
        End Set
    End Property

    Private Sub btnAddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFiles.Click
        Using mDialog As New OpenFileDialog
        Dim mFileList As New List(Of String)

        mDialog.Multiselect = True
        ' Cancelling the file dialog leaves the list untouched, and Exit Sub inside Using still
        ' disposes the dialog.
        If mDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        For Each pfile As String In mDialog.FileNames
            AddListBoxItem(pfile)
        Next
        End Using
    End Sub

    Private Sub AddListBoxItem(ByVal FullFilePath As String)
        Dim mItem As New PlaylistItem(FullFilePath)
        ' The display format comes from the check box at the moment the item is added.
        If Me.cbFullPath.Checked Then
            mItem.ToStringFormat = PlaylistItem.FORMAT_FULL
        Else
            mItem.ToStringFormat = PlaylistItem.FORMAT_FILENAME_ONLY
        End If
        Me.DragDropListBox1.Items.Add(mItem)
    End Sub

    Public Sub SetPlayList(ByVal plo As List(Of String))
        Dim pfo As String
        ' Clearing first keeps entries from an earlier Edit call on the shared form from carrying
        ' over.
        Me.DragDropListBox1.Items.Clear()
        For Each pfo In plo
            AddListBoxItem(pfo)
        Next
    End Sub

    ''' <summary>
    ''' Returns the current Playlist as List(string)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPlayList() As List(Of String)
        Dim pData As New List(Of String)
        Dim plo As PlaylistItem

        ' Paths come back in the current list box order and always as full paths, whatever the
        ' display format; every entry must be a PlaylistItem for this loop's conversion.
        For Each plo In Me.DragDropListBox1.Items
            pData.Add(plo.FullPath)
        Next

        Return pData
    End Function

    ''' <summary>
    ''' Deletes all Items from the Playlist
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAll.Click
        Me.DragDropListBox1.Items.Clear()
    End Sub

    ''' <summary>
    ''' Deletes all selected Items from the Playlist
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDeleteSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteSelected.Click
        Dim mListToDelete As New List(Of Object)

        ' Selected items are copied first, because removing from Items while enumerating
        ' SelectedItems would change that collection during the loop.
        For Each pfo As Object In Me.DragDropListBox1.SelectedItems
            mListToDelete.Add(pfo)
        Next

        For Each pfo As Object In mListToDelete
            DragDropListBox1.Items.Remove(pfo)
        Next
    End Sub

    ''' <summary>
    ''' Sets the Option for every Item in the Playlist
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cbFullPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFullPath.Click
        ' The upper bound is Count - 1, so 3 items give mList(2) with indices 0 to 2. With no
        ' items the array is empty and the loop does not run.
        Dim mList(Me.DragDropListBox1.Items.Count - 1) As Object

        For i As Integer = 0 To Me.DragDropListBox1.Items.Count - 1
            If Me.cbFullPath.Checked Then
                ' Items returns Object, so ToStringFormat is reached by late binding, which relies
                ' on each entry being a PlaylistItem.
                DragDropListBox1.Items(i).ToStringFormat = PlaylistItem.FORMAT_FULL
            Else
                DragDropListBox1.Items(i).ToStringFormat = PlaylistItem.FORMAT_FILENAME_ONLY
            End If
            mList(i) = DragDropListBox1.Items(i)
        Next
        ' The box is emptied and refilled with the same objects so that it reads each item's
        ' ToString text again under the new format.
        DragDropListBox1.Items.Clear()
        DragDropListBox1.Items.AddRange(mList)
    End Sub
End Class
