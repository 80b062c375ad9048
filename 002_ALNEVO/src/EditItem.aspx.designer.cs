namespace ALNEVO
{
    public partial class EditItem
    {
        protected global::System.Web.UI.HtmlControls.HtmlGenericControl pageTitle;
        protected global::System.Web.UI.HtmlControls.HtmlGenericControl editingItem;
        protected global::System.Web.UI.WebControls.Literal currentItemId;
        protected global::System.Web.UI.HtmlControls.HtmlForm form;
        protected global::System.Web.UI.WebControls.Panel pnlSearchTermsWarning;
        protected global::System.Web.UI.WebControls.Literal litSearchTermLength;
        protected global::System.Web.UI.WebControls.Literal litSearchTermLimit;
        protected global::System.Web.UI.WebControls.CheckBox chkOverrideSearchTermsWarning;
        protected global::System.Web.UI.WebControls.Panel pnlSearchTermTooLong;
        protected global::System.Web.UI.WebControls.Literal litSearchTermTooLong;
        protected global::System.Web.UI.WebControls.Panel pnlHideTagsInvalid;
        protected global::System.Web.UI.WebControls.Literal litHideTagsInvalid;
        protected global::CKEditor.NET.CKEditorControl CKEditor;
        protected global::System.Web.UI.WebControls.Label labTitle;
        protected global::System.Web.UI.WebControls.TextBox txtTitle;
        protected global::System.Web.UI.WebControls.RequiredFieldValidator valTitle;
        protected global::System.Web.UI.WebControls.Label labRef;
        protected global::System.Web.UI.WebControls.TextBox txtRef;
        protected global::System.Web.UI.WebControls.Label labReviewDate;
        protected global::System.Web.UI.WebControls.TextBox txtReviewDate;
        protected global::System.Web.UI.WebControls.CustomValidator valReviewDate;
        protected global::System.Web.UI.WebControls.Label labPopularity;
        protected global::System.Web.UI.WebControls.RadioButtonList rblPopularity;
        protected global::System.Web.UI.WebControls.Panel pnlAdded;
        protected global::System.Web.UI.WebControls.Label labAdded;
        protected global::System.Web.UI.WebControls.TextBox txtAdded;
        protected global::System.Web.UI.WebControls.Panel pnlChanged;
        protected global::System.Web.UI.WebControls.Label labChanged;
        protected global::System.Web.UI.WebControls.TextBox txtChanged;
        protected global::System.Web.UI.WebControls.Literal litSearchTerms;
        protected global::System.Web.UI.WebControls.Label labSearchTerms;
        protected global::System.Web.UI.WebControls.TextBox txtSearchTerms;
        protected global::System.Web.UI.WebControls.TextBox altIndexesIsOpen;
        protected global::System.Web.UI.WebControls.Literal litStopList;
        protected global::System.Web.UI.WebControls.Panel pnlUnknownDocument;
        protected global::System.Web.UI.WebControls.Literal litUnknownDocumentText;
        protected global::System.Web.UI.WebControls.TextBox jqGridWebLinksContent;
        protected global::System.Web.UI.WebControls.TextBox webLinksIsOpen;
        protected global::System.Web.UI.WebControls.Literal webLinkDataLoad;
        protected global::System.Web.UI.WebControls.TextBox jqGridDocLinksContent;
        protected global::System.Web.UI.WebControls.TextBox docLinksIsOpen;
        protected global::System.Web.UI.WebControls.Literal docLinkDataLoad;
        protected global::System.Web.UI.WebControls.Panel pnlHides;
        protected global::System.Web.UI.WebControls.CheckBoxList cblHides;
        protected global::System.Web.UI.WebControls.TextBox hidesIsOpen;
        protected global::System.Web.UI.WebControls.LinkButton btnUpdate;
        protected global::System.Web.UI.WebControls.LinkButton btnCancel;
        protected global::System.Web.UI.WebControls.LinkButton btnDelete;
        protected global::System.Web.UI.WebControls.Literal html;
        protected global::System.Web.UI.WebControls.Literal result;
    }
}
