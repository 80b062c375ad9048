<%@ Page Language="C#" Inherits="ALNEVO.DatabaseUpdater" %>
<!DOCTYPE html>
<html>
<head><title>Database updater - Local Information System</title></head>
<body>
<form id="databaseUpdater" runat="server">
<h1>Database updater</h1>
<asp:Panel ID="pnlDatabaseUpdateNeeded" runat="server" Visible="false">
  <p>The database has an old layout and must be updated. Take a backup of the database first.</p>
  <p id="errorMessage" runat="server" class="error"></p>
  <asp:LinkButton ID="btnConfirm" runat="server" Text="I have taken a backup" OnClick="OnBackupConfirm" />
  <asp:LinkButton ID="btnUpdate" runat="server" Text="Update the database" Visible="false" OnClick="OnUpdate" />
</asp:Panel>
<asp:Panel ID="pnlDatabaseUpToDate" runat="server"><p>The database layout is up to date.</p></asp:Panel>
<asp:Panel ID="pnlUsingSqlServer" runat="server">
  <p>The database is held in SQL Server.</p>
  <asp:Panel ID="pnlIsUpdateable" runat="server">
    <p>The database is updateable: items are changed through this site.</p>
    <p id="makeSynchronisableError" runat="server" class="error"></p>
    <asp:LinkButton ID="btnMakeSynchronisable" runat="server" Text="Make it synchronisable" OnClick="OnMakeSynchronisable" />
    <asp:LinkButton ID="btnMakeSynchronisableConfirm" runat="server" Text="Confirm: make it synchronisable" Visible="false" OnClick="OnMakeSynchronisableConfirm" />
  </asp:Panel>
  <asp:Panel ID="pnlIsSynchronisable" runat="server">
    <p>The database is synchronisable: items are copied in from another database.</p>
    <p id="makeUpdateableError" runat="server" class="error"></p>
    <asp:LinkButton ID="btnMakeUpdateable" runat="server" Text="Make it updateable" OnClick="OnMakeUpdateable" />
    <asp:LinkButton ID="btnMakeUpdateableConfirm" runat="server" Text="Confirm: make it updateable" Visible="false" OnClick="OnMakeUpdateableConfirm" />
  </asp:Panel>
</asp:Panel>
<asp:Panel ID="pnlUsingAccess" runat="server">
  <p>The database is an Access file.</p>
  <p id="accessIsUpdateable" runat="server">It is updateable: items are changed through this site.</p>
  <p id="accessIsSynchronisable" runat="server">It is synchronisable: items are copied in from another database.</p>
</asp:Panel>
<asp:Panel ID="pnlDeleteData" runat="server">
  <p id="deleteDataSuccess" runat="server"></p>
  <asp:LinkButton ID="btnDeleteData" runat="server" Text="Delete all data" OnClick="OnDeleteData" />
  <asp:LinkButton ID="btnDeleteDataConfirm" runat="server" Text="Confirm: delete all data" Visible="false" OnClick="OnDeleteDataConfirm" />
</asp:Panel>
<asp:Panel ID="pnlRefreshSearchData" runat="server">
  <p id="refreshSearchDataSuccess" runat="server"></p>
  <asp:LinkButton ID="btnRebuildSearchData" runat="server" Text="Rebuild the search data" OnClick="OnRebuildSearchData" />
  <asp:LinkButton ID="btnRebuildSearchDataConfirm" runat="server" Text="Confirm: rebuild the search data" Visible="false" OnClick="OnRebuildSearchDataConfirm" />
</asp:Panel>
<p><a href="LIS.aspx">Search</a></p>
</form>
</body>
</html>
