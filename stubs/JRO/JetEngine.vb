' Stand-in for the Jet Replication Objects COM library (JRO), which only exists on Windows. The
' database is a SQLite file here (see stubs/OleDb), so CompactDatabase writes a compacted copy of the
' source file to the destination file with SQLite's VACUUM INTO, through Mono.Data.Sqlite. Like the
' real one, it fails when the source is missing or the destination already exists.
Imports Mono.Data.Sqlite
Imports SqliteStandIn

Namespace Global.JRO

    Public Class JetEngine

        ''' <summary>Both arguments are OLE DB connection strings; only their Data Source is used.</summary>
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Using connection As New SqliteConnection()
                SqliteBridge.Open(connection, SqliteBridge.DataSource(SourceConnection))
                Using command As New SqliteCommand("VACUUM INTO @destination", connection)
                    command.Parameters.AddWithValue("@destination", SqliteBridge.DataSource(Destconnection))
                    command.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

End Namespace
