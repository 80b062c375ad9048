' Wraps one open OLE DB connection to a database file, with a single reusable command and at most
' one current reader. Queries run through ExecuteToResults, then Read advances the reader while
' the typed getters pull columns by ordinal or by name, and CloseResults must release the reader
' before the next statement runs on the connection. Statements without results go through
' ExecuteDirect. BeginTransaction attaches a transaction to the shared command, so every later
' statement joins it until Commit or Rollback detaches it.
Imports System.Data.OleDb
Public Class liDB
    Private mDBConnection As OleDbConnection
    Private mDBCommand As OleDbCommand
    Private mDBResults As OleDbDataReader
    Private mDBTransaction As OleDbTransaction
    Public Sub New(ByVal FileName As String)
        Try
            ' The ACE provider is tried first; if opening fails with a message containing
            ' "provider" after its first character, the Jet provider is used instead, and any
            ' other failure is rethrown.
            mDBConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Persist Security Info=False;Data Source=" & FileName)
            mDBConnection.Open()
        Catch e As Exception
            If e.Message.ToLower.IndexOf("provider") > 0 Then
                mDBConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName)
                mDBConnection.Open()
            Else
                Throw e
            End If
        End Try
        ' The one command is reused for every statement, so CommandText holds the most recent SQL.
        mDBCommand = New OleDbCommand
        mDBCommand.Connection = mDBConnection
    End Sub
    Public Sub ExecuteToResults(ByVal SQL As String)
        mDBCommand.CommandText = SQL
        ' SingleResult asks for the first result set only; the reader stays open until
        ' CloseResults.
        mDBResults = mDBCommand.ExecuteReader(CommandBehavior.SingleResult)
    End Sub
    Public Function ExecuteDirect(ByVal SQL As String) As Integer
        mDBCommand.CommandText = SQL
        Return mDBCommand.ExecuteNonQuery
    End Function
    Public Function Read() As Boolean
        Return mDBResults.Read()
    End Function
    Public Function GetOrdinal(ByVal FieldName As String) As Integer
        Return mDBResults.GetOrdinal(FieldName)
    End Function
    Public Function GetString(ByVal Ordinal As Integer) As String
        Return mDBResults.GetString(Ordinal)
    End Function
    Public Function GetString(ByVal FieldName As String) As String
        Return mDBResults.GetString(mDBResults.GetOrdinal(FieldName))
    End Function
    Public Function GetBoolean(ByVal Ordinal As Integer) As Boolean
        Return mDBResults.GetBoolean(Ordinal)
    End Function
    Public Function GetBoolean(ByVal FieldName As String) As Boolean
        Return mDBResults.GetBoolean(mDBResults.GetOrdinal(FieldName))
    End Function
    ''' <summary>
    ''' The Byte value is widened to Int16, so 255 comes back as 255.
    ''' </summary>
    Public Function GetByte(ByVal Ordinal As Integer) As Int16
        Return mDBResults.GetByte(Ordinal)
    End Function
    ''' <summary>
    ''' Name-based overloads resolve the ordinal on every call; inside a Read loop, calling
    ''' GetOrdinal once and using the ordinal overloads avoids the repeated lookup.
    ''' </summary>
    Public Function GetByte(ByVal FieldName As String) As Int16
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
    Public Function GetDateTime(ByVal Ordinal As Integer) As Date
        Return mDBResults.GetDateTime(Ordinal)
    End Function
    Public Function GetDateTime(ByVal FieldName As String) As Date
        Return mDBResults.GetDateTime(mDBResults.GetOrdinal(FieldName))
    End Function
    Public Function IsDBNull(ByVal Ordinal As Integer) As Boolean
        Return mDBResults.IsDBNull(Ordinal)
    End Function
    Public Function IsDBNull(ByVal FieldName As String) As Boolean
        Return mDBResults.IsDBNull(mDBResults.GetOrdinal(FieldName))
    End Function
    Public Sub BeginTransaction()
        mDBTransaction = mDBConnection.BeginTransaction
        mDBCommand.Transaction = mDBTransaction
    End Sub
    ''' <summary>
    ''' Commit and Rollback need a prior BeginTransaction; both detach the transaction from the
    ''' shared command so later statements run outside it.
    ''' </summary>
    Public Sub Commit()
        mDBTransaction.Commit()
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
