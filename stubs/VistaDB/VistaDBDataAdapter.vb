' Stands in for VistaDB's VistaDBDataAdapter together with its VistaDBCommandBuilder: hands on to
' SQLite's adapter; the built INSERT/UPDATE/DELETE take the row values as parameters.
Imports Mono.Data.Sqlite

Namespace VistaDB.Provider
    Public Class VistaDBDataAdapter
        Implements IDisposable
        Private mDA As SqliteDataAdapter

        Public Sub New(ByVal selectCommandText As String, ByVal connection As VistaDBConnection)
            mDA = New SqliteDataAdapter(selectCommandText, connection.Con)
            ' Rows are found by their primary key alone.
            Dim cb As New SqliteCommandBuilder(mDA) With {.ConflictOption = ConflictOption.OverwriteChanges}
        End Sub

        Public Function Fill(ByVal table As DataTable) As Integer
            Return mDA.Fill(table)
        End Function

        Public Function Update(ByVal table As DataTable) As Integer
            Return mDA.Update(table)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mDA.Dispose()
        End Sub
    End Class
End Namespace
