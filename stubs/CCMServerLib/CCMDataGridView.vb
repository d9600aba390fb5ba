' Stands in for CCMServerLib's CCMDataGridView: not a control but a wrapper that sets up a
' DataGridView's columns over a CCMDataTable and binds it to the table.
Public Class CCMDataGridView
    Private mDGV As DataGridView
    Private mCCMDT As CCMDataTable

    Public Sub New(ByVal baseTable As CCMDataTable)
        Me.New(New DataGridView, baseTable)
    End Sub

    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As CCMDataTable)
        mDGV = dgview
        mCCMDT = baseTable
        mDGV.AutoGenerateColumns = False
    End Sub

    Public ReadOnly Property DGV As DataGridView
        Get
            Return mDGV
        End Get
    End Property

    Public ReadOnly Property CCMDT As CCMDataTable
        Get
            Return mCCMDT
        End Get
    End Property

    Private Sub AddColumn(ByVal col As DataGridViewColumn, ByVal name As String, ByVal header As String, ByVal visible As Boolean, ByVal width As Integer)
        col.Name = name
        col.HeaderText = header
        col.Visible = visible
        col.Width = width
        mDGV.Columns.Add(col)
    End Sub

    ' A read-only column showing the table's column dbColumn (tableName names the table it is in).
    Protected Sub AddDBColumn(ByVal dbColumn As String, ByVal tableName As String, ByVal header As String, ByVal width As Integer)
        AddColumn(New DataGridViewTextBoxColumn With {.DataPropertyName = dbColumn, .ReadOnly = True}, dbColumn, header, True, width)
    End Sub

    Protected Sub AddHiddenDBColumn(ByVal dbColumn As String, ByVal tableName As String, ByVal header As String, ByVal width As Integer)
        AddColumn(New DataGridViewTextBoxColumn With {.DataPropertyName = dbColumn, .ReadOnly = True}, dbColumn, header, False, width)
    End Sub

    Protected Sub AddImageColumn(ByVal name As String, ByVal header As String, ByVal visible As Boolean, ByVal width As Integer)
        AddColumn(New DataGridViewImageColumn, name, header, visible, width)
    End Sub

    ' An image column showing the same image in every row (a button).
    Protected Sub AddFixedImageColumn(ByVal name As String, ByVal header As String, ByVal image As Image, ByVal visible As Boolean, ByVal width As Integer)
        AddColumn(New DataGridViewImageColumn With {.Image = image}, name, header, visible, width)
    End Sub

    Protected Sub AddCheckBoxColumn(ByVal name As String, ByVal visible As Boolean, ByVal width As Integer)
        AddColumn(New DataGridViewCheckBoxColumn, name, name, visible, width)
    End Sub

    ' Whole rows are selected; rows are added and deleted through the table, not the grid.
    Protected Sub InitDGV()
        mDGV.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        mDGV.AllowUserToAddRows = False
        mDGV.AllowUserToDeleteRows = False
        StartDataBinding()
    End Sub

    Public Sub StartDataBinding()
        mDGV.DataSource = mCCMDT.Table
    End Sub

    Public Sub SelectNone()
        mDGV.ClearSelection()
    End Sub

    ' The table rows behind the selected grid rows.
    Public Function GetSelectedRows() As List(Of DataRow)
        Dim rows As New List(Of DataRow)
        For Each r As DataGridViewRow In mDGV.SelectedRows
            rows.Add(CType(r.DataBoundItem, DataRowView).Row)
        Next
        Return rows
    End Function
End Class
