Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test runs its steps in a copy of this folder (see Child.vb), where the viewer
''' finds its control files and a database of three entries, and reads what the viewer shows: the
''' page in its browser, the search pane, the log and the settings it saves.
''' </summary>
Public Class ViewerTests

    ''' <summary>
    ''' Each fact runs one Shared steps method, named by NameOf, through Child.Run in a fresh
    ''' temporary folder, then deletes that folder. Each steps method calls Start to write the
    ''' control files and fill the database, drives the main form through controls found by name,
    ''' raises protected event methods by reflection where no public call exists, and checks the
    ''' result through Page, LastLogLine, the dialog text that answers collects, or the saved user
    ''' settings. Page and Browser need a form from Start. The user settings file lives at one fixed
    ''' path for every run, and the assembly attribute keeps the tests from running at the same
    ''' time.
    ''' </summary>
    Private Shared Sub RunInCopy(steps As String)
        ' The "N" format gives the GUID as 32 hex digits with no hyphens, so each run gets a
        ' folder name of its own.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "lordenor" & Guid.NewGuid().ToString("N"))
        Child.Run(dir, "LordeNor.Tests.exe", "", steps)
        ' The recursive delete removes the copied files and database along with the folder.
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>Starts the viewer on: an entry changed two days ago, with a search link, an item
    ''' link and a link that asks for a new window; one changed a month ago; an obscure one.</summary>
    Private Shared Function Start(Optional settings As String = "") As LordeNor.Main
        ' In a child run, StartupPath is the copied folder, so the files written here belong to
        ' that run alone.
        Dim here As String = Application.StartupPath
        ' A "/" is added after the database folder, and the optional settings text goes in just
        ' before the closing tag, so elements such as softButtonA become children of the root.
        File.WriteAllText(Path.Combine(here, "LocalInformation.xml"), "<LocalInformation><databaseDirectory>" & here & "/</databaseDirectory>" &
            "<databaseName>LocalInformation.mdb</databaseName><logDirectory>" & here & "</logDirectory>" & settings & "</LocalInformation>")
        ' The stop list holds the single word "the", which the search in SearchSteps drops.
        File.WriteAllText(Path.Combine(here, "LIMaintenance.xml"), "<LIMaintenance><stopList><stop>the</stop></stopList></LIMaintenance>")
        ' "recent" lies inside the seven-day window that SoftButtonSteps configures for new
        ' entries, and "old" lies outside it.
        Dim recent As Date = Date.Now.AddDays(-2), old As Date = Date.Now.AddDays(-30)
        Dim database As String = Path.Combine(here, "LocalInformation.mdb")
        ' Only the first row has a recent WhenLastChanged. "rent" occurs in the SearchTerms of the
        ' first two rows, and "housing" in those of the first and third.
        Sql(database, "INSERT INTO LIEntry (ItemTitle, ItemText, SearchTerms, WhenAdded, WhenLastChanged, Popularity, RequiresPTags) VALUES (?, ?, ?, ?, ?, 2, 0), (?, ?, ?, ?, ?, 2, -1), (?, ?, ?, ?, ?, 3, -1)",
            "Housing benefit", "See <a href=""http://solnetix/?council tax"">council tax</a>, <a href=""http://SOLNETIX2"">its entry</a>, <a href=""http://SOLNETIX2"" target=""_blank"">pop-up</a>.", "housing benefit rent", old, recent,
            "Council tax", "Bands.", "council tax rent", old, old,
            "Old pension scheme", "Closed.", "pension housing", old, old)
        ' The ItemIds 1 to 3 assume the three rows above received those ids. "hous" matches the
        ' first and third index entries.
        Sql(database, "INSERT INTO LIIndexEntry (ItemId, IndexEntry) VALUES (1, ?), (2, ?), (3, ?)", "Housing benefit", "Council tax", "Housing, old pensions")
        Dim form As New LordeNor.Main
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' Single throws unless the panel holds exactly one browser control.
    ''' </summary>
    Private Shared Function Browser(form As LordeNor.Main) As AxSHDocVw.AxWebBrowser
        Return Dialogs.Find(Of Panel)(form, "panelBrowser").Controls.OfType(Of AxSHDocVw.AxWebBrowser)().Single()
    End Function

    ''' <summary>The HTML of the page the viewer shows.</summary>
    Private Shared Function Page(form As LordeNor.Main) As String
        Return File.ReadAllText(Browser(form).LocationURL.Substring("file://".Length))
    End Function

    Private Shared Function LastLogLine() As String
        ' The log is a CSV file named after the current year and month.
        Return File.ReadAllLines(Path.Combine(Application.StartupPath, Date.Now.ToString("yyyy-MM") & ".csv")).Last()
    End Function

    ''' <summary>As a click on a toolbar button: a toggle flips, then the toolbar tells the form.</summary>
    Private Shared Sub ToolClick(form As LordeNor.Main, text As String)
        ' Calling OnButtonClick directly does not toggle a button, so the Pushed state is flipped
        ' first, as a real click would leave it before the handler runs.
        Dim bar As ToolBar = Dialogs.Find(Of ToolBar)(form, "ToolBar")
        Dim button As ToolBarButton = bar.Buttons.Cast(Of ToolBarButton)().First(Function(b) b.Text = text)
        If button.Style = ToolBarButtonStyle.ToggleButton Then button.Pushed = Not button.Pushed
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, {New ToolBarButtonClickEventArgs(button)})
    End Sub

    <Fact>
    Public Sub ASearchShowsTheEntriesItFindsAndIsLogged()
        ' NameOf keeps the steps name tied to the method if it is renamed.
        RunInCopy(NameOf(SearchSteps))
    End Sub

    Public Shared Sub SearchSteps()
        Using answers As New Dialogs()
            Dim form As LordeNor.Main = Start()
            Dim search As TextBox = Dialogs.Find(Of TextBox)(form, "txtSearch")
            ' By SearchParser the comma is dropped, the hyphen stays before "h", and "the" is
            ' removed, giving "rent -housing" and the clause LIKE '%rent%' AND NOT LIKE
            ' '%housing%'. Only Council tax passes.
            search.Text = "the rent, -housing"
            Dialogs.Find(Of Button)(form, "btnSearch").PerformClick()
            Assert.Equal("rent -housing", search.Text)
            Assert.Contains("Council tax", Page(form))
            Assert.DoesNotContain("Housing benefit", Page(form))
            ' The log line holds the time down to minutes, the type "I", the search text exactly
            ' as typed, and a count of 1.
            Assert.Matches("^" & Date.Now.ToString("d MMMM yyyy HH") & ":\d\d,""I"",""the rent, -housing"",1$", LastLogLine())

            ' With only an excluded word, the clause begins "WHERE [SearchTerms] NOT LIKE".
            ' Entries 1 and 3 contain "housing", so entry 2 alone is left.
            search.Text = "-housing"
            Dialogs.Find(Of Button)(form, "btnSearch").PerformClick()
            Assert.Contains("Council tax", Page(form))
            Assert.DoesNotContain("Housing benefit", Page(form))

            ' "*all" sets SearchingAll and leaves WhereClause empty. The obscure entry is hidden
            ' behind a "Show the obscure items" link.
            search.Text = "*all"
            Dialogs.Find(Of Button)(form, "btnSearch").PerformClick()
            Assert.Contains("Housing benefit", Page(form))
            Assert.Contains("Show the obscure items", Page(form))
            Assert.DoesNotContain("Old pension scheme", Page(form))

            ' Blank text gives SearchParser's first ProblemDescription, which is shown in a dialog
            ' that answers records.
            search.Text = ""
            Dialogs.Find(Of Button)(form, "btnSearch").PerformClick()
            Assert.Contains("You must enter some text to search for.", answers.AllText)
        End Using
    End Sub

    <Fact>
    Public Sub ALookupAndTheLinksOfItsPageShowEntriesAndSearch()
        RunInCopy(NameOf(LookupSteps))
    End Sub

    Public Shared Sub LookupSteps()
        Using answers As New Dialogs()
            Dim form As LordeNor.Main = Start()
            Dim search As TextBox = Dialogs.Find(Of TextBox)(form, "txtSearch")
            search.Text = "hous"
            Dialogs.Find(Of Button)(form, "btnAZ").PerformClick()
            Assert.Contains("Housing benefit", Page(form))
            Assert.DoesNotContain("Old pension scheme", Page(form))
            ' The lookup page links to itself by an address of "!A" followed by the lookup text.
            Assert.Contains("http://solnetix/!Ahous", Page(form))

            Browser(form).Navigate("http://solnetix/!Ahous")
            Assert.Contains("Matched: Housing, old pensions", Page(form))
            ' The new text checks that [HideFrom ...][/HideFrom] markers are removed while the
            ' text between them and an unrelated bracketed word both stay.
            Sql(Path.Combine(Application.StartupPath, "LocalInformation.mdb"), "UPDATE LIEntry SET ItemText = ? WHERE ItemId = 2", "Bands[HideFrom staff] A-D[/HideFrom], see [hideout].")
            Browser(form).Navigate("http://SOLNETIX2")
            Assert.Contains("Council tax", Page(form))
            Assert.Contains("Bands A-D, see [hideout].", Page(form))
            Assert.DoesNotContain("Housing benefit", Page(form))
            ' Following a search link copies its query into the search box, and no dialog appears.
            Browser(form).Navigate("http://solnetix/?council tax")
            Assert.Equal("council tax", search.Text)
            Assert.Equal("", answers.AllText)
            ' "%%" has no letters or digits left, so the lookup is refused with a message.
            search.Text = "%%"
            Dialogs.Find(Of Button)(form, "btnAZ").PerformClick()
            Assert.Contains("there is no text to look up", answers.AllText)
        End Using
    End Sub

    <Fact>
    Public Sub ASoftButtonFlashesForNewEntriesUntilItLooksThemUp()
        RunInCopy(NameOf(SoftButtonSteps))
    End Sub

    Public Shared Sub SoftButtonSteps()
        Using answers As New Dialogs()
            Dim form As LordeNor.Main = Start(
                "<softButtonA><action>Index lookup</action><parameter>housing</parameter><caption>Housing</caption><tooltip>-</tooltip><numberOfDaysForNew>7</numberOfDaysForNew></softButtonA>" &
                "<softButtonB><action>Index lookup</action><parameter>council</parameter><caption>Council</caption><tooltip>-</tooltip><numberOfDaysForNew>7</numberOfDaysForNew></softButtonB>")
            ' What the window system does once the window is up.
            GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {EventArgs.Empty})
            Dim housing As Button = Dialogs.Find(Of Button)(form, "btnSoft1"), council As Button = Dialogs.Find(Of Button)(form, "btnSoft2")
            Dim normal As Button = Dialogs.Find(Of Button)(form, "btnSearch")
            ' The flash runs from the form's own timing, so the loop pumps messages for up to five
            ' seconds until the button shows the flash colour, which is the normal ForeColor used
            ' as its BackColor.
            Dim until As Date = Date.Now.AddSeconds(5)
            Do Until housing.BackColor = normal.ForeColor OrElse Date.Now > until
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            Loop
            Assert.Equal(normal.ForeColor, housing.BackColor)
            ' Council does not flash: its lookup finds only entry 2, whose last change lies
            ' outside the seven days.
            Assert.Equal(normal.BackColor, council.BackColor)

            ' Clicking the button looks up its parameter and stops the flash. The log records type
            ' "SI" with the parameter and a count of 1.
            housing.PerformClick()
            Assert.Equal(normal.BackColor, housing.BackColor)
            Assert.Contains("Housing benefit", Page(form))
            Assert.EndsWith(",""SI"",""housing"",1", LastLogLine())
        End Using
    End Sub

    <Fact>
    Public Sub ThePaneHidesAndTheZoomAndScaleAreSavedAtClose()
        RunInCopy(NameOf(LayoutSteps))
    End Sub

    Public Shared Sub LayoutSteps()
        Using answers As New Dialogs()
            Dim form As LordeNor.Main = Start()
            Dim pane As Panel = Dialogs.Find(Of Panel)(form, "panelSearch")
            Dim pin As Button = Dialogs.Find(Of Button)(form, "btnPinned")
            ' The first press unpins the pane and hides it.
            pin.PerformClick()
            Assert.False(pane.Visible)
            ' The mouse comes onto the splitter: the pane shows, and its pin keeps it there.
            GetType(Control).GetMethod("OnMouseEnter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Dialogs.Find(Of Splitter)(form, "Splitter"), {EventArgs.Empty})
            Assert.True(pane.Visible)
            ' The second press pins the pane again, so no AutoHide setting is saved at close.
            pin.PerformClick()

            Dim size As Single = Dialogs.Find(Of TextBox)(form, "txtSearch").Font.Size
            Dialogs.Find(Of Button)(form, "btnScale").PerformClick()
            Dim scaler As Form = Application.OpenForms.OfType(Of LordeNor.FormScaler)().Single()
            ' Step 12 gives a scale factor of 1 + 12 / 60 = 1.2, so the font size must grow.
            Dialogs.Find(Of TrackBar)(scaler, "tbarScale").Value = 12
            Assert.True(Dialogs.Find(Of TextBox)(form, "txtSearch").Font.Size > size)
            Dialogs.Find(Of Button)(scaler, "btnSave").PerformClick()

            Dim zoom As ToolBarButton = Dialogs.Find(Of ToolBar)(form, "ToolBar").Buttons.Cast(Of ToolBarButton)().First(Function(b) b.Text = "Zoom")
            zoom.DropDownMenu.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = "150%").PerformClick()
            form.Close()
        End Using
        ' The settings are read after the Using block ends, once the form has closed and written
        ' the user file.
        Dim saved As New XmlDocument
        saved.Load(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR", "SOLNETIX", "LocalInformation.xml"))
        Assert.Equal("12", saved.DocumentElement.SelectSingleNode("scale").InnerText)
        Assert.Equal("150", saved.DocumentElement.SelectSingleNode("zoomLevel").InnerText)
        Assert.Null(saved.DocumentElement.SelectSingleNode("AutoHide"))
    End Sub

    <Fact>
    Public Sub TheToolbarMovesSortsAndKeepsBlockingPopUps()
        RunInCopy(NameOf(ToolbarSteps))
    End Sub

    Public Shared Sub ToolbarSteps()
        ' Pop-ups blocked last time: the setting is in the user's file only.
        Dim user As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR", "SOLNETIX")
        Directory.CreateDirectory(user)
        ' The user file asks for pop-ups to be blocked, while the control file that Start writes
        ' has no such setting.
        File.WriteAllText(Path.Combine(user, "LocalInformation.xml"), "<xml><zoomLevel>100</zoomLevel><StopNewWindow /></xml>")
        Dim leaflet As String = Path.Combine(Application.StartupPath, "leaflet.txt")
        File.WriteAllText(leaflet, "How to claim.")
        Using answers As New Dialogs()
            Dim form As LordeNor.Main = Start()
            Dim browser As AxSHDocVw.AxWebBrowser = ViewerTests.Browser(form)
            ' Go with a local path shows the file, which becomes the first step in the browser
            ' history.
            Dialogs.Find(Of TextBox)(form, "txtAddress").Text = leaflet
            ToolClick(form, "Go")
            Assert.EndsWith("/leaflet.txt", browser.LocationURL)

            Dialogs.Find(Of TextBox)(form, "txtSearch").Text = "rent"
            Dialogs.Find(Of Button)(form, "btnSearch").PerformClick()
            ' By default "rent" lists Housing benefit first. Back and Forward then move between
            ' the leaflet and the results page.
            Assert.True(Page(form).IndexOf("Housing benefit") < Page(form).IndexOf("Council tax"))
            ToolClick(form, "Back")
            Assert.EndsWith("/leaflet.txt", browser.LocationURL)
            ToolClick(form, "Forward")
            Assert.EndsWith("/MatchingItems.html", browser.LocationURL)
            ToolClick(form, "ResultSort")
            ' With ResultSort pushed, repeating the search reverses the order.
            Dialogs.Find(Of Button)(form, "btnSearch").PerformClick()
            Assert.True(Page(form).IndexOf("Council tax") < Page(form).IndexOf("Housing benefit"))

            ' The LinkLabel inside the browser carries each page link, with its HTML anchor as
            ' LinkData.
            Dim view As LinkLabel = browser.Controls.OfType(Of LinkLabel)().Single()
            Dim popUp As LinkLabel.Link = view.Links.Cast(Of LinkLabel.Link)().First(Function(l) CType(l.LinkData, mshtml.HTMLAnchor).target = "_blank")
            GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view, {New LinkLabelLinkClickedEventArgs(popUp)})
            Application.DoEvents()
            ' Pop-ups are blocked, so the main form stays the only open form.
            Assert.Single(Application.OpenForms.Cast(Of Form)())
        End Using
    End Sub
End Class
