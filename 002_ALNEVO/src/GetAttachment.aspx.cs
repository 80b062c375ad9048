using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using ALNEVO.Logic;
using ALNEVO.Model;
using ALNEVO.Model.Enums;

namespace ALNEVO
{
    /// <summary>
    /// Delivers an attachment file to the browser
    /// </summary>
    public class GetAttachment : Page
    {
		protected void Page_Init(object sender, EventArgs e)
		{
			Response.AddHeader("X-UA-Compatible", "IE=edge");
		}
		
		protected void Page_Load(object sender, EventArgs e)
        {
			ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
			if (!cv.UseSql || cv.MaximumAttachmentSize == 0)
			{
				ErrorLogic.InternalError(InternalErrorCode.FileNotFound);
				return;
			}
			// this page only called when a specific file is requested
			if (string.IsNullOrEmpty(Request.QueryString["f"]))
			{
				ErrorLogic.InternalError(InternalErrorCode.NoIdGiven);
				return;
			}
			AccessToken currentUser = AccessLogic.GetAccessToken(cv);
			Attachment attachment = AttachmentLogic.GetAttachment(Request.QueryString["f"], currentUser, cv);
			if (attachment == null)
			{
				ErrorLogic.InternalError(InternalErrorCode.IdIncorrect);
				return;
			}
			
            Response.Buffer = true;
            Response.Clear();
			Response.AddHeader("content-disposition", "attachment;filename=" + attachment.AttachmentName);
			Response.AddHeader("Content-Length", attachment.AttachmentImage.Length.ToString());
			Response.OutputStream.Write(attachment.AttachmentImage, 0, attachment.AttachmentImage.Length);
        }
    }
}
