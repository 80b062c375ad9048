/*
 * Test support that runs the site as its own process and drives it over HTTP. SiteFixture tries to
 * connect to the site's port on 127.0.0.1. Only if that fails does it start the site with
 * start-site.sh, and it stops the site again on disposal. Its static helpers rebuild the database
 * file with sqlite3 and then ask the running site to reload its cached settings through a Browser
 * request. Browser keeps one HttpClient with a cookie container, so a login carries into later
 * requests. Each Get or Post stores the response and its HTML, which the next Post reads to build
 * the form it sends, so calls chain: Get a page, then Post to it.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Web;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ALNEVO.Tests
{
    /// <summary>Starts the site with start-site.sh (and the script's option, e.g. "--sql ") unless it already answers on its
    /// port of 127.0.0.1, and stops what it started.</summary>
    public class SiteFixture : IDisposable
    {
        /// <summary>
        /// Goes five folders up from the test binaries' folder and then into the site's src folder.
        /// Run uses this as its working directory, so script paths such as ../start-site.sh are
        /// relative to it.
        /// </summary>
        public static readonly string SiteFolder = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../../../002_ALNEVO/src"));
        private readonly string option;
        /// <summary>
        /// True only when this fixture launched the site, so Dispose never stops a site that was
        /// already running.
        /// </summary>
        private readonly bool started;

        /// <summary>
        /// The default site, with no script option.
        /// </summary>
        public SiteFixture() : this(54141, "") { }

        /// <summary>
        /// The option is put directly in front of the script's next word, so it must end with its
        /// own space, as "--sql " does.
        /// </summary>
        protected SiteFixture(int port, string option)
        {
            this.option = option;
            // A successful connect means the site already answers, and the client is closed at
            // once. A SocketException, meaning nothing is listening, starts the site with
            // --no-build.
            try { new TcpClient("127.0.0.1", port).Close(); }
            catch (SocketException) { Run("bash", "../start-site.sh " + option + "--no-build", null); started = true; }
        }

        public void Dispose()
        {
            if (started) Run("bash", "../start-site.sh " + option + "stop", null);
        }

        /// <summary>A new site database from the blank schema, with the maintenance user ADMIN, then the site's settings reloaded.</summary>
        public static void NewDatabase(string sql = null) => NewDatabase(Path.Combine(SiteFolder, "Database", "LocalInformation.mdb"),
            sql ?? File.ReadAllText(Path.Combine(SiteFolder, "../../database/LocalInformation.sql")), 54141);

        /// <summary>
        /// Builds the new file beside the old one under a .test suffix, deleting any leftover
        /// first. Because Run asserts on a non-zero exit, the live file is replaced only after
        /// sqlite3 has succeeded. The appended INSERT adds ADMIN with password Secret-1. The last
        /// request makes the running site drop its cached configuration.
        /// </summary>
        protected static void NewDatabase(string file, string sql, int port)
        {
            File.Delete(file + ".test");
            Run("sqlite3", "\"" + file + ".test\"", sql + "\nINSERT INTO LIUser VALUES ('ADMIN', 'Secret-1');");
            File.Delete(file);
            File.Move(file + ".test", file);
            new Browser(port).Get("ShowConfigurationValues.aspx?clearCache=yes");
        }

        /// <summary>
        /// Returns sqlite3's output trimmed. In its default list mode each row is one line with
        /// columns joined by '|', which is why the tests expect strings such as "ADMIN|Secret-2".
        /// </summary>
        public static string Sql(string sql) => Run("sqlite3", "\"" + Path.Combine(SiteFolder, "Database", "LocalInformation.mdb") + "\"", sql);

        /// <summary>
        /// Writes input (empty when null) and closes standard input so the program sees end of
        /// input. It reads all output before waiting for exit, so a full output pipe cannot block
        /// the child. A non-zero exit code fails the calling test.
        /// </summary>
        protected static string Run(string program, string arguments, string input)
        {
            var start = new ProcessStartInfo(program, arguments) { WorkingDirectory = SiteFolder, UseShellExecute = false,
                RedirectStandardInput = true, RedirectStandardOutput = true };
            using (var process = Process.Start(start))
            {
                process.StandardInput.Write(input ?? "");
                process.StandardInput.Close();
                var output = process.StandardOutput.ReadToEnd();
                process.WaitForExit();
                Assert.True(process.ExitCode == 0, program + " " + arguments + " failed");
                return output.Trim();
            }
        }
    }

    /// <summary>A browser without scripts: keeps cookies, fills in a page's form and posts it back, naming the link button
    /// clicked; a value of null clears a field (unticks a box).</summary>
    public sealed class Browser
    {
        /// <summary>
        /// Each Browser has its own client and cookies, so each one acts as a separate visitor with
        /// its own session and login.
        /// </summary>
        private readonly HttpClient client;
        /// <summary>
        /// Post reads Html to find the form, so a test can replace Html to post a form from an
        /// earlier page.
        /// </summary>
        public HttpResponseMessage Response;
        public string Html;

        public Browser(int port = 54141)
        {
            client = new HttpClient(new HttpClientHandler { CookieContainer = new CookieContainer() }) { BaseAddress = new Uri("http://127.0.0.1:" + port + "/") };
        }

        public string Url => Response.RequestMessage.RequestUri.PathAndQuery;
        /// <summary>
        /// Removes script blocks, turns each tag into a space, decodes entities and folds
        /// whitespace runs. For example, "&lt;p&gt;Help with &lt;b&gt;tax&lt;/b&gt;&lt;/p&gt;"
        /// becomes " Help with tax ".
        /// </summary>
        public string Text => Regex.Replace(HttpUtility.HtmlDecode(Regex.Replace(Regex.Replace(Html, "<script.*?</script>", "", RegexOptions.Singleline), "<[^>]*>", " ")), @"\s+", " ");

        public Browser Get(string path) => Send(new HttpRequestMessage(HttpMethod.Get, path));

        public Browser Post(string target, params string[] namesAndValues) => Post(target, null, namesAndValues);

        /// <summary>Posts the form; with a file (field name, file name, content), as multipart form data.</summary>
        public Browser Post(string target, Tuple<string, string, byte[]> file, params string[] namesAndValues)
        {
            // Starts from the values the page would submit: every input except submit buttons and
            // unticked boxes or radios. Later inputs with the same name overwrite earlier ones,
            // and a missing name or value attribute becomes an empty string.
            var fields = new Dictionary<string, string>();
            foreach (Match input in Regex.Matches(Html, "<input [^>]*>"))
            {
                var type = Attribute(input.Value, "type");
                if (type == "submit" || (type == "checkbox" || type == "radio") && !input.Value.Contains("checked")) continue;
                fields[Attribute(input.Value, "name")] = Attribute(input.Value, "value");
            }
            foreach (Match area in Regex.Matches(Html, "<textarea [^>]*name=\"([^\"]*)\"[^>]*>(.*?)</textarea>", RegexOptions.Singleline))
                fields[HttpUtility.HtmlDecode(area.Groups[1].Value)] = HttpUtility.HtmlDecode(area.Groups[2].Value);
            // The ASP.NET field that tells the server which control posted the page back.
            fields["__EVENTTARGET"] = target;
            // Pairs are applied after the page's own values, so they override them. A null value
            // removes the field, as unticking a box would.
            for (int i = 0; i < namesAndValues.Length; i += 2)
                if (namesAndValues[i + 1] == null) fields.Remove(namesAndValues[i]); else fields[namesAndValues[i]] = namesAndValues[i + 1];
            // Uses the action of the first form on the page, HTML-decoded and resolved against the
            // address of the last response.
            var form = Regex.Match(Html, "<form [^>]*action=\"([^\"]*)\"").Groups[1].Value;
            HttpContent content = new FormUrlEncodedContent(fields);
            // With a file, the same fields are sent as multipart parts, followed by the file under
            // its field name and file name.
            if (file != null)
            {
                var parts = new MultipartFormDataContent();
                foreach (var field in fields) parts.Add(new StringContent(field.Value), field.Key);
                parts.Add(new ByteArrayContent(file.Item3), file.Item1, file.Item2);
                content = parts;
            }
            return Send(new HttpRequestMessage(HttpMethod.Post, new Uri(Response.RequestMessage.RequestUri, HttpUtility.HtmlDecode(form)))
                { Content = content });
        }

        /// <summary>
        /// The returned Browser is on whatever page the site sends after the login post.
        /// </summary>
        public Browser LogIn(string userId, string password, string returnTo = "LIS.aspx") =>
            Get("ValidateUser.aspx?return=" + HttpUtility.UrlEncode(returnTo)).Post("btnSubmit", "txtUserId", userId, "txtPassword", password);

        /// <summary>Adds an item through EditItem, as its scripts would post it, and returns its id.</summary>
        public int AddItem(string title, string text, string indexEntries = "", string webLinks = "", string docLinks = "", params string[] more)
        {
            // Pairs in more come after the standard fields, so they can also override them. If the
            // confirmation text is missing, int.Parse of the empty match throws FormatException.
            Get("EditItem.aspx").Post("btnUpdate", new[] { "txtTitle", title, "CKEditor", text, "txtSearchTerms", indexEntries,
                "jqGridWebLinksContent", webLinks, "jqGridDocLinksContent", docLinks }.Concat(more).ToArray());
            return int.Parse(Regex.Match(Text, @"Item (\d+) has been added").Groups[1].Value);
        }

        /// <summary>The titles of the items shown, in order.</summary>
        public string[] Titles => Regex.Matches(Html, "<h2><img [^>]*/> (.*?) <").Cast<Match>().Select(m => HttpUtility.HtmlDecode(m.Groups[1].Value)).ToArray();

        /// <summary>
        /// Blocks on the async calls with .Result, so a failure inside SendAsync surfaces as an
        /// AggregateException. One test relies on this for a redirect the client refuses.
        /// </summary>
        private Browser Send(HttpRequestMessage request)
        {
            Response = client.SendAsync(request).Result;
            Html = Response.Content.ReadAsStringAsync().Result;
            return this;
        }

        /// <summary>
        /// Matches name="..." preceded by a space. An absent attribute gives an empty string, since
        /// an unmatched group's value is empty.
        /// </summary>
        private static string Attribute(string tag, string name) =>
            HttpUtility.HtmlDecode(Regex.Match(tag, " " + name + "=\"([^\"]*)\"").Groups[1].Value);
    }
}
