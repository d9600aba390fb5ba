Imports CodeProject.Dialog
Imports System.Drawing.Design
Imports System.ComponentModel

Public Class DialogImageFileProperty
    ''' <summary>
    ''' Per-item data stored in each media item's Tag; SetImage and GetImage read MediaFullFileName
    ''' back from that Tag to match and return a selection.
    ''' </summary>
    Private Class MediaFieldTAG
        Public MediaGroup As String
        Public MediaFileName As String
        Public MediaFileSize As Long
        Public MediaId As Int32
        Public MediaFullFileName As String
        Public IsImage As Boolean = False
        Public Duration As Int32 = 0

        ''' <summary>
        ''' Builds a separate instance with the same field values, so changing fields on the copy
        ''' leaves this one untouched.
        ''' </summary>
        Public Function Copy() As MediaFieldTAG
            Dim n As New MediaFieldTAG

            n.MediaGroup = MediaGroup
            n.MediaFileName = MediaFileName
            n.MediaFileSize = MediaFileSize
            n.MediaId = MediaId
            n.MediaFullFileName = MediaFullFileName
            n.IsImage = IsImage
            n.Duration = Duration

            Return n
        End Function
    End Class

    ''' <summary>
    ''' One shared dialog instance is reused by every Edit call, so FillImages rebuilds the list
    ''' each time rather than keeping items from an earlier edit.
    ''' </summary>
    Private Shared Form As DialogImageFileProperty = New DialogImageFileProperty
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns InputValue unchanged unless the user presses OK; on OK it returns the selected
    ''' item's MediaFullFileName, or an empty string if nothing is selected.
    ''' </summary>
    Public Shared Function Edit(ByVal InputValue As String, ByVal Title As String) As String
        Form.Text = Title
        Form.FillImages()
        Form.SetImage(InputValue)

        Dim result As DialogResult = Form.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            Return Form.GetImage()
        End If

        Return InputValue
    End Function


    ''' <summary>
    ''' Rebuilds the list from scratch with one item per row of the images table. Row column 0 gives
    ''' the display name, column 5 the size, column 1 the value stored as MediaFullFileName (and
    ''' later returned), and column 11 the key for the preview image.
    ''' </summary>
    Private Sub FillImages()
        Me.lstImages.Clear()

        Dim dt As DTImages = Main.DataManager.DataTableImages

        Dim mlv As ucExtendedMediaItem

        Dim preview As PreviewManager = PreviewManager.Instance

        For Each row As DataRow In dt.Table.Rows
            Dim fieldTag As New MediaFieldTAG
            fieldTag.MediaFileName = row.Item(0)        '(DTImages.FileName) 
            fieldTag.MediaFileSize = row.Item(5)        '(DTImages.Size)

            mlv = New ucExtendedMediaItem
            fieldTag.MediaGroup = "IMAGE"
            fieldTag.MediaFullFileName = row.Item(1)        '(DTImages.ThumbPath)
            fieldTag.IsImage = True
            ' Every item is marked as an image with a fixed group and a duration of 30.
            fieldTag.Duration = 30
            mlv.SetMedia(fieldTag.MediaFileName, fieldTag.MediaFileSize, fieldTag.MediaGroup, preview.GetPreview(row.Item(11)), fieldTag)

            Me.lstImages.AddMediaItem(mlv)
        Next
    End Sub

    ''' <summary>
    ''' An empty path leaves the list unselected and shows no message. Otherwise the path must equal
    ''' an item's MediaFullFileName exactly, and the first match is selected.
    ''' </summary>
    Private Sub SetImage(ByVal mFullPath As String)
        If mFullPath = String.Empty Then
            Return
        End If

        Dim found As Boolean = False
        ' Relies on every control in the panel being a ucExtendedMediaItem whose Tag is a
        ' MediaFieldTAG, as FillImages builds them.
        For Each itm As ucExtendedMediaItem In Me.lstImages.FlowLayoutPanel1.Controls
            Dim fieldTag As MediaFieldTAG = itm.Tag

            If fieldTag.MediaFullFileName = mFullPath Then
                Me.lstImages.SelectOne(itm)
                found = True
                Exit For
            End If
        Next

        If Not found Then
            MsgBox.Show(Form, "File not found: " & mFullPath, "", Windows.Forms.MessageBoxButtons.OK)
        End If

    End Sub

    ''' <summary>
    ''' Takes the first selected item in panel order, or returns an empty string when none is
    ''' selected.
    ''' </summary>
    Private Function GetImage() As String
        Dim retVal As String = ""

        For Each itm As ucExtendedMediaItem In Me.lstImages.FlowLayoutPanel1.Controls
            If itm.Selected Then
                Dim fieldTag As MediaFieldTAG = itm.Tag
                retVal = fieldTag.MediaFullFileName
                Exit For
            End If
        Next

        Return retVal
    End Function

    Private Sub cbFullPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' The list is rebuilt after adding, so the new image appears; the items are new controls, so
    ''' any earlier selection is not kept.
    ''' </summary>
    Private Sub btnAddImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddImage.Click
        Main.AddImage(Me)
        FillImages()

    End Sub
End Class
    ''' <summary>
    ''' Property-grid editor that opens the shared image dialog for a string property and writes
    ''' back the chosen path.
    ''' </summary>
    Public Class SingleImageFileEditor
        Inherits UITypeEditor

        Private service As System.Windows.Forms.Design.IWindowsFormsEditorService

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The dialog only opens when a context, its instance, a provider and an editor service are
        ''' all available; otherwise the value comes back unchanged. The property's display name is
        ''' used to build the dialog title.
        ''' </summary>
        Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

            If Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing Then
                service = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)

                If Not service Is Nothing Then

                    Return DialogImageFileProperty.Edit(value, "Edit " + context.PropertyDescriptor.DisplayName)
                End If
            End If

            Return value
        End Function

        ''' <summary>
        ''' Modal style makes the grid show an ellipsis button that calls EditValue.
        ''' </summary>
        Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle

            If Not context Is Nothing AndAlso Not context.Instance Is Nothing Then
                Return UITypeEditorEditStyle.Modal
            End If

            Return MyBase.GetEditStyle(context)
        End Function

    End Class
