''' <summary>
''' A modal dialog lets the user pick a panel type for each assignable zone of a layout canvas,
''' working on a copy made by serializing and deserializing the caller's template. On load it walks
''' the copy's zones: zones whose first allowed type is "Video" are labelled 1, and other zones fill
''' up to eight combo box and label pairs numbered 2 to 9. Each combo box holds that zone's types
''' and keeps the zone in its Tag. The flip buttons reorient the copy and redraw the preview. On OK,
''' RunDialog writes the combo choices back into the zones and returns the copy through assignedLC.
''' </summary>
Public Class DialogTemplateAssignPanels

    ''' <summary>
    ''' One shared instance serves every RunDialog call, so its fields and controls carry over
    ''' between calls.
    ''' </summary>
    Private Shared DLG As New DialogTemplateAssignPanels
    ''' <summary>
    ''' The working copy set by RunDialog before the dialog is shown; Load, the flip handlers and
    ''' GetTemplateCanvasWithPanelAssignments all change it in place.
    ''' </summary>
    Private mBaseTemplate As EvlaLia.LayoutCanvas = Nothing

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub DialogTemplateAssignPanels_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Slots pair by position: index i holds panel number i + 2.
        Dim cboxes As ComboBox() = New ComboBox() {cboxPanel2, cboxPanel3, cboxPanel4, cboxPanel5, cboxPanel6, cboxPanel7, cboxPanel8, cboxPanel9}
        Dim labels As Label() = New Label() {lblColor2, lblColor3, lblColor4, lblColor5, lblColor6, lblColor7, lblColor8, lblColor9}
        Dim nextIndex As Integer = 0

        ' Every slot starts hidden, empty and untagged, so only zones filled during this load
        ' show, and a Nothing Tag marks an unused slot for GetTemplateCanvasWithPanelAssignments.
        For i As Integer = 0 To cboxes.Length - 1
            cboxes(i).Visible = False
            cboxes(i).Items.Clear()
            cboxes(i).Tag = Nothing
        Next
        For i As Integer = 0 To labels.Length - 1
            labels(i).Visible = False
        Next


        For Each Lz As EvlaLia.LayoutZone In mBaseTemplate.LayoutZones
            If (TypeOf (Lz) Is EvlaLia.LZAssignable) Then
                Dim LzA As EvlaLia.LZAssignable = CType(Lz, EvlaLia.LZAssignable)
                ' This check runs before the Video test, so once eight slots are filled the loop
                ' stops and later zones, Video ones included, are not visited.
                If nextIndex > 7 Then
                    Exit For
                End If
                ' Zones with no allowed types are skipped without using up a slot.
                If LzA.AllowedTypes.Count = 0 Then
                    Continue For
                Else

                    If LzA.AllowedTypes(0) <> "Video" Then

                        ' Text color is black or white, whichever contrasts with the zone's
                        ' background, so the painted number stays readable.
                        LzA.ForegroundColor = New EvlaLia.LayoutColor(EvlaLia.ColorUtils.GetContrastingColor(LzA.BackgroundColor.ToSystemColor(), Color.Black, Color.White))

                        Dim tlist As New List(Of String)
                        For Each t As String In LzA.AllowedTypes
                            ' Only types listed in ZoneProperties.PanelTypes are offered; if none
                            ' match, the slot is still shown and used but its combo box stays
                            ' empty.
                            If Not ZoneProperties.PanelTypes.Contains(t) Then
                                Continue For
                            Else

                                tlist.Add(t)
                            End If
                        Next
                        cboxes(nextIndex).Visible = True
                        labels(nextIndex).Visible = True
                        cboxes(nextIndex).Items.AddRange(tlist.ToArray)
                        labels(nextIndex).BackColor = LzA.BackgroundColor.ToSystemColor
                        labels(nextIndex).ForeColor = LzA.ForegroundColor.ToSystemColor
                        labels(nextIndex).Text = String.Format("{0}", nextIndex + 2)
                        cboxes(nextIndex).Tag = Lz
                        If cboxes(nextIndex).Items.Count <> 0 Then
                            ' SelectedTypeIndex indexes the full AllowedTypes list while the combo
                            ' box indexes the filtered tlist, so the type string maps one to the
                            ' other. With AllowedTypes {"Clock","Image","Text"}, only "Image" and
                            ' "Text" in PanelTypes, and SelectedTypeIndex 2, the string is "Text"
                            ' and the combo index is 1.
                            If LzA.SelectedTypeIndex >= 0 Then
                                cboxes(nextIndex).SelectedIndex = tlist.IndexOf(LzA.AllowedTypes(LzA.SelectedTypeIndex))
                            Else
                                ' With no stored choice, the first offered type is picked and its
                                ' position in AllowedTypes is written back.
                                cboxes(nextIndex).SelectedIndex = 0
                                LzA.SelectedTypeIndex = LzA.AllowedTypes.IndexOf(tlist(0))
                            End If
                        End If

                        nextIndex += 1

                        ' nextIndex was already incremented, so nextIndex + 1 equals the label's
                        ' number; the first slot gets label "2" and zone text "2".
                        LzA.Text = $"{nextIndex + 1}"
                        ' The number's font size is half the zone's smaller side.
                        LzA.TextProperties.FontSize = Math.Min(LzA.Height / 2, LzA.Width / 2)
                        LzA.TextProperties.AlignVert = EvlaLia.LayoutTextProperties.VerticalAlignments.Middle
                        LzA.TextProperties.AlignHoriz = EvlaLia.LayoutTextProperties.HorizontalAlignments.Center
                    Else

                        ' A Video zone is always shown as 1 and colored on lblColor1 instead of
                        ' taking a slot.
                        LzA.Text = "1"
                        LzA.TextProperties.FontSize = Math.Min(LzA.Height / 2, LzA.Width / 2)
                        LzA.TextProperties.AlignVert = EvlaLia.LayoutTextProperties.VerticalAlignments.Middle
                        LzA.TextProperties.AlignHoriz = EvlaLia.LayoutTextProperties.HorizontalAlignments.Center
                        LzA.ForegroundColor = New EvlaLia.LayoutColor(EvlaLia.ColorUtils.GetContrastingColor(LzA.BackgroundColor.ToSystemColor(), Color.Black, Color.White))
                        lblColor1.BackColor = LzA.BackgroundColor.ToSystemColor
                        lblColor1.ForeColor = LzA.ForegroundColor.ToSystemColor
                        lblColor1.Text = 1
                        LzA.SelectedTypeIndex = 0
                    End If
                End If
            End If
        Next
        ' Both flip buttons start disabled. With normal they stay disabled.
        btnFlipVert.Enabled = False
        btnFlipHorz.Enabled = False

        ' Only the flip directions the template declares as valid get an enabled button.
        Select Case mBaseTemplate.ValidOrientations
            Case EvlaLia.LayoutCanvas.LayoutOrientations.normal
            Case EvlaLia.LayoutCanvas.LayoutOrientations.flip_horz
                btnFlipHorz.Enabled = True
            Case EvlaLia.LayoutCanvas.LayoutOrientations.flip_vert
                btnFlipVert.Enabled = True
            Case EvlaLia.LayoutCanvas.LayoutOrientations.flip_horz_and_vert
                btnFlipVert.Enabled = True
                btnFlipHorz.Enabled = True
        End Select

        Panel1.BackgroundImage = mBaseTemplate.GenerateGraphicsPanel(Panel1.Width, Panel1.Height)
    End Sub
    'After this layout is returned, we can start modifying it on the design screen. 
    Private Function GetTemplateCanvasWithPanelAssignments() As EvlaLia.LayoutCanvas

        Dim cboxes As ComboBox() = New ComboBox() {cboxPanel2, cboxPanel3, cboxPanel4, cboxPanel5, cboxPanel6, cboxPanel7, cboxPanel8, cboxPanel9}
        ' Per-type counters give zones numbered names such as "Image 1" and "Image 2" in slot
        ' order.
        Dim typecounts As New Dictionary(Of String, Integer)

        For Each t As String In ZoneProperties.PanelTypes
            typecounts.Add(t, 0)
        Next

        For i As Integer = 0 To cboxes.Length - 1
            If Not IsNothing(cboxes(i).Tag) Then
                Dim lzA As EvlaLia.LZAssignable = CType(cboxes(i).Tag, EvlaLia.LZAssignable)

                ' The combo box's Text is the chosen type; an empty or unknown type leaves the
                ' zone's name and index unchanged.
                Dim t As String = cboxes(i).Text

                If typecounts.ContainsKey(t) Then
                    typecounts(t) += 1
                    lzA.Name = t & " " & typecounts(t)
                    ' The stored index points into the zone's full AllowedTypes, matching how Load
                    ' reads it back.
                    lzA.SelectedTypeIndex = lzA.AllowedTypes.IndexOf(t)
                End If
            End If
        Next

        'Template Canvas was modified during layout process. Return it. 
        Return mBaseTemplate

    End Function

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' Retry tells the caller the user chose Back.
        Me.DialogResult = Windows.Forms.DialogResult.Retry
        Me.Close()

    End Sub


    ''' <summary>
    ''' OKCancel picks between an OK dialog and a wizard step showing "Next" plus a Back button.
    ''' </summary>
    Public Shared Function RunDialog(ByVal baseTemplate As EvlaLia.LayoutCanvas, ByRef assignedLC As EvlaLia.LayoutCanvas, ByVal OKCancel As Boolean) As Windows.Forms.DialogResult
        Dim result As DialogResult
        ' The serialize and deserialize round trip gives the dialog its own canvas, so edits never
        ' reach baseTemplate.
        Dim so As String = baseTemplate.Serialize


        Dim TemplateCopy As EvlaLia.LayoutCanvas = EvlaLia.LayoutCanvas.DeSerialize(so)

        DLG.mBaseTemplate = TemplateCopy
        If OKCancel Then
            DLG.OK_Button.Text = "OK"
            DLG.btnBack.Visible = False
        Else
            DLG.OK_Button.Text = "Next"
            DLG.btnBack.Visible = True
        End If

        result = DLG.ShowDialog
        ' assignedLC is written only on OK; for Cancel or Retry it keeps whatever the caller
        ' passed.
        If result = Windows.Forms.DialogResult.OK Then
            assignedLC = DLG.GetTemplateCanvasWithPanelAssignments()
        End If

        Return result
    End Function

    Private Sub btnFlipHorz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlipHorz.Click
        ' Each click flips the working copy again, so two clicks return it to its earlier
        ' orientation, and the preview is redrawn to match.
        mBaseTemplate.ConvertOrientation(EvlaLia.LayoutCanvas.LayoutOrientations.flip_horz)
        Panel1.BackgroundImage = mBaseTemplate.GenerateGraphicsPanel(Panel1.Width, Panel1.Height)
    End Sub

    Private Sub btnFlipVert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlipVert.Click
        mBaseTemplate.ConvertOrientation(EvlaLia.LayoutCanvas.LayoutOrientations.flip_vert)
        Panel1.BackgroundImage = mBaseTemplate.GenerateGraphicsPanel(Panel1.Width, Panel1.Height)
    End Sub
End Class
