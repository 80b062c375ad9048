/*
 * Serializable record of a user's identity, access level and optional group.
 */
using System;

namespace Model
{
    [Serializable]
    public class AccessToken
    {
        #region Constructors


        public AccessToken() : base()
        {
            // A new token has no group, so any code that reads Group must allow for null.
            Group = null;
        }

        #endregion

        #region Properties


        public string UserId { get; set; }
        public Enums.AccessLevel AccessLevel { get; set; }
        public LisGroup Group { get; set; }

        #endregion

    }
}
