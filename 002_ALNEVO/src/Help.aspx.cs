/*
 * Help page whose only code-behind step adds an X-UA-Compatible: IE=edge response header in
 * Page_Init, asking Internet Explorer to use its newest document mode.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;

namespace ALNEVO
{
	public class Help : System.Web.UI.Page
	{
		// http://msdn.microsoft.com/en-us/library/cc288472(VS.85).aspx
		protected void Page_Init(object sender, EventArgs e)
		{
			Response.AddHeader("X-UA-Compatible", "IE=edge");
		}
	}
}
