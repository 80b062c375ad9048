Imports System.IO
Imports System.Net
Imports System.Xml
Imports ValvaRio
Imports Xunit

''' <summary>
''' These tests run whole maintenance tools against a fresh database copy, answering their messages
''' through Dialogs.
''' </summary>
Public Class ToolsTests

    ''' <summary>Answers /ok with 200 and anything else with 404 until the listener stops.</summary>
    Private Shared Sub Serve(listener As HttpListener)
        ' The loop has no exit of its own; GetContext throws once the listener is stopped or
        ' disposed, and the empty Catch then ends the thread quietly.
        Try
            Do
                Dim context As HttpListenerContext = listener.GetContext()
                ' Only the exact path /ok succeeds, so the site's "ok" link passes and "gone"
                ' fails.
                context.Response.StatusCode = If(context.Request.Url.AbsolutePath = "/ok", 200, 404)
                context.Response.Close()
            Loop
        Catch ex As Exception
        End Try
    End Sub

    <Fact>
    Public Sub TheLinkCheckReportsOnlyTheBrokenLinks()
        ' Binding port 0 lets the system pick a free port; the listener is stopped at once so
        ' HttpListener can take that port for the test site.
        Dim free As New Sockets.TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim site As String = "http://127.0.0.1:" & CType(free.LocalEndpoint, IPEndPoint).Port & "/"
        free.Stop()
        Using listener As New HttpListener
            listener.Prefixes.Add(site)
            listener.Start()
            ' As a background thread, the server cannot keep the test process alive if the
            ' listener never stops.
            Dim server As New Threading.Thread(Sub() Serve(listener)) With {.IsBackground = True}
            server.Start()
            Dialogs.OnOwnThread(
                Sub()
                    Dim dir As String = OpenCopy()
                    ' An empty file is enough for the document link to count as present.
                    File.WriteAllText(Path.Combine(dir, "leaflet.txt"), "")
                    ' Both quoted and bare internal links in the text are checked: 99 and 5 are
                    ' reported below.
                    Dim entry As New LIEntry With {.Title = "Bus passes", .Text = "See 'http://solnetix1' and 'http://solnetix99', or http://solnetix5"}
                    entry.WebLinks.Add(New WebLink With {.Address = site & "ok", .AddressDescription = "Works"})
                    entry.WebLinks.Add(New WebLink With {.Address = site & "gone", .AddressDescription = "Broken"})
                    ' In a fresh copy the first saved entry gets id 1, as the export test asserts,
                    ' so SOLNETIX1 points at this entry and passes.
                    entry.WebLinks.Add(New WebLink With {.Address = "SOLNETIX1", .AddressDescription = "Itself"})
                    entry.DocumentLinks.Add(New DocumentLink With {.Address = Path.Combine(dir, "leaflet.txt"), .AddressDescription = "Here"})
                    entry.DocumentLinks.Add(New DocumentLink With {.Address = Path.Combine(dir, "gone.pdf"), .AddressDescription = "Gone"})
                    entry.Save(database, CurrentUser, stopListItems, numberOfStopListItems)
                    Using answers As New Dialogs(), form As Main = ShowMain(), check As New CheckLinks
                        ' MainForm is a process-wide module field, so it is set to this test's
                        ' form before the check starts.
                        MainForm = form
                        check.Show()
                        Click(check, "btnStart")
                        ' The failures are the gone page, gone.pdf, and internal links 99 and 5,
                        ' which makes two of the last kind.
                        Assert.Equal("Web links failed: 1", TextOf(check, "labWebFailed"))
                        Assert.Equal("Document links failed: 1", TextOf(check, "labDocumentFailed"))
                        Assert.Equal("Internal links failed: 2", TextOf(check, "labInternalFailed"))
                    End Using
                    ' The check writes its problems to LinkProblems.txt in the user's documents
                    ' folder.
                    Dim report As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "LinkProblems.txt")
                    Dim problems As String = File.ReadAllText(report)
                    Assert.Contains(site & "gone failed", problems)
                    Assert.Contains("gone.pdf does not exist", problems)
                    Assert.Contains("Item 99 does not exist", problems)
                    Assert.Contains("Item 5 does not exist", problems)
                    ' Links that work must not appear in the report.
                    Assert.DoesNotContain(site & "ok", problems)
                    Assert.DoesNotContain("leaflet.txt", problems)
                    Assert.DoesNotContain("SOLNETIX1", problems)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub RepairAndCompactKeepsTheEntriesAndTheOldFile()
        Dialogs.OnOwnThread(
            Sub()
                Dim dir As String = OpenCopy()
                AddEntry("Bus passes")
                ' Yes answers the request to go ahead and OK the success message.
                Using answers As New Dialogs(DialogResult.Yes, DialogResult.OK), form As Main = ShowMain()
                    Click(form, "btnRepair")
                    Assert.Contains("compacted successfully", answers.AllText)
                End Using
                ' The database as it was before compaction is kept beside the new one as
                ' OldLocalInformation.mdb.
                Assert.True(File.Exists(Path.Combine(dir, "OldLocalInformation.mdb")))
                Assert.Equal("Bus passes", Texts("Select ItemTitle From LIEntry"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ExportWritesEachEntryAndLinkToTheSheet()
        Dialogs.OnOwnThread(
            Sub()
                OpenCopy()
                Dim entry As New LIEntry With {.Title = "Bus passes", .ReviewDate = "1 March 2020"}
                entry.WebLinks.Add(New WebLink With {.Address = "http://example.org/bus", .AddressDescription = "Timetable"})
                entry.DocumentLinks.Add(New DocumentLink With {.Address = "/srv/leaflet.pdf", .AddressDescription = "Leaflet"})
                entry.Save(database, CurrentUser, stopListItems, numberOfStopListItems)
                AddEntry("Recycling")
                Using form As Main = ShowMain()
                    ' "*all" fills the results with every entry, so the export covers both.
                    Enter(form, "txtSearch", "*all")
                    Click(form, "btnSearch")
                    Click(form, "btnExport")
                    ' The sheet is shown, and so written out, once the program waits for input.
                    Using answers As New Dialogs(DialogResult.OK)
                        MessageBox.Show("idle")
                    End Using
                End Using
                ' The newest Book*.csv in the temp folder is taken as the sheet just written.
                Dim sheet As FileInfo = New DirectoryInfo(Path.GetTempPath()).GetFiles("Book*.csv").OrderBy(Function(f) f.LastWriteTimeUtc).Last()
                Dim rows() As String = File.ReadAllText(sheet.FullName).Split({vbCrLf}, StringSplitOptions.None)
                Assert.StartsWith("""Title"",""Id"",""Reference"",""Text""", rows(0))
                ' Row 1 holds the entry's fields, its search terms in lower case, its review date
                ' and, on the same row, its first link as type, address and description followed
                ' by an Added field.
                Assert.StartsWith("""Bus passes"",""1"","""","""",""bus passes"",""1 March 2020"",""Web"",""http://example.org/bus"",""Timetable"",""Added: ", rows(1))
                ' Each further link gets a row of its own with the entry columns left blank and
                ' the last field empty.
                Assert.Equal(""""","""","""","""","""","""",""Document"",""/srv/leaflet.pdf"",""Leaflet""," & """""", rows(2))
                ' The second entry saved in a fresh copy gets id 2.
                Assert.StartsWith("""Recycling"",""2"",", rows(3))
            End Sub)
    End Sub

    <Fact>
    Public Sub TheChosenScaleIsSavedToTheUserSettingsAtClose()
        Dialogs.OnOwnThread(
            Sub()
                Dim dir As String = OpenCopy()
                Using form As Main = ShowMain()
                    Click(form, "btnScale")
                    ' 12 is shown as 120%, which matches the start's scale factor 1 + 12 / 60 =
                    ' 1.2.
                    Dialogs.Find(Of TrackBar)(frmFormScaler, "tbarScale").Value = 12
                    Assert.Equal("Size is 120% of standard.", TextOf(frmFormScaler, "labPercentage"))
                    Click(frmFormScaler, "btnSave")
                    ' Closing the main form writes the user settings to LIMaintenance.xml in the
                    ' user folder, which OpenCopy set to the copy's folder.
                    form.Close()
                End Using
                Dim saved As New XmlDocument
                saved.Load(Path.Combine(dir, "LIMaintenance.xml"))
                Assert.Equal("12", saved.DocumentElement.SelectSingleNode("scale").InnerText)
                ' resultSortOrder was blank in OpenCopy, yet it is saved as latestFirst.
                Assert.Equal("latestFirst", saved.DocumentElement.SelectSingleNode("resultSortOrder").InnerText)
            End Sub)
    End Sub

End Class
