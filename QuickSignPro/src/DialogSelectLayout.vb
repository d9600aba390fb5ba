' Modal dialog that lets the user pick a layout. On load it reads every XML file under the
' application's templates folder, and under an optional myLayouts folder. Each file is
' deserialized into a LayoutCanvas and shown in ListView1 with a 160x90 thumbnail. Each list item
' carries its canvas in a TagObject, so after the dialog returns OK the caller reads the choice
' through SelectedLayoutCanvas.
Imports System.IO
Imports System.Collections.Generic
Imports EvlaLia
Imports CCMServerLib

Public Class DialogSelectLayout

#Region "Attributes"

    Private mSelectedLayout As Integer = -1
    Private mbInitialized As Boolean = False
    Private layoutImageList As System.Windows.Forms.ImageList

#End Region

#Region "TagObject class"

    ''' <summary>
    ''' Payload stored in each ListViewItem.Tag; userTemplate is True for items loaded from the
    ''' myLayouts folder, and the orientation is always normal here.
    ''' </summary>
    Private Class TagObject
        Public tc As LayoutCanvas
        Public lo As LayoutUtils.LayoutOrientations
        Public userTemplate As Boolean = False
        Public Sub New(tc As LayoutCanvas, lo As LayoutUtils.LayoutOrientations)
            Me.tc = tc
            Me.lo = lo
        End Sub
    End Class

#End Region

    ''' <summary>
    ''' OK only closes the dialog when an item is highlighted, so a DialogResult of OK implies
    ''' SelectedLayoutCanvas returns a canvas.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'Validate layout was selected
        If ListView1.SelectedItems.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "No layout selected. Please highlight the desired layout.", "")
            Return
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogSelectLayout_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        'Setup image list to hold layout graphics
        ListView1.View = View.LargeIcon
        ' Disposing any earlier image list keeps thumbnails from a previous load from leaking, and
        ' restarts image indexes at 0 to match the cleared items.
        If layoutImageList IsNot Nothing Then
            layoutImageList.Dispose()
        End If
        layoutImageList = New ImageList
        layoutImageList.ColorDepth = ColorDepth.Depth32Bit
        layoutImageList.ImageSize = New Size(160, 90)
        ListView1.LargeImageList = layoutImageList

        'Initialize the list view
        ListView1.Items.Clear()

        'Read files from Template folder
        Dim di1 As DirectoryInfo = Nothing
        Try
            di1 = New DirectoryInfo(Application.StartupPath & "/templates")
        Catch ex As Exception
            CodeProject.Dialog.MsgBox.Show(Me, "Invalid application path!", "")
            Me.Close()
            Return
        End Try

        Try
            ' Subfolders are searched too; any failure here, such as a missing templates folder,
            ' closes the dialog.
            Dim fis As FileInfo() = di1.GetFiles("*.xml", SearchOption.AllDirectories)
            AddLayoutsToListView(fis, False, False)
            ' Set only once the built-in templates have loaded without an exception.
            mbInitialized = True
        Catch ex As Exception
            CodeProject.Dialog.MsgBox.Show(Me, "Error reading layout files!", "")
            Me.Close()
            Return
        End Try

        'Read files from MyLayouts folder
        Dim di2 As DirectoryInfo
        Try
            ' GetDirectoryName drops the last segment of UserAppDataPath, so myLayouts sits one
            ' level above it.
            di2 = New DirectoryInfo(System.IO.Path.GetDirectoryName(Application.UserAppDataPath) & "/myLayouts")
        Catch ex As Exception
            di2 = Nothing
        End Try

        Try
            ' Unlike templates, user layouts are optional: a bad path or absent folder is skipped
            ' silently.
            If Not IsNothing(di2) AndAlso di2.Exists Then
                Dim fis As FileInfo() = di2.GetFiles("*.xml", SearchOption.AllDirectories)
                AddLayoutsToListView(fis, False, True)
            End If
        Catch ex As Exception
            CodeProject.Dialog.MsgBox.Show(Me, "Error reading user layout files!", "")
            Me.Close()
            Return
        End Try

    End Sub

    ''' <summary>
    ''' Files that fail to load are reported one by one and skipped, so one bad file doesn't stop
    ''' the rest; empty files are skipped without a message.
    ''' </summary>
    Private Sub AddLayoutsToListView(Files As FileInfo(), hilightFirstOne As Boolean, userTemplate As Boolean)

        Dim firstOne As Boolean = hilightFirstOne

        For Each fi As FileInfo In Files
            Try
                Dim fileName As String = fi.FullName
                Dim xmlIn As String = ""
                xmlIn = EvlaLia.FileUtils.FileToString(fileName, "")
                If xmlIn.Length <> 0 Then
                    Dim tc As LayoutCanvas = LayoutCanvas.DeSerialize(xmlIn)
                    ' Unnamed canvases fall back to the file name with extension, e.g. "wide.xml".
                    If tc.CanvasName = String.Empty Then
                        tc.CanvasName = Path.GetFileName(fileName)
                    End If
                    layoutImageList.Images.Add(tc.GenerateGraphicsPanel(160, 90))
                    Dim [to] As TagObject = New TagObject(tc, LayoutUtils.LayoutOrientations.normal)
                    [to].userTemplate = userTemplate
                    ' Count - 1 is the thumbnail just added, because each image is added
                    ' immediately before its item.
                    Dim lvi As New System.Windows.Forms.ListViewItem(tc.CanvasName, layoutImageList.Images.Count - 1)
                    lvi.Tag = [to]
                    ListView1.Items.Add(lvi)
                End If
            Catch E As Exception
                CodeProject.Dialog.MsgBox.Show(Me, "Error reading file: " & fi.FullName, "")
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Returns Nothing when nothing is selected, otherwise the canvas of the first selected item.
    ''' </summary>
    Public Function SelectedLayoutCanvas() As LayoutCanvas
        If ListView1.SelectedItems.Count = 0 Then
            SelectedLayoutCanvas = Nothing
            Return SelectedLayoutCanvas
        End If
        Dim lvi As ListViewItem = ListView1.SelectedItems.Item(0)
        Dim [to] As TagObject = CType(lvi.Tag, TagObject)
        SelectedLayoutCanvas = [to].tc
        Return SelectedLayoutCanvas
    End Function

End Class
