<%@ Page Language="C#" Inherits="ALNEVO.ValidateUser" %>
<!DOCTYPE html>
<html>
<head><title>Log in - Local Information System</title></head>
<body>
<form id="form" runat="server" defaultbutton="dummySubmit">
<h1>Log in</h1>
<p><asp:Label ID="rubric" runat="server" /></p>
<p><asp:Label ID="labUserId" runat="server" AssociatedControlID="txtUserId" Text="User id" />
  <asp:TextBox ID="txtUserId" runat="server" />
  <asp:RequiredFieldValidator ID="valUserId" runat="server" ControlToValidate="txtUserId" Display="Dynamic" ErrorMessage="Please enter your user id" />
  <asp:CustomValidator ID="valUserId2" runat="server" Display="Dynamic" ErrorMessage="The user id or password is not correct" /></p>
<p><asp:Label ID="labPassword" runat="server" AssociatedControlID="txtPassword" Text="Password" />
  <asp:TextBox ID="txtPassword" runat="server" TextMode="Password" />
  <asp:RequiredFieldValidator ID="valPassword" runat="server" ControlToValidate="txtPassword" Display="Dynamic" ErrorMessage="Please enter your password" /></p>
<p><asp:LinkButton ID="btnSubmit" runat="server" Text="Log in" OnClick="OnSubmitClick" />
  <asp:LinkButton ID="btnAnonymous" runat="server" Text="Continue without logging in" CausesValidation="false" OnClick="OnAnonymousClick" />
  <asp:Button ID="dummySubmit" runat="server" Text="Log in" style="display:none" OnClick="OnSubmitClick" /></p>
<asp:Panel ID="pnlCloseSuggestion" runat="server" Visible="false"><p>You have logged out. Close the browser to end your session.</p></asp:Panel>
</form>
</body>
</html>
