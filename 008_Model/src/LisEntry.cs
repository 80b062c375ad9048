/*
 * Carries one entry's full content: identity, title, reference, text, search terms, timestamps,
 * popularity, index entries, links and excluded groups.
 */
using System;
using System.Collections.Generic;

namespace Model
{
    public class LisEntry
    {
        #region Constructors


        public LisEntry()
        {
            // RequiresPTags starts true, so it must be cleared explicitly for entries that do not
            // need it.
            RequiresPTags = true;
        }


        #endregion

        #region Properties


        public Int32 ItemId { get; set; }
        public string ItemTitle { get; set; }
        public string ItemRef { get; set; }
        public string ItemText { get; set; }
        public string SearchTerms { get; set; }
        public DateTime WhenAdded { get; set; }
        public DateTime WhenLastChanged { get; set; }
        public string ModifiedBy { get; set; }
        /// <summary>
        /// Nullable, so an entry may have no review date.
        /// </summary>
        public DateTime? ReviewDate { get; set; }
        /// <summary>
        /// Stored as a plain int here, unlike the Enums.Popularity value in SearchResult.
        /// </summary>
        public int ItemPopularity { get; set; }
        public bool RequiresPTags { get; set; }
        public string SearchTextOnly { get; set; }
        public List<string> IndexEntries { get; set; }
        public List<LisLink> Links { get; set; }
        public List<string> ExcludedGroups { get; set; }


        #endregion

    }
}
