/*
 * Help page code-behind that only adds the X-UA-Compatible: IE=edge header to each response during
 * Page_Init.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;

namespace ALNEVO
{
	public class Help4 : System.Web.UI.Page
	{
		// http://msdn.microsoft.com/en-us/library/cc288472(VS.85).aspx
		protected void Page_Init(object sender, EventArgs e)
		{
			Response.AddHeader("X-UA-Compatible", "IE=edge");
		}
	}
}
