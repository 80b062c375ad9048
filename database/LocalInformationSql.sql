-- Blank SQL Server database for the site's SQL back end (web.config appSettings UseSql, see
-- DataAccess.SqlDatabase). LIEntry.ItemId is an identity key: the database is updateable on the
-- site; the site's DatabaseUpdater page turns it into a plain key to make it synchronisable.
-- With no SQL Server here, the stand-in stubs/SqlClient reads a SQLite file made from this schema:
--   sed -Ef stubs/SqlClient/ToSqlite.sed database/LocalInformationSql.sql | sqlite3 FILE.mdf
CREATE TABLE LIEntry (ItemId int IDENTITY(1,1) NOT NULL PRIMARY KEY, ItemTitle nvarchar(150) NOT NULL, ItemRef nvarchar(30) NOT NULL DEFAULT '', ItemText nvarchar(max) NOT NULL DEFAULT '', SearchTerms nvarchar(800) NOT NULL DEFAULT '', SearchTextOnly nvarchar(max) NOT NULL DEFAULT '', RequiresPTags bit NOT NULL DEFAULT 1, WhenAdded datetime NOT NULL, WhenLastChanged datetime NOT NULL, ModifiedBy nvarchar(50) NOT NULL DEFAULT '', ReviewDate datetime NULL, Popularity tinyint NOT NULL DEFAULT 2);
CREATE TABLE LIIndexEntry (IndexId int IDENTITY(1,1) NOT NULL PRIMARY KEY, ItemId int NOT NULL, IndexEntry nvarchar(150) NOT NULL);
CREATE TABLE LILink (LinkId int IDENTITY(1,1) NOT NULL PRIMARY KEY, ItemId int NOT NULL, SequenceNumber smallint NOT NULL, WebLink bit NOT NULL, Address nvarchar(255) NOT NULL, AddressDescription nvarchar(150) NOT NULL);
CREATE TABLE LIUser (UserId nvarchar(50) NOT NULL PRIMARY KEY, Password nvarchar(50) NOT NULL);
CREATE TABLE LIGroup (GroupId nvarchar(10) NOT NULL PRIMARY KEY, GroupDescription nvarchar(50) NOT NULL, ShowMore bit NOT NULL, ShowSoftKeys bit NOT NULL, ShowLogin bit NOT NULL, ShowChangePassword bit NOT NULL);
CREATE TABLE LIWebUser (UserId nvarchar(50) NOT NULL PRIMARY KEY, Password nvarchar(50) NOT NULL, GroupId nvarchar(10) NULL);
CREATE TABLE LIHide (ItemId int NOT NULL, GroupId nvarchar(10) NOT NULL, PRIMARY KEY (ItemId, GroupId));
CREATE TABLE LIAttachment (AttachmentName nvarchar(255) NOT NULL PRIMARY KEY, Available2Anonymous bit NOT NULL, AttachmentSize int NOT NULL, AttachmentImage varbinary(max) NOT NULL);
