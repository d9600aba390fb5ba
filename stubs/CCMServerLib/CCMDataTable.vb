' Stands in for CCMServerLib's CCMDataTable (placeholder: only the part the 003 log tables use;
' the data-layer version of this file replaces it).
Public Class CCMDataTable
    Protected mDT As New DataTable

    Public ReadOnly Property Table As DataTable
        Get
            Return mDT
        End Get
    End Property
End Class
