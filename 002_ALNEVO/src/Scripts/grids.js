// Grids of the maintenance pages: free jqGrid reads a list page of the site (jqGrid XML) and sends
// each change to its edit page, which answers with an empty text or the error to show.
function lisGrid(table, url, editurl, colNames, colModel, navOptions) {
    var answer = function (response) {
        var text = $.trim(response.responseText);
        return [text === "", text];
    };
    $(table).jqGrid({ url: url, datatype: "xml", colNames: colNames, colModel: colModel, rowNum: 20,
        pager: true, editurl: editurl, height: "auto", sortname: colModel[0].name })
        .jqGrid("navGrid", $.extend({ search: false, view: false, addtext: "Add", edittext: "Change", deltext: "Delete", refreshtext: "Refresh" }, navOptions),
            { afterSubmit: answer, closeAfterEdit: true },
            { afterSubmit: answer, closeAfterAdd: true },
            { afterSubmit: answer });
}
