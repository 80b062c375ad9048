' Wraps one OLE DB connection to an Access file, plus a single reusable command, for executing
' SQL. Statements either run directly and return a row count, or fill one held reader that the
' typed getters read row by row. ExecuteToResults must come before Read, HasRows, CloseResults or
' any getter, and BeginTransaction before Commit or Rollback.
Imports System.Data.OleDb

Public Class liDB

    Private mDBConnection As OleDbConnection
    Private mDBCommand As OleDbCommand
    Private mDBResults As OleDbDataReader
    Private mDBTransaction As OleDbTransaction

    Public Sub New(ByVal FileName As String)
        Try
            mDBConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Persist Security Info=False;Data Source=" & FileName)
            mDBConnection.Open()
        Catch ex As Exception
            ' The Jet provider is tried only when the error message mentions "provider" in any
            ' case, such as when ACE is not registered; any other failure is rethrown.
            If ex.Message.ToLower.IndexOf("provider") > 0 Then
                mDBConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName)
                mDBConnection.Open()
            Else
                Throw ex
            End If
        End Try

        ' One command is reused, so each Execute call replaces the previous CommandText.
        mDBCommand = New OleDbCommand
        mDBCommand.Connection = mDBConnection
    End Sub

    Public Sub ExecuteToResults(ByVal SQL As String)
        ' The earlier reader is closed first, because a connection holds only one open reader at a
        ' time.
        If mDBResults IsNot Nothing AndAlso Not mDBResults.IsClosed Then mDBResults.Close()
        mDBCommand.CommandText = SQL
        ' SingleResult returns only the first result set of the statement.
        mDBResults = mDBCommand.ExecuteReader(CommandBehavior.SingleResult)
    End Sub

    Public Function ExecuteDirect(ByVal SQL As String) As Integer
        mDBCommand.CommandText = SQL
        Return mDBCommand.ExecuteNonQuery()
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
    ''' The byte is widened to Int16 on return. The by-name overloads look up the ordinal on every
    ''' call.
    ''' </summary>
    Public Function GetByte(ByVal Ordinal As Integer) As Int16
        Return mDBResults.GetByte(Ordinal)
    End Function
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

    ''' <summary>
    ''' OLE DB requires commands on a connection with a pending transaction to be enlisted, so the
    ''' command is bound to it here.
    ''' </summary>
    Public Sub BeginTransaction()
        mDBTransaction = mDBConnection.BeginTransaction()
        mDBCommand.Transaction = mDBTransaction
    End Sub

    ''' <summary>
    ''' Commit and Rollback detach the command, so later statements run outside any transaction.
    ''' </summary>
    Public Sub Commit()
        mDBTransaction.Commit()
        mDBCommand.Transaction = Nothing
    End Sub

    Public Sub Rollback()
        mDBTransaction.Rollback()
        mDBCommand.Transaction = Nothing
    End Sub

    Public ReadOnly Property HasRows() As Boolean
        Get
            Return mDBResults.HasRows
        End Get
    End Property

    Public Sub CloseResults()
        mDBResults.Close()
    End Sub
    ''' <summary>
    ''' Only the connection is closed here; the results are closed by CloseResults.
    ''' </summary>
    Public Sub Close()
        mDBConnection.Close()
    End Sub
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
