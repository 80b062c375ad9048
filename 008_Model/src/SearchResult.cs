/*
 * Holds one search hit: the entry's core fields plus the index entry that matched.
 */
using System;

namespace Model
{
    public class SearchResult
    {

        #region Properties


        public Int32 ItemId { get; set; }
        public string ItemTitle { get; set; }
        public string ItemRef { get; set; }
        public string ItemText { get; set; }
        public DateTime WhenAdded { get; set; }
        public DateTime WhenLastChanged { get; set; }
        public DateTime? ReviewDate { get; set; }
        /// <summary>
        /// Typed as Enums.Popularity, whereas LisEntry stores popularity as a plain int.
        /// </summary>
        public Enums.Popularity ItemPopularity { get; set; }
        public bool RequiresPTags { get; set; }
        public string MatchingIndexEntry { get; set; }


        #endregion

    }
}
