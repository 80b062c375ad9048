/*
 * End-to-end tests of the site's pages, run against the process that SiteFixture keeps alive for
 * the whole class. xUnit makes a new instance for each test, so the constructor rebuilds the
 * database from the blank schema and logs the admin Browser in before every test body. Tests add
 * items through EditItem and drive pages with chained Get and Post calls. They check titles, text,
 * HTML, monthly log files or direct sqlite3 queries. Item ids start again with each new database,
 * so the first item added in a test is id 1. Tests that change the shared configuration file
 * restore it in a finally block.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using Xunit;

namespace ALNEVO.Tests
{
    /// <summary>Each job of the site, through the running site, on a new database each time.</summary>
    public class SiteTests : IClassFixture<SiteFixture>
    {
        /// <summary>
        /// Logged in as the maintenance user by the constructor; its cookies keep that session for
        /// the whole test.
        /// </summary>
        private readonly Browser admin = new Browser();

        public SiteTests()
        {
            // Must come before the login, because NewDatabase is what inserts the ADMIN user.
            SiteFixture.NewDatabase();
            admin.LogIn("admin", "Secret-1");
        }

        private void AddTwoItems()
        {
            // Item 1 gets a reference, a review date and popularity 1 through extra form fields,
            // and item 2 gets two comma-separated index entries. Later checks rely on these: "tax"
            // matches item 1's title and item 2's "tax credits", "rent" matches only item 2, and
            // "CT" matches only item 1's reference CT-1.
            admin.AddItem("Council tax help", "<p>Help with council <b>tax</b> bills.</p>", "rates", "", "", "txtRef", "CT-1", "txtReviewDate", "1 June 2030", "rblPopularity", "1");
            admin.AddItem("Housing benefit", "<p>Help with rent.</p>", "rent, tax credits");
        }

        [Fact]
        public void SearchFindsWordsLeavesOutMinusWordsAndListsAll()
        {
            AddTwoItems();
            var b = new Browser().Get("LIS.aspx");
            Assert.Equal(new[] { "Council tax help", "Housing benefit" }, b.Post("searchButton", "search", "tax").Titles);
            // The minus word drops Housing benefit, whose index entry is rent.
            Assert.Equal(new[] { "Council tax help" }, b.Post("searchButton", "search", "tax -rent").Titles);
            Assert.Equal(2, b.Post("searchButton", "search", "*all").Titles.Length);
            Assert.Contains("You must enter some text to search for", b.Post("searchButton", "search", "").Text);
        }

        [Fact]
        public void SearchIsLoggedAsOneCsvLine()
        {
            AddTwoItems();
            new Browser().Get("LIS.aspx?search=rent");
            // The log is one CSV file per month. The newest line is read, so this search must be
            // the last thing logged, and its 1 agrees with the single item that has rent.
            var log = Path.Combine(SiteFixture.SiteFolder, "LogDirectory", DateTime.Now.ToString("yyyy-MM") + ".csv");
            Assert.EndsWith(",I,rent,1,intranet,Anonymous,None", File.ReadAllLines(log).Last());
        }

        [Fact]
        public void AzLookupListsTitlesStartingWithTheText()
        {
            AddTwoItems();
            Assert.Equal(new[] { "Housing benefit" }, new Browser().Get("LIS.aspx").Post("azButton", "search", "hou").Titles);
            // A lookup made only of punctuation gets the no-text message rather than a result
            // list.
            Assert.Contains("there is no text to search for", new Browser().Get("LIS.aspx").Post("azButton", "search", "!!!").Text);
        }

        [Fact]
        public void ShowsOneItemWithItsReferenceAndLinks()
        {
            // Links are given as "sequence||address||description". The web address has no scheme
            // and contains an ampersand.
            int id = admin.AddItem("Debt advice", "<p>Free advice.</p>", "", "1||www.example.org/debt?a=1&b=2||Debt site", @"1||S:\docs\debt.doc||Debt leaflet", "txtRef", "DA-7");
            var b = new Browser().Get("LIS.aspx?id=" + id);
            Assert.Equal(new[] { "Debt advice" }, b.Titles);
            Assert.Contains("Local information reference: DA-7", b.Text);
            Assert.Contains("<a href=\"http://www.example.org/debt?a=1&amp;b=2\" target=\"_blank\" alt=\"\">Debt site</a>", b.Html);
            Assert.Contains("<a href=\"file:///S:/docs/debt.doc\" alt=\"\">Debt leaflet (S:\\docs\\debt.doc)</a>", b.Html);
            // Only one item exists, so id 999 is absent.
            Assert.Contains("The requested item (id = 999) does not exist", b.Get("LIS.aspx?id=999").Text);
        }

        [Fact]
        public void MoreSearchesAndSortOrders()
        {
            AddTwoItems();
            // b stays on the page that moreButton returns, and each later Post reuses that page's
            // form.
            var b = new Browser().Get("LIS.aspx").Post("moreButton");
            var tomorrow = DateTime.Today.AddDays(1).ToString("d MMMM yyyy");
            // Both items were added today, so the change search with tomorrow lists both, while
            // the recent search with the same date lists neither.
            Assert.Equal(2, b.Post("changeButton", "search", tomorrow).Titles.Length);
            Assert.Empty(b.Post("recentButton", "search", tomorrow).Titles);
            // Only item 1 has a review date (1 June 2030), so only it is found for 1 July 2030.
            // "2" finds item 2 by database id.
            Assert.Equal(new[] { "Council tax help" }, b.Post("reviewButton", "search", "1 July 2030").Titles);
            Assert.Equal(new[] { "Housing benefit" }, b.Post("dbButton", "search", "2").Titles);
            Assert.Equal(new[] { "Council tax help" }, b.Post("liButton", "search", "CT").Titles);
            admin.AddItem("Advice line", "<p>Phone us.</p>", "tax");
            Assert.Equal(new[] { "Council tax help", "Advice line", "Housing benefit" }, b.Post("searchButton", "search", "tax", "sortOrder", "A").Titles);
            Assert.Equal(new[] { "Council tax help", "Advice line", "Housing benefit" }, b.Post("searchButton", "search", "tax", "sortOrder", "R").Titles);
            // Id 2 is Housing benefit, the second item added. Posting its edit form unchanged
            // saves it again, and the R order then moves it ahead of Advice line.
            admin.Get("EditItem.aspx?id=2").Post("btnUpdate");
            Assert.Equal(new[] { "Council tax help", "Housing benefit", "Advice line" }, b.Post("searchButton", "search", "tax", "sortOrder", "R").Titles);
        }

        [Fact]
        public void SoftButtonsLookUpTheIndexAndFollowALink()
        {
            AddTwoItems();
            var b = new Browser().Get("LIS.aspx");
            Assert.Contains("class=\"softButton highlightButton\"", b.Html);
            // With the shipped configuration, button A does an index lookup that finds both items,
            // and button B goes to the help page.
            Assert.Equal(2, b.Post("softButtonA").Titles.Length);
            Assert.Equal("/Help.aspx", b.Post("softButtonB").Url);
            var config = Path.Combine(SiteFixture.SiteFolder, "LocalInformation.config");
            // Kept so the finally block can restore it.
            var original = File.ReadAllText(config);
            try
            {
                // Points button B at a document path and relabels its action to match.
                File.WriteAllText(config, original.Replace("~Help.aspx", @"S:\docs\rates.doc").Replace("Web lookup", "Document lookup"));
                // A fresh visitor clears the site's cache so the edited file is read.
                b = new Browser().Get("ShowConfigurationValues.aspx?clearCache=yes").Get("LIS.aspx");
                // Redirected to the document's file: address, which the test's client does not follow.
                Assert.Contains("Only 'http' and 'https'", Assert.Throws<AggregateException>(() => b.Post("softButtonB")).InnerException.Message);
                var log = Path.Combine(SiteFixture.SiteFolder, "LogDirectory", DateTime.Now.ToString("yyyy-MM") + ".csv");
                // The click is still logged, with the document path in the newest line.
                Assert.EndsWith(@",SD,S:\docs\rates.doc,,intranet,Anonymous,None", File.ReadAllLines(log).Last());
            }
            finally
            {
                // Restored and reloaded even when an assert fails, so later tests see the shipped
                // settings.
                File.WriteAllText(config, original);
                new Browser().Get("ShowConfigurationValues.aspx?clearCache=yes");
            }
        }

        [Fact]
        public void SavesTheResultsAsCsv()
        {
            AddTwoItems();
            // btnSaveResults is posted from the "*all" result page; the response body is the CSV
            // file.
            admin.Get("LIS.aspx").Post("searchButton", "search", "*all").Post("btnSaveResults");
            Assert.Equal("LisSearchResults.csv", admin.Response.Content.Headers.ContentDisposition.FileName.Trim('"'));
            // Item 1 is the second non-empty line, and three lines in all fit one line before it
            // plus the two items.
            var lines = admin.Html.Split(new[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
            // Popularity 1 is shown as Popular, followed by the user who saved the item, the day
            // it was added and its review date.
            Assert.Equal("\"1\",\"Council tax help\",\"Popular\",\"CT-1\",\"admin\",\"" + DateTime.Today.ToString("d MMMM yyyy") + "\",\"1 June 2030\"", lines[1]);
            Assert.Equal(3, lines.Length);
        }

        [Fact]
        public void WebUserOfAGroupLogsInAndOutAndDoesNotSeeItemsHiddenFromTheGroup()
        {
            // ShowLogin on this group is set before the anonymous visit below is sent to the login
            // page.
            admin.Get("EditGroup.aspx?oper=add&GroupId=young&GroupDescription=Young+people&ShowLogin=on");
            admin.Get("EditUser.aspx?oper=add&type=w&UserId=jo&Password=Pass-word1&GroupId=young");
            // cblHides$0 is the first box of the hides list, ticked here with the young group's
            // value.
            int hidden = admin.AddItem("Council tax help", "<p>Bills.</p>", "", "", "", "cblHides$0", "young");
            // The text between [HideFrom young] and [/HideFrom] should vanish for that group.
            // [hideout] is not that tag and must stay.
            admin.AddItem("Tax credits", "<p>Credits[HideFrom young] for staff[/HideFrom], see [hideout].</p>");
            var b = new Browser().Get("LIS.aspx");
            Assert.Equal("/ValidateUser.aspx?return=Lis.aspx", b.Url);
            Assert.Contains("The user id or password is not correct", b.Post("btnSubmit", "txtUserId", "jo", "txtPassword", "wrong").Text);
            b.Post("btnSubmit", "txtUserId", "jo", "txtPassword", "Pass-word1");
            Assert.Equal(new[] { "Tax credits" }, b.Post("searchButton", "search", "tax").Titles);
            Assert.Contains("Credits, see [hideout].", b.Text);
            Assert.Contains("does not exist", b.Get("LIS.aspx?id=" + hidden).Text);
            // Admin belongs to no group, so both items and the full text appear.
            Assert.Equal(2, admin.Get("LIS.aspx").Post("searchButton", "search", "tax").Titles.Length);
            Assert.Contains("Credits for staff, see [hideout].", admin.Text);
            // Logging out lands on the login page without a return address. The next LIS request
            // is sent to log in again, which shows the session ended.
            Assert.Equal("/ValidateUser.aspx", b.Get("LIS.aspx").Post("logOutButton").Url);
            Assert.Equal("/ValidateUser.aspx?return=Lis.aspx", b.Get("LIS.aspx").Url);
        }

        [Fact]
        public void ChangesOwnPassword()
        {
            // "Ab-1" breaks the password rules, so the page stays the same and the next Post
            // reuses its form.
            admin.Get("ChangePassword.aspx").Post("btnUpdate", "txtPassword", "Ab-1", "txtPassword2", "Ab-1");
            Assert.Contains("The password does not meet the rules above", admin.Text);
            Assert.Equal("/LIS.aspx", admin.Post("btnUpdate", "txtPassword", "Secret-2", "txtPassword2", "Secret-2").Url);
            // LIUser holds only ADMIN, so SELECT * returns one row with the new password.
            Assert.Equal("ADMIN|Secret-2", SiteFixture.Sql("SELECT * FROM LIUser;"));
            Assert.Contains("Add an item", new Browser().LogIn("admin", "Secret-2").Text);
            Assert.Contains("The user id or password is not correct", new Browser().LogIn("admin", "Secret-1").Text);
        }

        [Fact]
        public void AddsChangesAndDeletesAnItemWithLinksIndexEntriesAndHides()
        {
            admin.Get("EditGroup.aspx?oper=add&GroupId=young&GroupDescription=Young+people");
            int id = admin.AddItem("Debt advice", "<p>Free advice.</p>", "money problems", "1||www.example.org||Site", @"1||S:\debt.doc||Leaflet", "cblHides$0", "young");
            // The query shows web links stored with WebLink -1 and document links with 0.
            Assert.Equal("1|-1|www.example.org|Site\n1|0|S:\\debt.doc|Leaflet", SiteFixture.Sql("SELECT SequenceNumber, WebLink, Address, AddressDescription FROM LILink ORDER BY LinkId;"));
            // The item's title is stored as an index entry next to the typed one.
            Assert.Equal("Debt advice\nmoney problems", SiteFixture.Sql("SELECT IndexEntry FROM LIIndexEntry ORDER BY IndexEntry;"));
            Assert.Equal(id + "|young", SiteFixture.Sql("SELECT * FROM LIHide;"));
            // Replaces the title and index entry, leaves one web link with sequence 2 and no
            // description, empties the document links and unticks the hide.
            admin.Get("EditItem.aspx?id=" + id).Post("btnUpdate", "txtTitle", "Debt help", "txtSearchTerms", "loans",
                "jqGridWebLinksContent", "1||2||www.example.org||", "jqGridDocLinksContent", "", "cblHides$0", null);
            Assert.Contains("Item " + id + " has been changed.", admin.Text);
            Assert.Equal("2|www.example.org|", SiteFixture.Sql("SELECT SequenceNumber, Address, AddressDescription FROM LILink;"));
            Assert.Equal("Debt help\nloans", SiteFixture.Sql("SELECT IndexEntry FROM LIIndexEntry ORDER BY IndexEntry;"));
            Assert.Equal("", SiteFixture.Sql("SELECT * FROM LIHide;"));
            admin.Get("EditItem.aspx?id=" + id).Post("btnDelete");
            Assert.Contains("Item " + id + " has been deleted.", admin.Text);
            // Deleting the only item leaves LIEntry empty.
            Assert.Equal("0", SiteFixture.Sql("SELECT COUNT(*) FROM LIEntry;"));
        }

        [Fact]
        public void MaintainsUsers()
        {
            Assert.Contains("GetUserList.aspx?type=w", admin.Get("MaintainUsers.aspx").Html);
            // EditUser answers with an empty body on success and with message text on failure.
            Assert.Equal("", admin.Get("EditUser.aspx?oper=add&type=w&UserId=jo&Password=Pass-word1").Html);
            Assert.Equal("Your new user's password does not meet the validation criteria", admin.Get("EditUser.aspx?oper=add&type=w&UserId=al&Password=short").Html);
            // Renames jo to joe while sending the masked password. The list then shows the id in
            // capitals and the password still masked.
            Assert.Equal("", admin.Get("EditUser.aspx?oper=edit&type=w&id=jo&UserId=joe&Password=*****").Html);
            Assert.Contains("<row id=\"JOE\"><cell>JOE</cell><cell>*****</cell></row>", admin.Get("GetUserList.aspx?type=w&page=1&rows=20").Html);
            Assert.Equal("", admin.Get("EditUser.aspx?oper=del&type=w&id=joe").Html);
            Assert.Equal("", SiteFixture.Sql("SELECT * FROM LIWebUser;"));
        }

        [Fact]
        public void MaintainsGroupsAndShowsTheirUse()
        {
            // The edit sends only ShowSoftKeys. The list then shows one yes among the four flags,
            // so flags that are not sent are stored as off.
            Assert.Equal("", admin.Get("EditGroup.aspx?oper=add&GroupId=young&GroupDescription=Young+people&ShowMore=on").Html);
            Assert.Equal("", admin.Get("EditGroup.aspx?oper=edit&id=young&GroupId=young&GroupDescription=Youth&ShowSoftKeys=on").Html);
            Assert.Contains("<row id=\"young\"><cell>young</cell><cell>Youth</cell><cell>no</cell><cell>yes</cell><cell>no</cell><cell>no</cell></row>",
                admin.Get("GetGroupList.aspx?page=1&rows=20").Html);
            admin.Get("EditUser.aspx?oper=add&type=w&UserId=jo&Password=Pass-word1&GroupId=young");
            int id = admin.AddItem("Debt advice", "<p>Free advice.</p>", "", "", "", "cblHides$0", "young");
            // Posting ddGroup both as the event target and as its value acts like the drop-down
            // posting back with young selected.
            var text = admin.Get("MaintainGroups.aspx").Post("ddGroup", "ddGroup", "young").Text;
            Assert.Contains("Group members... JO", text);
            Assert.Contains("Cannot see these entries... Debt advice Id: " + id, text);
            admin.Get("EditGroup.aspx?oper=add&GroupId=adult&GroupDescription=Adults");
            admin.Get("GetGroupList.aspx?page=1&rows=20&sord=desc");
            Assert.Matches("row id=\"adult\".*row id=\"young\"", admin.Get("GetGroupList.aspx?page=1&rows=20&sord=asc").Html);
            // One row per page over two groups gives a total of 2, since the total counts pages.
            Assert.Contains("<total>2</total>", admin.Get("GetGroupList.aspx?page=1&rows=1").Html);
            // The delete is refused while jo is a member; once jo is deleted it succeeds, leaving
            // only adult.
            Assert.Equal("You cannot delete a group if it has users attached to it.", admin.Get("EditGroup.aspx?oper=del&id=young").Html);
            admin.Get("EditUser.aspx?oper=del&type=w&id=jo");
            Assert.Equal("", admin.Get("EditGroup.aspx?oper=del&id=young").Html);
            Assert.Equal("adult", SiteFixture.Sql("SELECT GroupId FROM LIGroup;"));
        }

        [Fact]
        public void DatabaseUpdaterUpgradesAnOldDatabaseRebuildsSearchDataAndDeletesAllData()
        {
            // An older layout without the RequiresPTags column. The 'stale' search terms let the
            // rebuild be checked.
            SiteFixture.NewDatabase(@"CREATE TABLE LIEntry (ItemId INTEGER PRIMARY KEY, ItemTitle VARCHAR(150) NOT NULL, ItemRef VARCHAR(30) NOT NULL DEFAULT '',
                ItemText TEXT NOT NULL DEFAULT '', SearchTerms VARCHAR(255) NOT NULL DEFAULT '', WhenAdded DATETIME NOT NULL, WhenLastChanged DATETIME NOT NULL,
                ModifiedBy VARCHAR(50) NOT NULL DEFAULT '', ReviewDate DATETIME, Popularity TINYINT NOT NULL DEFAULT 2);
                CREATE TABLE LIIndexEntry (IndexId INTEGER PRIMARY KEY AUTOINCREMENT, ItemId INTEGER NOT NULL, IndexEntry VARCHAR(150) NOT NULL);
                CREATE TABLE LILink (LinkId INTEGER PRIMARY KEY AUTOINCREMENT, ItemId INTEGER NOT NULL, SequenceNumber SMALLINT NOT NULL, WebLink BOOLEAN NOT NULL, Address VARCHAR(255) NOT NULL, AddressDescription VARCHAR(150) NOT NULL DEFAULT '');
                CREATE TABLE LIUser (UserId VARCHAR(50) NOT NULL PRIMARY KEY COLLATE NOCASE, Password VARCHAR(50) NOT NULL);
                CREATE TABLE LIWebUser (UserId VARCHAR(50) NOT NULL PRIMARY KEY, Password VARCHAR(50) NOT NULL);
                INSERT INTO LIEntry (ItemId, ItemTitle, WhenAdded, WhenLastChanged, SearchTerms) VALUES (7, 'Debt advice', '2020-01-01', '2020-01-01', 'stale');
                INSERT INTO LIIndexEntry (ItemId, IndexEntry) VALUES (7, 'Debt advice'), (7, 'money problems');");
            var b = new Browser().LogIn("admin", "Secret-1", "DatabaseUpdater.aspx");
            Assert.Contains("The database has an old layout", b.Text);
            // Each step posts a button and then its confirmation from the page that follows.
            Assert.Contains("The database layout is up to date.", b.Post("btnConfirm").Post("btnUpdate").Text);
            Assert.Equal("1", SiteFixture.Sql("SELECT COUNT(*) FROM pragma_table_info('LIEntry') WHERE name = 'RequiresPTags';"));
            Assert.Contains("1 entries updated", b.Post("btnRebuildSearchData").Post("btnRebuildSearchDataConfirm").Text);
            // Rebuilt from the title and the index entries. "Debt advice" and "money problems"
            // give the lower-case words advice, debt, money and problems, with the repeated "Debt
            // advice" adding nothing.
            Assert.Equal("advice debt money problems", SiteFixture.Sql("SELECT SearchTerms FROM LIEntry;"));
            // Keeps the delete-confirmation page, logs out, then puts that HTML back so its
            // confirm button is posted without a login.
            var page = b.Post("btnDeleteData").Html;
            b.Get("LIS.aspx").Post("logOutButton").Html = page;
            // The site sends that post to the login page, and the row count below stays 1.
            Assert.Equal("/ValidateUser.aspx?return=DatabaseUpdater.aspx", b.Post("btnDeleteDataConfirm").Url);
            Assert.Equal("1", SiteFixture.Sql("SELECT COUNT(*) FROM LIEntry;"));
            b.LogIn("admin", "Secret-1", "DatabaseUpdater.aspx");
            Assert.Contains("All data deleted", b.Post("btnDeleteData").Post("btnDeleteDataConfirm").Text);
            Assert.Equal("0", SiteFixture.Sql("SELECT COUNT(*) FROM LIEntry;"));
        }

        [Fact]
        public void ShowsTheConfigurationValues()
        {
            var text = admin.Get("ShowConfigurationValues.aspx").Text;
            Assert.Contains("Bureau name: Local", text);
            Assert.Contains("Caption What's new Help", text);
            Assert.Contains("Action indexLookup webLookup", text);
            Assert.Contains("Stop list a an and for in of on the to", text);
            admin.Get("EditUser.aspx?oper=add&type=w&UserId=jo&Password=Pass-word1");
            // Once a web user exists, an anonymous request for the page is sent to the login page,
            // and jo can see it after logging in.
            Assert.Equal("/ValidateUser.aspx?return=ShowConfigurationValues.aspx", new Browser().Get("ShowConfigurationValues.aspx").Url);
            Assert.Contains("Bureau name: Local", new Browser().LogIn("jo", "Pass-word1", "ShowConfigurationValues.aspx").Text);
        }

        [Fact]
        public void TestsTheFileReferencesAndSendsATestErrorEmail()
        {
            // Listens on loopback before the page is visited, so the site's mail connection finds
            // it.
            var listener = new TcpListener(IPAddress.Loopback, 2525);
            listener.Start();
            // Receives on another thread while this one drives the site.
            var mail = Task.Run(() => ReceiveOneMail(listener));
            var text = admin.Get("TestFileReferences.aspx").Text;
            Assert.Contains("LocalInformation.config File appears to be valid", text);
            Assert.Contains("LogDirectory Folder appears to be valid", text);
            Assert.Contains("Database open Opened OK", text);
            // An empty event target plus the button's name and value, as a real submit button
            // sends them.
            admin.Post("", "btnTestErrorEmail", "Send a test e-mail");
            // Gives the mail up to 20 seconds before the test fails.
            Assert.True(mail.Wait(20000));
            listener.Stop();
            Assert.Contains("To: lis-errors@localhost", mail.Result);
            Assert.Contains("Test error email sent by the CHC Local Information System", mail.Result);
        }

        /// <summary>
        /// A minimal SMTP receiver for one connection. It greets, answers DATA with 354 and every
        /// other command with 250, and gathers the lines between DATA and the lone "." line,
        /// headers included. It stops at QUIT or when the stream ends.
        /// </summary>
        private static string ReceiveOneMail(TcpListener listener)
        {
            using (var client = listener.AcceptTcpClient())
            {
                var reader = new StreamReader(client.GetStream());
                var writer = new StreamWriter(client.GetStream()) { AutoFlush = true, NewLine = "\r\n" };
                var mail = new StringBuilder();
                bool data = false;
                writer.WriteLine("220 sink");
                for (string line = reader.ReadLine(); line != null && !line.StartsWith("QUIT"); line = reader.ReadLine())
                {
                    if (data && line == ".") { data = false; writer.WriteLine("250 kept"); }
                    else if (data) mail.AppendLine(line);
                    else if (line == "DATA") { data = true; writer.WriteLine("354 go on"); }
                    else writer.WriteLine("250 ok");
                }
                writer.WriteLine("221 bye");
                return mail.ToString();
            }
        }

        [Fact]
        public void TheHelpPagesAskForTheBrowsersLatestMode()
        {
            // Page names are requested in differing cases, and each must send the one header
            // value.
            foreach (var page in new[] { "Help.aspx", "help2.aspx", "Help3.aspx", "Help4.aspx" })
                Assert.Equal(new[] { "IE=edge" }, new Browser().Get(page).Response.Headers.GetValues("X-UA-Compatible"));
        }

        [Fact]
        public void AnUnknownPageShowsTheErrorPage()
        {
            var b = new Browser().Get("NoSuchPage.aspx");
            Assert.Equal("/InternalError.aspx?id=unknownPage", b.Url);
            Assert.Contains("The page you asked for does not exist.", b.Text);
        }

        [Fact]
        public void MarkupTamperedViewStateAndTooLargeUploadsShowTheirErrorPages()
        {
            // Markup in the search box is rejected before the page runs and leads to the
            // dodgyCharacters error page.
            var b = new Browser().Get("LIS.aspx").Post("searchButton", "search", "<b>tax</b>");
            Assert.Equal("/InternalError.aspx?id=dodgyCharacters", b.Url);
            // Takes the view state from a fresh LIS page so the form posted next matches it.
            var state = Convert.FromBase64String(Regex.Match(b.Get("LIS.aspx").Html, "id=\"__VIEWSTATE\" value=\"([^\"]*)").Groups[1].Value);
            // Flips bits in one byte near the end so the server no longer accepts the state.
            state[state.Length - 3] ^= 0x55;
            Assert.Contains("The page had expired", b.Post("searchButton", "__VIEWSTATE", Convert.ToBase64String(state), "search", "tax").Text);
            // A 5,000,000-byte file forces a multipart post larger than the site allows.
            Assert.Contains("The file sent is larger than allowed", b.Get("LIS.aspx").Post("searchButton", Tuple.Create("f", "big.bin", new byte[5000000])).Text);
        }
    }
}
