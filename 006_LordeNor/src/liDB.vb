' Wraps one OleDb connection to a database file, with a single command, reader and transaction
' that every call reuses. Callers run a query with ExecuteToResults, step through rows with Read,
' fetch typed values by ordinal or column name, and then call CloseResults before the next
' command. ExecuteDirect and ExecuteScalar run statements without a reader. BeginTransaction
' attaches a transaction to the shared command until Commit or Rollback detaches it.
Imports System.Data.OleDb

Public Class liDB
    Private mDBConnection As OleDbConnection
    Private mDBCommand As OleDbCommand
    Private mDBResults As OleDbDataReader
    Private mDBTransaction As OleDbTransaction

    Public Sub New(ByVal FileName As String)
        ' Tries the ACE provider first; if opening throws and the message contains "provider"
        ' after its first character, it retries with the Jet 4.0 provider, otherwise the exception
        ' propagates.
        Try
            mDBConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Persist Security Info=False;Data Source=" & FileName)
            mDBConnection.Open()
        Catch ex As Exception
            If ex.Message.ToLower.IndexOf("provider") > 0 Then
                mDBConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName)
                mDBConnection.Open()
            Else
                Throw ex
            End If
        End Try
        mDBCommand = New OleDbCommand
        mDBCommand.Connection = mDBConnection
    End Sub

    Public Sub ExecuteToResults(ByVal SQL As String)
        mDBCommand.CommandText = SQL
        ' Replaces the stored reader; ADO.NET allows only one open reader per connection, so the
        ' previous one must be closed with CloseResults before this or any other Execute call.
        mDBResults = mDBCommand.ExecuteReader(CommandBehavior.SingleResult)
    End Sub

    Public Function ExecuteDirect(ByVal SQL As String) As Integer
        mDBCommand.CommandText = SQL
        Return mDBCommand.ExecuteNonQuery
    End Function

    Public Function ExecuteScalar(ByVal SQL As String) As Integer
        mDBCommand.CommandText = SQL
        ' A query returning no row gives Nothing, which CInt turns into 0; a DBNull first column
        ' raises InvalidCastException, and non-integral numbers are rounded.
        Return CInt(mDBCommand.ExecuteScalar)
    End Function

    Public Function Read() As Boolean
        Return mDBResults.Read
    End Function

    Public Function GetOrdinal(ByVal FieldName As String) As Integer
        Return mDBResults.GetOrdinal(FieldName)
    End Function

    ''' <summary>
    ''' Typed getters throw on a null field, so test IsDBNull first for nullable columns.
    ''' </summary>
    Public Function GetString(ByVal Ordinal As Integer) As String
        Return mDBResults.GetString(Ordinal)
    End Function

    ''' <summary>
    ''' The name overloads look up the ordinal on every call; in a loop over many rows, resolve it
    ''' once with GetOrdinal and use the ordinal overloads.
    ''' </summary>
    Public Function GetString(ByVal FieldName As String) As String
        Return mDBResults.GetString(mDBResults.GetOrdinal(FieldName))
    End Function

    Public Function GetBoolean(ByVal Ordinal As Integer) As Boolean
        Return mDBResults.GetBoolean(Ordinal)
    End Function

    Public Function GetBoolean(ByVal FieldName As String) As Boolean
        Return mDBResults.GetBoolean(mDBResults.GetOrdinal(FieldName))
    End Function

    Public Function GetByte(ByVal Ordinal As Integer) As Byte
        Return mDBResults.GetByte(Ordinal)
    End Function

    Public Function GetByte(ByVal FieldName As String) As Byte
        Return mDBResults.GetByte(mDBResults.GetOrdinal(FieldName))
    End Function

    Public Function GetInt16(ByVal Ordinal As Integer) As Int16
        Return mDBResults.GetInt16(Ordinal)
    End Function

    Public Function GetInt16(ByVal FieldName As String) As Int16
        Return mDBResults.GetInt16(mDBResults.GetOrdinal(FieldName))
    End Function

    Public Function GetInt32(ByVal Ordinal As Integer) As Int32
        Return mDBResults.GetInt32(Ordinal)
    End Function

    Public Function GetInt32(ByVal FieldName As String) As Int32
        Return mDBResults.GetInt32(mDBResults.GetOrdinal(FieldName))
    End Function

    Public Function GetDateTime(ByVal Ordinal As Integer) As DateTime
        Return mDBResults.GetDateTime(Ordinal)
    End Function

    Public Function GetDateTime(ByVal FieldName As String) As DateTime
        Return mDBResults.GetDateTime(mDBResults.GetOrdinal(FieldName))
    End Function

    Public Function IsDBNull(ByVal Ordinal As Integer) As Boolean
        Return mDBResults.IsDBNull(Ordinal)
    End Function

    Public Function IsDBNull(ByVal FieldName As String) As Boolean
        Return mDBResults.IsDBNull(mDBResults.GetOrdinal(FieldName))
    End Function

    Public Sub BeginTransaction()
        ' The shared command must carry the transaction, since OleDb rejects commands on a
        ' connection with a pending transaction unless they are enlisted in it.
        mDBTransaction = mDBConnection.BeginTransaction
        mDBCommand.Transaction = mDBTransaction
    End Sub

    Public Sub Commit()
        mDBTransaction.Commit()
        ' Detaches the finished transaction so later commands run outside it; BeginTransaction
        ' must have been called first.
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
        mDBConnection.Close()
    End Sub

    Public ReadOnly Property HasRows() As Boolean
        Get
            ' This is meaningful only after ExecuteToResults has set the reader.
            Return mDBResults.HasRows
        End Get
    End Property

    Public ReadOnly Property CommandText() As String
        Get
            Return mDBCommand.CommandText
        End Get
    End Property

    Public ReadOnly Property ConnectionString() As String
        Get
            Return mDBConnection.ConnectionString
        End Get
    End Property

End Class
