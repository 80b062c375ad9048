' Runs one backup of a remote service's data into a local database file, steered by a
' tilde-separated command line of mode, service address, id, password, folder and an optional keep
' count. Main validates the command, opens Progress.txt in the folder, checks the credentials with
' the service and copies a template database to either a fixed or a timestamped file. It then
' calls the Backup routines in turn, each sharing the same service object, credentials, liDB and
' log writer. In auto mode, older timestamped copies are then pruned. The return value names the
' step that failed: 0 means success and 10 an unexpected exception.
Imports System.IO

Module Main
    <STAThread()> _
    Public Function Main() As Integer

        Dim NumberOfBackupsToKeep As Integer
        Dim OverwriteBackup As Boolean

        Dim Separator As Char() = New Char(1) {}
        Dim Parameters As String()
        Dim DP As DirectoryInfo
        Dim LogFS As FileStream
        Dim LogWriter As StreamWriter
        Dim Part As Integer
        Dim Index As Integer
        Dim DBFile As FileInfo
        Dim BackupTime As DateTime

        Separator(0) = "~"c
        Console.WriteLine("Processing command...")
        Console.WriteLine(Microsoft.VisualBasic.Command().Trim())
        ' Command() returns the raw argument string, so the split is on tildes and not on spaces.
        ' A line such as "auto ~ address ~ id ~ pw ~ folder ~ 5" yields six parts.
        Parameters = Microsoft.VisualBasic.Command().Split(Separator)
        ' Only 5 or 6 parts pass. Indexes 1 to 4 are then read without further length checks.
        If Parameters.Length <> 5 And Parameters.Length <> 6 Then
            Console.WriteLine("The command line must have 5 or 6 components separated by a ~ character")
            Return 1
        End If

        ' Trimming removes spaces around the tildes before the parts are used as an address,
        ' credentials and a path.
        For Part = 0 To Parameters.Length - 1
            Parameters(Part) = Parameters(Part).Trim
        Next

        ' The default of 10 applies when no sixth part is given. In overwrite mode a sixth part is
        ' never parsed.
        NumberOfBackupsToKeep = 10
        If Parameters(0).ToLower = "auto" Then
            OverwriteBackup = False
            If Parameters.Length = 6 Then
                Try
                    NumberOfBackupsToKeep = Int32.Parse(Parameters(5))
                Catch ex As Exception
                    Console.WriteLine("Number of backups to keep parameter is not an integer")
                    Return 11
                End Try
            End If
            ' A parsed value of zero or below is rejected, so pruning always keeps at least the
            ' new file plus one.
            If NumberOfBackupsToKeep < 1 Then
                Console.WriteLine("Number of backups to keep parameter is less than 1")
                Return 12
            End If
        ElseIf Parameters(0).ToLower = "overwrite" Then
            OverwriteBackup = True
        Else
            Console.WriteLine("The first command line component should be 'auto' or 'overwrite'")
            Return 2
        End If

        Try
            ' The constructor rejects malformed paths, and existence is tested separately below.
            ' Up to this point errors reach only the console, because the log file is not yet
            ' open.
            DP = New DirectoryInfo(Parameters(4))
        Catch ex As Exception
            Console.WriteLine("Unable to open folder...")
            Console.WriteLine(Parameters(4))
            Console.WriteLine("Problem is...")
            Console.WriteLine(ex.Message)
            Return 3
        End Try
        If Not DP.Exists Then
            Console.WriteLine("Specified folder does not exist...")
            Console.WriteLine(Parameters(4))
            Return 4
        End If

        ' The time is read once, so the log header and the dated file name show the same instant.
        BackupTime = DateTime.Now
        ' FileMode.Create truncates any earlier Progress.txt, so the log holds only the latest
        ' run.
        LogFS = New FileStream(Path.Combine(DP.FullName, "Progress.txt"), FileMode.Create)
        LogWriter = New StreamWriter(LogFS)

        LogProgress(String.Format("Backup run at {0:d MMMM yyyy HH:mm:ss}", BackupTime), LogWriter)

        LogProgress("BackupLIData version 5.0 processing command...", LogWriter)
        LogProgress(Microsoft.VisualBasic.Command().Trim(), LogWriter)

        ' Anything thrown after this point and not caught by an inner handler is logged with its
        ' stack trace, and the function returns 10.
        Try
            Dim WSAddress As Uri
            Try
                ' The Uri is built only to validate the text; the service later gets the original
                ' string.
                WSAddress = New System.Uri(Parameters(1))
            Catch ex As Exception
                LogProgress("Web service address...", LogWriter)
                LogProgress(Parameters(1), LogWriter)
                LogProgress("does not appear to be a valid URL", LogWriter)
                Return 9
            End Try

            ' These lines set the process-wide default proxy and give it the current Windows
            ' user's credentials, so the service calls go through it.
            System.Net.GlobalProxySelection.Select = System.Net.WebProxy.GetDefaultProxy
            System.Net.GlobalProxySelection.Select.Credentials = System.Net.CredentialCache.DefaultCredentials

            ' Because the variable is typed Object, the member calls on it are late-bound and
            ' resolved at run time. The timeout is in milliseconds, so 3600000 allows one hour per
            ' call.
            Dim LISBasicService As Object = New LIS.LISService
            LISBasicService.Timeout = 3600000
            LISBasicService.Url = Parameters(1)

            ' Credentials are checked before any file is copied, so a rejection leaves no new
            ' backup file behind.
            If Not LISBasicService.TestIdAndPassword(Parameters(2), Parameters(3)) Then
                LogProgress("Id and password have been rejected by the remote system", LogWriter)
                LogProgress("No backups made", LogWriter)
                Return 14
            End If

            Dim SourceFile As FileInfo = New FileInfo(Path.Combine(DP.FullName, "localinformation.mdb.template"))

            If Not SourceFile.Exists Then
                LogProgress("Folder: " & DP.FullName & " does not contain template: LocalInformation.mdb.template", LogWriter)
                Return 5
            End If

            ' FileInfo.CopyTo without an overwrite flag throws when the target exists. Overwrite
            ' mode therefore deletes the fixed-name file first.
            If OverwriteBackup Then
                DBFile = New FileInfo(Path.Combine(DP.FullName, "LocalInformation.mdb"))
                If DBFile.Exists Then
                    Try
                        DBFile.Delete()
                    Catch ex As Exception
                        LogProgress("Unable to delete file: " & DBFile.FullName, LogWriter)
                        LogProgress("Problem is...", LogWriter)
                        LogProgress(ex.Message, LogWriter)
                        Return 6
                    End Try
                End If
            Else
                ' The format yyMMddHHmmss gives twelve digits, two each for year, month, day,
                ' hour, minute and second. This makes each run's name distinct, and the names
                ' match the pattern used for pruning.
                DBFile = New FileInfo(Path.Combine(DP.FullName, "LocalInformation." & BackupTime.ToString("yyMMddHHmmss") & ".mdb"))
                LogProgress("Backing up to: " & DBFile.FullName, LogWriter)
            End If

            Try
                ' The copy starts every run with the template's tables and no rows. A second run
                ' within the same second fails here, because the dated name already exists.
                SourceFile.CopyTo(DBFile.FullName)
            Catch ex As Exception
                LogProgress("Unable to copy template file...", LogWriter)
                LogProgress(SourceFile.FullName, LogWriter)
                LogProgress("to...", LogWriter)
                LogProgress(DBFile.FullName, LogWriter)
                LogProgress("Problem is...", LogWriter)
                LogProgress(ex.Message, LogWriter)
                Return 7
            End Try

            Dim TargetDB As liDB
            Try
                ' liDB opens the copy through OLE DB; its constructor chooses the provider.
                TargetDB = New liDB(DBFile.FullName)
            Catch ex As Exception
                LogProgress("Problem opening database...", LogWriter)
                LogProgress(DBFile.FullName, LogWriter)
                LogProgress("Problem is:", LogWriter)
                LogProgress(ex.Message, LogWriter)
                Return 8
            End Try

            ' Each routine fetches one list with the same id and password and inserts rows into
            ' the new copy. An exception in any of them ends the run through the outer handler,
            ' leaving a partly filled file.
            BackupData(LISBasicService, Parameters(2), Parameters(3), TargetDB, LogWriter)

            BackupMaintenanceUsers(LISBasicService, Parameters(2), Parameters(3), TargetDB, LogWriter)

            BackupWebUsers(LISBasicService, Parameters(2), Parameters(3), TargetDB, LogWriter)

            BackupGroups(LISBasicService, Parameters(2), Parameters(3), TargetDB, LogWriter)

            BackupHides(LISBasicService, Parameters(2), Parameters(3), TargetDB, LogWriter)

            If Parameters(0).ToLower = "auto" Then
                ' Pruning runs after the new file is filled, so up to NumberOfBackupsToKeep + 1
                ' dated files remain afterwards, counting this run's file. With 10 to keep and 13
                ' on disk, the two oldest (indexes 0 and 1) go, leaving eleven.
                Dim TargetFile As FileInfo() = DP.GetFiles("LocalInformation.*.mdb")
                If TargetFile.Length > NumberOfBackupsToKeep + 1 Then
                    ' Sorting puts the oldest creation time first, so the lowest indexes are the
                    ' files to delete.
                    Dim BC As ByCreateDate = New ByCreateDate
                    Array.Sort(TargetFile, BC)
                    ' The loop deletes Length - Keep - 1 files. For example, 13 files with 10 to
                    ' keep gives indexes 0 to 1.
                    For Index = 0 To TargetFile.Length - NumberOfBackupsToKeep - 2
                        TargetFile(Index).Delete()
                    Next
                End If
            End If

            LogProgress("Backup complete", LogWriter)
            ' The log is closed before the database, so "Backup complete" is on disk before the
            ' final return of 0.
            LogWriter.Close()
            LogFS.Close()

            TargetDB.Close()
            Return 0

        Catch ex As Exception
            LogProgress("Unexpected error.  Message is: " & ex.Message, LogWriter)
            LogProgress("Stack trace:", LogWriter)
            LogProgress(ex.StackTrace, LogWriter)
        End Try

        ' This line is reached only after the outer Catch has logged an unexpected error.
        Return 10
    End Function

    ''' <summary>
    ''' Rows are built as SQL text and run one statement at a time through liDB.ExecuteDirect. Text
    ''' values pass through SqlSafe inside single quotes, and dates are wrapped in # marks.
    ''' </summary>
    Public Sub BackupData(ByVal service As LIS.LISService, ByVal userId As String, ByVal password As String, ByVal db As liDB, ByVal sw As StreamWriter)
        Dim ItemCount As Integer
        Dim LinkCount As Integer
        Dim IndexCount As Integer
        Dim Index As String

        ItemCount = 0
        LinkCount = 0
        IndexCount = 0
        Console.WriteLine("Getting list of items")
        ' The list gives only item ids. Each full entry is then fetched with its own service call
        ' below.
        Dim ItemList As LIS.BasicItemData() = service.GetBasicItemList2(userId, password)
        Dim SQL As Text.StringBuilder
        For Each ItemEntry As LIS.BasicItemData In ItemList
            Console.WriteLine("Getting item: {0}", ItemEntry.ItemId)
            Dim Entry As LIS.LisEntry = service.GetItem2(userId, password, ItemEntry.ItemId)
            SQL = New Text.StringBuilder
            SQL.Append("INSERT INTO LIEntry (ItemId, ItemTitle, ItemRef, ItemText, SearchTerms, WhenAdded, WhenLastChanged, ModifiedBy, Popularity, RequiresPTags")
            ' For a DateTime, Nothing means the default value. An unset review date therefore
            ' drops both the column name and its value, and the check is repeated below so the two
            ' lists stay the same length.
            If Entry.ReviewDate <> Nothing Then
                SQL.Append(", ReviewDate")
            End If
            SQL.Append(") ")
            SQL.Append("VALUES(")
            SQL.Append(Entry.ItemId.ToString() + ", ")
            SQL.Append("'" + SqlSafe(Entry.ItemTitle) + "', ")
            SQL.Append("'" + SqlSafe(Entry.ItemRef) + "', ")
            SQL.Append("'" + SqlSafe(Entry.ItemText) + "', ")
            ' Search terms longer than 255 characters keep only their first 255; for example, 300
            ' characters become 255.
            If Entry.SearchTerms.Length > 255 Then
                SQL.Append("'" + SqlSafe(Entry.SearchTerms.Substring(0, 255)) + "', ")
            Else
                SQL.Append("'" + SqlSafe(Entry.SearchTerms) + "', ")
            End If
            ' The month is written as a name so that day and month cannot be swapped when Access
            ' reads the literal. The name comes from the invariant culture.
            SQL.Append("#" + Entry.WhenAdded.ToString("d MMMM yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#, ")
            SQL.Append("#" + Entry.WhenLastChanged.ToString("d MMMM yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#, ")
            SQL.Append("'" + SqlSafe(Entry.ModifiedBy) + "', ")
            SQL.Append(Entry.ItemPopularity.ToString() + ", ")
            ' The bare words true and false are the Boolean literals this SQL receives.
            If Entry.RequiresPTags Then
                SQL.Append("true")
            Else
                SQL.Append("false")
            End If
            If Entry.ReviewDate <> Nothing Then
                SQL.Append(", #" + Entry.ReviewDate.ToString("d MMMM yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#")
            End If
            SQL.Append(")")
            db.ExecuteDirect(SQL.ToString())

            ItemCount += 1
            ' Each link row takes its ItemId from the parent entry, which ties the link to the
            ' LIEntry row just inserted.
            For Each Link As LIS.LisLink In Entry.Links
                SQL = New Text.StringBuilder
                SQL.Append("INSERT INTO LILink (LinkId, ItemId, SequenceNumber, WebLink, Address, AddressDescription) ")
                SQL.Append("VALUES(")
                SQL.Append(Link.LinkId.ToString() + ", ")
                SQL.Append(Entry.ItemId.ToString() + ", ")
                SQL.Append(Link.SequenceNumber.ToString() + ", ")
                SQL.Append(Bool2String(Link.WebLink) + ", ")
                SQL.Append("'" + SqlSafe(Link.Address) + "', ")
                SQL.Append("'" + SqlSafe(Link.AddressDescription) + "')")
                db.ExecuteDirect(SQL.ToString())
                LinkCount += 1
            Next
            ' Index entries are plain strings, one LIIndexEntry row each.
            For Each Index In Entry.IndexEntries
                SQL = New Text.StringBuilder
                SQL.Append("INSERT INTO LIIndexEntry (ItemId, IndexEntry) ")
                SQL.Append("VALUES(")
                SQL.Append(Entry.ItemId.ToString() + ", ")
                SQL.Append("'" + SqlSafe(Index) + "')")
                db.ExecuteDirect(SQL.ToString())
                IndexCount += 1
            Next
        Next

        LogProgress(String.Format("Number of items backed up: {0}", ItemCount), sw)
        LogProgress(String.Format("Number of links backed up: {0}", LinkCount), sw)
        LogProgress(String.Format("Number of index entries backed up: {0}", IndexCount), sw)
    End Sub

    ''' <summary>
    ''' Maintenance users and web users share BackupUsers and differ only in the service call and
    ''' the target table.
    ''' </summary>
    Private Sub BackupMaintenanceUsers(ByVal service As LIS.LISService, ByVal userId As String, ByVal password As String, ByVal db As liDB, ByVal sw As StreamWriter)
        Dim NumberOfUsers As Integer
        Console.WriteLine("Getting maintenance users")
        Dim UserList As LIS.LisUser() = service.GetMaintenanceUsers(userId, password)
        NumberOfUsers = BackupUsers("LIUser", UserList, db)
        LogProgress(String.Format("Number of maintenance users backed up: {0}", NumberOfUsers), sw)
    End Sub

    Private Sub BackupWebUsers(ByVal service As LIS.LISService, ByVal userId As String, ByVal password As String, ByVal db As liDB, ByVal sw As StreamWriter)
        Dim NumberOfUsers As Integer
        Console.WriteLine("Getting web users")
        Dim UserList As LIS.LisUser() = service.GetWebUsers(userId, password)
        NumberOfUsers = BackupUsers("LIWebUser", UserList, db)
        LogProgress(String.Format("Number of web users backed up: {0}", NumberOfUsers), sw)
    End Sub

    ''' <summary>
    ''' The square brackets quote the UserId and Password column names.
    ''' </summary>
    Private Function BackupUsers(ByVal tableName As String, ByVal userList As LIS.LisUser(), ByVal db As liDB) As Integer
        Dim SQL As Text.StringBuilder
        For Each LIUser As LIS.LisUser In userList
            SQL = New Text.StringBuilder
            ' A user with no group gets no GroupId value, so the column is left to the table's
            ' default.
            If LIUser.BelongsTo Is Nothing Then
                SQL.Append("INSERT INTO " & tableName & " ([UserId], [Password]) ")
                SQL.Append(("VALUES("))
                SQL.Append(("'" & SqlSafe(LIUser.UserId) & "', "))
                SQL.Append(("'" & SqlSafe(LIUser.Password) & "')"))
                db.ExecuteDirect(SQL.ToString)
            Else
                SQL.Append("INSERT INTO " & tableName & " ([UserId], [Password], GroupId) ")
                SQL.Append(("VALUES("))
                SQL.Append(("'" & SqlSafe(LIUser.UserId) & "', "))
                SQL.Append(("'" & SqlSafe(LIUser.Password) & "', "))
                SQL.Append(("'" & SqlSafe(LIUser.BelongsTo.GroupId) & "') "))
                db.ExecuteDirect(SQL.ToString)
            End If
        Next
        ' The count returned is the input length. It matches the rows written, because each user
        ' either inserts one row or throws.
        Return userList.Length
    End Function

    ''' <summary>
    ''' GroupId is written as quoted text, and the four display flags are written as Boolean
    ''' literals through Bool2String.
    ''' </summary>
    Private Sub BackupGroups(ByVal service As LIS.LISService, ByVal userId As String, ByVal password As String, ByVal db As liDB, ByVal sw As StreamWriter)
        Console.WriteLine("Getting groups")
        Dim GroupList As LIS.LisGroup() = service.GetGroupList(userId, password)
        Dim group As LIS.LisGroup
        Dim SQL As Text.StringBuilder
        For Each group In GroupList
            SQL = New Text.StringBuilder
            SQL.Append("INSERT INTO LIGroup (GroupId, GroupDescription, ShowMore, ShowSoftKeys, ShowLogin, ShowChangePassword) ")
            SQL.Append(("VALUES("))
            SQL.Append(("'" & SqlSafe(group.GroupId) & "', "))
            SQL.Append(("'" & SqlSafe(group.GroupDescription) & "', "))
            SQL.Append(Bool2String(group.ShowMore) + ", ")
            SQL.Append(Bool2String(group.ShowSoftKeys) + ", ")
            SQL.Append(Bool2String(group.ShowLogin) + ", ")
            SQL.Append(Bool2String(group.ShowChangePassword) + ")")
            db.ExecuteDirect(SQL.ToString())
        Next
        LogProgress(String.Format("Number of groups backed up: {0}", GroupList.Length), sw)
    End Sub

    ''' <summary>
    ''' Each hide row pairs a quoted group id with a numeric item id.
    ''' </summary>
    Private Function BackupHides(ByVal service As LIS.LISService, ByVal userId As String, ByVal password As String, ByVal db As liDB, ByVal sw As StreamWriter)
        Console.WriteLine("Getting hides")
        Dim HideList As LIS.LisHide() = service.GetGroupHideList(userId, password)
        Dim SQL As Text.StringBuilder
        For Each hide As LIS.LisHide In HideList
            SQL = New Text.StringBuilder
            SQL.Append("INSERT INTO LIHide (GroupId, ItemId) ")
            SQL.Append(("VALUES("))
            SQL.Append(("'" & SqlSafe(hide.GroupId) & "', "))
            SQL.Append(hide.ItemId.ToString + ")")
            db.ExecuteDirect(SQL.ToString())
        Next
        LogProgress(String.Format("Number of hides backed up: {0}", HideList.Length), sw)
    End Function

    ''' <summary>
    ''' The caller's Boolean values arrive converted to the strings "True" or "False". CBool turns
    ''' them back, and it also accepts numeric text, where nonzero means true.
    ''' </summary>
    Private Function Bool2String(ByVal value As String) As String
        If CBool(value) Then
            Return "true"
        Else
            Return "false"
        End If
    End Function


    ''' <summary>
    ''' The flush after each line keeps the file on disk current, even if the process stops later.
    ''' </summary>
    Private Sub LogProgress(ByVal message As String, ByVal sw As StreamWriter)
        Console.WriteLine(message)
        sw.WriteLine(message)
        sw.Flush()
    End Sub

    ''' <summary>
    ''' This comparer is used by Array.Sort on the FileInfo array. Its arguments are read late-bound
    ''' as Object.
    ''' </summary>
    Private Class ByCreateDate
        Implements IComparer
        Public Overridable Function Compare(ByVal f1 As Object, ByVal f2 As Object) As Integer Implements IComparer.Compare
            ' Date.Compare is negative when f1 is older, which gives an ascending, oldest-first
            ' order.
            Return Date.Compare(f1.CreationTime, f2.CreationTime)
        End Function
    End Class
End Module
