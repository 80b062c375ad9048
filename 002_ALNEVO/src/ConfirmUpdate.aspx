<%@ Page Language="C#" Inherits="ALNEVO.ConfirmUpdate" %>
<!DOCTYPE html>
<html>
<head><title>Update confirmed - Local Information System</title></head>
<body>
<form id="form" runat="server">
<asp:Panel ID="pnlChanged" runat="server" Visible="false"><p>Item <asp:Literal ID="litChangedId" runat="server" /> has been changed.</p></asp:Panel>
<asp:Panel ID="pnlAdded" runat="server" Visible="false"><p>Item <asp:Literal ID="litAddedId" runat="server" /> has been added.</p></asp:Panel>
<asp:Panel ID="pnlDeleted" runat="server" Visible="false"><p>Item <asp:Literal ID="litDeletedId" runat="server" /> has been deleted.</p></asp:Panel>
<asp:Panel ID="pnlSuppressed" runat="server" Visible="false"><p>Updates are ignored in this demonstration version of the system.</p></asp:Panel>
<p><asp:HyperLink ID="linkContinue" runat="server" Text="Continue editing the item" />
  <asp:HyperLink ID="linkShow" runat="server" Text="Show the item" />
  <a href="LIS.aspx">Search</a></p>
</form>
</body>
</html>
