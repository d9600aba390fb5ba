' Lets a PropertyGrid edit a list of image file names. ImageListFiles wraps a List(Of String).
' ImageListEditor reports a modal edit style and passes the current ImageListFiles to
' DialogImageListProperty.Edit, returning whatever that gives back. MultiLineString1 wraps a
' single string the same way, and both wrappers show "<...>" in the grid when they hold something
' and a blank otherwise.
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.ComponentModel

Public Class MultiLineString1
    Private mString As String
    Private mS As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal s As String)
        mString = s
    End Sub

    Public Property Value() As String
        Get
            Return mString
        End Get
        Set(ByVal Value As String)
            mString = Value
        End Set
    End Property


    Public Overrides Function ToString() As String
        ' IIf returns Object, hence the ToString call.
        Return IIf(mString = "", "", "<...>").ToString
    End Function
End Class


Public Class ImageListFiles

    Private mList As List(Of String)

    Public Sub New()
        mList = New List(Of String)
    End Sub
    Public Sub New(ByVal lst As List(Of String))
        ' Stores the caller's list itself, so changes through either reference are seen by both.
        mList = lst
    End Sub


    Public Property Value() As List(Of String)
        Get
            Return mList
        End Get
        Set(ByVal Value As List(Of String))
            mList = Value
        End Set
    End Property


    Public Overrides Function ToString() As String
        ' Value must not be Nothing here, or reading Count throws.
        Return IIf(mList.Count = 0, "", "<...>").ToString
    End Function
End Class


Public Class ImageListEditor
    Inherits System.Drawing.Design.UITypeEditor

    Private service As IWindowsFormsEditorService

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        ' If there is no context, instance, provider or editor service, the value is returned
        ' unchanged.
        If Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing Then
            ' lets see if we can get a windows forms editor service.

            service = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            ' did it work ?
            If Not service Is Nothing Then
                'create instance of the machine editor dialog
                Return DialogImageListProperty.Edit(CType(value, ImageListFiles), "Edit " + context.PropertyDescriptor.DisplayName)
            End If
        End If
        ' return object unchanged
        Return value
    End Function


    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        ' tell the propertyGrid who wish to edit this value
        If Not context Is Nothing AndAlso Not context.Instance Is Nothing Then
            ' Modal makes the grid show an ellipsis button that calls EditValue; without a
            ' context, the base style is used.
            Return UITypeEditorEditStyle.Modal
        End If
        Return MyBase.GetEditStyle(context)
    End Function
End Class
