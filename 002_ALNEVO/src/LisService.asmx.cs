/*
 * Exposes item, user, group, hide and attachment operations as SOAP web methods. Every method
 * except IsDatabaseSynchronisable takes a userId and password. It forwards them, with its other
 * arguments, to the ServiceLogic method of the same name and returns that result unchanged. No
 * checking or conversion happens in this class, so any rule about credentials or arguments lives
 * in ServiceLogic. An exception thrown there reaches the SOAP caller as a fault.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Web;
using System.Web.Services;
using Logic;
using Model;

namespace ALNEVO
{
	/// <summary>
	/// The attributes set the XML namespace of the service's messages, declare Basic Profile 1.1
	/// conformance and keep the class out of the designer toolbox.
	/// </summary>
	[WebService(Namespace = "http://www.quadevik.com")]
	[WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
	[ToolboxItem(false)]
	public class LISService : System.Web.Services.WebService
	{
		[WebMethod]
		public List<BasicItemData> GetBasicItemList(string userId, string password)
		{
			return ServiceLogic.GetBasicItemList(userId, password);
		}

		[WebMethod]
		public List<BasicItemData> GetBasicItemList2(string userId, string password)
		{
			return ServiceLogic.GetBasicItemList2(userId, password);
		}

		[WebMethod]
		public LisEntry GetItem(string userId, string password, int itemId)
		{
			return ServiceLogic.GetItem(userId, password, itemId);
		}

		[WebMethod]
		public LisEntry GetItem2(string userId, string password, int itemId)
		{
			return ServiceLogic.GetItem2(userId, password, itemId);
		}

		[WebMethod]
		public void DeleteItem(string userId, string password, int itemId)
		{
			ServiceLogic.DeleteItem(userId, password, itemId);
		}

		[WebMethod]
		public void UpdateItem(string userId, string password, LisEntry entry)
		{
			ServiceLogic.UpdateItem(userId, password, entry);
		}

		[WebMethod]
		public void AddItem(string userId, string password, LisEntry entry)
		{
			ServiceLogic.AddItem(userId, password, entry);
		}

		[WebMethod]
		public bool IsEntryInDatabase(string userId, string password, int itemId)
		{
			return ServiceLogic.IsEntryInDatabase(userId, password, itemId);
		}

		/// <summary>
		/// The whole list goes over in one call; maintenance users and web users travel through
		/// separate ServiceLogic methods.
		/// </summary>
		[WebMethod]
		public void UpdateLisUsers(string userId, string password, List<LisUser> lisUsers)
		{
			ServiceLogic.UpdateLisUsers(userId, password, lisUsers);
		}

		/// <summary>
		/// Same shape as UpdateLisUsers but routed to the web-user method, so callers must pick the
		/// method that matches the kind of user in the list.
		/// </summary>
		[WebMethod]
		public void UpdateLisWebUsers(string userId, string password, List<LisUser> lisUsers)
		{
			ServiceLogic.UpdateLisWebUsers(userId, password, lisUsers);
		}


		/// <summary>
		/// startAt and endAt are passed straight through; how they bound the returned references is
		/// decided in ServiceLogic.
		/// </summary>
		[WebMethod]
		public List<WebReference> GetWebReferences(string userId, string password, int startAt, int endAt)
		{
			return ServiceLogic.GetWebReferences(userId, password, startAt, endAt);
		}

		[WebMethod]
		public List<LisUser> GetWebUsers(string userId, string password)
		{
			return ServiceLogic.GetWebUsers(userId, password);
		}

		[WebMethod]
		public List<LisUser> GetMaintenanceUsers(string userId, string password)
		{
			return ServiceLogic.GetMaintenanceUsers(userId, password);
		}

		[WebMethod]
		public List<LisGroup> GetGroupList(string userId, string password)
		{
			return ServiceLogic.GetGroupList(userId, password);
		}

		[WebMethod]
		public List<LisHide> GetGroupHideList(string userId, string password)
		{
			return ServiceLogic.GetGroupHideList(userId, password);
		}

		/// <summary>
		/// AddUpdateGroupList and CleanGroupList take the same list type; which groups each adds,
		/// changes or removes is decided in ServiceLogic.
		/// </summary>
		[WebMethod]
		public void AddUpdateGroupList(string userId, string password, List<LisGroup> newGroups)
		{
			ServiceLogic.AddUpdateGroupList(userId, password, newGroups);
		}

		[WebMethod]
		public void CleanGroupList(string userId, string password, List<LisGroup> newGroups)
		{
			ServiceLogic.CleanGroupList(userId, password, newGroups);
		}

		[WebMethod]
		public void UpdateHides(string userId, string password, List<LisHide> newHides)
		{
			ServiceLogic.UpdateHides(userId, password, newHides);
		}

		[WebMethod]
		public bool IsAttachmentPresent(string userId, string password, string attachmentName)
		{
			return ServiceLogic.IsAttachmentPresent(userId, password, attachmentName);
		}

		[WebMethod]
		public bool HasGroups(string userId, string password)
		{
			return ServiceLogic.HasGroups(userId, password);
		}

		[WebMethod]
		public bool TestIdAndPassword(string userId, string password)
		{
			return ServiceLogic.TestIdAndPassword(userId, password);
		}

		/// <summary>
		/// The only method without credentials, so any caller can ask whether the database is
		/// synchronisable.
		/// </summary>
		[WebMethod]
		public bool IsDatabaseSynchronisable()
		{
			return ServiceLogic.IsDatabaseSynchronisable();
		}
	}
}
