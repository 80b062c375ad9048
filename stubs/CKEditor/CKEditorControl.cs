// Stand-in for the CKEditor.NET rich-text editor control (not served by any registry): a plain
// textarea whose text is posted back, with the members the site's EditItem page uses. The editor
// settings are kept but not applied; the "instanceReady" handlers run once the page has loaded.
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace CKEditor.NET
{
    public class CKEditorConfig
    {
        private readonly StateBag state;
        public CKEditorConfig(StateBag state) { this.state = state; }

        /// <summary>Items are object[] { eventName, javaScriptFunction }; kept across postbacks.</summary>
        public List<object> CKEditorInstanceEventHandler
        {
            get { return (List<object>)state["InstanceEventHandler"]; }
            set { state["InstanceEventHandler"] = value; }
        }
    }

    public class CKEditorControl : WebControl, IPostBackDataHandler
    {
        public CKEditorControl() : base(HtmlTextWriterTag.Textarea) { config = new CKEditorConfig(ViewState); }

        public CKEditorConfig config { get; }
        public string Text { get; set; } = string.Empty;
        public string Toolbar { get; set; }
        public string FormatTags { get; set; }
        public string BodyClass { get; set; }
        public string ContentsCss { get; set; }
        public string ContentsLanguage { get; set; }
        public string TemplatesFiles { get; set; }
        public string Templates { get; set; }
        public bool AutoPostBack { get; set; }
        public bool PasteFromWordPromptCleanup { get; set; }
        public Color UIColor { get; set; }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID);
            writer.AddAttribute(HtmlTextWriterAttribute.Rows, "20");
            writer.AddAttribute(HtmlTextWriterAttribute.Cols, "80");
            base.AddAttributesToRender(writer);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.Write(HttpUtility.HtmlEncode(Text));
        }

        public override void RenderEndTag(HtmlTextWriter writer)
        {
            base.RenderEndTag(writer);
            if (config.CKEditorInstanceEventHandler == null) return;
            foreach (object[] handler in config.CKEditorInstanceEventHandler)
            {
                // The handler gets an empty object as its event argument, so evt.editor is
                // undefined here, unlike CKEditor, whose instanceReady handlers receive an event
                // carrying the ready editor.
                if ((string)handler[0] == "instanceReady")
                    writer.Write("<script type=\"text/javascript\">window.addEventListener('load', function () { (" + handler[1] + ")({}); });</script>");
            }
        }

        public bool LoadPostData(string postDataKey, NameValueCollection postCollection)
        {
            Text = postCollection[postDataKey] ?? string.Empty;
            return false;
        }

        public void RaisePostDataChangedEvent() { }
    }
}
