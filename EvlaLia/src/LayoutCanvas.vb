' Describes a layout canvas: its size, background color and image, a list of zones, and font
' definitions. GenerateGraphicsPanel maps canvas coordinates onto a bitmap through a CoordConvert
' and has the background and each zone add panels before producing the image. ConvertOrientation,
' AdjustZoneDimensions and ResetZoneDimensions rewrite zone positions and sizes in place, so later
' rendering or serialization sees the changed values. GetExternalRefs and SetExternalRef pair up
' by name, so file paths can be listed and then relinked.
Imports System.IO


Public Class LayoutCanvas

    Implements IExternalReferences


    Public Enum LayoutOrientations
        normal
        flip_horz
        flip_vert
        flip_horz_and_vert
        unknown
    End Enum

    Public CanvasName As String = ""

    ''' <summary>
    ''' Zone flips and edge snapping measure against these two values, and GenerateGraphicsPanel
    ''' scales from them to the bitmap size.
    ''' </summary>
    Public CanvasWidth As Integer = 1280
    Public CanvasHeight As Integer = 720
    Public BackgroundColor As LayoutColor = New LayoutColor
    Public BackgroundImage As LayoutImage = New LayoutImage
    Public BackgroundImagePadding As LayoutPadding = New LayoutPadding(0)

    Public ValidOrientations As LayoutOrientations = LayoutCanvas.LayoutOrientations.unknown

    Public LayoutZones As List(Of LayoutZone) = New List(Of LayoutZone)

    Public ResizeBGImageToFit As Boolean = True

    Public FontFaceDefs As List(Of FontFaceDef) = New List(Of FontFaceDef)

    ''' <summary>
    ''' The converter is built with canvas size first and bitmap size second, and the same converter
    ''' is handed to the padding and to every zone.
    ''' </summary>
    Public Function GenerateGraphicsPanel(ByVal bitmapWidth As Integer, ByVal bitmapHeight As Integer) As System.Drawing.Bitmap
        Dim cvSize As LayoutSize = New LayoutSize(CanvasWidth, CanvasHeight)
        Dim bitmapSize As LayoutSize = New LayoutSize(bitmapWidth, bitmapHeight)

        Dim cc As CoordConvert = New CoordConvert(cvSize, bitmapSize)

        Dim bmapHeight As Integer = bitmapHeight
        Dim bmapWidth As Integer = bitmapWidth
        ' render the canvas section based on screen size

        Dim gfxPanel As LayoutGraphicsPanel = New LayoutGraphicsPanel(bitmapWidth, bitmapHeight)

        ' An empty background file name means no background image panel is added.
        If BackgroundImage.FileName.Length <> 0 Then
            Dim bgPadding As LayoutPadding = Me.BackgroundImagePadding.ConvertCoordinates(cc)
            ' The image fills the bitmap minus the converted padding: a 1920 by 1080 bitmap with
            ' converted padding of 15 on every side gives a panel at 15,15 sized 1890 by 1050,
            ' stretched in both directions.
            gfxPanel.AddImagePanel(bgPadding.Left, bgPadding.Top, bmapWidth - (bgPadding.Left + bgPadding.Right), bmapHeight - (bgPadding.Top + bgPadding.Bottom), Me.BackgroundImage, LayoutGraphicsPanel.imageResizeMode.width_and_height, LayoutGraphicsPanel.imageAlign.center, Me.BackgroundColor.ToSystemColor)
        End If


        ' add zones

        For Each zn As LayoutZone In LayoutZones
            zn.AddToGraphicsPanel(gfxPanel, cc)
        Next

        Dim bmap As System.Drawing.Bitmap = gfxPanel.GenerateBitmapImage(bitmapWidth, bitmapHeight, Me.BackgroundColor.ToSystemColor)

        Return bmap
    End Function


    Public Function Serialize() As String
        Dim xml As String = ObjectSerializer.Serialize(Me, "LayoutCanvas")
        Return xml
    End Function

    Public Function Serialize(ByVal extraTypes As List(Of Type)) As String
        ' Calling this overload with Nothing for the list fails at ToArray with a
        ' NullReferenceException.
        Dim xml As String = ObjectSerializer.Serialize(Me, "LayoutCanvas", extraTypes.ToArray())
        Return xml
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As LayoutCanvas
        Dim o As Object = ObjectSerializer.DeSerialize(GetType(LayoutCanvas), xmlString)
        Return CType(o, LayoutCanvas)
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String, ByVal extraTypes As List(Of Type)) As LayoutCanvas
        Dim o As Object = ObjectSerializer.DeSerialize(GetType(LayoutCanvas), xmlString, "LayoutCanvas", extraTypes.ToArray())
        Return CType(o, LayoutCanvas)
    End Function


    ''' <summary>
    ''' Mirrors each zone within the canvas without changing its size; on a 1280-wide canvas a zone
    ''' at LeftX 100 with Width 200 moves to 1280 - 300 = 980, keeping a 100 margin on the opposite
    ''' side. normal and unknown change nothing, and the same flip applied twice restores the
    ''' positions.
    ''' </summary>
    Public Sub ConvertOrientation(ByVal lo As LayoutOrientations)
        ' iterate through all zones and reverse the positions as needed.

        Dim sph As Integer = 1

        For Each lz As LayoutZone In Me.LayoutZones
            If (lo = LayoutOrientations.flip_horz) Then

                lz.LeftX = Me.CanvasWidth - (lz.Width + lz.LeftX)

            ElseIf (lo = LayoutOrientations.flip_vert) Then
                lz.TopY = Me.CanvasHeight - (lz.Height + lz.TopY)
            ElseIf (lo = LayoutOrientations.flip_horz_and_vert) Then
                lz.LeftX = Me.CanvasWidth - (lz.Width + lz.LeftX)
                lz.TopY = Me.CanvasHeight - (lz.Height + lz.TopY)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Working copy of one zone's rectangle; a locked edge has already been snapped and is not
    ''' moved again.
    ''' </summary>
    Private Class Zrect
        Public id As Integer
        Public X As Integer
        Public Y As Integer
        Public Width As Integer
        Public Height As Integer
        Public RightLocked As Boolean = False
        Public LeftLocked As Boolean = False
        Public TopLocked As Boolean = False
        Public BottomLocked As Boolean = False
        Public zone As LayoutZone
    End Class

    ''' <summary>
    ''' Snaps zone edges lying within tolerance of the canvas border or of another zone's edge so
    ''' neighbours meet exactly. Edits go to Zrect copies and are written back only at the end, so
    ''' later comparisons see edges already adjusted in this run.
    ''' </summary>
    Public Sub AdjustZoneDimensions(ByVal tolerance As Integer)
        ' basic algorithm is to set all zone boundaries that are either on the canvas boundary or within or equal to tolerance of a zone edge
        ' as that boundary value. As each boundary is matched against the canvas and zones, lock the boundary.

        Dim H As Integer = Me.CanvasHeight
        Dim W As Integer = Me.CanvasWidth



        Dim k As Integer
        Dim j As Integer
        Dim TOL As Integer = tolerance        ' pixels of difference allowed for movement

        Dim rectList As List(Of Zrect) = New List(Of Zrect)

        ' create the zone list
        Dim i As Integer = 0
        For Each lz As LayoutZone In LayoutZones
            Dim tz As Zrect = New Zrect
            tz.id = i
            i = i + 1
            tz.Width = lz.Width
            tz.Height = lz.Height
            tz.X = lz.LeftX
            tz.Y = lz.TopY
            tz.zone = lz
            ' Canvas-border snapping comes first; the bottom and right checks use the
            ' already-snapped Y and X.
            If (System.Math.Abs(tz.X - 0) <= TOL) Then
                tz.X = 0
                tz.LeftLocked = True
            End If

            If (System.Math.Abs(tz.Y - 0) <= TOL) Then
                tz.Y = 0
                tz.TopLocked = True
            End If

            ' With H 720 and TOL 5, a zone at Y 300 with Height 418 ends at 718, so Height becomes
            ' 420 and the bottom locks.
            If (System.Math.Abs((tz.Y + tz.Height) - H) <= TOL) Then
                tz.Height = H - tz.Y
                tz.BottomLocked = True
            End If

            If (System.Math.Abs((tz.X + tz.Width) - W) <= TOL) Then
                tz.Width = W - tz.X
                tz.RightLocked = True
            End If
            rectList.Add(tz)
        Next

        ' Each rectangle, in list order, pulls the nearby unlocked edges of all others onto its
        ' own edges; since an edge locks on its first snap, earlier rectangles win when several
        ' are in range.
        For Each r As Zrect In rectList
            ' first make check the right and left edges of the box

            j = r.X + r.Width       ' right edge
            For Each r2 As Zrect In rectList
                If (r2.id <> r.id) Then
                    If (Not r2.LeftLocked) Then
                        If (System.Math.Abs(r2.X - j) <= TOL) Then
                            r2.LeftLocked = True
                            ' The left edge moves to j while the right edge stays put: with j 400,
                            ' X 403 and Width 200, Width becomes 203 and X 400, so the right edge
                            ' stays at 603.
                            r2.Width = r2.Width + (r2.X - j)
                            r2.X = j
                        End If
                    End If
                End If
            Next

            k = r.Y + r.Height      ' bottom edge
            For Each r2 As Zrect In rectList
                If (r2.id <> r.id) Then
                    If (Not r2.TopLocked) Then
                        If (System.Math.Abs(r2.Y - k) <= TOL) Then
                            r2.TopLocked = True
                            ' Same rule vertically: the top moves to k and Height absorbs the
                            ' difference so the bottom stays fixed.
                            r2.Height = r2.Height + (r2.Y - k)
                            r2.Y = k
                        End If
                    End If
                End If
            Next

            k = r.Y     ' top edge
            For Each r2 As Zrect In rectList
                If (r2.id <> r.id) Then
                    If (Not r2.BottomLocked) Then
                        If (System.Math.Abs((r2.Y + r2.Height) - k) <= TOL) Then
                            ' Here the other zone's bottom is pulled to this top edge by changing
                            ' Height only; the right-edge pass below does the same with Width.
                            r2.Height = k - r2.Y
                            r2.BottomLocked = True
                        End If
                    End If
                End If
            Next

            j = r.X         ' left edge
            For Each r2 As Zrect In rectList
                If (r2.id <> r.id) Then
                    If (Not r2.RightLocked) Then
                        If (System.Math.Abs((r2.X + r2.Width) - j) <= TOL) Then
                            r2.Width = j - r2.X
                            r2.RightLocked = True
                        End If
                    End If
                End If
            Next

        Next

        ' now put the modified values back into the layout zones
        For Each r2 As Zrect In rectList
            ' Writes through the reference kept in Zrect.zone, updating the canvas's own zone
            ' objects.
            r2.zone.Width = r2.Width
            r2.zone.Height = r2.Height
            r2.zone.LeftX = r2.X
            r2.zone.TopY = r2.Y
        Next

    End Sub


    Public Function Export(ByVal tempDir As String, ByRef errmsg As String) As Boolean

    End Function

    ''' <summary>
    ''' Edges are inclusive, so a point on a shared border returns both zones; results follow
    ''' LayoutZones order and may be empty.
    ''' </summary>
    Public Function FindZonesAtPoint(ByVal x As Integer, ByVal y As Integer) As List(Of LayoutZone)
        Dim rlist As List(Of LayoutZone) = New List(Of LayoutZone)

        For Each lz As LayoutZone In Me.LayoutZones
            If (x >= lz.LeftX) AndAlso (x <= (lz.LeftX + lz.Width)) Then
                If (y >= lz.TopY) AndAlso (y <= (lz.TopY + lz.Height)) Then
                    rlist.Add(lz)
                End If
            End If
        Next

        Return rlist

    End Function

    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim l As List(Of ExternalFileRef) = New List(Of ExternalFileRef)

        ' The background is listed under the fixed name BackgroundImage, and only when its file
        ' name is non-empty.
        If (BackgroundImage.FileName.Length <> 0) Then
            Dim efr As ExternalFileRef = New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            l.Add(efr)
        End If


        For Each f As FontFaceDef In FontFaceDefs
            ' A font's reference name is its file name without directory, which is what
            ' SetExternalRef compares against.
            Dim fef As ExternalFileRef = New ExternalFileRef(String.Format("{0}", IO.Path.GetFileName(f.FontFile)), f.FontFile)
            l.Add(fef)
        Next

        Return l   ' we currently don't look into the zones, but we certainly could

    End Function

    ''' <summary>
    ''' BackgroundImage is matched first; otherwise only the first font whose file name part equals
    ''' the reference name is relinked, and an unmatched name is ignored.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' find the external reference by name and replace the file name

        If (efr.Name = "BackgroundImage") Then
            BackgroundImage.FileName = efr.FileName
            Return
        End If

        Dim ft As FontFaceDef


        For Each ft In FontFaceDefs
            If (System.IO.Path.GetFileName(ft.FontFile) = efr.Name) Then
                ft.FontFile = efr.FileName
                Return		' done with search!!
            End If
        Next
    End Sub
    Public Sub ResetZoneDimensions(ByVal baseWidth As Integer, ByVal baseHeight As Integer)
        Dim currDim As LayoutSize = New LayoutSize(CanvasWidth, CanvasHeight)
        Dim oldDim As LayoutSize = New LayoutSize(baseWidth, baseHeight)
        ' The converter must be built from the current size before CanvasWidth and CanvasHeight
        ' are overwritten with the base values.
        Dim cc As CoordConvert = New CoordConvert(currDim, oldDim)

        Me.CanvasWidth = baseWidth
        Me.CanvasHeight = baseHeight

        For Each zn As LayoutZone In CType(Me.LayoutZones, List(Of LayoutZone))
            zn.AdjustCoordinates(cc)
        Next

    End Sub

End Class
