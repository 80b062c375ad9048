<%@ Page Language="C#" Inherits="ALNEVO.ChangePassword" %>
<!DOCTYPE html>
<html>
<head><title>Change password - Local Information System</title></head>
<body>
<form id="form" runat="server">
<h1>Change your password</h1>
<p>The new password must be at least <asp:Literal ID="passwordLength" runat="server" /> characters long.</p>
<ul>
  <li id="mixedCaseMandatory" runat="server">It must hold both upper and lower case letters.</li>
  <li id="specialCharacterMandatory" runat="server">It must hold a character that is not a letter or a digit.</li>
</ul>
<p><asp:Label ID="labPassword" runat="server" AssociatedControlID="txtPassword" Text="New password" />
  <asp:TextBox ID="txtPassword" runat="server" TextMode="Password" />
  <asp:CustomValidator ID="passwordValidator" runat="server" Display="Dynamic" ErrorMessage="The password does not meet the rules above" /></p>
<p><asp:Label ID="labPassword2" runat="server" AssociatedControlID="txtPassword2" Text="New password again" />
  <asp:TextBox ID="txtPassword2" runat="server" TextMode="Password" />
  <asp:CompareValidator ID="comparePasswords" runat="server" ControlToValidate="txtPassword2" ControlToCompare="txtPassword" Display="Dynamic" ErrorMessage="The two passwords differ" /></p>
<p><asp:LinkButton ID="btnUpdate" runat="server" Text="Change password" OnClick="OnUpdate" /> <a href="LIS.aspx">Cancel</a></p>
<p><asp:Literal ID="message" runat="server" /></p>
</form>
</body>
</html>
