Imports System.IO
Imports System.Net
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The Main form checks the links of items 7201-7202 that the tests put into the running site.</summary>
Public Class CheckTests
    Implements IDisposable

    ''' <summary>
    ''' Local HTTP server that answers the addresses stored in the test links, so the check gets a
    ''' real success and a real failure without leaving the machine.
    ''' </summary>
    Private ReadOnly pages As New HttpListener
    Private ReadOnly web As String

    Public Sub New()
        Site.Required()
        ' A local web server: /ok answers, anything else is not found.
        Dim port As Integer = New Random().Next(20000, 30000)
        ' The address ends in "/", so appending "ok" and "missing" gives the paths /ok and
        ' /missing.
        web = "http://127.0.0.1:" & port & "/"
        pages.Prefixes.Add(web)
        pages.Start()
        ' Only one request is awaited at a time, and Answer asks for the next request before
        ' replying, so every later link check is still served.
        pages.BeginGetContext(AddressOf Answer, Nothing)
        Site.Sql(Site.Database,
            "INSERT OR REPLACE INTO LIUser VALUES ('cluser', 'clpass');" &
            "INSERT OR REPLACE INTO LIEntry (ItemId, ItemTitle, ItemText, WhenAdded, WhenLastChanged) VALUES " &
            "(7201, 'Links', '', '2024-01-02', '2024-01-02'), (7202, 'Text links', '<a href=""http://solnetix7201"">x</a> <a href=""http://solnetix?fire"">y</a>', '2024-01-02', '2024-01-02');" &
            "INSERT OR REPLACE INTO LILink (LinkId, ItemId, SequenceNumber, WebLink, Address) VALUES " &
            "(7201, 7201, 1, -1, '" & web & "ok'), (7202, 7201, 2, -1, '" & web & "missing'), (7203, 7201, 3, -1, 'http://SOLNETIX7202'), (7204, 7201, 4, -1, 'http://SOLNETIX7299');")
    End Sub

    ''' <summary>
    ''' The empty Catch absorbs failures such as those raised once Dispose has closed the listener.
    ''' </summary>
    Private Sub Answer(request As IAsyncResult)
        Try
            Dim context As HttpListenerContext = pages.EndGetContext(request)
            pages.BeginGetContext(AddressOf Answer, Nothing)
            ' /ok gets 200 and /missing gets 404.
            context.Response.StatusCode = If(context.Request.Url.AbsolutePath = "/ok", 200, 404)
            context.Response.Close()
        Catch
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        pages.Close()
        ' Removes every row the constructor inserted, so the next test starts from the same data;
        ' the INSERT OR REPLACE above also tolerates rows left by an interrupted run.
        Site.Sql(Site.Database, "DELETE FROM LILink WHERE ItemId = 7201; DELETE FROM LIEntry WHERE ItemId IN (7201, 7202); DELETE FROM LIUser WHERE UserId = 'cluser';")
    End Sub

    ''' <summary>
    ''' Fills in the form's fields and clicks Start, then returns the form so the caller can read
    ''' its labels and close it.
    ''' </summary>
    Private Shared Function Check(password As String) As CheckLIWebLinks.Main
        Dim form As New CheckLIWebLinks.Main
        form.Show()
        Dialogs.Find(Of TextBox)(form, "txtUrl").Text = Site.Url
        Dialogs.Find(Of TextBox)(form, "txtUserId").Text = "cluser"
        Dialogs.Find(Of TextBox)(form, "txtPassword").Text = password
        ' The range 7201-7202 covers both inserted entries.
        Dialogs.Find(Of TextBox)(form, "txtStartFrom").Text = "7201"
        Dialogs.Find(Of TextBox)(form, "txtEndAt").Text = "7202"
        Dialogs.Find(Of Button)(form, "btnStart").PerformClick()
        Return form
    End Function

    <Fact>
    Public Sub ReportsBrokenAndMissingLinksOnly()
        Dim report As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "LinkProblems.txt")
        ' Deleting the old report first means the assertions below read only this run's output.
        File.Delete(report)
        Dialogs.OnOwnThread(
            Sub()
                Using answers As New Dialogs()
                    Dim form As CheckLIWebLinks.Main = Check("clpass")
                    ' Six links: the four LILink rows plus the two anchors in item 7202's text.
                    Assert.Equal("Web links checked: 6", Dialogs.Find(Of Label)(form, "labWebChecked").Text)
                    Assert.Equal("Web links failed: 2", Dialogs.Find(Of Label)(form, "labWebFailed").Text)
                    form.Close()
                End Using
            End Sub)
        Dim text As String = File.ReadAllText(report)
        Assert.Contains("Web link: 2 " & web & "missing failed:", text)
        ' SOLNETIX7299 fails because no item 7299 exists, while SOLNETIX7202 points at an inserted
        ' item and is not reported.
        Assert.Contains("Internal web link problem: Problem getting item pointed to by the link: http://SOLNETIX7299", text)
        Assert.DoesNotContain(web & "ok", text)
        Assert.DoesNotContain("7202", text)
        ' Contains is case-sensitive, so this rules out only the lower-case anchors in the item
        ' text, not the upper-case SOLNETIX7299 link.
        Assert.DoesNotContain("solnetix", text)
        Assert.EndsWith("End of report" & Environment.NewLine, text)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Dialogs.OnOwnThread(
            Sub()
                Using answers As New Dialogs()
                    Dim form As CheckLIWebLinks.Main = Check("wrong")
                    Assert.Contains("Invalid user id and/or password.", answers.AllText)
                    ' After the refusal, Start is enabled again so the user can retry.
                    Assert.True(Dialogs.Find(Of Button)(form, "btnStart").Enabled)
                    form.Close()
                End Using
            End Sub)
    End Sub
End Class
