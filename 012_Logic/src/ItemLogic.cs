using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;

namespace Logic
{
    /// <summary>
    /// This class handles all rules of behaviour regarding individual items.
    /// </summary>
    public static class ItemLogic
    {
        /// <summary>
        /// Get a single item from the database.
        /// </summary>
        /// <param name="itemId">The ID of the item</param>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>The item itself.</returns>
        public static Model.LisEntry GetItem(int itemId, Model.ConfigurationValues config)
        {
            Model.LisEntry item;

            if (config.UseSql)
            {
                item = DataAccess.SqlDatabase.GetItem(config, itemId);
            }
            else
            {
                item = DataAccess.AccessDatabase.GetItem(config, itemId);
            }

            // insert paragraph tags around the text, if necessary
            if (item == null)
            {
                // A missing item returns null before the index entries are touched, so callers
                // must check for null.
                return null;
            }
            else
            {
                if (item.RequiresPTags)
                {
                    // Wrapping in a paragraph and turning every line break style into <br/> lets
                    // plain stored text render as HTML; "\r\n" is replaced first so a Windows line
                    // break yields one <br/>, not two.
                    item.ItemText = "<p>" + item.ItemText + "</p>";
                    item.ItemText = item.ItemText.Replace("\r\n", "<br/>").Replace("\n\r", "<br/>").Replace("\n", "<br/>").Replace("\r", "<br/>");
                    // Trailing line breaks become trailing <br/> tags inside the paragraph, so
                    // they are stripped here; each <br/> is 5 characters long.
                    while (item.ItemText.EndsWith("<br/>"))
                    {
                        item.ItemText = item.ItemText.Substring(0, item.ItemText.Length - 5);
                    }
                }
            }

            // The title is also stored as an index entry (UpdateItem adds it), so it is dropped
            // here so that callers see only the explicit index entries. The loop runs backwards so
            // RemoveAt does not skip the next element.
            for (int i = item.IndexEntries.Count - 1; i >= 0; i--)
            {
                if (item.IndexEntries[i] == item.ItemTitle)
                {
                    item.IndexEntries.RemoveAt(i);
                }
            }

            return item;
        }

        /// <summary>
        /// Get the links for a single item from the database.
        /// </summary>
        /// <param name="itemId">The ID of the item</param>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>The item itself.</returns>
        public static List<Model.Link> GetLinksForItem(int itemId, Model.ConfigurationValues config)
        {
            List<Model.Link> links;

            if (config.UseSql)
            {
                links = DataAccess.SqlDatabase.GetLinksForItem(itemId, config);
            }
            else
            {
                links = DataAccess.AccessDatabase.GetLinksForItem(itemId, config);
            }

            // specify how to display the links under the document library structure
            foreach (Model.Link link in links)
            {
                // Starts from the raw address so that every branch below only overrides it when a
                // rule applies.
                link.WebFormattedAddress = link.Address;

                if (link.WebLink)
                {
                    // A "doclib:" prefix (7 characters) names a document library file, served
                    // through the attachment page; a bare "doclib:" with nothing after it keeps
                    // its raw address.
                    if (link.Address.ToLower().StartsWith("doclib:") && link.Address.Length > 7)
                    {
                        link.WebFormattedAddress = "GetAttachment.aspx?f=" + link.Address.Substring(7);
                    }
                    else if (!link.Address.ToLower().StartsWith("http"))
                    {
                        link.WebFormattedAddress = "http://" + link.Address;
                    }

                    if (link.WebFormattedAddress.ToLower().StartsWith("http://solnetix") && link.WebFormattedAddress.Length > 15)
                    {
                        if (link.WebFormattedAddress.Substring(15, 1) == "?")
                        {
                            if (link.WebFormattedAddress.Length > 16)
                            {
                                link.WebFormattedAddress = "lis.aspx?search=" + link.WebFormattedAddress.Substring(16);
                            }
                        }
                        else
                        {
                            int id = 0;
                            // A non-numeric or zero tail leaves id at 0, and the address is then
                            // left untouched rather than pointing at item 0.
                            int.TryParse(link.WebFormattedAddress.Substring(15), out id);
                            if (id != 0)
                            {
                                link.WebFormattedAddress = "lis.aspx?id=" + id.ToString();
                            }
                        }
                    }
                }
                else
                {
                    // Non-web links are file paths.
                    link.WebFormattedAddress = ReformatDocumentLink(link.Address, config);
                }

                // Backslashes are turned into forward slashes and the result is HTML-encoded here,
                // so every branch above must produce unencoded text. This needs a live HttpContext
                // and fails outside a web request.
                link.WebFormattedAddress = System.Web.HttpContext.Current.Server.HtmlEncode(link.WebFormattedAddress.Replace("\\", "/"));
            }

            return links;
        }

        /// <summary>
        /// Prepares a physical file path for presentation as a hyperlink
        /// </summary>
        /// <param name="linkText">The physical file path</param>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>The reformatted file path</returns>
        public static string ReformatDocumentLink(string linkText, Model.ConfigurationValues config)
        {
            string returnValue = linkText;
            if (!linkText.ToLower().StartsWith("file:"))
            {
                returnValue = "file:///" + linkText;
            }

            foreach (KeyValuePair<string, string> replacement in config.DocumentLinkReplacements)
            {
                // Entries with an empty key are skipped, because replacing an empty string is not
                // meaningful.
                if (!string.IsNullOrEmpty(replacement.Key))
                {
                    // Replacements run in dictionary order on the accumulated text, so one
                    // replacement can affect the input to the next.
                    returnValue = Helpers.ReplaceAnyCase(returnValue, replacement.Key, replacement.Value);
                }
            }

            returnValue = returnValue.Replace("\\", "/");
            return returnValue;
        }

        /// <summary>
        /// Updates an item on the system with the supplied values.
        /// </summary>
        /// <param name="itemId">The ID of the item to update, or 0 if to insert a new item.</param>
        /// <param name="title">The title of the item.</param>
        /// <param name="reference">The local index reference of the item.</param>
        /// <param name="itemText">The primary text of the item.</param>
        /// <param name="searchTermsText">The secondary (search) terms of the item.</param>
        /// <param name="userId">The user ID of the current user.</param>
        /// <param name="reviewDate">The date the item was last reviewed.</param>
        /// <param name="popularity">The popularity of the item.</param>
        /// <param name="searchTerms">The secondary (search) terms of the item as a list.</param>
        /// <param name="links">The links to other content for the item.</param>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>The identifier of the new item or 0 if an update was successful.</returns>
        public static int UpdateItem(
            int itemId,
            string title,
            string reference,
            string itemText,
            string searchTermsText,
            string userId,
            DateTime reviewDate,
            string popularity,
            List<string> searchTerms,
            List<Model.LisLink> links,
            Model.ConfigurationValues config)
        {
            Model.LisEntry item = new Model.LisEntry();

            item.ItemId = itemId;
            item.ItemTitle = title;
            item.ItemRef = reference;
            item.ItemText = itemText;
            // The caller's searchTerms list is used as-is, so adding the title here also changes
            // the list the caller passed in.
            item.IndexEntries = searchTerms;
            // The title is always stored as an index entry; GetItem removes it again on read.
            item.IndexEntries.Add(title);
            item.Links = links;

            // Search terms are cut to the configured column length, e.g. with a length of 255, a
            // 300-character text keeps its first 255 characters.
            if (searchTermsText.Length > config.SearchTermsLength)
            {
                item.SearchTerms = searchTermsText.Substring(0, config.SearchTermsLength);
            }
            else
            {
                item.SearchTerms = searchTermsText;
            }

            if (itemId == 0)
            {
                item.WhenAdded = DateTime.Now;
                // slightly lazy, but valid. On insertion, WhenAdded must equal WhenLastChanged
                item.WhenLastChanged = item.WhenAdded;
            }
            else
            {
                item.WhenLastChanged = DateTime.Now;
            }

            item.ModifiedBy = userId;

            // DateTime.MinValue is the caller's signal for "no review date" and is stored as null.
            if (reviewDate == DateTime.MinValue)
            {
                item.ReviewDate = null;
            }
            else
            {
                item.ReviewDate = reviewDate;
            }

            // int.Parse throws on a null or non-numeric popularity, before anything is written.
            item.ItemPopularity = int.Parse(popularity);

            // Saved text is treated as HTML already, so GetItem will not wrap it again.
            item.RequiresPTags = false;

            if (config.UseSql)
            {
                // Only the SQL back end stores a plain-text search copy of the title and text; the
                // Access path leaves SearchTextOnly unset.
                item.SearchTextOnly = Helpers.GetSearchTextFromItemText(title + " " + itemText, config);

                // An id of 0 means insert, and the new id is returned; otherwise the item is
                // updated.
                if (itemId == 0)
                {
                    return DataAccess.SqlDatabase.InsertItem(config, item);
                }
                else
                {
                    return DataAccess.SqlDatabase.UpdateItem(config, item);
                }
            }
            else
            {
                if (itemId == 0)
                {
                    return DataAccess.AccessDatabase.InsertItem(config, item);
                }
                else
                {
                    return DataAccess.AccessDatabase.UpdateItem(config, item);
                }
            }
        }

        /// <summary>
        /// Deletes the specified item from the database.
        /// </summary>
        /// <param name="itemId">The identifier of the item to delete.</param>
        /// <param name="config">The configuration values for the system.</param>
        public static void DeleteItem(int itemId, Model.ConfigurationValues config)
        {
            if (config.UseSql)
            {
                DataAccess.SqlDatabase.DeleteItem(config, itemId);
            }
            else
            {
                DataAccess.AccessDatabase.DeleteItem(config, itemId);
            }
        }

        /// <summary>
        /// Deletes the entire database
        /// </summary>
        /// <param name="config">The configuration values for the system.</param>
        public static void DeleteAllData(Model.ConfigurationValues config)
        {
            if (config.UseSql)
            {
                DataAccess.SqlDatabase.DeleteAllData(config);
            }
            else
            {
                DataAccess.AccessDatabase.DeleteAllData(config);
            }
        }

        /// <summary>
        /// Checks whether the database is at the latest version.
        /// </summary>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>A boolean indicating whether or not the database is at the latest version.</returns>
        public static bool IsLatestDatabase(Model.ConfigurationValues config)
        {
            if (config.UseSql)
            {
                return DataAccess.SqlDatabase.IsLatestDatabase(config);
            }
            else
            {
                return DataAccess.AccessDatabase.IsLatestDatabase(config);
            }
        }

        /// <summary>
        /// Updates the database to the latest version available.
        /// </summary>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>If an error occurred, the message text, or an empty string is no error occurred.</returns>
        public static string UpdateToLatestDatabase(Model.ConfigurationValues config)
        {
            if (config.UseSql)
            {
                return DataAccess.SqlDatabase.UpdateToLatestDatabase(config);
            }
            else
            {
                return DataAccess.AccessDatabase.UpdateToLatestDatabase(config);
            }
        }

        /// <summary>
        /// Checks whether the current database can be updated to the latest version.
        /// </summary>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>A boolean indicating whether the current database can be updated.</returns>
        public static bool IsDatabaseUpdateable(Model.ConfigurationValues config)
        {
            if (config.UseSql)
            {
                return DataAccess.SqlDatabase.IsDatabaseUpdateable(config);
            }
            else
            {
                return DataAccess.AccessDatabase.IsDatabaseUpdateable(config);
            }
        }

        /// <summary>
        /// Makes the database synchronisable.
        /// </summary>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>If an error occurred, the message text, or an empty string is no error occurred.</returns>
        public static string MakeSynchronisable(Model.ConfigurationValues config)
        {
            if (config.UseSql)
            {
                return DataAccess.SqlDatabase.MakeSynchronisable(config);
            }
            else
            {
                throw new Exception("There is no facility to make an Access database synchronisable");
            }
        }

        /// <summary>
        /// Makes the database updateable.
        /// </summary>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>If an error occurred, the message text, or an empty string is no error occurred.</returns>
        public static string MakeUpdateable(Model.ConfigurationValues config)
        {
            if (config.UseSql)
            {
                return DataAccess.SqlDatabase.MakeUpdateable(config);
            }
            else
            {
                throw new Exception("There is no facility to make an Access database updateable");
            }
        }

        /// <summary>
        /// Goes through the whole database and recreates the search data for every item where the recreated search data differs
        /// from the previously stored search data.
        /// </summary>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>The number of rows that were updated.</returns>
        public static int RebuildSearchData(Model.ConfigurationValues config)
        {
            List<Model.LisEntry> items = new List<Model.LisEntry>();
            int rowsUpdated = 0;

            if (config.UseSql)
            {
                items = DataAccess.SqlDatabase.GetSearchData(config);
                foreach (Model.LisEntry item in items)
                {
                    string newSearchTextOnly = Helpers.GetSearchTextFromItemText(item.ItemTitle + " " + item.ItemText, config);
                    string newSearchTerms = UpdateSearchTerms(item, config);
                    // Rows are written only when the rebuilt terms or text differ, so the count
                    // covers just the changed items and repeat runs write nothing new.
                    if (!Helpers.AreSearchTermsTheSame(item.SearchTerms, newSearchTerms) || item.SearchTextOnly != newSearchTextOnly)
                    {
                        DataAccess.SqlDatabase.UpdateSearchData(item.ItemId, newSearchTextOnly, newSearchTerms, config);
                        rowsUpdated++;
                    }
                }
            }
            else
            {
                items = DataAccess.AccessDatabase.GetSearchData(config);
                foreach (Model.LisEntry item in items)
                {
                    string newSearchTerms = UpdateSearchTerms(item, config);
                    // Access rows have no search-text column, so only the terms are compared here,
                    // as plain strings.
                    if (item.SearchTerms != newSearchTerms)
                    {
                        DataAccess.AccessDatabase.UpdateSearchData(item.ItemId, newSearchTerms, config);
                        rowsUpdated++;
                    }
                }
            }

            return rowsUpdated;
        }

        /// <summary>
        /// Function to update the search terms.
        /// </summary>
        /// <param name="searchTerms">Input list of search terms</param>
        /// <param name="searchTermsFromTitle">List of terms parsed from item title.</param>
        /// <param name="txtSearchTerms">An out parameter to write the text of the search terms to.</param>
        /// <param name="config">The configuration settings for the system.</param>
        /// <returns>Returns a list of separated search terms.</returns>
        public static List<string> BuildSearchTerms(List<string> searchTerms, List<string> searchTermsFromTitle, System.Web.UI.WebControls.TextBox txtSearchTerms, Model.ConfigurationValues config)
        {
            List<string> results = new List<string>();

            // first weed out any terms that are already indexed (either explicitly or by the title)
            bool itemFound;
            // A term is dropped when a title word starts with it (already covered). When the term
            // instead starts with a title word, that shorter title word is removed and the term is
            // kept.
            for (int i = 0; i < searchTerms.Count; i++)
            {
                itemFound = false;
                // The loop runs backwards so RemoveAt on searchTermsFromTitle is safe. The
                // caller's list is changed, and the first match ends the scan.
                for (int j = searchTermsFromTitle.Count - 1; j >= 0; j--)
                {
                    if (searchTermsFromTitle[j].StartsWith(searchTerms[i]))
                    {
                        itemFound = true;
                        break;
                    }
                    else if (searchTerms[i].StartsWith(searchTermsFromTitle[j]))
                    {
                        // also remove the terms that are subsumed in new lengthier terms
                        searchTermsFromTitle.RemoveAt(j);
                        itemFound = false;
                        break;
                    }
                }

                if (!itemFound)
                {
                    results.Add(searchTerms[i]);
                }
            }

            if (txtSearchTerms != null)
            {
                // The text box shows only the explicit terms that survived, not those derived from
                // the title.
                txtSearchTerms.Text = Helpers.GetSeparatedList(results, ", ");
            }

            List<string> allTerms = new List<string>();

            foreach (string searchTermFromTitle in searchTermsFromTitle)
            {
                // The remaining title words go in first; merging is left to MergeWordIntoWordList,
                // and the result is sorted at the end.
                Helpers.MergeWordIntoWordList(allTerms, searchTermFromTitle);
            }

            foreach (string term in results)
            {
                List<string> extractedTerms = Helpers.ParseTermsFromString(term, ' ', config);
                foreach (string extractedTerm in extractedTerms)
                {
                    Helpers.MergeWordIntoWordList(allTerms, extractedTerm);
                }
            }

            allTerms.Sort();
            return allTerms;
        }

        /// <summary>
        /// Function to update the search terms.
        /// </summary>
        /// <param name="entry">Input item</param>
        /// <param name="config">The configuration settings for the system.</param>
        /// <returns>Returns the search terms for the item as a string.</returns>
        public static string UpdateSearchTerms(Model.LisEntry entry, Model.ConfigurationValues config)
        {
            List<string> searchTermsFromTitle = Helpers.ParseTermsFromString(entry.ItemTitle, ' ', config);

            List<string> allTerms = BuildSearchTerms(entry.IndexEntries, searchTermsFromTitle, null, config);
            string newSearchTerms = Helpers.GetSeparatedList(allTerms, " ");

            // This is the same length cap that UpdateItem applies to the user-entered terms.
            if (newSearchTerms.Length > config.SearchTermsLength)
            {
                return newSearchTerms.Substring(0, config.SearchTermsLength);
            }
            else
            {
                return newSearchTerms;
            }
        }
    }
}
