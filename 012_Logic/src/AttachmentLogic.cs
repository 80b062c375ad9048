/*
 * Attachment operations for the document library run only against the SQL store. Reading, adding
 * and listing also need a nonzero MaximumAttachmentSize, while deleting, renaming and existence
 * checks need only UseSql. When the condition fails, ErrorLogic.InternalError is called with
 * attachmentsnotsupported and a neutral value is returned: null, false, an empty list or an empty
 * string. ValidateDocumentLibraryLinks uses IsAttachmentPresent to build one message for each
 * missing document.
 */
using System;
using System.Collections.Generic;
using System.Web;
using DataAccess;
using Model;
using static Model.Enums;
using System.IO;

namespace Logic
{
    public class AttachmentLogic
    {
        /// <summary>
        /// The anonymous flag is true when UserId equals "anonymous" ignoring case, which matches
        /// the "Anonymous" id that GetAccessToken gives users who have not logged on.
        /// </summary>
        public static Attachment GetAttachment(string attachmentName, AccessToken accessToken, ConfigurationValues config)
        {
            if (config.UseSql && config.MaximumAttachmentSize != 0)
                return SqlDatabase.GetAttachment(attachmentName, accessToken.UserId.ToLower() == "anonymous", config);
            ErrorLogic.InternalError(InternalErrorCode.attachmentsnotsupported);
            return null;
        }

        public static bool AddAttachment(Attachment attachment, bool allowOverwrite, ConfigurationValues config)
        {
            if (config.UseSql && config.MaximumAttachmentSize != 0)
                return SqlDatabase.AddAttachment(attachment, allowOverwrite, config);
            ErrorLogic.InternalError(InternalErrorCode.attachmentsnotsupported);
            return false;
        }

        public static List<Attachment> GetAttachmentMetaData(ConfigurationValues config)
        {
            if (config.UseSql && config.MaximumAttachmentSize != 0)
                return SqlDatabase.GetAttachmentMetaData(config);
            ErrorLogic.InternalError(InternalErrorCode.attachmentsnotsupported);
            return new List<Attachment>();
        }

        public static string DeleteAttachment(string attachmentName, ConfigurationValues config)
        {
            if (config.UseSql)
                return SqlDatabase.DeleteAttachment(attachmentName, config);
            ErrorLogic.InternalError(InternalErrorCode.attachmentsnotsupported);
            return string.Empty;
        }

        public static string ChangeAttachment(string existingAttachmentName, string newAttachmentName, bool available2Anonymous, ConfigurationValues config)
        {
            if (config.UseSql)
                return SqlDatabase.ChangeAttachment(existingAttachmentName, newAttachmentName, available2Anonymous, config);
            ErrorLogic.InternalError(InternalErrorCode.attachmentsnotsupported);
            return string.Empty;
        }

        public static bool IsAttachmentPresent(string attachmentName, ConfigurationValues config)
        {
            if (config.UseSql)
                return SqlDatabase.IsAttachmentPresent(attachmentName, config);
            ErrorLogic.InternalError(InternalErrorCode.attachmentsnotsupported);
            return false;
        }
        /// <summary>
        /// Only web links are checked, and two address forms are recognised: a "doclib:" prefix (7
        /// characters) and a "getattachment.aspx?f=" query (21 characters). For example,
        /// "doclib:report.pdf" is checked as "report.pdf". Messages are joined into one string, so
        /// an empty result means every referenced document exists.
        /// </summary>
        public static string ValidateDocumentLibraryLinks(List<LisLink> linksForUpdate, ConfigurationValues config)
        {
            var errorMsg = string.Empty;
            foreach (LisLink link in linksForUpdate)
            {
                if (link.WebLink)
                {
                    // The length test skips a bare "doclib:" that has no name after it.
                    if (link.Address.ToLower().StartsWith("doclib:") && link.Address.Length > 7)
                    {
                        if (!AttachmentLogic.IsAttachmentPresent(link.Address.Substring(7), config))
                            errorMsg += "Document " + link.Address.Substring(7) + " does not exist in the document library. ";
                    }
                    
                    // This check runs even if the doclib check above matched, so one link can add
                    // two messages.
                    int index = link.Address.ToLower().IndexOf("getattachment.aspx?f=");
                    if (index >= 0)
                    {
                        // Everything after "f=" is taken as the name, including any later query
                        // parameters.
                        string attachmentName = link.Address.Substring(index + 21);
                        if (!AttachmentLogic.IsAttachmentPresent(attachmentName, config))
                            errorMsg += "Document " + attachmentName + " does not exist in the document library. ";
                    }
                }
            }
            return errorMsg;
        }

        /// <summary>
        /// Uses the platform's list of characters that are invalid in file names; returns true if
        /// any of them occurs.
        /// </summary>
        public static bool HasInvalidCharactersForFileName(string attachmentName)
        {
            char[] invalidFilenamechars = Path.GetInvalidFileNameChars();
            return (attachmentName.IndexOfAny(invalidFilenamechars) >= 0);
        }
    }
}
