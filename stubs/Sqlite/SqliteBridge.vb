' Shared part of the database provider stand-ins (stubs/OleDb stands in for the Jet/ACE OLE DB
' provider, stubs/SqlClient for SQL Server): the database is a SQLite file, reached through
' Mono.Data.Sqlite. This class opens it, rewrites the SQL dialect into SQLite's, binds parameters
' by position and hands back results in the types the callers expect; SqliteBridgeReader wraps
' SQLite's reader.
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.SqliteStandIn

    Friend NotInheritable Class SqliteBridge

        Private Shared ReadOnly DateFormats As String() = {"d MMMM yyyy HH:mm:ss", "d MMMM yyyy", "MM/dd/yyyy"}

        ''' <summary>The file that a connection string names (by Data Source, or by the key given), as a
        ''' path of this system.</summary>
        Public Shared Function DataSource(ByVal connectionString As String, Optional ByVal key As String = "Data Source") As String
            Dim path As String = CStr(New DbConnectionStringBuilder With {.ConnectionString = connectionString}(key))
            Return If(IO.Path.DirectorySeparatorChar = "/"c, path.Replace("\"c, "/"c), path)
        End Function

        ''' <summary>Opens the file; unlike SQLite, a missing file is an error, not a new database.</summary>
        Public Shared Sub Open(ByVal connection As SqliteConnection, ByVal path As String)
            ' A missing file surfaces here as FileNotFoundException. The Jet OLE DB provider
            ' reports the same case as an OleDbException carrying this message, so a Catch written
            ' for OleDbException does not catch it here.
            If Not File.Exists(path) Then Throw New FileNotFoundException("Could not find file '" & path & "'.", path)
            connection.ConnectionString = New SqliteConnectionStringBuilder With {.DataSource = path, .FailIfMissing = True}.ConnectionString
            connection.Open()
        End Sub

        ''' <summary>A SQLite command with the values bound by position (names are not used); a
        ''' Boolean is stored as trueValue or 0.</summary>
        Public Shared Function Command(ByVal connection As SqliteConnection, ByVal transaction As SqliteTransaction, ByVal sql As String, ByVal values As IEnumerable(Of Object), ByVal trueValue As Integer) As SqliteCommand
            Dim cmd As New SqliteCommand(sql, connection, transaction)
            For Each value As Object In values
                If TypeOf value Is Boolean Then value = If(CBool(value), trueValue, 0)
                ' Each value takes the next placeholder in the order given. SqlClient instead
                ' matches each parameter to its @name in the SQL, so here the values must follow
                ' the order of the placeholders.
                cmd.Parameters.Add(New SqliteParameter With {.Value = If(value, DBNull.Value)})
            Next
            Return cmd
        End Function

        ''' <summary>SQLite gives every integer as Int64; callers cast them to Int32.</summary>
        Public Shared Function Narrow(ByVal value As Object) As Object
            ' A value outside Int32, such as 3000000000, stays Int64; a Jet Long Integer column
            ' could not hold it at all.
            If TypeOf value Is Long AndAlso CLng(value) >= Integer.MinValue AndAlso CLng(value) <= Integer.MaxValue Then Return CInt(value)
            Return value
        End Function

        ''' <summary>Applies a rewrite to the SQL outside its 'strings' and [names].</summary>
        Public Shared Function OutsideQuotes(ByVal sql As String, ByVal pattern As String, ByVal rewrite As Func(Of Match, String)) As String
            Return Regex.Replace(sql, "'(?:[^']|'')*'|\[[^\]]*\]|" & pattern, Function(m) If(m.Value.StartsWith("'") OrElse m.Value.StartsWith("["), m.Value, rewrite(m)), RegexOptions.IgnoreCase)
        End Function

        ''' <summary>Jet SQL to SQLite: #date# literals become the text SQLite stores dates as,
        ''' True/Yes and False/No become -1 and 0, "Delete * FROM" loses its star, and text columns of
        ''' created tables compare case-insensitively.</summary>
        Public Shared Function FromJet(ByVal sql As String) As String
            sql = OutsideQuotes(sql, "#([^#]+)#|\b(true|yes)\b|\b(false|no)\b",
                Function(m) If(m.Groups(1).Success, "'" & DateText(ParseDate(m.Groups(1).Value)) & "'", If(m.Groups(2).Success, "-1", "0")))
            sql = Regex.Replace(sql, "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            If Regex.IsMatch(sql, "^\s*(CREATE|ALTER)\s+TABLE\b", RegexOptions.IgnoreCase) Then
                ' NOCASE folds only the ASCII letters A to Z, so 'É' and 'é' still compare as
                ' different here, while Jet's text comparison treats them as equal.
                sql = OutsideQuotes(sql, "\b(text|varchar)\b(\s*\(\s*\d+\s*\))?", Function(m) m.Value & " COLLATE NOCASE")
            End If
            Return sql
        End Function

        ''' <summary>A date as Mono.Data.Sqlite writes a DateTime parameter, so both sort alike.</summary>
        Public Shared Function DateText(ByVal value As DateTime) As String
            Return value.ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ParseDate(ByVal text As String) As DateTime
            Dim value As DateTime
            For Each culture As CultureInfo In {CultureInfo.CurrentCulture, CultureInfo.InvariantCulture}
                If DateTime.TryParseExact(text.Trim(), DateFormats, culture, DateTimeStyles.None, value) Then Return value
            Next
            Return DateTime.Parse(text, CultureInfo.CurrentCulture)
        End Function

    End Class

    ''' <summary>SQLite's reader with the behaviour the callers rely on: GetOrdinal throws for a
    ''' missing column, GetSchemaTable gives the same table each time, integers come as Int32.</summary>
    Friend Class SqliteBridgeReader
        Implements IDataReader

        Private ReadOnly mReader As SqliteDataReader
        Private ReadOnly mCommand As SqliteCommand
        Private mSchema As DataTable

        Public Sub New(ByVal command As SqliteCommand, ByVal behavior As CommandBehavior)
            mCommand = command
            mReader = command.ExecuteReader(behavior)
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return mReader.HasRows
            End Get
        End Property

        Public Function GetOrdinal(ByVal name As String) As Integer Implements IDataRecord.GetOrdinal
            Dim ordinal As Integer = mReader.GetOrdinal(name)
            If ordinal < 0 Then Throw New IndexOutOfRangeException(name)
            Return ordinal
        End Function

        Public Function GetSchemaTable() As DataTable Implements IDataReader.GetSchemaTable
            If mSchema Is Nothing Then mSchema = mReader.GetSchemaTable()
            Return mSchema
        End Function

        Public Function GetValue(ByVal i As Integer) As Object Implements IDataRecord.GetValue
            Return SqliteBridge.Narrow(mReader.GetValue(i))
        End Function

        Public Sub Close() Implements IDataReader.Close
            mReader.Close()
            ' Closing the reader also disposes the command that produced it, which
            ' OleDbDataReader.Close does not do.
            mCommand.Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function Read() As Boolean Implements IDataReader.Read
            Return mReader.Read()
        End Function

        Public Function NextResult() As Boolean Implements IDataReader.NextResult
            Return mReader.NextResult()
        End Function

        Public ReadOnly Property Depth As Integer Implements IDataReader.Depth
            Get
                Return mReader.Depth
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean Implements IDataReader.IsClosed
            Get
                Return mReader.IsClosed
            End Get
        End Property

        Public ReadOnly Property RecordsAffected As Integer Implements IDataReader.RecordsAffected
            Get
                Return mReader.RecordsAffected
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer Implements IDataRecord.FieldCount
            Get
                Return mReader.FieldCount
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object Implements IDataRecord.Item
            Get
                Return GetValue(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Object Implements IDataRecord.Item
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Function GetBoolean(ByVal i As Integer) As Boolean Implements IDataRecord.GetBoolean
            Return mReader.GetBoolean(i)
        End Function

        Public Function GetByte(ByVal i As Integer) As Byte Implements IDataRecord.GetByte
            Return mReader.GetByte(i)
        End Function

        Public Function GetBytes(ByVal i As Integer, ByVal fieldOffset As Long, ByVal buffer() As Byte, ByVal bufferoffset As Integer, ByVal length As Integer) As Long Implements IDataRecord.GetBytes
            Return mReader.GetBytes(i, fieldOffset, buffer, bufferoffset, length)
        End Function

        Public Function GetChar(ByVal i As Integer) As Char Implements IDataRecord.GetChar
            Return mReader.GetChar(i)
        End Function

        Public Function GetChars(ByVal i As Integer, ByVal fieldoffset As Long, ByVal buffer() As Char, ByVal bufferoffset As Integer, ByVal length As Integer) As Long Implements IDataRecord.GetChars
            Return mReader.GetChars(i, fieldoffset, buffer, bufferoffset, length)
        End Function

        Public Function GetData(ByVal i As Integer) As IDataReader Implements IDataRecord.GetData
            Return mReader.GetData(i)
        End Function

        Public Function GetDataTypeName(ByVal i As Integer) As String Implements IDataRecord.GetDataTypeName
            Return mReader.GetDataTypeName(i)
        End Function

        Public Function GetDateTime(ByVal i As Integer) As DateTime Implements IDataRecord.GetDateTime
            Return mReader.GetDateTime(i)
        End Function

        Public Function GetDecimal(ByVal i As Integer) As Decimal Implements IDataRecord.GetDecimal
            Return mReader.GetDecimal(i)
        End Function

        Public Function GetDouble(ByVal i As Integer) As Double Implements IDataRecord.GetDouble
            Return mReader.GetDouble(i)
        End Function

        Public Function GetFieldType(ByVal i As Integer) As Type Implements IDataRecord.GetFieldType
            Return mReader.GetFieldType(i)
        End Function

        Public Function GetFloat(ByVal i As Integer) As Single Implements IDataRecord.GetFloat
            Return mReader.GetFloat(i)
        End Function

        Public Function GetGuid(ByVal i As Integer) As Guid Implements IDataRecord.GetGuid
            Return mReader.GetGuid(i)
        End Function

        Public Function GetInt16(ByVal i As Integer) As Short Implements IDataRecord.GetInt16
            Return mReader.GetInt16(i)
        End Function

        Public Function GetInt32(ByVal i As Integer) As Integer Implements IDataRecord.GetInt32
            Return mReader.GetInt32(i)
        End Function

        Public Function GetInt64(ByVal i As Integer) As Long Implements IDataRecord.GetInt64
            Return mReader.GetInt64(i)
        End Function

        Public Function GetName(ByVal i As Integer) As String Implements IDataRecord.GetName
            Return mReader.GetName(i)
        End Function

        Public Function GetString(ByVal i As Integer) As String Implements IDataRecord.GetString
            Return mReader.GetString(i)
        End Function

        Public Function GetValues(ByVal values() As Object) As Integer Implements IDataRecord.GetValues
            Return mReader.GetValues(values)
        End Function

        Public Function IsDBNull(ByVal i As Integer) As Boolean Implements IDataRecord.IsDBNull
            Return mReader.IsDBNull(i)
        End Function

    End Class

End Namespace
