/*
 * Tracks the current web user and that user's access, and sends user, group and hidden-item
 * maintenance to the SQL or the Access data store, as config.UseSql chooses. The session key
 * "CurrentUser" holds the AccessToken that AllowAccess writes, LogOut clears, and GetAccessToken
 * and IsUserLoggedOn read. The "LoggedOut" key marks an ended session so GetLocalAccessToken can
 * tell when a page is posted again afterwards. A user or group change that succeeds (its message
 * is null or empty) is followed by ConfigLogic.GetConfigurationValues(true); ChangeUser does this
 * only for maintenance users. Hides are stored as item and group pairs, and SetGroupHides brings
 * them in line with a requested list.
 */
using System;
using System.Collections.Generic;
using System.Web;
using DataAccess;
using Model;
using System.Web.UI;
using static Model.Enums;

namespace Logic
{
    /// <summary>
    /// Stateless apart from the ASP.NET session and view state, which are reached through
    /// HttpContext.Current and the StateBag passed in.
    /// </summary>
    public static class AccessLogic
    {
        /// <summary>
        /// Returns the session token if there is one, or else a new anonymous token that is not
        /// stored in the session. With WebValidationRequired the anonymous user gets noaccess.
        /// Otherwise the user gets webuser and the group of the first DefaultGroupList entry whose
        /// key is empty or appears in the request URL, ignoring case; for example, key "sales"
        /// matches ".../Sales/Default.aspx".
        /// </summary>
        public static AccessToken GetAccessToken(ConfigurationValues config)
        {
            AccessToken accessToken = null;
            // Any exception while reading the session, such as when there is no current context or
            // session, is swallowed, and an anonymous token is built instead.
            try
            {
                accessToken = (AccessToken)HttpContext.Current.Session["CurrentUser"];
            }
            catch
            {
            }

            if (accessToken == null)
            {
                accessToken = new AccessToken();
                accessToken.UserId = "Anonymous";
                if (config.WebValidationRequired)
                {
                    accessToken.AccessLevel = AccessLevel.noaccess;
                }
                else
                {
                    // If no entry matches, the anonymous web user keeps a null group.
                    accessToken.Group = null;
                    foreach (KeyValuePair<string, string> entry in config.DefaultGroupList)
                    {
                        // An empty key matches every URL, so the break stops any entries after it
                        // from being tried.
                        if (entry.Key == string.Empty ||
                            HttpContext.Current.Request.Url.AbsoluteUri.ToLower().Contains(entry.Key.ToLower()))
                        {
                            // GetGroup returns null when config.GroupsDefined is false, so Group
                            // can still be null here.
                            accessToken.Group = GetGroup(entry.Value, config);
                            break;
                        }
                    }
                    accessToken.AccessLevel = AccessLevel.webuser;
                }
            }
            return accessToken;
        }

        /// <summary>
        /// Reads the token from the page's view state, not from the session. If LogOut has set the
        /// LoggedOut flag and AllowAccess has not cleared it since, ErrorLogic.InternalError is
        /// first called with backafterlogout.
        /// </summary>
        public static AccessToken GetLocalAccessToken(StateBag viewstate)
        {
            if (HttpContext.Current.Session["LoggedOut"] != null)
            {
                ErrorLogic.InternalError(InternalErrorCode.backafterlogout);
            }

            // Gives null when the view state holds no token.
            return (AccessToken)viewstate["CurrentUser"];
        }

        /// <summary>
        /// True only when a token is stored in the session; any exception while reading the session
        /// gives false.
        /// </summary>
        public static bool IsUserLoggedOn()
        {
            try
            {
                return HttpContext.Current.Session["CurrentUser"] != null;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Configured LisUsers are checked first, comparing the id without regard to case and the
        /// password exactly; a match gives maintenanceuser, even if the same id is also in the
        /// database. Otherwise the chosen database decides between webuser and noaccess.
        /// </summary>
        public static AccessLevel IsIdPasswordValid(string userId, string password, ConfigurationValues config)
        {
            foreach (var user in config.LisUsers)
            {
                if (user.UserId.ToLower() == userId.ToLower() && user.Password == password)
                    return AccessLevel.maintenanceuser;
            }

            return config.UseSql ?
                (SqlDatabase.IsIdPasswordValid(userId, password, config) ? AccessLevel.webuser : AccessLevel.noaccess)
                :
                (AccessDatabase.IsIdPasswordValid(userId, password, config) ? AccessLevel.webuser : AccessLevel.noaccess);
        }

        /// <summary>
        /// Replaces the session token and clears LoggedOut, so GetLocalAccessToken no longer
        /// reports a return after logout.
        /// </summary>
        public static void AllowAccess(string userId, AccessLevel accessLevel, LisGroup group)
        {
            var accessToken = new AccessToken();
            accessToken.UserId = userId;
            accessToken.AccessLevel = accessLevel;
            accessToken.Group = group;
            HttpContext.Current.Session["CurrentUser"] = accessToken;
            HttpContext.Current.Session["LoggedOut"] = null;
        }

        /// <summary>
        /// With the token gone, IsUserLoggedOn returns false and GetAccessToken builds an anonymous
        /// token.
        /// </summary>
        public static void LogOut()
        {
            HttpContext.Current.Session["CurrentUser"] = null;
            HttpContext.Current.Session["LoggedOut"] = true;  // Use the existence of this "LoggedOut" session variable in an attempt to detect a stale page request.
        }

        /// <summary>
        /// After the store is updated, ConfigLogic.GetConfigurationValues(true) is called
        /// unconditionally, as it is after the other successful user and group changes.
        /// </summary>
        public static void ChangePassword(string userId, string password, ConfigurationValues config)
        {
            if (config.UseSql)
                SqlDatabase.ChangePassword(userId, password, config);
            else
                AccessDatabase.ChangePassword(userId, password, config);
            ConfigLogic.GetConfigurationValues(true);
        }

        /// <summary>
        /// getMaintenanceUsers is passed through unchanged to whichever store config.UseSql
        /// selects.
        /// </summary>
        public static List<LisUser> GetUserList(bool getMaintenanceUsers, ConfigurationValues config)
        {
            return config.UseSql ?
                SqlDatabase.GetLisUsers(config, getMaintenanceUsers) :
                AccessDatabase.GetLisUsers(config, getMaintenanceUsers);
        }

        /// <summary>
        /// Applies the checks in this order and returns false at the first that fails: minimum
        /// length; not made only of asterisks and whitespace; mixed case if required; at least one
        /// character that Helpers.IsAlphanumeric rejects, if required.
        /// </summary>
        public static bool IsPasswordSecure(string password, ConfigurationValues config)
        {
            if (password.Length < config.MinimumPasswordLength)
                return false;

            // For example, "********" becomes all spaces, trims to empty and is refused, whatever
            // its length.
            if (string.IsNullOrEmpty(password.Replace('*', ' ').Trim()))
                return false;

            if (config.IsMixedCasePasswordMandatory)
            {
                // A password without letters, such as "12345678", equals both its lower-case and
                // upper-case forms, so it fails this check too.
                if (password.ToLower() == password || password.ToUpper() == password)
                    return false;
            }

            if (config.IsSpecialCharacterInPasswordMandatory)
            {
                bool specialCharacterFound = false;
                foreach (char ch in password)
                {
                    if (!Helpers.IsAlphanumeric(ch))
                    {
                        specialCharacterFound = true;
                        break;
                    }
                }
                if (!specialCharacterFound)
                    return false;
            }
            return true;
        }

        /// <summary>
        /// The user id is stored upper-cased. A store exception is turned into a message instead of
        /// being rethrown. A null or empty result means success and triggers the configuration
        /// reload.
        /// </summary>
        public static string AddUser(string userId, string password, string groupId, bool isMaintenanceUser, ConfigurationValues config)
        {
            string errorMsg;
            try
            {
                errorMsg = config.UseSql ?
                    SqlDatabase.AddLisUser(userId.ToUpper(), password, groupId, isMaintenanceUser, config)
                    :
                    AccessDatabase.AddLisUser(userId.ToUpper(), password, groupId, isMaintenanceUser, config);
            }
            catch (Exception ex)
            {
                return "Problem adding a new user.  Error is: " + ex.Message;
            }
            if (string.IsNullOrEmpty(errorMsg))
                ConfigLogic.GetConfigurationValues(true);
            return errorMsg;
        }

        /// <summary>
        /// Unlike AddUser and ChangeUser, the id is passed to the store as given, not upper-cased.
        /// </summary>
        public static string DeleteUser(string userId, bool isMaintenanceUser, ConfigurationValues config)
        {
            string errorMsg;
            try
            {
                errorMsg = config.UseSql ?
                    SqlDatabase.DeleteLisUser(userId, isMaintenanceUser, config)
                    :
                    AccessDatabase.DeleteLisUser(userId, isMaintenanceUser, config);
            }
            catch (Exception ex)
            {
                return "Problem deleting a user.  Error is: " + ex.Message;
            }
            if (string.IsNullOrEmpty(errorMsg))
                ConfigLogic.GetConfigurationValues(true);
            return errorMsg;
        }
        /// <summary>
        /// changedId is passed unchanged while the new userId is upper-cased. After success the
        /// configuration is reloaded only when isMaintenanceUser is true.
        /// </summary>
        public static string ChangeUser(string changedId, string userId, string password, string groupId, bool isMaintenanceUser, ConfigurationValues config)
        {
            string errorMsg;
            try
            {
                errorMsg = config.UseSql ?
                    SqlDatabase.ChangeLisUser(changedId, userId.ToUpper(), password, groupId, isMaintenanceUser, config)
                    :
                    AccessDatabase.ChangeLisUser(changedId, userId.ToUpper(), password, groupId, isMaintenanceUser, config);
            }
            catch (Exception ex)
            {
                return "Problem adding a user.  Error is: " + ex.Message;
            }
            if (string.IsNullOrEmpty(errorMsg))
            {
                if (isMaintenanceUser)
                    ConfigLogic.GetConfigurationValues(true);
            }
            return errorMsg;
        }
        /// <summary>
        /// Returns null without calling either store when config.GroupsDefined is false;
        /// GetGroupForUser follows the same rule.
        /// </summary>
        public static LisGroup GetGroup(string groupId, ConfigurationValues config)
        {
            if (!config.GroupsDefined)
                return null;
            return config.UseSql ?
                SqlDatabase.GetGroup(groupId, config) :
                AccessDatabase.GetGroup(groupId, config);
        }
        public static LisGroup GetGroupForUser(string userId, ConfigurationValues config)
        {
            if (!config.GroupsDefined)
                return null;
            return config.UseSql ?
                SqlDatabase.GetGroupForUser(userId, config) :
                AccessDatabase.GetGroupForUser(userId, config);
        }
        /// <summary>
        /// Group additions, deletions and changes share the user pattern: exceptions become a
        /// message, and only an empty result reloads the configuration.
        /// </summary>
        public static string AddGroup(LisGroup group, ConfigurationValues config)
        {
            string errorMsg;
            try
            {
                errorMsg = config.UseSql ?
                    SqlDatabase.AddGroup(group, config)
                    :
                    AccessDatabase.AddGroup(group, config);
            }
            catch (Exception ex)
            {
                return "Problem adding a group.  Error is: " + ex.Message;
            }
            if (string.IsNullOrEmpty(errorMsg))
                ConfigLogic.GetConfigurationValues(true);
            return errorMsg;
        }
        public static string DeleteGroup(string groupId, ConfigurationValues config)
        {
            string errorMsg;
            try
            {
                errorMsg = config.UseSql ?
                    SqlDatabase.DeleteGroup(groupId, config)
                    :
                    AccessDatabase.DeleteGroup(groupId, config);
            }
            catch (Exception ex)
            {
                return "Problem deleting a group.  Error is: " + ex.Message;
            }
            if (string.IsNullOrEmpty(errorMsg))
                ConfigLogic.GetConfigurationValues(true);
            return errorMsg;
        }
        public static string ChangeGroup(LisGroup group, ConfigurationValues config)
        {
            string errorMsg;
            try
            {
                errorMsg = config.UseSql ?
                    SqlDatabase.ChangeGroup(group, config)
                    :
                    AccessDatabase.ChangeGroup(group, config);
            }
            catch (Exception ex)
            {
                return "Problem changing a group.  Error is: " + ex.Message;
            }
            if (string.IsNullOrEmpty(errorMsg))
                ConfigLogic.GetConfigurationValues(true);
            return errorMsg;
        }
        public static List<LisUser> GetGroupMembers(string groupId, ConfigurationValues config)
        {
            return config.UseSql ?
                SqlDatabase.GetGroupMembers(groupId, config) :
                AccessDatabase.GetGroupMembers(groupId, config);
        }
        public static List<LisHide> GetGroupHideList(ConfigurationValues config)
        {
            return config.UseSql ?
                SqlDatabase.GetGroupHideList(config) :
                AccessDatabase.GetGroupHideList(config);
        }
        public static List<LisEntry> GetGroupHides(string groupId, ConfigurationValues config)
        {
            return config.UseSql ?
                SqlDatabase.GetGroupHides(groupId, config) :
                AccessDatabase.GetGroupHides(groupId, config);
        }
        /// <summary>
        /// Returns an empty list when groups are not defined, which SetGroupHides then treats as
        /// having no earlier hides.
        /// </summary>
        public static List<string> GetHideGroups(int itemId, ConfigurationValues config)
        {
            if (!config.GroupsDefined)
                return new List<string>();

            return config.UseSql ?
                SqlDatabase.GetHideGroups(itemId, config) :
                AccessDatabase.GetHideGroups(itemId, config);
        }
        /// <summary>
        /// Earlier hides are loaded unless addingItem is true. Requested groups already hidden are
        /// kept, new ones are added, and earlier ones not requested are deleted. Example: earlier
        /// {A,B} and requested {B,C} add C, keep B and delete A.
        /// </summary>
        public static void SetGroupHides(int itemId, List<string> hideGroups, bool addingItem, ConfigurationValues config)
        {
            var previousHideGroups = new List<string>();
            if (!addingItem)
                previousHideGroups = GetHideGroups(itemId, config);

            // Add new group hides...
            foreach (string groupId in hideGroups)
            {
                if (previousHideGroups.Contains(groupId))
                {
                    // Taking out each matched group leaves only the hides that are no longer
                    // wanted for the delete loop below.
                    previousHideGroups.Remove(groupId);
                }
                else
                {
                    if (config.UseSql)
                        SqlDatabase.AddGroupHide(itemId, groupId, config);
                    else
                        AccessDatabase.AddGroupHide(itemId, groupId, config);
                }
            }
            // Remove hides not already processed...
            foreach (string groupId in previousHideGroups)
            {
                if (config.UseSql)
                    SqlDatabase.DeleteGroupHide(itemId, groupId, config);
                else
                    AccessDatabase.DeleteGroupHide(itemId, groupId, config);
            }
        }
        public static void AddGroupHide(int itemId, string groupId, ConfigurationValues config)
        {
            if (config.UseSql)
                SqlDatabase.AddGroupHide(itemId, groupId, config);
            else
                AccessDatabase.AddGroupHide(itemId, groupId, config);
        }
        public static void DeleteGroupHide(int itemId, string groupId, ConfigurationValues config)
        {
            if (config.UseSql)
                SqlDatabase.DeleteGroupHide(itemId, groupId, config);
            else
                AccessDatabase.DeleteGroupHide(itemId, groupId, config);
        }
        /// <summary>
        /// True when the text contains a semicolon, colon, single quote or double quote; any other
        /// character is allowed.
        /// </summary>
        public static bool HasInvalidCharactersForGroup(string groupText)
        {
            return groupText.Contains(";") || groupText.Contains(":") || groupText.Contains("'") ||
                groupText.Contains("\"");
        }
    }
}
