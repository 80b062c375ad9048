Imports System.IO
Imports System.Xml
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test runs its steps in a copy of the install kit (see Child.vb), with the target folder
''' "srv" beside it, and reads the database back through the program's own liDB.
''' </summary>
Public Class InstallTests

    ''' <summary>
    ''' Gives each test its own folder under the temp path, holding an empty srv folder. It hands
    ''' the name of the steps method to Child.Run, with root\kit as the folder to run from. The
    ''' folder is deleted once Child.Run returns.
    ''' </summary>
    Private Shared Sub RunInKit(steps As String)
        Dim root As String = Path.Combine(Path.GetTempPath(), "lannonix" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(root, "srv"))
        Child.Run(Path.Combine(root, "kit"), "LannoNix.Tests.exe", "", steps)
        Directory.Delete(root, True)
    End Sub

    Private Shared Function Srv(Optional name As String = "") As String
        ' Goes one folder up from Application.StartupPath, so while the steps run from root\kit
        ' this names the srv folder beside it. Path.Combine skips an empty name, so Srv() is the
        ' srv folder itself with no trailing separator.
        Return Path.Combine(Path.GetDirectoryName(Application.StartupPath), "srv", name)
    End Function

    ''' <summary>Starts the installer, says it is ready, chooses the install type and installs; returns the messages.</summary>
    Private Shared Function Install(type As String, location As String, Optional existing As String = "") As String
        ' Returning inside the Using block still disposes answers, after AllText has been read.
        Using answers As New Dialogs(DialogResult.Yes)
            Dim form As New LannoNix.Main
            form.Show()
            ' type is the name of the install-type radio button, as with rbCreateBlank,
            ' rbCreateExisting, rbKeepDatabase or rbUpgrade in the tests below.
            Dialogs.Find(Of RadioButton)(form, type).Checked = True
            Dialogs.Find(Of TextBox)(form, "txtNewLocation").Text = location
            Dialogs.Find(Of TextBox)(form, "txtOldLocation").Text = existing
            Dialogs.Find(Of TextBox)(form, "txtBureauName").Text = "Test Bureau"
            ' PerformClick raises Click on this thread, so its handler has returned before the
            ' messages are read.
            Dialogs.Find(Of Button)(form, "btnInstall").PerformClick()
            Return answers.AllText
        End Using
    End Function

    ''' <summary>A copy of the kit's blank database holding one entry.</summary>
    Private Shared Sub DatabaseWithEntry(database As String, title As String)
        ' File.Copy throws when the target already exists, so database must name a file that is
        ' not there yet. Each run starts in a new root folder.
        File.Copy(Path.Combine(Application.StartupPath, "dataDirectory", "LocalInformation.mdb"), database)
        Sql(database, "INSERT INTO LIEntry (ItemTitle, WhenAdded, WhenLastChanged) VALUES (?, ?, ?)", title, Date.Now, Date.Now)
    End Sub

    ''' <summary>
    ''' Joins the titles in ItemId order, each followed by a semicolon. No entries give an empty
    ''' string, and one entry titled Kept item gives "Kept item;".
    ''' </summary>
    Private Shared Function Titles(database As String) As String
        Dim db As New LannoNix.liDB(database)
        db.ExecuteToResults("Select ItemTitle From LIEntry Order By ItemId")
        Dim result As String = ""
        While db.Read()
            result &= db.GetString(0) & ";"
        End While
        db.Close()
        Return result
    End Function

    Private Shared Function Node(settings As String, name As String) As String
        Dim doc As New XmlDocument
        doc.Load(settings)
        ' The name is looked up as a child of the root element; a missing child leaves Nothing,
        ' and reading InnerText then throws NullReferenceException.
        Return doc.DocumentElement.SelectSingleNode(name).InnerText
    End Function

    <Fact>
    Public Sub ABlankInstallMakesTheDatabaseKitAndSettings()
        ' NameOf gives the string "BlankSteps" and stops compiling if the method is renamed, so
        ' the name passed to the child always matches.
        RunInKit(NameOf(BlankSteps))
    End Sub

    Public Shared Sub BlankSteps()
        Assert.Contains("completed successfully", Install("rbCreateBlank", Srv("LocalInformation.mdb")))
        Assert.Equal("", Titles(Srv("LocalInformation.mdb")))
        Assert.True(File.Exists(Srv("Version.3.0")))
        Assert.True(File.Exists(Path.Combine(Srv("systemInstall"), "CABLocalInstall.exe")))
        Dim settings As String = Path.Combine(Srv("systemObjects"), "LocalInformation.xml")
        Assert.Equal("LocalInformation.mdb", Node(settings, "databaseName"))
        ' The settings store databaseDirectory with a trailing backslash, which Srv() lacks.
        Assert.Equal(Srv() & "\", Node(settings, "databaseDirectory"))
        Assert.Equal(Srv("systemLogs"), Node(settings, "logDirectory"))
        Assert.Equal("Test Bureau", Node(settings, "BureauName"))
        Assert.Equal(Srv() & "\", Node(Path.Combine(Srv("systemObjects"), "LIMaintenance.xml"), "databaseDirectory"))
        Assert.Equal("theandof", Node(Path.Combine(Srv("systemObjects"), "LIMaintenance.xml"), "stopList"))
        Assert.Equal("5", Node(Path.Combine(Srv("systemObjects"), "LIMaintenance.xml"), "engineType"))
    End Sub

    <Fact>
    Public Sub AnInstallFromAnExistingDatabaseCopiesItsEntries()
        RunInKit(NameOf(ExistingSteps))
    End Sub

    Public Shared Sub ExistingSteps()
        Dim existing As String = Path.Combine(Application.StartupPath, "Old.mdb")
        DatabaseWithEntry(existing, "Library opening hours")
        Assert.Contains("completed successfully", Install("rbCreateExisting", Srv("LocalInformation.mdb"), existing))
        Assert.Equal("Library opening hours;", Titles(Srv("LocalInformation.mdb")))
    End Sub

    <Fact>
    Public Sub KeepingADatabaseKeepsItsEntriesAndRenamesTheSameVersionMarker()
        RunInKit(NameOf(KeepSteps))
    End Sub

    Public Shared Sub KeepSteps()
        DatabaseWithEntry(Srv("LocalInformation.mdb"), "Kept item")
        ' An empty marker for the version being installed, so the keep path finds a marker with
        ' the same name.
        File.WriteAllText(Srv("Version.3.0"), "")
        Assert.Contains("completed successfully", Install("rbKeepDatabase", Srv("LocalInformation.mdb")))
        Assert.Equal("Kept item;", Titles(Srv("LocalInformation.mdb")))
        ' A new marker name, so that installed PCs take the new settings.
        Assert.Equal({"Version.3.0a"}, Directory.GetFiles(Srv(), "Version*").Select(AddressOf Path.GetFileName))
    End Sub

    ''' <summary>A version 2 installation: an old-shape database (Popular; RequiresPTags when given) and its settings.</summary>
    Private Shared Sub OldInstallation(Optional requiresPTags As String = "")
        For Each folder As String In {"systemDocumentation", "systemInstall", "systemLogs", "systemObjects"}
            Directory.CreateDirectory(Srv(folder))
        Next
        ' Only BureauName is set, so the test can see the upgrade keep an old value instead of
        ' writing Test Bureau.
        File.WriteAllText(Path.Combine(Srv("systemObjects"), "LocalInformation.xml"), "<LocalInformation><BureauName>Old Bureau</BureauName></LocalInformation>")
        File.WriteAllText(Path.Combine(Srv("systemObjects"), "LIMaintenance.xml"), "<LIMaintenance />")
        ' The old marker; after the upgrade only Version.3.0 may be left.
        File.WriteAllText(Srv("Version.2.6"), "")
        Dim db As String = Srv("LocalInformation.mdb")
        ' requiresPTags is pasted inside the column list, so it must start with a comma. An empty
        ' string leaves the table without RequiresPTags.
        Sql(db, "CREATE TABLE LIEntry (ItemId INTEGER PRIMARY KEY AUTOINCREMENT, ItemTitle VARCHAR(150) NOT NULL, Popular BOOLEAN NOT NULL" & requiresPTags & ")")
        Sql(db, "CREATE TABLE LIWebUser (UserId VARCHAR(50) NOT NULL PRIMARY KEY, Password VARCHAR(50) NOT NULL)")
        ' Booleans are given as -1 and 0, the values Jet stores for true and false.
        Sql(db, "INSERT INTO LIEntry (ItemTitle, Popular) VALUES (?, ?), (?, ?)", "Popular item", -1, "Plain item", 0)
    End Sub

    <Fact>
    Public Sub AnUpgradeMovesPopularToPopularityAndAddsTheGroupTables()
        RunInKit(NameOf(UpgradeSteps))
    End Sub

    Public Shared Sub UpgradeSteps()
        OldInstallation()
        Assert.Contains("completed successfully", Install("rbUpgrade", Srv("LocalInformation.mdb")))
        Dim db As New LannoNix.liDB(Srv("LocalInformation.mdb"))
        db.ExecuteToResults("Select * From LIEntry Order By ItemId")
        ' Popular must be gone; the test relies on liDB.GetOrdinal throwing
        ' IndexOutOfRangeException for a column the results lack.
        Assert.Throws(Of IndexOutOfRangeException)(Function() db.GetOrdinal("Popular"))
        ' The popular row (-1) must come out with Popularity 1 and the plain row (0) with 2. Both
        ' get RequiresPTags true when the column was missing before.
        For Each popularity As Integer In {1, 2}
            Assert.True(db.Read())
            Assert.Equal(popularity, db.GetInt32("Popularity"))
            Assert.True(db.GetBoolean("RequiresPTags"))
        Next
        db.CloseResults()
        ' These queries assert nothing. Each one throws unless the upgrade added
        ' LIWebUser.GroupId, LIHide and LIGroup with the columns named.
        db.ExecuteToResults("Select GroupId From LIWebUser")
        db.CloseResults()
        db.ExecuteToResults("Select LIHide.ItemId, LIGroup.ShowMore From LIHide Inner Join LIGroup On LIHide.GroupId = LIGroup.GroupId")
        db.Close()
        Assert.Equal("Old Bureau", Node(Path.Combine(Srv("systemObjects"), "LocalInformation.xml"), "BureauName"))
        Assert.Equal({"Version.3.0"}, Directory.GetFiles(Srv(), "Version*").Select(AddressOf Path.GetFileName))
    End Sub

    <Fact>
    Public Sub AnUpgradeAddsPopularityBesideAnExistingRequiresPTags()
        RunInKit(NameOf(PartUpgradedSteps))
    End Sub

    Public Shared Sub PartUpgradedSteps()
        ' The column already exists with default 0, so the upgrade must leave it false while still
        ' adding Popularity.
        OldInstallation(", RequiresPTags BOOLEAN NOT NULL DEFAULT 0")
        Assert.Contains("completed successfully", Install("rbUpgrade", Srv("LocalInformation.mdb")))
        Dim db As New LannoNix.liDB(Srv("LocalInformation.mdb"))
        db.ExecuteToResults("Select * From LIEntry Order By ItemId")
        Assert.True(db.Read())
        Assert.Equal(1, db.GetInt32("Popularity"))
        Assert.False(db.GetBoolean("RequiresPTags"))
        db.Close()
    End Sub

    <Fact>
    Public Sub AnUnwritableTargetFailsTheInstall()
        RunInKit(NameOf(UnwritableSteps))
    End Sub

    Public Shared Sub UnwritableSteps()
        ' A plain file sits where the install expects a folder, so the blank database cannot be
        ' copied to srv\file\LocalInformation.mdb.
        File.WriteAllText(Srv("file"), "")
        Dim messages As String = Install("rbCreateBlank", Path.Combine(Srv("file"), "LocalInformation.mdb"))
        Assert.Contains("Problem encountered copying the blank database", messages)
        Assert.DoesNotContain("completed successfully", messages)
        ' A failed copy must leave no version marker behind.
        Assert.False(File.Exists(Srv("Version.3.0")))
    End Sub
End Class
