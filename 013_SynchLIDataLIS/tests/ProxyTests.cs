/*
 * Drives the LIS web service proxy over SOAP against the running site and checks its answers with
 * SQL run directly on the site's SQLite database. The class fixture is shared, but the constructor
 * runs before every test, so each test starts on a fresh database seeded with one item, two links,
 * one index entry and one group. SetEditable rebuilds the LIEntry table to switch the site between
 * editable and synchronisable. The synchronisation test restores the editable state in its finally
 * block, so the other tests still see an editable site.
 */
using System;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web.Services.Protocols;
using ALNEVO.Tests;
using SynchLIData.LIS;
using Xunit;

namespace SynchLIData.Tests
{
    /// <summary>The 013 proxy against the running site (002_ALNEVO/start-site.sh), on a new site database each time.</summary>
    public class ProxyTests : IClassFixture<SiteFixture>
    {
        const string User = "ADMIN", Password = "Secret-1";
        readonly LISService service = new LISService { Url = "http://127.0.0.1:54141/LisService.asmx" };

        // LIEntry.ItemId with or without AUTOINCREMENT: the site is editable or synchronisable.
        static void SetEditable(bool editable)
        {
            // AUTOINCREMENT is stripped first, so calling with the same value twice never doubles
            // the keyword: with editable true, "INTEGER PRIMARY KEY AUTOINCREMENT" becomes plain
            // and then gets exactly one AUTOINCREMENT back.
            var table = SiteFixture.Sql("SELECT sql FROM sqlite_master WHERE name = 'LIEntry';").Replace(" AUTOINCREMENT", "");
            if (editable) table = table.Replace("INTEGER PRIMARY KEY", "INTEGER PRIMARY KEY AUTOINCREMENT");
            // SQLite cannot change a column in place, so the table is recreated under a new name,
            // refilled and renamed inside one transaction. The regex matches the table name quoted
            // or unquoted, and only at the start of the statement.
            SiteFixture.Sql("BEGIN;" + Regex.Replace(table, "^CREATE TABLE \"?LIEntry\"?", "CREATE TABLE LIEntryNew") + ";INSERT INTO LIEntryNew SELECT * FROM LIEntry;"
                + "DROP TABLE LIEntry; ALTER TABLE LIEntryNew RENAME TO LIEntry; COMMIT;");
        }

        public ProxyTests()
        {
            SiteFixture.NewDatabase();
            // Item 7101 has one web link (sequence 1) and one document link. Its text holds two
            // internal addresses, one inside an anchor and one at the very end, and
            // GetWebReferences must report both.
            SiteFixture.Sql("INSERT INTO LIEntry (ItemId, ItemTitle, ItemRef, ItemText, SearchTerms, WhenAdded, WhenLastChanged, ModifiedBy, Popularity, RequiresPTags) VALUES"
                + " (7101, 'Synch item', 'S1', '<p>See <a href=\"http://solnetix7102\">the other</a></p> or http://solnetix12', 'synch', '2024-01-02 03:04:05', '2024-02-03 04:05:06', 'me', 2, -1);"
                + "INSERT INTO LILink VALUES (7101, 7101, 1, -1, 'http://example.invalid/synch', 'Web'), (7102, 7101, 2, 0, 'S:\\a.doc', 'Doc');"
                + "INSERT INTO LIIndexEntry (ItemId, IndexEntry) VALUES (7101, 'synch'); INSERT INTO LIGroup VALUES ('young', 'Young', 0, 0, 0, 0);");
        }

        [Fact]
        public void ReadsTheSitesItemsAndLinks()
        {
            var entry = service.GetItem2(User, Password, 7101);
            Assert.Equal("Synch item", entry.ItemTitle);
            Assert.Equal(new DateTime(2024, 2, 3, 4, 5, 6), entry.WhenLastChanged);
            Assert.Equal(new[] { "synch" }, entry.IndexEntries);
            // The link order isn't part of the contract here, so the addresses are sorted before
            // the comparison.
            Assert.Equal(new[] { "http://example.invalid/synch", "S:\\a.doc" }, entry.Links.Select(l => l.Address).OrderBy(a => a));
            Assert.True(service.IsEntryInDatabase(User, Password, 7101));
            Assert.False(service.IsEntryInDatabase(User, Password, 7199));
            // Only web links, and the internal links in the item's text, the last one ending the text.
            var references = service.GetWebReferences(User, Password, 7101, 7101).Select(r => r.Url + " " + r.SequenceNumber).OrderBy(r => r);
            // Internal references come back with sequence number -1, and the document link does
            // not appear at all.
            Assert.Equal(new[] { "http://example.invalid/synch 1", "http://solnetix12 -1", "http://solnetix7102 -1" }, references);
            // A wrong password must surface as a SOAP fault rather than as an empty result.
            var e = Assert.Throws<SoapException>(() => service.GetItem2(User, "wrong", 7101));
            Assert.Contains("Invalid user", e.Message);
        }

        [Fact]
        public void SynchronisableSiteTakesAddedChangedAndDeletedItemsAndWebUsers()
        {
            // Without AUTOINCREMENT the site reports itself as synchronisable, which the first
            // assertion checks.
            SetEditable(false);
            try
            {
                Assert.True(service.IsDatabaseSynchronisable());
                Assert.Contains(service.GetBasicItemList(User, Password), i => i.ItemId == 7101 && i.WhenLastChanged == new DateTime(2024, 2, 3, 4, 5, 6));
                // GetItem: an item without a review date (sent as nil), then with one.
                var item = service.GetItem(User, Password, 7101);
                // The tuple compares four fields at once; the review date is still null because
                // the seed row sets none.
                Assert.Equal(("Synch item", "S1", 2, (DateTime?)null), (item.ItemTitle, item.ItemRef, item.ItemPopularity, item.ReviewDate));
                SiteFixture.Sql("UPDATE LIEntry SET ReviewDate = '2025-03-04 00:00:00' WHERE ItemId = 7101;");
                Assert.Equal(new DateTime(2025, 3, 4), service.GetItem(User, Password, 7101).ReviewDate);
                var entry = new LisEntry { ItemId = 7103, ItemTitle = "Added", ItemRef = "", ItemText = "<p>new</p>", SearchTerms = "added", ModifiedBy = "synch",
                    WhenAdded = new DateTime(2024, 5, 6), WhenLastChanged = new DateTime(2024, 5, 6), ItemPopularity = 2, RequiresPTags = true,
                    IndexEntries = new[] { "added" }, Links = new[] { new LisLink { LinkId = 7103, WebLink = true, SequenceNumber = 1, Address = "http://example.invalid/new", AddressDescription = "New" } } };
                service.AddItem(User, Password, entry);
                // The join gives a row only if the entry, its index entry and its link were all
                // stored. The last column prints 1 because the added entry carries no review date.
                Assert.Equal("7103|Added|added|7103|http://example.invalid/new|1",
                    SiteFixture.Sql("SELECT e.ItemId, ItemTitle, IndexEntry, LinkId, Address, ReviewDate IS NULL FROM LIEntry e JOIN LIIndexEntry i ON i.ItemId = e.ItemId JOIN LILink l ON l.ItemId = e.ItemId WHERE e.ItemId = 7103;"));
                entry.ItemTitle = "Changed";
                entry.WhenLastChanged = new DateTime(2024, 7, 8);
                entry.ReviewDate = new DateTime(2025, 9, 10);
                service.UpdateItem(User, Password, entry);
                // datetime() normalises the stored text, so the check does not depend on how the
                // service formats dates.
                Assert.Equal("Changed|2024-07-08 00:00:00|2025-09-10 00:00:00", SiteFixture.Sql("SELECT ItemTitle, datetime(WhenLastChanged), datetime(ReviewDate) FROM LIEntry WHERE ItemId = 7103;"));
                service.DeleteItem(User, Password, 7103);
                // Both counts must be zero, so deleting the item also removes its links.
                Assert.Equal("0", SiteFixture.Sql("SELECT (SELECT count(*) FROM LIEntry WHERE ItemId = 7103) + (SELECT count(*) FROM LILink WHERE ItemId = 7103);"));
                // A new web user is stored with its group at once.
                service.UpdateLisWebUsers(User, Password, new[] { new LisUser { UserId = "JO", Password = "Pass-word1", BelongsTo = new LisGroup { GroupId = "young" } } });
                // SELECT * expects LIWebUser to hold exactly the id, password and group id, stored
                // without any further call.
                Assert.Equal("JO|Pass-word1|young", SiteFixture.Sql("SELECT * FROM LIWebUser;"));
            }
            finally
            {
                SetEditable(true);
                service.IsDatabaseSynchronisable();
            }
        }

        [Fact]
        public void EditableSiteRefusesSynchronisation()
        {
            // The freshly seeded database counts as editable without any SetEditable call.
            Assert.False(service.IsDatabaseSynchronisable());
            var entry = service.GetItem2(User, Password, 7101);
            entry.ItemTitle = "Changed";
            // Each of the four synchronisation calls must fail with the same refusal text.
            foreach (Action call in new Action[] { () => service.GetBasicItemList(User, Password), () => service.AddItem(User, Password, entry),
                () => service.UpdateItem(User, Password, entry), () => service.DeleteItem(User, Password, 7101) })
                Assert.Contains("not allowed to synchronise", Assert.Throws<SoapException>(call).Message);
            // The refused update and delete left the stored title untouched.
            Assert.Equal("Synch item", SiteFixture.Sql("SELECT ItemTitle FROM LIEntry WHERE ItemId = 7101;"));
        }
    }
}
