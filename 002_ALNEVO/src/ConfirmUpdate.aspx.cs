/*
 * Shows the outcome of an item change described by the action and id query values. It picks one
 * panel for the action and points the continue and show links at the edit page and the list for
 * that id.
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
	public class ConfirmUpdate : Page
    {
		protected HtmlForm form;

		protected Panel pnlChanged;
		protected Literal litChangedId;

		protected Panel pnlAdded;
		protected Literal litAddedId;

		protected Panel pnlDeleted;
		protected Literal litDeletedId;

		protected Panel pnlSuppressed;

		protected HyperLink linkContinue;
		protected HyperLink linkShow;

		protected void Page_Init(object sender, EventArgs e)
		{
			Response.AddHeader("X-UA-Compatible", "IE=edge");
		}

		protected void Page_Load(object sender, EventArgs e)
        {
			string id = string.Empty;
			if (Request.QueryString["id"] != null)
			{
				id = Request.QueryString["id"];
			}

			string action = string.Empty;
			if (Request.QueryString["action"] != null)
			{
				// Lower-casing lets "Add" or "ADD" match. An action not listed here leaves every
				// panel hidden.
				action = Request.QueryString["action"].ToLower();
			}
			switch (action)
			{
				case "suppressed":
					pnlSuppressed.Visible = true;
					break;
				case "delete":
					pnlDeleted.Visible = true;
					// The id comes straight from the query string, so it is HTML-encoded before it
					// goes into the page.
					litDeletedId.Text = HttpUtility.HtmlEncode(id);
					// if the item has been deleted, these options won't work
					linkContinue.Visible = false;
					linkShow.Visible = false;
					break;
				case "add":
					pnlAdded.Visible = true;
					litAddedId.Text = HttpUtility.HtmlEncode(id);
					break;
				case "update":
					pnlChanged.Visible = true;
					litChangedId.Text = HttpUtility.HtmlEncode(id);
					break;
			} // switch
			// An empty id hides both links. For a delete they stay hidden because the else branch
			// only sets URLs, so action=delete&id=7 gives links to EditItem.aspx?id=7 that are
			// never shown.
			if (string.IsNullOrEmpty(id))
			{
				linkContinue.Visible = false;
				linkShow.Visible = false;
			}
			else
			{
				linkContinue.NavigateUrl = "EditItem.aspx?id=" + id;
				linkShow.NavigateUrl = "LIS.aspx?id=" + id;
			}
        }

    }
}
