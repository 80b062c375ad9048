<%@ Page Language="C#" Inherits="ALNEVO.EditItem" ValidateRequest="false" %>
<%@ Register Assembly="CKEditor.NET" Namespace="CKEditor.NET" TagPrefix="CKEditor" %>
<!DOCTYPE html>
<html>
<head><title>Edit an item - Local Information System</title>
<link rel="stylesheet" href="node_modules/free-jqgrid/dist/css/ui.jqgrid.min.css" /><link rel="stylesheet" href="Styles/grids.css" />
<script src="node_modules/jquery/dist/jquery.min.js"></script>
<script src="node_modules/free-jqgrid/dist/jquery.jqgrid.min.js"></script></head>
<body>
<h1 id="pageTitle" runat="server">Change a Local Information System item</h1>
<p><span id="editingItem" runat="server">Item </span><asp:Literal ID="currentItemId" runat="server" /></p>
<form id="form" runat="server">
<asp:Panel ID="pnlSearchTermsWarning" runat="server" Visible="false">
  <p>The search terms are <asp:Literal ID="litSearchTermLength" runat="server" /> characters long, more than the <asp:Literal ID="litSearchTermLimit" runat="server" /> that are kept.</p>
  <p><asp:CheckBox ID="chkOverrideSearchTermsWarning" runat="server" Text="Save the item with the search terms cut short" /></p>
</asp:Panel>
<asp:Panel ID="pnlSearchTermTooLong" runat="server" Visible="false"><p><asp:Literal ID="litSearchTermTooLong" runat="server" /></p></asp:Panel>
<asp:Panel ID="pnlHideTagsInvalid" runat="server" Visible="false"><p>The [HideFrom] tags in the text are not right: <asp:Literal ID="litHideTagsInvalid" runat="server" /></p></asp:Panel>
<CKEditor:CKEditorControl ID="CKEditor" runat="server" />
<p><asp:Label ID="labTitle" runat="server" AssociatedControlID="txtTitle" Text="Title" />
  <asp:TextBox ID="txtTitle" runat="server" MaxLength="150" Columns="80" />
  <asp:RequiredFieldValidator ID="valTitle" runat="server" ControlToValidate="txtTitle" Display="Dynamic" ErrorMessage="Please give the item a title" /></p>
<p><asp:Label ID="labRef" runat="server" AssociatedControlID="txtRef" Text="Reference" />
  <asp:TextBox ID="txtRef" runat="server" MaxLength="30" /></p>
<p><asp:Label ID="labReviewDate" runat="server" AssociatedControlID="txtReviewDate" Text="Review date" />
  <asp:TextBox ID="txtReviewDate" runat="server" />
  <asp:CustomValidator ID="valReviewDate" runat="server" Display="Dynamic" ErrorMessage="The review date must be a date after today" /></p>
<p><asp:Label ID="labPopularity" runat="server" AssociatedControlID="rblPopularity" Text="Popularity" />
  <asp:RadioButtonList ID="rblPopularity" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
    <asp:ListItem Value="1">Popular</asp:ListItem><asp:ListItem Value="2">Normal</asp:ListItem><asp:ListItem Value="3">Obscure</asp:ListItem>
  </asp:RadioButtonList></p>
<asp:Panel ID="pnlAdded" runat="server"><p><asp:Label ID="labAdded" runat="server" AssociatedControlID="txtAdded" Text="Added" /> <asp:TextBox ID="txtAdded" runat="server" ReadOnly="true" Columns="40" /></p></asp:Panel>
<asp:Panel ID="pnlChanged" runat="server"><p><asp:Label ID="labChanged" runat="server" AssociatedControlID="txtChanged" Text="Changed" /> <asp:TextBox ID="txtChanged" runat="server" ReadOnly="true" Columns="60" /></p></asp:Panel>
<h2>Index entries</h2>
<p>Search terms: <asp:Literal ID="litSearchTerms" runat="server" /></p>
<p><asp:Label ID="labSearchTerms" runat="server" AssociatedControlID="txtSearchTerms" Text="Other index entries, separated by commas" /><br />
  <asp:TextBox ID="txtSearchTerms" runat="server" TextMode="MultiLine" Rows="3" Columns="80" /></p>
<asp:TextBox ID="altIndexesIsOpen" runat="server" style="display:none" />
<script type="text/javascript"><asp:Literal ID="litStopList" runat="server" /></script>
<asp:Panel ID="pnlUnknownDocument" runat="server" Visible="false"><p>These documents are not in the document library: <asp:Literal ID="litUnknownDocumentText" runat="server" /></p></asp:Panel>
<h2>Web links</h2>
<table id="webLinks"></table>
<asp:TextBox ID="jqGridWebLinksContent" runat="server" style="display:none" />
<asp:TextBox ID="webLinksIsOpen" runat="server" style="display:none" />
<asp:Literal ID="webLinkDataLoad" runat="server" />
<h2>Document links</h2>
<table id="docLinks"></table>
<asp:TextBox ID="jqGridDocLinksContent" runat="server" style="display:none" />
<asp:TextBox ID="docLinksIsOpen" runat="server" style="display:none" />
<asp:Literal ID="docLinkDataLoad" runat="server" />
<asp:Panel ID="pnlHides" runat="server"><h2>Hide from groups</h2>
  <asp:CheckBoxList ID="cblHides" runat="server" />
  <asp:TextBox ID="hidesIsOpen" runat="server" style="display:none" /></asp:Panel>
<p><asp:LinkButton ID="btnUpdate" runat="server" Text="Update" OnClientClick="updateHtml();" OnClick="OnUpdate" />
  <asp:LinkButton ID="btnCancel" runat="server" Text="Cancel" CausesValidation="false" OnClick="OnCancel" />
  <asp:LinkButton ID="btnDelete" runat="server" Text="Delete" CausesValidation="false" OnClientClick="if (!confirm('Delete this item?')) return false;" OnClick="OnDelete" /></p>
<asp:Literal ID="html" runat="server" /><asp:Literal ID="result" runat="server" />
</form>
<script>
// The link grids edit webLinkData and docLinkData in the page; updateHtml hands them to the server
// as "[linkId||]sequence||address||description" records joined by "]][[" (no linkId for new links).
function linkGrid(table, data) {
    $(table).jqGrid({ datatype: "local", data: data, editurl: "clientArray", pager: true, height: "auto", rowNum: 1000,
        localReader: { id: "LinkId" }, sortname: "SequenceNumber", colNames: ["Order", "Address", "Description"],
        colModel: [{ name: "SequenceNumber", width: 60, sorttype: "int", editable: true, editrules: { required: true, integer: true } },
                   { name: "Address", width: 350, editable: true, editrules: { required: true } },
                   { name: "AddressDescription", width: 350, editable: true, editrules: { required: true } }] })
        .jqGrid("navGrid", { search: false, view: false, refresh: false, addtext: "Add", edittext: "Change", deltext: "Delete" },
            { closeAfterEdit: true }, { closeAfterAdd: true }, {});
}
function initialiseEditSections() { linkGrid("#webLinks", webLinkData); linkGrid("#docLinks", docLinkData); }
function linkContent(table) {
    return $.map($(table).jqGrid("getGridParam", "data"), function (link) {
        var fields = [link.SequenceNumber, link.Address, link.AddressDescription];
        if (/^\d+$/.test(link.LinkId)) fields.unshift(link.LinkId);
        return fields.join("||");
    }).join("]][[");
}
function updateHtml() { $("#jqGridWebLinksContent").val(linkContent("#webLinks")); $("#jqGridDocLinksContent").val(linkContent("#docLinks")); }
</script>
</body>
</html>
