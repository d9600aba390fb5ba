' Wraps a string and a list of file paths as values that can appear in a property grid, and
' supplies a modal editor for the path list. The grid passes a PlaylistFiles value to
' PlayListEditor. The editor hands it to DialogPlayListProperty.Edit and returns either the same
' object or a new one built from the edited list. Both wrappers override ToString so that a cell
' shows "<...>" when a value is present and stays empty otherwise.
Imports System
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Public Class MultiLineString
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
        Set(ByVal value As String)
            mString = value
        End Set
    End Property


    ''' <summary>
    ''' Visual Basic string comparison treats Nothing as equal to "", so an unset value and an empty
    ''' string both display as an empty cell.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return IIf(mString = "", "", "<...>").ToString()
    End Function ' End ToString
End Class


Public Class PlaylistFiles
    Private mList As List(Of String)

    Public Sub New()
        mList = New List(Of String)
    End Sub

    Public Sub New(ByVal lst As List(Of String))
        mList = lst
    End Sub

    Public Property Value() As List(Of String)
        Get
            Return mList
        End Get
        Set(ByVal value As List(Of String))
            mList = value
        End Set
    End Property

    ''' <summary>
    ''' Value must not be Nothing here, since Count is read directly; an empty list displays as an
    ''' empty cell.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return IIf(mList.Count = 0, "", "<...>").ToString()
    End Function ' End ToString
End Class

Public Class PlayListEditor
    Inherits UITypeEditor
    Private service As IWindowsFormsEditorService

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The playlist dialog opens only when a context, its instance and a provider exist and the
    ''' provider supplies the Windows Forms editor service. In any other case the incoming value
    ''' comes back unchanged. The dialog title is "Edit " plus the property's display name.
    ''' </summary>
    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If Not (context Is Nothing) AndAlso Not (context.Instance Is Nothing) AndAlso Not (provider Is Nothing) Then
            service = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If Not (service Is Nothing) Then
                Return DialogPlayListProperty.Edit(CType(value, PlaylistFiles), "Edit " + context.PropertyDescriptor.DisplayName)
            End If
        End If
        Return value
    End Function ' End EditValue

    ''' <summary>
    ''' Modal style gives the grid an ellipsis button that calls EditValue; without a context or
    ''' instance the base style is used.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        If Not (context Is Nothing) AndAlso Not (context.Instance Is Nothing) Then
            Return UITypeEditorEditStyle.Modal
        End If
        Return MyBase.GetEditStyle(context)
    End Function ' End GetEditStyle

End Class
