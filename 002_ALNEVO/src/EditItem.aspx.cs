/*
 * Lets a maintenance user add a new item or edit an existing one, including its HTML body, search
 * terms, web and document links and group hides. On first load, Page_Load checks access and uses
 * the "id" query value to pick add or edit mode. It keeps the user token and item id (0 for a new
 * item) in ViewState, sets up the editor and writes the link data and stop list as JavaScript
 * arrays. OnUpdate reads link rows back from hidden text boxes filled by the client grids and
 * rebuilds those arrays. It then runs its checks in order, stopping at the first failure, and only
 * then saves and transfers to ConfirmUpdate.aspx.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Text;

using Model;
using Logic;
using static Model.Enums;

namespace ALNEVO
{
    public partial class EditItem : System.Web.UI.Page
    {
        protected void Page_Init(object sender, EventArgs e)
        {
            // Asks Internet Explorer to render in its newest document mode instead of a
            // compatibility mode.
            Response.AddHeader("X-UA-Compatible", "IE=edge");
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!Page.IsPostBack)
            {
                ConfigurationValues config = ConfigLogic.GetConfigurationValues(false);
                AccessToken user = AccessLogic.GetAccessToken(config);
                // Any level other than maintenanceuser goes to the logon page with a return
                // address; Request.Url.Query keeps its leading "?", so "?id=12" becomes
                // "ValidateUser.aspx?return=EditItem.aspx?id=12" and the same item reopens after
                // logon.
                if (user.AccessLevel != AccessLevel.maintenanceuser)
                {
                    if (String.IsNullOrEmpty(Request.Url.Query))
                    { Response.Redirect("ValidateUser.aspx?return=EditItem.aspx"); }
                    else
                    { Response.Redirect("ValidateUser.aspx?return=EditItem.aspx" + Request.Url.Query); }
                    return;
                }
                // Stored so OnUpdate can pass the user id to UpdateItem without fetching the token
                // again.
                ViewState.Add("CurrentUser", user);

                int itemId = 0;
                // No id means add mode, and CurrentItemId 0 is the marker OnUpdate later reads as
                // "new item".
                if (String.IsNullOrEmpty(Request.QueryString["id"]))
                {
                    SetUpForAdd(config);
                    ViewState.Add("CurrentItemId", 0);
                }
                else
                {
                    // A non-numeric id and an id with no matching item both end in InternalError
                    // with invalidEditId, and no further setup runs.
                    if (int.TryParse(Request.QueryString["id"], out itemId))
                    {
                        LisEntry item = ItemLogic.GetItem(itemId, config);
                        if (item == null)
                        {
                            ErrorLogic.InternalError(InternalErrorCode.invalidEditId);
                            return;
                        }
                        SetUpForEdit(item, config);
                        ViewState.Add("CurrentItemId", itemId);
                    }
                    else
                    {
                        ErrorLogic.InternalError(InternalErrorCode.invalidEditId);
                        return;
                    }
                }

                // Toolbar and format tags come from configuration; the remaining editor settings
                // are fixed for every item.
                CKEditor.Toolbar = config.EditorToolbar;
                CKEditor.FormatTags = config.EditorFormatTags;
                CKEditor.AutoPostBack = false;
                CKEditor.UIColor = System.Drawing.Color.FromArgb(122, 150, 223);
                CKEditor.BodyClass = "lisBody";
                CKEditor.ContentsCss = "Styles/EditorContent.css";
                CKEditor.ContentsLanguage = "en-gb";
                CKEditor.PasteFromWordPromptCleanup = true;

                // Registers a client handler so the page script's initialiseEditSections runs once
                // the editor instance is ready.
                CKEditor.config.CKEditorInstanceEventHandler = new List<object> { new object[] { "instanceReady",
                                    "function (evt) { initialiseEditSections();}" } };

                // Templates are set only when a templates file is configured; otherwise the editor
                // keeps its own defaults.
                if (!String.IsNullOrEmpty(config.EditorTemplatesFiles))
                {
                    CKEditor.TemplatesFiles = config.EditorTemplatesFiles;
                    CKEditor.Templates = config.EditorTemplates;
                }
                SetupStopList(litStopList, config);
            }
            else
            {
                // Postbacks check access again, and because Page_Load runs before click handlers,
                // a token that is no longer maintenanceuser is redirected before any update or
                // delete runs.
                ConfigurationValues config = ConfigLogic.GetConfigurationValues(false);
                if (AccessLogic.GetAccessToken(config).AccessLevel != AccessLevel.maintenanceuser)
                {
                    Response.Redirect("ValidateUser.aspx?return=EditItem.aspx" + Request.Url.Query);
                    return;
                }
            }
        }

        protected void OnUpdate(Object sender, EventArgs e)
        {
            // Gather associated web links from data loaded into client side jqGrid.
            // When user presses update function updateHtml is called to update the item html content and then control passed back to this code for saving.
            webLinkDataLoad.Text = "<script type=\"text/javascript\">" + Environment.NewLine + "var webLinkData = [";
            // The client grids serialise their rows into this text box, with rows joined by "]][["
            // and fields by "||"; empty rows are dropped, so an empty box yields an empty array.
            // The box is cleared after reading so the old data is not sent back out.
            string[] allTheLinks = jqGridWebLinksContent.Text.Split(new string[] { "]][[" }, StringSplitOptions.RemoveEmptyEntries);
            jqGridWebLinksContent.Text = String.Empty;

            // The first flag puts commas only between objects, so the script array never starts
            // with a comma.
            bool first = true;
            // Rows with no saved id get client ids 'New1', 'New2'… in posted order; the counter
            // restarts at 1 for document links.
            int newLinkIdCounter = 1;
            List<LisLink> allLinks = new List<LisLink>();

            foreach (string theLink in allTheLinks)
            {
                string[] component = theLink.Split(new string[] { "||" }, StringSplitOptions.None);

                if (first)
                {
                    webLinkDataLoad.Text += Environment.NewLine;
                    first = false;
                }
                else
                    webLinkDataLoad.Text += "," + Environment.NewLine;

                // Three fields means an unsaved row (sequence, address, description). Any other
                // count is read as four fields with the saved link id first. For example,
                // "2||addr||desc" becomes LinkId 'New1', SequenceNumber 2.
                if (component.Length == 3)
                {
                    webLinkDataLoad.Text += "{" + String.Format(" LinkId: 'New{0}', SequenceNumber: {1}, Address: '{2}', AddressDescription: '{3}' ",
                                                        newLinkIdCounter, component[0], Helpers.JsEscape(component[1]), Helpers.JsEscape(component[2])) + "}";
                    newLinkIdCounter++;
                    // Link id 0 marks the link as not yet stored, and true marks a web link.
                    // Int32.Parse throws if the sequence field is not numeric.
                    LisLink newLink = new LisLink(0, true, Int32.Parse(component[0]), component[1], component[2]);
                    allLinks.Add(newLink);
                }
                else
                {
                    webLinkDataLoad.Text += "{" + String.Format(" LinkId: '{0}', SequenceNumber: {1}, Address: '{2}', AddressDescription: '{3}' ",
                                                        component[0], component[1], Helpers.JsEscape(component[2]), Helpers.JsEscape(component[3])) + "}";
                    LisLink newLink = new LisLink(Int32.Parse(component[0]), true, Int32.Parse(component[1]), component[2], component[3]);
                    allLinks.Add(newLink);
                }
            }
            // The array is rebuilt before any validation, so when a check below returns early the
            // re-rendered page reloads the grids with the user's edits.
            webLinkDataLoad.Text += Environment.NewLine + "];" + Environment.NewLine + "</script>";

            // Document links use the same format, with false as the web-link flag, and go into the
            // same allLinks list used for validation and saving.
            docLinkDataLoad.Text = "<script type=\"text/javascript\">" + Environment.NewLine + "var docLinkData = [";
            allTheLinks = jqGridDocLinksContent.Text.Split(new string[] { "]][[" }, StringSplitOptions.RemoveEmptyEntries);
            jqGridDocLinksContent.Text = String.Empty;

            first = true;
            newLinkIdCounter = 1;

            foreach (string theLink in allTheLinks)
            {
                string[] component = theLink.Split(new string[] { "||" }, StringSplitOptions.None);

                if (first)
                {
                    docLinkDataLoad.Text += Environment.NewLine;
                    first = false;
                }
                else
                    docLinkDataLoad.Text += "," + Environment.NewLine;

                if (component.Length == 3)
                {
                    docLinkDataLoad.Text += "{" + String.Format(" LinkId: 'New{0}', SequenceNumber: {1}, Address: '{2}', AddressDescription: '{3}' ",
                                                        newLinkIdCounter, component[0], Helpers.JsEscape(component[1]), Helpers.JsEscape(component[2])) + "}";
                    newLinkIdCounter++;
                    LisLink newLink = new LisLink(0, false, Int32.Parse(component[0]), component[1], component[2]);
                    allLinks.Add(newLink);
                }
                else
                {
                    docLinkDataLoad.Text += "{" + String.Format(" LinkId: '{0}', SequenceNumber: {1}, Address: '{2}', AddressDescription: '{3}' ",
                                                        component[0], component[1], Helpers.JsEscape(component[2]), Helpers.JsEscape(component[3])) + "}";
                    LisLink newLink = new LisLink(Int32.Parse(component[0]), false, Int32.Parse(component[1]), component[2], component[3]);
                    allLinks.Add(newLink);
                }
            }
            docLinkDataLoad.Text += Environment.NewLine + "];" + Environment.NewLine + "</script>";

            pnlHideTagsInvalid.Visible = false;
            // A non-empty message from ValidateHideTags means the editor HTML failed the check; it
            // is shown and nothing is saved.
            litHideTagsInvalid.Text = SearchLogic.ValidateHideTags(CKEditor.Text);
            if(litHideTagsInvalid.Text != String.Empty)
            {
                pnlHideTagsInvalid.Visible = true;
                return;
            }

            //reset validation flags in case user is returning to page
            valReviewDate.IsValid = true;

            //validate review date
            DateTime reviewDate = DateTime.MinValue;
            // A blank review date is allowed and leaves reviewDate at DateTime.MinValue for
            // UpdateItem. A filled date must parse and be strictly after today, so today's date is
            // rejected.
            if (!String.IsNullOrEmpty(txtReviewDate.Text.Trim()))
            {
                if (!DateTime.TryParse(txtReviewDate.Text, out reviewDate))
                {
                    valReviewDate.IsValid = false;
                    return;
                }
                else
                {
                    if (reviewDate <= DateTime.Today)
                    {
                        valReviewDate.IsValid = false;
                        return;
                    }
                }
            }

            ConfigurationValues config = ConfigLogic.GetConfigurationValues(false);

            //check that the length of entered terms does not exceed 150 chars
            List<string> originalTerms = Helpers.ParseTermsFromString(txtSearchTerms.Text, ',', config);
            // Every entry over 150 characters is listed with its length, so the user sees all of
            // them at once rather than one per submit.
            string tooLongTerms = String.Empty;
            foreach (string term in originalTerms)
            {
                if (term.Length > 150)
                { tooLongTerms += String.Format("<br/>{0}<br/>Length is: {1} characters", term, term.Length); }
            }
            if (!String.IsNullOrEmpty(tooLongTerms))
            {
                litSearchTermTooLong.Text = "The following alternate index entry(s) are longer than 150 characters: " + tooLongTerms;
                pnlSearchTermTooLong.Visible = true;
                return;
            }
            pnlSearchTermTooLong.Visible = false;

            // Title words (split on spaces) are combined with the alternate index entries by
            // BuildSearchTerms into one space-separated search string.
            List<string> titleTerms = Helpers.ParseTermsFromString(txtTitle.Text, ' ', config);
            List<string> enhancedTerms = ItemLogic.BuildSearchTerms(originalTerms, titleTerms, txtSearchTerms, config);
            string enhancedTermsText = Helpers.GetSeparatedList(enhancedTerms, " ");

            // Going over the limit needs two submits. The first shows the warning with the
            // override box cleared; a second submit with the panel still shown and the box ticked
            // falls through to save. For example, with a limit of 500 and 620 characters, it shows
            // 620, 500 and the first 500 characters.
            if (enhancedTermsText.Length > config.SearchTermsLength)
            {
                if (!pnlSearchTermsWarning.Visible || !chkOverrideSearchTermsWarning.Checked)
                {
                    pnlSearchTermsWarning.Visible = true;
                    chkOverrideSearchTermsWarning.Checked = false;
                    litSearchTermLength.Text = enhancedTermsText.Length.ToString();
                    litSearchTermLimit.Text = config.SearchTermsLength.ToString();
                    litSearchTerms.Text = enhancedTermsText.Substring(0, config.SearchTermsLength);
                    return;
                }
            }
            pnlSearchTermsWarning.Visible = false;
            litSearchTerms.Text = enhancedTermsText;

            // On unknown document library names, webLinksIsOpen is set to "y" so the links section
            // is open when the page re-renders.
            string unknownDocumentNames = AttachmentLogic.ValidateDocumentLibraryLinks(allLinks, config);
            if (!String.IsNullOrEmpty(unknownDocumentNames))
            {
                pnlUnknownDocument.Visible = true;
                litUnknownDocumentText.Text = unknownDocumentNames;
                webLinksIsOpen.Text = "y";
                return;
            }

            // Read from ViewState as set in Page_Load; 0 selects the add path.
            int editId = (int)ViewState["CurrentItemId"];
            bool isNewItem = editId == 0;
            // When IgnoreUpdates is set, nothing is written and the confirmation page is told the
            // change was suppressed.
            if (!config.IgnoreUpdates)
            {
                //commit change
                editId = ItemLogic.UpdateItem(editId, txtTitle.Text, txtRef.Text, CKEditor.Text, enhancedTermsText,
                                ((AccessToken)ViewState["CurrentUser"]).UserId, reviewDate, rblPopularity.SelectedValue,
                                Helpers.ParseTermsFromString(txtSearchTerms.Text, ',', config), allLinks, config);

                //update groups
                if (config.GroupsDefined)
                {
                    // Collects the GroupId value of each ticked checkbox; SetGroupHides gets the
                    // id returned by UpdateItem, which for a new item is the newly assigned one.
                    List<string> selectedGroups = new List<string>();
                    foreach (ListItem li in cblHides.Items)
                    {
                        if (li.Selected)
                        { selectedGroups.Add(li.Value); }
                    }

                    AccessLogic.SetGroupHides(editId, selectedGroups, isNewItem, config);
                }

                if (isNewItem)
                {
                    // The preserveForm argument of false means this page's form and query values
                    // are not passed on to ConfirmUpdate.aspx.
                    Server.Transfer(String.Format("ConfirmUpdate.aspx?id={0}&action=add", editId), false);
                    return;
                }
                else
                {
                    Server.Transfer(String.Format("ConfirmUpdate.aspx?id={0}&action=update", editId), false);
                    return;
                }
            }
            else
            { Server.Transfer("ConfirmUpdate.aspx?action=suppressed", false); }
        }

        protected void OnCancel(Object sender, EventArgs e)
        {
            // Passing false lets the current request finish instead of ending it at the redirect.
            Response.Redirect("LIS.aspx",false);
        }

        protected void OnDelete(Object sender, EventArgs e)
        {
            ConfigurationValues config = ConfigLogic.GetConfigurationValues(false);
            if (!config.IgnoreUpdates)
            {
                int editId = (int)ViewState["CurrentItemId"];

                // The delete button is hidden in add mode, so the id here comes from an edit-mode
                // load.
                ItemLogic.DeleteItem(editId, config);

                // Using transfer means we don't resubmit changes if user clicks refresh on resulting page
                Server.Transfer(String.Format("ConfirmUpdate.aspx?id={0}&action=delete", editId), false);
                return;
            }
            else
            { Server.Transfer("ConfirmUpdate.aspx?action=suppressed", false); }
        }

        /// <summary>
        /// The add screen hides edit-only fields, defaults popularity to "2" and writes empty link
        /// arrays so both client grids start with no rows. When groups are defined, it lists every
        /// available group unticked.
        /// </summary>
        private void SetUpForAdd(ConfigurationValues config)
        {
            editingItem.Visible = false;
            currentItemId.Text = "New item";
            btnUpdate.Text = "Add";
            pageTitle.InnerText = "Add a Local Information System Item";
            rblPopularity.SelectedValue = "2";
            btnDelete.Visible = false;
            pnlAdded.Visible = false;
            pnlChanged.Visible = false;
            webLinkDataLoad.Text = "<script type=\"text/javascript\">" + Environment.NewLine + "var webLinkData = [];" + Environment.NewLine + "</script>";
            docLinkDataLoad.Text = "<script type=\"text/javascript\">" + Environment.NewLine + "var docLinkData = [];" + Environment.NewLine + "</script>";

            if (config.GroupsDefined)
            {
                pnlHides.Visible = true;
                foreach (LisGroup group in config.AvailableGroups)
                { cblHides.Items.Add(new ListItem(group.GroupDescription, group.GroupId)); };
            }
            else
            { pnlHides.Visible = false; }
        }

        /// <summary>
        /// Fills the controls from the stored item and writes its links as two script arrays, split
        /// by the WebLink flag. Each "IsOpen" box is set to "y" when its section has content, so
        /// the client shows that section expanded.
        /// </summary>
        private void SetUpForEdit(LisEntry item, ConfigurationValues config)
        {
            currentItemId.Text = item.ItemId.ToString("#0");
            CKEditor.Text = item.ItemText;
            txtTitle.Text = item.ItemTitle;
            txtRef.Text = item.ItemRef;

            txtAdded.Text = item.WhenAdded.ToString("d MMMM yyyy HH:mm:ss");
            txtChanged.Text = item.WhenLastChanged.ToString("d MMMM yyyy HH:mm:ss") + " by " + item.ModifiedBy;

            rblPopularity.SelectedValue = item.ItemPopularity.ToString();

            litSearchTerms.Text = item.SearchTerms;
            if (item.ReviewDate != null)
            { txtReviewDate.Text = ((DateTime)item.ReviewDate).ToString("d MMMM yyyy"); }
            txtSearchTerms.Text = Helpers.GetSeparatedList(item.IndexEntries, ", ");
            
            if (!String.IsNullOrEmpty(txtSearchTerms.Text))
            { altIndexesIsOpen.Text = "y"; }

            // Initialise dialog which sits under document editor.
            webLinkDataLoad.Text = "<script type=\"text/javascript\">" + Environment.NewLine + "var webLinkData = [";
            bool first = true;
            jqGridWebLinksContent.Text = String.Empty;

            foreach (LisLink link in item.Links)
            {
                if (link.WebLink)
                {
                    if (first)
                    { first = false; }
                    else { webLinkDataLoad.Text += "," + Environment.NewLine; }

                    if (!link.Address.ToLower().StartsWith("doclib:") && !link.Address.ToLower().StartsWith("http"))
                    { link.Address = "http://" + link.Address; }

                    webLinkDataLoad.Text += "{" + String.Format(" LinkId: {0}, SequenceNumber: {1}, Address: '{2}', AddressDescription: '{3}' ",
                                                        link.LinkId, link.SequenceNumber, Helpers.JsEscape(link.Address),
                                                        Helpers.JsEscape(link.AddressDescription)) + "}";
                }
            }
            webLinkDataLoad.Text += Environment.NewLine + "];" + Environment.NewLine + "</script>";
            // first is still true only when no web link was written, so the section opens just
            // when at least one exists.
            if (!first)
                webLinksIsOpen.Text = "y";

            docLinkDataLoad.Text = "<script type=\"text/javascript\">" + Environment.NewLine + "var docLinkData = [";
            first = true;
            jqGridDocLinksContent.Text = String.Empty;

            foreach (LisLink link in item.Links)
            {
                if (!link.WebLink)
                {
                    if (first)
                    { first = false; }
                    else { docLinkDataLoad.Text += "," + Environment.NewLine; }
                    docLinkDataLoad.Text += "{" + String.Format(" LinkId: {0}, SequenceNumber: {1}, Address: '{2}', AddressDescription: '{3}' ",
                                                        link.LinkId, link.SequenceNumber, Helpers.JsEscape(link.Address),
                                                        Helpers.JsEscape(link.AddressDescription)) + "}";
                }
            }
            docLinkDataLoad.Text += Environment.NewLine + "];" + Environment.NewLine + "</script>";
            if (!first)
                docLinksIsOpen.Text = "y";

            if (config.GroupsDefined)
            {
                pnlHides.Visible = true;
                // Groups already hiding this item start ticked, and the hides section opens if
                // there is at least one.
                List<string> hideGroups = AccessLogic.GetHideGroups(item.ItemId, config);
                foreach (LisGroup group in config.AvailableGroups)
                {
                    ListItem li = new ListItem(group.GroupDescription, group.GroupId);
                    if (hideGroups.Contains(group.GroupId))
                    { li.Selected = true; }

                    cblHides.Items.Add(li);
                }
                if (hideGroups.Count > 0)
                { hidesIsOpen.Text = "y"; }
            }
            else
            { pnlHides.Visible = false; }
        }

        /// <summary>
        /// Writes the configured stop words as a single-quoted JavaScript array, each word as it
        /// stands; for example, a and b give "var stopList = ['a','b'];", and an empty list gives
        /// "var stopList = [];".
        /// </summary>
        private void SetupStopList(Literal stopListLiteral, ConfigurationValues config)
        {
            bool first = true;
            StringBuilder sb = new StringBuilder();
            foreach (string st in config.StopList)
            {
                if (first == true)
                {
                    sb.Append("'" + st + "'");
                    first = false;
                }
                else { sb.Append(",'" + st + "'"); }
            }
            stopListLiteral.Text = "var stopList = [" + sb.ToString() + "];";
        }
    }
}
