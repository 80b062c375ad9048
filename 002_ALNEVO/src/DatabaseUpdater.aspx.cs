/*
 * Gives maintenance users a page of database administration actions: bringing the schema up to
 * date, switching the database between updateable and synchronisable, deleting all data and
 * rebuilding search data. The first load checks the user and then chooses which panels to show
 * from the schema state, the database type and the updateable flag. Each action is split into two
 * clicks: the first handler only swaps its button for a confirm button, and the confirm handler
 * does the work. Every confirm handler only shows a message when updates are ignored.
 */
using System;
using System.Web;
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
	public class DatabaseUpdater : Page 
	{
		protected HtmlForm databaseUpdater;
		
		// to be used when the database is using an old schema
		protected Panel pnlDatabaseUpdateNeeded;
		protected HtmlGenericControl errorMessage;
		protected LinkButton btnConfirm;
		protected LinkButton btnUpdate;
		
		// to be used when the database is up to date
		protected Panel pnlDatabaseUpToDate;

		// when the SQL Server database is in use
		protected Panel pnlUsingSqlServer;
		
		// when "IsUpdateable" is already true
		protected Panel pnlIsUpdateable;
		protected HtmlGenericControl makeSynchronisableError;
		protected LinkButton btnMakeSynchronisable;
		protected LinkButton btnMakeSynchronisableConfirm;

		// when "IsUpdateable" is currently false
		protected Panel pnlIsSynchronisable;
		protected HtmlGenericControl makeUpdateableError;
		protected LinkButton btnMakeUpdateable;
		protected LinkButton btnMakeUpdateableConfirm;

		// when the Access database is in use
		protected Panel pnlUsingAccess;
		protected HtmlGenericControl accessIsUpdateable;
		protected HtmlGenericControl accessIsSynchronisable;

		protected Panel pnlDeleteData;
		protected HtmlGenericControl deleteDataSuccess;
		protected LinkButton btnDeleteData;
		protected LinkButton btnDeleteDataConfirm;

		// to be used when rebuilding search data
		protected Panel pnlRefreshSearchData;
		protected HtmlGenericControl refreshSearchDataSuccess;
		protected LinkButton btnRebuildSearchData;
		protected LinkButton btnRebuildSearchDataConfirm;

		protected void Page_Init(object sender, EventArgs e)
		{
			Response.AddHeader("X-UA-Compatible", "IE=edge");
		}
		
		protected void Page_Load(object sender, EventArgs e)
		{
			if (!Page.IsPostBack)
			{
				// This call passes true, as the handlers do after each successful change, which
				// the code ties to reloading. Postbacks pass false.
				ConfigurationValues cv = ConfigLogic.GetConfigurationValues(true);
				AccessToken currentUser = AccessLogic.GetAccessToken(cv);
				// Only maintenance users get past this check. Anyone else is sent to log on and
				// then returned here.
				if (currentUser.AccessLevel != AccessLevel.maintenanceuser)
				{
					Response.Redirect("ValidateUser.aspx?return=DatabaseUpdater.aspx");
					return;
				}
				this.ViewState.Add("CurrentUser", currentUser);
				// Only the out-of-date case changes these two panels. When the schema is current
				// they keep their declared visibility.
				if (!ItemLogic.IsLatestDatabase(cv))
				{
					pnlDatabaseUpToDate.Visible = false;
					pnlDatabaseUpdateNeeded.Visible = true;
				}
				if (cv.UseSql)
				{
					pnlUsingSqlServer.Visible = true;
					pnlUsingAccess.Visible = false;
				}
				else
				{
					pnlUsingAccess.Visible = true;
					pnlUsingSqlServer.Visible = false;
				}
				// An updateable database offers the switch to synchronisable and hides data
				// deletion. A synchronisable database offers the switch back and shows data
				// deletion. The two Access notes follow the same flag.
				if (cv.IsDatabaseUpdateable)
				{
					pnlIsUpdateable.Visible = true;
					pnlIsSynchronisable.Visible = false;
					accessIsUpdateable.Visible = true;
					accessIsSynchronisable.Visible = false;
					pnlDeleteData.Visible = false;
				}
                else
                {
                    pnlIsUpdateable.Visible = false;
                    pnlIsSynchronisable.Visible = true;
                    accessIsSynchronisable.Visible = true;
                    accessIsUpdateable.Visible = false;
                    pnlDeleteData.Visible = true;
                }
			}
			else // this is a post back
			{
				// Postbacks skip panel setup because control visibility comes back from ViewState.
				// The maintenance check still runs before the clicked button's handler, since
				// handlers run after Page_Load.
				ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
				AccessToken currentUser = AccessLogic.GetAccessToken(cv);
				if (currentUser.AccessLevel != AccessLevel.maintenanceuser)
				{
					Response.Redirect("ValidateUser.aspx?return=DatabaseUpdater.aspx");
					return;
				}
			}
		}

		protected void OnBackupConfirm(object sender, EventArgs e)
		{
			// First click of the update pair. It shows the real update button, which posts to
			// OnUpdate.
			btnConfirm.Visible = false;
			btnUpdate.Visible = true;
		}

		protected void OnUpdate(object sender, EventArgs e)
		{
			ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
			if (cv.IgnoreUpdates)
			{
				errorMessage.InnerHtml = "Updates are ignored in this demonstration version of the database.";
				return;
			}
			// An empty string means success. Any other returned text is treated as an error and
			// shown in the page.
			string error = ItemLogic.UpdateToLatestDatabase(cv);
			if (error == string.Empty)
			{
				// On success the panels switch to the up-to-date state within this same postback.
				cv = ConfigLogic.GetConfigurationValues(true); // so next time the corrrect schema is found
				errorMessage.InnerText = string.Empty;
				pnlDatabaseUpdateNeeded.Visible = false;
				pnlDatabaseUpToDate.Visible = true;
			}
			else
			{
				errorMessage.InnerHtml = "Problem updating the database.  Error is:<br/>" + error + "<br/>No change made."; 
			}
		}
		
		/// <summary>
		/// Swaps the button for its confirm button, which posts to OnMakeSynchronisableConfirm.
		/// </summary>
		protected void OnMakeSynchronisable(object sender, EventArgs e)
		{
			btnMakeSynchronisable.Visible = false;
			btnMakeSynchronisableConfirm.Visible = true;
		}
				
		protected void OnMakeSynchronisableConfirm(object sender, EventArgs e)
		{
			ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
			if (cv.IgnoreUpdates)
			{
				makeSynchronisableError.InnerHtml = "Updates are ignored in this demonstration version of the database.";
				return;
			}
			string error = ItemLogic.MakeSynchronisable(cv);
			// The error text is written before the outcome is known. On success, the redirect ends
			// the response and reloads the page from a first load, so the text only reaches the
			// user when the call returns an error.
			makeSynchronisableError.InnerHtml = "Problem updating the database.  Error is:<br/>" + error + "<br/>No change made."; 
			if (string.IsNullOrEmpty(error))
			{
				// to make it reload ConfigurationValues
				cv = ConfigLogic.GetConfigurationValues(true);
                Response.Redirect("DatabaseUpdater.aspx", true);
			}
		}

        protected void OnMakeUpdateable(object sender, EventArgs e)
        {
            btnMakeUpdateable.Visible = false;
            btnMakeUpdateableConfirm.Visible = true;
        }

        protected void OnMakeUpdateableConfirm(object sender, EventArgs e)
        {
			ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
            if (cv.IgnoreUpdates)
            {
                makeUpdateableError.InnerHtml = "Updates are ignored in this demonstration version of the database.";
                return;
            }
			// Follows the same pattern as OnMakeSynchronisableConfirm: a success ends in a fresh
			// load of the page showing the new mode, and a failure leaves the error text shown.
			string error = ItemLogic.MakeUpdateable(cv);
			makeUpdateableError.InnerHtml = "Problem updating the database.  Error is:<br/>" + error + "<br/>No change made."; 
			if (string.IsNullOrEmpty(error))
			{
				// to make it reload ConfigurationValues
				cv = ConfigLogic.GetConfigurationValues(true);
                Response.Redirect("DatabaseUpdater.aspx", true);
			}
        }

		protected void OnDeleteData(object sender, EventArgs e)
		{
			btnDeleteData.Visible = false;
			btnDeleteDataConfirm.Visible = true;
		}

		protected void OnDeleteDataConfirm(object sender, EventArgs e)
		{
			ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
			if (cv.IgnoreUpdates)
			{
				deleteDataSuccess.InnerText = "Updates are ignored in this demonstration version of the database.";
				return;
			}
			// The result of the call is not inspected. The success text and the restored first
			// button appear once the call returns.
			ItemLogic.DeleteAllData(cv);
			btnDeleteData.Visible = true;
			btnDeleteDataConfirm.Visible = false;
			deleteDataSuccess.InnerText = "All data deleted";
		}

		protected void OnRebuildSearchData(object sender, EventArgs e)
		{
			btnRebuildSearchData.Visible = false;
			btnRebuildSearchDataConfirm.Visible = true;
		}

		protected void OnRebuildSearchDataConfirm(object sender, EventArgs e)
		{
			ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
			if (cv.IgnoreUpdates)
			{
				refreshSearchDataSuccess.InnerText = "Updates are ignored in this demonstration version of the database.";
				return;
			}
			// The count is shown as returned, so 42 gives "42 entries updated".
			int rowsAffected = ItemLogic.RebuildSearchData(cv);
			btnRebuildSearchData.Visible = true;
			btnRebuildSearchDataConfirm.Visible = false;
			refreshSearchDataSuccess.InnerText = string.Format("{0} entries updated", rowsAffected);
		}
	}
}
