' Stand-in for SQL Server (System.Data.SqlClient; no server can be had here): the database is the
' SQLite file that the connection string's AttachDbFilename names (other keys are ignored), reached
' through Mono.Data.Sqlite by way of SqliteStandIn.SqliteBridge (stubs/Sqlite). Only the classes and
' members DataAccess.SqlDatabase calls. Parameters are bound by their @names, bit values are stored
' as 1 and 0, and the T-SQL that SqlDatabase and database/LocalInformationSql.sql use is rewritten
' for SQLite; text columns compare case-insensitively, as under SQL Server's default collation.
Imports Mono.Data.Sqlite
Imports SqliteStandIn

Namespace Global.System.Data.SqlClient

    Friend Class SqlConnection
        Implements IDisposable

        Friend ReadOnly Sqlite As New SqliteConnection()
        Private ReadOnly mConnectionString As String

        Public Sub New(ByVal connectionString As String)
            mConnectionString = connectionString
        End Sub

        Public ReadOnly Property ConnectionTimeout As Integer
            Get
                Return Sqlite.ConnectionTimeout
            End Get
        End Property

        Public Sub Open()
            SqliteBridge.Open(Sqlite, SqliteBridge.DataSource(mConnectionString, "AttachDbFilename"))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Sqlite.Dispose()
        End Sub

        Public Function BeginTransaction() As SqlTransaction
            Return New SqlTransaction(Sqlite.BeginTransaction())
        End Function

    End Class

    Friend Class SqlTransaction
        Friend ReadOnly Sqlite As SqliteTransaction

        Friend Sub New(ByVal transaction As SqliteTransaction)
            Sqlite = transaction
        End Sub

        Public Sub Commit()
            Sqlite.Commit()
        End Sub
    End Class

    Friend Class SqlParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Friend Class SqlParameterCollection
        Friend ReadOnly Items As New List(Of SqlParameter)

        Public Function Add(ByVal parameterName As String, ByVal sqlDbType As SqlDbType, ByVal size As Integer) As SqlParameter
            Items.Add(New SqlParameter With {.ParameterName = parameterName})
            Return Items.Last()
        End Function

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As SqlParameter
            Items.Add(New SqlParameter With {.ParameterName = parameterName, .Value = value})
            Return Items.Last()
        End Function

        Public Sub Clear()
            Items.Clear()
        End Sub
    End Class

    Friend Class SqlCommand
        Implements IDisposable

        ''' <summary>T-SQL to SQLite, in this order: the IDENTITY_INSERT switches go (SQLite takes a
        ''' given key as it is), sp_rename and SCOPE_IDENTITY become SQLite's, INFORMATION_SCHEMA.COLUMNS
        ''' becomes a query of SQLite's catalogue, an identity key becomes an AUTOINCREMENT key (which
        ''' FillSchema reports as AutoIncrement), (max) goes and nvarchar compares without case.</summary>
        Private Shared ReadOnly Rewrites As String(,) = {
            {"\bSET\s+IDENTITY_INSERT\s+\w+\s+(ON|OFF)\s*;", ""},
            {"\bEXEC\s+sp_rename\s+'(\w+)'\s*,\s*'(\w+)'", "ALTER TABLE $1 RENAME TO $2"},
            {"\bSCOPE_IDENTITY\(\)", "last_insert_rowid()"},
            {"\bINFORMATION_SCHEMA\.COLUMNS\b", "(SELECT m.name AS TABLE_NAME, p.name AS COLUMN_NAME FROM sqlite_master AS m, pragma_table_info(m.name) AS p WHERE m.type = 'table')"},
            {"\bint\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)\s+NOT\s+NULL\s+PRIMARY\s+KEY\b", "INTEGER PRIMARY KEY AUTOINCREMENT"},
            {"\(max\)", ""},
            {"\bnvarchar\b(\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE"}}

        Public Property CommandText As String
        Private ReadOnly Property Connection As SqlConnection
        Public Property Transaction As SqlTransaction
        Public ReadOnly Property Parameters As New SqlParameterCollection()

        Public Sub New(ByVal cmdText As String, ByVal connection As SqlConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        ''' <summary>The command as SQLite runs it, with the values bound now by name.</summary>
        Friend Function ToSqlite() As SqliteCommand
            Dim sql As String = CommandText
            For i As Integer = 0 To Rewrites.GetUpperBound(0)
                Dim replacement As String = Rewrites(i, 1)
                sql = SqliteBridge.OutsideQuotes(sql, Rewrites(i, 0), Function(m) m.Result(replacement))
            Next
            Dim cmd As SqliteCommand = SqliteBridge.Command(Connection.Sqlite, Transaction?.Sqlite, sql, Parameters.Items.Select(Function(p) p.Value), 1)
            For i As Integer = 0 To Parameters.Items.Count - 1
                cmd.Parameters(i).ParameterName = Parameters.Items(i).ParameterName
            Next
            Return cmd
        End Function

        Public Function ExecuteReader() As SqlDataReader
            Return New SqlDataReader(ToSqlite())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = ToSqlite()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = ToSqlite()
                Return SqliteBridge.Narrow(cmd.ExecuteScalar())
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend NotInheritable Class SqlDataReader
        Inherits SqliteBridgeReader

        Friend Sub New(ByVal command As SqliteCommand)
            MyBase.New(command, CommandBehavior.Default)
        End Sub
    End Class

    ''' <summary>SQLite's adapter over the select command.</summary>
    Friend Class SqlDataAdapter
        Implements IDisposable

        Private ReadOnly mSqlite As SqliteDataAdapter

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As SqlConnection)
            mSqlite = New SqliteDataAdapter(New SqlCommand(selectCommandText, selectConnection).ToSqlite())
        End Sub

        Public Function FillSchema(ByVal dataTable As DataTable, ByVal schemaType As SchemaType) As DataTable
            Return mSqlite.FillSchema(dataTable, schemaType)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mSqlite.Dispose()
        End Sub
    End Class

End Namespace
