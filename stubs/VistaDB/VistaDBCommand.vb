' Stands in for VistaDB's command (VistaDB.Provider.VistaDBCommand): runs VistaDB SQL on SQLite,
' turning the parts of VistaDB's dialect that SQLite lacks into SQLite's.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace VistaDB.Provider
    Public Class VistaDBCommand
        Implements IDisposable
        Private mConn As VistaDBConnection
        Public Property CommandText As String

        Public Sub New(ByVal commandText As String, ByVal connection As VistaDBConnection)
            Me.CommandText = commandText
            mConn = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Dim m As Match = Regex.Match(CommandText, "^\s*CREATE\s+DATABASE\s+'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
            If m.Success Then
                mConn.CreateDatabase(m.Groups(1).Value.Replace("''", "'"))
                Return 0
            End If
            ' SQLite keeps no column widths, so widening a column has nothing to do.
            If Regex.IsMatch(CommandText, "^\s*ALTER\s+TABLE\s+\w+\s+ALTER\s+COLUMN\s", RegexOptions.IgnoreCase) Then Return 0
            ' "c int NOT NULL IDENTITY(1,1)" with "PRIMARY KEY (c)" is SQLite's "c INTEGER PRIMARY KEY AUTOINCREMENT".
            Dim sql As String = CommandText
            m = Regex.Match(sql, "(\w+)\s+int\s+NOT\s+NULL\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)", RegexOptions.IgnoreCase)
            If m.Success Then
                sql = Regex.Replace(sql, ",\s*PRIMARY\s+KEY\s*\(\s*" & m.Groups(1).Value & "\s*\)", "", RegexOptions.IgnoreCase)
                sql = sql.Replace(m.Value, m.Groups(1).Value & " INTEGER PRIMARY KEY AUTOINCREMENT")
            End If
            Using cmd As New SqliteCommand(sql, mConn.Con)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
