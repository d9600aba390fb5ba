' Stands in for VistaDB's direct data access (VistaDB.DDA): the engine's PackDatabase and the table
' schema read by GetTableSchema, over SQLite.
Imports Mono.Data.Sqlite

Namespace VistaDB.DDA
    Public Interface IVistaDBDDA
        Sub PackDatabase(ByVal fileName As String, ByVal encryptionKey As String, ByVal backup As Boolean, ByVal callback As Object)
    End Interface

    Public Class VistaDBEngine
        Implements IVistaDBDDA
        Public Shared ReadOnly Connections As New VistaDBEngine

        Public Function OpenDDA() As IVistaDBDDA
            Return Me
        End Function

        ' Packing is SQLite's VACUUM; with backup the file is first copied to <file>.bak.
        Public Sub PackDatabase(ByVal fileName As String, ByVal encryptionKey As String, ByVal backup As Boolean, ByVal callback As Object) Implements IVistaDBDDA.PackDatabase
            fileName = fileName.Replace("\", "/")
            If backup Then IO.File.Copy(fileName, fileName & ".bak", True)
            ' encryptionKey and callback are ignored in this stub, while VistaDB's own
            ' PackDatabase uses the key to open an encrypted database and reports progress through
            ' the callback.
            Using con As New SqliteConnection("Data Source=" & fileName & ";FailIfMissing=True"), cmd As New SqliteCommand("VACUUM", con)
                con.Open()
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    Public Interface IVistaDBTableSchema
        ReadOnly Property ColumnCount As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As ColumnAttributes
    End Interface

    Public Class ColumnAttributes
        Public Property Name As String
    End Class

    Friend Class TableSchema
        Implements IVistaDBTableSchema
        Friend Columns As New List(Of ColumnAttributes)

        Public ReadOnly Property ColumnCount As Integer Implements IVistaDBTableSchema.ColumnCount
            Get
                Return Columns.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ColumnAttributes Implements IVistaDBTableSchema.Item
            Get
                Return Columns(index)
            End Get
        End Property
    End Class
End Namespace
