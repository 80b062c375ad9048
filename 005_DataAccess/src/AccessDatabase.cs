/*
 * Static data-access layer over an Access database reached through OLE DB. Every public method
 * opens its own OleDbConnection from config.ConnectionString, runs SQL with positional ?
 * placeholders, maps rows into model objects and disposes everything before returning. It covers
 * searching entries, reading and writing whole entries with their links and index entries, the two
 * user tables, the group and hide tables, and checking or upgrading the schema. Searches share
 * GetWhereClause for filtering and PopulateSearchResult for row mapping. Entry updates reconcile
 * stored links and index entries through MergeLinks and MergeIndexes.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Data.OleDb;
using Model;
using System.Web.UI;
using System.Data;
using Microsoft.Win32;

namespace DataAccess
{
    /// <summary>
    /// The class has no fields, so each call depends only on its arguments and on config, whose
    /// ConnectionString must already point at a database that opens. OLE DB binds parameters by
    /// position, so every method adds its parameters in exactly the order its ? marks appear in the
    /// final SQL text. The names given to the parameters are labels only.
    /// </summary>
    public static class AccessDatabase
    {
        /// <summary>
        /// Gets a number of search results
        /// </summary>
        public static List<SearchResult> GetSearchResults(SearchRequest searchRequest, AccessToken accessToken, ConfigurationValues config)
        {
            // Runs the main search. GetWhereClause supplies the filter for the request's search
            // type and the request supplies the ordering. For a user in a group, the items that
            // group hides are dropped. The result is an empty list when nothing matches.
            List<SearchResult> results = new List<SearchResult>();

            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                // The text given to the constructor is replaced before execution; only the final
                // CommandText is run.
                using (OleDbCommand cmd = new OleDbCommand("search", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.CommandText = "SELECT LIEntry.ItemId, ItemTitle, ItemRef, ItemText, RequiresPTags, WhenAdded, WhenLastChanged, ReviewDate, Popularity FROM LIEntry ";
                    if (accessToken.Group != null)
                    {
                        // For a group member the query gains a LEFT JOIN to that group's LIHide
                        // rows, so a hidden item comes back with a non-null GroupId and a visible
                        // one with null. The join is spliced in at "FROM LIEntry", which places it
                        // ahead of the WHERE clause added next.
                        cmd.CommandText = cmd.CommandText.Replace("FROM LIEntry", ", GroupId FROM LIEntry LEFT JOIN (SELECT ItemId, GroupId FROM LIHide WHERE GroupId = ?) AS Hide ON LIEntry.ItemId = Hide.ItemId");
                        // This ? precedes any WHERE placeholders, so the group parameter has to be
                        // added before GetWhereClause adds its own.
                        cmd.Parameters.AddWithValue("@GroupId", accessToken.Group.GroupId);
                    }
                    // GetWhereClause appends its parameters to cmd as a side effect, after any
                    // group parameter already present.
                    cmd.CommandText += GetWhereClause(cmd, searchRequest);
                    // OrderByClause is appended as raw SQL after the WHERE clause, so it must be
                    // text that fits in that position, or empty.
                    cmd.CommandText += searchRequest.OrderByClause;

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        // Checked once per reader. When the column is absent, PopulateSearchResult
                        // defaults RequiresPTags to true instead of reading it.
                        bool isRequiresPTagsMissing = !IsColumnInReader(data, "RequiresPTags");
                        while (data.Read())
                        {
                            // Example: if group G hides item 12, item 12's row carries GroupId 'G'
                            // and is skipped, while every other row has a null GroupId and is
                            // kept. Without a group the GroupId column is not selected, so Group
                            // must be tested first for the short-circuit to avoid GetOrdinal on
                            // it.
                            if (accessToken.Group == null || data.IsDBNull(data.GetOrdinal("GroupId")))
                            {
                                results.Add(PopulateSearchResult(data, isRequiresPTagsMissing));
                            }
                        }
                        return results;
                    }
                }
            }
        }

        /// <summary>
        /// Gets search results for an A-Z list search
        /// </summary>
        public static List<SearchResult> GetAZSearchResults(SearchRequest searchRequest, AccessToken accessToken, ConfigurationValues config)
        {
            // Lists entries that have an index entry starting with the search string. Each item
            // yields one result even when several of its index entries match. The matching index
            // entry is recorded when it differs from the title.
            List<SearchResult> results = new List<SearchResult>();

            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("search", db))
                {
                cmd.CommandType = System.Data.CommandType.Text;

                cmd.CommandText = "SELECT IndexEntry, LIEntry.ItemId, ItemTitle, Popularity, ItemRef, ItemText, RequiresPTags, WhenAdded, WhenLastChanged, ReviewDate ";
                if (accessToken.Group != null)
                {
                    // With a group, the inner join to LIIndexEntry is bracketed because Access SQL
                    // needs nested joins in parentheses when a second join follows. The group's ?
                    // comes before the LIKE placeholder.
                    cmd.CommandText += ", GroupId FROM (LIEntry INNER JOIN LIIndexEntry ON LIEntry.ItemId = LIIndexEntry.ItemId) LEFT JOIN (SELECT ItemId, GroupId FROM LIHide WHERE GroupId = ?) AS Hide ON LIEntry.ItemId = Hide.ItemId ";
                    cmd.Parameters.AddWithValue("@GroupId", accessToken.Group.GroupId);
                }
                else
                {
                    // Without a group no hide join is needed, so the search string is the only
                    // parameter.
                    cmd.CommandText += "FROM LIIndexEntry INNER JOIN LIEntry ON LIIndexEntry.ItemId = LIEntry.ItemId ";
                }
                // Prefix match on the index entry: a search string of 'ab' becomes 'ab%' and
                // matches any entry beginning with those letters.
                cmd.CommandText += "WHERE [IndexEntry] Like ? ";
                cmd.CommandText += searchRequest.OrderByClause;
                // Added after the optional group parameter, matching the order of the two ? marks.
                cmd.Parameters.Add("SearchString", OleDbType.VarChar).Value = searchRequest.NewSearchString + "%";

                using (OleDbDataReader data = cmd.ExecuteReader())
                {
                    // Holds the ItemId of the last result added. Starting at 0, the first row is
                    // always taken unless its ItemId is 0.
                    int previousItemId = 0;
                    bool isRequiresPTagsMissing = !IsColumnInReader(data, "RequiresPTags");
                    while (data.Read())
                    {
                        if (accessToken.Group == null || data.IsDBNull(data.GetOrdinal("GroupId")))
                        {
                            SearchResult result = PopulateSearchResult(data, isRequiresPTagsMissing);

                            // A row is dropped only when it repeats the ItemId of the previous
                            // added result. Duplicates therefore collapse only when OrderByClause
                            // places an item's rows next to each other. Example: item ids in the
                            // order 4, 4, 7 give two results, while 4, 7, 4 give three.
                            if (result.ItemId != previousItemId)
                            {
                                string matchingIndexEntry = data.GetString(data.GetOrdinal("IndexEntry"));
                                // Case-insensitive comparison. Index entry 'Parking' on an item
                                // titled 'parking' leaves MatchingIndexEntry unset, while 'Car
                                // parks' on that item sets it.
                                if (matchingIndexEntry.ToLower() != result.ItemTitle.ToLower())
                                {
                                    result.MatchingIndexEntry = matchingIndexEntry;
                                }

                                results.Add(result);
                                previousItemId = result.ItemId;
                            }
                        }
                    }
                    return results;
                }
                }
            }
        }

        /// <summary>
        /// Returns the links of one item as Link objects, grouped by the WebLink flag and in
        /// SequenceNumber order within each group. An unknown itemId gives an empty list.
        /// </summary>
        public static List<Link> GetLinksForItem(int itemId, ConfigurationValues config)
        {
            List<Link> links = new List<Link>();

            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("links", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;

                    cmd.CommandText = "SELECT WebLink, Address, AddressDescription ";
                    cmd.CommandText += "FROM LILink  ";
                    cmd.CommandText += "WHERE ItemId = ? ORDER BY WebLink, SequenceNumber";

                    cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = itemId;

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        while (data.Read())
                        {
                            Link link = new Link();
                            // GetBoolean and GetString throw on a null column value, so these
                            // three columns must be non-null in every row.
                            link.WebLink = data.GetBoolean(data.GetOrdinal("WebLink"));
                            link.Address = data.GetString(data.GetOrdinal("Address"));
                            link.AddressDescription = data.GetString(data.GetOrdinal("AddressDescription"));
                            links.Add(link);
                        }
                    }
                }
                return links;
            }
        }

        /// <summary>
        /// Fetches one entry as a list of zero or one SearchResult, with the same hide filtering as
        /// GetSearchResults. A hidden or missing item gives an empty list.
        /// </summary>
        public static List<SearchResult> GetSearchResult(int itemId, AccessToken accessToken, ConfigurationValues config)
        {
            List<SearchResult> results = new List<SearchResult>();

            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("search", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.CommandText = "SELECT LIEntry.ItemId, ItemTitle, ItemRef, ItemText, RequiresPTags, WhenAdded, WhenLastChanged, ReviewDate, Popularity FROM LIEntry ";
                    // The WHERE is added before the group Replace. The join is then spliced in
                    // ahead of it, and this ? stays last.
                    cmd.CommandText += "WHERE LIEntry.ItemId = ?";
                    if (accessToken.Group != null)
                    {
                        cmd.CommandText = cmd.CommandText.Replace("FROM LIEntry", ", GroupId FROM LIEntry LEFT JOIN (SELECT ItemId, GroupId FROM LIHide WHERE GroupId = ?) AS Hide ON LIEntry.ItemId = Hide.ItemId");
                        cmd.Parameters.AddWithValue("@GroupId", accessToken.Group.GroupId);
                    }
                    // The ItemId parameter goes after the optional group parameter because its ?
                    // now follows the join's ?.
                    cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = itemId;

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        bool isRequiresPTagsMissing = !IsColumnInReader(data, "RequiresPTags");
                        // Only the first row is read; ItemId is expected to identify a single
                        // entry.
                        if (data.Read())
                        {
                            if (accessToken.Group == null || data.IsDBNull(data.GetOrdinal("GroupId")))
                            {
                                results.Add(PopulateSearchResult(data, isRequiresPTagsMissing));
                            }
                        }
                        return results;
                    }
                }
            }
        }

        /// <summary>
        /// Reports whether the search described by request finds any entry changed within the last
        /// numberOfDaysForNew days. No result objects are built.
        /// </summary>
        public static bool HighlightSoftButton(SearchRequest request, ConfigurationValues config, int numberOfDaysForNew)
        {
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("search", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.CommandText = "SELECT ItemId FROM LIEntry ";
                    // The extra condition begins with AND, so GetWhereClause must have produced a
                    // WHERE. Its date parameter is added after GetWhereClause's parameters, which
                    // matches the order of the ? marks.
                    cmd.CommandText = cmd.CommandText + GetWhereClause(cmd, request) + "AND WhenLastChanged >= ? ";
                    // DateTime.Today is midnight. With 7 days the cut-off is midnight seven days
                    // before today, and anything changed since then counts as new.
                    cmd.Parameters.Add("CutOffDate", OleDbType.Date).Value = DateTime.Today.AddDays(-numberOfDaysForNew);

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        // HasRows answers the question without reading any row.
                        return data.HasRows;
                    }
                }
            }
        }

        /// <summary>
        /// Builds a list of the ProgIDs of OLE DB providers registered on this machine, separated
        /// by &lt;br/&gt; markup. It walks every CLSID under HKEY_CLASSES_ROOT and keeps those that
        /// have an 'OLE DB Provider' subkey.
        /// </summary>
        public static string ListDatabaseProviders()
        {
            string providers = string.Empty;

            try
            {
                RegistryKey clsids = Registry.ClassesRoot.OpenSubKey("CLSID");

                foreach (string clsidstr in clsids.GetSubKeyNames())
                {
                    RegistryKey clsid = clsids.OpenSubKey(clsidstr);
                    if (clsid.OpenSubKey("OLE DB Provider") != null)
                    {
                        RegistryKey progid = clsid.OpenSubKey("ProgID");
                        // Providers without a ProgID subkey are skipped. The default (unnamed)
                        // value of the ProgID key is the provider name.
                        if (progid != null)
                        {
                            // Names are separated by <br/>, with none before the first.
                            if (providers == string.Empty)
                            {
                                providers += progid.GetValue(string.Empty).ToString();
                            }
                            else
                            {
                                providers += "<br/>" + progid.GetValue(string.Empty).ToString();
                            }
                        }
                    }
                }
            }
            catch
            {
                // Any exception while reading the registry, including lack of permission, becomes
                // this fixed message instead of propagating.
                return "Prevented from accessing the registry";
            }

            if (providers == string.Empty)
            {
                // Reached when the registry was readable but held no matching provider.
                providers = "No OLE DB providers found";
            }

            return providers;
        }

        /// <summary>
        /// Tries two different database providers to open the data source
        /// </summary>
        /// <param name="databasePath"></param>
        public static void TryDBOpen(string databasePath, ConfigurationValues config)
        {
            // try the alternative ACE provider using whatever options the server currently supports
            try
            {
                // Probes the file with the ACE provider first and the Jet provider second. The
                // first connection string that opens is stored in config. ConnectionStringDialogue
                // collects an HTML account of each attempt. If both fail, ConnectionString is set
                // to the ACE form anyway.
                string connectionString = string.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0};Persist Security Info=False;", databasePath);
                using (OleDbConnection db = new OleDbConnection(connectionString))
                {
                    db.Open();
                    // Set only after Open succeeds, so a failing provider does not replace the
                    // stored connection string in this branch.
                    config.ConnectionString = connectionString;
                    config.ConnectionStringDialogue = "Success with Microsoft.ACE.OLEDB.12.0 provider";
                }
            }
            catch (Exception ex)
            {
                // The dialogue is assigned here and only appended to afterwards, so it describes
                // just this probe.
                config.ConnectionStringDialogue = "Attempt to use Microsoft.ACE.OLEDB.12.0 provider failed.  Error is: " + ex.Message;
                // try the legacy Jet Engine provider
                try
                {
                    // Same connection string shape as the ACE attempt, differing only in the
                    // provider name.
                    string connectionString = string.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Persist Security Info=False;", databasePath);
                    using (OleDbConnection db = new OleDbConnection(connectionString))
                    {
                        db.Open();
                        config.ConnectionString = connectionString;
                        config.ConnectionStringDialogue += "<br/>Success with Microsoft.Jet.OLEDB.4.0 provider";
                    }
                }
                catch (Exception exc)
                {
                    config.ConnectionStringDialogue += "Attempt to use Microsoft.Jet.OLEDB.4.0 provider failed.  Error is: " + exc.Message;
                    // Last resort when neither provider opened the file: config ends up pointing
                    // at the ACE provider.
                    config.ConnectionString = string.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0};Persist Security Info=False;", databasePath);
                    config.ConnectionStringDialogue += "<br/>Defaulting to Microsoft.ACE.OLEDB.12.0 provider";
                }
            }
        }

        /// <summary>
        /// Gets the list of ItemIds from the database and the time last changed
        /// </summary>
        public static List<BasicItemData> GetBasicItemList(ConfigurationValues config)
        {
            // Returns every entry's ItemId and WhenLastChanged in ascending ItemId order.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                List<BasicItemData> fullList = new List<BasicItemData>();

                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("service", db))
                {
                cmd.CommandType = System.Data.CommandType.Text;
                cmd.CommandText = "SELECT ItemId, WhenLastChanged FROM LIEntry ORDER BY ItemId";

                using (OleDbDataReader data = cmd.ExecuteReader())
                {
                    while (data.Read())
                    {
                    BasicItemData bid = new BasicItemData();
                    bid.ItemId = data.GetInt32(data.GetOrdinal("ItemId"));
                    // GetDateTime throws on null, so WhenLastChanged must be set on every row.
                    bid.WhenLastChanged = data.GetDateTime(data.GetOrdinal("WhenLastChanged"));
                    fullList.Add(bid);
                    }
                    return fullList;
                }
                }
            }
        }

        /// <summary>
        /// Get the list of users for a database
        /// </summary>
        /// <param name="config">configuration values</param>
        /// <param name="maintenanceUser">true if the list of maintenance users is to be returned</param>      
        /// <returns>the list of users</returns>
        public static List<LisUser> GetLisUsers(ConfigurationValues config, bool maintenanceUser)
        {
            // Reads the maintenance users from LIUser or the web users from LIWebUser, choosing
            // one of three queries. Only the web-user query with groups defined joins LIGroup to
            // fetch each user's group.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                List<LisUser> users = new List<LisUser>();

                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("service", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    if (maintenanceUser)
                    {
                        cmd.CommandText = "SELECT [UserId], [Password] FROM LIUser ORDER BY [UserId]";
                    }
                    else if (config.GroupsDefined)
                    {
                        // The LEFT JOIN keeps users with no group; their GroupId comes back null.
                        cmd.CommandText = "SELECT [UserId], [Password], LIWebUser.GroupId, [GroupDescription] FROM LIWebUser LEFT JOIN LIGroup ON LIWebUser.GroupId = LIGroup.GroupId ORDER BY [UserId]";
                    }
                    else
                    {
                        cmd.CommandText = "SELECT [UserId], [Password] FROM LIWebUser ORDER BY [UserId]";
                    }

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        while (data.Read())
                        {
                            LisUser user = new LisUser();
                            user.UserId = data.GetString(data.GetOrdinal("UserId"));
                            user.Password = data.GetString(data.GetOrdinal("Password"));
                            // The same conditions that chose the query guard this read, so GroupId
                            // is looked up only when the query selected it.
                            if (!maintenanceUser && config.GroupsDefined && !data.IsDBNull(data.GetOrdinal("GroupId")))
                            {
                                // Only id and description are loaded, and the four display flags
                                // are passed as false. These objects therefore don't carry the
                                // group's real flag settings; GetGroup and GetGroupList load them.
                                user.BelongsTo = new LisGroup(data.GetString(data.GetOrdinal("GroupId")), data.GetString(data.GetOrdinal("GroupDescription")), false, false, false, false);
                            }
                            users.Add(user);
                        }

                        return users;
                    }
                }
            }
        }

        /// <summary>
        /// Edits all database tables to delete the itemId
        /// </summary>
        public static void DeleteItem(ConfigurationValues config, int itemId)
        {
            // Removes one entry and every row that points at it in a single transaction. Rows in
            // LIHide, LILink and LIIndexEntry are deleted before the LIEntry row they reference.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("service", db))
                {
                    cmd.Transaction = db.BeginTransaction();
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.CommandText = "DELETE FROM LIHide WHERE ItemId = ?";
                    // One ItemId parameter serves all four statements, since each has exactly one
                    // ? and Parameters is never cleared.
                    cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = itemId;
                    cmd.ExecuteNonQuery();
                    cmd.CommandText = "DELETE FROM LILink WHERE ItemId = ?";
                    cmd.ExecuteNonQuery();
                    cmd.CommandText = "DELETE FROM LIIndexEntry WHERE ItemId = ?";
                    cmd.ExecuteNonQuery();
                    cmd.CommandText = "DELETE FROM LIEntry WHERE ItemId = ?";
                    cmd.ExecuteNonQuery();
                    // If any statement throws, Commit is not reached and none of the deletions are
                    // committed.
                    cmd.Transaction.Commit();
                }
            }
        }

        /// <summary>
        /// Deletes all data from subsidiary tables
        /// </summary>
        public static void DeleteAllData(ConfigurationValues config)
        {
            // Empties the four content tables in one transaction, in the same dependent-first
            // order as DeleteItem. The user and group tables are not touched.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("service", db))
                {
                    cmd.Transaction = db.BeginTransaction();
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.CommandText = "DELETE FROM LIHide";
                    cmd.ExecuteNonQuery();
                    cmd.CommandText = "DELETE FROM LILink";
                    cmd.ExecuteNonQuery();
                    cmd.CommandText = "DELETE FROM LIIndexEntry";
                    cmd.ExecuteNonQuery();
                    cmd.CommandText = "DELETE FROM LIEntry";
                    cmd.ExecuteNonQuery();
                    cmd.Transaction.Commit();
                }
            }
        }

        /// <summary>
        /// Get a complete entry
        /// </summary>
        public static LisEntry GetItem(ConfigurationValues config, int itemId)
        {
            // Loads a full entry with three queries on one command: the LIEntry row, then its
            // index entries, then its links. The ItemId parameter added for the first query is
            // reused by the other two.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("service", db))
                {
                    // Stays null until a matching LIEntry row is read.
                    LisEntry entry = null;

                    // retrieve the main elements of the entry and populate the data structure
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.CommandText = "SELECT ItemId, ItemTitle, ItemRef, ItemText, SearchTerms, RequiresPTags, WhenAdded, WhenLastChanged, ModifiedBy, ReviewDate, Popularity FROM LIEntry WHERE ItemId = ?";
                    cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = itemId;
                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        bool isRequiresPTagsMissing = !IsColumnInReader(data, "RequiresPTags");
                        if (data.Read())
                        {
                            entry = new LisEntry();
                            entry.ItemId = data.GetInt32(data.GetOrdinal("ItemId"));
                            entry.ItemTitle = data.GetString(data.GetOrdinal("ItemTitle"));
                            entry.ItemRef = data.GetString(data.GetOrdinal("ItemRef"));
                            entry.ItemText = data.GetString(data.GetOrdinal("ItemText"));
                            entry.SearchTerms = data.GetString(data.GetOrdinal("SearchTerms"));
                            // Databases without the RequiresPTags column are treated as though
                            // every entry required it.
                            if (isRequiresPTagsMissing)
                            {
                                entry.RequiresPTags = true;
                            }
                            else
                            {
                                entry.RequiresPTags = data.GetBoolean(data.GetOrdinal("RequiresPTags"));
                            }
                            entry.WhenAdded = data.GetDateTime(data.GetOrdinal("WhenAdded"));
                            entry.WhenLastChanged = data.GetDateTime(data.GetOrdinal("WhenLastChanged"));
                            entry.ModifiedBy = data.GetString(data.GetOrdinal("ModifiedBy"));
                            entry.Links = new List<LisLink>();
                            entry.IndexEntries = new List<string>();
                            // A null ReviewDate maps to null here, because GetDateTime would throw
                            // on it.
                            if (data.IsDBNull(data.GetOrdinal("ReviewDate")))
                            {
                                entry.ReviewDate = null;
                            }
                            else
                            {
                                entry.ReviewDate = data.GetDateTime(data.GetOrdinal("ReviewDate"));
                            }
                            // Popularity is read as a byte. Values 1 and 3 are kept, and anything
                            // else, including 0, becomes 2. Example: a stored 5 reads back as 2.
                            switch (data.GetByte(data.GetOrdinal("Popularity")))
                            {
                                case 1: entry.ItemPopularity = 1; break;
                                case 3: entry.ItemPopularity = 3; break;
                                default: entry.ItemPopularity = 2; break;
                            }
                        }
                    }

                    // now do the retrieval of index entries
                    cmd.CommandType = System.Data.CommandType.Text;
                    // The first query's reader was disposed at the end of its using block, so the
                    // command can run again with its existing ItemId parameter.
                    cmd.CommandText = "SELECT IndexEntry FROM LIIndexEntry WHERE ItemId = ? ORDER BY IndexEntry";
                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        while (data.Read())
                        {
                            // Entries are trimmed here, so stored leading or trailing spaces don't
                            // reach the caller.
                            entry.IndexEntries.Add(data.GetString(data.GetOrdinal("IndexEntry")).Trim());
                        }
                    }

                    // and finally the retrieval of links
                    cmd.CommandType = System.Data.CommandType.Text;
                    // Same ordering as GetLinksForItem, but LinkId and SequenceNumber are also
                    // returned. LinkId is the key MergeLinks pairs links on during an update.
                    cmd.CommandText = "SELECT LinkId, SequenceNumber, WebLink, Address, AddressDescription FROM LILink WHERE ItemId = ? ORDER BY WebLink, SequenceNumber";
                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        while (data.Read())
                        {
                            LisLink lisLink = new LisLink();
                            lisLink.LinkId = data.GetInt32(data.GetOrdinal("LinkId"));
                            // GetInt16 requires SequenceNumber to be a 16-bit integer column.
                            lisLink.SequenceNumber = data.GetInt16(data.GetOrdinal("SequenceNumber"));
                            lisLink.WebLink = data.GetBoolean(data.GetOrdinal("WebLink"));
                            lisLink.Address = data.GetString(data.GetOrdinal("Address"));
                            lisLink.AddressDescription = data.GetString(data.GetOrdinal("AddressDescription"));
                            entry.Links.Add(lisLink);
                        }
                    }

                    return entry;
                }
            }
        }

        /// <summary>
        /// Insert the newly added entry - assumes that the user has been validated and has update rights
        /// </summary>
        public static int InsertItem(ConfigurationValues config, LisEntry entry)
        {
            // Inserts an entry, its index entries and its links in one transaction, then returns
            // the ItemId. An ItemId of 0 leaves the column out of the INSERT and reads the
            // assigned id back afterwards. Any other ItemId is written explicitly.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("service", db))
                {
                // Computed once and used three times: for the column list, for the placeholder
                // count and for reading back the id.
                bool isAutoIncrementTable = entry.ItemId == 0;
                cmd.CommandType = System.Data.CommandType.Text;
                cmd.Transaction = db.BeginTransaction();
                StringBuilder sb = new StringBuilder();
                if (isAutoIncrementTable)
                {
                    sb.Append(
                        "INSERT INTO LIEntry (ItemTitle, ItemRef, ItemText, SearchTerms, RequiresPTags, WhenAdded, WhenLastChanged, ModifiedBy, Popularity");
                }
                else
                {
                    sb.Append(
                        "INSERT INTO LIEntry (ItemId, ItemTitle, ItemRef, ItemText, SearchTerms, RequiresPTags, WhenAdded, WhenLastChanged, ModifiedBy, Popularity");
                }
                // A null ReviewDate and DateTime.MinValue both mean no review date. The column is
                // then omitted and stays null.
                if (entry.ReviewDate == null || (entry.ReviewDate != null && entry.ReviewDate == DateTime.MinValue))
                {
                    sb.Append(") ");
                }
                else
                {
                    sb.Append(", ReviewDate) ");
                }
                if (isAutoIncrementTable)
                {
                    // Nine placeholders for the nine columns. The explicit-id branch has ten with
                    // ItemId first, and its parameter is added right there so it precedes the
                    // others.
                    sb.Append("VALUES(?, ?, ?, ?, ?, ?, ?, ?, ?");
                }
                else
                {
                    sb.Append("VALUES(?, ?, ?, ?, ?, ?, ?, ?, ?, ?");
                    cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = entry.ItemId;
                }
                // These nine parameters follow the column-list order. ReviewDate, when present, is
                // added last to match its trailing ?.
                cmd.Parameters.Add("ItemTitle", OleDbType.VarChar).Value = entry.ItemTitle;
                cmd.Parameters.Add("ItemRef", OleDbType.VarChar).Value = entry.ItemRef;
                cmd.Parameters.Add("ItemText", OleDbType.VarChar).Value = entry.ItemText;
                cmd.Parameters.Add("SearchTerms", OleDbType.VarChar).Value = entry.SearchTerms;
                cmd.Parameters.Add("RequiresPTags", OleDbType.Boolean).Value = entry.RequiresPTags;
                cmd.Parameters.Add("WhenAdded", OleDbType.Date).Value = entry.WhenAdded;
                cmd.Parameters.Add("WhenLastChanged", OleDbType.Date).Value = entry.WhenLastChanged;
                cmd.Parameters.Add("ModifiedBy", OleDbType.VarChar).Value = entry.ModifiedBy;
                cmd.Parameters.Add("ItemPopularity", OleDbType.Integer).Value = entry.ItemPopularity;
                if (entry.ReviewDate == null || (entry.ReviewDate != null && entry.ReviewDate == DateTime.MinValue))
                {
                    sb.AppendLine(");");
                }
                else
                {
                    sb.AppendLine(", ?);");
                    cmd.Parameters.Add("ReviewDate", OleDbType.Date).Value = entry.ReviewDate;
                }
                cmd.CommandText = sb.ToString();
                cmd.ExecuteNonQuery();

                if (isAutoIncrementTable)
                {
                    // Reads back the new id as the largest ItemId, on the same transaction so this
                    // insert is included. Parameters are cleared because this query has no ?
                    // marks.
                    cmd.CommandText = "SELECT max(ItemId) FROM LIEntry";
                    cmd.Parameters.Clear();
                    // The cast requires ExecuteScalar to return a boxed 32-bit integer.
                    entry.ItemId = (int)cmd.ExecuteScalar();
                }

                // do the index inserts in a loop
                foreach (string e in entry.IndexEntries)
                {
                    // Cleared on every pass so only this statement's two parameters remain.
                    cmd.Parameters.Clear();
                    cmd.CommandText = "INSERT INTO LIIndexEntry (ItemId, IndexEntry) VALUES(?, ?);";
                    cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = entry.ItemId;
                    cmd.Parameters.Add("IndexEntry", OleDbType.VarChar).Value = e;
                    cmd.ExecuteNonQuery();
                }

                // and do the link inserts in another loop
                foreach (LisLink lisLink in entry.Links)
                {
                    cmd.Parameters.Clear();
                    // A LinkId of 0 lets the database assign the link's id. A non-zero LinkId is
                    // inserted as given.
                    if (lisLink.LinkId == 0)
                    {
                        cmd.CommandText = "INSERT INTO LILink (ItemId, SequenceNumber, WebLink, Address, AddressDescription) ";
                        cmd.CommandText += "VALUES(?, ?, ?, ?, ?);";
                    }
                    else
                    {
                        cmd.CommandText = "INSERT INTO LILink (LinkId, ItemId, SequenceNumber, WebLink, Address, AddressDescription) ";
                        cmd.CommandText += "VALUES(?, ?, ?, ?, ?, ?);";
                        cmd.Parameters.Add("LinkId", OleDbType.Integer).Value = lisLink.LinkId;
                    }
                    cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = entry.ItemId;
                    // Parameter order is the optional LinkId, then ItemId, SequenceNumber,
                    // WebLink, Address and AddressDescription, matching the column list above.
                    cmd.Parameters.Add("SequenceNumber", OleDbType.Integer).Value = lisLink.SequenceNumber;
                    cmd.Parameters.Add("WebLink", OleDbType.Boolean).Value = lisLink.WebLink;
                    cmd.Parameters.Add("LinkAddress", OleDbType.VarChar).Value = lisLink.Address;
                    cmd.Parameters.Add("AddressDescription", OleDbType.VarChar).Value = lisLink.AddressDescription;
                    cmd.ExecuteNonQuery();
                }

                // Reached only after every insert succeeded. An exception earlier leaves the whole
                // entry uncommitted, including its LIEntry row.
                cmd.Transaction.Commit();

                    return entry.ItemId;
                }
            }
        }

        /// <summary>
        /// Update an entry that has been changed - assumes that the user has been validated and has update rights
        /// </summary>
        public static int UpdateItem(ConfigurationValues config, LisEntry entry)
        {
            // Saves an edited entry in one transaction. The LIEntry row is overwritten, then links
            // and index entries are reconciled against what is stored by computing additions,
            // deletions and changes. WhenAdded is not written. Returns entry.ItemId.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("service", db))
                {
                cmd.CommandType = System.Data.CommandType.Text;
                cmd.Transaction = db.BeginTransaction();

                // update the main entry
                StringBuilder sb = new StringBuilder();
                // Parameter order follows the SET list: eight values, then ReviewDate if it has a
                // ?, then ItemId for the WHERE.
                sb.Append("UPDATE LIEntry SET ItemTitle = ?, ItemRef = ?, ItemText = ?, SearchTerms = ?, RequiresPTags = ?, WhenLastChanged = ?, ModifiedBy = ?, Popularity = ?");
                cmd.Parameters.Add("ItemTitle", OleDbType.VarChar).Value = entry.ItemTitle;
                cmd.Parameters.Add("ItemRef", OleDbType.VarChar).Value = entry.ItemRef;
                cmd.Parameters.Add("ItemText", OleDbType.VarChar).Value = entry.ItemText;
                cmd.Parameters.Add("SearchTerms", OleDbType.VarChar).Value = entry.SearchTerms;
                cmd.Parameters.Add("RequiresPTags", OleDbType.Boolean).Value = entry.RequiresPTags;
                cmd.Parameters.Add("WhenLastChanged", OleDbType.Date).Value = entry.WhenLastChanged;
                cmd.Parameters.Add("ModifiedBy", OleDbType.VarChar).Value = entry.ModifiedBy;
                cmd.Parameters.Add("ItemPopularity", OleDbType.Integer).Value = entry.ItemPopularity;
                // With no review date (null or MinValue), a literal null clears any stored date
                // and no parameter is added.
                if (entry.ReviewDate == null || (entry.ReviewDate != null && entry.ReviewDate == DateTime.MinValue))
                {
                    sb.Append(", ReviewDate = null " );
                }
                else
                {
                    sb.Append(", ReviewDate = ? ");
                    cmd.Parameters.Add("ReviewDate", OleDbType.Date).Value = entry.ReviewDate;
                }
                sb.AppendLine("WHERE ItemId = ?;");
                cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = entry.ItemId;
                cmd.CommandText = sb.ToString();
                cmd.ExecuteNonQuery();

                // remove and read in all the links because the WebLinksFlag they may have been changed
                cmd.CommandText = "SELECT LinkId, SequenceNumber, WebLink, Address, AddressDescription ";
                cmd.CommandText += "FROM LILink  ";
                // MergeLinks pairs links by LinkId, not by position, so this ordering only affects
                // the order of the later deletions.
                cmd.CommandText += "WHERE ItemId = ? ORDER BY LinkId";
                cmd.Parameters.Clear();
                cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = entry.ItemId;

                // MergeLinks consumes this list, removing each stored link it pairs with a new
                // one.
                List<LisLink> oldLinks = new List<LisLink>();
                using (OleDbDataReader data = cmd.ExecuteReader())
                {
                    while (data.Read())
                    {
                        LisLink lisLink = new LisLink();
                        lisLink.LinkId = data.GetInt32(data.GetOrdinal("LinkId"));
                        lisLink.SequenceNumber = data.GetInt16(data.GetOrdinal("SequenceNumber"));
                        lisLink.WebLink = data.GetBoolean(data.GetOrdinal("WebLink"));
                        lisLink.Address = data.GetString(data.GetOrdinal("Address"));
                        lisLink.AddressDescription = data.GetString(data.GetOrdinal("AddressDescription"));
                        oldLinks.Add(lisLink);
                    }
                }

                List<LisLink> linkAdditions = new List<LisLink>();
                List<LisLink> linkDeletions = new List<LisLink>();
                List<LisLink> linkChanges = new List<LisLink>();
                // Fills the three lists; MergeLinks explains how new and stored links are paired.
                MergeLinks(entry.Links, oldLinks, linkAdditions, linkDeletions, linkChanges);
                foreach (LisLink addition in linkAdditions)
                {
                    cmd.Parameters.Clear();
                    // LinkId 0 lets the database assign the id. A non-zero LinkId that matched no
                    // stored link is inserted with that id.
                    if (addition.LinkId == 0)
                    {
                        cmd.CommandText = "INSERT INTO LILink (ItemId, SequenceNumber, WebLink, Address, AddressDescription) ";
                        cmd.CommandText += "VALUES(?, ?, ?, ?, ?);";
                    }
                    else
                    {
                        cmd.CommandText = "INSERT INTO LILink (LinkId, ItemId, SequenceNumber, WebLink, Address, AddressDescription) ";
                        cmd.CommandText += "VALUES(?, ?, ?, ?, ?, ?);";
                        cmd.Parameters.Add("LinkId", OleDbType.Integer).Value = addition.LinkId;
                    }
                    cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = entry.ItemId;
                    cmd.Parameters.Add("SequenceNumber", OleDbType.Integer).Value = addition.SequenceNumber;
                    cmd.Parameters.Add("WebLink", OleDbType.Boolean).Value = addition.WebLink;
                    cmd.Parameters.Add("LinkAddress", OleDbType.VarChar).Value = addition.Address;
                    cmd.Parameters.Add("AddressDescription", OleDbType.VarChar).Value = addition.AddressDescription;
                    cmd.ExecuteNonQuery();
                }
                foreach (LisLink deletion in linkDeletions)
                {
                    cmd.Parameters.Clear();
                    // Deletion is by LinkId alone; these ids come from this item's stored rows.
                    cmd.CommandText = "DELETE FROM LILink WHERE LinkId = ?;";
                    cmd.Parameters.Add("LinkId", OleDbType.Integer).Value = deletion.LinkId;
                    cmd.ExecuteNonQuery();
                }
                foreach (LisLink change in linkChanges)
                {
                    cmd.Parameters.Clear();
                    // The LinkId parameter is added last because its ? sits in the WHERE, after
                    // the four SET values.
                    cmd.CommandText = "UPDATE LILink SET SequenceNumber = ?, WebLink = ?, Address = ?, AddressDescription = ? WHERE LinkId = ?;";
                    cmd.Parameters.Add("SequenceNumber", OleDbType.Integer).Value = change.SequenceNumber;
                    cmd.Parameters.Add("WebLink", OleDbType.Boolean).Value = change.WebLink;
                    cmd.Parameters.Add("LinkAddress", OleDbType.VarChar).Value = change.Address;
                    cmd.Parameters.Add("AddressDescription", OleDbType.VarChar).Value = change.AddressDescription;
                    cmd.Parameters.Add("LinkId", OleDbType.Integer).Value = change.LinkId;
                    cmd.ExecuteNonQuery();
                }

                // update the index entry table
                cmd.Parameters.Clear();
                // Read back untrimmed and later compared exactly, case included, with
                // entry.IndexEntries by MergeIndexes.
                cmd.CommandText = "SELECT IndexEntry FROM LIIndexEntry WHERE ItemId = ? ORDER BY IndexEntry";
                cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = entry.ItemId;
                List<string> indexEntries = new List<string>();
                using (OleDbDataReader data = cmd.ExecuteReader())
                {
                    while (data.Read())
                    {
                        indexEntries.Add(data.GetString(data.GetOrdinal("IndexEntry")));
                    }
                }
                List<string> indexAdditions = new List<string>();
                List<string> indexDeletions = new List<string>();
                // Argument order differs from MergeLinks: stored entries come first and new
                // entries second.
                MergeIndexes(indexEntries, entry.IndexEntries, indexAdditions, indexDeletions);
                // Deletions run before additions. Example: stored 'Parking' and new 'parking'
                // differ in C#, so 'Parking' is deleted and then 'parking' inserted.
                foreach (string indexEntry in indexDeletions)
                {
                    cmd.Parameters.Clear();
                    // Keyed on both item and text, so the same text on another item is left alone.
                    cmd.CommandText = "DELETE FROM LIIndexEntry WHERE ItemId = ? AND IndexEntry = ?;";
                    cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = entry.ItemId;
                    cmd.Parameters.Add("IndexEntry", OleDbType.VarChar).Value = indexEntry;
                    cmd.ExecuteNonQuery();
                }
                foreach (string indexEntry in indexAdditions)
                {
                    cmd.Parameters.Clear();
                    cmd.CommandText = "INSERT INTO LIIndexEntry (ItemId, IndexEntry) VALUES(?, ?);";
                    cmd.Parameters.Add("ItemId", OleDbType.Integer).Value = entry.ItemId;
                    cmd.Parameters.Add("IndexEntry", OleDbType.VarChar).Value = indexEntry;
                    cmd.ExecuteNonQuery();
                }

                // Link and index changes become visible only here, together with the LIEntry
                // update.
                cmd.Transaction.Commit();
                
                return entry.ItemId;
                }
            }
        }

        /// <summary>
        /// Gets search terms for all entries
        /// <returns>List of entries with itemId, item title, search terms and index terms</returns>
        /// </summary>
        public static List<LisEntry> GetSearchData(ConfigurationValues config)
        {
            // Loads every entry's id, title, text and search terms. For each entry a second query
            // on the same open connection collects its index entries in IndexEntry order, so there
            // is one extra query per entry.
            List<LisEntry> searchData = new List<LisEntry>();
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();
                using (OleDbCommand cmd = new OleDbCommand("service", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.CommandText = "SELECT ItemId, ItemTitle, ItemText, SearchTerms FROM LIEntry";
                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        while (data.Read())
                        {
                            LisEntry entry = new LisEntry();
                            entry.ItemId = data.GetInt32(data.GetOrdinal("ItemId"));
                            entry.ItemTitle = data.GetString(data.GetOrdinal("ItemTitle"));
                            entry.ItemText = data.GetString(data.GetOrdinal("ItemText"));
                            entry.SearchTerms = data.GetString(data.GetOrdinal("SearchTerms"));
                            entry.IndexEntries = new List<string>();
                            // A separate command is used because the outer reader is still open on
                            // cmd.
                            using (OleDbCommand innerCmd = new OleDbCommand("service", db))
                            {
                            innerCmd.CommandType = System.Data.CommandType.Text;
                            innerCmd.CommandText = "SELECT IndexEntry FROM LIIndexEntry WHERE ItemId = ? ORDER BY IndexEntry";
                            innerCmd.Parameters.Add("@ItemId", OleDbType.Integer).Value = entry.ItemId;
                            using (OleDbDataReader innerData = innerCmd.ExecuteReader())
                            {
                                while (innerData.Read())
                                {
                                    entry.IndexEntries.Add(innerData.GetString(innerData.GetOrdinal("IndexEntry")));
                                }
                            }
                            }
                            searchData.Add(entry);
                        }
                    }
                    return searchData;
                }
            }
        }

        /// <summary>
        /// Updates the search terms for an item
        /// </summary>
        /// <param name="itemId">item id to update</param>
        /// <param name="searchTerms">new search terms</param>
        public static void UpdateSearchData(int itemId, string searchTerms, ConfigurationValues config)
        {
            // Overwrites only SearchTerms for one item, outside any transaction. An unknown itemId
            // updates nothing and raises no error.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();
                using (OleDbCommand cmd = new OleDbCommand("UPDATE LIEntry SET SearchTerms = ? WHERE ItemId = ?;", db))
                {
                cmd.CommandType = System.Data.CommandType.Text;
                // Added in the order of the two ? marks: terms first, id second.
                cmd.Parameters.Add("@SearchTerms", OleDbType.VarChar).Value = searchTerms;
                cmd.Parameters.Add("@ItemId", OleDbType.Integer).Value = itemId;
                cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Get the ItemId and ItemTextfrom between the given Ids to (optionally) recalculate the search terms
        /// </summary>
        /// <param name="firstId">first id to get</param>
        /// <param name="lastId">last id to get</param>
        public static List<LisEntry> GetItemText(int firstId, int lastId, ConfigurationValues config)
        {
            // Returns id, title and text for entries whose ItemId is at least firstId, and at most
            // lastId when lastId is positive. Example: (100, 0) returns every entry from 100 on,
            // and (100, 150) returns ids 100 to 150 inclusive. There is no ORDER BY.
            List<LisEntry> searchData = new List<LisEntry>();
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("SELECT ItemId, ItemTitle, ItemText FROM LIEntry WHERE ItemId >= ? ", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.Add("@FirstId", OleDbType.Integer).Value = firstId;
                    if (lastId > 0)
                    {
                        cmd.CommandText += "AND ItemId <= ?";
                        cmd.Parameters.Add("@LastId", OleDbType.Integer).Value = lastId;
                    }

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        while (data.Read())
                        {
                            LisEntry entry = new LisEntry();
                            entry.ItemId = data.GetInt32(data.GetOrdinal("ItemId"));
                            entry.ItemTitle = data.GetString(data.GetOrdinal("ItemTitle"));
                            entry.ItemText = data.GetString(data.GetOrdinal("ItemText"));
                            searchData.Add(entry);
                        }
                    }
                }
            }

            return searchData;
        }

        /// <summary>
        /// Checks to see if an entry matching the id is in the database
        /// </summary>
        /// <param name="itemId">Item Id to search for</param>
        /// <returns>true if there is such an entry</returns>
        public static bool IsEntryInDatabase(int itemId, ConfigurationValues config)
        {
            // Answers with HasRows, so no row is read.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();
                using (OleDbCommand cmd = new OleDbCommand("SELECT ItemId FROM LIEntry WHERE ItemId = ?", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.Add("@ItemId", OleDbType.Integer).Value = itemId;
                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {

                        return data.HasRows;
                    }
                }
            }
        }

        /// <summary>
        /// Updates the list of LisUsers stored in memory and, if any are changed, the database
        /// </summary>
        /// <param name="newUsers">The new lisusers list</param>
        /// <param name="config">the configuration values data structure</param>
        /// <param name="maintenanceUsers">true if the list of maintenance users is to be updated</param>
        /// <returns>true if there has been a change in the list</returns>
        public static bool UpdateLisUsers(List<LisUser> newUsers, ConfigurationValues config, bool maintenanceUsers)
        {
            // Makes a stored user table match newUsers. Users are matched by case-insensitive
            // UserId: changed users get UPDATEs, unknown users get INSERTs, and stored users
            // absent from newUsers are deleted, all in one transaction. Returns true when at least
            // one statement was issued.
            string tableName = "LIUser";
            List<LisUser> origUsers;

            if (maintenanceUsers)
            {
                // For maintenance users the baseline is the in-memory config.LisUsers; web users
                // are read fresh from LIWebUser.
                origUsers = config.LisUsers;
            }
            else
            {
                origUsers = GetLisUsers(config, false);
                tableName = "LIWebUser";
            }

            bool isChanged = false;
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("service", db))
                {
                cmd.CommandType = System.Data.CommandType.Text;
                cmd.Transaction = db.BeginTransaction();

                foreach (LisUser user in newUsers)
                {
                    bool matchFound = false;

                    foreach (LisUser origUser in origUsers)
                    {
                        // A user counts as unchanged when the id matches case-insensitively and
                        // the password matches exactly. For web users the group must also agree:
                        // both have no group, both have the same GroupId, or the new GroupId is
                        // '<ignore>'.
                        if (origUser.UserId.ToLower() == user.UserId.ToLower() && origUser.Password == user.Password)
                        {
                            // '<ignore>' as the new GroupId means the stored group is kept, so the
                            // group never makes such a user count as changed.
                            if (maintenanceUsers || ((origUser.BelongsTo == null && user.BelongsTo == null) || ((user.BelongsTo != null && user.BelongsTo.GroupId == "<ignore>") || (user.BelongsTo != null && origUser.BelongsTo != null && user.BelongsTo.GroupId == origUser.BelongsTo.GroupId))))
                            {
                                matchFound = true;
                                break;
                            }
                        }

                        // Reached when the id matches but the unchanged test failed. The password
                        // is always rewritten, and for web users the group is too unless it is
                        // '<ignore>'. Example: same id and password with group A changed to B
                        // produces UPDATE ... SET [Password] = ?, GroupId = ? with 'B'.
                        if (origUser.UserId.ToLower() == user.UserId.ToLower())
                        {
                            matchFound = true;
                            cmd.Parameters.Clear();
                            cmd.CommandText = string.Format("UPDATE {0} SET [Password] = ? WHERE [UserId] = ?;", tableName);
                            cmd.Parameters.Add("Password", OleDbType.VarChar).Value = user.Password;
                            if (!maintenanceUsers)
                            {
                                if (user.BelongsTo == null || user.BelongsTo.GroupId != "<ignore>")
                                {
                                    // The GroupId ? sits between Password and UserId, so its
                                    // parameter is added here, before UserId below.
                                    cmd.CommandText = string.Format("UPDATE {0} SET [Password] = ?, GroupId = ? WHERE [UserId] = ?;", tableName);
                                    if (user.BelongsTo == null)
                                    {
                                        // A new user without a group clears the stored GroupId.
                                        cmd.Parameters.Add("GroupId", OleDbType.VarChar).Value = System.DBNull.Value;
                                    }
                                    else
                                    {
                                        cmd.Parameters.Add("GroupId", OleDbType.VarChar).Value = user.BelongsTo.GroupId;
                                    }
                                }
                            }
                            // Added last for every UPDATE shape, because [UserId] = ? is always
                            // the final placeholder.
                            cmd.Parameters.Add("UserId", OleDbType.VarChar).Value = user.UserId;
                            cmd.ExecuteNonQuery();

                            isChanged = true;
                            break;
                        }
                    }
                    // No stored user has this id, so it is inserted. A GroupId is written only for
                    // a web user whose group is set and not '<ignore>'.
                    if (!matchFound)
                    {
                        cmd.Parameters.Clear();
                        cmd.CommandText = string.Format("INSERT INTO {0} ([UserId], [Password]) VALUES(?, ?);", tableName);
                        cmd.Parameters.Add("UserId", OleDbType.VarChar).Value = user.UserId;
                        cmd.Parameters.Add("Password", OleDbType.VarChar).Value = user.Password;
                        if (!maintenanceUsers && user.BelongsTo != null && user.BelongsTo.GroupId != "<ignore>")
                        {
                            cmd.CommandText = string.Format("INSERT INTO {0} ([UserId], [Password], GroupId) VALUES(?, ?, ?);", tableName);
                            cmd.Parameters.Add("GroupId", OleDbType.VarChar).Value = user.BelongsTo.GroupId;
                        }
                        cmd.ExecuteNonQuery();

                        isChanged = true;
                    }
                }

                // Second pass: any stored user whose id no longer appears in newUsers, compared
                // case-insensitively, is deleted.
                foreach (LisUser origUser in origUsers)
                {
                    bool matchFound = false;

                    foreach (LisUser user in newUsers)
                    {
                        if (user.UserId.ToLower() == origUser.UserId.ToLower())
                        {
                            matchFound = true;
                            break;
                        }
                    }

                    if (!matchFound)
                    {
                        cmd.Parameters.Clear();
                        cmd.Parameters.Add("UserId", OleDbType.VarChar).Value = origUser.UserId;
                        cmd.CommandText = string.Format("DELETE FROM {0} WHERE [UserId] = ?;", tableName);
                        cmd.ExecuteNonQuery();

                        isChanged = true;
                    }
                }

                // All inserts, updates and deletes from both passes take effect together here.
                cmd.Transaction.Commit();

                return isChanged;
                }
            }
        }

        /// <summary>
        /// Checks to see if the LIWebUser table exists - if not create it
        /// </summary>
        public static bool AreWebUsersAvailable(ConfigurationValues config)
        {
            // Returns true only when LIWebUser can be queried and has at least one row. If the
            // query throws for any reason, creating the table is attempted and false is returned.
            // A first call can therefore create the table, and a later call finds it empty.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("SELECT [UserId], [Password] FROM LIWebUser", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    try
                {
                using (OleDbDataReader data = cmd.ExecuteReader())
                {
                    return data.HasRows;
                }
                    }
                    catch
                    {
                        TryToCreateLIWebUserTable(db);
                        return false;
                    }
                }
            }
        }

        /// <summary>
        /// Gets the list of groups
        /// </summary>
        public static List<LisGroup> GetGroupList(ConfigurationValues config)
        {
            List<LisGroup> returnList = new List<LisGroup>();

            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                // The Tables restrictions are catalog, schema, table name and table type. Zero
                // rows means LIGroup is absent, and an empty list is returned without querying it.
                DataTable schema = db.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, new object[] { null, null, "LIGroup", "TABLE" });
                if (schema.Rows.Count == 0)
                {
                    return returnList;
                }

                using (OleDbCommand cmd = new OleDbCommand("SELECT GroupId, GroupDescription, ShowMore, ShowSoftKeys, ShowLogin, ShowChangePassword FROM LIGroup ORDER BY [GroupDescription]", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        while (data.Read())
                        {
                            // All four display flags are read here, unlike the group objects built
                            // in GetLisUsers.
                            returnList.Add(new LisGroup(data.GetString(data.GetOrdinal("GroupId")),
                                                        data.GetString(data.GetOrdinal("GroupDescription")),
                                                        data.GetBoolean(data.GetOrdinal("ShowMore")),
                                                        data.GetBoolean(data.GetOrdinal("ShowSoftKeys")),
                                                        data.GetBoolean(data.GetOrdinal("ShowLogin")),
                                                        data.GetBoolean(data.GetOrdinal("ShowChangePassword"))));
                        }

                        return returnList;
                    }
                }
            }
        }

        /// <summary>
        /// Checks an id and password against both the web and maintenance user tables with one
        /// UNION query.
        /// </summary>
        public static bool IsIdPasswordValid(string userId, string password, ConfigurationValues config)
        {
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("SELECT [UserId], [Password] FROM LIWebUser WHERE [UserId] = ? AND [Password] = ? UNION SELECT [UserId], [Password] FROM LIUser WHERE [UserId] = ? AND [Password] = ?;", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    // Four positional parameters: id and password for the LIWebUser half, then the
                    // same pair for the LIUser half.
                    cmd.Parameters.Add("UserId", OleDbType.VarChar).Value = userId;
                    cmd.Parameters.Add("Password", OleDbType.VarChar).Value = password;
                    cmd.Parameters.Add("UserId", OleDbType.VarChar).Value = userId;
                    cmd.Parameters.Add("Password", OleDbType.VarChar).Value = password;

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        if (data.Read())
                        {
                            // The stored password is compared again in C#, ordinally and
                            // case-sensitively. A row returned by the database's own text
                            // comparison is accepted only on an exact match.
                            return data.GetString(data.GetOrdinal("Password")) == password;
                        }
                        return false;
                    }
                }
            }
        }

        /// <summary>
        /// Changes a password - always changes maintenance password as well
        /// </summary>
        public static void ChangePassword(string userId, string password, ConfigurationValues config)
        {
            // Sets the password in LIWebUser and then in LIUser for the same id. A table without
            // that id simply updates no rows. The two updates are separate statements with no
            // transaction.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("UPDATE LIWebUser SET [Password] = ? WHERE [UserId] = ?", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.Add("Password", OleDbType.VarChar).Value = password;
                    cmd.Parameters.Add("UserId", OleDbType.VarChar).Value = userId;
                    cmd.ExecuteNonQuery();

                    // The existing two parameters are reused because the second statement's ?
                    // marks come in the same order.
                    cmd.CommandText = "UPDATE LIUser SET [Password] = ? WHERE [UserId] = ?";
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Adds the LisUser and returns the empty string - unless unsuccessful
        /// </summary>
        public static string AddLisUser(string userId, string password, string groupId, bool isMaintenanceUser, ConfigurationValues config)
        {
            // Adds a user to LIUser or LIWebUser after checking the id is not taken. Returns an
            // error message on a duplicate and the empty string on success.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                // tableName is always one of these two literal names, and it picks the table for
                // every statement below.
                string tableName = isMaintenanceUser ? "LIUser" : "LIWebUser";

                using (OleDbCommand cmdSelect = new OleDbCommand("SELECT UserId FROM " + tableName + " WHERE UserId = ?;", db))
                {
                    cmdSelect.CommandType = System.Data.CommandType.Text;
                    cmdSelect.Parameters.AddWithValue("@UserId", userId);

                    using (OleDbDataReader data = cmdSelect.ExecuteReader())
                    {
                        if (data.HasRows)
                        {
                            return "A user with id " + userId + " already exists";
                        }
                    }
                }

                using (OleDbCommand cmd = new OleDbCommand("INSERT INTO " + tableName + " (UserId, [Password]) VALUES(?, ?);", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@UserId", userId);
                    cmd.Parameters.AddWithValue("@Password", password);
                    // A GroupId is written only for a web user, only when groups are defined, and
                    // only when groupId is non-empty; otherwise the column stays null.
                    if (!isMaintenanceUser && config.GroupsDefined && groupId != string.Empty)
                    {
                        cmd.CommandText = "INSERT INTO " + tableName + " (UserId, [Password], GroupId) VALUES(?, ?, ?);";
                        cmd.Parameters.AddWithValue("@GroupId", groupId);
                    }
                    cmd.ExecuteNonQuery();

                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// Delete the given user - first check that it's not the last maintenance user - must be at least one
        /// </summary>
        public static string DeleteLisUser(string userId, bool isMaintenanceUser, ConfigurationValues config)
        {
            // Deletes a user from one table but refuses to remove the only maintenance user. An id
            // not in the table returns the empty string without deleting anything.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                string tableName = isMaintenanceUser ? "LIUser" : "LIWebUser";

                using (OleDbCommand cmdSelect = new OleDbCommand("SELECT UserId FROM " + tableName + ";", db))
                {
                    cmdSelect.CommandType = System.Data.CommandType.Text;

                    using (OleDbDataReader data = cmdSelect.ExecuteReader())
                    {
                        bool userFound = false;
                        bool anotherUserFound = false;
                        // A single pass records whether the target exists and whether any other
                        // user exists, comparing case-insensitively. Example: if LIUser holds only
                        // 'admin', deleting 'ADMIN' returns the refusal. Deleting 'bob' finds
                        // another user and no target, so it returns empty.
                        while (data.Read())
                        {
                            string existingUserId = data.GetString(data.GetOrdinal("UserId"));
                            if (existingUserId.ToLower() == userId.ToLower())
                            {
                                userFound = true;
                            }
                            else
                            {
                                anotherUserFound = true;
                            }
                        }

                        // The check applies only to maintenance users; the last web user may be
                        // deleted. An empty maintenance table also produces the refusal.
                        if (!anotherUserFound)
                        {
                            if (isMaintenanceUser)
                            {
                                return "You are trying to delete the last maintenance user - there must be at least one";
                            }
                        }

                        if (!userFound)
                        {
                            // nothing to do
                            return string.Empty;
                        }
                    }
                }

                using (OleDbCommand cmd = new OleDbCommand("DELETE FROM " + tableName + " WHERE UserId = ?;", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@UserId", userId);
                    cmd.ExecuteNonQuery();

                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// Update the given user with the new user id and password and/or group - first check that it's not the last maintenance user - must be at least one
        /// </summary>
        public static string ChangeLisUser(string changedId, string userId, string password, string groupId, bool isMaintenanceUser, ConfigurationValues config)
        {
            // Renames the user identified by changedId, changes its password, or both, and for web
            // users sets or clears the group. Returns a message when changedId is not found,
            // otherwise the empty string.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                string tableName = isMaintenanceUser ? "LIUser" : "LIWebUser";

                using (OleDbCommand cmd = new OleDbCommand("SELECT UserId FROM " + tableName + " WHERE UserId = ?;", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@UserId", changedId);
                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        // should be safe but still... check that there is a user to change
                        if (!data.HasRows)
                        {
                            return "No user with id " + changedId + " exists in the database";
                        }
                    }
                }

                string groupIdPart = string.Empty;

                // groupIdPart selects the group handling. A web user given a group gets a ?, a web
                // user without one (or with groups undefined) gets a literal null, and maintenance
                // users get nothing.
                if (config.GroupsDefined && !isMaintenanceUser && groupId != string.Empty)
                {
                    groupIdPart = ", [GroupId] = ?";
                }
                else if (!isMaintenanceUser)
                {
                    groupIdPart = ", [GroupId] = null";
                }

                // A null or empty password keeps the stored one, so the SET list leaves it out.
                if (string.IsNullOrEmpty(password))
                {
                    using (OleDbCommand cmd = new OleDbCommand("UPDATE " + tableName + " SET [UserId] = ?" + groupIdPart + " WHERE UserId = ?;", db))
                    {
                        cmd.CommandType = System.Data.CommandType.Text;
                        cmd.Parameters.AddWithValue("@UserId", userId);
                        // Only the ? form needs a parameter; EndsWith tells it apart from the
                        // literal-null form.
                        if (groupIdPart.EndsWith("?"))
                        {
                            cmd.Parameters.AddWithValue("@GroupId", groupId);
                        }
                        // changedId goes last because the WHERE's ? is the final placeholder.
                        cmd.Parameters.AddWithValue("@ChangedId", changedId);
                        cmd.ExecuteNonQuery();

                        return string.Empty;
                    }
                }
                else
                {
                    using (OleDbCommand cmd = new OleDbCommand("UPDATE " + tableName + " SET [UserId] = ?, [Password] = ?" + groupIdPart + " WHERE [UserId] = ?;", db))
                    {
                        cmd.CommandType = System.Data.CommandType.Text;
                        // Order: new id, password, optional group, then changedId for the WHERE.
                        cmd.Parameters.AddWithValue("@UserId", userId);
                        cmd.Parameters.AddWithValue("@Password", password);
                        if (groupIdPart.EndsWith("?"))
                        {
                            cmd.Parameters.AddWithValue("@GroupId", groupId);
                        }
                        cmd.Parameters.AddWithValue("@ChangedId", changedId);
                        cmd.ExecuteNonQuery();

                        return string.Empty;
                    }
                }
            }
        }

        /// <summary>
        /// Lists web links (WebLink true) on entries whose ItemId is at least startAt, and at most
        /// endAt unless endAt is 0. Each link comes with its item's title, and the list is ordered
        /// by address.
        /// </summary>
        public static List<WebReference> GetWebReferences(int startAt, int endAt, ConfigurationValues config)
        {
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand(string.Empty, db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.CommandText = "Select LILink.ItemId, LILink.SequenceNumber, LILink.WebLink, LILink.Address, LIEntry.ItemTitle ";
                    cmd.CommandText += "FROM LILink INNER JOIN LIEntry ON LILink.ItemId = LIEntry.ItemId WHERE LILink.WebLink = true ";
                    cmd.CommandText += "AND LILink.ItemId >= ? ";
                    cmd.Parameters.Add("StartAt", OleDbType.Integer).Value = startAt;
                    // Example: (1, 0) returns every web link from item 1 on; (1, 50) returns only
                    // those on items 1 to 50.
                    if (endAt != 0)
                    {
                        cmd.CommandText += "AND LILink.ItemId <= ? ";
                        cmd.Parameters.Add("EndAt", OleDbType.Integer).Value = endAt;
                    }
                    cmd.CommandText += "ORDER BY LILink.Address";

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        List<WebReference> webReferences = new List<WebReference>();
                        while (data.Read())
                        {
                            WebReference webReference = new WebReference();
                            webReference.Url = data.GetString(data.GetOrdinal("Address"));
                            // GetInt16 requires SequenceNumber to be a 16-bit column, as in
                            // GetItem.
                            webReference.SequenceNumber = data.GetInt16(data.GetOrdinal("SequenceNumber"));
                            webReference.ItemId = data.GetInt32(data.GetOrdinal("ItemId"));
                            webReference.ItemTitle = data.GetString(data.GetOrdinal("ItemTitle"));
                            webReferences.Add(webReference);
                        }

                        return webReferences;
                    }
                }
            }
        }

        /// <summary>
        /// Gets group data that the user belongs to or null if not found or not belonging to a group
        /// </summary>
        public static LisGroup GetGroupForUser(string userId, ConfigurationValues config)
        {
            // The INNER JOIN returns null for an unknown user, for a user with no group, and for a
            // user whose GroupId has no LIGroup row.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("SELECT LIWebUser.GroupId, GroupDescription, ShowMore, ShowSoftKeys, ShowLogin, ShowChangePassword FROM LIWebUser INNER JOIN LIGroup ON LIWebUser.GroupId = LIGroup.GroupId WHERE UserId = ?;", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@UserId", userId);

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        if (data.Read())
                        {
                            return new LisGroup(data.GetString(data.GetOrdinal("GroupId")),
                                                data.GetString(data.GetOrdinal("GroupDescription")),
                                                data.GetBoolean(data.GetOrdinal("ShowMore")),
                                                data.GetBoolean(data.GetOrdinal("ShowSoftKeys")),
                                                data.GetBoolean(data.GetOrdinal("ShowLogin")),
                                                data.GetBoolean(data.GetOrdinal("ShowChangePassword")));
                        }

                        return null;
                    }
                }
            }
        }

        /// <summary>
        /// Returns the full group record, or null when groupId is unknown. The id passed in is used
        /// for the result rather than read back.
        /// </summary>
        public static LisGroup GetGroup(string groupId, ConfigurationValues config)
        {
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("SELECT GroupDescription, ShowMore, ShowSoftKeys, ShowLogin, ShowChangePassword FROM LIGroup WHERE GroupId = ?;", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@GroupId", groupId);

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        if (data.Read())
                        {
                            return new LisGroup(groupId,
                                                data.GetString(data.GetOrdinal("GroupDescription")),
                                                data.GetBoolean(data.GetOrdinal("ShowMore")),
                                                data.GetBoolean(data.GetOrdinal("ShowSoftKeys")),
                                                data.GetBoolean(data.GetOrdinal("ShowLogin")),
                                                data.GetBoolean(data.GetOrdinal("ShowChangePassword")));
                        }

                        return null;
                    }
                }
            }
        }

        /// <summary>
        /// Inserts a group after a duplicate-id check. Returns a message on a duplicate, otherwise
        /// the empty string.
        /// </summary>
        public static string AddGroup(LisGroup group, ConfigurationValues config)
        {
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmdSelect = new OleDbCommand("SELECT GroupId FROM LIGroup WHERE GroupId = ?;", db))
                {
                    cmdSelect.CommandType = System.Data.CommandType.Text;
                    cmdSelect.Parameters.AddWithValue("@GroupId", group.GroupId);
                    using (OleDbDataReader data = cmdSelect.ExecuteReader())
                    {
                        if (data.HasRows)
                        {
                            return "Group " + group.GroupId + " already exists.";
                        }
                    }
                }

                using (OleDbCommand cmd = new OleDbCommand("INSERT INTO LIGroup (GroupId, GroupDescription, ShowMore, ShowSoftKeys, ShowLogin, ShowChangePassword) Values(?,?,?,?,?,?);", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@GroupId", group.GroupId);
                    cmd.Parameters.AddWithValue("@GroupDescription", group.GroupDescription);
                    cmd.Parameters.AddWithValue("@ShowMore", group.ShowMore);
                    cmd.Parameters.AddWithValue("@ShowSoftKeys", group.ShowSoftKeys);
                    cmd.Parameters.AddWithValue("@ShowLogin", group.ShowLogin);
                    cmd.Parameters.AddWithValue("@ShowChangePassword", group.ShowChangePassword);
                    cmd.ExecuteNonQuery();

                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// Rewrites the description and four flags of the group with the given id; the id itself is
        /// not changed. Returns the empty string whether or not a row matched.
        /// </summary>
        public static string ChangeGroup(LisGroup group, ConfigurationValues config)
        {
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("Update LIGroup SET GroupDescription=?, ShowMore=?, ShowSoftKeys=?, ShowLogin=?, ShowChangePassword=? WHERE GroupId=?;", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@GroupDescription", group.GroupDescription);
                    cmd.Parameters.AddWithValue("@ShowMore", group.ShowMore);
                    cmd.Parameters.AddWithValue("@ShowSoftKeys", group.ShowSoftKeys);
                    cmd.Parameters.AddWithValue("@ShowLogin", group.ShowLogin);
                    cmd.Parameters.AddWithValue("@ShowChangePassword", group.ShowChangePassword);
                    // GroupId is added last because its ? is in the WHERE.
                    cmd.Parameters.AddWithValue("@GroupId", group.GroupId);
                    cmd.ExecuteNonQuery();

                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// Deletes a group only when no web user belongs to it. Its LIHide rows are removed first,
        /// then the LIGroup row. Returns a message when users are attached, otherwise the empty
        /// string.
        /// </summary>
        public static string DeleteGroup(string groupId, ConfigurationValues config)
        {
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmdInner = new OleDbCommand("SELECT GroupId FROM LIWebUser WHERE GroupId = ?;", db))
                {
                    cmdInner.CommandType = System.Data.CommandType.Text;
                    cmdInner.Parameters.AddWithValue("@GroupId", groupId);
                    using (OleDbDataReader data = cmdInner.ExecuteReader())
                    {
                        if (data.HasRows)
                        {
                            return "You cannot delete a group if it has users attached to it.";
                        }
                    }
                }

                // Runs before the group delete because, in the schema created by
                // UpdateToLatestDatabase, LIHide.GroupId references LIGroup.
                using (OleDbCommand cmdInner = new OleDbCommand("DELETE FROM LIHide WHERE GroupId = ?;", db))
                {
                    cmdInner.CommandType = System.Data.CommandType.Text;
                    cmdInner.Parameters.AddWithValue("@GroupId", groupId);
                    cmdInner.ExecuteNonQuery();
                }

                using (OleDbCommand cmd = new OleDbCommand("DELETE FROM LIGroup WHERE GroupId = ?;", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@GroupId", groupId);
                    cmd.ExecuteNonQuery();

                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// Returns a group's web users in UserId order, with only UserId filled in.
        /// </summary>
        public static List<LisUser> GetGroupMembers(string groupId, ConfigurationValues config)
        {
            List<LisUser> members = new List<LisUser>();

            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("SELECT UserId FROM LIWebUser WHERE GroupId = ? ORDER BY UserId;", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@GroupId", groupId);

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        while (data.Read())
                        {
                            LisUser user = new LisUser();
                            user.UserId = data.GetString(data.GetOrdinal("UserId"));
                            members.Add(user);
                        }

                        return members;
                    }
                }
            }
        }

        /// <summary>
        /// Gets the entries that a group has decided not to display
        /// </summary>
        /// <returns>List of entries, could be empty</returns>
        public static List<LisEntry> GetGroupHides(string groupId, ConfigurationValues config)
        {
            // Returns the entries a group hides, in ItemId order, as LisEntry objects with only
            // ItemId and ItemTitle set.
            List<LisEntry> hides = new List<LisEntry>();

            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("SELECT LIEntry.ItemId, ItemTitle FROM LIEntry INNER JOIN LIHide ON LIEntry.ItemId = LIHide.ItemId WHERE GroupId = ? ORDER BY LIEntry.ItemId;", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@GroupId", groupId);

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        while (data.Read())
                        {
                            LisEntry entry = new LisEntry();
                            entry.ItemId = data.GetInt32(data.GetOrdinal("ItemId"));
                            entry.ItemTitle = data.GetString(data.GetOrdinal("ItemTitle"));
                            hides.Add(entry);
                        }

                        return hides;
                    }
                }
            }
        }

        /// <summary>
        /// Returns the ids of every group that hides the given item. The list is unordered, and
        /// empty when no group hides it.
        /// </summary>
        public static List<string> GetHideGroups(int itemId, ConfigurationValues config)
        {
            List<string> groupIds = new List<string>();

            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("SELECT GroupId FROM LIHide WHERE ItemId = ?;", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@ItemId", itemId);

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        while (data.Read())
                        {
                            groupIds.Add(data.GetString(data.GetOrdinal("GroupId")));
                        }

                        return groupIds;
                    }
                }
            }
        }

        /// <summary>
        /// Returns every (ItemId, GroupId) hide pair, ordered by item and then group.
        /// </summary>
        public static List<LisHide> GetGroupHideList(ConfigurationValues config)
        {
            List<LisHide> hides = new List<LisHide>();

            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("SELECT ItemId, GroupId FROM LIHide ORDER BY ItemId, GroupId;", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;

                    using (OleDbDataReader data = cmd.ExecuteReader())
                    {
                        while (data.Read())
                        {
                            hides.Add(new LisHide(data.GetInt32(data.GetOrdinal("ItemId")), data.GetString(data.GetOrdinal("GroupId"))));
                        }

                        return hides;
                    }
                }
            }
        }

        /// <summary>
        /// Hides an item from a group. When LIHide was created by UpdateToLatestDatabase, a
        /// duplicate pair violates its primary key and the insert throws.
        /// </summary>
        public static void AddGroupHide(int itemId, string groupId, ConfigurationValues config)
        {
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                // Parameters go GroupId then ItemId, matching the column-list order.
                using (OleDbCommand cmd = new OleDbCommand("INSERT INTO LIHide (GroupId, ItemId) VALUES(?, ?);", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@GroupId", groupId);
                    cmd.Parameters.AddWithValue("@ItemId", itemId);

                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Removes one hide pair. A pair that doesn't exist affects no rows and raises no error.
        /// </summary>
        public static void DeleteGroupHide(int itemId, string groupId, ConfigurationValues config)
        {
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbCommand cmd = new OleDbCommand("DELETE FROM LIHide WHERE GroupId = ? AND ItemId = ?;", db))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@GroupId", groupId);
                    cmd.Parameters.AddWithValue("@ItemId", itemId);

                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Check that we are using the latest database version
        /// </summary>
        public static bool IsLatestDatabase(ConfigurationValues config)
        {
            // True only when all four upgrade targets exist: the LIGroup and LIHide tables,
            // LIWebUser.GroupId and LIEntry.RequiresPTags. These are the four items
            // UpdateToLatestDatabase adds.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                DataTable schema = db.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, new object[] { null, null, "LIGroup", "TABLE" });
                if (schema.Rows.Count == 0)
                {
                    return false;
                }

                schema = db.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, new object[] { null, null, "LIHide", "TABLE" });
                if (schema.Rows.Count == 0)
                {
                    return false;
                }

                // The Columns restrictions are catalog, schema, table name and column name.
                schema = db.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, new object[] { null, null, "LIWebUser", "GroupId" });
                if (schema.Rows.Count == 0)
                {
                    return false;
                }

                schema = db.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, new object[] { null, null, "LIEntry", "RequiresPTags" });

                return schema.Rows.Count >= 1;
            }
        }

        /// <summary>
        /// Update the database to the latest version
        /// </summary>
        public static string UpdateToLatestDatabase(ConfigurationValues config)
        {
            // Upgrades an older database one step at a time, running each step only when its
            // target is missing, so a second run finds nothing to do. Returns the empty string on
            // success, or the label and error of the first failing step. Steps completed before
            // that failure stay in place.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                DataTable schema = db.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, new object[] { null, null, "LIEntry", "RequiresPTags" });
                if (schema.Rows.Count == 0)
                {
                    using (OleDbCommand cmd = new OleDbCommand("ALTER TABLE LIEntry ADD COLUMN RequiresPTags yesno", db))
                    {
                        try
                        {
                            cmd.ExecuteNonQuery();
                        }
                        catch (Exception ex)
                        {
                        return "Adding column RequiresPTags: " + ex.Message;
                        }
                    }

                    // Sets every existing row to -1, the Access value for Yes. Old entries thus
                    // read as requiring the tags, the same default readers apply when the column
                    // is absent.
                    using (OleDbCommand cmd = new OleDbCommand("UPDATE LIEntry Set RequiresPTags = -1", db))
                    {
                        try
                        {
                            cmd.ExecuteNonQuery();
                        }
                        catch (Exception ex)
                        {
                            return "Setting RequiresPTags to false: " + ex.Message;
                        }
                    }
                }

                // LIGroup is created before the GroupId column and before LIHide, because both
                // declare references to LIGroup(GroupId).
                schema = db.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, new object[] { null, null, "LIGroup", "TABLE" });
                if (schema.Rows.Count == 0)
                {
                    using (OleDbCommand cmd = new OleDbCommand("CREATE TABLE LIGroup (GroupId varchar(10), GroupDescription varchar(50) NOT NULL, ShowMore yesno NOT NULL, ShowSoftKeys yesno NOT NULL, ShowLogin yesno NOT NULL, ShowChangePassword yesno NOT NULL, PRIMARY KEY(GroupId));", db))
                    {
                        try
                        {
                            cmd.ExecuteNonQuery();
                        }
                        catch (Exception ex)
                        {
                            return "Creating LIGroup table: " + ex.Message;
                        }
                    }
                }

                schema = db.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, new object[] { null, null, "LIWebUser", "GroupId" });
                if (schema.Rows.Count == 0)
                {
                    using (OleDbCommand cmd = new OleDbCommand("ALTER TABLE LIWebUser ADD COLUMN GroupId varchar(10) REFERENCES LIGroup (GroupId);", db))
                    {
                        try
                        {
                            cmd.ExecuteNonQuery();
                        }
                        catch (Exception ex)
                        {
                            return "Adding column GroupId to LIWebUser: " + ex.Message;
                        }
                    }
                }

                schema = db.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, new object[] { null, null, "LIHide", "TABLE" });
                if (schema.Rows.Count == 0)
                {
                    // The composite primary key allows each (ItemId, GroupId) pair once. The
                    // references to LIEntry and LIGroup are why DeleteItem and DeleteGroup remove
                    // LIHide rows first.
                    using (OleDbCommand cmd = new OleDbCommand("CREATE TABLE LIHide (ItemId int REFERENCES LIEntry(ItemId), GroupId varchar(10) NOT NULL REFERENCES LIGroup(GroupId), PRIMARY KEY(ItemId, GroupId));", db))
                    {
                        try
                        {
                            cmd.ExecuteNonQuery();
                        }
                        catch (Exception ex)
                        {
                            return "Creating LIHide table: " + ex.Message;
                        }
                    }
                }

                return string.Empty;
            }
        }

        /// <summary>
        /// Tests that the database is updateable
        /// </summary>
        /// <param name="config">configuration values</param>
        public static bool IsDatabaseUpdateable(ConfigurationValues config)
        {
            // Fetches LIEntry's column schema without rows, since WHERE 1=0 matches nothing, and
            // returns whether ItemId is an auto-increment column. That is the case in which
            // InsertItem can pass ItemId 0 and have the id assigned.
            using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
            {
                db.Open();

                using (OleDbDataAdapter dataAdapter = new OleDbDataAdapter("SELECT * FROM LIEntry WHERE 1=0", db))
                {
                    using (DataTable table = dataAdapter.FillSchema(new DataTable(), SchemaType.Source))
                    {
                        return table.Columns["ItemId"].AutoIncrement;
                    }
                }
            }
        }

        /// <summary>
        /// Attempts to open the connection and returns a string with the result
        /// </summary>
        /// <returns>
        /// The string reads either "Opened OK" or the error message
        /// </returns>
        public static string TryDatabaseOpen(ConfigurationValues config)
        {
            // Opens a connection and disposes it at once. Any exception, including one for a
            // malformed connection string, is returned as its message.
            try
            {
                using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
                {
                db.Open();
                }
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
            return "Opened OK";
        }

        /// <summary>
        /// Gets timeout seconds for the database connection - used for saving and restoring
        /// </summary>
        public static string GetConnectionTimeout(ConfigurationValues config)
        {
            // Reads the timeout from the connection string without opening a connection. The catch
            // covers a connection string the constructor rejects.
            try
            {
                using (OleDbConnection db = new OleDbConnection(config.ConnectionString))
                {
                    return db.ConnectionTimeout.ToString() + " seconds";
                }
            }
            catch
            {
                return "Timeout cannot be determined";
            }
        }

        #region Private Methods

        /// <summary>
        /// Figures out any links to delete, insert or change
        /// </summary>
        /// <param name="newLinks">Links passed from data entry page</param>
        /// <param name="oldLinks">Links from the database</param>
        /// <param name="additions">List to populate with links to be inserted</param>
        /// <param name="deletions">List to populate with links to be deleted</param>
        /// <param name="changes">List to populate with links to be changed</param>
        internal static void MergeLinks(List<LisLink> newLinks, List<LisLink> oldLinks, List<LisLink> additions, List<LisLink> deletions, List<LisLink> changes)
        {
            // Pairs each new link with the stored link that has the same LinkId. An identical pair
            // needs nothing, a differing pair goes to changes, and an unpaired new link goes to
            // additions. Stored links left unpaired go to deletions. Example: stored ids 5, 6, 7
            // with new links 5 (same), 6 (new address) and an id-0 link give changes [6],
            // additions [the id-0 link], deletions [7].
            foreach (LisLink newLink in newLinks)
            {
                bool found = false;
                foreach (LisLink oldLink in oldLinks)
                {
                    if (newLink.LinkId == oldLink.LinkId &&
                        newLink.SequenceNumber == oldLink.SequenceNumber &&
                        newLink.WebLink == oldLink.WebLink &&
                        newLink.Address == oldLink.Address &&
                        newLink.AddressDescription == oldLink.AddressDescription)
                    {
                        // no change so no need to do anything
                        found = true;
                        // Removing from oldLinks while enumerating it works only because break
                        // follows at once. The removal also stops one stored link from pairing
                        // with a second new link.
                        oldLinks.Remove(oldLink);
                        break;
                    }
                    else if (newLink.LinkId == oldLink.LinkId)
                    {
                         // something's changed - change it
                        found = true;
                        changes.Add(newLink);
                        oldLinks.Remove(oldLink);
                        break;
                    }
                }
                // New links whose LinkId matched no stored link, including id 0, are additions.
                if (!found)
                {
                   additions.Add(newLink); 
                }
            }

            // What remains in oldLinks was never paired, and the caller's list is left holding
            // exactly these links.
            foreach (LisLink link in oldLinks)
            {
                deletions.Add(link);
            }
        }

        /// <summary>
        /// Figures out any index entries to insert or delete
        /// </summary>
        /// <param name="oldIndexEntries">Entries read from database</param>
        /// <param name="newIndexEntries">Entries passed from the data entry page</param>
        /// <param name="indexAdditions">List of entries to be added to database</param>
        /// <param name="indexDeletions">List of entries to be deleted</param>
        internal static void MergeIndexes(List<string> oldIndexEntries, List<string> newIndexEntries, List<string> indexAdditions, List<string> indexDeletions)
        {
            // Matching is exact and case-sensitive. Each new entry equal to a stored one consumes
            // it, other new entries become additions, and leftover stored entries become
            // deletions. Example: stored [a, b] and new [b, c, c] give additions [c, c] and
            // deletions [a].
            foreach (string newIndexEntry in newIndexEntries)
            {
                bool found = false;
                foreach (string oldIndexEntry in oldIndexEntries)
                {
                    if (newIndexEntry == oldIndexEntry)
                    {
                        // no change so no need to do anything
                        found = true;
                        // Removing the matched entry stops a duplicate in the new list from
                        // matching the same stored entry twice. Break follows at once, so the
                        // enumeration is not resumed.
                        oldIndexEntries.Remove(oldIndexEntry);
                        break;
                    }
                }
                if (!found)
                {
                    indexAdditions.Add(newIndexEntry);
                }
            }

            foreach (string oldIndexEntry in oldIndexEntries)
            {
                indexDeletions.Add(oldIndexEntry);
            }
        }

        /// <summary>
        /// A private method to work out the SQL where clause to query the database
        /// </summary>
        /// <param name="cmd">The current command object</param>
        /// <param name="searchRequest">The search request.  Its search type is C - Changed before, T - Changed since, F - Full text, LI - List, R - Review</param>
        /// <returns></returns>
        private static string GetWhereClause(OleDbCommand cmd, SearchRequest searchRequest)
        {
            // Returns the WHERE clause for the request and, as a side effect, adds its parameters
            // to cmd in placeholder order. Callers must first add any parameter whose ? comes
            // earlier. The type codes are tested before SearchingAll, which only applies to other
            // types.
            if (searchRequest.SearchType == "C")
            {
                // Parsed with the invariant culture, so the format doesn't depend on the server's
                // locale. An unparseable string throws FormatException.
                cmd.Parameters.Add("SearchDate", OleDbType.Date).Value = DateTime.Parse(searchRequest.NewSearchString, CultureInfo.InvariantCulture);
                // C selects entries changed strictly before the date; T below selects those
                // changed on or after it.
                return "WHERE [WhenLastChanged] < ? ";
            }
            else if (searchRequest.SearchType == "T")
            {
                cmd.Parameters.Add("SearchDate", OleDbType.Date).Value = DateTime.Parse(searchRequest.NewSearchString, CultureInfo.InvariantCulture);
                return "WHERE [WhenLastChanged] >= ? ";
            }
            else if (searchRequest.SearchType == "R")
            {
                cmd.Parameters.Add("SearchDate", OleDbType.Date).Value = DateTime.Parse(searchRequest.NewSearchString, CultureInfo.InvariantCulture);
                // R selects entries due for review on or before the date. A null ReviewDate fails
                // the SQL comparison, so such entries are excluded.
                return "WHERE [ReviewDate] <= ? ";
            }
            else if (searchRequest.SearchType == "LI")
            {
                cmd.Parameters.Add("SearchString", OleDbType.VarChar).Value = searchRequest.NewSearchString + "%";
                // LI is a prefix match on ItemRef: 'AB' becomes 'AB%'.
                return "WHERE [ItemRef] Like ? ";
            }
            else if (searchRequest.SearchingAll)
            {
                // An always-true condition, so callers that append AND ... still produce valid
                // SQL.
                return "WHERE 1=1 ";
            }
            else // F
            {
                // Splitting on single spaces means two adjacent spaces yield an empty term. That
                // term becomes LIKE '%%', which matches any non-null SearchTerms.
                string[] searchTerms = searchRequest.NewSearchString.Split(' ');
                StringBuilder whereClause = new StringBuilder();
                int count = 1;

                foreach (string term in searchTerms)
                {
                    // Include terms are added first and exclude terms second, with count numbering
                    // both, so the parameters stay in ? order. Example: 'cat -dog fish' gives LIKE
                    // ?, LIKE ?, NOT LIKE ? with '%cat%', '%fish%' and '%dog%'.
                    if (!term.StartsWith("-"))
                    {
                        if (whereClause.Length == 0)
                        {
                            whereClause.Append("WHERE [SearchTerms] LIKE ? ");
                        }
                        else
                        {
                            whereClause.Append("AND [SearchTerms] LIKE ? ");
                        }

                        // The parameter name only needs to be unique; the value wraps the term in
                        // % so it matches anywhere in SearchTerms.
                        cmd.Parameters.Add("SearchTerm" + count.ToString(), OleDbType.VarChar).Value = "%" + term + "%";

                        count++;
                    }
                }

                foreach (string term in searchTerms)
                {
                    // A bare '-' is skipped by both loops, while '-dog' becomes NOT LIKE '%dog%'.
                    if (term.StartsWith("-") && term.Length > 1)
                    {
                        if (whereClause.Length == 0)
                        {
                            whereClause.Append("WHERE [SearchTerms] NOT LIKE ? ");
                        }
                        else
                        {
                            whereClause.Append("AND [SearchTerms] NOT LIKE ? ");
                        }

                        cmd.Parameters.Add("SearchTerm" + count.ToString(), OleDbType.VarChar).Value = "%" + term.Substring(1) + "%";

                        count++;
                    }
                }

                // When every term is a bare '-', the clause is empty and no filter is applied.
                return whereClause.ToString();
            }
        }

        /// <summary>
        /// A private method to avoid repeated code used when populating the search result object
        /// </summary>
        /// <param name="data">A pointer to the current OleDbDataReader</param>
        /// <returns>The populated search result object</returns>
        internal static SearchResult PopulateSearchResult(IDataRecord data, bool isRequiresPTagsMissing)
        {
            // Maps the current row of any IDataRecord to a SearchResult. The row must contain
            // ItemId, ItemTitle, ItemRef, ItemText, WhenAdded, WhenLastChanged, ReviewDate and
            // Popularity. It must also contain RequiresPTags unless isRequiresPTagsMissing is
            // true.
            SearchResult result = new SearchResult();
            result.ItemId = data.GetInt32(data.GetOrdinal("ItemId"));
            result.ItemTitle = data.GetString(data.GetOrdinal("ItemTitle"));
            result.ItemRef = data.GetString(data.GetOrdinal("ItemRef"));
            result.ItemText = data.GetString(data.GetOrdinal("ItemText"));
            // Same default as GetItem: without the column, every entry is treated as requiring the
            // tags.
            if(isRequiresPTagsMissing)
            {
                result.RequiresPTags = true;
            }
            else
            {
                result.RequiresPTags = data.GetBoolean(data.GetOrdinal("RequiresPTags"));
            }
            result.WhenAdded = data.GetDateTime(data.GetOrdinal("WhenAdded"));
            result.WhenLastChanged = data.GetDateTime(data.GetOrdinal("WhenLastChanged"));
            if (data.IsDBNull(data.GetOrdinal("ReviewDate")))
            {
                result.ReviewDate = null;
            }
            else
            {
                result.ReviewDate = data.GetDateTime(data.GetOrdinal("ReviewDate"));
            }
            // GetByte requires Popularity to be stored as a byte. 1 maps to popular, 3 to obscure,
            // and every other value, 2 included, to normal.
            switch (data.GetByte(data.GetOrdinal("Popularity")))
            {
                case 1: result.ItemPopularity = Model.Enums.Popularity.popular; break;
                case 3: result.ItemPopularity = Model.Enums.Popularity.obscure; break;
                default: result.ItemPopularity = Model.Enums.Popularity.normal; break;
            }

            return result;
        }

        /// <summary>
        /// Tries to create the LIWebUser table
        /// </summary>
        private static void TryToCreateLIWebUserTable(OleDbConnection db)
        {
            // Creates LIWebUser with only UserId and Password; UpdateToLatestDatabase later adds
            // GroupId. Any failure, including the table already existing, is ignored.
            using (OleDbCommand cmd = new OleDbCommand("CREATE TABLE LIWebUser ([UserId] text(50) NOT NULL PRIMARY KEY, [Password] text(50) NOT NULL);", db))
            {
                cmd.CommandType = CommandType.Text;
                try
                {
                    cmd.ExecuteNonQuery();
                }
                catch
                {
                    // nothing to do
                }
            }
        }

        /// <summary>
        /// Tells whether a reader's result set includes a column, so callers can handle databases
        /// that lack RequiresPTags.
        /// </summary>
        private static bool IsColumnInReader(IDataReader reader, string columnName)
        {
            // The schema table has one row per result column. Filtering it on ColumnName leaves a
            // row only when columnName is among them.
            reader.GetSchemaTable().DefaultView.RowFilter = "ColumnName= '" + columnName + "'";
            return (reader.GetSchemaTable().DefaultView.Count > 0);
        }

        #endregion
    }
}
