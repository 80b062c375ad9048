using System;
using System.Collections.Generic;

namespace Logic {
  public static class ServiceLogic {
    // Get all the items and title for the LIS host
    public static List<Model.BasicItemData> GetBasicItemList(string userId, string password) {
      var configValues = ConfigLogic.GetConfigurationValues(false);
      if (configValues.IsDatabaseUpdateable) {
        throw new Exception("You are not allowed to synchronise with a database that can be updated via the web site");
        // This is to cover the chance that the master data source is the editable data
        // source, as opposed to a private copy read by the host from which to update
        // the data read by the web.
        // Running this method would destroy the web database
        // because this method does not return the short titles or review dates.
      }
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      // DateLastModified is dropped in the Basic...
      return configValues.UseSql ? DataAccess.SqlDatabase.GetBasicItemList(configValues) : DataAccess.AccessDatabase.GetBasicItemList(configValues);
    }

    // Get all the items and title for the LIS host (without the check as to whether the web source is updateable)
    public static List<Model.BasicItemData> GetBasicItemList2(string userId, string password) {
      var configValues = ConfigLogic.GetConfigurationValues(false);
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      // DateLastModified is dropped in the Basic...
      return configValues.UseSql ? DataAccess.SqlDatabase.GetBasicItemList(configValues) : DataAccess.AccessDatabase.GetBasicItemList(configValues);
    }

    // Delete a record from the database (the web source database)
    public static void DeleteItem(string userId, string password, int itemId) {
      var configValues = ConfigLogic.GetConfigurationValues(false);
      if (configValues.IsDatabaseUpdateable) {
        throw new Exception("You are not allowed to synchronise with a database that can be updated via the web site");
        // Running this method would destroy the web database,
        // because this method updates the database, but it cannot
        // include all the details of all the items in the database, and
        // then restore from the other database to make up the numbers.
        // Doing that would involve deleting a LOT of attachments.
      }
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      if (configValues.UseSql) {
        DataAccess.SqlDatabase.DeleteItem(configValues, itemId);
      } else {
        DataAccess.AccessDatabase.DeleteItem(configValues, itemId);
      }
    }

    // Get a record from the database (the source database)
    public static Model.LisEntry GetItem(string userId, string password, int itemId) {
      var configValues = ConfigLogic.GetConfigurationValues(false);
      if (configValues.IsDatabaseUpdateable) {
        throw new Exception("You are not allowed to synchronise with a database that can be updated via the web site");
        // Maybe not needed, as it only reads, but better to be safe.
        // Normally the host would not have any item list from a database that
        // could be updated with a date last modified, but if it did the code would crash
        // because no date last modified would be sent by the web.
        // Furthermore this method would actually be not updating
        // the web database when it synched so it would be quite useless.
      }
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      return configValues.UseSql ? DataAccess.SqlDatabase.GetItem(configValues, itemId) : DataAccess.AccessDatabase.GetItem(configValues, itemId);
    }

    // Get a record from the database (the web source database, if there is the possibility that they are not the same)
    // (made obsolete by the service automatically moving from the back to the front end,
    // so that the host program talks to the master database. Previously the host program
    // talked to the front end (which is now the back end))
    public static Model.LisEntry GetItem2(string userId, string password, int itemId) {
      var configValues = ConfigLogic.GetConfigurationValues(false);
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      var returnValue = configValues.UseSql ? DataAccess.SqlDatabase.GetItem(configValues, itemId) : DataAccess.AccessDatabase.GetItem(configValues, itemId);
      if (!returnValue.ReviewDate.HasValue) {
        returnValue.ReviewDate = DateTime.MinValue;
      }
      return returnValue;
    }

    // Update a record in the database (the web source database)
    public static void UpdateItem(string userId, string password, Model.LisEntry entry) {
      var configValues = ConfigLogic.GetConfigurationValues(false);
      if (configValues.IsDatabaseUpdateable) {
        throw new Exception("You are not allowed to synchronise with a database that can be updated via the web site");
        // Running this method would destroy the web database,
        // because this method updates the database, but it cannot
        // include all the details of all the items in the database, and
        // then restore from the other database to make up the numbers.
        // Doing that would involve deleting a LOT of attachments.
      }
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      if (configValues.UseSql) {
        entry.SearchTextOnly = Helpers.GetSearchTextFromItemText(entry.ItemTitle + " " + entry.ItemText, configValues);
        entry.SearchTerms = ItemLogic.UpdateSearchTerms(entry, configValues);
        DataAccess.SqlDatabase.UpdateItem(configValues, entry);
      } else {
        DataAccess.AccessDatabase.UpdateItem(configValues, entry);
      }
    }

    // Add a record to the database (to the web source database)
    public static void AddItem(string userId, string password, Model.LisEntry entry) {
      var configValues = ConfigLogic.GetConfigurationValues(false);
      if (configValues.IsDatabaseUpdateable) {
        throw new Exception("You are not allowed to synchronise with a database that can be updated via the web site");
        // Running this method would destroy the web database,
        // because this method updates the database, but it cannot
        // include all the details of all the items in the database, and
        // then restore from the other database to make up the numbers.
        // Doing that would involve deleting a LOT of attachments.
      }
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      if (configValues.UseSql) {
        entry.SearchTextOnly = Helpers.GetSearchTextFromItemText(entry.ItemTitle + " " + entry.ItemText, configValues);
        entry.SearchTerms = ItemLogic.UpdateSearchTerms(entry, configValues);
        DataAccess.SqlDatabase.InsertItem(configValues, entry);
      } else {
        DataAccess.AccessDatabase.InsertItem(configValues, entry);
      }
    }

    // Update many records from the the host program (in the maintenance part of the system)
    public static void UpdateLisUsers(string userId, string password, List<Model.LisUser> newUsers) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (configValues.IsDatabaseUpdateable) {
        throw new Exception("You are not allowed to synchronise with a database that can be updated via the web site");
        // Running this method would destroy the web database,
        // because it blindly updates the users (both web and maintenance) despite
        // the fact that the host usually does not keep mention of users whose
        // database entries are blank (the web users).
      }
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      var anyChanges = configValues.UseSql ? DataAccess.SqlDatabase.UpdateLisUsers(newUsers, configValues, true) : DataAccess.AccessDatabase.UpdateLisUsers(newUsers, configValues, true);
      if (anyChanges) {
        ConfigLogic.GetConfigurationValues(true); // Get it read again so that the changed users are present.
      }
    }

    // Update many records from the the host program (in the web part of the system)
    public static void UpdateLisWebUsers(string userId, string password, List<Model.LisUser> newUsers) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (configValues.IsDatabaseUpdateable) {
        throw new Exception("You are not allowed to synchronise with a database that can be updated via the web site");
        // Running this method would destroy the web database,
        // because it blindly updates the users (both web and maintenance) despite
        // the fact that the host usually does not keep mention of users whose
        // database entries are blank (the web users).
      }
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      var anyChanges = configValues.UseSql ? DataAccess.SqlDatabase.UpdateLisUsers(newUsers, configValues, false) : DataAccess.AccessDatabase.UpdateLisUsers(newUsers, configValues, false);
      if (anyChanges) {
        ConfigLogic.GetConfigurationValues(true); // Get it read again so that the changed users are present.
      }
    }

    // Get web references out of all the tables of links and the data. (to the host program)
    public static List<Model.WebReference> GetWebReferences(string userId, string password, int startAt, int endAt) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      // Get all the entries first of all
      List<Model.WebReference> returnValue = new List<Model.WebReference>();
      List<Model.LisEntry> entries = new List<Model.LisEntry>();
      if (configValues.UseSql) {
        returnValue = DataAccess.SqlDatabase.GetWebReferences(startAt, endAt, configValues);
        entries = DataAccess.SqlDatabase.GetItemText(startAt, endAt, configValues);
      } else {
        returnValue = DataAccess.AccessDatabase.GetWebReferences(startAt, endAt, configValues);
        entries = DataAccess.AccessDatabase.GetItemText(startAt, endAt, configValues);
      }

      // Look through all the string values in each entry for the http
      foreach (var entry in entries) {
        while (entry.ItemText.ToLower().Contains("http://solnetix")) {
          var thisUrl = string.Empty;
          var locateHttp = entry.ItemText.ToLower().IndexOf("http://solnetix");
          for (var i = locateHttp; i < entry.ItemText.Length; i++) {
            var thisChar = entry.ItemText.Substring(i, 1);
            if (thisChar == "\'" || thisChar == "\"" || thisChar == "<") {
              break;
            }
            thisUrl += thisChar;
          }
          var webRef = new Model.WebReference();
          webRef.ItemId = entry.ItemId;
          webRef.ItemTitle = entry.ItemTitle;
          webRef.Url = thisUrl;
          webRef.SequenceNumber = -1; // Type attachment
          returnValue.Add(webRef);
          entry.ItemText = SearchLogic.ReplaceSolnetixLink(entry.ItemText, locateHttp, string.Empty);
        }
      }

      return returnValue;
    }

    // Called from the host program to determine whether a record with this ID really does
    // have a record in the web source database.
    public static bool IsEntryInDatabase(string userId, string password, int itemId) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      return configValues.UseSql ? DataAccess.SqlDatabase.IsEntryInDatabase(itemId, configValues) : DataAccess.AccessDatabase.IsEntryInDatabase(itemId, configValues);
    }

    // Get all the web users
    public static List<Model.LisUser> GetWebUsers(string userId, string password) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      return AccessLogic.GetUserList(false, configValues);
    }

    // Get all the maintenance users. Made obsolete by the re-write of the host program
    public static List<Model.LisUser> GetMaintenanceUsers(string userId, string password) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      return AccessLogic.GetUserList(true, configValues);
    }

    // Get group list for synchronisation
    public static List<Model.LisGroup> GetGroupList(string userId, string password) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      var returnValue = configValues.AvailableGroups;
      returnValue.Sort(new ByGroupId());
      return returnValue;
    }

    // Get group hide list for synchronisation
    public static List<Model.LisHide> GetGroupHideList(string userId, string password) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      return AccessLogic.GetGroupHideList(configValues);
    }

    // Add or update group list for synchronisation
    public static void AddUpdateGroupList(string userId, string password, List<Model.LisGroup> newGroups) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (configValues.IsDatabaseUpdateable) {
        throw new Exception("You are not allowed to synchronise with a database that can be updated via the web site");
        // Running this method would destroy the web database,
        // because it blindly updates the users (both web and maintenance) despite
        // the fact that the host usually does not keep mention of users whose
        // database entries are blank (the web users).
      }
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      // Get the comparable lists together.
      var fromIndex = 0;
      var toIndex = 0;
      var localGroups = new List<Model.LisGroup>();
      foreach (var group in configValues.AvailableGroups) {
        localGroups.Add(group);
      }
      localGroups.Sort(new ByGroupId());

      while (fromIndex < newGroups.Count || toIndex < localGroups.Count) {
        // Check for the limits
        if (fromIndex >= newGroups.Count) {
          break;
        }
        if (toIndex >= localGroups.Count) {
          var addError = AccessLogic.AddGroup(newGroups[fromIndex], configValues);
          if (addError != string.Empty) {
            throw new Exception("Problem adding a group from the source database: " + addError);
          }
          fromIndex++;
          continue;
        }

        // The method where they each have objects
        switch (newGroups[fromIndex].GroupId.CompareTo(localGroups[toIndex].GroupId)) {
        case -1:
          var addError = AccessLogic.AddGroup(newGroups[fromIndex], configValues);
          if (addError != string.Empty) {
            throw new Exception("Problem adding a group from the source database: " + addError);
          }
          fromIndex++;
          break;
        default:
          // Check if they need changing
          if (newGroups[fromIndex].GroupDescription != localGroups[toIndex].GroupDescription
            || newGroups[fromIndex].ShowMore != localGroups[toIndex].ShowMore
            || newGroups[fromIndex].ShowSoftKeys != localGroups[toIndex].ShowSoftKeys
            || newGroups[fromIndex].ShowLogin != localGroups[toIndex].ShowLogin
            || newGroups[fromIndex].ShowChangePassword != localGroups[toIndex].ShowChangePassword) {
            var changeError = AccessLogic.ChangeGroup(newGroups[fromIndex], configValues);
            if (changeError != string.Empty) {
              throw new Exception("Problem changing a group from the source database: " + changeError);
            }
          }
          fromIndex++;
          toIndex++;
          break;
        case 1:
          toIndex++;
          break;
        }
      }
    }

    // Clean group list for synchronisation, i.e. delete spurious groups
    public static void CleanGroupList(string userId, string password, List<Model.LisGroup> newGroups) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (configValues.IsDatabaseUpdateable) {
        throw new Exception("You are not allowed to synchronise with a database that can be updated via the web site");
        // Running this method would destroy the web database,
        // because it blindly updates the users (both web and maintenance) despite
        // the fact that the host usually does not keep mention of users whose
        // database entries are blank (the web users).
      }
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      // Get the comparable lists together.
      var fromIndex = 0;
      var toIndex = 0;
      var localGroups = new List<Model.LisGroup>();
      foreach (var group in configValues.AvailableGroups) {
        localGroups.Add(group);
      }
      localGroups.Sort(new ByGroupId());

      while (fromIndex < newGroups.Count || toIndex < localGroups.Count) {
        // Check for the limits
        if (fromIndex >= newGroups.Count) {
          var deleteError = AccessLogic.DeleteGroup(localGroups[toIndex].GroupId, configValues);
          if (deleteError != string.Empty) {
            throw new Exception("Problem deleting a group from the target database: " + deleteError);
          }
          toIndex++;
          continue;
        }
        if (toIndex >= localGroups.Count) {
          break;
        }

        // The method where they each have objects
        switch (newGroups[fromIndex].GroupId.CompareTo(localGroups[toIndex].GroupId)) {
        case -1:
          fromIndex++;
          break;
        case 1:
          var deleteError = AccessLogic.DeleteGroup(localGroups[toIndex].GroupId, configValues);
          if (deleteError != string.Empty) {
            throw new Exception("Problem deleting a group from the target database: " + deleteError);
          }
          toIndex++;
          break;
        default:
          fromIndex++;
          toIndex++;
          break;
        }
      }
    }

    // Takes the entire list, compares against the current items, then deletes any that
    // now exist, and adds any that still don't.
    public static void UpdateHides(string userId, string password, List<Model.LisHide> newHides) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (configValues.IsDatabaseUpdateable) {
        throw new Exception("You are not allowed to synchronise with a database that can be updated via the web site");
        // Running this method would destroy the cross-referencing database.
        // because this method updates the database, but it cannot
        // include all the references to items.
      }
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      var hides = AccessLogic.GetGroupHideList(configValues);
      foreach (var hide in hides) {
        var hideInList = false;
        foreach (var newHide in newHides) {
          if (hide.ItemId == newHide.ItemId && hide.GroupId == newHide.GroupId) {
            hideInList = true;
            break;
          }
        }
        if (!hideInList) {
          AccessLogic.DeleteGroupHide(hide.ItemId, hide.GroupId, configValues);
        }
      }
      foreach (var newHide in newHides) {
        var hideInList = false;
        foreach (var hide in hides) {
          if (hide.ItemId == newHide.ItemId && hide.GroupId == newHide.GroupId) {
            hideInList = true;
            break;
          }
        }
        if (!hideInList) {
          AccessLogic.AddGroupHide(newHide.ItemId, newHide.GroupId, configValues);
        }
      }
    }

    public static bool IsAttachmentPresent(string userId, string password, string attachmentName) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      return AttachmentLogic.IsAttachmentPresent(attachmentName, configValues);
    }

    // This is used by the host when determining whether a machine can be accepted for
    // synchronisation as the web database.
    public static bool TestIdAndPassword(string userId, string password) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      return IsValidUser(userId, password, configValues);
    }

    public static bool HasGroups(string userId, string password) {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      if (!IsValidUser(userId, password, configValues)) {
        throw new Exception("Invalid user");
      }

      return configValues.GroupsDefined;
    }

    public static bool IsDatabaseSynchronisable() {
      var configValues = ConfigLogic.GetConfigurationValues(true);
      return !configValues.IsDatabaseUpdateable;
    }
    
    // function returns true when the user Id is valid.
    // When it returns false the code only knows that it didn't like the supplied userId or Password.
    private static bool IsValidUser(string userId, string password, Model.ConfigurationValues config) {
      // This web service cannot allow a demo user, as the demo user is specific to this implementation.
      if (userId.ToLower() == "demo") {
        return false;
      }

      // go through the users, and if there, returns true, else returns false.
      foreach (var user in config.LisUsers) {
        if (user.UserId.ToLower() == userId.ToLower() && user.Password == password) {
          return true;
        }
      }

      return false;
    }

    // Sorts the groups by their group ID.
    private class ByGroupId : IComparer<Model.LisGroup> {
      #region IComparer<LisGroup> Members

      public int Compare(Model.LisGroup x, Model.LisGroup y) {
        return x.GroupId.CompareTo(y.GroupId);
      }

      #endregion
    }
  }
}
