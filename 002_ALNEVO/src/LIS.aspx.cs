/*
 * Serves the main search page of the information system. A first load reads configuration, gets an
 * access token (redirecting to ValidateUser.aspx on noaccess), keeps the token in ViewState and
 * sets up buttons, splash text, help and login links from the configuration and the user's group.
 * It then shows an item or search named in the query string. A postback re-reads the token from
 * ViewState and passes it to AccessLogic.AllowAccess before the clicked button's handler runs.
 * Handlers fetch configuration and token again and call ShowSearchResult or ShowSingleItem, whose
 * returned message, empty on success, goes to ShowErrorMessage. Sort order and the More/Less state
 * persist in cookies.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using Model;
using Logic;
using System.Text;

namespace ALNEVO
{
    public class LIS : System.Web.UI.Page
    {
        protected HtmlForm form;
        protected TextBox search;
        protected LinkButton searchButton;
        protected LinkButton azButton;
        protected LinkButton fullTextButton;
        protected LinkButton moreButton;
        protected LinkButton changeButton;
        protected LinkButton reviewButton;
        protected LinkButton recentButton;
        protected LinkButton dbButton;
        protected LinkButton liButton;
        protected LinkButton lessButton;
        protected RadioButtonList sortOrder;
        protected HtmlGenericControl softButtonParaA;
        protected LinkButton softButtonA;
        protected HtmlGenericControl softButtonParaB;
        protected LinkButton softButtonB;
        protected HtmlGenericControl help;
        protected HtmlGenericControl addAnItem;
        protected HtmlGenericControl logOut;
        protected HtmlGenericControl logIn;
        protected HtmlGenericControl changePassword;
        protected HtmlAnchor helpButton;
        protected Label versionNumber;
        protected Panel intro;
        protected Label bureauName;
        protected Panel intro2;
        protected Label alternateSplashText;
        protected Panel errorMessagePanel;
        protected HtmlGenericControl errorMessagePara;
        protected Panel searchResults;
        protected Repeater resultItems;
        protected HtmlGenericControl obscureItemsPrompt;
        protected Repeater obscureItemsList;
        protected Panel resultsToCsv;
        protected LinkButton btnSaveResults;

        protected void Page_Init(object sender, EventArgs e)
        {
            Response.AddHeader("X-UA-Compatible", "IE=edge");
        }
        protected void Page_Load(object sender, EventArgs e)
        {   
            // On this first load, only a clearCache query value of exactly "yes" passes true to
            // GetConfigurationValues; a missing, empty or other value passes false.
            if (!Page.IsPostBack)  // Can rely upon cookies to set options after first post-back (can lead to problems with IE8 if the cookie isn't accessible)
            {
                /* Read the configuration values */
                var config = String.IsNullOrEmpty(Request.QueryString["clearCache"]) || Request.QueryString["clearCache"] != "yes"
                    ? ConfigLogic.GetConfigurationValues(false)
                    : ConfigLogic.GetConfigurationValues(true);

                Session["LoggedOut"] = null;

                /* Find out who the current user is (and check that they can have access) */
                AccessToken accessToken = AccessLogic.GetAccessToken(config);
                // A noaccess user is sent to ValidateUser.aspx with return=Lis.aspx, with any
                // query string of this request appended after it.
                if (accessToken.AccessLevel == Model.Enums.AccessLevel.noaccess)
                {
                    if (string.IsNullOrEmpty(Request.Url.Query))
                    {
                        Response.Redirect("ValidateUser.aspx?return=Lis.aspx");
                    }
                    else
                    {
                        Response.Redirect("ValidateUser.aspx?return=Lis.aspx" + Request.Url.Query);
                    }
                    return;
                }
                // Later postbacks and button handlers recover this token through
                // AccessLogic.GetLocalAccessToken(ViewState) instead of calling GetAccessToken
                // again.
                ViewState.Add("CurrentUser", accessToken);
                
                /* Setup version on the complied version for printer friendly text block */
                versionNumber.Text = "5.0";

                /* Configure buttons appropriate to configuration and access level */
                fullTextButton.Visible = !config.SuppressFTSearch;

                /* Set up the soft buttons (if they are being set) */
                if (accessToken.AccessLevel == Model.Enums.AccessLevel.maintenanceuser ||
                    accessToken.Group == null || accessToken.Group.ShowSoftKeys == true)
                {
                    // Soft buttons appear only for maintenance users, users with no group, or
                    // groups with ShowSoftKeys; a null button configuration leaves that button as
                    // the markup has it.
                    if (config.SoftButtonA != null)
                    {
                        SetUpSoftButton(softButtonA, softButtonParaA, config.SoftButtonA, config);
                    }
                    if (config.SoftButtonB != null)
                    {
                        SetUpSoftButton(softButtonB, softButtonParaB, config.SoftButtonB, config);
                    }
                }

                /* Test for a special splash text message */
                var alternateText = ConfigLogic.FindGroupMatch(accessToken, config.AlternateSplashTextList, string.Empty);
                // FindGroupMatch is given string.Empty as its default, so an empty result means no
                // group-specific splash text and the bureau name text is used.
                if (String.IsNullOrEmpty(alternateText))
                {
                    /* default splash text */
                    if (String.IsNullOrEmpty(config.BureauName))
                    {
                        // An empty bureau name leaves only the suffix, including its leading
                        // space.
                        bureauName.Text = " Community Help Centre";
                    }
                    else if (config.BureauName.EndsWith("-"))
                    {
                        // A trailing hyphen suppresses the suffix: a configured "Town Advice-" is
                        // shown as "Town Advice".
                        bureauName.Text = config.BureauName.Substring(0, config.BureauName.Length - 1);
                    }
                    else
                    {
                        // A name of "Town" is shown as "Town Community Help Centre".
                        bureauName.Text = config.BureauName + " Community Help Centre";
                    }
                }
                else
                {
                    /* alternative splash text */
                    intro.Visible = false;
                    // The normal intro panel is replaced by intro2 carrying the group's text.
                    alternateSplashText.Text = alternateText;
                    intro2.Visible = true;
                }

                /* Restore the sort order from the cookie */
               
                if (Request.Cookies["sortOrder"] != null && !string.IsNullOrEmpty(Request.Cookies["sortOrder"].Value))
                {
                    // The postback branch writes this cookie from the current selection, so a
                    // fresh load restores the last sort order chosen.
                    sortOrder.SelectedValue = Request.Cookies["sortOrder"].Value;
                }

                /* Restore the More/Less toggle from the cookie */
                if (accessToken.AccessLevel == Model.Enums.AccessLevel.maintenanceuser ||
                    accessToken.Group == null || accessToken.Group.ShowMore == true)
                {
                    // OnMoreButtonClick stores "less" when it expands the extra buttons, so this
                    // value means the expanded view was last shown; calling the handler expands it
                    // again and rewrites the cookie.
                    if (Request.Cookies["moreLess"] != null && !String.IsNullOrEmpty(Request.Cookies["moreLess"].Value) &&
                        Request.Cookies["moreLess"].Value == "less")
                    {
                        OnMoreButtonClick(sender, e);
                    }
                }
                else
                {
                    // Groups without ShowMore lose the More button, so the extra search buttons
                    // can't be revealed.
                    moreButton.Visible = false;
                }

                /* Set the help file */
                helpButton.HRef = ConfigLogic.FindGroupMatch(accessToken, config.AlternateHelpPageList, helpButton.HRef);

                /* Set the inline help text */
                help.InnerHtml = ConfigLogic.FindGroupMatch(accessToken, config.AlternateSearchPageHelpList, help.InnerHtml);

                // An id query value takes precedence over search; with neither, only an "S" action
                // is logged.
                if (!string.IsNullOrEmpty(Request.QueryString["id"]))
                {
                    /* Find item by item id */
                    string errorMessageText = ShowSingleItem(Request.QueryString["id"], accessToken, config);
                    ShowErrorMessage(errorMessageText);
                }
                else if (!string.IsNullOrEmpty(Request.QueryString["search"]))
                {
                    /* Do a search */
                    search.Text = Request.QueryString["search"];
                    // A search from the query string uses type "I", the same as the Search button.
                    string errorMessageText = ShowSearchResult(search, false, "I", accessToken, config);
                    ShowErrorMessage(errorMessageText);
                }
                else
                {
                    /* Simple access to the database - record log in the database of the access to indicate database opened */
                    Logic.LogLogic.LogAction("S", string.Empty, -1, accessToken, config); 
                }

                /* Show the logout button if appropriate */
                if (accessToken.AccessLevel == Model.Enums.AccessLevel.maintenanceuser ||
                    accessToken.Group == null || accessToken.Group.ShowLogin == true)
                {
                    // Login and logout links follow the same maintenance-or-no-group override,
                    // here keyed on the group's ShowLogin flag.
                    if (AccessLogic.IsUserLoggedOn())
                    {
                        logOut.Visible = true; logIn.Visible=false;
                    }
                    else
                    {
                        logOut.Visible = false; logIn.Visible=true;
                    }
                }
                else
                {
                    logIn.Visible = false; logOut.Visible=false;
                }

                /* Show the change password link if appropriate */
                changePassword.Visible = false;
                // Change password needs a logged-on user, an updateable database and the same
                // group rule on ShowChangePassword.
                if (AccessLogic.IsUserLoggedOn() && config.IsDatabaseUpdateable)
                {
                    if (accessToken.AccessLevel == Model.Enums.AccessLevel.maintenanceuser || 
                        accessToken.Group == null || accessToken.Group.ShowChangePassword == true)
                    {
                        changePassword.Visible = true;
                    }
               }
                
               /* Show the add icon if appropriate */
                addAnItem.Visible = config.IsDatabaseUpdateable && accessToken.AccessLevel == Model.Enums.AccessLevel.maintenanceuser;
            }
            else
            {
                /* Refresh the local cached configurationm data */
                ConfigLogic.GetConfigurationValues(false);

                /* Set the sortOrder cookie (doesn't seem to work prior to a post back) */
                var sortOrderCookie = new HttpCookie("sortOrder", sortOrder.SelectedValue);
                // Path "/" sends the cookie with requests for every page of the site, and the
                // fixed far expiry keeps it across browser sessions.
                sortOrderCookie.Path = "/";
                sortOrderCookie.Expires = new DateTime(2050,1,1);
                Response.Cookies.Add(sortOrderCookie);

                /* Update the access token (from viewstate) from the database - check that we can still access the page */
                AccessToken accessToken = AccessLogic.GetLocalAccessToken(ViewState);
                // Access is re-checked on each postback using the ViewState token, before any
                // click handler runs.
                AccessLogic.AllowAccess(accessToken.UserId, accessToken.AccessLevel, accessToken.Group);

                /* Remove the error message panel */
                errorMessagePanel.Visible = false;
            }
        }
        /// <summary>
        /// Button handlers differ only in search type: "I" here, "A" for A–Z and "F" for full text,
        /// all hiding obscure items.
        /// </summary>
        protected void OnSearchButtonClick(object sender, EventArgs e)
        {
            var config = ConfigLogic.GetConfigurationValues(false);
            var accessToken = AccessLogic.GetLocalAccessToken(ViewState);
            string errorMessageText = ShowSearchResult(search, false, "I", accessToken, config);
            ShowErrorMessage(errorMessageText);
        }
        protected void OnAzButtonClick(object sender, EventArgs e)
        {
            var config = ConfigLogic.GetConfigurationValues(false);
            var accessToken = AccessLogic.GetLocalAccessToken(ViewState);
            string errorMessageText = ShowSearchResult(search, false, "A", accessToken, config);
            ShowErrorMessage(errorMessageText);
        }
        protected void OnFullTextButtonClick(object sender, EventArgs e)
        {
            var config = ConfigLogic.GetConfigurationValues(false);
            var accessToken = AccessLogic.GetLocalAccessToken(ViewState);
            string errorMessageText = ShowSearchResult(search, false, "F", accessToken, config);
            ShowErrorMessage(errorMessageText);
        }
        /// <summary>
        /// Reveals the extended search buttons and swaps More for Less. Page_Load also calls it to
        /// restore the expanded view from the cookie.
        /// </summary>
        protected void OnMoreButtonClick(object sender, EventArgs e)
        {
            moreButton.Visible = false;
            lessButton.Visible = true;
            changeButton.Visible = true;
            reviewButton.Visible = true;
            recentButton.Visible = true;
            dbButton.Visible = true;
            liButton.Visible = true;

            /* Store the change in a cookie */
            var moreLessCookie = new HttpCookie("moreLess", "less");
            moreLessCookie.Path = "/";
            moreLessCookie.Expires = new DateTime(2050, 1, 1);
            Response.Cookies.Add(moreLessCookie);
        }
        protected void OnLessButtonClick(object sender, EventArgs e)
        {
            moreButton.Visible = true;
            lessButton.Visible = false;
            changeButton.Visible = false;
            reviewButton.Visible = false;
            recentButton.Visible = false;
            dbButton.Visible = false;
            liButton.Visible = false;

            /* Store the change in a cookie */
            var moreLessCookie = new HttpCookie("moreLess", "more");
            moreLessCookie.Path = "/";
            moreLessCookie.Expires = new DateTime(2050, 1, 1);
            Response.Cookies.Add(moreLessCookie);
        }
        protected void OnChangeButtonClick(object sender, EventArgs e)
        {
            var config = ConfigLogic.GetConfigurationValues(false);
            var accessToken = AccessLogic.GetLocalAccessToken(ViewState);
            // Change, review, recent and LI searches pass true, so obscure items stay in the main
            // result list.
            string errorMessageText = ShowSearchResult(search, true, "C", accessToken, config);
            ShowErrorMessage(errorMessageText);
        }
        protected void OnReviewButtonClick(object sender, EventArgs e)
        {
            var config = ConfigLogic.GetConfigurationValues(false);
            var accessToken = AccessLogic.GetLocalAccessToken(ViewState);
            string errorMessageText = ShowSearchResult(search, true, "R", accessToken, config);
            ShowErrorMessage(errorMessageText);
        }
        protected void OnRecentButtonClick(object sender, EventArgs e)
        {
            var config = ConfigLogic.GetConfigurationValues(false);
            var accessToken = AccessLogic.GetLocalAccessToken(ViewState);
            string errorMessageText = ShowSearchResult(search, true, "T", accessToken, config);
            ShowErrorMessage(errorMessageText);
        }
        protected void OnDBButtonClick(object sender, EventArgs e)
        {
            var config = ConfigLogic.GetConfigurationValues(false);
            var accessToken = AccessLogic.GetLocalAccessToken(ViewState);
            // Treats the search box text as an item id rather than search words.
            string errorMessageText = ShowSingleItem(search.Text, accessToken, config);
            ShowErrorMessage(errorMessageText);

        }
        protected void OnLIButtonClick(object sender, EventArgs e)
        {
            var config = ConfigLogic.GetConfigurationValues(false);
            var accessToken = AccessLogic.GetLocalAccessToken(ViewState);
            string errorMessageText = ShowSearchResult(search, true, "LI", accessToken, config);
            ShowErrorMessage(errorMessageText);
        }
        /// <summary>
        /// Configuration is re-read on the click, so a soft button removed from configuration since
        /// the page loaded does nothing.
        /// </summary>
        protected void OnSoftButtonAClick(object sender, EventArgs e)
        {
            var config = ConfigLogic.GetConfigurationValues(false);
            var accessToken = AccessLogic.GetLocalAccessToken(ViewState);
            if (config.SoftButtonA != null)
            {
                ExecuteSoftButton(config.SoftButtonA, accessToken);
            }
        }
        protected void OnSoftButtonBClick(object sender, EventArgs e)
        {
            var config = ConfigLogic.GetConfigurationValues(false);
            var accessToken = AccessLogic.GetLocalAccessToken(ViewState);
            if (config.SoftButtonB != null)
            {
                ExecuteSoftButton(config.SoftButtonB, accessToken);
            }
        }
        protected void OnLogOutClick(object sender, EventArgs e)
        {
            // A past absolute expiry, zero Expires and no-cache tell the browser not to reuse a
            // cached copy of this response.
            Response.Buffer = true;
            Response.ExpiresAbsolute = System.DateTime.Now.AddDays(-1d);
            Response.Expires = 0;
            Response.CacheControl = "no-cache";

            AccessLogic.LogOut();
            Response.Redirect("ValidateUser.aspx");
        }

        /// <summary>
        /// Copies the id list that ShowSearchResult kept in ViewState into Session for
        /// SearchResults.aspx; without a maintenance-user search that value is null.
        /// </summary>
        protected void OnSaveResults(object sender, EventArgs e)
        {
            ConfigLogic.GetConfigurationValues(false);

            Session.Add("SavedSearchResultIds", ViewState["SavedSearchResultIds"]);
            Response.Redirect("SearchResults.aspx");
        }
        /// <summary>
        /// Any popularity other than popular or obscure gets the normal image with empty alt text.
        /// </summary>
        protected string GetPopularityImage(Model.Enums.Popularity popularity)
        {
            switch (popularity)
            {
                case Model.Enums.Popularity.popular:
                    return "<img src=\"Images/Popular.gif\" alt=\"Popular item\" title=\"Popular item\"/>";
                case Model.Enums.Popularity.obscure:
                    return "<img src=\"Images/Obscure.gif\" alt=\"Obscure item\" title=\"Obscure item\"/>";
                default:
                    return "<img src=\"Images/Normal.gif\" alt=\"\"/>";
            }
        }
        /// <summary>
        /// Returns an edit link to EditItem.aspx only when the database is updateable and the
        /// ViewState user is a maintenance user. Configuration and token are fetched on each call,
        /// so once per bound item.
        /// </summary>
        protected string GetEditIcon(int itemId)
        {
            var config = ConfigLogic.GetConfigurationValues(false);
            if(!config.IsDatabaseUpdateable)
            {
                return string.Empty;
            }

            var accessToken = AccessLogic.GetLocalAccessToken(ViewState);
            if (accessToken.AccessLevel != Model.Enums.AccessLevel.maintenanceuser)
            {
                return string.Empty;
            }

            return string.Format("<a href=\"EditItem.aspx?id={0}\" title=\"Change or delete this item\"><img src=\"Images\\editIcon.gif\" class=\"editIcon\" alt=\"Edit icon\" /></a>", itemId);
        }
        /// <summary>
        /// Builds, for example, "Matched: housing. Date changed/reviewed: " followed by the day,
        /// the full month name and a four-digit year; an empty index entry drops the "Matched"
        /// part.
        /// </summary>
        protected string GetSubHeadText(DateTime whenLastChanged, string matchingIndexEntry)
        {
            var subHeadText = string.Empty;
            if (!string.IsNullOrEmpty(matchingIndexEntry))
            {
                subHeadText = "Matched: " + matchingIndexEntry + ". ";
            }
            subHeadText = subHeadText + string.Format("Date changed/reviewed: {0:d MMMM yyyy}", whenLastChanged);
            return subHeadText;
        }
        protected string GetReferenceText(string reference)
        {
            if (String.IsNullOrEmpty(reference))
            {
                return string.Empty;
            }
            return "<p class=\"itemReference\">Local information reference: " + HttpUtility.HtmlEncode(reference) + "</p>";
        }
        /// <summary>
        /// Web links open in a new window. Other links show their HTML-encoded address in brackets
        /// after the description unless HideDocReferences is set.
        /// </summary>
        protected string GetLinkText(int itemId)
        {
            var config = ConfigLogic.GetConfigurationValues(false);
            var linkList = ItemLogic.GetLinksForItem(itemId, config);

            StringBuilder linkText = new StringBuilder();
            foreach (var link in linkList)
            {
                var href = link.WebFormattedAddress;
                var description = HttpUtility.HtmlEncode(link.AddressDescription);
                if (link.WebLink)
                {
                    linkText.AppendLine(string.Format("<p class=\"liLink\"><a href=\"{0}\" target=\"_blank\" alt=\"\">{1}</a></p>", href, description));
                }
                else if (config.HideDocReferences)
                {
                    linkText.AppendLine(string.Format("<p class=\"liLink\"><a href=\"{0}\" alt=\"\">{1}</a></p>", href, description));
                }
                else
                {
                    linkText.AppendLine(string.Format("<p class=\"liLink\"><a href=\"{0}\" alt=\"\">{1} ({2})</a></p>", href, description, HttpUtility.HtmlEncode(link.Address)));
                }
            }
                
            return linkText.ToString();
        }
        /// <summary>
        /// When HighlightSoftButton is true, the highlightButton class is appended to the button's
        /// existing CSS classes.
        /// </summary>
        private void SetUpSoftButton(LinkButton softButton, HtmlGenericControl softButtonPara, Model.ButtonConfig buttonConfig, Model.ConfigurationValues config)
        {
            if (Logic.ConfigLogic.HighlightSoftButton(buttonConfig, config))
            {
                softButton.CssClass += " highlightButton";
            }
            softButton.Text = buttonConfig.Caption;
            softButton.ToolTip = buttonConfig.Tooltip;
            softButton.Visible = true;
            softButtonPara.Visible = true;
        }
        /// <summary>
        /// Parses the search box by type: "I", "SI" and "F" use ParseSearchText, "A" the A–Z
        /// parser, "C", "R" and "T" the date parser and "LI" a single term. It then fetches and
        /// binds the results. It returns a message for a parse problem or no results, and an empty
        /// string on success.
        /// </summary>
        private string ShowSearchResult(TextBox search, bool showObscureItems, string searchType, AccessToken accessToken, ConfigurationValues config)
        {
            SearchRequest searchRequest = null;
            switch (searchType)
            {
                    case "I":
                    case "SI":
                    case "F":
                        searchRequest = SearchLogic.ParseSearchText(search.Text, sortOrder.SelectedValue, config);
                        break;
                    case "A":
                        searchRequest = SearchLogic.ParseAZSearchText(search.Text, sortOrder.SelectedValue, config.UseSql);                       
                       break;
                    case "C":
                    case "R":
                    case "T":
                        searchRequest = SearchLogic.ParseDateSearchText(search.Text, sortOrder.SelectedValue);
                        break;
                    case "LI":
                        searchRequest = SearchLogic.ParseSingleSearchTerm(search.Text, sortOrder.SelectedValue);
                        break;
            }
            // The box is rewritten with the parser's normalised text before the problem check, so
            // the user sees it even when the request is rejected.
            search.Text = searchRequest.NewSearchString;
            searchRequest.SearchType = searchType;

            /* Test for a sensible search request */
            if (!string.IsNullOrEmpty(searchRequest.ProblemDescription))
            {
                return searchRequest.ProblemDescription;
            }

            /* Do the search proper */
            var results = SearchLogic.GetSearchResults(searchType, searchRequest, accessToken, config);
            if(results.Count < 1)
            {
                return "Sorry, there are no matching entries";
            }

            /* Save output for row selection */
            if (accessToken.AccessLevel == Enums.AccessLevel.maintenanceuser)
            {
                var savedSearchResults = new List<int>();
                foreach (var result in results)
                {
                    savedSearchResults.Add(result.ItemId);
                }
                btnSaveResults.Text = results.Count == 1 ? "Save result" : "Save results";
                ViewState.Add("SavedSearchResultIds", savedSearchResults);
                resultsToCsv.Visible = true;
            }
            else
            {
                ViewState.Remove("SavedSearchResultIds");
                resultsToCsv.Visible = false;
            }

            /* Format the results */ 
            intro.Visible=false;
            intro2.Visible = false;
            searchResults.Visible = true;

            // Find unpopular items
            var obscureList = new List<SearchResult>();
            if (!showObscureItems)
            {
                // RemoveObscureItems takes obscure items out of results itself, so resultItems
                // binds only the rest.
                obscureList = RemoveObscureItems(results);
            }

            resultItems.DataSource = results;
            resultItems.DataBind();
            // When showObscureItems is true the list stays empty and the obscure prompt and list
            // are hidden.
            if (obscureList.Count > 0)
            {
                obscureItemsPrompt.Visible = true;
                obscureItemsList.Visible = true;
                obscureItemsList.DataSource = obscureList;
                obscureItemsList.DataBind();
            }
            else
            {
                obscureItemsPrompt.Visible = false;
                obscureItemsList.Visible = false;
             }


            return string.Empty;
        }
        /// <summary>
        /// An empty message just hides the error panel. Otherwise the text is set through
        /// InnerText, which HTML-encodes it, and the intro and result panels are hidden.
        /// </summary>
        private void ShowErrorMessage(string errorMessageText)
        {
            if (String.IsNullOrEmpty(errorMessageText))
            {
                errorMessagePanel.Visible = false;
            }
            else
            {
                errorMessagePara.InnerText = errorMessageText;
                errorMessagePanel.Visible = true;
                intro.Visible = false;
                intro2.Visible = false;
                searchResults.Visible = false;
            }
        }
        /// <summary>
        /// Walks backwards so RemoveAt never shifts an unvisited index. For [A obscure, B, C
        /// obscure], the input becomes [B] and the returned list is [C, A], in reverse order.
        /// </summary>
        private List<SearchResult> RemoveObscureItems(List<SearchResult> searchResults)
        {
            var obscureList = new List<SearchResult>();
            for (var index = searchResults.Count - 1; index >= 0; index--)
            {
                if (searchResults[index].ItemPopularity == Model.Enums.Popularity.obscure)
                {
                    obscureList.Add(searchResults[index]);
                    searchResults.RemoveAt(index);
                }

            }
            return obscureList;
        }
        /// <summary>
        /// A failed TryParse leaves itemId at 0, so both "abc" and "0" return the invalid id
        /// message; negative numbers go on to the lookup.
        /// </summary>
        private string ShowSingleItem(string itemIdText, AccessToken accessToken, Model.ConfigurationValues config)
        {
            int itemId = 0;
            int.TryParse(itemIdText, out itemId);
            if (itemId == 0)
            {
                return "Supplied item id is invalid";
            }

            var results = SearchLogic.GetSingleItemForDisplay(itemId, accessToken, config);
            if (results.Count == 0)
            {
                return string.Format("The requested item (id = {0}) does not exist", itemId);
            }

            intro.Visible = false;
            intro2.Visible = false;
            searchResults.Visible = true;
            resultItems.DataSource = results;
            resultItems.DataBind();
            // A single item never has a separate obscure list, so the prompt and list are hidden.
            obscureItemsPrompt.Visible = false;
            obscureItemsList.Visible = false;

            return string.Empty;
        }
        private void ExecuteSoftButton(Model.ButtonConfig buttonConfig, AccessToken accessToken)
        {
            Model.ConfigurationValues config = ConfigLogic.GetConfigurationValues(false);
             switch (buttonConfig.Action)
            {
                case Enums.ButtonAction.documentLookup:
                     int number = 0;   
                     Logic.LogLogic.LogAction("SD", buttonConfig.ActionParameter, -1, accessToken, config);
                     if (Int32.TryParse(buttonConfig.ActionParameter, out number))
                     {
                         var errorMessage = ShowSingleItem(buttonConfig.ActionParameter, accessToken, config);
                         ShowErrorMessage(errorMessage);
                     }
                     else
                     {
                         Response.Redirect(Logic.ItemLogic.ReformatDocumentLink(buttonConfig.ActionParameter, config));
                     }
                    break;
                case Enums.ButtonAction.indexLookup:
                    search.Text = buttonConfig.ActionParameter;
                    var errorMessageText = ShowSearchResult(search, false, "SI", accessToken, config);
                    ShowErrorMessage(errorMessageText);
                    break;
                case Enums.ButtonAction.webLookup:
                    var targetUrl = buttonConfig.ActionParameter;
                    if(targetUrl.StartsWith("~"))
                    {
                        targetUrl = targetUrl.Substring(1);
                    }
                    else if(!targetUrl.ToLower().StartsWith("http"))
                    {
                        targetUrl = "http://" + targetUrl;
                    }
                    Logic.LogLogic.LogAction("SW", targetUrl, -1, accessToken, config);
                    Response.Redirect(targetUrl, true);
                    break;
            }
        }
    }
}
