' Stands in for CCMServerLib's database interface (IDBI) and its local implementation DBILocal,
' which reads and writes whole tables of a VistaDB file through the VistaDB replacement.
Imports VistaDB.Provider

Public Interface IDBI
    Sub Fill(ByVal table As DataTable)
    Sub Update(ByVal table As DataTable)
End Interface

Public Class DBILocal
    Implements IDBI
    Private mConnectionString As String

    Public Sub New(ByVal connectionString As String)
        mConnectionString = connectionString
    End Sub

    ' SELECT * of table.TableName into table.
    Public Sub Fill(ByVal table As DataTable) Implements IDBI.Fill
        Using con As New VistaDBConnection(mConnectionString), da As New VistaDBDataAdapter("SELECT * FROM " & table.TableName, con)
            da.Fill(table)
        End Using
    End Sub

    ' Writes the table's added, changed and deleted rows back to the database.
    Public Sub Update(ByVal table As DataTable) Implements IDBI.Update
        Using con As New VistaDBConnection(mConnectionString), da As New VistaDBDataAdapter("SELECT * FROM " & table.TableName, con)
            da.Update(table)
        End Using
    End Sub
End Class
