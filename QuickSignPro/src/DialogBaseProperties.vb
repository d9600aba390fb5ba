Imports EvlaLia

Public Class DialogBaseProperties

    Dim mBase As LayoutCanvas
    Dim mActive As LayoutCanvas

    ''' <summary>
    ''' One shared instance serves every call; a modal form is hidden, not disposed, on Close, so it
    ''' can be shown again.
    ''' </summary>
    Private Shared DLG As New DialogBaseProperties

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' runs a dialog to set the base props of the provided layout
    ''' </summary>
    ''' <param name="baseTemplate">original setting</param>
    ''' <param name="newBase">changed setting, set to the original if user canceled out</param>
    ''' <returns>DialogResult.OK if the user clicked OK</returns>
    ''' <remarks></remarks>
    Public Shared Function RunDialog(ByVal baseTemplate As LayoutCanvas, _
                                     ByRef newBase As LayoutCanvas) As DialogResult
        'backup original template
        Dim buf = baseTemplate.Serialize()

        'create base layout
        Dim base = LayoutCanvas.DeSerialize(buf)

        'create layout propertes object
        Dim props = ZoneProperties.CreateBaseLayoutProperties(base)

        'popultae user interface
        DLG.PropertyGrid1.SelectedObject = props

        'get return value
        Dim dialogState As DialogResult = DLG.ShowDialog()

        ' Any result but OK, including closing the window or pressing Escape, leaves the edited
        ' copy unused and hands back the caller's object.
        If dialogState = Windows.Forms.DialogResult.OK Then
            'apply current settings to layout
            ZoneProperties.UpdateBaseLayoutProperties(props, base)
            'return updated template
            newBase = base
        Else
            'return to original
            newBase = baseTemplate
        End If

        Return dialogState
    End Function

    'Reset Value
    Private Sub ResetValueToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetValueToolStripMenuItem.Click
        If IsNothing(PropertyGrid1.SelectedGridItem) Then
            Return
        End If

        PropertyGrid1.SelectedGridItem.PropertyDescriptor.ResetValue(Nothing)
        ' The grid does not show a value changed through the descriptor until it is refreshed.
        PropertyGrid1.Refresh()

    End Sub

    Private Sub PropertyGridContextMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PropertyGridContextMenu.Opening
        If IsNothing(PropertyGrid1.SelectedGridItem) Then
            e.Cancel = True
            Return
        End If

        ' The menu opens only when the selected property can be reset; otherwise it is cancelled
        ' rather than shown with a disabled item.
        If PropertyGrid1.SelectedGridItem.PropertyDescriptor.CanResetValue(Nothing) Then
            ResetValueToolStripMenuItem.Enabled = True
            e.Cancel = False
        Else
            ResetValueToolStripMenuItem.Enabled = False
            e.Cancel = True
        End If
    End Sub
End Class
