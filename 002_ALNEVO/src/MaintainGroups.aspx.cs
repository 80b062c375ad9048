/*
 * Shows, for a chosen group, its members and the entries hidden from it. Page_Load sends
 * non-maintenance users to ValidateUser.aspx and notes when updates are ignored. On first load it
 * fills the drop-down with a placeholder followed by every available group. ShowGroupReferences
 * reads the selection, asks AccessLogic for members and hidden entries, and builds the HTML shown
 * in litGroupReferences.
 */
using System;
using Logic;
using System.Text;
using Model;
using static Model.Enums;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

namespace ALNEVO
{
	public class MaintainGroups : System.Web.UI.Page
	{
		protected HtmlGenericControl groupsSuccess;
		protected HtmlForm GroupUsage;
		protected DropDownList ddGroup;
		protected Literal litGroupReferences;

		// http://msdn.microsoft.com/en-us/library/cc288472(VS.85).aspx
		protected void Page_Init(object sender, EventArgs e)
		{
			Response.AddHeader("X-UA-Compatible", "IE=edge");
		}

		protected void Page_Load(object sender, EventArgs e)
		{
			ConfigurationValues configurationValues = ConfigLogic.GetConfigurationValues(false);
			AccessToken currentUser = AccessLogic.GetAccessToken(configurationValues);
			if (currentUser.AccessLevel != AccessLevel.maintenanceuser)
				Response.Redirect("ValidateUser.aspx?return=MaintainGroups.aspx");

			if (configurationValues.IgnoreUpdates)
				groupsSuccess.InnerText = "Updates are suppressed in this demonstration version of the database";

			if (!IsPostBack)
			{
				// The placeholder sits at index 0 with an empty value. Items are added only on
				// first load, and view state carries them across postbacks, so refilling here
				// would duplicate them.
				ddGroup.Items.Add(new ListItem("- Select a group -", String.Empty));
				foreach (LisGroup group in configurationValues.AvailableGroups)
					ddGroup.Items.Add(new ListItem(group.GroupDescription, group.GroupId));
			}
		}

		protected void ShowGroupReferences(object sender, EventArgs e)
		{
			// Index 0 is the placeholder and -1 means nothing is selected; either case clears the
			// output instead of querying.
			if (ddGroup.SelectedIndex <= 0)
			{
				litGroupReferences.Text = String.Empty;
				return;
			}

			ConfigurationValues configurationValues = ConfigLogic.GetConfigurationValues(false);

			StringBuilder sb = new StringBuilder();
			sb.Append("<p><strong>Group members...</strong></p><p>");

			var users = AccessLogic.GetGroupMembers(ddGroup.SelectedValue, configurationValues);
			if (users.Count == 0)
			{
				sb.Append("This group has no members");
			}
			else
			{
				foreach (LisUser user in users)
					sb.Append(Server.HtmlEncode(user.UserId) + "<br/>");
			}

			sb.Append("</p><p><strong>Cannot see these entries...</strong></p><p>");
			var entries = AccessLogic.GetGroupHides(ddGroup.SelectedValue, configurationValues);
			if (entries.Count == 0)
			{
				sb.Append("There are no entries hidden from this group");
			}
			else
			{
				// User ids and titles are HTML-encoded, while the numeric item id goes into the
				// link and its text as it is; each link opens Lis.aspx in a new window.
				foreach (LisEntry entry in entries)
					sb.Append(Server.HtmlEncode(entry.ItemTitle) + " Id: <a href=\"Lis.aspx?id=" + entry.ItemId.ToString() + "\" target=\"_blank\">"
						+ entry.ItemId.ToString() + "</a><br/>");
			}
			sb.Append("</p>");
			litGroupReferences.Text = sb.ToString();
		}
	}
}
