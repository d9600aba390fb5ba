' Stands in for CodeProject.Dialog (MsgBox / DlgBox): message boxes and common dialogs shown over their owner.
Namespace CodeProject.Dialog

    Public Class MsgBox
        Public Shared Function Show(ByVal text As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK) As DialogResult
            Return MessageBox.Show(text, caption, buttons)
        End Function

        Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None) As DialogResult
            Return MessageBox.Show(owner, text, caption, buttons, icon)
        End Function
    End Class

    Public Class DlgBox
        Public Shared Function ShowDialog(ByVal d As CommonDialog) As DialogResult
            Return d.ShowDialog()
        End Function
    End Class

End Namespace
