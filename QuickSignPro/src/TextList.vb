' Wraps a string list as a property value and supplies a design-time editor for it. The editor
' opens the list dialog modally when the property grid supplies a context, an instance and an
' editor service. EditValue hands back whatever the dialog returns, so on Cancel the grid receives
' the original TextList.
Imports System.Collections.Generic

Public Class TextList
    Private mList As List(Of String)

    Public Sub New()
        mList = New List(Of String)
    End Sub

    Public Sub New(ByVal lst As List(Of String))
        ' The list is stored by reference, not copied, so later changes by the caller show through
        ' Value.
        mList = lst
    End Sub

    Public Property Value() As List(Of String)
        Get
            Return mList
        End Get
        Set(ByVal Val As List(Of String))
            mList = Val
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' The grid shows the placeholder for any non-empty list and an empty string otherwise.
        Return IIf(mList.Count = 0, "", "<...>").ToString()
    End Function
End Class

Public Class TextListEditor
    Inherits System.Drawing.Design.UITypeEditor

    Private service As System.Windows.Forms.Design.IWindowsFormsEditorService

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If Not (context Is Nothing) AndAlso Not (context.Instance Is Nothing) AndAlso Not (provider Is Nothing) Then
            service = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)

            If Not (service Is Nothing) Then
                Return DialogTextListProperty.Edit(CType(value, TextList), "Edit " & context.PropertyDescriptor.DisplayName)
            End If
        End If
        ' Without a context, an instance or an editor service, the value passes back unchanged.
        Return value
    End Function

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        If Not (context Is Nothing) AndAlso Not (context.Instance Is Nothing) Then
            Return System.Drawing.Design.UITypeEditorEditStyle.Modal
        End If

        Return MyBase.GetEditStyle(context)
    End Function
End Class
