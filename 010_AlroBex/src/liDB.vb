' Wraps one OleDb connection to a .mdb file and a single command object reused by every statement.
' Callers run SQL through ExecuteDirect or ExecuteToResults, then walk the open reader with Read
' and the typed getters until CloseResults. BeginTransaction attaches a transaction to that same
' command until Commit or Rollback. CreateDataSet fills one in-memory table and remembers its
' query and table name, so SaveDataSet can rebuild an adapter later and write the changes back.
Imports System
Imports System.Data
Imports System.Data.OleDb

Public Class liDB
    Private mDBConnection As OleDbConnection
    Private mDBCommand As OleDbCommand
    Private mDBResults As OleDbDataReader
    Private mDBTransaction As OleDbTransaction
    ''' <summary>
    ''' These three fields are set together by CreateDataSet and read by SaveDataSet, so only one
    ''' data set is tracked at a time.
    ''' </summary>
    Private mDataSet As DataSet
    Private mDataSetSQL As String
    Private mDataSetTableName As String
    Public Sub New(ByVal FileName As String)
        ' The newer provider is tried first, then the older one when the newer one cannot be used.
        Try
            mDBConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Persist Security Info=False;Data Source=" & FileName)
            mDBConnection.Open()
        Catch ex As Exception
            ' Only an error that names the provider, such as an unregistered provider, triggers
            ' the fallback, and other errors like a missing file reach the caller.
            If ex.Message.ToLower.IndexOf("provider") > 0 Then
                mDBConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName)
                mDBConnection.Open()
            Else
                Throw ex
            End If
        End Try
        ' Setting CommandText on this shared command replaces the previous statement.
        mDBCommand = New OleDbCommand()
        mDBCommand.Connection = mDBConnection
    End Sub

    Public Sub ExecuteToResults(ByVal SQL As String)
        mDBCommand.CommandText = SQL
        ' The reader stays in mDBResults for Read, the getters and HasRows, and should be closed
        ' with CloseResults before the field is reused.
        mDBResults = mDBCommand.ExecuteReader(CommandBehavior.SingleResult)
    End Sub

    Public Function ExecuteDirect(ByVal SQL As String) As Integer
        mDBCommand.CommandText = SQL
        ' Returns the number of rows the statement affected.
        ExecuteDirect = mDBCommand.ExecuteNonQuery()
    End Function

    Public Function Read() As Boolean
        Read = mDBResults.Read()
    End Function

    Public Sub CreateDataSet(ByVal SQL As String, ByVal TableName As String, ByVal CreateSql As String)
        mDataSetSQL = SQL
        mDataSetTableName = TableName
        Dim mDBAdapter As New OleDbDataAdapter(SQL, mDBConnection)
        mDataSet = New DataSet()
        Dim Filledlocally As Boolean
        ' If the first fill fails and CreateSql is given, that SQL runs and the fill is retried.
        ' For example, with a missing table the first Fill throws, CreateSql creates the table,
        ' and the retry yields an empty table. A second failure propagates.
        Try
            mDBAdapter.Fill(mDataSet, TableName)
            Filledlocally = True
        Catch ex As Exception
            If CreateSql = String.Empty Then
                Throw ex
            Else
                Filledlocally = False
            End If
        End Try
        If Filledlocally = False AndAlso CreateSql <> String.Empty Then
            ExecuteDirect(CreateSql)
            mDBAdapter.Fill(mDataSet, TableName)
        End If
    End Sub

    Public Function SaveDataSet() As String
        Dim mDBAdapter As New OleDbDataAdapter()
        ' Depends on CreateDataSet having run first to set the query, table name and data set.
        mDBAdapter.SelectCommand = New OleDbCommand(mDataSetSQL, mDBConnection)
        ' Maps the adapter's default "Table" name to the stored table name, so Update finds the
        ' filled table.
        mDBAdapter.TableMappings.Add("Table", mDataSetTableName)
        ' The builder derives INSERT, UPDATE and DELETE from the select query, and the bracket
        ' quotes let column names with spaces or reserved words work.
        Dim mDBCommandBuilder As New OleDbCommandBuilder(mDBAdapter)
        mDBCommandBuilder.QuotePrefix = "["
        mDBCommandBuilder.QuoteSuffix = "]"
        Try
            ' Only rows whose RowState shows a change are written.
            mDBAdapter.Update(mDataSet, mDataSetTableName)
        Catch ex As Exception
            Dim msg As String = ""
            ' Only "OK" means success; a failure returns each row error after a line break, or the
            ' exception message if no row has one.
            For Each errRow As DataRow In mDataSet.Tables(0).GetErrors
                msg &= ControlChars.CrLf & errRow.RowError
            Next
            If msg = "" Then msg = ex.Message
            Return msg
        End Try

        Return "OK"
    End Function

    ''' <summary>
    ''' Look up the ordinal once, then pass it to the typed getters for each row.
    ''' </summary>
    Public Function GetOrdinal(ByVal FieldName As String) As Integer
        GetOrdinal = mDBResults.GetOrdinal(FieldName)
    End Function

    ''' <summary>
    ''' The typed getters read the current row and throw on a null value, so check IsDBNull first.
    ''' </summary>
    Public Function GetString(ByVal Ordinal As Integer) As String
        GetString = mDBResults.GetString(Ordinal)
    End Function

    Public Function GetBoolean(ByVal Ordinal As Integer) As Boolean
        GetBoolean = mDBResults.GetBoolean(Ordinal)
    End Function

    Public Function GetInt16(ByVal Ordinal As Integer) As Short
        GetInt16 = mDBResults.GetInt16(Ordinal)
    End Function

    Public Function GetInt32(ByVal Ordinal As Integer) As Integer
        GetInt32 = mDBResults.GetInt32(Ordinal)
    End Function

    Public Function GetDateTime(ByVal Ordinal As Integer) As DateTime
        GetDateTime = mDBResults.GetDateTime(Ordinal)
    End Function

    Public Function IsDBNull(ByVal Ordinal As Integer) As Boolean
        IsDBNull = mDBResults.IsDBNull(Ordinal)
    End Function

    Public Sub BeginTransaction()
        ' Statements run through the shared command after this take part in the transaction.
        mDBTransaction = mDBConnection.BeginTransaction()
        mDBCommand.Transaction = mDBTransaction
    End Sub

    Public Sub Commit()
        mDBTransaction.Commit()
        ' Clearing the reference lets later statements run outside any transaction.
        mDBCommand.Transaction = Nothing
    End Sub

    Public Sub Rollback()
        mDBTransaction.Rollback()
        mDBCommand.Transaction = Nothing
    End Sub

    Public Sub CloseResults()
        mDBResults.Close()
    End Sub

    Public Sub Close()
        ' Closes the connection only, so an open reader should be closed with CloseResults first.
        mDBConnection.Close()
    End Sub

    Public ReadOnly Property HasRows() As Boolean
        Get
            HasRows = mDBResults.HasRows
        End Get
    End Property

    Public ReadOnly Property CommandText() As String
        Get
            CommandText = mDBCommand.CommandText
        End Get
    End Property

    Public ReadOnly Property DataSet() As DataSet
        Get
            DataSet = mDataSet
        End Get
    End Property

End Class
