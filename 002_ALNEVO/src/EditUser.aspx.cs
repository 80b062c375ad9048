/*
 * Handles an XMLHttpRequest that adds, edits or deletes a user and writes AccessLogic's returned
 * text into the response literal. Type m is passed on as the maintenance flag, and type w is the
 * only type that can carry a group. After the shape check, the page works out which group to
 * store, applies the password rules for add and edit, and calls the matching AccessLogic method.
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
    public class EditUser : Page
    {
		// this will be the response to the XMLHttpRequest
		protected Literal response;

        protected void Page_Load(object sender, EventArgs e)
        {

            // we'll start with a null value
			string password, groupId;
            string userIdInput = GetTrimmedResponse("UserId");
            string passwordInput = GetTrimmedResponse("Password");
            string groupIdInput = GetTrimmedResponse("GroupId");

			// these are the items needed to identify the item on which we are operating
            string operInput = GetTrimmedResponse("oper");
			string idInput = GetTrimmedResponse("id");
            string typeInput = GetTrimmedResponse("type");
			// check all required inputs are present
			if (string.IsNullOrEmpty(typeInput)
                || string.IsNullOrEmpty(operInput)
                || ((operInput != "add" && operInput != "del" && operInput != "edit")
                    || ((typeInput != "w" && typeInput != "m"))
                    || ((operInput == "add") && (string.IsNullOrEmpty(userIdInput) || string.IsNullOrEmpty(passwordInput)))
                    || ((operInput == "del") && string.IsNullOrEmpty(idInput))
                    || ((operInput == "edit") && 
                        (string.IsNullOrEmpty(userIdInput) || string.IsNullOrEmpty(passwordInput) || string.IsNullOrEmpty(idInput))
                        )
                    )
                )
            {
                // Missing fields arrive here as null, so every check uses IsNullOrEmpty. Type must
                // be w or m and oper must be add, del or edit. Add needs a user id and password,
                // del needs an id, and edit needs all three.
                response.Text = "Invalid request at server - no change made";
                return;
            }
            ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
            
            // A group is taken only for type w when groups are defined; in every other case
            // groupId is empty. For add or edit a group must be posted, and "none" in any letter
            // case, such as "None", means no group.
            if (cv.GroupsDefined && typeInput == "w") // not applicable for maintenance user
            {
                if (operInput == "add" || operInput == "edit")
                {
                    if (string.IsNullOrEmpty(groupIdInput))
                    {
                        response.Text = "Invalid request at server - no change made";
                        return;
                    }
                    if (groupIdInput.ToLower() == "none")
                    {
                        groupId = string.Empty;
                    }
                    else
                    {
                        groupId = groupIdInput;
                    }
                }
                else
                {
                    groupId = string.Empty;
                }
            }
            else
            {
                groupId = string.Empty;
            }

            if (cv.IgnoreUpdates)
            {
                response.Text = string.Empty;
                return;
            }
            switch (operInput)
            {
                case "add":
                    // A new user's password must pass the configured rules before anything is
                    // saved.
                    if (!AccessLogic.IsPasswordSecure(passwordInput, cv))
                    {
                        response.Text = "Your new user's password does not meet the validation criteria";
                        return;
                    }
                    response.Text = AccessLogic.AddUser(userIdInput, passwordInput, groupId, typeInput == "m", cv);
                    break;
                case "del":
                    response.Text = AccessLogic.DeleteUser(idInput, typeInput == "m", cv);
                    break;
                case "edit":
                    // A password made only of asterisks or spaces, such as "****", becomes empty
                    // after the replace and trim. That empty string is what ChangeUser receives.
                    // Any other password must pass the configured rules.
                    if (string.IsNullOrEmpty(passwordInput.Replace('*', ' ').Trim()))
                    {
                        password = string.Empty;
                    }
                    else
                    {
                        if (!AccessLogic.IsPasswordSecure(passwordInput, cv))
                        {
                            response.Text = "Your new user's password does not meet the validation criteria";
                            return;
                        }
                        password = passwordInput;
                    }
                    response.Text = AccessLogic.ChangeUser(idInput, userIdInput, password, groupId, typeInput == "m", cv);
                    break;
                default:
                    response.Text = string.Empty;
                    break;
            }
        }
        
        /// <summary>
        /// Returns null for a missing field, unlike the empty string the other edit pages return.
        /// </summary>
        private string GetTrimmedResponse(string fieldId)
		{
			if (Request[fieldId] != null)
			{
				return Request[fieldId].Trim();
			}
			return null;
		}
    }
}
