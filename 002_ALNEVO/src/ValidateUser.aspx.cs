/*
 * Logon page: checks a user id and password, records the access level, then returns to a local
 * page named in the "return" query value, or goes to Lis.aspx.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Configuration;

using Model;
using Logic;
using static Model.Enums;

namespace ALNEVO
{
    public partial class ValidateUser : System.Web.UI.Page
    {
        protected void Page_Init(object sender, EventArgs e)
        {
            Response.AddHeader("X-UA-Compatible", "IE=edge");
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                // A LogonRubric app setting replaces the default instruction text when it is
                // non-empty.
                if (String.IsNullOrEmpty(ConfigurationManager.AppSettings["LogonRubric"]))
                { rubric.Text = "Please provide your Local Information System user id and password to gain access to the system"; }
                else
                { rubric.Text = ConfigurationManager.AppSettings["LogonRubric"]; }

                ConfigurationValues config = ConfigLogic.GetConfigurationValues(false);
                // The anonymous button is offered only when configuration does not require web
                // validation.
                btnAnonymous.Visible = !config.WebValidationRequired;
                if (Session["LoggedOut"] != null)
                { pnlCloseSuggestion.Visible = true; }
            }
            else
            {
                pnlCloseSuggestion.Visible = false;
            }
        }

        protected void OnSubmitClick(Object sender, EventArgs e)
        {
            Page.Validate();

            if (this.IsValid)
            {
                ConfigurationValues config = ConfigLogic.GetConfigurationValues(false);
                AccessLevel acLevel = AccessLogic.IsIdPasswordValid(txtUserId.Text, txtPassword.Text, config);
                if (acLevel != AccessLevel.noaccess)
                {
                    // Only web users are given a group at logon; other access levels are recorded
                    // with a null group.
                    if (acLevel == AccessLevel.webuser)
                    { AccessLogic.AllowAccess(txtUserId.Text, acLevel, AccessLogic.GetGroupForUser(txtUserId.Text, config)); }
                    else
                    { AccessLogic.AllowAccess(txtUserId.Text, acLevel, null); }

                    // The return value is used only when it is non-empty and passes IsLocalReturn;
                    // otherwise the user lands on Lis.aspx.
                    if (String.IsNullOrEmpty(Request.QueryString["return"]) || !IsLocalReturn(Request.QueryString["return"]))
                    { Response.Redirect("Lis.aspx"); }
                    else
                    { Response.Redirect(Request.QueryString["return"]); }
                }
                else
                { valUserId2.IsValid = false; }
            }
        }

        protected void OnAnonymousClick(Object sender, EventArgs e)
        {
            // Clears any current access before going on as an anonymous visitor.
            AccessLogic.LogOut();
            Response.Redirect("Lis.aspx");
        }

        private static bool IsLocalReturn(string url)
        {
            // Only the part before the first "?" is checked, so "EditItem.aspx?id=5" passes, while
            // any value containing ":" such as "http:…", a backslash, or a leading "//" fails.
            string path = url.Split('?')[0];
            return !path.Contains(":") && !path.Contains("\\") && !path.StartsWith("//");
        }

    }

}
