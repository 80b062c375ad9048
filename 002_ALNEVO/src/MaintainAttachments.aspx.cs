/*
 * Lets a maintenance user upload a file into the attachment library. Page_Load sends anyone else
 * to ValidateUser.aspx on both first load and postback. On first load it also shows the size
 * limit, the allowed extensions and a sample download URL. OnUpload runs a chain of checks, and
 * each failure shows a message and stops: a file must be chosen and non-empty, its name at most
 * 250 characters, its extension allowed and its size within the limit, and updates must not be
 * ignored. Only then are the bytes read and handed to AttachmentLogic.AddAttachment.
 */
using System;
using System.Text;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web;
using Logic;
using Model;
using static Model.Enums;

namespace ALNEVO
{
	public class MaintainAttachments : System.Web.UI.Page
	{
		protected HtmlImage uploadTwistie;
		protected Panel uploadFoldingSection;
		protected Literal litMaximumSize;
		protected Literal litAllowedExtensions;
		protected FileUpload uplAttachment;
		protected CheckBox chkOverwriteExisting;
		protected CheckBox chkAvailable2Anonymous;
		protected LinkButton btnUpload;
		/// <summary>
		/// Holds every OnUpload outcome, errors and the success message alike, and is made visible
		/// whenever one is set.
		/// </summary>
		protected HtmlGenericControl htmlErrorMessage;
		protected Literal litUrlSample;
		protected HtmlGenericControl attachmentsSuccess;

		protected void Page_Init(object sender, EventArgs e)
		{
			Response.AddHeader("X-UA-Compatible", "IE=edge");
		}

		protected void Page_Load(object sender, EventArgs e)
		{
			if (!Page.IsPostBack)
			{
				ConfigurationValues configurationValues = ConfigLogic.GetConfigurationValues(false);
				AccessToken currentUser = AccessLogic.GetAccessToken(configurationValues);
				if (currentUser.AccessLevel != AccessLevel.maintenanceuser)
				{
					Response.Redirect("ValidateUser.aspx?return=MaintainAttachments.aspx");
					return;
				}


				if (configurationValues.IgnoreUpdates)
					attachmentsSuccess.InnerText = "Updates are suppressed in this demonstration version of the database";
				
				litMaximumSize.Text = configurationValues.MaximumAttachmentSize.ToString();
				StringBuilder sb = new StringBuilder();
				foreach (string s in configurationValues.AllowedAttachmentExtensions)
					sb.Append(s + ", ");
				// Each extension gets a trailing comma and space, so pdf and doc become "pdf, doc,
				// ". Trim drops the last space and Trim(',') the last comma, leaving "pdf, doc".
				litAllowedExtensions.Text = sb.ToString().Trim().Trim(',');

				// Only the scheme, host and path part is HTML-encoded; the em placeholder stays as
				// markup so it renders as emphasised text.
				litUrlSample.Text = Server.HtmlEncode(Request.Url.Scheme + "://" + Request.Url.Authority + "/GetAttachment.aspx?f=") + "<em>FileNameGoesHere</em>";
			}
			else
			{
				// Postbacks repeat the access check. Page_Load runs before OnUpload, so the
				// redirect comes before any upload handling.
				ConfigurationValues configurationValues = ConfigLogic.GetConfigurationValues(false);
				AccessToken currentUser = AccessLogic.GetAccessToken(configurationValues);
				if ((currentUser.AccessLevel != AccessLevel.maintenanceuser))
				{
					Response.Redirect("ValidateUser.aspx?return=MaintainAttachments.aspx");
					return;
				}
			}
		}

		protected void OnUpload(object sender, EventArgs e)
		{
			// Sets the twistie to its down image and clears the section's inline style, so the
			// upload section is shown together with the message.
			uploadTwistie.Src = "Images/twistiedown.gif";
			uploadFoldingSection.Style.Clear();

			// A selected file with zero bytes takes this branch and gets the empty-file message
			// rather than the no-selection one.
			if (uplAttachment.HasFile || (uplAttachment.FileName != String.Empty))
			{
				if (uplAttachment.PostedFile.ContentLength == 0)
				{
					htmlErrorMessage.InnerText = "You have tried to upload an empty file; please select a different file and try again.";
					htmlErrorMessage.Visible = true;
					return;
				}
			}
			else
			{
				htmlErrorMessage.InnerText = "You have not selected an attachment.";
				htmlErrorMessage.Visible = true;
				return;
			}

			if (uplAttachment.PostedFile.FileName.Length > 250)
			{
				htmlErrorMessage.InnerText = "The name of your document is greater than 250 characters; please rename it and try again.";
				htmlErrorMessage.Visible = true;
				return;
			}

			ConfigurationValues configurationValues = ConfigLogic.GetConfigurationValues(false);

			bool allowed = false;
			foreach (string extension in configurationValues.AllowedAttachmentExtensions)
			{
				// Case-insensitive suffix match that includes the dot: with pdf allowed,
				// Report.PDF passes, but a file named just pdf does not.
				if (uplAttachment.FileName.ToLower().EndsWith("." + extension.ToLower()))
				{
					allowed = true;
					break;
				}
			}
			
			if (!allowed)
			{
				htmlErrorMessage.InnerText = String.Format("The file you uploaded ({0}) has an extension that is not allowed in this system.", uplAttachment.FileName);
				htmlErrorMessage.Visible = true;
				return;
			}

			// Size in megabytes, rounded up. A 1.5 MB file counts as 2, so a limit of 1 rejects it
			// and a limit of 2 accepts it; decimal division keeps the fraction until Ceiling.
			if (Math.Ceiling(uplAttachment.PostedFile.ContentLength / 1024m / 1024m) > configurationValues.MaximumAttachmentSize)
			{
				htmlErrorMessage.InnerText = String.Format("The file you uploaded ({0}) exceeds the maximum attachment size allowed in this system.", uplAttachment.FileName);
				htmlErrorMessage.Visible = true;
				return;
			}

			// Placed after all validation, so the demonstration setting still tells the user the
			// request would have been accepted.
			if (configurationValues.IgnoreUpdates)
			{
				htmlErrorMessage.InnerText = String.Format("Your upload request was valid, but updates are ignored in this demonstration version of the database.");
				htmlErrorMessage.Visible = true;
				return;
			}

			Attachment attachment = new Attachment();
			attachment.AttachmentName = uplAttachment.FileName;
			attachment.Available2Anonymous = chkAvailable2Anonymous.Checked;
			attachment.AttachmentSize = uplAttachment.PostedFile.ContentLength;
			attachment.AttachmentImage = new byte[uplAttachment.PostedFile.ContentLength];
			uplAttachment.PostedFile.InputStream.Read(attachment.AttachmentImage, 0, uplAttachment.PostedFile.ContentLength);
			// A false result is reported as a name clash; the overwrite checkbox is passed in to
			// decide whether an existing file may be replaced.
			if (!AttachmentLogic.AddAttachment(attachment, chkOverwriteExisting.Checked, configurationValues))
			{
				htmlErrorMessage.InnerText = String.Format("The file you uploaded ({0}) already exists in the library.", uplAttachment.FileName);
				htmlErrorMessage.Visible = true;
				return;
			}

			htmlErrorMessage.InnerText = String.Format("Document {0} stored successfully. Access it using this URL {1}", uplAttachment.FileName, 
				Server.HtmlEncode(Request.Url.Scheme + "://" + Request.Url.Authority + "/GetAttachment.aspx?f=" + uplAttachment.FileName));
			htmlErrorMessage.Visible = true;
		}
	}
}
