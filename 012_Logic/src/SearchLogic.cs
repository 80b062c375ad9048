using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Logic
{
    /// <summary>
    /// This class handles all rules of behaviour for validating search requests and returning search results.
    /// </summary>
    public static class SearchLogic
    {
        /// <summary>
        /// Parses the search terms from general user text
        /// </summary>
        /// <param name="searchText">User text to parse search terms from</param>
        /// <param name="sortOrder">The sort order for the results, alphabetical (A) or date (D).</param>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>Search string and any problem description as a result structure.</returns>
        public static Model.SearchRequest ParseSearchText(string searchText, string sortOrder, Model.ConfigurationValues config)
        {
            Model.SearchRequest result = new Model.SearchRequest();
            result.ProblemDescription = string.Empty;
            result.SearchingAll = false;

            result.NewSearchString = searchText.Trim();
            if (result.NewSearchString == string.Empty)
            {
                result.ProblemDescription = "You must enter some text to search for";
                return result;
            }
            else
            {
                // "*all" (case-insensitive) lists every item, skips all filtering and sorts by
                // title.
                if (result.NewSearchString.ToLower() == "*all")
                {
                    result.SearchingAll = true;
                    result.OrderByClause = "ORDER BY [ItemTitle]";
                    return result;
                }
                else
                {
                    string searchString = searchText.Trim();
                    result.NewSearchString = string.Empty;

                    // remove all characters user might have entered which are not allowed - eg, ; () ==
                    // - is allowed as a prefix to remove search terms from the results.
                    int searchLength = searchString.Length - 1;
                    for (int i = 0; i <= searchLength; i++)
                    {
                        // Only spaces and alphanumerics are kept. A "-" is kept only when an
                        // alphanumeric follows it, as an exclude prefix, e.g. "tax -vat;" becomes
                        // "tax -vat".
                        if (searchString.Substring(i, 1) == " " || Helpers.IsAlphanumeric(searchString.Substring(i, 1).ToCharArray()[0]))
                        {
                            result.NewSearchString = result.NewSearchString + searchString.Substring(i, 1);
                        }
                        else if (searchString.Substring(i, 1) == "-" && i != searchString.Length - 1 && Helpers.IsAlphanumeric(searchString.Substring(i + 1, 1).ToCharArray()[0]))
                        {
                            result.NewSearchString = result.NewSearchString + searchString.Substring(i, 1);
                        }
                    }

                    // pad the search string with 1 space at beginning and 1 space at the end to allow matching with, for instance, an appropriate stop word
                    result.NewSearchString = " " + result.NewSearchString + " ";

                    // now parse out all of the stop words inside the search string
                    foreach (string stopWord in config.StopList)
                    {
                        // Pass 1 removes an excluded stop word such as " -the "; pass 2 removes
                        // the plain word. The excluded form must go first, or " the " would never
                        // match inside " -the ".
                        for (int j = 1; j < 3; j++)
                        {
                            bool stopWordFound = true;
                            string stopString;
                            if (j == 1)
                            {
                                // there is an implied space at the beginning if you've added a minus to a search term
                                stopString = " -" + stopWord.ToLower() + " ";
                            }
                            else
                            {
                                stopString = " " + stopWord.ToLower() + " ";
                            }

                            while (stopWordFound)
                            {
                                int stopLocation = result.NewSearchString.ToLower().IndexOf(stopString);
                                if (stopLocation >= 0)
                                {
                                    // Replace removes every copy of the matched text, and the
                                    // match is swapped for one space so the words beside it stay
                                    // apart. The loop then repeats, because touching matches like
                                    // " a a " share a space and are only caught on a later pass.
                                    result.NewSearchString = result.NewSearchString.Replace(result.NewSearchString.Substring(stopLocation, stopString.Length), " ");
                                }
                                else
                                {
                                    stopWordFound = false;
                                }
                            }
                        }
                    }

                    // there may be some double spaces around or within search terms after this
                    while (result.NewSearchString.IndexOf("  ") >= 0)
                    {
                        result.NewSearchString = result.NewSearchString.Replace("  ", " ");
                    }

                    result.NewSearchString = result.NewSearchString.Trim();

                    // check that we've not trimmmed the request to nothing
                    if (result.NewSearchString == string.Empty)
                    {
                        result.ProblemDescription = "After removing punctuation and short words (that we do not index), there is no text to search for";
                        return result;
                    }

                    // "R" orders by date; any other value orders by title, both after popularity.
                    if (sortOrder == "R")
                    {
                        result.OrderByClause = "ORDER BY [Popularity],[WhenLastChanged] Desc";
                    }
                    else
                    {
                        result.OrderByClause = "ORDER BY [Popularity],[ItemTitle]";
                    }

                    return result;
                }
            }
        }

        /// <summary>
        /// Parses the search terms from general user text when doing an A to Z search
        /// </summary>
        /// <param name="searchText">User text to parse search terms from</param>
        /// <param name="sortOrder">The sort order for the results, alphabetical (A) or date (D).</param>
        /// <param name="useSql">Which type of SQL is being used - MS-SQL or ISAM.</param>
        /// <returns>Search string and any problem description as a result structure.</returns>
        public static Model.SearchRequest ParseAZSearchText(string searchText, string sortOrder, bool useSql)
        {
            Model.SearchRequest result = new Model.SearchRequest();
            result.ProblemDescription = string.Empty;

            result.NewSearchString = searchText.Trim();
            if (result.NewSearchString == string.Empty)
            {
                result.ProblemDescription = "You must enter some text to search for";
                return result;
            }
            else
            {
                string searchString = searchText.Trim();
                result.NewSearchString = string.Empty;

                // remove all characters user might have entered which are not alphanumeric
                for (int i = 0; i <= searchString.Length - 1; i++)
                {
                    if (searchString.Substring(i, 1) == " " || Helpers.IsAlphanumeric(searchString.Substring(i, 1).ToCharArray()[0]))
                    {
                        result.NewSearchString = result.NewSearchString + searchString.Substring(i, 1);
                    }
                }

                if (result.NewSearchString.Trim() == string.Empty)
                {
                    result.ProblemDescription = "After removing punctuation, there is no text to search for";
                    return result;
                }

                if (sortOrder == "R")
                {
                    if (useSql)
                    {
                        // The same ordering is given in each SQL dialect, CASE for SQL Server and
                        // IIf for Access. The entry equal to the title sorts first within each
                        // item.
                        result.OrderByClause = "ORDER BY [Popularity],[WhenLastChanged] Desc, [ItemTitle], LIIndexEntry.ItemId, CASE WHEN [IndexEntry]=[ItemTitle] THEN 'A' ELSE 'Z' END";
                    }
                    else
                    {
                        result.OrderByClause = "ORDER BY [Popularity],[WhenLastChanged] Desc, [ItemTitle], LIIndexEntry.ItemId, IIf([IndexEntry]=[ItemTitle],'A','Z')";
                    }
                }
                else
                {
                    if (useSql)
                    {
                        result.OrderByClause = "ORDER BY [Popularity], [ItemTitle], LIIndexEntry.ItemId, CASE WHEN [IndexEntry]=[ItemTitle] THEN 'A' ELSE 'Z' END";
                    }
                    else
                    {
                        result.OrderByClause = "ORDER BY [Popularity], [ItemTitle], LIIndexEntry.ItemId, IIf([IndexEntry]=[ItemTitle],'A','Z')";
                    }
                }

                return result;
            }
        }

        /// <summary>
        /// Parses the search terms from general user text when doing a last change/review date search.
        /// </summary>
        /// <param name="searchText">User text to parse search terms from</param>
        /// <param name="sortOrder">The sort order for the results, alphabetical (A) or date (D).</param>
        /// <returns>Search string and any problem description as a result structure.</returns>
        public static Model.SearchRequest ParseDateSearchText(string searchText, string sortOrder)
        {
            Model.SearchRequest result = new Model.SearchRequest();
            result.ProblemDescription = string.Empty;

            result.NewSearchString = searchText.Trim();
            if (result.NewSearchString == string.Empty)
            {
                result.ProblemDescription = "You must enter a date for this type of search";
                return result;
            }
            else
            {
                DateTime dt = DateTime.MinValue;
                // The date is parsed with the current culture and then normalised to a fixed "d
                // MMMM yyyy" text.
                if (!DateTime.TryParse(result.NewSearchString, out dt))
                {
                    result.ProblemDescription = "You have entered an invalid date";
                    return result;
                }
                else
                {
                    result.NewSearchString = dt.ToString("d MMMM yyyy");

                    // SearchType is set by the caller after this; GetSearchResults orders a
                    // review-date ("R") search by review date.
                    if (result.SearchType == "R")
                    {
                        result.OrderByClause = "ORDER BY [ReviewDate]";
                    }
                    else
                    {
                        result.OrderByClause = "ORDER BY [WhenLastChanged]";
                    }
                    return result;
                }
            }
        }

        /// <summary>
        /// Parses the local index reference from user input, if appropriate.
        /// </summary>
        /// <param name="searchText">User text to parse search terms from</param>
        /// <param name="sortOrder">The sort order for the results, alphabetical (A) or date (D).</param>
        /// <returns>Search string and any problem description as a result structure.</returns>
        public static Model.SearchRequest ParseSingleSearchTerm(string searchText, string sortOrder)
        {
            Model.SearchRequest result = new Model.SearchRequest();
            result.ProblemDescription = string.Empty;

            result.NewSearchString = searchText.Trim();
            if (result.NewSearchString == string.Empty)
            {
                result.ProblemDescription = "You must enter at least part of a local index reference for this type of search";
                return result;
            }
            else
            {
                result.OrderByClause = "ORDER BY [ItemRef], [ItemTitle]";
                return result;
            }
        }

        /// <summary>
        /// Finds the list of items matching the user's search request for the specified type of search.
        /// </summary>
        /// <param name="searchType">The type of search being performed; general, A to Z, review date, last change date or single item from a URL.</param>
        /// <param name="searchRequest">The search terms to look for.</param>
        /// <param name="accessToken">The user's access token rights for the system.</param>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>The list of matching items.</returns>
        public static List<Model.SearchResult> GetSearchResults(string searchType, Model.SearchRequest searchRequest, Model.AccessToken accessToken, Model.ConfigurationValues config)
        {
            List<Model.SearchResult> results = new List<Model.SearchResult>();
            if (searchType == "R")
            {
                searchRequest.OrderByClause = "ORDER BY [ReviewDate]";
            }
            if (config.UseSql)
            {
                switch (searchType)
                {
                    case "A":
                        results = ParseResults(DataAccess.SqlDatabase.GetAZSearchResults(searchRequest, accessToken, config), config);
                        break;
                    default:
                        results = ParseResults(DataAccess.SqlDatabase.GetSearchResults(searchRequest, accessToken, config), config);
                        break;
                }
            }
            else
            {
                switch (searchType)
                {
                    case "A":
                        results = ParseResults(DataAccess.AccessDatabase.GetAZSearchResults(searchRequest, accessToken, config), config);
                        break;
                    default:
                        results = ParseResults(DataAccess.AccessDatabase.GetSearchResults(searchRequest, accessToken, config), config);
                        break;
                }
            }

            // Search types starting with "~" are not logged.
            if (!searchType.StartsWith("~"))
            {
                LogLogic.LogAction(searchType, searchRequest.NewSearchString, results.Count, accessToken, config);
            }

            return results;
        }

        /// <summary>
        /// Gets the specified item for single item display.
        /// </summary>
        /// <param name="itemId">The identifier of the item to look for.</param>
        /// <param name="accessToken">The user's access token rights for the system.</param>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>The matching item in a list.</returns>
        public static List<Model.SearchResult> GetSingleItemForDisplay(int itemId, Model.AccessToken accessToken, Model.ConfigurationValues config)
        {
            if (config.UseSql)
            {
                return ParseResults(DataAccess.SqlDatabase.GetSearchResult(itemId, accessToken, config), config);
            }
            else
            {
                return ParseResults(DataAccess.AccessDatabase.GetSearchResult(itemId, accessToken, config), config);
            }
        }

        /// <summary>
        /// Validates any hide tags that the user has inserted into LIS items' text
        /// </summary>
        /// <param name="itemText">The text of the item</param>
        /// <returns>A string indicating what is wrong with the tags, or an empty string is everything is OK.</returns>
        public static string ValidateHideTags(string itemText)
        {
            int startPos = 0;
            // The tag opening is matched without its closing "]" because group names follow inside
            // the tag, e.g. "[HideFrom g1 g2]".
            int tagStartIndex = itemText.ToLower().IndexOf(@"[hidefrom", startPos);
            while (tagStartIndex >= 0)
            {
                int tagEndIndex = itemText.ToLower().IndexOf(@"]", tagStartIndex);
                startPos = tagEndIndex;
                if (tagEndIndex < 0)
                {
                    return @"The item's text has a '[HideFrom' tag that does not have a closing ']'.";
                }
                else
                {
                    int endTokenIndex = itemText.ToLower().IndexOf(@"[/hidefrom]", startPos);
                    if (endTokenIndex < 0)
                    {
                        return @"The item's text contains a '[HideFrom]' tag that doesn't have a matching '[/HideFrom]' tag.";
                    }
                    else
                    {
                        int nestedTagStartIndex = itemText.ToLower().IndexOf(@"[hidefrom", startPos);
                        // Nesting is rejected: another opening tag before this block's closing tag
                        // is an error.
                        if (nestedTagStartIndex >= 0 && nestedTagStartIndex < endTokenIndex)
                        {
                            return @"The item's text contains a '[HideFrom]' tag that is nested between another '[HideFrom]' tage and its '[/HideFrom]' tag.";
                        }
                        else if (endTokenIndex + 12 > itemText.Length)
                        {
                            return string.Empty;
                        }
                        else
                        {
                            startPos = endTokenIndex + 11;
                            tagStartIndex = itemText.ToLower().IndexOf(@"[hidefrom", startPos);
                        }
                    }
                }
            }
            return string.Empty;
        }

        internal static string RemoveHideTags(string itemText)
        {
            // A token with no group matches no tag, so all enclosed text is kept and only the tag
            // markup is removed.
            Model.AccessToken at = new Model.AccessToken();
            at.Group = null;
            return ParseHideTags(itemText, at);
        }

        internal static string ReplaceSolnetixLink(string itemText, int start, string replacement)
        {
            int end = start;
            // The link ends at a quote, an apostrophe or ">", or at the end of the text, which
            // suits links inside HTML attributes.
            while (end < itemText.Length && itemText.Substring(end, 1) != "\"" && itemText.Substring(end, 1) != "'" && itemText.Substring(end, 1) != ">")
            {
                end = end + 1;
            }

            return itemText.Remove(start, end - start).Insert(start, replacement);
        }

        /// <summary>
        /// Performs the post-production of the search results.
        /// </summary>
        /// <param name="searchResults">The total list of search results, as yet unfinished.</param>
        /// <param name="config">The configuration values for the system.</param>
        /// <returns>The list of fully complete and parsed search results.</returns>
        private static List<Model.SearchResult> ParseResults(List<Model.SearchResult> searchResults, Model.ConfigurationValues config)
        {
            foreach (Model.SearchResult item in searchResults)
            {
                while (item.ItemText.ToLower().Contains("http://solnetix"))
                {
                    item.ItemText = ReplaceNextSolnetixLink(item.ItemText);
                }

                // Parse Hide unless tags containing this Item Groups Access Token.
                item.ItemText = ParseHideTags(item.ItemText, AccessLogic.GetAccessToken(config));

                if (item.RequiresPTags)
                {
                    item.ItemText = "<p>" + item.ItemText + "</p>";
                    item.ItemText = item.ItemText.Replace("\r\n", "<br/>").Replace("\n\r", "<br/>").Replace("\n", "<br/>").Replace("\r", "<br/>");
                    while (item.ItemText.EndsWith("<br/>"))
                    {
                        item.ItemText = item.ItemText.Substring(0, item.ItemText.Length - 5);
                    }
                }
            }
            return searchResults;
        }

        /// <summary>
        /// Finds the next Solnetix link in the item's text and replaces it with a reference to this system.
        /// </summary>
        /// <param name="itemText">The text of the item in which to replace links.</param>
        /// <returns>The item text, with the link replaced.</returns>
        private static string ReplaceNextSolnetixLink(string itemText)
        {
            int link = itemText.ToLower().IndexOf(@"http://solnetix?");
            if (link >= 0)
            {
                // Fewer than 18 characters from the link start to the end of the text becomes "#".
                // The search term itself begins 16 characters in.
                if (itemText.Length - link < 18)
                {
                    return ReplaceSolnetixLink(itemText, link, "#");
                }

                string solnetixSearchTerm = GetSolnetixSearchTerm(itemText, link + 16);
                return ReplaceSolnetixLink(itemText, link, "LIS.aspx?search=" + solnetixSearchTerm);
            }
            else
            {
                link = itemText.ToLower().IndexOf(@"http://solnetix");
                if (itemText.Length - link < 17)
                {
                    return ReplaceSolnetixLink(itemText, link, "#");
                }

                // The id is read from the digits right after the 15-character prefix; if there are
                // none, it is 0.
                int solnetixLinkId = GetSolnetixItemId(itemText, link + 15);
                return ReplaceSolnetixLink(itemText, link, "LIS.aspx?id=" + solnetixLinkId);
            }
        }

        /// <summary>
        /// Checks for the occurrence of any "Hide if..." tags in the text and, depending on whether the logged-on user is in the specified group, hides that text.
        /// </summary>
        /// <param name="itemText">The text of the item inside which</param>
        /// <param name="accessToken">The user's access token rights for the system.</param>
        /// <returns>The item's text, with any hide-if tags filtered out.</returns>
        private static string ParseHideTags(string itemText, Model.AccessToken accessToken)
        {
            StringBuilder result = new StringBuilder();

            int startPos = 0;
            int tagStartIndex = itemText.ToLower().IndexOf(@"[hidefrom", startPos);
            while (tagStartIndex >= 0)
            {
                if (startPos != tagStartIndex)
                {
                    result.Append(itemText.Substring(startPos, tagStartIndex - startPos));
                }

                int tagEndIndex = itemText.ToLower().IndexOf(@"]", tagStartIndex);
                startPos = tagEndIndex;
                if (tagEndIndex < 0)
                {
                    // error - no trailing ]
                    return result.ToString();
                }

                // "[hidefrom" is 9 characters, so the group list is the text between it and "]",
                // lower-cased and split on spaces.
                string tagValue = itemText.ToLower().Substring(tagStartIndex + 9, tagEndIndex - tagStartIndex - 9);
                string[] groupValues = tagValue.Split(' ');
                bool matchesGroup = false;
                foreach (string groupValue in groupValues)
                {
                    if (groupValue.Trim() != string.Empty)
                    {
                        if (accessToken.Group != null && groupValue.Trim() == accessToken.Group.GroupId.ToLower())
                        {
                            matchesGroup = true;
                            break;
                        }
                    }
                }

                int endTokenIndex = itemText.ToLower().IndexOf(@"[/hidefrom]", startPos);

                // Without a closing tag, everything after the opening tag is treated as the hidden
                // block.
                if (endTokenIndex < 0)
                {
                    // error - no ending tag
                    if (!matchesGroup)
                    {
                        result.Append(itemText.Substring(tagEndIndex + 1));
                    }

                    return result.ToString();
                }
                else
                {
                    if (!matchesGroup)
                    {
                        // only users outside the specified group see the enclosed text
                        result.Append(itemText.Substring(tagEndIndex + 1, endTokenIndex - tagEndIndex - 1));
                    }

                    if (endTokenIndex + 12 > itemText.Length)
                    {
                        return result.ToString();
                    }

                    // Scanning resumes just after the 11-character closing tag.
                    startPos = endTokenIndex + 11;
                    tagStartIndex = itemText.ToLower().IndexOf(@"[hidefrom", startPos);
                }
            }

            // Whatever text follows the last block is kept unchanged.
            result.Append(itemText.Substring(startPos));
            return result.ToString();
        }

        /// <summary>
        /// Gets the search term for a Solnetix link.
        /// </summary>
        /// <param name="itemText">The text of the LIS item.</param>
        /// <param name="start">The location in the text to start looking for the parameter.</param>
        /// <returns>The solnetix search term</returns>
        private static string GetSolnetixSearchTerm(string itemText, int start)
        {
            string solnetixSearchTerm = string.Empty;
            for (int i = start; i < itemText.Length && itemText.Substring(i, 1) != "\"" && itemText.Substring(i, 1) != "'" && itemText.Substring(i, 1) != ">"; i++)
            {
                solnetixSearchTerm = solnetixSearchTerm + itemText.Substring(i, 1);
            }

            return solnetixSearchTerm;
        }

        /// <summary>
        /// Gets the item identifier for an individual Solnetix link.
        /// </summary>
        /// <param name="itemText">The text of the LIS item.</param>
        /// <param name="start">The location in the text to start looking for the parameter.</param>
        /// <returns>The solnetix item identifier.</returns>
        private static int GetSolnetixItemId(string itemText, int start)
        {
            int pos = start;
            int solnetixItemId = 0;
            for (; pos < itemText.Length && Helpers.IsNumeric(itemText.Substring(pos, 1).ToCharArray()[0]); pos++)
            {
                // Digits are built up one at a time, e.g. "305" gives 3, 30 and then 305; there is
                // no overflow check for long digit runs.
                solnetixItemId = (solnetixItemId * 10) + int.Parse(itemText.Substring(pos, 1));
            }

            return solnetixItemId;
        }
    }
}
