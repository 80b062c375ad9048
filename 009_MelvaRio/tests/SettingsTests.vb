Imports System.IO
Imports System.Xml
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SettingsTests

    ''' <summary>
    ''' Lays out a unique temp folder with systemObjects and systemLogs subfolders, an empty
    ''' database file and a Version.1 marker. It also writes two settings files that point at an old
    ''' database and carry two document URL settings, which a save must keep.
    ''' </summary>
    Private Shared Function MakeSharedFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "melvario" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "systemObjects"))
        Directory.CreateDirectory(Path.Combine(dir, "systemLogs"))
        File.WriteAllText(Path.Combine(dir, "LocalInformation.mdb"), "")
        File.WriteAllText(Path.Combine(dir, "Version.1"), "")
        File.WriteAllText(Path.Combine(dir, "systemObjects", "LocalInformation.xml"),
            "<LocalInformation><databaseName>Old.mdb</databaseName><databaseDirectory>X:\old\</databaseDirectory>" &
            "<documentURLTextToReplace>S:\docs</documentURLTextToReplace><documentURLReplacingText>//server/docs</documentURLReplacingText></LocalInformation>")
        File.WriteAllText(Path.Combine(dir, "systemObjects", "LIMaintenance.xml"),
            "<LIMaintenance><databaseName>Old.mdb</databaseName><databaseDirectory>X:\old\</databaseDirectory></LIMaintenance>")
        Return dir
    End Function

    ''' <summary>
    ''' SelectSingleNode with a bare name matches only direct children of the root. An absent node
    ''' gives Nothing rather than an empty string.
    ''' </summary>
    Private Shared Function Node(file As String, name As String) As String
        Dim doc As New XmlDocument
        doc.Load(file)
        Dim n As XmlNode = doc.DocumentElement.SelectSingleNode(name)
        Return If(n Is Nothing, Nothing, n.InnerText)
    End Function

    ''' <summary>
    ''' Types the folder's database path and clicks btnGetData, which the tests rely on to load that
    ''' folder's settings and version into the form.
    ''' </summary>
    Private Shared Function OpenOn(dir As String) As MelvaRio.Main
        Dim form As New MelvaRio.Main
        form.Show()
        Dialogs.Find(Of TextBox)(form, "txtDbFileName").Text = Path.Combine(dir, "LocalInformation.mdb")
        Dialogs.Find(Of Button)(form, "btnGetData").PerformClick()
        Return form
    End Function

    <Fact>
    Public Sub LocatingTheDatabaseWritesItIntoBothSettingsFiles()
        Dim dir As String = MakeSharedFolder()
        Dialogs.OnOwnThread(
            Sub()
                Using answers As New Dialogs()
                    Dim form As MelvaRio.Main = OpenOn(dir)
                    ' The version box shows "1", taken from the Version.1 marker. Saving "2" must
                    ' rename the marker to Version.2, as the checks below show.
                    Assert.Equal("1", Dialogs.Find(Of TextBox)(form, "txtVersion").Text)
                    Dialogs.Find(Of TextBox)(form, "txtVersion").Text = "2"
                    Dialogs.Find(Of Button)(form, "btnUpdate").PerformClick()
                    Assert.Contains("Your changes have been implemented", answers.AllText)
                End Using
            End Sub)

        For Each name As String In {"LocalInformation.xml", "LIMaintenance.xml"}
            Dim file As String = Path.Combine(dir, "systemObjects", name)
            Assert.Equal("LocalInformation.mdb", Node(file, "databaseName"))
            ' A backslash is appended even under Mono, so the expected directory is the folder
            ' path followed by "\".
            Assert.Equal(dir & "\", Node(file, "databaseDirectory"))
        Next
        ' Settings that were not retyped survive the save.
        Dim li As String = Path.Combine(dir, "systemObjects", "LocalInformation.xml")
        Assert.Equal("S:\docs", Node(li, "documentURLTextToReplace"))
        Assert.Equal("//server/docs", Node(li, "documentURLReplacingText"))
        Assert.True(File.Exists(Path.Combine(dir, "Version.2")))
        Assert.False(File.Exists(Path.Combine(dir, "Version.1")))
    End Sub

    <Fact>
    Public Sub StartedBesideItsSettingsItFindsTheirDatabase()
        Dim dir As String = MakeSharedFolder()
        ' The settings are reduced to just the databaseDirectory. StartSteps then runs through
        ' Child.Run, started from systemObjects rather than from the test folder.
        File.WriteAllText(Path.Combine(dir, "systemObjects", "LocalInformation.xml"), "<LocalInformation><databaseDirectory>" & dir & "\</databaseDirectory></LocalInformation>")
        Child.Run(Path.Combine(dir, "systemObjects"), "MelvaRio.Tests.exe", "", NameOf(StartSteps))
    End Sub

    ''' <summary>
    ''' Nothing is typed into the form, yet it must show version "1" from the folder named in the
    ''' settings and raise no dialog.
    ''' </summary>
    Public Shared Sub StartSteps()
        Using answers As New Dialogs()
            Dim form As New MelvaRio.Main
            form.Show()
            Assert.Equal("1", Dialogs.Find(Of TextBox)(form, "txtVersion").Text)
            Assert.Equal("", answers.AllText)
        End Using
    End Sub

    <Fact>
    Public Sub AFolderWithoutSystemObjectsIsRefused()
        Dim dir As String = MakeSharedFolder()
        ' Without systemObjects, opening must raise the refusal message and leave btnUpdate
        ' disabled. The form is closed explicitly afterwards.
        Directory.Delete(Path.Combine(dir, "systemObjects"), True)
        Dialogs.OnOwnThread(
            Sub()
                Using answers As New Dialogs()
                    Dim form As MelvaRio.Main = OpenOn(dir)
                    Assert.Contains("does not contain subdirectory 'systemObjects'", answers.AllText)
                    Assert.False(Dialogs.Find(Of Button)(form, "btnUpdate").Enabled)
                    form.Close()
                End Using
            End Sub)
    End Sub
End Class
