Imports System.Drawing

''' <summary>
''' The LayoutUtils class is a place to hang all of the layout helper methods.  It will hold all
''' shared functions that are created for whatever reason.
''' </summary>
''' <remarks></remarks>
Public Class LayoutUtils

  Public Enum LayoutOrientations
    normal
    flip_horz
    flip_vert
    flip_horz_and_vert
    unknown
  End Enum

  ''' <summary>
  ''' Returns a List of LayoutOrientations from the Template Canvas that was passed in
  ''' </summary>
  ''' <param name="tc"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function SupportOrientations(ByVal tc As RenvoRo.TemplateCanvas) As List(Of LayoutUtils.LayoutOrientations)
    Dim lol As List(Of LayoutUtils.LayoutOrientations)
    Dim s As String

    lol = New List(Of LayoutUtils.LayoutOrientations)()

    'Find the TCanvasOption for "Supported Orientations"
    For Each tco As RenvoRo.TCanvasOption In tc.TCanvasOpts
      If tco.OptName = "Supported Orientations" Then
        For Each s In tco.OptionList
          Try
            ' Enum.Parse needs an enum member name such as flip_horz, with case counting in this
            ' overload, or its number. Anything else throws and is skipped, so the list holds only
            ' valid orientations and may be empty. Duplicates are kept.
            Dim lo As LayoutUtils.LayoutOrientations = CType(System.Enum.Parse(GetType(LayoutUtils.LayoutOrientations), s), LayoutUtils.LayoutOrientations)
            lol.Add(lo)
          Catch ex As Exception
            'ignore errors here, but if we get one it should be a problem.
          End Try
        Next
        ' Only the first option with this name is read.
        Exit For 'OptName = "Supported Orientations"
      End If
    Next

    Return lol

  End Function

  Public Shared Function LayoutOrientation(ByVal tc As RenvoRo.TemplateCanvas) As LayoutUtils.LayoutOrientations
    Dim lo As LayoutUtils.LayoutOrientations = LayoutUtils.LayoutOrientations.unknown
    Dim strLo As String

    strLo = tc.GetOption("Layout Orientation")
    Try
      ' A missing or unparsable option, Nothing included, throws here and leaves the result as
      ' unknown.
      lo = CType(System.Enum.Parse(GetType(LayoutUtils.LayoutOrientations), strLo), LayoutUtils.LayoutOrientations)
    Catch ex As Exception
      'ignore and return unknown
    End Try
    Return lo

  End Function

  ''' <summary>
  ''' ConvertOrientation will rotate the passed in layout based on the layout orientation choice
  ''' locating the center and then rotating from there and then putting the layout into the
  ''' upper left so that the new layout can be placed on the canvas
  ''' </summary>
  ''' <param name="tcIn">The layout to be converted</param>
  ''' <param name="lo">The orientation to convert to</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function ConvertOrientation(ByVal tcIn As RenvoRo.TemplateCanvas, _
                                            ByVal lo As LayoutUtils.LayoutOrientations) As RenvoRo.TemplateCanvas
    Dim tc As RenvoRo.TemplateCanvas

    'Copy the layout so we do not disturb the original layout
    tc = tcIn.Copy()

    ' normal returns the copy with no video adjustment. unknown matches no case and falls through,
    ' and UpdateVideoPercentages acts only on the three flips, so the copy comes back unchanged.
    Select Case lo
      Case LayoutOrientations.flip_horz
        tc.ConvertOrientation(RenvoRo.TemplateCanvas.LayoutOrientations.flip_horz)
      Case LayoutOrientations.flip_horz_and_vert
        tc.ConvertOrientation(RenvoRo.TemplateCanvas.LayoutOrientations.flip_horz_and_vert)
      Case LayoutOrientations.flip_vert
        tc.ConvertOrientation(RenvoRo.TemplateCanvas.LayoutOrientations.flip_vert)
      Case LayoutOrientations.normal
        'Nothing to do
        Return tc
    End Select

    ' This runs only after one of the three flips, on the already flipped copy.
    UpdateVideoPercentages(tc, lo)

    Return tc

  End Function


  Public Shared Function FindDistance(ByVal p1 As Point, ByVal p2 As Point) As Double
    Dim dist As Double
    ' The result is rounded to two decimals: (0,0) to (3,4) gives 5, and (0,0) to (1,1) gives
    ' 1.41.
    dist = Math.Round(Math.Sqrt(Math.Pow(p1.X - p2.X, 2) + Math.Pow(p1.Y - p2.Y, 2)), 2)
    Return dist
  End Function

  ''' <summary>
  ''' UpdateVideoPercentages is called from ConvertOrientation when percentages need to be changed
  ''' for Video Panels.
  ''' </summary>
  ''' <param name="tc">TemplateCanvas that has already been flipped</param>
  ''' <param name="lo">Orientation for the video panel</param>
  ''' <remarks></remarks>
  Public Shared Sub UpdateVideoPercentages(ByVal tc As RenvoRo.TemplateCanvas, ByVal lo As LayoutOrientations)
    Dim nX As Integer
    Dim nY As Integer
    Dim nW As Integer
    Dim nH As Integer
    Dim nOX As Integer
    Dim nOY As Integer

    For Each pan As RenvoRo.TemplatePanel In tc.PanelList
      'Don't bother with background panel
      If System.Type.GetType(pan.TPanelType) Is GetType(RenvoRo.TPBackground) Then
        Continue For 'Go to the next panel
      End If

      If pan.GetOption("Panel Type") = "Video" Then

        'Video will be suffering from flip_horz and flip_vert (it does not resize)
        If lo = LayoutOrientations.flip_horz Then
          'Only x percent gets changed
          nX = 0
          Integer.TryParse(pan.GetOption("X percent"), nX)
          nW = 0
          Integer.TryParse(pan.GetOption("Width percent"), nW)
          ' This mirrors the left edge. X 10 and Width 30 give 100 - 40 = 60, so the panel now
          ' spans 60 to 90. A value that does not parse counts as 0.
          pan.SetOption("X percent", CStr(100 - (nW + nX)))
        ElseIf lo = LayoutOrientations.flip_vert Then
          nOY = 0
          Integer.TryParse(pan.GetOption("Y percent"), nOY)
          nH = 0
          Integer.TryParse(pan.GetOption("Height percent"), nH)
          ' The same rule applies on the vertical axis: Y 20 and Height 50 give 100 - 70 = 30.
          pan.SetOption("Y percent", CStr(100 - (nH + nOY)))
        ElseIf lo = LayoutOrientations.flip_horz_and_vert Then
          nOX = 0
          Integer.TryParse(pan.GetOption("X percent"), nOX)
          nW = 0
          Integer.TryParse(pan.GetOption("Width percent"), nW)
          nOY = 0
          Integer.TryParse(pan.GetOption("Y percent"), nOY)
          nH = 0
          Integer.TryParse(pan.GetOption("Height percent"), nH)
          pan.SetOption("Y percent", CStr(100 - (nH + nOY)))
          pan.SetOption("X percent", CStr(100 - (nW + nOX)))
          pan.SetOption("Y percent", CStr(100 - (nH + nOY)))
        End If

      End If
    Next
  End Sub

  ''' <summary>
  ''' SetImagesPathsForLayoutSamples will read each .XM_ file and change #LayoutImagePath#
  ''' to the current value for the images path under templates.  This should actually be set
  ''' to the current value for layout images.
  ''' </summary>
  ''' <remarks></remarks>
  Public Shared Function SetImagesPathsForLayoutSamples() As Boolean

    'Need to locate the .XM_ files under templates
    Dim pathTemplates As String = System.Windows.Forms.Application.StartupPath & "/templates"
    Dim dia As System.IO.DirectoryInfo
    Try
      ' The constructor does not require the folder to exist. A missing folder throws in GetFiles
      ' below, and the function returns False.
      dia = New System.IO.DirectoryInfo(pathTemplates)
    Catch ex As Exception
      Return False
    End Try

    Try
      ' This searches all subfolders. As with any three-character extension pattern, it also
      ' matches longer extensions that start with xm_.
      Dim fia() As System.IO.FileInfo = dia.GetFiles("*.xm_", IO.SearchOption.AllDirectories)
      For Each fi As System.IO.FileInfo In fia
        Dim fiPath As String = fi.FullName
        Dim sFile As String = ""

        'slurp in the .XM_ file
        sFile = RenvoRo.FileUtils.FileToString(fiPath)

        ' An empty file fails this test and is left in place.
        If sFile.Length Then

          Dim sNewFile As String

          'replace #LayoutImagePath# with the direct layout images path
          sNewFile = sFile.Replace("#LayoutImagePath#", pathTemplates)

          'Write out the .XML file
          Dim sError As String = ""
          Dim newFilePath As String = Microsoft.VisualBasic.Strings.Replace(fiPath, ".xm_", ".xml", 1, -1, CompareMethod.Text)
          ' The source is deleted only after the .xml is written. A failed write leaves it to be
          ' retried on the next run, and a converted file is not found again.
          If RenvoRo.FileUtils.StringToFile(sNewFile, newFilePath, sError) Then

            'Delete the .XM_ file
            fi.Delete()
          End If

        End If
      Next
    Catch ex As Exception
      ' Files converted before an exception stay converted, and the rest are left untouched.
      Return False
    End Try

    Return True

  End Function

End Class
