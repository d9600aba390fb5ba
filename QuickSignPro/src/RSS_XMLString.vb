''' <summary>
''' Rss feed XML kept in a wrapper so the property grid opens RSSDataEditor for it. It shows
''' "&lt;...&gt;" for any text and blank for none.
''' </summary>
Public Class RSS_XMLString
    Private mString As String

    Public Sub New(ByVal s As String)
        mString = s
    End Sub

    Public Property Value() As String
        Get
            Return mString
        End Get
        Set(ByVal value As String)
            mString = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return IIf(mString = "", "", "<...>").ToString()
    End Function
End Class

Public Class RSSDataEditor
    Inherits System.Drawing.Design.UITypeEditor

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        ' Without a context instance or an editor service no dialog opens and the value is
        ' returned unchanged.
        If Not (context Is Nothing) AndAlso Not (context.Instance Is Nothing) AndAlso Not (provider Is Nothing) Then
            If Not (provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)) Is Nothing) Then
                Return DialogRSSFeedMaker.Edit(CType(value, RSS_XMLString), "Edit " & context.PropertyDescriptor.DisplayName)
            End If
        End If
        Return value
    End Function

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        If Not (context Is Nothing) AndAlso Not (context.Instance Is Nothing) Then
            Return System.Drawing.Design.UITypeEditorEditStyle.Modal
        End If
        Return MyBase.GetEditStyle(context)
    End Function
End Class
