/*
 * Exercises AccessDatabase against a real database file for each test. Each test calls
 * FreshDatabase once, which either copies the blank LocalInformation.mdb or builds an older schema
 * by piping SQL into sqlite3, and gets back a ConfigurationValues whose connection string names
 * that file. The tests then insert through AccessDatabase and read the data back, search, update,
 * delete, manage users and groups, and upgrade an old schema, asserting on what the database
 * returns. xUnit makes a new instance for every test, so the path field gives each test its own
 * file, and Dispose deletes it afterwards. Test parallelization is switched off for the assembly.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using DataAccess;
using Model;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DataAccess.Tests
{
    public class AccessDatabaseTests : IDisposable
    {
        /// <summary>
        /// A fresh GUID per test instance means File.Copy in FreshDatabase does not meet an
        /// existing file, and sqlite3 starts from an empty one.
        /// </summary>
        private readonly string path = Path.Combine(Path.GetTempPath(), "DataAccessTests-" + Guid.NewGuid().ToString("N") + ".mdb");

        public void Dispose()
        {
            // File.Delete raises no error when the file does not exist, so a test that fails
            // before FreshDatabase runs still disposes without an exception.
            File.Delete(path);
        }

        // Each test works on its own copy of the blank database that the build makes from database/LocalInformation.sql.
        private ConfigurationValues FreshDatabase(string oldShapeSql = null)
        {
            // Null, the default, asks for the blank current database. Any other value is SQL that
            // sqlite3 runs to create the file instead.
            if (oldShapeSql == null)
            {
                // File.Copy without overwrite throws if path already exists, so FreshDatabase must
                // be called at most once per test.
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LocalInformation.mdb"), path);
            }
            else
            {
                // The path is quoted because the temp folder may contain spaces. UseShellExecute
                // must be false for standard input to be redirected.
                using (Process sqlite3 = Process.Start(new ProcessStartInfo("sqlite3", "\"" + path + "\"") { RedirectStandardInput = true, UseShellExecute = false }))
                {
                    sqlite3.StandardInput.Write(oldShapeSql);
                    // Closing standard input ends sqlite3's input so it can exit, and WaitForExit
                    // makes sure the file is written before the connection string is handed back.
                    sqlite3.StandardInput.Close();
                    sqlite3.WaitForExit();
                }
            }
            // AvailableGroups starts empty. A test that needs groups reads them back with
            // GetGroupList and stores them here.
            return new ConfigurationValues
            {
                ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + path + ";Persist Security Info=False;",
                AvailableGroups = new List<LisGroup>()
            };
        }

        /// <summary>
        /// The document link has SequenceNumber 1 and the web link has 2, so the first test can see
        /// that the read-back order still puts the web link first. ItemPopularity is 1.
        /// </summary>
        private static LisEntry NewEntry()
        {
            return new LisEntry
            {
                ItemTitle = "Alpha clinic",
                ItemRef = "",
                ItemText = "<p>Opening hours</p>",
                SearchTerms = "alpha clinic opening hours",
                WhenAdded = new DateTime(2024, 3, 5, 14, 3, 22),
                WhenLastChanged = new DateTime(2024, 3, 6, 9, 0, 0),
                ModifiedBy = "ANN",
                ReviewDate = new DateTime(2025, 1, 31),
                ItemPopularity = 1,
                RequiresPTags = false,
                IndexEntries = new List<string> { "Alpha clinic", "Clinic, alpha" },
                Links = new List<LisLink>
                {
                    new LisLink { SequenceNumber = 1, WebLink = false, Address = @"\\server\docs\alpha.doc", AddressDescription = "Leaflet" },
                    new LisLink { SequenceNumber = 2, WebLink = true, Address = "http://alpha.example/", AddressDescription = "Web site" }
                }
            };
        }

        private static SearchRequest FullText(string terms)
        {
            // The terms are one string, and a leading minus marks a word to exclude.
            return new SearchRequest { SearchType = "F", NewSearchString = terms, OrderByClause = "ORDER BY [Popularity],[ItemTitle]" };
        }

        private static SearchRequest AZ(string prefix)
        {
            // Within one item, the IIf term sorts the index entry that equals the title ('A')
            // before the item's other entries ('Z').
            return new SearchRequest { SearchType = "AZ", NewSearchString = prefix, OrderByClause = "ORDER BY [Popularity], [ItemTitle], LIIndexEntry.ItemId, IIf([IndexEntry]=[ItemTitle],'A','Z')" };
        }

        [Fact]
        public void InsertedItemComesBackWithItsIndexEntriesAndLinks()
        {
            ConfigurationValues config = FreshDatabase();

            int itemId = AccessDatabase.InsertItem(config, NewEntry());
            LisEntry entry = AccessDatabase.GetItem(config, itemId);

            // The blank database holds no items, so the first insert gets autonumber 1.
            Assert.Equal(1, itemId);
            Assert.Equal("Alpha clinic", entry.ItemTitle);
            Assert.Equal(new DateTime(2024, 3, 5, 14, 3, 22), entry.WhenAdded);
            Assert.Equal(new DateTime(2025, 1, 31), entry.ReviewDate);
            Assert.Equal(1, entry.ItemPopularity);
            Assert.False(entry.RequiresPTags);
            Assert.Equal(new[] { "Alpha clinic", "Clinic, alpha" }, entry.IndexEntries);
            // Jet keeps True as -1, so web links sort before document links.
            Assert.Equal(new[] { "http://alpha.example/", @"\\server\docs\alpha.doc" }, entry.Links.Select(l => l.Address));
            // After the reordering the web link sits at index 0, and its WebLink flag reads back
            // true.
            Assert.True(entry.Links[0].WebLink);
        }

        [Fact]
        public void SearchesFindTheItemByTermAndByIndexPrefix()
        {
            ConfigurationValues config = FreshDatabase();
            int itemId = AccessDatabase.InsertItem(config, NewEntry());
            AccessToken anonymous = new AccessToken();

            // Matching ignores case: "CLINIC hours" finds the item through its search terms "alpha
            // clinic opening hours".
            Assert.Equal(itemId, AccessDatabase.GetSearchResults(FullText("CLINIC hours"), anonymous, config).Single().ItemId);
            // A word with a leading minus excludes any item that contains it, so the only item
            // drops out.
            Assert.Empty(AccessDatabase.GetSearchResults(FullText("clinic -hours"), anonymous, config));
            SearchResult az = AccessDatabase.GetAZSearchResults(AZ("clinic"), anonymous, config).Single();
            // ItemPopularity 1 from NewEntry comes back as Enums.Popularity.popular.
            Assert.Equal(Enums.Popularity.popular, az.ItemPopularity);
            // The match is reported through the index entry that starts with the prefix, "Clinic,
            // alpha", and not through "Alpha clinic".
            Assert.Equal("Clinic, alpha", az.MatchingIndexEntry);
            Assert.Empty(AccessDatabase.GetAZSearchResults(AZ("beta"), anonymous, config));
        }

        [Fact]
        public void UpdateItemChangesTitleAndLinks()
        {
            ConfigurationValues config = FreshDatabase();
            int itemId = AccessDatabase.InsertItem(config, NewEntry());
            LisEntry entry = AccessDatabase.GetItem(config, itemId);

            entry.ItemTitle = "Alpha health centre";
            entry.IndexEntries = new List<string> { "Alpha health centre" };
            // Setting ReviewDate to null checks that UpdateItem can clear a stored date.
            entry.ReviewDate = null;
            entry.Links[0].Address = "http://alpha.example/new";
            // Links[0] is the web link after read-back, so this removes the document link, and the
            // next line adds a new one with SequenceNumber 3.
            entry.Links.RemoveAt(1);
            entry.Links.Add(new LisLink { SequenceNumber = 3, WebLink = false, Address = "minutes.doc", AddressDescription = "Minutes" });
            AccessDatabase.UpdateItem(config, entry);
            LisEntry updated = AccessDatabase.GetItem(config, itemId);

            Assert.Equal("Alpha health centre", updated.ItemTitle);
            Assert.Null(updated.ReviewDate);
            Assert.Equal(new[] { "Alpha health centre" }, updated.IndexEntries);
            // The remaining web link again reads back before the new document link.
            Assert.Equal(new[] { "http://alpha.example/new", "minutes.doc" }, updated.Links.Select(l => l.Address));

            // Only the title's case changes: its index entry is kept, with the new case.
            updated.ItemTitle = "Alpha Health Centre";
            updated.IndexEntries = new List<string> { "Alpha Health Centre" };
            AccessDatabase.UpdateItem(config, updated);
            Assert.Equal(new[] { "Alpha Health Centre" }, AccessDatabase.GetItem(config, itemId).IndexEntries);
        }

        [Fact]
        public void DeleteItemRemovesIt()
        {
            ConfigurationValues config = FreshDatabase();
            int itemId = AccessDatabase.InsertItem(config, NewEntry());

            AccessDatabase.DeleteItem(config, itemId);

            // After deletion GetItem returns null rather than throwing, and no links remain for
            // the id.
            Assert.Null(AccessDatabase.GetItem(config, itemId));
            Assert.False(AccessDatabase.IsEntryInDatabase(itemId, config));
            Assert.Empty(AccessDatabase.GetLinksForItem(itemId, config));
        }

        [Fact]
        public void UsersAreAddedCheckedAndGetNewPasswords()
        {
            ConfigurationValues config = FreshDatabase();

            // Success is signalled by an empty string. A refusal comes back as message text, as
            // the duplicate check below shows.
            Assert.Equal(string.Empty, AccessDatabase.AddLisUser("ANN", "Secret1", string.Empty, true, config));
            Assert.Equal(string.Empty, AccessDatabase.AddLisUser("bob", "Pass2", string.Empty, false, config));
            // User ids compare without case, as under Jet; passwords are checked with case.
            Assert.Equal("A user with id ann already exists", AccessDatabase.AddLisUser("ann", "x", string.Empty, true, config));
            Assert.True(AccessDatabase.IsIdPasswordValid("ann", "Secret1", config));
            Assert.True(AccessDatabase.IsIdPasswordValid("bob", "Pass2", config));
            // The id is the same and the password differs only in case, so it is refused.
            Assert.False(AccessDatabase.IsIdPasswordValid("ann", "secret1", config));

            // ChangePassword replaces the stored password, and the old one stops working at once.
            AccessDatabase.ChangePassword("ANN", "Better3", config);

            Assert.False(AccessDatabase.IsIdPasswordValid("ANN", "Secret1", config));
            Assert.True(AccessDatabase.IsIdPasswordValid("ANN", "Better3", config));
        }

        [Fact]
        public void HiddenItemIsLeftOutOfThatGroupsSearches()
        {
            ConfigurationValues config = FreshDatabase();
            int itemId = AccessDatabase.InsertItem(config, NewEntry());
            LisGroup group = new LisGroup("WARD", "Ward staff", true, false, true, false);
            Assert.Equal(string.Empty, AccessDatabase.AddGroup(group, config));

            // The item is hidden from group WARD only.
            AccessDatabase.AddGroupHide(itemId, "WARD", config);

            Assert.Empty(AccessDatabase.GetSearchResults(FullText("clinic"), new AccessToken { Group = group }, config));
            Assert.Empty(AccessDatabase.GetAZSearchResults(AZ("alpha"), new AccessToken { Group = group }, config));
            // A token for a different group, DESK, which was never added to the database, still
            // finds the item, so hiding applies per group.
            Assert.Single(AccessDatabase.GetSearchResults(FullText("clinic"), new AccessToken { Group = new LisGroup("DESK", "Desk", false, false, false, false) }, config));
            // The single group read back reports ShowLogin true.
            Assert.True(AccessDatabase.GetGroupList(config).Single().ShowLogin);
        }

        [Fact]
        public void BlankDatabaseIsLatestAndUpdateable()
        {
            ConfigurationValues config = FreshDatabase();

            // A freshly copied blank database is expected to be both updateable and already at the
            // latest schema.
            Assert.True(AccessDatabase.IsDatabaseUpdateable(config));
            Assert.True(AccessDatabase.IsLatestDatabase(config));
        }

        [Fact]
        public void UpdateToLatestDatabaseAddsWhatAnOldDatabaseLacks()
        {
            // The older schema has LIEntry without a RequiresPTags column and no group table. It
            // holds one row, which gets ItemId 1.
            ConfigurationValues config = FreshDatabase(
                "CREATE TABLE LIEntry (ItemId INTEGER PRIMARY KEY AUTOINCREMENT, ItemTitle VARCHAR(150) NOT NULL, ItemRef VARCHAR(30) NOT NULL DEFAULT '', ItemText TEXT NOT NULL DEFAULT '', SearchTerms VARCHAR(255) NOT NULL DEFAULT '', WhenAdded DATETIME NOT NULL, WhenLastChanged DATETIME NOT NULL, ModifiedBy VARCHAR(50) NOT NULL DEFAULT '', ReviewDate DATETIME, Popularity TINYINT NOT NULL DEFAULT 2);\n" +
                "CREATE TABLE LIIndexEntry (IndexId INTEGER PRIMARY KEY AUTOINCREMENT, ItemId INTEGER NOT NULL, IndexEntry VARCHAR(150) NOT NULL);\n" +
                "CREATE TABLE LILink (LinkId INTEGER PRIMARY KEY AUTOINCREMENT, ItemId INTEGER NOT NULL, SequenceNumber SMALLINT NOT NULL, WebLink BOOLEAN NOT NULL, Address VARCHAR(255) NOT NULL, AddressDescription VARCHAR(150) NOT NULL);\n" +
                "CREATE TABLE LIUser (UserId VARCHAR(50) NOT NULL PRIMARY KEY, Password VARCHAR(50) NOT NULL);\n" +
                "CREATE TABLE LIWebUser (UserId VARCHAR(50) NOT NULL PRIMARY KEY, Password VARCHAR(50) NOT NULL);\n" +
                "INSERT INTO LIEntry (ItemTitle, WhenAdded, WhenLastChanged) VALUES ('Old entry', '2020-01-02 00:00:00', '2020-01-02 00:00:00');\n");
            Assert.False(AccessDatabase.IsLatestDatabase(config));

            // UpdateToLatestDatabase returns an empty string when it succeeds.
            Assert.Equal(string.Empty, AccessDatabase.UpdateToLatestDatabase(config));

            Assert.True(AccessDatabase.IsLatestDatabase(config));
            // The row that existed before the upgrade reads back with RequiresPTags true.
            Assert.True(AccessDatabase.GetItem(config, 1).RequiresPTags);
            Assert.Equal(string.Empty, AccessDatabase.AddGroup(new LisGroup("WARD", "Ward staff", true, true, true, true), config));
            // The group list is reloaded into config so that the new WARD group is present when
            // AddLisUser is given it.
            config.AvailableGroups = AccessDatabase.GetGroupList(config);
            Assert.Equal(string.Empty, AccessDatabase.AddLisUser("ann", "Secret1", "WARD", false, config));
            // GetGroupForUser finds the user with its group, showing that the upgraded user table
            // can hold a group.
            Assert.Equal("WARD", AccessDatabase.GetGroupForUser("ann", config).GroupId);
        }
    }
}
