/*
 * Serializable description of a user group: its id, its description and four Show flags. It can be
 * filled all at once through the full constructor, or one property at a time after the empty
 * constructor.
 */
using System;

namespace Model
{
    [Serializable]
    public class LisGroup
    {
        #region Methods

        public LisGroup()
        {
        }

        /// <summary>
        /// Each argument maps directly onto the property of the same name, and no check is made for
        /// null or empty ids.
        /// </summary>
        public LisGroup(
            string groupId, 
            string groupDescription,
            bool showMore, 
            bool showSoftKeys, 
            bool showLogin, 
            bool showChangePassword)
        {
           GroupId = groupId;
           GroupDescription = groupDescription;
           ShowMore = showMore;
           ShowSoftKeys = showSoftKeys;
           ShowLogin = showLogin;
           ShowChangePassword = showChangePassword;
        }

        #endregion

        #region Properties


        public string GroupId { get; set; }
        public string GroupDescription { get; set; }
        public bool ShowMore { get; set; }
        public bool ShowSoftKeys { get; set; }
        public bool ShowLogin { get; set; }
        public bool ShowChangePassword { get; set; }


        #endregion

    }
}
