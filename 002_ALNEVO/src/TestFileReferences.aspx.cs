/*
 * Shows a diagnostic page on first load: current identity, application folder, database provider,
 * error email setting, configuration and maintenance configuration files, log directory, database
 * file and a database open test. The file checks run in sequence. If either configuration file is
 * not found, the remaining fields get a fixed message and loading stops before any access check.
 * Only after both are found is configuration built and access required, with noaccess redirected
 * to ValidateUser.aspx. OnTestErrorEmail sends a test message through ErrorLogic.ReportError.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Configuration;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using Logic;
using Model;

namespace ALNEVO
{
    public class TestFileReferences : System.Web.UI.Page
    {
        protected HtmlHead Head1;
        protected HtmlForm form;
        protected Label configurationFilePath;
        protected Label configurationFileResult;
        protected Label maintenanceConfigFilePath;
        protected Label maintenanceConfigFileResult;
        protected Label applicationFolder;
        protected Label databaseFilePath;
        protected Label databaseResult;
        protected Label databaseOpenResult;
        protected Label logDirectoryPath;
        protected Label logDirectoryResult;
        protected Label connectionString;
        protected Label connectionStringDialogue;
        protected Label providerList;
        protected HtmlGenericControl noErrorEmail;
        protected HtmlGenericControl errorEmail;
        protected Literal errorEmailAddress;
        protected Label currentId;

        protected void Page_Init(object sender, EventArgs e)
        {
            Response.AddHeader("X-UA-Compatible", "IE=edge");
        }
        protected void Page_Load(object sender, EventArgs e)
        {   
            if (!Page.IsPostBack)
            {
                try
                {
                    // A null User or Identity throws here; the catch swallows it and the empty
                    // label becomes "Unknown" below.
                    currentId.Text = HttpContext.Current.User.Identity.Name;
                }
                catch { }     // may or may not exist
                
                if (string.IsNullOrEmpty(currentId.Text))
                {
                    currentId.Text = "Unknown";
                }

                try
                {
                    // MapPath of LIS.aspx gives that page's physical path; removing the file name
                    // leaves the folder path with its trailing separator.
                    applicationFolder.Text = Server.MapPath("LIS.aspx").Replace("LIS.aspx", string.Empty);
                }
                catch(Exception ex)
                {
                    applicationFolder.Text = "Server does not allow direct access to the application folder path.  Error is: " + ex.Message;
                }

                // Any non-empty UseSql app setting shows the SQL message; only a missing or empty
                // one lists database providers.
                if (string.IsNullOrEmpty(ConfigurationManager.AppSettings["UseSql"]))
                {
                    providerList.Text = Logic.ConfigLogic.ListDatabaseProviders();
                }
                else
                {
                    providerList.Text = "Using the SQL provider";
                }

                // Without an address, noErrorEmail and errorEmail keep the visibility set in the
                // markup.
                if (!string.IsNullOrEmpty(ConfigurationManager.AppSettings["ErrorEmailAddress"]))
                {
                    noErrorEmail.Visible = false;
                    errorEmail.Visible = true;
                    errorEmailAddress.Text = ConfigurationManager.AppSettings["ErrorEmailAddress"];
                }
		
                string testResult = null;
                bool fileFound = false;
                // TestConfigFile returns the path to show and reports its result text and whether
                // the file was found through the out parameters.
                configurationFilePath.Text = Logic.ConfigLogic.TestConfigFile(out testResult, out fileFound);
                configurationFileResult.Text = testResult;
                if(!fileFound)
                {
                    // Configuration file not found, so give up now
                    maintenanceConfigFilePath.Text = "Cannot be determined because of the problem with the configuration file";
                    logDirectoryPath.Text = "Cannot be determined because of the problem with the configuration file";
                    databaseFilePath.Text = "Cannot be determined because of the problem with the configuration file";
                    connectionString.Text = "Cannot be determined because of the problem with the configuration file";
                    return;
                }
                // The maintenance file is tested using the main configuration file path just
                // found.
                maintenanceConfigFilePath.Text = Logic.ConfigLogic.TestMaintenanceConfigFile(configurationFilePath.Text, out testResult, out fileFound);
                maintenanceConfigFileResult.Text = testResult;

                if(!fileFound)
                {
                    // Configuration file not found, so give up now
                    databaseFilePath.Text = "Cannot be determined because of the problem with the configuration file";
                    logDirectoryPath.Text = "Cannot be determined because of the problem with the configuration file";
                    connectionString.Text = "Cannot be determined because of the problem with the configuration file";
                    return;
                }
               
                // Check access by the Maintenance page (due to configuration issues
                var config = ConfigLogic.GetConfigurationValues(true, true);
                var accessToken = AccessLogic.GetAccessToken(config);
                if (accessToken.AccessLevel == Model.Enums.AccessLevel.noaccess)
                {
                    Response.Redirect("ValidateUser.aspx?return=TestFileReferences.aspx");
                    return;
                }

                // With no log directory defined, the directory test is skipped and its result
                // label left as is.
                if (string.IsNullOrEmpty(config.LogDirectory))
                {
                    logDirectoryPath.Text = "Not defined in the configuration file";
                }
                else
                {
                    logDirectoryPath.Text = config.LogDirectory;
                    logDirectoryResult.Text = Logic.ConfigLogic.TestLogDirectory(config.LogDirectory);
                }

                // In SQL mode one explanatory text fills both the path and connection string
                // labels, and another fills both result labels.
                if (config.UseSql)
                {
                    databaseFilePath.Text = "Using SQL server via connection string in file web.config (see intranet installation guide)";
                    connectionString.Text = databaseFilePath.Text;
                    databaseResult.Text = "Not relevant to SQL server";
                    connectionStringDialogue.Text = databaseResult.Text;
                }
                else
                {
                    connectionString.Text = config.ConnectionString;
                    connectionStringDialogue.Text = config.ConnectionStringDialogue;
                    databaseFilePath.Text = Logic.ConfigLogic.TestDatabaseFile(config.ConnectionString, out testResult);
                    databaseResult.Text = testResult;
                }
                // The open test runs in both SQL and file modes with the loaded configuration.
                databaseOpenResult.Text = Logic.ConfigLogic.TryDatabaseOpen(config);
            }
        }
        protected void OnTestErrorEmail(object sender, EventArgs e)
        {
            // Sends a fixed test message to the ErrorEmailAddress setting, without first checking
            // that the setting is present.
            Logic.ErrorLogic.ReportError("Test error email sent by the CHC Local Information System", 
                Request.Url.ToString(), 
                ConfigurationManager.AppSettings["ErrorEmailAddress"]);
        }
    }
}
