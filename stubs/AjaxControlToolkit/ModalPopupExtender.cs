// Stands in for AjaxControlToolkit.ModalPopupExtender of the outside AjaxControlToolkit (not served by
// any registry). Its popup panel (PopupControlID) is hidden until Show() is called in the request;
// then the panel is drawn in front of the page over a background of BackgroundCssClass. Show lasts for
// the one response, as the toolkit's does. In the browser, clicking the target control shows the
// popup, the cancel control hides it, and the OK control hides it and runs OnOkScript.
using System.Web.UI;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    public class ModalPopupExtender : ExtenderControlBase
    {
        private bool shown;

        [IDReferenceProperty]
        public string PopupControlID
        {
            get { return (string)ViewState["PopupControlID"] ?? ""; }
            set { ViewState["PopupControlID"] = value; }
        }

        [IDReferenceProperty]
        public string CancelControlID
        {
            get { return (string)ViewState["CancelControlID"] ?? ""; }
            set { ViewState["CancelControlID"] = value; }
        }

        [IDReferenceProperty]
        public string OkControlID
        {
            get { return (string)ViewState["OkControlID"] ?? ""; }
            set { ViewState["OkControlID"] = value; }
        }

        public string OnOkScript
        {
            get { return (string)ViewState["OnOkScript"] ?? ""; }
            set { ViewState["OnOkScript"] = value; }
        }

        public string BackgroundCssClass
        {
            get { return (string)ViewState["BackgroundCssClass"] ?? ""; }
            set { ViewState["BackgroundCssClass"] = value; }
        }

        public bool DropShadow
        {
            get { object o = ViewState["DropShadow"]; return o != null && (bool)o; }
            set { ViewState["DropShadow"] = value; }
        }

        /// <summary>Kept as the markup sets it; the stand-in calls no web service.</summary>
        public string DynamicServicePath
        {
            get { return (string)ViewState["DynamicServicePath"] ?? ""; }
            set { ViewState["DynamicServicePath"] = value; }
        }

        public void Show()
        {
            shown = true;
        }

        public void Hide()
        {
            shown = false;
        }

        private string BackgroundClientID
        {
            get { return ClientID + "_backgroundElement"; }
        }

        protected override void OnPreRender(System.EventArgs e)
        {
            base.OnPreRender(e);
            WebControl popup = FindControlNear(PopupControlID) as WebControl;
            if (popup == null) return;
            if (!Enabled)
            {
                foreach (string key in new[] { "display", "position", "left", "top", "transform", "z-index", "box-shadow" }) popup.Style.Remove(key);
                return;
            }
            popup.Style["display"] = shown ? "block" : "none";
            popup.Style["position"] = "fixed";
            popup.Style["left"] = "50%";
            popup.Style["top"] = "50%";
            popup.Style["transform"] = "translate(-50%,-50%)";
            popup.Style["z-index"] = "10001";
            if (DropShadow) popup.Style["box-shadow"] = "5px 5px 5px #888";
            string show = Display(popup, "block");
            string hide = Display(popup, "none");
            SetOnClick(FindControlNear(TargetControlID), show + "return false;");
            SetOnClick(FindControlNear(CancelControlID), hide + "return false;");
            SetOnClick(FindControlNear(OkControlID), hide + OnOkScript + ";return false;");
        }

        private string Display(WebControl popup, string display)
        {
            return "document.getElementById('" + popup.ClientID + "').style.display='" + display + "';"
                + "document.getElementById('" + BackgroundClientID + "').style.display='" + display + "';";
        }

        private static void SetOnClick(Control control, string script)
        {
            WebControl web = control as WebControl;
            if (web != null) web.Attributes["onclick"] = script;
        }

        protected override void Render(HtmlTextWriter writer)
        {
            if (!Enabled) return;
            writer.AddAttribute(HtmlTextWriterAttribute.Id, BackgroundClientID);
            if (BackgroundCssClass.Length > 0) writer.AddAttribute(HtmlTextWriterAttribute.Class, BackgroundCssClass);
            writer.AddAttribute(HtmlTextWriterAttribute.Style, "position:fixed;left:0;top:0;width:100%;height:100%;z-index:10000;display:" + (shown ? "block" : "none"));
            writer.RenderBeginTag(HtmlTextWriterTag.Div);
            writer.RenderEndTag();
        }
    }
}
