<%@ Page Language="C#" Inherits="ALNEVO.MaintainGroups" %>
<!DOCTYPE html>
<html>
<head><title>Maintain groups - Local Information System</title>
<link rel="stylesheet" href="node_modules/free-jqgrid/dist/css/ui.jqgrid.min.css" /><link rel="stylesheet" href="Styles/grids.css" />
<script src="node_modules/jquery/dist/jquery.min.js"></script>
<script src="node_modules/free-jqgrid/dist/jquery.jqgrid.min.js"></script>
<script src="Scripts/grids.js"></script></head>
<body>
<h1>Maintain groups</h1>
<p id="groupsSuccess" runat="server"></p>
<table id="groups"></table>
<form id="GroupUsage" runat="server">
<h2>Group usage</h2>
<p><asp:DropDownList ID="ddGroup" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ShowGroupReferences" /></p>
<asp:Literal ID="litGroupReferences" runat="server" />
</form>
<p><a href="LIS.aspx">Search</a></p>
<script>
var flag = { width: 120, editable: true, formatter: "checkbox", edittype: "checkbox", editoptions: { value: "on:off" } };
lisGrid("#groups", "GetGroupList.aspx", "EditGroup.aspx", ["Group id", "Description", "Show More", "Show soft keys", "Show log in", "Show change password"],
    [{ name: "GroupId", width: 100, editable: true, editrules: { required: true } },
     { name: "GroupDescription", width: 250, editable: true, editrules: { required: true } },
     $.extend({ name: "ShowMore" }, flag), $.extend({ name: "ShowSoftKeys" }, flag),
     $.extend({ name: "ShowLogin" }, flag), $.extend({ name: "ShowChangePassword" }, flag)]);
</script>
</body>
</html>
