' A modal dialog that lets the user replace the preview image of one video row. ShowDialog(dgv)
' records the first selected row and the grid, and Load shows that row's stored preview from
' PreviewManager. GeneratePreviews asks PreviewManager for batches of temporary images and shows
' them as clickable thumbnails; clicking one makes it the pending choice. OK saves a changed
' choice by assigning the temp file as the preview, writing the returned name into the row and
' applying the grid's changes to the database. pbNewPreview's Image and Tag carry the pending
' choice between these handlers.
Imports System.Windows.Forms

Public Class DialogPreviewGenerate

    ''' <summary>
    ''' Batches are numbered 0 to 8; when the count reaches this value it wraps to 0 and generation
    ''' is disabled.
    ''' </summary>
    Private Const MAX_PREVIEW_SET_INDEX As Integer = 9
    Private mFileName As String
    Private mPreviewSource As String
    Private mDR As DataRow
    Private mDGV As DGVVideos
    Private mPreviewSet As Integer


    ''' <summary>
    ''' Set as the Tag of each generated thumbnail and copied to pbNewPreview on click, so OK knows
    ''' which temp file to assign.
    ''' </summary>
    Private Class PictureBoxTag
        Public tempIndex As Integer
        Public tempFileName As String
    End Class

    Public Property FileName() As String
        Get
            Return mFileName
        End Get
        Set(ByVal value As String)
            mFileName = value
        End Set
    End Property

    Public Property PreviewSource() As String
        Get
            Return mPreviewSource
        End Get

        Set(ByVal value As String)
            mPreviewSource = value
        End Set
    End Property


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim pm As PreviewManager = PreviewManager.Instance
        ' Reference comparison: if no thumbnail was picked, or the current preview was clicked
        ' again, nothing is saved.
        If pbCurrentPreview.Image Is pbNewPreview.Image Then
        Else
            Dim tag As PictureBoxTag = pbNewPreview.Tag
            ' An empty result is treated as failure.
            Dim previewFileName As String = pm.AssignTempPreview(tag.tempFileName)
            If previewFileName.Length > 0 Then
                'update db & dgv
                mDR.Item(11) = previewFileName
                ' Column 11 holds the preview name, the same value Load passes to GetPreview.
                Dim dtErrMsg As String = ""
                If mDGV.CCMDT.ApplyChangesToDB(dtErrMsg) = False Then
                    MessageBox.Show(dtErrMsg)
                End If
            Else
                MessageBox.Show("Unable to save preview")
            End If
        End If

        ' The dialog returns OK even when saving failed.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogPreviewGenerate_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim pm As PreviewManager = PreviewManager.Instance
        ' Relies on mDR having been set by the ShowDialog(dgv) overload.
        pbCurrentPreview.Image = pm.GetPreview(mDR.Item(11))
        ' Both boxes share one Image object until a thumbnail is chosen, which is what OK tests.
        pbNewPreview.Image = pbCurrentPreview.Image
        ClearPreviewBoxes()
        mPreviewSet = 0
        btnGeneratePreviews.Text = "Generate Previews"
        btnGeneratePreviews.Enabled = True
    End Sub

    'must have a single row selected
    Overloads Function ShowDialog(ByVal dgv As DGVVideos) As System.Windows.Forms.DialogResult
        ' Only the first selected row is used; with none, Abort is returned and the form is never
        ' shown.
        Dim drList As List(Of DataRow) = dgv.GetSelectedRows
        If drList.Count <> 0 Then
            mDR = drList(0)
        Else
            Return Windows.Forms.DialogResult.Abort
        End If
        mDGV = dgv
        Return Me.ShowDialog
    End Function

    Private Sub btnGeneratePreviews_Click(sender As System.Object, e As System.EventArgs) Handles btnGeneratePreviews.Click
        GeneratePreviews()
    End Sub

    'pb click 
    Private Sub PictureBoxClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim pb As PictureBox = sender
        Dim tag As PictureBoxTag = pb.Tag
        pbNewPreview.Image = pb.Image
        pbNewPreview.Tag = tag

    End Sub


    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        ClearPreviewBoxes()
        ' mPreviewSet is not reset here, so the next batch continues the numbering.
        btnGeneratePreviews.Enabled = True
    End Sub

    ''' <summary>
    ''' The controls are copied out before Clear so they can be disposed after removal. The image
    ''' now shown in pbNewPreview is kept alive.
    ''' </summary>
    Private Sub ClearPreviewBoxes()
        Dim boxes As New List(Of Control)
        For Each c As Control In FlowLayoutPanel1.Controls
            boxes.Add(c)
        Next
        FlowLayoutPanel1.Controls.Clear()
        For Each c As Control In boxes
            Dim pb As PictureBox = TryCast(c, PictureBox)
            If pb IsNot Nothing AndAlso pb.Image IsNot Nothing AndAlso pb.Image IsNot pbNewPreview.Image Then
                pb.Image.Dispose()
            End If
            c.Dispose()
        Next
    End Sub

    Private Sub pbCurrentPreview_Click(sender As Object, e As System.EventArgs) Handles pbCurrentPreview.Click
        ' Makes the stored preview the pending choice again, so OK will save nothing.
        pbNewPreview.Image = pbCurrentPreview.Image
        pbNewPreview.Tag = pbCurrentPreview.Tag
    End Sub


    Private Sub GeneratePreviews()
        Dim pm As PreviewManager = PreviewManager.Instance
        ' Column 1 is the source passed to the generator, and mPreviewSet selects the batch. An
        ' empty list disables the button until Clear.
        Dim tempFiles As List(Of String) = pm.GeneratePreviews(mDR.Item(1), mPreviewSet)
        If tempFiles.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Failed to generate previews. Check previewer paths in Main->Setup", "")
            btnGeneratePreviews.Enabled = False
            Exit Sub
        End If
        For Each tpFile As String In tempFiles
            Dim pbTag As New PictureBoxTag
            pbTag.tempFileName = tpFile
            Dim pb As New PictureBox
            pb.SizeMode = PictureBoxSizeMode.AutoSize
            pb.BackgroundImageLayout = ImageLayout.Center
            pb.Tag = pbTag
            AddHandler pb.Click, AddressOf PictureBoxClick
            ' A 32-bit copy: Mono's PictureBox leaves the 24-bit JPEG frame blank when added at run time.
            pb.Image = New Bitmap(pm.GetTempPreview(tpFile))
            FlowLayoutPanel1.Controls.Add(pb)
        Next
        ' Example: the batch with index 8 raises the count to 9, so it wraps to 0 and the button
        ' is disabled after nine batches.
        mPreviewSet = mPreviewSet + 1
        If mPreviewSet = 1 Then
            btnGeneratePreviews.Text = "Generate More Previews"
        End If
        If mPreviewSet = MAX_PREVIEW_SET_INDEX Then
            mPreviewSet = 0
            btnGeneratePreviews.Enabled = False
        End If
    End Sub
End Class
