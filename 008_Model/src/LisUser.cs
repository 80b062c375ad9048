/*
 * Holds a user's id, password and the group that user belongs to.
 */
namespace Model
{
    public class LisUser
    {

        #region Properties


        public string UserId { get; set; }
        public string Password { get; set; }
        public LisGroup BelongsTo { get; set; }


        #endregion

    }
}
