' Wraps one OleDb connection to a database file, with a single shared command, one current reader
' and one transaction. Callers run a query with ExecuteToResults, advance with Read and fetch
' typed values by ordinal or column name, then call CloseResults. An OleDb connection allows only
' one open reader, so close it before running another statement. BeginTransaction binds the
' transaction to the shared command, so every statement runs inside it until Commit or Rollback.
Imports System.Data.OleDB

Public Class liDB

    Private mDBConnection As OleDbConnection
    Private mDBCommand As OleDbCommand
    Private mDBResults As OleDbDataReader
    Private mDBTransaction As OleDbTransaction


#Region "Open/Close"
    Public Sub New(ByVal FileName As String)
        Try
            ' The ACE provider is tried first; the Jet provider below serves as the fallback.
            mDBConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Persist Security Info=False;Data Source=" & FileName)
            mDBConnection.Open()
        Catch ex As Exception
            ' Falls back only when "provider" appears after the first character of the message;
            ' any other failure is rethrown to the caller.
            If ex.Message.ToLower().IndexOf("provider") > 0 Then
                mDBConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName)
                mDBConnection.Open()
            Else
                Throw ex
            End If
        End Try

        ' This one command object is reused by every query, so each call overwrites CommandText.
        mDBCommand = New OleDbCommand

        mDBCommand.Connection = mDBConnection
    End Sub

    Public Sub Close()
        mDBConnection.Close()
    End Sub
#End Region

#Region "Query, Read"
    Public Sub ExecuteToResults(ByVal SQL As String)
        mDBCommand.CommandText = SQL
        ' SingleResult means only the first result set of the SQL is exposed.
        mDBResults = mDBCommand.ExecuteReader(CommandBehavior.SingleResult)
    End Sub

    Public Function ExecuteDirect(ByVal SQL As String) As Integer
        mDBCommand.CommandText = SQL
        ' Returns the number of rows affected, for statements such as INSERT, UPDATE or DELETE.
        Return mDBCommand.ExecuteNonQuery()
    End Function

    ''' <summary>
    ''' Requires a prior ExecuteToResults; returns False once past the last row.
    ''' </summary>
    Public Function Read() As Boolean
        Return mDBResults.Read()
    End Function

    Public Function GetOrdinal(ByVal FieldName As String) As Integer
        Return mDBResults.GetOrdinal(FieldName)
    End Function
    ''' <summary>
    ''' The typed getters throw on database nulls, so check IsDBNull first for nullable columns.
    ''' </summary>
    Public Function GetString(ByVal Ordinal As Integer) As String
        Return mDBResults.GetString(Ordinal)
    End Function
    ''' <summary>
    ''' Name overloads look up the ordinal on every call; inside a loop, call GetOrdinal once.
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


#End Region

#Region "Transaction"
    Public Sub BeginTransaction()
        mDBTransaction = mDBConnection.BeginTransaction()
        mDBCommand.Transaction = mDBTransaction
    End Sub

    Public Sub Commit()
        mDBTransaction.Commit()
        ' Detaching the transaction lets later statements run without it after it ends.
        mDBCommand.Transaction = Nothing
    End Sub

    Public Sub Rollback()
        mDBTransaction.Rollback()
        mDBCommand.Transaction = Nothing
    End Sub
#End Region

#Region "Properties"
    Public Sub CloseResults()
        mDBResults.Close()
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
#End Region
End Class
