<%@ Page Language="C#" Inherits="ALNEVO.TestFileReferences" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Test file references - Local Information System</title></head>
<body>
<form id="form" runat="server">
<h1>Test file references</h1>
<table>
  <tr><td>Current user</td><td><asp:Label ID="currentId" runat="server" /></td></tr>
  <tr><td>Application folder</td><td><asp:Label ID="applicationFolder" runat="server" /></td></tr>
  <tr><td>Settings file</td><td><asp:Label ID="configurationFilePath" runat="server" /></td><td><asp:Label ID="configurationFileResult" runat="server" /></td></tr>
  <tr><td>Maintenance settings file</td><td><asp:Label ID="maintenanceConfigFilePath" runat="server" /></td><td><asp:Label ID="maintenanceConfigFileResult" runat="server" /></td></tr>
  <tr><td>Log folder</td><td><asp:Label ID="logDirectoryPath" runat="server" /></td><td><asp:Label ID="logDirectoryResult" runat="server" /></td></tr>
  <tr><td>Connection string</td><td><asp:Label ID="connectionString" runat="server" /></td><td><asp:Label ID="connectionStringDialogue" runat="server" /></td></tr>
  <tr><td>Database file</td><td><asp:Label ID="databaseFilePath" runat="server" /></td><td><asp:Label ID="databaseResult" runat="server" /></td></tr>
  <tr><td>Database open</td><td><asp:Label ID="databaseOpenResult" runat="server" /></td></tr>
  <tr><td>Database providers</td><td><asp:Label ID="providerList" runat="server" /></td></tr>
</table>
<p id="noErrorEmail" runat="server">No ErrorEmailAddress is set in web.config, so errors are not sent by e-mail.</p>
<div id="errorEmail" runat="server" visible="false">
  <p>Errors are sent by e-mail to <asp:Literal ID="errorEmailAddress" runat="server" />.</p>
  <asp:Button ID="btnTestErrorEmail" runat="server" Text="Send a test e-mail" OnClick="OnTestErrorEmail" />
</div>
</form>
</body>
</html>
