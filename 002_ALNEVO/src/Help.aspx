<%@ Page Language="C#" Inherits="ALNEVO.Help" %>
<!DOCTYPE html>
<html>
<head><title>Help - Local Information System</title></head>
<body>
<h1>Help</h1>
<p>Type one or more words in the box and choose <b>Search</b>: you see the items indexed under all of them.
Put a minus sign before a word (<code>-word</code>) to leave out items indexed under it, and type <code>*all</code> to list every item.</p>
<p><b>A-Z</b> lists the items whose titles start with the text typed. <b>More</b> shows further searches:
<b>Changed before</b>, <b>Changed since</b> and <b>Review by</b> take a date, <b>DB id</b> shows the item with that number
and <b>LI ref</b> finds items by their reference. The sort order puts the items by title or with the most recently changed first.</p>
<p><a href="LIS.aspx">Back to the search page</a></p>
</body>
</html>
