<%@ Page Language="C#" Inherits="ALNEVO.InternalError" %>
<!DOCTYPE html>
<html>
<head><title>Error - Local Information System</title></head>
<body>
<form id="error" runat="server">
<h1>Sorry, there is a problem</h1>
<asp:Panel ID="noErrorId" runat="server" Visible="false"><p>An error occurred, but its kind is not known.</p></asp:Panel>
<asp:Panel ID="missingConfigurationFile" runat="server" Visible="false"><p>The settings file LocalInformation.config cannot be found.</p></asp:Panel>
<asp:Panel ID="invalidConfigurationFile" runat="server" Visible="false"><p>The settings file LocalInformation.config is not valid XML.</p></asp:Panel>
<asp:Panel ID="missingDatabaseNameNode" runat="server" Visible="false"><p>The settings file names no database (databaseName).</p></asp:Panel>
<asp:Panel ID="missingDatabaseDirectory" runat="server" Visible="false"><p>The settings file names no database folder (databaseDirectory).</p></asp:Panel>
<asp:Panel ID="missingConnectionString" runat="server" Visible="false"><p>No database connection could be worked out from the settings.</p></asp:Panel>
<asp:Panel ID="missingSqlConnectionString" runat="server" Visible="false"><p>UseSql is set, but web.config has no LocalInformationSystem connection string.</p></asp:Panel>
<asp:Panel ID="loggingProblem" runat="server" Visible="false"><p>The search log cannot be written: check that the log folder exists and can be written to.</p></asp:Panel>
<asp:Panel ID="unknownPage" runat="server" Visible="false"><p>The page you asked for does not exist.</p></asp:Panel>
<asp:Panel ID="dodgyCharacters" runat="server" Visible="false"><p>What you typed holds characters that are not allowed, such as &lt; or &gt;.</p></asp:Panel>
<asp:Panel ID="problemViewstate" runat="server" Visible="false"><p>The page had expired or was changed. Please start again.</p></asp:Panel>
<asp:Panel ID="invalidEditId" runat="server" Visible="false"><p>The item to edit does not exist.</p></asp:Panel>
<asp:Panel ID="cantchangepassword" runat="server" Visible="false"><p>Passwords cannot be changed: the database is not updateable.</p></asp:Panel>
<asp:Panel ID="cantchangepassword2" runat="server" Visible="false"><p>Changing passwords is not allowed.</p></asp:Panel>
<asp:Panel ID="invaliduserlistrequest" runat="server" Visible="false"><p>The user list was asked for without its page, rows or type.</p></asp:Panel>
<asp:Panel ID="invalidgrouplistrequest" runat="server" Visible="false"><p>The group list was asked for without its page or rows.</p></asp:Panel>
<asp:Panel ID="invalidattachmentlistrequest" runat="server" Visible="false"><p>The attachment list was asked for without its page or rows.</p></asp:Panel>
<asp:Panel ID="backafterlogout" runat="server" Visible="false"><p>You have logged out. Please start again from the search page.</p></asp:Panel>
<asp:Panel ID="invalidattachmentrequest" runat="server" Visible="false"><p>No attachment was named.</p></asp:Panel>
<asp:Panel ID="unknownattachment" runat="server" Visible="false"><p>The attachment does not exist or you may not see it.</p></asp:Panel>
<asp:Panel ID="attachmentsnotsupported" runat="server" Visible="false"><p>Attachments are not supported by this database.</p></asp:Panel>
<asp:Panel ID="maximumrequestlengthexceeded" runat="server" Visible="false"><p>The file sent is larger than allowed.</p></asp:Panel>
<asp:Panel ID="untrappedError" runat="server" Visible="false"><p>An unexpected error occurred; it has been reported by e-mail.</p></asp:Panel>
<p><a href="LIS.aspx">Search</a></p>
</form>
</body>
</html>
