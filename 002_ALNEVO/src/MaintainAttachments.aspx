<%@ Page Language="C#" Inherits="ALNEVO.MaintainAttachments" %>
<!DOCTYPE html>
<html>
<head><title>Maintain attachments - Local Information System</title>
<link rel="stylesheet" href="node_modules/free-jqgrid/dist/css/ui.jqgrid.min.css" /><link rel="stylesheet" href="Styles/grids.css" />
<script src="node_modules/jquery/dist/jquery.min.js"></script>
<script src="node_modules/free-jqgrid/dist/jquery.jqgrid.min.js"></script>
<script src="Scripts/grids.js"></script></head>
<body>
<h1>Maintain attachments</h1>
<form id="form" runat="server" enctype="multipart/form-data">
<h2><img id="uploadTwistie" runat="server" src="Images/twistieright.gif" alt="" onclick="$('#uploadFoldingSection').toggle()" /> Upload a document</h2>
<asp:Panel ID="uploadFoldingSection" runat="server" style="display:none">
  <p>Documents may be up to <asp:Literal ID="litMaximumSize" runat="server" /> MB, of these types: <asp:Literal ID="litAllowedExtensions" runat="server" />.</p>
  <p><asp:FileUpload ID="uplAttachment" runat="server" /></p>
  <p><asp:CheckBox ID="chkOverwriteExisting" runat="server" Text="Replace a document of the same name" /></p>
  <p><asp:CheckBox ID="chkAvailable2Anonymous" runat="server" Text="Anonymous users may see it" /></p>
  <p><asp:LinkButton ID="btnUpload" runat="server" Text="Upload" OnClick="OnUpload" /></p>
  <p id="htmlErrorMessage" runat="server" visible="false"></p>
</asp:Panel>
</form>
<p>A document is reached at <asp:Literal ID="litUrlSample" runat="server" />.</p>
<p id="attachmentsSuccess" runat="server"></p>
<table id="attachments"></table>
<p><a href="LIS.aspx">Search</a></p>
<script>
lisGrid("#attachments", "GetAttachmentList.aspx", "EditAttachment.aspx", ["Name", "Anonymous users", "Size", "Link"],
    [{ name: "AttachmentName", width: 300, editable: true, editrules: { required: true } },
     { name: "Available2Anonymous", width: 120, editable: true, formatter: "checkbox", edittype: "checkbox", editoptions: { value: "on:off" } },
     { name: "Size", width: 100 }, { name: "Link", width: 80, formatter: function (link) { return link; } }], { add: false });
</script>
</body>
</html>
