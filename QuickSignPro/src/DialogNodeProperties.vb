''' <summary>
''' Shows any object in a property grid so the user can edit its properties, then closes with OK.
''' Callers pass the object through SetProperties before showing the dialog.
''' </summary>
Public Class DialogNodeProperties


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogNodeProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


    End Sub

    Public Sub SetProperties(ByVal obj As Object)


        ' The grid writes each edit to this same instance as it is made, not when OK is pressed.
        PropertyGrid1.SelectedObject = obj

    End Sub

    Private Sub PropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged

    End Sub
End Class
