' A modal picker that lists a full-screen entry plus one entry per template row, each with a
' thumbnail, and hands the chosen entry's name back to the caller. Callers use the shared
' ShowLayoutPicker, which stores the initial name on one shared form instance before showing it.
' The Load handler then rebuilds the list and preselects the template whose name matches. Each
' list item carries a TagObject, and its filename field is the value returned to the caller.
Imports EvlaLia
Imports System.IO
Imports CodeProject.Dialog

Public Class DialogPickLayout

    ''' <summary>
    ''' Per-item data stored on ListViewItem.Tag. For built-in entries, filename holds the display
    ''' name. For user templates, filename is the path that File.Delete removes.
    ''' </summary>
    Private Class TagObject
        Sub New(ByVal tc As LayoutCanvas, ByVal lo As LayoutUtils.LayoutOrientations)
            Me.tc = tc
            Me.lo = lo
        End Sub
        Public tc As LayoutCanvas
        Public lo As LayoutUtils.LayoutOrientations
        Public userTemplate As Boolean = False
        Public filename As String
    End Class
    ''' <summary>
    ''' A single instance is reused by every ShowLayoutPicker call instead of building a new form
    ''' each time.
    ''' </summary>
    Private Shared DLG As New DialogPickLayout
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The dialog stays open until something is highlighted, so OK normally reaches
        ' ShowLayoutPicker with a selection.
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox.Show(Me, "No layout selected. Please highlight the desired layout.", "")
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogPickLayout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        FillList(m_InitialLC)
    End Sub

    Public Function SelectedTemplateCanvas() As LayoutCanvas
        ' A nonzero Count reads as True, and only the first selected item is used. Without a
        ' selection the result is Nothing.
        If ListView1.SelectedItems.Count Then
            Dim LVI As ListViewItem = ListView1.SelectedItems(0)
            Dim [TO] As TagObject = DirectCast(LVI.Tag, TagObject)
            Return [TO].tc
        End If
        Return Nothing
    End Function

    Private Sub ListView1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyUp
        If e.KeyCode = Keys.Delete Then
            If ListView1.SelectedItems.Count Then
                Dim LVI As ListViewItem = ListView1.SelectedItems(0)
                Dim [TO] As TagObject = DirectCast(LVI.Tag, TagObject)
                Dim success As Boolean = True
                ' The full-screen entry and the table templates are all created with userTemplate
                ' False, so deleting them only shows the refusal message.
                If [TO].userTemplate Then
                    Dim result As Windows.Forms.DialogResult = MsgBox.Show(Me, "Delete layout?", "", MessageBoxButtons.OKCancel)
                    If result = Windows.Forms.DialogResult.OK Then
                        Try
                            File.Delete([TO].filename)
                        Catch ex As Exception
                            MsgBox.Show(Me, "Failed to delete " & [TO].filename, "")
                            success = False
                        End Try
                        ' The item is removed only if File.Delete did not throw, so the list keeps
                        ' showing a file that could not be deleted.
                        If success Then
                            ListView1.Items.Remove(LVI)
                        End If
                    End If
                Else
                    MsgBox.Show(Me, "Cannot delete built-in layout.", "")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' SelectedLC is assigned only when the result is OK. On Cancel, the caller's variable keeps
    ''' whatever value it had before.
    ''' </summary>
    Public Shared Function ShowLayoutPicker(ByVal initialLC As String, ByRef SelectedLC As String) As System.Windows.Forms.DialogResult
        DLG.m_InitialLC = initialLC
        Dim ret As DialogResult = DLG.ShowDialog
        If ret = Windows.Forms.DialogResult.OK Then
            If DLG.ListView1.SelectedItems.Count Then
                Dim LVI As ListViewItem = DLG.ListView1.SelectedItems(0)
                Dim [TO] As TagObject = DirectCast(LVI.Tag, TagObject)
                ' For the first entry this yields the literal "Fullscreen (no layout)" rather than
                ' a file path.
                SelectedLC = [TO].filename
            Else
                SelectedLC = Nothing
            End If
        End If
        Return ret
    End Function
    Private Sub CheckBoxShowSamples_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxShowSamples.CheckedChanged
    End Sub

    Private layoutImageList As ImageList
    Private m_InitialLC As String
    Private Sub FillList(ByVal initialLayout As String)
        ListView1.View = View.LargeIcon
        ' The previous image list is disposed before it is replaced, so repeated fills do not keep
        ' old bitmaps alive.
        If layoutImageList IsNot Nothing Then
            layoutImageList.Dispose()
        End If
        layoutImageList = New ImageList
        layoutImageList.ColorDepth = ColorDepth.Depth32Bit
        ' This matches the 115×65 bitmap drawn below, so that thumbnail is added at its native
        ' size.
        layoutImageList.ImageSize = New Size(115, 65)
        ListView1.LargeImageList = layoutImageList
        ListView1.Items.Clear()

        ' Add base full screen template
        Dim LGP As New LayoutGraphicsPanel(115, 65)
        Dim bm As Bitmap = LGP.GenerateBitmapImage(115, 65, Color.Black)
        layoutImageList.Images.Add(bm)
        Dim TO1 As New TagObject(Nothing, LayoutUtils.LayoutOrientations.normal)
        TO1.userTemplate = False
        TO1.filename = "Fullscreen (no layout)"
        ' Count - 1 is the index of the image just added. The full-screen entry gets 0, and each
        ' template's item gets the thumbnail added right before it.
        Dim LVI1 As New ListViewItem("Fullscreen (no layout)", layoutImageList.Images.Count - 1)
        LVI1.Tag = TO1
        ListView1.Items.Add(LVI1)

        ' Get built-in templates
        Dim DR As DataRow
        For Each DR In Main.DataManager.DataTableTemplateInfo.Table.Rows
            ' Column 0 supplies the name, with "?" as a fallback. Column 4 supplies the thumbnail
            ' key passed to PreviewManager, with "" as a fallback.
            Dim templateName As String = CStr(Main.DataManager.DataTableTemplateInfo.GetData(DR, 0, "?"))
            Dim thumbnail As String = CStr(Main.DataManager.DataTableTemplateInfo.GetData(DR, 4, ""))
            layoutImageList.Images.Add(PreviewManager.Instance().GetPreview(thumbnail))
            Dim [TO] As New TagObject(Nothing, LayoutUtils.LayoutOrientations.normal)
            [TO].userTemplate = False
            [TO].filename = templateName
            Dim LVI As New ListViewItem(templateName, layoutImageList.Images.Count - 1)
            LVI.Tag = [TO]
            Dim itemAdded As ListViewItem = ListView1.Items.Add(LVI)
            ' Only template rows are compared, so the full-screen entry is never preselected even
            ' when initialLayout equals its name.
            If templateName = initialLayout Then
                itemAdded.Selected = True
            End If
        Next

    End Sub


End Class
