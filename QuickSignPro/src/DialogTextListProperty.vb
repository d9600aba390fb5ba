' Edits a list of strings in a modal multiline text box, with one entry per line. It returns a new
' TextList on OK, or the untouched input on Cancel. One shared dialog instance is reused for every
' call, so Edit sets its title and lines before each ShowDialog.
Imports System.Windows.Forms
Public Class DialogTextListProperty
    Private Shared Form As New DialogTextListProperty()

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Shared Function Edit(ByVal InputValue As TextList, ByVal Title As String) As TextList
        Form.Text = Title

        Form.SetTextList(InputValue.Value)

        Dim IsOK As DialogResult = Form.ShowDialog()

        If IsOK = Windows.Forms.DialogResult.OK Then
            Return New TextList(Form.GetTextList())
        End If

        Return InputValue
    End Function

    Public Sub SetTextList(ByVal lst As List(Of String))
        tbTextList.Clear()
        tbTextList.Lines = lst.ToArray()
    End Sub

    Public Function GetTextList() As List(Of String)
        Dim lst As New List(Of String)

        For Each s As String In tbTextList.Lines
            ' Blank lines are dropped, so a cleared box yields an empty list rather than one empty
            ' entry.
            If s.Length <> 0 Then
                lst.Add(s)
            End If
        Next

        Return lst
    End Function
End Class
