' Stands in for VistaDB's ADO.NET connection (VistaDB.Provider.VistaDBConnection): hands on to SQLite
' through Mono.Data.Sqlite. The data source is a Windows-style path, so \ becomes /.
Imports Mono.Data.Sqlite
Imports VistaDB.DDA

Namespace VistaDB.Provider
    Public Class VistaDBConnection
        Implements IDisposable
        Friend Con As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Con = New SqliteConnection(connectionString.Replace("\", "/"))
        End Sub

        ' Makes the file (CREATE DATABASE) and leaves the connection open on it.
        Friend Sub CreateDatabase(ByVal path As String)
            Con = New SqliteConnection("Data Source=" & path.Replace("\", "/"))
            Con.Open()
        End Sub

        Public Sub Open()
            Con.Open()
        End Sub

        Public Sub Close()
            If Con IsNot Nothing Then Con.Close()
        End Sub

        Public Function GetSchema(ByVal collectionName As String) As DataTable
            Return Con.GetSchema(collectionName)
        End Function

        Public Function GetTableSchema(ByVal tableName As String) As IVistaDBTableSchema
            Dim schema As New TableSchema
            Using cmd As New SqliteCommand("SELECT name FROM pragma_table_info(@t)", Con)
                cmd.Parameters.AddWithValue("@t", tableName)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        schema.Columns.Add(New ColumnAttributes With {.Name = r.GetString(0)})
                    End While
                End Using
            End Using
            Return schema
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If Con IsNot Nothing Then Con.Dispose()
        End Sub
    End Class
End Namespace
