/*
 * Runs the same kinds of checks against SqlDatabase. The constructor makes a fresh database file
 * for each test by running a sed script over database/LocalInformationSql.sql and piping the
 * result into sqlite3. The config built there has UseSql set and a connection string naming that
 * file. Each test passes it to SqlDatabase calls for items, searches, users and groups, the
 * document library, and the switch between the synchronisable and updateable states. Expected
 * values differ from the Access tests in link order, the extra SearchTextOnly field and the
 * popularity mapping, and Dispose deletes the file after each test.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using DataAccess;
using Model;
using Xunit;

namespace DataAccess.Tests
{
    public class SqlDatabaseTests : IDisposable
    {
        /// <summary>
        /// There is one file per test instance, since xUnit builds a new instance for every test.
        /// </summary>
        private readonly string path = Path.Combine(Path.GetTempPath(), "SqlDatabaseTests-" + Guid.NewGuid().ToString("N") + ".mdf");
        /// <summary>
        /// Built once in the constructor. UsersAndGroups replaces its AvailableGroups, which
        /// affects only that test's instance.
        /// </summary>
        private readonly ConfigurationValues config;

        // Each test makes its database from database/LocalInformationSql.sql with the README's command.
        public SqlDatabaseTests()
        {
            // The working folder is five levels above the output folder, and the relative paths in
            // the shell command resolve from there. UseShellExecute must be false to redirect
            // standard input.
            using (Process sh = Process.Start(new ProcessStartInfo("sh") { RedirectStandardInput = true, UseShellExecute = false, WorkingDirectory = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../..") }))
            {
                // The file path is wrapped in single quotes for sh, so spaces in the temp folder
                // do not split it.
                sh.StandardInput.Write("sed -Ef stubs/SqlClient/ToSqlite.sed database/LocalInformationSql.sql | sqlite3 '" + path + "'");
                // Closing input lets sh run to the end, and waiting ensures the database file
                // exists before any test opens it.
                sh.StandardInput.Close();
                sh.WaitForExit();
            }
            config = new ConfigurationValues
            {
                UseSql = true,
                ConnectionString = @"Data Source=(LocalDB)\MSSQLLocalDB;AttachDbFilename=" + path + ";Integrated Security=True",
                AvailableGroups = new List<LisGroup>()
            };
        }

        public void Dispose()
        {
            File.Delete(path);
        }

        /// <summary>
        /// Here the web link has SequenceNumber 1 and the document link has 2, the reverse of the
        /// Access fixture. SearchTextOnly holds words of the text, such as "weekdays", that
        /// SearchTerms lacks.
        /// </summary>
        private static LisEntry NewEntry()
        {
            return new LisEntry
            {
                ItemTitle = "Alpha clinic",
                ItemRef = "",
                ItemText = "<p>Opening hours: weekdays</p>",
                SearchTerms = "alpha clinic",
                SearchTextOnly = "alpha clinic opening hours weekdays",
                WhenAdded = new DateTime(2024, 3, 5, 14, 3, 22),
                WhenLastChanged = new DateTime(2024, 3, 6, 9, 0, 0),
                ModifiedBy = "ANN",
                ReviewDate = new DateTime(2025, 1, 31),
                ItemPopularity = 3,
                RequiresPTags = false,
                IndexEntries = new List<string> { "Alpha clinic", "Clinic, alpha" },
                Links = new List<LisLink>
                {
                    new LisLink { SequenceNumber = 1, WebLink = true, Address = "http://alpha.example/", AddressDescription = "Web site" },
                    new LisLink { SequenceNumber = 2, WebLink = false, Address = @"\\server\docs\alpha.doc", AddressDescription = "Leaflet" }
                }
            };
        }

        /// <summary>
        /// OrderByClause is the plain popularity-then-title order, and the AZ check replaces it
        /// with its own.
        /// </summary>
        private static SearchRequest Search(string searchType, string terms)
        {
            return new SearchRequest { SearchType = searchType, NewSearchString = terms, OrderByClause = "ORDER BY [Popularity],[ItemTitle]" };
        }

        [Fact]
        public void InsertedItemComesBackWithItsIndexEntriesAndLinks()
        {
            int itemId = SqlDatabase.InsertItem(config, NewEntry());
            LisEntry entry = SqlDatabase.GetItem(config, itemId);

            Assert.Equal(1, itemId);
            // SearchTextOnly is stored and read back unchanged.
            Assert.Equal("alpha clinic opening hours weekdays", entry.SearchTextOnly);
            Assert.Equal(new DateTime(2024, 3, 5, 14, 3, 22), entry.WhenAdded);
            Assert.Equal(new DateTime(2025, 1, 31), entry.ReviewDate);
            Assert.Equal(3, entry.ItemPopularity);
            Assert.False(entry.RequiresPTags);
            Assert.Equal(new[] { "Alpha clinic", "Clinic, alpha" }, entry.IndexEntries);
            // A bit is 1 for true, so document links sort before web links.
            Assert.Equal(new[] { @"\\server\docs\alpha.doc", "http://alpha.example/" }, entry.Links.Select(l => l.Address));
            // So index 1 is the web link, and its flag reads back true.
            Assert.True(entry.Links[1].WebLink);
            // A second insert into the same file gets the next identity, 2.
            Assert.Equal(2, SqlDatabase.InsertItem(config, NewEntry()));
        }

        [Fact]
        public void SearchesFindTheItemByTermsFullTextAndIndexPrefix()
        {
            int itemId = SqlDatabase.InsertItem(config, NewEntry());
            AccessToken anonymous = new AccessToken();

            // "weekdays" appears only in SearchTextOnly, so search type "F" must look there as
            // well as in the terms.
            Assert.Equal(itemId, SqlDatabase.GetSearchResults(Search("F", "CLINIC weekdays"), anonymous, config).Single().ItemId);
            // The minus word excludes the item even though "clinic" matches.
            Assert.Empty(SqlDatabase.GetSearchResults(Search("F", "clinic -weekdays"), anonymous, config));
            // Without "F" only the search terms are searched.
            Assert.Empty(SqlDatabase.GetSearchResults(Search("S", "weekdays"), anonymous, config));
            SearchRequest az = Search("AZ", "clinic");
            // The order uses CASE where the Access version uses IIf, putting the index entry that
            // equals the title first within an item.
            az.OrderByClause = "ORDER BY [Popularity], [ItemTitle], LIIndexEntry.ItemId, CASE WHEN [IndexEntry]=[ItemTitle] THEN 'A' ELSE 'Z' END";
            SearchResult result = SqlDatabase.GetAZSearchResults(az, anonymous, config).Single();
            // ItemPopularity 3 maps to Enums.Popularity.obscure.
            Assert.Equal(Enums.Popularity.obscure, result.ItemPopularity);
            Assert.Equal("Clinic, alpha", result.MatchingIndexEntry);
        }

        [Fact]
        public void UpdateItemChangesTitleAndLinks()
        {
            int itemId = SqlDatabase.InsertItem(config, NewEntry());
            LisEntry entry = SqlDatabase.GetItem(config, itemId);

            entry.ItemTitle = "Alpha health centre";
            entry.IndexEntries = new List<string> { "Alpha health centre" };
            entry.ReviewDate = null;
            // After read-back, Links[0] is the document link. It is renamed here, the web link at
            // index 1 is removed, and a new web link with SequenceNumber 3 is added.
            entry.Links[0].Address = "minutes.doc";
            entry.Links.RemoveAt(1);
            entry.Links.Add(new LisLink { SequenceNumber = 3, WebLink = true, Address = "http://alpha.example/new", AddressDescription = "New site" });
            SqlDatabase.UpdateItem(config, entry);
            LisEntry updated = SqlDatabase.GetItem(config, itemId);

            Assert.Equal("Alpha health centre", updated.ItemTitle);
            Assert.Null(updated.ReviewDate);
            Assert.Equal(new[] { "Alpha health centre" }, updated.IndexEntries);
            // The document link still reads back ahead of the web link.
            Assert.Equal(new[] { "minutes.doc", "http://alpha.example/new" }, updated.Links.Select(l => l.Address));

            // Only the title's case changes: its index entry is kept, with the new case.
            updated.ItemTitle = "Alpha Health Centre";
            updated.IndexEntries = new List<string> { "Alpha Health Centre" };
            SqlDatabase.UpdateItem(config, updated);
            Assert.Equal(new[] { "Alpha Health Centre" }, SqlDatabase.GetItem(config, itemId).IndexEntries);
        }

        [Fact]
        public void DeleteItemRemovesIt()
        {
            int itemId = SqlDatabase.InsertItem(config, NewEntry());

            SqlDatabase.DeleteItem(config, itemId);

            Assert.Null(SqlDatabase.GetItem(config, itemId));
            Assert.Empty(SqlDatabase.GetLinksForItem(itemId, config));
        }

        [Fact]
        public void UsersAndGroups()
        {
            int itemId = SqlDatabase.InsertItem(config, NewEntry());
            LisGroup ward = new LisGroup("WARD", "Ward staff", true, false, true, false);
            Assert.Equal(string.Empty, SqlDatabase.AddGroup(ward, config));
            // Reloading the group list puts WARD into config before BOB is added to it.
            config.AvailableGroups = SqlDatabase.GetGroupList(config);
            Assert.Equal(string.Empty, SqlDatabase.AddLisUser("ANN", "Secret1", string.Empty, true, config));
            Assert.Equal(string.Empty, SqlDatabase.AddLisUser("BOB", "Pass2", "WARD", false, config));
            // The hide is set up here and checked at the end with a WARD token.
            SqlDatabase.AddGroupHide(itemId, "WARD", config);

            Assert.True(config.AvailableGroups.Single().ShowLogin);
            // User ids compare without case, as under SQL Server; passwords are checked with case.
            Assert.Equal("A user with id ann already exists", SqlDatabase.AddLisUser("ann", "x", string.Empty, true, config));
            Assert.True(SqlDatabase.IsIdPasswordValid("bob", "Pass2", config));
            Assert.False(SqlDatabase.IsIdPasswordValid("ann", "secret1", config));
            // ChangePassword with the lower-case id updates ANN's password.
            SqlDatabase.ChangePassword("ann", "Better3", config);
            Assert.True(SqlDatabase.IsIdPasswordValid("ANN", "Better3", config));
            // bob was added as BOB in WARD, and the lookup ignores case.
            Assert.Equal("WARD", SqlDatabase.GetGroupForUser("bob", config).GroupId);
            // A web user sent by the host is stored with its group at once.
            SqlDatabase.UpdateLisUsers(new List<LisUser> { new LisUser { UserId = "BOB", Password = "Pass2", BelongsTo = ward }, new LisUser { UserId = "CAL", Password = "Pass3", BelongsTo = ward } }, config, false);
            Assert.Equal("WARD", SqlDatabase.GetGroupForUser("cal", config).GroupId);
            // The item hidden from WARD is missing from a full-text search made with a WARD token.
            Assert.Empty(SqlDatabase.GetSearchResults(Search("F", "clinic"), new AccessToken { Group = ward }, config));
            // DeleteGroup refuses while BOB and CAL belong to the group and returns this message
            // instead of an empty string.
            Assert.Equal("You cannot delete a group if it has users attached to it.", SqlDatabase.DeleteGroup("WARD", config));
        }

        [Fact]
        public void DocumentLibraryStoresRenamesGuardsAndDeletesADocument()
        {
            byte[] bytes = { 0x25, 0x50, 0x44, 0x46, 0x00, 0xFF, 0x0A };
            // AttachmentSize is given as the array length, and AddAttachment returns true when it
            // stores the document.
            Assert.True(SqlDatabase.AddAttachment(new Attachment { AttachmentName = "rota.pdf", Available2Anonymous = true, AttachmentSize = bytes.Length, AttachmentImage = bytes }, false, config));

            // Read with the second argument true, the stored bytes come back unchanged.
            Assert.Equal(bytes, SqlDatabase.GetAttachment("rota.pdf", true, config).AttachmentImage);
            Assert.Equal(new[] { "rota.pdf" }, SqlDatabase.GetAttachmentMetaData(config).Select(a => a.AttachmentName));
            // The rename is done with the flag false. Afterwards the old name finds nothing, and
            // the new name is returned only when GetAttachment's flag is false.
            Assert.Equal(string.Empty, SqlDatabase.ChangeAttachment("rota.pdf", "staff rota.pdf", false, config));
            Assert.Null(SqlDatabase.GetAttachment("rota.pdf", false, config));
            Assert.Null(SqlDatabase.GetAttachment("staff rota.pdf", true, config));
            Assert.Equal(bytes, SqlDatabase.GetAttachment("staff rota.pdf", false, config).AttachmentImage);
            // DeleteAttachment returns an empty string on success, after which the metadata list
            // is empty.
            Assert.Equal(string.Empty, SqlDatabase.DeleteAttachment("staff rota.pdf", config));
            Assert.Empty(SqlDatabase.GetAttachmentMetaData(config));
        }

        [Fact]
        public void MakeSynchronisableThenMakeUpdateable()
        {
            int itemId = SqlDatabase.InsertItem(config, NewEntry());
            Assert.True(SqlDatabase.IsDatabaseUpdateable(config));

            // After MakeSynchronisable the database reports that it cannot be updated, yet its
            // items stay readable.
            Assert.Equal(string.Empty, SqlDatabase.MakeSynchronisable(config));
            Assert.False(SqlDatabase.IsDatabaseUpdateable(config));
            Assert.Equal("Alpha clinic", SqlDatabase.GetItem(config, itemId).ItemTitle);

            // MakeUpdateable reverses the change and leaves the schema at the latest version.
            Assert.Equal(string.Empty, SqlDatabase.MakeUpdateable(config));
            Assert.True(SqlDatabase.IsDatabaseUpdateable(config));
            Assert.True(SqlDatabase.IsLatestDatabase(config));
            // The identity carries on from the earlier insert, so the new item gets itemId + 1.
            Assert.Equal(itemId + 1, SqlDatabase.InsertItem(config, NewEntry()));
        }
    }
}
