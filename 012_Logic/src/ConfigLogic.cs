/*
 * Builds the application's ConfigurationValues from web.config app settings, an XML configuration
 * file and the database, caches the result, and offers diagnostic checks on the files and folders
 * it depends on. GetConfigurationValues is the entry point. It returns the cached object unless a
 * reload is forced; otherwise it loads the XML file, lets PopulateConfigurationValues fill the
 * file- and database-derived values, then adds the stop list fallback, group lists, attachment
 * limits and access rules before saving to the cache. Each early null return follows an internal
 * error report through ErrorLogic and skips caching, so the next call tries again. The Test*
 * methods return human-readable status messages, and every database call picks the SQL or Access
 * data layer from config.UseSql.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Text;
using System.Web;
using System.Xml;
using System.IO;

using Model;
using static Model.Enums;
using DataAccess;

namespace Logic
{
    public static class ConfigLogic
    {
        /// <summary>
        /// Passes catchDatabaseError as false, so database exceptions raised while loading
        /// propagate to the caller.
        /// </summary>
        public static ConfigurationValues GetConfigurationValues(bool forceReload)
        {
            return GetConfigurationValues(forceReload, false);
        }

        /// <summary>
        /// catchDatabaseError lets a caller still receive a configuration when database queries
        /// throw; the affected values then keep their defaults, e.g. AvailableGroups stays an empty
        /// list.
        /// </summary>
        public static ConfigurationValues GetConfigurationValues(bool forceReload, bool catchDatabaseError)
        {
            ConfigurationValues config;
            // A cached object is returned as-is; forceReload skips the cache and always rebuilds
            // and replaces it.
            if (!forceReload)
            {
                config = CacheData.GetConfigurationData();
                if (config != null)
                {
                    return config;
                }
            }

            // The ConfigurationFile app setting overrides the default LocalInformation.config,
            // which MapPath resolves relative to the current request, so a live HTTP request is
            // needed here.
            string configurationLocation = ConfigurationManager.AppSettings["ConfigurationFile"];
            if (String.IsNullOrEmpty(configurationLocation))
            {
                configurationLocation = HttpContext.Current.Server.MapPath("LocalInformation.config");
            }
            XmlDocument configurationFile = LoadConfigurationFile(configurationLocation);
            if (configurationFile == null)
            {
                return null;
            }

            config = PopulateConfigurationValues(configurationFile, catchDatabaseError);
            if (config == null)
            {
                return null;
            }

            // A stopList node in the main file takes precedence. Only when it is absent is the
            // MaintenanceConfigurationFile setting consulted, and a maintenance file that is named
            // but fails to load aborts the whole load.
            if (config.StopList == null)
            {
                string maintenanceFile = ConfigurationManager.AppSettings["MaintenanceConfigurationFile"];
                if (!String.IsNullOrEmpty(maintenanceFile))
                {
                    XmlDocument maintenanceConfigurationFile = LoadConfigurationFile(maintenanceFile);
                    if (maintenanceConfigurationFile == null)
                    {
                        return null;
                    }
                    config.StopList = GetStopListConfiguration(maintenanceConfigurationFile.DocumentElement);
                }
            }
            // If neither file defines a stop list, an empty list is used so that
            // Helpers.RemoveStopListWords can iterate it without a null check.
            if (config.StopList == null)
            {
                config.StopList = new List<String>();
            }

            // Extends the list created in PopulateConfigurationValues with pairs from the
            // DocumentLinkReplacements app setting, so the pair read from the XML file stays
            // first.
            config.DocumentLinkReplacements.AddRange(ParseValuePairs("DocumentLinkReplacements", false));

            // ConnectionString is assigned in PopulateConfigurationValues only when web.config
            // supplies one; on the XML database path this check depends on what
            // AccessDatabase.TryDBOpen left in config.
            if (String.IsNullOrEmpty(config.ConnectionString))
            {
                ErrorLogic.InternalError(InternalErrorCode.missingConnectionString);
                return null;
            }

            // Set before the try block so that, when a database error is swallowed,
            // AvailableGroups is an empty list rather than null.
            config.AvailableGroups = new List<LisGroup>();

            try
            {
                // Precedence: any non-empty ForceSecure value forces validation on; otherwise any
                // non-empty AllowAnonymous turns it off; otherwise the database decides whether
                // web users exist. The values are not parsed, so "false" still counts as set.
                if (!String.IsNullOrEmpty(ConfigurationManager.AppSettings["ForceSecure"]))
                {
                    config.WebValidationRequired = true;
                }
                else if (!String.IsNullOrEmpty(ConfigurationManager.AppSettings["AllowAnonymous"]))
                {
                    config.WebValidationRequired = false;
                }
                else if (config.UseSql)
                {
                    config.WebValidationRequired = SqlDatabase.AreWebUsersAvailable(config);
                }
                else
                {
                    config.WebValidationRequired = AccessDatabase.AreWebUsersAvailable(config);
                }

                if (config.UseSql)
                {
                    config.AvailableGroups = SqlDatabase.GetGroupList(config);
                }
                else
                {
                    config.AvailableGroups = AccessDatabase.GetGroupList(config);
                }
            }
            catch
            {
                // With catchDatabaseError true, a failure here keeps whatever was assigned before
                // it, e.g. WebValidationRequired may be set while AvailableGroups stays empty.
                if (!catchDatabaseError)
                {
                    throw;
                }
            }
            // All four lists start empty so they are never null, and they are filled from app
            // settings only when config.GroupsDefined is true.
            config.DefaultGroupList = new List<KeyValuePair<String, String>>();
            config.AlternateHelpPageList = new List<KeyValuePair<String, String>>();
            config.AlternateSearchPageHelpList = new List<KeyValuePair<String, String>>();
            config.AlternateSplashTextList = new List<KeyValuePair<String, String>>();
            if (config.GroupsDefined)
            {
                config.DefaultGroupList = ParseValuePairs("DefaultGroupList", false);
                config.AlternateHelpPageList = ParseValuePairs("AlternateHelpPageList", false);
                // The search help and splash lists are parsed with treatAsHtml true, so bracketed
                // markup in their values becomes HTML tags; the group and help-page lists are
                // taken literally.
                config.AlternateSearchPageHelpList = ParseValuePairs("AlternateSearchPageHelpList", true);
                config.AlternateSplashTextList = ParseValuePairs("AlternateSplashTextList", true);
            }

            // Defaults to 2 when the setting is absent; TryParse writes 0 to the out variable when
            // the text does not parse, so "two" gives 0.
            int maximumAttachmentSize = 2;
            string sizeText = ConfigurationManager.AppSettings["MaximumAttachmentSize"];
            if (!String.IsNullOrEmpty(sizeText))
            {
                Int32.TryParse(sizeText, out maximumAttachmentSize);
            }
            config.MaximumAttachmentSize = maximumAttachmentSize;

            // The default extension list applies only when the app setting is missing or empty; a
            // configured list replaces it entirely.
            config.AllowedAttachmentExtensions = GetConfigurationList("AllowedAttachmentExtensionList", "pdf|xls|xlsx|doc|docx|ppt|pptx|txt|bmp|jpg|jpeg|png|gif|zip");

            // Caching happens only after every step above has succeeded, so a null return leaves
            // any earlier cache entry as it was.
            CacheData.SaveConfigurationData(config);

            return config;
        }

        /// <summary>
        /// Only index lookup buttons with NumberOfDaysForNew of 1 or more can be highlighted. Their
        /// parameter is parsed as a search, and the selected data layer is queried with that search
        /// and the day count. A parse that sets ProblemDescription gives false without touching the
        /// database.
        /// </summary>
        public static Boolean HighlightSoftButton(ButtonConfig buttonConfig, ConfigurationValues config)
        {
            if (buttonConfig.Action != ButtonAction.indexLookup || buttonConfig.NumberOfDaysForNew < 1)
            {
                return false;
            }

            SearchRequest search = SearchLogic.ParseSearchText(buttonConfig.ActionParameter, "R", config);
            if (!String.IsNullOrEmpty(search.ProblemDescription))
            {
                return false;
            }

            if (config.UseSql)
            {
                return SqlDatabase.HighlightSoftButton(search, config, buttonConfig.NumberOfDaysForNew);
            }
            else
            {
                return AccessDatabase.HighlightSoftButton(search, config, buttonConfig.NumberOfDaysForNew);
            }
        }

        /// <summary>
        /// Returns the path of the main configuration file, resolved the same way as in
        /// GetConfigurationValues, and puts TestFile's message in result and its outcome in
        /// isValid.
        /// </summary>
        public static String TestConfigFile(out String result, out Boolean isValid)
        {
            isValid = false;
            string configurationLocation = ConfigurationManager.AppSettings["ConfigurationFile"];
            if (String.IsNullOrEmpty(configurationLocation))
            {
                configurationLocation = HttpContext.Current.Server.MapPath("LocalInformation.config");
            }
            result = TestFile(configurationLocation, true, out isValid);
            return configurationLocation;
        }

        /// <summary>
        /// configurationFilePath is the main configuration file; when it has a stopList node, the
        /// maintenance file is reported as not needed, mirroring the precedence in
        /// GetConfigurationValues. Otherwise the file named by MaintenanceConfigurationFile is
        /// checked as XML, and a missing setting counts as valid.
        /// </summary>
        public static String TestMaintenanceConfigFile(String configurationFilePath, out String result, out Boolean isValid)
        {
            XmlDocument configurationFile = LoadConfigurationFile(configurationFilePath);
            if (GetBoolConfigurationValue(configurationFile.DocumentElement, "stopList"))
            {
                isValid = true;
                result = "Not tested";
                return "Not needed, stop list is provided in the main configuration file";
            }

            string configurationLocation = ConfigurationManager.AppSettings["MaintenanceConfigurationFile"];
            if (String.IsNullOrEmpty(configurationLocation))
            {
                isValid = true;
                result = "Not tested";
                return "Not provided in web.config";
            }
            result = TestFile(configurationLocation, true, out isValid);
            return configurationLocation;
        }

        /// <summary>
        /// TestWriteability returns an empty string on success and an error text otherwise; passing
        /// true means a failure to delete the test file is also reported.
        /// </summary>
        public static String TestLogDirectory(String logDirectory)
        {
            String result = TestWriteability(logDirectory, true);
            return String.IsNullOrEmpty(result) ? "Folder appears to be valid" : result;
        }

        /// <summary>
        /// Returns the database file path found in the connection string, or an explanatory text
        /// when none is found, and puts the check outcome in result. The file is checked for
        /// existence only, not as XML, and then its folder is tested for write access.
        /// </summary>
        public static String TestDatabaseFile(String connectionString, out String result)
        {
            string[] connectionStringBits = connectionString.Split(';');
            string databaseFile = String.Empty;
            foreach (string bit in connectionStringBits)
            {
                // Spaces are removed and case is lowered before matching, so "Data Source=" and
                // "DATASOURCE=" both match; the first matching segment wins.
                if (bit.Replace(" ", String.Empty).ToLower().StartsWith("datasource=") && bit.Length > 14)
                {
                    // Takes the text after the first '=', so "Data Source=D:\lis.mdb" yields
                    // "D:\lis.mdb".
                    databaseFile = bit.Substring(bit.IndexOf('=') + 1).Trim();
                    break;
                }
            }

            Boolean datafileValid;
            if (String.IsNullOrEmpty(databaseFile))
            {
                result = "Not tested";
                return "Unable to determine file path from connection string: " + connectionString;
            }

            // When the file check fails, result keeps TestFile's failure message and nothing is
            // written to the folder.
            result = TestFile(databaseFile, false, out datafileValid);
            if (!datafileValid)
            {
                return databaseFile;
            }

            // The writeability result overwrites the file message; an empty string from
            // TestWriteability means both checks passed.
            result = TestWriteability(Path.GetDirectoryName(databaseFile), true);
            result = String.IsNullOrEmpty(result) ? "File appears to be valid" : result;
            return databaseFile;
        }

        public static string ListDatabaseProviders()
        {
            return AccessDatabase.ListDatabaseProviders();
        }

        /// <summary>
        /// Returns whatever status text the data layer chosen by config.UseSql produces.
        /// </summary>
        public static String TryDatabaseOpen(ConfigurationValues config)
        {
            if (config.UseSql)
            {
                return SqlDatabase.TryDatabaseOpen(config);
            }
            else
            {
                return AccessDatabase.TryDatabaseOpen(config);
            }
        }

        public static string GetConnectionTimeout(ConfigurationValues config)
        {
            if (config.UseSql)
            {
                return SqlDatabase.GetConnectionTimeout(config);
            }
            else
            {
                return AccessDatabase.GetConnectionTimeout(config);
            }
        }

        /// <summary>
        /// Returns the value of the first pair whose key is empty or equals the token's group id,
        /// so order matters: with [("", "a"), ("G1", "b")] a G1 user gets "a". Maintenance users
        /// always get defaultValue, and a token with no group matches only empty keys.
        /// </summary>
        public static string FindGroupMatch(AccessToken accessToken, List<KeyValuePair<String, String>> groupList, String defaultValue)
        {
            if (accessToken.AccessLevel == AccessLevel.maintenanceuser)
            {
                return defaultValue;
            }

            string accessTokenGroupId = accessToken.Group == null ? String.Empty : accessToken.Group.GroupId;
            foreach (KeyValuePair<String, String> groupPair in groupList)
            {
                if (groupPair.Key == String.Empty || groupPair.Key == accessTokenGroupId)
                {
                    return groupPair.Value;
                }
            }
            return defaultValue;
        }

        /// <summary>
        /// Reports missingConfigurationFile or invalidConfigurationFile through ErrorLogic and returns null
        /// in either case.
        /// </summary>
        private static XmlDocument LoadConfigurationFile(String configurationFilePath)
        {
            XmlDocument configurationFile = new XmlDocument();
            // A null XmlResolver stops the loader from fetching external DTDs or entities
            // referenced by the file.
            configurationFile.XmlResolver = null;

            // Existence is checked first so a missing file reports missingConfigurationFile; only
            // XmlException is caught, so other errors from Load, such as access denied, propagate.
            if (!File.Exists(configurationFilePath))
            {
                ErrorLogic.InternalError(InternalErrorCode.missingConfigurationFile);
                return null;
            }

            try
            {
                configurationFile.Load(configurationFilePath);
            }
            catch (System.Xml.XmlException)
            {
                ErrorLogic.InternalError(InternalErrorCode.invalidConfigurationFile);
                return null;
            }
            return configurationFile;
        }

        /// <summary>
        /// Overload that lets database exceptions propagate.
        /// </summary>
        private static ConfigurationValues PopulateConfigurationValues(XmlDocument configurationFile)
        {
            return PopulateConfigurationValues(configurationFile, false);
        }

        /// <summary>
        /// Fills the values that come from web.config and the XML document, works out the database
        /// connection, and reads the database-derived flags and users. Returns null, after an
        /// internal error report, when no connection can be determined; most other missing settings
        /// fall back to defaults.
        /// </summary>
        private static ConfigurationValues PopulateConfigurationValues(XmlDocument configurationFile, Boolean catchDatabaseError)
        {
            ConfigurationValues config = new ConfigurationValues();

            // The default toolbar puts one group per line with items separated by '|'; a non-empty
            // app setting replaces it whole.
            config.EditorToolbar = ConfigurationManager.AppSettings["EditorToolbar"];
            if (String.IsNullOrEmpty(config.EditorToolbar))
            {
                config.EditorToolbar = "Bold|Italic|Underline|Strike|-|Subscript|Superscript|-|RemoveFormat" + Environment.NewLine +
                    "NumberedList|BulletedList|-|Outdent|Indent|-|Blockquote|-|JustifyLeft|JustifyCenter|JustifyRight" + Environment.NewLine +
                    "Cut|Copy|Paste|PasteText|PasteFromWord|-|Undo|Redo" + Environment.NewLine + "/" + Environment.NewLine +
                    "Table|HorizontalRule|SpecialChar" + Environment.NewLine + "Link|Unlink" + Environment.NewLine +
                    "Format|TextColor|BGColor" + Environment.NewLine + "Find|Replace|-|SelectAll|-|SpellChecker" + Environment.NewLine +
                    "ShowBlocks|About";
            }

            config.EditorFormatTags = ConfigurationManager.AppSettings["EditorFormatTags"];
            if (String.IsNullOrEmpty(config.EditorFormatTags))
            {
                config.EditorFormatTags = "p;h1;h2;h3";
            }

            config.EditorTemplates = String.Empty;
            // Templates are used only when EditorTemplatesFiles is set; EditorTemplates then
            // defaults to "lis", otherwise it stays empty.
            config.EditorTemplatesFiles = ConfigurationManager.AppSettings["EditorTemplatesFiles"];
            if (!String.IsNullOrEmpty(config.EditorTemplatesFiles))
            {
                config.EditorTemplates = ConfigurationManager.AppSettings["EditorTemplates"];
                if (String.IsNullOrEmpty(config.EditorTemplates))
                {
                    config.EditorTemplates = "lis";
                }
            }

            // Any non-empty UseSql value selects SQL, so "false" or "0" does too; every later
            // database call branches on this flag.
            config.UseSql = !String.IsNullOrEmpty(ConfigurationManager.AppSettings["UseSql"]);

            // A LocalInformationSystem connection string in web.config wins over the XML
            // databaseName and databaseDirectory nodes.
            if (ConfigurationManager.ConnectionStrings["LocalInformationSystem"] != null && !String.IsNullOrEmpty(ConfigurationManager.ConnectionStrings["LocalInformationSystem"].ToString()))
            {
                config.ConnectionStringDialogue = "Determined from web.config";
                config.ConnectionString = ConfigurationManager.ConnectionStrings["LocalInformationSystem"].ToString();
                if (config.ConnectionString.Contains("|ApplicationFolder|"))
                {
                    // The token becomes the physical folder of LIS.aspx: if MapPath gives
                    // "C:\site\LIS.aspx", removing "LIS.aspx" leaves "C:\site\", so
                    // "|ApplicationFolder|db\lis.mdb" becomes "C:\site\db\lis.mdb".
                    config.ConnectionString = config.ConnectionString.Replace("|ApplicationFolder|", HttpContext.Current.Server.MapPath("LIS.aspx").Replace("LIS.aspx", String.Empty));
                }
            }
            else
            {
                // The XML fallback only locates an Access database file, so SQL mode without a
                // web.config connection string stops here.
                if (config.UseSql)
                {
                    ErrorLogic.InternalError(InternalErrorCode.missingSqlConnectionString);
                    return null;
                }

                XmlNode databaseName = configurationFile.DocumentElement.SelectSingleNode("databaseName");
                if (databaseName == null || String.IsNullOrEmpty(databaseName.InnerText))
                {
                    ErrorLogic.InternalError(InternalErrorCode.missingDatabaseNameNode);
                    return null;
                }
                string databaseFileName = databaseName.InnerText;

                string databaseDirectoryEntry;
                XmlNode databaseDirectory = configurationFile.DocumentElement.SelectSingleNode("databaseDirectory");
                // Without a databaseDirectory node the file is expected in the application's
                // Database folder, e.g. databaseName "lis.mdb" maps "Database\lis.mdb" through
                // MapPath.
                if (databaseDirectory == null || String.IsNullOrEmpty(databaseDirectory.InnerText))
                {
                    databaseDirectoryEntry = HttpContext.Current.Server.MapPath(Path.Combine("Database", databaseFileName));
                }
                else
                {
                    databaseDirectoryEntry = Path.Combine(configurationFile.DocumentElement.SelectSingleNode("databaseDirectory").InnerText, databaseFileName);
                }
                // The connection details for this path are left to AccessDatabase.TryDBOpen, which
                // receives config.
                AccessDatabase.TryDBOpen(databaseDirectoryEntry, config);
            }
            try
            {
                // Needs the connection settings worked out above, so it must come after them; with
                // catchDatabaseError a failure leaves IsDatabaseUpdateable at its default.
                config.IsDatabaseUpdateable = ItemLogic.IsDatabaseUpdateable(config);
            }
            catch
            {
                if (!catchDatabaseError)
                {
                    throw;
                }
            }

            // A missing or empty logDirectory node falls back to the LogDirectory folder mapped
            // from the request.
            config.LogDirectory = GetConfigurationValue(configurationFile.DocumentElement, "logDirectory");
            if (String.IsNullOrEmpty(config.LogDirectory))
            {
                config.LogDirectory = HttpContext.Current.Server.MapPath("LogDirectory");
            }

            // The first replacement pair comes from the XML nodes, and either side is an empty
            // string when its node is missing; GetConfigurationValues later appends the
            // app-setting pairs after it.
            config.DocumentLinkReplacements = new List<KeyValuePair<string, string>>();
            config.DocumentLinkReplacements.Add(new KeyValuePair<String, String>(
                GetConfigurationValue(configurationFile.DocumentElement, "documentURLTextToReplace"),
                GetConfigurationValue(configurationFile.DocumentElement, "documentURLReplacingText")));

            // These defaults apply unless PasswordValidationString has at least three characters.
            config.MinimumPasswordLength = 6;
            config.IsMixedCasePasswordMandatory = true;
            config.IsSpecialCharacterInPasswordMandatory = true;

            string passwordValidationString = ConfigurationManager.AppSettings["PasswordValidationString"];
            // The format is two flag characters followed by a length. A first character "n" drops
            // the mixed-case rule, a second "n" drops the special-character rule, and the rest is
            // the minimum length. So "ny8" gives mixed case off, special characters on and a
            // minimum of 8, while "yy" is too short and leaves all defaults.
            if (!String.IsNullOrEmpty(passwordValidationString) && passwordValidationString.Length >= 3)
            {
                if (passwordValidationString.Substring(0, 1).ToLower() == "n")
                {
                    config.IsMixedCasePasswordMandatory = false;
                }
                if (passwordValidationString.Substring(1, 1).ToLower() == "n")
                {
                    config.IsSpecialCharacterInPasswordMandatory = false;
                }
                int passwordLength = 6;
                // Length text that does not parse yields 0, because TryParse zeroes the out value
                // on failure.
                Int32.TryParse(passwordValidationString.Substring(2), out passwordLength);
                config.MinimumPasswordLength = passwordLength;
            }

            config.IgnoreUpdates = !String.IsNullOrEmpty(ConfigurationManager.AppSettings["IgnoreUpdates"]);
            // Full-text search is always suppressed on Access, and on SQL only when
            // SuppressFTSearch is set.
            config.SuppressFTSearch = (!config.UseSql || !String.IsNullOrEmpty(ConfigurationManager.AppSettings["SuppressFTSearch"]));
            config.SuppressChangePassword = !String.IsNullOrEmpty(ConfigurationManager.AppSettings["SuppressChangePassword"]);

            config.BureauName = GetConfigurationValue(configurationFile.DocumentElement, "BureauName");

            // The node's presence is what counts, not its text.
            config.HideDocReferences = GetBoolConfigurationValue(configurationFile.DocumentElement, "hideDocReferences");

            // Each button is null when its node is missing or its action is not recognised.
            config.SoftButtonA = GetSoftButtonConfiguration(configurationFile.DocumentElement, "softButtonA");
            config.SoftButtonB = GetSoftButtonConfiguration(configurationFile.DocumentElement, "softButtonB");

            // Null here when the main file has no stopList node, which is the signal
            // GetConfigurationValues uses to try the maintenance file.
            config.StopList = GetStopListConfiguration(configurationFile.DocumentElement);

            try
            {
                if (config.UseSql)
                {
                    config.LisUsers = SqlDatabase.GetLisUsers(config, true);
                }
                else
                {
                    config.LisUsers = AccessDatabase.GetLisUsers(config, true);
                }
            }
            catch
            {
                // With catchDatabaseError true, a failed user lookup leaves LisUsers at its
                // initial value and the configuration is still returned.
                if (!catchDatabaseError)
                {
                    throw;
                }
            }

            return config;
        }

        /// <summary>
        /// nodeName is an XPath relative to the given node; a missing node gives an empty string,
        /// so callers never receive null from it.
        /// </summary>
        private static String GetConfigurationValue(XmlNode configurationFile, String nodeName)
        {
            if (configurationFile.SelectSingleNode(nodeName) == null)
            {
                return String.Empty;
            }
            return configurationFile.SelectSingleNode(nodeName).InnerText;
        }

        /// <summary>
        /// Only tests that the node exists:
        /// "&lt;hideDocReferences&gt;false&lt;/hideDocReferences&gt;" still yields true.
        /// </summary>
        private static Boolean GetBoolConfigurationValue(XmlNode configurationFile, String nodeName)
        {
            return (configurationFile.SelectSingleNode(nodeName) != null);
        }

        /// <summary>
        /// A missing node and text that does not parse as an integer both give 0.
        /// </summary>
        private static int GetIntConfigurationValue(XmlNode configurationFile, String nodeName)
        {
            if (configurationFile.SelectSingleNode(nodeName) == null)
            {
                return 0;
            }
            int returnValue = 0;
            Int32.TryParse(configurationFile.SelectSingleNode(nodeName).InnerText, out returnValue);
            return returnValue;
        }

        /// <summary>
        /// The action text is matched case-insensitively against three phrases; any other or
        /// missing action discards the whole button by returning null. A missing numberOfDaysForNew
        /// gives 0, which HighlightSoftButton treats as never highlight.
        /// </summary>
        private static ButtonConfig GetSoftButtonConfiguration(XmlNode configurationFile, String buttonName)
        {
            if (!GetBoolConfigurationValue(configurationFile, buttonName))
            {
                return null;
            }
            XmlNode buttonConfiguration = configurationFile.SelectSingleNode(buttonName);
            ButtonConfig buttonConfig = new ButtonConfig();
            buttonConfig.Caption = GetConfigurationValue(buttonConfiguration, "caption");
            buttonConfig.Tooltip = GetConfigurationValue(buttonConfiguration, "tooltip");
            buttonConfig.ActionParameter = GetConfigurationValue(buttonConfiguration, "parameter");
            buttonConfig.NumberOfDaysForNew = GetIntConfigurationValue(buttonConfiguration, "numberOfDaysForNew");

            switch (GetConfigurationValue(buttonConfiguration, "action").ToLower())
            {
                case "index lookup":
                    buttonConfig.Action = ButtonAction.indexLookup;
                    break;
                case "web lookup":
                    buttonConfig.Action = ButtonAction.webLookup;
                    break;
                case "document lookup":
                    buttonConfig.Action = ButtonAction.documentLookup;
                    break;
                default:
                    return null;
            }

            return buttonConfig;
        }

        /// <summary>
        /// A missing stopList node gives null, while a stopList node with no stop children gives an
        /// empty list; GetConfigurationValues relies on this difference to decide whether to read
        /// the maintenance file.
        /// </summary>
        private static List<String> GetStopListConfiguration(XmlNode configurationFile)
        {
            List<String> stopList = new List<String>();
            if (!GetBoolConfigurationValue(configurationFile, "stopList"))
            {
                return null;
            }

            foreach (XmlNode stopWordNode in configurationFile.SelectSingleNode("stopList").SelectNodes("stop"))
            {
                stopList.Add(stopWordNode.InnerText);
            }
            return stopList;
        }

        /// <summary>
        /// Splits the setting, or defaultValue when the setting is missing or empty, on '|',
        /// trimming each item and dropping blanks: " pdf | |doc" gives "pdf" and "doc".
        /// </summary>
        private static List<String> GetConfigurationList(String settingName, String defaultValue)
        {
            List<String> itemList = new List<String>();
            string itemText = ConfigurationManager.AppSettings[settingName];
            if (String.IsNullOrEmpty(itemText))
            {
                itemText = defaultValue;
            }

            string[] items = itemText.Split('|');
            foreach (String item in items)
            {
                if (item.Trim() != String.Empty)
                {
                    itemList.Add(item.Trim());
                }
            }
            return itemList;
        }

        /// <summary>
        /// Reads alternating keys and values separated by '|'; a missing or empty setting gives an
        /// empty list.
        /// </summary>
        private static List<KeyValuePair<String, String>> ParseValuePairs(String settingName, Boolean treatAsHtml)
        {
            List<KeyValuePair<String, String>> valuePairs = new List<KeyValuePair<String, String>>();
            string valueText = ConfigurationManager.AppSettings[settingName];

            if (!String.IsNullOrEmpty(valueText))
            {
                if (treatAsHtml)
                {
                    // Tags are written as [ ] (with [[ ]] for literal brackets), to avoid being interpreted as tags in the actual configuration file.  Then convert here
                    valueText = valueText.Replace("[", "<").Replace("]", ">").Replace("<<", "[").Replace(">>", "]");
                }
                // "g1|help1.htm|g2|help2.htm" gives (g1, help1.htm) and (g2, help2.htm); with
                // treatAsHtml, "[b]Hi[/b]" becomes "<b>Hi</b>" before splitting.
                string[] valueList = valueText.Split('|');
                for (int i = 0; i < valueList.GetLength(0); i += 2)
                {
                    valuePairs.Add(new KeyValuePair<String, String>(valueList[i].Trim(), valueList[i + 1].Trim()));
                }
            }
            return valuePairs;
        }

        /// <summary>
        /// Checks in order that a folder can be derived, that it exists, that the file exists and,
        /// when testAsXml is true, that it loads as XML. The first failure returns its message with
        /// isValid false, and only a full pass sets isValid true.
        /// </summary>
        private static String TestFile(String filePath, Boolean testAsXml, out Boolean isValid)
        {
            isValid = false;

            String folderPath;
            try
            {
                folderPath = Path.GetDirectoryName(filePath);
            }
            catch (Exception ex)
            {
                return "Problem getting folder from file path.  Error is: " + ex.Message;
            }

            DirectoryInfo folder;
            try
            {
                folder = new DirectoryInfo(folderPath);
            }
            catch (Exception ex)
            {
                return "Problem processing folder name: " + folderPath + ".  Error is: " + ex.Message;
            }
            if (!folder.Exists)
            {
                return "Folder: " + folderPath + " does not exist or cannot be read";
            }

            FileInfo testingFile;
            try
            {
                testingFile = new FileInfo(filePath);
            }
            catch (Exception ex)
            {
                return "Problem processing file name: " + filePath + ".  Error is: " + ex.Message;
            }
            if (!testingFile.Exists)
            {
                return "File: " + filePath + " does not exist or cannot be read";
            }

            if (testAsXml)
            {
                XmlDocument xmlFile = new XmlDocument();
                xmlFile.XmlResolver = null;
                try
                {
                    xmlFile.Load(filePath);
                }
                catch (Exception ex)
                {
                    return "File: " + filePath + " is not a valid XML document.  Error is: " + ex.Message;
                }
            }

            isValid = true;
            return "File appears to be valid";
        }

        /// <summary>
        /// Shows the folder is writable by creating TestFile.txt, appending to it and deleting it;
        /// returns an empty string on success or the message of the first failing step.
        /// </summary>
        private static String TestWriteability(String folderPath, Boolean testDeletion)
        {
            DirectoryInfo folder;
            try
            {
                folder = new DirectoryInfo(folderPath);
            }
            catch (Exception ex)
            {
                return "Problem processing folder name: " + folderPath + ".  Error is: " + ex.Message;
            }
            if (!folder.Exists)
            {
                return "Folder: " + folderPath + " does not exist or cannot be read";
            }

            string testFileName = Path.Combine(folderPath, "TestFile.txt");
            FileInfo testFile = new FileInfo(testFileName);
            // A leftover test file is removed first because FileMode.CreateNew throws if the file
            // already exists.
            if (testFile.Exists)
            {
                try
                {
                    testFile.Delete();
                }
                catch (Exception ex)
                {
                    return "Unable to delete test file: " + testFileName + ". Error is: " + ex.Message;
                }
            }

            try
            {
                using (FileStream outText = new FileStream(testFileName, FileMode.CreateNew))
                {
                    using (StreamWriter textWriter = new StreamWriter(outText, Encoding.ASCII))
                    {
                        textWriter.WriteLine("Test message");
                    }
                }
            }
            catch (Exception ex)
            {
                return "Unable to create test file: " + testFileName + ". Error is: " + ex.Message;
            }

            try
            {
                // Reopening in Append mode checks that an existing file can be extended, not only
                // created.
                using (FileStream outText = new FileStream(testFileName, FileMode.Append))
                {
                    using (StreamWriter textWriter = new StreamWriter(outText, Encoding.ASCII))
                    {
                        textWriter.WriteLine("Test message2");
                    }
                }
            }
            catch (Exception ex)
            {
                return "Unable to append data to test file: " + testFileName + ". Error is: " + ex.Message;
            }

            try
            {
                testFile.Delete();
            }
            catch (Exception ex)
            {
                // With testDeletion false, a failed cleanup is ignored and the folder still counts
                // as writable.
                if (testDeletion)
                {
                    return "Unable to delete test file: " + testFileName + ". Error is: " + ex.Message;
                }
            }

            return String.Empty;
        }
    }
}
