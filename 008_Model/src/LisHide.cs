/*
 * Pairs an item id with a group id, and can be built empty or with both values at once.
 */
namespace Model
{
    public class LisHide
    {
        #region Methods

        public LisHide()
        {
        }

        public LisHide(
            int itemId, 
            string groupId)
        {
           ItemId = itemId;
           GroupId = groupId;
        }

        #endregion

        #region Properties


        public int ItemId { get; set; }
        public string GroupId { get; set; }


        #endregion

    }
}
