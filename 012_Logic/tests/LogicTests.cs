/*
 * Tests the logic layer in two ways. Checks that need no web context call SearchLogic,
 * AccessLogic, LogLogic and Helpers directly. Checks that read configuration, touch the database
 * or use HttpContext pass a lambda to Site.Run, which builds and hosts the site in a separate
 * ASP.NET application domain on first use, and the test compares the returned string with an
 * expected one. Every hosted job after the first shares that one site and database, so data added
 * by one test remains for later ones, and test parallelization is switched off.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Web;
using System.Web.Hosting;
using Model;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Logic.Tests
{
    /// <summary>
    /// The site as ASP.NET hosts it: a folder holding web.config, LocalInformation.config, LogDirectory
    /// and a blank Database/LocalInformation.mdb. Each job runs inside a request for LIS.aspx there and
    /// hands back a string.
    /// </summary>
    public class Site : MarshalByRefObject
    {
        /// <summary>
        /// Null until the first Run. The proxy it then holds is reused by every later job, so the
        /// folder and database are built once per test run.
        /// </summary>
        private static Site host;

        /// <summary>
        /// On first use this builds the folder and the host. It then hands the job to Execute in
        /// the hosted domain and returns the job's string.
        /// </summary>
        public static string Run(Func<string> job)
        {
            if (host == null)
            {
                string folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "site");
                // A folder left by an earlier run is removed so the database starts blank.
                if (Directory.Exists(folder))
                {
                    Directory.Delete(folder, true);
                }
                Directory.CreateDirectory(Path.Combine(folder, "bin"));
                Directory.CreateDirectory(Path.Combine(folder, "Database"));
                Directory.CreateDirectory(Path.Combine(folder, "LogDirectory"));
                // Every file of the test output is copied into bin, where the hosted domain loads
                // the test and product assemblies, including Site itself.
                foreach (string file in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory))
                {
                    File.Copy(file, Path.Combine(folder, "bin", Path.GetFileName(file)));
                }
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LocalInformation.mdb"), Path.Combine(folder, "Database", "LocalInformation.mdb"));
                File.WriteAllText(Path.Combine(folder, "web.config"),
                    "<configuration><system.web><hostingEnvironment shadowCopyBinAssemblies=\"false\"/></system.web><appSettings><add key=\"AllowAnonymous\" value=\"yes\"/><add key=\"PasswordValidationString\" value=\"yn8\"/>" +
                    "<add key=\"DocumentLinkReplacements\" value=\"T:\\|file://tserver/\"/></appSettings><connectionStrings>" +
                    "<add name=\"LocalInformationSystem\" connectionString=\"Provider=Microsoft.ACE.OLEDB.12.0;Data Source=|ApplicationFolder|Database/LocalInformation.mdb;Persist Security Info=False;\"/>" +
                    "</connectionStrings></configuration>");
                // The S:\ replacement here is the one the link test relies on, along with soft
                // button A and a two-word stop list.
                File.WriteAllText(Path.Combine(folder, "LocalInformation.config"),
                    "<LocalInformation><BureauName>Testtown</BureauName><documentURLTextToReplace>S:\\</documentURLTextToReplace>" +
                    "<documentURLReplacingText>\\\\server\\share\\</documentURLReplacingText><softButtonA><caption>New</caption>" +
                    "<action>Index Lookup</action><parameter>benefits</parameter><numberOfDaysForNew>7</numberOfDaysForNew></softButtonA>" +
                    "<stopList><stop>the</stop><stop>of</stop></stopList></LocalInformation>");
                // CreateApplicationHost makes a new application domain for the folder and returns
                // a proxy to a Site created there, which is possible because Site derives from
                // MarshalByRefObject.
                host = (Site)ApplicationHost.CreateApplicationHost(typeof(Site), "/", folder);
            }
            return host.Execute(job);
        }

        /// <summary>
        /// Runs in the hosted domain, where HttpContext.Current is valid only while a request is
        /// set up.
        /// </summary>
        public string Execute(Func<string> job)
        {
            // The request is for LIS.aspx with an empty query string. Its output goes to a
            // StringWriter that is never read, while response state such as RedirectLocation stays
            // on the context for the job to see.
            HttpContext.Current = new HttpContext(new SimpleWorkerRequest("LIS.aspx", string.Empty, new StringWriter()));
            try
            {
                return job();
            }
            finally
            {
                // Cleared in finally so a failing job does not leave its context behind for the
                // next one.
                HttpContext.Current = null;
            }
        }
    }

    public class LogicTests
    {
        /// <summary>
        /// Holds only a stop list, which is enough for the parsing and term helpers.
        /// </summary>
        private static ConfigurationValues Config(params string[] stopWords)
        {
            return new ConfigurationValues { StopList = new List<string>(stopWords) };
        }

        /// <summary>
        /// Turns a call into "ok" or its exception message, so a job can report a refusal as part
        /// of its string.
        /// </summary>
        private static string Message(Action call)
        {
            try
            {
                call();
                return "ok";
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>
        /// Item id 0 makes UpdateItem add a new item and return its id. Popularity is passed as the
        /// text "2", with no index entries or links.
        /// </summary>
        private static int AddItem(ConfigurationValues config, string title, string text, string terms, DateTime reviewDate)
        {
            return ItemLogic.UpdateItem(0, title, string.Empty, text, terms, "EDITOR", reviewDate, "2", new List<string>(), new List<LisLink>(), config);
        }

        /// <summary>
        /// Sets SearchType on the request as well as passing it, then joins the result titles in
        /// the order they are returned.
        /// </summary>
        private static string Search(string searchType, SearchRequest request, ConfigurationValues config)
        {
            request.SearchType = searchType;
            return string.Join(",", SearchLogic.GetSearchResults(searchType, request, AccessLogic.GetAccessToken(config), config).Select(r => r.ItemTitle));
        }

        [Fact]
        public void ParseSearchTextDropsStopWordsAndPunctuationKeepsExclusionsAndSetsTheOrder()
        {
            ConfigurationValues config = Config("the", "of");
            // Trace: "The" and "of" are stop words whatever their case, "-of" is dropped with
            // them, and ";" and "," are stripped, leaving "tax -vat".
            SearchRequest request = SearchLogic.ParseSearchText(" The tax; -of -vat, of ", "A", config);
            Assert.Equal("tax -vat", request.NewSearchString);
            // Order "A" sorts by popularity, then title. Order "R" sorts by popularity, then the
            // latest change first.
            Assert.Equal("ORDER BY [Popularity],[ItemTitle]", request.OrderByClause);
            Assert.Equal("ORDER BY [Popularity],[WhenLastChanged] Desc", SearchLogic.ParseSearchText("tax", "R", config).OrderByClause);
            // *ALL searches everything and orders by title alone.
            SearchRequest all = SearchLogic.ParseSearchText("*ALL", "R", config);
            Assert.True(all.SearchingAll);
            Assert.Equal("ORDER BY [ItemTitle]", all.OrderByClause);
            // Nothing but stop words and a bare minus leaves no search, and this is reported in
            // ProblemDescription.
            Assert.NotEmpty(SearchLogic.ParseSearchText("the of -", "A", config).ProblemDescription);
        }

        [Fact]
        public void GetSearchResultsFindsTermsExcludesMinusTermsListsAllOrdersReviewsAndLogs()
        {
            string result = Site.Run(() =>
            {
                ConfigurationValues config = ConfigLogic.GetConfigurationValues(true);
                AddItem(config, "Zebra permits", "See <a href=\"http://solnetix?zebra fines\">fines</a>", "permits zebra", new DateTime(2031, 1, 2));
                AddItem(config, "Zebra fines", "Pay them", "fines zebra", new DateTime(2031, 1, 1));
                // Both items contain "zebra", and "-fines" leaves only the permits item, even
                // though its text contains "fines".
                string found = Search("I", SearchLogic.ParseSearchText("zebra -fines", "A", config), config);
                string text = SearchLogic.GetSearchResults("~I", SearchLogic.ParseSearchText("zebra permits", "A", config), AccessLogic.GetAccessToken(config), config)[0].ItemText;
                // Other tests may have added items to the shared database, so the all-items list
                // is checked with Contains.
                string all = Search("I", SearchLogic.ParseSearchText("*all", "A", config), config);
                // Both review dates fall before 2031-01-03, so both items are listed.
                string reviews = Search("R", SearchLogic.ParseDateSearchText("2031-01-03", "A"), config);
                // The log is one CSV file per month in LogDirectory. The first line is cut at its
                // first comma to drop its leading date and time.
                string log = File.ReadAllLines(Path.Combine(config.LogDirectory, DateTime.Now.ToString("yyyy-MM") + ".csv"))[0];
                return found + "|" + text + "|" + all.Contains("Zebra permits") + all.Contains("Zebra fines") + "|" + reviews + "|" + log.Substring(log.IndexOf(','));
            });
            // The log fields are search type I, the search string, one result, intranet, the
            // anonymous user and no group.
            Assert.Equal("Zebra permits|See <a href=\"LIS.aspx?search=zebra fines\">fines</a>|TrueTrue|Zebra fines,Zebra permits|,I,zebra -fines,1,intranet,Anonymous,None", result);
        }

        [Fact]
        public void UpdateItemStoresAnItemThatGetItemAndGetLinksForItemGiveBack()
        {
            string result = Site.Run(() =>
            {
                ConfigurationValues config = ConfigLogic.GetConfigurationValues(true);
                List<LisLink> links = new List<LisLink>
                {
                    new LisLink(0, true, 1, "www.example.org", "Example"),
                    new LisLink(0, true, 2, "http://solnetix42", "Item 42"),
                    new LisLink(0, true, 3, "http://solnetix?council tax", "Council tax"),
                    new LisLink(0, true, 4, "doclib:form.pdf", "Form"),
                    new LisLink(0, false, 1, @"S:\guides\a&b.doc", "Guide")
                };
                // Id 0 adds the item, and the second UpdateItem call passes the returned id to
                // change the title, review date and popularity.
                int id = ItemLogic.UpdateItem(0, "Blue badges", "BB1", "Text", "badges blue", "EDITOR", DateTime.MinValue, "1", new List<string> { "disabled parking" }, links, config);
                LisEntry item = ItemLogic.GetItem(id, config);
                item.Links.RemoveAt(0);
                ItemLogic.UpdateItem(id, "Blue badge scheme", "BB1", "Text", "badges blue", "EDITOR", new DateTime(2031, 5, 1), "3", item.IndexEntries, item.Links, config);
                item = ItemLogic.GetItem(id, config);
                return item.ItemTitle + "|" + string.Join(",", item.IndexEntries) + "|" + item.ItemPopularity + "|" + item.ReviewDate.Value.ToString("yyyy-MM-dd") + "|" +
                    string.Join(" ", ItemLogic.GetLinksForItem(id, config).Select(link => link.WebFormattedAddress));
            });
            Assert.Equal("Blue badge scheme|disabled parking|3|2031-05-01|lis.aspx?id=42 lis.aspx?search=council tax GetAttachment.aspx?f=form.pdf file://///server/share/guides/a&amp;b.doc", result);
        }

        [Fact]
        public void IsIdPasswordValidGivesMaintenanceWebOrNoAccess()
        {
            string result = Site.Run(() =>
            {
                ConfigurationValues config = ConfigLogic.GetConfigurationValues(true);
                // AddUser's boolean is true for keeper and false for walker, and the result below
                // shows it decides maintenance or web access.
                AccessLogic.AddUser("keeper", "Keep!er1", string.Empty, true, config);
                AccessLogic.AddUser("walker", "Walk!er1", string.Empty, false, config);
                // The check uses the configuration returned with false, which the configuration
                // test shows to be the same instance each time.
                config = ConfigLogic.GetConfigurationValues(false);
                return AccessLogic.IsIdPasswordValid("Keeper", "Keep!er1", config) + " " + AccessLogic.IsIdPasswordValid("walker", "Walk!er1", config) + " " +
                    AccessLogic.IsIdPasswordValid("walker", "walk!er1", config);
            });
            // The user id matches without case ("Keeper"), but the password matches only with
            // case.
            Assert.Equal("maintenanceuser webuser noaccess", result);
        }

        [Fact]
        public void IsPasswordSecureAppliesLengthCaseAndSpecialCharacterRules()
        {
            ConfigurationValues config = new ConfigurationValues { MinimumPasswordLength = 6, IsMixedCasePasswordMandatory = true, IsSpecialCharacterInPasswordMandatory = true };
            // Six characters with upper and lower case and "!" pass. Each of the next three
            // passwords breaks one rule: length, mixed case or special character.
            Assert.True(AccessLogic.IsPasswordSecure("Abc!de", config));
            Assert.False(AccessLogic.IsPasswordSecure("Ab!de", config));
            Assert.False(AccessLogic.IsPasswordSecure("abc!de", config));
            Assert.False(AccessLogic.IsPasswordSecure("Abcdef", config));
            Assert.False(AccessLogic.IsPasswordSecure("**", new ConfigurationValues()));
        }

        [Fact]
        public void GetConfigurationValuesReadsWebConfigLocalInformationConfigAndTheDatabase()
        {
            string result = Site.Run(() =>
            {
                ConfigurationValues config = ConfigLogic.GetConfigurationValues(true);
                // Physical paths are replaced by "~/" so the expected string does not depend on
                // where the site folder lives.
                return config.ConnectionString.Replace(HttpContext.Current.Request.PhysicalApplicationPath, "~/") + "|" + config.IsDatabaseUpdateable + config.WebValidationRequired + "|" +
                    string.Join(",", config.StopList) + "|" + config.LogDirectory.Replace(HttpContext.Current.Request.PhysicalApplicationPath, "~/") + "|" +
                    string.Join(",", config.DocumentLinkReplacements.Select(pair => pair.Key + ">" + pair.Value)) + "|" +
                    config.MinimumPasswordLength + config.IsMixedCasePasswordMandatory + config.IsSpecialCharacterInPasswordMandatory + "|" +
                    config.BureauName + " " + config.SoftButtonA.Action + " " + config.SoftButtonA.NumberOfDaysForNew + "|" + ReferenceEquals(config, ConfigLogic.GetConfigurationValues(false));
            });
            // The S:\ replacement from LocalInformation.config comes before the T:\ one from
            // web.config, and the action "Index Lookup" reads as indexLookup. Asking again with
            // false returns the same object.
            Assert.Equal(@"Provider=Microsoft.ACE.OLEDB.12.0;Data Source=~/Database/LocalInformation.mdb;Persist Security Info=False;|TrueFalse|the,of|~/LogDirectory|S:\>\\server\share\,T:\>file://tserver/|8TrueFalse|Testtown indexLookup 7|True", result);
        }

        [Fact]
        public void TestDatabaseFileTakesThePathAfterDataSourceWrittenWithSpaces()
        {
            string folder = Path.Combine(Path.GetTempPath(), "LogicTests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            string file = Path.Combine(folder, "lis.mdb");
            File.WriteAllText(file, "");
            string result;
            // The connection string has spaces around "=" after Data Source, and the returned
            // value is the bare path.
            Assert.Equal(file, ConfigLogic.TestDatabaseFile("Provider=Microsoft.ACE.OLEDB.12.0; Data Source = " + file, out result));
            // An empty file is reported as valid.
            Assert.Equal("File appears to be valid", result);
            Directory.Delete(folder, true);
        }

        [Fact]
        public void ServiceLogicChecksTheUserAndRefusesToSynchroniseAnEditableDatabase()
        {
            string result = Site.Run(() =>
            {
                ConfigurationValues config = ConfigLogic.GetConfigurationValues(true);
                AccessLogic.AddUser("host", "Ho!st123", string.Empty, true, config);
                AccessLogic.AddUser("demo", "De!mo123", string.Empty, true, config);
                // host and demo are both added with the maintenance flag. Each ServiceLogic call
                // is wrapped in Message so that refusals become text.
                return Message(() => ServiceLogic.GetBasicItemList("host", "Ho!st123")) + "|" + Message(() => ServiceLogic.GetBasicItemList2("host", "Ho!st123")) + "|" +
                    Message(() => ServiceLogic.GetBasicItemList2("host", "ho!st123")) + "|" + Message(() => ServiceLogic.GetBasicItemList2("demo", "De!mo123"));
            });
            // GetBasicItemList refuses because the site's database is updateable, and
            // GetBasicItemList2 accepts host. A wrong-case password and the demo user both give
            // Invalid user.
            Assert.Equal("You are not allowed to synchronise with a database that can be updated via the web site|ok|Invalid user|Invalid user", result);
        }

        [Fact]
        public void AttachmentsOnAnAccessDatabaseGoToTheNotSupportedPage()
        {
            string result = Site.Run(() =>
            {
                ConfigurationValues config = ConfigLogic.GetConfigurationValues(true);
                // MaximumAttachmentSize is set to 0 on the Access database the site uses, before
                // attachments are requested.
                config.MaximumAttachmentSize = 0;
                return AttachmentLogic.GetAttachmentMetaData(config).Count + " " + HttpContext.Current.Response.RedirectLocation;
            });
            // An empty list comes back, and the response is redirected to the internal error page
            // with id attachmentsnotsupported.
            Assert.EndsWith("InternalError.aspx?id=attachmentsnotsupported", result);
            Assert.StartsWith("0 ", result);
        }

        [Fact]
        public void LogActionAppendsOneCsvLineToTheMonthsFile()
        {
            string folder = Path.Combine(Path.GetTempPath(), "LogicTests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            // This token has a user id and a group, and its line is written to a temp folder
            // instead of the site's LogDirectory.
            AccessToken token = new AccessToken { UserId = "FRED", Group = new LisGroup("G1", "Group one", true, true, true, true) };
            LogLogic.LogAction("I", "tax, \"vat\"", 3, token, new ConfigurationValues { LogDirectory = folder });
            string line = File.ReadAllLines(Path.Combine(folder, DateTime.Now.ToString("yyyy-MM") + ".csv")).Single();
            // The line starts with the current date in the form d MMMM yyyy followed by a space.
            Assert.StartsWith(DateTime.Now.ToString("d MMMM yyyy "), line);
            // The search string contains a comma and quotes, so it is quoted with its inner quotes
            // doubled. It is followed by the count 3, intranet, FRED and the group id G1.
            Assert.EndsWith(",I,\"tax, \"\"vat\"\"\",3,intranet,FRED,G1", line);
        }

        [Fact]
        public void ParseTermsFromStringKeepsTheLongestWordsWithoutStopWordsSorted()
        {
            // Trace: words are lower-cased and split at the hyphen, "the" is a stop word, "help"
            // and "he" give way to "helping", "a" is dropped, and the rest come out sorted.
            Assert.Equal(new[] { "credits", "helping", "tax" }, Helpers.ParseTermsFromString("Help helping the he Tax-Credits a", ' ', Config("the")));
        }
    }
}
