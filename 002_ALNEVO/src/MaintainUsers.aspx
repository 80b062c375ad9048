<%@ Page Language="C#" Inherits="ALNEVO.MaintainUsers" %>
<!DOCTYPE html>
<html>
<head><title>Maintain users - Local Information System</title>
<link rel="stylesheet" href="node_modules/free-jqgrid/dist/css/ui.jqgrid.min.css" /><link rel="stylesheet" href="Styles/grids.css" />
<script src="node_modules/jquery/dist/jquery.min.js"></script>
<script src="node_modules/free-jqgrid/dist/jquery.jqgrid.min.js"></script>
<script src="Scripts/grids.js"></script></head>
<body>
<h1>Maintain users</h1>
<h2>Web users</h2>
<p id="webUsersSuccess" runat="server"></p>
<table id="webUsers"></table>
<h2>Maintenance users</h2>
<p id="usersSuccess" runat="server"></p>
<table id="users"></table>
<p><a href="LIS.aspx">Search</a></p>
<script>
var userId = { name: "UserId", width: 200, editable: true, editrules: { required: true } },
    password = { name: "Password", width: 200, editable: true, edittype: "password", editrules: { required: true } };
lisGrid("#webUsers", "GetUserList.aspx?type=w", "EditUser.aspx?type=w", ["User id", "Password"<%= GroupColumnName() %>], [userId, password, <%= GroupEditOptions() %>]);
lisGrid("#users", "GetUserList.aspx?type=m", "EditUser.aspx?type=m", ["User id", "Password"], [userId, password]);
</script>
</body>
</html>
