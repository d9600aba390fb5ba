Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Drawing.Design.UITypeEditor
Imports System.Drawing.Printing

''' <summary>
''' Modal editor for a PanelTypesList. The checkable items are the names from
''' ZoneProperties.AssignablePanelTypes.
''' </summary>
Partial Public Class DialogPanelTypesProperty

    ''' <summary>
    ''' Every Edit call reuses this one shared instance. Items are therefore loaded once, and
    ''' SetAllowedPanelTypes must reset the checks left by the previous edit.
    ''' </summary>
    Private Shared Form As New DialogPanelTypesProperty

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Sub New()
        InitializeComponent()

        CheckedListBox1.Items.Clear()
        ' Runs once for the shared instance, so later changes to the assignable types are not
        ' listed.
        CheckedListBox1.Items.AddRange(ZoneProperties.AssignablePanelTypes().ToArray)
    End Sub


    Public Shared Function Edit(ByVal InputValue As PanelTypesList, ByVal Title As String) As PanelTypesList
        Form.Text = Title
        Form.AllowedPanelTypes = InputValue.Value
        ' Cancel returns the original object untouched. OK wraps a newly built list, so the
        ' caller's old list is never altered.
        If Form.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Return New PanelTypesList(Form.AllowedPanelTypes)
        Else
            Return InputValue
        End If
    End Function

    ' Gets or sets the AllowedPanelTypesList  of the dialog
    Public Property AllowedPanelTypes() As List(Of String)
        Get
            ' Return the strings attached to checked items
            Return GetAllowedPanelTypes()
        End Get
        Set(ByVal value As List(Of String))
            ' Set the checked items based on strings
            SetAllowedPanelTypes(value)
        End Set
    End Property

    ''' <summary>
    ''' Everything is unchecked first so that types missing from the input end up unchecked.
    ''' FindStringExact ignores case, and names with no matching item are skipped, so they are
    ''' dropped on OK.
    ''' </summary>
    Private Sub SetAllowedPanelTypes(ByVal types As List(Of String))
        ' Clear all items
        Dim index, itemIndex As Integer
        Dim service As String
        For index = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(index, False)
        Next

        ' Set the check states based on the names in types
        For Each service In types
            ' Get the index associated with this type
            itemIndex = CheckedListBox1.FindStringExact(service)
            ' If item exists then check it
            If itemIndex <> ListBox.NoMatches Then
                CheckedListBox1.SetItemChecked(itemIndex, True)
            End If
        Next
    End Sub

    Private Function GetAllowedPanelTypes() As List(Of String)
        Dim allowedTypes As New List(Of String)
        Dim index As Integer
        ' Get all of the checked items as strings
        For index = 0 To CheckedListBox1.Items.Count - 1
            If (CheckedListBox1.GetItemChecked(index)) Then
                ' Output follows item order and item spelling, not the input's.
                allowedTypes.Add(CheckedListBox1.Items(index))
            End If
        Next
        Return allowedTypes
    End Function


    Private Sub btnCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckAll.Click
        Dim index As Integer
        For index = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(index, True)
        Next
    End Sub

    Private Sub btnCheckNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckNone.Click
        Dim index As Integer
        For index = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(index, False)
        Next
    End Sub
End Class

Public Class PanelTypesList
    ' Variable to store list of panel types
    Private mList As List(Of String)

    ' Creates an empty list of panel types
    Public Sub New()
        mList = New List(Of String)
    End Sub

    ' Creates list of panel types
    Public Sub New(ByVal lst As List(Of String))
        ' Keeps the caller's list itself, so later changes to it show through here.
        mList = lst
    End Sub

    ' Sets or gets the list of strings that represent the selected types
    Public Property Value() As List(Of String)
        Get
            Return mList
        End Get
        Set(ByVal value As List(Of String))
            mList = value
        End Set
    End Property

    ' Overrides the default ToString method
    Public Overrides Function ToString() As String
        ' The property grid shows a blank for an empty list and "<...>" otherwise, never the
        ' names.
        Return IIf(mList.Count = 0, "", "<...>").ToString
    End Function

End Class


' Provides an editor user interface for the AllowedPanelTypes property
Public Class PanelTypesListEditor
    Inherits System.Drawing.Design.UITypeEditor

    Private service As IWindowsFormsEditorService

    ' Displays DialogPanelTypesProperty dialog to allow the user to edit the AllowedPanelTypes property
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, _
       ByVal provider As IServiceProvider, ByVal value As Object) As Object
        ' Without a context, instance or provider, the value comes back unchanged. The service is
        ' only tested for presence, and the dialog shows itself.
        If (Not (context Is Nothing) AndAlso Not (context.Instance Is Nothing) AndAlso Not (provider Is Nothing)) Then
            ' Request an IWindowsFormsEditorService object from the specified System.IServiceProvider object
            service = provider.GetService(GetType(IWindowsFormsEditorService))
            If Not (service Is Nothing) Then
                Return DialogPanelTypesProperty.Edit(value, "Edit " & context.PropertyDescriptor.DisplayName)
            End If
        End If
        Return value
    End Function

    ' Indicates a modal UI for editing a given object's value
    Public Overrides Function _
      GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle

        ' Modal editing is offered only when an instance is bound; otherwise the base style
        ' applies.
        If (Not (context Is Nothing) AndAlso Not (context.Instance Is Nothing)) Then
            Return UITypeEditorEditStyle.Modal
        End If

        Return MyBase.GetEditStyle(context)

    End Function

End Class
