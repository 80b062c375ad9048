<%@ Page Language="C#" Inherits="ALNEVO.ShowConfigurationValues" %>
<!DOCTYPE html>
<html>
<head><title>Configuration values - Local Information System</title></head>
<body>
<form id="form" runat="server">
<h1>Configuration values</h1>
<h2>Settings file</h2>
<p>Bureau name: <asp:Label ID="bureauName" runat="server" /></p>
<p>Hide document references: <asp:Label ID="hideDocReferences" runat="server" /></p>
<h2>Document link replacements</h2>
<asp:Literal ID="documentLinkReplacements" runat="server" />
<h2>Soft buttons</h2>
<table>
  <tr><th></th><th>Button A</th><th>Button B</th></tr>
  <tr><td>Caption</td><td><asp:Label ID="captionA" runat="server" /></td><td><asp:Label ID="captionB" runat="server" /></td></tr>
  <tr><td>Tooltip</td><td><asp:Label ID="tooltipA" runat="server" /></td><td><asp:Label ID="tooltipB" runat="server" /></td></tr>
  <tr><td>Action</td><td><asp:Label ID="actionA" runat="server" /></td><td><asp:Label ID="actionB" runat="server" /></td></tr>
  <tr><td>Parameter</td><td><asp:Label ID="actionParameterA" runat="server" /></td><td><asp:Label ID="actionParameterB" runat="server" /></td></tr>
  <tr><td>Days counted as new</td><td><asp:Label ID="numberOfDaysForNewA" runat="server" /></td><td><asp:Label ID="numberOfDaysForNewB" runat="server" /></td></tr>
</table>
<h2>Stop list</h2>
<p><asp:Literal ID="stopList" runat="server" /></p>
<h2>Web access</h2>
<p><asp:Literal ID="webAccessControl" runat="server" /></p>
<p><asp:Literal ID="webUserGroups" runat="server" /></p>
<h2>Alternate help pages</h2>
<asp:Literal ID="alternateHelpPages" runat="server" />
<h2>Alternate search page help</h2>
<asp:Literal ID="alternateSearchPageHelpText" runat="server" />
<h2>Alternate splash page text</h2>
<asp:Literal ID="alternateSplashPageText" runat="server" />
<h2>Changes</h2>
<p>Database changes: <asp:Literal ID="databaseChanges" runat="server" /></p>
<p>Password changes: <asp:Literal ID="passwordChanges" runat="server" /></p>
<p>Minimum password length: <asp:Literal ID="litMinPasswordLength" runat="server" /></p>
<p>Mixed case: <asp:Literal ID="litMixedCase" runat="server" /></p>
<p>Special character: <asp:Literal ID="litSpecialCharacter" runat="server" /></p>
<h2>Database</h2>
<p>Connection timeout: <asp:Literal ID="connectionTimeout" runat="server" /></p>
</form>
</body>
</html>
