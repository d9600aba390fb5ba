' Holds a menu board list's column count and up to four column text settings. It also wraps them
' for the property grid, which shows a one-line summary and opens a modal editor.
' MenuBoardListPropertyEditor passes the wrapped value to DialogMenuBoardListProperty.Edit and
' returns that result to the grid.
Imports EvlaLia

Public Class ListFormatProperties
    ''' <summary>
    ''' Starts at one column. Only col1 through colN, for N equal to this count, are read by the
    ''' summary.
    ''' </summary>
    Public numOfCol As Integer = 1
    Public col1 As LZMenuBoard.ColumnTextProperties
    Public col2 As LZMenuBoard.ColumnTextProperties
    Public col3 As LZMenuBoard.ColumnTextProperties
    Public col4 As LZMenuBoard.ColumnTextProperties
End Class

Public Class MenuBoardListProperties

    Private mData As New ListFormatProperties()
    Sub New()
    End Sub

    ''' <summary>
    ''' Stores the given object itself, so edits made through Value affect the caller's instance.
    ''' </summary>
    Sub New(ltd As ListFormatProperties)
        mData = ltd
    End Sub

    Public Property Value() As ListFormatProperties
        Get
            Return mData
        End Get
        Set(ByVal value As ListFormatProperties)
            mData = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' A missing value or a column count of zero or less falls through to "<...>".
        If (IsNothing(mData) = False) AndAlso (mData.numOfCol > 0) Then
            With mData
                Dim n As Integer = .numOfCol
                Dim s As String = ""

                ' Each If guard keeps unused higher columns from being dereferenced. For two
                ' columns with alignments A and B, the summary is "2 Columns, Row 1=(A,B) Other
                ' Rows=(A,B)". A count above four still lists only four alignments.
                s = If(n >= 1, "Row 1=(" + .col1.Row1TextProperties.AlignHoriz.ToString(), "")
                s += If(n >= 2, "," + .col2.Row1TextProperties.AlignHoriz.ToString(), "")
                s += If(n >= 3, "," + .col3.Row1TextProperties.AlignHoriz.ToString(), "")
                s += If(n >= 4, "," + .col4.Row1TextProperties.AlignHoriz.ToString(), "")
                s += ") "

                s += If(n >= 1, "Other Rows=(" + .col1.OtherRowsTextProperties.AlignHoriz.ToString(), "")
                s += If(n >= 2, "," + .col2.OtherRowsTextProperties.AlignHoriz.ToString(), "")
                s += If(n >= 3, "," + .col3.OtherRowsTextProperties.AlignHoriz.ToString(), "")
                s += If(n >= 4, "," + .col4.OtherRowsTextProperties.AlignHoriz.ToString(), "")
                s += ")"

                If (.numOfCol = 1) Then
                    ' The singular form skips argument 0 and uses only the built summary string.
                    Return String.Format("1 Column, {1}", .numOfCol, s)
                Else
                    Return String.Format("{0} Columns, {1}", .numOfCol, s)
                End If
            End With
        End If
        Return "<...>"
    End Function

End Class

#Region "PropertyEditor"

Public Class MenuBoardListPropertyEditor
    Inherits System.Drawing.Design.UITypeEditor

    Private service As System.Windows.Forms.Design.IWindowsFormsEditorService = Nothing

    Public Sub New()
        MyBase.New()
    End Sub 'New

    ' Displays the UI for value selection.
    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

        ' If context, instance, provider or editor service is missing, the original value is
        ' returned without showing a dialog.
        If (context IsNot Nothing) AndAlso (context.Instance IsNot Nothing) AndAlso (provider IsNot Nothing) Then
            service = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
            If service IsNot Nothing Then
                Return DialogMenuBoardListProperty.Edit(CType(value, MenuBoardListProperties), "Edit " + context.PropertyDescriptor.DisplayName)
            End If
        End If
        Return value

    End Function

    ' Indicates whether the UITypeEditor provides a form-based (modal) dialog, 
    ' drop down dialog, or no UI outside of the properties window.
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle

        If (context IsNot Nothing) AndAlso (context.Instance IsNot Nothing) Then
            ' Modal style gives the grid an ellipsis button. Without a context instance, the base
            ' class decides the style.
            Return Drawing.Design.UITypeEditorEditStyle.Modal
        End If
        Return MyBase.GetEditStyle(context)

    End Function 'GetEditStyle

End Class

#End Region
