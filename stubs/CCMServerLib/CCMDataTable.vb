' Stands in for CCMServerLib's CCMDataTable: one DataTable (set up by the subclass) filled from and
' written back to the database through an IDBI.
Public Class CCMDataTable
    Protected mDT As New DataTable
    Private mDBI As IDBI

    Public Sub New()
    End Sub

    Public Sub New(ByVal dbi As IDBI)
        mDBI = dbi
    End Sub

    Public ReadOnly Property Table As DataTable
        Get
            Return mDT
        End Get
    End Property

    Public Function Fill(ByRef errMessage As String) As Boolean
        Try
            mDT.Clear()
            mDBI.Fill(mDT)
            Return True
        Catch ex As Exception
            errMessage = ex.Message
            Return False
        End Try
    End Function

    Public Function ApplyChangesToDB(ByRef errMessage As String) As Boolean
        Try
            mDBI.Update(mDT)
            Return True
        Catch ex As Exception
            errMessage = ex.Message
            Return False
        End Try
    End Function

    ' The value of column col, or defaultValue where it is DBNull.
    Public Function GetData(ByVal row As DataRow, ByVal col As Integer, Optional ByVal defaultValue As Object = Nothing) As Object
        If IsDBNull(row(col)) Then Return defaultValue
        Return row(col)
    End Function

    Public Sub SetData(ByVal row As DataRow, ByVal col As Integer, ByVal value As Object)
        row(col) = value
    End Sub
End Class
