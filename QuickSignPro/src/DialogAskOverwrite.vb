''' <summary>
''' Yes / No / Yes to all / No to all question. The caller sets tbMessage.Text, shows the dialog
''' and reads Result; closing it any other way leaves Result at None.
''' </summary>
Public Class DialogAskOverwrite

    Public Enum CustomResult
        None
        Yes
        No
        YesToAll
        NoToall
    End Enum

    Public Result As CustomResult = CustomResult.None

    Private Sub DialogAskOverwrite_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Result = CustomResult.None
    End Sub

    Private Sub Answer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click, btnNo.Click, btnYesToAll.Click, btnNoToAll.Click
        If sender Is btnYes Then
            Result = CustomResult.Yes
        ElseIf sender Is btnNo Then
            Result = CustomResult.No
        ElseIf sender Is btnYesToAll Then
            Result = CustomResult.YesToAll
        Else
            Result = CustomResult.NoToall
        End If
        Me.Close()
    End Sub
End Class
