/*
 * Serves one page of maintenance or web users as XML rows for a grid request. It checks the query
 * string and fetches users only when the caller is a maintenance user. It then optionally reverses
 * the list, masks every password and slices out the requested page. Finally it writes page, total
 * and records elements, followed by one row per user.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using Logic;
using Model;
using static Model.Enums;

namespace ALNEVO
{
	public class GetUserList : System.Web.UI.Page
	{
		protected void Page_Load(object sender, EventArgs e)
		{
			int page = 0;
			int rows = 0;
			if (!String.IsNullOrEmpty(Request.QueryString["page"]))
				int.TryParse(Request.QueryString["page"], out page);
			if (!String.IsNullOrEmpty(Request.QueryString["rows"]))
				int.TryParse(Request.QueryString["rows"], out rows);
			string type = Request.QueryString["type"];
			// Rejects a page or rows value below 1 and any type other than m or w. A missing or
			// unparsable number stays 0, so it fails this test.
			if ((page < 1) || (rows < 1) || ((type != "m") && (type != "w")))
			{
				ErrorLogic.InternalError(InternalErrorCode.invaliduserlistrequest);
				return;
			}

			ConfigurationValues configurationValues = ConfigLogic.GetConfigurationValues(false);
			AccessToken currentUser = AccessLogic.GetAccessToken(configurationValues);

			List<LisUser> users;
			// Other access levels get an empty list, so the response keeps its normal shape with
			// zero rows.
			if (currentUser.AccessLevel != AccessLevel.maintenanceuser)
				users = new List<LisUser>();
			else
				users = AccessLogic.GetUserList(type == "m", configurationValues);

			// Only the exact value desc reverses the list; otherwise users are written in the
			// order GetUserList returns them.
			if (!String.IsNullOrEmpty(Request.QueryString["sord"]) && (Request.QueryString["sord"] == "desc"))
				users.Reverse(0, users.Count);

			foreach (LisUser user in users)
				user.Password = "*****";

			List<LisUser> pageUsers;
			// With page 3, rows 10 and 25 users, startAt is 20, and endAt 29 is clamped to 24,
			// giving five rows. Page 4 would start at 30 and yield none.
			int startAt = ((page - 1) * rows);
			if (startAt >= users.Count)
			{
				pageUsers = new List<LisUser>();
			}
			else
			{
				int endAt = startAt + rows - 1;
				if (endAt >= users.Count)
					endAt = users.Count - 1;
				pageUsers = new List<LisUser>();
				for (int i = startAt; i <= endAt; i++)
					pageUsers.Add(users[i]);
			}

			// Ceiling division: 25 users at 10 rows gives (25 + 9) / 10 = 3 pages, and no users
			// still reports 1 page.
			int pageCount = Math.Max(1, (users.Count + rows - 1) / rows);

			using (XmlWriter writer = new XmlTextWriter(Response.OutputStream, Encoding.UTF8))
			{
				writer.WriteStartElement("rows");
				writer.WriteElementString("page", page.ToString());
				writer.WriteElementString("total", pageCount.ToString());
				writer.WriteElementString("records", pageUsers.Count.ToString());

				foreach (LisUser user in pageUsers)
				{
					writer.WriteStartElement("row");
					writer.WriteAttributeString("id", user.UserId);

					writer.WriteElementString("cell", user.UserId);
					writer.WriteElementString("cell", user.Password);
					// The third cell appears only for web users when groups exist. The value none
					// stands for a user without a group, matching the none option that
					// MaintainUsers offers.
					if ((type == "w") && (configurationValues.GroupsDefined))
					{
						string groupId = ((user.BelongsTo == null) || (user.BelongsTo.GroupId == String.Empty)) ? "none" : user.BelongsTo.GroupId;
						writer.WriteElementString("cell", groupId);
					}

					writer.WriteEndElement();
				}
				writer.WriteEndElement();
				writer.Close();
			}
		}
	}
}
