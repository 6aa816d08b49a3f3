// Stands in for AjaxControlToolkit.TabContainer and TabPanel of the outside AjaxControlToolkit (not
// served by any registry). The container draws a header with each visible tab's HeaderText and,
// below it, the active tab's content; the other tabs' content stays in the form, hidden, as with the
// toolkit, so their fields still post back. A click on another tab's header posts back; the container
// then makes that tab active (ActiveTabIndex, kept across postbacks) and raises ActiveTabChanged.
// Markup: <ajaxToolkit:TabContainer ActiveTabIndex="0" OnActiveTabChanged="...">
//           <ajaxToolkit:TabPanel ID="..." HeaderText="..."><ContentTemplate>...</ContentTemplate></ajaxToolkit:TabPanel>
// The controls in a ContentTemplate are fields of the page, as with the toolkit.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    [ParseChildren(false), PersistChildren(true)]
    public class TabContainer : WebControl, IPostBackEventHandler
    {
        public TabContainer() : base(HtmlTextWriterTag.Div)
        {
        }

        public int ActiveTabIndex
        {
            get { object o = ViewState["ActiveTabIndex"]; return o == null ? 0 : (int)o; }
            set { ViewState["ActiveTabIndex"] = value; }
        }

        public event EventHandler ActiveTabChanged;

        private List<TabPanel> Tabs
        {
            get
            {
                List<TabPanel> tabs = new List<TabPanel>();
                foreach (Control c in Controls)
                    if (c is TabPanel) tabs.Add((TabPanel)c);
                return tabs;
            }
        }

        public void RaisePostBackEvent(string eventArgument)
        {
            int index;
            if (!int.TryParse(eventArgument, NumberStyles.Integer, CultureInfo.InvariantCulture, out index) || index == ActiveTabIndex) return;
            ActiveTabIndex = index;
            if (ActiveTabChanged != null) ActiveTabChanged(this, EventArgs.Empty);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            List<TabPanel> tabs = Tabs;
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "ajax__tab_header");
            writer.RenderBeginTag(HtmlTextWriterTag.Div);
            for (int i = 0; i < tabs.Count; i++)
            {
                if (!tabs[i].Visible) continue;
                if (i == ActiveTabIndex)
                {
                    writer.AddAttribute(HtmlTextWriterAttribute.Class, "ajax__tab_active");
                    writer.RenderBeginTag(HtmlTextWriterTag.Span);
                }
                else
                {
                    writer.AddAttribute(HtmlTextWriterAttribute.Class, "ajax__tab_tab");
                    writer.AddAttribute(HtmlTextWriterAttribute.Href, Page.ClientScript.GetPostBackClientHyperlink(this, i.ToString(CultureInfo.InvariantCulture), true));
                    writer.RenderBeginTag(HtmlTextWriterTag.A);
                }
                writer.WriteEncodedText(tabs[i].HeaderText);
                writer.RenderEndTag();
                writer.Write(" ");
            }
            writer.RenderEndTag();
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "ajax__tab_body");
            writer.RenderBeginTag(HtmlTextWriterTag.Div);
            for (int i = 0; i < tabs.Count; i++)
            {
                if (i == ActiveTabIndex) tabs[i].Style.Remove("display");
                else tabs[i].Style["display"] = "none";
                tabs[i].RenderControl(writer);
            }
            writer.RenderEndTag();
        }
    }

    [ParseChildren(true), PersistChildren(false)]
    public class TabPanel : WebControl
    {
        public TabPanel() : base(HtmlTextWriterTag.Div)
        {
        }

        public string HeaderText
        {
            get { return (string)ViewState["HeaderText"] ?? ""; }
            set { ViewState["HeaderText"] = value; }
        }

        [Browsable(false), PersistenceMode(PersistenceMode.InnerProperty), TemplateContainer(typeof(TabPanel)), TemplateInstance(TemplateInstance.Single)]
        public ITemplate ContentTemplate { get; set; }

        protected override void OnInit(EventArgs e)
        {
            if (ContentTemplate != null) ContentTemplate.InstantiateIn(this);
            base.OnInit(e);
        }
    }
}
