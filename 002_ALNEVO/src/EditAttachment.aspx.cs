/*
 * Handles an XMLHttpRequest that edits or deletes one attachment and writes a plain-text reply
 * into the response literal. The inputs are trimmed and then checked in order: the operation and
 * its required fields, then the new file name, then the maintenance-user requirement. Only after
 * that does AttachmentLogic do the work, and its returned text becomes the reply.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Logic;
using Model;
using static Model.Enums;

namespace ALNEVO
{
    public class EditAttachment : Page
    {
		// this will be the response to the XMLHttpRequest
		protected Literal response;

        protected void Page_Load(object sender, EventArgs e)
        {

            string available2AnonymousInput = GetTrimmedResponse("Available2Anonymous");
            string attachmentNameInput = GetTrimmedResponse("AttachmentName");
            // A checkbox posts "on" when ticked and nothing when not, so any other value,
            // including a missing field, means false.
            bool available2Anonymous= available2AnonymousInput == "on";

			// these are the items needed to identify the item on which we are operating
            string operInput = GetTrimmedResponse("oper");
			string idInput = GetTrimmedResponse("id");
			// check all required inputs are present
			if (string.IsNullOrEmpty(operInput)
                || ((operInput != "del" && operInput != "edit")
                    || (operInput == "del" && string.IsNullOrEmpty(idInput))
                    || ((operInput == "edit") && 
                        (string.IsNullOrEmpty(attachmentNameInput) || string.IsNullOrEmpty(idInput))
                        )
                    )
                )
            {
                // This is reached unless the request is del with an id, or edit with both an id
                // and a new name. For example, oper=edit&id=a.pdf with no AttachmentName ends
                // here.
                response.Text = "Invalid request at server - no change made";
                return;
            }
            // the rest depends on the operation we are to perform
            if (operInput == "edit" && AttachmentLogic.HasInvalidCharactersForFileName(attachmentNameInput))
            {
                response.Text = "You have used an invalid character for a file name";
                return;
            }

            ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
            AccessToken currentUser = AccessLogic.GetAccessToken(cv);
            if (currentUser.AccessLevel != AccessLevel.maintenanceuser)
            {
                response.Text = "You must be logged in as a maintenance user to update the database";
                return;
            }
            // When updates are ignored, the reply is empty and nothing is changed.
            if (cv.IgnoreUpdates)
            {
                response.Text = string.Empty;
                return;
            }
            switch (operInput)
            {
                case "del":
                    response.Text = AttachmentLogic.DeleteAttachment(idInput, cv);
                    break;
                case "edit":
                    response.Text = AttachmentLogic.ChangeAttachment(idInput, attachmentNameInput, available2Anonymous, cv);
                    break;
                default:
                    response.Text = string.Empty;
                    break;
            }
        }
        
        /// <summary>
        /// Request[] looks through the query string, form, cookies and server variables. A missing
        /// field becomes an empty string, so callers never see null.
        /// </summary>
        private string GetTrimmedResponse(string fieldId)
		{
			if (Request[fieldId] != null)
			{
				return Request[fieldId].Trim();
			}
			return string.Empty;
		}
	}
}
