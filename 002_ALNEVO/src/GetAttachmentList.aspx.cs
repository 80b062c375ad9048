using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml;
using Logic;
using Model;
using static Model.Enums;

namespace ALNEVO
{
	/// <summary>
	/// Returns to the XmlHttpRequest caller an XML document with all the attachments defined
	/// </summary>
	public class GetAttachmentList : Page
	{
		protected void Page_Load(object sender, EventArgs e)
		{
			int page = 0; // current page of grid
			int rows = 0; // number of rows per page
			// required response parameters
			if (!string.IsNullOrEmpty(Request.QueryString["page"]))
			{
				int.TryParse(Request.QueryString["page"], out page);
			}
			if (!string.IsNullOrEmpty(Request.QueryString["rows"]))
			{
				int.TryParse(Request.QueryString["rows"], out rows);
			}
			// check all required inputs are present
			// return is rows value is not specified
			if (page < 1 || rows < 1)
			{
				ErrorLogic.InternalError(InternalErrorCode.invalidattachmentlistrequest);
				return;
			}
			ConfigurationValues cv = ConfigLogic.GetConfigurationValues(false);
			
			// first select all the available items, taking in to account the user's permissions
			AccessToken currentUser = AccessLogic.GetAccessToken(cv);
            List<Attachment> allItems;
			if (currentUser.AccessLevel != AccessLevel.maintenanceuser) // grid not available to non-maintenance user
			{
				allItems = new List<Attachment>();
			}
			else
			{
                allItems = AttachmentLogic.GetAttachmentMetaData(cv);
			}

			// sort the list.  Our collection will always start sorted alphabetically by id
			if (!string.IsNullOrEmpty(Request.QueryString["sord"]) && Request.QueryString["sord"] == "desc")
			{
				allItems.Reverse(0, allItems.Count);
			}
			
			int startRowForDisplay = (page - 1) * rows;
			List<Attachment> sortedItems;
			if (startRowForDisplay >= allItems.Count)
			{
				sortedItems = new List<Attachment>();
			}
			else
			{
				int endRowForDisplay = (startRowForDisplay + rows) - 1;
				if (endRowForDisplay >= allItems.Count)
				{
					endRowForDisplay = allItems.Count - 1;
				}
				sortedItems = new List<Attachment>();
				for (int i = startRowForDisplay; i <= endRowForDisplay; i++)
				{
					sortedItems.Add(allItems[i]);
				}
			}

			// the result is rounded up to whole pages of the requested size
			// and is never less than 1
			int totalPages = Math.Max(1, (allItems.Count + rows - 1) / rows);
			
			// create the jqGrid XML file
			XmlWriter writer = new XmlTextWriter(Response.OutputStream, Encoding.UTF8);
			writer.WriteStartElement("rows"); // root
			writer.WriteElementString("page", page.ToString());
			writer.WriteElementString("total", totalPages.ToString());
			writer.WriteElementString("records", sortedItems.Count.ToString());
			foreach (Attachment item in sortedItems)
			{
				string fileSize;
				if (item.AttachmentSize < 1024) // 1K
				{
					fileSize = string.Format("{0} bytes", item.AttachmentSize);
				}
				else if (item.AttachmentSize < 1024*1024) // 1M
				{
					fileSize = string.Format("{0:#,##0} KB", item.AttachmentSize / 1024); // whole number format
				}
				else // MB
				{
					fileSize = string.Format("{0:#.#} MB", item.AttachmentSize / 1024.0/1024.0); // 1 decimal places format
				}
				writer.WriteStartElement("row");
				writer.WriteAttributeString("id", item.AttachmentName);
				// the order of elements is important!
				writer.WriteElementString("cell", item.AttachmentName);
				writer.WriteElementString("cell", item.Available2Anonymous?"yes":"no");
                writer.WriteElementString("cell", fileSize);
                // deliberately written as a href
                writer.WriteElementString("cell", "<a href=\"" + Request.Url.Scheme + "://" + Request.Url.Authority + "/GetAttachment.aspx?f=" + item.AttachmentName + "\">link</a>");
				writer.WriteEndElement();
			}
			writer.WriteEndElement();
			// make sure this is the last thing we do so we don't have stuff appended
			writer.Close();
		}
	}
}
