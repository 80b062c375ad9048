/*
 * Shows one error message on a page of hidden-by-name panels: the id query value is looked up as a
 * control ID and the matching Panel is made visible. A missing id, or one that matches no control,
 * shows the noErrorId panel instead.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

using Model;
using Logic;

namespace ALNEVO
{
    public class InternalError : System.Web.UI.Page
    {
        protected HtmlForm error;
        protected Panel noErrorId;
        protected Panel missingConfigurationFile;
        protected Panel invalidConfigurationFile;
        protected Panel missingDatabaseNameNode;
        protected Panel missingDatabaseDirectory;
        protected Panel missingConnectionString;
        protected Panel missingSqlConnectionString;
        protected Panel loggingProblem;
        protected Panel unknownPage;
        protected Panel dodgyCharacters;
        protected Panel problemViewstate;
        protected Panel invalidEditId;
        protected Panel cantchangepassword;
        protected Panel cantchangepassword2;
        protected Panel invaliduserlistrequest;
        protected Panel invalidgrouplistrequest;
        protected Panel backafterlogout;
        protected Panel invalidattachmentrequest;
        protected Panel unknownattachment;
        protected Panel attachmentsnotsupported;
        protected Panel maximumrequestlengthexceeded;
        protected Panel untrappedError;

        protected void Page_Init(object sender, EventArgs e)
        {
            // X-UA-Compatible with IE=edge asks Internet Explorer to render in its newest mode
            // rather than a compatibility mode.
            Response.AddHeader("X-UA-Compatible", "IE=edge");
        }
        protected void Page_Load(object sender, EventArgs e)
        {
            var queryString = Request.QueryString["id"];
            if (String.IsNullOrEmpty(queryString))
            {
                noErrorId.Visible = true;
                return;
            }

            // FindControl searches by control ID, so ?id=unknownPage reveals the unknownPage
            // panel; an unmatched value returns null and is handled below.
            var errorPanel = (Panel)Page.FindControl(queryString);
            if (errorPanel == null)
            {
                noErrorId.Visible = true;
                return;
            }
            errorPanel.Visible = true;
        }
  }
}
