' Stand-in for the Jet/ACE OLE DB provider (System.Data.OleDb, which Mono does not implement): the
' database file is a SQLite file under the Access file's name, reached through Mono.Data.Sqlite by
' way of SqliteStandIn.SqliteBridge (stubs/Sqlite). Only the classes and members the suite calls.
' Jet's SQL is rewritten for SQLite, parameters are bound by position and booleans are stored as
' Jet's -1 and 0.
Imports Mono.Data.Sqlite
Imports SqliteStandIn

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Four members numbered from 0, so their values differ from the real enum's (Boolean is 11
    ''' there).
    ''' </summary>
    Friend Enum OleDbType
        [Boolean]
        [Date]
        [Integer]
        VarChar
    End Enum

    Friend NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Friend Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Sqlite As New SqliteConnection()

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property ConnectionString As String

        Public ReadOnly Property ConnectionTimeout As Integer
            Get
                Return Sqlite.ConnectionTimeout
            End Get
        End Property

        Public Sub Open()
            SqliteBridge.Open(Sqlite, SqliteBridge.DataSource(ConnectionString))
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Sqlite.Dispose()
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Sqlite.BeginTransaction())
        End Function

        ''' <summary>Tables: {catalog, schema, table, type}; Columns: {catalog, schema, table, column}.
        ''' Gives a row per user table or column that matches the restrictions given.</summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            ' The provider gives many more columns and accepts Nothing for restrictions. Here only
            ' TABLE_NAME (and COLUMN_NAME) come back, only restrictions 2 and 3 are used, and only
            ' tables are listed, not views.
            Dim result As New DataTable()
            result.Columns.Add("TABLE_NAME", GetType(String))
            Dim sql As String = "SELECT m.name FROM sqlite_master AS m WHERE m.type = 'table' AND m.name NOT LIKE 'sqlite%' AND m.name = coalesce(?, m.name) COLLATE NOCASE"
            Dim values As New List(Of Object) From {restrictions(2)}
            If schema = OleDbSchemaGuid.Columns Then
                result.Columns.Add("COLUMN_NAME", GetType(String))
                sql = sql.Replace("FROM sqlite_master AS m", "FROM sqlite_master AS m, pragma_table_info(m.name) AS p").Replace("SELECT m.name", "SELECT m.name, p.name") & " AND p.name = coalesce(?, p.name) COLLATE NOCASE"
                values.Add(restrictions(3))
            End If
            Using reader As SqliteDataReader = SqliteBridge.Command(Sqlite, Nothing, sql, values, -1).ExecuteReader()
                While reader.Read()
                    result.Rows.Add(Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader.GetValue(i)).ToArray())
                End While
            End Using
            Return result
        End Function

    End Class

    Friend Class OleDbTransaction
        Friend ReadOnly Sqlite As SqliteTransaction

        Friend Sub New(ByVal transaction As SqliteTransaction)
            Sqlite = transaction
        End Sub

        Public Sub Commit()
            Sqlite.Commit()
        End Sub

        Public Sub Rollback()
            Sqlite.Rollback()
        End Sub
    End Class

    Friend Class OleDbParameter
        Public Property Value As Object
    End Class

    Friend Class OleDbParameterCollection
        Friend ReadOnly Items As New List(Of OleDbParameter)

        ''' <summary>
        ''' The name and type are ignored, whereas the real provider keeps the type.
        ''' </summary>
        Public Function Add(ByVal parameterName As String, ByVal oleDbType As OleDbType) As OleDbParameter
            Items.Add(New OleDbParameter())
            Return Items.Last()
        End Function

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Items.Add(New OleDbParameter With {.Value = value})
            Return Items.Last()
        End Function

        Public Sub Clear()
            Items.Clear()
        End Sub
    End Class

    Friend Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As OleDbConnection
        Public Property Transaction As OleDbTransaction
        Public ReadOnly Property Parameters As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        ''' <summary>The command as SQLite runs it, with the values bound now.</summary>
        Friend Function ToSqlite() As SqliteCommand
            ' CommandType is ignored, so stored-procedure commands run their text as plain SQL,
            ' unlike the real command.
            Return SqliteBridge.Command(Connection.Sqlite, Transaction?.Sqlite, SqliteBridge.FromJet(CommandText), Parameters.Items.Select(Function(p) p.Value), -1)
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Return New OleDbDataReader(ToSqlite(), behavior)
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

        ''' <summary>
        ''' Does nothing, unlike the real command.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend NotInheritable Class OleDbDataReader
        Inherits SqliteBridgeReader

        Friend Sub New(ByVal command As SqliteCommand, ByVal behavior As CommandBehavior)
            MyBase.New(command, behavior)
        End Sub
    End Class

    ''' <summary>SQLite's adapter over the select command as it stands when it is given.</summary>
    Friend Class OleDbDataAdapter
        Implements IDisposable

        Friend ReadOnly Sqlite As New SqliteDataAdapter()
        Private mSelectCommand As OleDbCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Property SelectCommand As OleDbCommand
            Get
                Return mSelectCommand
            End Get
            Set(ByVal value As OleDbCommand)
                mSelectCommand = value
                ' Parameter values set after this point are missed by Fill, unlike the real
                ' adapter, which reads the command at Fill time.
                Sqlite.SelectCommand = value.ToSqlite()
            End Set
        End Property

        Public ReadOnly Property TableMappings As Common.DataTableMappingCollection
            Get
                Return Sqlite.TableMappings
            End Get
        End Property

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Return Sqlite.Fill(dataSet, srcTable)
        End Function

        Public Function FillSchema(ByVal dataTable As DataTable, ByVal schemaType As SchemaType) As DataTable
            Return Sqlite.FillSchema(dataTable, schemaType)
        End Function

        Public Function Update(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Return Sqlite.Update(dataSet, srcTable)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Sqlite.Dispose()
        End Sub
    End Class

    Friend Class OleDbCommandBuilder
        Private ReadOnly mBuilder As SqliteCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            mBuilder = New SqliteCommandBuilder(adapter.Sqlite)
        End Sub

        Public Property QuotePrefix As String
            Get
                Return mBuilder.QuotePrefix
            End Get
            Set(ByVal value As String)
                mBuilder.QuotePrefix = value
            End Set
        End Property

        Public Property QuoteSuffix As String
            Get
                Return mBuilder.QuoteSuffix
            End Get
            Set(ByVal value As String)
                mBuilder.QuoteSuffix = value
            End Set
        End Property
    End Class

End Namespace
