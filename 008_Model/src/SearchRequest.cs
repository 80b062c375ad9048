/*
 * Bundles a search's description, ordering clause, type, new search string and search-all flag.
 */
namespace Model
{
    public class SearchRequest
    {
        public string ProblemDescription { get; set; }
        public string OrderByClause { get; set; }
        public string SearchType { get; set; }
        public string NewSearchString { get; set; }
        public bool SearchingAll { get; set; }

    }
}
