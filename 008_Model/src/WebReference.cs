/*
 * Ties a URL to an item id, item title and sequence number.
 */
namespace Model
{
    public class WebReference
    {
        public string Url { get; set; }
        public int ItemId { get; set; }
        public string ItemTitle { get; set; }
        public int SequenceNumber {get; set; }

    }
}
