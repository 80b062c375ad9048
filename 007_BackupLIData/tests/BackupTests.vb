Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>BackupLIData.exe run as its scheduler runs it, against the running site.</summary>
Public Class BackupTests
    Implements IDisposable

    ''' <summary>
    ''' These are the credentials that Seed inserts into LIUser, so the site accepts the backup's
    ''' login. The rejection test passes a different password to get refused.
    ''' </summary>
    Private Const User As String = "bkuser"
    Private Const Password As String = "bkpass"
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own empty folder under the
    ''' temp directory. Dispose deletes the folder afterwards.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "backup" & Guid.NewGuid().ToString("N"))

    ' Every column the backup copies, table by table; dates as SQLite reads them back.
    Private Const Everything As String =
        "SELECT ItemId, ItemTitle, ItemRef, ItemText, SearchTerms, datetime(WhenAdded), datetime(WhenLastChanged), ModifiedBy, datetime(ReviewDate), Popularity, RequiresPTags FROM LIEntry ORDER BY ItemId;" &
        "SELECT LinkId, ItemId, SequenceNumber, WebLink, Address, AddressDescription FROM LILink ORDER BY LinkId;" &
        "SELECT ItemId, IndexEntry FROM LIIndexEntry ORDER BY ItemId, IndexEntry;" &
        "SELECT UserId, Password FROM LIUser ORDER BY UserId;" &
        "SELECT UserId, Password, GroupId FROM LIWebUser ORDER BY UserId;" &
        "SELECT * FROM LIGroup ORDER BY GroupId;" &
        "SELECT ItemId, GroupId FROM LIHide ORDER BY ItemId, GroupId;"

    ''' <summary>
    ''' Puts a copy of the template beside the backups that will be written. The auto-mode test
    ''' later empties this copy to make a run fail.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "localinformation.mdb.template"), Path.Combine(folder, "localinformation.mdb.template"))
    End Sub

    ''' <summary>
    ''' The recursive delete also removes every backup and Progress.txt that the runs left behind.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    Private Function Backup(mode As String, Optional pass As String = Password, Optional url As String = Nothing, Optional keep As String = "") As Integer
        Dim command As String = String.Join("~", {mode, If(url, Site.Url), User, pass, folder}) & keep
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BackupLIData.exe") & """ " & command) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(start)
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' Returns bare file names in name order, which lets the auto-mode test compare the first two
    ''' against an earlier listing.
    ''' </summary>
    Private Function Backups() As String()
        Return Directory.GetFiles(folder, "*.mdb").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
    End Function

    ''' <summary>
    ''' INSERT OR REPLACE lets a rerun succeed after an interrupted cleanup. LIIndexEntry uses a
    ''' plain INSERT, so its rows are deleted first. The values include doubled quotes, a NULL
    ''' review date and a NULL group.
    ''' </summary>
    Private Shared Sub Seed()
        Site.Sql(Site.Database,
            "INSERT OR REPLACE INTO LIUser VALUES ('bkuser', 'bkpass');" &
            "INSERT OR REPLACE INTO LIEntry (ItemId, ItemTitle, ItemRef, ItemText, SearchTerms, WhenAdded, WhenLastChanged, ModifiedBy, ReviewDate, Popularity, RequiresPTags) VALUES " &
            "(7001, 'O''Brien''s page', 'R1', '<p>text</p>', 'obrien', '2024-01-02 03:04:05', '2024-02-03 04:05:06', 'me', '2025-01-01 00:00:00', 1, -1)," &
            "(7002, 'Second', '', 'plain', '', '2024-01-02 03:04:05', '2024-02-03 04:05:06', 'you', NULL, 3, 0);" &
            "INSERT OR REPLACE INTO LILink VALUES (7001, 7001, 1, -1, 'http://example.invalid/a', 'Web'), (7002, 7001, 2, 0, 'S:\docs\a.doc', 'Doc');" &
            "DELETE FROM LIIndexEntry WHERE ItemId IN (7001, 7002);" &
            "INSERT INTO LIIndexEntry (ItemId, IndexEntry) VALUES (7001, 'O''Brien'), (7001, 'page'), (7002, 'second');" &
            "INSERT OR REPLACE INTO LIGroup VALUES ('BKG', 'Backup group', -1, 0, -1, 0);" &
            "INSERT OR REPLACE INTO LIWebUser VALUES ('bkweb', 'w''1', 'BKG'), ('bkweb2', 'w2', NULL);" &
            "INSERT OR REPLACE INTO LIHide VALUES (7002, 'BKG');")
    End Sub

    ''' <summary>
    ''' Rows that refer to a group or an item go before the group and the items themselves. The user
    ''' is removed last.
    ''' </summary>
    Private Shared Sub Unseed()
        Site.Sql(Site.Database,
            "DELETE FROM LIHide WHERE GroupId = 'BKG'; DELETE FROM LIWebUser WHERE UserId IN ('bkweb', 'bkweb2'); DELETE FROM LIGroup WHERE GroupId = 'BKG';" &
            "DELETE FROM LIIndexEntry WHERE ItemId IN (7001, 7002); DELETE FROM LILink WHERE ItemId IN (7001, 7002); DELETE FROM LIEntry WHERE ItemId IN (7001, 7002);" &
            "DELETE FROM LIUser WHERE UserId = 'bkuser';")
    End Sub

    <Fact>
    Public Sub OverwriteBackupHoldsEveryRowOfTheSite()
        Site.Required()
        Seed()
        Try
            ' The site's own rows, read before the backup, serve as the expected content.
            Dim rows As String = Site.Sql(Site.Database, Everything)
            Assert.Equal(0, Backup("overwrite"))
            Assert.Equal({"LocalInformation.mdb"}, Backups())
            ' Checks that the seeded row with an embedded quote is among the expected rows, so the
            ' comparison below covers quote handling.
            Assert.Contains("7001|O'Brien's page|R1|<p>text</p>|obrien|2024-01-02 03:04:05|2024-02-03 04:05:06|me|2025-01-01 00:00:00|1|-1", rows)
            ' Running the same queries on the backup must give identical output, column by column
            ' and row by row.
            Assert.Equal(rows, Site.Sql(Path.Combine(folder, "LocalInformation.mdb"), Everything))
        Finally
            Unseed()
        End Try
    End Sub

    <Fact>
    Public Sub AutoModeKeepsTheNewestBackups()
        Site.Required()
        Seed()
        Try
            ' The name and the 2001 write time make this the oldest backup in the folder.
            Dim old As String = Path.Combine(folder, "LocalInformation.010101000000.mdb")
            File.Copy(Path.Combine(folder, "localinformation.mdb.template"), old)
            File.SetLastWriteTime(old, New Date(2001, 1, 1))
            Assert.Equal(0, Backup("auto", keep:="~1"))
            ' Waiting more than a second gives the second run a different twelve-digit name from
            ' the first.
            Threading.Thread.Sleep(1100)
            Assert.Equal(0, Backup("auto", keep:="~1"))
            ' Pruning follows each filled copy: the second run removes the oldest, leaving its own and the first run's.
            Dim names As String() = Backups()
            Assert.Equal(2, names.Length)
            Assert.All(names, Sub(n) Assert.Matches("^LocalInformation\.\d{12}\.mdb$", n))
            Assert.DoesNotContain("LocalInformation.010101000000.mdb", names)
            ' A run that fails partway prunes nothing: an empty template has no tables to fill.
            File.WriteAllText(Path.Combine(folder, "localinformation.mdb.template"), "")
            Threading.Thread.Sleep(1100)
            ' The test expects exit code 10 here.
            Assert.Equal(10, Backup("auto", keep:="~1"))
            ' The failed run still leaves its own file, but the two earlier backups remain and
            ' sort first.
            Assert.Equal(3, Backups().Length)
            Assert.Equal(names, Backups().Take(2))
        Finally
            Unseed()
        End Try
    End Sub

    <Fact>
    Public Sub RejectedOrUnreachableSiteWritesNoBackup()
        Site.Required()
        Seed()
        Try
            ' A wrong password must give exit code 14, write no .mdb file, and log the rejection
            ' in Progress.txt.
            Assert.Equal(14, Backup("overwrite", pass:="wrong"))
            Assert.Empty(Backups())
            Assert.Contains("Id and password have been rejected", File.ReadAllText(Path.Combine(folder, "Progress.txt")))
        Finally
            Unseed()
        End Try
        ' This runs after Unseed because it never reaches the site. Nothing is expected to answer
        ' at this address, and the test expects exit code 10.
        Assert.Equal(10, Backup("overwrite", url:="http://127.0.0.1:9/LisService.asmx"))
        Assert.Empty(Backups())
    End Sub
End Class
