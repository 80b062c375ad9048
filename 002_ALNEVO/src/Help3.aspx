<%@ Page Language="C#" Inherits="ALNEVO.Help3" %>
<!DOCTYPE html>
<html>
<head><title>Help - Local Information System</title></head>
<body>
<h1>Help</h1>
<p>Type words and choose Search to find items; choose A-Z to list items by the start of their title.</p>
<p><a href="LIS.aspx">Back to the search page</a></p>
</body>
</html>
