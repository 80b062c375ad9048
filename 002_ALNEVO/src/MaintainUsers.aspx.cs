/*
 * Code-behind for the user maintenance page. Page_Load sends non-maintenance users to
 * ValidateUser.aspx and marks both user sections when updates are ignored. GroupColumnName and
 * GroupEditOptions build text fragments for a grid column definition, and both add a Group column
 * only when groups are defined.
 */
using System;
using System.Web.UI.HtmlControls;
using Logic;
using Model;
using static Model.Enums;

namespace ALNEVO
{
	public class MaintainUsers : System.Web.UI.Page
	{
		protected HtmlGenericControl usersSuccess;
		protected HtmlGenericControl webUsersSuccess;

		public string GroupColumnName()
		{
			ConfigurationValues configurationValues = ConfigLogic.GetConfigurationValues(false);
			if (configurationValues.GroupsDefined)
				return ", \'Group\'";
			else
				return String.Empty;
		}

		public string GroupEditOptions()
		{
			ConfigurationValues configurationValues = ConfigLogic.GetConfigurationValues(false);
			if (configurationValues.GroupsDefined)
			{
				// With groups A (Alpha) and B (Beta), options becomes "none:No group
				// membership;A:Alpha;B:Beta;" and TrimEnd removes the final semicolon. The none
				// entry is the value GetUserList writes for users without a group.
				string options = "none:No group membership;";
				foreach (LisGroup group in configurationValues.AvailableGroups)
					options += group.GroupId + ":" + group.GroupDescription + ";";
				return "{ name: 'GroupId', width: 240, sortable: true, edittype: 'select', formatter: 'select', editable: true, editoptions: { value:\""
					+ options.TrimEnd(';') + "\" }, editrules: { required: true} },";
			}
			return String.Empty;
		}

		protected void Page_Init(object sender, EventArgs e)
		{
			Response.AddHeader("X-UA-Compatible", "IE=edge");
		}

		protected void Page_Load(object sender, EventArgs e)
		{
			ConfigurationValues configurationValues = ConfigLogic.GetConfigurationValues(false);
			AccessToken currentUser = AccessLogic.GetAccessToken(configurationValues);
			if (currentUser.AccessLevel != AccessLevel.maintenanceuser)
				Response.Redirect("ValidateUser.aspx?return=MaintainUsers.aspx");

			if (configurationValues.IgnoreUpdates)
			{
				usersSuccess.InnerText = "Updates are suppressed in this demonstration version of the database";
				webUsersSuccess.InnerText = "Updates are suppressed in this demonstration version of the database";
			}
		}
	}
}
