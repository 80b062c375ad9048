/*
 * Tests the document library and the synchronisable and updateable switches, which only the SQL
 * back end has. They run against a second site process on its own port, started with the --sql
 * option. SqlSiteFixture reuses SiteFixture's start and stop logic. Its database comes from the
 * SQL schema script turned into sqlite3 input by a sed script and written under /tmp. Each test's
 * constructor rebuilds that database and logs admin in. Upload posts a small fixed byte array
 * through the attachments page.
 */
using System;
using System.IO;
using Xunit;

namespace ALNEVO.Tests
{
    /// <summary>The site with appSettings UseSql (start-site.sh --sql, at 127.0.0.1:54142) on the SQL Server stand-in.</summary>
    public sealed class SqlSiteFixture : SiteFixture
    {
        /// <summary>
        /// Shared by the fixture, the database reset and every Browser here; a Browser left on the
        /// default port would reach the other site.
        /// </summary>
        public const int Port = 54142;

        /// <summary>
        /// The trailing space keeps the option apart from the script's next word.
        /// </summary>
        public SqlSiteFixture() : base(Port, "--sql ") { }

        /// <summary>A new database from the SQL Server schema, with the maintenance user ADMIN.</summary>
        public static void NewDatabase() => NewDatabase("/tmp/alnevo-sql-site/site/Database/LocalInformation.mdf",
            Run("sed", "-Ef ../../stubs/SqlClient/ToSqlite.sed ../../database/LocalInformationSql.sql", null), Port);
    }

    /// <summary>The document library and the synchronisable/updateable switch, which only the SQL Server back end has.</summary>
    public class SqlSiteTests : IClassFixture<SqlSiteFixture>
    {
        /// <summary>
        /// On this site's port, logged in by the constructor.
        /// </summary>
        private readonly Browser admin = new Browser(SqlSiteFixture.Port);
        /// <summary>
        /// Ten bytes, later checked as a stored size of 10 bytes and as the exact downloaded
        /// content.
        /// </summary>
        private readonly byte[] leaflet = { 37, 80, 68, 70, 0, 255, 10, 13, 1, 2 };

        public SqlSiteTests()
        {
            SqlSiteFixture.NewDatabase();
            admin.LogIn("admin", "Secret-1");
        }

        /// <summary>
        /// A false anonymous flag sends null, which removes the checkbox field and leaves the box
        /// unticked.
        /// </summary>
        private Browser Upload(string name, bool anonymous) => admin.Get("MaintainAttachments.aspx")
            .Post("btnUpload", Tuple.Create("uplAttachment", name, leaflet), "chkAvailable2Anonymous", anonymous ? "on" : null);

        [Fact]
        public void UploadedDocumentIsListedAndServedWithTheSameBytes()
        {
            Assert.Contains("Document leaflet.pdf stored successfully", Upload("leaflet.pdf", true).Text);
            Assert.Contains("<row id=\"leaflet.pdf\"><cell>leaflet.pdf</cell><cell>yes</cell><cell>10 bytes</cell>",
                admin.Get("GetAttachmentList.aspx?page=1&rows=20").Html);
            var b = new Browser(SqlSiteFixture.Port).Get("GetAttachment.aspx?f=leaflet.pdf");
            Assert.Equal("leaflet.pdf", b.Response.Content.Headers.ContentDisposition.FileName);
            Assert.Equal(leaflet, b.Response.Content.ReadAsByteArrayAsync().Result);
            // A second upload under the same name is refused.
            Assert.Contains("already exists in the library", Upload("leaflet.pdf", true).Text);
        }

        [Fact]
        public void DocumentNotForAnonymousUsersIsRefusedToThemUntilRenamedAndOpened()
        {
            Upload("leaflet.pdf", false);
            var visitor = new Browser(SqlSiteFixture.Port);
            // A document closed to anonymous users gives the unknown-attachment error page and is
            // left out of the list.
            Assert.EndsWith("id=unknownattachment", visitor.Get("GetAttachment.aspx?f=leaflet.pdf").Url);
            Assert.DoesNotContain("<row ", visitor.Get("GetAttachmentList.aspx?page=1&rows=20").Html);
            // One grid edit both renames the document and opens it to anonymous users; afterwards
            // only the new name works.
            Assert.Equal("", admin.Get("EditAttachment.aspx?oper=edit&id=leaflet.pdf&AttachmentName=guide.pdf&Available2Anonymous=on").Html);
            Assert.Equal(leaflet, visitor.Get("GetAttachment.aspx?f=guide.pdf").Response.Content.ReadAsByteArrayAsync().Result);
            Assert.EndsWith("id=unknownattachment", visitor.Get("GetAttachment.aspx?f=leaflet.pdf").Url);
        }

        [Fact]
        public void DeletedDocumentLeavesTheList()
        {
            Upload("leaflet.pdf", true);
            // An anonymous delete is refused with a message, and the document stays until admin
            // deletes it.
            Assert.Equal("You must be logged in as a maintenance user to update the database",
                new Browser(SqlSiteFixture.Port).Get("EditAttachment.aspx?oper=del&id=leaflet.pdf").Html);
            Assert.Equal("", admin.Get("EditAttachment.aspx?oper=del&id=leaflet.pdf").Html);
            Assert.DoesNotContain("<row ", admin.Get("GetAttachmentList.aspx?page=1&rows=20").Html);
            // Deleting again reports the document as missing.
            Assert.Equal("Document leaflet.pdf does not exist in the document library.", admin.Get("EditAttachment.aspx?oper=del&id=leaflet.pdf").Html);
        }

        [Fact]
        public void ItemWithADocLibLinkLinksToTheAttachment()
        {
            Upload("leaflet.pdf", true);
            // A doclib: address becomes a link to GetAttachment.aspx for that file.
            int id = admin.AddItem("Parking permits", "<p>Apply for a permit.</p>", "parking", "1||doclib:leaflet.pdf||Permit leaflet");
            Assert.Contains("<a href=\"GetAttachment.aspx?f=leaflet.pdf\" target=\"_blank\" alt=\"\">Permit leaflet</a>",
                new Browser(SqlSiteFixture.Port).Get("LIS.aspx?id=" + id).Html);
            // Saving an item that links to a document not in the library is refused with a
            // message.
            Assert.Contains("Document missing.pdf does not exist in the document library", admin.Get("EditItem.aspx").Post("btnUpdate",
                "txtTitle", "Bins", "CKEditor", "<p>Bin days.</p>", "jqGridWebLinksContent", "1||doclib:missing.pdf||Bin leaflet").Text);
        }

        [Fact]
        public void DatabaseUpdaterMakesTheDatabaseSynchronisableAndUpdateableAgain()
        {
            // Each switch is posted and then confirmed on the page that follows.
            var b = admin.Get("DatabaseUpdater.aspx").Post("btnMakeSynchronisable").Post("btnMakeSynchronisableConfirm");
            Assert.Contains("The database is synchronisable", b.Text);
            Assert.Contains("The database is updateable", b.Post("btnMakeUpdateable").Post("btnMakeUpdateableConfirm").Text);
        }
    }
}
