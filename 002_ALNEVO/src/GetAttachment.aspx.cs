/*
 * Sends one attachment, named by the f query value, to the browser as a download. The request is
 * refused when SQL is not in use, when the maximum attachment size is zero, when f is empty, or
 * when AttachmentLogic returns null for that name and the current user's token.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using Logic;
using Model;
using static Model.Enums;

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
				ErrorLogic.InternalError(InternalErrorCode.attachmentsnotsupported);
				return;
			}
			// this page only called when a specific file is requested
			if (string.IsNullOrEmpty(Request.QueryString["f"]))
			{
				ErrorLogic.InternalError(InternalErrorCode.invalidattachmentrequest);
				return;
			}
			AccessToken currentUser = AccessLogic.GetAccessToken(cv);
			Attachment attachment = AttachmentLogic.GetAttachment(Request.QueryString["f"], currentUser, cv);
			if (attachment == null)
			{
				ErrorLogic.InternalError(InternalErrorCode.unknownattachment);
				return;
			}
			
            // Buffering and clearing drop any page output, so the body holds only the file bytes.
            // Content-Length is the byte array's length.
            Response.Buffer = true;
            Response.Clear();
			Response.AddHeader("content-disposition", "attachment;filename=" + attachment.AttachmentName);
			Response.AddHeader("Content-Length", attachment.AttachmentImage.Length.ToString());
			Response.OutputStream.Write(attachment.AttachmentImage, 0, attachment.AttachmentImage.Length);
        }
    }
}
