/*
 * Serves a password-change form for the logged-on user. The first load checks the configuration
 * and the user's token, stores the token in ViewState and shows the password rules. Postbacks only
 * recheck that the user is still logged on. OnUpdate checks the new password against the same
 * configuration and saves it for the user id held in ViewState, so it relies on an earlier first
 * load having stored that token.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using Logic;
using Model;
using static Model.Enums;

namespace ALNEVO
{
	public class ChangePassword : Page
	{
		protected HtmlForm form;
		protected Literal passwordLength;
		protected HtmlGenericControl mixedCaseMandatory;
		protected HtmlGenericControl specialCharacterMandatory;
		protected Label labPassword;
		protected TextBox txtPassword;
		protected CustomValidator passwordValidator;
		protected Label labPassword2;
		protected TextBox txtPassword2;
		protected LinkButton btnUpdate;
		protected Literal message;
		
		protected void Page_Init(object sender, EventArgs e)
		{
			Response.AddHeader("X-UA-Compatible", "IE=edge");
		}
		
		protected void Page_Load(object sender, EventArgs e)
		{
			if (!Page.IsPostBack)
			{
				ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
				if (!cv.IsDatabaseUpdateable)
				{
					ErrorLogic.InternalError(InternalErrorCode.cantchangepassword);
					return;
				}
				if (cv.SuppressChangePassword)
				{
					ErrorLogic.InternalError(InternalErrorCode.cantchangepassword2);
					return;
				}
				AccessToken currentUser = AccessLogic.GetAccessToken(cv);
				// If either check fails, the user is sent to log on, and the return value brings
				// them back here afterwards.
				if (currentUser.AccessLevel == AccessLevel.noaccess || !AccessLogic.IsUserLoggedOn())
				{
					Response.Redirect("ValidateUser.aspx?return=ChangePassword.aspx");
					return;
				}
				// Maintenance users may always reach the form. Any other user needs a group with
				// ShowChangePassword set, so a user with no group is refused.
				if (currentUser.AccessLevel != AccessLevel.maintenanceuser)
				{
					if (currentUser.Group == null || !currentUser.Group.ShowChangePassword)
					{
						ErrorLogic.InternalError(InternalErrorCode.cantchangepassword2);
						return;
					}
				}
				// OnUpdate reads this token back on the postback instead of fetching it again.
				this.ViewState.Add("CurrentUser", currentUser);
				passwordLength.Text = cv.MinimumPasswordLength.ToString();
				mixedCaseMandatory.Visible = cv.IsMixedCasePasswordMandatory;
				specialCharacterMandatory.Visible = cv.IsSpecialCharacterInPasswordMandatory;
			}
			else // this is a post back
			{
				ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
				AccessToken currentUser = AccessLogic.GetAccessToken(cv);
				if (currentUser.AccessLevel == AccessLevel.noaccess || !AccessLogic.IsUserLoggedOn())
				{
					Response.Redirect("ValidateUser.aspx?return=ChangePassword.aspx");
					return;
				}
			}
		}

		protected void OnUpdate(object sender, EventArgs e)
		{
			ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
			// Both boxes are trimmed and written back, so a typed value of "  abc " is checked,
			// saved and shown again as "abc".
			txtPassword.Text = txtPassword.Text.Trim();
			txtPassword2.Text = txtPassword2.Text.Trim();
			message.Text = string.Empty;
			// Marking the custom validator invalid makes the page show its error text, and the
			// handler stops before anything is saved.
			if (!AccessLogic.IsPasswordSecure(txtPassword.Text, cv))
			{
				passwordValidator.IsValid = false; // method for dynamically flagging invalid
				return;
			}
			if (cv.IgnoreUpdates)
			{
				message.Text = "Updates are ignored in this demonstration version of the system";
				return;
			}
			AccessToken currentUser = (AccessToken)ViewState["CurrentUser"];
			AccessLogic.ChangePassword(currentUser.UserId, txtPassword.Text, cv);
			// Passing false lets the response finish normally instead of being aborted.
			Response.Redirect("LIS.aspx", false);
		}
	}
}
