/*
 * Handles an XMLHttpRequest that adds, edits or deletes a user group and writes a plain-text reply
 * into the response literal. The posted fields are trimmed and the four checkbox flags turned into
 * booleans. The request is then checked for its shape, for an unchanged id on edit and for
 * forbidden characters, and only after that for a maintenance user. A LisGroup built from the
 * inputs goes to AccessLogic, whose returned text becomes the reply.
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
    public class EditGroup : Page
    {
		// this will be the response to the XMLHttpRequest
		protected Literal response;

        protected void Page_Load(object sender, EventArgs e)
        {

            string groupIdInput = GetTrimmedResponse("GroupId");
            string descriptionInput = GetTrimmedResponse("GroupDescription");
            string showMoreInput = GetTrimmedResponse("ShowMore");
            string showSoftKeysInput = GetTrimmedResponse("ShowSoftKeys");
            string showLoginInput = GetTrimmedResponse("ShowLogin");
            string showChangePasswordInput = GetTrimmedResponse("ShowChangePassword");
            // Checkboxes post "on" when ticked, so any other value, including a missing field, is
            // false.
            bool showMore = showMoreInput == "on";
            bool showSoftKeys = showSoftKeysInput == "on";
            bool showLogin = showLoginInput == "on";
            bool showChangePassword = showChangePasswordInput == "on";

			// these are the items needed to identify the item on which we are operating
            string operInput = GetTrimmedResponse("oper");
			string idInput = GetTrimmedResponse("id");
			// check all required inputs are present
			if (string.IsNullOrEmpty(operInput)
                || ((operInput != "add" && operInput != "del" && operInput != "edit")
                    || ((operInput == "add") && (string.IsNullOrEmpty(groupIdInput) || string.IsNullOrEmpty(descriptionInput)))
                    || ((operInput == "del") && string.IsNullOrEmpty(idInput))
                    || ((operInput == "edit") && 
                        (string.IsNullOrEmpty(groupIdInput) || string.IsNullOrEmpty(descriptionInput) || string.IsNullOrEmpty(idInput))
                        )
                    )
                )
            {
                // Each operation needs its own fields: add needs GroupId and GroupDescription, del
                // needs id, and edit needs all three. For example, oper=del&id=admins passes,
                // while oper=add with no description ends here.
                response.Text = "Invalid request at server - no change made";
                return;
            }
            // the rest depends on the operation we are to perform
            if (operInput == "edit" && groupIdInput != idInput)
            {
                // On edit, id names the stored group and GroupId is the posted value, so the two
                // must be equal. A group's id cannot be renamed through this page.
                response.Text = "You are not allowed to change the id of an existing group.";
                return;

            }
            if (operInput == "edit" || operInput == "add")
            {
                // The id and the description both go through the same character check.
                if (AccessLogic.HasInvalidCharactersForGroup(groupIdInput) || AccessLogic.HasInvalidCharactersForGroup(descriptionInput))
                {
                    response.Text = "A group id cannot contain characters ';', ':', ''' or '\"'";
                    return;
                }
            }

            ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
            AccessToken currentUser = AccessLogic.GetAccessToken(cv);
            if (currentUser.AccessLevel != AccessLevel.maintenanceuser)
            {
                response.Text = "You must be logged in as a maintenance user to update the database";
                return;
            }
            // When updates are ignored, the reply is empty and nothing is saved.
            if (cv.IgnoreUpdates)
            {
                response.Text = string.Empty;
                return;
            }
            switch (operInput)
            {
                case "add":
                    response.Text = AccessLogic.AddGroup(new LisGroup(groupIdInput, descriptionInput, showMore, showSoftKeys, showLogin, showChangePassword), cv);
                    break;
                case "del":
                    response.Text = AccessLogic.DeleteGroup(idInput, cv);
                    break;
                case "edit":
                    // Built from idInput, which equals groupIdInput after the earlier check.
                    response.Text = AccessLogic.ChangeGroup(new LisGroup(idInput, descriptionInput, showMore, showSoftKeys, showLogin, showChangePassword), cv);
                    break;
                default:
                    response.Text = string.Empty;
                    break;
            }
        }
        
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
