namespace ALNEVO
{
    public partial class ValidateUser
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form;
        protected global::System.Web.UI.WebControls.Label rubric;
        protected global::System.Web.UI.WebControls.Label labUserId;
        protected global::System.Web.UI.WebControls.TextBox txtUserId;
        protected global::System.Web.UI.WebControls.RequiredFieldValidator valUserId;
        protected global::System.Web.UI.WebControls.CustomValidator valUserId2;
        protected global::System.Web.UI.WebControls.Label labPassword;
        protected global::System.Web.UI.WebControls.TextBox txtPassword;
        protected global::System.Web.UI.WebControls.RequiredFieldValidator valPassword;
        protected global::System.Web.UI.WebControls.LinkButton btnSubmit;
        protected global::System.Web.UI.WebControls.LinkButton btnAnonymous;
        protected global::System.Web.UI.WebControls.Button dummySubmit;
        protected global::System.Web.UI.WebControls.Panel pnlCloseSuggestion;
    }
}
