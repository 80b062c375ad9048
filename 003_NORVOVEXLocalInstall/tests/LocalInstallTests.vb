Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test builds a temporary tree with a shared folder and an empty local one, then runs the
''' installer or CABLocalInstall.exe as a separate mono process in the local folder through
''' Child.Run.
''' </summary>
Public Class LocalInstallTests

    ''' <summary>A root with an empty local folder and a shared folder holding version marker Version.N.</summary>
    Private Shared Function MakeFolders(version As String) As String
        ' A fresh root per call keeps tests from sharing files; each test deletes its root at the
        ' end.
        Dim root As String = Path.Combine(Path.GetTempPath(), "localinstall" & Guid.NewGuid().ToString("N"))
        Dim objects As String = Path.Combine(root, "shared", "systemObjects")
        Directory.CreateDirectory(Path.Combine(objects, "zipped", "docs"))
        Directory.CreateDirectory(Path.Combine(root, "local"))
        File.WriteAllText(Path.Combine(root, "shared", "LocalInformation.mdb"), "")
        ' The version is carried by a file name, Version.N, with nothing inside, so the tests
        ' compare versions by which marker file exists.
        File.WriteAllText(Path.Combine(root, "shared", "Version." & version), "")
        For Each name As String In {"LocalInformation", "LIMaintenance"}
            ' Both control files name the shared folder, ending in a backslash, as the database
            ' directory.
            File.WriteAllText(Path.Combine(objects, name & ".xml"), "<" & name & "><databaseName>LocalInformation.mdb</databaseName><databaseDirectory>" &
                              Path.Combine(root, "shared") & "\</databaseDirectory></" & name & ">")
        Next
        ' The viewer, and the editor in a zip: copies of this assembly, which record that they ran.
        File.Copy(GetType(Child).Assembly.Location, Path.Combine(objects, "LordeNor.exe"))
        ' The editor and its docs go into a zipped folder that becomes Programs.zip, with paths
        ' kept relative to that folder; the folder is then deleted so only the zip holds them.
        File.Copy(GetType(Child).Assembly.Location, Path.Combine(objects, "zipped", "ValvaRio.exe"))
        File.WriteAllText(Path.Combine(objects, "zipped", "docs", "Guide.txt"), "guide")
        Call New ICSharpCode.SharpZipLib.Zip.FastZip().CreateZip(Path.Combine(objects, "Programs.zip"), Path.Combine(objects, "zipped"), True, Nothing)
        Directory.Delete(Path.Combine(objects, "zipped"), True)
        Return root
    End Function

    ''' <summary>
    ''' A launched program runs apart from the process Child.Run waits for, so this polls ran.log
    ''' every 100 ms for up to about 10 seconds and returns "" if it never appears.
    ''' </summary>
    Private Shared Function Ran(local As String) As String
        For i As Integer = 1 To 100
            If File.Exists(Path.Combine(local, "ran.log")) Then Return File.ReadAllText(Path.Combine(local, "ran.log"))
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    ' Runs in the local folder: give the shared database, install, say Yes to the shortcuts.
    Public Shared Sub InstallSteps()
        ' Application.StartupPath is the local folder here, so its parent leads to the shared
        ' database.
        Dim database As String = Path.Combine(Path.GetDirectoryName(Application.StartupPath), "shared", "LocalInformation.mdb")
        ' The action fills in the shared database path and presses Install on the form it is
        ' given.
        Using New Dialogs(New Action(Of Form)(Sub(f)
                                                  Dialogs.Find(Of TextBox)(f, "txtDBFileName").Text = database
                                                  Dialogs.Find(Of Button)(f, "btnInstall").PerformClick()
                                              End Sub), DialogResult.Yes, DialogResult.OK)
            ' The installer's own entry point runs inside this process, so it sees the local
            ' folder as its startup path.
            GetType(NORVOVEXLocalInstall.GetDataDirectory).Assembly.EntryPoint.Invoke(Nothing, Nothing)
        End Using
    End Sub

    <Fact>
    Public Sub InstallCopiesUnzipsMarksTheVersionAndMakesShortcuts()
        Dim root As String = MakeFolders("2.6")
        Dim local As String = Path.Combine(root, "local")
        ' A file already in systemObjects under the installer's name must be overwritten by the
        ' install, as checked below.
        File.WriteAllText(Path.Combine(root, "shared", "systemObjects", "CABLocalInstall.exe"), "not this one")
        ' Child.Run copies the test folder into local and runs InstallSteps there, with HOME set
        ' to local, where the shortcut folders are then looked for.
        Child.Run(local, "NORVOVEXLocalInstall.Tests.exe", "", NameOf(InstallSteps))

        Assert.True(File.Exists(Path.Combine(local, "LordeNor.exe")))
        ' The copied LIMaintenance.xml still names the shared folder.
        Assert.Contains(Path.Combine(root, "shared"), File.ReadAllText(Path.Combine(local, "LIMaintenance.xml")))
        Assert.Equal("guide", File.ReadAllText(Path.Combine(local, "docs", "Guide.txt")))
        Assert.True(File.Exists(Path.Combine(local, "ValvaRio.exe")))
        ' The shared version's marker is copied, recording which version is installed locally.
        Assert.True(File.Exists(Path.Combine(local, "Version.2.6")))
        Assert.NotEqual("not this one", File.ReadAllText(Path.Combine(local, "CABLocalInstall.exe")))
        Dim shortcut As String = File.ReadAllText(Path.Combine(local, "AllUsersStartMenu", "Programs", "Local Information Maintenance.lnk"))
        ' The Start menu shortcut targets the program that ran the install and passes M; the
        ' desktop one passes L.
        Assert.Contains("Target=" & Path.Combine(local, "NORVOVEXLocalInstall.Tests.exe"), shortcut)
        Assert.Contains("Arguments=M", shortcut)
        Assert.Contains("Arguments=L", File.ReadAllText(Path.Combine(local, "AllUsersDesktop", "Local Information Database.lnk")))
        Directory.Delete(root, True)
    End Sub

    <Fact>
    Public Sub ViewerStartsWithoutCopyingWhenTheLocalCopyIsCurrent()
        ' Local already holds the viewer, its control file and the same marker as shared, so
        ' nothing needs updating.
        Dim root As String = MakeFolders("3")
        Dim local As String = Path.Combine(root, "local")
        For Each name As String In {"LordeNor.exe", "LocalInformation.xml"}
            File.Copy(Path.Combine(root, "shared", "systemObjects", name), Path.Combine(local, name))
        Next
        File.WriteAllText(Path.Combine(local, "Version.3"), "")
        ' Run with L and no steps; the programs it starts are copies of the test assembly, which
        ' append their name and arguments to ran.log.
        Child.Run(local, "CABLocalInstall.exe", "L")

        Assert.StartsWith("LordeNor.exe", Ran(local))
        ' Programs.zip is not brought over when the versions match.
        Assert.False(File.Exists(Path.Combine(local, "Programs.zip")))
        Directory.Delete(root, True)
    End Sub

    <Fact>
    Public Sub EditorStartsAfterUpdatingWhenTheSharedVersionIsNewer()
        ' Shared is at version 5 and local at 4, so starting the editor must update first.
        Dim root As String = MakeFolders("5")
        Dim local As String = Path.Combine(root, "local")
        File.Copy(Path.Combine(root, "shared", "systemObjects", "LIMaintenance.xml"), Path.Combine(local, "LIMaintenance.xml"))
        File.Copy(Path.Combine(root, "shared", "systemObjects", "LordeNor.exe"), Path.Combine(local, "ValvaRio.exe"))
        File.WriteAllText(Path.Combine(local, "Version.4"), "")
        Child.Run(local, "CABLocalInstall.exe", "M")

        ' The editor starts only after the update.
        Assert.StartsWith("ValvaRio.exe", Ran(local))
        ' The old marker is replaced by the new one, and the guide is unzipped again from
        ' Programs.zip.
        Assert.True(File.Exists(Path.Combine(local, "Version.5")))
        Assert.False(File.Exists(Path.Combine(local, "Version.4")))
        Assert.Equal("guide", File.ReadAllText(Path.Combine(local, "docs", "Guide.txt")))
        Directory.Delete(root, True)
    End Sub

    <Fact>
    Public Sub ADatabasePathThatDoesNotExistIsRefused()
        ' The form is run here directly, without Child.Run, since only its check of the path is
        ' tested.
        Dialogs.OnOwnThread(
            Sub()
                Using answers As New Dialogs()
                    Dim form As New NORVOVEXLocalInstall.GetDataDirectory
                    form.Show()
                    Dialogs.Find(Of TextBox)(form, "txtDBFileName").Text = Path.Combine(Path.GetTempPath(), "nowhere", "LocalInformation.mdb")
                    Dialogs.Find(Of Button)(form, "btnInstall").PerformClick()
                    ' A missing path is refused with a message, and the form stays open for
                    ' another try.
                    Assert.Contains("The address you specified is invalid.", answers.AllText)
                    Assert.True(form.Visible)
                    form.Close()
                End Using
            End Sub)
    End Sub
End Class
