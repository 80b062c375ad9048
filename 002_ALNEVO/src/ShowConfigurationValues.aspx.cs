/*
 * Displays the current configuration to any user who has some access. On first load it reads the
 * configuration, asking for a refresh when the query string has clearCache=yes, and redirects
 * users with no access to ValidateUser.aspx. It then writes each setting into its label or
 * literal. DeNull turns missing strings into a visible marker. ConvertValuePairListToTable renders
 * key and value lists as an HTML table, or as an explanatory paragraph when a list is empty.
 * Postbacks do nothing here.
 */
using System;
using System.Collections.Generic;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using Logic;
using Model;
using static Model.Enums;

namespace ALNEVO
{
	public class ShowConfigurationValues : System.Web.UI.Page
	{
		/// <summary>
		/// Controls declared in the page markup; the A and B label sets mirror SoftButtonA and
		/// SoftButtonB.
		/// </summary>
		protected HtmlForm form;
		protected Label bureauName;
		protected Label hideDocReferences;
		protected Literal documentLinkReplacements;
		protected Label captionA;
		protected Label tooltipA;
		protected Label actionA;
		protected Label actionParameterA;
		protected Label numberOfDaysForNewA;
		protected Label captionB;
		protected Label tooltipB;
		protected Label actionB;
		protected Label actionParameterB;
		protected Label numberOfDaysForNewB;
		protected Literal stopList;
		protected Literal webAccessControl;
		protected Literal webUserGroups;
		protected Literal alternateHelpPages;
		protected Literal alternateSearchPageHelpText;
		protected Literal alternateSplashPageText;
		protected Literal databaseChanges;
		protected Literal passwordChanges;
		protected Literal litMinPasswordLength;
		protected Literal litMixedCase;
		protected Literal litSpecialCharacter;
		protected Literal connectionTimeout;

		protected void Page_Init(object sender, EventArgs e)
		{
			Response.AddHeader("X-UA-Compatible", "IE=edge");
		}

		protected void Page_Load(object sender, EventArgs e)
		{
			if (!Page.IsPostBack)
			{
				ConfigurationValues configurationValues;
				// Only the exact value yes selects the true argument; an absent or different value
				// uses false, as the other pages do.
				if (!String.IsNullOrEmpty(Request.QueryString["clearCache"]) && (Request.QueryString["clearCache"] == "yes"))
				{
					configurationValues = ConfigLogic.GetConfigurationValues(true);
				}
				else
				{
					configurationValues = ConfigLogic.GetConfigurationValues(false);
				}
				AccessToken currentUser = AccessLogic.GetAccessToken(configurationValues);
				// Any level other than noaccess may view this page, unlike the maintenance pages,
				// which require maintenanceuser.
				if (currentUser.AccessLevel == AccessLevel.noaccess)
				{
					Response.Redirect("ValidateUser.aspx?return=ShowConfigurationValues.aspx");
					return;
				}

				this.bureauName.Text = this.DeNull(configurationValues.BureauName);
				// The boolean is shown as the word True or False.
				this.hideDocReferences.Text = configurationValues.HideDocReferences ? "True" : "False";

				documentLinkReplacements.Text = this.ConvertValuePairListToTable(configurationValues.DocumentLinkReplacements, "Text to replace",
					"Replace with", false, "No replacements found, to activate this feature add a DocumentLinkReplacements setting to web.config");

				// A missing soft button leaves its five labels with whatever text the markup gave
				// them.
				if (configurationValues.SoftButtonA != null)
				{
					this.captionA.Text = this.DeNull(configurationValues.SoftButtonA.Caption);
					this.tooltipA.Text = this.DeNull(configurationValues.SoftButtonA.Tooltip);
					this.actionA.Text = configurationValues.SoftButtonA.Action.ToString();
					this.actionParameterA.Text = this.DeNull(configurationValues.SoftButtonA.ActionParameter);
					this.numberOfDaysForNewA.Text = configurationValues.SoftButtonA.NumberOfDaysForNew.ToString();
				}

				if (configurationValues.SoftButtonB != null)
				{
					this.captionB.Text = this.DeNull(configurationValues.SoftButtonB.Caption);
					this.tooltipB.Text = this.DeNull(configurationValues.SoftButtonB.Tooltip);
					this.actionB.Text = configurationValues.SoftButtonB.Action.ToString();
					this.actionParameterB.Text = this.DeNull(configurationValues.SoftButtonB.ActionParameter);
					this.numberOfDaysForNewB.Text = configurationValues.SoftButtonB.NumberOfDaysForNew.ToString();
				}

				string list = String.Empty;
				// Joins the terms with a break tag between them, each term encoded; the empty
				// check stops a leading break. An empty stop list leaves the literal blank.
				foreach (string term in configurationValues.StopList)
				{
					if (String.IsNullOrEmpty(list))
						list = Server.HtmlEncode(term);
					else
						list = list + "<br/>" + Server.HtmlEncode(term);
				}
				stopList.Text = list;

				// The message depends only on WebValidationRequired; the inactive text tells the
				// maintainer how to switch the feature on.
				if (configurationValues.WebValidationRequired)
					webAccessControl.Text = "Web access control is activated";
				else
					webAccessControl.Text = "Web access control is not activated.  Add one or more web users to activate it and/or "
		+ "remove the AllowAnonymous setting from web.config.";
				
				if (configurationValues.GroupsDefined)
				{
					webUserGroups.Text = "Available user groups:<br/><table><thead><tr><th>Group Id</th><th>Group description</th></tr></thead><tbody>";
					foreach (LisGroup group in configurationValues.AvailableGroups)
						webUserGroups.Text += "<tr><td>" + group.GroupId + "</td><td>" + group.GroupDescription + "</td></tr>";
					webUserGroups.Text += "</tbody></table>";

					webUserGroups.Text += "<br/>Default user groups for anonymous users:<br/>";
					webUserGroups.Text += this.ConvertValuePairListToTable(configurationValues.DefaultGroupList, "URL search string",
						"Default group", false, "No defaults defined. To activate this feature, add a DefaultGroupList setting to web.config.");

					// Help page values are not encoded, so http or https addresses become links,
					// while search help and splash text are encoded and shown as plain text.
					alternateHelpPages.Text = this.ConvertValuePairListToTable(configurationValues.AlternateHelpPageList, "Group id",
						"Alternate help page", false, "There are no alternate help pages defined. To activate this feature add a web.config AlternateHelpPageList setting.");
					alternateSearchPageHelpText.Text = this.ConvertValuePairListToTable(configurationValues.AlternateSearchPageHelpList, "Group id",
						"Alternate search page help", true, "There is no alternate search page help text defined. To activate this feature add a web.config AlternateSearchPageHelpList setting.");
					alternateSplashPageText.Text = this.ConvertValuePairListToTable(configurationValues.AlternateSplashTextList, "Group id",
						"Alternate splash page text", true, "There is no alternate splash page text defined. To activate this feature add a web.config AlternateSplashTextList setting.");
				}
				else
				{
					webUserGroups.Text = "There are no user groups defined in the database. Add one or more groups to activate this feature.";
					alternateHelpPages.Text = "There are no user groups defined in the database. Add one or more groups and a web.config AlternateHelpPageList setting to activate this feature.";
					alternateSearchPageHelpText.Text = "There are no user groups defined in the database. Add one or more groups and a web.config AlternateSearchPageHelpList setting to activate this feature.";
				}

				// Precedence runs from a non-updateable database, to IgnoreUpdates, to the
				// password settings. When groups are defined, the message notes that a group can
				// override the application setting.
				if (!configurationValues.IsDatabaseUpdateable)
				{
					databaseChanges.Text = "Are not supported - the database is set to support synchronisation instead.";
					passwordChanges.Text = "The database is not updateable, people cannot change their own passwords.";
				}
				else if (configurationValues.IgnoreUpdates)
				{
					databaseChanges.Text = "Are ignored, update features are for demonstration purposes only.";
					passwordChanges.Text = "Changes are ignored, update features are for demonstration purposes only.";
				}
				else
				{
					databaseChanges.Text = "Are supported.";
					if (configurationValues.SuppressChangePassword)
					{
						if (configurationValues.GroupsDefined)
							passwordChanges.Text = "This feature is suppressed by application setting 'SuppressChangePassword' unless allowed via a user group.";
						else
							passwordChanges.Text = "This feature is suppressed by application setting 'SuppressChangePassword'.";
					}
					else
					{
						if (configurationValues.GroupsDefined)
							passwordChanges.Text = "This feature is active unless suppressed via a user group.";
						else
							passwordChanges.Text = "This feature is active.";
					}
				}

				// Minimum length is shown as a number; the mixed-case and special-character flags
				// are shown as Required or Not required.
				litMinPasswordLength.Text = configurationValues.MinimumPasswordLength.ToString();
				if (configurationValues.IsMixedCasePasswordMandatory)
					litMixedCase.Text = "Required";
				else
					litMixedCase.Text = "Not required";

				if (configurationValues.IsSpecialCharacterInPasswordMandatory)
					litSpecialCharacter.Text = "Required";
				else
					litSpecialCharacter.Text = "Not required";

				// The timeout text comes already formatted from ConfigLogic.
				connectionTimeout.Text = ConfigLogic.GetConnectionTimeout(configurationValues);
			}
		}

		private string ConvertValuePairListToTable(List<KeyValuePair<string, string>> valuePairs, string column1Header,
			string column2Header, bool escapeValues, string emptyText)
		{
			// An empty list yields a single paragraph holding emptyText instead of a table.
			if (valuePairs.Count == 0)
				return "<p>" + emptyText + "</p>";

			string result = "<table><thead><tr><th>" + column1Header + "</th><th>" + column2Header + "</th></tr></thead><tbody>";
			string value;
			foreach (KeyValuePair<string, string> pair in valuePairs)
			{
				value = pair.Value;
				if (escapeValues)
					value = Server.HtmlEncode(value);
				else
					if (value.ToLower().StartsWith("http://") || value.ToLower().StartsWith("https://"))
						value = "<a href=\"" + value + "\" target=\"_blank\">" + value + "</a>";
				result += "<tr><td>" + pair.Key + "</td><td>" + value + "</td></tr>";
			}
			return result + "</tbody></table>";
		}

		private string DeNull(string text)
		{
			// Null becomes -null- so an unset value looks different from an empty string, which
			// shows as nothing.
			if (text == null)
				return "-null-";
			return text;
		}
	}
}
