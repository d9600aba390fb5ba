' Lets a property grid edit a list of text lines through one modal dialog, and exchange that list
' with XML files. The designer calls MenuListDataEditor, which hands the current MenuListData to
' the shared Edit method. Edit loads the lines into the dialog's text box and shows it modally. It
' returns a new MenuListData only when OK is pressed. Export and import work only on the text box,
' so imported lines are kept only if the user then confirms with OK.
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.ComponentModel


Partial Public Class DialogMenuListDataProperty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every call to Edit reuses this single shared instance, so title and text box contents are
    ''' overwritten on each call.
    ''' </summary>
    Private Shared Form As New DialogMenuListDataProperty()

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' Cancel or closing the window returns the same InputValue object, so the caller sees no
    ''' change. OK wraps a fresh list read back from the text box.
    ''' </summary>
    Public Shared Function Edit(ByVal InputValue As MenuListData, ByVal Title As String) As MenuListData

        Form.Text = Title
        Form.SetMenuListData(InputValue.Value)

        Dim result As DialogResult = Form.ShowDialog()

        If (result = DialogResult.OK) Then
            Return New MenuListData(Form.GetMenuListData())
        End If
        Return InputValue

    End Function

    Public Sub SetMenuListData(ByVal lst As List(Of String))

        ' The text box is cleared before the lines are assigned, so nothing from the previous edit
        ' of the shared form survives.
        Me.tbMenuListData.Clear()
        Me.tbMenuListData.Lines = lst.ToArray()

    End Sub

    Public Function GetMenuListData() As List(Of String)

        Dim result As New List(Of String)
        ' Only zero-length lines are dropped; a line holding spaces is kept. For example, lines
        ' "A", "", "B" give the list A, B.
        For Each sLine In Me.tbMenuListData.Lines
            If sLine.Length <> 0 Then
                result.Add(sLine)
            End If
        Next
        Return result

    End Function

    Private Sub btnExportXML_Click(sender As System.Object, e As System.EventArgs) Handles btnExportXML.Click
        Dim sfd As New SaveFileDialog()
        sfd.Filter = "xml file | *.xml"
        sfd.OverwritePrompt = True
        Dim res As DialogResult = sfd.ShowDialog()
        If res <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ' The export uses the same filtered lines as OK, so blank lines never reach the file.
        Dim sXml As String = EvlaLia.LZMenuBoard.ConvertMenuDataToXML(Me.GetMenuListData())

        If EvlaLia.FileUtils.StringToFile(sXml, sfd.FileName, "") = False Then
            CodeProject.Dialog.MsgBox.Show(Me, "Failed to save file " & sfd.FileName, "")
        End If
    End Sub

    Private Sub btnImportXML_Click(sender As System.Object, e As System.EventArgs) Handles btnImportXML.Click
        Dim ofd As New OpenFileDialog()
        ofd.Filter = "xml file | *.xml"
        ofd.Multiselect = False
        Dim res As DialogResult = ofd.ShowDialog()
        If res <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        Dim sFilename As String = System.IO.Path.GetFileName(ofd.FileName)
        Dim sFilePath As String = ofd.FileName
        Dim sXML As String
        Dim sError As String = ""
        sXML = EvlaLia.FileUtils.FileToString(sFilePath, sError)

        ' An empty result is taken as a read failure, so an empty file is reported the same way as
        ' an unreadable one.
        If sXML = String.Empty Then
            CodeProject.Dialog.MsgBox.Show(Me, "Failed to read " & ofd.FileName, "")
            Exit Sub
        End If
        Dim lstData As List(Of String) = EvlaLia.LZMenuBoard.XMLToListData(sXML)
        SetMenuListData(lstData)

    End Sub

End Class
Public Class MenuListData
    Private mList As New List(Of String)

    Sub New()
    End Sub

    Sub New(lst As List(Of String))
        ' Keeps a reference to the caller's list rather than a copy, so later changes to that list
        ' show through Value.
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

    Public Overrides Function ToString() As String
        ' The property grid shows nothing for an empty list and "<...>" once it holds any entry.
        Return IIf(mList.Count = 0, "", "<...>").ToString
    End Function

End Class

Public Class MenuListDataEditor
    Inherits System.Drawing.Design.UITypeEditor
    Private service As System.Windows.Forms.Design.IWindowsFormsEditorService = Nothing

    Public Sub New()
        MyBase.New()
    End Sub 'New

    ' Displays the UI for value selection.
    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

        ' Without a context, instance, provider and editor service, the value is returned as given
        ' and no dialog opens.
        If (context IsNot Nothing) AndAlso (context.Instance IsNot Nothing) AndAlso (provider IsNot Nothing) Then
            service = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
            If service IsNot Nothing Then
                Return DialogMenuListDataProperty.Edit(CType(value, MenuListData), "Edit " + context.PropertyDescriptor.DisplayName)
            End If
        End If
        Return value

    End Function

    ' Indicates whether the UITypeEditor provides a form-based (modal) dialog, 
    ' drop down dialog, or no UI outside of the properties window.
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle

        If (context IsNot Nothing) AndAlso (context.Instance IsNot Nothing) Then
            ' Modal style makes the grid show an ellipsis button, which leads to EditValue.
            Return Drawing.Design.UITypeEditorEditStyle.Modal
        End If
        Return MyBase.GetEditStyle(context)

    End Function 'GetEditStyle

End Class
