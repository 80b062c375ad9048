/*
 * Gathers the application settings into one mutable object: connection strings, logging, button
 * setups, groups, users, password rules, attachment limits and editor options. Two computed
 * properties derive their values from other settings instead of storing them.
 */
using System;
using System.Collections.Generic;

namespace Model
{
    public class ConfigurationValues
    {
        public string ConnectionString { get; set; }
        public string ConnectionStringDialogue { get; set; }
        public string BureauName { get; set; }
        public string LogDirectory { get; set; }
        public bool HideDocReferences { get; set; }
        /// <summary>
        /// Uses an ordered list of key/value pairs rather than a dictionary, so duplicate keys and
        /// their given order are kept.
        /// </summary>
        public List<KeyValuePair<string, string>> DocumentLinkReplacements { get; set; }
        public ButtonConfig SoftButtonA { get; set; }
        public ButtonConfig SoftButtonB { get; set; }
        public List<string> StopList { get; set; }
        public bool UseSql { get; set; }

        public int SearchTermsLength
        {
            get
            {
                // The search-terms limit follows the storage choice: 800 characters when UseSql is
                // true and 255 otherwise, and it changes as soon as UseSql is set.
                return UseSql ? 800 : 255;
            }
        }

        public bool IsDatabaseUpdateable { get; set; }
        public bool IgnoreUpdates { get; set; }
        public bool WebValidationRequired { get; set; }

        public bool GroupsDefined
        {
            get
            {
                // True when at least one group is listed. AvailableGroups must be assigned first,
                // because a null list throws here instead of returning false.
                return AvailableGroups.Count != 0;
            }
        }

        public List<LisGroup> AvailableGroups { get; set; }
        public List<KeyValuePair<string, string>> DefaultGroupList { get; set; }
        public List<KeyValuePair<string, string>> AlternateHelpPageList { get; set; }
        public List<KeyValuePair<string, string>> AlternateSearchPageHelpList { get; set; }
        public List<KeyValuePair<string, string>> AlternateSplashTextList { get; set; }
        public bool SuppressFTSearch { get; set; }

        public bool SuppressChangePassword { get; set; }
        public int MinimumPasswordLength { get; set; }
        public bool IsMixedCasePasswordMandatory { get; set; }
        public bool IsSpecialCharacterInPasswordMandatory { get; set; }
        public List<LisUser> LisUsers { get; set; }

        public Int32 MaximumAttachmentSize { get; set; }
        public List<string> AllowedAttachmentExtensions { get; set; }

        public string EditorToolbar { get; set; }
        public string EditorFormatTags { get; set; }
        public string EditorTemplatesFiles { get; set; }
        public string EditorTemplates { get; set; }



    }
}
