<%@ Page Language="C#" Inherits="ALNEVO.LIS" %>
<!DOCTYPE html>
<html>
<head><title>Local Information System</title></head>
<body>
<form id="form" runat="server">
<p>
  <asp:TextBox ID="search" runat="server" />
  <asp:LinkButton ID="searchButton" runat="server" Text="Search" ToolTip="Search the index" OnClick="OnSearchButtonClick" />
  <asp:LinkButton ID="azButton" runat="server" Text="A-Z" ToolTip="Titles starting with the text" OnClick="OnAzButtonClick" />
  <asp:LinkButton ID="fullTextButton" runat="server" Text="Full text" ToolTip="Search the whole text" OnClick="OnFullTextButtonClick" />
  <asp:LinkButton ID="moreButton" runat="server" Text="More" OnClick="OnMoreButtonClick" />
</p>
<p>
  <asp:LinkButton ID="changeButton" runat="server" Text="Changed before" Visible="false" OnClick="OnChangeButtonClick" />
  <asp:LinkButton ID="reviewButton" runat="server" Text="Review by" Visible="false" OnClick="OnReviewButtonClick" />
  <asp:LinkButton ID="recentButton" runat="server" Text="Changed since" Visible="false" OnClick="OnRecentButtonClick" />
  <asp:LinkButton ID="dbButton" runat="server" Text="DB id" Visible="false" OnClick="OnDBButtonClick" />
  <asp:LinkButton ID="liButton" runat="server" Text="LI ref" Visible="false" OnClick="OnLIButtonClick" />
  <asp:LinkButton ID="lessButton" runat="server" Text="Less" Visible="false" OnClick="OnLessButtonClick" />
</p>
<asp:RadioButtonList ID="sortOrder" runat="server" RepeatDirection="Horizontal">
  <asp:ListItem Value="A" Selected="True">By title</asp:ListItem>
  <asp:ListItem Value="R">Most recently changed first</asp:ListItem>
</asp:RadioButtonList>
<p id="softButtonParaA" runat="server" visible="false"><asp:LinkButton ID="softButtonA" runat="server" CssClass="softButton" Visible="false" OnClick="OnSoftButtonAClick" /></p>
<p id="softButtonParaB" runat="server" visible="false"><asp:LinkButton ID="softButtonB" runat="server" CssClass="softButton" Visible="false" OnClick="OnSoftButtonBClick" /></p>
<div id="help" runat="server">Type one or more words and press Search. Put "-" before a word to leave out items with it; "*all" lists every item.</div>
<p>
  <a id="helpButton" runat="server" href="Help.aspx">Help</a>
  <span id="addAnItem" runat="server"><a href="EditItem.aspx">Add an item</a></span>
  <span id="logOut" runat="server"><asp:LinkButton ID="logOutButton" runat="server" Text="Log out" CausesValidation="false" OnClick="OnLogOutClick" /></span>
  <span id="logIn" runat="server"><a href="ValidateUser.aspx?return=Lis.aspx">Log in</a></span>
  <span id="changePassword" runat="server"><a href="ChangePassword.aspx">Change password</a></span>
</p>
<asp:Panel ID="intro" runat="server"><h1>Local Information System</h1><p><asp:Label ID="bureauName" runat="server" /></p></asp:Panel>
<asp:Panel ID="intro2" runat="server" Visible="false"><asp:Label ID="alternateSplashText" runat="server" /></asp:Panel>
<asp:Panel ID="errorMessagePanel" runat="server" Visible="false"><p id="errorMessagePara" runat="server" class="error"></p></asp:Panel>
<asp:Panel ID="searchResults" runat="server" Visible="false">
  <asp:Repeater ID="resultItems" runat="server"><ItemTemplate>
    <div class="item">
      <h2><%# GetPopularityImage((Model.Enums.Popularity)Eval("ItemPopularity")) %> <%# HttpUtility.HtmlEncode((string)Eval("ItemTitle")) %> <%# GetEditIcon((int)Eval("ItemId")) %></h2>
      <p class="subHead"><%# GetSubHeadText((DateTime)Eval("WhenLastChanged"), (string)Eval("MatchingIndexEntry")) %></p>
      <div class="itemText"><%# Eval("ItemText") %></div>
      <%# GetReferenceText((string)Eval("ItemRef")) %>
      <%# GetLinkText((int)Eval("ItemId")) %>
    </div>
  </ItemTemplate></asp:Repeater>
  <p id="obscureItemsPrompt" runat="server">Less used items that also match:</p>
  <asp:Repeater ID="obscureItemsList" runat="server"><ItemTemplate>
    <p><a href="LIS.aspx?id=<%# Eval("ItemId") %>"><%# HttpUtility.HtmlEncode((string)Eval("ItemTitle")) %></a></p>
  </ItemTemplate></asp:Repeater>
</asp:Panel>
<asp:Panel ID="resultsToCsv" runat="server" Visible="false"><asp:LinkButton ID="btnSaveResults" runat="server" OnClick="OnSaveResults" /></asp:Panel>
<p class="version">Version <asp:Label ID="versionNumber" runat="server" /></p>
</form>
</body>
</html>
