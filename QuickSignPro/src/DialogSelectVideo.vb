''' <summary>
''' Dialog that lists every row of the media table as a tile with a thumbnail, size and duration,
''' and returns the file name of the selected tile. Load rebuilds the image list and thumbnails on
''' each show, releasing the previous set first. Each item's Tag holds a MediaFieldTAG that
''' SelectedVideo reads back. Thumbnails are drawn through a layout graphics panel and kept in a
''' list so they can be disposed together when the form is disposed or reloaded.
''' </summary>
Public Class DialogSelectVideo


    ''' <summary>
    ''' Media renderer semplified structure
    ''' </summary>
    ''' <remarks></remarks>

    Private Class MediaFieldTAG

        Public MediaGroup As String
        Public MediaFileName As String
        Public MediaFileSize As Long
        Public MediaFullFileName As String
        Public Type As MediaFieldType = MediaFieldType.mftVideo
        Public Duration As Integer = 0
        Public pvi As Bitmap

        ''' <summary>
        ''' Field-by-field copy; pvi is a reference, so the copy shares the same Bitmap rather than
        ''' owning a new one.
        ''' </summary>
        Public Function Copy() As MediaFieldTAG

            'inizializzo la nuova istanza
            Dim nnn As New MediaFieldTAG

            'copio le proprieta'
            With nnn
                .MediaGroup = Me.MediaGroup
                .MediaFileName = Me.MediaFileName
                .MediaFileSize = Me.MediaFileSize
                .MediaFullFileName = Me.MediaFullFileName
                .Type = Me.Type
                .Duration = Me.Duration
                .pvi = Me.pvi
            End With

            'ritorno la nuova istanza creata
            Return nnn

        End Function

    End Class

    Public Enum MediaFieldType

        mftVideo = 0
        mftImage = 1
        mftChannelTuner = 2
        mftChannelStream = 3

    End Enum

    Private mSelectedLayout As Integer = -1
    Private mbInitialized As Boolean = False

    Private layoutImageList As ImageList
    ''' <summary>
    ''' Holds every thumbnail added to the image list so ReleaseThumbnails can dispose them.
    ''' </summary>
    Private layoutThumbnails As New List(Of Bitmap)

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogSelectVideo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ListView1.View = View.Tile
        ListView1.TileSize = New System.Drawing.Size(300, 100)

        ' Load runs on every ShowDialog, so the previous fill is released first.
        ReleaseThumbnails()
        layoutImageList = New ImageList()
        layoutImageList.ColorDepth = ColorDepth.Depth32Bit
        layoutImageList.ImageSize = New System.Drawing.Size(100, 66)
        ListView1.LargeImageList = layoutImageList

        ListView1.Items.Clear()

        Dim pvManager = QuickSignPro.PreviewManager.Instance()
        Dim row As DataRow
        ' Columns used: 0 file name, 1 full path, 5 size, 11 the key passed to GetPreview, 12
        ' duration in seconds.
        For Each row In Main.DataManager.DataTableMedia.Table.Rows

            Dim mtr As New MediaFieldTAG

            mtr.MediaFileName = row.Item(0)
            mtr.MediaFileSize = row.Item(5)
            mtr.MediaGroup = "VIDEO"
            mtr.MediaFullFileName = row.Item(1)

            Dim pvi As Bitmap = pvManager.GetPreview(row.Item(11))
            mtr.pvi = pvi
            mtr.Duration = row.Item(12)
            Dim listItem As ListViewItem

            Dim thumb As Bitmap = MakeListViewCompatibleImage(100, 66, pvi, Color.Black)
            layoutThumbnails.Add(thumb)
            layoutImageList.Images.Add(thumb)

            ' Count - 1 is the index of the thumbnail just added, so the first row gets image 0
            ' and the third gets image 2.
            listItem = New ListViewItem(mtr.MediaFileName, layoutImageList.Images.Count - 1)
            listItem.Tag = mtr
            Dim lvsi As ListViewItem.ListViewSubItem = listItem.SubItems.Add(Utilities.FormatBigNumber(mtr.MediaFileSize))
            lvsi.ForeColor = Color.DarkSlateGray
            lvsi = listItem.SubItems.Add("Duration: " & mtr.Duration & " s")
            lvsi.ForeColor = Color.DarkSlateGray
            ListView1.Items.Add(listItem)

        Next


    End Sub

    ''' <summary>
    ''' Returns the short file name of the first selected tile, not the full path, or Nothing when
    ''' nothing is selected.
    ''' </summary>
    Public Function SelectedVideo() As String
        If ListView1.SelectedItems.Count <> 0 Then
            Dim l As ListViewItem = ListView1.SelectedItems(0)
            Dim mtr As MediaFieldTAG = CType(l.Tag, MediaFieldTAG)
            Return mtr.MediaFileName
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Runs both on Disposed and at the start of each Load; clearing the list stops the same
    ''' bitmaps from being disposed twice.
    ''' </summary>
    Private Sub ReleaseThumbnails() Handles Me.Disposed
        If layoutImageList IsNot Nothing Then layoutImageList.Dispose()
        For Each thumb As Bitmap In layoutThumbnails
            thumb.Dispose()
        Next
        layoutThumbnails.Clear()
    End Sub

    ''Creates a thumbnail image for a ListView item using graphics panel class
    Private Function MakeListViewCompatibleImage(ByVal width As Integer, ByVal height As Integer, ByVal img As Bitmap, ByVal bkcolor As Color) As Bitmap
        ' Draws img scaled in width and height and centred on a width x height canvas filled with
        ' bkcolor, here 100 x 66 to match the image list.
        Dim panel = New EvlaLia.LayoutGraphicsPanel(width, height)
        panel.AddImagePanel(0, 0, width, height, img, EvlaLia.LayoutGraphicsPanel.imageResizeMode.width_and_height, EvlaLia.LayoutGraphicsPanel.imageAlign.center, bkcolor)

        Return panel.GenerateBitmapImage(width, height, bkcolor)
    End Function

End Class
